Imports Common_Class
Imports Seguridad_Class
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LORSANIX.EntidadABC_Class

''' <summary>
''' Shows the catalogue named in the Entidad query string in a single grid, with a filter, sorting
''' and optional paging. The grid setup depends on lblNombreTabla and lblNombreCampo keeping their
''' text across postbacks.
''' </summary>
Public Class EntidadABC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTitulo As System.Web.UI.WebControls.Label
    Protected WithEvents lblNombreCampo As System.Web.UI.WebControls.Label
    Protected WithEvents lblNombreTabla As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblSubtitulo As System.Web.UI.WebControls.Label
    Protected WithEvents txtNombreTabla As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Constructor "

  ''' <summary>
  ''' Builds the data class for the catalogue named in lblNombreTabla. The result is typed Object,
  ''' so every member used on it is resolved at run time and is not checked when compiling.
  ''' </summary>
  Private Function Clase() As Object
    '------------------------------------------------------------------------
    'Fecha:  20/Dic/2004
    'Escriba aquí el objetivo de la función:  De acuerdo a la tabla que se 
    '       mande, asigna a la variable rClase la clase necesaria
    '------------------------------------------------------------------------
    '------------------------------------------------------------------------
    'Entradas: en la variables lblNombreTabla se debe de indicar cual es la
    '          clase que se requiere asignar a la variable rClase
    'Salidas:  rClase que es un objeto que necesita el usuario para mnipular 
    '          la entidad requerida
    '------------------------------------------------------------------------
    Dim rClase As Object
    ' The catalogue name must match one of these cases exactly. For any other name nothing is
    ' assigned and Nothing is returned, and the late-bound member calls the callers make on the
    ' result then fail.
    Select Case lblNombreTabla.Text
      Case "Bloqueo"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.Bloqueo)
      Case "ClaseDefinicionAlmacenaje"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.ClaseDefinicionAlmacenaje)
      Case "DivisionProducto"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.DivisionProducto)
      Case "DirectorioArchivo"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.DirectorioArchivo)
      Case "FamiliaProducto"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.FamiliaProducto)
      Case "GrupoProducto"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoProducto)
      Case "GrupoUbicacion"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoUbicacion)
      Case "LineaVenta"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.LineaVenta)
      Case "MotivoCancelacion"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.MotivoCancelacion)
      Case "MotivoControlCalidad"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.MotivoControlCalidad)
      Case "Proceso"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.Proceso)
      Case "Rol"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.Rol)
      Case "Servidor"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.Servidor)
      Case "Sistema"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.Sistema)
      Case "TipoContenedor"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
      Case "TipoDestino"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoDestino)
      Case "TipoIngreso"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoIngreso)
      Case "TipoOrigen"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoOrigen)
      Case "TipoRuta"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoRuta)
      Case "TipoReporte"
        rClase = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoReporte)
    End Select

    Return rClase
  End Function

#End Region

#Region " Subs & Funtions "

    ''' <summary>
    ''' Refreshes the grid in the last column sort (the catalogue key in ascending order until one
    ''' is chosen), with the current filter.
    ''' lblSort is set to the key until a column sort is chosen, so the next header click on the key sorts it DESC.
    ''' </summary>
    Private Sub refreshGrid()
        '------------------------------------------------------------------------
        'Fecha:  Dic/2004
        'Escriba aquí el objetivo de la Rutina: Actualiza los registros del
        '       datagrid
        '------------------------------------------------------------------------
        'Entradas: se utiliza la variable que determina cual es la clase que se
        '          va a utilizar para actualizar el datagrid
        'Salidas:  no tiene
        '------------------------------------------------------------------------
        Dim rClase As Object
        rClase = Clase()
        rClase.CampoOrdena = lblNombreCampo.Text
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = rClase.CampoOrdena
        rClase.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            rClase.CampoOrdena = CStr(ViewState("CampoOrdena"))
            rClase.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim rDSDatos As DataSet
        ' In Visual Basic a string compared with Nothing is compared with an empty string. A blank
        ' or all-space search box therefore means no filter.
        If Trim(txtBusqueda.Text) = Nothing Then
            rDSDatos = rClase.Selecciona(True)
        Else
            ' The search column is taken from the position of the selected item in the list, not
            ' from its value.
            rClase.CampoBusca = rClase.ComboSeleccion(ddlBusqueda.SelectedIndex)
            rClase.ValorBusca = Trim(txtBusqueda.Text)
            rDSDatos = rClase.SeleccionaBusca(True)
        End If

        ' On error the grid is not bound again and keeps what it showed before.
        If rClase.Err Then
            DisplayError(Me, rClase.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = rDSDatos
            ' DataBind throws when CurrentPageIndex is past the last page, for example when the
            ' grid was on page 3 and a new filter leaves 12 rows at ten per page, so only 2 pages
            ' exist. The Catch binds again from the first page. An error from that second bind is
            ' not caught here and rises after Finally has run.
            Try
                ' The checkbox is enabled before each bind. RevisaTamanoGrid runs only after
                ' binding, with the grid already filled.
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' The paging choice is saved only when rows are shown. With no rows the grid is
                ' bound to Nothing so that it renders empty.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        rClase = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes the grid sorted by the column the user clicked, keeping the current filter.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        '------------------------------------------------------------------------
        'Fecha:  Dic/2004
        'Escriba aquí el objetivo de la Rutina: Actualiza los registros del
        '       datagrid
        '------------------------------------------------------------------------
        'Entradas: se utiliza la variable que determina cual es la clase que se
        '          va a utilizar para actualizar el datagrid
        'Salidas:  no tiene
        '------------------------------------------------------------------------
        Dim rClase As Object
        rClase = Clase()

        ' The "ID" sort expression is replaced by this catalogue's own key column, so one grid
        ' markup can serve every catalogue.
        If _CampoOrdena = "ID" Then
            _CampoOrdena = lblNombreCampo.Text
        End If
        rClase.CampoOrdena = _CampoOrdena
        ' The sort toggles between clicks on the same column. A first click on IDRol sorts ASC and
        ' stores IDRol. A second click sorts DESC and clears lblSort, so a third click sorts ASC
        ' again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            rClase.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            rClase.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = rClase.CampoOrdena
        ViewState("TipoOrdena") = rClase.TipoOrdena

        Dim rDSDatos As DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            rDSDatos = rClase.Selecciona(True)
        Else
            rClase.CampoBusca = rClase.ComboSeleccion(ddlBusqueda.SelectedIndex)
            rClase.ValorBusca = Trim(txtBusqueda.Text)
            rDSDatos = rClase.SeleccionaBusca(True)
        End If

        If rClase.Err Then
            DisplayError(Me, rClase.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = rDSDatos
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        rClase = Nothing
    End Sub

    Private Sub ObtieneTitulo()
        '------------------------------------------------------------------------
        'Fecha:  08/Dic/2004
        'Escriba aquí el objetivo de la Rutina: De acuerdo a la tabla que se
        '       manda llamar obtiene el nombre del titulo para mostrarlo en
        '       el web form 
        '------------------------------------------------------------------------

        Select Case lblNombreTabla.Text
            Case "Bloqueo"
                lblTitulo.Text = "Bloqueos"
                lblSubtitulo.Text = "Bloqueo"
            Case "ClaseDefinicionAlmacenaje"
                lblTitulo.Text = "Clases de definición de almacenaje"
                lblSubtitulo.Text = "Clase Definición Almacenaje"
            Case "DivisionProducto"
                lblTitulo.Text = "Divisiones de producto"
                lblSubtitulo.Text = "División Producto"
            Case "DirectorioArchivo"
                lblTitulo.Text = "Directorios de archivo"
                lblSubtitulo.Text = "Directorio Archivo"
            Case "Estacion"
                lblTitulo.Text = "Estación"
                lblSubtitulo.Text = "Estación"
            Case "FamiliaProducto"
                lblTitulo.Text = "Familia de productos"
                lblSubtitulo.Text = "Familia Producto"
            Case "GrupoProducto"
                lblTitulo.Text = "Grupo de productos"
                lblSubtitulo.Text = "Grupo Producto"
            Case "GrupoUbicacion"
                lblTitulo.Text = "Grupo de ubicaciones"
                lblSubtitulo.Text = "Grupo Ubicación"
            Case "LineaVenta"
                lblTitulo.Text = "Línea Venta"
                lblSubtitulo.Text = "Línea de ventas"
            Case "MotivoCancelacion"
                lblTitulo.Text = "Motivo de cancelación"
                lblSubtitulo.Text = "Motivo Cancelación"
            Case "MotivoControlCalidad"
                lblTitulo.Text = "Motivo de control de calidad"
                lblSubtitulo.Text = "Motivo Control Calidad"
            Case "Proceso"
                lblTitulo.Text = "Procesos"
                lblSubtitulo.Text = "Proceso"
            Case "Rol"
                lblTitulo.Text = "Roles"
                lblSubtitulo.Text = "Rol"
            Case "Servidor"
                lblTitulo.Text = "Servidores"
                lblSubtitulo.Text = "Servidor"
            Case "Sistema"
                lblTitulo.Text = "Sistemas"
                lblSubtitulo.Text = "Sistema"
            Case "TipoContenedor"
                lblTitulo.Text = "Tipo de contenedores"
                lblSubtitulo.Text = "Tipo Contenedor"
            Case "TipoDestino"
                lblTitulo.Text = "Tipos de destino"
                lblSubtitulo.Text = "Tipo Destino"
            Case "TipoIngreso"
                lblTitulo.Text = "Tipos de ingreso"
                lblSubtitulo.Text = "Tipo Ingreso"
            Case "TipoOrigen"
                lblTitulo.Text = "Tipos de origen"
                lblSubtitulo.Text = "Tipo Origen"
            Case "TipoRuta"
                lblTitulo.Text = "Tipos de ruta"
                lblSubtitulo.Text = "Tipo Ruta"
            Case "TipoReporte"
                lblTitulo.Text = "Tipos de reporte"
                lblSubtitulo.Text = "Tipo Reporte"

        End Select
    End Sub

    ''' <summary>
    ''' lblNombreCampo holds the key column. It is used as the default sort and in place of the "ID"
    ''' sort expression.
    ''' </summary>
    Private Sub ObtieneCampo()
        '------------------------------------------------------------------------
        'Fecha:  08/Dic/2004
        'Escriba aquí el objetivo de la Rutina: De acuerdo a la tabla que se
        '       manda llamar obtiene el nombre del campo de la tabla para
        '       usarlo en la propiedades de las columnas del datagrid 
        '------------------------------------------------------------------------

        Select Case lblNombreTabla.Text
            Case "Bloqueo"
                lblNombreCampo.Text = "IDBloqueo"
            Case "ClaseDefinicionAlmacenaje"
                lblNombreCampo.Text = "IDClaseDefinicionAlmacenaje"
            Case "DivisionProducto"
                lblNombreCampo.Text = "IDDivisionProducto"
            Case "DirectorioArchivo"
                lblNombreCampo.Text = "IDDirectorioArchivo"
            Case "Estacion"
                lblNombreCampo.Text = "IDEstacion"
            Case "FamiliaProducto"
                lblNombreCampo.Text = "IDFamiliaProducto"
            Case "GrupoProducto"
                lblNombreCampo.Text = "IDGrupoProducto"
            Case "GrupoUbicacion"
                lblNombreCampo.Text = "IDGrupoUbicacion"
            Case "LineaVenta"
                lblNombreCampo.Text = "IDLineaVenta"
            Case "MotivoCancelacion"
                lblNombreCampo.Text = "IDMotivoCancelacion"
            Case "MotivoControlCalidad"
                lblNombreCampo.Text = "IDMotivoControlCalidad"
            Case "Proceso"
                lblNombreCampo.Text = "IDProceso"
            Case "Rol"
                lblNombreCampo.Text = "IDRol"
            Case "Servidor"
                lblNombreCampo.Text = "IDServidor"
            Case "Sistema"
                lblNombreCampo.Text = "IDSistema"
            Case "TipoContenedor"
                lblNombreCampo.Text = "IDTipoContenedor"
            Case "TipoDestino"
                lblNombreCampo.Text = "IDTipoDestino"
            Case "TipoIngreso"
                lblNombreCampo.Text = "IDTipoIngreso"
            Case "TipoOrigen"
                lblNombreCampo.Text = "IDTipoOrigen"
            Case "TipoRuta"
                lblNombreCampo.Text = "IDTipoRuta"
            Case "TipoReporte"
                lblNombreCampo.Text = "IDTipoReporte"

        End Select

    End Sub

  Private Sub InicializaPaginacion()
    '------------------------------------------------------------------------
    'Fecha:  12/Ene/2005
    'Escriba aquí el objetivo de la Rutina: Inicializa la paginación del 
    '       datagrid
    '------------------------------------------------------------------------

    IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
    ' AllowPaging follows the checkbox that IniciaPaginacion has just set, so the first bind
    ' already uses the stored choice.
    If Not Me.chkPaginacion.Checked Then
      Me.DGDatos.AllowPaging = False
    Else
      Me.DGDatos.AllowPaging = True
    End If
  End Sub

    Private Sub IniciaCamposGrid()
        '------------------------------------------------------------------------
        'Fecha:  08/Dic/2004
        'Escriba aquí el objetivo de la Rutina: Inicializa todos los campos de
        '       los objetos IHM
        '------------------------------------------------------------------------
        Dim rClase As Object
        rClase = Clase()

        ' The list is filled before IniciaBusqueda receives it.
        rClase.ComboBusqueda(ddlBusqueda)
        ObtieneCampo()
        ObtieneTitulo()

        ' The error is checked only after the list has been filled and the labels have been set.
        If rClase.Err Then
            DisplayError(Me, rClase.ErrorStr, False)
        Else
            IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)

            InicializaPaginacion()

        End If
        rClase = Nothing
    End Sub

    Private Sub ValidaPermisos()
        '------------------------------------------------------------------------
        'Fecha:  07/Dic/2004
        'Escriba aquí el objetivo de la Rutina: Revisa que el usuario tenga
        '       acceso al web form requerido
        '------------------------------------------------------------------------

        Dim VSeg As New Seguridad_Class

        ' ValidaPermisos runs on postbacks too. On a postback the cookie is removed before the
        ' permission check.
        If Me.Page.IsPostBack Then
            VSeg.EliminaCookie(Me.Page)
        End If

        Dim Accion As String
        ' The entity is read from the query string on every request, not from lblNombreTabla. The
        ' URL therefore decides which rights are checked, even on postbacks.
        Accion = Me.Page.Request.QueryString.Get("Entidad")

        Dim iMenu, iSubMenu As Integer
        ' For a name not listed here, iMenu and iSubMenu stay at 0 when passed to Valida.
        Select Case Accion
            Case "Bloqueo"
                iMenu = 5 : iSubMenu = 86
            Case "ClaseDefinicionAlmacenaje"
                iMenu = 5 : iSubMenu = 221
            Case "DivisionProducto"
                iMenu = 5 : iSubMenu = 71
            Case "DirectorioArchivo"
                iMenu = 5 : iSubMenu = 47
            Case "Estacion"
                iMenu = 5 : iSubMenu = 114
            Case "FamiliaProducto"
                iMenu = 5 : iSubMenu = 73
            Case "GrupoProducto"
                iMenu = 5 : iSubMenu = 72
            Case "GrupoUbicacion"
                iMenu = 5 : iSubMenu = 87
            Case "LineaVenta"
                iMenu = 5 : iSubMenu = 74
            Case "MotivoCancelacion"
                iMenu = 5 : iSubMenu = 125
            Case "MotivoControlCalidad"
                iMenu = 5 : iSubMenu = 199
            Case "Proceso"
                iMenu = 5 : iSubMenu = 179
            Case "Rol"
                iMenu = 6 : iSubMenu = 7
            Case "Servidor"
                iMenu = 5 : iSubMenu = 46
            Case "Sistema"
                iMenu = 5 : iSubMenu = 177
            Case "TipoContenedor"
                iMenu = 5 : iSubMenu = 100
            Case "TipoDestino"
                iMenu = 5 : iSubMenu = 44
            Case "TipoIngreso"
                iMenu = 5 : iSubMenu = 123
            Case "TipoOrigen"
                iMenu = 5 : iSubMenu = 42
            Case "TipoRuta"
                iMenu = 5 : iSubMenu = 49
            Case "TipoReporte"
                iMenu = 5 : iSubMenu = 49

        End Select

        If Not VSeg.Valida(User.Identity.Name, Session("Rol"), 1, iMenu, iSubMenu) Then
            ' Response.Redirect ends the request at this point, so nothing after it in Page_Load
            ' runs for a user without access.
            Me.Page.Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button is shown only when the Alta permission is also granted for the same
            ' menu and submenu.
            Me.cmdAlta.Visible = VSeg.Valida(User.Identity.Name, Session("Rol"), 1, iMenu, iSubMenu, Seguridad_Class.Permiso.Alta)
        End If
        VSeg = Nothing
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '------------------------------------------------------------------------
        'Fecha:  03/Dic/2004
        'Escriba aquí el objetivo de la Rutina: Revisa los permisos del usuario
        '       e inicializa todos los objetos que se requieren para que pueda
        '       interactuar el usuario con el web form correspondiente
        '------------------------------------------------------------------------

    ValidaPermisos()

    ' Setup runs on the first request only. Postbacks rely on the labels and the grid keeping
    ' their values in view state.
    If Not Page.IsPostBack Then
    ' A missing Entidad compares as an empty string in Visual Basic, so it is not treated like
    ' "0". Only an explicit "0" skips the setup.
    If Me.Page.Request.QueryString.Get("Entidad") <> "0" Then
      ' lblUsuario must be set before IniciaCamposGrid, because the stored search and paging
      ' settings are read using this user name and the page path.
      Me.lblUsuario.Text = User.Identity.Name
      txtNombreTabla.Text = Me.Page.Request.QueryString.Get("Entidad")
      lblNombreTabla.Text = txtNombreTabla.Text
      IniciaCamposGrid()
      refreshGrid()
    End If
    End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
    '------------------------------------------------------------------------
    'Fecha:  15/Dic/2004
    'Escriba aquí el objetivo de la Rutina: Actualiza el grid
    '------------------------------------------------------------------------
        Dim _TipoBusqueda As String
        _TipoBusqueda = ddlBusqueda.SelectedValue

        ' The search is saved with the item value, while refreshGrid picks the column by item
        ' position. The grid is refreshed only when saving succeeds.
        If EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, _TipoBusqueda, txtBusqueda.Text) Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        '------------------------------------------------------------------------
        'Fecha:  03/Dic/2004
        'Escriba aquí el objetivo de la Rutina: Ordena los regsitros de acuerdo
        '       a la columna que desea ver el usuario
        '------------------------------------------------------------------------
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        '------------------------------------------------------------------------
        'Fecha:  03/Dic/2004
        'Escriba aquí el objetivo de la Rutina: Pasa de una pagina a otra cuando
        '       no se selecciona o cuando se hace una busqueda
        '------------------------------------------------------------------------
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' refreshGrid() keeps the last column sort (the key in ascending order until one is chosen),
        ' so a sort picked from a column header is kept when moving to another page.
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        '------------------------------------------------------------------------
        'Fecha:  06/Dic/2004
        'Escriba aquí el objetivo de la Rutina: Al cambiar el objeto de busqueda
        '       oculta los registros que no cumplen con el criterio
        '------------------------------------------------------------------------
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        '------------------------------------------------------------------------
        'Fecha:  06/Dic/2004
        'Escriba aquí el objetivo de la Rutina: En base a la selección del 
        '       usuario actualiza los registros del datagrid
        '------------------------------------------------------------------------
        If Not chkPaginacion.Checked Then
            ' AllowPaging must change before refreshGrid, so that the bind uses the new setting.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        '------------------------------------------------------------------------
        'Fecha:  03/Dic/2004
        'Escriba aquí el objetivo de la Rutina: Cambia el texto de algunas 
        '       etiquetas del datagrid
        '------------------------------------------------------------------------

        Select Case e.Item.ItemType
            ' The footer is bound after the rows, so this count is the number of rows on the
            ' current page and not the total when paging is on. The footer needs at least two
            ' cells.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

  End Class
