Imports System.Web.UI.WebControls

Public Class Area
    Inherits System.Web.UI.Page

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region "Funciones para datagrid"

#Region "Funciones Generales de datagrid"
    Private Sub refreshGrid()
        Dim objRs As New Area_Class

        ' This no-argument refresh keeps the last column sort (the default ascending order until
        ' one is chosen), so paging, filtering or toggling paging keeps a column sort chosen earlier.
        objRs.CampoOrdena = "A.IDBodega, A.IDNave, IDArea"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objRs.CampoOrdena
        objRs.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objRs.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objRs.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Dim ds As DataSet

        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = objRs.Selecciona(False)
        Else
            ' The search field is picked by the dropdown's index, not its value, so it relies on
            ' the item order filled by ComboBusqueda.
            objRs.CampoBusca = objRs.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            '-- Obtiene el texto para filtrar.
            objRs.ValorBusca = Trim(txtBusqueda.Text)
            '-- Realiza filtrado.
            ds = objRs.SeleccionaBusca(False)
        End If
        ' On a query error the grid keeps whatever it showed before.
        If objRs.Err Then
            DisplayError(Me, objRs.ErrorStr, False)
            Exit Sub
        End If
        DGDatos.DataSource = ds

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' filter shrinks the result. The grid then falls back to the first page and binds
            ' again.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging choice is saved only when rows were shown. With no rows the grid is
            ' rebound without a source so it renders empty.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
        objRs = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)     'Al ordenar
        Dim objRs As New Area_Class
        Dim ds As DataSet

        ' Known grid names are qualified with the A alias. Any other expression is passed through
        ' unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                objRs.CampoOrdena = "A.IDBodega"
            Case "IDNave"
                objRs.CampoOrdena = "A.IDNave"
            Case "Nombre"
                objRs.CampoOrdena = "A.Nombre"
            Case Else
                objRs.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression of the last ascending sort. A second click on the same
        ' column sorts descending and clears it, so a third click goes back to ascending.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            objRs.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objRs.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = objRs.CampoOrdena
        ViewState("TipoOrdena") = objRs.TipoOrdena

        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = objRs.Selecciona(False)
        Else
            objRs.CampoBusca = objRs.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            '-- Obtiene el texto para filtrar.
            objRs.ValorBusca = Trim(txtBusqueda.Text)
            '-- Realiza filtrado.
            ds = objRs.SeleccionaBusca(False)
        End If
        If objRs.Err Then
            DisplayError(Me, objRs.ErrorStr, False)
            Exit Sub
        End If
        DGDatos.DataSource = ds

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' filter shrinks the result. The grid then falls back to the first page and binds
            ' again.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging choice is saved only when rows were shown. With no rows the grid is
            ' rebound without a source so it renders empty.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

        objRs = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim objRs As New Area_Class

        objRs.ComboBusqueda(ddlBusqueda, False)
        If objRs.Err Then
            DisplayError(Me, objRs.ErrorStr, False)
            Exit Sub
        End If
        '-- Inicializa Busqueda
        IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)

        '-- Recupera preparencia de usuario para la paginacion
        InicializaPaginacion()

        objRs = Nothing
    End Sub

#End Region

#End Region

    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack() Then
            '-- Si es una petición del mismo formulario, entonces elimina la cookie de seguridad y vuelve a validar.
            objSeguridad.EliminaCookie(Me.Page)
        End If

        ' A missing session role converts to 0. Response.Redirect ends the response, so the rest
        ' of the page does not run.
        If Not objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 90) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Same arguments as the access check plus 2, so both calls must change together.
            cmdAlta.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 90, 2)
        End If
        objSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the postback check, so every request, postbacks included, is validated.
        ValidaPermisos()

        '-- Valida si es el inicio de la página
        If Not Page.IsPostBack Then
            ' The user name kept here keys the saved search and paging, so it must be set before
            ' IniciaCamposGrid.
            lblUsuario.Text = User.Identity.Name
            '-- Inicializa campos del control DataGrid de la consulta por default
            IniciaCamposGrid()
            '-- Muestra información conforme a la ordenación y la búsqueda default
            refreshGrid()
        End If
    End Sub

#Region "DataGrid Ordenar"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        '-- Despliega de nuevo la información
        refreshGrid(e.SortExpression)
    End Sub
#End Region

#Region "DataGrid Aplica Filtro"
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when the search was saved.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

#End Region

#Region "DataGrid Cambiar Pagina"
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Set before refreshing because refreshGrid binds with the current page index.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

#End Region

#Region "DataGrid Filtro"
    '-- Control de cambio de valores en Texto a filtrar
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        '-- Si el valor a buscar está vacio, entonces habilita la paginación en el datagrid
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            '-- Si el valor a buscar es diferente de vacio, entonces deshabilita la paginación del Datagrid
            DGDatos.AllowPaging = False
        End If
    End Sub

#End Region

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        '-- Verifica el valor "Checked" del control check box para activar ó desactivar la opción "AllowPaging" del datagrid
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        '-- Indica que hubo un cambio en el modo de paginación y trata de realizar la consulta al servidor
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after all item rows, so this counts the rows on the current
                ' page, not the total records.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
