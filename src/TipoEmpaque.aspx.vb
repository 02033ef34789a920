' Shows a grid of packaging-type records loaded through TipoEmpaque_Class, with a search filter,
' clickable column sorting and a switchable paging mode. Permissions are checked on every request,
' and the full setup (search combo, restored search and paging preferences, first bind) runs only
' on the first load. Both refreshGrid overloads share the same query-and-bind path. The sort
' column and direction persist across postbacks in ViewState, and lblSort holds the column whose
' next click flips to descending. Search and paging preferences are stored and restored through
' Common_Class, keyed by the user name and page path.
Option Strict Off

Imports System.Drawing
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class TipoEmpaque
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "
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

    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub
#End Region

#Region " General Functions "
    ''' <summary>
    ''' Binds sorted by the column the user last sorted on, or by IDTipoEmpaque ascending if none.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objGrid As New TipoEmpaque_Class
        Dim dsDatosGrid As DataSet

        objGrid.CampoOrdena = "IDTipoEmpaque"
        ' lblSort is seeded only when no sort has been chosen yet, so that a first click on the
        ' IDTipoEmpaque header is treated as the current ascending column and flips to DESC.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objGrid.CampoOrdena
        objGrid.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objGrid.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objGrid.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Whitespace-only text counts as no search. Otherwise the field searched is taken by the
        ' dropdown's selected index, so ComboSeleccion's order must match the order ComboBusqueda
        ' filled the dropdown in.
        If Trim(txtBusqueda.Text) = vbNullString Then
            dsDatosGrid = objGrid.Selecciona
        Else
            objGrid.CampoBusca = objGrid.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objGrid.ValorBusca = Trim(txtBusqueda.Text)
            dsDatosGrid = objGrid.SeleccionaBusca
        End If
        If objGrid.Err Then
            Common_Class.DisplayError(Me, objGrid.ErrorStr)
        Else
            DGDatos.DataSource = dsDatosGrid
            ' Binding can throw when CurrentPageIndex lies past the last page, for instance after
            ' a filter shrinks the result. The catch resets to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows were shown. An empty result is rebound
                ' with no source so the grid shows no stale rows.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objGrid = Nothing
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clicking the column named in lblSort sorts DESC and clears lblSort, so the next click on it
    ''' is ASC again. For example, clicking column X three times gives ASC, DESC, then ASC. Any
    ''' other column starts at ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objGrid As New TipoEmpaque_Class
        Dim dsDatosGrid As DataSet

        objGrid.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            objGrid.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objGrid.TipoOrdena = "ASC"
        End If
        ' Saved so that later paging, filtering or paging-mode changes, which call the
        ' parameterless overload, keep this order.
        ViewState("CampoOrdena") = objGrid.CampoOrdena
        ViewState("TipoOrdena") = objGrid.TipoOrdena
        If Trim(txtBusqueda.Text) = vbNullString Then
            dsDatosGrid = objGrid.Selecciona
        Else
            objGrid.CampoBusca = objGrid.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objGrid.ValorBusca = Trim(txtBusqueda.Text)
            dsDatosGrid = objGrid.SeleccionaBusca
        End If
        If objGrid.Err Then
            Common_Class.DisplayError(Me, objGrid.ErrorStr)
        Else
            DGDatos.DataSource = dsDatosGrid
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objGrid = Nothing
        Exit Sub
    End Sub

    ''' <summary>
    ''' The checkbox is set from the stored preference first, then AllowPaging is made to match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If chkPaginacion.Checked Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' The combo must be filled before IniciaBusqueda so the restored search can select an existing
    ''' item. If filling fails, the search and paging setup is skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objGrid As New TipoEmpaque_Class

        objGrid.ComboBusqueda(ddlBusqueda)
        If objGrid.Err Then
            Common_Class.DisplayError(Me, objGrid.ErrorStr)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        objGrid = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        ' On postbacks the cookie is removed before validation runs.
        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If
        ' A failed check leaves the page by redirect. A passing check re-checks with the extra
        ' argument 2 to decide whether cmdAlta is shown. CInt of a missing Session("Rol") gives 0.
        If Not objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 161) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 161, 2)
        End If
        objSeguridad = Nothing
        Exit Sub
    End Sub
#End Region

#Region " Button Bar Events "
    ''' <summary>
    ''' Permission checking runs on every request, including postbacks. The grid is built here only
    ''' on the first load, and later binds come from the event handlers below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Introducir aquí el código de usuario para inicializar la página
        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If
    End Sub
#End Region

#Region " DataGrid Events "
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True. Otherwise the current rows
        ' stay as they are.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' refreshGrid() reapplies the last column sort, so a column sort carries over to the new
        ' page.
        Call refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging is set before refreshGrid so the rebind uses the newly chosen mode.
        If chkPaginacion.Checked Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer is bound after the item rows, so Items.Count here is the number of rows
            ' on the current page, not the total number of records.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
#End Region
End Class
