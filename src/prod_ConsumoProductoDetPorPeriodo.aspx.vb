' Shows, for one product in one warehouse and company, how much was required, assigned, picked and
' loaded (or adjusted) over a date range split into consecutive periods. It also shows descriptive
' statistics of the required quantity per period. On first load the filters come from the query
' string and from values saved for the user. A table of empty periods is built, and binding it
' fires one detail query per grid row, whose sums are written straight into that row's cells.
' While the shared flag Inicio is set, paging is off and each row's required quantity is stored in
' an array that the statistics routines sort and read in a fixed order.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.IO.File
Imports System.Web.UI.WebControls

Public Class prod_ConsumoProductoDetPorPeriodo
    Inherits System.Web.UI.Page

#Region " Inicia definición de valores "

    ''' <summary>
    ''' Required quantity of every period, one entry per bound row. It is filled only during the
    ''' first binding (while Inicio is True), then sorted and reordered in place by the statistics
    ''' routines.
    ''' </summary>
    Private ArregloCantidadRequerida() As Integer
    ''' <summary>
    ''' Next free index in ArregloCantidadRequerida. As a page field it starts at 0 on each request,
    ''' so the first row overwrites the single slot created when the header is bound.
    ''' </summary>
    Private Tamanio As Integer = 0
    ''' <summary>
    ''' True only from Inicializa until the first bind's statistics are done, and it gates array
    ''' filling, the statistics and the no-paging first bind. It is False on every postback because
    ''' the page object is rebuilt per request.
    ''' </summary>
    Private Inicio As Boolean = False

    '''''''''''''''''''''''''''''''''''''''''''''''''
    'Opciones de secciones de codigo para imprimir
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Private Enum Opcion
        ''' <summary>
        ''' Compared with the integer in txtOpcion to choose among the ConAnden, SinAnden and
        ''' EnAnden query variants.
        ''' </summary>
        TodosProductos = 1
        ProductosSinUbicacionAnden = 2
        ProductosEnUbicacionAnden = 3
    End Enum

    '''''''''''''''''''''''''''''''
    'Tipos de detalle de documento
    '''''''''''''''''''''''''''''''
    Private Enum Tipo
        ''' <summary>
        ''' No explicit values, so Requerido is 0, Consumido 1 and Ajuste 2; txtTipo must hold those
        ''' integers.
        ''' </summary>
        Requerido
        Consumido
        Ajuste
    End Enum

