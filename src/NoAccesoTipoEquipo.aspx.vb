' Lists records in a DataGrid with sorting, a text search filter and optional paging, all behind a
' permission check. Page_Load checks access on every request; on the first request only, it stores
' the user name in lblUsuario, fills the search combo, restores the user's saved search and paging
' choices, and binds the grid. Sort, filter, page and paging-toggle events all end in refreshGrid,
' which queries NoAccesoTipoEquipo_Class either unfiltered or by search field and value. The sort
' order persists in ViewState, and lblSort holds the last ascending column so that a second click
' reverses it.
Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class NoAccesoTipoEquipo
    Inherits Page

#Region " Private variables"
#End Region

#Region " Method for Web Form Designer support - do not modify "
    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

#Region " DataGrid-Search procedures "
    ''' <summary>
    ''' Binds the grid using the sort saved in ViewState by the other overload, or the default of
    ''' both NTE key columns ascending, so paging and filtering keep the user's last chosen order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsTablas As DataSet
        Dim ctlBcD As New NoAccesoTipoEquipo_Class

        ctlBcD.CampoOrdena = "NTE.IDTipoEquipo, NTE.IDBodega"

        ' lblSort is seeded only while no sort is saved, and it receives the composite default, so
        ' the first click on any column never matches it and always sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = ctlBcD.CampoOrdena
        ctlBcD.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            ctlBcD.CampoOrdena = CStr(ViewState("CampoOrdena"))
            ctlBcD.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' In VB a string compared with Nothing is compared with the empty string, so blank or
        ' all-space text runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsTablas = ctlBcD.Selecciona()
        Else
            ' The search column is taken by the dropdown's position, so ComboSeleccion must list
            ' fields in the order ComboBusqueda added them.
            ctlBcD.CampoBusca = ctlBcD.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ctlBcD.ValorBusca = Trim(txtBusqueda.Text)
            dsTablas = ctlBcD.SeleccionaBusca
        End If

        ' On a query error the grid is not rebound and keeps whatever it showed before.
        If ctlBcD.Err Then
            DisplayError(Me, ctlBcD.ErrorStr)
        Else

            DGDatos.DataSource = dsTablas

            ' DataBind can fail when CurrentPageIndex points past the last page, for example page
            ' 3 selected when a new filter leaves one page; the catch returns to page 0 and binds
            ' again.
            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch myException As Exception

                'THIS TRAPPING SHOULDN'T NEVER HAPPEN, BUT JUST JIC
                'POSSIBLY IF DATA CHANGES WHILE SEARCH IS EXECUTING
                'OR USER TOGGLES PAGING OPTION QUICKLY
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Finally
                ' The paging preference is saved only when rows are shown; an empty result is
                ' bound as Nothing, so the grid shows no stale rows.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If

        ctlBcD = Nothing

    End Sub


    ''' <summary>
    ''' Binds sorted by a clicked column and records that sort in ViewState for later refreshes;
    ''' known column names are qualified with NTE and any other expression is passed through
    ''' unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim dsTablas As DataSet

        Dim ctlBcD As New NoAccesoTipoEquipo_Class

        Select Case _CampoOrdena
            Case "IDTipoEquipo"
                ctlBcD.CampoOrdena = "NTE.IDTipoEquipo"
            Case "IDBodega"
                ctlBcD.CampoOrdena = "NTE.IDBodega"
            Case Else
                ctlBcD.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the unqualified name. Clicking IDBodega sets it and sorts ASC; a second
        ' click matches it, clears it and sorts DESC; a third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ctlBcD.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ctlBcD.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = ctlBcD.CampoOrdena
        ViewState("TipoOrdena") = ctlBcD.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            dsTablas = ctlBcD.Selecciona()
        Else
            ctlBcD.CampoBusca = ctlBcD.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ctlBcD.ValorBusca = Trim(txtBusqueda.Text)
            dsTablas = ctlBcD.SeleccionaBusca
        End If

        If ctlBcD.Err Then
            DisplayError(Me, ctlBcD.ErrorStr)
        Else

            DGDatos.DataSource = dsTablas

            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch myException As Exception

                'THIS TRAPPING SHOULDN'T NEVER HAPPEN, BUT JUST JIC
                'POSSIBLY IF DATA CHANGES WHILE SEARCH IS EXECUTING
                'OR USER TOGGLES PAGING OPTION QUICKLY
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

        End If

        ctlBcD = Nothing

    End Sub

    ''' <summary>
    ''' Restores the stored paging choice into the checkbox and makes AllowPaging follow it.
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
    ''' Search and paging settings are restored only after the combo has filled without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim ctlBusq As New NoAccesoTipoEquipo_Class

        ctlBusq.ComboBusqueda(ddlBusqueda)

        If ctlBusq.Err Then
            DisplayError(Me, ctlBusq.ErrorStr)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()

        End If

        ctlBusq = Nothing

    End Sub

#End Region

#Region " Form-Level procedures "
    ''' <summary>
    ''' Response.Redirect(url) ends the response by default, so denied users never reach the grid
    ''' code; allowed users see cmdAlta only if the extra check with argument 2 also passes.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim ctlSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            ctlSeguridad.EliminaCookie(Page)
        End If

        If Not ctlSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 112) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = ctlSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 112, 2)
        End If

        ctlSeguridad = Nothing

    End Sub
#End Region

#Region " Page Init procedures "
    ''' <summary>
    ''' The permission check runs on every request, postbacks included. The initial bind runs only
    ''' on the first request, because events rebind the grid on postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub
#End Region

#Region " DataGrid-Search-Sort procedures "
    Private Sub DGDatos_SortCommand1(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
#End Region

#Region " DataGrid-Search-Filter procedures "
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The grid is refreshed only when EscribeBusqueda returns True; otherwise the current rows
        ' stay.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If

    End Sub
#End Region

#Region " DataGrid-Search-PageIndex procedures "
    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before binding, or the grid would redraw the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
#End Region

#Region "Formatting procedures"
    ''' <summary>
    ''' Turns paging off while search text is present so that the filtered rows appear together, and
    ''' turns it back on when the text is cleared.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
#End Region

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' The rebind also saves the new paging choice through EscribePaginacion when rows exist.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after the rows, so Items.Count is the number of rows on the
                ' current page, not the total number of records.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub
End Class
