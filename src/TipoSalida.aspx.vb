''' <summary>
''' A Web Forms page that lists records in a data grid, with column sorting, a search filter and
''' optional paging. Page_Load checks permissions on every request, and on the first request it
''' fills the search combo, restores the paging setting and binds the grid. The sort, filter, page
''' and paging-checkbox events all rebind through refreshGrid. The sort column and direction persist
''' in ViewState, and lblSort holds the column last sorted ascending, so a second click on that
''' column switches it to descending.
''' </summary>
Public Class TipoSalida
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    '      No lo elimine o lo mueva.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid in the last column sort (IDTipoSalida ascending until one is chosen),
    ''' keeping the current search and page.
    ''' </summary>
    Private Sub refreshGrid()
        Dim connection As New TipoSalida_Class
        Dim dsDatos As DataSet

        connection.CampoOrdena = "IDTipoSalida"
        ' With no saved sort, lblSort is set to IDTipoSalida, so the first header click on that
        ' column sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = connection.CampoOrdena
        connection.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            connection.CampoOrdena = CStr(ViewState("CampoOrdena"))
            connection.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of blank or whitespace-only text gives an empty string, which VB treats as equal to
        ' Nothing, so such input runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then        'Si está vacío se hace la selección normal
            dsDatos = connection.Selecciona(False)
        Else
            ' The search column comes from the dropdown's selected index, not its value.
            connection.CampoBusca = connection.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            connection.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = connection.SeleccionaBusca(False)
        End If
        If connection.Err Then
            DisplayError(Me, connection.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos

            ' DataBind can throw when CurrentPageIndex lies beyond the pages of the new result,
            ' for example being on page 3 when a filter leaves one page. The catch resets to the
            ' first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' When there are rows, the paging choice is saved for this user and page. When
                ' there are none, the source is cleared so the grid binds empty.
                If DGDatos.Items.Count > 0 Then

                    EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        connection = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim connection As New TipoSalida_Class
        Dim dsDatos As DataSet

        connection.CampoOrdena = _CampoOrdena
        ' Clicking the same column twice toggles the order. Click Nombre and it sorts ASC with
        ' lblSort set to Nombre. Click again and it sorts DESC with lblSort cleared. A third click
        ' sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            connection.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            connection.TipoOrdena = "ASC"
        End If
        ' Saved so that later calls to refreshGrid() without an argument, from paging or
        ' filtering, keep this order.
        ViewState("CampoOrdena") = connection.CampoOrdena
        ViewState("TipoOrdena") = connection.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then        'Si está vacío se hace la selección normal
            dsDatos = connection.Selecciona(False)
        Else
            connection.CampoBusca = connection.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            connection.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = connection.SeleccionaBusca(False)
        End If
        If connection.Err Then
            DisplayError(Me, connection.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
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

                    EscribePaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        connection = Nothing
    End Sub


    Private Sub InicializaPaginacion()

        ' Restores the checkbox state for this user and page. AllowPaging then follows it.
        IniciaPaginacion(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        'La paginación puede ser permanente
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim CatTemp As New TipoSalida_Class

        'CONSULTA COMBOS BUSQUEDA
        CatTemp.ComboBusqueda(ddlBusqueda, False)
        ' If loading the search combo fails, search and paging initialization are both skipped.
        If CatTemp.Err Then
            DisplayError(Me, CatTemp.ErrorStr, False)
        Else

            IniciaBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()

        End If

        CatTemp = Nothing


    End Sub
    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class
        ' On every postback, EliminaCookie is called before the access check.
        If Page.IsPostBack Then
            seg.EliminaCookie(Page)
        End If
        ' A failed access check redirects away from the page. The same check with the extra
        ' argument 2 then decides whether cmdAlta is shown.
        If seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = seg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 124, 2)
        End If
        seg = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Setup and the first bind happen only on the first request. On postbacks the event
        ' handlers rebind the grid.
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' The new index must be set before refreshGrid, because binding uses the current page index.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        'Almacena el valor de la página a mostrar
        DGDatos.CurrentPageIndex = e.NewPageIndex

        'Y obtiene los datos
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then        'Si está vacío se hace la selección normal
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging is set before the refresh so the bind uses the new mode.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the item rows, so Items.Count is the number of rows on
                ' the current page, not the total when paging is on.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
