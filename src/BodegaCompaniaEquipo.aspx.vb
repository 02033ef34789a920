' Code-behind for a page that lists warehouse, company and equipment records in a DataGrid for the
' company stored in Session("Cia"). Page_Load checks permissions on every request. The first load
' also fills the search dropdown, restores saved search and paging settings and binds the grid.
' Sort, filter, page and paging-checkbox events each rebuild the grid through one of the two
' refreshGrid overloads. ViewState holds the chosen sort field and direction, so a later plain
' refresh keeps the last column sort.
Option Strict Off
Option Explicit On

Imports Shared_Class
Imports System.Web.UI.WebControls

Partial Public Class BodegaCompaniaEquipo
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid using the sort stored in ViewState, or the default three-column ascending
    ''' order if none is stored yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oBodegaCompaniaEquipo As New BodegaCompaniaEquipo_Class
        Dim oDSTemp As DataSet

        oBodegaCompaniaEquipo.CampoOrdena = "BC.IDBodega, BC.IDCompania, BC.IDEquipo"
        ' lblSort only takes the default string before any column sort, so the first click on a
        ' column compares against it and sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oBodegaCompaniaEquipo.CampoOrdena
        oBodegaCompaniaEquipo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oBodegaCompaniaEquipo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oBodegaCompaniaEquipo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        oBodegaCompaniaEquipo.IDCompania = CLng(Session("Cia"))
        ' Blank search text loads every row for the company; otherwise the dropdown's selected
        ' index picks the search field passed to SeleccionaBusca.
        If Trim(txtBusqueda.Text) = vbNullString Then
            oDSTemp = oBodegaCompaniaEquipo.Selecciona()
        Else
            oBodegaCompaniaEquipo.CampoBusca = oBodegaCompaniaEquipo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oBodegaCompaniaEquipo.ValorBusca = Trim(txtBusqueda.Text)
            oDSTemp = oBodegaCompaniaEquipo.SeleccionaBusca()
        End If

        ' On a data-layer error the grid is left untouched and only the message is shown.
        If oBodegaCompaniaEquipo.Err Then
            DisplayError(Me, oBodegaCompaniaEquipo.ErrorStr)
        Else
            DGDatos.DataSource = oDSTemp
            Try
                ' DataGrid binding throws when CurrentPageIndex is past the last page, for example
                ' on page 3 after a search that leaves one page, so the catch binds again from
                ' page 0.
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
                ' The finally block runs even if the retry also throws. The paging preference is
                ' saved only when rows are shown; an empty result binds Nothing so the grid is
                ' cleared.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oBodegaCompaniaEquipo = Nothing
    End Sub

    ''' <summary>
    ''' Rebinds the grid sorted by the clicked column and toggles direction. The first click on
    ''' IDEquipo stores "IDEquipo" in lblSort and sorts ASC. A second click matches lblSort, clears
    ''' it and sorts DESC. A third click sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oBodegaCompaniaEquipo As New BodegaCompaniaEquipo_Class
        Dim oDSTemp As DataSet

        ' The known column names get the " BC." prefix; any other sort expression is passed
        ' through unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                oBodegaCompaniaEquipo.CampoOrdena = " BC.IDBodega"
            Case "IDCompania"
                oBodegaCompaniaEquipo.CampoOrdena = " BC.IDCompania"
            Case "IDEquipo"
                oBodegaCompaniaEquipo.CampoOrdena = " BC.IDEquipo"
            Case Else
                oBodegaCompaniaEquipo.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oBodegaCompaniaEquipo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oBodegaCompaniaEquipo.TipoOrdena = "ASC"
        End If
        ' Saving the sort in ViewState lets paging, filtering and checkbox refreshes, which call
        ' refreshGrid(), keep this order.
        ViewState("CampoOrdena") = oBodegaCompaniaEquipo.CampoOrdena
        ViewState("TipoOrdena") = oBodegaCompaniaEquipo.TipoOrdena
        oBodegaCompaniaEquipo.IDCompania = CLng(Session("Cia"))
        If Trim(txtBusqueda.Text) = vbNullString Then
            oDSTemp = oBodegaCompaniaEquipo.Selecciona()
        Else
            oBodegaCompaniaEquipo.CampoBusca = oBodegaCompaniaEquipo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oBodegaCompaniaEquipo.ValorBusca = Trim(txtBusqueda.Text)
            oDSTemp = oBodegaCompaniaEquipo.SeleccionaBusca()
        End If
        If oBodegaCompaniaEquipo.Err Then
            DisplayError(Me, oBodegaCompaniaEquipo.ErrorStr)
        Else
            DGDatos.DataSource = oDSTemp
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
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oBodegaCompaniaEquipo = Nothing

    End Sub

    ''' <summary>
    ''' AllowPaging follows the checkbox once IniciaPaginacion has set it from the user name and
    ''' page path.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Call IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' If filling the search dropdown fails, the saved search and paging setup is skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oBodegaCompaniaEquipo As New BodegaCompaniaEquipo_Class
        Call oBodegaCompaniaEquipo.ComboBusqueda(ddlBusqueda)
        If oBodegaCompaniaEquipo.Err Then
            DisplayError(Me, oBodegaCompaniaEquipo.ErrorStr)
        Else
            Call IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            Call InicializaPaginacion()
        End If
        oBodegaCompaniaEquipo = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim oUsuario As New Seguridad_Class

        ' On postbacks EliminaCookie runs before the access checks.
        If Page.IsPostBack = True Then
            Call oUsuario.EliminaCookie(Page)
        End If
        ' Failing the base check redirects away. Passing it, the add button shows only if the
        ' extra-argument check also passes.
        If oUsuario.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 113) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = oUsuario.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 113, 2)
        End If
        oUsuario = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included. Only the first load sets the
    ''' user label, which later calls use as the user key, and binds the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub


    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebuilt only when EscribeBusqueda returns True for the chosen field and
        ' text.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding. refreshGrid() also resets lblSort to the
        ' default order until a column sort is chosen.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is turned off while search text is present and back on when the box is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' AllowPaging is set before the rebind so the grid is built with the new setting, and
    ''' refreshGrid then saves it when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count gives the rows on the current page,
    ''' not the full result, when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case (e.Item.ItemType)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

End Class
