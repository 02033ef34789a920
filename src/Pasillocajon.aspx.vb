' The page lists pasillo-cajon records in a DataGrid with optional search, column sorting and
' paging, and gets its rows through PasilloCajon_Class. Page_Load checks permissions on every
' request. On the first request it stores the user name in lblUsuario, loads the search combo and
' paging settings, then fills the grid. Sort, page, filter and paging-checkbox events each rebuild
' the grid through one of the two refreshGrid overloads. The chosen sort field and direction live
' in ViewState, so later rebuilds reapply them.
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class PasilloCajon
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Metodos Generales"
    ''' <summary>
    ''' Rebuilds the grid with the sort saved in ViewState, or with the three-column default order
    ''' until a column is clicked. A non-blank search box switches to the filtered query.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oCls As New PasilloCajon_Class
        Dim oDataSet As DataSet

        'Lableamos el Campo de Ordenamiento 
        oCls.CampoOrdena = "P.IDBodega, P.IDAreaCajon, IDPasilloCajon"
        ' lblSort holds the full default order, which no single column's sort expression equals,
        ' so the first column click sorts ascending while no column sort was chosen.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oCls.CampoOrdena
        oCls.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oCls.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oCls.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' VB compares a string to Nothing as if it were the empty string, so a blank or
        ' spaces-only box counts as no search.
        If Trim(txtBusqueda.Text) = Nothing Then
            oDataSet = oCls.Selecciona(False)
        Else
            ' The search column comes from the dropdown's selected position, resolved by
            ' ComboSeleccion.
            oCls.CampoBusca = oCls.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oCls.ValorBusca = Trim(txtBusqueda.Text)
            oDataSet = oCls.SeleccionaBusca(False)
        End If

        If oCls.Err Then
            DisplayError(Me, oCls.ErrorStr, False)
        Else
            'Bindeamos los datos con el Grid
            DGDatos.DataSource = oDataSet

            ' Binding can fail, for example when a narrower filter leaves fewer pages than
            ' CurrentPageIndex expects. The catch then returns to the first page and binds again.
            Try
                'Habilitamos el checkbox de paginación
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is written only when rows came back. With no rows, the grid is
                ' unbound so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oCls = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a clicked column and toggles the direction. The first click on a column gives ASC
    ''' and stores its expression in lblSort. A second click on the same column matches lblSort, so
    ''' it gives DESC and clears lblSort, and a third click goes back to ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oCls As New PasilloCajon_Class
        Dim oDataSet As DataSet

        'Lableamos el Campo de Ordenamiento 

        Select Case _CampoOrdena
            Case "IDBodega"
                oCls.CampoOrdena = "P.IDBodega"
            Case "IDAreaCajon"
                oCls.CampoOrdena = "P.IDAreaCajon"
            Case "Nombre"
                oCls.CampoOrdena = "P.Nombre"
            ' Expressions other than the three listed pass through without the P. prefix.
            Case Else
                oCls.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oCls.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oCls.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless refreshGrid reapplies this sort after paging, filtering or
        ' toggling the checkbox.
        ViewState("CampoOrdena") = oCls.CampoOrdena
        ViewState("TipoOrdena") = oCls.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            oDataSet = oCls.Selecciona(False)
        Else
            oCls.CampoBusca = oCls.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oCls.ValorBusca = Trim(txtBusqueda.Text)
            oDataSet = oCls.SeleccionaBusca(False)
        End If

        If oCls.Err Then
            DisplayError(Me, oCls.ErrorStr, False)
        Else
            'Bindeamos los datos con el Grid
            DGDatos.DataSource = oDataSet
            Try
                'Habilitamos el checkbox de paginación
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oCls = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Once IniciaPaginacion has been given the checkbox, the grid's AllowPaging follows the box's
    ''' Checked state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Search and paging setup run only if the search combo loaded without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oCls As New PasilloCajon_Class

        oCls.ComboBusqueda(ddlBusqueda, False)
        If oCls.Err Then
            DisplayError(Me, oCls.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If

        oCls = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. Failing the page check redirects away, and the add button shows only
    ''' when the extra check with argument 2 also passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim clsSeguridad As New Seguridad_Class

        If Page.IsPostBack Then clsSeguridad.EliminaCookie(Page)
        If Not clsSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 106) Then
            ' Response.Redirect with one argument ends the response, so Page_Load does not go on
            ' to fill the grid.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Revisa el permiso del control para la Alta
            cmdAlta.Visible = clsSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 106, 2)
        End If

        clsSeguridad = Nothing
    End Sub

#Region "Page"
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método.
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Validamos primero los permisos

        ValidaPermisos()

        ' Only the first request loads data. Postbacks keep the grid from view state until an
        ' event handler rebuilds it.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            'Iniciamos los campos del Grid
            IniciaCamposGrid()

            'Poblamos el grid
            refreshGrid()
        End If
    End Sub

#End Region

#Region "Datagrid"

    ''' <summary>
    ''' Passes the column's SortExpression to the overload that toggles direction and saves the
    ''' sort.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

#End Region

#Region "Búsqueda"

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebuilt only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new index must be set before rebinding. If it is past the last page, refreshGrid
        ' falls back to page 0.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' This keeps the last column sort, so a column sort chosen earlier is kept when the page
        ' changes.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Turns paging off while a search term is present and back on when the box is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

#End Region

#Region "Paginación"
    ''' <summary>
    ''' Applies the checkbox to AllowPaging before rebinding, so the new setting is used and then
    ''' saved by refreshGrid.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
#End Region

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count at that point is the number of rows
    ''' shown. With paging on, that is only the current page's rows.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

End Class
