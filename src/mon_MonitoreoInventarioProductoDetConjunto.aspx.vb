' Shows a grid of conjuntos for one warehouse, company and product, filtered by location use,
' location type and quality state, with keys read from the query string on the first request.
' Page_Load checks access on every request, then on first load fills the text boxes through
' Inicializa and binds the grid. Sort, page and paging-toggle events query again through the two
' refreshGrid overloads. Both overloads read the filters back from the text boxes. The sorting
' overload saves the chosen column and direction in ViewState and lblSort, and the parameterless
' one reuses them when paging.
Partial Class mon_MonitoreoInventarioProductoDetConjunto
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Rutinas"
    ''' <summary>
    ''' These values are compared with txtTipo, which is filled from the "Tipo" query value; any
    ''' other number runs no query in either refreshGrid.
    ''' </summary>
    Private Enum Opcion As Integer
        TodosProductos = 1
        ProductosSinUbicacionAnden = 2
        ProductosEnUbicacionAnden = 3
    End Enum


    ''' <summary>
    ''' Keeps the last column sort (C.IDConjunto ASC until one is chosen) and resets lblSort until a column sort is chosen, so
    ''' paging or toggling paging keeps a sort the user picked.
    ''' </summary>
    Private Sub refreshGrid()
        Dim obj As New Conjunto_Class
        Dim ds As DataSet
        Dim Tipo_Consulta As Integer

        ' The default order is C.IDConjunto ascending, replaced below by any sort saved in
        ' ViewState.
        obj.CampoOrdena = "C.IDConjunto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = obj.CampoOrdena
        obj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            obj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            obj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        obj.IDBodega = CLng(txtIDBodega.Text)
        obj.IDCompania = CLng(txtIDCompania.Text)
        obj.IDProducto = txtIDProducto.Text.Trim

        obj.IDUsoUbicacion = txtIDUsoUbicacion.Text
        obj.IDTipoUbicacion = txtIDTipoUbicacion.Text
        obj.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper

        ' The implicit conversion to Integer throws if txtTipo is empty or not numeric.
        Tipo_Consulta = txtTipo.Text

        ' If Tipo matches no Opcion case, ds stays Nothing, and the grid is bound to Nothing
        ' unless obj.Err is set.
        Select Case Tipo_Consulta
            Case Opcion.TodosProductos
                ds = obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalConUbicacionAnden)
            Case Opcion.ProductosSinUbicacionAnden
                ' For this option the sort field is forced to unqualified IDConjunto, which
                ' replaces any column saved in ViewState while keeping the saved direction.
                obj.CampoOrdena = "IDConjunto"
                ds = obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalSinUbicacionAnden)
            Case Opcion.ProductosEnUbicacionAnden
                ' This option likewise forces C.IDConjunto, whatever column was saved.
                obj.CampoOrdena = "C.IDConjunto"
                ds = obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalEnUbicacionAnden)
        End Select

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' DataBind throws when CurrentPageIndex is past the last page of the new data, for
            ' example page 5 when only 2 pages remain; the catch resets to the first page and
            ' binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        obj = Nothing
        ' The DataSet is disposed only after DataBind has already copied its rows into the grid.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps the grid's sort expressions IDConjunto and IDUbicacion to the C-qualified columns and
    ''' passes any other expression through unchanged. lblSort holds the last expression chosen,
    ''' which makes repeated clicks alternate: clicking IDUbicacion gives ASC and sets lblSort, a
    ''' second click gives DESC and clears lblSort, and a third gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim obj As New Conjunto_Class
        Dim ds As DataSet
        Dim Tipo_Consulta As Integer

        Select Case _CampoOrdena
            Case "IDConjunto"
                obj.CampoOrdena = "C.IDConjunto"
            Case "IDUbicacion"
                obj.CampoOrdena = "C.IDUbicacion"
            Case Else
                obj.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            obj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            obj.TipoOrdena = "ASC"
        End If
        ' Saved so that paging and the paging checkbox, which call the parameterless overload,
        ' keep this order.
        ViewState("CampoOrdena") = obj.CampoOrdena
        ViewState("TipoOrdena") = obj.TipoOrdena

        obj.IDBodega = CLng(txtIDBodega.Text)
        obj.IDBodega = CLng(txtIDBodega.Text)
        obj.IDCompania = CLng(txtIDCompania.Text)
        obj.IDProducto = txtIDProducto.Text.Trim

        obj.IDUsoUbicacion = txtIDUsoUbicacion.Text
        obj.IDTipoUbicacion = txtIDTipoUbicacion.Text
        obj.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper

        Tipo_Consulta = txtTipo.Text

        ' Unlike the parameterless overload, no option overrides CampoOrdena here, so the clicked
        ' column applies to all three queries.
        Select Case Tipo_Consulta
            Case Opcion.TodosProductos
                ds = obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalConUbicacionAnden)
            Case Opcion.ProductosSinUbicacionAnden
                ds = obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalSinUbicacionAnden)
            Case Opcion.ProductosEnUbicacionAnden
                ds = obj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaProductoUsoTipoUbicacionEdoCalEnUbicacionAnden)
        End Select

        If obj.Err Then
            Common_Class.DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        obj = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Every key comes from the query string. CLng and CInt throw if IDBodega, IDCompania,
    ''' IDUsoUbicacion or IDTipoUbicacion is missing or not numeric. Each name text box is filled by
    ''' a lookup on the matching key, and the product lookup needs the company key as well.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        txtIDCompania.Text = Page.Request.QueryString.Get("IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))

        txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
        txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)

        txtIDEstadoCalidad.Text = Page.Request.QueryString.Get("IDEstadoCalidad")
        txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)

        txtIDUsoUbicacion.Text = Page.Request.QueryString.Get("IDUsoUbicacion")
        txtNombreUsoUbicacion.Text = EntidadC_Class.readIndex(CInt(txtIDUsoUbicacion.Text), EntidadC_Class.Entidad.UsoUbicacion)

        txtIDTipoUbicacion.Text = Page.Request.QueryString.Get("IDTipoUbicacion")
        txtNombreTipoUbicacion.Text = EntidadC_Class.readIndex(CInt(txtIDTipoUbicacion.Text), EntidadC_Class.Entidad.TipoUbicacion)

        txtIDProd.Text = Page.Request.QueryString.Get("IDProd")
        txtIDEdoCalidad.Text = Page.Request.QueryString.Get("IDEdoCalidad")

        txtTipo.Text = Page.Request.QueryString.Get("Tipo")
    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, before any data is loaded.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim obji As New Seguridad_Class

        'Si el usuario intento loggearse mas de 3 veces, se registro en la Bitacora
        '  y se mando a una pagina que le indica que su cuenta esta en entredicho, asi
        '  que se le borra la cookie para que no pueda loggearse.
        If Page.IsPostBack Then
            obji.EliminaCookie(Page)
        End If

        'Se manda a llamar la funcion para validar si tiene acceso a este modulo
        If Not obji.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 42) Then
            ' Valida receives the user name, the session role and fixed numbers. If Session("Rol")
            ' is empty, CInt gives 0. By default Response.Redirect ends the request, so the rest
            ' of Page_Load does not run for a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        obji = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            'Me traigo el nombre del usuario
            lblUsuario.Text = User.Identity.Name
            'Inicializo la página
            Inicializa()

            ' This first bind uses the default sort, because ViewState holds no sort yet.
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, because DataBind renders the page that
        ' CurrentPageIndex points to.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Switching paging back on keeps the old CurrentPageIndex; if that index is now out of range,
    ''' the catch in refreshGrid falls back to page 0.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
End Class
