' Lists records from BodegaCompaniaCajon_Class for the company in Session("Cia") in a DataGrid
' that can be sorted, paged and filtered. Page_Load checks permissions on every request. On the
' first load only, it sets up the search and paging controls for the user before the first bind.
' Every sort, page, filter and paging-toggle event ends in one of the two refreshGrid overloads,
' which share the sort column and direction through ViewState and the lblSort label.
Imports System.Web.UI.WebControls

Public Class BodegaCompaniaCajon
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents ddlBusqueda As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the column key of the last ascending sort, or is empty after a descending one. On
    ''' loads with no stored sort it holds the default ORDER BY list.
    ''' </summary>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the signed-in user name on the first load and kept across postbacks. Its text is
    ''' passed to the search and paging helpers along with the page path.
    ''' </summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region " VARIABLES "
    ''' <summary>
    ''' Rebuilds the grid with the sort stored in ViewState, or with the six-column default in
    ''' ascending order when nothing is stored. This is how filtering, paging and toggling paging
    ''' keep the user's last column sort.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _bc_clase As New BodegaCompaniaCajon_Class()
        Dim _Ds As DataSet
        _bc_clase.CampoOrdena = "BC.IDBodega, BC.IDCompania, BC.IDAreaCajon, BC.IDPasilloCajon, BC.IDLadoCajon, BC.IDCajon"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _bc_clase.CampoOrdena
        _bc_clase.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _bc_clase.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _bc_clase.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        _bc_clase.IDCompania = CLng(Session("Cia"))
        ' Blank or empty search text compares equal to Nothing in VB, so it loads every row for
        ' the company. Otherwise the dropdown's index picks the search field and the trimmed text
        ' is the search value.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            _Ds = _bc_clase.Selecciona
        Else
            _bc_clase.CampoBusca = _bc_clase.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            _bc_clase.ValorBusca = Trim(Me.txtBusqueda.Text)
            _Ds = _bc_clase.SeleccionaBusca
        End If
        ' On a data error the message is shown and the grid is not rebound.
        If _bc_clase.Err Then
            DisplayError(Me, _bc_clase.ErrorStr)
        Else
            Me.DGDatos.DataSource = _Ds
            ' A bind failure, such as a current page index past the last page after a filter
            ' shrinks the results, is retried once from page 0. A second failure is not caught
            ' here.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch _Err As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' Only a non-empty result calls EscribePaginacion. An empty result is rebound with
                ' no data source so the grid shows no rows.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), Me.chkPaginacion.Checked)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        _bc_clase = Nothing
    End Sub
    ''' <summary>
    ''' Maps the grid's sort expression to a qualified column and picks the direction. For example,
    ''' clicking IDCajon under the default sort gives lblSort "IDCajon" and ViewState " BC.IDCajon"
    ''' with "ASC". Clicking it again gives "DESC" and empties lblSort.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Ds As DataSet
        Dim _bc_clase As New BodegaCompaniaCajon_Class()
        Select Case _CampoOrdena
            Case "IDBodega"
                _bc_clase.CampoOrdena = " BC.IDBodega"
            Case "IDCompania"
                _bc_clase.CampoOrdena = " BC.IDCompania"
            Case "IDAreaCajon"
                _bc_clase.CampoOrdena = " BC.IDAreaCajon"
            Case "IDPasilloCajon"
                _bc_clase.CampoOrdena = " BC.IDPasilloCajon"
            Case "IDLadoCajon"
                _bc_clase.CampoOrdena = " BC.IDLadoCajon"
            Case "IDCajon"
                _bc_clase.CampoOrdena = " BC.IDCajon"
            ' Any other sort expression is passed to the data class unchanged.
            Case Else
                _bc_clase.CampoOrdena = _CampoOrdena
        End Select
        ' Clicking the same column twice sorts it descending and clears the label, so a third
        ' click sorts ascending again. The label holds the raw sort expression, which never
        ' equals the default multi-column list, so the first click on any column after a load
        ' is ascending.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _bc_clase.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _bc_clase.TipoOrdena = "ASC"
        End If
        ' Stored after the direction is chosen, so the parameterless refreshGrid repeats exactly
        ' this sort on later pages and filters.
        ViewState("CampoOrdena") = _bc_clase.CampoOrdena
        ViewState("TipoOrdena") = _bc_clase.TipoOrdena
        _bc_clase.IDCompania = CLng(Session("Cia"))
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            _Ds = _bc_clase.Selecciona
        Else
            _bc_clase.CampoBusca = _bc_clase.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            _bc_clase.ValorBusca = Trim(Me.txtBusqueda.Text)
            _Ds = _bc_clase.SeleccionaBusca
        End If
        If _bc_clase.Err Then
            DisplayError(Me, _bc_clase.ErrorStr)
        Else
            Me.DGDatos.DataSource = _Ds
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), Me.chkPaginacion.Checked)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        _bc_clase = Nothing
    End Sub
    ''' <summary>
    ''' IniciaPaginacion sets the checkbox for this user and page path first, and the grid's
    ''' AllowPaging then follows the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), Me.chkPaginacion)
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The search dropdown is filled before IniciaBusqueda receives it with the text box. If
    ''' filling fails, the error is shown and both search and paging setup are skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _bc_clase As New BodegaCompaniaCajon_Class()
        _bc_clase.ComboBusqueda(Me.ddlBusqueda)
        If _bc_clase.Err Then
            DisplayError(Me, _bc_clase.ErrorStr)
        Else
            IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), Me.ddlBusqueda, Me.txtBusqueda)
            InicializaPaginacion()
        End If
        _bc_clase = Nothing
    End Sub
#End Region

#Region " PERMISOS "
    ''' <summary>
    ''' Runs on every request, before anything else in Page_Load. Postbacks call EliminaCookie
    ''' first. A failed base check redirects to the invalid-access page. Otherwise the add button is
    ''' shown only if the further check with the extra argument also passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _security As New Seguridad_Class()
        If Me.Page.IsPostBack Then
            _security.EliminaCookie(Me.Page)
        End If
        If Not _security.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 109) Then
            Me.Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAlta.Visible = _security.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 109, 2)
        End If
        _security = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' lblUsuario must be filled before IniciaCamposGrid, because the helpers it calls read that
    ''' text. Postbacks skip this block and leave rebinding to the event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid is refreshed only when EscribeBusqueda returns True. Note that it receives the
    ''' dropdown's value, while refreshGrid reads the dropdown's index.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The index must be set before the rebind. The no-argument refresh keeps the last
        ' column sort, so changing page keeps any column sort the user picked.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' AllowPaging is set before the refresh so the rebind uses the new paging mode.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so with paging on, Items.Count is the number of
    ''' rows on the current page rather than the whole result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
