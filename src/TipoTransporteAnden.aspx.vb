' Lists records that link transport types to warehouses and docks in a grid the user can sort,
' search and optionally page. Page_Load checks permissions on each request. On first load it fills
' the search dropdown, restores the saved search and paging settings, and binds the grid. Both
' refreshGrid overloads build a TipoTransporteAnden_Class query object, choose a sort order, and
' then run either the full select or the filtered one, depending on the search box. The sort,
' filter, page-change and paging-checkbox handlers all finish by calling refreshGrid, and the
' chosen order is carried between postbacks in ViewState.
Imports System.Data
Imports System.Web.UI.WebControls

Public Class TipoTransporteAnden
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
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

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada al método.
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim ds As DataSet
        Dim mObj As New TipoTransporteAnden_Class

        mObj.CampoOrdena = "TA.IDTipoTransporte, TA.IDBodega, TA.IDAnden"
        ' lblSort gets the default multi-column string only when no sort has been saved. A single
        ' column name never equals that string, so the first header click always sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = mObj.CampoOrdena
        mObj.TipoOrdena = "ASC"
        ' A saved sort replaces the default. This keeps a clicked column's order while paging or
        ' filtering.
        If ViewState("CampoOrdena") IsNot Nothing Then
            mObj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            mObj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If


        ' VB compares Nothing as an empty string, so a blank or whitespace-only search box runs
        ' the unfiltered Selecciona.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = mObj.Selecciona()
        Else
            ' The search column is looked up by the dropdown's position, so the order of the
            ' dropdown items must match what ComboSeleccion expects.
            mObj.CampoBusca = mObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            mObj.ValorBusca = Trim(txtBusqueda.Text)
            ds = mObj.SeleccionaBusca()
        End If

        If mObj.Err Then
            DisplayError(Me, mObj.ErrorStr)
        Else
            Me.DGDatos.DataSource = ds

            'Si es el caso de que en la última página no hay más registros, reseteamos el currePage al valor 0
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Paging preferences are written only when rows were bound. An empty result clears
                ' the data source and rebinds, so the grid shows nothing.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        mObj = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ds As DataSet
        Dim mObj As New TipoTransporteAnden_Class

        ' Maps the grid's sort expressions to table-qualified columns. Any other expression is
        ' passed through unchanged.
        Select Case _CampoOrdena
            Case "IDTipoTransporte"
                mObj.CampoOrdena = "TA.IDTipoTransporte"
            Case "IDBodega"
                mObj.CampoOrdena = "TA.IDBodega"
            Case "IDAnden"
                mObj.CampoOrdena = "TA.IDAnden"
            Case Else
                mObj.CampoOrdena = _CampoOrdena
        End Select
        ' Toggles the direction by comparing against the last clicked column. Example: click
        ' IDBodega and lblSort becomes "IDBodega" with ASC; click it again for DESC, which clears
        ' lblSort; a third click gives ASC. lblSort holds the raw expression, while ViewState
        ' holds the qualified one.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            mObj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            mObj.TipoOrdena = "ASC"
        End If
        ' Saved so that the parameterless refreshGrid reuses this order on later page changes,
        ' filters and paging toggles.
        ViewState("CampoOrdena") = mObj.CampoOrdena
        ViewState("TipoOrdena") = mObj.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = mObj.Selecciona()
        Else
            mObj.CampoBusca = mObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            mObj.ValorBusca = Trim(txtBusqueda.Text)
            ds = mObj.SeleccionaBusca()
        End If

        If mObj.Err Then
            DisplayError(Me, mObj.ErrorStr)
        Else
            Me.DGDatos.DataSource = ds

            'Si es el caso de que en la última página no hay más registros, reseteamos el currePage al valor 0
            Try
                chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        mObj = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        ' The user name and page path identify the stored settings applied to the checkbox. Grid
        ' paging then follows the checkbox state.
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim mObj As New TipoTransporteAnden_Class

        mObj.ComboBusqueda(ddlBusqueda)
        If mObj.Err Then
            DisplayError(Me, mObj.ErrorStr)
        Else
            ' Runs only after the dropdown has been filled without error, so the restored search
            ' selection has items to match.
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        mObj = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim ListaPermisos As New Seguridad_Class

        ' On postback, EliminaCookie is called on the permission object before access is checked
        ' again.
        If Me.Page.IsPostBack Then
            ListaPermisos.EliminaCookie(Me.Page)
        End If

        ' If the base permission check fails, the user is redirected and the rest of the page
        ' never runs. The same check with an extra argument decides whether cmdAlta is shown.
        If (ListaPermisos.Valida(User.Identity.Name, Session("Rol"), 1, 5, 119) = False) Then

            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' botones habilitados para el grupo "Editar"
            cmdAlta.Visible = ListaPermisos.Valida(User.Identity.Name, Session("Rol"), 1, 5, 119, 2)
        End If

        ListaPermisos = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' lblUsuario must be set before IniciaCamposGrid and refreshGrid, because they use its
        ' text as the key for the stored search and paging settings. On later postbacks the label
        ' keeps its value from view state.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda accepts and stores the filter.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before rebinding. If it is out of range after a filter shrinks the
        ' results, the catch in refreshGrid resets it to page 0 and binds again.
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
        ' AllowPaging follows the checkbox before the rebind, so the grid is re-queried with the
        ' new mode.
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
                ' the current page, not the total number of records.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
