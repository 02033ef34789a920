Imports System.Web.UI.WebControls

Public Class Prioridad
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Métodos "

    Private Sub refreshGrid()
        'crea el objeto prioridad
        Dim objPrioridad As New Prioridad_Class()

        Dim ds As DataSet

        objPrioridad.CampoOrdena = "IDPrioridad"
        ' Every plain refresh (first load, filter, paging, checkbox) keeps the last column sort
        ' (IDPrioridad ascending until one is chosen). Because lblSort is set to IDPrioridad until then, a later
        ' click on IDPrioridad sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objPrioridad.CampoOrdena
        objPrioridad.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objPrioridad.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objPrioridad.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'ejecuta la consulta para obtener los registros
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = objPrioridad.Selecciona(False)
        Else
            objPrioridad.CampoBusca = objPrioridad.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            objPrioridad.ValorBusca = Trim(txtBusqueda.Text)
            ds = objPrioridad.SeleccionaBusca(False)
        End If
        ' On a query error the grid is not rebound and keeps what it showed before.
        If objPrioridad.Err = True Then
            Common_Class.DisplayError(Me, objPrioridad.ErrorStr, False)
            objPrioridad = Nothing
            Exit Sub
        End If

        'despliega el arreglo de datos en el grid
        DGDatos.DataSource = ds

        Try
            'bind the datagrid to the data
            chkPaginacion.Enabled = True
            DGDatos.DataBind()

            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            'if an error occurs it's generally because the user
            'was viewing a page number that existed when he executed
            'the query but no longer exists do to recent deletes.
            'to handle the error simply point the user to the 
            'first page and bind the data again

            DGDatos.CurrentPageIndex = 0
            'bind the datagrid to the data
            DGDatos.DataBind()

            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' This runs after both the first bind and the page-zero retry. The paging choice is
            ' saved only when the grid has rows. An empty result is rebound with no data source so
            ' the grid renders empty.
            If (DGDatos.Items.Count > 0) Then
                Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

        objPrioridad = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        'crea el objeto prioridad y obtiene los datos
        Dim objPrioridad As New Prioridad_Class

        Dim ds As DataSet

        objPrioridad.CampoOrdena = _CampoOrdena

        ' Clicking the column already stored in lblSort sorts it descending and clears the label,
        ' so a third click on the same column sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objPrioridad.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objPrioridad.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = objPrioridad.CampoOrdena
        ViewState("TipoOrdena") = objPrioridad.TipoOrdena

        'ejecuta la consulta para obtener los registros
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = objPrioridad.Selecciona(False)
        Else
            objPrioridad.CampoBusca = objPrioridad.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            objPrioridad.ValorBusca = Trim(txtBusqueda.Text)
            ds = objPrioridad.SeleccionaBusca(False)
        End If
        If objPrioridad.Err = True Then
            Common_Class.DisplayError(Me, objPrioridad.ErrorStr, False)
            objPrioridad = Nothing
            Exit Sub
        End If

        'despliega el arreglo de datos en el grid
        DGDatos.DataSource = ds

        Try
            'bind the datagrid to the data
            chkPaginacion.Enabled = True
            DGDatos.DataBind()

            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            'if an error occurs it's generally because the user
            'was viewing a page number that existed when he executed
            'the query but no longer exists do to recent deletes.
            'to handle the error simply point the user to the 
            'first page and bind the data again

            DGDatos.CurrentPageIndex = 0
            'bind the datagrid to the data
            DGDatos.DataBind()

            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            If (DGDatos.Items.Count > 0) Then
                Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

        'libera memoria
        objPrioridad = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        'permite la paginación del grid
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        'crea el objeto prioridad
        Dim objPrioridad As New Prioridad_Class

        ' The search list is filled before the saved search is restored into it. On error, neither
        ' the search nor the paging setup runs.
        objPrioridad.ComboBusqueda(ddlBusqueda, False)
        If objPrioridad.Err = True Then
            Common_Class.DisplayError(Me, objPrioridad.ErrorStr, False)
            objPrioridad = Nothing
            Exit Sub
        End If

        Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        InicializaPaginacion()

        objPrioridad = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Valid As New Seguridad_Class

        ' On postbacks the cookie is removed before permissions are checked.
        If Page.IsPostBack Then
            Valid.EliminaCookie(Page)
        End If

        'valida los permisos del usuario
        If Not Valid.Valida(User.Identity.Name, Session("Rol"), 1, 5, 127) Then
            ' Response.Redirect ends the response, so nothing after the permission check runs for
            ' a rejected user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Valid = Nothing
    End Sub

#End Region

#Region " Eventos "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked on every request, postbacks included, before any data is loaded.
        ValidaPermisos()

        'verifica que no sea PostBack
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            'inicializa el grid
            IniciaCamposGrid()
            ' This still runs if the search setup stopped on an error.
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid refreshes only if saving the search succeeds.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before the rebind so refreshGrid shows that page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        'permite la paginación del grid
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the item rows, so with paging on this counts only the
                ' rows on the current page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

#End Region

End Class
