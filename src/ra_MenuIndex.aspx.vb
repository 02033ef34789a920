''' <summary>
''' Builds a numbered, multi-level menu for handheld radio-frequency terminals on one mobile page,
''' reusing a single List control (lstMenuPrincipal) and one heading label inside PanelPrincipal for
''' every level. Page_Load checks the session and a per-user pending URL, then opens the menu named
''' by the SubMenu query string, or the main menu when it is absent. Every menu choice, whether a
''' list click, a typed option number or the cancel button, ends in _FlujoMenu, which clears the
''' list and then either refills it through one of the Menu* builders or redirects to a page path.
''' Item values are therefore either "MNU ..." keys naming another menu or page paths. Typed numbers
''' pick items by position, and 99 means the last item, which in every menu built here is the way
''' back or out.
''' </summary>
Public Class ra_MenuIndex
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Windows Form Designer generated code "

    'El Diseñador de Windows Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs the designer's InitializeComponent during Init; that method is empty, so nothing is set
    ''' up here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Weob Forms requiere la siguiente declaración del procedimiento
        'No la modifique con el editor de código.
        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' Turns a typed option number into the Value of the list item at that position in the menu
    ''' currently shown, so it only works after a Menu* builder has filled the list. Option n is the
    ''' n-th item (index n-1), and 99 is the last item. For example, typing 3 on the main menu gives
    ''' index 2, "MNU Contenedor". Any failure, such as 0 (index -1) or a number past the end, is
    ''' caught and returns Nothing, which the callers treat as no selection.
    ''' </summary>
    Private Function _FlujoMenuKey(ByVal _iOpcion As Integer) As String

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)
        Try

            ' 99 maps to Count-1 rather than to index 98, so it reaches the final back or exit
            ' entry whatever the menu's length; on the eight-item main menu that is index 7.
            If _iOpcion = 99 Then
                _iOpcion = _listMenuIndex.Items.Count() - 1
            Else
                _iOpcion = _iOpcion - 1
            End If
            _FlujoMenuKey = _listMenuIndex.Items(_iOpcion).Value

        Catch ex As Exception
            _FlujoMenuKey = Nothing

        End Try

    End Function

#Region "carga de menus"'<--
    ''' <summary>
    ''' Fills the top-level menu. Items are appended, so the list must already be empty, which
    ''' _FlujoMenu ensures before calling any builder. Seven values are "MNU" keys handled by
    ''' _FlujoMenu's Select; the last is a page path, so choosing it redirects to the logout page
    ''' instead of rebuilding a menu.
    ''' </summary>
    Private Sub MenuPrincipal()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Principal Radio Frecuencia"

        Dim _item As New System.Web.UI.MobileControls.MobileListItem()

        ' The number in Text is only shown to the user; _FlujoMenuKey selects by position, so the
        ' order of the Add calls is what decides which typed number reaches an entry.
        _item.Text = "1.- Recibo"
        _item.Value = "MNU Recibo"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Surtido"
        _item.Value = "MNU Surtido"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "3.- Contenedor"
        _item.Value = "MNU Contenedor"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "4.- Movimientos Internos"
        _item.Value = "MNU MovimientosInternos"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "5.- Inventario"
        _item.Value = "MNU Inventario"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "6.- Visualización"
        _item.Value = "MNU Visualizacion"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "7.- Herramientas"
        _item.Value = "MNU Herramientas"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        ' This is the eighth item, so typing 8 reaches it as well as 99, because _FlujoMenuKey
        ' maps 99 to the last index.
        _item.Text = "99.- Salir del Sistema"
        _item.Value = "/LORSANIX/Radio/ra_LogOut.aspx"
        _listMenuIndex.Items.Add(_item)

    End Sub
    ''' <summary>
    ''' Recibo submenu: the four entries lead to further submenus through their MNU keys, and the
    ''' last returns to the main menu. "MNU Documento" is dispatched by _FlujoMenu to
    ''' MenuDocumentoIngreso, so here the key and the builder name differ.
    ''' </summary>
    Private Sub MenuRecibo()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú General del Recibo"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Aduana"
        _item.Value = "MNU Aduana"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Arrastre"
        _item.Value = "MNU Arrastre"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "3.- Anden/Patio"
        _item.Value = "MNU AndenPatio"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "4.- Documento Ingreso"
        _item.Value = "MNU Documento"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Pricipal"
        _item.Value = "MNU Principal"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' Aduana submenu, the only builder here whose item values depend on configuration: the first
    ''' entry's target page is chosen from the strProyecto application setting. GetValues returns
    ''' Nothing when the key is absent, so the setting must exist or the GetValue(0) call throws and
    ''' no menu is built.
    ''' </summary>
    Private Sub MenuAduana()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        Dim _strProyecto As String
        _strProyecto = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label

        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Aduana"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Verificacion de Pallet"
        ' Only an exact, case-sensitive "QuaneTor" selects the other verification page. "VELLERA"
        ' and every other value use ra_ChkAduanaB.
        Select Case _strProyecto
            Case "VELLERA"
                _item.Value = "/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=Verificacion"
            Case "QuaneTor"
                _item.Value = "/LORSANIX/Radio/Aduana/ra_ChkAduanaArrastre.aspx"
            Case Else
                _item.Value = "/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=Verificacion"
        End Select


        _listMenuIndex.Items.Add(_item)

        ' Preverificación always opens ra_ChkAduanaB with TipoProceso=PreVerificacion, whatever
        ' the project setting.
        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "2.- Preverificacion de Pallet"
        _item.Value = "/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=PreVerificacion"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        ' Goes back one level to Recibo, not to the main menu.
        _item.Text = "99.- Menú Recibo"
        _item.Value = "MNU Recibo"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' Both page entries are paths, so choosing either makes _FlujoMenu redirect rather than
    ''' rebuild the list; 99 goes back to the Recibo menu.
    ''' </summary>
    Private Sub MenuArrastre()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        ' Like MenuAduana, this reads strProyecto, so it also throws if that setting is missing.
        Dim _strProyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Arrastre"

        _item = New System.Web.UI.MobileControls.MobileListItem()


        _item.Text = "1.- Arrastre Automático de Pallet"
        _item.Value = "/LORSANIX/Radio/TareaAutomatica/ra_Arrastre.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "2.- Arrastre Manual de Pallet"
        _item.Value = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "99.- Menú Recibo"
        _item.Value = "MNU Recibo"
        _listMenuIndex.Items.Add(_item)

    End Sub
    ''' <summary>
    ''' Both actions open the same ra_AndenPatio page and differ only in the TipoAccion query value,
    ''' Confirmacion or Liberacion; 99 returns to Recibo.
    ''' </summary>
    Private Sub MenuAndenPatio()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        Dim _strProyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Andén Patio"

        _item = New System.Web.UI.MobileControls.MobileListItem()


        _item.Text = "1.- Confirmación de Andén"
        _item.Value = "/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx?TipoAccion=Confirmacion"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "2.- Liberación de Andén"
        _item.Value = "/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx?TipoAccion=Liberacion"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Recibo"
        _item.Value = "MNU Recibo"
        _listMenuIndex.Items.Add(_item)

    End Sub
    ''' <summary>
    ''' Surtido submenu. The first four MNU keys lead to the Surtido submenus built below, and 99
    ''' returns to the main menu.
    ''' </summary>
    Private Sub MenuSurtido()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú General de Surtido"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Surtido General"
        _item.Value = "MNU SurtidoGeneral"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Surtido Banda"
        _item.Value = "MNU SurtidoBanda"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "3.- Surtido Por Traspasos"
        _item.Value = "MNU SurtidoTraspaso"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "4.- Carga de Camión"
        _item.Value = "MNU SurtidoCarga"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "7.- Resurtido Producto Sustituto"
        _item.Value = "MNU ProductoSustituto"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Pricipal"
        _item.Value = "MNU Principal"
        _listMenuIndex.Items.Add(_item)

    End Sub
    ''' <summary>
    ''' Six page entries, then a way back to Surtido. Entries 1 and 2 open the same ra_Surtido page
    ''' and differ only in the tipoEmb query value, Emb or Doc.
    ''' </summary>
    Private Sub MenuSurtidoGeneral()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Surtido General"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Surtido de Embarque por Andén"
        _item.Value = "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Emb"
        _listMenuIndex.Items.Add(_item)


        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "2.- Surtido de Documento"
        _item.Value = "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Doc"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "3.- Surtido de Producto Por Selección"
        _item.Value = "/LORSANIX/Radio/SalidaManual/ra_SurtidoSeleccion.aspx?tipoEmb=Emb"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "4.- Surtido de Producto por Ajuste"
        _item.Value = "/LORSANIX/Radio/SalidaManual/ra_SurtidoAjuste.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "5.- Surtido Multiandén"
        _item.Value = "/LORSANIX/Radio/TareaAutomatica/ra_SurtidoCons.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "6.- Ubicación en Anden"
        _item.Value = "/LORSANIX/Radio/TareaAutomatica/ra_UbicaEnAnden.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Surtido"
        _item.Value = "MNU Surtido"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' Mixes pages from TareaAutomatica and VerificacionBanda. The fourth entry's path is also the
    ''' sixth entry of MenuVisualizacion, so both menus lead to the same status page.
    ''' </summary>
    Private Sub MenuSurtidoBanda()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Surtido Banda"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Surtido Banda"
        _item.Value = "/LORSANIX/Radio/TareaAutomatica/ra_SurtidoBanda.aspx?tipoEmb=Emb"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "2.- Semaforo de Inspección"
        _item.Value = "/LORSANIX/Radio/VerificacionBanda/vbn_SemaforoEmpaque.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "3.- Verificación de surtido en aduana banda"
        _item.Value = "/LORSANIX/Radio/VerificacionBanda/vbn_VerificaEmpaque.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "4.- Visualización: Estatus de Empaque/Banda"
        _item.Value = "/LORSANIX/Radio/VerificacionBanda/vbn_EstatusEmpaque.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Surtido"
        _item.Value = "MNU Surtido"
        _listMenuIndex.Items.Add(_item)

    End Sub
    ''' <summary>
    ''' Surtido Traspaso submenu. Both entries send the same path and query string and differ only
    ''' in their label; 99 returns to Surtido.
    ''' </summary>
    Private Sub MenuSurtidoTraspaso()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Surtido Traspaso"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Surtido Traspaso Pallet"
        _item.Value = "/LORSANIX/Radio/SalidaManual/ra_TraspasoDirigido.aspx?tipoEmb=Emb"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Surtido Traspaso Pzas"
        _item.Value = "/LORSANIX/Radio/SalidaManual/ra_TraspasoDirigido.aspx?tipoEmb=Emb"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Surtido"
        _item.Value = "MNU Surtido"
        _listMenuIndex.Items.Add(_item)

    End Sub
    ''' <summary>
    ''' Entries 2 and 3 share ra_CargaProducto and are told apart by TipoProceso=Producto or
    ''' Etiqueta. The fourth entry is the same master-label query page offered as option 5 under
    ''' Visualización.
    ''' </summary>
    Private Sub MenuSurtidoCarga()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Carga de Camión"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Carga Dirigida"
        _item.Value = "/LORSANIX/Radio/Carga/ra_Carga.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Carga Por Producto"
        _item.Value = "/LORSANIX/Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Producto"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "3.- Carga Por Etiqueta"
        _item.Value = "/LORSANIX/Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Etiqueta"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "4.- Visualización: Consulta de Etiqueta Maestra"
        _item.Value = "/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaMtra.aspx"
        _listMenuIndex.Items.Add(_item)


        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "99.- Menú Surtido"
        _item.Value = "MNU Surtido"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' Both entries are MNU keys, which _FlujoMenu dispatches to MenuResurtido and MenuTraspasos;
    ''' 99 returns to the main menu.
    ''' </summary>
    Private Sub MenuMovimientosInternos()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú General de Movimientos Internos"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Resurtido/Reabasto"
        _item.Value = "MNU Resurtido"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Traspasos Internos"
        _item.Value = "MNU Traspasos"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Pricipal"
        _item.Value = "MNU Principal"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' Three of the four entries open ra_ResurtidoAutomatico and select its mode through
    ''' TipoProceso (Reabastecer, ReabastecerSimple, UbicarReabasto). 99 returns to Movimientos
    ''' Internos rather than to the main menu.
    ''' </summary>
    Private Sub MenuResurtido()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Resurtido/Reabasto"

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "1.- Resurtido Manual"
        _item.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoManual.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "2.- Resurtido Automático"
        _item.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=Reabastecer"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "3.- Resurtido Automático Simple"
        _item.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=ReabastecerSimple"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "4.- Ubicar Resurtido"
        _item.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=UbicarReabasto"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "99.- Menú Movimientos Internos"
        _item.Value = "MNU MovimientosInternos"
        _listMenuIndex.Items.Add(_item)
    End Sub
    ''' <summary>
    ''' Entries 1 and 3 share the same path. The Traspaso Dirigido page here lives under Traspasos,
    ''' while the one used in MenuSurtidoTraspaso is under SalidaManual.
    ''' </summary>
    Private Sub MenuTraspasos()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)


        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú Traspasos"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Traspaso Interno"
        _item.Value = "/LORSANIX/Radio/Traspasos/ra_Traspasos.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "2.- Traspaso Dirigido"
        _item.Value = "/LORSANIX/Radio/Traspasos/ra_TraspasoDirigido.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "3.- Traspaso Piezas"
        _item.Value = "/LORSANIX/Radio/Traspasos/ra_Traspasos.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()
        _item.Text = "99.- Menú Movimientos Internos"
        _item.Value = "MNU MovimientosInternos"
        _listMenuIndex.Items.Add(_item)
    End Sub
    ''' <summary>
    ''' Reached from the Recibo menu through the key "MNU Documento". Both entries open
    ''' ra_DocumentoIngreso, and the second adds CodigoGeneral=SI.
    ''' </summary>
    Private Sub MenuDocumentoIngreso()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú DocumentoIngreso"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Captura de Documento en Linea"
        _item.Value = "/LORSANIX/Radio/Ingreso/ra_DocumentoIngreso.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Captura de Documento con codigo de barras general"
        _item.Value = "/LORSANIX/Radio/Ingreso/ra_DocumentoIngreso.aspx?CodigoGeneral=SI"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú General de Recibo"
        _item.Value = "MNU Recibo"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' Two association pages and a pallet query; option 3 opens the same page as option 4 of
    ''' MenuVisualizacion.
    ''' </summary>
    Private Sub MenuContenedor()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú General de Contenedores"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Asociar a Contenedor"
        _item.Value = "/LORSANIX/Radio/Contenedor/ra_AsociaContenedor.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Desasociar de Contenedor"
        _item.Value = "/LORSANIX/Radio/Contenedor/ra_DesAsociaContenedor.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "3.- Visualización: Consulta Pallet"
        _item.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaPallet.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Pricipal"
        _item.Value = "MNU Principal"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' All values but the last are paths, so any choice except 99 redirects away from this page.
    ''' </summary>
    Private Sub MenuInventario()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú General de Inventario"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Inventario Ciclico"
        _item.Value = "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Inventario Inicial"
        _item.Value = "/LORSANIX/Radio/Inventarios/ra_Inventario.aspx"
        _listMenuIndex.Items.Add(_item)


        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Pricipal"
        _item.Value = "MNU Principal"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' Seven query pages, several also reachable from other submenus (the pallet, master-label and
    ''' packing-status pages). With the 99 entry this list has eight items, so typing 8 also selects
    ''' the way back.
    ''' </summary>
    Private Sub MenuVisualizacion()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú General de Visualización"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Consulta de Producto"
        _item.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaProducto.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Consulta de Ubicación Producto"
        _item.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionProducto.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "3.- Consulta de Ubicación Pallet"
        _item.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionPallet.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "4.- Consulta Pallet"
        _item.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaPallet.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "5.- Consulta de Etiqueta Maestra"
        _item.Value = "/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaMtra.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "6.- Consulta Estatus de Empaque/Banda"
        _item.Value = "/LORSANIX/Radio/VerificacionBanda/vbn_EstatusEmpaque.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "7.- Consulta de Pasillo de surtido por producto"
        _item.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaProductoPasilloSurtido.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Pricipal"
        _item.Value = "MNU Principal"
        _listMenuIndex.Items.Add(_item)


    End Sub
    ''' <summary>
    ''' Four capture and printing tools under Utilerias, each reached by redirect, plus 99 back to
    ''' the main menu.
    ''' </summary>
    Private Sub MenuHerramientas()

        Dim _listMenuIndex As System.Web.UI.MobileControls.List
        Dim _item As System.Web.UI.MobileControls.MobileListItem

        _listMenuIndex = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)

        Dim _label As System.Web.UI.MobileControls.Label
        _label = CType(PanelPrincipal.Content.FindControl("lblNombreMenu"), System.Web.UI.MobileControls.Label)
        _label.Text = "Menú General de Herramientas"

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "1.- Captura del Pasillo de Surtido"
        _item.Value = "/LORSANIX/Radio/Utilerias/ra_PasilloSurtido.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "2.- Captura de Códigos de Barras de Producto"
        _item.Value = "/LORSANIX/Radio/Utilerias/ra_CodigoProducto.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "3.- Captura de Armados de Producto"
        _item.Value = "/LORSANIX/Radio/Utilerias/ra_Armado.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "4.- Impresión de Códigos de Producto"
        _item.Value = "/LORSANIX/Radio/Utilerias/ra_EtiquetaProducto.aspx"
        _listMenuIndex.Items.Add(_item)

        _item = New System.Web.UI.MobileControls.MobileListItem()

        _item.Text = "99.- Menú Pricipal"
        _item.Value = "MNU Principal"
        _listMenuIndex.Items.Add(_item)


    End Sub
