' Builds a warehouse product report of required, supplied or adjusted units over a date range. For
' each row it derives an average per period, inventory and available coverage, safety stock, a
' quantity to order and a late-delivery marker. Each refresh runs VerificaFiltro, which validates
' the dates and sets txtValorPeriodo to the number of periods in the range. AplicaFiltro then
' resolves the filter names, and refreshGrid picks an InventarioBodega_Class query and binds
' DGDatos. Binding fires DGDatos_ItemDataBound, whose calculation chain reads and overwrites fixed
' cell indices row by row, so the grid's column order and these indices must match. Filter values
' are saved per user and page path after a bind that returns rows and restored on first load,
' while text boxes such as txtOpcion and txtValorPeriodo carry state between postbacks.
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Class prod_ConsumoProducto
    Inherits System.Web.UI.Page

#Region "Constantes"
    ''' <summary>
    ''' Column 4 holds the unit count that CalculaPromedio reads; VistaReporte keeps it hidden
    ''' whatever the saved layout says.
    ''' </summary>
    Private Const UNIDADESNoVisible = 4
    ''' <summary>
    ''' Column 5 is the units column whose header text changes with Tipo; RevisaValorCeldas skips it
    ''' when coloring negatives.
    ''' </summary>
    Private Const UNIDADESVisible = 5

    ''' <summary>
    ''' Column 15 holds the pending-receipt quantity read by CalculaPorOrdenar and
    ''' CalculaInventarioSolicitado; VistaReporte always hides it.
    ''' </summary>
    Private Const PORRECIBIRNoVisible = 15
    ''' <summary>
    ''' Column 16 is the displayed pending-receipt column (tooltip "Cantidad por recibir"), and it
    ''' is excluded from the negative-value check.
    ''' </summary>
    Private Const PORRECIBIRVisible = 16

#End Region

#Region "Enumeraciones"
    ''' <summary>
    ''' Values match the rblTipo item values; refreshGrid compares them as strings and the header
    ''' code compares them as Double.
    ''' </summary>
    Private Enum Tipo
        Requerido = 0
        Consumido = 1
        Ajuste = 2
    End Enum
    ''' <summary>
    ''' Values match txtOpcion, which Requerido, Surtido and Ajuste parse as Integer; a value
    ''' outside 1 to 3 selects no query.
    ''' </summary>
    Private Enum Opcion
        TodosProductos = 1
        ProductosSinUbicacionAnden = 2
        ProductosEnUbicacionAnden = 3
    End Enum
#End Region

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs the designer initialization during page Init, before Load.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Rutinas del DataGrid"
    ''' <summary>
    ''' Hides the warehouse key and name columns when a single warehouse is filtered, since every
    ''' row then shares them; the footer handler moves the record count to cells 2 and 3 in the same
    ''' case. In VB, comparing a String to Nothing with &lt;&gt; is the same as comparing it to an
    ''' empty string, so an empty box counts as no filter.
    ''' </summary>
    Private Sub VisualizaBodega()

        If txtIDBodega.Text <> Nothing Then
            DGDatos.Columns(0).Visible = False
            DGDatos.Columns(1).Visible = False
        Else
            DGDatos.Columns(0).Visible = True
            DGDatos.Columns(1).Visible = True
        End If
    End Sub
#End Region

