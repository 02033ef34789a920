' ASP.NET page that lists the detail movements of one product as a grid, with column totals in the
' footer. Inicializa runs on the first load and fills hidden text boxes from the query string and
' from per-user stored values. refreshGrid reads those boxes on every rebind, builds a
' DetalleSalida_Class filter and picks one of nine queries by Tipo and Opcion. While the grid
' binds, DGDatos_ItemDataBound resets running totals at the header, CeldaGrid adds each row to
' them, and the footer prints them. Paging postbacks and the paging checkbox call refreshGrid
' again.
Option Explicit On

Public Class prod_ConsumoProductoDet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Values are 0, 1 and 2, compared with CInt(txtTipo.Text); any other value matches no Case in
    ''' the Select blocks below, so nothing is queried, relabelled or shown.
    ''' </summary>
    Private Enum Tipo
        Requerido
        Consumido
        Ajuste
    End Enum

    ''' <summary>
    ''' Starts at 1 and is compared with CInt(txtOpcion.Text) to choose the ConAnden, SinAnden or
    ''' EnAnden variant of each query.
    ''' </summary>
    Private Enum Opcion
        TodosProductos = 1
        ProductosSinUbicacionAnden = 2
        ProductosEnUbicacionAnden = 3
    End Enum

    ''' <summary>
    ''' Codes compared with the number in cell 3 of an adjustment row in CeldaGrid.
    ''' </summary>
    Private Enum TipoTransaccion
        AjustaACero = 8
        AjustaAMenos = 10
    End Enum

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Called from the Finally in refreshGrid, so visibility is set after every bind attempt.
    ''' Ajuste shows only column 6, but CeldaGrid still adds hidden columns 4, 5 and 7 to the
    ''' totals.
    ''' </summary>
    Private Sub VistaGrid()
        Select Case CInt(txtTipo.Text)
            Case Tipo.Requerido
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = True
            Case Tipo.Consumido
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = True
            Case Tipo.Ajuste
                DGDatos.Columns(4).Visible = False
                DGDatos.Columns(5).Visible = False
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Each of these three methods only assigns DataSource from Selecciona; refreshGrid checks
    ''' _DetalleSalida.Err and does the binding.
    ''' </summary>
    Private Sub Requerido(ByVal _DetalleSalida As DetalleSalida_Class)
        Select Case CInt(txtOpcion.Text)
            Case Opcion.TodosProductos
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoConAnden)
            Case Opcion.ProductosSinUbicacionAnden
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoSinAnden)
            Case Opcion.ProductosEnUbicacionAnden
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoEnAnden)
        End Select
    End Sub

    Private Sub Consumido(ByVal _DetalleSalida As DetalleSalida_Class)
        Select Case CInt(txtOpcion.Text)
            Case Opcion.TodosProductos
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoConAnden)
            Case Opcion.ProductosSinUbicacionAnden
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoSinAnden)
            Case Opcion.ProductosEnUbicacionAnden
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoEnAnden)
        End Select
    End Sub

    Private Sub Ajuste(ByVal _DetalleSalida As DetalleSalida_Class)

        Select Case CInt(txtOpcion.Text)
            Case Opcion.TodosProductos
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjusteConAnden)
            Case Opcion.ProductosSinUbicacionAnden
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjusteSinAnden)
            Case Opcion.ProductosEnUbicacionAnden
                DGDatos.DataSource = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjusteEnAnden)
        End Select
    End Sub

    ''' <summary>
    ''' Column 2 shows the destination for Requerido and Consumido, and the adjustment text that
    ''' CeldaGrid writes for Ajuste.
    ''' </summary>
    Private Sub TituloEncabezadoGrid()
        Select Case CInt(txtTipo.Text)
            Case Tipo.Requerido
                DGDatos.Columns(2).HeaderText = "Destino"
                DGDatos.Columns(6).HeaderText = "Surtida"
            Case Tipo.Consumido
                DGDatos.Columns(2).HeaderText = "Destino"
                DGDatos.Columns(6).HeaderText = "Surtida"
            Case Tipo.Ajuste
                DGDatos.Columns(2).HeaderText = "TipoAjuste"
                DGDatos.Columns(6).HeaderText = "Ajuste"
        End Select
    End Sub

    ''' <summary>
    ''' A new DetalleSalida_Class is built on every call, so all filter values are read again from
    ''' the text boxes, which keep them across postbacks.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleSalida As New DetalleSalida_Class

        Select Case CInt(txtTipo.Text)
            Case Tipo.Requerido
                _DetalleSalida.CampoOrdena = "DS.IDDocumentoSalida"
            Case Tipo.Consumido
                _DetalleSalida.CampoOrdena = "DS.IDDocumentoSalida"
            Case Tipo.Ajuste
                _DetalleSalida.CampoOrdena = "TransC.IDDocumentoMovimientoInterno"
        End Select

        ' lblSort keeps the sort field chosen for the current Tipo.
        lblSort.Text = _DetalleSalida.CampoOrdena

        _DetalleSalida.TipoOrdena = "ASC"
        _DetalleSalida.IDBodega = txtIDBodega.Text
        _DetalleSalida.IDCompania = txtIDCompania.Text
        _DetalleSalida.IDProducto = txtIDProducto.Text.Trim
        _DetalleSalida.FechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
        ' The end date is moved to 23:59:59 so rows from anywhere in the last day are included; a
        ' final date of some day becomes that day at 23:59:59.
        _DetalleSalida.FechaFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        ' In VB an empty string equals Nothing, so a blank destination leaves IDDestino unset and
        ' the query is not filtered by destination.
        If txtIDDestino.Text.Trim <> Nothing Then
            _DetalleSalida.IDDestino = txtIDDestino.Text.Trim
        End If

        Select Case CInt(txtTipo.Text)
            Case Tipo.Requerido
                Requerido(_DetalleSalida)
            Case Tipo.Consumido
                Consumido(_DetalleSalida)
            Case Tipo.Ajuste
                Ajuste(_DetalleSalida)
        End Select

        If _DetalleSalida.Err Then
            Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else
            ' If the first DataBind throws, for example because CurrentPageIndex is past the last
            ' page of a smaller result, the grid goes back to page 0 and binds again. An error
            ' from that second bind is not caught here.
            Try
                ' The paging checkbox is enabled only once a query has returned without error.
                chkPaginacion.Enabled = True
                TituloEncabezadoGrid()
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                VistaGrid()
            End Try
        End If

        _DetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Runs once for each Item and AlternatingItem row. Totals are kept as text in the txtTotal
    ''' boxes and converted with CDbl on each row, so they depend on the header having set them to 0
    ''' first.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' A DataGrid renders an empty value as "&nbsp;". An empty cell 1 marks an adjustment row,
        ' and cell 3 then holds its transaction type. Type 8 reads "Ajusta a cero"; every other
        ' type reads "Ajusta a menos".
        If e.Item.Cells(1).Text = "&nbsp;" Then
            e.Item.Cells(1).Text = "Ajuste"
            If CInt(e.Item.Cells(3).Text) = TipoTransaccion.AjustaACero Then
                e.Item.Cells(2).Text = "Ajusta a cero"
            Else
                e.Item.Cells(2).Text = "Ajusta a menos"
            End If
        End If

        'ESTO ES LO QUE ME ARROJARIA EL RENGLON EN DETALLE Y SE ENVIA AL TOTAL
        txtTotalRequerida.Text = CDbl(txtTotalRequerida.Text) + CDbl(e.Item.Cells(4).Text)
        ' Empty cells in columns 5 to 7 are skipped so CDbl is not given "&nbsp;".
        If e.Item.Cells(5).Text <> "&nbsp;" Then
            ' Example: column 5 values 2.5, 1.5 and one empty cell move txtTotalAsignada from 0 to
            ' 2.5 and then to 4, and the empty cell is skipped.
            txtTotalAsignada.Text = CDbl(txtTotalAsignada.Text) + CDbl(e.Item.Cells(5).Text)
        End If
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            txtTotalSurtida.Text = CDbl(txtTotalSurtida.Text) + CDbl(e.Item.Cells(6).Text)
        End If
        If e.Item.Cells(7).Text <> "&nbsp;" Then
            txtTotalCargada.Text = CDbl(txtTotalCargada.Text) + CDbl(e.Item.Cells(7).Text)
        End If
    End Sub

    ''' <summary>
    ''' Runs only on the first request. Page_Load sets lblUsuario first because ObtieneValor is
    ''' keyed by that user. The company must be read before Producto_Class.readIndex, which takes it
    ''' as its first argument.
    ''' </summary>
    Private Sub Inicializa()
        Dim _VariablesPC As New VariablesPC_Class

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        ' Company, type, option and destination come from per-user values stored under keys that
        ' name prod_ConsumoProducto.aspx, not from the query string.
        txtIDCompania.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)

        txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
        txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        txtFechaInicial.Text = Page.Request.QueryString.Get("FechaInicial")
        txtFechaFinal.Text = Page.Request.QueryString.Get("FechaFinal")

        txtTipo.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.Tipo")
        txtOpcion.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.Opcion")
        txtIDDestino.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDDestino")

        refreshGrid()

        _VariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' On a postback the cookie is deleted through EliminaCookie before validation. If Valida fails
    ''' for the user name, the session role and the numbers 1, 4 and 35, the request is redirected
    ''' away.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 4, 35) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub

