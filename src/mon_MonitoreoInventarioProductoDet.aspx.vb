''' <summary>
''' Shows a sortable, pageable grid of inventory for one warehouse, company and product, optionally
''' narrowed to one quality state, with every filter taken from the query string on first load.
''' Page_Load checks permissions on every request. On the first request it fills the text boxes
''' through Inicializa and then binds through refreshGrid, which reads the filters back from those
''' boxes on each rebind. The sort, page and paging-checkbox handlers rebind on later postbacks, and
''' ViewState carries the last chosen sort column and direction between them. The numeric Tipo value
''' picks which of three inventory queries runs.
''' </summary>
Public Class mon_MonitoreoInventarioProductoDet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Values match the numeric Tipo query-string value. A Tipo outside 1 to 3 matches no case in
    ''' refreshGrid, so datos stays Nothing and the grid is bound to Nothing.
    ''' </summary>
    Private Enum Opcion
        TodosProductos = 1
        ProductosSinUbicacionAnden = 2
        ProductosEnUbicacionAnden = 3
    End Enum

#Region "Controles Web"

#End Region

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

#Region "Funciones"

    ''' <summary>
    ''' Rebinds with the sort held in ViewState once a column sort has been chosen; until then it
    ''' uses the fixed three-column ascending order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim datos As Data.DataSet
        Dim oConj As New Conjunto_Class

        'Poner la informacion en el datagrid

        oConj.CampoOrdena = "U.IDUsoUbicacion, U.IDTipoUbicacion, C.IDEstadoCalidad"
        ' lblSort holds the default order only before any column sort, and no grid sort expression
        ' equals that text, so the first column click always sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oConj.CampoOrdena
        oConj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oConj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oConj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' The text is parsed as Long and then narrowed, so a non-numeric value or one outside
        ' Int32 range throws here.
        oConj.IDBodega = CInt(CLng(txtIDBodega.Text))
        oConj.IDCompania = CInt(CLng(txtIDCompania.Text))
        oConj.IDProducto = txtIDProducto.Text.Trim
        If txtIDEstadoCalidad.Text <> vbNullString Then
            oConj.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim
        End If
        ' The string converts by its number, for example "2" becomes ProductosSinUbicacionAnden.
        Select Case CType(txtTipo.Text, Opcion)
            Case Opcion.TodosProductos
                datos = oConj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaInventarioProductoConUbicacionAnden)
            Case Opcion.ProductosSinUbicacionAnden
                datos = oConj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaInventarioProductoSinUbicacionAnden)
            Case Opcion.ProductosEnUbicacionAnden
                datos = oConj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaInventarioProductoEnUbicacionAnden)
        End Select


        If oConj.Err Then
            Common_Class.DisplayError(Me, oConj.ErrorStr, False)
        Else
            chkPaginacion.Enabled = True
            DGDatos.DataSource = datos
            ' Binding throws when CurrentPageIndex is past the last page of the new data, for
            ' example page 5 kept while the new result fills 2 pages. Resetting to page 0 and
            ' binding again recovers.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        oConj = Nothing

        ' DataBind has already read the rows, so the DataSet can be disposed once binding is done.
        If Not datos Is Nothing Then
            datos.Dispose()
            datos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps the grid's sort expressions to alias-qualified columns. Any other expression is used
    ''' unchanged as the order clause.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oConj As New Conjunto_Class
        Dim datos As Data.DataSet

        'Poner la informacion en el datagrid

        Select Case _CampoOrdena
            Case "IDProducto" : oConj.CampoOrdena = "C.IDProducto"
            Case "IDUsoUbicacion" : oConj.CampoOrdena = "U.IDUsoUbicacion"
            Case "IDTipoUbicacion" : oConj.CampoOrdena = "U.IDTipoUbicacion"
            Case "IDEstadoCalidad" : oConj.CampoOrdena = "C.IDEstadoCalidad"
            Case Else : oConj.CampoOrdena = _CampoOrdena
        End Select
        ' Toggles the direction per column. Clicking IDProducto stores it and sorts ascending.
        ' Clicking it again matches, clears lblSort and sorts descending. A third click sorts
        ' ascending again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            oConj.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            oConj.TipoOrdena = "ASC"
        End If
        ' Saved so that paging and checkbox rebinds through refreshGrid() keep this order.
        ViewState("CampoOrdena") = oConj.CampoOrdena
        ViewState("TipoOrdena") = oConj.TipoOrdena
        oConj.IDBodega = CInt(CLng(txtIDBodega.Text))
        oConj.IDCompania = CInt(CLng(txtIDCompania.Text))
        oConj.IDProducto = txtIDProducto.Text.Trim
        If txtIDEstadoCalidad.Text <> vbNullString Then
            oConj.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim
        End If
        Select Case CType(txtTipo.Text, Opcion)
            Case Opcion.TodosProductos
                datos = oConj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaInventarioProductoConUbicacionAnden)
            Case Opcion.ProductosSinUbicacionAnden
                datos = oConj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaInventarioProductoSinUbicacionAnden)
            Case Opcion.ProductosEnUbicacionAnden
                datos = oConj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaInventarioProductoEnUbicacionAnden)
        End Select


        If oConj.Err Then
            Common_Class.DisplayError(Me, oConj.ErrorStr, False)
        Else
            chkPaginacion.Enabled = True
            DGDatos.DataSource = datos
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        oConj = Nothing

        If Not datos Is Nothing Then
            datos.Dispose()
            datos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' IDBodega and IDCompania must be numeric, or CLng throws while the display names are being
    ''' looked up.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = Me.Page.Request.QueryString.Get("IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        txtIDProducto.Text = Me.Page.Request.QueryString.Get("IDProducto")
        txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        txtIDEstadoCalidad.Text = Me.Page.Request.QueryString.Get("IDEstadoCalidad")
        txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        txtIDProd.Text = Me.Page.Request.QueryString.Get("IDProd")
        txtIDEdoCalidad.Text = Me.Page.Request.QueryString.Get("IDEdoCalidad")
        txtTipo.Text = Me.Page.Request.QueryString.Get("Tipo")
    End Sub

#End Region

#Region "Validación"

    ''' <summary>
    ''' Runs on every request before any binding. A user without access to this page is redirected,
    ''' which ends the response.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        ' Only postbacks remove the cookie, before the permission check.
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Me.Page)
        End If

        If Not oSeguridad.Valida(Me.User.Identity.Name, CInt(Session("Rol")), 1, 4, 42) Then
            'No tiene permiso para accesar a esta página
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        oSeguridad = Nothing
    End Sub

#End Region


    ''' <summary>
    ''' Filling the boxes must come before refreshGrid, which reads its filters from them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            'poner el nombre de usuario al label
            lblUsuario.Text = Me.User.Identity.Name

            Inicializa()
            refreshGrid()
        End If
    End Sub

#Region "Manejo del Grid"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    ''' <summary>
    ''' The new index is set before rebinding so that the bind shows the requested page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Paging rebinds with the last column sort the user chose.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Makes AllowPaging follow the checkbox and then rebinds. The checkbox is enabled only after a
    ''' bind has succeeded.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
#End Region

End Class
