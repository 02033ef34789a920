' Lists records returned by CreaKardexSalida_Class for the session's company in a sortable
' DataGrid that can be paged and filtered on one field. Page_Load checks permissions on every
' request. On the first request only, it restores the user's saved search and paging choices and
' then loads the grid. Sorting, paging, filtering and the paging checkbox all post back and
' rebuild the grid through one of the two refreshGrid overloads. The chosen sort column and
' direction live in ViewState so later refreshes reuse them, while lblSort holds the last clicked
' header to detect a repeat click.
Imports System.Web.UI.WebControls

Public Class CreaKardexSalida
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the grid after paging, filtering, a paging checkbox change and the first load,
    ''' reusing whatever sort the column overload last stored in ViewState.
    ''' </summary>
    Private Sub refreshGrid()

        Dim o_busueda As CreaKardexSalida_Class
        Dim ds As DataSet

        o_busueda = New CreaKardexSalida_Class

        ' This overload keeps the last column sort (the full default key ascending until one is
        ' chosen), so paging or filtering keeps it. lblSort is set to the whole list until a column sort is chosen, so the next
        ' header click never counts as a repeat.
        o_busueda.CampoOrdena = "CKS.IDBodega, CKS.IDCompania, CKS.IDTipoSalida, CKS.IDTipoTransaccion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = o_busueda.CampoOrdena
        o_busueda.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            o_busueda.CampoOrdena = CStr(ViewState("CampoOrdena"))
            o_busueda.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' The company filter comes from Session("Cia") on every query, not from any control on the
        ' page.
        o_busueda.IDCompania = CLng(Session("Cia"))

        ' VB compares Nothing as an empty string, so empty or all-blank search text takes the
        ' unfiltered query. Otherwise ComboSeleccion turns the dropdown's position, not its value,
        ' into the search field.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = o_busueda.Selecciona()
        Else
            o_busueda.CampoBusca = o_busueda.ComboSeleccion(ddlBusqueda.SelectedIndex)
            o_busueda.ValorBusca = Trim(txtBusqueda.Text)
            ds = o_busueda.SeleccionaBusca()
        End If

        ' On a query error the grid is not rebound and only the error is displayed.
        If o_busueda.Err Then
            Common_Class.DisplayError(Me, o_busueda.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' The first bind can throw when CurrentPageIndex is past the new result's page count,
            ' e.g. page 3 is selected and a filter leaves one page. The catch restarts at page 0
            ' and binds again. Any other exception also reaches this retry.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Finally runs after either path. With rows on the page, the paging choice is
                ' saved for this user and page path. With none, the grid is bound to Nothing so no
                ' stale rows remain.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        o_busueda = Nothing

    End Sub
    ''' <summary>
    ''' Handles a header click: maps the grid's sort expression to a CKS-qualified column, toggles
    ''' the direction, and saves both in ViewState for later refreshes.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim o_busueda As CreaKardexSalida_Class

        Dim ds As DataSet

        o_busueda = New CreaKardexSalida_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                o_busueda.CampoOrdena = "CKS.IDBodega"
            Case "IDCompania"
                o_busueda.CampoOrdena = "CKS.IDCompania"
            Case "IDTipoSalida"
                o_busueda.CampoOrdena = "CKS.IDTipoSalida"
            Case "IDTipoTransaccion"
                o_busueda.CampoOrdena = "CKS.IDTipoTransaccion"
            ' Expressions other than the four listed reach the query unqualified.
            Case Else
                o_busueda.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the raw expression of the last ascending click. Example: clicking IDBodega
        ' after the default gives ASC and sets lblSort to IDBodega. A second click gives DESC and
        ' clears lblSort, and a third click is ASC again. Clicking a different header always
        ' starts at ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            o_busueda.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            o_busueda.TipoOrdena = "ASC"
        End If
        ' ViewState stores the qualified column (e.g. CKS.IDBodega), not the raw expression, so
        ' the parameterless refreshGrid can pass it straight to the query.
        ViewState("CampoOrdena") = o_busueda.CampoOrdena
        ViewState("TipoOrdena") = o_busueda.TipoOrdena
        o_busueda.IDCompania = CLng(Session("Cia"))
        ' From here on the steps match the parameterless overload, so a change to search, error or
        ' bind handling belongs in both.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = o_busueda.Selecciona()
        Else
            o_busueda.CampoBusca = o_busueda.ComboSeleccion(ddlBusqueda.SelectedIndex)
            o_busueda.ValorBusca = Trim(txtBusqueda.Text)
            ds = o_busueda.SeleccionaBusca()
        End If

        If o_busueda.Err Then
            Common_Class.DisplayError(Me, o_busueda.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        o_busueda = Nothing

    End Sub
    Private Sub InicializaPaginacion()

        ' AllowPaging follows the checkbox only after IniciaPaginacion has been given it, along
        ' with the user name and page path.
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub
    Private Sub IniciaCamposGrid()
        Dim o_busqueda As CreaKardexSalida_Class
        o_busqueda = New CreaKardexSalida_Class
        ' ddlBusqueda is filled before IniciaBusqueda receives it. If filling fails, search and
        ' paging state are not restored and only the error is shown.
        o_busqueda.ComboBusqueda(ddlBusqueda)
        If o_busqueda.Err Then
            Common_Class.DisplayError(Me, o_busqueda.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        o_busqueda = Nothing

    End Sub
    Private Sub ValidaPermisos()
        Dim o_Seguridad As Seguridad_Class
        o_Seguridad = New Seguridad_Class
        ' On postbacks EliminaCookie runs before the check.
        If Me.Page.IsPostBack Then
            o_Seguridad.EliminaCookie(Me.Page)
        End If

        ' Response.Redirect ends the current response, so no later page code runs after a failed
        ' check. Otherwise the same check with the extra argument 2 decides whether cmdAlta is
        ' shown.
        If Not o_Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 193) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = o_Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 193, 2)
        End If

        o_Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Permissions are checked on every request, postbacks included.
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            ' Must precede IniciaCamposGrid, because this text is the key passed to every saved
            ' search and paging call. On postbacks the label keeps the value through view state.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub


    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True. It is given the dropdown's
        ' SelectedValue, while refreshGrid uses SelectedIndex.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding. The sort stored in ViewState is kept.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub


    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Paging is switched to match the checkbox before the rebind. refreshGrid then saves the
        ' new choice when rows remain.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType

            ' The footer is bound after the data rows, so Items.Count is the number of rows on the
            ' current page, not the whole result when paging is on. The grid needs at least two
            ' columns for Cells(1).
            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select
    End Sub
End Class