#Region " Manejo de Eventos de la Pagina "

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included, before anything is loaded or
    ''' rebound.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()    ' Validacion de permisos del Usuario

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' The new page index must be set before refreshGrid, because refreshGrid rebinds using
    ''' CurrentPageIndex.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' With paging on, only rows of the current page are bound. The footer totals and the
    ''' Items.Count record count therefore cover the current page only.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalRequerida.Text = 0
                txtTotalAsignada.Text = 0
                txtTotalSurtida.Text = 0
                txtTotalCargada.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                e.Item.Cells(3).Text = "Total:"
                ' Totals are rounded to nDECIMALES places only for display; the running values in
                ' the text boxes keep full precision.
                e.Item.Cells(4).Text = Math.Round(CDec(txtTotalRequerida.Text), nDECIMALES)
                e.Item.Cells(5).Text = Math.Round(CDec(txtTotalAsignada.Text), nDECIMALES)
                e.Item.Cells(6).Text = Math.Round(CDec(txtTotalSurtida.Text), nDECIMALES)
                e.Item.Cells(7).Text = Math.Round(CDec(txtTotalCargada.Text), nDECIMALES)
        End Select
    End Sub

    ''' <summary>
    ''' Turning paging off binds every row in one page, so the footer totals then cover the whole
    ''' result.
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

End Class
