''' <summary>
''' Runs a manual replenishment task one form at a time on a mobile page. The operator enters a
''' location, picks a product if several apply, confirms the origin location, enters pallet and
''' quantity, confirms the destination and confirms the move. Page fields last only one request, so
''' progress is kept in values stored under the user's name through VariablesRF_Class, mainly URL
''' and FormaActual. Each button handler checks FormaActual with _ValidaForma, calls Resurtido_Class
''' and related classes, stores the next FormaActual and shows that form. Failures fill lblErrorMsg
''' and show frmError, whose Aceptar resumes at the stored form.
''' </summary>
Public Class ra_ResurtidoManual
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Working values for the current request only. Handlers refill what they need from the stored
    ''' user values (IDTarea, IDRol, IDBodega and so on) before using it. Fields are often tested
    ''' with "= Nothing", which for numeric fields means zero and for strings means null or empty.
    ''' </summary>
    Private Structure EstructuraDatosResurtido
        Dim IDBodega As Long
        Dim YaResurtio As String
        Dim TipoResurtido As String
        Dim IDUbicacion As Long
        ''' <summary>
        ''' Row count from the last _CargaProductos call; above one means the operator must choose
        ''' from the product list, one means the product is taken directly.
        ''' </summary>
        Dim nRegistros As Integer
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim IDTarea As String
        ''' <summary>
        ''' "Origen" or "Destino"; picks which stored location id _ValidaUbicacionConfirmada
        ''' compares against and which buttons _ActivafrmSolicitaUbicacion shows. Any value other
        ''' than "Origen" is treated as the destination stage.
        ''' </summary>
        Dim TipoUbicacion As String
        Dim IDUbicacionOrigen As Long
        Dim IDUbicacionDestino As Long
        ''' <summary>
        ''' Pallet or set id typed by the operator and accepted by ValidaConjuntoResurtido; empty
        ''' when the task has no set, which makes _ValidaCantidades skip the set-quantity check.
        ''' </summary>
        Dim IDConjunto As String
        ''' <summary>
        ''' Requested quantity after multiplication by FactorConversionCantidad, so it is in the
        ''' same units as CantidadTomada when the two are compared.
        ''' </summary>
        Dim CantidadATomar As Double
        ''' <summary>
        ''' Entered quantity rounded to two decimals and then multiplied by
        ''' FactorConversionCantidad.
        ''' </summary>
        Dim CantidadTomada As Double
        Dim IDTipoReposicion As Integer
        Dim IDRol As Integer
    End Structure
    ''' <summary>
    ''' Rebuilt on every request; see the structure above for how its fields are refilled.
    ''' </summary>
    Dim _DatosResurtido As EstructuraDatosResurtido
    ''' <summary>
    ''' Task and product details filled by AsignaProductoResurtido or ObtieneDatosTarea. Nothing at
    ''' the start of each request; _ActivafrmSolicitaResurtido loads it only while it is still
    ''' Nothing.
    ''' </summary>
    Dim _DatosResurtir As DatosResurtir_Class
    ''' <summary>
    ''' IDTipoReposicion of PasilloSurtido as Resurtido_Class reads it: 1 is armados or pallets.
    ''' </summary>
    Private Enum enumTiposReposicion
        TraspasoTarimas = 1
    End Enum


