' Drives a Web Forms page that creates or edits one shipment header: a query-string IDEmbarque of
' "0" means a new record, and any other value means an existing one. On first load it checks
' permissions and reads field-configuration rows for the warehouse, company and shipment type.
' Those rows decide which fields are shown, which can be edited and, for new records only, what
' they start with. On accept the dates are checked and Actualiza copies the controls into an
' Embarque_Class. A new header may get a generated number, is inserted with a default detail row,
' and then the page redirects to the detail page; an existing header is modified in place. The
' helper steps report failure through the shared _Err/_ErrorStr fields, which Actualiza resets and
' reads after each helper call.
Imports System.Web
Imports System.Web.UI

Public Class sld_ArmaEmbarqueHea
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    
#Region " Enumeraciones "
    ''' <summary>
    ''' Creado is stamped as the state of the default detail row that is created together with a new
    ''' header.
    ''' </summary>
    Private Enum EstadoEmbarque As Integer
        Creado = 1
    End Enum

    ''' <summary>
    ''' Consolidado is the grouping type DetalleEmbarque falls back to when the configuration yields
    ''' 0.
    ''' </summary>
    Private Enum TipoAgrupacion As Integer
        Consolidado = 1
    End Enum

    ''' <summary>
    ''' In IniciaCamposGrid, Agrega makes the Editable column govern edit state and applies
    ''' configured defaults. Modifica uses the Modificable column and applies no defaults.
    ''' </summary>
    Private Enum TipoInicia As Integer
        Agrega = 0
        Modifica = 1
    End Enum
#End Region

#Region "Declaraciones"
    ''' <summary>
    ''' Shared error slot written by SecuenciaEmbarque and DetalleEmbarque and read by their callers
    ''' right after each call. A later helper call overwrites it, so it holds only the most recent
    ''' step's outcome.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

#End Region

#Region "Elimina"

    ''' <summary>
    ''' Deletes the shipment whose id comes from the query string, not from the text box. Only on
    ''' success does it show the confirmation and redirect to the shipment list; on failure the page
    ''' stays put and shows the error.
    ''' </summary>
    Private Sub Elimina()
        Dim _Embarque As New Embarque_Class

        _Embarque.IDEmbarque = Trim(Page.Request.QueryString.Get("IDEmbarque"))
        _Embarque.Elimina()

        If _Embarque.Err Then
            Common_Class.DisplayError(Me, _Embarque.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Salidas/sld_Embarques.aspx")
        End If

        _Embarque = Nothing
    End Sub

#End Region

#Region "ShowDetalles"

    ''' <summary>
    ''' Sends the user to the detail page for the header just saved. The CLng/CInt round trips
    ''' normalise the numbers, so " 007" in the warehouse box becomes "7" in the URL; text that is
    ''' not numeric makes the conversion throw before any redirect.
    ''' </summary>
    Private Sub ShowDetalles()

        Response.Redirect("/LORSANIX/Salidas/sld_DetalleEmbarque.aspx?" + _
                                    "EmbarqueID=" + txtEmbarque.Text.Trim + _
                                    "&BodegaID=" + CStr(CLng(txtBodegaID.Text)) + _
                                    "&TipoEmbarqueID=" + CStr(CInt(txtTipoEmbarqueID.Text)))
    End Sub

#End Region

