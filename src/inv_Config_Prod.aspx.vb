' Lists product configuration records for the session's company in a DataGrid, with optional
' search, column sorting and paging. On first load the page checks permissions, fills the search
' dropdown, restores the user's saved search and paging choices, and then binds the grid. Later
' postbacks rebind through refreshGrid. The sort column and direction are kept in ViewState, and
' lblSort holds the last clicked sort key so that clicking the same column again flips the order.
' Both refreshGrid overloads share the same query, binding and recovery steps.
Option Strict Off
Option Explicit On
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class ConfiguracionProducto
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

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

#Region "Page Variables"

#End Region

#Region "My Functions"

    ''' <summary>
    ''' Rebinds the grid using the sort saved in ViewState, or the default warehouse, company and
    ''' product ascending order when none has been stored yet. Load, filter, page change and the
    ''' paging toggle all call this overload.
    ''' </summary>
    Private Sub refreshGrid()

        Dim MyRs As DataSet
        Dim L_ConfiguracionProducto_Class As New ConfiguracionProducto_Class

        L_ConfiguracionProducto_Class.CampoOrdena = "CP.IDBodega, CP.IDCompania, CP.IDProducto"
        ' Only before any column sort does lblSort show the default order string. After a sort it
        ' keeps the last clicked key, which the other overload compares against.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = L_ConfiguracionProducto_Class.CampoOrdena
        L_ConfiguracionProducto_Class.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            L_ConfiguracionProducto_Class.CampoOrdena = CStr(ViewState("CampoOrdena"))
            L_ConfiguracionProducto_Class.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' The company filter comes from Session("Cia"). A missing value becomes 0, and a
        ' non-numeric one throws.
        L_ConfiguracionProducto_Class.IDCompania = CLng(Session("Cia"))
        ' A blank or whitespace-only search box runs the unfiltered query. Otherwise the
        ' dropdown's selected index picks the search column through ComboSeleccion, and the
        ' trimmed text is the search value.
        If Trim(txtBusqueda.Text) = vbNullString Then
            MyRs = L_ConfiguracionProducto_Class.Selecciona()
        Else
            L_ConfiguracionProducto_Class.CampoBusca = L_ConfiguracionProducto_Class.ComboSeleccion(ddlBusqueda.SelectedIndex)
            L_ConfiguracionProducto_Class.ValorBusca = Trim(txtBusqueda.Text)
            MyRs = L_ConfiguracionProducto_Class.SeleccionaBusca()
        End If
        ' On a query error the grid keeps its previous binding, and only the cleanup runs.
        If L_ConfiguracionProducto_Class.Err Then
            DisplayError(Me, L_ConfiguracionProducto_Class.ErrorStr)
            GoTo EndFunction
        End If

        DGDatos.DataSource = MyRs

        ' DataBind throws when CurrentPageIndex lies beyond the new page count, for example page 4
        ' kept after a search that returns one page. The catch resets to the first page and binds
        ' again.
        Try

            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Catch ex As Exception

            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

        Finally

            ' When rows are shown, the paging checkbox state is saved for this user and page path.
            ' When there are none, the grid is bound to nothing so it renders empty.
            If DGDatos.Items.Count > 0 Then

                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)

            Else

                DGDatos.DataSource = Nothing
                DGDatos.DataBind()

            End If

        End Try

EndFunction:

        L_ConfiguracionProducto_Class = Nothing

    End Sub

    ''' <summary>
    ''' Sorts by a grid column's SortExpression, mapping the known keys to table-prefixed column
    ''' names. Any other key passes through unchanged as the order field.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim MyRs As DataSet
        Dim L_ConfiguracionProducto_Class As New ConfiguracionProducto_Class

        Select Case _CampoOrdena

            Case "IDBodega"
                L_ConfiguracionProducto_Class.CampoOrdena = "CP.IDBodega"

            Case "IDCompania"
                L_ConfiguracionProducto_Class.CampoOrdena = "CP.IDCompania"

            Case "IDProducto"
                L_ConfiguracionProducto_Class.CampoOrdena = "CP.IDProducto"

            Case "IDEtiqueta"
                L_ConfiguracionProducto_Class.CampoOrdena = "CP.IDEtiqueta"

            Case "IDOrigen"
                L_ConfiguracionProducto_Class.CampoOrdena = "CP.IDOrigen"

            Case Else
                L_ConfiguracionProducto_Class.CampoOrdena = _CampoOrdena

        End Select

        'Guarda el Sort
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            L_ConfiguracionProducto_Class.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            L_ConfiguracionProducto_Class.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless overload, called on paging and filtering, repeats this order.
        ViewState("CampoOrdena") = L_ConfiguracionProducto_Class.CampoOrdena
        ViewState("TipoOrdena") = L_ConfiguracionProducto_Class.TipoOrdena

        L_ConfiguracionProducto_Class.IDCompania = CLng(Session("Cia"))

        If Trim(txtBusqueda.Text) = vbNullString Then

            MyRs = L_ConfiguracionProducto_Class.Selecciona()

        Else

            L_ConfiguracionProducto_Class.CampoBusca = L_ConfiguracionProducto_Class.ComboSeleccion(ddlBusqueda.SelectedIndex)
            L_ConfiguracionProducto_Class.ValorBusca = Trim(txtBusqueda.Text)

            MyRs = L_ConfiguracionProducto_Class.SeleccionaBusca()

        End If

        If L_ConfiguracionProducto_Class.Err Then

            DisplayError(Me, L_ConfiguracionProducto_Class.ErrorStr)
            GoTo EndFunction

        End If

        DGDatos.DataSource = MyRs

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

                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)

            Else

                DGDatos.DataSource = Nothing
                DGDatos.DataBind()

            End If

        End Try

