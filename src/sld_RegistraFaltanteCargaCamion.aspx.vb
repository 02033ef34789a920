''' <summary>
''' Shows, in a pageable and sortable grid, the shipment detail rows from a FaltanteCarga query,
''' filtered by warehouse, company, dock and shipment. On first load the filters come from the query
''' string and session. The grid is filled only if warehouse, dock or shipment was given. Postbacks
''' from the filter button, a page change or the paging checkbox reload through refreshGrid(), and
''' header clicks go through the overload that takes a sort expression. Both overloads build a
''' DetalleEmbarque_Class and pass it to Grid, which runs the query and binds the result. The chosen
''' column sort is kept in ViewState, and lblSort remembers the last sorted column so that a second
''' click on it reverses the order.
''' </summary>
Public Class sld_RegistraFaltanteCargaCamion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAnden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEmbarque As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    'El Diseñador de Web Forms necesita esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Completes the filters on the caller's object, refreshes the warehouse and dock names shown
    ''' beside their IDs, runs the query, and either binds the result or shows the object's error
    ''' text.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleEmbarque As DetalleEmbarque_Class)
        _DetalleEmbarque.IDBodega = txtIDBodega.Text
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        _DetalleEmbarque.IDCompania = txtIDCompania.Text

        ' In VB a string compared with Nothing also counts as equal when it is empty, so an empty
        ' dock box leaves IDAnden unset on the object and clears the dock name.
        If Not txtIDAnden.Text = Nothing Then
            _DetalleEmbarque.IDAnden = txtIDAnden.Text
            txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)
        Else
            txtNombreAnden.Text = Nothing
        End If

        If Not txtIDEmbarque.Text = Nothing Then
            ' Spaces typed around the shipment ID are dropped before it is used as a filter.
            _DetalleEmbarque.IDEmbarque = Trim(txtIDEmbarque.Text)
        End If

        Dim _DataSet As DataSet = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.FaltanteCarga)

        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            DGDatos.DataSource = _DataSet
            ' The first bind can fail when CurrentPageIndex is past the last page of the new
            ' result, for example page 5 kept after a filter that returns two pages. The Catch
            ' moves back to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' If there are rows, the user, page path and paging choice go to
                ' EscribePaginacion. If there are none, the grid is rebound with no source.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        _DetalleEmbarque = Nothing
        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reloads using the sort saved in ViewState. With no saved sort it uses the default
    ''' multi-column ascending order. Grid sets IDBodega again, so the value set here only matters
    ''' before that call.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        ' This default list is stored in lblSort, so the first header click after a filter never
        ' matches it and always sorts ascending while no column sort was chosen.
        _DetalleEmbarque.CampoOrdena = "DE.IDBodega, DE.IDAnden, DE.IDEmbarque, DE.IDDetalleEmbarque"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DetalleEmbarque.CampoOrdena

        _DetalleEmbarque.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleEmbarque.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleEmbarque.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        _DetalleEmbarque.IDBodega = txtIDBodega.Text

        Grid(_DetalleEmbarque)

        _DetalleEmbarque = Nothing

    End Sub

    ''' <summary>
    ''' Handles a header click. The four known expressions are mapped to DE-qualified columns, and
    ''' any other expression passes through unchanged. Clicking IDEmbarque twice traces as follows.
    ''' First click: lblSort differs, so the sort is ASC and lblSort becomes "IDEmbarque". Second
    ''' click: it matches, so the sort is DESC and lblSort is cleared. A third click is ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        Select Case _CampoOrdena
            Case "IDAnden"
                _DetalleEmbarque.CampoOrdena = "DE.IDAnden"
            Case "IDEmbarque"
                _DetalleEmbarque.CampoOrdena = "DE.IDEmbarque"
            Case "IDEstadoEmbarque"
                _DetalleEmbarque.CampoOrdena = "DE.IDEstadoEmbarque"
            Case "Observacion"
                _DetalleEmbarque.CampoOrdena = "DE.Observacion"
            Case Else
                _DetalleEmbarque.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression, not the mapped column, so the comparison is against
        ' what the grid sends.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleEmbarque.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleEmbarque.TipoOrdena = "ASC"
        End If
        ' Saved so that later filter, page or paging reloads keep this column and direction.
        ViewState("CampoOrdena") = _DetalleEmbarque.CampoOrdena
        ViewState("TipoOrdena") = _DetalleEmbarque.TipoOrdena

        Grid(_DetalleEmbarque)

        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Runs only on first load. Fills the filter boxes from the query string and the company from
    ''' the session keys Cia and CiaDesc.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        If Not txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        End If

        txtIDCompania.Text = Session.Item("Cia")
        txtNombreCompania.Text = Session.Item("CiaDesc")

        txtIDAnden.Text = Me.Page.Request.QueryString.Get("IDAnden")
        If Not txtIDAnden.Text = Nothing Then
            txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)
        Else
            txtNombreAnden.Text = Nothing
        End If

        txtIDEmbarque.Text = Me.Page.Request.QueryString.Get("IDEmbarque")

        ' A company alone is not enough to load the grid. At least one of warehouse, dock or
        ' shipment must be present.
        If txtIDBodega.Text <> Nothing Or txtIDAnden.Text <> Nothing Or txtIDEmbarque.Text <> Nothing Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' On postbacks, EliminaCookie is called first. Then the user name and session role are checked
    ''' with fixed arguments, and a failed check redirects away from the page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 61) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' The permission check comes before any other work on every request. lblUsuario is set only on
    ''' first load, and Grid later reads it from the label on postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            Inicializa()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The page change reloads with the last column sort, and also resets lblSort while no column sort was chosen.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Switches AllowPaging to match the checkbox, then reloads so the grid shows either pages or
    ''' the whole result at once.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

End Class