#Region "Secuencia"
    ''' <summary>
    ''' Asks Secuencia_Class for the next shipment number, scoped by the warehouse and company in
    ''' the text boxes. The return value is passed back even when generation failed, so callers must
    ''' test _Err before trusting it.
    ''' </summary>
    Private Function SecuenciaEmbarque() As String
        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmbarque)

        _Secuencia.IDBodega = CLng(txtBodegaID.Text)
        _Secuencia.IDCompania = CLng(txtCompaniaID.Text)
        SecuenciaEmbarque = _Secuencia.GeneraSecuencia()

        If _Secuencia.Err Then
            _Err = True
            _ErrorStr = _Secuencia.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing
        End If

        _Secuencia = Nothing
    End Function
#End Region

#Region "DetalleEmbarque"

    ''' <summary>
    ''' Inserts detail row 1 for the header in txtEmbarque. Each setting is read as a configured
    ''' default keyed by warehouse, company, shipment type, entity "DetalleEmbarque" and field name,
    ''' and fixed fallbacks then fill the gaps. Agrega calls it only after the header insert
    ''' succeeded, because the detail refers to that header id.
    ''' </summary>
    Private Sub DetalleEmbarque()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        _DetalleEmbarque.IDEmbarque = txtEmbarque.Text.Trim
        ' The detail number is fixed at 1, since this is the first detail row created for a new
        ' header.
        _DetalleEmbarque.IDDetalleEmbarque = 1
        _DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Creado

        _DetalleEmbarque.IDTipoAgrupacion = _
            CInt(ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "IDTipoAgrupacion"))
        _DetalleEmbarque.IDTipoSecuenciaCarga = _
            CInt(ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "IDTipoSecuenciaCarga"))
        _DetalleEmbarque.CargaPiso = _
            ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "CargaPiso")
        _DetalleEmbarque.CargaCamion = _
            ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "CargaCamion")
        _DetalleEmbarque.AplicaSurtidoConsolidado = _
            ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "AplicaSurtidoConsolidado")
        _DetalleEmbarque.CierraEmbarqueAutomatico = _
            ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "CierraEmbarqueAutomatico")
        _DetalleEmbarque.Observacion = _
            ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "Observacion")

        _DetalleEmbarque.Nota1 = _
            ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "Nota1")

        _DetalleEmbarque.Nota2 = _
            ConfiguracionDocumentoEmbarque_Class.readValorDefault(CLng(txtBodegaID.Text), _
                                                                            CLng(txtCompaniaID.Text), _
                                                                            CInt(txtTipoEmbarqueID.Text), _
                                                    "DetalleEmbarque", "Nota2")
        ' A grouping type of 0 means none is configured. Grouping is then forced to Consolidado
        ' and the load-sequence type to 0, even if a sequence type was configured, so the two stay
        ' consistent.
        If _DetalleEmbarque.IDTipoAgrupacion = 0 Then
            _DetalleEmbarque.IDTipoAgrupacion = TipoAgrupacion.Consolidado
            _DetalleEmbarque.IDTipoSecuenciaCarga = 0
        End If

        ' VB treats a string equal to Nothing as true for both Nothing and "", so an empty
        ' configured value also gets the "SI"/"NO" fallback.
        If _DetalleEmbarque.CargaPiso = Nothing Then
            _DetalleEmbarque.CargaPiso = "SI"
        End If
        If _DetalleEmbarque.CargaCamion = Nothing Then
            _DetalleEmbarque.CargaCamion = "NO"
        End If
        If _DetalleEmbarque.AplicaSurtidoConsolidado = Nothing Then
            _DetalleEmbarque.AplicaSurtidoConsolidado = "NO"
        End If
        If _DetalleEmbarque.CierraEmbarqueAutomatico = Nothing Then
            _DetalleEmbarque.CierraEmbarqueAutomatico = "NO"
        End If
        ' The free-text fallbacks take what the user typed, only trimmed. This differs from the
        ' header, whose copies also pass through BuscaEliminaCadena.
        If _DetalleEmbarque.Observacion = Nothing Then
            _DetalleEmbarque.Observacion = txtObs.Text.Trim
        End If
        If _DetalleEmbarque.Nota1 = Nothing Then
            _DetalleEmbarque.Nota1 = txtNota1.Text.Trim
        End If
        If _DetalleEmbarque.Nota2 = Nothing Then
            _DetalleEmbarque.Nota2 = txtNota2.Text.Trim
        End If

        _DetalleEmbarque.Agrega()

        ' Copies the insert outcome into the shared slot so Agrega and Actualiza can react to it.
        If _DetalleEmbarque.Err Then
            _Err = _DetalleEmbarque.Err
            _ErrorStr = _DetalleEmbarque.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing
        End If

        _DetalleEmbarque = Nothing
    End Sub

#End Region

#Region "AsignaPropiedades"
    ''' <summary>
    ''' Copies the controls into the entity. A date is set only when its box is non-empty; otherwise
    ''' the entity keeps whatever date value it already had. For a new record IDEmbarque may still
    ''' be empty here, and Actualiza overwrites it after generating a number. Each free-text field
    ''' passes through BuscaEliminaCadena with an apostrophe argument.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Embarque As Embarque_Class)

        _Embarque.IDEmbarque = txtEmbarque.Text.Trim
        _Embarque.IDBodega = CLng(txtBodegaID.Text)
        _Embarque.IDCompania = CLng(txtCompaniaID.Text)
        _Embarque.IDTipoEmbarque = CInt(txtTipoEmbarqueID.Text)
        If txtFechaSurtido.Text <> Nothing Then
            _Embarque.FechaSurtido = ConvierteFecha(txtFechaSurtido.Text)
        End If
        If txtFechaEntrega.Text <> Nothing Then
            _Embarque.FechaEntrega = ConvierteFecha(txtFechaEntrega.Text)
        End If
        _Embarque.Observacion = BuscaEliminaCadena("'", txtObs.Text.Trim)
        _Embarque.Nota1 = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        _Embarque.Nota2 = BuscaEliminaCadena("'", txtNota2.Text.Trim)
    End Sub


