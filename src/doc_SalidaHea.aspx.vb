' Drives the add-or-modify screen for the header of an outgoing document, choosing the mode from
' the IDDocumentoSalida, IDBodega and IDTipoSalida query-string values, where "0" means a new
' record. On first load, IniciaCamposGrid reads per-field configuration rows that show, hide, lock
' or pre-fill controls. It then either loads the stored record through refreshCampos or seeds the
' new-record fields through InicializaForma. On accept, cmdAceptar_ServerClick checks the date
' boxes and calls Actualiza, which copies the controls into a DocumentoSalida_Class and adds or
' modifies it, generating a document number when the box is empty. _Err and _ErrorStr carry
' sequence failures from SecuenciaDoctoSalida back to Actualiza, and every request first passes
' the subproject redirect and the permission checks.
Partial Class doc_SalidaHea
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Error flag shared between SecuenciaDoctoSalida, which sets it, and Actualiza, which resets
    ''' it at the start and reads it to decide whether to report the save result.
    ''' </summary>
    Private _Err As Boolean
    ''' <summary>
    ''' Message paired with _Err; it is Nothing whenever _Err is False.
    ''' </summary>
    Private _ErrorStr As String
    '********************************************************************************
    ' Variables de forma
    '********************************************************************************

    Private Enum TipoInicia
        ''' <summary>
        ''' Passed as an Integer to IniciaCamposGrid. Agrega applies each field's Editable setting
        ''' and its default value, while Modifica applies only its Modificable setting.
        ''' </summary>
        Agrega = 0
        Modifica = 1
    End Enum

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs before Page_Load; InitializeComponent has an empty body, so this call has no effect on
    ''' the controls.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'El Diseñador de Web Forms requiere esta llamada.
        InitializeComponent()
    End Sub
    '********************************************************************************
    ' Elimina - Elimina un documento de salida
    '********************************************************************************
    Private Sub Elimina()
        ' Deletes the record named in the query string, not the value in txtDocto. Only on success
        ' does it show the confirmation and send the browser back to the document list.
        Dim DocumentoSalida As New DocumentoSalida_Class

        DocumentoSalida.IDDocumentoSalida = Trim(Request.QueryString.Get("IDDocumentoSalida"))
        DocumentoSalida.Elimina()
        ' The class reports failure through Err and ErrorStr instead of throwing, so the flag must
        ' be read right after Elimina.
        If DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, DocumentoSalida.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Documentos/doc_DoctosSalida.aspx")
        End If
        DocumentoSalida = Nothing
    End Sub
    '********************************************************************************
    ' MuestraDetalles - Redirige a los detalles de asignación de salida
    '********************************************************************************
    Private Sub MuestraDetalles()
        ' Used after a successful add, so the number just generated or typed in txtDocto becomes
        ' the IDDocumentoSalida of the details page.
        Response.Redirect("/LORSANIX/Documentos/doc_SalidaDet.aspx?IDDocumentoSalida=" + Trim(txtDocto.Text))
    End Sub
    '********************************************************************************
    ' SecuenciaDoctoSalida - Obtiene la secuencia para el doctode salida
    '********************************************************************************
    Private Function SecuenciaDoctoSalida() As String
        ' The sequence is scoped by warehouse and company, both taken from the form boxes, so
        ' those boxes must be filled before this is called.
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoSalida)
        Dim sRegresa As String

        Secuencia.IDBodega = txtBodegaID.Text
        Secuencia.IDCompania = txtCompaniaID.Text
        ' The returned text is passed back even when Err is set, so callers must test _Err before
        ' trusting it.
        sRegresa = Secuencia.GeneraSecuencia()
        If Secuencia.Err Then
            ' Each call overwrites the shared error state, so only the latest sequence request is
            ' reflected.
            _Err = True
            _ErrorStr = Secuencia.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing
        End If
        Secuencia = Nothing

        Return sRegresa
    End Function
    '********************************************************************************
    ' AsignaPropiedades - Asigna propiedades de DocumentoSalida
    '********************************************************************************
    Private Sub AsignaPropiedades(ByVal _DocumentoSalida As DocumentoSalida_Class)
        ' Copies every form box into the class. The document number, destination, origin, product
        ' and text fields are trimmed, while warehouse, company, exit type, back-order type,
        ' reference and alternative document are copied as typed.
        _DocumentoSalida.IDDocumentoSalida = txtDocto.Text.Trim
        _DocumentoSalida.IDBodega = txtBodegaID.Text
        _DocumentoSalida.IDCompania = txtCompaniaID.Text
        _DocumentoSalida.IDTipoSalida = txtTipoSalidaID.Text
        _DocumentoSalida.IDDestino = txtDestinoID.Text.Trim
        _DocumentoSalida.IDOrigen = txtOrigenID.Text.Trim
        _DocumentoSalida.IDProducto = txtProductoID.Text.Trim
        _DocumentoSalida.IDPrioridad = SSi(txtPrioridadID.Text, Nothing, txtPrioridadID.Text)
        _DocumentoSalida.IDTipoBackOrder = txtTipoBackOrderID.Text
        _DocumentoSalida.Cantidad = SSi(txtCantidad.Text, Nothing, txtCantidad.Text)
        _DocumentoSalida.DocumentoReferencia = txtDoctoReferencia.Text
        _DocumentoSalida.DocumentoAlternativo = txtDoctoAlternativo.Text
        _DocumentoSalida.FechaDocumento = ConvierteFecha(txtFechaDocto.Text)
        _DocumentoSalida.FechaFin = ConvierteFecha(txtFechaFin.Text)
        _DocumentoSalida.FechaInicio = ConvierteFecha(txtFechaInicio.Text)
        ' An empty expiry box leaves FechaCaducidad at whatever value the class starts with,
        ' instead of converting empty text.
        If txtFechaCaducidad.Text <> Nothing Then
            _DocumentoSalida.FechaCaducidad = ConvierteFecha(txtFechaCaducidad.Text)
        End If
        ' Free-text fields and the destination client ID are trimmed and then passed through
        ' BuscaEliminaCadena together with a single quote.
        _DocumentoSalida.Observacion = BuscaEliminaCadena("'", txtObs.Text.Trim)
        _DocumentoSalida.Nota1 = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        _DocumentoSalida.Nota2 = BuscaEliminaCadena("'", txtNota2.Text.Trim)
        _DocumentoSalida.IDClienteDestino = BuscaEliminaCadena("'", txtClienteDestinoID.Text.Trim)
        ' Any non-numeric text, including an empty box, gives Nothing. For example, "12" is kept
        ' and "A1" becomes Nothing.
        _DocumentoSalida.IDRuta = IIf(Not IsNumeric(txtRutaID.Text), Nothing, txtRutaID.Text)
    End Sub
    '********************************************************************************
    ' Actualiza. Actualiza la información
    '********************************************************************************
    Public Sub Actualiza()
        ' Builds the record from the controls, then takes one of three paths: generate a number
        ' and add, add with the typed number, or modify the record named in the query string. It
        ' reports the outcome afterwards.
        Dim DocumentoSalida As New DocumentoSalida_Class

        ' Clears any error left by an earlier call so that only failures from this save are seen
        ' below.
        _Err = False
        _ErrorStr = Nothing
        ' Filled before branching, so IDDocumentoSalida first holds the box text and is
        ' overwritten below by the generated number or by the query-string ID.
        AsignaPropiedades(DocumentoSalida)

        ' Only IDDocumentoSalida decides add versus modify here, unlike Page_Load, which tests
        ' three parameters.
        If Request.QueryString.Get("IDDocumentoSalida") = "0" Then
            If txtDocto.Text = Nothing Then
                ' The box receives the generated value before the error check, so it holds
                ' whatever GeneraSecuencia returned even when that failed.
                txtDocto.Text = SecuenciaDoctoSalida()
                If Not _Err Then
                    DocumentoSalida.IDDocumentoSalida = Trim(txtDocto.Text)
                    DocumentoSalida.Agrega()
                Else
                    Common_Class.DisplayError(Me, _ErrorStr)
                End If
            Else
                ' A number typed by the user is used as is, already trimmed by AsignaPropiedades.
                DocumentoSalida.Agrega()
            End If
        Else
            ' In modify mode the key comes from the query string. InhabilitaModifica locks
            ' txtDocto, so the box and the key stay in step.
            DocumentoSalida.IDDocumentoSalida = Trim(Request.QueryString.Get("IDDocumentoSalida"))
            DocumentoSalida.Modifica()
        End If

        ' When sequence generation failed, its error was already shown and nothing else is
        ' reported. Otherwise, a class error is shown, a successful add moves on to the details
        ' page, and a successful modify shows a message and enables delete and details.
        If Not _Err Then
            If DocumentoSalida.Err Then
                Common_Class.DisplayError(Me, DocumentoSalida.ErrorStr)
            ElseIf Not _Err And Request.QueryString.Get("IDDocumentoSalida") = "0" Then
                MuestraDetalles()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                cmdBorrar.Disabled = False
                cmdDetalles.Disabled = False
            End If
        End If

        DocumentoSalida = Nothing

    End Sub
    '********************************************************************************
    ' AsignaControles - Asigna propiedades de DocumentoSalida a los controles
    '********************************************************************************
    Private Sub AsignaControles(ByVal _DocumentoSalida As DocumentoSalida_Class)
        ' Nothing for a DateTime is its default value, which serves below as the "no expiry date"
        ' marker.
        Dim FechaDefault As DateTime = Nothing

        ' Copies the loaded record into the form boxes, the reverse of AsignaPropiedades.
        ' Description boxes are filled from the Nombre properties, and empty markers are turned
        ' into blank boxes.
        txtDocto.Text = _DocumentoSalida.IDDocumentoSalida
        txtBodegaID.Text = _DocumentoSalida.IDBodega
        txtBodegaDesc.Text = _DocumentoSalida.NombreBodega
        txtCompaniaID.Text = _DocumentoSalida.IDCompania
        txtCompaniaDesc.Text = _DocumentoSalida.NombreCompania
        txtTipoSalidaID.Text = _DocumentoSalida.IDTipoSalida
        txtTipoSalidaDesc.Text = _DocumentoSalida.NombreTipoSalida
        txtProductoDesc.Text = _DocumentoSalida.NombreProducto
        txtDestinoID.Text = _DocumentoSalida.IDDestino
        txtDestinoDesc.Text = _DocumentoSalida.NombreDestino
        txtOrigenID.Text = _DocumentoSalida.IDOrigen
        txtOrigenDesc.Text = _DocumentoSalida.NombreOrigen
        txtProductoID.Text = _DocumentoSalida.IDProducto
        txtProductoDesc.Text = _DocumentoSalida.NombreProducto
        txtPrioridadID.Text = SSi(_DocumentoSalida.IDPrioridad, 0, _DocumentoSalida.IDPrioridad)
        txtPrioridadDesc.Text = IIf(_DocumentoSalida.NombrePrioridad = Nothing, Nothing, _DocumentoSalida.NombrePrioridad)
        txtTipoBackOrderID.Text = _DocumentoSalida.IDTipoBackOrder
        txtTipoBackOrderDesc.Text = _DocumentoSalida.NombreTipoBackOrder
        txtDoctoReferencia.Text = _DocumentoSalida.DocumentoReferencia
        txtDoctoAlternativo.Text = _DocumentoSalida.DocumentoAlternativo
        ' A quantity of 0 is shown as an empty box rather than "0".
        txtCantidad.Text = IIf(_DocumentoSalida.Cantidad = 0, Nothing, _DocumentoSalida.Cantidad)
        txtFechaDocto.Text = ConvierteFecha(_DocumentoSalida.FechaDocumento)
        ' A default DateTime shows as an empty box. IIf evaluates both branches, so ConvierteFecha
        ' still runs for the default date.
        txtFechaCaducidad.Text = IIf(_DocumentoSalida.FechaCaducidad = FechaDefault, Nothing, ConvierteFecha(_DocumentoSalida.FechaCaducidad))
        txtFechaInicio.Text = ConvierteFecha(_DocumentoSalida.FechaInicio)
        txtFechaFin.Text = ConvierteFecha(_DocumentoSalida.FechaFin)
        txtObs.Text = _DocumentoSalida.Observacion
        txtNota1.Text = _DocumentoSalida.Nota1
        txtNota2.Text = _DocumentoSalida.Nota2
        txtClienteDestinoID.Text = _DocumentoSalida.IDClienteDestino
        txtClienteDestinoDesc.Text = _DocumentoSalida.NombreClienteDestino
        txtRutaID.Text = _DocumentoSalida.IDRuta

    End Sub
    '********************************************************************************
    ' RefreshCampos - Carga los controles del formulario
    '********************************************************************************
    Private Sub refreshCampos()
        ' Loads the record whose ID comes from the trimmed query string. The accept, delete and
        ' details buttons are enabled only when the load succeeds; on error they keep their
        ' earlier state.
        Dim DocumentoSalida As New documentoSalida_Class

        DocumentoSalida.IDDocumentoSalida = Request.QueryString.Get("IDDocumentoSalida").Trim
        DocumentoSalida.SeleccionaProceso()
        If DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, DocumentoSalida.ErrorStr)
        Else
            AsignaControles(DocumentoSalida)
            cmdAceptar.Disabled = False
            cmdBorrar.Disabled = False
            cmdDetalles.Disabled = False
        End If
        DocumentoSalida = Nothing

    End Sub
    '********************************************************************************
    ' InicializaForma - Incializa la forma para un nuevo registro
    '********************************************************************************
    Private Sub InicializaForma()
        ' Add-mode setup. Warehouse and exit type come from the query string and are locked with
        ' their lookup buttons hidden, and the company code and description come from the session.
        Dim FechaActual As DateTime

        txtBodegaID.Text = Request.QueryString.Get("IDBodega")
        ' The warehouse description is looked up through Bodega_Class.readIndex using the ID just
        ' copied from the query string.
        txtBodegaDesc.Text = Bodega_Class.readIndex(txtBodegaID.Text)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtBodegaID)
        txtCompaniaID.Text = Session.Item("Cia")
        txtCompaniaDesc.Text = Session.Item("CiaDesc")

        txtTipoSalidaID.Text = Request.QueryString.Get("IDTipoSalida")
        txtTipoSalidaDesc.Text = Request.QueryString.Get("NombreTipoSalida")
        cmdTipoSalida.Visible = False
        Common_Class.NoEditable(txtTipoSalidaID)

        ' Dates are filled only when still empty, so defaults written earlier by IniciaCamposGrid
        ' are kept. Opened on day D, both the document and start dates get D and the end date gets
        ' D plus one day.
        FechaActual = Date.Today
        If txtFechaDocto.Text = Nothing Then txtFechaDocto.Text = ConvierteFecha(FechaActual)
        If txtFechaInicio.Text = Nothing Then txtFechaInicio.Text = ConvierteFecha(FechaActual)
        If txtFechaFin.Text = Nothing Then txtFechaFin.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, FechaActual))
    End Sub
    '********************************************************************************
    ' InhabilitaModifica. Inhabilita los elementos de la forma que no se pueden 
    'modificar
    '********************************************************************************
    Private Sub InhabilitaModifica()
        ' In modify mode delete is enabled and the document number is locked, because Actualiza
        ' saves by the query-string ID and a changed box would not match it.
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtDocto)
    End Sub
    '********************************************************************************
    ' ValorDefaultFecha - Dado un valor default tipo fecha regresa un datetime con esa 
    ' fecha
    '********************************************************************************
    Private Function ValorDefaultFecha(ByVal ValorDefault As String) As DateTime
        ' Reads a default of the form operand,amount,unit through three successive
        ' ObtieneSubCadena calls with a comma separator. If any part is empty, the result stays
        ' the default DateTime. For example, "Hoy,2,Dia" gives today plus two days.
        Dim FechaDefault As DateTime = Nothing
        Dim SuboperandoFecha As String

        SuboperandoFecha = ObtieneSubCadena(ValorDefault, ",")
        If SuboperandoFecha <> Nothing Then
            Dim CantidadFecha As String

            CantidadFecha = ObtieneSubCadena(ValorDefault, ",")
            If CantidadFecha <> Nothing Then
                Dim UnidadFecha As String

                UnidadFecha = ObtieneSubCadena(ValorDefault, ",")
                If UnidadFecha <> Nothing Then
                    ' Se definieron los tres elementos de la fecha. Se
                    ' procesa la fecha
                    If SuboperandoFecha = "Hoy" Then
                        ' Only the operand "Hoy" sets a base date. Any other operand leaves the
                        ' offset applied to the default DateTime value.
                        FechaDefault = Date.Today
                    End If
                    ' CDbl throws InvalidCastException for a non-numeric amount. A unit other than
                    ' Dia, Mes or Anio applies no offset, so "Hoy,5,Semana" returns today.
                    If UnidadFecha = "Dia" Then
                        FechaDefault = DateAdd(DateInterval.Day, CDbl(CantidadFecha), FechaDefault)
                    ElseIf UnidadFecha = "Mes" Then
                        FechaDefault = DateAdd(DateInterval.Month, CDbl(CantidadFecha), FechaDefault)
                    ElseIf UnidadFecha = "Anio" Then
                        FechaDefault = DateAdd(DateInterval.Year, CDbl(CantidadFecha), FechaDefault)
                    End If

                End If
            End If
        End If
        Return FechaDefault
    End Function
    '********************************************************************************
    ' Valor defaults para campos de grid
    '********************************************************************************
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)
        ' Writes the configured default into the box that matches Campo; a Campo with no case here
        ' is ignored. Every case works out the same way: the literal "NULL" ends as an empty box
        ' and any other value is copied verbatim, so "NULL" is written, detected and then replaced
        ' with Nothing.
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "IDOrigen"
                txtOrigenID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtOrigenID.Text = "NULL" Then
                    txtOrigenID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If

            Case "IDProducto"
                txtProductoID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtProductoID.Text = "NULL" Then
                    txtProductoID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If

            Case "IDPrioridad"
                txtPrioridadID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtPrioridadID.Text = "NULL" Then
                    txtPrioridadID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If

            Case "Cantidad"
                txtCantidad.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtCantidad.Text = "NULL" Then
                    txtCantidad.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If

            Case "DocumentoReferencia"
                txtDoctoReferencia.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtDoctoReferencia.Text = "NULL" Then
                    txtDoctoReferencia.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If


            Case "DocumentoAlternativo"
                txtDoctoAlternativo.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtDoctoAlternativo.Text = "NULL" Then
                    txtDoctoAlternativo.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If


            ' Date fields go through ValorDefaultFecha. The returned DateTime is assigned directly
            ' to the box, so Visual Basic's default date-to-text conversion is used rather than
            ' ConvierteFecha.
            Case "FechaDocumento"
                Dim sFechaDefault As String

                sFechaDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If sFechaDefault = "NULL" Then
                    sFechaDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
                ' A missing or "NULL" default leaves the date box untouched by leaving the whole
                ' method, which is possible because nothing follows the Select.
                If sFechaDefault = Nothing Then Exit Sub
                txtFechaDocto.Text = ValorDefaultFecha(sFechaDefault)

            Case "FechaCaducidad"
                Dim sFechaDefault As String

                sFechaDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If sFechaDefault = "NULL" Then
                    sFechaDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
                If sFechaDefault = Nothing Then Exit Sub
                txtFechaCaducidad.Text = ValorDefaultFecha(sFechaDefault)

            Case "FechaInicio"
                Dim sFechaDefault As String

                sFechaDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If sFechaDefault = "NULL" Then
                    sFechaDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
                If sFechaDefault = Nothing Then Exit Sub
                txtFechaInicio.Text = ValorDefaultFecha(sFechaDefault)

            Case "FechaFin"
                Dim sFechaDefault As String

                sFechaDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If sFechaDefault = "NULL" Then
                    sFechaDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
                If sFechaDefault = Nothing Then Exit Sub
                txtFechaFin.Text = ValorDefaultFecha(sFechaDefault)

            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtObs.Text = "NULL" Then
                    txtObs.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If


            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtNota1.Text = "NULL" Then
                    txtNota1.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If

            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                    Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtNota2.Text = "NULL" Then
                    txtNota2.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If

            Case "IDClienteDestino"
                txtClienteDestinoID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, _
                   Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtClienteDestinoID.Text = "NULL" Then
                    txtClienteDestinoID.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", _
                        Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If

        End Select
    End Sub
    '********************************************************************************
    ' EditableCamposGrid - Hace editables los campos del grid
    '********************************************************************************
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bEditable As Boolean)
        ' Switches a field between editable and locked through Common_Class. Where a field has a
        ' lookup or calendar button, that button is shown or hidden with it. IniciaCamposGrid
        ' calls this after VisibleCamposGrid, so this call decides the final button visibility of
        ' a shown field.
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "IDOrigen"
                If bEditable Then
                    Common_Class.Editable(txtOrigenID)
                    cmdOrigen.Visible = True
                Else
                    Common_Class.NoEditable(txtOrigenID)
                    cmdOrigen.Visible = False
                End If

            Case "IDProducto"
                If bEditable Then
                    Common_Class.Editable(txtProductoID)
                    cmdProducto.Visible = True
                Else
                    Common_Class.NoEditable(txtProductoID)
                    cmdProducto.Visible = False
                End If

            Case "IDPrioridad"
                If bEditable Then
                    Common_Class.Editable(txtPrioridadID)
                    cmdPrioridad.Visible = True
                Else
                    Common_Class.NoEditable(txtPrioridadID)
                    cmdPrioridad.Visible = False
                End If

            ' Quantity, reference, alternative document and note fields have no companion button,
            ' so only the box is toggled.
            Case "Cantidad"
                If bEditable Then
                    Common_Class.Editable(txtCantidad)
                Else
                    Common_Class.NoEditable(txtCantidad)
                End If


            Case "DocumentoReferencia"
                If bEditable Then
                    Common_Class.Editable(txtDoctoReferencia)
                Else
                    Common_Class.NoEditable(txtDoctoReferencia)
                End If


            Case "DocumentoAlternativo"
                If bEditable Then
                    Common_Class.Editable(txtDoctoAlternativo)
                Else
                    Common_Class.NoEditable(txtDoctoAlternativo)
                End If


            Case "FechaDocumento"
                If bEditable Then
                    Common_Class.Editable(txtFechaDocto)
                    cmdFechaDocto.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaDocto)
                    cmdFechaDocto.Visible = False
                End If

            Case "FechaCaducidad"
                If bEditable Then
                    Common_Class.Editable(txtFechaCaducidad)
                    cmdFechaCaducidad.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaCaducidad)
                    cmdFechaCaducidad.Visible = False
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


            Case "IDClienteDestino"
                If bEditable Then
                    Common_Class.Editable(txtClienteDestinoID)
                    cmdClienteDestino.Visible = True
                Else
                    Common_Class.NoEditable(txtClienteDestinoID)
                    cmdClienteDestino.Visible = False
                End If

        End Select
    End Sub
    '********************************************************************************
    ' VisibleCamposGrid - Hace Visible o no los campos del grid
    '********************************************************************************
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bVisible As Boolean)
        ' Shows or hides a field's label, boxes and button together. A Campo with no case,
        ' including the empty string, changes nothing.
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "IDClienteDestino"
                lblClienteDestino.Visible = bVisible
                txtClienteDestinoID.Visible = bVisible
                txtClienteDestinoDesc.Visible = bVisible
                cmdClienteDestino.Visible = bVisible
            Case "IDOrigen"
                lblOrigen.Visible = bVisible
                txtOrigenID.Visible = bVisible
                txtOrigenDesc.Visible = bVisible
                cmdOrigen.Visible = bVisible

            Case "IDProducto"
                lblProducto.Visible = bVisible
                txtProductoID.Visible = bVisible
                txtProductoDesc.Visible = bVisible
                cmdProducto.Visible = bVisible

            Case "IDPrioridad"
                lblPrioridad.Visible = bVisible
                txtPrioridadID.Visible = bVisible
                txtPrioridadDesc.Visible = bVisible
                cmdPrioridad.Visible = bVisible

            Case "Cantidad"
                lblCantidad.Visible = bVisible
                txtCantidad.Visible = bVisible

            Case "DocumentoReferencia"
                lblDocumentoReferencia.Visible = bVisible
                txtDoctoReferencia.Visible = bVisible


            Case "DocumentoAlternativo"
                lblDocumentoAlternativo.Visible = bVisible
                txtDoctoAlternativo.Visible = bVisible


            Case "FechaDocumento"
                lblFechaDocumento.Visible = bVisible
                If bVisible Then
                    ' Date boxes are shrunk to 1 by 1 rather than given Visible False. A server
                    ' control with Visible False is not rendered at all, while a shrunken one
                    ' stays on the page and keeps its value.
                    Common_Class.CambioTamano(txtFechaDocto, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaDocto, 1, 1)
                End If
                cmdFechaDocto.Visible = bVisible

            Case "FechaCaducidad"
                lblFechaCaducidad.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaCaducidad, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaCaducidad, 1, 1)
                End If
                cmdFechaCaducidad.Visible = bVisible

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

            Case ""
        End Select
    End Sub
    '********************************************************************************
    ' IniciaCamposGrid - Construye los campos del DataGrid
    '********************************************************************************
    Private Sub IniciaCamposGrid(ByVal iTipoInicia As Integer)
        ' Applies the per-field configuration for this warehouse, company and exit type. Each row
        ' is loaded into one reused ConfiguracionDocumentoSalida_Class object and then passed to
        ' the visibility, editability and default helpers in turn.
        Dim ds As DataSet
        Dim ConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        Dim dt As DataTable
        Dim iCampo As Integer = 0

        ConfiguracionDocumentoSalida.IDBodega = Request.QueryString.Get("IDBodega")
        ConfiguracionDocumentoSalida.IDCompania = Session.Item("Cia")
        ConfiguracionDocumentoSalida.IDTipoSalida = Request.QueryString.Get("IDTipoSalida")
        ' The configuration is filtered to the DocumentoSalida entity, alongside the warehouse,
        ' company and exit type set above.
        ConfiguracionDocumentoSalida.Entidad = "DocumentoSalida"

        ds = ConfiguracionDocumentoSalida.SeleccionaBuscaGeneral()
        If ConfiguracionDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, ConfiguracionDocumentoSalida.ErrorStr)
        Else
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    ' iCampo starts at 0 and rises once per row, so it always points at the same
                    ' row as dr.
                    ConfiguracionDocumentoSalida.Campo = dt.Rows(iCampo).Item("Campo")
                    ConfiguracionDocumentoSalida.Visible = dt.Rows(iCampo).Item("Visible")
                    ConfiguracionDocumentoSalida.Editable = dt.Rows(iCampo).Item("Editable")
                    ConfiguracionDocumentoSalida.Modificable = dt.Rows(iCampo).Item("Modificable")
                    ' A database null becomes Nothing, which the "<> Nothing" test below treats as
                    ' having no default.
                    ConfiguracionDocumentoSalida.ValorDefault = IIf(dt.Rows(iCampo).IsNull("ValorDefault"), _
                        Nothing, dt.Rows(iCampo).Item("ValorDefault"))

                    ' Only the exact text "SI" shows a field, and only the exact text "NO" locks
                    ' one. Any other value hides the field in the first test and leaves it
                    ' editable in the second.
                    If ConfiguracionDocumentoSalida.Visible = "SI" Then
                        VisibleCamposGrid(ConfiguracionDocumentoSalida, True)

                        ' Defaults are applied only for new records, so a stored value loaded
                        ' later by refreshCampos is never overwritten by configuration.
                        If iTipoInicia = TipoInicia.Agrega Then
                            If ConfiguracionDocumentoSalida.Editable = "NO" Then
                                EditableCamposGrid(ConfiguracionDocumentoSalida, False)
                            Else
                                EditableCamposGrid(ConfiguracionDocumentoSalida, True)
                            End If
                            If ConfiguracionDocumentoSalida.ValorDefault <> Nothing Then
                                ValorCamposGrid(ConfiguracionDocumentoSalida)
                            End If
                        Else
                            If ConfiguracionDocumentoSalida.Modificable = "NO" Then
                                EditableCamposGrid(ConfiguracionDocumentoSalida, False)
                            Else
                                EditableCamposGrid(ConfiguracionDocumentoSalida, True)
                            End If
                        End If
                    Else
                        VisibleCamposGrid(ConfiguracionDocumentoSalida, False)
                    End If

                    iCampo += 1
                Next
            End If

            ' Date boxes are hidden by size rather than by Visible, so TamanoVisible is used to
            ' decide whether the shared dates heading is still needed.
            If Not (Common_Class.TamanoVisible(txtFechaDocto) Or Common_Class.TamanoVisible(txtFechaInicio) Or Common_Class.TamanoVisible(txtFechaFin)) Then
                lblFechas.Visible = False
            End If
            ' The observations and notes heading is hidden when all three of its boxes are hidden.
            If Not (txtObs.Visible Or txtNota1.Visible Or txtNota2.Visible) Then
                lblObsNotas.Visible = False
            End If
        End If
        ConfiguracionDocumentoSalida = Nothing
        ' On a configuration error dt is never assigned, so each object is checked before it is
        ' disposed.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub
    '********************************************************************************
    ' ValidaPermisos - Deshabilita los botones de acuerdo a los permisos del usuario
    '********************************************************************************
    Private Sub ValidaPermisos()
        ' On a postback the security cookie is first removed through Seguridad.EliminaCookie, and
        ' only then is access validated.
        Dim Seguridad As New Seguridad_Class
        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If
        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), Seguridad_Class.Aplicacion.LORSANIX, _
            Seguridad_Class.Modulo.Documentos, Seguridad_Class.Forma.DoctosSalida) Then
            ' Without access to the form, the user is sent to the invalid-access page before any
            ' other setup runs.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The mode test repeats the one in Page_Load. A missing parameter compares as an empty
            ' string, not "0", so it counts toward modify mode. The accept button then needs the
            ' Modifica right, and otherwise the Agrega right.
            If Request.QueryString.Get("IDDocumentoSalida") <> "0" And _
                Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDTipoSalida") <> "0" Then
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), Seguridad_Class.Aplicacion.LORSANIX, _
                    Seguridad_Class.Modulo.Documentos, Seguridad_Class.Forma.DoctosSalida, Seguridad_Class.Funcion.Modifica)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), Seguridad_Class.Aplicacion.LORSANIX, _
                     Seguridad_Class.Modulo.Documentos, Seguridad_Class.Forma.DoctosSalida, Seguridad_Class.Funcion.Agrega)
            End If
            ' Delete requires the Borra right. The details button is shown to anyone with form
            ' access, but refreshCampos and Actualiza control whether it is enabled.
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), Seguridad_Class.Aplicacion.LORSANIX, _
                Seguridad_Class.Modulo.Documentos, Seguridad_Class.Forma.DoctosSalida, Seguridad_Class.Funcion.Borra)
            cmdDetalles.Visible = True
        End If

        Seguridad = Nothing
    End Sub
    '*****************************************************************************
    ' Rutinas de Formulario
    '*****************************************************************************
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        VerificaSubproyecto()
        ValidaPermisos()
        If Not Me.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Request.QueryString.Get("IDDocumentoSalida") <> "0" And _
                Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDTipoSalida") <> "0" Then

                ' In modify mode the fields are locked according to configuration, the number box
                ' is locked, the button is relabelled "Modificar", and then the stored record is
                ' loaded into the boxes.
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
    ''' Checks every non-empty date box with ValidaFecha; an empty box counts as valid. Only the
    ''' first failing date is reported, in the order document, expiry, start, end.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim bValidaFechaDocto As Boolean = True
        Dim bValidaFechaCaducidad As Boolean = True
        Dim bValidaFechaInicio As Boolean = True
        Dim bValidaFechaFin As Boolean = True
        Dim FechaInicio As DateTime
        Dim FechaFin As DateTime

        If Me.txtFechaDocto.Text <> Nothing Then bValidaFechaDocto = ValidaFecha(txtFechaDocto.Text.Trim)
        If Me.txtFechaCaducidad.Text <> Nothing Then bValidaFechaCaducidad = ValidaFecha(txtFechaCaducidad.Text.Trim)
        If Me.txtFechaInicio.Text <> Nothing Then bValidaFechaInicio = ValidaFecha(txtFechaInicio.Text.Trim)
        If Me.txtFechaFin.Text <> Nothing Then bValidaFechaFin = ValidaFecha(txtFechaFin.Text.Trim)

        If bValidaFechaDocto Then
            If bValidaFechaCaducidad Then
                If bValidaFechaInicio Then
                    If bValidaFechaFin Then
                        ' The range is checked only when both start and end are present, and equal
                        ' dates pass. Start D with end D saves, while start D+1 with end D shows
                        ' an error.
                        If Me.txtFechaInicio.Text <> Nothing And Me.txtFechaFin.Text <> Nothing Then
                            FechaInicio = ConvierteFecha(txtFechaInicio.Text.Trim)
                            FechaFin = ConvierteFecha(txtFechaFin.Text.Trim)
                            If FechaInicio <= FechaFin Then
                                Actualiza()
                            Else
                                Common_Class.DisplayError(Me, "La fecha de inicio debe ser menor o igual a la fecha fin")
                            End If
                        Else
                            Actualiza()
                        End If
                    Else
                        Common_Class.DisplayError(Me, "El formato de la fecha fin es incorrecto")
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de inicio es incorrecto")
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecto")
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha del documento es incorrecto")
        End If
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        ' Deletion goes through Elimina, which uses the query-string ID.
        Elimina()
    End Sub
    Private Sub VerificaSubproyecto()
        Dim comun As New common_Class
        ' Redirige a una página específica para el subproyecto
        If Common_Class.ObtieneSubProyecto(Session.Item("Cia")) = "LORMETIX" Then
            ' For the one subproject value tested above, exit type "99" is sent to a separate
            ' report page before the permission checks in Page_Load run.
            If Request.QueryString("IDTipoSalida") = "99" Then
                Response.Redirect("/LORSANIX/WebServices/Proyectos/Rep_InventarioSugerido.aspx")
            End If
        End If
    End Sub

End Class
