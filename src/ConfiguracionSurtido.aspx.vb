' Code-behind for a page that lists assortment configuration records in a DataGrid, with optional
' search filtering, column sorting and switchable paging. Every request first passes a permission
' check. On first load the page restores the saved search and paging choices and binds the grid
' with a default sort. Sort, page, filter and paging-checkbox events each rebuild a fresh
' ConfiguracionSurtido_Class and pass it to Grid. The sort direction is carried between postbacks
' in lblSort's text and in ViewState("CampoOrdena").
Imports System.Web.UI.WebControls

Public Class ConfiguracionSurtido
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Its text holds the last ascending sort field, or nothing after a descending sort, so sorting
    ''' and paging can tell which direction to use next.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the signed-in user name, which is passed with the page path to the search and paging
    ''' helpers.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Chooses an unfiltered or filtered query, shows the object's error and stops if it failed,
    ''' and otherwise binds DGDatos.
    ''' </summary>
    Private Sub Grid(ByVal _ConfiguracionSurtido as ConfiguracionSurtido_Class)
        Dim dataTable As DataSet

        ' Comparing with Nothing treats it as an empty string, so a blank or whitespace-only
        ' search box loads every record.
        If Trim(txtBusqueda.Text) = Nothing Then
            dataTable = _ConfiguracionSurtido.Selecciona()
        Else
            _ConfiguracionSurtido.CampoBusca = ddlBusqueda.SelectedValue
            _ConfiguracionSurtido.ValorBusca = Trim(txtBusqueda.Text)
            dataTable = _ConfiguracionSurtido.SeleccionaBusca()
        End If

        if _ConfiguracionSurtido.Err then
            DisplayError(Me, _ConfiguracionSurtido.ErrorStr, False)
            exit sub
        end if

        DGDatos.DataSource = dataTable
        Try
            ' Binding can fail when CurrentPageIndex is beyond the pages of a smaller result, such
            ' as after a narrower filter; the catch goes back to the first page and binds again.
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
            ' Runs even if the retry also throws. Paging choices are saved only when rows are
            ' shown; an empty result is bound as an empty grid.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
    End sub

    ''' <summary>
    ''' Default view: sorts ascending by warehouse, company and exit type for the session's company.
    ''' Putting that list in lblSort means the first header click on any single column sorts
    ''' ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _ConfiguracionSurtido as New ConfiguracionSurtido_Class()

        _ConfiguracionSurtido.CampoOrdena = "CS.IDBodega, CS.IDCompania, CS.IDTipoSalida"
        lblSort.Text=_ConfiguracionSurtido.campoOrdena
        _ConfiguracionSurtido.TipoOrdena = "ASC"
        _ConfiguracionSurtido.IDCompania = Session("Cia")
        Grid(_ConfiguracionSurtido)
        _ConfiguracionSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a header's sort expression, switching direction when the same column is clicked
    ''' twice in a row.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena as string)
        Dim _ConfiguracionSurtido as New ConfiguracionSurtido_Class()

        Select Case _CampoOrdena
            Case "IDBodega"
                _ConfiguracionSurtido.CampoOrdena = "CS.IDBodega"
            Case "IDCompania"
                _ConfiguracionSurtido.CampoOrdena = "CS.IDCompania"
            Case "IDTipoSalida"
                _ConfiguracionSurtido.CampoOrdena = "CS.IDTipoSalida"
            Case "IDEstadoCalidad"
                _ConfiguracionSurtido.CampoOrdena = "CS.IDEstadoCalidad"
            ' Unmapped expressions are passed on unchanged as the sort field.
            Case Else
                _ConfiguracionSurtido.CampoOrdena = _CampoOrdena
        End Select

        ' Example: the first click on IDBodega sorts ASC and stores IDBodega; a second click sorts
        ' DESC and clears the label; a third sorts ASC again.
        if _campoOrdena = lblSort.Text then
            lblSort.Text = Nothing
            _ConfiguracionSurtido.TipoOrdena = "DESC"
        else
            lblSort.Text = _CampoOrdena
            _ConfiguracionSurtido.TipoOrdena = "ASC"
        end if
        ' Remembers the column so page changes can keep the same sort.
        ViewState("CampoOrdena") = _CampoOrdena

        _ConfiguracionSurtido.IDCompania = Session("Cia")
        Grid(_ConfiguracionSurtido)
        _ConfiguracionSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Applies the restored paging choice from the checkbox to the grid.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim _ConfiguracionSurtido As New ConfiguracionSurtido_Class()

        _ConfiguracionSurtido.ComboBusqueda(ddlBusqueda)

        ' If the search list could not be filled, saved search and paging settings are not
        ' restored.
        If _ConfiguracionSurtido.Err Then
            DisplayError(Me, _ConfiguracionSurtido.ErrorStr, False)
        Else
            'Inicia Choose del Filtro
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        _ConfiguracionSurtido = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _seg As New Seguridad_Class()

        ' On postbacks a cookie is removed before permissions are checked again.
        If Me.Page.IsPostBack Then
            _seg.EliminaCookie(Me.Page)
        End If

        ' Users who fail the check are sent to an access-denied page. Otherwise the extra argument
        ' 2 decides whether cmdAlta is shown.
        If Not _seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 55) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = _seg.Valida(User.Identity.Name, Session("Rol"), 1, _
                                            5, 55, 2)
        End If

        _seg = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. lblUsuario must be filled before IniciaCamposGrid,
    ''' because the helpers it calls receive that text.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Put user code to initialize the page here
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            'Se inicializa el Request de ingreso.
            IniciaCamposGrid()

            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid is refreshed only when the helper accepts the search. Refreshing goes back to the
    ''' default sort.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Sets the new page, then calls refreshGrid so that its direction toggle gives back the
    ''' current direction.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Dim campo As String = CStr(ViewState("CampoOrdena"))
        ' The last sort was ascending. Clearing the label makes refreshGrid see a new column and
        ' sort ascending again.
        If campo <> Nothing AndAlso lblSort.Text = campo Then
            lblSort.Text = Nothing
            refreshGrid(campo)
        ElseIf campo <> Nothing AndAlso lblSort.Text = Nothing Then
            lblSort.Text = campo
            refreshGrid(campo)
        Else
            refreshGrid()
        End If
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' Changing paging also resets the sort to the default.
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
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so this counts only the rows on the
                ' current page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
End Class
