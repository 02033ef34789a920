' Lists the location configuration rows for the session's company in a DataGrid, with optional
' text search, column sorting and paging. Page_Load checks permissions on every request. On the
' first load it fills the search combo, applies the stored search and paging settings, and binds
' the grid. The sort is carried between requests in ViewState ("CampoOrdena", "TipoOrdena"), while
' lblSort holds the column last sorted ascending. Every rebind reads txtBusqueda and ddlBusqueda
' to choose between the full query and the search query.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ConfiguracionUbicacion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid with the last column sort (the default ascending sort over every key column
    ''' until one is chosen) and stores that default sort in lblSort while no column sort was chosen.
    ''' </summary>
    Private Sub refreshGrid()

        Dim campos As New ConfiguracionUbicacion_Class
        Dim dsDatos As DataSet

        campos.CampoOrdena = "CU.IDBodega, CU.IDCompania, CU.IDTipoIngreso, CU.IDTipoContenedor, " & _
                             "CU.IDEstadoArmado, CU.IDEstadoCalidad, CU.IDUsoUbicacion"
        ' Because lblSort receives the whole seven-column list, a first header click such as
        ' "IDBodega" never equals it, so that click always sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = campos.CampoOrdena
        campos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            campos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            campos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        campos.IDCompania = CType(Session("Cia"), Long)
        ' Trim of an empty or blank box gives "", which VB treats as equal to Nothing, so
        ' whitespace-only input runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = campos.Selecciona()
        Else
            ' The combo's position, not its value, is handed to ComboSeleccion to pick the column
            ' searched.
            campos.CampoBusca = campos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            campos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = campos.SeleccionaBusca()
        End If

        If campos.Err Then
            Common_Class.DisplayError(Me, campos.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos

            ' If DataBind throws, for example because a narrower search leaves CurrentPageIndex
            ' past the last page, the grid drops back to page 0 and binds again.
            Try
                With chkPaginacion
                    .Enabled = True
                End With
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' When rows are shown, the current paging choice is saved for this user and page
                ' path. When none are shown, the grid is unbound so it renders empty. None of this
                ' runs when the query reported an error.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        campos = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by one header column. Known sort expressions are qualified with the CU alias, and any
    ''' other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim campos As New ConfiguracionUbicacion_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                campos.CampoOrdena = "CU.IDBodega"
            Case "IDCompania"
                campos.CampoOrdena = "CU.IDCompania"
            Case "IDTipoIngreso"
                campos.CampoOrdena = "CU.IDTipoIngreso"
            Case "IDTipoContenedor"
                campos.CampoOrdena = "CU.IDTipoContenedor"
            Case "IDEstadoArmado"
                campos.CampoOrdena = "CU.IDEstadoArmado"
            Case "IDEstadoCalidad"
                campos.CampoOrdena = "CU.IDEstadoCalidad"
            Case "IDUsoUbicacion"
                campos.CampoOrdena = "CU.IDUsoUbicacion"
            Case Else
                campos.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice flips the order. For example, IDBodega sorts ASC and
        ' lblSort becomes "IDBodega". A second click matches, so the order is DESC and lblSort is
        ' cleared. A third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            campos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            campos.TipoOrdena = "ASC"
        End If
        ' Storing the qualified column and order lets later paging, filter and checkbox rebinds
        ' through refreshGrid() keep this order.
        ViewState("CampoOrdena") = campos.CampoOrdena
        ViewState("TipoOrdena") = campos.TipoOrdena

        campos.IDCompania = CType(Session("Cia"), Long)
        If Trim(txtBusqueda.Text) = Nothing Then

            dsDatos = campos.Selecciona()
        Else

            campos.CampoBusca = campos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            campos.ValorBusca = Trim(txtBusqueda.Text)

            dsDatos = campos.SeleccionaBusca()
        End If

        If campos.Err Then

            Common_Class.DisplayError(Me, campos.ErrorStr, False)

        Else

            DGDatos.DataSource = dsDatos

            Try
                With chkPaginacion
                    .Enabled = True
                End With
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        campos = Nothing
    End Sub
    ''' <summary>
    ''' After Common_Class.IniciaPaginacion has run with the checkbox, grid paging simply follows
    ''' its checked state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()

        Dim _Controles As New ConfiguracionUbicacion_Class

        _Controles.ComboBusqueda(ddlBusqueda)

        ' The stored search and paging settings are applied only when the search combo was filled
        ' without error.
        If _Controles.Err Then

            Common_Class.DisplayError(Me, _Controles.ErrorStr, False)

        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        _Controles = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim cPermisos As New Seguridad_Class

        ' On postback the cookie is removed through EliminaCookie before the rights are checked
        ' again.
        If Page.IsPostBack Then
            cPermisos.EliminaCookie(Page)
        End If

        'Validamos que tenga el derecho de consulta sobre la página
        If cPermisos.Valida(User.Identity.Name, CType(Session("Rol"), Integer), _
                            TiposPermisos.Consulta, TipoSubMenu.Configuracion, Paginas.ConfiguracionUbicacion) Then

            'Validamos qué tipo de alta puede realizar
            cmdAlta.Visible = cPermisos.Valida(User.Identity.Name, CType(Session("Rol"), Integer), _
                                                  TiposPermisos.Consulta, TipoSubMenu.Configuracion, Paginas.ConfiguracionUbicacion, TiposPermisos.Alta)
        Else
            ' Users without the consult right are sent away. Response.Redirect ends the current
            ' response by default, so nothing after it runs for them.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        cPermisos = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' Only the first request loads the grid. Postbacks rebind through the event handlers
        ' below.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True for the chosen column and
        ' text.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding. refreshGrid() then reuses the sort
        ' stored in ViewState, so the order is kept across pages.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A blank search turns paging on, and any search text turns it off.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' The checkbox state drives AllowPaging before the rebind, so toggling it takes effect
        ' immediately.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' The footer shows "Registros:" and the number of rows in the grid's Items. With
            ' paging on, that is the number of rows on the current page only.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
