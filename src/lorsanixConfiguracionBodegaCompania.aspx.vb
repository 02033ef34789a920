' Shows configuration rows keyed by IDBodega and IDCompania in a data grid that can be sorted,
' searched and paged. On first load the page checks permissions, fills the search dropdown and the
' paging checkbox from the user's saved settings, then binds the grid. Later postbacks for
' sorting, filtering, page changes and the paging toggle each requery and rebind through one of
' the two refreshGrid overloads. Sort field and direction persist in ViewState, while lblSort
' holds the last header expression sorted ascending, so a repeat click flips the order. Rows come
' from ConfiguracionBodegaCompania_Class, limited by Session("Cia") and the signed-in user name.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports System.Drawing

Imports System.Data

Public Class ConfiguracionBodegaCompania
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '''<summary>
    ''' Private Sub Page_Init
    '''</summary>
    '''<remarks>
    ''' Procedimiento usado agregado por el Diseñador de Web Forms.
    '''</remarks>

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        '

        InitializeComponent()
    End Sub

#Region " Code Behind "

    ''' <summary>
    ''' Requeries with the sort saved in ViewState, or with "CBC.IDBodega, CBC.IDCompania" ascending
    ''' when no sort is saved yet, as on first load, paging, filtering or the paging toggle.
    ''' </summary>
    Private Sub refreshGrid()
        Dim miConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        Dim dsDatosCatalogos As DataSet

        miConfiguracionBodegaCompania.CampoOrdena = "CBC.IDBodega, CBC.IDCompania"
        ' With no saved sort, lblSort gets the default compound string, so the first header click
        ' (for example "IDBodega") never matches it and sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = miConfiguracionBodegaCompania.CampoOrdena
        miConfiguracionBodegaCompania.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            miConfiguracionBodegaCompania.CampoOrdena = CStr(ViewState("CampoOrdena"))
            miConfiguracionBodegaCompania.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        miConfiguracionBodegaCompania.IDCompania = CLng(Session("Cia"))
        miConfiguracionBodegaCompania.IDUsuario = User.Identity.Name.Trim

        ' Trim turns whitespace-only text into "", which VB treats as equal to Nothing, so blank
        ' or spaces-only search text runs the unfiltered Selecciona.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatosCatalogos = miConfiguracionBodegaCompania.Selecciona
        Else
            ' The search column is picked by the dropdown's position, so the items in ddlBusqueda
            ' must stay in the same order as ComboSeleccion.
            miConfiguracionBodegaCompania.CampoBusca = miConfiguracionBodegaCompania.ComboSeleccion(ddlBusqueda.SelectedIndex)
            miConfiguracionBodegaCompania.ValorBusca = Trim(txtBusqueda.Text)
            dsDatosCatalogos = miConfiguracionBodegaCompania.SeleccionaBusca
        End If

        If miConfiguracionBodegaCompania.Err Then
            Common_Class.DisplayError(Me, miConfiguracionBodegaCompania.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatosCatalogos
            ' DataBind throws when CurrentPageIndex is past the last page of the new result, for
            ' example page 3 kept after a filter leaves one page; the catch resets to page 0 and
            ' binds again.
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
                ' Runs even if the retry also failed: a grid with rows saves the paging choice for
                ' this user and page, and an empty grid is bound to Nothing so no stale rows
                ' remain.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        miConfiguracionBodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click: known expressions map to table-qualified columns ("IDBodega" becomes
    ''' "CBC.IDBodega"), and any other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim miConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        Dim dsDatosCatalogos As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                miConfiguracionBodegaCompania.CampoOrdena = "CBC.IDBodega"
            Case "IDCompania"
                miConfiguracionBodegaCompania.CampoOrdena = "CBC.IDCompania"
            Case Else
                miConfiguracionBodegaCompania.CampoOrdena = _CampoOrdena
        End Select

        ' Compares the raw expression, not the mapped one. Clicking IDBodega once gives ASC and
        ' lblSort "IDBodega"; a second click matches, clears lblSort and gives DESC; a third gives
        ' ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            miConfiguracionBodegaCompania.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            miConfiguracionBodegaCompania.TipoOrdena = "ASC"
        End If
        ' Saves the mapped field and direction so the parameterless refreshGrid keeps this order
        ' across later page changes and filters.
        ViewState("CampoOrdena") = miConfiguracionBodegaCompania.CampoOrdena
        ViewState("TipoOrdena") = miConfiguracionBodegaCompania.TipoOrdena

        miConfiguracionBodegaCompania.IDCompania = CLng(Session("Cia"))
        miConfiguracionBodegaCompania.IDUsuario = User.Identity.Name.Trim

        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatosCatalogos = miConfiguracionBodegaCompania.Selecciona
        Else
            miConfiguracionBodegaCompania.CampoBusca = miConfiguracionBodegaCompania.ComboSeleccion(ddlBusqueda.SelectedIndex)
            miConfiguracionBodegaCompania.ValorBusca = Trim(txtBusqueda.Text)
            dsDatosCatalogos = miConfiguracionBodegaCompania.SeleccionaBusca
        End If

        If miConfiguracionBodegaCompania.Err Then
            Common_Class.DisplayError(Me, miConfiguracionBodegaCompania.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatosCatalogos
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
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        miConfiguracionBodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' Restores the saved paging choice into chkPaginacion, then makes the grid's AllowPaging
    ''' follow the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()

        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The dropdown must be filled before IniciaBusqueda restores the saved search into it; search
    ''' and paging are restored only if loading the dropdown raised no error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim miConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        miConfiguracionBodegaCompania.ComboBusqueda(ddlBusqueda)

        If miConfiguracionBodegaCompania.Err Then
            Common_Class.DisplayError(Me, miConfiguracionBodegaCompania.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        miConfiguracionBodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' Access needs Valida to pass with these arguments, or the user is redirected; cmdAlta is
    ''' shown only when the extra check with argument 2 also passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim miSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            miSeguridad.EliminaCookie(Page)
        End If
        If Not miSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 208) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = miSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 208, 2)

        End If
        miSeguridad = Nothing
    End Sub

#End Region
    ''' <summary>
    ''' Permissions are checked on every request, postbacks included; the controls are set up only
    ''' on first load, and later requests rely on ViewState.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True for the chosen field and
        ' text.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid, because the rebind reads CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Turns paging off while search text is present and back on when the text is blank; it does
    ''' not rebind the grid itself.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the checkbox to AllowPaging and then rebinds; refreshGrid then saves the new choice
    ''' through EscribePaginacion when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count here is the number of rows shown,
    ''' which is only the current page when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
