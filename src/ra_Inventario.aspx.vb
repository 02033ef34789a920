' Drives a multi-screen inventory-count flow on a mobile page: each postback handler validates
' input, calls the data classes and then chooses the next form. Progress lives in a per-user
' variable store (VariablesRF_Class, keyed by the user name). FormaActual names the screen the
' user should be on, and IDBodega, IDCompania, NumeroConteo, IDUbicacion, EtiquetaConjunto,
' IDProducto, Cantidad and NumeroEtiquetas carry choices between requests. The page object and its
' _DatosInventario field are rebuilt on each request, so helpers refill empty fields from that
' store before use. Most handlers first check the posted screen against FormaActual, and error
' paths show frmError while FormaActual names the screen to resume at. The usual sequence is
' company and count number, then location, a product confirmation, label, product and quantity,
' optional general data, and finally closing the set or the location.
Imports System.Web.UI.MobileControls
Imports System.Web.UI


Public Class ra_Inventario
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    ''' <summary>
    ''' Each screen is a Form holding a Panel. The code reaches the labels, text boxes and commands
    ''' inside each panel's Content by ID through FindControl, not through declared fields.
    ''' </summary>
    Protected WithEvents Devicespecific8 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSelecionCia As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionCia As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmacionProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmacionProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionEtiqueta As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionEtiqueta As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelProductoCantidad As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmProductoCantidad As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelDatosGenerales As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmDatosGenerales As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific7 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelDatosSupervisor As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmDatosSupervisor As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific9 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific10 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNumeroConteo As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNumeroConteo As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific11 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmaCerrarUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaCerrarUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Collects the values of the set being counted. ASP.NET builds a new page object for every
    ''' request, so this starts empty on each postback. The helpers below treat 0 or Nothing in its
    ''' fields as not loaded yet and refill them from the per-user variable store.
    ''' </summary>
    Dim _DatosInventario As New DatosInventario_Class
    ''' <summary>
    ''' Loaded lazily for the current company and product by _ActivafrmDatosGenerales or
    ''' _CompletaDatosConjunto, or replaced in cmdAceptaProducto_Click. Later calls in the same
    ''' request reuse the instance. The parameterless _ValidaArmado reads SolicitaArmado from it, so
    ''' it must be set before that call.
    ''' </summary>
    Dim _ConfiguracionInventario As ConfiguracionInventario_Class
    ''' <summary>
    ''' Rebuilt in Page_Load on every request. Page_Load runs before postback events, so addCommand
    ''' finds an instance to add to olCias.
    ''' </summary>
    Public cmdSelCia As ObjectListCommand

    ''' <summary>
    ''' Asks Seguridad_Class whether the current user with Session("Rol") may use this module. The
    ''' answer is recorded as PermisoModulo SI or NO in the variable store and also returned. On
    ''' denial the message goes into the no-access panel. When InicioProceso is False, the message
    ''' also names the role and the user and notes that the module's process was left unfinished.
    ''' Page_Load calls it with True.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim _Seguridad As New Seguridad_Class
        Dim lblMsg As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim _Variables As New VariablesRF_Class
        Dim resultado As Boolean = False

        If Not _Seguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 8, 18, 5) Then
            lblMsg.Text = "No se tiene permiso para accesar a este modulo. "

            If Not InicioProceso Then
                lblMsg.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsg.Text += Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsg.Text += " porque se quedo el proceso del modulo sin terminar"
            End If

            _Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            _Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            resultado = True
        End If

        _Variables = Nothing

        Return resultado
    End Function

    ''' <summary>
    ''' Hides the eight summary labels of the general-data panel (company, location, label and
    ''' product). _ActivafrmDatosGenerales calls it first and assigns their text afterwards.
    ''' </summary>
    Private Sub _OcultaControlesDatosAnteriores()
        Dim lblCiaID_DG As Label = PanelDatosGenerales.Content.FindControl("lblCiaID_DG")
        Dim lblCiaDesc_DG As Label = PanelDatosGenerales.Content.FindControl("lblCiaDesc_DG")
        Dim lblUbicaID_DG As Label = PanelDatosGenerales.Content.FindControl("lblUbicaID_DG")
        Dim lblUbicaDesc_DG As Label = PanelDatosGenerales.Content.FindControl("lblUbicaDesc_DG")
        Dim lblEtiquetalbl As Label = PanelDatosGenerales.Content.FindControl("lblEtiquetalbl")
        Dim lblEtiqueta_DG As Label = PanelDatosGenerales.Content.FindControl("lblEtiqueta_DG")
        Dim lblProductoID_DG As Label = PanelDatosGenerales.Content.FindControl("lblProductoID_DG")
        Dim lblProductoDesc_DG As Label = PanelDatosGenerales.Content.FindControl("lblProductoDesc_DG")

        lblCiaID_DG.Visible = False
        lblCiaDesc_DG.Visible = False
        lblUbicaID_DG.Visible = False
        lblUbicaDesc_DG.Visible = False
        lblEtiquetalbl.Visible = False
        lblEtiqueta_DG.Visible = False
        lblProductoID_DG.Visible = False
        lblProductoDesc_DG.Visible = False
    End Sub

    ''' <summary>
    ''' Clears the input boxes of one screen, chosen by the same form names that are stored in
    ''' FormaActual. Any other name, such as frmNumeroConteo or frmConfirmacionProducto, clears
    ''' nothing. Handlers call it right after writing FormaActual so the next screen opens empty.
    ''' They skip it when returning to a screen whose earlier input should stay, as
    ''' cmdCancelarDatosG_Click does.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim txtEtiquetaID As TextBox = PanelSeleccionEtiqueta.Content.FindControl("txtEtiquetaID")
        Dim txtProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim txtCantidad As TextBox = PanelSeleccionProducto.Content.FindControl("txtCantidad")

        ' The quality-state box has the ID txtEdoCalID, and every lookup of it in this page uses
        ' that ID.
        Dim txtEdoCalidadID As TextBox = PanelDatosGenerales.Content.FindControl("txtEdoCalID")
        Dim txtTipoContenedorID As TextBox = PanelDatosGenerales.Content.FindControl("txtTipoContenedorID")
        Dim txtLoteF As TextBox = PanelDatosGenerales.Content.FindControl("txtLoteF")
        Dim txtLoteP As TextBox = PanelDatosGenerales.Content.FindControl("txtLoteP")
        Dim txtUnidadCaja As TextBox = PanelDatosGenerales.Content.FindControl("txtUnidadCaja")
        Dim txtCajaXConjunto As TextBox = PanelDatosGenerales.Content.FindControl("txtCajaXConjunto")
        Dim txtFechaCaducidad As TextBox = PanelDatosGenerales.Content.FindControl("txtFechaCaducidad")
        Dim txtFechaRA As TextBox = PanelDatosGenerales.Content.FindControl("txtFechaRA")

        Dim txtUsuarioID As TextBox = PanelDatosSupervisor.Content.FindControl("txtUsuarioID")
        Dim txtPassword As TextBox = PanelDatosSupervisor.Content.FindControl("txtPassword")
        Dim txtEtiquetaSup As TextBox = PanelDatosSupervisor.Content.FindControl("txtEtiquetaSup")

        Select Case NombreForma
            Case "frmSeleccionUbicacion"
                txtUbicacionID.Text = Nothing
            Case "frmSeleccionEtiqueta"
                txtEtiquetaID.Text = Nothing
            Case "frmSeleccionProducto"
                txtProductoID.Text = Nothing
                txtCantidad.Text = Nothing
            Case "frmDatosGenerales"
                txtEdoCalidadID.Text = Nothing
                txtTipoContenedorID.Text = Nothing
                txtLoteF.Text = Nothing
                txtLoteP.Text = Nothing
                txtUnidadCaja.Text = Nothing
                txtCajaXConjunto.Text = Nothing
                txtFechaCaducidad.Text = Nothing
                txtFechaRA.Text = Nothing
            Case "frmDatosSupervisor"
                txtUsuarioID.Text = Nothing
                txtPassword.Text = Nothing
                txtEtiquetaSup.Text = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Fills IDCompania and IDProducto from the store when they are empty, then looks up the
    ''' product name through Producto_Class. If the lookup sets Err, NombreProducto stays Nothing
    ''' and the product description label receives nothing.
    ''' </summary>
    Private Sub _ObtieneDatosProducto()
        Dim _Variables As New VariablesRF_Class
        Dim _Producto As New Producto_Class

        If _DatosInventario.IDCompania = 0 Then _DatosInventario.IDCompania = _Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        If _DatosInventario.IDProducto = Nothing Then _DatosInventario.IDProducto = _Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        If _DatosInventario.NombreProducto = Nothing Then
            _Producto.IDCompania = _DatosInventario.IDCompania
            _Producto.IDProducto = _DatosInventario.IDProducto

            _Producto.SeleccionaProceso()

            If Not _Producto.Err Then
                _DatosInventario.NombreProducto = _Producto.Nombre
            End If
        End If

        _Variables = Nothing
        _Producto = Nothing
    End Sub

    ''' <summary>
    ''' Starts a count round. It stores the chosen number, moves FormaActual to location selection
    ''' with a cleared box, and sets the cached number and title before showing the screen.
    ''' NumeroConteo is assigned before _ObtenTituloConteo runs, so the title comes from the new
    ''' number; for example 2 gives Segundo Conteo.
    ''' </summary>
    Private Sub _PreparaFrmConteo(ByVal _NumeroConteo As Integer)
        Dim _Variables As New VariablesRF_Class

        _Variables.Escribe(Me.User.Identity.Name, "NumeroConteo", _NumeroConteo.ToString)

        _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        _LimpiaControles("frmSeleccionUbicacion")

        _DatosInventario.NumeroConteo = _NumeroConteo
        _DatosInventario.NombreNumeroConteo = _ObtenTituloConteo()

        _ActivafrmSeleccionUbicacion()
    End Sub

    ''' <summary>
    ''' Builds the location caption from IDBodega and IDUbicacion, refilling them from the store
    ''' when they are 0. It loads Ubicacion_Class and joins IDUbicacion, IDSector, IDPasillo,
    ''' IDLado, PosX and PosY with the markers S, P, L, PX and PY. For example 120, 3, 7, 1, 4 and 2
    ''' give '120 S 3 P 7 L 1 PX 4 PY 2'. The text is cached in NombreUbicacion. After a lookup
    ''' error the cache stays Nothing and Nothing is returned.
    ''' </summary>
    Private Function _ObtenDatosUbicacion() As String
        Dim _Ubicacion As New Ubicacion_Class
        Dim _Variables As New VariablesRF_Class

        If _DatosInventario.IDBodega = 0 Then
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
            _DatosInventario.IDBodega = _Variables.Valor
        End If
        If _DatosInventario.IDUbicacion = 0 Then
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDUbicacion")
            _DatosInventario.IDUbicacion = _Variables.Valor
        End If

        If _DatosInventario.NombreUbicacion = Nothing Then
            _Ubicacion.IDBodega = _DatosInventario.IDBodega
            _Ubicacion.IDUbicacion = _DatosInventario.IDUbicacion

            _Ubicacion.SeleccionaProceso()
            If Not _Ubicacion.Err Then
                _DatosInventario.NombreUbicacion = _Ubicacion.IDUbicacion.ToString & " S " & _Ubicacion.IDSector.ToString & " P "
                _DatosInventario.NombreUbicacion &= _Ubicacion.IDPasillo & " L " & _Ubicacion.IDLado.ToString & " PX "
                _DatosInventario.NombreUbicacion &= _Ubicacion.PosX.ToString & " PY " & _Ubicacion.PosY.ToString
            End If
        End If

        _Ubicacion = Nothing
        _Variables = Nothing

        Return _DatosInventario.NombreUbicacion
    End Function

    ''' <summary>
    ''' Returns the company ID and name separated by a space. The ID is read from the store when it
    ''' is 0, and the name through Compania_Class when it is not cached. For ID 5 and name X the
    ''' result is '5 X'. If the name lookup fails, the result is the ID followed by a space.
    ''' </summary>
    Private Function _ObtenDatosCompania() As String
        Dim _Variables As New VariablesRF_Class
        Dim _Compania As New Compania_Class

        If _DatosInventario.IDCompania = 0 Then
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDCompania")
            _DatosInventario.IDCompania = _Variables.Valor
        End If

        If _DatosInventario.NombreCompania = Nothing Then
            _Compania.IDCompania = _DatosInventario.IDCompania
            _Compania.SeleccionaProceso()
            If Not _Compania.Err Then
                _DatosInventario.NombreCompania = _Compania.Nombre
            End If
        End If

        Dim lsCompania As String = _DatosInventario.IDCompania.ToString & " " & _DatosInventario.NombreCompania
        _Variables = Nothing
        _Compania = Nothing

        Return lsCompania
    End Function

    ''' <summary>
    ''' Maps NumeroConteo 1 to 4 to the title shown on each screen, reading the number from the
    ''' store when the field is 0. A cached NombreNumeroConteo is returned unchanged. A number
    ''' outside 1 to 4 leaves lsTituloConteo unassigned, so the function returns Nothing. The title
    ''' is not cached here; _PreparaFrmConteo stores it.
    ''' </summary>
    Private Function _ObtenTituloConteo() As String
        Dim _Variables As New VariablesRF_Class
        Dim lsTituloConteo As String

        If _DatosInventario.NumeroConteo = 0 Then
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "NumeroConteo")
            _DatosInventario.NumeroConteo = _Variables.Valor
        End If

        If _DatosInventario.NombreNumeroConteo = Nothing Then
            Select Case _DatosInventario.NumeroConteo
                Case 1
                    lsTituloConteo = "Primer Conteo"
                Case 2
                    lsTituloConteo = "Segundo Conteo"
                Case 3
                    lsTituloConteo = "Tercer Conteo"
                Case 4
                    lsTituloConteo = "Cuarto Conteo"
            End Select
        Else
            lsTituloConteo = _DatosInventario.NombreNumeroConteo
        End If

        _Variables = Nothing

        Return lsTituloConteo
    End Function

    ''' <summary>
    ''' Leaves the module. It deletes the user's stored variables with TipoEliminacion.PorUsuario,
    ''' which takes FormaActual and URL with them, then redirects to the inventory submenu. A later
    ''' visit therefore does not find the old FormaActual.
    ''' </summary>
    Private Sub _goBack()
        Dim _Variables As New VariablesRF_Class

        _Variables.IDUsuario = Me.User.Identity.Name
        _Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    ''' <summary>
    ''' Runs when the user accepts the error screen. It reads FormaActual and re-shows that screen
    ''' through _ActivaForma, or leaves the module when the value is Menu. This is why error paths
    ''' set FormaActual before showing frmError: that value decides where the user lands next.
    ''' </summary>
    Private Sub errorResume()
        Dim _Variables As New VariablesRF_Class

        _Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
        If _Variables.Valor = "Menu" Then
            _goBack()
        Else
            _ActivaForma(_Variables.Valor)
        End If
        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Reloads IDBodega from the store so _UsuarioCompania can query the companies of that
    ''' warehouse and bind them into olCias. The Boolean result is not used, and frmSeleccionCia is
    ''' shown in either case.
    ''' </summary>
    Private Sub _ActivafrmSeleccionCia()
        Dim _Variables As New VariablesRF_Class

        _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        _DatosInventario.IDBodega = _Variables.Valor
        _UsuarioCompania()

        ActiveForm = frmSeleccionCia
        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Shows the count-number screen for the stored warehouse and company. When
    ''' ConfiguracionBodegaCompania_Class reports InventarioInicialAUnConteo as SI, only the
    ''' first-count button stays visible; otherwise the buttons for counts 2 to 4 are shown too. A
    ''' configuration lookup error shows frmError without changing FormaActual.
    ''' </summary>
    Private Sub _ActivafrmNumeroConteo()
        Dim lblCiaID As Label = PanelNumeroConteo.Content.FindControl("lblCiaID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim cmdSegundoConteo As Command = PanelNumeroConteo.Content.FindControl("cmdSegundoConteo")
        Dim cmdTercerConteo As Command = PanelNumeroConteo.Content.FindControl("cmdTercerConteo")
        Dim cmdCuartoConteo As Command = PanelNumeroConteo.Content.FindControl("cmdCuartoConteo")
        Dim _Bodega As New ConfiguracionBodegaCompania_Class
        Dim _Variables As New VariablesRF_Class

        _Bodega.IDBodega = _Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _Bodega.IDCompania = _Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        _Bodega.SeleccionaProceso()
        If Not _Bodega.Err Then
            If _Bodega.InventarioInicialAUnConteo = "SI" Then
                cmdSegundoConteo.Visible = False
                cmdTercerConteo.Visible = False
                cmdCuartoConteo.Visible = False
            Else
                cmdSegundoConteo.Visible = True
                cmdTercerConteo.Visible = True
                cmdCuartoConteo.Visible = True
            End If
            ' lblCiaID may already hold text set by Page_Load or olCias_command. Here it is
            ' replaced with the ID and name string built by _ObtenDatosCompania.
            lblCiaID.Text = _ObtenDatosCompania()

            ActiveForm = frmNumeroConteo
        Else
            lblErrorMsg.Text = _Bodega.ErrorStr
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the company and count captions and shows the location screen. The location box is
    ''' not cleared here; callers that want it empty call _LimpiaControles first.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim lblCiaDesc_SU As Label = PanelSeleccionUbicacion.Content.FindControl("lblCiaDesc_SU")
        Dim lblConteo As Label = PanelSeleccionUbicacion.Content.FindControl("lblConteo")
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")

        lblCiaDesc_SU.Text = _ObtenDatosCompania()
        lblConteo.Text = _ObtenTituloConteo()
        ActiveForm = frmSeleccionUbicacion
    End Sub

    ''' <summary>
    ''' Shows the label screen with count, company and location captions, each taken from the cache
    ''' or fetched. NumeroEtiquetas, read from the store when it is 0, counts the sets already
    ''' closed in this location. Once it is above 0 the cancel button is hidden, leaving
    ''' cmdCerrarUbicacion_Click as the way out of the location. Only cmdAceptaUbicacion_Click makes
    ''' the button visible again, and it resets NumeroEtiquetas to 0 at the same time.
    ''' </summary>
    Private Sub _ActivafrmSeleccionEtiqueta()
        Dim lblConteoEtq As Label = PanelSeleccionEtiqueta.Content.FindControl("lblConteoEtq")
        Dim lblCiaDesc_SE As Label = PanelSeleccionEtiqueta.Content.FindControl("lblCiaDesc_SE")
        Dim lblUbicaDesc_SE As Label = PanelSeleccionEtiqueta.Content.FindControl("lblUbicaDesc_SE")
        Dim txtEtiquetaID As TextBox = PanelSeleccionEtiqueta.Content.FindControl("txtEtiquetaID")
        Dim cmdCancelaEtiqueta As Command = PanelSeleccionEtiqueta.Content.FindControl("cmdCancelaEtiqueta")
        Dim _Variables As New VariablesRF_Class

        If _DatosInventario.NombreNumeroConteo = Nothing Then
            lblConteoEtq.Text = _ObtenTituloConteo()
        Else
            lblConteoEtq.Text = _DatosInventario.NombreNumeroConteo
        End If

        ' With NombreCompania already cached, the label shows only the name. The ID-plus-name form
        ' appears only when the name had to be fetched through _ObtenDatosCompania. The same
        ' pattern repeats in the other activation routines.
        If _DatosInventario.NombreCompania = Nothing Then
            lblCiaDesc_SE.Text = _ObtenDatosCompania()
        Else
            lblCiaDesc_SE.Text = _DatosInventario.NombreCompania
        End If

        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicaDesc_SE.Text = _ObtenDatosUbicacion()
        Else
            lblUbicaDesc_SE.Text = _DatosInventario.NombreUbicacion
        End If

        If _DatosInventario.NumeroEtiquetas = 0 Then _DatosInventario.NumeroEtiquetas = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroEtiquetas")
        If _DatosInventario.NumeroEtiquetas > 0 Then
            cmdCancelaEtiqueta.Visible = False
        End If

        _Variables = Nothing
        ActiveForm = frmSeleccionEtiqueta
    End Sub

    ''' <summary>
    ''' Shows the yes or no question about whether the location holds product, with the usual
    ''' captions. The location caption always goes through _ObtenDatosUbicacion, which still returns
    ''' the cached NombreUbicacion when one is present.
    ''' </summary>
    Private Sub _ActivafrmConfirmacionProducto()
        Dim lblConteoConfPro As Label = PanelConfirmacionProducto.Content.FindControl("lblConteoConfPro")
        Dim lblCiaDesc_CP As Label = PanelConfirmacionProducto.Content.FindControl("lblCiaDesc_CP")
        Dim lblUbicaDes_CP As Label = PanelConfirmacionProducto.Content.FindControl("lblUbicaDes_CP")
        Dim _Variables As New VariablesRF_Class

        If _DatosInventario.IDBodega = 0 Then
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
            _DatosInventario.IDBodega = _Variables.Valor
        End If

        If _DatosInventario.NombreNumeroConteo = Nothing Then
            lblConteoConfPro.Text = _ObtenTituloConteo()
        Else
            lblConteoConfPro.Text = _DatosInventario.NombreNumeroConteo
        End If

        If _DatosInventario.NombreCompania = Nothing Then
            lblCiaDesc_CP.Text = _ObtenDatosCompania()
        Else
            lblCiaDesc_CP.Text = _DatosInventario.NombreCompania
        End If

        lblUbicaDes_CP.Text = _ObtenDatosUbicacion()

        _Variables = Nothing
        ActiveForm = frmConfirmacionProducto
    End Sub

    ''' <summary>
    ''' Shows the product and quantity screen with captions for count, company, location and the
    ''' current label. The label comes from EtiquetaConjunto, read from the store when the field is
    ''' empty. Inputs are not cleared here; callers that need empty boxes call _LimpiaControles
    ''' first.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim lblConteoProd As Label = PanelSeleccionProducto.Content.FindControl("lblConteoProd")
        Dim lblCiaDesc_SP As Label = PanelSeleccionProducto.Content.FindControl("lblCiaDesc_SP")
        Dim lblUbicaDesc_SP As Label = PanelSeleccionProducto.Content.FindControl("lblUbicaDesc_SP")
        Dim lblEtiqueta_SP As Label = PanelSeleccionProducto.Content.FindControl("lblEtiqueta_SP")
        Dim txtProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim txtCantidad As TextBox = PanelSeleccionProducto.Content.FindControl("txtCantidad")
        Dim _Variables As New VariablesRF_Class

        If _DatosInventario.NombreNumeroConteo = Nothing Then
            lblConteoProd.Text = _ObtenTituloConteo()
        Else
            lblConteoProd.Text = _DatosInventario.NombreNumeroConteo
        End If

        If _DatosInventario.NombreCompania = Nothing Then
            lblCiaDesc_SP.Text = _ObtenDatosCompania()
        Else
            lblCiaDesc_SP.Text = _DatosInventario.NombreCompania
        End If

        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicaDesc_SP.Text = _ObtenDatosUbicacion()
        Else
            lblUbicaDesc_SP.Text = _DatosInventario.NombreUbicacion
        End If
        If _DatosInventario.EtiquetaConjunto = Nothing Then
            lblEtiqueta_SP.Text = _Variables.ObtieneValor(Me.User.Identity.Name, "EtiquetaConjunto")
        Else
            lblEtiqueta_SP.Text = _DatosInventario.EtiquetaConjunto
        End If

        _Variables = Nothing
        ActiveForm = frmSeleccionProducto
    End Sub

    ''' <summary>
    ''' Prepares the extra-data screen for the product just accepted. It hides the summary labels,
    ''' refreshes the captions, and loads the inventory configuration for the company and product if
    ''' this request has none. Each input is shown with its label only when the matching Solicita
    ''' flag is exactly SI. Any other value, including IGUALCANTIDAD for SolicitaArmado, hides the
    ''' pair, and _ValidaDatosGenerales then fills those values itself. A configuration error shows
    ''' frmError.
    ''' </summary>
    Private Sub _ActivafrmDatosGenerales()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim lblConteo_DG As Label = PanelDatosGenerales.Content.FindControl("lblConteo_DG")
        Dim lblCiaDesc_DG As Label = PanelDatosGenerales.Content.FindControl("lblCiaDesc_DG")
        Dim lblUbicaDesc_DG As Label = PanelDatosGenerales.Content.FindControl("lblUbicaDesc_DG")
        Dim lblEtiqueta_DG As Label = PanelDatosGenerales.Content.FindControl("lblEtiqueta_DG")
        Dim lblProductoID_DG As Label = PanelDatosGenerales.Content.FindControl("lblProductoID_DG")
        Dim lblProductoDesc_DG As Label = PanelDatosGenerales.Content.FindControl("lblProductoDesc_DG")

        Dim lblEdoCalidadID As Label = PanelDatosGenerales.Content.FindControl("lblEdoCalidadID")
        Dim txtEdoCalidadID As TextBox = PanelDatosGenerales.Content.FindControl("txtEdoCalID")
        Dim lblTipoContenedorID As Label = PanelDatosGenerales.Content.FindControl("lblTipoContenedorID")
        Dim txtTipoContenedorID As TextBox = PanelDatosGenerales.Content.FindControl("txtTipoContenedorID")
        Dim lblLoteF As Label = PanelDatosGenerales.Content.FindControl("lblLoteF")
        Dim txtLoteF As TextBox = PanelDatosGenerales.Content.FindControl("txtLoteF")
        Dim lblLoteP As Label = PanelDatosGenerales.Content.FindControl("lblLoteP")
        Dim txtLoteP As TextBox = PanelDatosGenerales.Content.FindControl("txtLoteP")
        Dim lblUnidadCaja As Label = PanelDatosGenerales.Content.FindControl("lblUnidadCaja")
        Dim txtUnidadCaja As TextBox = PanelDatosGenerales.Content.FindControl("txtUnidadCaja")
        Dim lblCajaXConjunto As Label = PanelDatosGenerales.Content.FindControl("lblCajaXConjunto")
        Dim txtCajaXConjunto As TextBox = PanelDatosGenerales.Content.FindControl("txtCajaXConjunto")
        Dim lblFechaCaducidad As Label = PanelDatosGenerales.Content.FindControl("lblFechaCaducidad")
        Dim txtFechaCaducidad As TextBox = PanelDatosGenerales.Content.FindControl("txtFechaCaducidad")
        Dim lblFechaRA As Label = PanelDatosGenerales.Content.FindControl("lblFechaRA")
        Dim txtFechaRA As TextBox = PanelDatosGenerales.Content.FindControl("txtFechaRA")

        Dim _Variables As New VariablesRF_Class

        _OcultaControlesDatosAnteriores()
        If _DatosInventario.NombreNumeroConteo = Nothing Then
            lblConteo_DG.Text = _ObtenTituloConteo()
        Else
            lblConteo_DG.Text = _DatosInventario.NombreNumeroConteo
        End If

        If _DatosInventario.NombreCompania = Nothing Then
            lblCiaDesc_DG.Text = _ObtenDatosCompania()
        Else
            lblCiaDesc_DG.Text = _DatosInventario.NombreCompania
        End If
        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicaDesc_DG.Text = _ObtenDatosUbicacion()
        Else
            lblUbicaDesc_DG.Text = _DatosInventario.NombreUbicacion
        End If

        ' lblEtiqueta_DG gets text only when the cached label is empty; with a cached
        ' EtiquetaConjunto it keeps its previous text.
        If _DatosInventario.EtiquetaConjunto = Nothing Then
            lblEtiqueta_DG.Text = _Variables.ObtieneValor(Me.User.Identity.Name, "EtiquetaConjunto")
        End If

        If _DatosInventario.IDProducto = Nothing Then
            _ObtieneDatosProducto()
        End If
        lblProductoID_DG.Text = _DatosInventario.IDProducto
        lblProductoDesc_DG.Text = _DatosInventario.NombreProducto

        ' IDTipoInventario is always 1 wherever this page loads ConfiguracionInventario_Class, so
        ' all paths read the same configuration row for a company and product.
        If _ConfiguracionInventario Is Nothing Then
            _ConfiguracionInventario = New ConfiguracionInventario_Class
            _ConfiguracionInventario.IDCompania = _DatosInventario.IDCompania
            _ConfiguracionInventario.IDProducto = _DatosInventario.IDProducto
            _ConfiguracionInventario.IDTipoInventario = 1

            _ConfiguracionInventario.SeleccionaProceso()
        End If

        If Not _ConfiguracionInventario.Err Then
            If _ConfiguracionInventario.SolicitaEstadoCalidad = "SI" Then
                txtEdoCalidadID.Visible = True
                lblEdoCalidadID.Visible = True
            Else
                lblEdoCalidadID.Visible = False
                txtEdoCalidadID.Visible = False
            End If
            If _ConfiguracionInventario.SolicitaTipoContenedor = "SI" Then
                lblTipoContenedorID.Visible = True
                txtTipoContenedorID.Visible = True
            Else
                lblTipoContenedorID.Visible = False
                txtTipoContenedorID.Visible = False
            End If
            If _ConfiguracionInventario.SolicitaLoteFabricante = "SI" Then
                lblLoteF.Visible = True
                txtLoteF.Visible = True
            Else
                lblLoteF.Visible = False
                txtLoteF.Visible = False
            End If
            If _ConfiguracionInventario.SolicitaLoteProveedor = "SI" Then
                lblLoteP.Visible = True
                txtLoteP.Visible = True
            Else
                lblLoteP.Visible = False
                txtLoteP.Visible = False
            End If
            If _ConfiguracionInventario.SolicitaArmado = "SI" Then
                lblUnidadCaja.Visible = True
                lblCajaXConjunto.Visible = True
                txtUnidadCaja.Visible = True
                txtCajaXConjunto.Visible = True
            Else
                lblUnidadCaja.Visible = False
                lblCajaXConjunto.Visible = False
                txtUnidadCaja.Visible = False
                txtCajaXConjunto.Visible = False
            End If
            If _ConfiguracionInventario.SolicitaFechaCaducidad = "SI" Then
                lblFechaCaducidad.Visible = True
                txtFechaCaducidad.Visible = True
            Else
                lblFechaCaducidad.Visible = False
                txtFechaCaducidad.Visible = False
            End If
            If _ConfiguracionInventario.SolicitaFechaReanalisis = "SI" Then
                lblFechaRA.Visible = True
                txtFechaRA.Visible = True
            Else

                lblFechaRA.Visible = False
                txtFechaRA.Visible = False
            End If

            ActiveForm = frmDatosGenerales
        Else
            lblErrorMsg.Text = _ConfiguracionInventario.ErrorStr
            ActiveForm = frmError
        End If

        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Dispatches a stored form name to its activation routine, so Page_Load, errorResume and
    ''' ActivaPantalla can put the user back on any step. frmDatosSupervisor is shown without
    ''' refreshing anything, and Menu leaves the module. A name with no case, such as frmError or an
    ''' empty value, changes nothing and the page keeps its current ActiveForm.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmNumeroConteo"
                _ActivafrmNumeroConteo()
            Case "frmSeleccionCia"
                _ActivafrmSeleccionCia()
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmConfirmacionProducto"
                _ActivafrmConfirmacionProducto()
            Case "frmSeleccionEtiqueta"
                _ActivafrmSeleccionEtiqueta()
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmDatosGenerales"
                _ActivafrmDatosGenerales()
            Case "frmDatosSupervisor"
                ActiveForm = frmDatosSupervisor
            Case "frmConfirmaCerrarUbicacion"
                _ActivafrmConfirmaCerrarUbicacion()
            Case "Menu"
                _goBack()
        End Select
    End Sub

    ''' <summary>
    ''' Requires the user to be assigned exactly one warehouse. With one row it caches and stores
    ''' IDBodega, then synchronises the role. Any other row count, including zero, returns False
    ''' with the message about more than one warehouse. A query error or a failed role restore also
    ''' returns False. The message goes into the shared error label, which Page_Load then shows.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim loResult As Boolean = True
        Dim loUsuarioBodegaCompania As UsuarioBodegaCompania_Class
        Dim loDatos As DataSet
        Dim loVariables As VariablesRF_Class

        loUsuarioBodegaCompania = New UsuarioBodegaCompania_Class
        loVariables = New VariablesRF_Class
        lblErrorMsg.Text = Nothing
        loUsuarioBodegaCompania.IDUsuario = Me.User.Identity.Name

        loDatos = loUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not loUsuarioBodegaCompania.Err Then
            If loDatos.Tables(0).Rows.Count = 1 Then
                _DatosInventario.IDBodega = loDatos.Tables(0).Rows(0).Item("IDBodega")

                loVariables.Escribe(Me.User.Identity.Name, "IDBodega", _DatosInventario.IDBodega.ToString)

                If Session("Rol") = Nothing Then
                    ' Session and store hold the role separately. When the session has none, the
                    ' stored IDRol restores it; otherwise the session value is written to the
                    ' store, so both agree for ValidaPermisos and later requests.
                    loVariables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not loVariables.Err Then
                        Session("Rol") = CLng(loVariables.Valor)
                    Else
                        loResult = False
                    End If
                Else
                    loVariables.Escribe(Me.User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                If Not loResult Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                loResult = 0
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario tiene permisos para mas de una bodega"
            End If
        Else
            loResult = 0
            lblErrorMsg.Text = loUsuarioBodegaCompania.ErrorStr
        End If

        loUsuarioBodegaCompania = Nothing
        loVariables = Nothing

        If Not loDatos Is Nothing Then
            loDatos.Dispose()
            loDatos = Nothing
        End If

        Return loResult
    End Function

    ''' <summary>
    ''' Lists the companies the user may work with in the cached IDBodega. With exactly one row it
    ''' caches IDCompania and Nombre, stores IDCompania and returns True, so the caller can skip the
    ''' selection screen. With any other count it binds the rows into olCias and returns False. On a
    ''' query error it returns False without binding.
    ''' </summary>
    Private Function _UsuarioCompania() As Boolean
        Dim olCias As ObjectList = PanelSelecionCia.Content.FindControl("olCias")

        Dim resultado As Boolean = True
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim _datos As DataSet
        Dim _Variables As New VariablesRF_Class
        _UsuarioBodegaCompania.IDUsuario = Me.User.Identity.Name
        _UsuarioBodegaCompania.IDBodega = _DatosInventario.IDBodega

        _datos = _UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.CompaniasBodega)

        If Not _UsuarioBodegaCompania.Err Then
            If _datos.Tables(0).Rows.Count = 1 Then
                _DatosInventario.IDCompania = _datos.Tables(0).Rows(0).Item("IDCompania")
                _DatosInventario.NombreCompania = _datos.Tables(0).Rows(0).Item("Nombre")
                _Variables.Escribe(Me.User.Identity.Name, "IDCompania", _DatosInventario.IDCompania.ToString)
            Else
                olCias.DataSource = _datos
                olCias.DataBind()
                resultado = False
            End If
        Else
            resultado = False
        End If

        _Variables = Nothing

        If Not _datos Is Nothing Then
            _datos.Dispose()
            _datos = Nothing
        End If
        Return resultado
    End Function

    Private Function _ValidaFormaActual(ByVal _sNombreForma As String) As Boolean
        Dim _Variables As New VariablesRF_Class
        Dim _resultado As Boolean = True

        _Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
        If _Variables.Valor <> _sNombreForma Then
            _ActivaForma(_Variables.Valor)
            _resultado = False
        End If

        _Variables = Nothing
        Return _resultado
    End Function

    ''' <summary>
    ''' Completes _DatosInventario before the set is closed. It fills IDs, count, location, label
    ''' and quantity from the store when they are empty, and replaces each value the configuration
    ''' does not ask the user for (flag NO) with its configured default. It then checks that quality
    ''' state, container type, both assembly numbers and the expiry date are set; lot numbers and
    ''' the re-analysis date may stay empty. Values typed on frmDatosGenerales survive only because
    ''' _ValidaDatosGenerales puts them into the same object earlier in the same request.
    ''' </summary>
    Private Function _CompletaDatosConjunto() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Variables As New VariablesRF_Class
        Dim _Producto As New Producto_Class
        Dim _Caducidad As New Caducidad_Class

        Dim resultado As Boolean = True

        If _ConfiguracionInventario Is Nothing Then
            _ConfiguracionInventario = New ConfiguracionInventario_Class
            _ConfiguracionInventario.IDCompania = _DatosInventario.IDCompania
            _ConfiguracionInventario.IDProducto = _DatosInventario.IDProducto
            _ConfiguracionInventario.IDTipoInventario = 1


            _ConfiguracionInventario.SeleccionaProceso()
        End If

        If Not _ConfiguracionInventario.Err Then
            _DatosInventario.IDUsuario = Me.User.Identity.Name


            If _DatosInventario.IDCompania = 0 Then
                _DatosInventario.IDCompania = _Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            End If
            If _DatosInventario.IDProducto = Nothing Then
                _DatosInventario.IDProducto = _Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")
            End If
            If _DatosInventario.IDBodega = 0 Then
                _DatosInventario.IDBodega = _Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            End If
            If _DatosInventario.NumeroConteo = 0 Then
                _DatosInventario.NumeroConteo = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroConteo")
            End If
            If _DatosInventario.IDUbicacion = 0 Then
                _DatosInventario.IDUbicacion = _Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
            End If
            If _DatosInventario.EtiquetaConjunto = Nothing Then
                _DatosInventario.EtiquetaConjunto = _Variables.ObtieneValor(Me.User.Identity.Name, "EtiquetaConjunto")
            End If
            If _DatosInventario.Cantidad = 0 Then
                _DatosInventario.Cantidad = _Variables.ObtieneValor(Me.User.Identity.Name, "Cantidad")
            End If

            'Estado de calidad
            If _ConfiguracionInventario.SolicitaEstadoCalidad = "NO" Then
                _DatosInventario.IDEstadoCalidad = _ConfiguracionInventario.IDEstadoCalidad
            End If
            ' From here the container, lot and assembly blocks run only while resultado is True,
            ' so the first missing value decides the message.
            If _DatosInventario.IDEstadoCalidad = Nothing Then
                resultado = False
                lblErrorMsg.Text = "Falta el estado de calidad. Revice la configuración del inventario para el producto"
                lblErrorMsg.Text &= " o ingrese el dato"
            End If

            'Tipo de contenedor
            If resultado Then
                If _ConfiguracionInventario.SolicitaTipoContenedor = "NO" Then
                    _DatosInventario.IDTipoContenedor = _ConfiguracionInventario.IDTipoContenedor
                End If
                If _DatosInventario.IDTipoContenedor = 0 Then
                    resultado = False
                    lblErrorMsg.Text = "Falta el Tipo de contenedor. Revice la configuración del inventario para el producto"
                    lblErrorMsg.Text &= " o ingrese el dato"
                End If
            End If

            If resultado Then
                If _ConfiguracionInventario.SolicitaLoteFabricante = "NO" Then
                    _DatosInventario.LoteFabricante = _ConfiguracionInventario.LoteFabricante
                End If
            End If


            If resultado Then
                If _ConfiguracionInventario.SolicitaLoteProveedor = "NO" Then
                    _DatosInventario.LoteProveedor = _ConfiguracionInventario.LoteProveedor
                End If
            End If


            'Unidades por caja y cajas por tarima
            If resultado Then
                If _ConfiguracionInventario.SolicitaArmado = "NO" Then
                    _DatosInventario.UnidadXCaja = _ConfiguracionInventario.UnidadXCaja
                    _DatosInventario.CajaXConjunto = _ConfiguracionInventario.CajaXConjunto
                End If

                ' UnidadXCaja is tested against Nothing and CajaXConjunto against 0, and either
                ' unset value fails. For example 24 and 0 stop here with the assembly message.
                If _DatosInventario.UnidadXCaja = Nothing Or _DatosInventario.CajaXConjunto = 0 Then
                    resultado = False
                    lblErrorMsg.Text = "Falta la información del armado de la tarima (unidadxcaja y caja por conjunto). "
                    lblErrorMsg.Text &= " Revice la configuración del inventario para el producto o ingrese el dato"
                End If
            End If

            ' Product_Class and Caducidad_Class are consulted when either date is not requested
            ' from the user. The product's IDCaducidad feeds FechasCaducidad, whose dates are used
            ' below when IDCriterioFechaCaducidad is 1. An error from either lookup sets resultado
            ' to False with that class's own text.
            If _ConfiguracionInventario.SolicitaFechaCaducidad = "NO" Or _ConfiguracionInventario.SolicitaFechaReanalisis = "NO" Then
                _Producto.IDCompania = _DatosInventario.IDCompania
                _Producto.IDProducto = _DatosInventario.IDProducto

                _Producto.SeleccionaProceso()
                If Not _Producto.Err Then
                    _Caducidad.IDCaducidad = _Producto.IDCaducidad
                    _Caducidad.FechasCaducidad()

                    If _Caducidad.Err Then
                        resultado = False
                        lblErrorMsg.Text = _Caducidad.ErrorStr
                    End If
                Else
                    resultado = False
                    lblErrorMsg.Text = _Producto.ErrorStr
                End If
            End If

            ' An expiry date that is not requested comes from Caducidad_Class when
            ' IDCriterioFechaCaducidad is 1, and from the configuration otherwise; a Nothing
            ' result then fails. The re-analysis date is filled the same way but is not required.
            If resultado Then
                If _ConfiguracionInventario.SolicitaFechaCaducidad = "NO" Then
                    If _ConfiguracionInventario.IDCriterioFechaCaducidad = 1 Then
                        _DatosInventario.FechaCaducidad = _Caducidad.FechaCaducidad
                    Else
                        _DatosInventario.FechaCaducidad = _ConfiguracionInventario.FechaCaducidad
                    End If
                End If
                If _DatosInventario.FechaCaducidad = Nothing Then
                    resultado = False
                    lblErrorMsg.Text = "Falta La fecha de caducidad. Revice la configuración del inventario para el producto"
                    lblErrorMsg.Text &= " o ingrese el dato"
                End If
            End If
            If resultado Then
                If _ConfiguracionInventario.SolicitaFechaReanalisis = "NO" Then
                    If _ConfiguracionInventario.IDCriterioFechaCaducidad = 1 Then
                        _DatosInventario.FechaReanalisis = _Caducidad.FechaReanalisis
                    Else
                        _DatosInventario.FechaReanalisis = _ConfiguracionInventario.FechaReanalisis
                    End If
                End If

            End If
        Else
            resultado = False
            lblErrorMsg.Text = _ConfiguracionInventario.ErrorStr
        End If

        _Variables = Nothing
        _Producto = Nothing
        _Caducidad = Nothing

        Return resultado

    End Function

    ''' <summary>
    ''' Checks the typed product for the stored company with Producto_Class.ValidaProducto, which
    ''' receives _DatosInventario.IDProducto as its third argument. It then loads the stored
    ''' location. When IDUsoUbicacion is 2, PasilloSurtido_Class must also find the product for that
    ''' warehouse, location and company; otherwise a valid product passes. On success the name is
    ''' cached and IDProducto is stored for later requests. Each failure leaves its message in
    ''' lblErrorMsg and returns False.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim txtCantidad As TextBox = PanelSeleccionProducto.Content.FindControl("txtCantidad")

        Dim _Variables As New VariablesRF_Class
        Dim _Producto As New Producto_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _Pasillo As New PasilloSurtido_Class

        lblErrorMsg.Text = Nothing

        Dim resultado As Boolean = False

        If Trim(txtProductoID.Text) <> Nothing Then
            _DatosInventario.IDCompania = _Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            If _Producto.ValidaProducto(_DatosInventario.IDCompania, Trim(txtProductoID.Text), _DatosInventario.IDProducto, False) Then
                _DatosInventario.IDBodega = _Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                _DatosInventario.IDUbicacion = _Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
                _Ubicacion.IDBodega = _DatosInventario.IDBodega
                _Ubicacion.IDUbicacion = _DatosInventario.IDUbicacion
                _Ubicacion.SeleccionaProceso()
                If Not _Ubicacion.Err Then
                    If _Ubicacion.IDUsoUbicacion = 2 Then
                        _Pasillo.IDBodega = _DatosInventario.IDBodega
                        _Pasillo.IDUbicacion = _DatosInventario.IDUbicacion
                        _Pasillo.IDCompania = _DatosInventario.IDCompania
                        _Pasillo.IDProducto = _DatosInventario.IDProducto

                        _Pasillo.SeleccionaProceso()
                        If Not _Pasillo.Err Then
                            _DatosInventario.NombreProducto = _Producto.Nombre
                            _Variables.Escribe(Me.User.Identity.Name, "IDProducto", _DatosInventario.IDProducto)
                            resultado = True
                        Else
                            lblErrorMsg.Text = "El producto no esta definido en el pasillo de surtido de la ubicación"
                        End If
                    Else
                        _DatosInventario.NombreProducto = _Producto.Nombre
                        _Variables.Escribe(Me.User.Identity.Name, "IDProducto", _DatosInventario.IDProducto)
                        resultado = True
                    End If
                Else
                    lblErrorMsg.Text = _Ubicacion.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "El producto indicado no esta definido en el sistema"
            End If
        Else
            lblErrorMsg.Text = "No se ha indicado el ID del producto"
        End If

        _Variables = Nothing
        _Producto = Nothing
        _Ubicacion = Nothing
        _Pasillo = Nothing

        Return resultado
    End Function

    ''' <summary>
    ''' Accepts a trimmed quantity that IsNumeric recognises and that is not zero. It caches the
    ''' value in Cantidad and stores it as text for later requests, including the IGUALCANTIDAD case
    ''' in _ValidaDatosGenerales. For example ' 12 ' is stored as 12, 'abc' fails as non-numeric and
    ''' '0' fails as zero. Empty input gets its own message.
    ''' </summary>
    Private Function _ValidaCantidad() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim txtCantidad As TextBox = PanelSeleccionProducto.Content.FindControl("txtCantidad")
        Dim _Variables As New VariablesRF_Class
        Dim _Producto As New Producto_Class

        Dim resultado As Boolean = False

        If Trim(txtCantidad.Text) <> Nothing Then
            If IsNumeric(Trim(txtCantidad.Text)) Then
                If CDbl(Trim(txtCantidad.Text)) = 0 Then
                    lblErrorMsg.Text = "La cantidad no puede ser cero"
                Else
                    _DatosInventario.Cantidad = Trim(txtCantidad.Text)
                    _Variables.Escribe(Me.User.Identity.Name, "Cantidad", _DatosInventario.Cantidad.ToString)

                    resultado = True
                End If
            Else
                lblErrorMsg.Text = "La cantidad debe ser un valor numerico"
            End If
        Else
            lblErrorMsg.Text = "No se ha especificado la cantidad"
        End If

        _Variables = Nothing
        Return resultado
    End Function

    ''' <summary>
    ''' Accepts the quality state only if EstadoCalidad_Class finds it. On success the value is
    ''' copied into _DatosInventario, where _CompletaDatosConjunto then sees it as set. On failure
    ''' the class's ErrorStr becomes the message.
    ''' </summary>
    Private Function _ValidaEstadoCalidad(ByVal _IDEstadoCalidad As String) As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Estado As New EstadoCalidad_Class
        Dim resultado As Boolean

        _Estado.IDEstadoCalidad = _IDEstadoCalidad

        _Estado.SeleccionaProceso()

        If Not _Estado.Err Then
            resultado = True
            _DatosInventario.IDEstadoCalidad = _IDEstadoCalidad
        Else
            resultado = False
            lblErrorMsg.Text = _Estado.ErrorStr
        End If

        _Estado = Nothing
        Return resultado
    End Function

    ''' <summary>
    ''' Requires a numeric ID and then an existing TipoContenedor entry through EntidadABC_Class.
    ''' Only then is IDTipoContenedor set, and _CompletaDatosConjunto later requires it to be
    ''' non-zero.
    ''' </summary>
    Private Function _ValidaTipoContenedor(ByVal _IDTipoContenedor As String) As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Tipo As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
        Dim resultado As Boolean

        If IsNumeric(_IDTipoContenedor) Then
            _Tipo.ID = _IDTipoContenedor

            _Tipo.SeleccionaProceso()
            If Not _Tipo.Err Then
                resultado = True
                _DatosInventario.IDTipoContenedor = _IDTipoContenedor
            Else
                resultado = False
                lblErrorMsg.Text = _Tipo.ErrorStr
            End If
        Else
            resultado = False
            lblErrorMsg.Text = "El tipo de contenedor debe ser un valor numerico"

        End If

        _Tipo = Nothing
        Return resultado
    End Function

    ''' <summary>
    ''' Checks that both assembly numbers are numeric and that Armado_Class has a presentation for
    ''' the cached company and product with those values (query PresentacionXUxCyCxC). Only a found
    ''' presentation copies the two numbers into _DatosInventario. The parameterless overload later
    ''' compares the quantity with their product.
    ''' </summary>
    Private Function _ValidaArmado(ByVal _UnidadXCaja As String, ByVal _CajaXConjunto As String) As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Armado As New Armado_Class
        Dim resultado As Boolean

        If IsNumeric(_UnidadXCaja) Then
            If IsNumeric(_CajaXConjunto) Then
                _Armado.IDCompania = _DatosInventario.IDCompania
                _Armado.IDProducto = _DatosInventario.IDProducto
                _Armado.UnidadXCaja = _UnidadXCaja
                _Armado.CajaXConjunto = _CajaXConjunto

                _Armado.SeleccionaProceso(Armado_Class.TipoConsulta.PresentacionXUxCyCxC)

                If Not _Armado.Err Then
                    resultado = True
                    _DatosInventario.UnidadXCaja = _UnidadXCaja
                    _DatosInventario.CajaXConjunto = _CajaXConjunto
                Else
                    resultado = False
                    lblErrorMsg.Text = _Armado.ErrorStr
                End If
            Else
                resultado = False
                lblErrorMsg.Text = "El número de cajas por tarima tiene que ser un valor numerico"
            End If
        Else
            resultado = False
            lblErrorMsg.Text = "Las unidades por caja tiene que ser un valor numerico"
        End If

        _Armado = Nothing
        Return resultado
    End Function

    ''' <summary>
    ''' Parses a 10-character date whose day, month and year sit at character positions 0-1, 3-4 and
    ''' 6-9; the separators between them are not checked. On success the date goes into the ByRef
    ''' _dtFecha. For a property argument such as _DatosInventario.FechaCaducidad, Visual Basic
    ''' writes it back after the call. Failures set _dtFecha to Nothing and write a message naming
    ''' _TipoFecha. The untyped return hands back the Boolean as Object.
    ''' </summary>
    Private Function _ValidaFecha(ByVal _sFecha As String, ByVal _TipoFecha As String, ByRef _dtFecha As DateTime)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim fecha As DateTime
        Dim dia As String
        Dim mes As String
        Dim año As String
        Dim bandera As Boolean

        If _sFecha.Length = 10 Then
            dia = _sFecha.Substring(0, 2)
            mes = _sFecha.Substring(3, 2)
            año = _sFecha.Substring(6, 4)
            If IsNumeric(dia) And IsNumeric(mes) And IsNumeric(año) Then

                ' The outer Try probes whether the current culture accepts a fixed day-first
                ' string. If CDate accepts it, the input is parsed as day/month/year. If the probe
                ' throws, the input is rebuilt as month/day/year instead. In both orders a failing
                ' CDate gives the 'no es una fecha valida' message.
                Try
                    fecha = CDate("31/12/2005")
                    Try
                        fecha = CDate(dia & "/" & mes & "/" & año)
                        _dtFecha = fecha
                        bandera = True
                    Catch ex As Exception
                        bandera = False
                        _dtFecha = Nothing
                        lblErrorMsg.Text = "La " & _TipoFecha & " no es una fecha valida"
                    End Try
                Catch ex As Exception
                    Try
                        fecha = CDate(mes & "/" & dia & "/" & año)
                        _dtFecha = fecha
                        bandera = True
                    Catch ex2 As Exception
                        bandera = False
                        _dtFecha = Nothing
                        lblErrorMsg.Text = "La " & _TipoFecha & " no es una fecha valida"
                    End Try

                End Try
            Else
                bandera = False
                _dtFecha = Nothing
                lblErrorMsg.Text = "El formato de la fecha " & _TipoFecha & " es incorrecto"
            End If
        Else
            bandera = False
            _dtFecha = Nothing
            lblErrorMsg.Text = "El formato de la fecha " & _TipoFecha & " es incorrecto"
        End If

        Return bandera
    End Function

    ''' <summary>
    ''' Validates the inputs of frmDatosGenerales against a freshly loaded configuration for the
    ''' stored company and product, checking only the fields whose Solicita flag asks for them.
    ''' Checks run in order: quality state, container type, lots, assembly, expiry, re-analysis.
    ''' Each runs only while resultado is True, so the first failure decides the message. Accepted
    ''' values go into _DatosInventario for _CompletaDatosConjunto in the same request. Lots and the
    ''' re-analysis date may be left blank and become Nothing.
    ''' </summary>
    Private Function _ValidaDatosGenerales() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblEdoCalidadID As Label = PanelDatosGenerales.Content.FindControl("lblEdoCalidadID")
        Dim txtEdoCalidadID As TextBox = PanelDatosGenerales.Content.FindControl("txtEdoCalID")
        Dim lblTipoContenedorID As Label = PanelDatosGenerales.Content.FindControl("lblTipoContenedorID")
        Dim txtTipoContenedorID As TextBox = PanelDatosGenerales.Content.FindControl("txtTipoContenedorID")
        Dim lblLoteF As Label = PanelDatosGenerales.Content.FindControl("lblLoteF")
        Dim txtLoteF As TextBox = PanelDatosGenerales.Content.FindControl("txtLoteF")
        Dim lblLoteP As Label = PanelDatosGenerales.Content.FindControl("lblLoteP")
        Dim txtLoteP As TextBox = PanelDatosGenerales.Content.FindControl("txtLoteP")
        Dim lblUnidadCaja As Label = PanelDatosGenerales.Content.FindControl("lblUnidadCaja")
        Dim txtUnidadCaja As TextBox = PanelDatosGenerales.Content.FindControl("txtUnidadCaja")
        Dim lblCajaXConjunto As Label = PanelDatosGenerales.Content.FindControl("lblCajaXConjunto")
        Dim txtCajaXConjunto As TextBox = PanelDatosGenerales.Content.FindControl("txtCajaXConjunto")
        Dim txtCantidad As TextBox = PanelSeleccionProducto.Content.FindControl("txtCantidad")
        Dim lblFechaCaducidad As Label = PanelDatosGenerales.Content.FindControl("lblFechaCaducidad")
        Dim txtFechaCaducidad As TextBox = PanelDatosGenerales.Content.FindControl("txtFechaCaducidad")
        Dim lblFechaRA As Label = PanelDatosGenerales.Content.FindControl("lblFechaRA")
        Dim txtFechaRA As TextBox = PanelDatosGenerales.Content.FindControl("txtFechaRA")
        Dim _Variables As New VariablesRF_Class
        Dim _Configuracion As New ConfiguracionInventario_Class

        Dim resultado As Boolean = True

        ' Company and product are reread from the store here, overriding the cached values,
        ' because this runs on the postback of frmDatosGenerales, where the page object starts
        ' empty.
        _DatosInventario.IDCompania = _Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        _DatosInventario.IDProducto = _Variables.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        _Configuracion.IDCompania = _DatosInventario.IDCompania
        _Configuracion.IDProducto = _DatosInventario.IDProducto
        _Configuracion.IDTipoInventario = 1

        _Configuracion.SeleccionaProceso()

        If Not _Configuracion.Err Then
            If _Configuracion.SolicitaEstadoCalidad = "SI" Then
                If Trim(txtEdoCalidadID.Text) <> Nothing Then
                    resultado = _ValidaEstadoCalidad(Trim(txtEdoCalidadID.Text))
                Else
                    resultado = False
                    lblErrorMsg.Text = "No ha ingresado el estado de calidad"
                End If
            End If

            If resultado Then
                If _Configuracion.SolicitaTipoContenedor = "SI" Then
                    If Trim(txtTipoContenedorID.Text) <> Nothing Then
                        resultado = _ValidaTipoContenedor(Trim(txtTipoContenedorID.Text))
                    Else
                        resultado = False
                        lblErrorMsg.Text = "No ha ingresado el tipo del contenedor"
                    End If
                End If
            End If

            'Lote del fabricante

            If resultado Then
                If _Configuracion.SolicitaLoteFabricante = "SI" Then
                    If Trim(txtLoteF.Text) <> Nothing Then
                        _DatosInventario.LoteFabricante = Trim(txtLoteF.Text)
                    Else
                        _DatosInventario.LoteFabricante = Nothing
                    End If
                End If
            End If

            'Lote del proveedor
            If resultado Then
                If _Configuracion.SolicitaLoteProveedor = "SI" Then
                    If Trim(txtLoteP.Text) <> Nothing Then
                        _DatosInventario.LoteProveedor = Trim(txtLoteP.Text)
                    Else
                        _DatosInventario.LoteProveedor = Nothing
                    End If
                End If
            End If


            'Unidades por caja y cajas por conjunto
            If resultado Then
                ' IGUALCANTIDAD means one box holds the whole quantity. With Cantidad 37 stored,
                ' UnidadXCaja becomes 37 and CajaXConjunto 1, so the later check 37 <= 37 × 1
                ' passes. The boxes are filled with the same values, and no Armado_Class lookup is
                ' made in this case.
                If _Configuracion.SolicitaArmado = "SI" Or _Configuracion.SolicitaArmado = "IGUALCANTIDAD" Then
                    If _Configuracion.SolicitaArmado = "IGUALCANTIDAD" Then
                        txtUnidadCaja.Text = _Variables.ObtieneValor(Me.User.Identity.Name, "Cantidad")
                        txtCajaXConjunto.Text = 1
                        _DatosInventario.UnidadXCaja = _Variables.ObtieneValor(Me.User.Identity.Name, "Cantidad")
                        _DatosInventario.CajaXConjunto = 1
                        resultado = True
                    Else
                        If Trim(txtUnidadCaja.Text) <> Nothing And Trim(txtCajaXConjunto.Text) <> Nothing Then
                            resultado = _ValidaArmado(Trim(txtUnidadCaja.Text), Trim(txtCajaXConjunto.Text))
                        Else
                            resultado = False
                            lblErrorMsg.Text = "No ha ingresado las UnidadXCaja o las CajaXConjunto"
                        End If
                    End If
                End If
            End If

            'Fecha de caducidad y reanalisis
            If resultado Then
                If _Configuracion.SolicitaFechaCaducidad = "SI" Then
                    If Trim(txtFechaCaducidad.Text) <> Nothing Then
                        resultado = _ValidaFecha(Trim(txtFechaCaducidad.Text), "fecha caducidad", _DatosInventario.FechaCaducidad)
                    Else
                        resultado = False
                        lblErrorMsg.Text = "No ha ingresado la fecha de caducidad"
                    End If
                End If
            End If
            If resultado Then
                If _Configuracion.SolicitaFechaReanalisis = "SI" Then
                    If Trim(txtFechaRA.Text) <> Nothing Then
                        resultado = _ValidaFecha(Trim(txtFechaRA.Text), "fecha reanalisis", _DatosInventario.FechaReanalisis)
                    Else
                        _DatosInventario.FechaReanalisis = Nothing
                    End If
                End If
            End If

        Else
            resultado = False
            lblErrorMsg.Text = _Configuracion.ErrorStr
        End If

        _Variables = Nothing
        _Configuracion = Nothing

        Return resultado
    End Function

    ''' <summary>
    ''' Decides where to go after a set has been closed. For a location whose IDTipoUbicacion is 1:
    ''' in the first count it sets the location's inventory state to 10 (warehouse does its initial
    ''' inventory in one count) or 2 (otherwise). In later counts it closes the location with
    ''' CierraConteoUbicacion. Both paths return to location selection. Other location types return
    ''' to label selection for the next set. Every error path still writes the next FormaActual and
    ''' clears its input, so accepting the error continues there.
    ''' </summary>
    Private Sub _VerificaEstadoUbicacion()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Variables As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _UbicaInventario As New UbicacionInventario_Class
        Dim _Inventario As New Inventario_Class
        Dim _Configuracion As New ConfiguracionBodegaCompania_Class

        _Ubicacion.IDUbicacion = _DatosInventario.IDUbicacion
        _Ubicacion.IDBodega = _DatosInventario.IDBodega
        _Ubicacion.SeleccionaProceso()

        If Not _Ubicacion.Err Then
            If _Ubicacion.IDTipoUbicacion = 1 Then
                If _DatosInventario.NumeroConteo = 1 Then
                    _UbicaInventario.IDBodega = _DatosInventario.IDBodega
                    _UbicaInventario.IDUbicacion = _DatosInventario.IDUbicacion

                    _Configuracion.IDBodega = _DatosInventario.IDBodega
                    _Configuracion.IDCompania = _DatosInventario.IDCompania

                    _Configuracion.SeleccionaProceso()
                    If Not _Configuracion.Err Then

                        If _Configuracion.InventarioInicialAUnConteo = "SI" Then
                            _UbicaInventario.IDEstadoInventario = 10
                        Else
                            _UbicaInventario.IDEstadoInventario = 2
                        End If

                        _UbicaInventario.Modifica(UbicacionInventario_Class.TipoModificacion.EstadoInventario)
                        If Not _UbicaInventario.Err Then
                            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                            _LimpiaControles("frmSeleccionUbicacion")
                            _ActivafrmSeleccionUbicacion()
                        Else
                            lblErrorMsg.Text = _UbicaInventario.ErrorStr
                            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                            _LimpiaControles("frmSeleccionUbicacion")
                            ActiveForm = frmError
                        End If
                    Else
                        lblErrorMsg.Text = _Configuracion.ErrorStr
                        _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        _LimpiaControles("frmSeleccionUbicacion")
                        ActiveForm = frmError

                    End If
                Else
                    _Inventario.CierraConteoUbicacion(Me.User.Identity.Name, _DatosInventario.IDBodega, _DatosInventario.IDUbicacion, _DatosInventario.NumeroConteo)
                    If Not _Inventario.Err Then
                        _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        _LimpiaControles("frmSeleccionUbicacion")
                        _ActivafrmSeleccionUbicacion()
                    Else
                        lblErrorMsg.Text = _Inventario.ErrorStr
                        _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        _LimpiaControles("frmSeleccionUbicacion")
                        ActiveForm = frmError

                    End If
                End If
            Else
                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEtiqueta")
                _LimpiaControles("frmSeleccionEtiqueta")
                _ActivafrmSeleccionEtiqueta()
            End If
        Else
            lblErrorMsg.Text = _Ubicacion.ErrorStr
            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEtiqueta")
            _LimpiaControles("frmSeleccionEtiqueta")
            ActiveForm = frmError
        End If

        _Variables = Nothing
        _Ubicacion = Nothing
        _UbicaInventario = Nothing
        _Inventario = Nothing
        _Configuracion = Nothing


    End Sub

    ''' <summary>
    ''' Shows the close-location confirmation with the usual captions. The second message line
    ''' depends on NumeroConteo. In the first count it warns that no more pallets can be entered
    ''' until the next count. In later counts it warns that sets known to the system but not
    ''' declared will count as zero.
    ''' </summary>
    Private Sub _ActivafrmConfirmaCerrarUbicacion()
        Dim lblConteo_CCU As Label = PanelConfirmaCerrarUbicacion.Content.FindControl("lblConteo_CCU")
        Dim lblCompaniaDes_CCU As Label = PanelConfirmaCerrarUbicacion.Content.FindControl("lblCompaniaDes_CCU")
        Dim lblUbicacionDes_CCU As Label = PanelConfirmaCerrarUbicacion.Content.FindControl("lblUbicacionDes_CCU")
        Dim lblMensaje_CCU As Label = PanelConfirmaCerrarUbicacion.Content.FindControl("lblMensaje_CCU")
        Dim lblMensaje2_CCU As Label = PanelConfirmaCerrarUbicacion.Content.FindControl("lblMensaje2_CCU")

        Dim _Variables As New VariablesRF_Class

        If _DatosInventario.IDBodega = 0 Then
            _DatosInventario.IDBodega = _Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        End If

        If _DatosInventario.NombreNumeroConteo = Nothing Then
            lblConteo_CCU.Text = _ObtenTituloConteo()
        Else
            lblConteo_CCU.Text = _DatosInventario.NombreNumeroConteo
        End If

        If _DatosInventario.NombreCompania = Nothing Then
            lblCompaniaDes_CCU.Text = _ObtenDatosCompania()
        Else
            lblCompaniaDes_CCU.Text = _DatosInventario.NombreCompania
        End If
        If _DatosInventario.NombreUbicacion = Nothing Then
            lblUbicacionDes_CCU.Text = _ObtenDatosUbicacion()
        Else
            lblUbicacionDes_CCU.Text = _DatosInventario.NombreUbicacion
        End If

        lblMensaje_CCU.Text = "¿Desea dar por concluido el conteo de la ubicación? "

        If _DatosInventario.NumeroConteo = 1 Then
            lblMensaje2_CCU.Text = "Al confirmar se declara terminado el ingreso de tarimas en la ubicación "
            lblMensaje2_CCU.Text &= "y no se podrán ingresar más hasta el siguiente conteo"

        Else
            lblMensaje2_CCU.Text = "Al confirmar se declara terminado el conteo de conjuntos en la ubicación."
            lblMensaje2_CCU.Text &= " Los conjuntos que no hayan sido declarados y existan en el sistema se consideraran"

            lblMensaje2_CCU.Text &= " contados con cantidad cero "

        End If
        _Variables = Nothing

        ActiveForm = frmConfirmaCerrarUbicacion
    End Sub

    ''' <summary>
    ''' Checks the quantity against the assembly. When the company's ValidaArmado is SI, or
    ''' SolicitaArmado of the already loaded _ConfiguracionInventario is IGUALCANTIDAD, Cantidad
    ''' must not exceed UnidadXCaja × CajaXConjunto; otherwise any quantity passes. For example 24
    ''' per box and 10 boxes allow up to 240, so 250 fails. A company lookup error returns False
    ''' with its text. Callers invoke it after _CompletaDatosConjunto, which supplies those fields
    ''' and the configuration.
    ''' </summary>
    Private Function _ValidaArmado()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Config As New ConfiguracionCompania_Class
        Dim resultado As Boolean = False

        _Config.IDCompania = _DatosInventario.IDCompania
        _Config.SeleccionaProceso()

        If Not _Config.Err Then

            If _Config.ValidaArmado = "SI" Or _ConfiguracionInventario.SolicitaArmado = "IGUALCANTIDAD" Then
                If _DatosInventario.Cantidad <= _DatosInventario.UnidadXCaja * _DatosInventario.CajaXConjunto Then
                    resultado = True
                Else
                    resultado = False
                    lblErrorMsg.Text = "La cantidad de la tarima excede la presentación indicada para el producto. "
                    lblErrorMsg.Text &= "Revice los datos ingresados o la configuración del inventario para el producto"
                End If
            Else
                resultado = True
            End If
        Else
            lblErrorMsg.Text = _Config.ErrorStr
        End If
        _Config = Nothing

        Return resultado
    End Function
    ''' <summary>
    ''' Rejects out-of-sequence postbacks, such as a form posted again from the browser history. It
    ''' returns True only when the posting screen's name equals the stored FormaActual. On a
    ''' mismatch it writes the warning into the error label and returns False. The caller then shows
    ''' frmError, and accepting it sends the user to the stored screen through errorResume.
    ''' </summary>
    Private Function controlDePantallas(ByVal _pantalla As String) As Boolean
        Dim _variables As New VariablesRF_Class
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim resultado As Boolean

        _variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
        If _pantalla <> _variables.Valor Then
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            resultado = False
        Else
            resultado = True
        End If
        _variables = Nothing
        Return resultado
    End Function
    ''' <summary>
    ''' Confirms closing the location, with count, tally, warehouse and location reloaded from the
    ''' store. In the first count with no set closed yet (NumeroEtiquetas 0), ConfirmaVacia records
    ''' the location as empty; in every other case CierraConteoUbicacion closes its count. Success
    ''' returns to a cleared location screen. On error FormaActual stays frmConfirmaCerrarUbicacion,
    ''' so accepting the error shows the confirmation again.
    ''' </summary>
    Public Sub cmdAcepta_CCU_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Variables As New VariablesRF_Class
        Dim _Inventario As New Inventario_Class

        If controlDePantallas("frmConfirmaCerrarUbicacion") Then
            _DatosInventario.NumeroConteo = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroConteo")
            _DatosInventario.NumeroEtiquetas = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroEtiquetas")
            _DatosInventario.IDBodega = _Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            _DatosInventario.IDUbicacion = _Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")

            If _DatosInventario.NumeroConteo = 1 And _DatosInventario.NumeroEtiquetas = 0 Then
                _Inventario.ConfirmaVacia(Me.User.Identity.Name, _DatosInventario.IDBodega, _DatosInventario.IDUbicacion, _DatosInventario.NumeroConteo)
            Else
                _Inventario.CierraConteoUbicacion(Me.User.Identity.Name, _DatosInventario.IDBodega, _DatosInventario.IDUbicacion, _DatosInventario.NumeroConteo)
            End If

            If _Inventario.Err Then
                lblErrorMsg.Text = _Inventario.ErrorStr
                ActiveForm = frmError
            Else
                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _LimpiaControles("frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            End If
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
        _Inventario = Nothing
    End Sub
    ''' <summary>
    ''' Returns from the confirmation to a cleared label screen without touching inventory data.
    ''' </summary>
    Public Sub cmdCancela_CCU_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _Variables As New VariablesRF_Class

        If controlDePantallas("frmConfirmaCerrarUbicacion") Then
            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEtiqueta")
            _LimpiaControles("frmSeleccionEtiqueta")
            _ActivafrmSeleccionEtiqueta()
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Moves from the label screen to the close confirmation, recording the new screen first so its
    ''' buttons pass controlDePantallas.
    ''' </summary>
    Public Sub cmdCerrarUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _Variables As New VariablesRF_Class

        If controlDePantallas("frmSeleccionEtiqueta") Then
            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaCerrarUbicacion")
            _ActivafrmConfirmaCerrarUbicacion()
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Leaves frmDatosGenerales without saving and reopens the product screen; the product and
    ''' quantity already stored stay in the variable store.
    ''' </summary>
    Public Sub cmdCancelarDatosG_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _Variables As New VariablesRF_Class

        If controlDePantallas("frmDatosGenerales") Then
            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Runs the checks in the order that shares state. _ValidaDatosGenerales fills _DatosInventario
    ''' from the inputs. _CompletaDatosConjunto adds stored and default values and loads
    ''' _ConfiguracionInventario. The parameterless _ValidaArmado then compares quantity and
    ''' assembly. Only after all three is the set closed with CierraConteoConjunto and
    ''' NumeroEtiquetas raised in the store (for example 2 becomes 3), before
    ''' _VerificaEstadoUbicacion picks the next screen.
    ''' </summary>
    Public Sub cmdAceptaDatosG_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Inventario As New Inventario_Class
        Dim _Variables As New VariablesRF_Class

        If controlDePantallas("frmDatosGenerales") Then
            If _ValidaDatosGenerales() Then
                If _CompletaDatosConjunto() Then
                    If _ValidaArmado() Then
                        _Inventario.CierraConteoConjunto(_DatosInventario)
                        If Not _Inventario.Err Then
                            ' The tally is reread from the store, since the fresh page object does
                            ' not hold it, then incremented and written back before the next
                            ' screen is chosen.
                            _DatosInventario.NumeroEtiquetas = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroEtiquetas")
                            _DatosInventario.NumeroEtiquetas += 1
                            _Variables.Escribe(Me.User.Identity.Name, "NumeroEtiquetas", _DatosInventario.NumeroEtiquetas.ToString)
                            _VerificaEstadoUbicacion()
                        Else
                            lblErrorMsg.Text = _Inventario.ErrorStr
                            ActiveForm = frmError
                        End If
                    Else
                        ' A quantity above the assembly capacity sends the user back to the
                        ' product screen after the error, since the quantity is what must change.
                        ' The other failures keep FormaActual at frmDatosGenerales, so the same
                        ' screen returns.
                        _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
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


        _Inventario = Nothing
        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Abandons the current label. LiberaEtiqueta is called with the stored label and count number,
    ''' and on success the label screen is shown again without clearing its box.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Variables As New VariablesRF_Class
        Dim _Inventario As New Inventario_Class

        If controlDePantallas("frmSeleccionProducto") Then

            _DatosInventario.EtiquetaConjunto = _Variables.ObtieneValor(Me.User.Identity.Name, "EtiquetaConjunto")
            _DatosInventario.NumeroConteo = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroConteo")

            _Inventario.LiberaEtiqueta(_DatosInventario.EtiquetaConjunto, _DatosInventario.NumeroConteo)
            If Not _Inventario.Err Then
                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEtiqueta")
                _ActivafrmSeleccionEtiqueta()
            Else
                lblErrorMsg.Text = _Inventario.ErrorStr

                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
        _Inventario = Nothing
    End Sub

    ''' <summary>
    ''' Validates product and quantity, then asks SolicitaDatosGenerales whether this company and
    ''' product need extra data. If so, the user moves to a cleared frmDatosGenerales. If it answers
    ''' no without error, the set is completed from defaults and closed here in the same sequence as
    ''' cmdAceptaDatosG_Click. Because a new _ConfiguracionInventario is assigned first,
    ''' _CompletaDatosConjunto reuses that instance rather than loading its own.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Variables As New VariablesRF_Class
        Dim _Inventario As New Inventario_Class

        If controlDePantallas("frmSeleccionProducto") Then
            If _ValidaProducto() Then
                If _ValidaCantidad() Then
                    _ConfiguracionInventario = New ConfiguracionInventario_Class
                    If _ConfiguracionInventario.SolicitaDatosGenerales(_DatosInventario.IDCompania, _DatosInventario.IDProducto, 1) Then
                        _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmDatosGenerales")
                        _LimpiaControles("frmDatosGenerales")
                        _ActivafrmDatosGenerales()
                    ElseIf Not _ConfiguracionInventario.Err Then
                        If _CompletaDatosConjunto() Then
                            If _ValidaArmado() Then
                                _Inventario.CierraConteoConjunto(_DatosInventario)
                                If Not _Inventario.Err Then
                                    _DatosInventario.NumeroEtiquetas = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroEtiquetas")
                                    _DatosInventario.NumeroEtiquetas += 1
                                    _Variables.Escribe(Me.User.Identity.Name, "NumeroEtiquetas", _DatosInventario.NumeroEtiquetas.ToString)
                                    _VerificaEstadoUbicacion()
                                Else
                                    lblErrorMsg.Text = _Inventario.ErrorStr
                                    ActiveForm = frmError
                                End If
                            Else
                                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                                ActiveForm = frmError
                            End If
                        Else
                            ActiveForm = frmError
                        End If
                    Else
                        lblErrorMsg.Text = _ConfiguracionInventario.ErrorStr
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

        _Variables = Nothing
        _Inventario = Nothing
    End Sub

    ''' <summary>
    ''' Handles the supervisor authorization requested when ValidaEtiqueta answered SUPERVISOR in a
    ''' later count. The supervisor's ID and password are checked for the stored warehouse and
    ''' company. The label the supervisor types must equal the stored EtiquetaConjunto before
    ''' AutorizaConteoConjunto runs and the product screen opens. Failed checks show frmError while
    ''' FormaActual stays frmDatosSupervisor, so the supervisor screen returns.
    ''' </summary>
    Public Sub cmdAceptaSupervisor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtUsuarioID As TextBox = PanelDatosSupervisor.Content.FindControl("txtUsuarioID")
        Dim txtPassword As TextBox = PanelDatosSupervisor.Content.FindControl("txtPassword")
        Dim txtEtiquetaSup As TextBox = PanelDatosSupervisor.Content.FindControl("txtEtiquetaSup")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Variables As New VariablesRF_Class
        Dim _Inventario As New Inventario_Class
        Dim _UsuarioBodega As New UsuarioBodegaCompania_Class

        If controlDePantallas("frmDatosSupervisor") Then
            If Trim(txtUsuarioID.Text) <> Nothing Then
                If Trim(txtPassword.Text) <> Nothing Then

                    _DatosInventario.IDBodega = _Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                    _DatosInventario.IDCompania = _Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
                    If _UsuarioBodega.ValidaSupervisor(Trim(txtUsuarioID.Text), _DatosInventario.IDBodega, _DatosInventario.IDCompania, Trim(txtPassword.Text)) Then
                        If Trim(txtEtiquetaSup.Text) <> Nothing Then
                            _DatosInventario.EtiquetaConjunto = _Variables.ObtieneValor(Me.User.Identity.Name, "EtiquetaConjunto")
                            ' Only the typed label is trimmed; the stored value is compared as
                            ' held.
                            If Trim(txtEtiquetaSup.Text) = _DatosInventario.EtiquetaConjunto Then
                                _DatosInventario.NumeroConteo = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroConteo")
                                _Inventario.AutorizaConteoConjunto(_DatosInventario.EtiquetaConjunto, _DatosInventario.IDBodega, _DatosInventario.IDCompania, _DatosInventario.NumeroConteo, Me.User.Identity.Name)
                                If Not _Inventario.Err Then
                                    _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                                    _LimpiaControles("frmSeleccionProducto")
                                    _ActivafrmSeleccionProducto()
                                Else
                                    lblErrorMsg.Text = _Inventario.ErrorStr
                                    ActiveForm = frmError
                                End If
                            Else
                                lblErrorMsg.Text = "La etiqueta no corresponde a la indicada por el usuario de inventario"
                                ActiveForm = frmError
                            End If
                        Else
                            ' A blank label abandons it. Elimina with the user and a name removes
                            ' only EtiquetaConjunto, unlike the per-user deletion in _goBack, and
                            ' the label screen reappears.
                            _Variables.Elimina(Me.User.Identity.Name, "EtiquetaConjunto")
                            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEtiqueta")
                            _LimpiaControles("frmSeleccionEtiqueta")
                            _ActivafrmSeleccionEtiqueta()

                        End If
                    Else
                        lblErrorMsg.Text = _UsuarioBodega.ErrorStr
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "No se ha indicado el password del usuario supervisor"
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "No se ha indicado el id del usuario supervisor"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
        _Inventario = Nothing
        _UsuarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Accepts a set label. A blank box gets a new value from Secuencia_Class for the stored
    ''' warehouse and company. Any label, typed or generated, must then be exactly 15 characters.
    ''' ValidaEtiqueta checks it for the user, warehouse, company and count. In the first count the
    ''' label is stored and the product screen opens straight away.
    ''' </summary>
    Public Sub cmdAceptaEtiqueta_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtEtiquetaID As TextBox = PanelSeleccionEtiqueta.Content.FindControl("txtEtiquetaID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Variables As New VariablesRF_Class
        Dim _Inventario As New Inventario_Class
        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)

        If controlDePantallas("frmSeleccionEtiqueta") Then
            If Trim(txtEtiquetaID.Text) = Nothing Then
                _Secuencia.IDBodega = _Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                _Secuencia.IDCompania = _Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
                txtEtiquetaID.Text = _Secuencia.GeneraSecuencia
            End If
            If Trim(txtEtiquetaID.Text) <> Nothing Then
                ' Typed and generated labels face the same length rule, and both too short and too
                ' long give the same message.
                If Trim(txtEtiquetaID.Text).Length = 15 Then
                    _DatosInventario.EtiquetaConjunto = Trim(txtEtiquetaID.Text)


                    _DatosInventario.IDBodega = _Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                    _DatosInventario.IDCompania = _Variables.ObtieneValor(Me.User.Identity.Name, "IDCompania")
                    _DatosInventario.IDUbicacion = _Variables.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
                    _DatosInventario.NumeroConteo = _Variables.ObtieneValor(Me.User.Identity.Name, "NumeroConteo")

                    If _Inventario.ValidaEtiqueta(Me.User.Identity.Name, _DatosInventario.IDBodega, _DatosInventario.IDCompania, _DatosInventario.EtiquetaConjunto, _DatosInventario.NumeroConteo) Then
                        If _DatosInventario.NumeroConteo = 1 Then
                            _Variables.Escribe(Me.User.Identity.Name, "EtiquetaConjunto", _DatosInventario.EtiquetaConjunto)
                            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")

                            _LimpiaControles("frmSeleccionProducto")
                            _ActivafrmSeleccionProducto()
                        Else
                            ' In later counts ValidaEtiqueta may succeed yet leave ErrorStr as
                            ' SUPERVISOR. Then the label is stored, FormaActual becomes
                            ' frmDatosSupervisor and frmError shows the request for authorization,
                            ' so accepting that message opens the supervisor screen through
                            ' errorResume. Otherwise ApartaConjunto reserves the set before the
                            ' product screen.
                            If _Inventario.ErrorStr = "SUPERVISOR" Then
                                _Variables.Escribe(Me.User.Identity.Name, "EtiquetaConjunto", _DatosInventario.EtiquetaConjunto)
                                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmDatosSupervisor")
                                _LimpiaControles("frmDatosSupervisor")
                                lblErrorMsg.Text = "La tarima no existe. Solicite al supervisor autorización para la creación de la tarima"
                                ActiveForm = frmError
                            Else
                                _Inventario.ApartaConjunto(Me.User.Identity.Name, _DatosInventario.IDBodega, _DatosInventario.IDCompania, _DatosInventario.EtiquetaConjunto, _DatosInventario.NumeroConteo)
                                If Not _Inventario.Err Then
                                    _Variables.Escribe(Me.User.Identity.Name, "EtiquetaConjunto", _DatosInventario.EtiquetaConjunto)
                                    _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                                    _LimpiaControles("frmSeleccionProducto")
                                    _ActivafrmSeleccionProducto()
                                Else
                                    lblErrorMsg.Text = _Inventario.ErrorStr
                                    ActiveForm = frmError
                                End If
                            End If
                        End If
                    Else
                        lblErrorMsg.Text = _Inventario.ErrorStr
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "La longitud de la etiqueta excede el tamaño o es demasiado pequeña"
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "No indico la etiqueta de la tarima"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        _Variables = Nothing
        _Inventario = Nothing
        _Secuencia = Nothing
    End Sub

    ''' <summary>
    ''' Releases the location reserved for this count through LiberaUbicacion, using warehouse,
    ''' company, location and count read fresh from the store, then returns to a cleared location
    ''' screen. The button is hidden once NumeroEtiquetas is above 0.
    ''' </summary>
    Public Sub cmdCancelaEtiqueta_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Inventario As New Inventario_Class
        Dim _Variables As New VariablesRF_Class

        If controlDePantallas("frmSeleccionEtiqueta") Then
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
            _DatosInventario.IDBodega = _Variables.Valor

            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDCompania")
            _DatosInventario.IDCompania = _Variables.Valor

            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDUbicacion")
            _DatosInventario.IDUbicacion = _Variables.Valor
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "NumeroConteo")
            _DatosInventario.NumeroConteo = _Variables.Valor
            _Inventario.LiberaUbicacion(Me.User.Identity.Name, _DatosInventario.IDBodega, _DatosInventario.IDUbicacion, _DatosInventario.NumeroConteo)
            If Not _Inventario.Err Then
                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _LimpiaControles("frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            Else
                lblErrorMsg.Text = _Inventario.ErrorStr
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If


        _Inventario = Nothing
        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Answer, in the first count, that the location holds nothing. ConfirmaVacia records it as
    ''' empty for the stored warehouse, location and count, and the user goes straight on to the
    ''' next location.
    ''' </summary>
    Public Sub cmdHayProductoNO_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Inventario As New Inventario_Class
        Dim _Variables As New VariablesRF_Class

        If controlDePantallas("frmConfirmacionProducto") Then
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
            _DatosInventario.IDBodega = _Variables.Valor

            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDCompania")
            _DatosInventario.IDCompania = _Variables.Valor

            _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDUbicacion")
            _DatosInventario.IDUbicacion = _Variables.Valor
            _Variables.SeleccionaProceso(Me.User.Identity.Name, "NumeroConteo")
            _DatosInventario.NumeroConteo = _Variables.Valor


            _Inventario.ConfirmaVacia(Me.User.Identity.Name, _DatosInventario.IDBodega, _DatosInventario.IDUbicacion, _DatosInventario.NumeroConteo)
            If Not _Inventario.Err Then
                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _LimpiaControles("frmSeleccionUbicacion")
                _ActivafrmSeleccionUbicacion()
            Else
                lblErrorMsg.Text = _Inventario.ErrorStr
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        _Inventario = Nothing
        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Answer that the location holds product: continues to a cleared label screen.
    ''' </summary>
    Public Sub cmdHayProductoSI_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _Variables As New VariablesRF_Class

        If controlDePantallas("frmConfirmacionProducto") Then
            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEtiqueta")
            _LimpiaControles("frmSeleccionEtiqueta")
            _ActivafrmSeleccionEtiqueta()
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Accepts a numeric location for the stored warehouse and count once
    ''' Inventario_Class.ValidaUbicacion approves it. When the chosen count is above 1, the
    ''' location's CuentaInventario rows are deleted, UbicacionInventario is modified with
    ''' LiberaParaConteo1, and the count is reset to 1 in memory and in the store. For example,
    ''' choosing count 3 ends with ApartaUbicacion for count 1 and the product-confirmation screen.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim cmdCancelaEtiqueta As Command = PanelSeleccionEtiqueta.Content.FindControl("cmdCancelaEtiqueta")

        Dim _Variables As New VariablesRF_Class
        Dim _Inventario As New Inventario_Class
        Dim _IDUbicacion As Long
        Dim _Conteo As New CuentaInventario_Class
        Dim _UbicaInventario As New UbicacionInventario_Class


        If controlDePantallas("frmSeleccionUbicacion") Then
            If Trim(txtUbicacionID.Text) <> Nothing Then
                If IsNumeric(Trim(txtUbicacionID.Text)) Then
                    _IDUbicacion = Trim(txtUbicacionID.Text)
                    _Variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
                    _DatosInventario.IDBodega = _Variables.Valor
                    _Variables.SeleccionaProceso(Me.User.Identity.Name, "NumeroConteo")
                    _DatosInventario.NumeroConteo = _Variables.Valor
                    If _Inventario.ValidaUbicacion(Me.User.Identity.Name, _DatosInventario.IDBodega, _IDUbicacion, _DatosInventario.NumeroConteo) Then
                        If _DatosInventario.NumeroConteo > 1 Then
                            _Conteo.IDUbicacion = _IDUbicacion
                            _Conteo.IDBodega = _DatosInventario.IDBodega
                            ' Clearing the earlier counts and releasing the location for count 1
                            ' happen before ApartaUbicacion, so the reservation is made with the
                            ' reset count.
                            _Conteo.EliminaXUbicacion()
                            _UbicaInventario.NumeroConteo = 1
                            _UbicaInventario.IDBodega = _DatosInventario.IDBodega
                            _UbicaInventario.IDUbicacion = _IDUbicacion
                            _UbicaInventario.Modifica(UbicacionInventario_Class.TipoModificacion.LiberaParaConteo1)
                            _DatosInventario.NumeroConteo = 1
                            _Variables.Escribe(Me.User.Identity.Name, "NumeroConteo", "1")
                        End If
                        _Inventario.ApartaUbicacion(Me.User.Identity.Name, _DatosInventario.IDBodega, _IDUbicacion, _DatosInventario.NumeroConteo)
                        If Not _Inventario.Err Then
                            _DatosInventario.IDUbicacion = _IDUbicacion
                            _Variables.Escribe(Me.User.Identity.Name, "IDUbicacion", _IDUbicacion.ToString)
                            ' Resetting NumeroEtiquetas to 0 restarts the per-location tally. That
                            ' tally hides the label-cancel button, and cmdAcepta_CCU_Click uses it
                            ' to tell an empty location from one with sets.
                            _Variables.Escribe(Me.User.Identity.Name, "NumeroEtiquetas", "0")
                            cmdCancelaEtiqueta.Visible = True
                            If _DatosInventario.NumeroConteo = 1 Then
                                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionProducto")
                                _ActivafrmConfirmacionProducto()
                            Else
                                _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEtiqueta")
                                _LimpiaControles("frmSeleccionEtiqueta")
                                _ActivafrmSeleccionEtiqueta()
                            End If
                        Else
                            lblErrorMsg.Text = _Inventario.ErrorStr
                            ActiveForm = frmError
                        End If
                    Else
                        lblErrorMsg.Text = _Inventario.ErrorStr
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "La ubicación debe ser un valor númerico"
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "No indico la ubicación a inventariar"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
        _Inventario = Nothing
    End Sub

    ''' <summary>
    ''' Goes back from location selection to the count-number screen, which rereads the warehouse
    ''' configuration before showing the buttons.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _Variables As New VariablesRF_Class

        If controlDePantallas("frmSeleccionUbicacion") Then
            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmNumeroConteo")
            _ActivafrmNumeroConteo()
        Else
            ActiveForm = frmError
        End If

        _Variables = Nothing
    End Sub

    ''' <summary>
    ''' Each count button runs the same preparation with its own number. Buttons 2 to 4 are hidden
    ''' when the warehouse does its initial inventory in one count.
    ''' </summary>
    Public Sub cmdPrimerConteo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmNumeroConteo") Then
            _PreparaFrmConteo(1)
        Else
            ActiveForm = frmError
        End If
    End Sub

    Public Sub cmdSegundoConteo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmNumeroConteo") Then
            _PreparaFrmConteo(2)
        Else
            ActiveForm = frmError
        End If
    End Sub
    Public Sub cmdTercerConteo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmNumeroConteo") Then
            _PreparaFrmConteo(3)
        Else
            ActiveForm = frmError
        End If
    End Sub
    Public Sub cmdCuartoConteo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmNumeroConteo") Then
            _PreparaFrmConteo(4)
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Adds the Seleccionar command to olCias when the list shows an item's commands, so that
    ''' olCias_command can receive it.
    ''' </summary>
    Public Sub addCommand(sender As Object, e As ObjectListShowCommandsEventArgs)
        Dim olCias As ObjectList = PanelSelecionCia.Content.FindControl("olCias")

        olCias.Commands.Add(cmdSelCia)
    End Sub
    ''' <summary>
    ''' Takes the chosen company from the list item, reading field 1 as IDCompania and field 0 as
    ''' its name. It stores the ID, moves FormaActual to frmNumeroConteo and opens that screen.
    ''' </summary>
    Public Sub olCias_command(sender As Object, e As ObjectListCommandEventArgs)
        Dim lblCiaID As Label = PanelNumeroConteo.Content.FindControl("lblCiaID")
        Dim _Variables As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            _DatosInventario.IDCompania = e.ListItem(1)
            _DatosInventario.NombreCompania = e.ListItem(0)
            _Variables.Escribe(Me.User.Identity.Name, "IDCompania", _DatosInventario.IDCompania.ToString)
            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmNumeroConteo")
            lblCiaID.Text = _DatosInventario.IDCompania.ToString & " " & _DatosInventario.NombreCompania
            _ActivafrmNumeroConteo()
        End If
        _Variables = Nothing

    End Sub
    ''' <summary>
    ''' Leaves the module from the count-number screen; _goBack clears the user's stored variables
    ''' before redirecting.
    ''' </summary>
    Public Sub cmdCancelaInv_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmNumeroConteo") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Leaves the module from the company-selection screen in the same way.
    ''' </summary>
    Public Sub cmdCancelaInv2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmSeleccionCia") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Continues from the error screen at whatever FormaActual names.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        errorResume()
    End Sub


    ''' <summary>
    ''' Returns to the submenu without deleting the stored variables, unlike _goBack.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    ''' <summary>
    ''' Public entry to the same dispatcher that Page_Load and errorResume use.
    ''' </summary>
    Public Sub ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub


    ''' <summary>
    ''' On the first request only, it checks permission and then restores the user's place. If the
    ''' stored URL names another page, the user is redirected there; this page's URL is then stored.
    ''' A readable FormaActual reopens that screen. Otherwise setup starts: one warehouse is
    ''' required, a single company leads straight to the count-number screen, and several open
    ''' frmSeleccionCia. Postbacks skip this block and are handled by the event handlers.
    ''' AsignaEstiloRF receives whichever form is active at the end.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Created before the IsPostBack check so that it also exists on postbacks, when addCommand
        ' needs it.
        cmdSelCia = New ObjectListCommand("Seleccionar", "Seleccionar")
        Dim lblCiaID As Label = PanelNumeroConteo.Content.FindControl("lblCiaID")
        Dim _Variables As New VariablesRF_Class



        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                _Variables.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If Not _Variables.Err Then
                    ' A blank stored URL, or this page's own address, does not redirect.
                    If _Variables.Valor <> Nothing AndAlso _Variables.Valor <> "/LORSANIX/Radio/Inventarios/ra_Inventario.aspx" Then
                        RedirectToMobilePage(_Variables.Valor)
                    End If
                End If
                _Variables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Inventarios/ra_Inventario.aspx")
                _Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

                ' When reading FormaActual sets Err, there is no step to resume, and the setup
                ' path below starts.
                If Not _Variables.Err Then
                    _ActivaForma(_Variables.Valor)
                Else
                    If Not _usuarioBodega() Then
                        ' Writing Menu makes the later acceptance of the error leave the module
                        ' through errorResume and _goBack.
                        _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    Else
                        If _UsuarioCompania() Then
                            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmNumeroConteo")
                            lblCiaID.Text = _DatosInventario.IDCompania.ToString & " " & _DatosInventario.NombreCompania
                            _ActivafrmNumeroConteo()
                        Else
                            _Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionCia")
                            ActiveForm = frmSeleccionCia
                        End If
                    End If
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If
        _Variables = Nothing
        AsignaEstiloRF(ActiveForm)


    End Sub

    ''' <summary>
    ''' When the page's stored view state has expired, the user is sent to the timeout page instead
    ''' of the postback being processed.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
