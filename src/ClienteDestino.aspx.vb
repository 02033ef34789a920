''' <summary>
''' Lists client destination records in a DataGrid that can be sorted, searched by one field and
''' value, and paged when the user chooses. Page_Load checks permissions on every request. On the
''' first request only, it loads the search dropdown, restores the user's saved search and paging
''' settings, and binds the grid. Header clicks go through the one-argument refreshGrid, which picks
''' the sort direction and saves the field and direction in ViewState. Paging, the filter button and
''' the paging checkbox go through the parameterless refreshGrid, which reads that ViewState back.
''' lblSort remembers the last column clicked, so a second click on the same column sorts it
''' descending.
''' </summary>
Public Class ClienteDestino
    Inherits System.Web.UI.Page

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputSubmit
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

#Region " Procedimientos Locales"
    ''' <summary>
    ''' Reloads the grid in the last column sort (IDClienteDestino ascending until one is chosen).
    ''' Paging, filtering and the paging checkbox all come through here, so any column sort the
    ''' user chose is kept.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Cls As New ClienteDestino_Class
        Dim ds As DataSet

        Cls.CampoOrdena = "IDClienteDestino"
        ' lblSort is seeded only when no sort is stored yet, so the first click on the
        ' IDClienteDestino header already sorts descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Cls.CampoOrdena
        Cls.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Cls.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Cls.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Trim of an empty or all-blank box gives "", and VB treats "" as equal to Nothing, so
        ' whitespace-only input runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = Cls.Selecciona(False)
        Else
            ' The field to search comes from the dropdown's selected index through the class,
            ' while the value is the trimmed text.
            Cls.CampoBusca = Cls.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Cls.ValorBusca = Trim(txtBusqueda.Text)
            ds = Cls.SeleccionaBusca(False)
        End If

        If Cls.Err Then
            DisplayError(Me, Cls.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                ' If binding throws, for example because a smaller filtered result leaves
                ' CurrentPageIndex past the last page, the grid is rebound from the first page.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' The Finally block runs after either path. With rows, it saves the paging choice
                ' for this user and page path. With no rows, it binds an empty source instead.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Cls = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Cls As New ClienteDestino_Class
        Dim ds As DataSet

        ' Four column names are qualified with the D alias before querying, and other sort
        ' expressions pass through unchanged. For example, clicking Nombre queries and stores
        ' "D.Nombre", but lblSort keeps "Nombre" for the next comparison.
        Select Case _CampoOrdena
            Case "Nombre"
                Cls.CampoOrdena = "D.Nombre"
            Case "IDTipoDestino"
                Cls.CampoOrdena = "D.IDTipoDestino"
            Case "IDPrioridad"
                Cls.CampoOrdena = "D.IDPrioridad"
            Case "IDZona"
                Cls.CampoOrdena = "D.IDZona"
            Case Else
                Cls.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column as last time sorts DESC and clears lblSort, so a third click
        ' returns to ASC. Clicking Nombre, then Nombre, then Nombre gives ASC, DESC, ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Cls.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Cls.TipoOrdena = "ASC"
        End If
        ' Stored so that later paging or filtering through the parameterless refreshGrid keeps
        ' this order.
        ViewState("CampoOrdena") = Cls.CampoOrdena
        ViewState("TipoOrdena") = Cls.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = Cls.Selecciona(False)
        Else
            Cls.CampoBusca = Cls.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Cls.ValorBusca = Trim(txtBusqueda.Text)
            ds = Cls.SeleccionaBusca(False)
        End If


        If Cls.Err Then
            DisplayError(Me, Cls.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Cls = Nothing

    End Sub

    Private Sub InicializaPaginacion()
        ' Loads the user's saved paging preference into the checkbox first, because AllowPaging is
        ' then set from the checkbox.
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim Cls As New ClienteDestino_Class

        Cls.ComboBusqueda(ddlBusqueda, False)
        If Cls.Err Then
            DisplayError(Me, Cls.ErrorStr, False)
        Else
            ' Runs only after the dropdown is filled, so the restored search field can select one
            ' of its items.
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        Cls = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Cls As New Seguridad_Class

        If Page.IsPostBack Then
            Cls.EliminaCookie(Page)
        End If

        'Se revisa que el opcodigo recibido tenga los permisos adecuados
        If Not Cls.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45) Then
            ' Users without the base permission leave the page. Others see the add button only if
            ' the Alta state is also allowed.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Cls.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45, Cls.Estados.Alta)
        End If

        Cls = Nothing
    End Sub
#End Region

#Region " Eventos de la Pagina"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' Permission checks run on postbacks too, before any event handler refreshes the grid.
        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

#End Region

#Region " Eventos del DataGrid"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
#End Region

#Region " Eventos de Controles"

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is reloaded only when saving the search settings returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub


    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before the refresh because refreshGrid binds using
        ' CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' With search text present paging is turned off, and with an empty box it is turned on.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' The grid is refreshed after the paging mode changes, so the bind uses the new
        ' AllowPaging value.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub
#End Region

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the item rows, so Items.Count here counts only the
                ' rows on the current page, not every matching record.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
