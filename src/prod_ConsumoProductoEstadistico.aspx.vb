' Builds a per-product consumption statistics report on a web page. The chosen date range is split
' into daily, weekly, fortnightly, monthly or yearly periods, and each product's quantity for
' every period gets its own column, followed by fixed columns for total, mean, minimum, maximum,
' mode, median, variances, standard deviations and coefficients of variation. Control runs from
' the page events through VerificaFiltro, which checks the dates and computes the period count, to
' AplicaFiltro and RecuperaDatos, which load the product list, and then to InicioTabla, which
' builds the table schema, fills each row and binds the grid. Class-level arrays and counters hold
' the period ranges, the current product's quantities and the next column to write;
' CreaTablaPeriodo, AgregarCantidad and DatosEstadisticos must use them in that order, and they
' are reset before each table and each product row. Filter values are saved per user after a
' non-empty result and restored on the first load.
Imports System.Math

''' <summary>
''' Each of the shown event handlers rebuilds the whole report by calling VerificaFiltro, so the
''' report table is created again on every postback action.
''' </summary>
Public Class prod_ConsumoProductoEstadistico
    Inherits System.Web.UI.Page

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the request path on the first load; VistaReporte uses it as the report name when it
    ''' looks up the user's stored column layout.
    ''' </summary>
    Protected WithEvents txtNombreReporte As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosiciones As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreColumnas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlTipoPromedio As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Holds the number of periods as text, possibly fractional (e.g. 2.71). Its whole part sets
    ''' how many period columns are built, with a minimum of one.
    ''' </summary>
    Protected WithEvents txtValorPeriodo As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblValorPeriodo As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDTipoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDivisionProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDivision As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDGrupoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreGrupo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDFamiliaProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreFamilia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Mirrors rblTipo's selected value; set by the selection handler and given a default by
    ''' Inicializa.
    ''' </summary>
    Protected WithEvents txtTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents rblTipo As System.Web.UI.WebControls.RadioButtonList
    ''' <summary>
    ''' Mirrors rblOpcion's selected value; set by the selection handler and given a default by
    ''' Inicializa.
    ''' </summary>
    Protected WithEvents txtOpcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents rblOpcion As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Set only on the first load; later requests read the user name back from this label to key
    ''' the saved filter values and the inventory query.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaInicial As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaFinal As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDivision As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFamilia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLinea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdOrigen As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConfiguracion As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Running sum of the current product's period quantities. Agregar resets it to 0 for each
    ''' product, AgregarCantidad adds to it, and DatosEstadisticos reads it as the Total.
    ''' </summary>
    Protected WithEvents txtTotalRequerida As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Its text is read back by Varianza and by the coefficient steps, so it must be filled before
    ''' they run.
    ''' </summary>
    Protected WithEvents txtPromedio As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVarianzaM As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVarianzaP As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMediana As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtModa As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMaximo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMinimo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCoeficienteVariacionM As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCoeficienteVariacionP As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDesviacionEstandarM As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDesviacionEstandarP As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    'Estructuras    

    Private Structure RangoFecha
        ''' <summary>
        ''' Start and end of one period, both inclusive; DetalleSalida moves the end to 23:59:59
        ''' when it queries.
        ''' </summary>
        Dim FechaInicial As Date
        Dim FechaFinal As Date
    End Structure

    'Enumeraciones

    Private Enum Opcion
        ''' <summary>
        ''' Values match rblOpcion's item values; each one selects the Con, Sin or En anden variant
        ''' of the inventory and detail queries.
        ''' </summary>
        TodosProductos = 1
        ProductosSinUbicacionAnden = 2
        ProductosEnUbicacionAnden = 3
    End Enum

    ''' <summary>
    ''' Values match rblTipo's item values. They are compared as integers in DetalleSalida and as
    ''' strings in RecuperaDatos, so they must stay 0, 1 and 2 in line with the list items.
    ''' </summary>
    Private Enum Tipo
        Requerido = 0
        Consumido = 1
        Ajuste = 2
    End Enum

    'Constantes

    Private Const UNIDADESNoVisible As Integer = 4
    ''' <summary>
    ''' Grid column positions; VistaReporte keeps the ...NoVisible positions hidden whatever the
    ''' stored layout says.
    ''' </summary>
    Private Const UNIDADESVisible As Integer = 5
    Private Const PORRECIBIRNoVisible As Integer = 15
    Private Const PORRECIBIRVisible As Integer = 16
    ''' <summary>
    ''' Index of the first period column. Columns 0 to 5 are IDB, Bodega, IDP, Producto, Unidades
    ''' and PorRecibir, as created by CreaTabla and filled by Agregar.
    ''' </summary>
    Private Const INICIACAMPOINTERVALO As Integer = 6

    'Arreglos    

    Private ArregloRangoFecha() As RangoFecha
    ''' <summary>
    ''' Quantities of the current product, one per period. AgregarCantidad appends them; the
    ''' statistics routines sort the array in place, and Moda reorders it by repetition count.
    ''' </summary>
    Private ArregloCantidadRequerida() As Integer
    ''' <summary>
    ''' Number of filled entries in ArregloRangoFecha; after CreaTablaPeriodo it equals the number
    ''' of period columns.
    ''' </summary>
    Private TamanioRF As Integer = 0
    ''' <summary>
    ''' Next free index in ArregloCantidadRequerida for the current product.
    ''' </summary>
    Private TamanioCR As Integer = 0
    ''' <summary>
    ''' Index of the next period range AgregarCantidad will query.
    ''' </summary>
    Private Indice As Integer = 0
    ''' <summary>
    ''' Column of the row that is written next. AgregarCantidad advances it once per period and
    ''' DatosEstadisticos once per statistic, so both must run on the same row in that order.
    ''' </summary>
    Private CampoIntervalo As Integer = INICIACAMPOINTERVALO

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saves the filter controls per user under fixed keys so that ObtieneValores can restore them
    ''' on the next first load; the keys must match the ones read there. refreshGrid calls this only
    ''' when the grid received rows, so an empty report saves nothing.
    ''' </summary>
    Private Sub EscribeValores()

        Dim ClsVariables As New VariablesPC_Class

        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDBodega", txtIDBodega.Text)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDCompania", txtIDCompania.Text)

        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.FechaInicial", txtFechaInicial.Text)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.FechaFinal", txtFechaFinal.Text)
        ' Stores the period type text, which ObtieneValores assigns back to
        ' ddlTipoPromedio.SelectedValue.
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.TipoPromedio", ddlTipoPromedio.SelectedValue)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.ValorPeriodo", txtValorPeriodo.Text)

        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDTipoProducto", txtIDTipoProducto.Text)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDDivisionProducto", txtIDDivisionProducto.Text)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDGrupoProducto", txtIDGrupoProducto.Text)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDFamiliaProducto", txtIDFamiliaProducto.Text)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDLinVenta", txtIDLineaVenta.Text)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDProd", txtIDProducto.Text)

        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDOrigen", txtIDOrigen.Text)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDDestino", txtIDDestino.Text)

        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.Tipo", rblTipo.SelectedValue)
        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.Opcion", rblOpcion.SelectedValue)

        ClsVariables.Escribe(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.ValorPeriodo", txtValorPeriodo.Text)

        ' Err is checked once, after all writes, so a failed write shows only this general
        ' message.
        If ClsVariables.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Applies a per-user column layout to the grid. Each stored row gives a column position and a
    ''' visibility flag. When no rows are stored, it records the currently visible positions and
    ''' header texts in txtPosiciones and txtNombreColumnas instead.
    ''' </summary>
    Private Sub VistaReporte()

        Dim ClsVistaReporte As New VistaReporte_Class
        Dim VariablesVistaReporte As DataSet
        Dim TablaImpresora As DataTable
        Dim Renglon As DataRow
        Dim I As Integer = 0

        ' The layout is looked up by user name and by the report name set on the first load.
        ClsVistaReporte.IDUsuario = User.Identity.Name.Trim
        ClsVistaReporte.NombreReporte = txtNombreReporte.Text.Trim

        VariablesVistaReporte = ClsVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not ClsVistaReporte.Err Then

            TablaImpresora = VariablesVistaReporte.Tables(0)

            If TablaImpresora.Rows.Count() > 0 Then
                For Each Renglon In TablaImpresora.Rows
                    ClsVistaReporte.Posicion = CType(TablaImpresora.Rows(I)("Posicion"), Integer)
                    ClsVistaReporte.Visible = CType(TablaImpresora.Rows(I)("Visible"), String)

                    ' Any flag other than SI hides the column, and the UNIDADESNoVisible and
                    ' PORRECIBIRNoVisible positions stay hidden even when the flag is SI.
                    If ClsVistaReporte.Visible = "SI" And ClsVistaReporte.Posicion <> UNIDADESNoVisible And ClsVistaReporte.Posicion <> PORRECIBIRNoVisible Then
                        ' Posicion indexes DGDatos.Columns directly, so a stored position past the
                        ' last grid column throws.
                        Me.DGDatos.Columns(ClsVistaReporte.Posicion).Visible = True
                    Else
                        Me.DGDatos.Columns(ClsVistaReporte.Posicion).Visible = False
                    End If
                    I = I + 1
                Next
            Else
                ' Both lists are rebuilt from empty with ConcatenaCadena and a comma separator,
                ' positions and header texts in the same column order.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For I = 0 To Me.DGDatos.Columns.Count - 1
                    If Me.DGDatos.Columns(I).Visible Then
                        txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, I, ",")
                        txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, Me.DGDatos.Columns(I).HeaderText.Trim, ",")
                    End If
                Next
            End If
        Else
            DisplayError(Me, ClsVistaReporte.ErrorStr, False)
        End If

        ClsVistaReporte = Nothing

    End Sub

    ''' <summary>
    ''' Binds the finished table to the grid through a DataView. The Finally block runs even after a
    ''' bind error: when the grid has items it applies the stored column layout and saves the
    ''' filters, otherwise it unbinds so the grid shows nothing.
    ''' </summary>
    Private Sub refreshGrid(ByVal TablaDatos As DataTable)

        Dim vDatos As New DataView(TablaDatos)

        Try
            chkPaginacion.Enabled = True
            DGDatos.DataSource = vDatos
            DGDatos.DataBind()
        Catch ex As Exception
            DisplayError(Me, ex.Message, False)
        Finally
            ' With paging on, Items holds only the rows of the current page. An empty result
            ' neither changes the column layout nor saves the filter values.
            If DGDatos.Items.Count > 0 Then
                VistaReporte()
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
            vDatos = Nothing
            TablaDatos = Nothing
        End Try

    End Sub

    'Varianza = µ1=(d(1) - d(xx))²
    '   si n > 1
    '       ?² = (µ1 + ... + µn) / n
    '   sino 
    '       ?² = "#N/A"

    '  1. d(1) = x(1) - d(xx)
    '  .
    '  .
    '  n. d(n) = x(n) - d(xx)

    Private Sub Varianza()

        ' Computes both variances of the current product's quantities from the mean in
        ' txtPromedio. Each deviation from the mean is squared and the squares are summed, then
        ' divided by n for the population value and by n - 1 for the sample value. Example: 2, 4,
        ' 4, 6 with mean 4 give squares 4, 0, 0, 4 and a sum of 8, so the population variance is 8
        ' / 4 = 2 and the sample variance is 8 / 3 ≈ 2.67.
        Dim d As Double
        Dim dp As Double
        Dim dc As Double
        Dim Tamanio As Integer
        Dim I As Integer

        Dim ArregloDesviacion() As Double
        Dim ArregloDesviacionCuadrado() As Double

        ' Tamanio is at least 1 here, because DatosEstadisticos calls this only for a non-empty
        ' array.
        Tamanio = ArregloCantidadRequerida.Length
        Array.Sort(ArregloCantidadRequerida)
        ReDim ArregloDesviacion(0)

        For I = 0 To ArregloCantidadRequerida.GetUpperBound(0)

            ' Subtracts the text of txtPromedio, which VB converts to a number, so the deviation
            ' uses the rounded mean that is shown, not the exact one.
            d = ArregloCantidadRequerida(I) - Me.txtPromedio.Text
            ' ReDim Preserve grows the array by one slot per element, so it ends with exactly
            ' Tamanio deviations.
            ReDim Preserve ArregloDesviacion(I)
            ArregloDesviacion(I) = d

        Next

        ReDim ArregloDesviacionCuadrado(0)

        For I = 0 To ArregloDesviacion.GetUpperBound(0)

            dc = Math.Pow(ArregloDesviacion(I), 2)
            ReDim Preserve ArregloDesviacionCuadrado(I)
            ArregloDesviacionCuadrado(I) = dc

        Next

        For I = 0 To ArregloDesviacionCuadrado.GetUpperBound(0)
            dp += ArregloDesviacionCuadrado(I)
        Next

        ' The population variance divides by n; with a single value it is 0.
        Me.txtVarianzaP.Text = System.Math.Round(dp / Tamanio, nDECIMALES)

        ' A single value has no sample variance, so the text "#N/A" is stored. DatosEstadisticos
        ' copies it and uses it to skip the sample deviation and both coefficients.
        If Tamanio = 1 Then
            Me.txtVarianzaM.Text = "#N/A"
        Else
            Me.txtVarianzaM.Text = System.Math.Round(dp / (Tamanio - 1), nDECIMALES)
        End If

    End Sub

    'Mediana
    '   Si n es Impar
    '       x = x( (n+1) / 2 )
    '   Sino
    '       x = (x(n/2) + x((n/2)+1)) / 2

    Private Sub Mediana()

        ' Finds the median of the sorted quantities by 1-based position, as in the formula above,
        ' and subtracts 1 to get 0-based indexes. Example: 5 values use position 3, index 2. For 4
        ' values it averages positions 2 and 3, indexes 1 and 2, so 2, 4, 4, 6 gives (4 + 4) / 2 =
        ' 4.
        Dim pos As Integer
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim Tamanio As Integer
        Dim v1 As Double
        Dim v2 As Double

        Tamanio = ArregloCantidadRequerida.Length
        ' The array must be sorted again because Moda, which runs first, leaves it ordered by
        ' repetition count.
        Array.Sort(ArregloCantidadRequerida)

        If ArregloCantidadRequerida.Length Mod 2 > 0 Then
            If Tamanio = 1 Then
                Me.txtMediana.Text = System.Math.Round(ArregloCantidadRequerida(0), nDECIMALES)
            Else
                ' For odd sizes (Tamanio + 1) / 2 is an exact whole number, so storing it in an
                ' Integer loses nothing.
                pos = (Tamanio + 1) / 2
                Me.txtMediana.Text = System.Math.Round(ArregloCantidadRequerida(pos - 1), nDECIMALES)
            End If
        Else
            ' For even sizes Tamanio / 2 is exact; pos1 and pos2 are the two middle 1-based
            ' positions.
            pos1 = Tamanio / 2
            pos2 = (Tamanio / 2) + 1
            If pos1 = 0 Then
                v1 = System.Math.Round(CDbl(ArregloCantidadRequerida(0)), nDECIMALES)
            Else
                v1 = System.Math.Round(CDbl(ArregloCantidadRequerida(pos1 - 1)), nDECIMALES)
            End If
            If pos2 = 0 Then
                v2 = System.Math.Round(CDbl(ArregloCantidadRequerida(0)), nDECIMALES)
            Else
                v2 = System.Math.Round(CDbl(ArregloCantidadRequerida(pos2 - 1)), nDECIMALES)
            End If
            Me.txtMediana.Text = System.Math.Round((v1 + v2) / 2, nDECIMALES)
        End If

    End Sub

    '1. Element Rank N Repeat
    '2. Rank 1 = 1
    '____i=2-----------------------+-------------------------+
    '          | x(i-1) = x(i)     | x(i-1) != x(i)          |
    '          | repeat(i) =       | repeat(i) =             |
    '          | repeat(i-1) + 1   | 1                       |
    '___________________________________________________________
    '_____i=3 a n------------------+-------------------------+---------
    '          | x(i-1) = x(i)     | x(i-1) != x(i)          |
    '          | repeat(i) =       | repeat(i) =             |
    '          | repeat(i-1) + 1   | 1                       |
    '          | rank(i) = rank(i-1)   | rank(i) = rank(i-1) + 1|
    '       +-------------------------+-------------------------+

    Private Sub Moda()

        ' Finds the most repeated quantity. The array must already be sorted so equal values are
        ' adjacent; ArregloRepeticion(i) then holds the running count of the value at i within its
        ' run. Sorting the counts together with the values moves the highest count, and its value,
        ' to the end. Example: 2, 4, 4, 6 gives counts 1, 1, 2, 1, so the mode is 4; 2, 4, 6 gives
        ' all counts 1 and "#N/A".
        Dim Contador As Integer = 0
        Dim Valor As Double
        Dim ValorAnterior As Double = -1
        Dim ArregloRepeticion() As Double

        'Calcula el tamaño maximo posible del arreglo de repeticiones.
        ReDim ArregloRepeticion(0)

        For I As Integer = 0 To ArregloCantidadRequerida.GetUpperBound(0)

            'Toma el valor del arreglo de reques.
            Valor = ArregloCantidadRequerida(I)

            'Incrementa el tamaño del arreglo.
            ReDim Preserve ArregloRepeticion(Contador)

            'Si es el mismo valor anterior.
            If ValorAnterior = Valor Then
                'Incrementa las veces que se ha repetido el dato.
                ArregloRepeticion(Contador) = ArregloRepeticion(Contador - 1) + 1
            Else
                'Inicializa el arreglo de repeticion.
                ArregloRepeticion(Contador) = 1
            End If

            'Siguiente valor.
            ValorAnterior = Valor
            Contador += 1

        Next

        'Ordena el arreglo de repeticiones y quien este en la posicion mayor es la respuesta.
        Array.Sort(ArregloRepeticion, ArregloCantidadRequerida)

        ' A highest count of 1 means no value repeats. When several values tie for the highest
        ' count, any of them may end up last, since Array.Sort does not keep the order of equal
        ' keys.
        If ArregloRepeticion(ArregloRepeticion.GetUpperBound(0)) = 1 Then
            Me.txtModa.Text = "#N/A"
        Else
            ' The values are whole numbers here, so the text needs no rounding; DatosEstadisticos
            ' rounds it anyway when it copies it into the row.
            Me.txtModa.Text = CStr(ArregloCantidadRequerida(ArregloCantidadRequerida.GetUpperBound(0)))
        End If

    End Sub

    'Calculos reaizados:
    '   Minimo: Valor del periodo minimo del arreglo.
    '   Maximo: Valor del periodo maximo del arreglo.
    '   Moda: Valor que mas se repite en el arreglo.
    '   Mediana: Listando los elementos del arreglo en orden acendente, se saca el promedio de los elementos centrales.
    '   Varianza:
    '
    '       dev = x{i} - Media Aritmetica
    '       Tamaño = n{elementos del arreglo}
    '           If Tamaño = 1 then
    '               Varianza2 = "#N/A"' Porque hay un solo elemento y no hay desviacion estandar.
    '           Else
    '               Varianza2 =  µ{dev²} * 1/(Tamaño - 1)   Porque, Calculo1 = u{dev²}  y  Varianza2 = u{dev²} * 1/(n - 1)
    '       End If
    '   Total: Sumatoria del total de las diferentes cantidades calculadas.
    '   Promedio: Sumatoria de los valores de las diferentes cantidades que se mostraron durante el periodo / Ultimo periodo.
    Private Function DatosEstadisticos(ByRef RenglonDatos As DataRow) As Boolean

        '   Tamaño: Tamaño del arreglo (Nota: Se ordena el arreglo).
        Dim Tamanio As Integer = ArregloCantidadRequerida.Length
        ' Fills the twelve statistics columns of the row in schema order, starting at the current
        ' CampoIntervalo, and copies each value into its text box. The order of steps matters:
        ' Varianza reads txtPromedio, the deviations read the variance texts, and the coefficients
        ' read the sample deviation, the mean and the median. When the product has no period
        ' quantities it writes nothing and returns False.
        Dim regreso As Boolean = False

        If Tamanio > 0 Then

            regreso = True

            'Calcula el Total
            Me.txtTotal.Text = Me.txtTotalRequerida.Text
            ' The total is the running sum kept by AgregarCantidad; e.g. quantities 2, 4, 4, 6
            ' give 16.
            RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtTotal.Text), nDECIMALES)
            CampoIntervalo += 1

            'Ordena el arreglo.
            Array.Sort(ArregloCantidadRequerida)

            'Calcula el Promedio
            Me.txtPromedio.Text = System.Math.Round(CDbl(Me.txtTotalRequerida.Text) / Tamanio, nDECIMALES)
            ' The mean divides by the number of period columns, so a period value of 2.71 divides
            ' the total by 2; e.g. 16 / 4 = 4 for four periods.
            RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtPromedio.Text), nDECIMALES)
            CampoIntervalo += 1

            'Calcula el Minimo
            Me.txtMinimo.Text = System.Math.Round(CDbl(ArregloCantidadRequerida(ArregloCantidadRequerida.GetLowerBound(0))), nDECIMALES)
            ' After sorting, the lower bound holds the smallest quantity and the upper bound the
            ' largest.
            RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtMinimo.Text), nDECIMALES)
            CampoIntervalo += 1

            'Calcula el Maximo
            Me.txtMaximo.Text = System.Math.Round(CDbl(ArregloCantidadRequerida(ArregloCantidadRequerida.GetUpperBound(0))), nDECIMALES)
            RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtMaximo.Text), nDECIMALES)
            CampoIntervalo += 1

            'Calcula la Moda
            Moda()
            ' "#N/A" is stored as text; the columns from Moda onward are String so they can hold
            ' it.
            If Me.txtModa.Text = "#N/A" Then
                RenglonDatos(CampoIntervalo) = Me.txtModa.Text
            Else
                RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtModa.Text), nDECIMALES)
            End If
            CampoIntervalo += 1

            'Calcula la Mediana
            Mediana()
            If Me.txtMediana.Text = "#N/A" Then
                RenglonDatos(CampoIntervalo) = Me.txtMediana.Text
            Else
                RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtMediana.Text), nDECIMALES)
            End If
            CampoIntervalo += 1

            'Calcula la Varianza Poblacional
            Varianza()
            If Me.txtVarianzaP.Text = "#N/A" Then
                RenglonDatos(CampoIntervalo) = Me.txtVarianzaP.Text
            Else
                RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtVarianzaP.Text), nDECIMALES)
            End If
            CampoIntervalo += 1

            'Calcula la Desviacion Estandar Poblacional
            If Me.txtVarianzaP.Text = "#N/A" Then
                Me.txtDesviacionEstandarP.Text = "#N/A"
                RenglonDatos(CampoIntervalo) = Me.txtDesviacionEstandarP.Text
            Else
                ' Math.Sqrt receives the variance text converted implicitly, so the deviation is
                ' the root of the rounded variance, e.g. √2 ≈ 1.41.
                Me.txtDesviacionEstandarP.Text = System.Math.Round(Math.Sqrt(Me.txtVarianzaP.Text), nDECIMALES)
                RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtDesviacionEstandarP.Text), nDECIMALES)
            End If
            CampoIntervalo += 1

            'Calcula la Varianza
            If Me.txtVarianzaM.Text = "#N/A" Then
                RenglonDatos(CampoIntervalo) = Me.txtVarianzaM.Text
            Else
                RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtVarianzaM.Text), nDECIMALES)
            End If
            CampoIntervalo += 1

            'Calcula la Desviacion Estandar
            If Me.txtVarianzaM.Text = "#N/A" Then
                Me.txtDesviacionEstandarM.Text = "#N/A"
                RenglonDatos(CampoIntervalo) = Me.txtDesviacionEstandarM.Text
            Else
                ' Sample deviation, e.g. √2.67 ≈ 1.63 for 2, 4, 4, 6.
                Me.txtDesviacionEstandarM.Text = System.Math.Round(Math.Sqrt(Me.txtVarianzaM.Text), nDECIMALES)
                RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtDesviacionEstandarM.Text), nDECIMALES)
            End If
            CampoIntervalo += 1

            'Coeficiente Variacion con Media =	Desviacion Estandar / Media * 100
            If Me.txtDesviacionEstandarM.Text = "#N/A" Then
                ' Without a sample deviation (a single period), both coefficients are "#N/A".
                Me.txtCoeficienteVariacionP.Text = "#N/A"
                RenglonDatos(CampoIntervalo) = Me.txtCoeficienteVariacionP.Text
            Else
                'Si Media <= 0 then
                If CDbl(Me.txtPromedio.Text) > 0 Then
                    ' Both coefficients use the sample deviation, and the text keeps 2 decimals.
                    ' Example: 1.63 / 4 * 100 ≈ 40.8. A mean of zero or less gives "#N/A" instead
                    ' of a division.
                    Me.txtCoeficienteVariacionP.Text = System.Math.Round((CDbl(Me.txtDesviacionEstandarM.Text) / CDbl(Me.txtPromedio.Text)) * 100, 2)
                    RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtCoeficienteVariacionP.Text), nDECIMALES)
                Else
                    Me.txtCoeficienteVariacionP.Text = "#N/A"
                    RenglonDatos(CampoIntervalo) = Me.txtCoeficienteVariacionP.Text
                End If
            End If
            CampoIntervalo += 1

            'Coeficiente Variacion con Mediana =	Desviacion Estandar / Mediana * 100
            If Me.txtDesviacionEstandarM.Text = "#N/A" Then
                Me.txtCoeficienteVariacionM.Text = "#N/A"
                RenglonDatos(CampoIntervalo) = Me.txtCoeficienteVariacionM.Text
            Else
                'Si Mediana <= 0 then
                If CDbl(Me.txtMediana.Text) > 0 Then
                    ' Same as the mean-based coefficient but divided by the median; for 2, 4, 4, 6
                    ' the median is also 4, giving about 40.8. A median of zero or less gives
                    ' "#N/A".
                    Me.txtCoeficienteVariacionM.Text = System.Math.Round((CDbl(Me.txtDesviacionEstandarM.Text) / CDbl(Me.txtMediana.Text)) * 100, 2)
                    RenglonDatos(CampoIntervalo) = System.Math.Round(CDbl(Me.txtCoeficienteVariacionM.Text), nDECIMALES)
                Else
                    Me.txtCoeficienteVariacionM.Text = "#N/A"
                    RenglonDatos(CampoIntervalo) = Me.txtCoeficienteVariacionM.Text
                End If
            End If

        End If

        ' True whenever there was at least one period quantity. The last statistics column does
        ' not advance CampoIntervalo.
        Return regreso

    End Function

    ''' <summary>
    ''' Reduces the detail rows of one period to a single quantity written at CampoIntervalo.
    ''' Required and assigned quantities are added only when a row's document differs from the
    ''' previous row's, so a document listed on several consecutive rows counts once; surtida and
    ''' cargada are added for every row. Example: documents A, A, B with required 5, 5, 3 give 8. An
    ''' empty result writes 0.
    ''' </summary>
    Private Sub AgrupaCantidad(ByVal _DetalleSalida As DetalleSalida_Class, ByVal ConjuntoDatos As DataSet, ByRef RenglonDatos As DataRow)

        Dim I As Integer = 0
        Dim DocumentoSalida As String
        Dim CantidadRequerida As Double
        Dim CantidadAsignada As Double
        Dim CantidadSurtida As Double
        Dim CantidadCargada As Double
        Dim Tabla As DataTable = ConjuntoDatos.Tables(0)
        Dim Renglon As DataRow

        If Tabla.Rows.Count() > 0 Then

            For Each Renglon In Tabla.Rows

                'Captura los valores de cantidades requeridas.
                _DetalleSalida.IDDocumentoSalida = CType(Tabla.Rows(I)("IDDocumentoSalida"), String)
                _DetalleSalida.CantidadRequerida = CType(Tabla.Rows(I)("CantidadRequerida"), Double)
                _DetalleSalida.CantidadAsignada = CType(Tabla.Rows(I)("CantidadAsignada"), Double)
                _DetalleSalida.CantidadSurtida = CType(Tabla.Rows(I)("CantidadSurtida"), Double)
                _DetalleSalida.CantidadCargada = CType(Tabla.Rows(I)("CantidadCargada"), Double)

                ' The skip works only when rows of the same document are adjacent. The first row
                ' always counts unless its document ID is empty, since VB compares a Nothing
                ' string as empty.
                If DocumentoSalida <> _DetalleSalida.IDDocumentoSalida Then
                    'Acumulacion de las cantidades requeridas y asignadas.        
                    CantidadRequerida += _DetalleSalida.CantidadRequerida
                    CantidadAsignada += _DetalleSalida.CantidadAsignada
                End If

                'Acumulacion de las cantidades surtidas y cargadas.
                DocumentoSalida = _DetalleSalida.IDDocumentoSalida
                CantidadSurtida += _DetalleSalida.CantidadSurtida
                CantidadCargada += _DetalleSalida.CantidadCargada

                I += 1

            Next

            ' Only the required total goes into the row, whichever Tipo chose the query.
            RenglonDatos(CampoIntervalo) = System.Math.Round(CantidadRequerida, nDECIMALES)
        Else
            RenglonDatos(CampoIntervalo) = 0
        End If

    End Sub

    ''' <summary>
    ''' Runs the detail query for required quantities in the anden variant chosen by the option and,
    ''' if it succeeds, reduces the rows into the period column. Consumido and Ajuste below follow
    ''' the same pattern with their own queries.
    ''' </summary>
    Private Sub Requerido(ByVal _DetalleSalida As DetalleSalida_Class, ByRef RenglonDatos As DataRow)

        Dim ConjuntoDatos As DataSet

        Select Case CType(Me.rblOpcion.SelectedValue, Integer)

            Case Opcion.TodosProductos

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoConAnden)

            Case Opcion.ProductosSinUbicacionAnden

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoSinAnden)

            Case Opcion.ProductosEnUbicacionAnden

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoEnAnden)

        End Select

        ' On error nothing is written; DetalleSalida checks Err after this returns and shows the
        ' message.
        If Not _DetalleSalida.Err Then
            AgrupaCantidad(_DetalleSalida, ConjuntoDatos, RenglonDatos)
        End If

    End Sub

    ''' <summary>
    ''' Same as Requerido, but with the surtido detail queries.
    ''' </summary>
    Private Sub Consumido(ByVal _DetalleSalida As DetalleSalida_Class, ByRef RenglonDatos As DataRow)

        Dim ConjuntoDatos As DataSet

        Select Case CType(Me.rblOpcion.SelectedValue, Integer)

            Case Opcion.TodosProductos

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoConAnden)

            Case Opcion.ProductosSinUbicacionAnden

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoSinAnden)

            Case Opcion.ProductosEnUbicacionAnden

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoEnAnden)

        End Select

        If Not _DetalleSalida.Err Then
            AgrupaCantidad(_DetalleSalida, ConjuntoDatos, RenglonDatos)
        End If

    End Sub

    ''' <summary>
    ''' Same pattern, with the adjustment detail queries.
    ''' </summary>
    Private Sub Ajuste(ByVal _DetalleSalida As DetalleSalida_Class, ByRef RenglonDatos As DataRow)

        Dim ConjuntoDatos As DataSet

        Select Case CType(Me.rblOpcion.SelectedValue, Integer)

            Case Opcion.TodosProductos

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoConAnden)

            Case Opcion.ProductosSinUbicacionAnden

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoSinAnden)

            Case Opcion.ProductosEnUbicacionAnden

                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoEnAnden)

        End Select

        If Not _DetalleSalida.Err Then
            AgrupaCantidad(_DetalleSalida, ConjuntoDatos, RenglonDatos)
        End If

    End Sub

    ''' <summary>
    ''' Queries one product's quantity for one period and writes it into the row at CampoIntervalo
    ''' through the routine that matches Tipo. Warehouse and product come from the row's columns 0
    ''' and 2, so each row is queried for its own warehouse. Returns False and shows the error when
    ''' the query fails.
    ''' </summary>
    Private Function DetalleSalida(ByVal sFechaInicial As String, ByVal sFechaFinal As String, ByRef RenglonDatos As DataRow) As Boolean

        Dim _DetalleSalida As New DetalleSalida_Class
        Dim regreso As Boolean = False

        _DetalleSalida.TipoOrdena = "ASC"

        _DetalleSalida.IDBodega = RenglonDatos(0)
        _DetalleSalida.IDCompania = CLng(Me.txtIDCompania.Text)
        _DetalleSalida.IDProducto = Trim(RenglonDatos(2))

        _DetalleSalida.FechaInicial = ConvierteFecha(sFechaInicial)
        ' The end is moved to 23:59:59 so the whole last day counts; a period ending 7 January
        ' covers up to 7 January 23:59:59.
        _DetalleSalida.FechaFinal = AgregaHoraAFecha(ConvierteFecha(sFechaFinal), 23, 59, 59)

        ' A destination is passed only when the box is filled, so an empty box means no
        ' destination filter.
        If Me.txtIDDestino.Text.Trim <> Nothing Then
            _DetalleSalida.IDDestino = Me.txtIDDestino.Text.Trim
        End If

        ' rblTipo's value is the Tipo number; a value outside 0 to 2 runs no query and the
        ' function still returns True.
        Select Case CType(rblTipo.SelectedValue, Integer)

            Case Tipo.Requerido

                Requerido(_DetalleSalida, RenglonDatos)

            Case Tipo.Consumido

                Consumido(_DetalleSalida, RenglonDatos)

            Case Tipo.Ajuste

                Ajuste(_DetalleSalida, RenglonDatos)

        End Select

        If _DetalleSalida.Err Then
            DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else
            regreso = True
        End If

        _DetalleSalida = Nothing

        Return regreso

    End Function

    ''' <summary>
    ''' Fills every period column of one product row. For each range in ArregloRangoFecha it calls
    ''' DetalleSalida, adds the stored value to txtTotalRequerida, appends it to
    ''' ArregloCantidadRequerida and moves to the next column. Contador is the whole part of the
    ''' period value; when it is 0, the single range CreaTablaPeriodo made for that case is used. It
    ''' stops at the first failed query and returns False.
    ''' </summary>
    Private Function AgregarCantidad(ByRef RenglonDatos As DataRow) As Boolean

        ' Fix drops the fraction, so 2.71 gives 2, the same number of ranges CreaTablaPeriodo
        ' built.
        Dim Contador As Integer = CInt(Fix(CDbl(Me.txtValorPeriodo.Text)))
        Dim Tamanio As Integer = (TamanioRF + INICIACAMPOINTERVALO - 1)
        Dim FechaInicial As String
        Dim FechaFinal As String
        Dim regreso As Boolean = False

        If Contador > 0 Then

            ' Indice starts at 0 for each product, so the loop visits ranges 0 to Contador − 1 in
            ' date order.
            While Indice < Contador

                FechaInicial = ArregloRangoFecha(Indice).FechaInicial
                FechaFinal = ArregloRangoFecha(Indice).FechaFinal

                regreso = DetalleSalida(FechaInicial, FechaFinal, RenglonDatos)

                ' A failed period ends the loop with the row partly filled; Agregar then stops
                ' building the table.
                If Not regreso Then
                    Exit While
                End If

                'Acumulacion de las cantidades requeridas.        
                Me.txtTotalRequerida.Text = CDbl(Me.txtTotalRequerida.Text) + CDbl(RenglonDatos(CampoIntervalo))

                'Arreglo de las cantidades requeridas por periodo.
                ReDim Preserve ArregloCantidadRequerida(TamanioCR)
                ' The value is read back from the row's Long period column and converted to
                ' Integer, so the statistics work on whole quantities.
                ArregloCantidadRequerida(TamanioCR) = CInt(CDbl(RenglonDatos(CampoIntervalo)))

                'Aumenta la dimension del arreglo de cantidades requeridas.
                TamanioCR += 1

                'Aumenta el arreglo de rangos de fecha por periodo.
                Indice += 1

                'Aumenta el renglon de la tabla para guardar los valores requeridos.
                CampoIntervalo += 1

            End While

        Else
            ' With a period value below 1, CreaTablaPeriodo built exactly one range at index 0,
            ' covering the whole date span; Indice is 0 here because Agregar resets it.
            FechaInicial = ArregloRangoFecha(Indice).FechaInicial
            FechaFinal = ArregloRangoFecha(Indice).FechaFinal

            regreso = DetalleSalida(FechaInicial, FechaFinal, RenglonDatos)

            'Acumulacion de las cantidades requeridas.        
            If regreso Then
                Me.txtTotalRequerida.Text = CDbl(Me.txtTotalRequerida.Text) + CDbl(RenglonDatos(CampoIntervalo))
                'Arreglo de las cantidades requeridas por periodo.
                ReDim Preserve ArregloCantidadRequerida(TamanioCR)
                ArregloCantidadRequerida(TamanioCR) = (CInt(CDbl(RenglonDatos(CampoIntervalo))))

                'Aumenta la dimension del arreglo de cantidades requeridas.
                TamanioCR += 1
                'Aumenta el arreglo de rangos de fecha por periodo.
                Indice += 1
                'Aumenta el renglon de la tabla para guardar los valores requeridos.
                CampoIntervalo += 1
            Else
                'No se pudo leer el periodo.
            End If
        End If

        Return regreso

    End Function

    ''' <summary>
    ''' Adds one report row per product from the inventory result. It copies the six fixed columns,
    ''' fills the period columns with AgregarCantidad and the statistics with DatosEstadisticos,
    ''' then adds the row. Any failure or exception ends the loop and returns False, and InicioTabla
    ''' then skips binding.
    ''' </summary>
    Private Function Agregar(ByVal ConjuntoDatos As DataSet, ByRef TablaDatosAux As DataTable) As Boolean

        Dim Renglon As DataRow
        Dim Renglon2 As DataRow
        Dim I As Integer = 0
        Dim regreso As Boolean = False

        Dim TablaDatosAgregar As DataTable = ConjuntoDatos.Tables(0)

        ' An empty product list returns False, so no grid bind happens.
        If TablaDatosAgregar.Rows.Count() > 0 Then
            For Each Renglon In TablaDatosAgregar.Rows
                Try
                    ' Per-product reset: each row starts at the first period range and the first
                    ' period column, with an empty quantity list and a zero running total.
                    TamanioCR = 0
                    Indice = 0
                    CampoIntervalo = INICIACAMPOINTERVALO

                    Me.txtTotalRequerida.Text = CStr(0)

                    Renglon2 = TablaDatosAux.NewRow
                    ' Source columns are read by name, but the target uses positions 0 to 5, which
                    ' must follow the column order in CreaTabla.
                    Renglon2(0) = TablaDatosAgregar.Rows(I).Item("IDBodega")
                    Renglon2(1) = TablaDatosAgregar.Rows(I).Item("NombreBodega")
                    Renglon2(2) = TablaDatosAgregar.Rows(I).Item("IDProducto")
                    Renglon2(3) = TablaDatosAgregar.Rows(I).Item("NombreProducto")
                    Renglon2(4) = TablaDatosAgregar.Rows(I).Item("Unidades")
                    Renglon2(5) = TablaDatosAgregar.Rows(I).Item("CantidadPorRecibir")

                    regreso = AgregarCantidad(Renglon2)

                    If regreso Then

                        DatosEstadisticos(Renglon2)
                        If regreso Then
                            ' IDP is the table's primary key, so a product that appears twice in
                            ' the list throws here; the Catch reports it and stops the build.
                            TablaDatosAux.Rows.Add(Renglon2)
                            I += 1
                        Else
                            'No se pudo calcular las estadisticas.
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Catch ex As Exception
                    regreso = False
                    DisplayError(Me, ex.Message, False)
                    Exit For
                End Try
            Next
        End If

        Return regreso

    End Function

    Private Sub AumentaFechaFinal(ByVal dFechaInicial As Date, ByRef dFechaFinal As Date)

        ' Periods include both ends. A Semanal period ends 6 days after its start, so it covers 7
        ' days, and AumentaFechaInicial starts the next one the following day; periods neither
        ' overlap nor leave gaps. Diario starts and ends on the same day. The values must match
        ' the ones loaded into ddlTipoPromedio; any other value leaves the dates unchanged.
        Select Case Me.ddlTipoPromedio.SelectedValue
            Case "Diario"
                dFechaFinal = dFechaInicial
            Case "Semanal"
                dFechaFinal = DateAdd(DateInterval.Day, 6, dFechaInicial)
            Case "Quincenal"
                dFechaFinal = DateAdd(DateInterval.Day, 13, dFechaInicial)
            Case "Mensual"
                ' Mensual periods are a fixed 31 days counting both ends, not calendar months; a
                ' start of 1 February ends on 3 March in a non-leap year.
                dFechaFinal = DateAdd(DateInterval.Day, 30, dFechaInicial)
            Case "Anual"
                ' Anual periods span 366 days counting both ends, e.g. from 1 January of a
                ' non-leap year to 1 January of the next year.
                dFechaFinal = DateAdd(DateInterval.Day, 365, dFechaInicial)
        End Select

    End Sub

    ''' <summary>
    ''' Moves the start to the day after the end that AumentaFechaFinal gives, so each step equals
    ''' that method's offset plus one; the two Select Case lists must change together.
    ''' </summary>
    Private Sub AumentaFechaInicial(ByRef dFechaInicial As Date)

        Select Case Me.ddlTipoPromedio.SelectedValue
            Case "Diario"
                dFechaInicial = DateAdd(DateInterval.Day, 1, dFechaInicial)
            Case "Semanal"
                dFechaInicial = DateAdd(DateInterval.Day, 7, dFechaInicial)
            Case "Quincenal"
                dFechaInicial = DateAdd(DateInterval.Day, 14, dFechaInicial)
            Case "Mensual"
                dFechaInicial = DateAdd(DateInterval.Day, 31, dFechaInicial)
            Case "Anual"
                dFechaInicial = DateAdd(DateInterval.Day, 366, dFechaInicial)
        End Select

    End Sub

    ''' <summary>
    ''' Appends the twelve statistics columns after the period columns, in the order
    ''' DatosEstadisticos writes them by position. Total to Maximo are Double; Moda onward are
    ''' String so they can hold "#N/A".
    ''' </summary>
    Private Function CreaTablaEstadistica(ByRef TablaDatos As DataTable) As Boolean

        Dim Columna As DataColumn
        Dim regreso As Boolean = False

        Try
            'Total
            Columna = New DataColumn("Total", GetType(Double))
            TablaDatos.Columns.Add(Columna)

            'Promedio
            Columna = New DataColumn("Promedio", GetType(Double))
            TablaDatos.Columns.Add(Columna)

            'Minimo
            Columna = New DataColumn("Minimo", GetType(Double))
            TablaDatos.Columns.Add(Columna)

            'Maximo
            Columna = New DataColumn("Maximo", GetType(Double))
            TablaDatos.Columns.Add(Columna)

            'Moda
            Columna = New DataColumn("Moda", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Mediana
            Columna = New DataColumn("Mediana", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Varianza poblacional
            Columna = New DataColumn("VarianzaPoblacional", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Desviacion Estandar poblacional
            Columna = New DataColumn("DesviacionEstandarPoblacional", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Varianza
            Columna = New DataColumn("Varianza", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Desviacion Estandar
            Columna = New DataColumn("DesviacionEstandar", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Coeficiente de variacion con media
            Columna = New DataColumn("CoeficienteVariacionConMedia", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Coeficiente de variacion con mediana
            Columna = New DataColumn("CoeficienteVariacionConMediana", GetType(String))
            TablaDatos.Columns.Add(Columna)

        Catch ex As Exception
            DisplayError(Me, ex.Message, False)
        End Try

        Return regreso

    End Function

    ''' <summary>
    ''' Adds one Long column per period, named after its dates, and records each period's range in
    ''' ArregloRangoFecha for AgregarCantidad. A period value whose whole part is 0 still gets one
    ''' column spanning the full date range.
    ''' </summary>
    Private Function CreaTablaPeriodo(ByRef TablaDatos As DataTable) As Boolean

        Dim Columna As DataColumn
        Dim NombreColumna As String
        ' The whole part of the period value sets the loop count; e.g. 2.71 gives 2 columns.
        Dim Contador As Integer = CInt(Fix(CDbl(Me.txtValorPeriodo.Text)))
        Dim dFechaInicial As Date = ConvierteFecha(Me.txtFechaInicial.Text)
        Dim dFechaFinal As Date = ConvierteFecha(Me.txtFechaFinal.Text)
        Dim dFechaFinal2 As Date = ConvierteFecha(Me.txtFechaFinal.Text)
        Dim regreso As Boolean = False

        Try

            ' Every period but the last ends where AumentaFechaFinal puts it. The last always ends
            ' on the chosen final date and absorbs the remainder. Example: 1 to 20 January,
            ' Semanal, value 2.71 gives periods 1–7 and 8–20 January.
            If Contador > 0 Then
                While Contador > 0

                    If Contador > 1 Then
                        AumentaFechaFinal(dFechaInicial, dFechaFinal)
                    Else
                        dFechaFinal = dFechaFinal2
                    End If

                    NombreColumna = ConvierteFecha(dFechaInicial) & " --> " & ConvierteFecha(dFechaFinal)
                    ' Period columns are typed Long; AgregarCantidad reads them back as the
                    ' per-period quantities.
                    Columna = New DataColumn(NombreColumna, GetType(Long))
                    TablaDatos.Columns.Add(Columna)

                    'Controla el rango de fechas de cada periodo.
                    ReDim Preserve ArregloRangoFecha(TamanioRF)
                    ArregloRangoFecha(TamanioRF).FechaInicial = dFechaInicial
                    ArregloRangoFecha(TamanioRF).FechaFinal = dFechaFinal
                    'Aumenta la dimension del arreglo que contiene los rangos de fecha.
                    TamanioRF += 1

                    AumentaFechaInicial(dFechaInicial)
                    Contador -= 1
                End While
                regreso = True
            Else
                ' Reached when the period value is below 1, e.g. about 0.03 for Mensual from 31
                ' January to 1 February, which gives one column from the start date to the final
                ' date.
                NombreColumna = ConvierteFecha(dFechaInicial) & " --> " & ConvierteFecha(dFechaFinal)
                Columna = New DataColumn(NombreColumna, GetType(Long))
                TablaDatos.Columns.Add(Columna)

                'Controla el rango de fechas de cada periodo.
                ReDim Preserve ArregloRangoFecha(TamanioRF)
                ArregloRangoFecha(TamanioRF).FechaInicial = dFechaInicial
                ArregloRangoFecha(TamanioRF).FechaFinal = dFechaFinal
                'Aumenta la dimension del arreglo que contiene los rangos de fecha.
                TamanioRF += 1
                regreso = True
            End If

        Catch ex As Exception
            DisplayError(Me, ex.Message, False)
        End Try

        Return regreso

    End Function

    ''' <summary>
    ''' Creates a new DataTable with the six fixed columns, the period columns and the statistics
    ''' columns, in the order by position that Agregar, AgregarCantidad and DatosEstadisticos depend
    ''' on. Returns the result of CreaTablaPeriodo, and adds the statistics columns only when that
    ''' succeeded.
    ''' </summary>
    Private Function CreaTabla(ByRef TablaDatos As DataTable) As Boolean

        Dim Columna As DataColumn
        Dim Llaves(0) As DataColumn
        Dim regreso As Boolean = False

        TablaDatos = New DataTable

        Try
            'IDB (Alterno para Usar en la comparación del Producto)
            Columna = New DataColumn("IDB", GetType(Long))
            TablaDatos.Columns.Add(Columna)

            'Bodega
            Columna = New DataColumn("Bodega", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'IDP (Alterno para Usar en la comparación del Producto)
            Columna = New DataColumn("IDP", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Establece las llaves primarias.
            Llaves(0) = Columna
            TablaDatos.PrimaryKey = Llaves

            'Producto
            Columna = New DataColumn("Producto", GetType(String))
            TablaDatos.Columns.Add(Columna)

            'Unidades
            Columna = New DataColumn("Unidades", GetType(Double))
            TablaDatos.Columns.Add(Columna)

            'Por Recibir
            Columna = New DataColumn("PorRecibir", GetType(Double))
            TablaDatos.Columns.Add(Columna)

            'Periodo
            regreso = CreaTablaPeriodo(TablaDatos)

            If regreso Then
                CreaTablaEstadistica(TablaDatos)
            End If
        Catch ex As Exception
            DisplayError(Me, ex.Message, False)
        End Try

        Return regreso

    End Function

    ''' <summary>
    ''' Resets the shared period and quantity state before building, because several change handlers
    ''' can each run VerificaFiltro in one postback. Setting TamanioRF to 0 makes CreaTablaPeriodo
    ''' overwrite the range array from the start. The grid is bound only when the schema and every
    ''' row were built.
    ''' </summary>
    Private Sub InicioTabla(ByVal ConjuntoDatos As DataSet)

        Dim TablaDatos As DataTable

        TamanioRF = 0
        TamanioCR = 0
        Indice = 0
        CampoIntervalo = INICIACAMPOINTERVALO

        Me.txtTotalRequerida.Text = CStr(0)

        If CreaTabla(TablaDatos) Then
            If Agregar(ConjuntoDatos, TablaDatos) Then
                ' Paging follows the check box each time the grid is rebuilt.
                DGDatos.AllowPaging = chkPaginacion.Checked
                refreshGrid(TablaDatos)
            End If
        End If

        TablaDatos = Nothing

    End Sub

    ''' <summary>
    ''' Picks the inventory query for the required-quantity report. When neither origin nor
    ''' destination is filled, it uses the ProductoMas query of the chosen anden option; otherwise
    ''' it uses the plain report query. The result is returned by assigning to the function name;
    ''' Surtido, Consumido and Ajuste below follow the same pattern.
    ''' </summary>
    Private Function Requerido(ByVal InventarioBodega As InventarioBodega_Class) As DataSet

        Select Case CInt(Me.rblOpcion.SelectedValue)

            Case CInt(Opcion.TodosProductos)

                ' An empty text box compares equal to Nothing, so blank filters count as not set.
                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Requerido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasRequeridoConUbicAnden)
                Else
                    Requerido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteRequeridoConUbicAnden)
                End If

            Case CInt(Opcion.ProductosSinUbicacionAnden)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Requerido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasRequeridoSinUbicAnden)
                Else
                    Requerido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteRequeridoSinUbicAnden)
                End If

            Case CInt(Opcion.ProductosEnUbicacionAnden)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Requerido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasRequeridoEnUbicAnden)
                Else
                    Requerido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteRequeridoEnUbicAnden)
                End If

        End Select

    End Function

    ''' <summary>
    ''' Same selection with the supplied-quantity queries; RecuperaDatos uses it for Tipo.Consumido.
    ''' </summary>
    Private Function Surtido(ByVal InventarioBodega As InventarioBodega_Class) As DataSet

        Select Case CInt(Me.rblOpcion.SelectedValue)

            Case CInt(Opcion.TodosProductos)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Surtido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasSurtidoConUbicAnden)
                Else
                    Surtido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteSurtidoConUbicAnden)
                End If

            Case CInt(Opcion.ProductosSinUbicacionAnden)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Surtido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasSurtidoSinUbicAnden)
                Else
                    Surtido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteSurtidoSinUbicAnden)
                End If

            Case CInt(Opcion.ProductosEnUbicacionAnden)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Surtido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasSurtidoEnUbicAnden)
                Else
                    Surtido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteSurtidoEnUbicAnden)
                End If

        End Select

    End Function

    ''' <summary>
    ''' Same selection with the consumption queries.
    ''' </summary>
    Private Function Consumido(ByVal InventarioBodega As InventarioBodega_Class) As DataSet

        Select Case CInt(Me.rblOpcion.SelectedValue)

            Case CInt(Opcion.TodosProductos)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Consumido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasConsumidoConUbicAnden)
                Else
                    Consumido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteConsumidoConUbicAnden)
                End If

            Case CInt(Opcion.ProductosSinUbicacionAnden)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Consumido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasConsumidoSinUbicAnden)
                Else
                    Consumido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteConsumidoSinUbicAnden)
                End If

            Case CInt(Opcion.ProductosEnUbicacionAnden)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Consumido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasConsumidoEnUbicAnden)
                Else
                    Consumido = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteConsumidoEnUbicAnden)
                End If

        End Select

    End Function

    ''' <summary>
    ''' Same selection with the adjustment queries.
    ''' </summary>
    Private Function Ajuste(ByVal InventarioBodega As InventarioBodega_Class) As DataSet

        Select Case CInt(Me.rblOpcion.SelectedValue)

            Case CInt(Opcion.TodosProductos)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Ajuste = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasAjusteConUbicAnden)
                Else
                    Ajuste = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteAjusteConUbicAnden)
                End If

            Case CInt(Opcion.ProductosSinUbicacionAnden)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Ajuste = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasAjusteSinUbicAnden)
                Else
                    Ajuste = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteAjusteSinUbicAnden)
                End If

            Case CInt(Opcion.ProductosEnUbicacionAnden)

                If Me.txtIDOrigen.Text = Nothing And Me.txtIDDestino.Text = Nothing Then
                    Ajuste = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteProductoMasAjusteEnUbicAnden)
                Else
                    Ajuste = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteAjusteEnUbicAnden)
                End If

        End Select

    End Function

    ''' <summary>
    ''' Builds the inventory filter from the page, runs the product-list query that matches rblTipo
    ''' and, on success, enables the option controls and builds the report. Optional filters are set
    ''' only when their box is filled. The timestamp is refreshed whether or not the query
    ''' succeeded.
    ''' </summary>
    Private Sub RecuperaDatos()

        Dim ConjuntoDatos As DataSet
        Dim InventarioBodega As New InventarioBodega_Class

        ' IDBodega is left unset when the box is empty; each result row still carries its
        ' warehouse in column 0 for the detail queries.
        If Me.txtIDBodega.Text <> Nothing Then
            InventarioBodega.IDBodega = CInt(CLng(Me.txtIDBodega.Text))
        End If

        InventarioBodega.IDCompania = CInt(CLng(Me.txtIDCompania.Text))
        ' Full days: from 00:00:00 on the start date to 23:59:59 on the final date.
        InventarioBodega.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaInicial.Text.Trim), 0, 0, 0)
        InventarioBodega.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(Me.txtFechaFinal.Text.Trim), 23, 59, 59)
        InventarioBodega.IDUsuario = Me.lblUsuario.Text.Trim

        'Valores opciones.
        If Me.txtIDTipoProducto.Text <> Nothing Then
            InventarioBodega.IDTipoProducto = CInt(Me.txtIDTipoProducto.Text)
        End If

        If Me.txtIDDivisionProducto.Text <> Nothing Then
            InventarioBodega.IDDivisionProducto = CInt(Me.txtIDDivisionProducto.Text)
        End If

        If Me.txtIDGrupoProducto.Text <> Nothing Then
            InventarioBodega.IDGrupoProducto = CInt(Me.txtIDGrupoProducto.Text)
        End If

        If Me.txtIDFamiliaProducto.Text <> Nothing Then
            InventarioBodega.IDFamiliaProducto = CInt(Me.txtIDFamiliaProducto.Text)
        End If

        If Me.txtIDLineaVenta.Text <> Nothing Then
            InventarioBodega.IDLineaVenta = CInt(Me.txtIDLineaVenta.Text)
        End If

        If Me.txtIDProducto.Text <> Nothing Then
            InventarioBodega.IDProducto = Trim(Me.txtIDProducto.Text)
        End If

        If Me.txtIDOrigen.Text <> Nothing Then
            InventarioBodega.IDOrigen = Trim(Me.txtIDOrigen.Text)
        End If

        If Me.txtIDDestino.Text <> Nothing Then
            InventarioBodega.IDDestino = Trim(Me.txtIDDestino.Text)
        End If

        '0. Requerido.
        '1. Consumido.
        '2. Ajuste.
        Select Case Me.rblTipo.SelectedValue
            Case CStr(Tipo.Requerido)

                ConjuntoDatos = Requerido(InventarioBodega)

            Case CStr(Tipo.Consumido)
                ' The Consumido choice reads the supplied-quantity queries through Surtido.
                ConjuntoDatos = Surtido(InventarioBodega)

            Case CStr(Tipo.Ajuste)

                ConjuntoDatos = Ajuste(InventarioBodega)

        End Select

        If Not InventarioBodega.Err Then

            Me.rblTipo.Enabled = True
            Me.rblOpcion.Enabled = True
            Me.chkPaginacion.Enabled = True
            Me.cmdConfiguracion.Disabled = False

            InicioTabla(ConjuntoDatos)

        Else
            DisplayError(Me, InventarioBodega.ErrorStr, False)
        End If

        Me.lblTimeStamp.Text = Now.ToString
        InventarioBodega = Nothing

    End Sub

    ''' <summary>
    ''' Refreshes every name box from its ID through the catalog readIndex lookups, clears the name
    ''' when the ID is blank, then loads the data. IDs are converted with CInt or CLng, so
    ''' non-numeric text in a numeric ID box throws here.
    ''' </summary>
    Private Sub AplicaFiltro()

        'Nombre valor de Bodega.
        If Me.txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))
        Else
            Me.txtNombreBodega.Text = Nothing
        End If

        'Nombre valor de Tipo.
        If Me.txtIDTipoProducto.Text <> Nothing Then
            Me.txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(Me.txtIDTipoProducto.Text))
        Else
            Me.txtNombreTipo.Text = Nothing
        End If

        'Nombre de valor de Division.
        If Me.txtIDDivisionProducto.Text <> Nothing Then
            Me.txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDDivisionProducto.Text), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            Me.txtNombreDivision.Text = Nothing
        End If

        'Nombre de valor de Grupo.
        If Me.txtIDGrupoProducto.Text <> Nothing Then
            Me.txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDGrupoProducto.Text), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            Me.txtNombreGrupo.Text = Nothing
        End If

        'Nombre de valor de Familia.
        If Me.txtIDFamiliaProducto.Text <> Nothing Then
            Me.txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDFamiliaProducto.Text), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            Me.txtNombreFamilia.Text = Nothing
        End If

        'Nombre de valor de Linea.
        If Me.txtIDLineaVenta.Text <> Nothing Then
            Me.txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)
        Else
            Me.txtNombreLineaVenta.Text = Nothing
        End If

        'Nombre de valor de Producto.
        If Me.txtIDProducto.Text <> Nothing Then
            ' Products are looked up by company and product code.
            Me.txtNombreProducto.Text = Producto_Class.readIndex(CLng(Me.txtIDCompania.Text), Me.txtIDProducto.Text.Trim)
        Else
            Me.txtNombreProducto.Text = Nothing
        End If

        'Nombre de valor de Origen.
        If Me.txtIDOrigen.Text <> Nothing Then
            Me.txtNombreOrigen.Text = Origen_Class.readIndex(Me.txtIDOrigen.Text.Trim)
        Else
            Me.txtNombreOrigen.Text = Nothing
        End If

        'Nombre de valor de Destino.
        If Me.txtIDDestino.Text <> Nothing Then
            Me.txtNombreDestino.Text = Destino_Class.readIndex(Me.txtIDDestino.Text.Trim)
        Else
            Me.txtNombreDestino.Text = Nothing
        End If

        RecuperaDatos()

    End Sub

    ''' <summary>
    ''' Sets header tooltips by cell position: fixed columns 0 to 5, then one per period from cell
    ''' 6, then the twelve statistics. The statistics start after max(whole period value, 1) cells,
    ''' matching CreaTablaPeriodo's single column for values below 1. A value of 2.71 puts the Total
    ''' tooltip on cell 8 and the last coefficient on cell 19.
    ''' </summary>
    Private Sub DGDatosInicializaEtiquetas(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        Dim Cantidad As Integer = CInt(Fix(CDbl(Me.txtValorPeriodo.Text)))
        Dim IndicePeriodo As Integer = 0

        e.Item.Cells(0).ToolTip = "Valor de la bodega"
        e.Item.Cells(1).ToolTip = "Nombre de la bodega"
        e.Item.Cells(2).ToolTip = "Valor del producto"
        e.Item.Cells(3).ToolTip = "Nombre del producto"
        ' rblTipo's value is compared as a number with Tipo.Requerido (0); Consumido and Ajuste
        ' both get the consumption tooltip.
        If (CDbl(rblTipo.SelectedValue) = Tipo.Requerido) Then
            e.Item.Cells(4).ToolTip = "Unidades requeridas"
        Else
            e.Item.Cells(4).ToolTip = "Unidades de consumo"
        End If
        e.Item.Cells(5).ToolTip = "Cantidad por recibir"

        While (IndicePeriodo < Cantidad)
            ' Period n sits at cell 5 + n, so the first period is cell 6.
            e.Item.Cells(5 + IndicePeriodo + 1).ToolTip = "Periodo " & (IndicePeriodo + 1).ToString

            IndicePeriodo += 1

        End While

        ' Mirrors CreaTablaPeriodo, which still makes one period column when the whole period
        ' count is 0.
        If Cantidad = 0 Then
            Cantidad = 1
        End If

        e.Item.Cells(5 + Cantidad + 1).ToolTip = "Sumatoria total ( ?t = i=1-->n ?x(i) )"
        e.Item.Cells(5 + Cantidad + 2).ToolTip = "Media aritmética ( µ = i=1-->n 1/n*?x(i) )"
        e.Item.Cells(5 + Cantidad + 3).ToolTip = "Valor mínimo ( Min(x(i)) )"
        e.Item.Cells(5 + Cantidad + 4).ToolTip = "Valor máximo ( Max(x(i)) )"
        e.Item.Cells(5 + Cantidad + 5).ToolTip = "Valor que más se repite (Puede no existir moda si no se repite ninguno)"
        e.Item.Cells(5 + Cantidad + 6).ToolTip = "Mediana ( m{Impar} = x((n+1)/2) ; m{Par} = (x(n/2) + x((n/2)+1)) / 2 )"
        e.Item.Cells(5 + Cantidad + 7).ToolTip = "Varianza Poblacional ( s² = i=1-->n 1/n*?(x(i) - µ)² )"
        e.Item.Cells(5 + Cantidad + 8).ToolTip = "Desviación Estándar Poblacional ( s = v²s² )"
        e.Item.Cells(5 + Cantidad + 9).ToolTip = "Varianza ( ?² = i=1-->n 1/(n-1)*?(x(i) - µ)² )"
        e.Item.Cells(5 + Cantidad + 10).ToolTip = "Desviación Estándar ( ? = v²?² )"
        e.Item.Cells(5 + Cantidad + 11).ToolTip = "Coeficiente Variación con la Media ( CVµ = (?/µ) * 100 )"
        e.Item.Cells(5 + Cantidad + 12).ToolTip = "Coeficiente Variación con la Mediana ( CVm = (?/m) * 100 )"

    End Sub

    ''' <summary>
    ''' Hides the warehouse ID and name cells of a grid item when a single warehouse is filtered,
    ''' and shows them otherwise.
    ''' </summary>
    Private Sub VisualizaBodega(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        If Me.txtIDBodega.Text <> Nothing Then
            e.Item.Cells(0).Visible = False
            e.Item.Cells(1).Visible = False
            e.Item.Cells(0).Visible = False
            e.Item.Cells(1).Visible = False
        Else
            e.Item.Cells(0).Visible = True
            e.Item.Cells(1).Visible = True
            e.Item.Cells(0).Visible = True
            e.Item.Cells(1).Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Overrides header texts by cell position: short ID labels over the warehouse and product
    ''' codes, a label over Unidades that depends on Tipo, and readable names for five statistics
    ''' columns. It uses the same max(whole period value, 1) offset as DGDatosInicializaEtiquetas.
    ''' </summary>
    Private Sub TituloEncabezadoGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        Dim CantidadDias As Integer = Fix(CDbl(Me.txtValorPeriodo.Text))

        e.Item.Cells(0).Text = "ID"
        e.Item.Cells(2).Text = "ID"

        If CDbl(rblTipo.SelectedValue) = Tipo.Requerido Then
            e.Item.Cells(4).Text = "Unid. Requerida"
        Else
            e.Item.Cells(4).Text = "Unid. Consumo"
        End If

        e.Item.Cells(5).Text = "Por Recibir"
        ' Same minimum of one period column as in DGDatosInicializaEtiquetas.
        If CantidadDias = 0 Then
            CantidadDias = 1
        End If

        ' Only these five statistics headers are replaced; the others keep their default text.
        e.Item.Cells(5 + CantidadDias + 7).Text = "Varianza Poblacional"
        e.Item.Cells(5 + CantidadDias + 8).Text = "Desviacion Estandar Poblacional"
        e.Item.Cells(5 + CantidadDias + 10).Text = "Desviacion Estandar"
        e.Item.Cells(5 + CantidadDias + 11).Text = "Coeficiente Variacion Con Media"
        e.Item.Cells(5 + CantidadDias + 12).Text = "Coeficiente Variacion Con Mediana"

    End Sub

    ''' <summary>
    ''' Gate for every report rebuild. It checks both date formats and that the start is not after
    ''' the end, recomputes the period value for the chosen type, and requires that value to be
    ''' above zero before AplicaFiltro runs. Each failure shows one message and builds nothing.
    ''' </summary>
    Private Sub VerificaFiltro()

        Dim dFechaInicial As Date
        Dim dFechaFinal As Date
        Dim FechaInicialOK As Boolean = True
        Dim FechaFinalOK As Boolean = True

        'Valida que las fechas sean correctas.        
        If Me.txtFechaInicial.Text <> Nothing Then
            ' A blank date skips the format check and keeps its flag True.
            FechaInicialOK = ValidaFecha(Me.txtFechaInicial.Text.Trim)
        End If

        If Me.txtFechaFinal.Text <> Nothing Then
            FechaFinalOK = ValidaFecha(Me.txtFechaFinal.Text.Trim)
        End If

        If FechaInicialOK Then
            If FechaFinalOK Then
                'Valida que las fechas sean menor o igual la fecha inicial al fecha final.
                dFechaInicial = ConvierteFecha(Me.txtFechaInicial.Text.Trim)
                dFechaFinal = ConvierteFecha(Me.txtFechaFinal.Text.Trim)
                If dFechaInicial <= dFechaFinal Then
                    ' This overwrites txtValorPeriodo, so a restored or typed period value is
                    ' never used; the value always comes from the dates.
                    CalculaValorPeriodo(dFechaInicial, dFechaFinal)

                    ' Zero is possible, e.g. Semanal with both dates on the same day: 0 whole
                    ' weeks and no days left over. Diario on one day gives 1.
                    If CDbl(Me.txtValorPeriodo.Text) > 0 Then
                        AplicaFiltro()
                    Else
                        DisplayError(Me, "El valor del periodo no puede ser igual a cero", False)
                    End If
                Else
                    DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                End If
            Else
                DisplayError(Me, "El formato de la fecha final es incorrecto", False)
            End If
        Else
            DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
        End If

    End Sub

    ''' <summary>
    ''' Adjusts the whole-period count in txtValorPeriodo by the days left over. It adds value ×
    ''' iRangoDias days to the start, then adds or subtracts the gap to the final date divided by
    ''' iRangoDias. Semanal, 1 to 20 January: 2 weeks reach 15 January, 5 days remain, 2 + 5/7 ≈
    ''' 2.71. Mensual, 31 January to 1 February in a non-leap year: 1 month, 30 days reach 2 March,
    ''' 29 days too far, 1 − 29/30 ≈ 0.03.
    ''' </summary>
    Private Sub RevisaFraccion(ByVal FechaInicial As Date, ByVal FechaFinal As Date, ByVal iRangoDias As Integer)

        Dim dTempo As Date
        Dim VariosDias As Integer
        Dim ValorPeriodo As Double

        ' Here the period value is still a whole number, set by CalculaValorPeriodo just before
        ' the call.
        dTempo = DateAdd(DateInterval.Day, CDbl(Me.txtValorPeriodo.Text) * iRangoDias, FechaInicial)
        If dTempo = FechaFinal Then
            Me.txtValorPeriodo.Text = Me.txtValorPeriodo.Text
        ElseIf dTempo < FechaFinal Then
            VariosDias = DateDiff(DateInterval.Day, dTempo, FechaFinal)
            ValorPeriodo = VariosDias / iRangoDias
            Me.txtValorPeriodo.Text = System.Math.Round(CDbl(Me.txtValorPeriodo.Text) + ValorPeriodo, nDECIMALES)
        Else
            VariosDias = DateDiff(DateInterval.Day, FechaFinal, dTempo)
            ValorPeriodo = VariosDias / iRangoDias
            Me.txtValorPeriodo.Text = System.Math.Round(CDbl(Me.txtValorPeriodo.Text) - ValorPeriodo, nDECIMALES)
        End If

    End Sub

    ''' <summary>
    ''' Sets the period unit label and derives txtValorPeriodo from the dates. Only Diario counts
    ''' both ends (1 to 3 January gives 3). Semanal, Mensual and Anual take whole units from
    ''' DateDiff and let RevisaFraccion add the remainder. Quincenal counts weeks the same way and
    ''' halves them, so 1 to 20 January gives about 2.71 / 2 ≈ 1.36 and one column.
    ''' </summary>
    Private Sub CalculaValorPeriodo(ByVal FechaInicial As Date, ByVal FechaFinal As Date)

        Select Case Me.ddlTipoPromedio.SelectedValue
            Case "Diario"
                Me.lblValorPeriodo.Text = "Día(s)"
                Me.txtValorPeriodo.Text = CStr(DateDiff(DateInterval.Day, FechaInicial, FechaFinal) + 1)
            Case "Semanal"
                Me.lblValorPeriodo.Text = "Semana(s)"
                ' DateInterval.Weekday makes DateDiff count whole 7-day spans, so 19 days give 2.
                Me.txtValorPeriodo.Text = CStr(DateDiff(DateInterval.Weekday, FechaInicial, FechaFinal))
                RevisaFraccion(FechaInicial, FechaFinal, 7)
            Case "Quincenal"
                Me.lblValorPeriodo.Text = "Quincena(s)"
                Me.txtValorPeriodo.Text = CStr(DateDiff(DateInterval.Weekday, FechaInicial, FechaFinal))
                RevisaFraccion(FechaInicial, FechaFinal, 7)
                Me.txtValorPeriodo.Text = CStr(System.Math.Round(CDbl(Me.txtValorPeriodo.Text) / 2, nDECIMALES))
            Case "Mensual"
                Me.lblValorPeriodo.Text = "Mes(es)"
                ' DateDiff by month counts month boundaries crossed, not elapsed 30-day spans,
                ' which is why RevisaFraccion may have to subtract.
                Me.txtValorPeriodo.Text = CStr(DateDiff(DateInterval.Month, FechaInicial, FechaFinal))
                RevisaFraccion(FechaInicial, FechaFinal, 30)
            Case "Anual"
                Me.lblValorPeriodo.Text = "Año(s)"
                Me.txtValorPeriodo.Text = CStr(DateDiff(DateInterval.Year, FechaInicial, FechaFinal))
                RevisaFraccion(FechaInicial, FechaFinal, 365)
        End Select

    End Sub

    ''' <summary>
    ''' Restores the filters saved by EscribeValores for this user, using the same keys. The company
    ''' is not read back here; Inicializa takes it from the session.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim ClsVariables As New VariablesPC_Class

        Me.txtIDBodega.Text = ClsVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDBodega")

        Me.txtFechaInicial.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.FechaInicial")
        Me.txtFechaFinal.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.FechaFinal")
        Me.ddlTipoPromedio.SelectedValue = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.TipoPromedio")
        ' Restored, but VerificaFiltro recomputes it from the dates before it is used.
        Me.txtValorPeriodo.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.ValorPeriodo")

        Me.txtIDTipoProducto.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDTipoProducto")
        Me.txtIDDivisionProducto.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDDivisionProducto")
        Me.txtIDGrupoProducto.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDGrupoProducto")
        Me.txtIDFamiliaProducto.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDFamiliaProducto")
        Me.txtIDLineaVenta.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDLinVenta")
        Me.txtIDProducto.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDProd")

        Me.txtIDOrigen.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDOrigen")
        Me.txtIDDestino.Text = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDDestino")

        Me.rblTipo.SelectedValue = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.Tipo")
        Me.rblOpcion.SelectedValue = ClsVariables.ObtieneValor(Me.lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.Opcion")

        ClsVariables = Nothing

    End Sub

    Private Sub Inicializa()
        'Valores de Cia.
        Me.txtIDCompania.Text = CStr(Session("Cia"))
        Me.txtNombreCompania.Text = CStr(Session("CiaDesc"))

        ' Must run before ObtieneValores, which selects a saved value in this list.
        LlenacomboPeriodo(Me.ddlTipoPromedio)

        ObtieneValores()

        ' Values are saved only after a non-empty report, so a saved warehouse means such a report
        ' ran with a warehouse filter; it is run again straight away.
        If Me.txtIDBodega.Text <> Nothing Then ' Bodega Seleccionada
            VerificaFiltro()
        Else
            Me.txtValorPeriodo.Text = CStr(CDbl(Tipo.Requerido))
            Me.txtTipo.Text = CStr(CDbl(Tipo.Requerido))
            Me.txtOpcion.Text = CStr(CDbl(Opcion.TodosProductos))
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request. On a postback it removes a cookie through Seguridad_Class, then
    ''' checks the user and the session role against fixed arguments, and redirects to the
    ''' invalid-access page when the check fails.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 35) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing

    End Sub

    ''' <summary>
    ''' The permission check comes first; setup runs only on the first load, and on postbacks the
    ''' control events rebuild the report.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            ' The user name is kept in this label for later requests.
            Me.lblUsuario.Text = User.Identity.Name
            Me.lblTimeStamp.Text = Now.ToString
            ' The request path is the report name VistaReporte uses to find the user's stored
            ' column layout.
            Me.txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString()

            Inicializa()
        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        VerificaFiltro()

    End Sub

    ''' <summary>
    ''' Both dates are required before recomputing. The period value is first set to the selected
    ''' type text and then replaced by CalculaValorPeriodo; VerificaFiltro repeats the checks and
    ''' the calculation, then builds the report.
    ''' </summary>
    Private Sub ddlTipoPromedio_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipoPromedio.SelectedIndexChanged

        Dim FechaInicial As Date
        Dim FechaFinal As Date
        Dim FechaInicialOK As Boolean = True
        Dim FechaFinalOK As Boolean = True

        Me.txtValorPeriodo.Text = ddlTipoPromedio.SelectedValue

        If Me.txtFechaInicial.Text <> Nothing Then
            If Me.txtFechaFinal.Text <> Nothing Then
                If Me.txtFechaInicial.Text <> Nothing Then
                    FechaInicialOK = ValidaFecha(Me.txtFechaInicial.Text.Trim)
                End If

                If Me.txtFechaFinal.Text <> Nothing Then
                    FechaFinalOK = ValidaFecha(Me.txtFechaFinal.Text.Trim)
                End If
                If FechaInicialOK Then
                    If FechaFinalOK Then
                        'Valida que las fechas sean menor o igual la fecha inicial al fecha final.
                        FechaInicial = ConvierteFecha(Me.txtFechaInicial.Text.Trim)
                        FechaFinal = ConvierteFecha(Me.txtFechaFinal.Text.Trim)
                        If FechaInicial <= FechaFinal Then
                            CalculaValorPeriodo(FechaInicial, FechaFinal)
                            VerificaFiltro()
                        Else
                            DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                        End If
                    Else
                        DisplayError(Me, "El formato de la fecha final es incorrecto", False)
                    End If
                Else
                    DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
                End If
            Else
                DisplayError(Me, "No se ha especificado la fecha final", False)
            End If
        Else
            DisplayError(Me, "No se ha especificado la fecha inicial", False)
        End If

    End Sub

    ''' <summary>
    ''' Header items get titles and then tooltips. The footer shows the number of grid items, under
    ''' the product columns when a warehouse is filtered and under the warehouse columns otherwise;
    ''' with paging on, the count covers only the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Header
                TituloEncabezadoGrid(e)
                DGDatosInicializaEtiquetas(e)

            Case System.Web.UI.WebControls.ListItemType.Footer
                If Me.txtIDBodega.Text <> Nothing Then
                    e.Item.Cells(2).Text = "Registros:"
                    e.Item.Cells(3).Text = DGDatos.Items.Count.ToString
                Else
                    e.Item.Cells(0).Text = "Registros:"
                    e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                End If
        End Select

    End Sub

    ''' <summary>
    ''' The page index is set before the rebuild because VerificaFiltro binds the grid again from
    ''' fresh data.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        DGDatos.CurrentPageIndex = e.NewPageIndex
        VerificaFiltro()

    End Sub

    ''' <summary>
    ''' AllowPaging is set here and again in InicioTabla from the same check box before the grid is
    ''' bound.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        VerificaFiltro()

    End Sub

    ''' <summary>
    ''' The hidden mirror is updated before the rebuild; DetalleSalida and RecuperaDatos read the
    ''' radio list itself.
    ''' </summary>
    Private Sub rblTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblTipo.SelectedIndexChanged

        'Si el tipo cambia se actualiza el filtro y se aplican las opciones.
        Me.txtTipo.Text = Me.rblTipo.SelectedValue
        VerificaFiltro()

    End Sub

    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged

        'Si la opcion cambia se actualiza el filtro y se aplican las opciones.
        Me.txtOpcion.Text = Me.rblOpcion.SelectedValue
        VerificaFiltro()

    End Sub
End Class
