''' <summary>
''' Web Forms page that lists station configuration records in a DataGrid for the signed-in user,
''' with a search filter, column sorting and optional paging. Page_Load checks access on every
''' request and, on the first request only, fills the search combo, restores the saved search and
''' paging settings, and binds the grid. The sort, page, filter and paging-checkbox events all go
''' through one of the two refreshGrid overloads. Each overload builds a ConfiguracionEstacion_Class
''' query object and passes it to Grid, which fetches the rows and binds them. The sort column and
''' direction are kept across postbacks in ViewState, and lblSort holds the last column clicked so
''' that a second click reverses the order.
''' </summary>
Public Class ConfiguracionEstacion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Seccion de Grid"
    'Sección de grid
    Private Sub Grid(ByVal _ConfiguracionEstacion As ConfiguracionEstacion_Class)

        Dim odtsDatos As DataSet

        ' Trim of blank or whitespace-only text gives "", which VB treats as equal to Nothing, so
        ' an empty search box loads all rows instead of running a filtered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            odtsDatos = _ConfiguracionEstacion.Selecciona
        Else
            _ConfiguracionEstacion.CampoBusca = ddlBusqueda.SelectedValue
            _ConfiguracionEstacion.ValorBusca = Trim(txtBusqueda.Text)
            odtsDatos = _ConfiguracionEstacion.SeleccionaBusca
        End If

        ' On a data error the grid is not rebound, so it keeps its previous contents while the
        ' error is shown.
        If _ConfiguracionEstacion.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionEstacion.ErrorStr, False)
            Exit Sub
        End If

        DGDatos.DataSource = odtsDatos


        ' DataBind can throw when CurrentPageIndex is past the last page of the new data, for
        ' example when page 3 was shown and a filter leaves one page. The Catch resets to the
        ' first page and binds again.
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' EscribePaginacion is called only when rows are shown. An empty result is rebound to
            ' Nothing so the grid renders without stale rows.
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Default refresh, used on first load and by paging, filtering and the checkbox. It sorts by
    ''' CE.IDBodega then CE.IDEstacion ascending unless ViewState holds a column sort.
    ''' </summary>
    Private Sub refreshGrid()

        Dim _ConfiguracionEstacion As New ConfiguracionEstacion_Class
        _ConfiguracionEstacion.IDUsuario = User.Identity.Name
        _ConfiguracionEstacion.CampoOrdena = "CE.IDBodega,CE.IDEstacion"
        ' lblSort is seeded with the combined default expression, which no column click matches,
        ' so the first click on any column sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _ConfiguracionEstacion.CampoOrdena
        _ConfiguracionEstacion.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _ConfiguracionEstacion.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _ConfiguracionEstacion.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_ConfiguracionEstacion)
        _ConfiguracionEstacion = Nothing

    End Sub

    ''' <summary>
    ''' Column-click refresh. The two known sort expressions get the CE. prefix, and any other
    ''' expression is passed through as it is. Example: clicking IDEstacion gives ASC and sets
    ''' lblSort to "IDEstacion"; clicking it again gives DESC and clears lblSort, so a third click
    ''' is ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _ConfiguracionEstacion As New ConfiguracionEstacion_Class

        _ConfiguracionEstacion.IDUsuario = User.Identity.Name

        Select Case _CampoOrdena
            Case "IDBodega" : _ConfiguracionEstacion.CampoOrdena = "CE.IDBodega"
            Case "IDEstacion" : _ConfiguracionEstacion.CampoOrdena = "CE.IDEstacion"
            Case Else : _ConfiguracionEstacion.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _ConfiguracionEstacion.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _ConfiguracionEstacion.TipoOrdena = "ASC"
        End If
        ' Stored so that later default refreshes keep this column and direction.
        ViewState("CampoOrdena") = _ConfiguracionEstacion.CampoOrdena
        ViewState("TipoOrdena") = _ConfiguracionEstacion.TipoOrdena

        Grid(_ConfiguracionEstacion)

        _ConfiguracionEstacion = Nothing

    End Sub

    ''' <summary>
    ''' Sets chkPaginacion from the saved preference, then makes grid paging match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

#End Region

#Region " Inicia Grid y Permisos "

    Private Sub IniciaCamposGrid()

        Dim _ConfiguracionEstacion As New ConfiguracionEstacion_Class

        _ConfiguracionEstacion.ComboBusqueda(ddlBusqueda)
        If _ConfiguracionEstacion.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionEstacion.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        _ConfiguracionEstacion = Nothing

    End Sub


    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack = True Then _Seguridad.EliminaCookie(Page)
        ' When this check fails, the user is redirected, which ends the request. Otherwise a
        ' second check with an extra argument decides whether cmdAlta is shown.
        If _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 229) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 229, 2)
        End If

        _Seguridad = Nothing
    End Sub

#End Region

#Region " Page Load "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Access is checked before this test on every request, so a user without access is
        ' redirected before any postback event handler runs. lblUsuario is filled first because
        ' the search and paging helpers read the user name from it.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub
#End Region

#Region " Actualiza Grid Ordenado "
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
#End Region

#Region " Aplica Filtro de busqueda "

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If
    End Sub

#End Region

#Region " Navigacion en DataGrid "

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before the refresh, because Grid binds using
        ' CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' refreshGrid() without arguments keeps the last column sort, so any column
        ' sort is kept.
        refreshGrid()
    End Sub
#End Region

#Region " Paginacion "

    ''' <summary>
    ''' Blank search text turns paging on, and any other text turns it off.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Grid re-enables the checkbox before binding, so toggling it never leaves it disabled.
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

#Region "Diseño de celdas"

    ''' <summary>
    ''' The footer is bound after the item rows, so DGDatos.Items.Count is the number of rows on the
    ''' current page, not the total when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

#End Region

End Class