#End Region

#Region "Agrega"

    ''' <summary>
    ''' Inserts the header and, only if that insert succeeded, the default detail row. A detail
    ''' failure is displayed here. A header failure stays in _Embarque.Err for Actualiza to display.
    ''' </summary>
    Public Sub Agrega(ByVal _Embarque As Embarque_Class)
        _Embarque.Agrega()
        'Detalle
        If Not _Embarque.Err Then
            DetalleEmbarque()
            If _Err Then
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        End If
    End Sub

#End Region

#Region "Actualiza"
    ''' <summary>
    ''' Saves the form. New record with an empty id box: generate a number, write it into the box,
    ''' insert, and redirect to the detail page. New record with an id typed in: insert it with that
    ''' id. Any other IDEmbarque: call Modifica on the existing header, then confirm and enable the
    ''' delete and detail buttons.
    ''' </summary>
    Public Sub Actualiza()
        Dim _Embarque As New Embarque_Class

        ' Reset first, because the edit branch never calls a helper that would set these fields.
        _Err = False
        _ErrorStr = Nothing

        AsignaPropiedades(_Embarque)

        If Page.Request.QueryString.Get("IDEmbarque") = "0" Then
            If txtEmbarque.Text = Nothing Then

                ' The generated value reaches the text box before _Err is tested, so on failure
                ' the box holds whatever GeneraSecuencia returned.
                txtEmbarque.Text = SecuenciaEmbarque()

                If Not _Err Then
                    _Embarque.IDEmbarque = Trim(txtEmbarque.Text)

                    Agrega(_Embarque)
                Else
                    Common_Class.DisplayError(Me, _ErrorStr, False)
                End If
            Else

                ' A user-supplied id is inserted as typed; any conflict surfaces through
                ' _Embarque.Err.
                Agrega(_Embarque)
            End If
        Else
            _Embarque.Modifica()
        End If

        ' When a helper failed, its error has already been displayed, so nothing more happens.
        ' This includes a detail insert that failed after its header was inserted: no redirect
        ' follows.
        If Not _Err Then
            If _Embarque.Err Then
                Common_Class.DisplayError(Me, _Embarque.ErrorStr, False)
            ElseIf Not _Err And Page.Request.QueryString.Get("IDEmbarque") = "0" Then

                ' A new header and its detail were both saved, so the user moves on to the detail
                ' page.
                ShowDetalles()
            Else
                ' Only the edit path reaches this branch; the new-record path redirects above.
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                cmdBorrar.Disabled = False
                cmdDetalles.Disabled = False
            End If
        End If

        _Embarque = Nothing
    End Sub

#End Region

