' Shows, for the warehouse, company and product passed in the query string, a grid of either
' current sets or their history, as chosen by the "Tipo" query value. Page_Load checks permissions
' on every request and, only on the first one, fills the header boxes from the query string before
' loading the grid through AplicaFiltro. Sorting, paging and the paging checkbox all post back and
' re-run the query through AplicaFiltro, which reads its keys from those same boxes. lblSort holds
' the last sort expression, so a second click on the same column sorts descending.
Partial Public Class mon_MonitoreoProductoDet
    Inherits System.Web.UI.Page

    Private Enum Tipo
        Vigente
        Histórico
    End Enum
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Default history load, sorted by IDConjunto ascending; storing that name in lblSort makes a
    ''' later click on IDConjunto sort descending.
    ''' </summary>
    Private Sub Historico()
        Dim L As HistTransConjunto_Class
        Dim ds As DataSet

        L = New HistTransConjunto_Class

        L.CampoOrdena = "IDConjunto"
        lblSort.Text = L.CampoOrdena
        L.TipoOrdena = "ASC"
        ' CLng then CInt throws if the box is empty, not numeric, or holds a value outside the
        ' Int32 range.
        L.IDBodega = CInt(CLng(txtIDBodega.Text))
        L.IDCompania = CInt(CLng(txtIDCompania.Text))
        L.IDProducto = txtIDProducto.Text.Trim()

        ds = L.Selecciona(HistTransConjunto_Class.OpcionConsulta.CreaConjunto)

        If L.Err Then
            Common_Class.DisplayError(Me, L.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' DataBind throws when CurrentPageIndex points past the last page, for example after
            ' the result shrinks, so the index is reset to 0 and the grid is bound again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        ' The grid has already read the rows during DataBind, so the DataSet can be released here.
        L = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Sorted history load: grid sort expressions are mapped to qualified column names, and any
    ''' other expression is passed through unchanged.
    ''' </summary>
    Private Sub Historico(ByVal _CampoOrdena As String)
        Dim L As HistTransConjunto_Class
        Dim ds As DataSet

        L = New HistTransConjunto_Class

        Select Case _CampoOrdena
            Case "IDConjunto"
                L.CampoOrdena = "IDConjunto"
            Case "IDProducto"
                L.CampoOrdena = "HTC.IDProducto"
            Case "IDUbicacion"
                L.CampoOrdena = "HTC.IDUbicacion"
            Case Else
                L.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort keeps the unmapped expression. Clicking "IDProducto" after the default load
        ' gives ASC and stores it; a second click gives DESC and clears lblSort; a third gives ASC
        ' again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            L.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            L.TipoOrdena = "ASC"
        End If
        L.IDBodega = CInt(CLng(txtIDBodega.Text))
        L.IDCompania = CInt(CLng(txtIDCompania.Text))
        L.IDProducto = txtIDProducto.Text.Trim()

        ds = L.Selecciona(HistTransConjunto_Class.OpcionConsulta.CreaConjunto)

        If L.Err Then
            Common_Class.DisplayError(Me, L.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        L = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Default load of current sets for the product, sorted by IDConjunto ascending, with lblSort
    ''' seeded the same way as in Historico.
    ''' </summary>
    Private Sub Conjunto()
        Dim L As Conjunto_Class
        Dim ds As DataSet

        L = New Conjunto_Class

        L.CampoOrdena = "IDConjunto"
        lblSort.Text = L.CampoOrdena
        L.TipoOrdena = "ASC"

        L.IDBodega = CInt(CLng(txtIDBodega.Text))
        L.IDCompania = CInt(CLng(txtIDCompania.Text))
        L.IDProducto = txtIDProducto.Text.Trim()

        ds = L.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorProducto)

        If L.Err Then
            Common_Class.DisplayError(Me, L.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        L = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Same sort toggle as the Historico overload, but columns carry the "C." prefix and IDProducto
    ''' is not mapped, so it passes through as is.
    ''' </summary>
    Private Sub Conjunto(ByVal _CampoOrdena As String)
        Dim L As Conjunto_Class
        Dim ds As DataSet

        L = New Conjunto_Class
        Select Case _CampoOrdena
            Case "IDConjunto"
                L.CampoOrdena = "C.IDConjunto"
            Case "IDUbicacion"
                L.CampoOrdena = "C.IDUbicacion"

            Case Else
                L.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            L.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            L.TipoOrdena = "ASC"
        End If

        L.IDBodega = CInt(CLng(txtIDBodega.Text))
        L.IDCompania = CInt(CLng(txtIDCompania.Text))
        L.IDProducto = txtIDProducto.Text.Trim()

        ds = L.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorProducto)

        If L.Err Then
            Common_Class.DisplayError(Me, L.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        L = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Chooses the data source from txtTipo: 0 gives current sets and any other number gives
    ''' history. A non-numeric value makes CInt throw.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        If CInt(txtTipo.Text) = 0 Then

            ' In VB a string compared with Nothing also matches "", so an empty sort expression
            ' takes the default path too.
            If _CampoOrdena = Nothing Then
                Conjunto()
            Else
                Conjunto(_CampoOrdena)
            End If

        Else

            If _CampoOrdena = Nothing Then
                Historico()
            Else
                Historico(_CampoOrdena)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Copies the query string values into the text boxes, which later postbacks read back. Each ID
    ''' must be set before its name lookup, and the product lookup also needs the company ID set
    ''' above. A missing or non-numeric value makes CLng or CInt throw.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = Page.Request.QueryString.Get("IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))

        txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
        txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim())

        txtIDTipoProducto.Text = Page.Request.QueryString.Get("IDTipoProducto")
        txtNombreTipoProducto.Text = TipoProducto_Class.readIndex(CInt(txtIDTipoProducto.Text))

        txtIDLineaVenta.Text = Page.Request.QueryString.Get("IDLineaVenta")
        txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)

        txtIDDefinicionAlmacenaje.Text = Page.Request.QueryString.Get("IDDefinicionAlmacenaje")
        txtNombreDefinicionAlmacenaje.Text = DefinicionAlmacenaje_Class.readIndex(CInt(txtIDDefinicionAlmacenaje.Text))

        txtIDProd.Text = Page.Request.QueryString.Get("IDProd")

        txtIDTipoProd.Text = Page.Request.QueryString.Get("IDTipoProd")
        txtIDDivisionProducto.Text = Page.Request.QueryString.Get("IDDivisionProducto")
        txtIDGrupoProducto.Text = Page.Request.QueryString.Get("IDGrupoProducto")
        txtIDFamiliaProducto.Text = Page.Request.QueryString.Get("IDFamiliaProducto")
        txtIDLinVenta.Text = Page.Request.QueryString.Get("IDLinVenta")
        ' Tipo is read last; AplicaFiltro uses it to pick between current and historical data.
        txtTipo.Text = Page.Request.QueryString.Get("Tipo")
    End Sub
    ''' <summary>
    ''' Runs on every request, including postbacks, before any data is loaded; on postback the
    ''' cookie is removed before the check. A failed check redirects to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim L As Seguridad_Class

        L = New Seguridad_Class
        If Page.IsPostBack Then
            L.EliminaCookie(Page)
        End If
        If Not L.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 43) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        L = Nothing
    End Sub

    ''' <summary>
    ''' Only the first request loads the query string values and binds the grid; postbacks rely on
    ''' the view state of the text boxes and on the grid event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            AplicaFiltro()

        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new index must be set before rebinding. Because AplicaFiltro is called without a sort
    ''' expression, the order returns to IDConjunto ascending and lblSort is reset.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is complete here. When paging is on,
    ''' it counts only the rows on the current page, not the whole result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Turning paging on or off changes how many rows the grid shows, so the data is bound again;
    ''' the sort also returns to the default.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

End Class