#End Region'<--

    ''' <summary>
    ''' Concatenates the names of the request parameters that begin with "_ctl", the prefix of
    ''' generated control IDs in posted form data, so the caller can search one string for a button
    ''' name. Request.Params merges query string, form, cookie and server-variable keys in that
    ''' order. The loop stops after the "ASP.NET_SessionId" key or at the end of the collection, so
    ''' keys that come after that cookie are never scanned.
    ''' </summary>
    Private Function cadenaDeFlujo() As String

        Dim _i As Double = 0
        Dim _key As String = Nothing
        Dim _flujo As String = Nothing

        ' The test comes after the body, so the first key is read before the count is checked.
        Do

            _key = Me.Page.Request.Params.Keys(_i)

            ' InStr returns 1 only when the key starts with "_ctl"; keys that contain it elsewhere
            ' are skipped, and a Nothing key gives 0.
            If InStr(_key, "_ctl") = 1 Then
                _flujo &= _key
            End If

            _i = _i + 1

        Loop While _i < Page.Request.Params.Count And _key <> "ASP.NET_SessionId"

        ' Returns Nothing when no key matched; InStr on Nothing yields 0, which the caller reads
        ' as no button found.
        Return _flujo

    End Function

    ''' <summary>
    ''' Central dispatcher for every menu choice. It clears the list, then rebuilds it for a "MNU"
    ''' key, redirects for any other value that EsRutaLocal accepts, and falls back to the main menu
    ''' otherwise. A Nothing or empty value gives Left a zero-length result and fails EsRutaLocal,
    ''' so it ends on the main menu.
    ''' </summary>
    Private Sub _FlujoMenu(ByVal _Value As String)

        Dim _listMenuPrincipal As System.Web.UI.MobileControls.List
        _listMenuPrincipal = CType(PanelPrincipal.Content.FindControl("lstMenuPrincipal"), System.Web.UI.MobileControls.List)
        ' Clearing first is what lets every Menu* builder simply append. A "MNU" key that matches
        ' no Case, and a redirect, both leave the list empty.
        _listMenuPrincipal.Items.Clear()


        ' Only the first three characters decide between menu and page, so a value starting with
        ' "MNU" is never treated as a path, even when it matches no Case below.
        If Left(_Value, 3) = "MNU" Then

            Select Case _Value

                Case "MNU Principal"
                    '/* menu principal de radio frecuencia.
                    MenuPrincipal()
                Case "MNU Recibo"
                    '/* menu de recibo.
                    MenuRecibo()
                Case "MNU Surtido"
                    '/* menu de surtido.
                    MenuSurtido()
                Case "MNU Contenedor"
                    '/* menu de contenedor.
                    MenuContenedor()
                Case "MNU MovimientosInternos"
                    '/* menu de movimientos internos.
                    MenuMovimientosInternos()
                Case "MNU Inventario"
                    '/* menu de inventario.
                    MenuInventario()
                Case "MNU Visualizacion"
                    '/* menu de visualización.
                    MenuVisualizacion()
                Case "MNU Herramientas"
                    '/* menu de herramientas.
                    MenuHerramientas()


                    '/* Recibo
                Case "MNU Aduana"
                    '/* menu de aduana.
                    MenuAduana()
                Case "MNU Arrastre"
                    '/* menu de arrastre.
                    MenuArrastre()
                Case "MNU AndenPatio"
                    '/* menu de AndenPatio.
                    MenuAndenPatio()

                    '/* Surtido.
                Case "MNU SurtidoGeneral"
                    '/* menu de surtido.
                    MenuSurtidoGeneral()
                Case "MNU SurtidoBanda"
                    '/* menu de surtido BANDA.
                    MenuSurtidoBanda()
                Case "MNU SurtidoTraspaso"
                    '/* menu de surtido Traspaso.
                    MenuSurtidoTraspaso()
                Case "MNU SurtidoCarga"
                    '/* menu de surtido Carga.
                    MenuSurtidoCarga()

                    '/* Movimientos Internos.
                Case "MNU Resurtido"
                    '/* menu Resurtido.
                    MenuResurtido()
                Case "MNU Traspasos"
                    '/* menu de Traspasos.
                    MenuTraspasos()

                    '/* Documento Ingreso
                Case "MNU Documento"
                    '/* Menu DocumentoIngreso
                    MenuDocumentoIngreso()

            End Select
        ElseIf EsRutaLocal(_Value) Then
            ' Values reaching this branch come either from item Values set in this class or from
            ' the SubMenu query string, so the EsRutaLocal check is applied to both before any
            ' redirect.
            Me.RedirectToMobilePage(_Value)
            '/* se redirecciona a la opcion recibida por parametro.
        Else
            MenuPrincipal()
        End If

    End Sub

    ''' <summary>
    ''' Decides whether a non-menu value may be used as a redirect target. Empty values and absolute
    ''' URIs are refused. Relative paths such as "/LORSANIX/Radio/ra_LogOut.aspx" are accepted.
    ''' </summary>
    Private Function EsRutaLocal(ByVal _url As String) As Boolean
        Dim _uri As System.Uri = Nothing
        ' Checked first, so StartsWith is never called on Nothing.
        If String.IsNullOrEmpty(_url) Then Return False
        ' These prefixes also begin with a slash or a backslash, so they must be refused before
        ' the single-slash test below, which would otherwise accept "//host/page".
        If _url.StartsWith("//") OrElse _url.StartsWith("\") OrElse _url.StartsWith("/\") Then Return False
        ' Mono reads a path from the root ("/LORSANIX/...") as an absolute file URI: it is local.
        If _url.StartsWith("/") Then Return True
        Return Not System.Uri.TryCreate(_url, System.UriKind.Absolute, _uri)
    End Function
    ''' <summary>
    ''' Runs on every request before the control event handlers. A missing or empty Rol in Session
    ''' sends the terminal to the timeout page. A non-empty URL stored for the current user name
    ''' through VariablesRF_Class is checked next and redirected to. The menu is built only on the
    ''' first request, and styling is applied on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '/* se cre la variable de instancia para qe se destruya 
        Dim _RadioFreq As New VariablesRF_Class
        ' With an Object, = Nothing is true both for a missing session entry and for an empty
        ' string.
        If Session("Rol") = Nothing Then
            Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If


        Dim _redirect As String = _RadioFreq.ObtieneValor(Me.User.Identity.Name, "URL")

        ' <> Nothing on a String treats Nothing and "" alike, so only a non-empty stored URL
        ' triggers the redirect.
        If _redirect <> Nothing Then
            Me.RedirectToMobilePage(_redirect)
        End If

        ' Postbacks skip this: the handlers read the list items left by the previous request, and
        ' rebuilding here would replace the menu the user is looking at with the start menu.
        If Not Page.IsPostBack() Then

            Dim _Opcion As String

            ' SubMenu may name a menu, for example ?SubMenu=MNU%20Surtido opens the Surtido menu,
            ' or give a page path, which goes through the same EsRutaLocal check as list values.
            _Opcion = Me.Page.Request.QueryString.Get("SubMenu")
            If _Opcion = Nothing Then
                _Opcion = "MNU Principal"
            End If

            _FlujoMenu(_Opcion)

        End If

        ' Also applied on postbacks, after any menu has been built.
        Call GeneralRF_Module.AsignaEstiloRF(Me.ActiveForm)

    End Sub

    ''' <summary>
    ''' Handles the typed option. Empty text does nothing, numeric text is mapped by position
    ''' through _FlujoMenuKey and dispatched, and any other text is just cleared. For example, "2"
    ''' on the main menu gives "MNU Surtido" and rebuilds the list as the Surtido menu, while "0" or
    ''' "12" map to Nothing and leave the menu as it was.
    ''' </summary>
    Public Sub cmdAceptaOpcionMain_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim _menuAccess As String

        Dim _Opcion As System.Web.UI.MobileControls.TextBox
        _Opcion = CType(PanelPrincipal.Content.FindControl("txtOpcionMenuPrincipal"), System.Web.UI.MobileControls.TextBox)

        If _Opcion.Text = Nothing Then

        ElseIf IsNumeric(_Opcion.Text) Then

            ' The text is converted implicitly to Integer for _FlujoMenuKey; IsNumeric also
            ' accepts text like "2.5", which the conversion rounds to a whole number.
            _menuAccess = _FlujoMenuKey(_Opcion.Text)

            If _menuAccess <> Nothing Then
                _FlujoMenu(_menuAccess)
            End If
            ' Cleared after a numeric entry, whether or not it matched, so the next option starts
            ' from an empty box.
            _Opcion.Text = Nothing
        Else
            _Opcion.Text = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Goes back by picking the last item, the 99 entry, of whatever menu is shown. From Aduana
    ''' this returns to Recibo, and from the main menu it reaches the logout path, so cancelling on
    ''' the top menu redirects to the logout page.
    ''' </summary>
    Public Sub cmdCancelaOpcionMain_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _menuAccess As String

        _menuAccess = _FlujoMenuKey(99)

        If _menuAccess <> Nothing Then
            _FlujoMenu(_menuAccess)
        End If
    End Sub

    ''' <summary>
    ''' A selected item's Value goes straight to _FlujoMenu, without the position mapping used for
    ''' typed numbers.
    ''' </summary>
    Public Sub lstMenuPrincipal_Click(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ListCommandEventArgs)
        _FlujoMenu(e.ListItem.Value)
    End Sub

    ''' <summary>
    ''' Lets Enter in the option box act as the accept button. TextChanged can be raised in the same
    ''' postback as a button's Click, so the posted control names are searched first. When either
    ''' button was posted, that button's own handler does the work, and this one stays out so the
    ''' option is not acted on twice.
    ''' </summary>
    Public Sub txtOpcionMenuPrincipal_OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim _FlujoDetectado As String = Me.cadenaDeFlujo()

        ' InStr returns 0 when the name is absent, including when cadenaDeFlujo returned Nothing;
        ' And evaluates both tests.
        If InStr(_FlujoDetectado, "cmdAceptaOpcionMain") = 0 And InStr(_FlujoDetectado, "cmdCancelaOpcionMain") = 0 Then
            cmdAceptaOpcionMain_Click(sender, e)
        End If

    End Sub

End Class
