' Drives a web page that creates, edits and deletes the header of an incoming (receipt) document.
' Page_Load reads the query string to pick add or edit mode. It applies per-field configuration
' rows that show, hide, lock or pre-fill the inputs, then loads either a stored record or
' new-document defaults. On submit, the dates are validated before Actualiza copies the controls
' into a DocumentoIngreso_Class and adds or modifies it, drawing a new number from a sequence when
' needed. The page-level _Err and _ErrorStr fields carry sequence failures from
' SecuenciaDoctoIngreso back to Actualiza.
Imports Microsoft.VisualBasic

Partial Class doc_IngresoHea
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Start mode passed as an Integer to IniciaCamposGrid: Agrega applies each row's Editable flag
    ''' and default values, while Modifica applies only its Modificable flag.
    ''' </summary>
    Private Enum TipoInicia
        Agrega = 0
        Modifica = 1
    End Enum

    '*** Valores de STATUS de documento

    Private Enum EstadoIngreso As Integer
        PorRecibir = 1
    End Enum

    Private Enum Procedencia As Integer
        CapturadoPorUsuario = 2
    End Enum

    Private Enum CondicionIngreso As Integer
        IngresoTotal = 1
    End Enum

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Error flag and message for the current request, reset at the start of Actualiza and set by
    ''' SecuenciaDoctoIngreso so that Actualiza can skip Agrega when no number could be generated.
    ''' </summary>
    Dim _Err As Boolean
    Dim _ErrorStr As String

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

