' Lists origin records in a sortable, searchable DataGrid that can be paged, and checks
' permissions on every request. Page_Load validates access first. On the first request it restores
' the user's saved search and paging choice, then binds the grid. Later postbacks rebind through
' the event handlers. Both refreshGrid overloads query through Origen_Class, either a plain select
' or a search on the dropdown's field with the trimmed text, then bind the grid and save the
' paging choice. Sort state lives in ViewState (field and direction) and in lblSort, and the
' parameterless overload reapplies it.
Imports System.Data
Imports System.Web.UI.WebControls

Public Class Origen
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the signed-in user's name, set on first load. Together with the page path it keys the
    ''' stored search and paging settings, and the label keeps it across postbacks.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the unprefixed name of the column last sorted ascending. It is emptied after a
    ''' descending sort, so the next click on that column sorts ascending again.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub


    Private Sub refreshGrid()
        Dim _Origen As New Origen_Class
        Dim _Datos As DataSet

        ' This overload keeps the last column sort (IDOrigen ascending until one is chosen) and
        ' stores IDOrigen in lblSort while no column sort was chosen, so a later click on IDOrigen sorts descending.
        _Origen.CampoOrdena = "IDOrigen"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Origen.CampoOrdena
        _Origen.TipoOrdena = "ASC"
        ' A stored sort overrides the default; the sorting overload always writes both keys
        ' together.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Origen.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Origen.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' In VB string comparison an empty string equals Nothing, so blank or all-space text
        ' selects every record.
        If Trim(txtBusqueda.Text) = Nothing Then
            _Datos = _Origen.Selecciona()
        Else
            ' The search field is looked up by the dropdown's position, not by its value.
            _Origen.CampoBusca = _Origen.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _Origen.ValorBusca = Trim(txtBusqueda.Text)
            _Datos = _Origen.SeleccionaBusca()
        End If
        If _Origen.Err Then
            DisplayError(Me, _Origen.ErrorStr)
        Else
            DGDatos.DataSource = _Datos
            ' Binding can fail when the kept CurrentPageIndex lies past the last page, for example
            ' page 4 kept after a search leaves only two pages. The catch then rebinds from page
            ' 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows are shown. An empty result rebinds
                ' with no source, so the grid renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        _Origen = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Origen As New Origen_Class
        Dim _Datos As DataSet

        ' Four grid column names get the O alias prefix; any other sort expression passes through
        ' unchanged.
        Select Case _CampoOrdena
            Case "Nombre"
                _Origen.CampoOrdena = "O.Nombre"
            Case "IDTipoOrigen"
                _Origen.CampoOrdena = "O.IDTipoOrigen"
            Case "IDPrioridad"
                _Origen.CampoOrdena = "O.IDPrioridad"
            Case "IDZona"
                _Origen.CampoOrdena = "O.IDZona"
            Case Else
                _Origen.CampoOrdena = _CampoOrdena
        End Select
        ' Clicking Nombre gives ASC and sets lblSort to Nombre. A second click gives DESC and
        ' clears lblSort. A third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Origen.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Origen.TipoOrdena = "ASC"
        End If
        ' The prefixed field is stored, so the parameterless refreshGrid reapplies, for example,
        ' O.Nombre after paging, filtering or toggling paging.
        ViewState("CampoOrdena") = _Origen.CampoOrdena
        ViewState("TipoOrdena") = _Origen.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            _Datos = _Origen.Selecciona()
        Else
            _Origen.CampoBusca = _Origen.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _Origen.ValorBusca = Trim(txtBusqueda.Text)
            _Datos = _Origen.SeleccionaBusca()
        End If
        If _Origen.Err Then
            DisplayError(Me, _Origen.ErrorStr)
        Else
            DGDatos.DataSource = _Datos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        _Origen = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        ' Grid paging follows the checkbox state that IniciaPaginacion restored.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else 'El checkBox de paginación está encendido
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim _Origen As New Origen_Class
        _Origen.ComboBusqueda(ddlBusqueda)
        ' If filling the combo fails, the saved search and paging choice are not restored.
        If _Origen.Err Then
            DisplayError(Me, _Origen.ErrorStr)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        _Origen = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' On each postback the cookie is removed before access is validated.
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If
        ' A missing session role converts to 0 through CInt(Nothing). A failed check redirects.
        ' Otherwise cmdAlta is shown only when the same check with the extra last argument also
        ' passes.
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 43) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 43, 2)
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before any event handler on every request, postbacks included.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression())
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when saving the search reports success; otherwise the current
        ' rendering stays.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid() reapplies the last column sort, so a column sort chosen earlier
        ' carries over to the new page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Paging is turned on when the search text is blank and off while a search is typed.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked() = False Then
            DGDatos.AllowPaging = False
        Else 'El checkBox está encendido
            DGDatos.AllowPaging = True
        End If
        ' The refresh also saves the new paging choice, but only when rows come back.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Data rows are bound before the footer, so this shows how many rows the grid
                ' holds, which is the current page's count when paging is on.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
