''' <summary>
''' Shows a paged, sortable and filterable list of label settings per location, checking permissions
''' on every request before anything else. Page_Load fills the search dropdown and restores the
''' paging choice on first load, then binds. Sort clicks go to the refreshGrid overload that takes a
''' column, which saves the resulting field and direction in ViewState. Paging, filtering and the
''' paging checkbox go to the parameterless refreshGrid, which reuses that saved sort. Both
''' overloads query through ConfiguracionUbicacionEtiq_Class and check its Err flag before binding
''' DGDatos.
''' </summary>
Public Class ConfiguracionUbicacionEtiq
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'WebForm Override
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This call is required by the ASP.NET Web Form Designer.
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Binds in the last column sort (bodega, uso, tipo ascending until one is chosen) and resets
    ''' lblSort until a column sort is chosen, so paging, filtering or toggling paging keeps any column sort the user chose.
    ''' </summary>
    Private Sub refreshGrid()
        Dim obj As New ConfiguracionUbicacionEtiq_Class

        obj.CampoOrdena = "CUE.IDBodega, CUE.IDUsoUbicacion, CUE.IDTipoUbicacion" 'Campo Default para ordenar
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = obj.CampoOrdena

        obj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            obj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            obj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim ds As DataSet

        ' Trim turns whitespace-only input into an empty string, and comparing a string to Nothing
        ' in VB matches the empty string, so blank or space-only text lists every row.
        If (Trim(txtBusqueda.Text) = Nothing) Then 'Si no hay ningun criterio de busqueda
            ds = obj.Selecciona
        Else
            ' ComboSeleccion maps the dropdown's position to the search field, so it relies on
            ' ddlBusqueda keeping the order ComboBusqueda filled it in.
            obj.CampoBusca = obj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            obj.ValorBusca = Trim(txtBusqueda.Text)
            ds = obj.SeleccionaBusca 'Si hay criterio de busqueda
        End If

        ' On a query error the grid is not rebound and keeps whatever it showed before.
        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                chkPaginacion.Enabled = True 'Siempre enciende el Link de Paginacion
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)

            Catch ex As Exception
                'Puede ser que la ultima pagina en base a un cambio de paginacion, quede con un valor mayor al limite
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)

            Finally
                ' Paging preferences are saved only when rows were bound; an empty result clears
                ' the source and rebinds so no stale rows remain.
                If (DGDatos.Items.Count > 0) Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        obj = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim obj As New ConfiguracionUbicacionEtiq_Class
        Dim ds As DataSet
        ' Known sort expressions get the table prefix before being sent to the query; any other
        ' expression is passed through unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                obj.CampoOrdena = "CUE.IDBodega"
            Case "IDUsoUbicacion"
                obj.CampoOrdena = "CUE.IDUsoUbicacion"
            Case "IDTipoUbicacion"
                obj.CampoOrdena = "CUE.IDTipoUbicacion"
            Case "IDEtiqueta"
                obj.CampoOrdena = "CUE.IDEtiqueta"
            Case Else
                obj.CampoOrdena = _CampoOrdena
        End Select

        ' The raw expression is compared, not the mapped one. For example, clicking IDBodega first
        ' gives ASC with lblSort "IDBodega", a second click gives DESC and clears lblSort, and a
        ' third gives ASC again.
        If _CampoOrdena = lblSort.Text Then 'Si la columna por la que se desea ordernar es la misma, cambia la direccion
            lblSort.Text = Nothing
            obj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            obj.TipoOrdena = "ASC"
        End If
        ' Saving the mapped field and direction here lets later paging, filtering or checkbox
        ' postbacks rebuild the same order without knowing which column was clicked.
        ViewState("CampoOrdena") = obj.CampoOrdena
        ViewState("TipoOrdena") = obj.TipoOrdena

        If (Trim(txtBusqueda.Text) = Nothing) Then 'Si no hay ningun criterio de busqueda
            ds = obj.Selecciona
        Else
            obj.CampoBusca = obj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            obj.ValorBusca = Trim(txtBusqueda.Text)
            ds = obj.SeleccionaBusca 'Si hay criterio de busqueda
        End If

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                chkPaginacion.Enabled = True 'Siempre enciende el Link de Paginacion
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)

            Catch ex As Exception
                'Puede ser que la ultima pagina en base a un cambio de paginacion, quede con un valor mayor al limite
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)

            Finally
                If (DGDatos.Items.Count > 0) Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        obj = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        ' IniciaPaginacion sets chkPaginacion from the saved preference for this user and page,
        ' and AllowPaging is then made to follow it.
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True 'Default 
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim obj As New ConfiguracionUbicacionEtiq_Class

        ' The dropdown is filled before IniciaBusqueda runs, so that call receives it with its
        ' items in place.
        obj.ComboBusqueda(ddlBusqueda)

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        obj = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class

        ' On postbacks EliminaCookie runs before the permission check.
        If Page.IsPostBack Then
            seguridad.EliminaCookie(Page)
        End If

        ' Failing the base check redirects away, so none of the load logic below runs for that
        ' request.
        If Not (seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 216)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The extra final argument decides only whether the add button is shown, separate from
            ' access to the page.
            cmdAlta.Visible = seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 216, 2)
        End If
        seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Setup and the first bind run once. lblUsuario then carries the user name as the key for
        ' the saved search and paging calls on later postbacks.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The grid's sort expression goes straight to the toggle logic in the overload that takes
        ' a column.
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True; otherwise the current rows
        ' stay shown.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The index must be set before refreshGrid, because DataBind renders whatever page is
        ' current.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (Trim(txtBusqueda.Text) = Nothing) Then
            DGDatos.AllowPaging = True 'Default 
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging is set before refreshGrid so the rebind and the saved paging preference both
        ' follow the new checkbox state.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True 'Default 
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so this count is the number of rows on
                ' the current page, not the total when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

End Class