#Region "Funciones"

    ''' <summary>
    ''' Deletes the document named in the query string rather than the one shown in txtDocto. On
    ''' failure it stays on the page with the error; on success it sends the browser back to the
    ''' entry-documents list.
    ''' </summary>
    Private Sub Elimina()

        Dim _documentoIngreso As DocumentoIngreso_Class
        _documentoIngreso = New DocumentoIngreso_Class

        _documentoIngreso.IDDocumentoIngreso = Trim(Request.QueryString.Get("IDDocumentoIngreso"))
        _documentoIngreso.Elimina()

        If _documentoIngreso.Err Then
            Common_Class.DisplayError(Me, _documentoIngreso.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)

            Response.Redirect("/LORSANIX/Documentos/doc_DoctosEntrada.aspx")
        End If

        _documentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Opens the detail page for the header just saved, passing the number held in txtDocto, so
    ''' txtDocto must already contain the final number.
    ''' </summary>
    Private Sub MuestraDetalles()

        Response.Redirect("/LORSANIX/Documentos/doc_IngresoDet.aspx?IDDocumentoIngreso=" & Trim(txtDocto.Text))

    End Sub

    ''' <summary>
    ''' Asks Secuencia_Class for the next receipt-document number for this warehouse and the session
    ''' company. The result is returned in either case, and _Err/_ErrorStr record whether it can be
    ''' used, so callers must check _Err before using the string.
    ''' </summary>
    Private Function SecuenciaDoctoIngreso() As String

        Dim _secuencia As Secuencia_Class
        Dim _stringSecuencia As String

        _secuencia = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)

        ' CLng throws if the warehouse box is empty or not numeric, so InicializaForma or
        ' AsignaControles must have filled it first.
        _secuencia.IDBodega = CLng(txtBodegaID.Text)
        _secuencia.IDCompania = CLng(Session.Item("Cia"))

        _stringSecuencia = _secuencia.GeneraSecuencia()

        If _secuencia.Err Then
            _Err = True
            _ErrorStr = _secuencia.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing
        End If

        _secuencia = Nothing

        Return _stringSecuencia

    End Function

    ''' <summary>
    ''' Copies the form into the business object before Agrega or Modifica. The numeric boxes must
    ''' hold valid numbers, or CLng/CInt throw. The dates go through ConvierteFecha, and the three
    ''' free-text fields are passed through BuscaEliminaCadena with an apostrophe before being
    ''' stored.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _DocumentoIngreso As DocumentoIngreso_Class)

        ' For a new document whose number is not yet generated this sets an empty ID, which
        ' Actualiza overwrites after drawing the sequence.
        _DocumentoIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        _DocumentoIngreso.IDBodega = CLng(txtBodegaID.Text)
        _DocumentoIngreso.IDCompania = CLng(Session.Item("Cia"))
        _DocumentoIngreso.IDTipoIngreso = CInt(txtTipoIngresoID.Text)
        _DocumentoIngreso.IDEstadoIngreso = CInt(txtIDEstadoIngreso.Text)
        ' Origin is always stored as captured by the user, whatever txtProcedenciaID shows.
        _DocumentoIngreso.IDProcedencia = Procedencia.CapturadoPorUsuario
        _DocumentoIngreso.IDOrigen = Trim(txtOrigenID.Text)
        _DocumentoIngreso.IDCondicionIngreso = CInt(txtIDCondicionIngreso.Text)
        _DocumentoIngreso.IDDestino = Trim(txtDestinoID.Text)
        _DocumentoIngreso.DocumentoReferencia = Trim(txtDoctoReferencia.Text)
        _DocumentoIngreso.FechaDocumento = ConvierteFecha(txtFechaDocto.Text)
        _DocumentoIngreso.FechaInicio = ConvierteFecha(txtFechaInicio.Text)
        _DocumentoIngreso.FechaFin = ConvierteFecha(txtFechaFin.Text)
        _DocumentoIngreso.Observacion = BuscaEliminaCadena("'", txtObs.Text.Trim)
        _DocumentoIngreso.Nota1 = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        _DocumentoIngreso.Nota2 = BuscaEliminaCadena("'", txtNota2.Text.Trim)

    End Sub

    ''' <summary>
    ''' Saves the header. A query-string ID of "0" means a new document. If the number box is still
    ''' empty, a number is drawn from the sequence first. If the box already holds one, such as a
    ''' number generated on an earlier post of this form, that number is reused. Any other ID means
    ''' an edit of that stored document.
    ''' </summary>
    Private Sub Actualiza()

        Dim _documentoIngreso As DocumentoIngreso_Class
        _documentoIngreso = New DocumentoIngreso_Class

        _Err = False
        _ErrorStr = Nothing

        AsignaPropiedades(_documentoIngreso)

        If Request.QueryString.Get("IDDocumentoIngreso") = "0" Then
            If txtDocto.Text = Nothing Then
                ' The generated number is put into the text box as well as the object, so it
                ' survives the postback and MuestraDetalles can pass it on.
                txtDocto.Text = SecuenciaDoctoIngreso()
                If Not _Err Then
                    ' Needed because AsignaPropiedades ran before the number existed and left the
                    ' object's ID empty.
                    _documentoIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
                    _documentoIngreso.Agrega()
                Else
                    Common_Class.DisplayError(Me, _ErrorStr, False)
                End If
            Else
                ' The ID already copied from txtDocto by AsignaPropiedades is used as is.
                _documentoIngreso.Agrega()
            End If
        Else
            ' In edit mode the key comes from the query string, so a changed txtDocto value is
            ' never used to pick the row.
            _documentoIngreso.IDDocumentoIngreso = Trim(Request.QueryString.Get("IDDocumentoIngreso"))
            _documentoIngreso.Modifica()
        End If

        ' A sequence failure was already shown, so the object's own error is only checked when the
        ' sequence step succeeded.
        If Not _Err Then
            If _documentoIngreso.Err Then
                Common_Class.DisplayError(Me, _documentoIngreso.ErrorStr, False)
            Else
                ' A successful add leaves the page for the detail screen, while a successful edit
                ' stays here and enables delete and details.
                If Not _Err And Request.QueryString.Get("IDDocumentoIngreso") = "0" Then
                    MuestraDetalles()
                Else
                    Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                    cmdBorrar.Disabled = False
                    cmdDetalles.Disabled = False
                End If
            End If
        End If

        _documentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Loads a fetched document into the controls, including the descriptive names beside each ID.
    ''' </summary>
    Private Sub AsignaControles(ByVal _DocumentoIngreso As DocumentoIngreso_Class)

        Dim fecha As Date

        txtDocto.Text = _DocumentoIngreso.IDDocumentoIngreso
        txtBodegaID.Text = _DocumentoIngreso.IDBodega
        txtBodegaDesc.Text = _DocumentoIngreso.NombreBodega
        txtCompaniaID.Text = _DocumentoIngreso.IDCompania
        txtCompaniaDesc.Text = _DocumentoIngreso.NombreCompania
        txtTipoIngresoID.Text = _DocumentoIngreso.IDTipoIngreso
        txtTipoIngresoDesc.Text = _DocumentoIngreso.NombreTipoIngreso
        txtIDEstadoIngreso.Text = _DocumentoIngreso.IDEstadoIngreso
        txtNombreEstadoIngreso.Text = _DocumentoIngreso.NombreEstadoIngreso
        txtProcedenciaID.Text = _DocumentoIngreso.IDProcedencia
        txtProcedenciaDesc.Text = _DocumentoIngreso.NombreProcedencia
        txtOrigenID.Text = _DocumentoIngreso.IDOrigen
        txtOrigenDesc.Text = _DocumentoIngreso.NombreOrigen
        txtIDCondicionIngreso.Text = _DocumentoIngreso.IDCondicionIngreso
        txtNombreCondicionIngreso.Text = _DocumentoIngreso.NombreCondicionIngreso
        txtDestinoID.Text = _DocumentoIngreso.IDDestino
        txtDestinoDesc.Text = _DocumentoIngreso.NombreDestino
        txtDoctoReferencia.Text = _DocumentoIngreso.DocumentoReferencia
        ' fecha is never assigned, so it holds the default Date value, and a stored date equal to
        ' it is shown as an empty box instead of a formatted date.
        txtFechaDocto.Text = IIf(_DocumentoIngreso.FechaDocumento = fecha, Nothing, ConvierteFecha(_DocumentoIngreso.FechaDocumento))
        txtFechaInicio.Text = IIf(_DocumentoIngreso.FechaInicio = fecha, Nothing, ConvierteFecha(_DocumentoIngreso.FechaInicio))
        txtFechaFin.Text = IIf(_DocumentoIngreso.FechaFin = fecha, Nothing, ConvierteFecha(_DocumentoIngreso.FechaFin))
        txtObs.Text = _DocumentoIngreso.Observacion
        txtNota1.Text = _DocumentoIngreso.Nota1
        txtNota2.Text = _DocumentoIngreso.Nota2

    End Sub

    ''' <summary>
    ''' Fetches the document by the query-string key and fills the form. The action buttons are
    ''' enabled only when the read succeeds, so a failed load leaves them in their markup state.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _documentoIngreso As DocumentoIngreso_Class

        _documentoIngreso = New DocumentoIngreso_Class

        _documentoIngreso.IDDocumentoIngreso = (Request.QueryString.Get("IDDocumentoIngreso")).Trim
        _documentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If _documentoIngreso.Err Then
            Common_Class.DisplayError(Me, _documentoIngreso.ErrorStr, False)
        Else
            AsignaControles(_documentoIngreso)
            cmdAceptar.Disabled = False
            cmdBorrar.Disabled = False
            cmdDetalles.Disabled = False
        End If

        _documentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Looks up the receipt condition configured for this warehouse, company and receipt type and
    ''' shows it. It reads txtCompaniaID, so it must run after InicializaForma has filled that box
    ''' from the session.
    ''' </summary>
    Private Sub ConfiguracionIngreso()

        Dim _configuracionIngreso As ConfiguracionIngreso_Class

        _configuracionIngreso = New ConfiguracionIngreso_Class

        _configuracionIngreso.IDBodega = CLng(txtBodegaID.Text)
        _configuracionIngreso.IDCompania = CLng(txtCompaniaID.Text)
        _configuracionIngreso.IDTipoIngreso = CInt(txtTipoIngresoID.Text)

        _configuracionIngreso.SeleccionaProceso()

        If _configuracionIngreso.Err Then
            Common_Class.DisplayError(Me, _configuracionIngreso.ErrorStr, False)
        Else
            txtIDCondicionIngreso.Text = _configuracionIngreso.IDCondicionIngreso
            txtNombreCondicionIngreso.Text = _configuracionIngreso.NombreCondicionIngreso
        End If

        _configuracionIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Prepares a new document. Warehouse and receipt type come fixed from the query string, so
    ''' their boxes are locked and their picker buttons hidden. The company comes from the session,
    ''' status starts as PorRecibir and origin as captured by user. Empty date boxes get defaults.
    ''' </summary>
    Private Sub InicializaForma()

        txtBodegaID.Text = Request.QueryString.Get("IDBodega")
        ' CLng throws if IDBodega is missing or not numeric in the query string.
        txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))
        Common_Class.NoEditable(txtBodegaID)

        cmdBodega.Visible = False

        txtCompaniaID.Text = Session.Item("Cia")
        txtCompaniaDesc.Text = Session.Item("CiaDesc")

        txtTipoIngresoID.Text = Request.QueryString.Get("IDTipoIngreso")
        txtTipoIngresoDesc.Text = Request.QueryString.Get("NombreTipoIngreso")
        Common_Class.NoEditable(txtTipoIngresoID)

        cmdTipoingreso.Visible = False

        txtIDEstadoIngreso.Text = EstadoIngreso.PorRecibir
        txtNombreEstadoIngreso.Text = EntidadC_Class.readIndex(EstadoIngreso.PorRecibir, EntidadC_Class.Entidad.EstadoIngreso)

        txtProcedenciaID.Text = Procedencia.CapturadoPorUsuario
        txtProcedenciaDesc.Text = EntidadC_Class.readIndex(Procedencia.CapturadoPorUsuario, EntidadC_Class.Entidad.Procedencia)

        Dim fecha As Date
        fecha = Date.Today

        'Fechas
        If txtFechaDocto.Text = Nothing Then
            txtFechaDocto.Text = ConvierteFecha(fecha)
        End If

        ' Each default builds on the previous box, so a configured document date also becomes the
        ' default start date.
        fecha = txtFechaDocto.Text
        If txtFechaInicio.Text = Nothing Then
            txtFechaInicio.Text = ConvierteFecha(fecha)
        End If

        fecha = txtFechaInicio.Text
        If txtFechaFin.Text = Nothing Then
            ' End date defaults to one day after the start date; for example, a start of today
            ' gives an end of tomorrow.
            txtFechaFin.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, fecha))
        End If

        ConfiguracionIngreso()

    End Sub

    ''' <summary>
    ''' In edit mode the document number is the key, so it is locked and the delete button is
    ''' enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtDocto)

    End Sub


    ''' <summary>
    ''' Builds a date from a configured default made of three tokens read in turn with
    ''' ObtieneSubCadena: a base, an amount and a unit (Dia, Mes or Anio). The unit adds the amount
    ''' as days, months or years. If any token is empty the default Date value is returned. Only the
    ''' base "Hoy" sets today; any other base applies the offset to the default Date value.
    ''' </summary>
    Private Function ValorDefaultFecha(ByVal ValorDefault As String) As DateTime

        Dim Sustraendo As String
        Dim TipoDia As String
        Dim DimensionCampo As String
        Dim FechaDefault As DateTime

        Sustraendo = ObtieneSubCadena(ValorDefault, ",")

        ' In Visual Basic string comparison Nothing equals an empty string, so an empty token also
        ' stops the parse here.
        If Sustraendo <> Nothing Then

            TipoDia = ObtieneSubCadena(ValorDefault, ",")

            If TipoDia <> Nothing Then

                DimensionCampo = ObtieneSubCadena(ValorDefault, ",")

                If DimensionCampo <> Nothing Then

                    If Sustraendo = "Hoy" Then
                        FechaDefault = Date.Today
                    End If

                    Select Case DimensionCampo
                        Case "Dia"
                            ' CDbl lets the amount be negative, for example a base of Hoy with -1
                            ' Dia gives yesterday; a non-numeric amount throws.
                            FechaDefault = DateAdd(DateInterval.Day, CDbl(TipoDia), FechaDefault)
                        Case "Mes"
                            FechaDefault = DateAdd(DateInterval.Month, CDbl(TipoDia), FechaDefault)
                        Case "Anio"
                            FechaDefault = DateAdd(DateInterval.Year, CDbl(TipoDia), FechaDefault)
                    End Select

                End If

            End If

        End If

        ValorDefaultFecha = FechaDefault

    End Function

    ''' <summary>
    ''' Applies one configuration row's default value to the control named by Campo. In every branch
    ''' the literal text "NULL" ends up as an empty value, and any other text is copied as is. Date
    ''' fields instead pass the text through ValorDefaultFecha, and the returned DateTime is
    ''' converted implicitly to text. Campo names not listed are ignored.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class)

        Dim FechaValueton As String

        Select Case _ConfiguracionDocumentoIngreso.Campo

            Case "IDDestino"

                txtDestinoID.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                ' The first IIf copies the value unchanged, so this second step is what turns a
                ' configured "NULL" into an empty box.
                If txtDestinoID.Text = "NULL" Then
                    txtDestinoID.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

            Case "DocumentoReferencia"

                txtDoctoReferencia.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                If txtDoctoReferencia.Text = "NULL" Then
                    txtDoctoReferencia.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

            Case "FechaDocumento"

                FechaValueton = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                If FechaValueton = "NULL" Then
                    FechaValueton = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

                ' An empty or "NULL" date default leaves the box alone, so InicializaForma can
                ' still fill it later.
                If FechaValueton = Nothing Then
                Else
                    txtFechaDocto.Text = ValorDefaultFecha(FechaValueton)
                End If

            Case "FechaInicio"

                FechaValueton = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                If FechaValueton = "NULL" Then
                    FechaValueton = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

                If FechaValueton = Nothing Then
                Else
                    txtFechaInicio.Text = ValorDefaultFecha(FechaValueton)
                End If

            Case "FechaFin"

                FechaValueton = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                If FechaValueton = "NULL" Then
                    FechaValueton = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

                If FechaValueton = Nothing Then
                Else
                    txtFechaFin.Text = ValorDefaultFecha(FechaValueton)
                End If

            Case "Observacion"

                txtObs.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                If txtObs.Text = "NULL" Then
                    txtObs.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

            Case "Nota1"

                txtNota1.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                If txtNota1.Text = "NULL" Then
                    txtNota1.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

            Case "Nota2"

                txtNota2.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                If txtNota2.Text = "NULL" Then
                    txtNota2.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Locks or unlocks the control named by Campo and, for the destination and date fields, shows
    ''' or hides its picker button to match. Unlisted Campo names are ignored.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class, ByVal bEditable As Boolean)

        Select Case _ConfiguracionDocumentoIngreso.Campo

            Case "IDDestino"
                If bEditable Then
                    Common_Class.Editable(txtDestinoID)
                    cmdDestino.Visible = True
                Else
                    Common_Class.NoEditable(txtDestinoID)
                    cmdDestino.Visible = False
                End If

            Case "DocumentoReferencia"
                If bEditable Then
                    Common_Class.Editable(txtDoctoReferencia)
                Else
                    Common_Class.NoEditable(txtDoctoReferencia)
                End If

            Case "FechaDocumento"
                If bEditable Then
                    Common_Class.Editable(txtFechaDocto)
                    cmdFechaDocto.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaDocto)
                    cmdFechaDocto.Visible = False
                End If

            Case "FechaInicio"
                If bEditable Then
                    Common_Class.Editable(txtFechaInicio)
                    cmdFechaInicio.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaInicio)
                    cmdFechaInicio.Visible = False
                End If

            Case "FechaFin"
                If bEditable Then
                    Common_Class.Editable(txtFechaFin)
                    cmdFechaFin.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaFin)
                    cmdFechaFin.Visible = False
                End If

            Case "Observacion"
                If bEditable Then
                    Common_Class.Editable(txtObs)
                Else
                    Common_Class.NoEditable(txtObs)
                End If

            Case "Nota1"
                If bEditable Then
                    Common_Class.Editable(txtNota1)
                Else
                    Common_Class.NoEditable(txtNota1)
                End If

            Case "Nota2"
                If bEditable Then
                    Common_Class.Editable(txtNota2)
                Else
                    Common_Class.NoEditable(txtNota2)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Shows or hides the label and inputs for the field named by Campo. Date boxes are resized,
    ''' 22, 70 when shown and 1, 1 when hidden, rather than hidden. This keeps them rendered so
    ''' their dates still post back and reach AsignaPropiedades.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class, ByVal bVisible As Boolean)

        Select Case _ConfiguracionDocumentoIngreso.Campo

            Case "IDDestino"
                lblDestino.Visible = bVisible
                txtDestinoID.Visible = bVisible
                txtDestinoDesc.Visible = bVisible
                cmdDestino.Visible = bVisible

            Case "DocumentoReferencia"
                lblDocumentoReferencia.Visible = bVisible
                txtDoctoReferencia.Visible = bVisible

            Case "FechaDocumento"
                lblFechaDocumento.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaDocto, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaDocto, 1, 1)
                End If
                cmdFechaDocto.Visible = bVisible

            Case "FechaInicio"
                lblFechaInicio.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaInicio, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaInicio, 1, 1)
                End If
                cmdFechaInicio.Visible = bVisible

            Case "FechaFin"
                lblFechaFin.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaFin, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaFin, 1, 1)
                End If
                cmdFechaFin.Visible = bVisible

            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible

            Case "Nota1"
                lblNota1.Visible = bVisible
                txtNota1.Visible = bVisible

            Case "Nota2"
                lblNota2.Visible = bVisible
                txtNota2.Visible = bVisible

        End Select

    End Sub


    ''' <summary>
    ''' Reads the field configuration rows for the warehouse, company and receipt type in the query
    ''' string and applies each row in turn. Visible "SI" shows the field, and any other value hides
    ''' it. For a visible field, Agrega mode locks it when Editable is "NO" and applies a default
    ''' when one is present, while Modifica mode locks it when Modificable is "NO". Afterwards,
    ''' group labels with no visible member are hidden.
    ''' </summary>
    Private Sub IniciaCamposGrid(ByVal iTipoInicia As Integer)

        Dim _configuracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class
        Dim rsObj As DataSet
        Dim tblObj As DataTable
        Dim rowGrid As Integer = 0

        _configuracionDocumentoIngreso = New ConfiguracionDocumentoIngreso_Class

        _configuracionDocumentoIngreso.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        ' The company here comes from the query string, whereas the rest of the page uses the
        ' session value, so callers must pass IDCompania.
        _configuracionDocumentoIngreso.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        _configuracionDocumentoIngreso.IDTipoIngreso = CInt(Request.QueryString.Get("IDTipoIngreso"))
        _configuracionDocumentoIngreso.Entidad = "DocumentoIngreso"


        rsObj = _configuracionDocumentoIngreso.SeleccionaBuscaGeneral()
        If _configuracionDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, _configuracionDocumentoIngreso.ErrorStr, False)
        Else
            tblObj = rsObj.Tables(0)
            If tblObj.Rows.Count > 0 Then
                For Each myRowDb As DataRow In tblObj.Rows
                    ' rowGrid advances once per loop pass, so it always indexes the same row as
                    ' myRowDb.
                    _configuracionDocumentoIngreso.Campo = tblObj.Rows(rowGrid).Item("Campo")
                    _configuracionDocumentoIngreso.Visible = tblObj.Rows(rowGrid).Item("Visible")
                    _configuracionDocumentoIngreso.Editable = tblObj.Rows(rowGrid).Item("Editable")
                    _configuracionDocumentoIngreso.Modificable = tblObj.Rows(rowGrid).Item("Modificable")
                    ' A database NULL in ValorDefault becomes Nothing, which skips ValorCamposGrid
                    ' below.
                    _configuracionDocumentoIngreso.ValorDefault = IIf(tblObj.Rows(rowGrid).IsNull("ValorDefault"), Nothing, tblObj.Rows(rowGrid).Item("ValorDefault"))

                    If _configuracionDocumentoIngreso.Visible = "SI" Then
                        VisibleCamposGrid(_configuracionDocumentoIngreso, True)
                        If iTipoInicia = TipoInicia.Agrega Then
                            If _configuracionDocumentoIngreso.Editable = "NO" Then
                                EditableCamposGrid(_configuracionDocumentoIngreso, False)
                            Else
                                EditableCamposGrid(_configuracionDocumentoIngreso, True)
                            End If
                            If _configuracionDocumentoIngreso.ValorDefault <> Nothing Then
                                ValorCamposGrid(_configuracionDocumentoIngreso)
                            End If
                        Else
                            If _configuracionDocumentoIngreso.Modificable = "NO" Then
                                EditableCamposGrid(_configuracionDocumentoIngreso, False)
                            Else
                                EditableCamposGrid(_configuracionDocumentoIngreso, True)
                            End If
                        End If
                    Else
                        VisibleCamposGrid(_configuracionDocumentoIngreso, False)
                    End If
                    rowGrid = rowGrid + 1
                Next
            End If

            ' Date boxes are shrunk rather than hidden, so their visibility is judged by size
            ' through TamanoVisible, while the notes use Visible.
            If (Common_Class.TamanoVisible(txtFechaDocto)) Or (Common_Class.TamanoVisible(txtFechaInicio)) Or (Common_Class.TamanoVisible(txtFechaFin)) Then
            Else
                lblFechas.Visible = False
            End If

            If (txtObs.Visible) Or (txtNota1.Visible) Or (txtNota2.Visible) Then
            Else
                lblObsNotas.Visible = False
            End If

        End If

        _configuracionDocumentoIngreso = Nothing

        ' On the error path tblObj is never assigned, so each object is disposed only when it is
        ' not Nothing.
        If rsObj Is Nothing Then
        Else
            rsObj.Dispose()
            rsObj = Nothing
        End If

        If tblObj Is Nothing Then
        Else
            tblObj.Dispose()
            tblObj = Nothing
        End If


    End Sub


    ''' <summary>
    ''' Sends users who fail the page-level check to the invalid-access page. Otherwise it shows the
    ''' accept button according to an extra permission value that differs between edit and add mode,
    ''' shows the delete button according to another, and always shows details. On postbacks the
    ''' cookie is cleared through Seguridad_Class before the check.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As Seguridad_Class
        _Seguridad = New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The same three-part test as Page_Load picks edit mode. A missing parameter compares
            ' as empty text, which is not "0", so it counts toward edit mode.
            If Request.QueryString.Get("IDDocumentoIngreso") <> "0" And Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDTipoIngreso") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13, 3)
            cmdDetalles.Visible = True
        End If
        _Seguridad = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Permissions are checked on every request, but the form is set up only on the first load so
    ''' posted values are not overwritten. Edit mode needs all three query IDs to be non-"0".
    ''' IniciaCamposGrid runs before refreshCampos or InicializaForma so that stored values, or the
    ''' date fallbacks, are applied after the field layout and defaults.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Validar los permisos del usuario
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Request.QueryString.Get("IDDocumentoIngreso") <> "0" And Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDTipoIngreso") <> "0" Then
                IniciaCamposGrid(TipoInicia.Modifica)
                InhabilitaModifica()
                cmdAceptar.Value = "Modificar"
                refreshCampos()
            Else
                IniciaCamposGrid(TipoInicia.Agrega)
                InicializaForma()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the three dates before saving. An empty date skips the format check because its
    ''' flag starts True. The first bad format, checked in document, start and end order, is the
    ''' only error reported. The start-versus-end comparison runs only when both are filled and
    ''' allows equal dates; for example, a start one day after the end is rejected and nothing is
    ''' saved.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Dim fechaDoctoFlg, fechaInicioFlg, fechaFinFlg As Boolean
        Dim fechaInicio, fechaFin As Date
        fechaDoctoFlg = True
        fechaInicioFlg = True
        fechaFinFlg = True

        If txtFechaDocto.Text <> Nothing Then
            fechaDoctoFlg = ValidaFecha(txtFechaDocto.Text.Trim)
        End If

        If txtFechaInicio.Text <> Nothing Then
            fechaInicioFlg = ValidaFecha(txtFechaInicio.Text.Trim)
        End If

        If txtFechaFin.Text <> Nothing Then
            fechaFinFlg = ValidaFecha(txtFechaFin.Text.Trim)
        End If

        If fechaDoctoFlg Then

            If fechaInicioFlg Then

                If fechaFinFlg Then

                    If txtFechaInicio.Text <> Nothing And txtFechaFin.Text <> Nothing Then
                        fechaInicio = ConvierteFecha(txtFechaInicio.Text.Trim)
                        fechaFin = ConvierteFecha(txtFechaFin.Text.Trim)
                        If fechaInicio <= fechaFin Then
                            Actualiza()
                        Else
                            Common_Class.DisplayError(Me, "La fecha de inicio debe ser menor o igual a la fecha fin", False)
                        End If
                    Else
                        Actualiza()
                    End If

                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha fin es incorrecto", False)
                End If

            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de inicio es incorrecto", False)
            End If

        Else
            Common_Class.DisplayError(Me, "El formato de la fecha del documento es incorrecto", False)
        End If

    End Sub

    ''' <summary>
    ''' Deletion runs straight away on the server click; whatever confirmation the delete button
    ''' has, none is made in this handler.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick

        Elimina()

    End Sub


End Class
