''' <summary>
''' Lists the rows of ConfiguracionEquipo_Class in DGDatos with a field search, header sort and
''' optional paging; it sets no company on the data object. Page_Load validates permission on each
''' request. On the first request it also restores the saved search and paging state and binds. The
''' sort, filter, page and paging-checkbox handlers each call a refreshGrid overload, which sets a
''' new data object's order and passes it to Grid for query and bind. Sort column and direction
''' persist in ViewState between postbacks.
''' </summary>
Public Class ConfiguracionEquipo
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Seccion de Grid"
    'Sección de grid
    Private Sub Grid(ByVal _ConfiguracionEquipo As ConfiguracionEquipo_Class)

        Dim odtsDatos As DataSet

        ' Trimmed text equal to Nothing, which VB treats as the empty string, means no filter and
        ' a call to Selecciona. Any other text is searched in the field that ComboSeleccion
        ' returns for the dropdown's position.
        If Trim(txtBusqueda.Text) = Nothing Then
            odtsDatos = _ConfiguracionEquipo.Selecciona
        Else
            _ConfiguracionEquipo.CampoBusca = _ConfiguracionEquipo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _ConfiguracionEquipo.ValorBusca = Trim(txtBusqueda.Text)
            odtsDatos = _ConfiguracionEquipo.SeleccionaBusca
        End If

        ' On a data error the message is shown and the sub exits before DataSource is set, so the
        ' grid keeps its previous contents.
        If _ConfiguracionEquipo.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionEquipo.ErrorStr, False)
            Exit Sub
        End If

        DGDatos.DataSource = odtsDatos

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch
            ' A bind with a page index past the end throws, for example index 3 after a search
            ' that leaves a single page. The bare Catch restarts at page 0 and binds again.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' With rows on the bound page the paging choice is written, passing Nothing as the
            ' extra argument; otherwise the grid is bound empty.
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
    End Sub

    Private Sub refreshGrid()

        Dim _ConfiguracionEquipo As New ConfiguracionEquipo_Class
        _ConfiguracionEquipo.CampoOrdena = "CE.IDEquipo,CE.IDConfiguracionEquipo"
        ' The default is CE.IDEquipo then CE.IDConfiguracionEquipo ascending, written to lblSort
        ' only while ViewState holds no header sort.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _ConfiguracionEquipo.CampoOrdena
        _ConfiguracionEquipo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _ConfiguracionEquipo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _ConfiguracionEquipo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Only the order fields are set before Grid; no company value is passed.
        Grid(_ConfiguracionEquipo)
        _ConfiguracionEquipo = Nothing

    End Sub

    ''' <summary>
    ''' IDEquipo and IDConfiguracionEquipo map to CE columns, and any other expression passes
    ''' through. Direction toggles on lblSort: the first click on a column gives ASC, the second
    ''' gives DESC and empties lblSort, and the third gives ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _ConfiguracionEquipo As New ConfiguracionEquipo_Class

        Select Case _CampoOrdena
            Case "IDEquipo" : _ConfiguracionEquipo.CampoOrdena = "CE.IDEquipo"
            Case "IDConfiguracionEquipo" : _ConfiguracionEquipo.CampoOrdena = "CE.IDConfiguracionEquipo"
            Case Else : _ConfiguracionEquipo.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _ConfiguracionEquipo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _ConfiguracionEquipo.TipoOrdena = "ASC"
        End If
        ' Stored so that page changes, filters and the paging checkbox, which call the overload
        ' without arguments, keep this order.
        ViewState("CampoOrdena") = _ConfiguracionEquipo.CampoOrdena
        ViewState("TipoOrdena") = _ConfiguracionEquipo.TipoOrdena

        Grid(_ConfiguracionEquipo)

        _ConfiguracionEquipo = Nothing

    End Sub

    Private Sub InicializaPaginacion()
        ' IniciaPaginacion receives the user, page path, checkbox and Nothing; AllowPaging then
        ' mirrors the checkbox.
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

#End Region

#Region " Inicia Grid y Permisos "

    Private Sub IniciaCamposGrid()

        Dim _ConfiguracionEquipo As New ConfiguracionEquipo_Class

        _ConfiguracionEquipo.ComboBusqueda(ddlBusqueda)
        ' Search and paging state are restored only if the dropdown filled without error.
        If _ConfiguracionEquipo.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionEquipo.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        _ConfiguracionEquipo = Nothing

    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' The 1, 5, 208 check runs on every request and redirects on failure, which ends the
        ' response. The same check with 2 sets cmdAlta's visibility.
        If Page.IsPostBack = True Then _Seguridad.EliminaCookie(Page)
        If _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 208) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 208, 2)
        End If

        _Seguridad = Nothing
    End Sub

#End Region

#Region " Page Load "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Page.IsPostBack = False Then
            ' Set before IniciaCamposGrid, whose helpers read the user name from this label.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub
#End Region

#Region " Actualiza Grid Ordenado "
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
#End Region

#Region " Aplica Filtro de busqueda "

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Refreshes only when EscribeBusqueda returns True, without resetting CurrentPageIndex.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If
    End Sub

#End Region

#Region " Navigacion en DataGrid "

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' CurrentPageIndex is set first because Grid binds with its current value.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
#End Region

#Region " Paginacion "

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging changes before the refresh so the bind applies it.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

#End Region

#Region "Diseño de celdas"

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' Counts the rows on the bound page, since DGDatos.Items holds only that page when the
            ' footer binds.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

#End Region

End Class