#End Region

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe quitar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Definición de métodos"

    ''' <summary>
    ''' Called after each row's query. Requerido and Consumido show all four quantity columns, while
    ''' Ajuste leaves only column 6 visible, which TituloEncabezadoGrid heads "Ajuste". Any other
    ''' value of txtTipo leaves visibility as it was.
    ''' </summary>
    Private Sub VistaGrid()

        Select Case CType(txtTipo.Text, Integer)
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
    ''' Sums the detail rows into the four quantity cells of the grid row being bound. Required and
    ''' assigned are added only when the document id differs from the previous row's, so a document
    ''' repeated on consecutive rows counts once; picked and loaded add every row. This relies on
    ''' rows of one document being adjacent. Example: rows (A,10,10,3,3), (A,10,10,4,4), (B,5,5,5,5)
    ''' give 15, 15, 12, 12. With no rows the cells keep the zeros bound from the period table.
    ''' </summary>
    Private Sub AgrupaCantidad(ByVal _DetalleSalida As DetalleSalida_Class, ByVal e As DataGridItemEventArgs, ByVal ConjuntoDatos As DataSet)
        Dim nRow As Integer = 0
        Dim Tabla As DataTable = ConjuntoDatos.Tables(0)
        Dim DataRowitem As DataRow
        Dim IDDocumentoSalida As String
        Dim CantidadRequerida As Double
        Dim CantidadAsignada As Double
        Dim CantidadSurtida As Double
        Dim CantidadCargada As Double

        If Tabla.Rows.Count > 0 Then
            For Each DataRowitem In Tabla.Rows

                ' nRow advances with the For Each, so Tabla.Rows(nRow) is always the current
                ' DataRowitem.
                _DetalleSalida.IDDocumentoSalida = Tabla.Rows(nRow).Item("IDDocumentoSalida")
                _DetalleSalida.CantidadRequerida = Tabla.Rows(nRow).Item("CantidadRequerida")
                _DetalleSalida.CantidadAsignada = Tabla.Rows(nRow).Item("CantidadAsignada")
                _DetalleSalida.CantidadSurtida = Tabla.Rows(nRow).Item("CantidadSurtida")
                _DetalleSalida.CantidadCargada = Tabla.Rows(nRow).Item("CantidadCargada")

                ' Compares only with the document id of the row just before, not with all earlier
                ' rows.
                If IDDocumentoSalida <> _DetalleSalida.IDDocumentoSalida Then
                    CantidadRequerida += _DetalleSalida.CantidadRequerida
                    CantidadAsignada += _DetalleSalida.CantidadAsignada
                End If

                IDDocumentoSalida = _DetalleSalida.IDDocumentoSalida

                'Acumula las cantidades
                CantidadSurtida += _DetalleSalida.CantidadSurtida
                CantidadCargada += _DetalleSalida.CantidadCargada

                nRow += 1

            Next

            ' Overwrites the bound zeros; CeldaGrid reads these texts right after this to build
            ' the totals and the statistics array.
            e.Item.Cells(4).Text = CType(CantidadRequerida, String)
            e.Item.Cells(5).Text = CType(CantidadAsignada, String)
            e.Item.Cells(6).Text = CType(CantidadSurtida, String)
            e.Item.Cells(7).Text = CType(CantidadCargada, String)
        End If

    End Sub

    ''' <summary>
    ''' Runs the required-quantity query variant chosen by txtOpcion. If the query class reports no
    ''' error, it groups the returned rows into the grid row.
    ''' </summary>
    Private Sub Requerido(ByVal _DetalleSalida As DetalleSalida_Class, ByVal e As DataGridItemEventArgs)
        Dim ConjuntoDatos As DataSet

        Select Case CType(txtOpcion.Text, Integer)
            Case Opcion.TodosProductos
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoConAnden)
            Case Opcion.ProductosSinUbicacionAnden
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoSinAnden)
            Case Opcion.ProductosEnUbicacionAnden
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoEnAnden)
        End Select

        If Not _DetalleSalida.Err Then
            AgrupaCantidad(_DetalleSalida, e, ConjuntoDatos)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Requerido, using the picked (Surtido) query variants.
    ''' </summary>
    Private Sub Consumido(ByVal _DetalleSalida As DetalleSalida_Class, ByVal e As DataGridItemEventArgs)
        Dim ConjuntoDatos As DataSet

        Select Case CType(txtOpcion.Text, Integer)
            Case Opcion.TodosProductos
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoConAnden)
            Case Opcion.ProductosSinUbicacionAnden
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoSinAnden)
            Case Opcion.ProductosEnUbicacionAnden
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoEnAnden)
        End Select

        If Not _DetalleSalida.Err Then
            AgrupaCantidad(_DetalleSalida, e, ConjuntoDatos)
        End If
    End Sub

    ''' <summary>
    ''' Same flow with the adjustment query variants; their picked sum lands in column 6, the only
    ''' one VistaGrid leaves visible for this type.
    ''' </summary>
    Private Sub Ajuste(ByVal _DetalleSalida As DetalleSalida_Class, ByVal e As DataGridItemEventArgs)
        Dim ConjuntoDatos As DataSet

        Select Case CType(txtOpcion.Text, Integer)
            Case Opcion.TodosProductos
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoConAnden)
            Case Opcion.ProductosSinUbicacionAnden
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoSinAnden)
            Case Opcion.ProductosEnUbicacionAnden
                ConjuntoDatos = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoPorProductoAjustePorPeriodoEnAnden)
        End Select

        If Not _DetalleSalida.Err Then
            AgrupaCantidad(_DetalleSalida, e, ConjuntoDatos)
        End If
    End Sub

    ''' <summary>
    ''' Builds one detail query for the period of the grid row being bound and dispatches it by
    ''' txtTipo. It then shows the error, or adjusts column visibility on success.
    ''' </summary>
    Private Sub DetalleSalida(ByVal sFechaInicial As String, ByVal sFechaFinal As String, ByVal e As DataGridItemEventArgs)

        ' Almacena el detalle de documentos
        Dim _DetalleSalida As New DetalleSalida_Class

        ' Asigna el ordenamiento y los datos de la consulta
        _DetalleSalida.TipoOrdena = "ASC"
        _DetalleSalida.IDBodega = CLng(txtIDBodega.Text)
        _DetalleSalida.IDCompania = CLng(txtIDCompania.Text)
        _DetalleSalida.IDProducto = txtIDProducto.Text.Trim
        _DetalleSalida.FechaInicial = ConvierteFecha(sFechaInicial)
        ' The end date is pushed to 23:59:59 so movements during the whole final day fall inside
        ' the period.
        _DetalleSalida.FechaFinal = AgregaHoraAFecha(ConvierteFecha(sFechaFinal), 23, 59, 59)
        ' The destination filter is set only when one was saved for the user.
        If txtIDDestino.Text.Trim <> Nothing Then
            _DetalleSalida.IDDestino = txtIDDestino.Text.Trim
        End If

        ' Determina si es requerido, consumo o ajuste
        Select Case CType(txtTipo.Text, Integer)
            Case Tipo.Requerido
                Requerido(_DetalleSalida, e)
            Case Tipo.Consumido
                Consumido(_DetalleSalida, e)
            Case Tipo.Ajuste
                Ajuste(_DetalleSalida, e)
        End Select

        ' Err is checked after the dispatch, so a failure in any of the three query paths is
        ' reported here, once.
        If _DetalleSalida.Err Then
            Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else
            ' Dependiendo del tipo de consulta, se acomoda la vista del Grid
            VistaGrid()
        End If

        _DetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Handles one data row: it fills its quantities, adds them to the running totals kept in text
    ''' boxes (reset at the header), and on the first bind records the required quantity. Cells 2
    ''' and 3 hold the period's start and end dates as rendered text.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        Dim sFechaInicial As String = e.Item.Cells(2).Text
        Dim sFechaFinal As String = e.Item.Cells(3).Text

        DetalleSalida(sFechaInicial, sFechaFinal, e)

        ' Acumula total requerido
        txtTotalRequerida.Text = CType(CType(txtTotalRequerida.Text, Double) + CType(e.Item.Cells(4).Text, Double), String)

        ' Acumula total asignada
        If e.Item.Cells(5).Text <> "&nbsp;" Then
            ' An empty grid cell renders as &nbsp; and would fail the Double conversion. Cell 4
            ' has no such guard, so it must always hold a number.
            txtTotalAsignada.Text = CType(CType(txtTotalAsignada.Text, Double) + CType(e.Item.Cells(5).Text, Double), String)
        End If

        ' Acumula total surtida
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            txtTotalSurtida.Text = CType(CType(txtTotalSurtida.Text, Double) + CType(e.Item.Cells(6).Text, Double), String)
        End If

        ' Acumula total cargada
        If e.Item.Cells(7).Text <> "&nbsp;" Then
            txtTotalCargada.Text = CType(CType(txtTotalCargada.Text, Double) + CType(e.Item.Cells(7).Text, Double), String)
        End If

        ' Grows the array by one slot per row. CInt(CDbl(...)) rounds the required quantity to a
        ' whole number with banker's rounding, so 12.5 becomes 12 and 13.5 becomes 14.
        If Inicio Then
            ReDim Preserve ArregloCantidadRequerida(Tamanio)
            ArregloCantidadRequerida(Tamanio) = CInt(CDbl(e.Item.Cells(4).Text))
            Tamanio += 1
        End If
    End Sub


    ''' <summary>
    ''' Needs txtPromedio to be set first. It subtracts that rounded mean from each stored quantity,
    ''' squares the differences and sums them. It then divides by n for the population variance and
    ''' by n−1 for the sample variance. Example: values 2, 4, 6 with mean 4 give differences −2, 0,
    ''' 2 and squares 4, 0, 4, summing to 8. That gives a population variance of 8/3 ≈ 2.67 and a
    ''' sample variance of 8/2 = 4.
    ''' </summary>
    Private Sub Varianza()
        Dim dVarianzaAjustada As Double
        Dim dDenominadorVarianza As Double
        Dim nTamanioMuestral As Integer

        nTamanioMuestral = ArregloCantidadRequerida.Length

        Array.Sort(ArregloCantidadRequerida)

        ' Obtiene las diferencias entre la media y la cantidad requerida
        Dim DiferenciasMediaCantidadRequerida As Double()
        Dim Contador As Integer
        Dim dTerminoDiferenciasMediaCantidadRequerida As Double
        ' Empieza la resta de la diferencia
        ReDim DiferenciasMediaCantidadRequerida(0)
        ' The intermediate arrays grow one slot per pass and end with the same length as the
        ' input.
        For Contador = 0 To ArregloCantidadRequerida.GetUpperBound(0)
            dTerminoDiferenciasMediaCantidadRequerida = ArregloCantidadRequerida(Contador) - CType(txtPromedio.Text, Double)
            ReDim Preserve DiferenciasMediaCantidadRequerida(Contador)
            DiferenciasMediaCantidadRequerida(Contador) = dTerminoDiferenciasMediaCantidadRequerida
        Next

        ' Obtiene el cuadrado de las diferencias
        Dim CuadradoDiferenciasMediaCantidadRequerida As Double()
        Dim dTerminoCuadradoDiferenciasMediaCantidadRequerida As Double
        ' Empieza la elevacion al cuadrado de la diferencia
        ReDim CuadradoDiferenciasMediaCantidadRequerida(0)
        For Contador = 0 To DiferenciasMediaCantidadRequerida.GetUpperBound(0)
            dTerminoCuadradoDiferenciasMediaCantidadRequerida = DiferenciasMediaCantidadRequerida(Contador) ^ 2
            ReDim Preserve CuadradoDiferenciasMediaCantidadRequerida(Contador)
            CuadradoDiferenciasMediaCantidadRequerida(Contador) = dTerminoCuadradoDiferenciasMediaCantidadRequerida
        Next

        ' Acumula el cuadrado de las diferencias
        ' Empieza la acumulacion
        For Contador = 0 To CuadradoDiferenciasMediaCantidadRequerida.GetUpperBound(0)
            dDenominadorVarianza += CuadradoDiferenciasMediaCantidadRequerida(Contador)
        Next

        ' Obtiene varianza poblacional (s² = i=1-->n 1/n*?(x(i) - µ)²)
        txtVarianzaP.Text = CType(Math.Round(dDenominadorVarianza / nTamanioMuestral, nDECIMALES), String)

        ' Obtiene varianza (?² = i=1-->n 1/(n-1)*?(x(i) - µ)²)
        If nTamanioMuestral = 1 Then
            ' With one value, n−1 is zero, so the sample variance is reported as #N/A.
            ' DatosEstadisticos checks for this text before taking a square root.
            txtVarianzaM.Text = "#N/A"
        Else
            txtVarianzaM.Text = CType(Math.Round(dDenominadorVarianza / (nTamanioMuestral - 1), nDECIMALES), String)
        End If

    End Sub


    ''' <summary>
    ''' Sorts again because Moda leaves the array ordered by frequency, not by value. For even n it
    ''' averages the values at 1-based positions n/2 and n/2+1, so 1, 3, 5, 9 gives (3+5)/2 = 4. For
    ''' odd n it takes position (n+1)/2, so five values give the third.
    ''' </summary>
    Private Sub Mediana()
        Dim nMediana As Integer

        Dim nAdelante As Integer
        Dim nAtras As Integer
        Dim dMitadInferior As Double
        Dim dMitadSuperior As Double
        Dim nTamanioMuestral As Integer

        nTamanioMuestral = ArregloCantidadRequerida.Length

        ' Obtiene mediana
        Array.Sort(ArregloCantidadRequerida)

        ' Obtiene índice medio
        If Not ArregloCantidadRequerida.Length Mod 2 > 0 Then
            nAtras = CInt(nTamanioMuestral / 2)
            nAdelante = CInt((nTamanioMuestral / 2) + 1)

            ' Obtiene mitades
            If nAtras = 0 Then
                ' nAtras is 0 only for an empty array, which DatosEstadisticos never passes here;
                ' the guard keeps the index from going negative.
                dMitadInferior = Math.Round(ArregloCantidadRequerida(0), nDECIMALES)
            Else
                dMitadInferior = Math.Round(ArregloCantidadRequerida(nAtras - 1), nDECIMALES)
            End If

            If nAdelante = 0 Then
                dMitadSuperior = Math.Round(ArregloCantidadRequerida(0), nDECIMALES)
            Else
                dMitadSuperior = Math.Round(ArregloCantidadRequerida(nAdelante - 1), nDECIMALES)
            End If

            ' Obtiene la mediana Par
            txtMediana.Text = CType(Math.Round((dMitadInferior + dMitadSuperior) / 2, nDECIMALES), String)
        Else
            ' Se trata del caso de un conjunto de datos de un elemento
            If nTamanioMuestral = 1 Then
                ' A single value is its own median, and Exit Sub skips the odd-case formula.
                txtMediana.Text = CType(Math.Round(ArregloCantidadRequerida(0), nDECIMALES), String)
                Exit Sub
            End If

            nMediana = CInt(((nTamanioMuestral + 1) / 2))

            ' Obtiene la mediana Impar
            txtMediana.Text = CType(Math.Round(ArregloCantidadRequerida(nMediana - 1), nDECIMALES), String)
        End If

    End Sub


    ''' <summary>
    ''' Walks the sorted array, counting how many times in a row each value has appeared; 2, 2, 5,
    ''' 5, 5, 7 gives counts 1, 2, 1, 2, 3, 1. Sorting the counts as keys carries the quantities
    ''' along, so the last quantity is one with the highest count (5 here). If that count is 1, no
    ''' value repeats and the mode is #N/A. This leaves ArregloCantidadRequerida ordered by count,
    ''' which is why Mediana and Varianza sort it again.
    ''' </summary>
    Private Sub Moda()
        Dim dFrecuencia As Double
        Dim nIndice As Integer
        Dim nContador As Integer
        Dim dValorActual As Double
        Dim dValorAnterior As Double
        Dim ArregloFrecuencia As Double()

        nIndice = 0
        dValorAnterior = -1
        ReDim ArregloFrecuencia(0)
        For nContador = 0 To ArregloCantidadRequerida.GetUpperBound(0)
            dValorActual = ArregloCantidadRequerida(nContador)

            ReDim Preserve ArregloFrecuencia(nIndice)

            ' Dado que el arreglo ya está ordenado, sólo es necesario comparar
            ' hacia atrás el valor actual y el anterior
            If dValorAnterior = dValorActual Then
                ' Continues the run count from the previous slot; a new value restarts it at 1.
                ArregloFrecuencia(nIndice) = ArregloFrecuencia(nIndice - 1) + 1
            Else
                ArregloFrecuencia(nIndice) = 1
            End If

            dValorAnterior = dValorActual
            nIndice += 1
        Next

        ' Ordena el arreglo de frecuencias de menor a mayor
        ' Para obtener la Moda, nos quedamos con el último (que será el de mayor frecuencia)
        Array.Sort(ArregloFrecuencia, ArregloCantidadRequerida)
        ' When several values share the top count, the one reported is whichever the sort leaves
        ' last.
        If ArregloFrecuencia(ArregloFrecuencia.GetUpperBound(0)) = 1 Then
            txtModa.Text = "#N/A"
        Else
            ' Resultado como moda es válido pues el valor es diferente de 1 en la última posición
            txtModa.Text = CType(ArregloCantidadRequerida(ArregloCantidadRequerida.GetUpperBound(0)), String)
        End If
    End Sub


    ''' <summary>
    ''' Runs once, after the first full bind, and fills every statistics box from
    ''' ArregloCantidadRequerida and the required total. The call order matters: txtPromedio must
    ''' exist before Varianza, and Mediana re-sorts after Moda reorders the array. The mean divides
    ''' the summed double quantities, while min, max, mode, median and variance use the whole-number
    ''' values stored in the array.
    ''' </summary>
    Private Sub DatosEstadisticos()
        Dim nTamanioMuestral As Integer

        nTamanioMuestral = ArregloCantidadRequerida.Length
        ' Debe haber datos en el arreglo
        If nTamanioMuestral > 0 Then

            ' The total is the running sum of required quantities that CeldaGrid built over all
            ' rows; it covers every period because paging is off on this bind.
            txtTotal.Text = txtTotalRequerida.Text

            ' A partir de aquí, el arreglo siempre estará ordenado cuando se requiera
            Array.Sort(ArregloCantidadRequerida)

            ' Obtiene promedio
            txtPromedio.Text = CType(Math.Round(CType(txtTotal.Text, Double) / nTamanioMuestral, nDECIMALES), String)

            ' Obtiene valor minimo
            txtMinimo.Text = CType(Math.Round(ArregloCantidadRequerida(ArregloCantidadRequerida.GetLowerBound(0)), nDECIMALES), String)

            ' Obtiene valor maximo
            txtMaximo.Text = CType(Math.Round(ArregloCantidadRequerida(ArregloCantidadRequerida.GetUpperBound(0)), nDECIMALES), String)

            ' Obtiene moda
            Call Moda()

            ' Obtiene mediana
            Call Mediana()

            ' Obtiene la varianza poblacional y muestral
            Call Varianza()

            ' Obtiene desviacion estandar poblacional
            txtDesviacionEstandarP.Text = CType(Math.Round(Math.Sqrt(txtVarianzaP.Text), nDECIMALES), String)

            ' Obtiene desviacion estandar muestral
            If txtVarianzaM.Text <> "#N/A" Then
                ' Standard deviations are square roots of the variance texts, which are converted
                ' back to numbers implicitly.
                txtDesviacionEstandarM.Text = CType(Math.Round(Math.Sqrt(txtVarianzaM.Text), nDECIMALES), String)
            Else
                txtDesviacionEstandarM.Text = "#N/A"
            End If

            ' Obtiene coeficiente de variación con respecto a la media
            If txtDesviacionEstandarM.Text <> "#N/A" Then
                ' Both coefficients divide the sample standard deviation by the mean (here) or by
                ' the median (below), multiply by 100 and round to two decimals; 2 over a mean of
                ' 4 gives 50. A divisor of zero or less, or a missing sample deviation, gives
                ' #N/A.
                If txtPromedio.Text > 0 Then
                    txtCoeficienteVariacionP.Text = CType(Math.Round((txtDesviacionEstandarM.Text / txtPromedio.Text) * 100, 2), String)
                Else
                    txtCoeficienteVariacionP.Text = "#N/A"
                End If
            Else
                txtCoeficienteVariacionP.Text = "#N/A"
            End If

            ' Obtiene coeficiente de variación con respecto a la mediana
            If txtDesviacionEstandarM.Text <> "#N/A" Then
                If txtMediana.Text > 0 Then
                    txtCoeficienteVariacionM.Text = CType(Math.Round((txtDesviacionEstandarM.Text / txtMediana.Text) * 100, 2), String)
                Else
                    txtCoeficienteVariacionM.Text = "#N/A"
                End If
            Else
                txtCoeficienteVariacionM.Text = "#N/A"
            End If

        End If
    End Sub

    ''' <summary>
    ''' Column 6 is headed as the picked quantity for the required and consumed types, and as the
    ''' adjustment for Ajuste.
    ''' </summary>
    Private Sub TituloEncabezadoGrid()

        Select Case CType(txtTipo.Text, Integer)
            Case Tipo.Requerido
                DGDatos.Columns(6).HeaderText = "Surtida"
            Case Tipo.Consumido
                DGDatos.Columns(6).HeaderText = "Surtida"
            Case Tipo.Ajuste
                DGDatos.Columns(6).HeaderText = "Ajuste"
        End Select

    End Sub

    ''' <summary>
    ''' Binds the period table; binding fires ItemDataBound for every row, which runs the detail
    ''' queries. The Finally block runs even if binding fails. With items on the first bind, it
    ''' computes the statistics, clears Inicio and calls the checkbox handler, which rebuilds and
    ''' rebinds with paging set from the checkbox, so the queries run a second time. With no items
    ''' it binds Nothing to empty the grid.
    ''' </summary>
    Private Sub refreshGrid(ByVal TablaDatos As DataTable, ByVal e As EventArgs)
        Dim ds As New DataView(TablaDatos)

        Try
            chkPaginacion.Enabled = True
            TituloEncabezadoGrid()
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message, False)
        Finally
            If DGDatos.Items.Count > 0 Then
                If Inicio Then
                    Call DatosEstadisticos()
                    Inicio = False

                    chkPaginacion_CheckedChanged(chkPaginacion, e)

                End If
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
            ds = Nothing
            TablaDatos = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Appends one period row numbered Rows.Count + 1, which keeps the primary key unique; values
    ''' go in by column position, in the order CreaTabla defines. On any exception it shows the
    ''' error and returns False, which stops the loop in InicioTabla.
    ''' </summary>
    Private Function Agregar(ByVal dFechaInicial As Date, ByVal dFechaFinal As Date, ByVal dCantidadRequerida As Double, ByVal dCantidadAsignada As Double, ByVal dCantidadSurtida As Double, ByVal dCantidadCargada As Double, ByRef TablaDatos As DataTable) As Boolean
        Dim DataRowItem As DataRow
        Dim nConsecutivo As Integer

        nConsecutivo = TablaDatos.Rows.Count

        Try
            ' Agrega un renglon a la hoja de estilo para el datagrid
            DataRowItem = TablaDatos.NewRow()
            DataRowItem.Item(0) = nConsecutivo + 1
            DataRowItem.Item(1) = dFechaInicial
            DataRowItem.Item(2) = dFechaFinal
            DataRowItem.Item(3) = dCantidadRequerida
            DataRowItem.Item(4) = dCantidadAsignada
            DataRowItem.Item(5) = dCantidadSurtida
            DataRowItem.Item(6) = dCantidadCargada

            TablaDatos.Rows.Add(DataRowItem)

            Return True
        Catch ex As Exception
            Agregar = False
            Common_Class.DisplayError(Me, ex.Message, False)
        End Try
    End Function

    ''' <summary>
    ''' Each end date is the start date plus the step, and the next start is the end plus one day. A
    ''' weekly period from day 1 therefore ends on day 7, and the next one starts on day 8, so
    ''' periods do not overlap. For any other text, both dates stay unchanged and every period
    ''' repeats the same range.
    ''' </summary>
    Private Sub AumentaFechaFinal(ByVal dFechaInicial As Date, ByRef dFechaFinal As Date)
        Select Case txtTipoPromedio.Text
            Case "Diario"
                dFechaFinal = dFechaInicial
            Case "Semanal"
                dFechaFinal = DateAdd(DateInterval.Day, 6, dFechaInicial)
            Case "Quincenal"
                dFechaFinal = DateAdd(DateInterval.Day, 13, dFechaInicial)
            Case "Mensual"
                dFechaFinal = DateAdd(DateInterval.Day, 30, dFechaInicial)
            Case "Anual"
                dFechaFinal = DateAdd(DateInterval.Day, 365, dFechaInicial)
        End Select
    End Sub

    ''' <summary>
    ''' Moves the start to the day after the period's end. Each step must stay one more than the
    ''' matching offset in AumentaFechaFinal, or periods would overlap or leave gaps. Monthly and
    ''' yearly steps are fixed 31 and 366 days, not calendar months or years.
    ''' </summary>
    Private Sub AumentaFechaInicial(ByRef dFechaInicial As Date)
        Select Case txtTipoPromedio.Text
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
    ''' Agregar relies on this column order, since it writes by index. The grid's cells run one
    ''' position ahead of these columns: cell 1 is Periodo, cell 2 FechaInicial, and so on up to
    ''' cell 7, CantidadCargada.
    ''' </summary>
    Private Function CreaTabla() As DataTable
        Dim Columna As DataColumn
        Dim PrimaryKeyArray(0) As DataColumn
        Dim datatable As DataTable
        datatable = New DataTable

        ' Crea la columna Periodo
        Columna = New DataColumn("Periodo", GetType(Integer))
        datatable.Columns.Add(Columna)
        ' Periodo is the primary key, so a duplicate number would make Rows.Add throw.
        PrimaryKeyArray(0) = Columna
        datatable.PrimaryKey = PrimaryKeyArray

        ' Crea la columna FechaInicial
        Columna = New DataColumn("FechaInicial", GetType(Date))
        datatable.Columns.Add(Columna)

        ' Crea la columna FechaFinal
        Columna = New DataColumn("FechaFinal", GetType(Date))
        datatable.Columns.Add(Columna)

        ' Crea la columna CantidadRequerida
        Columna = New DataColumn("CantidadRequerida", GetType(Double))
        datatable.Columns.Add(Columna)

        ' Crea la columna CantidadAsignada
        Columna = New DataColumn("CantidadAsignada", GetType(Double))
        datatable.Columns.Add(Columna)

        ' Crea la columna CantidadSurtida
        Columna = New DataColumn("CantidadSurtida", GetType(Double))
        datatable.Columns.Add(Columna)

        ' Crea la columna CantidadCargada
        Columna = New DataColumn("CantidadCargada", GetType(Double))
        datatable.Columns.Add(Columna)

        Return datatable
    End Function

    ''' <summary>
    ''' Splits the saved range into txtValorPeriodo periods (truncated, so 2.7 gives 2) of the
    ''' txtTipoPromedio length, with zero quantities, and binds them. Every period but the last ends
    ''' by the step, and the last always ends at the saved final date. Example: three weekly periods
    ''' from day 1 to day 30 give 1–7, 8–14 and 15–30. A count of zero or less yields one row with
    ''' the full range. The method is called on first load, on page change and on checkbox change,
    ''' and each call rebuilds the table and re-runs the queries.
    ''' </summary>
    Private Sub InicioTabla(ByVal e As EventArgs)
        Dim nPeriodo As Integer
        Dim dFechaInicial As Date
        Dim dFechaFinal As Date
        Dim dFechaFinalTotal As Date
        Dim TablaDatos As DataTable
        Dim bOk As Boolean

        nPeriodo = CInt(Fix(CDbl(txtValorPeriodo.Text)))
        dFechaInicial = ConvierteFecha(txtFechaInicial.Text)
        dFechaFinal = ConvierteFecha(txtFechaFinal.Text)
        dFechaFinalTotal = ConvierteFecha(txtFechaFinal.Text)

        TablaDatos = CreaTabla()

        If nPeriodo > 0 Then
            While nPeriodo > 0
                If nPeriodo > 1 Then
                    AumentaFechaFinal(dFechaInicial, dFechaFinal)
                Else
                    dFechaFinal = dFechaFinalTotal
                End If

                bOk = Agregar(dFechaInicial, dFechaFinal, 0, 0, 0, 0, TablaDatos)
                If Not bOk Then
                    Exit While
                End If

                nPeriodo -= 1

                AumentaFechaInicial(dFechaInicial)
            End While
        Else
            bOk = Agregar(dFechaInicial, dFechaFinal, 0, 0, 0, 0, TablaDatos)
        End If

        If bOk Then
            ' The first bind shows every period so that each one enters the statistics array;
            ' refreshGrid then restores paging through chkPaginacion_CheckedChanged.
            If Inicio Then
                DGDatos.AllowPaging = False
            End If
            refreshGrid(TablaDatos, e)
        End If

        TablaDatos = Nothing
    End Sub

    ''' <summary>
    ''' Each tooltip states the formula behind its statistics box.
    ''' </summary>
    Private Sub InicializaEtiquetas()
        txtTotal.ToolTip = "Sumatoria total ( ?t = i=1-->n ?x(i) )"
        txtPromedio.ToolTip = "Media aritmética ( µ = i=1-->n 1/n*?x(i) )"
        txtMinimo.ToolTip = "Valor mínimo ( Min(x(i)) )"
        txtMaximo.ToolTip = "Valor máximo ( Max(x(i)) )"
        txtModa.ToolTip = "Valor que más se repite (Puede no existir moda si no se repite ninguno)"
        txtMediana.ToolTip = "Mediana ( m{Impar} = x((n+1)/2) ; m{Par} = (x(n/2) + x((n/2)+1)) / 2 )"
        txtVarianzaP.ToolTip = "Varianza Poblacional ( s² = i=1-->n 1/n*?(x(i) - µ)² )"
        txtDesviacionEstandarP.ToolTip = "Desviación Estándar Poblacional ( s = v²s² )"
        txtVarianzaM.ToolTip = "Varianza ( ?² = i=1-->n 1/(n-1)*?(x(i) - µ)² )"
        txtDesviacionEstandarM.ToolTip = "Desviación Estándar ( ? = v²?² )"
        txtCoeficienteVariacionP.ToolTip = "Coeficiente Variación con la Media ( CVµ = (?/µ) * 100 )"
        txtCoeficienteVariacionM.ToolTip = "Coeficiente Variación con la Mediana ( CVm = (?/m) * 100 )"
    End Sub

    ''' <summary>
    ''' Sets Inicio before InicioTabla so the first bind collects the statistics data. Warehouse and
    ''' product come from the query string. Company, dates, type, option, period kind, period count
    ''' and destination are read from values saved for the user under the prod_ConsumoProducto.aspx
    ''' keys, so lblUsuario must already hold the user name. The company id is set before the
    ''' product name lookup, which uses it.
    ''' </summary>
    Private Sub Inicializa(ByVal e As EventArgs)
        Dim PCVariables As New VariablesPC_Class

        Inicio = True

        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = PCVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        txtIDProducto.Text = Me.Page.Request.QueryString.Get("IDProducto")
        txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        txtFechaInicial.Text = PCVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.FechaInicial")
        txtFechaFinal.Text = PCVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.FechaFinal")
        txtTipo.Text = PCVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.Tipo")
        txtOpcion.Text = PCVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.Opcion")
        txtTipoPromedio.Text = PCVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.TipoPromedio")
        txtValorPeriodo.Text = PCVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.ValorPeriodo")
        txtIDDestino.Text = PCVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDDestino")
        txtPeriodo.Text = "Todo"
        txtFInicio.Text = txtFechaInicial.Text
        txtFFin.Text = txtFechaFinal.Text

        InicioTabla(e)

        InicializaEtiquetas()

        PCVariables = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included; a failed check redirects to the invalid-access
    ''' page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim myUser As New Seguridad_Class

        ' Se asegura que no queden cookies con lo último que se hizo
        If Page.IsPostBack Then
            myUser.EliminaCookie(Page)
        End If

        If Not myUser.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.TipoAplicacion.Configuracion, Seguridad_Class.SubAplicacion.PantallasTablas, Seguridad_Class.Pantalla.Reportes) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        myUser = Nothing
    End Sub