#Region "AsignaControles"

    ''' <summary>
    ''' Fills the controls from a loaded entity. A date equal to the Date default (what Nothing
    ''' yields for Date) is treated as unset and shown as an empty box.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Embarque As Embarque_Class)
        Dim _FechaNulo As Date = Nothing

        txtEmbarque.Text = _Embarque.IDEmbarque
        txtBodegaID.Text = CStr(_Embarque.IDBodega)
        txtBodegaDesc.Text = _Embarque.NombreBodega
        txtCompaniaID.Text = CStr(_Embarque.IDCompania)
        txtCompaniaDesc.Text = _Embarque.NombreCompania
        txtTipoEmbarqueID.Text = CStr(_Embarque.IDTipoEmbarque)
        txtTipoEmbarqueDesc.Text = _Embarque.NombreTipoEmbarque
        ' IIf evaluates both branches, so ConvierteFecha runs even for an unset date; only its
        ' result is discarded.
        txtFechaSurtido.Text = IIf(_Embarque.FechaSurtido = _FechaNulo, Nothing, ConvierteFecha(_Embarque.FechaSurtido))
        txtFechaEntrega.Text = IIf(_Embarque.FechaEntrega = _FechaNulo, Nothing, ConvierteFecha(_Embarque.FechaEntrega))
        txtObs.Text = _Embarque.Observacion
        txtNota1.Text = _Embarque.Nota1
        txtNota2.Text = _Embarque.Nota2

    End Sub
#End Region

#Region "refreshCampos"

    ''' <summary>
    ''' Loads the header named in the query string via SeleccionaProceso. Only when the load
    ''' succeeds are the controls filled and the accept, delete and detail buttons enabled.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _Embarque As New Embarque_Class


        _Embarque.IDEmbarque = Page.Request.QueryString.Get("IDEmbarque").Trim
        _Embarque.SeleccionaProceso()
        If _Embarque.Err Then
            Common_Class.DisplayError(Me, _Embarque.ErrorStr, False)
        Else

            AsignaControles(_Embarque)
            cmdAceptar.Disabled = False
            cmdBorrar.Disabled = False
            cmdDetalles.Disabled = False
        End If

        _Embarque = Nothing
    End Sub

#End Region

#Region "InicializaForma"

    ''' <summary>
    ''' Prepares a new record. Warehouse and shipment type come from the query string and are locked
    ''' with their pickers hidden; the company comes from the session. The dates default to today
    ''' and tomorrow only when still empty, so dates already set by the configuration defaults
    ''' survive. That is why Page_Load calls this after IniciaCamposGrid.
    ''' </summary>
    Private Sub InicializaForma()


        txtBodegaID.Text = Page.Request.QueryString.Get("IDBodega")
        ' The warehouse id must be numeric; a missing or non-numeric IDBodega makes CLng throw.
        txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtBodegaID)

        txtCompaniaID.Text = CStr(Session.Item("Cia"))
        txtCompaniaDesc.Text = CStr(Session.Item("CiaDesc"))

        txtTipoEmbarqueID.Text = Page.Request.QueryString.Get("IDTipoEmbarque")
        txtTipoEmbarqueDesc.Text = Page.Request.QueryString.Get("NombreTipoEmbarque")
        cmdTipoEmbarque.Visible = False
        Common_Class.NoEditable(txtTipoEmbarqueID)

        Dim _FechaHoy As Date = Date.Today

        If txtFechaSurtido.Text = Nothing Then
            txtFechaSurtido.Text = ConvierteFecha(_FechaHoy)
        End If

        If txtFechaEntrega.Text = Nothing Then
            ' DateAdd rolls over months and years, so a surtido date on the last day of a month
            ' gives a delivery date on the 1st of the next month.
            txtFechaEntrega.Text = ConvierteFecha(DateAdd(DateInterval.Day, 1, _FechaHoy))
        End If

    End Sub
#End Region

