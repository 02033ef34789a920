' Lists the session company's containers in a DataGrid with search, column sorting and optional
' paging, after checking the user's access on every request. Page_Load validates permissions;
' then, on the first request only, it stores the user name in lblUsuario, fills the search
' controls and the paging checkbox, and binds the grid. Sort, page, filter and paging-toggle
' events all end in one of the two refreshGrid overloads, which query Contenedor_Class and rebind.
' Sort state crosses postbacks in ViewState and in lblSort. ViewState holds the mapped field and
' direction and is written only by the sorting overload. lblSort holds the raw expression last
' sorted ascending.
Imports System.Data

Partial Public Class Contenedor
    Inherits System.Web.UI.Page

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Rebinds with the sort saved in ViewState, or IDContenedor ascending when none is saved; used
    ''' for first load, paging, filtering and paging toggles.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsDatos As DataSet
        Dim lobjGeneral As New Contenedor_Class
        lobjGeneral.CampoOrdena = "IDContenedor"
        ' Every call of this overload keeps the last column sort (IDContenedor ascending until one
        ' is chosen), so paging, filtering or toggling paging keeps a column sort the user chose.
        ' A later click on IDContenedor then sorts descending while no column sort was chosen.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = lobjGeneral.CampoOrdena ' Valor Inicial de Ordenamiento
        lobjGeneral.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            lobjGeneral.CampoOrdena = CStr(ViewState("CampoOrdena"))
            lobjGeneral.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        lobjGeneral.IDCompania = Session("Cia")

        ' Trimming a blank box gives an empty string, which VB treats as equal to Nothing, so
        ' blank input loads the full list; otherwise the search field is taken from the
        ' Contenedor_Class combo list at the dropdown's selected index, so that list and
        ' ddlBusqueda must stay in the same order.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            dsDatos = lobjGeneral.Selecciona
        Else
            lobjGeneral.CampoBusca = lobjGeneral.ComboSeleccion(ddlBusqueda.SelectedIndex)
            lobjGeneral.ValorBusca = Trim(Me.txtBusqueda.Text)
            dsDatos = lobjGeneral.SeleccionaBusca
        End If

        ' On a query error only the message is shown and the grid is not rebound.
        If lobjGeneral.Err Then
            Common_Class.DisplayError(Me, lobjGeneral.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsDatos
            ' Binding can fail when CurrentPageIndex points past the last page of a smaller
            ' result, e.g. page 3 selected and then a filter leaves one page; the catch returns to
            ' the first page and binds again.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch exGrid As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' With rows shown, EscribePaginacion stores the paging choice under the user name
                ' and page path; with none, the grid is rebound with no data source.
                If Me.DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        lobjGeneral = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click: maps the sort expression to a query field, flips direction on a
    ''' repeated click and saves both in ViewState for later plain refreshes.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dsDatos As DataSet
        Dim lobjGeneral As New Contenedor_Class


        ' Inicializa los valores del grid
        Select Case _CampoOrdena
            Case "IDBodega"
                lobjGeneral.CampoOrdena = "C.IDBodega"
            Case "IDCompania"
                lobjGeneral.CampoOrdena = "C.IDCompania"
            Case "IDTipoContenedor"
                lobjGeneral.CampoOrdena = "C.IDTipoContenedor"
            Case "Nombre"
                lobjGeneral.CampoOrdena = "C.Nombre"
            Case Else
                lobjGeneral.CampoOrdena = _CampoOrdena
        End Select


        ' Si se seleccionó la misma columna, se ordena de manera contraria
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            lobjGeneral.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            lobjGeneral.TipoOrdena = "ASC"
        End If
        ' The stored field is the mapped one, such as C.Nombre, which the other overload assigns
        ' directly to CampoOrdena.
        ViewState("CampoOrdena") = lobjGeneral.CampoOrdena
        ViewState("TipoOrdena") = lobjGeneral.TipoOrdena

        lobjGeneral.IDCompania = Session("Cia")

        If Trim(Me.txtBusqueda.Text) = Nothing Then
            dsDatos = lobjGeneral.Selecciona
        Else
            lobjGeneral.CampoBusca = lobjGeneral.ComboSeleccion(ddlBusqueda.SelectedIndex)
            lobjGeneral.ValorBusca = Trim(Me.txtBusqueda.Text)
            dsDatos = lobjGeneral.SeleccionaBusca
        End If

        If lobjGeneral.Err Then
            Common_Class.DisplayError(Me, lobjGeneral.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dsDatos

            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch exGrid As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        lobjGeneral = Nothing
    End Sub

    ''' <summary>
    ''' Lets Common_Class set up the paging checkbox for this user and page, then makes AllowPaging
    ''' follow whatever state the checkbox is left in.
    ''' </summary>
    Private Sub InicializaPaginacion()
        ' Inicializa paginación
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' On a fill error, search and paging setup are both skipped. Must run before refreshGrid,
    ''' which reads the dropdown index and the search text.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim lobjGeneral As New Contenedor_Class

        lobjGeneral.ComboBusqueda(ddlBusqueda)
        If lobjGeneral.Err Then
            Common_Class.DisplayError(Me, lobjGeneral.ErrorStr, False)
        Else
            ' Inicializa controles de Búsqueda
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
            InicializaPaginacion()
        End If
        lobjGeneral = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. On failure the one-argument Response.Redirect ends the response, so
    ''' Page_Load's setup never runs; on success the extra argument decides whether cmdAlta is
    ''' shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim lobjSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            lobjSeguridad.EliminaCookie(Me.Page)
        End If

        If Not lobjSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 213) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAlta.Visible = lobjSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 213, 2)
        End If

        lobjSeguridad = Nothing
    End Sub 'EOP - ValidaPermisos 

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' lblUsuario keeps the user name across postbacks through view state and is the key passed
        ' to Common_Class for the search and paging settings.
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page is set before rebinding; the plain overload keeps the saved sort.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The grid is refreshed only when EscribeBusqueda returns True; refreshGrid then reads the
    ''' search values from the controls again.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' AllowPaging follows the checkbox before the rebind, so the new setting applies to this
    ''' render and refreshGrid then stores it.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer binds after all data rows, so Items.Count is the number of rows on the current
    ''' page, not of the whole result when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
