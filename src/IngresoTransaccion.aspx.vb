''' <summary>
''' Code-behind for a page that lists income/transaction-type pairs in a data grid, with sorting, an
''' optional search filter and switchable paging. Page_Load checks permissions on every request;
''' only on the first request does it set up the search controls and paging and bind the grid. Later
''' events change state and then rebind through refreshGrid. The sort field and direction live in
''' ViewState, so rebinding after paging or filtering keeps the chosen order. lblUsuario holds the
''' user name, which is passed as the key when search and paging choices are loaded and saved.
''' </summary>
Public Class IngresoTransaccion
    Inherits System.Web.UI.Page


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

#End Region
   
    ''' <summary>
    ''' Rebinds with the saved sort, or with the default two-column ascending order when nothing is
    ''' saved yet. lblSort is set to the default only in that case, so a column-header sort toggle
    ''' is not overwritten.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _IngresoTransaccion As New IngresoTransaccion_Class
        
        _IngresoTransaccion.CampoOrdena = "IT.IDTipoIngreso, IT.IDTipoTransaccion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _IngresoTransaccion.CampoOrdena
        _IngresoTransaccion.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _IngresoTransaccion.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _IngresoTransaccion.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Se revisa si Hay FIltros
        Dim mydataset As DataSet
        ' Trim returns an empty string for blank input, and VB compares a string to Nothing as if
        ' it were empty, so whitespace-only text counts as no filter.
        If Trim(txtBusqueda.Text) = Nothing Then
            mydataset = _IngresoTransaccion.Selecciona
        Else
            ' The dropdown's selected index picks the search field from ComboSeleccion, so the
            ' list order must match the one filled by ComboBusqueda.
            _IngresoTransaccion.CampoBusca = _IngresoTransaccion.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _IngresoTransaccion.ValorBusca = Trim(txtBusqueda.Text)
            mydataset = _IngresoTransaccion.SeleccionaBusca
        End If

        If _IngresoTransaccion.Err Then
            DisplayError(Me, _IngresoTransaccion.ErrorStr, False)
        Else
            DGDatos.DataSource = mydataset
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception
                ' Binding fails when CurrentPageIndex is past the last page, for example on page 5
                ' after a filter leaves two pages. Resetting to page 0 lets the second bind
                ' succeed.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Paging state is saved only when rows came back. An empty result is rebound with
                ' no source so the grid shows no stale rows.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        _IngresoTransaccion = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _IngresoTransaccion As New IngresoTransaccion_Class
        Dim mydataset As DataSet

        ' Maps grid sort expressions to table-qualified columns. Unknown expressions go to the
        ' query as they are.
        Select Case _CampoOrdena 
            Case "IDTipoIngreso"
                _IngresoTransaccion.CampoOrdena = " IT.IDTipoIngreso" 
            Case "NombreTipoIngreso"
                _IngresoTransaccion.CampoOrdena = " TI.Nombre"
            Case "IDTipoTransaccion"
                _IngresoTransaccion.CampoOrdena = " IT.IDTipoTransaccion" 
            Case "NombreTipoTransaccion"
                _IngresoTransaccion.CampoOrdena = " TT.Nombre"
            Case Else
                _IngresoTransaccion.CampoOrdena = _CampoOrdena
        End Select           

        ' lblSort keeps the raw expression of the last ascending sort. The first click on
        ' NombreTipoIngreso sorts ASC and stores it. A second click matches, clears the label and
        ' sorts DESC. A third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _IngresoTransaccion.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _IngresoTransaccion.TipoOrdena = "ASC"
        End If
        ' The mapped field, not the raw expression, is saved, so the parameterless refreshGrid can
        ' reuse it directly.
        ViewState("CampoOrdena") = _IngresoTransaccion.CampoOrdena
        ViewState("TipoOrdena") = _IngresoTransaccion.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            mydataset = _IngresoTransaccion.Selecciona
        Else
            _IngresoTransaccion.CampoBusca = _IngresoTransaccion.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _IngresoTransaccion.ValorBusca = Trim(txtBusqueda.Text)
            mydataset = _IngresoTransaccion.SeleccionaBusca
        End If

        If _IngresoTransaccion.Err Then
            DisplayError(Me, _IngresoTransaccion.ErrorStr, False)
        Else
            DGDatos.DataSource = mydataset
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
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        _IngresoTransaccion = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        ' AllowPaging follows the checkbox value that IniciaPaginacion restores.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim _IngresoTransaccion As New IngresoTransaccion_Class

        ' Search and paging settings are restored only if the dropdown was filled without error.
        _IngresoTransaccion.ComboBusqueda(ddlBusqueda)

        If _IngresoTransaccion.Err Then
            DisplayError(Me, _IngresoTransaccion.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        _IngresoTransaccion = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim permisos As New Seguridad_Class
        ' EliminaCookie is called on every postback before the access check.
        If Page.IsPostBack Then
            permisos.EliminaCookie(Page)
        End If

        If Not (permisos.Valida(User.Identity.Name, Session("Rol"), 1, 5, 189)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The button is shown only when the extra argument passed to the same check also
            ' succeeds.
            cmdAlta.Visible = permisos.Valida(User.Identity.Name, Session("Rol"), 1, 5, 189, 2)
        End If
        permisos = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, including postbacks, so access is checked before any event
        ' handler runs.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' Must come before refreshGrid, which reads the search dropdown, the search text and
            ' AllowPaging.
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim esValido As Boolean

        ' The grid is reloaded only when EscribeBusqueda returns True.
        esValido = EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text)

        If esValido Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page must be set before rebinding, because refreshGrid binds to
        ' CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is turned off while a search term is present and turned back on when the term is
        ' blank.
        If Trim(txtBusqueda.Text) = Nothing Then
            'No HAY Busqueda
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' AllowPaging follows the checkbox, then the grid is rebound. refreshGrid saves the new
        ' paging state when rows are returned.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            ' The footer is bound after the data rows, so Items.Count is the number of rows on the
            ' current page, not the total when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()

        End Select
    End Sub

End Class