#Region "InhabilitaModifica"

    ''' <summary>
    ''' Edit mode allows deletion but locks the id box, because the id identifies the record being
    ''' modified.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False
        txtEmbarque.ReadOnly = True
    End Sub
#End Region

#Region "Calculo Default"

    ''' <summary>
    ''' Turns a configured default into a date. Three successive ObtieneSubCadena calls on
    ''' ValorDefault supply a function, an amount and a unit, and all three must be non-empty or the
    ''' result stays the Date default. Only function "Hoy" sets the base to today; any other leaves
    ''' the base at the Date default. Units Dia, Mes and Anio add the amount; any other unit returns
    ''' the base unchanged. Example: parts Hoy, 1, Dia give tomorrow; Hoy, -1, Mes give the same day
    ''' last month.
    ''' </summary>
    Private Function ValorDefaultFecha(ByVal ValorDefault As String) As Date
        Dim _FechaNulo As Date = Nothing
        Dim sFuncion, sValor, sAccion As String

        ValorDefaultFecha = _FechaNulo
        sFuncion = ObtieneSubCadena(ValorDefault, ",")
        If sFuncion <> Nothing Then
            sValor = ObtieneSubCadena(ValorDefault, ",")
            If sValor <> Nothing Then
                sAccion = ObtieneSubCadena(ValorDefault, ",")
                If sAccion <> Nothing Then
                    If sFuncion = "Hoy" Then
                        ValorDefaultFecha = Date.Today
                    End If
                    If sAccion = "Dia" Then
                        ValorDefaultFecha = DateAdd(DateInterval.Day, CDbl(sValor), ValorDefaultFecha)
                    ElseIf sAccion = "Mes" Then
                        ValorDefaultFecha = DateAdd(DateInterval.Month, CDbl(sValor), ValorDefaultFecha)
                    ElseIf sAccion = "Anio" Then
                        ValorDefaultFecha = DateAdd(DateInterval.Year, CDbl(sValor), ValorDefaultFecha)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Applies one configured default to its control; fields not listed are ignored. The literal
    ''' "NULL" means no value. For dates it leaves the box untouched; for text fields it clears the
    ''' box.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class)
        Dim sValorDefault As String

        Select Case _ConfiguracionDocumentoEmbarque.Campo
            Case "FechaSurtido"
                sValorDefault = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                ' After this re-test sValorDefault is Nothing, so the date box is not assigned
                ' below.
                If sValorDefault = "NULL" Then
                    sValorDefault = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                End If
                If sValorDefault <> Nothing Then
                    ' ValorDefaultFecha returns a Date, which VB's implicit conversion turns into
                    ' text here rather than ConvierteFecha.
                    txtFechaSurtido.Text = ValorDefaultFecha(sValorDefault)
                End If

            Case "FechaEntrega"
                sValorDefault = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If sValorDefault = "NULL" Then
                    sValorDefault = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                End If
                If sValorDefault <> Nothing Then
                    txtFechaEntrega.Text = ValorDefaultFecha(sValorDefault)
                End If

            ' The text is written first and compared afterwards, so a "NULL" default ends as an
            ' empty box.
            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If txtObs.Text = "NULL" Then
                    txtObs.Text = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                End If

            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If txtNota1.Text = "NULL" Then
                    txtNota1.Text = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                End If

            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If txtNota2.Text = "NULL" Then
                    txtNota2.Text = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                End If
        End Select
    End Sub

#End Region

#Region "EditableCamposGrid"

    ''' <summary>
    ''' Switches one configured field between editable and read-only. The date fields also show or
    ''' hide their picker button, so a locked date cannot be changed through the picker.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class, _
                                   ByVal bEditable As Boolean)

        Select Case _ConfiguracionDocumentoEmbarque.Campo
            Case "FechaSurtido"
                If bEditable Then
                    Common_Class.Editable(txtFechaSurtido)
                    cmdFechaSurtido.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaSurtido)
                    cmdFechaSurtido.Visible = False
                End If
            Case "FechaEntrega"
                If bEditable Then
                    Common_Class.Editable(txtFechaEntrega)
                    cmdFechaEntrega.Visible = True
                Else
                    Common_Class.NoEditable(txtFechaEntrega)
                    cmdFechaEntrega.Visible = False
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

#End Region

#Region "VisibleCamposGrid"
    ''' <summary>
    ''' Shows or hides one field with its label. A hidden date box is also shrunk to 1x1 and a
    ''' visible one restored to 22x70. IniciaCamposGrid later tests that size through TamanoVisible
    ''' to decide whether the shared date caption stays.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class, _
                                  ByVal bVisible As Boolean)
        Select Case _ConfiguracionDocumentoEmbarque.Campo
            Case "FechaSurtido"
                lblFechaSurtido.Visible = bVisible
                txtFechaSurtido.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaSurtido, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaSurtido, 1, 1)
                End If
                cmdFechaSurtido.Visible = bVisible

            Case "FechaEntrega"
                lblFechaEntrega.Visible = bVisible
                txtFechaEntrega.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(txtFechaEntrega, 22, 70)
                Else
                    Common_Class.CambioTamano(txtFechaEntrega, 1, 1)
                End If
                cmdFechaEntrega.Visible = bVisible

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


