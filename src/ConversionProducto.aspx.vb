' Lists product conversion records for the session's company in a DataGrid, with a search filter,
' column sorting and a switch that turns paging on or off. Page_Load checks permissions on every
' request. On the first request only, it fills the search combo, restores the saved search and
' paging settings, and binds the grid. The sort, page, filter and paging events all rebind through
' refreshGrid. refreshGrid runs Selecciona or SeleccionaBusca on ConversionProducto_Class,
' depending on the search text. The chosen sort field and direction are kept in ViewState, and
' lblSort holds the last column clicked so that a repeated click reverses the order.
Imports System.IO.StringWriter
Imports System.IO.IsolatedStorage
Imports Microsoft.VisualBasic
Imports System.Web.UI.WebControls
Imports System.Security
Public Class ConversionProducto
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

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
    ''' This keeps the last column sort (the default columns ascending until one is chosen) and resets
    ''' lblSort until a column sort is chosen. Paging, filtering or toggling paging keeps any column sort the user chose.
    ''' </summary>
    Private Sub refreshGrid()
        ' A new query object is built on each call, and its order starts as company then
        ' conversion id ascending.
        Dim objConversionProducto As New ConversionProducto_Class
        Dim dsDatos As DataSet
        objConversionProducto.CampoOrdena = "CP.IDCompania, IDConversionProducto"
        ' lblSort gets the default order string only while no column sort is saved in ViewState.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objConversionProducto.CampoOrdena
        objConversionProducto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objConversionProducto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objConversionProducto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        objConversionProducto.IDCompania = CType(Session("Cia"), Long)
        ' Trim of blank text gives "", and in VB "" equals Nothing, so empty or whitespace-only
        ' search text runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = objConversionProducto.Selecciona()
        Else
            ' The search column comes from the dropdown's selected index, so the item order that
            ' ComboBusqueda puts in ddlBusqueda must match the indexes ComboSeleccion expects.
            objConversionProducto.CampoBusca = objConversionProducto.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objConversionProducto.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objConversionProducto.SeleccionaBusca()
        End If
        ' On a query error the grid is not rebound, and it keeps whatever it showed before.
        If objConversionProducto.Err Then
            DisplayError(Me, objConversionProducto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                ' DataBind throws when CurrentPageIndex is past the last page, for example when a
                ' filter shrinks the result from five pages to one while page 4 is selected, so
                ' the inner catch rebinds from page 0.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch Exc As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' This runs even if the retry also failed: with rows, the paging checkbox state is
                ' stored for this user and page path, and with none, the grid is bound to Nothing
                ' to clear it.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objConversionProducto = Nothing
    End Sub
    ''' <summary>
    ''' Sort handler variant: IDCompania and IDProducto get the CP. prefix and any other expression
    ''' is used as is. Clicking IDProducto once gives ASC and sets lblSort to IDProducto, a second
    ''' click matches lblSort so it gives DESC and clears the label, and a third click gives ASC
    ''' again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objConversionProducto As New ConversionProducto_Class
        Dim dsDatos As DataSet
        Select Case _CampoOrdena
            Case "IDCompania"
                objConversionProducto.CampoOrdena = "CP.IDCompania"
            Case "IDProducto"
                objConversionProducto.CampoOrdena = "CP.IDProducto"
            Case Else
                objConversionProducto.CampoOrdena = _CampoOrdena
        End Select
        ' The test uses the raw sort expression, not the prefixed field.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objConversionProducto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objConversionProducto.TipoOrdena = "ASC"
        End If
        ' Saving the order here lets later refreshGrid() calls from paging, filtering or toggling
        ' paging keep it.
        ViewState("CampoOrdena") = objConversionProducto.CampoOrdena
        ViewState("TipoOrdena") = objConversionProducto.TipoOrdena
        objConversionProducto.IDCompania = CType(Session("Cia"), Long)
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = objConversionProducto.Selecciona()
        Else
            objConversionProducto.CampoBusca = objConversionProducto.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objConversionProducto.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objConversionProducto.SeleccionaBusca()
        End If
        If objConversionProducto.Err Then
            DisplayError(Me, objConversionProducto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch Exc As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objConversionProducto = Nothing
    End Sub
    Private Sub InicializaPaginacion()
        ' IniciaPaginacion sets the checkbox from the stored settings for this user and page, and
        ' AllowPaging then follows it.
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        Dim objConversionProducto As New ConversionProducto_Class
        ' The combo must be filled before IniciaBusqueda restores the previous search into it, and
        ' both must happen before the first refreshGrid reads these controls.
        objConversionProducto.ComboBusqueda(ddlBusqueda)
        If objConversionProducto.Err Then
            DisplayError(Me, objConversionProducto.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        objConversionProducto = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        ' On postbacks the cookie is removed before access is checked.
        If Page.IsPostBack Then objSeguridad.EliminaCookie(Page)
        ' The arguments 1, 5, 81 decide access to the page, and adding 2 decides whether cmdAlta
        ' is shown.
        If objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 81) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 81, 2)
        End If
        objSeguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Postbacks skip setup, so controls and the grid rely on ViewState, and the event handlers
        ' rebind.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before rebinding so DataBind shows the requested page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is turned off while search text is present and back on when it is blank.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging is set before refreshGrid so the bind uses the new mode, and refreshGrid
        ' then stores the checkbox state.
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
            ' current page, not the total when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
