' Code-behind for a Web Forms page that lists destination ranges for the session's company in the
' DGDatos grid, with permission checks, a saved search filter, column sorting and optional paging.
' Page_Load checks permissions on every request. On first load only, it stores the user name,
' fills the search list, restores the saved search and paging choice, then binds the grid. Both
' refreshGrid overloads query RangoDestino_Class and bind the grid in the same way. The sort
' overload records field and direction in ViewState, which the parameterless overload reuses for
' filter, checkbox and page-change events.
Option Strict Off
Option Explicit On

Public Class RangoDestino
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Rebinds using the sort saved in ViewState, or the default four-column ascending order when
    ''' no column has been clicked yet. The search box decides between the plain query and the
    ''' filtered one.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Login As New RangoDestino_Class

        'Llenamos las propiedades del Objeto _Login
        _Login.CampoOrdena = "RD.IDBodega, RD.IDCompania, RD.IDDestino, RD.IDEstadoCalidad"
        ' lblSort gets the default column list only before any column click. No single sort
        ' expression equals this list, so the first click on any column sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Login.CampoOrdena
        _Login.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Login.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Login.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Limits the query to the company in Session("Cia"). A missing session value converts to
        ' 0.
        _Login.IDCompania = CLng(Session("Cia"))
        'Ejecutamos el método Selecciona del Objeto _Login
        Dim _DS As DataSet
        ' Whitespace-only text trims to an empty string, which compares equal to Nothing, so it
        ' runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            _DS = _Login.Selecciona()
        Else
            ' The search column is chosen by the dropdown's position, so ddlBusqueda must already
            ' have been filled by IniciaCamposGrid.
            _Login.CampoBusca = _Login.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _Login.ValorBusca = Trim(txtBusqueda.Text)
            _DS = _Login.SeleccionaBusca()
        End If

        If _Login.Err Then
            DisplayError(Me, _Login.ErrorStr, False)
        Else
            DGDatos.DataSource = _DS
            ' If binding throws, for example because the current page index no longer exists after
            ' the result shrank, the grid goes back to page 0 and binds again.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima2, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima2, DGDatos)
                End Try
            Finally
                ' Finally runs even when the retry binding throws. The paging choice is written
                ' only when rows are shown; otherwise the grid is cleared so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        _Login = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click by mapping the sort expression to its RD-qualified column.
    ''' Expressions not listed are used as given.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Login As New RangoDestino_Class
        'Llenamos las propiedades del Objeto _Login
        Select Case _CampoOrdena
            Case "IDBodega" : _Login.CampoOrdena = "RD.IDBodega"
            Case "IDCompania" : _Login.CampoOrdena = "RD.IDCompania"
            Case "IDDestino" : _Login.CampoOrdena = "RD.IDDestino"
            Case "IDEstadoCalidad" : _Login.CampoOrdena = "RD.IDEstadoCalidad"
            Case "IDNave" : _Login.CampoOrdena = "RD.IDNave"
            Case "IDArea" : _Login.CampoOrdena = "RD.IDArea"
            Case "IDSector" : _Login.CampoOrdena = "RD.IDSector"
            Case "IDPasillo" : _Login.CampoOrdena = "RD.IDPasillo"
            Case Else : _Login.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the raw expression of the last ascending sort, so clicks on one column
        ' toggle its direction. For example, clicking IDDestino sets ASC and lblSort to IDDestino.
        ' Clicking it again gives DESC and clears lblSort, so a third click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Login.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Login.TipoOrdena = "ASC"
        End If
        ' Stores the mapped field and direction so later parameterless refreshes keep this order.
        ViewState("CampoOrdena") = _Login.CampoOrdena
        ViewState("TipoOrdena") = _Login.TipoOrdena
        _Login.IDCompania = CLng(Session("Cia"))
        'Ejecutamos el método Selecciona del Objeto _Login
        Dim _DS As DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            _DS = _Login.Selecciona()
        Else
            _Login.CampoBusca = _Login.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _Login.ValorBusca = Trim(txtBusqueda.Text)
            _DS = _Login.SeleccionaBusca()
        End If

        If _Login.Err Then
            DisplayError(Me, _Login.ErrorStr, False)
        Else
            DGDatos.DataSource = _DS
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima2, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima2, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        _Login = Nothing
    End Sub

    ''' <summary>
    ''' Passes the user name, page path and checkbox to IniciaPaginacion, then makes grid paging
    ''' follow the checkbox state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the search dropdown. Restoring the search and paging settings is skipped when the
    ''' dropdown query reports an error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _Login As New RangoDestino_Class

        _Login.ComboBusqueda(ddlBusqueda)
        If _Login.Err Then
            DisplayError(Me, _Login.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        _Login = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. The page is shown only when Valida approves the user's name and role
    ''' for these arguments. The second call, with the extra argument 2, decides whether cmdAlta is
    ''' visible.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Login As New Seguridad_Class
        Dim _Habilitado As Boolean

        If Me.Page.IsPostBack Then
            _Login.EliminaCookie(Me.Page)
        End If

        'Verifica permiso de página
        _Habilitado = _Login.Valida(User.Identity.Name, Session("Rol"), 1, 5, 97)
        If Not _Habilitado Then
            ' Response.Redirect ends the response, so nothing after it runs on this request.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = _Login.Valida(User.Identity.Name, Session("Rol"), 1, 5, 97, 2)
        End If
        _Login = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' lblUsuario keeps the user name across postbacks. IniciaCamposGrid must run before
        ' refreshGrid, because the query reads the dropdown, search box and paging state that it
        ' sets up.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid() without arguments rebinds in the last column sort, so a column sort chosen
        ' earlier is kept when the page changes.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is turned off while the search box has text and turned back on when it is empty.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Paging follows the checkbox. The refresh then saves the choice when rows are shown.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after the data rows, so Items.Count holds the rows on the
            ' current page, not the whole result when paging is on.
            Case ListItemType.Footer
                e.Item.Cells.Item(0).Text = "Registros:"
                e.Item.Cells.Item(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
