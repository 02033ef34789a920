' Drives a handheld truck-loading screen as a chain of mobile forms: dock entry, master label
' entry, then either product scanning (with an optional typed quantity) or a one-step load of the
' whole label. Progress is kept per user in VariablesRF_Class under keys such as URL, FormaActual,
' TipoProceso, IDAnden, EtiquetaMaestra and IDProducto, so a first load or the error screen's
' accept button can reopen the last recorded form. Each button handler checks ValidaFormaRF for
' its own form, runs a _Valida* check, stores the results, records the next FormaActual and calls
' the matching _Activa* method. _DatosCarga lives for one request only and is refilled from the
' stored variables before CargaCamion_Class registers a load.
Imports System.Web.UI.MobileControls
Imports System.Drawing

Partial Public Class ra_CargaProducto
    Inherits System.Web.UI.MobileControls.MobilePage
    ''' <summary>
    ''' Compared with the URL stored for the user: a different stored URL means the user's process
    ''' belongs to another page, so Page_Load and _errorResume redirect there instead of showing a
    ''' form here.
    ''' </summary>
    Private Const _URLActual As String = "/LORSANIX/Radio/Carga/ra_CargaProducto.aspx"

    ''' <summary>
    ''' Working values for one request. The page object is rebuilt on every request, so each field
    ''' starts at zero or Nothing; the methods treat those values as "not loaded yet" and fill them
    ''' from the per-user variables only when needed.
    ''' </summary>
    Private Structure EstructuraDatosCarga
        Dim URL As String
        Dim IDBodega As Long
        Dim IDAnden As Long
        Dim IDUsuario As String
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim NombreProducto As String
        Dim FormaActual As String
        Dim FormaSiguiente As String
        Dim CantidadSistema As Double
        ''' <summary>
        ''' Quantity to register for the product. Zero means "not given": _ObtieneDatosProceso then
        ''' replaces it with the units per case of the scanned code, or with 1.
        ''' </summary>
        Dim CantidadUsuario As Double
        Dim CantidadUsuario2 As Double
        ''' <summary>
        ''' Master label that the loaded products are booked against; stored under EtiquetaMaestra
        ''' once the label step succeeds in product mode.
        ''' </summary>
        Dim EtiquetaMaestra As String
        Dim IDRol As Integer
        Dim EsSupervisor As String
        Dim ConPeso As String
        Dim CantidadTotal As Double
        Dim CantidadMerma As Double
        Dim nRegistros As Integer
        Dim IDDocumentoSalida As String
        Dim IDDetalleSalida As String
        Dim IDSubDetalleSalida As String
        Dim CantidadSurtidaDocto As Double
        Dim CantidadFaltanteDocto As Double
        Dim FaltanteDocumento As Double
        Dim IDEmbarque As String
        Dim IDDetalleEmbarque As Long
        Dim IDTipoCargaCamion As Integer
        ''' <summary>
        ''' Code exactly as typed or scanned on the product form; _ObtieneDatosProceso uses it as a
        ''' DUN14 key to look up units per case.
        ''' </summary>
        Dim CodigoProducto As String
    End Structure
    Private _DatosCarga As EstructuraDatosCarga

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        'NOTA: el Diseñador Web Forms requiere la siguiente llamada de procedimiento
        'No se debe modificar con el editor de código.
        'No se debe modificar con el editor de código.
    End Sub


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador Web Forms requiere esta llamada de método
        'No se debe modificar con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Leaves the loading process. FormaSubMenu is read before Elimina wipes every variable of the
    ''' user, because after the wipe it can no longer be read. With no stored submenu the user
    ''' returns to the "Carga" submenu.
    ''' </summary>
    Private Sub _goBack()

        Dim bVarRFs As New VariablesRF_Class
        Dim sMenuBack As String

        bVarRFs.IDUsuario = Me.User.Identity.Name
        sMenuBack = bVarRFs.ObtieneValor(Me.User.Identity.Name, "FormaSubMenu")

        bVarRFs.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        If sMenuBack = Nothing Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=" & "Carga")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=" & sMenuBack)
        End If
    End Sub

    ''' <summary>
    ''' Handler behind the error screen's accept button. If the stored URL is this page, it reopens
    ''' the stored FormaActual. Error paths leave FormaActual unchanged, so the user goes back to
    ''' the step that failed. Any other stored URL is followed instead.
    ''' </summary>
    Private Sub _errorResume()

        Dim _FormaActiva As String
        Dim _URL As String

        Dim vartemp As New VariablesRF_Class

        _URL = CStr(vartemp.ObtieneValor(Me.User.Identity.Name, "URL"))
        If _URL = _URLActual Then
            vartemp.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _FormaActiva = vartemp.Valor
            _ActivaForma(_FormaActiva)
        Else
            RedirectToMobilePage(_URL)
        End If
        vartemp = Nothing
    End Sub
    ''' <summary>
    ''' Public entry to _ActivaForma, so a caller holding the page can show a form by its name.
    ''' </summary>
    Public Sub ActivaPantalla(ByVal _NombreForma As String)
        _ActivaForma(_NombreForma)
        Return
    End Sub

    ''' <summary>
    ''' Opens the dock form with the plate fields hidden and the dock box emptied, so a value from
    ''' an earlier pass cannot be resent.
    ''' </summary>
    Private Sub _ActivafrmSolicitaAnden()
        Dim lblPlacasID As Label = PanelSolicitaAnden.Content.FindControl("lblPlacasID")
        Dim txtPlacasID As TextBox = PanelSolicitaAnden.Content.FindControl("txtPlacasID")
        Dim txtAndenID As TextBox = PanelSolicitaAnden.Content.FindControl("txtAndenID")

        lblPlacasID.Visible = False
        txtPlacasID.Visible = False

        txtAndenID.Text = Nothing

        Me.ActiveForm = frmSolicitaAnden
    End Sub

    Private Sub _ActivafrmSolEtiquetaMaestra()
        Dim txtEtiquetaM As TextBox = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")


        txtEtiquetaM.Text = Nothing

        Me.ActiveForm = frmSolEtiquetaMaestra

    End Sub

    ''' <summary>
    ''' Prepares the quantity form. Company and product come from the stored variables when the
    ''' request has not loaded them yet. The product name is looked up only when missing, and a
    ''' failed lookup leaves it blank rather than stopping the form.
    ''' </summary>
    Private Sub _ActivafrmSolCantidadProducto()
        Dim lblProductoID As Label = PanelSolCantidadProducto.Content.FindControl("lblProductoID")
        Dim lblProductoDesc As Label = PanelSolCantidadProducto.Content.FindControl("lblProductoDesc")
        Dim lblCantTot As Label = PanelSolCantidadProducto.Content.FindControl("lblCantTot")
        Dim lblCantTotDesc As Label = PanelSolCantidadProducto.Content.FindControl("lblCantTotDesc")
        Dim cmdAceptaCantidadProducto As Command = PanelSolCantidadProducto.Content.FindControl("cmdAceptaCantidadProducto")
        Dim cmdCancelaCantidadProducto As Command = PanelSolCantidadProducto.Content.FindControl("cmdCancelaCantidadProducto")
        Dim txtCantidad As TextBox = PanelSolCantidadProducto.Content.FindControl("txtCantidad")

        Dim vartemp As New VariablesRF_Class
        Dim producto As New Producto_Class

        ' _DatosCarga is normally already filled by _ValidaProductoCarga on the same request
        ' (cmdCantidadProducto); these reads cover activation from _errorResume or Page_Load,
        ' where nothing is loaded yet.
        If _DatosCarga.IDCompania = 0 Then
            _DatosCarga.IDCompania = CLng(vartemp.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        End If

        If _DatosCarga.IDProducto = Nothing Then
            _DatosCarga.IDProducto = CStr(vartemp.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
        End If

        If _DatosCarga.NombreProducto = Nothing Then
            producto.IDCompania = _DatosCarga.IDCompania
            producto.IDProducto = _DatosCarga.IDProducto
            producto.SeleccionaProceso()
            If Not producto.Err Then
                _DatosCarga.NombreProducto = producto.Nombre
            End If
        End If

        lblProductoID.Text = _DatosCarga.IDProducto
        lblProductoDesc.Text = _DatosCarga.NombreProducto
        ' The total labels stay hidden and the quantity box is cleared each time, so a quantity
        ' entered earlier is never resubmitted.
        lblCantTot.Visible = False
        lblCantTotDesc.Visible = False

        cmdAceptaCantidadProducto.Visible = True
        cmdCancelaCantidadProducto.Visible = True
        txtCantidad.Text = Nothing

        Me.ActiveForm = frmSolCantidadProducto
        vartemp = Nothing
        producto = Nothing
    End Sub

    Private Sub _ActivafrmSolicitaProducto()
        Dim txtIDProducto As TextBox = PanelSolicitaProducto.Content.FindControl("txtIDProducto")

        txtIDProducto.Text = Nothing

        Me.ActiveForm = frmSolicitaProducto
    End Sub

    ''' <summary>
    ''' Maps a stored FormaActual value to its activation routine. "Menu" leaves the process through
    ''' _goBack. Any unknown name returns without changing ActiveForm, so the page keeps its default
    ''' form.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma

            Case "frmSolicitaAnden"
                _ActivafrmSolicitaAnden()

            Case "frmSolEtiquetaMaestra"
                _ActivafrmSolEtiquetaMaestra()

            Case "frmSolicitaProducto"
                _ActivafrmSolicitaProducto()

            Case "frmSolCantidadProducto"
                _ActivafrmSolCantidadProducto()

            Case "Menu"
                _goBack()
            Case Else
                Return
        End Select

        Return

    End Sub

    ''' <summary>
    ''' Decides whether the user may use this page. TipoProceso comes from the query string on
    ''' entry, or else from the stored variable, so a resumed session keeps the mode it started
    ''' with. "Producto" mode and label mode are checked with different arguments to
    ''' Seguridad_Class.Valida.
    ''' </summary>
    Private Function ValidaPermisos() As Boolean

        Dim bSegurity As New Seguridad_Class

        Dim lblMsgAcceso As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim bValido As Boolean
        Dim bVarRF As New VariablesRF_Class
        Dim TipoProceso As String
        If Page.Request.QueryString.Get("TipoProceso") <> Nothing Then
            TipoProceso = Page.Request.QueryString.Get("TipoProceso")
        Else
            TipoProceso = bVarRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
        End If

        If TipoProceso = "Producto" Then
            bValido = bSegurity.Valida(Me.User.Identity.Name, Session("Rol"), 1, 8, 27, 5)
        Else
            bValido = bSegurity.Valida(Me.User.Identity.Name, Session("Rol"), 1, 8, 43, 5)
        End If

        If Not bValido Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            ' A stored URL means a process is still open for this terminal, so the denial message
            ' adds instructions to have the role's permissions restored before the process can be
            ' finished.
            bVarRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
            If Not bVarRF.Err And bVarRF.Valor <> Nothing Then
                lblMsgAcceso.Text &= "Solicite con el administrador del sistema que restablezcan los permisos para el rol "
                lblMsgAcceso.Text += Session("IDRol") + " y el usuario " + Me.User.Identity.Name + " para el módulo de Carga de camión, "
                lblMsgAcceso.Text &= " para que se termine el proceso y se restablezca la funcionalidad de la terminal"
            End If
        End If
        bVarRF = Nothing

        bSegurity = Nothing

        Return bValido

    End Function

    ''' <summary>
    ''' Checks the product entered on frmSolicitaProducto. Blank input, an unknown product and a
    ''' product that CargaCamion_Class refuses for the stored master label each set their own
    ''' message in lblErrorMsg and return False. On success IDProducto and the typed code are stored
    ''' for later requests.
    ''' </summary>
    Private Function _ValidaProductoCarga() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDProducto As TextBox = PanelSolicitaProducto.Content.FindControl("txtIDProducto")

        Dim bVarRFs As New VariablesRF_Class
        Dim bProducto As New Producto_Class
        Dim bCargaCamion As New CargaCamion_Class
        Dim bValido As Boolean = False

        If Trim(txtIDProducto.Text) <> Nothing Then

            ' Company is read again from the stored variables on every call, since the dock step
            ' stored the company of the shipment.
            _DatosCarga.IDCompania = bVarRFs.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            If bProducto.ValidaProducto(_DatosCarga.IDCompania, Trim(txtIDProducto.Text), _DatosCarga.IDProducto, False) Then
                ' _DatosCarga.IDProducto is written as it stands after ValidaProducto, while
                ' CodigoProducto keeps the raw text; both are needed later, one for registering
                ' the load and one for the DUN14 lookup.
                bVarRFs.Escribe(Me.User.Identity.Name, "IDProducto", _DatosCarga.IDProducto)
                bVarRFs.Escribe(Me.User.Identity.Name, "CodigoProducto", Trim(txtIDProducto.Text))

                _DatosCarga.CodigoProducto = Trim(txtIDProducto.Text)

                _DatosCarga.EtiquetaMaestra = bVarRFs.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")

                ' The master label comes from the stored variables, written by cmdAceptaEtiquetaM,
                ' because the label form is not part of this request.
                If bCargaCamion.ValidaCargaProducto(_DatosCarga.EtiquetaMaestra, Me.User.Identity.Name, _DatosCarga.IDCompania, _DatosCarga.IDProducto, _DatosCarga.NombreProducto, _DatosCarga.CantidadSistema) Then
                    bValido = True
                Else
                    lblErrorMsg.Text = bCargaCamion.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "El producto indicado no existe en el sistema"
            End If
        Else
            lblErrorMsg.Text = "No se ha indicado el producto"
        End If
        bProducto = Nothing
        bCargaCamion = Nothing
        bVarRFs = Nothing

        Return bValido
    End Function

    ''' <summary>
    ''' Checks the dock number against open loads through CargaCamion_Class.ValidaCarga. On success
    ''' it stores dock, shipment, shipment detail, load type and company for the user, because the
    ''' later steps read them from storage and not from this request.
    ''' </summary>
    Private Function _ValidaAndenPlacas() As Boolean
        Dim txtAndenID As TextBox = PanelSolicitaAnden.Content.FindControl("txtAndenID")
        Dim txtEtiquetaM As TextBox = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bCargaCamion As New CargaCamion_Class
        Dim bVarRFs As New VariablesRF_Class
        Dim bValido As Boolean = False

        If Trim(txtAndenID.Text) <> Nothing Then
            ' IsNumeric also accepts decimal text; CLng then rounds it to the nearest whole
            ' number, with halves going to the even number, so "4.5" becomes dock 4 and "5.5"
            ' becomes dock 6.
            If IsNumeric(Trim(txtAndenID.Text)) Then
                _DatosCarga.IDBodega = bVarRFs.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                _DatosCarga.IDAnden = CLng(txtAndenID.Text)

                If bCargaCamion.ValidaCarga(Me.User.Identity.Name, _DatosCarga.IDBodega, _DatosCarga.IDAnden, _DatosCarga.IDEmbarque, _DatosCarga.IDDetalleEmbarque, _DatosCarga.IDCompania, _DatosCarga.IDTipoCargaCamion) Then
                    bVarRFs.Escribe(Me.User.Identity.Name, "IDAnden", Trim(txtAndenID.Text))
                    bVarRFs.Escribe(Me.User.Identity.Name, "IDEmbarque", _DatosCarga.IDEmbarque)
                    bVarRFs.Escribe(Me.User.Identity.Name, "IDDetalleEmbarque", _DatosCarga.IDDetalleEmbarque.ToString)
                    bVarRFs.Escribe(Me.User.Identity.Name, "IDTipoCargaCamion", _DatosCarga.IDTipoCargaCamion.ToString)
                    bVarRFs.Escribe(Me.User.Identity.Name, "IDCompania", _DatosCarga.IDCompania.ToString)
                    bValido = True
                Else
                    lblErrorMsg.Text = bCargaCamion.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "El anden debe ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado el anden en donde se realizara la carga"
        End If
        bCargaCamion = Nothing
        bVarRFs = Nothing

        Return bValido

    End Function

    ''' <summary>
    ''' Checks the scanned master label against the stored warehouse and dock. The label text is
    ''' trimmed and may be normalized before the check, and the normalized text is what ends up in
    ''' the text box and in _DatosCarga.
    ''' </summary>
    Private Function _ValidaEtiquetaCarga() As Boolean
        Dim txtEtiquetaM As TextBox = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bCargaCamion As New CargaCamion_Class
        Dim bVarRFs As New VariablesRF_Class
        Dim bValido As Boolean = False

        If Trim(txtEtiquetaM.Text) <> Nothing Then
            txtEtiquetaM.Text = txtEtiquetaM.Text.Trim()
            ' For the "smartbox" subproject only: labels longer than 12 characters, except those
            ' of exactly 15, are cut to their last 9 characters and padded with zeros on the right
            ' to 12. Example: a 14-character scan ending in "123456789" becomes "123456789000".
            ' Labels of 12 characters or fewer, or of exactly 15, are left unchanged.
            If Common_Class.ObtieneSubProyecto(Me.Session("cia")) = "smartbox" Then
                If Len(txtEtiquetaM.Text) > 12 And Not Len(txtEtiquetaM.Text) = 15 Then
                    txtEtiquetaM.Text = Right(txtEtiquetaM.Text, 9).ToString().Trim().PadRight(12, "0")
                End If
            End If
            _DatosCarga.IDBodega = bVarRFs.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            _DatosCarga.IDAnden = bVarRFs.ObtieneValor(Me.User.Identity.Name, "IDAnden")

            _DatosCarga.EtiquetaMaestra = txtEtiquetaM.Text
            If bCargaCamion.ValidaEtiqueta(_DatosCarga.IDBodega, _DatosCarga.IDAnden, _DatosCarga.EtiquetaMaestra, Nothing) Then
                bValido = True
            Else
                lblErrorMsg.Text = bCargaCamion.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la etiqueta de carga a validar"
        End If
        bCargaCamion = Nothing
        bVarRFs = Nothing

        Return bValido

    End Function

    ''' <summary>
    ''' Joins, in request order, the names of request parameters that begin with "_ctl". The loop
    ''' body always runs at least once, and the loop stops after it has examined the
    ''' "ASP.NET_SessionId" key or after the last key, whichever comes first.
    ''' </summary>
    Private Function _cadenaDeFlujo() As String
        Dim encontrado As Double = 0
        Dim strllave As String = Nothing
        Dim dValorCadena As String = Nothing

        Do
            strllave = Page.Request.Params.Keys(encontrado)
            ' InStr returns 1 only when "_ctl" sits at the very start of the key, so keys that
            ' merely contain it are skipped.
            If InStr(strllave, "_ctl") = 1 Then
                dValorCadena = dValorCadena & strllave
            End If
            encontrado += 1
        Loop While encontrado < Page.Request.Params.Count And strllave <> "ASP.NET_SessionId"
        Return dValorCadena
    End Function

    ''' <summary>
    ''' Completes _DatosCarga before a load is registered. Label, warehouse, company, product, role
    ''' and product code are pulled from the stored variables only when still empty, while the
    ''' product name is looked up again on every call.
    ''' </summary>
    Private Sub _ObtieneDatosProceso(ByVal _VariablesRF As VariablesRF_Class)

        Dim bProducto As New Producto_Class
        Dim bArmado As New Armado_Class

        If _DatosCarga.EtiquetaMaestra = Nothing Then
            _DatosCarga.EtiquetaMaestra = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        End If

        _DatosCarga.IDUsuario = Me.User.Identity.Name

        If _DatosCarga.IDBodega = 0 Then
            _DatosCarga.IDBodega = CLng(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        End If

        If _DatosCarga.IDCompania = Nothing Then
            _DatosCarga.IDCompania = CLng(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        End If


        If _DatosCarga.IDProducto = Nothing Then
            _DatosCarga.IDProducto = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        End If

        bProducto.IDCompania = _DatosCarga.IDCompania
        bProducto.IDProducto = _DatosCarga.IDProducto

        bProducto.SeleccionaProceso()

        If Not bProducto.Err Then
            _DatosCarga.NombreProducto = bProducto.Nombre
        End If

        ' The session role wins when present; the stored IDRol covers requests where the session
        ' no longer holds it.
        If Session("Rol") = Nothing Then
            _DatosCarga.IDRol = CInt(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        Else
            _DatosCarga.IDRol = CInt(Session("Rol"))
        End If

        If _DatosCarga.CodigoProducto = Nothing Then
            _DatosCarga.CodigoProducto = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "CodigoProducto")
        End If

        ' Zero quantity is the signal for scanning a case code. The code is looked up as a DUN14:
        ' when the lookup succeeds, the units per case are used (for example 12 for a code
        ' registered with 12 units), and otherwise 1. A typed quantity of 0 therefore takes this
        ' same path.
        If _DatosCarga.CantidadUsuario = 0 Then
            bArmado.DUN14 = _DatosCarga.CodigoProducto
            bArmado.SeleccionaProceso(Armado_Class.TipoConsulta.PorDUN14)
            If Not bArmado.Err Then
                _DatosCarga.CantidadUsuario = bArmado.UnidadXCaja
            Else
                _DatosCarga.CantidadUsuario = 1
            End If
        End If

        bProducto = Nothing
        bArmado = Nothing

    End Sub

    ''' <summary>
    ''' Releases the stored master label and leaves the process. If the release fails, FormaActual
    ''' is set to _frmSiguiente before the error form is shown, so the error screen's accept button
    ''' resumes at that form.
    ''' </summary>
    Private Sub _CancelaCargaEtiqueta(ByVal _frmSiguiente As String)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bCargaCamion As New CargaCamion_Class
        Dim bVarRFs As New VariablesRF_Class

        _DatosCarga.EtiquetaMaestra = bVarRFs.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        bCargaCamion.LiberaEtiqueta(_DatosCarga.EtiquetaMaestra, Me.User.Identity.Name)
        If Not bCargaCamion.Err Then
            _goBack()
        Else
            lblErrorMsg.Text = "No se logro liberar la etiqueta. Intente nuevamente o continue con la carga"
            bVarRFs.Escribe(Me.User.Identity.Name, "FormaActual", _frmSiguiente)
            Me.ActiveForm = frmError
        End If
        bVarRFs = Nothing
    End Sub

    ''' <summary>
    ''' Registers the whole stored master label as loaded, used when TipoProceso is not "Producto".
    ''' Failure shows CargaCamion_Class's own error text on frmError.
    ''' </summary>
    Private Function RegistraCargaEtiqueta() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bVarRFs As New VariablesRF_Class
        Dim bCargaCamion As New CargaCamion_Class
        Dim bValido As Boolean

        _ObtieneDatosProceso(bVarRFs)

        bCargaCamion.RegistraCargaEtiqueta(_DatosCarga.EtiquetaMaestra, Me.User.Identity.Name, _DatosCarga.IDBodega, _DatosCarga.IDCompania, _DatosCarga.IDRol)

        If Not bCargaCamion.Err Then
            bValido = True
        Else
            bValido = False
            lblErrorMsg.Text = bCargaCamion.ErrorStr
            Me.ActiveForm = frmError
        End If
        bVarRFs = Nothing
        bCargaCamion = Nothing
        Return bValido
    End Function

    ''' <summary>
    ''' Registers one product line against the master label with the quantity in
    ''' _DatosCarga.CantidadUsuario. When that quantity is 0, _ObtieneDatosProceso first turns it
    ''' into units per case or 1.
    ''' </summary>
    Private Function _RegistraCargaProductoPorCodigo() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bVarRFs As New VariablesRF_Class
        Dim bCargaCamion As New CargaCamion_Class
        Dim bValido As Boolean

        _ObtieneDatosProceso(bVarRFs)
        bCargaCamion.RegistraCargaProducto(_DatosCarga.EtiquetaMaestra, Me.User.Identity.Name, _DatosCarga.IDBodega, _DatosCarga.IDCompania, _DatosCarga.IDProducto, _DatosCarga.IDRol, _DatosCarga.CantidadUsuario)

        If Not bCargaCamion.Err Then
            bValido = True
        Else
            bValido = False
            lblErrorMsg.Text = bCargaCamion.ErrorStr
            Me.ActiveForm = frmError
        End If
        bVarRFs = Nothing
        bCargaCamion = Nothing
        Return bValido

    End Function

    ''' <summary>
    ''' Takes the typed quantity for the product chosen on the previous form. The text must be
    ''' present, numeric and not negative. It is rounded to nDECIMALES places, then registered, and
    ''' the user goes back to product scanning.
    ''' </summary>
    Sub cmdAceptaCantidadProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtCantidad As TextBox = PanelSolCantidadProducto.Content.FindControl("txtCantidad")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim bCargaCamion As New CargaCamion_Class
        Dim bVarRFs As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblErrorMsg.Text) Then
            If Trim(txtCantidad.Text) <> Nothing Then
                If IsNumeric(Trim(txtCantidad.Text)) Then
                    If CDbl(txtCantidad.Text) >= 0 Then
                        _DatosCarga.CantidadUsuario = Math.Round(CDbl(txtCantidad.Text), nDECIMALES)
                        If _RegistraCargaProductoPorCodigo() Then
                            ' FormaActual is moved back to frmSolicitaProducto before the form is
                            ' shown, so a later error or reload resumes at product scanning and
                            ' not at the quantity form.
                            bVarRFs.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaProducto")
                            _ActivafrmSolicitaProducto()
                        Else
                            Me.ActiveForm = frmError
                        End If
                    Else
                        lblErrorMsg.Text = "La cantidad tiene que ser un valor positivo o cero"
                        Me.ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "La cantidad tiene que ser un valor númerico"
                    Me.ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "No ha indicado la cantidad"
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        bVarRFs = Nothing
        bCargaCamion = Nothing

    End Sub
    ''' <summary>
    ''' Drops the quantity entry without registering anything and goes back to product scanning.
    ''' </summary>
    Sub cmdCancelaCantidadProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bVarRFs As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolCantidadProducto", _URLActual, lblErrorMsg.Text) Then
            bVarRFs.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaProducto")
            _ActivafrmSolicitaProducto()
        Else
            Me.ActiveForm = frmError
        End If
        bVarRFs = Nothing
    End Sub

    ''' <summary>
    ''' Quick scan: validates the code and registers it at once. CantidadUsuario is set to 0 so that
    ''' _ObtieneDatosProceso derives the quantity from the code. FormaActual is not rewritten
    ''' because the user stays on frmSolicitaProducto.
    ''' </summary>
    Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaProducto", _URLActual, lblErrorMsg.Text) Then
            If _ValidaProductoCarga() Then
                _DatosCarga.CantidadUsuario = 0
                If _RegistraCargaProductoPorCodigo() Then
                    _ActivafrmSolicitaProducto()
                Else
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If

    End Sub

    ''' <summary>
    ''' Validates the product but registers nothing yet; instead it opens the quantity form so the
    ''' user can type the amount.
    ''' </summary>
    Sub cmdCantidadProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bVarRFs As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaProducto", _URLActual, lblErrorMsg.Text) Then
            If _ValidaProductoCarga() Then
                bVarRFs.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolCantidadProducto")
                _ActivafrmSolCantidadProducto()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        bVarRFs = Nothing
    End Sub

    Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaProducto", _URLActual, lblErrorMsg.Text) Then
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' After a valid label, "Producto" mode stores the label and moves to product scanning. Any
    ''' other mode registers the whole label at once and reports success on frmError. Because
    ''' FormaActual stays frmSolEtiquetaMaestra, accepting that message returns the user to scan
    ''' another label.
    ''' </summary>
    Sub cmdAceptaEtiquetaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtEtiquetaM As TextBox = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim bCargaCamion As New CargaCamion_Class
        Dim bVarRFs As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblErrorMsg.Text) Then
            If _ValidaEtiquetaCarga() Then

                If bVarRFs.ObtieneValor(Me.User.Identity.Name, "TipoProceso") = "Producto" Then
                    bVarRFs.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))
                    bVarRFs.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaProducto")
                    _ActivafrmSolicitaProducto()
                Else
                    If RegistraCargaEtiqueta() Then
                        lblErrorMsg.Text = "Registro de carga de etiqueta con éxito"
                        Me.ActiveForm = frmError
                    Else
                        Me.ActiveForm = frmError
                    End If
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        bVarRFs = Nothing
        bCargaCamion = Nothing
    End Sub

    Sub cmdCancelaEtiquetaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblErrorMsg.Text) Then
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If

    End Sub
    ''' <summary>
    ''' Dock accepted: its data is already stored by _ValidaAndenPlacas, so only the next form is
    ''' recorded and opened.
    ''' </summary>
    Sub cmdAceptaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim bVarRFs As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaAnden", _URLActual, lblErrorMsg.Text) Then
            If _ValidaAndenPlacas() Then
                bVarRFs.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
                _ActivafrmSolEtiquetaMaestra()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        bVarRFs = Nothing
    End Sub

    Sub cmdCancelaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaAnden", _URLActual, lblErrorMsg.Text) Then
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' One exit from the error or success form for every step; _errorResume decides where to go
    ''' back to.
    ''' </summary>
    Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        _errorResume()

    End Sub

    ''' <summary>
    ''' Access was refused, so no process variables are touched; the user is sent to the loading
    ''' submenu.
    ''' </summary>
    Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=" & "Carga")
    End Sub

    ''' <summary>
    ''' Entry logic runs only on the first request; postbacks are handled by the command events.
    ''' After the permission check, a process open on another page redirects there. This page then
    ''' records itself as the user's URL and reopens the stored FormaActual. With no stored form,
    ''' the user must pass usuarioBodegaRF before a new process starts at the dock form with the
    ''' requested TipoProceso.
    ''' </summary>
    Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblMsgAcceso As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim bVarRFs As New VariablesRF_Class
        Dim _URL As String
        Dim _FormaActiva As String
        Dim bValido As Boolean


        If Not Page.IsPostBack Then
            bValido = ValidaPermisos()

            If bValido Then
                _URL = bVarRFs.ObtieneValor(Me.User.Identity.Name, "URL")
                If _URL <> Nothing Then
                    If _URL <> _URLActual Then
                        RedirectToMobilePage(bVarRFs.Valor)
                    End If
                End If
                ' The URL is written only after the redirect check, because writing it first would
                ' hide a process that is open on another page.
                bVarRFs.Escribe(Me.User.Identity.Name, "URL", _URLActual)
                bVarRFs.Escribe(Me.User.Identity.Name, "FormaSubMenu", Page.Request.QueryString.Get("FormaSubMenu"))

                bVarRFs.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                If Not bVarRFs.Err Then
                    _FormaActiva = bVarRFs.Valor
                    _ActivaForma(_FormaActiva)
                Else
                    ' On failure, FormaActual "Menu" makes the error screen's accept button leave
                    ' through _goBack.
                    If Not usuarioBodegaRF(Me.User.Identity.Name, Session("Rol"), lblErrorMsg.Text) Then
                        bVarRFs.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = frmError
                    Else
                        bVarRFs.Escribe(Me.User.Identity.Name, "TipoProceso", Page.Request.QueryString.Get("TipoProceso"))
                        bVarRFs.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaAnden")
                        _ActivafrmSolicitaAnden()
                    End If
                End If
            Else
                Me.ActiveForm = frmNoAcceso
            End If
        End If

        bVarRFs = Nothing
        ' Styling is applied on every request, postbacks included, to whichever form ended up
        ' active.
        AsignaEstiloRF(Me.ActiveForm)

    End Sub

    ''' <summary>
    ''' MobilePage raises this when the stored view state of the form is no longer available; the
    ''' user is sent to the time-out page instead of working with a stale screen.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