#End Region

#Region "IniciaCamposGrid"
    ''' <summary>
    ''' Applies the field-configuration rows for entity "Embarque". The keys come from the query
    ''' string, including IDCompania, whereas the company box is filled from the session. A row with
    ''' Visible "SI" shows the field: add mode applies Editable and any default, while edit mode
    ''' applies Modificable only, because refreshCampos loads the stored values afterwards. A row
    ''' with any other Visible value hides the field. Fields without a row keep their designer
    ''' state.
    ''' </summary>
    Private Sub IniciaCamposGrid(ByVal iTipoInicia As Integer)
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class
        Dim dsConfiguracionDocumentoEmbarque As DataSet
        Dim dtConfiguracionDocumentoEmbarque As DataTable
        Dim iInd As Integer = 0

        _ConfiguracionDocumentoEmbarque.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _ConfiguracionDocumentoEmbarque.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
        _ConfiguracionDocumentoEmbarque.IDTipoEmbarque = CInt(Page.Request.QueryString.Get("IDTipoEmbarque"))
        _ConfiguracionDocumentoEmbarque.Entidad = "Embarque"
        dsConfiguracionDocumentoEmbarque = _ConfiguracionDocumentoEmbarque.SeleccionaBuscaGeneral

        If _ConfiguracionDocumentoEmbarque.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoEmbarque.ErrorStr, False)
        Else
            dtConfiguracionDocumentoEmbarque = dsConfiguracionDocumentoEmbarque.Tables(0)
            If dtConfiguracionDocumentoEmbarque.Rows.Count > 0 Then

                For Each oRow As DataRow In dtConfiguracionDocumentoEmbarque.Rows

                    ' Rows are read by iInd rather than through oRow; the two stay aligned because
                    ' iInd is incremented exactly once per pass.
                    _ConfiguracionDocumentoEmbarque.Campo = CStr(dtConfiguracionDocumentoEmbarque.Rows(iInd).Item("Campo"))
                    _ConfiguracionDocumentoEmbarque.Visible = CStr(dtConfiguracionDocumentoEmbarque.Rows(iInd).Item("Visible"))
                    _ConfiguracionDocumentoEmbarque.Editable = CStr(dtConfiguracionDocumentoEmbarque.Rows(iInd).Item("Editable"))
                    _ConfiguracionDocumentoEmbarque.Modificable = CStr(dtConfiguracionDocumentoEmbarque.Rows(iInd).Item("Modificable"))
                    ' DBNull becomes Nothing, so the later "<> Nothing" test skips fields without
                    ' a default.
                    _ConfiguracionDocumentoEmbarque.ValorDefault = IIf(dtConfiguracionDocumentoEmbarque.Rows(iInd).IsNull("ValorDefault"), Nothing, dtConfiguracionDocumentoEmbarque.Rows(iInd).Item("ValorDefault"))

                    If _ConfiguracionDocumentoEmbarque.Visible = "SI" Then
                        VisibleCamposGrid(_ConfiguracionDocumentoEmbarque, True)
                        If iTipoInicia = TipoInicia.Agrega Then
                            If _ConfiguracionDocumentoEmbarque.Editable = "NO" Then
                                EditableCamposGrid(_ConfiguracionDocumentoEmbarque, False)
                            Else
                                EditableCamposGrid(_ConfiguracionDocumentoEmbarque, True)
                            End If
                            If _ConfiguracionDocumentoEmbarque.ValorDefault <> Nothing Then
                                ValorCamposGrid(_ConfiguracionDocumentoEmbarque)
                            End If
                        Else
                            If _ConfiguracionDocumentoEmbarque.Modificable = "NO" Then
                                EditableCamposGrid(_ConfiguracionDocumentoEmbarque, False)
                            Else
                                EditableCamposGrid(_ConfiguracionDocumentoEmbarque, True)
                            End If
                        End If
                    Else
                        VisibleCamposGrid(_ConfiguracionDocumentoEmbarque, False)
                    End If

                    iInd = iInd + 1
                Next
            End If

            ' Group captions are hidden only when every field in their group is hidden.
            If Not (Common_Class.TamanoVisible(txtFechaSurtido) Or Common_Class.TamanoVisible(txtFechaEntrega)) Then
                lblFechas.Visible = False
            End If
            If Not (txtObs.Visible Or txtNota1.Visible Or txtNota2.Visible) Then
                lblObsNotas.Visible = False
            End If
        End If

        _ConfiguracionDocumentoEmbarque = Nothing
        ' The Nothing tests matter on the error path, where the table was never assigned.
        If Not (dsConfiguracionDocumentoEmbarque Is Nothing) Then
            dsConfiguracionDocumentoEmbarque.Dispose()
            dsConfiguracionDocumentoEmbarque = Nothing
        End If
        If Not (dtConfiguracionDocumentoEmbarque Is Nothing) Then
            dtConfiguracionDocumentoEmbarque.Dispose()
            dtConfiguracionDocumentoEmbarque = Nothing
        End If
    End Sub


