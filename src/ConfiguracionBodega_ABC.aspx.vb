' Add, edit, view or delete one warehouse configuration record, chosen by the IDBodega
' query-string value, where "0" means a new record. Page_Load checks permissions on every request;
' on the first request it fills tooltips and dropdowns, and for an existing record it also
' relabels the accept button, locks the key fields and loads the record into the controls. The
' accept button copies the controls into a ConfiguracionBodega_Class object and calls Agrega or
' Modifica depending on IDBodega, while the delete button calls Elimina. After each data call
' Obj.Err selects between an error and a success message, and a successful edit or delete
' redirects to the catalog list page.
Imports Mensaje_Class
Imports LORSANIX_Functions
Imports Common_Class
Imports Page_Class

Partial Class ConfiguracionBodega_ABC
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region "Local"

    ''' <summary>
    ''' The key comes from the query string, not from txtIDBodega, so a delete always targets the
    ''' record the page was opened for; a non-numeric IDBodega makes CLng throw before any data
    ''' call.
    ''' </summary>
    Private Sub Elimina()

        'Declaracion de Objeto
        Dim Obj As New ConfiguracionBodega_Class

        'Asignando valores a las propiedades del objeto
        Obj.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))

        'Invocando el elimino
        Obj.Elimina()

        'Separando Mensaje Error
        If (Obj.Err = True) Then
            DisplayError(Me, Obj.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)

            'Redirigie a la pagina principal
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionBodega.aspx")
        End If

        'Limpiando Objeto
        Obj = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered. The SelectedIndex
    ''' values are positions in the lists built by LlenaCombos, so reordering those items changes
    ''' which value is restored here.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDEtiquetaCargaCamion.Text = Nothing
        txtNombreEtiqueta.Text = Nothing
        txtIDPrioridadReabasto.Text = Nothing
        txtNombrePrioridadReabasto.Text = Nothing
        txtIDPrioridadSurtidoEmbarque.Text = Nothing
        txtNombrePrioridadSurtidoEmbarque.Text = Nothing
        txtIDPrioridadSurtidoConsolidado.Text = Nothing
        txtNombrePrioridadSurtidoConsolidado.Text = Nothing
        ddlSurtirPorEstacion.SelectedIndex = 1
        ddlProcesadorEnArrastre.SelectedIndex = 1
        ddlProcesadorAsignaUbicacion.SelectedIndex = 1
        dllReabastecerPorEstacion.SelectedIndex = 0
        dllUtilizarContenedor.SelectedIndex = 1 '"NO" llena valor default
        dllModoUbicarReabasto.SelectedIndex = 1 '"Automatico llena valor default
        dllSurtidoConsConEtiqMtra.SelectedIndex = 1 '"NO" llena valor default
        ddlValidaVolumenEtiqMtra.SelectedIndex = 1 '"NO" llena valor default
        ddlValidaPesoEtiqMtra.SelectedIndex = 1 '"NO" llena valor default
        ddlConfirmaEnAndenConUbicacion.SelectedIndex = 1 '"NO" llena valor default

    End Sub

    ''' <summary>
    ''' The two mandatory IDs go through CInt with no check, so blank or non-numeric text throws
    ''' before any data call. The two optional priorities are set to Nothing when blank, which
    ''' matches AsignaControles showing a stored 0 as an empty box.
    ''' </summary>
    Private Sub Actualiza()

        Dim Obj As New ConfiguracionBodega_Class


        Obj.IDEtiquetaCargaCamion = CInt(txtIDEtiquetaCargaCamion.Text)
        Obj.IDPrioridadReabasto = CInt(Trim(txtIDPrioridadReabasto.Text))
        ' In VB an empty string compares equal to Nothing, so "   " trims to "" and takes this
        ' branch instead of failing in CInt.
        If Trim(txtIDPrioridadSurtidoEmbarque.Text) = Nothing Then
            Obj.IDPrioridadSurtidoEmbarque = Nothing
        Else
            Obj.IDPrioridadSurtidoEmbarque = CInt(Trim(txtIDPrioridadSurtidoEmbarque.Text))
        End If
        If Trim(txtIDPrioridadSurtidoConsolidado.Text) = Nothing Then
            Obj.IDPrioridadSurtidoConsolidado = Nothing
        Else
            Obj.IDPrioridadSurtidoConsolidado = CInt(Trim(txtIDPrioridadSurtidoConsolidado.Text))
        End If
        Obj.SurtirPorEstacion = Trim(ddlSurtirPorEstacion.SelectedValue)
        Obj.ProcesadorEnArrastre = Trim(ddlProcesadorEnArrastre.SelectedValue)
        Obj.ProcesadorAsignaUbicacion = Trim(ddlProcesadorAsignaUbicacion.SelectedValue)
        Obj.ReabastecerPorEstacion = dllReabastecerPorEstacion.SelectedValue
        Obj.UtilizarContenedorReabasto = dllUtilizarContenedor.SelectedValue
        Obj.ModoUbicarReabasto = dllModoUbicarReabasto.SelectedValue
        Obj.SurtidoConsConEtiqMtra = dllSurtidoConsConEtiqMtra.SelectedValue
        Obj.ValidaVolumenEnEtiqMtra = ddlValidaVolumenEtiqMtra.SelectedValue
        Obj.ValidaPesoEnEtiqMtra = ddlValidaPesoEtiqMtra.SelectedValue
        Obj.ConfirmaEnAndenConUbicacion = ddlConfirmaEnAndenConUbicacion.SelectedValue


        ' For a new record the key is whatever the user entered in txtIDBodega. For an edit the
        ' key comes from the query string, because txtIDBodega is locked in that mode.
        If (Page.Request.QueryString.Get("IDBodega") = "0") Then
            'Asignando valores a las propiedades del objeto
            Obj.IDBodega = CLng(txtIDBodega.Text)

            'Invocando el agrega
            Obj.Agrega()

        Else
            'Asignando valores a las propiedades del objeto
            Obj.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))

            'Invocando el modifica
            Obj.Modifica()
        End If

        'Separando Mensaje Error
        If (Obj.Err = True) Then
            DisplayError(Me, Obj.ErrorStr, False)
        Else
            ' After an add the user stays on the page with a cleared form; after a modify the page
            ' returns to the list.
            If Page.Request.QueryString.Get("IDBodega") = "0" Then
                DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                DisplayMsg(Me, "Modifica", "Información modificada", False)

                'Redirigie a la pagina principal
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionBodega.aspx")
            End If
        End If

        'Limpiando Objeto
        Obj = Nothing
    End Sub

    ''' <summary>
    ''' Fills every control from a loaded record; it needs LlenaCombos to have run first, since
    ''' BuscaEnCombo's result is used as an index into the already filled lists.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionBodega As ConfiguracionBodega_Class)

        txtIDBodega.Text = CStr(_ConfiguracionBodega.IDBodega)
        txtNombreBodega.Text = _ConfiguracionBodega.NombreBodega
        txtIDEtiquetaCargaCamion.Text = _ConfiguracionBodega.IDEtiquetaCargaCamion
        txtNombreEtiqueta.Text = _ConfiguracionBodega.NombreEtiqueta
        txtIDPrioridadReabasto.Text = _ConfiguracionBodega.IDPrioridadReabasto
        txtNombrePrioridadReabasto.Text = _ConfiguracionBodega.NombrePrioridadReabasto
        ' IIf evaluates both branches and returns Object. A stored 0 yields an empty box, while a
        ' stored 7 yields "7".
        txtIDPrioridadSurtidoEmbarque.Text = IIf(_ConfiguracionBodega.IDPrioridadSurtidoEmbarque = 0, Nothing, _ConfiguracionBodega.IDPrioridadSurtidoEmbarque)
        txtNombrePrioridadSurtidoEmbarque.Text = _ConfiguracionBodega.NombrePrioridadSurtidoEmbarque
        txtIDPrioridadSurtidoConsolidado.Text = IIf(_ConfiguracionBodega.IDPrioridadSurtidoConsolidado = 0, Nothing, _ConfiguracionBodega.IDPrioridadSurtidoConsolidado)
        txtNombrePrioridadSurtidoConsolidado.Text = _ConfiguracionBodega.NombrePrioridadSurtidoConsolidado
        ddlSurtirPorEstacion.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlSurtirPorEstacion, _ConfiguracionBodega.SurtirPorEstacion)
        ddlProcesadorEnArrastre.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlProcesadorEnArrastre, _ConfiguracionBodega.ProcesadorEnArrastre)
        ddlProcesadorAsignaUbicacion.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlProcesadorAsignaUbicacion, _ConfiguracionBodega.ProcesadorAsignaUbicacion)
        dllReabastecerPorEstacion.SelectedIndex = Common_Class.BuscaEnCombo(Me.dllReabastecerPorEstacion, _ConfiguracionBodega.ReabastecerPorEstacion)
        dllUtilizarContenedor.SelectedIndex = Common_Class.BuscaEnCombo(Me.dllUtilizarContenedor, _ConfiguracionBodega.UtilizarContenedorReabasto)
        dllModoUbicarReabasto.SelectedIndex = Common_Class.BuscaEnCombo(Me.dllModoUbicarReabasto, _ConfiguracionBodega.ModoUbicarReabasto)
        dllSurtidoConsConEtiqMtra.SelectedIndex = Common_Class.BuscaEnCombo(Me.dllSurtidoConsConEtiqMtra, _ConfiguracionBodega.SurtidoConsConEtiqMtra)
        ddlValidaVolumenEtiqMtra.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlValidaVolumenEtiqMtra, _ConfiguracionBodega.ValidaVolumenEnEtiqMtra)
        ddlValidaPesoEtiqMtra.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlValidaPesoEtiqMtra, _ConfiguracionBodega.ValidaPesoEnEtiqMtra)
        ddlConfirmaEnAndenConUbicacion.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlConfirmaEnAndenConUbicacion, CStr(_ConfiguracionBodega.ConfirmaEnAndenConUbicacion))

    End Sub
    ''' <summary>
    ''' Loads the record named by the query-string key through SeleccionaProceso. On error the
    ''' controls keep the defaults set by LlenaCombos.
    ''' </summary>
    Private Sub refreshCampos()

        Dim Obj As New ConfiguracionBodega_Class

        'Asignando valores a las propiedades del objeto
        Obj.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))

        'Haciendo la consulta para modificar
        Obj.SeleccionaProceso()

        'Separando Mensaje Error
        If (Obj.Err = True) Then
            DisplayError(Me, Obj.ErrorStr, False)
        Else
            AsignaControles(Obj)
        End If

        'Limpiando variable del objeto
        Obj = Nothing
    End Sub

#End Region

#Region "Formularios"

    ''' <summary>
    ''' Builds the dropdown items; the second argument of each helper is the value the inline
    ''' comments call the default. Inicializa and AsignaControles select by position, so this must
    ''' run before them, as Page_Load does.
    ''' </summary>
    Private Sub LlenaCombos()
        Common_Class.LlenacomboSN(Me.ddlSurtirPorEstacion, "NO")
        Common_Class.LlenacomboSN(Me.ddlProcesadorEnArrastre, "NO")
        Common_Class.LlenacomboSN(Me.ddlProcesadorAsignaUbicacion, "NO")
        Common_Class.LlenacomboSNOb(Me.dllReabastecerPorEstacion, "SI") '"SI" llena valor default
        Common_Class.LlenacomboSNOb(Me.dllUtilizarContenedor, "NO") '"NO" llena valor default
        Common_Class.LlenacomboGral(Me.dllModoUbicarReabasto, "Manual,Automatico")
        Common_Class.BuscaEnCombo(Me.dllModoUbicarReabasto, "Automatico") '"Automatico llena valor default
        Common_Class.LlenacomboSN(Me.dllSurtidoConsConEtiqMtra, "NO")
        Common_Class.LlenacomboSN(Me.ddlValidaVolumenEtiqMtra, "NO") '"NO" llena valor default
        Common_Class.LlenacomboSN(Me.ddlValidaPesoEtiqMtra, "NO") '"NO" llena valor default
        Common_Class.LlenacomboSN(Me.ddlConfirmaEnAndenConUbicacion, "NO") '"NO" llena valor default
    End Sub

    ''' <summary>
    ''' Read-only mode: hides every action and lookup button, disables every dropdown and locks the
    ''' ID text boxes. It runs after ValidaPermisos, so it overrides any buttons that permissions
    ''' made visible.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        cmdBodega.Visible = False
        cmdEtiqueta.Visible = False
        cmdPrioridadReabasto.Visible = False
        cmdPrioridadSurtidoEmbarque.Visible = False
        cmdPrioridadSurtidoConsolidado.Visible = False
        ddlSurtirPorEstacion.Enabled = False
        ddlProcesadorEnArrastre.Enabled = False
        ddlProcesadorAsignaUbicacion.Enabled = False
        dllReabastecerPorEstacion.Enabled = False
        dllUtilizarContenedor.Enabled = False
        dllModoUbicarReabasto.Enabled = False
        dllSurtidoConsConEtiqMtra.Enabled = False
        ddlValidaVolumenEtiqMtra.Enabled = False
        ddlValidaPesoEtiqMtra.Enabled = False
        ddlConfirmaEnAndenConUbicacion.Enabled = False

        Common_Class.NoEditable(txtIDBodega)
        Common_Class.NoEditable(txtIDEtiquetaCargaCamion)
        Common_Class.NoEditable(txtIDPrioridadReabasto)
        Common_Class.NoEditable(txtIDPrioridadSurtidoConsolidado)
        Common_Class.NoEditable(txtIDPrioridadSurtidoEmbarque)

    End Sub

    ''' <summary>
    ''' In edit mode the key is locked and its lookup button hidden, because the query-string key
    ''' identifies the record. Delete is enabled here, but its visibility is still decided by
    ''' ValidaPermisos.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        ' Detalle=SI further turns the edit view into a view-only page.
        If Page.Request.QueryString.Get("Detalle") = "SI" Then 'Detalle = SI Caso de q sea combo de detalle
            InhabilitaDetalle()
        End If

    End Sub

    Private Sub InicializaEtiquetas()
        'llenado de tooltips
        txtIDBodega.ToolTip = "Valor de la bodega en la cual se aplica la configuración"
        txtIDEtiquetaCargaCamion.ToolTip = "Valor de la etiqueta que se imprime en la carga de camion"
        ddlSurtirPorEstacion.ToolTip = "Valor si se al realizar el surtido es por estación o en general"
        ddlProcesadorEnArrastre.ToolTip = "Valor si el procesador automático interviene en el arrastre"
        ddlProcesadorAsignaUbicacion.ToolTip = "Valor si el procesador automático asigna ubicación al pallet"

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. Users without base access to the page are
    ''' redirected away. Otherwise the extra argument decides each button: 4 governs accept when
    ''' editing, 2 governs it when adding, and 3 governs delete.
    ''' </summary>
    Private Sub ValidaPermisos()
        ' Crear un objeto de seguridad uy inicializarlo con el permiso para la pagina requerida
        Dim ValidaObj As New Seguridad_Class

        If Page.IsPostBack Then
            ValidaObj.EliminaCookie(Page)
        End If

        '1 es el sistema
        '5 es el modulo  
        '201 es su pagina correspondiente

        If Not (ValidaObj.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 201)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Any IDBodega other than "0" is treated as an existing record.
            If Page.Request.QueryString.Get("IDBodega") <> "0" Then 'Si es modificacion
                cmdAceptar.Visible = ValidaObj.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 201, 4)
            Else
                cmdAceptar.Visible = ValidaObj.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 201, 2)
            End If

            cmdBorrar.Visible = ValidaObj.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 201, 3)
        End If

        ValidaObj = Nothing
    End Sub

    ''' <summary>
    ''' On postback only the permission check runs; the controls are not refilled, so the user's
    ''' edits reach the click handlers intact.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaEtiquetas()
            LlenaCombos()
            ' This order matters: the combos must be filled before refreshCampos selects values in
            ' them, and InhabilitaModifica runs before the load so that the key is locked even if
            ' the load fails.
            If Page.Request.QueryString.Get("IDBodega") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

#Region "Eventos"

#Region "aceptar"

    ''' <summary>
    ''' One button serves both add and modify; Actualiza chooses between them from the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

#End Region

#Region "Borrar"

    ''' <summary>
    ''' Deletes using the query-string key, regardless of what txtIDBodega shows.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

#End Region

#End Region

#End Region
End Class
