' Code-behind for a page that shows a DataGrid of records filtered by the session's company.
' Page_Load checks permissions on every request and, on the first request only, prepares the
' search controls, paging and the grid. Both refreshGrid overloads fetch rows through
' CriterioEmpaque_Class, using a full select or a search when the search box has text. The sort
' state is shared between them through lblSort.Text and ViewState("SortDesc"). Grid events such as
' sorting, paging, filtering and the paging checkbox all end in a refresh.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Public Class CriterioEmpaque
    Inherits System.Web.UI.Page


#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The Web Form Designer requires this method call
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()

        ' A column sort chosen by the user is applied again in the same direction.
        Dim campoDesc As String = CStr(ViewState("SortDesc"))
        ' A saved descending column is copied into lblSort first so that the overload sees it as
        ' the same column clicked again and keeps it DESC.
        If campoDesc <> vbNullString Then
            lblSort.Text = campoDesc
            refreshGrid(campoDesc)
            Exit Sub
        ElseIf lblSort.Text <> vbNullString AndAlso lblSort.Text <> "CE.IDTipoEmpaque, CE.IDCompania, CE.IDProducto" Then
            Dim campoAsc As String = lblSort.Text
            lblSort.Text = vbNullString
            refreshGrid(campoAsc)
            Exit Sub
        End If

        Dim bllModulo As New CriterioEmpaque_Class
        Dim res As DataSet

        ' This is the default order. Storing it in lblSort lets the ElseIf above tell it apart
        ' from a user-chosen column.
        bllModulo.CampoOrdena = "CE.IDTipoEmpaque, CE.IDCompania, CE.IDProducto"
        lblSort.Text = bllModulo.CampoOrdena
        bllModulo.TipoOrdena = "ASC"
        bllModulo.IDCompania = CLng(Session("Cia"))

        ' An empty or blank search box selects every row. Otherwise, the dropdown index picks the
        ' field and the trimmed text is the value.
        If Trim(txtBusqueda.Text) = vbNullString Then
            res = bllModulo.Selecciona()
        Else
            bllModulo.CampoBusca = bllModulo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            bllModulo.ValorBusca = Trim(txtBusqueda.Text)
            res = bllModulo.SeleccionaBusca()
        End If

        If bllModulo.Err Then
            Common_Class.DisplayError(Me, bllModulo.ErrorStr, False)
        Else
            DGDatos.DataSource = res
            ' If the first bind throws, such as when the page index is beyond the rows now
            ' returned, the grid goes back to page 0 and binds again.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' This runs whether or not binding succeeded. It saves the paging choice only when
                ' rows are shown, and otherwise clears the grid.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        bllModulo = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by one column and toggles its direction on each click of the same column.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim bllModulo As New CriterioEmpaque_Class
        Dim res As DataSet

        ' Plain grid column names get the "CE." prefix. Any other value, including the default
        ' multi-column list, is used unchanged.
        Select Case _CampoOrdena
            Case "IDTipoEmpaque"
                bllModulo.CampoOrdena = "CE.IDTipoEmpaque"
            Case "IDCompania"
                bllModulo.CampoOrdena = "CE.IDCompania"
            Case "IDProducto"
                bllModulo.CampoOrdena = "CE.IDProducto"
            Case Else
                bllModulo.CampoOrdena = _CampoOrdena
        End Select

        ' The comparison uses the raw name, not the prefixed one. For example, clicking IDProducto
        ' gives ASC and lblSort becomes "IDProducto". A second click gives DESC, clears lblSort
        ' and saves it in ViewState. A third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            ViewState("SortDesc") = _CampoOrdena
            bllModulo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ViewState("SortDesc") = Nothing
            bllModulo.TipoOrdena = "ASC"
        End If
        bllModulo.IDCompania = CLng(Session("Cia"))

        If Trim(txtBusqueda.Text) = vbNullString Then
            res = bllModulo.Selecciona()
        Else
            bllModulo.CampoBusca = bllModulo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            bllModulo.ValorBusca = Trim(txtBusqueda.Text)
            res = bllModulo.SeleccionaBusca()
        End If

        If bllModulo.Err Then
            Common_Class.DisplayError(Me, bllModulo.ErrorStr, False)
        Else
            DGDatos.DataSource = res
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        bllModulo = Nothing
    End Sub

    ''' <summary>
    ''' Restores the paging checkbox state for this user and page, then makes the grid's AllowPaging
    ''' match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the search dropdown first and restores the saved search and paging only if that
    ''' succeeds.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim cFil As New CriterioEmpaque_Class
        cFil.ComboBusqueda(ddlBusqueda)
        If cFil.Err Then
            Common_Class.DisplayError(Me, cFil.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), _
                                                ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        cFil = Nothing
    End Sub

    ''' <summary>
    ''' On postbacks a cookie is removed before validating. If the first check fails the user is
    ''' redirected. Otherwise a second check with the extra argument decides whether cmdAlta is
    ''' visible.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim bllSeguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then
            bllSeguridad.EliminaCookie(Me.Page)
        End If
        If bllSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Common_Class.Aplicacion.OPER, Seguridad_Class.TipoObjeto.Puntero, 197) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = bllSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Common_Class.Aplicacion.OPER, Seguridad_Class.TipoObjeto.Puntero, 197, 2)
        End If
        bllSeguridad = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' lblUsuario must be set before IniciaCamposGrid and refreshGrid, because they pass it as
        ' the user key for saved search and paging settings.
        If Me.Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when saving the search returns True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), _
                                                ddlBusqueda.SelectedValue, txtBusqueda.Text) Then refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The parameterless refresh keeps the current sort, so changing pages does not reset the
        ' order.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' While search text is present, paging is turned off so that all matches show on one page.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' The refresh rebinds the grid with the new paging setting and then saves the checkbox state.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub


    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count is the number of rows on
                ' the current page, not the total.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
