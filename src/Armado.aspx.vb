' Shows the current company's Armado_Class records in a DataGrid, with search filtering,
' header-click sorting, optional paging and a row-count footer. Page_Load checks permissions on
' every request. On the first load it sets the user label, fills the search combo, restores saved
' search and paging settings, and binds the grid. Sort, filter, page-change and paging-checkbox
' events all end in one of the two refreshGrid overloads, which query Armado_Class and rebind.
' Across postbacks the sort field and direction live in ViewState, lblSort holds the last
' ascending header, and lblUsuario's text, with the page path, keys the saved preferences.
Imports System
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports FuncionesGenerales
Imports logica


Public Class Armado
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim o As New Armado_Class
        Dim rs As DataSet

        ' Every plain refresh (paging, filter, checkbox) keeps the last column sort (IDArmado
        ' ascending until one is chosen) and, until then, records IDArmado, so a later click on IDArmado sorts DESC.
        o.CampoOrdena = "IDArmado"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = o.CampoOrdena
        o.TipoOrdena = "ASC"
        ' Only the sort overload writes these ViewState keys, and it always writes both, so the
        ' field and its direction arrive as a pair.
        If ViewState("CampoOrdena") IsNot Nothing Then
            o.CampoOrdena = CStr(ViewState("CampoOrdena"))
            o.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        o.IDCompania = CLng(Session.Item("Cia"))
        ' VB treats Nothing as an empty string in this comparison, so a blank or all-space box
        ' takes the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            rs = o.Selecciona()
        Else
            ' The search column is chosen by the dropdown's position, not its value, so the combo
            ' order must match what ComboSeleccion maps.
            o.CampoBusca = o.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            o.ValorBusca = Trim(txtBusqueda.Text)
            rs = o.SeleccionaBusca()
        End If

        If o.Err Then
            DisplayError(Me, o.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = rs
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch x As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' The paging choice is saved only when rows show. An empty result is rebound with
                ' no source so no stale rows render.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        o = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim o As New Armado_Class
        Dim rs As DataSet

        ' Only IDCompania and IDProducto get the A. prefix. Any other sort expression reaches the
        ' query unchanged.
        Select Case _CampoOrdena
            Case "IDCompania"
                o.CampoOrdena = "A.IDCompania"
            Case "IDProducto"
                o.CampoOrdena = "A.IDProducto"
            Case Else
                o.CampoOrdena = _CampoOrdena
        End Select

        ' This toggles the direction for repeated clicks. With lblSort "IDArmado", a click on
        ' IDProducto sorts ASC and stores "IDProducto". A second click matches, so it sorts DESC
        ' and clears lblSort. A third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            o.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            o.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the prefixed field so plain refreshes reuse it, while lblSort keeps the
        ' raw expression to compare with the next header click.
        ViewState("CampoOrdena") = o.CampoOrdena
        ViewState("TipoOrdena") = o.TipoOrdena

        o.IDCompania = CLng(Session.Item("Cia"))
        If Trim(txtBusqueda.Text) = Nothing Then
            rs = o.Selecciona()
        Else
            o.CampoBusca = o.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            o.ValorBusca = Trim(txtBusqueda.Text)
            rs = o.SeleccionaBusca()
        End If

        If o.Err Then
            DisplayError(Me, o.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = rs

            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch x As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        o = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
        ' AllowPaging mirrors the checkbox as left by IniciaPaginacion for this user and page.
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim dc As New Armado_Class

        dc.ComboBusqueda(Me.ddlBusqueda, False)
        ' If filling the combo fails, search and paging setup are skipped, though Page_Load still
        ' calls refreshGrid.
        If dc.Err Then
            DisplayError(Me, dc.ErrorStr, False)
        Else
            ' The dropdown is filled before it is handed to IniciaBusqueda along with the search
            ' box.
            IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
            InicializaPaginacion()
        End If
        dc = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            ' On every postback the cookie is removed through EliminaCookie before access is
            ' checked again.
            Seguridad.EliminaCookie(Me.Page)
        End If

        ' A one-argument Response.Redirect ends the response, so a refused request never reaches
        ' the grid code in Page_Load.
        If Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 83) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button shows only when the same check with the extra argument 2 also passes.
            Me.cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 83, 2)
        End If
        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Page.IsPostBack = False Then
            ' lblUsuario must be set before IniciaCamposGrid and refreshGrid, whose helpers key
            ' saved settings by its text and the page path.
            Me.lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid refreshes only when EscribeBusqueda returns True. The page index is kept, and
        ' refreshGrid falls back to page 0 if it is out of range.
        If EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) = True Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The DataGrid does not change pages itself, so the new index is stored and the data
        ' rebound.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Paging is turned off while search text is present and on when the box is blank.
        If Trim(txtBusqueda.Text) = Nothing Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        ' After rebinding, refreshGrid stores the new checkbox state through EscribePaginacion
        ' when rows exist.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after the data rows, so this counts only the rows on the
                ' current page, not the whole result when paging is on.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