EndFunction:

        L_ConfiguracionProducto_Class = Nothing

    End Sub

    ''' <summary>
    ''' Restores the user's saved paging choice into chkPaginacion, then copies it onto the grid's
    ''' AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()

        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' Fills the search dropdown, restores the saved search column and text for this user and page,
    ''' then restores paging. It must run before the first refreshGrid so the dropdown index and
    ''' search box are set. If the dropdown cannot be filled, both restore steps are skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim L_ConfiguracionProducto_Class As New ConfiguracionProducto_Class

        L_ConfiguracionProducto_Class.ComboBusqueda(ddlBusqueda)

        If L_ConfiguracionProducto_Class.Err Then
            DisplayError(Me, L_ConfiguracionProducto_Class.ErrorStr)
            GoTo EndFunction
        End If

        IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

        InicializaPaginacion()

EndFunction:
        L_ConfiguracionProducto_Class = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request. A failing role check redirects away, and the second check, with one
    ''' extra argument, decides whether cmdAlta is visible.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim L_Seguridad_Class As New Seguridad_Class

        If Me.Page.IsPostBack Then
            L_Seguridad_Class.EliminaCookie(Me.Page)
        End If

        '  Rol 1 ADMINISTRADOR   5 PRODUCTOS     217 CONFIGURACION PRODUCTO
        If Not L_Seguridad_Class.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 217) Then

            ' Response.Redirect ends the response by default, so the rest of Page_Load does not
            ' run.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        Else

            cmdAlta.Visible = L_Seguridad_Class.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 217, 2)

        End If

        L_Seguridad_Class = Nothing

    End Sub

#End Region

#Region "Page Event"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The permission check comes first on every request, before the postback event handlers
        ' that follow Load.
        ValidaPermisos()

        If Not Page.IsPostBack Then

            ' lblUsuario keeps the user name across postbacks, and the saved search and paging
            ' preferences are keyed on it.
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
            refreshGrid()

        End If

    End Sub

#End Region

#Region "DataGrid Event"

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

#End Region

#Region "Button Event"

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True after storing the chosen
        ' column and text.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

#End Region

#Region "Pagination DataGrid"

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Must be set before refreshGrid so that DataBind renders the requested page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' This calls the overload without a column, which keeps the last column sort when changing
        ' page.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is on with an empty search and off once a search term is entered. It does not rebind
    ''' the grid.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' Rebinding applies the new AllowPaging, and the Finally block in refreshGrid saves the
        ' checkbox state.
        refreshGrid()

    End Sub

#End Region

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Footer

                ' The footer shows how many rows were bound in this rendering of the grid, which
                ' with paging on is only the current page.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

End Class