#End Region

#Region " Código del Web Form Designer "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Valida permisos de usuario
        ValidaPermisos()

        ' The filters are loaded only on the first request. Later requests rebuild the grid
        ' through the paging and checkbox handlers, using the values kept in the text boxes.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa(e)
        End If
    End Sub


#End Region

#Region "Control de los DataGrids"


    ''' <summary>
    ''' Changing page rebuilds the whole table and re-runs the queries. With paging on, only the
    ''' rows of the new page are bound, so the footer totals cover that page alone.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        DGDatos.CurrentPageIndex = e.NewPageIndex
        InicioTabla(e)

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            ' The header is bound before any row, so the totals restart here on every bind; the
            ' array is reset to one empty slot only on the first bind.
            Case ListItemType.Header
                txtTotalRequerida.Text = 0
                txtTotalAsignada.Text = 0
                txtTotalSurtida.Text = 0
                txtTotalCargada.Text = 0
                If Inicio Then
                    'Borra el contenido del arreglo donde se grabaran las cantidades requeridas
                    ArregloCantidadRequerida = Nothing
                    ReDim ArregloCantidadRequerida(0)
                End If

            Case ListItemType.Item, ListItemType.AlternatingItem
                Call CeldaGrid(e)

            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
                e.Item.Cells(3).Text = "Total:"
                ' Totals pass through CLng before rounding, so the footer shows whole numbers.
                e.Item.Cells(4).Text = CType(Math.Round(CLng(txtTotalRequerida.Text), nDECIMALES), String)
                e.Item.Cells(5).Text = CType(Math.Round(CLng(txtTotalAsignada.Text), nDECIMALES), String)
                e.Item.Cells(6).Text = CType(Math.Round(CLng(txtTotalSurtida.Text), nDECIMALES), String)
                e.Item.Cells(7).Text = CType(Math.Round(CLng(txtTotalCargada.Text), nDECIMALES), String)
                ' Agrega los totales para la grafica
                txtCantidadRequerida.Text = txtTotalRequerida.Text
                txtCantidadAsignada.Text = txtTotalAsignada.Text
                txtCantidadSurtida.Text = txtTotalSurtida.Text
                txtCantidadCargada.Text = txtTotalCargada.Text
        End Select
    End Sub


    ''' <summary>
    ''' refreshGrid also calls this directly after the first bind; it sets paging to the checkbox
    ''' state and rebinds.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        InicioTabla(e)
    End Sub

#End Region

    ''' <summary>
    ''' Puts the selected period's number, dates and quantities into the fields that otherwise hold
    ''' the overall totals.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        txtPeriodo.Text = DGDatos.SelectedItem.Cells(1).Text
        txtFInicio.Text = DGDatos.SelectedItem.Cells(2).Text
        txtFFin.Text = DGDatos.SelectedItem.Cells(3).Text

        txtCantidadRequerida.Text = DGDatos.SelectedItem.Cells(4).Text
        txtCantidadAsignada.Text = DGDatos.SelectedItem.Cells(5).Text
        txtCantidadSurtida.Text = DGDatos.SelectedItem.Cells(6).Text
        txtCantidadCargada.Text = DGDatos.SelectedItem.Cells(7).Text
    End Sub

End Class