#End Region

#Region "ValidaPermisos"

    ''' <summary>
    ''' Checks access on every request. On postback it first removes the security cookie through
    ''' Seguridad_Class, then validates the user and session role with fixed arguments. Any user
    ''' that fails validation is redirected to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 1, 4, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            _Seguridad = Nothing
        End If
    End Sub
#End Region


#Region "Page_Load"
    ''' <summary>
    ''' Access is checked on every request, but the form is built only on the first one. Any
    ''' IDEmbarque other than "0", including an absent one, takes the edit path: configuration
    ''' first, then locking, then refreshCampos overwrites the values. The add path applies the
    ''' configuration before InicializaForma, so configured defaults win over today/tomorrow.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load


        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            If Page.Request.QueryString.Get("IDEmbarque") <> "0" Then
                IniciaCamposGrid(TipoInicia.Modifica)
                InhabilitaModifica()

                cmdAceptar.Value = "Modificar"
                refreshCampos()
            Else
                IniciaCamposGrid(TipoInicia.Agrega)
                InicializaForma()
                txtCompaniaID.Text = CStr(Session.Item("Cia"))
                txtCompaniaDesc.Text = CStr(Session.Item("CiaDesc"))

            End If

        End If

    End Sub

#End Region

#Region "Control de Eventos"

    ''' <summary>
    ''' Each non-empty date must pass ValidaFecha, and the surtido date is reported first when both
    ''' fail. The ordering check runs only when both dates are present. Example: surtido the 10th
    ''' and entrega the 9th is rejected; equal dates are accepted. When either date is empty,
    ''' Actualiza runs without the ordering check.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim _FechaSurtido, _FechaEntrega As Date
        Dim blValida1 As Boolean = True
        Dim blValida2 As Boolean = True

        If txtFechaSurtido.Text <> Nothing Then
            blValida1 = ValidaFecha(txtFechaSurtido.Text.Trim)
        End If
        If txtFechaEntrega.Text <> Nothing Then
            blValida2 = ValidaFecha(txtFechaEntrega.Text.Trim)
        End If

        If blValida1 Then
            If blValida2 Then
                If txtFechaSurtido.Text <> Nothing And txtFechaEntrega.Text <> Nothing Then
                    _FechaSurtido = ConvierteFecha(txtFechaSurtido.Text.Trim)
                    _FechaEntrega = ConvierteFecha(txtFechaEntrega.Text.Trim)
                    If _FechaSurtido <= _FechaEntrega Then
                        Actualiza()
                    Else
                        Common_Class.DisplayError(Me, "La fecha de surtido debe ser menor o igual a la fecha de entrega", False)
                    End If
                Else
                    Actualiza()
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de entrega es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha de surtido es incorrecto", False)
        End If
    End Sub

    ''' <summary>
    ''' Deletion always targets the query-string id, and the button is only enabled once a record
    ''' exists.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

#End Region

End Class
