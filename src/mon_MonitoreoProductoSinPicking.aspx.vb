' Lists, in a DataGrid, the products that Producto_Class returns for its SinPasilloSurtido query,
' filtered by company, warehouse and optional product attributes. On the first request the page
' checks permissions, takes the company from the session, and takes the warehouse and filters from
' the query string; it fills the grid only when a warehouse is given. Later postbacks from the
' filter button, column sorting, page changes and the paging checkbox all go through AplicaFiltro.
' AplicaFiltro refreshes the filter name boxes, then calls a refreshGrid overload, which builds
' the query object and hands it to Grid. The sort column and direction persist in ViewState, while
' lblSort holds the last sort key clicked so that a second click on it reverses the order.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoProductoSinPicking
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método.
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Subrutinas y Funciones"

    ''' <summary>
    ''' Runs the query described by the already-filled Producto_Class and binds the result to
    ''' DGDatos, or shows the object's error text instead when Err is set after Selecciona.
    ''' </summary>
    Private Sub Grid(ByVal _Producto As Producto_Class)
        Dim ds As DataSet = _Producto.Selecciona(Producto_Class.TipoConsulta.SinPasilloSurtido)

        If _Producto.Err Then
            Common_Class.DisplayError(Me, _Producto.ErrorStr)
        Else
            DGDatos.DataSource = ds
            ' DataBind can throw when the kept CurrentPageIndex is past the new page count. For
            ' example, the user is on page 5, and a narrower filter leaves 2 pages. The catch then
            ' rebinds from the first page.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' With no rows left after either bind, the grid is rebound to Nothing, so no stale
                ' data remains.
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ' The DataSet is released here on both the error and the success path, once binding no
        ' longer needs it.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' This keeps the last column sort (the default ascending key until one is chosen), so a
    ''' filter, page change or paging toggle keeps any column sort the user chose.
    ''' </summary>
    Private Sub refreshGrid()

        Dim _Producto As New Producto_Class, dsDatos As DataSet

        _Producto.CampoOrdena = "P.IDCompania, P.IDProducto"
        ' lblSort gets the default key only while no sort has been chosen, so a later click on a
        ' column whose key equals this text starts in descending order.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Producto.CampoOrdena
        _Producto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Producto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Producto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' CLng throws on empty or non-numeric text, so the warehouse and company boxes must hold
        ' numbers before any refresh.
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))


        _Producto.IDCompania = CLng(txtIDCompania.Text)
        _Producto.IDBodega = CLng(txtIDBodega.Text)
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        ' In VB an empty string compares equal to Nothing, so blank filter boxes leave the
        ' matching property unset and add no filter.
        If txtIDTipoProducto.Text <> Nothing Then _Producto.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        If txtIDDivisionProducto.Text <> Nothing Then _Producto.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        If txtIDGrupoProducto.Text <> Nothing Then _Producto.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        If txtIDFamiliaProducto.Text <> Nothing Then _Producto.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        If txtIDLineaVenta.Text <> Nothing Then _Producto.IDLineaVenta = CInt(txtIDLineaVenta.Text)
        If txtIDProducto.Text <> Nothing Then _Producto.IDProducto = Trim(txtIDProducto.Text)

        Grid(_Producto)

        _Producto = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Applies a new column sort and stores it so later refreshes without a key keep it. The filter
    ''' steps that follow match the other overload.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _Producto As New Producto_Class, dsDatos As DataSet

        ' Three known keys map to P-prefixed columns. Any other key is used verbatim only if it
        ' exactly equals some grid column's SortExpression; otherwise the default company and
        ' product order is used.
        Select Case _CampoOrdena
            Case "Nombre"
                _Producto.CampoOrdena = "P.Nombre"
            Case "IDTipoProducto"
                _Producto.CampoOrdena = "P.IDTipoProducto"
            Case "IDLineaVenta"
                _Producto.CampoOrdena = "P.IDLineaVenta"
            Case Else
                If EsExpresionOrdenGrid(_CampoOrdena) Then
                    _Producto.CampoOrdena = _CampoOrdena
                Else
                    _Producto.CampoOrdena = "P.IDCompania, P.IDProducto"
                End If
        End Select
        ' The comparison uses the raw key, not the mapped column. For example, clicking Nombre
        ' with lblSort empty gives ASC and sets lblSort to Nombre; clicking it again gives DESC
        ' and clears lblSort; a third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Producto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Producto.TipoOrdena = "ASC"
        End If
        ' Saving the mapped column and direction lets refreshGrid() reuse them on filter, page and
        ' paging postbacks.
        ViewState("CampoOrdena") = _Producto.CampoOrdena
        ViewState("TipoOrdena") = _Producto.TipoOrdena

        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        _Producto.IDCompania = CLng(txtIDCompania.Text)
        _Producto.IDBodega = CLng(txtIDBodega.Text)
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        If txtIDTipoProducto.Text <> Nothing Then _Producto.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        If txtIDDivisionProducto.Text <> Nothing Then _Producto.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        If txtIDGrupoProducto.Text <> Nothing Then _Producto.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        If txtIDFamiliaProducto.Text <> Nothing Then _Producto.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        If txtIDLineaVenta.Text <> Nothing Then _Producto.IDLineaVenta = CInt(txtIDLineaVenta.Text)
        If txtIDProducto.Text <> Nothing Then _Producto.IDProducto = Trim(txtIDProducto.Text)

        Grid(_Producto)

        _Producto = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Returns True only for a non-empty key that matches a column's SortExpression with an
    ''' ordinal, case-sensitive comparison, so keys not defined on the grid never reach the query's
    ''' sort.
    ''' </summary>
    Private Function EsExpresionOrdenGrid(ByVal _CampoOrdena As String) As Boolean
        If String.IsNullOrEmpty(_CampoOrdena) Then Return False
        For Each col As DataGridColumn In DGDatos.Columns
            If String.Equals(col.SortExpression, _CampoOrdena, StringComparison.Ordinal) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Refreshes each description box from its ID box, then refreshes the grid. A sort key is
    ''' passed only by the sort event; every other caller keeps the stored sort.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If txtIDTipoProducto.Text <> Nothing Then
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(SSi(txtIDTipoProducto.Text, Nothing, txtIDTipoProducto.Text)))
        Else
            txtNombreTipo.Text = Nothing
        End If

        If txtIDDivisionProducto.Text <> Nothing Then
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDDivisionProducto.Text, Nothing, txtIDDivisionProducto.Text)), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            txtNombreDivision.Text = Nothing
        End If

        If txtIDGrupoProducto.Text <> Nothing Then
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDGrupoProducto.Text, Nothing, txtIDGrupoProducto.Text)), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            txtNombreGrupo.Text = Nothing
        End If

        If txtIDFamiliaProducto.Text <> Nothing Then
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDFamiliaProducto.Text, Nothing, txtIDFamiliaProducto.Text)), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            txtNombreFamilia.Text = Nothing
        End If


        If txtIDLineaVenta.Text <> Nothing Then
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDLineaVenta.Text, Nothing, txtIDLineaVenta.Text)), EntidadABC_Class.Entidad.LineaVenta)
        Else
            txtNombreLineaVenta.Text = Nothing
        End If


        If txtIDProducto.Text <> Nothing Then
            ' The product name is looked up with the company ID and the trimmed product code, so
            ' the company box must be numeric here too.
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If


        ' An empty sort expression also compares equal to Nothing here and takes the refreshGrid()
        ' path, which keeps the last column sort.
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

    End Sub

    ''' <summary>
    ''' Runs only on the first request. Without an IDBodega query value the filter boxes stay empty
    ''' and no grid query runs.
    ''' </summary>
    Private Sub Inicializa()
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")

        ' Each filter ID comes from its own query-string key and is converted with CInt even when
        ' absent, so a non-numeric value in any of these keys throws here.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            txtIDProducto.Text = Page.Request.QueryString.Get("IDProd")

            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)

            txtIDTipoProducto.Text = Page.Request.QueryString.Get("IDTipoProd")
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(SSi(txtIDTipoProducto.Text, Nothing, txtIDTipoProducto.Text)))

            txtIDDivisionProducto.Text = Page.Request.QueryString.Get("IDDivisionProducto")
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDDivisionProducto.Text, Nothing, txtIDDivisionProducto.Text)), EntidadABC_Class.Entidad.DivisionProducto)

            txtIDGrupoProducto.Text = Page.Request.QueryString.Get("IDGrupoProducto")
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDGrupoProducto.Text, Nothing, txtIDGrupoProducto.Text)), EntidadABC_Class.Entidad.GrupoProducto)

            txtIDFamiliaProducto.Text = Page.Request.QueryString.Get("IDFamiliaProducto")
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDFamiliaProducto.Text, Nothing, txtIDFamiliaProducto.Text)), EntidadABC_Class.Entidad.FamiliaProducto)

            txtIDLineaVenta.Text = Page.Request.QueryString.Get("IDLinVenta")
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(SSi(txtIDLineaVenta.Text, Nothing, txtIDLineaVenta.Text)), EntidadABC_Class.Entidad.LineaVenta)

            refreshGrid()
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, before any other page work.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' On a postback the security cookie is removed through Seguridad_Class before the access
        ' check.
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        ' Access depends on the user name, the role stored in the session and the three fixed
        ' arguments. The default Response.Redirect ends the response, so the rest of the page does
        ' not run for a denied user.
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 4, 66) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub

#End Region

#Region " Eventos de la Página "
    ''' <summary>
    ''' Permissions are checked before the first-load setup, so a denied user never reaches the
    ''' query-string handling.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' DataGrid does not move to the new page by itself, so the index is set before the rebind
        ' in AplicaFiltro.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count is the number of rows on
                ' the current page, not the total. The grid needs at least three columns for these
                ' cells.
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' The paging setting follows the checkbox, and the grid is requeried so that the change
        ' takes effect with the current filters and sort.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub
#End Region


End Class
