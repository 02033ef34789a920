' Lists PeriodoCita records in a DataGrid with search, column sorting and optional paging.
' Page_Load checks permissions on every request. On the first request only, it fills the search
' combo, restores the stored search and paging settings, and binds the grid. Sort, filter, page
' and paging-checkbox events all rebind through one of the two refreshGrid overloads, which read
' from PeriodoCita_Class. The sort column and direction live in ViewState between postbacks, while
' search and paging choices are passed to Common_Class with the user name and page path.
Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Partial Class PeriodoCita
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Rutinas para la búsqueda, paginación y ordenamiento "

    ''' <summary>
    ''' The last column sort is kept (IDPeriodoCita ascending until one is chosen), so paging,
    ''' filtering or toggling paging keeps any column sort the user chose.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oPeriodoCita As New PeriodoCita_Class
        Dim oDataSet As DataSet

        ' The default sort column is shown in lblSort only before any sort is chosen; once
        ' ViewState holds a choice, the label keeps whatever the sort overload left there.
        oPeriodoCita.CampoOrdena = "IDPeriodoCita"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oPeriodoCita.CampoOrdena
        oPeriodoCita.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oPeriodoCita.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oPeriodoCita.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Blank or all-space search text loads every row; otherwise the search field comes from
        ' ComboSeleccion at the dropdown's selected index.
        If Trim(txtBusqueda.Text) = vbNullString Then
            oDataSet = oPeriodoCita.Selecciona(False)
        Else
            oPeriodoCita.CampoBusca = oPeriodoCita.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oPeriodoCita.ValorBusca = Trim(txtBusqueda.Text)
            oDataSet = oPeriodoCita.SeleccionaBusca(False)
        End If

        If oPeriodoCita.Err Then
            Common_Class.DisplayError(Me, oPeriodoCita.ErrorStr, False)
        Else
            DGDatos.DataSource = oDataSet
            ' If binding throws, for example because the current page index lies past the last
            ' page after a filter shrank the results, the grid falls back to page 0 and binds
            ' again.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch anError As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' The paging preference is saved only when rows are shown; an empty result clears
                ' the data source so the grid renders with no stale rows.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        oPeriodoCita = Nothing
    End Sub

    ''' <summary>
    ''' Toggles the direction when the same column is clicked twice. Clicking a column first gives
    ''' ASC and stores its name in lblSort; clicking it again gives DESC and clears lblSort, so a
    ''' third click returns to ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oPeriodoCita As New PeriodoCita_Class
        Dim oDataSet As DataSet

        oPeriodoCita.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oPeriodoCita.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oPeriodoCita.TipoOrdena = "ASC"
        End If
        ' Storing the sort lets the parameterless refreshGrid repeat it on later paging and
        ' filtering.
        ViewState("CampoOrdena") = oPeriodoCita.CampoOrdena
        ViewState("TipoOrdena") = oPeriodoCita.TipoOrdena

        ' The search logic matches the other overload, so a sort keeps any active filter.
        If Trim(txtBusqueda.Text) = vbNullString Then
            oDataSet = oPeriodoCita.Selecciona(False)
        Else
            oPeriodoCita.CampoBusca = oPeriodoCita.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oPeriodoCita.ValorBusca = Trim(txtBusqueda.Text)
            oDataSet = oPeriodoCita.SeleccionaBusca(False)
        End If

        If oPeriodoCita.Err Then
            Common_Class.DisplayError(Me, oPeriodoCita.ErrorStr, False)
        Else
            DGDatos.DataSource = oDataSet
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch anError As Exception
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
        oPeriodoCita = Nothing
    End Sub

    ''' <summary>
    ''' Restores the saved paging choice into the checkbox, then makes the grid's AllowPaging follow
    ''' it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim ug As New PeriodoCita_Class
        ' The dropdown must be filled before IniciaBusqueda runs, so the stored search field can
        ' be selected in it.
        ug.ComboBusqueda(ddlBusqueda, False)
        If ug.Err Then
            Common_Class.DisplayError(Me, ug.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        ug = Nothing
    End Sub

#End Region


#Region " Validar Permisos "

    Private Sub ValidaPermisos()
        Dim oS As New Seguridad_Class

        ' The cookie is removed on postbacks only, before the access check runs.
        If Page.IsPostBack Then
            oS.EliminaCookie(Me.Page)
        End If

        If Not oS.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The same check is repeated with one extra argument; its result decides whether the
            ' add button is shown.
            cmdAlta.Visible = oS.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 2)
        End If

        oS = Nothing
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Setup and the first bind happen only on the first request; postbacks rely on ViewState
        ' and the event handlers.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True for the chosen field and
        ' text.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the grid would show the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Rebinding also saves the new paging choice, through the Finally block in refreshGrid.
        Call refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' When the footer binds, Items holds only the rows of the current page, so with
                ' paging on this shows the page's row count, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

End Class