#Region " Funciones Privadas "

    Private Function cadenaDeFlujo() As String
        Dim i As Double
        Dim cad As String = Nothing
        Dim concad As String = Nothing
        i = 0
        Do
            cad = Page.Request.Params.Keys(i)
            If InStr(cad, "_ctl") = 1 Then
                concad = concad & cad
            End If
            i = i + 1
        Loop Until i >= Page.Request.Params.Count Or cad = "ASP.NET_SessionId"
        Return concad

    End Function

    ''' <summary>
    ''' Fills the read-only confirmation panel from _DatosResurtir, which _ObtieneDatosTarea must
    ''' have loaded first. Each caption and value pair is hidden when its value is empty or zero, so
    ''' the screen shows only data the task has.
    ''' </summary>
    Private Sub _MuestraDatosConfirmacion()
        Dim lblCodigo As System.Web.UI.MobileControls.Label
        Dim lblID As System.Web.UI.MobileControls.Label
        Dim lblDesc As System.Web.UI.MobileControls.Label
        Dim lblCodigoLote As System.Web.UI.MobileControls.Label
        Dim lblLote As System.Web.UI.MobileControls.Label
        Dim lblDescLote As System.Web.UI.MobileControls.Label
        Dim lblCodigoCalidad As System.Web.UI.MobileControls.Label
        Dim lblCalidad As System.Web.UI.MobileControls.Label
        Dim lblCajaxConjunto As System.Web.UI.MobileControls.Label
        Dim lblCajaxConjuntoDesc As System.Web.UI.MobileControls.Label
        Dim lblUnidadxCaja As System.Web.UI.MobileControls.Label
        Dim lblUnidadxCajaDesc As System.Web.UI.MobileControls.Label
        Dim lblCantidad As System.Web.UI.MobileControls.Label
        Dim lblCantidadDesc As System.Web.UI.MobileControls.Label
        Dim lblCantidadCajas As System.Web.UI.MobileControls.Label
        Dim lblCantidadCajasDesc As System.Web.UI.MobileControls.Label
        Dim lblUnidades As System.Web.UI.MobileControls.Label
        Dim lblUnidadesDesc As System.Web.UI.MobileControls.Label
        Dim cmdAceptaSurtido As System.Web.UI.MobileControls.Command

        lblCodigo = PanelConfirmaResurtido.Content.FindControl("lblProductoPS")
        lblID = PanelConfirmaResurtido.Content.FindControl("lblProductoIDPS")
        lblDesc = PanelConfirmaResurtido.Content.FindControl("lblProductoDescPS")
        lblCodigoLote = PanelConfirmaResurtido.Content.FindControl("lblLotePS")
        lblLote = PanelConfirmaResurtido.Content.FindControl("lblLoteDescPS")
        lblCodigoCalidad = PanelConfirmaResurtido.Content.FindControl("lblCalidadPS")
        lblCalidad = PanelConfirmaResurtido.Content.FindControl("lblCalidadDescPS")
        lblCajaxConjunto = PanelConfirmaResurtido.Content.FindControl("lblCajaXConjuntoPS")
        lblCajaxConjuntoDesc = PanelConfirmaResurtido.Content.FindControl("lblCajaXConjuntoDescPS")
        lblUnidadxCaja = PanelConfirmaResurtido.Content.FindControl("lblUnidadXCajaPS")
        lblUnidadxCajaDesc = PanelConfirmaResurtido.Content.FindControl("lblUnidadXCajaDescPS")
        lblCantidad = PanelConfirmaResurtido.Content.FindControl("lblCantidadPS")
        lblCantidadDesc = PanelConfirmaResurtido.Content.FindControl("lblCantidadDescPS")
        lblCantidadCajas = PanelConfirmaResurtido.Content.FindControl("lblCantidadCajasPS")
        lblCantidadCajasDesc = PanelConfirmaResurtido.Content.FindControl("lblCantidadCajasDescPS")
        lblUnidades = PanelConfirmaResurtido.Content.FindControl("lblUnidadesPS")
        lblUnidadesDesc = PanelConfirmaResurtido.Content.FindControl("lblUnidadesDescPS")
        cmdAceptaSurtido = PanelConfirmaResurtido.Content.FindControl("cmdAceptaSurtido")

        Dim Variables As New VariablesRF_Class

        ' A string compared to Nothing counts as missing when it is null or empty.
        If _DatosResurtir.IDProducto = Nothing Then
            lblCodigo.Visible = False
            lblID.Visible = False
            lblDesc.Visible = False

            lblID.Text = Nothing
            lblDesc.Text = Nothing
        Else
            lblCodigo.Visible = True
            lblID.Visible = True
            lblDesc.Visible = True

            lblID.Text = _DatosResurtir.IDProducto
            lblDesc.Text = _DatosResurtir.NombreProducto
        End If

        If _DatosResurtir.Lote = Nothing Then
            lblCodigoLote.Visible = False
            lblLote.Visible = False

            lblLote.Text = Nothing
        Else
            lblCodigoLote.Visible = True
            lblLote.Visible = True


            ' The caption label receives the lot type id here, replacing its designed caption
            ' text.
            lblCodigoLote.Text = _DatosResurtir.IDTipoLote
            lblLote.Text = _DatosResurtir.Lote
        End If

        If _DatosResurtir.IDEstadoCalidad = Nothing Then
            lblCodigoCalidad.Visible = False
            lblCalidad.Visible = False

            lblCalidad.Text = Nothing
        Else
            lblCodigoCalidad.Visible = True
            lblCalidad.Visible = True

            lblCalidad.Text = _DatosResurtir.NombreEstadoCalidad
        End If

        If _DatosResurtir.CajaXConjunto = 0 Then
            lblCajaxConjunto.Visible = False
            lblCajaxConjuntoDesc.Visible = False

            lblCajaxConjuntoDesc.Text = Nothing
        Else
            lblCajaxConjunto.Visible = True
            lblCajaxConjuntoDesc.Visible = True

            ' Numeric values become text through implicit conversion on assignment.
            lblCajaxConjuntoDesc.Text = _DatosResurtir.CajaXConjunto
        End If

        If _DatosResurtir.UnidadXCaja = 0 Then
            lblUnidadxCaja.Visible = False
            lblUnidadxCajaDesc.Visible = False

            lblUnidadxCajaDesc.Text = Nothing
        Else
            lblUnidadxCaja.Visible = True
            lblUnidadxCajaDesc.Visible = True

            lblUnidadxCajaDesc.Text = _DatosResurtir.UnidadXCaja
        End If

        If _DatosResurtir.CantidadATomar = 0 Then
            lblCantidad.Visible = False
            lblCantidadDesc.Visible = False

            lblCantidadDesc.Text = Nothing
        Else
            lblCantidad.Visible = True
            lblCantidadDesc.Visible = True

            lblCantidadDesc.Text = _DatosResurtir.CantidadATomar
        End If

        ' Unlike the request form, this panel shows the box breakdown for every replenishment type
        ' whenever CantidadCajas is non-zero.
        If _DatosResurtir.CantidadCajas = 0 Then
            lblCantidadCajas.Visible = False
            lblCantidadCajasDesc.Visible = False
            lblUnidades.Visible = False
            lblUnidadesDesc.Visible = False
        Else
            lblCantidadCajas.Visible = True
            lblCantidadCajasDesc.Visible = True
            lblUnidades.Visible = True
            lblUnidadesDesc.Visible = True

            ' Str puts a leading space before non-negative numbers, so 3 boxes of 12 units show as
            ' " 3 ( 12 unidades por caja)".
            lblCantidadCajasDesc.Text = Str(_DatosResurtir.CantidadCajas)
            lblCantidadCajasDesc.Text &= " (" & Str(_DatosResurtir.UnidadesXCaja)
            lblCantidadCajasDesc.Text &= " unidades por caja)"
            lblUnidadesDesc.Text = Str(_DatosResurtir.CantidadPiezas)
        End If
    End Sub

    ''' <summary>
    ''' Loads the details of the current task into a new _DatosResurtir. Returns True on success;
    ''' otherwise the library's error text is left in lblErrorMsg for frmError.
    ''' </summary>
    Private Function _ObtieneDatosTarea() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Resurtido As New Resurtido_Class
        _ObtieneDatosTarea = False

        _DatosResurtir = New DatosResurtir_Class
        ' IDTarea must already be set; callers take it from the stored values when the structure
        ' field is empty.
        Resurtido.ObtieneDatosTarea(_DatosResurtido.IDTarea, _DatosResurtir)
        If Not Resurtido.Err Then
            _ObtieneDatosTarea = True
        Else
            lblErrorMsg.Text = Resurtido.ErrorStr
        End If
    End Function

    ''' <summary>
    ''' Shows frmConfirmaResurtido, both after the destination is confirmed and when resuming
    ''' through _ActivaForma. On resume the structure starts empty, so IDTarea is read from storage.
    ''' </summary>
    Private Sub _ActivafrmConfirmaResurtido()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        Dim Variables As New VariablesRF_Class
        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = Variables.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        ' Labels are filled before the form switch so the screen shows the task's current data; on
        ' failure the message left by _ObtieneDatosTarea is shown instead.
        If _ObtieneDatosTarea() Then
            _MuestraDatosConfirmacion()
            ActiveForm = frmConfirmaResurtido
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Final step: reports through ConfirmaResurtido that the product reached its destination. Task
    ''' and role are always re-read from storage rather than taken from the structure, and a library
    ''' error becomes the frmError message.
    ''' </summary>
    Private Function _ConfirmaProductoEnUbicacion() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Resurtido As New Resurtido_Class
        Dim Variables As New VariablesRF_Class
        _ConfirmaProductoEnUbicacion = False

        _DatosResurtido.IDTarea = Variables.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        _DatosResurtido.IDRol = Variables.ObtieneValor(Me.User.Identity.Name, "IDRol")
        Resurtido.ConfirmaResurtido(Me.User.Identity.Name, _DatosResurtido.IDRol, _DatosResurtido.IDTarea)
        If Not Resurtido.Err Then
            _ConfirmaProductoEnUbicacion = True
        Else
            lblErrorMsg.Text = Resurtido.ErrorStr
        End If
        Variables = Nothing
        Resurtido = Nothing
    End Function

    ''' <summary>
    ''' Records the quantity taken for the task. Only on success does it mark YaResurtio as SI and
    ''' free the origin location. Otherwise it returns False with the library's message in
    ''' lblErrorMsg.
    ''' </summary>
    Private Function _RegistraResurtido() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class
        ' IDConjunto and CantidadTomada are not stored between requests; _ValidaDatosResurtido
        ' must have set them earlier in this same request.
        _RegistraResurtido = False

        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = Variables.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If
        _DatosResurtido.IDRol = Variables.ObtieneValor(Me.User.Identity.Name, "IDRol")

        Resurtido.RegistraResurtido(Me.User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtido.IDConjunto, _DatosResurtido.CantidadTomada, _DatosResurtido.IDRol)
        If Not Resurtido.Err Then
            _RegistraResurtido = True

            Variables.Escribe(Me.User.Identity.Name, "YaResurtio", "SI")

            ' The origin location was reserved by Ubicacion.Aparta when it was confirmed; once
            ' product is taken from it, it is released here using the stored warehouse and origin
            ' ids.
            LiberaUbicacion(Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacionOrigen"))
        Else
            lblErrorMsg.Text = Resurtido.ErrorStr
        End If
        Resurtido = Nothing
        Variables = Nothing

    End Function

    ''' <summary>
    ''' Looks up the set named by _DatosResurtido.IDConjunto into the caller's Conjunto_Class object
    ''' so the caller can read its Cantidad afterwards. Returns False and fills lblErrorMsg when the
    ''' lookup reports an error.
    ''' </summary>
    Private Function _ObtieneCantidadConjunto(ByRef _Conjunto As Conjunto_Class) As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        _Conjunto.IDConjunto = _DatosResurtido.IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If _Conjunto.Err Then
            lblErrorMsg.Text = _Conjunto.ErrorStr
        End If

        Return Not _Conjunto.Err
    End Function

    ''' <summary>
    ''' Checks the taken quantity against its limits. Both quantities were already scaled by
    ''' FactorConversionCantidad in _ValidaDatosResurtido, so they are compared in the same units.
    ''' </summary>
    Private Function _ValidaCantidades() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        _ValidaCantidades = False

        ' With a set, the quantity may exceed neither the request nor what the set holds. For
        ' example, with a request of 24, a set holding 20 and 22 taken, the check fails because 22
        ' > 20. A failed set lookup leaves the result False with the lookup's message.
        If _DatosResurtido.IDConjunto <> Nothing Then
            If _ObtieneCantidadConjunto(Conjunto) Then
                If _DatosResurtido.CantidadTomada <= _DatosResurtido.CantidadATomar And _DatosResurtido.CantidadTomada <= Conjunto.Cantidad Then
                    _ValidaCantidades = True
                Else
                    lblErrorMsg.Text = "Se intenta resurtir mas producto del que tiene el conjunto o mas de lo que se solicito"
                End If
            End If
        Else
            ' Without a set only the requested amount limits the quantity; an amount equal to the
            ' request passes.
            If _DatosResurtido.CantidadTomada <= _DatosResurtido.CantidadATomar Then
                _ValidaCantidades = True
            Else
                lblErrorMsg.Text = "Se intenta resurtir mas producto del que se solicito"
            End If
        End If
    End Function

    ''' <summary>
    ''' Validates the request form's inputs and copies them into _DatosResurtido. It starts at True
    ''' and turns False at the first problem, writing a message for frmError. An input is required
    ''' only while its text box is visible, and _MuestraDatosResurtido set that visibility from the
    ''' task data when it showed the form.
    ''' </summary>
    Private Function _ValidaDatosResurtido() As Boolean
        Dim txtCantidadConf As System.Web.UI.MobileControls.TextBox
        Dim lblPalletConf As System.Web.UI.MobileControls.Label
        Dim txtPalletConf As System.Web.UI.MobileControls.TextBox

        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        txtCantidadConf = PanelSolicitaResurtido.Content.FindControl("txtCantidadConf")
        lblPalletConf = PanelSolicitaResurtido.Content.FindControl("lblPalletConf")
        txtPalletConf = PanelSolicitaResurtido.Content.FindControl("txtPalletConf")
        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        Dim Variables As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class

        _ValidaDatosResurtido = True

        ' The pallet check runs first; if it fails, AndAlso below skips the quantity check, so
        ' only the pallet message is shown.
        If txtPalletConf.Visible Then
            If Trim(txtPalletConf.Text) <> Nothing Then
                _DatosResurtido.IDTarea = Variables.ObtieneValor(Me.User.Identity.Name, "IDTarea")

                ' The typed pallet is kept only after ValidaConjuntoResurtido accepts it for this
                ' task.
                If Resurtido.ValidaConjuntoResurtido(_DatosResurtido.IDTarea, Trim(txtPalletConf.Text)) Then
                    _DatosResurtido.IDConjunto = Trim(txtPalletConf.Text)
                Else
                    _ValidaDatosResurtido = False
                    lblErrorMsg.Text = Resurtido.ErrorStr
                End If
            Else
                _ValidaDatosResurtido = False
                lblErrorMsg.Text = "No ha indicado la tarima a surtir"
            End If
        End If

        If _ValidaDatosResurtido AndAlso txtCantidadConf.Visible Then
            If Trim(txtCantidadConf.Text) <> Nothing Then
                If IsNumeric(Trim(txtCantidadConf.Text)) Then
                    Dim CantidadTomada As Double
                    Dim FactorConversionCantidad As Double

                    ' IsNumeric has already accepted the trimmed text, so CDbl can convert it.
                    CantidadTomada = CDbl(Trim(txtCantidadConf.Text))
                    ' Zero and negative amounts are rejected before anything is read from storage.
                    If CantidadTomada > 0 Then
                        ' _DatosResurtir is not loaded on this postback, so the request and factor
                        ' come from the values _MuestraDatosResurtido stored when it showed the
                        ' form.
                        _DatosResurtido.CantidadATomar = Variables.ObtieneValor(Me.User.Identity.Name, "CantidadATomar")
                        ' Example: stored request 2, factor 12 and typed 1.456 give a taken
                        ' quantity of 1.46 × 12 = 17.52 against a request of 2 × 12 = 24, which
                        ' _ValidaCantidades then accepts.
                        _DatosResurtido.CantidadTomada = Math.Round(CantidadTomada, 2)
                        FactorConversionCantidad = CDbl(Variables.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad"))

                        _DatosResurtido.CantidadATomar *= FactorConversionCantidad
                        _DatosResurtido.CantidadTomada *= FactorConversionCantidad
                    Else
                        _ValidaDatosResurtido = False
                        lblErrorMsg.Text = "La cantidad a resurtir debe ser mayor a cero"
                    End If

                Else
                    _ValidaDatosResurtido = False
                    lblErrorMsg.Text = "La cantidad a resurtir debe ser un valor numérico"
                End If
            Else
                _ValidaDatosResurtido = False
                lblErrorMsg.Text = "No ha indicado la cantidad a resurtir"
            End If
        End If
        Variables = Nothing
        Resurtido = Nothing
    End Function

    ''' <summary>
    ''' Fills the request form from _DatosResurtir and decides which inputs the operator must fill:
    ''' the quantity box appears only when a quantity is requested, and the pallet box only when the
    ''' task names a set. It also stores the request and its conversion factor under the user's name
    ''' for the validating postback.
    ''' </summary>
    Private Sub _MuestraDatosResurtido()
        Dim lblCodigo As System.Web.UI.MobileControls.Label
        Dim lblID As System.Web.UI.MobileControls.Label
        Dim lblDesc As System.Web.UI.MobileControls.Label
        Dim lblCodigoLote As System.Web.UI.MobileControls.Label
        Dim lblLote As System.Web.UI.MobileControls.Label
        Dim lblDescLote As System.Web.UI.MobileControls.Label
        Dim lblCodigoCalidad As System.Web.UI.MobileControls.Label
        Dim lblCalidad As System.Web.UI.MobileControls.Label
        Dim lblCajaxConjunto As System.Web.UI.MobileControls.Label
        Dim lblCajaxConjuntoDesc As System.Web.UI.MobileControls.Label
        Dim lblUnidadxCaja As System.Web.UI.MobileControls.Label
        Dim lblUnidadxCajaDesc As System.Web.UI.MobileControls.Label
        Dim lblCodigoContenedor As System.Web.UI.MobileControls.Label
        Dim lblContenedor As System.Web.UI.MobileControls.Label
        Dim lblCodigoCantidadRequerida As System.Web.UI.MobileControls.Label
        Dim lblCantidadRequerida As System.Web.UI.MobileControls.Label
        Dim lblCodigoCantidadSurtido As System.Web.UI.MobileControls.Label
        Dim lblCantidadSurtida As System.Web.UI.MobileControls.Label
        Dim lblCantidad As System.Web.UI.MobileControls.Label
        Dim lblCantidadDesc As System.Web.UI.MobileControls.Label
        Dim lblCantidadCajas As System.Web.UI.MobileControls.Label
        Dim lblCantidadCajasDesc As System.Web.UI.MobileControls.Label
        Dim lblUnidades As System.Web.UI.MobileControls.Label
        Dim lblUnidadesDesc As System.Web.UI.MobileControls.Label
        Dim lblCodigoConjunto As System.Web.UI.MobileControls.Label
        Dim lblConjunto As System.Web.UI.MobileControls.Label
        Dim lblCantidadConf As System.Web.UI.MobileControls.Label
        Dim txtCantidadConf As System.Web.UI.MobileControls.TextBox
        Dim lblPalletConf As System.Web.UI.MobileControls.Label
        Dim txtPalletConf As System.Web.UI.MobileControls.TextBox
        Dim cmdAceptaSurtido As System.Web.UI.MobileControls.Command
        Dim cmdCancelaSurtido As System.Web.UI.MobileControls.Command

        lblCodigo = PanelSolicitaResurtido.Content.FindControl("lblProducto")
        lblID = PanelSolicitaResurtido.Content.FindControl("lblProductoID")
        lblDesc = PanelSolicitaResurtido.Content.FindControl("lblProductoDesc")
        lblCodigoLote = PanelSolicitaResurtido.Content.FindControl("lblLote")
        lblLote = PanelSolicitaResurtido.Content.FindControl("lblLoteDesc")
        lblCodigoCalidad = PanelSolicitaResurtido.Content.FindControl("lblCalidad")
        lblCalidad = PanelSolicitaResurtido.Content.FindControl("lblCalidadDesc")
        lblCajaxConjunto = PanelSolicitaResurtido.Content.FindControl("lblCajaXConjunto")
        lblCajaxConjuntoDesc = PanelSolicitaResurtido.Content.FindControl("lblCajaXConjuntoDesc")
        lblUnidadxCaja = PanelSolicitaResurtido.Content.FindControl("lblUnidadXCaja")
        lblUnidadxCajaDesc = PanelSolicitaResurtido.Content.FindControl("lblUnidadXCajaDesc")
        lblCodigoContenedor = PanelSolicitaResurtido.Content.FindControl("lblContenedor")
        lblContenedor = PanelSolicitaResurtido.Content.FindControl("lblContenedorDesc")
        lblCodigoCantidadRequerida = PanelSolicitaResurtido.Content.FindControl("lblCantidadRequerida")
        lblCantidadRequerida = PanelSolicitaResurtido.Content.FindControl("lblCantidadRequeridaDesc")
        lblCodigoCantidadSurtido = PanelSolicitaResurtido.Content.FindControl("lblCantidadSurtida")
        lblCantidadSurtida = PanelSolicitaResurtido.Content.FindControl("lblCantidadSurtidaDesc")
        lblCantidad = PanelSolicitaResurtido.Content.FindControl("lblCantidad")
        lblCantidadDesc = PanelSolicitaResurtido.Content.FindControl("lblCantidadDesc")
        lblCantidadCajas = PanelSolicitaResurtido.Content.FindControl("lblCantidadCajas")
        lblCantidadCajasDesc = PanelSolicitaResurtido.Content.FindControl("lblCantidadCajasDesc")
        lblUnidades = PanelSolicitaResurtido.Content.FindControl("lblUnidades")
        lblUnidadesDesc = PanelSolicitaResurtido.Content.FindControl("lblUnidadesDesc")
        lblCodigoConjunto = PanelSolicitaResurtido.Content.FindControl("lblConjunto")
        lblConjunto = PanelSolicitaResurtido.Content.FindControl("lblConjuntoDesc")
        lblCantidadConf = PanelSolicitaResurtido.Content.FindControl("lblCantidadConf")
        txtCantidadConf = PanelSolicitaResurtido.Content.FindControl("txtCantidadConf")
        lblPalletConf = PanelSolicitaResurtido.Content.FindControl("lblPalletConf")
        txtPalletConf = PanelSolicitaResurtido.Content.FindControl("txtPalletConf")
        cmdAceptaSurtido = PanelSolicitaResurtido.Content.FindControl("cmdAceptaSurtido")
        cmdCancelaSurtido = PanelSolicitaResurtido.Content.FindControl("cmdCancelaSurtido")

        Dim Variables As New VariablesRF_Class

        If _DatosResurtir.IDProducto = Nothing Then
            lblCodigo.Visible = False
            lblID.Visible = False
            lblDesc.Visible = False

            lblID.Text = Nothing
            lblDesc.Text = Nothing
        Else
            lblCodigo.Visible = True
            lblID.Visible = True
            lblDesc.Visible = True

            lblID.Text = _DatosResurtir.IDProducto
            lblDesc.Text = _DatosResurtir.NombreProducto
        End If

        If _DatosResurtir.Lote = Nothing Then
            lblCodigoLote.Visible = False
            lblLote.Visible = False

            lblLote.Text = Nothing
        Else
            lblCodigoLote.Visible = True
            lblLote.Visible = True


            lblCodigoLote.Text = _DatosResurtir.IDTipoLote
            lblLote.Text = _DatosResurtir.Lote
        End If

        If _DatosResurtir.IDEstadoCalidad = Nothing Then
            lblCodigoCalidad.Visible = False
            lblCalidad.Visible = False

            lblCalidad.Text = Nothing
        Else
            lblCodigoCalidad.Visible = True
            lblCalidad.Visible = True

            lblCalidad.Text = _DatosResurtir.NombreEstadoCalidad
        End If

        If _DatosResurtir.CajaXConjunto = 0 Then
            lblCajaxConjunto.Visible = False
            lblCajaxConjuntoDesc.Visible = False

            lblCajaxConjuntoDesc.Text = Nothing
        Else
            lblCajaxConjunto.Visible = True
            lblCajaxConjuntoDesc.Visible = True

            lblCajaxConjuntoDesc.Text = _DatosResurtir.CajaXConjunto
        End If

        If _DatosResurtir.UnidadXCaja = 0 Then
            lblUnidadxCaja.Visible = False
            lblUnidadxCajaDesc.Visible = False

            lblUnidadxCajaDesc.Text = Nothing
        Else
            lblUnidadxCaja.Visible = True
            lblUnidadxCajaDesc.Visible = True

            lblUnidadxCajaDesc.Text = _DatosResurtir.UnidadXCaja
        End If

        ' A container type of zero means none, so its labels are hidden.
        If _DatosResurtir.IDTipoContenedor = 0 Then
            lblCodigoContenedor.Visible = False
            lblContenedor.Visible = False

            lblContenedor.Text = Nothing
        Else
            lblCodigoContenedor.Visible = True
            lblContenedor.Visible = True

            lblContenedor.Text = _DatosResurtir.NombreTipoContenedor
        End If

        If _DatosResurtir.CantidadATomar = 0 Then
            lblCantidad.Visible = False
            lblCantidadDesc.Visible = False

            lblCantidadConf.Visible = False
            txtCantidadConf.Visible = False

            lblCantidadDesc.Text = Nothing
            txtCantidadConf.Text = Nothing
        Else
            lblCantidad.Visible = True
            lblCantidadDesc.Visible = True

            lblCantidadConf.Visible = True
            txtCantidadConf.Visible = True

            ' Example: a request of 2 with factor 12 and unit text U shows "2 U de 12 unidades";
            ' with factor 1 only the unit text is appended.
            lblCantidadDesc.Text = _DatosResurtir.CantidadATomar.ToString
            If _DatosResurtir.FactorConversionCantidad <> 1 Then
                lblCantidadDesc.Text &= " " & _DatosResurtir.UnidadCantidad & " de " & _DatosResurtir.FactorConversionCantidad.ToString & " unidades"
            Else
                lblCantidadDesc.Text &= " " & _DatosResurtir.UnidadCantidad
            End If

            ' Cleared so the operator must enter the quantity each time the form is shown,
            ' including on resume.
            txtCantidadConf.Text = Nothing
            ' Stored as text; _ValidaDatosResurtido reads both back and multiplies them.
            Variables.Escribe(Me.User.Identity.Name, "CantidadATomar", _DatosResurtir.CantidadATomar.ToString)
            Variables.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", _DatosResurtir.FactorConversionCantidad.ToString)
        End If

        ' The box and unit breakdown is shown only for pallet transfers (type 1); for other types
        ' it stays hidden even when CantidadCajas is set.
        If _DatosResurtir.IDTipoReposicion = enumTiposReposicion.TraspasoTarimas Then
            If _DatosResurtir.CantidadCajas = 0 Then
                lblCantidadCajas.Visible = False
                lblCantidadCajasDesc.Visible = False
                lblUnidades.Visible = False
                lblUnidadesDesc.Visible = False
            Else
                lblCantidadCajas.Visible = True
                lblCantidadCajasDesc.Visible = True
                lblUnidades.Visible = True
                lblUnidadesDesc.Visible = True

                lblCantidadCajasDesc.Text = Str(_DatosResurtir.CantidadCajas)
                lblCantidadCajasDesc.Text &= " (" & Str(_DatosResurtir.UnidadesXCaja)
                lblCantidadCajasDesc.Text &= " unidades por caja)"
                lblUnidadesDesc.Text = Str(_DatosResurtir.CantidadPiezas)
            End If
        Else
            lblCantidadCajas.Visible = False
            lblCantidadCajasDesc.Visible = False
            lblUnidades.Visible = False
            lblUnidadesDesc.Visible = False
        End If

        ' With no set, the pallet input is hidden, which also tells _ValidaDatosResurtido not to
        ' require a pallet.
        If _DatosResurtir.IDConjunto = Nothing Then
            lblCodigoConjunto.Visible = False
            lblConjunto.Visible = False
            lblPalletConf.Visible = False
            txtPalletConf.Visible = False

            lblConjunto.Text = Nothing
            txtPalletConf.Text = Nothing
        Else
            lblCodigoConjunto.Visible = True
            lblConjunto.Visible = True
            lblPalletConf.Visible = True
            txtPalletConf.Visible = True

            lblConjunto.Text = _DatosResurtir.IDConjunto
            ' The expected set id is shown in lblConjunto, but the input starts empty so the
            ' operator must type or scan it.
            txtPalletConf.Text = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Shows frmSolicitaResurtido. It loads the product assignment only when
    ''' _ExisteProductoResurtir has not already loaded it in this request, which is the case on
    ''' resume through _ActivaForma.
    ''' </summary>
    Private Sub _ActivafrmSolicitaResurtido()
        Dim Variables As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = Variables.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        If _DatosResurtir Is Nothing Then
            _DatosResurtir = New DatosResurtir_Class
            Resurtido.AsignaProductoResurtido(Me.User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtir)
        End If

        If Not Resurtido.Err Then
            ' Stored here as well because _MuestraDatosResurtido stores the factor only when a
            ' quantity is requested.
            Variables.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", _DatosResurtir.FactorConversionCantidad.ToString)
            _MuestraDatosResurtido()
            ActiveForm = frmSolicitaResurtido
        Else
            ' The stored form becomes NoHayProductoEnLocalidad, so Aceptar on frmError goes
            ' through _ActivaForma to _CancelaResurtido("SI"), which releases the task and the
            ' origin location.
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
            ActiveForm = frmError
        End If
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Asks Resurtido_Class to assign the product to replenish for the task into a fresh
    ''' _DatosResurtir and returns True when that succeeds. The loaded data stays in the field, so
    ''' _ActivafrmSolicitaResurtido in the same request does not fetch it again.
    ''' </summary>
    Private Function _ExisteProductoResurtir() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class
        _ExisteProductoResurtir = False

        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = Variables.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        _DatosResurtir = New DatosResurtir_Class
        Resurtido.AsignaProductoResurtido(Me.User.Identity.Name, _DatosResurtido.IDTarea, _DatosResurtir)

        If Not Resurtido.Err Then
            _ExisteProductoResurtir = True
        Else
            lblErrorMsg.Text = Resurtido.ErrorStr & " Por el momento no se puede resurtir, intentelo nuevamente"
        End If
        Variables = Nothing
    End Function


    ''' <summary>
    ''' Checks the typed location against the one stored for the current stage and, at the origin
    ''' stage, also reserves it. Returns True only when the text is present, numeric and equal to
    ''' the expected id, and, for the origin, the reservation succeeds.
    ''' </summary>
    Private Function _ValidaUbicacionConfirmada() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim txtLocalidadConfirma As System.Web.UI.MobileControls.TextBox

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        txtLocalidadConfirma = PanelSolicitaUbicacion.Content.FindControl("txtLocalidadConfirma")
        Dim Variables As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        _ValidaUbicacionConfirmada = False

        If Trim(txtLocalidadConfirma.Text) <> Nothing Then
            If IsNumeric(Trim(txtLocalidadConfirma.Text)) Then
                ' TipoUbicacion is re-read from storage because this runs on a postback where the
                ' structure starts empty.
                _DatosResurtido.TipoUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "TipoUbicacion")

                If _DatosResurtido.TipoUbicacion = "Origen" Then
                    'Obtenemos el código de ruta de la ubicación a la que se encuentra asignada la tarea actual
                    _DatosResurtido.IDUbicacionOrigen = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacionOrigen")

                    ' Example: with a stored origin of 1520, typing " 1520 " passes after
                    ' trimming, while 1521 fails with the mismatch message.
                    If CLng(Trim(txtLocalidadConfirma.Text)) = _DatosResurtido.IDUbicacionOrigen Then
                        _ValidaUbicacionConfirmada = True
                    End If
                Else
                    'Obtenemos el código de ruta de la ubicación a la que se encuentra asignada la tarea actual
                    _DatosResurtido.IDUbicacionDestino = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacionDestino")
                    If CLng(Trim(txtLocalidadConfirma.Text)) = _DatosResurtido.IDUbicacionDestino Then
                        _ValidaUbicacionConfirmada = True
                    End If
                End If

                ' A reservation is attempted only after the id has matched; the destination is
                ' never reserved here.
                If _ValidaUbicacionConfirmada Then
                    If _DatosResurtido.TipoUbicacion = "Origen" Then
                        Ubicacion.IDBodega = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                        Ubicacion.IDUbicacion = Trim(txtLocalidadConfirma.Text)

                        ' A failed reservation turns the earlier True back to False and shows
                        ' Ubicacion's own error text.
                        If Ubicacion.Aparta() Then
                            _ValidaUbicacionConfirmada = True
                        Else
                            _ValidaUbicacionConfirmada = False
                            lblErrorMsg.Text = Ubicacion.ErrorStr
                        End If
                    End If
                Else
                    lblErrorMsg.Text = "La ubicación confirmada no es la indicada"
                End If
            Else
                lblErrorMsg.Text = "La ubicación tiene que ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "No ha confirmado la clave de la ubicación"
        End If
        Variables = Nothing
        Ubicacion = Nothing
    End Function

    ''' <summary>
    ''' Cancels the task: releases it through LiberaTarea, also releases the origin location when
    ''' the argument is "SI", then clears the stored values and returns to the menu. Callers pass
    ''' "SI" once the origin has been reserved and "NO" from the origin screen, where nothing is
    ''' reserved yet.
    ''' </summary>
    Private Sub _CancelaResurtido(ByVal _LiberaUbicacion As String)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Resurtido As New Resurtido_Class
        Dim Variables As New VariablesRF_Class

        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = Variables.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        ' If releasing the task fails, the location is not released and the stored values stay, so
        ' the error is shown and the operator can resume.
        Resurtido.LiberaTarea(_DatosResurtido.IDTarea)
        If Not Resurtido.Err Then
            If _LiberaUbicacion = "SI" Then
                LiberaUbicacion(Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacionOrigen"))
            End If

            _goBack()
        Else
            lblErrorMsg.Text = Resurtido.ErrorStr
            ActiveForm = frmError
        End If
        Resurtido = Nothing
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Releases the task using whatever IDTarea this request already holds, without reading
    ''' storage; within _ResurteProducto, _RequiereResurtido has set it just before.
    ''' </summary>
    Private Sub _LiberaTarea()
        Dim Resurtido As New Resurtido_Class

        Resurtido.LiberaTarea(_DatosResurtido.IDTarea)
    End Sub

    ''' <summary>
    ''' Shows the location-confirmation form for the current stage. It reads the task's detail
    ''' record, picks the origin or destination id by TipoUbicacion and shows only that stage's
    ''' buttons. It stores the expected id for _ValidaUbicacionConfirmada, then loads and displays
    ''' that location's sector, aisle, side, position and name.
    ''' </summary>
    Private Sub _ActivafrmSolicitaUbicacion()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim cmdAceptaUbicacionOrigen As System.Web.UI.MobileControls.Command
        Dim cmdCancelaUbicacionOrigen As System.Web.UI.MobileControls.Command
        Dim cmdAceptaUbicacionDestino As System.Web.UI.MobileControls.Command
        Dim lblSector As System.Web.UI.MobileControls.Label
        Dim lblPasillo As System.Web.UI.MobileControls.Label
        Dim lblLado As System.Web.UI.MobileControls.Label
        Dim lblXY As System.Web.UI.MobileControls.Label
        Dim lblNombreUbicacion As System.Web.UI.MobileControls.Label
        Dim txtLocalidadConfirma As System.Web.UI.MobileControls.TextBox

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        cmdAceptaUbicacionOrigen = PanelSolicitaUbicacion.Content.FindControl("cmdAceptaUbicacionOrigen")
        cmdCancelaUbicacionOrigen = PanelSolicitaUbicacion.Content.FindControl("cmdCancelaUbicacionOrigen")
        cmdAceptaUbicacionDestino = PanelSolicitaUbicacion.Content.FindControl("cmdAceptaUbicacionDestino")
        lblSector = PanelSolicitaUbicacion.Content.FindControl("lblSector")
        lblPasillo = PanelSolicitaUbicacion.Content.FindControl("lblPasillo")
        lblLado = PanelSolicitaUbicacion.Content.FindControl("lblLado")
        lblXY = PanelSolicitaUbicacion.Content.FindControl("lblXY")
        lblNombreUbicacion = PanelSolicitaUbicacion.Content.FindControl("lblNombreUbicacion")
        txtLocalidadConfirma = PanelSolicitaUbicacion.Content.FindControl("txtLocalidadConfirma")

        Dim Variables As New VariablesRF_Class
        Dim DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim Ubicacion As New Ubicacion_Class

        If _DatosResurtido.IDTarea = Nothing Then
            _DatosResurtido.IDTarea = Variables.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If
        If _DatosResurtido.TipoUbicacion = Nothing Then
            _DatosResurtido.TipoUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "TipoUbicacion")
        End If

        DetalleTareaResurtido.IDTarea = _DatosResurtido.IDTarea
        ' A failed detail lookup goes straight to frmError with its message, and the location is
        ' never loaded.
        DetalleTareaResurtido.SeleccionaProceso()

        If Not DetalleTareaResurtido.Err Then
            'Obtenemos los datos de la ubicación a la que se encuentra asignada la tarea actual
            Ubicacion.IDBodega = DetalleTareaResurtido.IDBodega
            If _DatosResurtido.TipoUbicacion = "Origen" Then
                Ubicacion.IDUbicacion = DetalleTareaResurtido.IDUbicacionOrigen
                cmdAceptaUbicacionOrigen.Visible = True
                cmdCancelaUbicacionOrigen.Visible = True
                cmdAceptaUbicacionDestino.Visible = False

                ' Stored because the confirming postback compares the typed id with this stored
                ' value rather than with the detail record.
                Variables.Escribe(Me.User.Identity.Name, "IDUbicacionOrigen", DetalleTareaResurtido.IDUbicacionOrigen.ToString)
            Else
                Ubicacion.IDUbicacion = DetalleTareaResurtido.IDUbicacionDestino
                cmdAceptaUbicacionOrigen.Visible = False
                cmdCancelaUbicacionOrigen.Visible = False
                cmdAceptaUbicacionDestino.Visible = True

                Variables.Escribe(Me.User.Identity.Name, "IDUbicacionDestino", DetalleTareaResurtido.IDUbicacionDestino.ToString)
            End If

            Ubicacion.SeleccionaProceso()
            If Not Ubicacion.Err Then
                lblSector.Text = Ubicacion.IDSector.ToString
                lblPasillo.Text = Ubicacion.IDPasillo
                lblLado.Text = Ubicacion.IDLado.ToString
                ' Position appears as "X,Y", for example "3,7".
                lblXY.Text = Ubicacion.PosX.ToString & "," & Ubicacion.PosY.ToString
                lblNombreUbicacion.Text = Ubicacion.NombreUbicacion
                ' Cleared so the operator must type or scan the location again.
                txtLocalidadConfirma.Text = Nothing

                ActiveForm = frmSolicitaUbicacion
            Else
                lblErrorMsg.Text = Ubicacion.ErrorStr
                ActiveForm = frmError
            End If

        Else
            lblErrorMsg.Text = DetalleTareaResurtido.ErrorStr
            ActiveForm = frmError
        End If
        Variables = Nothing
        DetalleTareaResurtido = Nothing
        Ubicacion = Nothing
    End Sub


    ''' <summary>
    ''' Starts work on a task just created by _RequiereResurtido: completes it with
    ''' ComplementaResurtido, starts it for this user with ProcesaTarea, then moves on to origin
    ''' confirmation. If either call fails, the task is released, the stored form goes back to
    ''' frmSeleccionUbicacion and the location box is cleared, so Aceptar on frmError restarts at
    ''' location entry.
    ''' </summary>
    Private Sub _ResurteProducto()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Resurtido As New Resurtido_Class
        Dim Variables As New VariablesRF_Class

        Resurtido.ComplementaResurtido(_DatosResurtido.IDTarea)
        If Not Resurtido.Err Then
            Resurtido.ProcesaTarea(_DatosResurtido.IDTarea, Me.User.Identity.Name)

            If Not Resurtido.Err Then
                ' FormaActual and TipoUbicacion are stored before the form is shown, so a resume
                ' after an error or a new visit lands at the same stage.
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                Variables.Escribe(Me.User.Identity.Name, "TipoUbicacion", "Origen")
                _DatosResurtido.TipoUbicacion = "Origen"
                _ActivafrmSolicitaUbicacion()
            Else
                _LiberaTarea()

                lblErrorMsg.Text = Resurtido.ErrorStr
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _LimpiaControles("frmSeleccionUbicacion")
                ActiveForm = frmError
            End If
        Else
            _LiberaTarea()

            lblErrorMsg.Text = Resurtido.ErrorStr
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _LimpiaControles("frmSeleccionUbicacion")
            ActiveForm = frmError
        End If

        Resurtido = Nothing
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Asks Resurtido_Class to create a replenishment task for the chosen warehouse, location,
    ''' company and product. On success, the task id held in IDTarea after the call is stored for
    ''' later requests; on failure the library's message goes to lblErrorMsg.
    ''' </summary>
    Private Function _RequiereResurtido() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Resurtido As New Resurtido_Class
        Dim Variables As New VariablesRF_Class
        _RequiereResurtido = False

        If Resurtido.SolicitaResurtido(Me.User.Identity.Name, _DatosResurtido.IDBodega, _DatosResurtido.IDUbicacion, _DatosResurtido.IDCompania, _DatosResurtido.IDProducto, _DatosResurtido.IDTarea, "A") Then
            _RequiereResurtido = True
            Variables.Escribe(Me.User.Identity.Name, "IDTarea", _DatosResurtido.IDTarea)
        Else
            lblErrorMsg.Text = Resurtido.ErrorStr
        End If
        Resurtido = Nothing
        Variables = Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the product list when this form is resumed through _ActivaForma, because the
    ''' binding from an earlier request is not repeated automatically.
    ''' </summary>
    Private Sub _ActivafrmSeleccionaProducto()
        Dim cmdCancelaProducto As System.Web.UI.MobileControls.Command

        cmdCancelaProducto = PanelSolicitaUbicacion.Content.FindControl("cmdCancelaProducto")

        _CargaProductos()
        ActiveForm = frmSeleccionaProducto
    End Sub

    ''' <summary>
    ''' Queries the products the user may handle for the current warehouse and location. More than
    ''' one row binds the list for selection. Exactly one row copies its product, company and
    ''' replenishment type into _DatosResurtido so the caller can create the task directly. Zero
    ''' rows or an error leave nRegistros at zero.
    ''' </summary>
    Private Sub _CargaProductos()
        Dim olProductos As System.Web.UI.MobileControls.ObjectList

        olProductos = PanelSeleccionaProducto.Content.FindControl("olProductos")
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim Data As DataSet
        Dim Variables As New VariablesRF_Class
        _DatosResurtido.nRegistros = 0

        ' Warehouse and location fall back to stored values when the fields are zero, as on
        ' resume; the location comes from IDUbicacionAResurtir.
        If _DatosResurtido.IDBodega = Nothing Then
            _DatosResurtido.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        End If
        If _DatosResurtido.IDUbicacion = Nothing Then
            _DatosResurtido.IDUbicacion = Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacionAResurtir")
        End If

        PasilloSurtido.IDBodega = _DatosResurtido.IDBodega
        PasilloSurtido.IDUbicacion = _DatosResurtido.IDUbicacion
        PasilloSurtido.IDUsuario = Me.User.Identity.Name

        Data = PasilloSurtido.Selecciona(PasilloSurtido_Class.TipoConsulta.ConPermisoUsuario)
        If Not PasilloSurtido.Err Then
            _DatosResurtido.nRegistros = Data.Tables(0).Rows.Count
            If _DatosResurtido.nRegistros > 1 Then
                olProductos.DataSource = Data
                olProductos.DataBind()
            ElseIf _DatosResurtido.nRegistros = 1 Then
                _DatosResurtido.IDProducto = Data.Tables(0).Rows(0).Item("IDProducto")
                _DatosResurtido.IDCompania = Data.Tables(0).Rows(0).Item("IDCompania")
                _DatosResurtido.IDTipoReposicion = Data.Tables(0).Rows(0).Item("IDTipoReposicion")
            End If
        End If
        Variables = Nothing

        ' The data set is disposed in every case once its values have been bound or copied.
        If Not Data Is Nothing Then
            Data.Dispose()
            Data = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Loads the products and reports whether the operator must choose one: -1 when more than one
    ''' row came back, otherwise 0. The caller tests the result in an If, where -1 converts to True
    ''' and 0 to False.
    ''' </summary>
    Public Function _ValidaSeleccionProducto() As Integer
        _CargaProductos()

        If _DatosResurtido.nRegistros > 1 Then
            _ValidaSeleccionProducto = -1
        Else
            _ValidaSeleccionProducto = 0
        End If
    End Function

    ''' <summary>
    ''' Validates the typed location to replenish. It must be non-empty and numeric, and
    ''' Resurtido_Class.ValidaUbicacion must then accept it for this user and the stored warehouse.
    ''' On success IDBodega and IDUbicacion stay in _DatosResurtido for the rest of the request.
    ''' </summary>
    Private Function _ValidaUbicacionAResurtir() As Boolean
        Dim txtUbicacionID As System.Web.UI.MobileControls.TextBox
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        txtUbicacionID = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim Resurtido As New Resurtido_Class

        _ValidaUbicacionAResurtir = False

        If Trim(txtUbicacionID.Text) <> Nothing Then
            If IsNumeric(Trim(txtUbicacionID.Text)) Then
                _DatosResurtido.IDBodega = Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                _DatosResurtido.IDUbicacion = Trim(txtUbicacionID.Text)

                If Resurtido.ValidaUbicacion(Me.User.Identity.Name, _DatosResurtido.IDBodega, _DatosResurtido.IDUbicacion) Then
                    _ValidaUbicacionAResurtir = True
                Else
                    lblErrorMsg.Text = Resurtido.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor númerico"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la ubicación a resurtir"
        End If
        Variables = Nothing
        Resurtido = Nothing
    End Function

    ''' <summary>
    ''' Shows the first form of the process with an empty location box.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtUbicacionID As System.Web.UI.MobileControls.TextBox

        txtUbicacionID = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        txtUbicacionID.Text = Nothing
        ActiveForm = frmSeleccionUbicacion
    End Sub
    ''' <summary>
    ''' Clears the inputs of the named form; only frmSeleccionUbicacion is handled, and other names
    ''' change nothing.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim txtUbicacionID As System.Web.UI.MobileControls.TextBox

        txtUbicacionID = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                txtUbicacionID.Text = Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Guards each button handler against posts that arrive out of sequence, such as after browser
    ''' back or forward. It passes only when the stored URL is this page and the stored FormaActual
    ''' equals the form the handler belongs to. On False it writes a message, the caller shows
    ''' frmError, and its Aceptar resumes at the stored form.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim Variables As New VariablesRF_Class
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        If Variables.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Traspasos/ra_ResurtidoManual.aspx" Then
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> Variables.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _ValidaForma = False
            Else
                _ValidaForma = True
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _ValidaForma = False
        End If

        Variables = Nothing
    End Function

    ''' <summary>
    ''' Prepares the user at the start of a process. The user must have exactly one warehouse, which
    ''' is stored as IDBodega, and the role is synchronised between the session's Rol and the stored
    ''' IDRol. Returns False with a message when the lookup fails, the row count is not one, or no
    ''' stored role can be read.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim UsuarioBodegaCompania As UsuarioBodegaCompania_Class
        Dim Datos As DataSet
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim IDUsuario As String = Me.User.Identity.Name
        _usuarioBodega = True

        UsuarioBodegaCompania = New UsuarioBodegaCompania_Class
        Dim Variables As New VariablesRF_Class
        lblErrorMsg.Text = Nothing
        UsuarioBodegaCompania.IDUsuario = IDUsuario
        Datos = UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not UsuarioBodegaCompania.Err Then
            ' Any row count other than exactly one fails with the configuration message.
            If Datos.Tables(0).Rows.Count = 1 Then
                _DatosResurtido.IDBodega = Datos.Tables(0).Rows(0).Item("IDBodega")
                Variables.Escribe(Me.User.Identity.Name, "IDBodega", _DatosResurtido.IDBodega.ToString)

                ' With no role in the session, it is read from storage; with one, storage is
                ' overwritten from the session.
                If Me.Session("Rol") = Nothing Then
                    Variables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not Variables.Err Then
                        Me.Session("Rol") = CLng(Variables.Valor)
                    Else
                        _usuarioBodega = False
                    End If
                Else
                    Variables.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If

                If Not _usuarioBodega Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                _usuarioBodega = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _usuarioBodega = False
            lblErrorMsg.Text = UsuarioBodegaCompania.ErrorStr
        End If

        UsuarioBodegaCompania = Nothing
        Variables = Nothing

        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
    End Function

    ''' <summary>
    ''' Deletes the user's stored values through VariablesRF_Class by user, then returns to the
    ''' replenishment menu.
    ''' </summary>
    Private Sub _goBack()
        Dim Variables As New VariablesRF_Class

        Variables.IDUsuario = Me.User.Identity.Name
        Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Resurtido")

    End Sub
    ''' <summary>
    ''' Runs behind frmError's Aceptar. If the stored URL is this page, it resumes at the stored
    ''' FormaActual, where "Menu" returns to the menu; otherwise it redirects to the stored URL.
    ''' </summary>
    Private Sub _errorResume()
        Dim Variables As New VariablesRF_Class
        Dim _URL As String

        _URL = Variables.ObtieneValor(Me.User.Identity.Name, "URL")
        If _URL = "/LORSANIX/Radio/Traspasos/ra_ResurtidoManual.aspx" Then
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If Variables.Valor = "Menu" Then
                _goBack()
            Else
                ' A name that _ActivaForma does not list leaves the active form unchanged.
                _ActivaForma(Variables.Valor)
            End If
        Else
            RedirectToMobilePage(_URL)
        End If
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Maps a stored form name to the routine that rebuilds that form. "NoHayProductoEnLocalidad"
    ''' is not a form: it cancels the task and releases the origin location.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmSolicitaUbicacion"
                _ActivafrmSolicitaUbicacion()
            Case "frmSolicitaResurtido"
                _ActivafrmSolicitaResurtido()
            Case "NoHayProductoEnLocalidad"
                _CancelaResurtido("SI")
            Case "frmConfirmaResurtido"
                _ActivafrmConfirmaResurtido()
            Case "frmSeleccionaProducto"
                _ActivafrmSeleccionaProducto()
            Case "Menu"
                _goBack()
        End Select
    End Sub

    ''' <summary>
    ''' Checks module access for the user and the session role with Seguridad_Class, recording the
    ''' result as PermisoModulo SI or NO. A missing session role converts to 0 through CInt. When
    ''' InicioProceso is False, the message also asks the operator to review the role and user with
    ''' the administrator.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Seguridad As New Seguridad_Class
        Dim lblMsgAcceso As System.Web.UI.MobileControls.Label

        lblMsgAcceso = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim Variables As New VariablesRF_Class
        ValidaPermisos = False
        If Not Seguridad.Valida(Me.User.Identity.Name, CInt(Me.Session("Rol")), 1, 8, 22, 5) Then

            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            ValidaPermisos = True
        End If
        Variables = Nothing
    End Function

#End Region

#Region " Codigo generado por los Web Forms "
    ''' <summary>
    ''' Final confirmation; on success the stored form returns to frmSeleccionUbicacion so the
    ''' operator can start another replenishment.
    ''' </summary>
    Public Sub cmdConfirmaResurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmConfirmaResurtido") Then
            If _ConfirmaProductoEnUbicacion() Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Runs the request-form steps in order: sequence check, input check, quantity limits, then
    ''' recording. Each step relies on values the previous one put in _DatosResurtido, so the order
    ''' cannot change. On success the process moves to the destination location stage.
    ''' </summary>
    Public Sub cmdAceptaResurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSolicitaResurtido") Then
            If _ValidaDatosResurtido() Then
                If _ValidaCantidades() Then
                    If _RegistraResurtido() Then
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaUbicacion")
                        Variables.Escribe(Me.User.Identity.Name, "TipoUbicacion", "Destino")
                        _DatosResurtido.TipoUbicacion = "Destino"
                        _ActivafrmSolicitaUbicacion()
                    Else
                        ActiveForm = frmError
                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Cancels from the request form with "SI", because the origin location was reserved when it
    ''' was confirmed.
    ''' </summary>
    Public Sub cmdCancelaResurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSolicitaResurtido") Then
            _CancelaResurtido("SI")
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Origin confirmation: verifies and reserves the location, then loads the product to take. If
    ''' no product is assigned, the stored form becomes NoHayProductoEnLocalidad, so Aceptar on
    ''' frmError cancels the task.
    ''' </summary>
    Public Sub cmdAceptaUbicacionOrigen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSolicitaUbicacion") Then
            If _ValidaUbicacionConfirmada() Then
                If _ExisteProductoResurtir() Then
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaResurtido")
                    _ActivafrmSolicitaResurtido()
                Else
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Cancels with "NO" because the origin location is not yet reserved at this stage.
    ''' </summary>
    Public Sub cmdCancelaUbicacionOrigen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSolicitaUbicacion") Then
            _CancelaResurtido("NO")
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Destination confirmation only matches the id and reserves nothing, then moves on to the
    ''' confirmation form.
    ''' </summary>
    Public Sub cmdAceptaUbicacionDestino_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSolicitaUbicacion") Then
            If _ValidaUbicacionConfirmada() Then
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaResurtido")
                _ActivafrmConfirmaResurtido()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub


    ''' <summary>
    ''' Entry handler of frmSeleccionUbicacion. After the location passes validation it is stored
    ''' for resume; then either the product list is shown or, with one or no candidate product, the
    ''' task is created and started at once. Any exception is shown on frmError.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        Try
            If _ValidaForma("frmSeleccionUbicacion") Then
                If _ValidaUbicacionAResurtir() Then
                    ' Stored so _CargaProductos can recover the location when the product form is
                    ' resumed.
                    Variables.Escribe(Me.User.Identity.Name, "IDUbicacionAResurtir", _DatosResurtido.IDUbicacion.ToString)

                    ' The list was already bound by _ValidaSeleccionProducto, so the form is
                    ' activated directly without reloading.
                    If _ValidaSeleccionProducto() Then
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaProducto")
                        ActiveForm = frmSeleccionaProducto
                    ElseIf _RequiereResurtido() Then
                        _ResurteProducto()
                    Else
                        ActiveForm = frmError
                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
            Variables = Nothing
        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            Variables = Nothing
        End Try
    End Sub
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSeleccionUbicacion") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Recreated in every Page_Load so the command object exists when addCommand adds it on a
    ''' postback.
    ''' </summary>
    Public cmdSelProducto As System.Web.UI.MobileControls.ObjectListCommand
    ''' <summary>
    ''' Adds the Seleccionar command to the list's item commands when an item's commands are shown.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olProductos As System.Web.UI.MobileControls.ObjectList

        olProductos = PanelSeleccionaProducto.Content.FindControl("olProductos")
        olProductos.Commands.Add(cmdSelProducto)
    End Sub
    ''' <summary>
    ''' Handles Seleccionar on a product item. It reads product, warehouse, location, company and
    ''' replenishment type from the item's fields by position, so that order must match the columns
    ''' bound in _CargaProductos. It then creates and starts the task.
    ''' </summary>
    Public Sub olProductos_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            ' The product id is trimmed before use; the other fields are converted implicitly to
            ' the structure's numeric types.
            _DatosResurtido.IDProducto = Trim(e.ListItem.Item(2))
            _DatosResurtido.IDBodega = e.ListItem.Item(3)
            _DatosResurtido.IDUbicacion = e.ListItem.Item(4)
            _DatosResurtido.IDCompania = e.ListItem.Item(5)
            _DatosResurtido.IDTipoReposicion = e.ListItem.Item(7)

            If _RequiereResurtido() Then
                _ResurteProducto()
            Else
                ActiveForm = frmError
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaves the product list and returns to location entry, updating the stored form first so the
    ''' sequence check keeps passing.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Variables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionaProducto") Then
            Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        Else
            ActiveForm = frmError
        End If

        Variables = Nothing
    End Sub
    ''' <summary>
    ''' Public entry that simply forwards to _ActivaForma.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub
    ''' <summary>
    ''' Returns to the replenishment menu without deleting stored values, unlike _goBack.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Resurtido")
    End Sub

    ''' <summary>
    ''' Does its work only on the first request; postbacks are left to the button handlers. It
    ''' checks permissions, redirects if the stored URL names another page and records this page as
    ''' URL. It then resumes at the stored FormaActual or, when none can be read, validates the
    ''' user's warehouse and starts at location entry.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Variables As New VariablesRF_Class
        ' Created on every request, postbacks included, because addCommand needs it.
        cmdSelProducto = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                Variables.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If Variables.Err = False And Variables.Valor <> Nothing Then
                    If Variables.Valor <> "/LORSANIX/Radio/Traspasos/ra_ResurtidoManual.aspx" Then
                        RedirectToMobilePage(Variables.Valor)
                    End If
                End If
                ' Written after the redirect check, so a process left unfinished on another page
                ' is sent there first.
                Variables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Traspasos/ra_ResurtidoManual.aspx")
                Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' A readable FormaActual means an unfinished process, which resumes; when it
                ' cannot be read, a new process starts.
                If Not Variables.Err Then
                    _ActivaForma(Variables.Valor)
                Else
                    If Not _usuarioBodega() Then
                        ' Storing "Menu" makes Aceptar on frmError return to the menu instead of
                        ' resuming.
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    Else
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        _ActivafrmSeleccionUbicacion()
                    End If
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If
        Variables = Nothing

        ' Applies the styling to whichever form ended up active, on every request.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' When the view state has expired, the page cannot rebuild its forms, so it sends the operator
    ''' to the timeout page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

#End Region

End Class