#Region "Rutinas generales"

    ''' <summary>
    ''' Saves each filter under a key made of the page path plus a suffix, scoped to the user in
    ''' lblUsuario. ObtieneValores reads the same keys back, so a suffix changed here must change
    ''' there too. refreshGrid calls this only after a bind that returned rows, so a query with no
    ''' rows leaves the previously saved filters in place.
    ''' </summary>
    Private Sub EscribeValores()
        Dim VPC As New VariablesPC_Class

        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDBodega", txtIDBodega.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDCompania", txtIDCompania.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".FechaInicial", txtFechaInicial.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".FechaFinal", txtFechaFinal.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".TipoPromedio", ddlTipoPromedio.SelectedValue)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".ValorPeriodo", txtValorPeriodo.Text)

        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDTipoProducto", txtIDTipoProducto.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDDivisionProducto", txtIDDivisionProducto.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDGrupoProducto", txtIDGrupoProducto.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDFamiliaProducto", txtIDFamiliaProducto.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDLinVenta", txtIDLineaVenta.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDProd", txtIDProducto.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDOrigen", txtIDOrigen.Text)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDDestino", txtIDDestino.Text)

        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".Tipo", rblTipo.SelectedValue)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".Opcion", rblOpcion.SelectedValue)
        VPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".ValorPeriodo", txtValorPeriodo.Text)
        ' VPC.Err is checked once after all writes, so one message covers any failed write.
        If VPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    ''' <summary>
    ''' Applies the user's saved column layout for the report named in txtNombreReporte, which is
    ''' the page path set on first load. Each saved row gives a grid column index and a "SI" flag
    ''' for visible.
    ''' </summary>
    Private Sub VistaReporte()
        Dim VR As New VistaReporte_Class
        Dim DSVistaReporte As DataSet
        Dim DTVistaReporte As DataTable
        Dim dr As DataRow
        Dim i As Integer = 0

        VR.IDUsuario = User.Identity.Name.Trim
        VR.NombreReporte = txtNombreReporte.Text.Trim
        DSVistaReporte = VR.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not VR.Err Then
            DTVistaReporte = DSVistaReporte.Tables(0)
            If DTVistaReporte.Rows.Count > 0 Then
                For Each dr In DTVistaReporte.Rows
                    ' Rows are read through the counter i, which advances in step with the For
                    ' Each, so i and dr name the same row. Posicion is used directly as a column
                    ' index, so a saved position beyond DGDatos.Columns throws.
                    VR.Posicion = CType(DTVistaReporte.Rows(i).Item("Posicion"), Integer)
                    VR.Visible = CType(DTVistaReporte.Rows(i).Item("Visible"), String)
                    ' Columns 4 and 15 stay hidden even when saved as "SI", because they carry raw
                    ' values used only by the row calculations.
                    If VR.Visible = "SI" And VR.Posicion <> UNIDADESNoVisible And VR.Posicion <> PORRECIBIRNoVisible Then
                        DGDatos.Columns(VR.Posicion).Visible = True
                    Else
                        DGDatos.Columns(VR.Posicion).Visible = False
                    End If
                    i = i + 1
                Next
            Else
                ' With no saved layout, the visible column positions and header texts are listed
                ' in txtPosiciones and txtNombreColumnas as comma lists. This seeds the column
                ' configuration.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                ' Walks the columns in index order and records each visible one, so the two lists
                ' stay aligned item for item.
                For i = 0 To DGDatos.Columns.Count - 1
                    If DGDatos.Columns(i).Visible = True Then
                        txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(i), ",")
                        txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim, ",")
                    End If
                Next
            End If
        Else
            Common_Class.DisplayError(Me, VR.ErrorStr, False)
        End If
        VR = Nothing
    End Sub
    ''' <summary>
    ''' Chooses the Requerido query for the option in txtOpcion. With neither origin nor destination
    ''' filled, the ReporteProductoMas query for that location option is used; with either one
    ''' filled, the ReporteRequerido query for the same option is used. A non-numeric txtOpcion
    ''' becomes "0", which matches no case and leaves DGDatos.DataSource unset.
    ''' </summary>
    Private Sub Requerido(ByVal InventarioBodega As InventarioBodega_Class)

        If Not IsNumeric(txtOpcion.Text) Then
            txtOpcion.Text = "0"
        End If
        ' Each case pairs one location option with one of two query kinds, giving six possible
        ' queries.
        Select Case CType(txtOpcion.Text, Integer)
            Case Opcion.TodosProductos
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasRequeridoConUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteRequeridoConUbicAnden)
                End If
            Case Opcion.ProductosSinUbicacionAnden
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasRequeridoSinUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteRequeridoSinUbicAnden)
                End If
            Case Opcion.ProductosEnUbicacionAnden
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasRequeridoEnUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteRequeridoEnUbicAnden)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same selection as Requerido but over the Surtido queries; refreshGrid routes Tipo.Consumido
    ''' here.
    ''' </summary>
    Private Sub Surtido(ByVal InventarioBodega As InventarioBodega_Class)

        If Not IsNumeric(txtOpcion.Text) Then
            txtOpcion.Text = "0"
        End If
        Select Case CType(txtOpcion.Text, Integer)
            Case Opcion.TodosProductos
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasSurtidoConUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteSurtidoConUbicAnden)
                End If
            Case Opcion.ProductosSinUbicacionAnden
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasSurtidoSinUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteSurtidoSinUbicAnden)
                End If
            Case Opcion.ProductosEnUbicacionAnden
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasSurtidoEnUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteSurtidoEnUbicAnden)
                End If
        End Select
    End Sub
    Private Sub Consumido(ByVal InventarioBodega As InventarioBodega_Class)

        If Not IsNumeric(txtOpcion.Text) Then
            txtOpcion.Text = "0"
        End If
        Select Case CType(txtOpcion.Text, Integer)
            Case Opcion.TodosProductos
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasConsumidoConUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteConsumidoConUbicAnden)
                End If
            Case Opcion.ProductosSinUbicacionAnden
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasConsumidoSinUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteConsumidoSinUbicAnden)
                End If
            Case Opcion.ProductosEnUbicacionAnden
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasConsumidoEnUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteConsumidoEnUbicAnden)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same selection as Requerido but over the Ajuste queries, reached from Tipo.Ajuste.
    ''' </summary>
    Private Sub Ajuste(ByVal InventarioBodega As InventarioBodega_Class)

        If Not IsNumeric(txtOpcion.Text) Then
            txtOpcion.Text = "0"
        End If
        Select Case CType(txtOpcion.Text, Integer)
            Case Opcion.TodosProductos
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasAjusteConUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteAjusteConUbicAnden)
                End If
            Case Opcion.ProductosSinUbicacionAnden
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasAjusteSinUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteAjusteSinUbicAnden)
                End If
            Case Opcion.ProductosEnUbicacionAnden
                If txtIDOrigen.Text = Nothing And txtIDDestino.Text = Nothing Then
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasAjusteEnUbicAnden)
                Else
                    DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteAjusteEnUbicAnden)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Copies the filters into an InventarioBodega_Class, runs the query picked by rblTipo and
    ''' txtOpcion, and binds DGDatos, which triggers the per-row calculations. IDCompania is always
    ''' converted, so empty or non-numeric company text throws here; the optional IDs are set only
    ''' when their box is not empty.
    ''' </summary>
    Private Sub refreshGrid()
        Dim InventarioBodega As New InventarioBodega_Class

        If txtIDBodega.Text <> Nothing Then InventarioBodega.IDBodega = CType(txtIDBodega.Text, Long)
        InventarioBodega.IDCompania = CType(txtIDCompania.Text, Long)

        ' The start date is taken at 00:00:00 and the end date at 23:59:59, so every record on the
        ' final day falls inside the range.
        InventarioBodega.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        InventarioBodega.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        InventarioBodega.IDUsuario = lblUsuario.Text.Trim

        If txtIDTipoProducto.Text <> Nothing Then InventarioBodega.IDTipoProducto = CType(txtIDTipoProducto.Text, Integer)
        If txtIDDivisionProducto.Text <> Nothing Then InventarioBodega.IDDivisionProducto = CType(txtIDDivisionProducto.Text, Integer)
        If txtIDGrupoProducto.Text <> Nothing Then InventarioBodega.IDGrupoProducto = CType(txtIDGrupoProducto.Text, Integer)
        If txtIDFamiliaProducto.Text <> Nothing Then InventarioBodega.IDFamiliaProducto = CType(txtIDFamiliaProducto.Text, Integer)
        If txtIDLineaVenta.Text <> Nothing Then InventarioBodega.IDLineaVenta = CType(txtIDLineaVenta.Text, Integer)

        If txtIDProducto.Text <> Nothing Then InventarioBodega.IDProducto = Trim(txtIDProducto.Text)
        If txtIDOrigen.Text <> Nothing Then InventarioBodega.IDOrigen = Trim(txtIDOrigen.Text)
        If txtIDDestino.Text <> Nothing Then InventarioBodega.IDDestino = Trim(txtIDDestino.Text)


        ' rblTipo.SelectedValue is matched as a string against the Tipo values "0", "1" and "2";
        ' with no selection, no query runs and DataSource stays unset.
        Select Case rblTipo.SelectedValue
            Case CStr(Tipo.Requerido)
                Requerido(InventarioBodega)
            Case CStr(Tipo.Consumido)
                Surtido(InventarioBodega)
            Case CStr(Tipo.Ajuste)
                Ajuste(InventarioBodega)
        End Select
        ' Err is read after the query method, so a failed query shows ErrorStr and skips binding.
        If Not InventarioBodega.Err Then
            rblTipo.Enabled = True
            rblOpcion.Enabled = True
            If rblTipo.SelectedIndex < 0 Then rblTipo.Items.FindByText("Requerido").Selected = True
            If rblOpcion.SelectedIndex < 0 Then rblOpcion.Items.FindByText("Todo").Selected = True
            chkPaginacion.Enabled = True
            cmdConfiguracion.Disabled = False
            ' Binding raises DGDatos_ItemDataBound for the header, each row and the footer, so the
            ' computed cells are final once this returns.
            DGDatos.DataBind()
            If DGDatos.Items.Count > 0 Then
                ' Layout, saved values and warehouse columns are applied only when rows came back.
                ' An empty result is rebound with no source so the grid shows nothing.
                VistaReporte()
                EscribeValores()
                VisualizaBodega()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        Else
            Common_Class.DisplayError(Me, InventarioBodega.ErrorStr, False)
        End If

        ' The timestamp is updated whether or not the query succeeded.
        lblTimeStamp.Text = Now.ToString
        InventarioBodega = Nothing
    End Sub
    ''' <summary>
    ''' Looks up a display name for each ID filter and clears the name when its ID is empty, then
    ''' refreshes the grid. Each lookup converts its ID to Long or Integer, so non-numeric text in a
    ''' numeric ID box throws before the query runs.
    ''' </summary>
    Private Sub AplicaFiltro()

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
        Else
            txtNombreBodega.Text = Nothing
        End If

        If txtIDTipoProducto.Text <> Nothing Then
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CType(txtIDTipoProducto.Text, Integer))
        Else
            txtNombreTipo.Text = Nothing
        End If
        If txtIDDivisionProducto.Text <> Nothing Then
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CType(txtIDDivisionProducto.Text, Integer), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            txtNombreDivision.Text = Nothing
        End If
        If txtIDGrupoProducto.Text <> Nothing Then
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CType(txtIDGrupoProducto.Text, Integer), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            txtNombreGrupo.Text = Nothing
        End If
        If txtIDFamiliaProducto.Text <> Nothing Then
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CType(txtIDFamiliaProducto.Text, Integer), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            txtNombreFamilia.Text = Nothing
        End If
        If txtIDLineaVenta.Text <> Nothing Then
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CType(txtIDLineaVenta.Text, Integer), EntidadABC_Class.Entidad.LineaVenta)
        Else
            txtNombreLineaVenta.Text = Nothing
        End If
        If txtIDProducto.Text <> Nothing Then
            ' Product names are looked up per company, so this lookup also converts txtIDCompania.
            txtNombreProducto.Text = Producto_Class.readIndex(CType(txtIDCompania.Text, Long), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        Else
            txtNombreOrigen.Text = Nothing
        End If
        If txtIDDestino.Text <> Nothing Then
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
        Else
            txtNombreDestino.Text = Nothing
        End If

        refreshGrid()
    End Sub
    ''' <summary>
    ''' Paints negative values red in the computed columns, from index 5 up to the column before the
    ''' last. Columns 5 and 16 are skipped. Every remaining cell must hold text convertible to
    ''' Double; CalculaInventario and CalculaDisponible replace blank cells 7 and 10 with 0 so they
    ''' convert here.
    ''' </summary>
    Private Sub RevisaValorCeldas(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim ActualCell As Integer
        For ActualCell = 5 To DGDatos.Columns.Count - 2
            If ActualCell <> UNIDADESVisible And ActualCell <> PORRECIBIRVisible Then
                If CType(e.Item.Cells(ActualCell).Text, Double) < 0 Then
                    e.Item.Cells(ActualCell).ForeColor = Color.Red
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Marks column 20 with a red "X" when the coverage in cell 19 is below the supplier delivery
    ''' time in periods, and blanks it otherwise. Example: coverage 1.5 against delivery 2 shows
    ''' "X", while 2 against 2 leaves it blank. This must run after CalculaInventarioSolicitado,
    ''' which writes cell 19.
    ''' </summary>
    Private Sub CalculaATiempo(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal ValorEntregaProveedor As Double)

        If CType(e.Item.Cells(19).Text, Double) >= ValorEntregaProveedor Then
            e.Item.Cells(20).Text = Nothing
        Else
            e.Item.Cells(20).Text = "X"
            e.Item.Cells(20).ForeColor = Color.Red
        End If
    End Sub
    ''' <summary>
    ''' Coverage in periods is (pending receipts in cell 15 + available in cell 10) / Promedio,
    ''' written to cell 19. Example: available 30, pending 20 and Promedio 25 give 2. A Promedio of
    ''' zero or less yields 0 instead of a division.
    ''' </summary>
    Private Sub CalculaInventarioSolicitado(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal Promedio As Double, ByVal ValorEntregaProveedor As Double)
        Dim DatoDisp As Double
        Dim DatoPorRecibir As Double
        Dim Resultado As Double

        ' Cell 10 converts here because CalculaDisponible already replaced a blank with 0; cell 15
        ' gets no such replacement.
        DatoDisp = CType(e.Item.Cells(10).Text, Double)
        DatoPorRecibir = CType(e.Item.Cells(15).Text, Double)
        If Promedio > 0 Then
            Resultado = (DatoPorRecibir + DatoDisp) / (Promedio)
        Else
            Resultado = 0
        End If
        e.Item.Cells(19).Text = System.Math.Round(Resultado, nDECIMALES)
    End Sub
    ''' <summary>
    ''' The quantity to order is 2 × the safety quantity in cell 14 minus (pending + available). It
    ''' is kept only when it is above 0 and at most the safety quantity, otherwise it becomes 0, and
    ''' it is written to cell 17. Example: safety 50, available 40 and pending 20 give 100 − 60 =
    ''' 40, which is kept. With available 30 and pending 10 the result is 60, which exceeds 50, so
    ''' it becomes 0.
    ''' </summary>
    Private Sub CalculaPorOrdenar(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal ValorInventarioSeguridad As Double, ByVal ValorEntregaProveedor As Double)
        Dim DatoDisp As Double
        Dim DatoCantidadInventarioSeguridad As Double
        Dim DatoPorRecibir As Double
        Dim CantidadInventarioSeguridad As Double
        Dim Resultado As Double

        DatoDisp = CType(e.Item.Cells(10).Text, Double)
        ' Cell 14 already holds the value CalculaCantidadInventarioSeguridad wrote for this row,
        ' not the bound value, so this call must follow that one.
        DatoCantidadInventarioSeguridad = CType(e.Item.Cells(14).Text, Double)
        DatoPorRecibir = CType(e.Item.Cells(15).Text, Double)
        If DatoCantidadInventarioSeguridad > 0 Then
            CantidadInventarioSeguridad = DatoCantidadInventarioSeguridad
            Resultado = (2 * CantidadInventarioSeguridad) - (DatoPorRecibir + DatoDisp)
            If Resultado > 0 Then
                If Resultado <= CantidadInventarioSeguridad Then
                    Resultado = Resultado
                Else
                    Resultado = 0
                End If
            Else
                Resultado = 0
            End If
        Else
            Resultado = 0
        End If

        e.Item.Cells(17).Text = System.Math.Round(Resultado, nDECIMALES)
    End Sub
    ''' <summary>
    ''' The safety quantity is (safety periods + delivery periods) × Promedio, written over cell 14.
    ''' Example: 0.5 + 1 periods at Promedio 20 give 30.
    ''' </summary>
    Private Sub CalculaCantidadInventarioSeguridad(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal Promedio As Double, ByVal ValorInventarioSeguridad As Double, ByVal ValorEntregaProveedor As Double)
        Dim Resultado As Double

        Resultado = (ValorInventarioSeguridad + ValorEntregaProveedor) * Promedio
        e.Item.Cells(14).Text = System.Math.Round(Resultado, nDECIMALES)
    End Sub
    ''' <summary>
    ''' Converts the supplier delivery days in cell 18 into periods of the selected average type by
    ''' dividing by 1, 7, 15, 30 or 365. The result is returned ByRef and written back over cell 18.
    ''' Example: 14 days with "Semanal" give 2. Any other ddlTipoPromedio value leaves the ByRef
    ''' value unchanged, which is 0 as passed from DGDatosCalculoCeldas.
    ''' </summary>
    Private Sub CalculaTiempoEntrega(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal Promedio As Double, ByRef ValorEntregaProveedor As Double)
        Dim DiasEntregaProveedor As Double

        DiasEntregaProveedor = CType(e.Item.Cells(18).Text, Double)
        Select Case ddlTipoPromedio.SelectedValue
            Case "Diario"
                ValorEntregaProveedor = DiasEntregaProveedor / 1
            Case "Semanal"
                ValorEntregaProveedor = DiasEntregaProveedor / 7
            Case "Quincenal"
                ValorEntregaProveedor = DiasEntregaProveedor / 15
            Case "Mensual"
                ValorEntregaProveedor = DiasEntregaProveedor / 30
            Case "Anual"
                ValorEntregaProveedor = DiasEntregaProveedor / 365
        End Select
        e.Item.Cells(18).Text = System.Math.Round(ValorEntregaProveedor, nDECIMALES)
    End Sub
    ''' <summary>
    ''' Converts the safety-stock days in cell 13 into periods in the same way as
    ''' CalculaTiempoEntrega, returns the result ByRef and writes it over cell 13. Example: 45 days
    ''' with "Mensual" give 1.5.
    ''' </summary>
    Private Sub CalculaInventarioSeguridad(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal Promedio As Double, ByRef ValorInventarioSeguridad As Double)
        Dim DiasInventarioSeguridad As Double

        DiasInventarioSeguridad = CType(e.Item.Cells(13).Text, Double)
        Select Case ddlTipoPromedio.SelectedValue
            Case "Diario"
                ValorInventarioSeguridad = DiasInventarioSeguridad / 1
            Case "Semanal"
                ValorInventarioSeguridad = DiasInventarioSeguridad / 7
            Case "Quincenal"
                ValorInventarioSeguridad = DiasInventarioSeguridad / 15
            Case "Mensual"
                ValorInventarioSeguridad = DiasInventarioSeguridad / 30
            Case "Anual"
                ValorInventarioSeguridad = DiasInventarioSeguridad / 365
        End Select
        e.Item.Cells(13).Text = System.Math.Round(ValorInventarioSeguridad, nDECIMALES)
    End Sub
    ''' <summary>
    ''' Available coverage puts cell 10 / Promedio into cell 11 (0 when Promedio is not positive)
    ''' and cell 10 − Promedio into cell 12. Example: available 60 with Promedio 20 gives 3 and 40.
    ''' </summary>
    Private Sub CalculaDisponible(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal Promedio As Double)
        Dim Dato As Double
        Dim Resultado As Double

        ' A blank bound cell arrives as "&nbsp;". It is replaced by 0 so later steps that reread
        ' cell 10 can convert it.
        If e.Item.Cells(10).Text = "&nbsp;" Then
            e.Item.Cells(10).Text = CType(0, Double)
            Dato = 0
        Else
            Dato = CType(e.Item.Cells(10).Text, Double)
        End If
        If Promedio > 0 Then
            Resultado = Dato / (Promedio)
        Else
            Resultado = 0
        End If
        e.Item.Cells(11).Text = System.Math.Round(Resultado, nDECIMALES)
        ' The difference is computed even when Promedio is zero, unlike the ratio above.
        Resultado = Dato - Promedio
        e.Item.Cells(12).Text = System.Math.Round(Resultado, nDECIMALES)
    End Sub
    ''' <summary>
    ''' Computes inventory coverage from cell 7 the same way CalculaDisponible does: cell 7 /
    ''' Promedio goes into cell 8 and cell 7 − Promedio goes into cell 9. Example: inventory 45 with
    ''' Promedio 30 gives 1.5 and 15.
    ''' </summary>
    Private Sub CalculaInventario(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByVal Promedio As Double)
        Dim Dato As Double
        Dim Resultado As Double

        ' A blank cell arrives as "&nbsp;" and is set to 0 so this step and RevisaValorCeldas can
        ' convert it.
        If e.Item.Cells(7).Text = "&nbsp;" Then
            e.Item.Cells(7).Text = CType(0, Double)
            Dato = 0
        Else
            Dato = CType(e.Item.Cells(7).Text, Double)
        End If
        If Promedio > 0 Then
            Resultado = Dato / (Promedio)
        Else
            Resultado = 0
        End If
        e.Item.Cells(8).Text = System.Math.Round(Resultado, nDECIMALES)
        Resultado = Dato - Promedio
        e.Item.Cells(9).Text = System.Math.Round(Resultado, nDECIMALES)
    End Sub
    ''' <summary>
    ''' The average per period is the units in cell 4 divided by txtValorPeriodo, returned ByRef and
    ''' shown in cell 6. Example: 90 units over a period value of 3 give 30. VerificaFiltro binds
    ''' only when txtValorPeriodo is above zero, so the divisor is positive on that path.
    ''' </summary>
    Private Sub CalculaPromedio(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs, ByRef Promedio As Double)
        Dim Dato As Double

        ' Uses the same blank handling as cells 7 and 10; cell 4 lies outside the red-check range.
        If e.Item.Cells(4).Text = "&nbsp;" Then
            e.Item.Cells(4).Text = CType(0, Double)
            Dato = 0
        Else
            Dato = CType(e.Item.Cells(4).Text, Double)
        End If

        Promedio = Dato / CType(txtValorPeriodo.Text, Double)
        e.Item.Cells(6).Text = System.Math.Round(Promedio, nDECIMALES)
    End Sub
    ''' <summary>
    ''' Runs the per-row calculations in dependency order. The average feeds every later step, the
    ''' safety and delivery periods come back ByRef, and cells 14 and 19 are written before the
    ''' steps that read them. The three values start at 0 for each row, so nothing carries over
    ''' between rows.
    ''' </summary>
    Private Sub DGDatosCalculoCeldas(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim Promedio As Double
        Dim ValorInventarioSeguridad As Double
        Dim ValorEntregaProveedor As Double

        CalculaPromedio(e, Promedio)
        CalculaInventario(e, Promedio)
        CalculaDisponible(e, Promedio)
        CalculaInventarioSeguridad(e, Promedio, ValorInventarioSeguridad)
        CalculaTiempoEntrega(e, Promedio, ValorEntregaProveedor)
        CalculaCantidadInventarioSeguridad(e, Promedio, ValorInventarioSeguridad, ValorEntregaProveedor)
        CalculaPorOrdenar(e, ValorInventarioSeguridad, ValorEntregaProveedor)
        CalculaInventarioSolicitado(e, Promedio, ValorEntregaProveedor)
        CalculaATiempo(e, ValorEntregaProveedor)
        RevisaValorCeldas(e)
    End Sub
    ''' <summary>
    ''' Sets the header tooltips, whose formulas describe the calculations above. The Tipo test
    ''' converts rblTipo.SelectedValue to Double, so it needs a numeric selection.
    ''' </summary>
    Private Sub DGDatosInicializaEtiquetas(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        e.Item.Cells(0).ToolTip = "Valor de la bodega"
        e.Item.Cells(1).ToolTip = "Nombre de la bodega"
        e.Item.Cells(2).ToolTip = "Valor del producto"
        e.Item.Cells(3).ToolTip = "Nombre del producto"
        If CType(rblTipo.SelectedValue, Double) = CType(Tipo.Requerido, Double) Then
            e.Item.Cells(5).ToolTip = "Unidades requeridas"
            e.Item.Cells(6).ToolTip = "Promedio requerido (Promedio = Unidades / ValorPeriodo)"
        Else
            e.Item.Cells(5).ToolTip = "Unidades de consumo"
            e.Item.Cells(6).ToolTip = "Promedio de consumo  (Promedio = Unidades / ValorPeriodo)"
        End If
        e.Item.Cells(7).ToolTip = "Inventario del producto"
        e.Item.Cells(8).ToolTip = "Duracion del inventario del producto (DuracionInventario = Inventario / Promedio)"
        e.Item.Cells(9).ToolTip = "Diferencia del inventario del producto (DiferenciaInventario = Inventario - Promedio)"

        e.Item.Cells(10).ToolTip = "Disponible del producto"
        e.Item.Cells(11).ToolTip = "Duracion del disponible del producto (DuracionDisponible = Disponible / Promedio)"
        e.Item.Cells(12).ToolTip = "Diferencia del disponible del producto (DiferenciaDisponible = Disponible - Promedio)"

        e.Item.Cells(13).ToolTip = "Valor del inventario de seguridad (ValorInventarioSeguridad = DiasInventarioSeguridad / DiasTotalesEnElTipoDePeriodo)"
        e.Item.Cells(14).ToolTip = "Cantidad del inventario de seguridad (CantidadInventarioSeguridad = (ValorInventarioSeguridad  + ValorEntregaProveedor) * Promedio)"
        e.Item.Cells(PORRECIBIRVisible).ToolTip = "Cantidad por recibir"
        e.Item.Cells(17).ToolTip = "Cantidad por ordenar (CantidadPorOrdenar = (2 * CantidadInventarioSeguridad) - (CantidadPorRecibir + Disponible) )"

        e.Item.Cells(18).ToolTip = "Valor de entrega del proveedor (Valor Entrega Proveedor = DiasEntregaProveedor / DiasTotalesEnElTipoDePeriodo)"
        e.Item.Cells(19).ToolTip = "Cantidad del inventario del producto solicitado (CantidadInventarioSolicitado = (CantidadPorRecibir + Disponible) / Promedio)"
        e.Item.Cells(20).ToolTip = "Indica si esta en tiempo la cantidad de inventario soliciado con respecto a la entrega del proveedor (EnTiempo = Verdadero Si CantidadInventarioSolicitado <= ValorEntregaProveedor) "
    End Sub
    ''' <summary>
    ''' Central refresh path used by first load, the filter button, paging, the paging checkbox and
    ''' the radio lists. It validates both date texts, checks that the start is not after the end,
    ''' sets txtValorPeriodo, and applies the filter only when that value is above zero. An empty
    ''' date box skips the format check, because its flag starts as True.
    ''' </summary>
    Private Sub VerificaFiltro()
        Dim FechaHoraInicial, FechaHoraFinal As Date
        Dim BanderaFechaInicial As Boolean = True
        Dim BanderaFechaFinal As Boolean = True

        If txtFechaInicial.Text <> Nothing Then BanderaFechaInicial = ValidaFecha(txtFechaInicial.Text.Trim)
        If txtFechaFinal.Text <> Nothing Then BanderaFechaFinal = ValidaFecha(txtFechaFinal.Text.Trim)

        If BanderaFechaInicial Then
            If BanderaFechaFinal Then
                FechaHoraInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
                FechaHoraFinal = ConvierteFecha(txtFechaFinal.Text.Trim)

                If FechaHoraInicial <= FechaHoraFinal Then
                    CalculaValorPeriodo(FechaHoraInicial, FechaHoraFinal)
                    If CType(txtValorPeriodo.Text, Double) > 0 Then
                        AplicaFiltro()
                    Else
                        Common_Class.DisplayError(Me, "El valor del periodo no puede ser igual a cero", False)
                    End If
                Else
                    Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
        End If

    End Sub
    ''' <summary>
    ''' Adjusts the whole-period count in txtValorPeriodo by the days it misses or overshoots,
    ''' expressed in periods of iRangoDias days. Example: "Mensual" with DateDiff giving 2 months
    ''' and an end 73 days after the start puts the estimate at 60 days, 13 days short. It then adds
    ''' 13 / 30 ≈ 0.43, for about 2.43.
    ''' </summary>
    Private Sub RevisaFraccion(ByVal FechaInicial As Date, ByVal FechaFinal As Date, ByVal iRangoDias As Integer)
        Dim Fecha As Date
        Dim BalancePeriodo As Integer
        Dim ValorPeriodo As Double

        ' The estimate is counted from the start date using the whole-period value
        ' CalculaValorPeriodo set just before this call.
        Fecha = DateAdd(DateInterval.Day, CType(txtValorPeriodo.Text, Double) * iRangoDias, FechaInicial)
        If Fecha = FechaFinal Then
            txtValorPeriodo.Text = txtValorPeriodo.Text
        Else
            ' A shortfall is added as a positive day count, and a whole-period estimate that
            ' overshoots the end date is reduced by the excess days.
            If Fecha < FechaFinal Then
                BalancePeriodo = DateDiff(DateInterval.Day, Fecha, FechaFinal)
            Else
                BalancePeriodo = -DateDiff(DateInterval.Day, FechaFinal, Fecha)
            End If

            ' VB's / on two Integers returns a Double, so the fractional period is kept before
            ' rounding to nDECIMALES.
            ValorPeriodo = BalancePeriodo / iRangoDias
            txtValorPeriodo.Text = System.Math.Round(CType(txtValorPeriodo.Text, Double) + ValorPeriodo, nDECIMALES)
        End If
    End Sub
    ''' <summary>
    ''' Sets the period label, and sets txtValorPeriodo to the number of periods between the dates
    ''' for the selected average type. Only "Diario" counts both ends, so the same day gives 1. The
    ''' other types start from DateDiff and are corrected for leftover days by RevisaFraccion.
    ''' </summary>
    Private Sub CalculaValorPeriodo(ByVal FechaInicial As Date, ByVal FechaFinal As Date)
        Select Case ddlTipoPromedio.SelectedValue
            Case "Diario"
                lblValorPeriodo.Text = "Día(s)"
                txtValorPeriodo.Text = DateDiff(DateInterval.Day, FechaInicial, FechaFinal) + 1
            Case "Semanal"
                lblValorPeriodo.Text = "Semana(s)"
                ' DateDiff with DateInterval.Weekday counts whole weeks. Example: an end 17 days
                ' after the start gives 2 weeks, which is 14 days and 3 short, so the result is 2
                ' + 3/7 ≈ 2.43.
                txtValorPeriodo.Text = CType(DateDiff(DateInterval.Weekday, FechaInicial, FechaFinal), String)
                RevisaFraccion(FechaInicial, FechaFinal, 7)
            Case "Quincenal"
                lblValorPeriodo.Text = "Quincena(s)"
                ' Fortnights are measured in weeks first and then halved, so the 17-day example
                ' gives about 1.21.
                txtValorPeriodo.Text = CType(DateDiff(DateInterval.Weekday, FechaInicial, FechaFinal), String)
                RevisaFraccion(FechaInicial, FechaFinal, 7)
                txtValorPeriodo.Text = System.Math.Round(CType(txtValorPeriodo.Text, Double) / 2, nDECIMALES)
            Case "Mensual"
                lblValorPeriodo.Text = "Mes(es)"
                txtValorPeriodo.Text = CType(DateDiff(DateInterval.Month, FechaInicial, FechaFinal), String)
                RevisaFraccion(FechaInicial, FechaFinal, 30)
            Case "Anual"
                lblValorPeriodo.Text = "Año(s)"
                ' Counted in whole years, then corrected in 365-day steps.
                txtValorPeriodo.Text = CType(DateDiff(DateInterval.Year, FechaInicial, FechaFinal), String)
                RevisaFraccion(FechaInicial, FechaFinal, 365)
        End Select
    End Sub
    ''' <summary>
    ''' Restores the filter values saved by EscribeValores for this user and page. Inicializa must
    ''' fill ddlTipoPromedio before its SelectedValue is set here. The company is not read here;
    ''' Inicializa takes it from the session.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim VPC As New VariablesPC_Class
        txtIDBodega.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDBodega")
        txtFechaInicial.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".FechaInicial")
        txtFechaFinal.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".FechaFinal")
        ddlTipoPromedio.SelectedValue = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".TipoPromedio")
        txtValorPeriodo.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".ValorPeriodo")

        txtIDTipoProducto.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDTipoProducto")
        txtIDDivisionProducto.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDDivisionProducto")
        txtIDGrupoProducto.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDGrupoProducto")
        txtIDFamiliaProducto.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDFamiliaProducto")
        txtIDLineaVenta.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDLinVenta")
        txtIDProducto.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDProd")
        txtIDOrigen.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDOrigen")
        txtIDDestino.Text = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".IDDestino")

        rblTipo.SelectedValue = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".Tipo")
        rblOpcion.SelectedValue = VPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString() & ".Opcion")
        VPC = Nothing
    End Sub
    ''' <summary>
    ''' First-load setup takes the company from the session, fills the period list and restores the
    ''' saved filters. It then queries immediately when a saved warehouse exists or the query string
    ''' has Detalle=SI. Otherwise it resets the period value, type and option, where option 1 means
    ''' all products.
    ''' </summary>
    Private Sub Inicializa()
        txtIDCompania.Text = CType(Session("Cia"), String)
        txtNombreCompania.Text = CType(Session("CiaDesc"), String)
        Common_Class.LlenacomboPeriodo(ddlTipoPromedio)

        ObtieneValores()
        ' txtOpcion must copy the restored option before VerificaFiltro, because the query choice
        ' reads txtOpcion rather than rblOpcion.
        txtOpcion.Text = rblOpcion.SelectedValue
        If txtIDBodega.Text <> Nothing Then
            VerificaFiltro()
        Else
            If Page.Request.QueryString.Get("Detalle") = "SI" Then
                VerificaFiltro()
            Else
                txtValorPeriodo.Text = CStr(0)
                txtTipo.Text = CStr(0)
                txtOpcion.Text = CStr(1)
            End If
        End If
    End Sub
#End Region

#Region "Rutinas de los eventos del Page"
    ''' <summary>
    ''' On postback a cookie is first removed through Seguridad_Class. The user's name and session
    ''' role are then checked with fixed arguments, and a failed check redirects away from the page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As Seguridad_Class

        Seguridad = New Seguridad_Class
        If Page.IsPostBack Then Seguridad.EliminaCookie(Page)
        If Not Seguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, _
                                4, 35) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing
    End Sub
    ''' <summary>
    ''' Permissions are checked on every request; the remaining setup runs only on first load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load, Me.Load
        ' Put user code to initialize the page here
        ValidaPermisos()

        If Not Page.IsPostBack Then
            ' lblUsuario and txtNombreReporte are set before Inicializa because the saved-value
            ' keys and the column layout lookup read them; later postbacks reuse their values.
            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            Inicializa()
        End If
    End Sub
#End Region

#Region "Rutinas de los eventos de los Controles"
    ''' <summary>
    ''' A new filter starts again at the first page.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        DGDatos.CurrentPageIndex = 0
        VerificaFiltro()
    End Sub
    ''' <summary>
    ''' Recomputes the period value for the new average type when both dates are present and valid,
    ''' then refreshes through VerificaFiltro, which recomputes it once more. Unlike VerificaFiltro,
    ''' this handler reports an empty date box as missing.
    ''' </summary>
    Private Sub ddlTipoPromedio_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipoPromedio.SelectedIndexChanged
        Dim FechaHoraInicial, FechaHoraFinal As Date
        Dim BanderaFechaInicial As Boolean = True
        Dim BanderaFechaFinal As Boolean = True

        txtValorPeriodo.Text = ddlTipoPromedio.SelectedValue


        If txtFechaInicial.Text <> Nothing Then
            If txtFechaFinal.Text <> Nothing Then
                If txtFechaInicial.Text <> Nothing Then BanderaFechaInicial = ValidaFecha(txtFechaInicial.Text.Trim)
                If txtFechaFinal.Text <> Nothing Then BanderaFechaFinal = ValidaFecha(txtFechaFinal.Text.Trim)

                If BanderaFechaInicial Then
                    If BanderaFechaFinal Then
                        FechaHoraInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
                        FechaHoraFinal = ConvierteFecha(txtFechaFinal.Text.Trim)

                        If FechaHoraInicial <= FechaHoraFinal Then
                            CalculaValorPeriodo(FechaHoraInicial, FechaHoraFinal)
                            VerificaFiltro()
                        Else
                            Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                        End If
                    Else
                        Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
                End If
            Else
                Common_Class.DisplayError(Me, "No se ha especificado la fecha final", False)
            End If
        Else
            Common_Class.DisplayError(Me, "No se ha especificado la fecha inicial", False)
        End If
    End Sub
#End Region

#Region "Rutinas de los eventos del DataGrid"
    ''' <summary>
    ''' Fills the footer count, the header tooltips and titles, and the row calculations as DGDatos
    ''' binds each part.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' With warehouse columns 0 and 1 hidden, the count goes into cells 2 and 3 so it
                ' stays visible. DGDatos.Items holds only the rows created for this page, so the
                ' count covers the current page.
                If txtIDBodega.Text <> Nothing Then
                    e.Item.Cells(2).Text = "Registros:"
                    e.Item.Cells(3).Text = DGDatos.Items.Count.ToString
                Else
                    e.Item.Cells(0).Text = "Registros:"
                    e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                End If
            Case ListItemType.Header
                'PARA REQUERIDO
                DGDatosInicializaEtiquetas(e)
                ' The units and average headers use the required wording for Requerido; every
                ' other Tipo uses the consumption wording.
                If CType(rblTipo.SelectedValue, Double) = CType(Tipo.Requerido, Double) Then
                    e.Item.Cells(5).Text = "Unid. Requerida"
                    e.Item.Cells(6).Text = "Prom. Requerido"
                Else
                    e.Item.Cells(5).Text = "Unid. Consumo"
                    e.Item.Cells(6).Text = "Prom. Consumo"
                End If
            Case ListItemType.Item, ListItemType.AlternatingItem
                DGDatosCalculoCeldas(e)
        End Select
    End Sub
    ''' <summary>
    ''' Paging needs a rebind, so the new index is stored and the full filter path runs again.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        VerificaFiltro()
    End Sub
#End Region

#Region "Rutinas de los eventos de los controles"
    ''' <summary>
    ''' Toggling paging rebinds through VerificaFiltro so the grid renders with or without pages.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        VerificaFiltro()
    End Sub
    ''' <summary>
    ''' txtTipo keeps the chosen type, and the page index resets because the result set changes.
    ''' </summary>
    Private Sub rblTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblTipo.SelectedIndexChanged
        txtTipo.Text = rblTipo.SelectedValue
        DGDatos.CurrentPageIndex = 0
        VerificaFiltro()
    End Sub
    ''' <summary>
    ''' Requerido, Surtido and Ajuste read txtOpcion, so it must be updated before VerificaFiltro
    ''' runs.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        txtOpcion.Text = rblOpcion.SelectedValue
        DGDatos.CurrentPageIndex = 0
        VerificaFiltro()
    End Sub
#End Region
End Class
