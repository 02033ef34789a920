' Rebuilds a company's purchase requirements inside one database transaction: it deletes the
' company's existing product requirements, then walks each purchase-calendar row for the
' warehouse, company and day and works out how much of each product to order. CompraProducto
' checks and stores its four inputs and hands off to _CompraProducto, which opens the transaction,
' runs the delete and the calendar walk, and then either commits through _Procesa or rolls back.
' For each calendar row, the row's dates are rewritten to a window ending now, and the window
' length is turned into a count of periods. Each product from the warehouse inventory report then
' goes through a fixed chain: average, safety stock, min/max and order quantity. Errors travel in
' the inherited _Err and _ErrorStr, and the loops stop at the first recorded failure, so the
' delete, the calendar updates and the inserted requirements are committed or rolled back
' together.
Imports System.Data
Imports System.Data.SqlClient
Public Class CompraProducto_Class
    Inherits ErrorGenerica_Class
    '
    ' Data Members
    '
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _Dia As String
    Private _IDUsuario As String
    Private _IDDivisionProducto As Integer
    Private _DiasCalculo As Integer
    Private _FechaInicio As Date
    Private _FechaFin As Date
    ''' <summary>
    ''' _TipoPromedio sets the period unit (Diario, Semanal, Quincenal, Mensual, Anual), used both
    ''' to count periods in the window and to convert day counts into periods; _TipoCalculo picks
    ''' which inventory report supplies the units.
    ''' </summary>
    Private _TipoPromedio As String
    Private _TipoCalculo As String
    ''' <summary>
    ''' Number of periods in the date window, possibly fractional; it is the divisor for the average
    ''' and is recomputed for each calendar row.
    ''' </summary>
    Private _ValorPeriodo As Double
    Private _IDProducto As String
    ''' <summary>
    ''' _Unidades through _Ordenar describe only the product currently being processed; each
    ''' inventory row overwrites the read values before the calculation chain runs.
    ''' </summary>
    Private _Unidades As Double
    Private _Disponible As Double
    Private _Promedio As Double
    Private _DiasInventarioSeguro As Double
    Private _CantidadInventarioSeguro As Double
    Private _PorRecibir As Double
    Private _DiasEntregaProveedor As Double
    Private _Minimo As Double
    Private _Maximo As Double
    Private _Ordenar As Double
    ''' <summary>
    ''' Holds "SI" or "NO" text, and _IDProductoBase holds the base product when the current product
    ''' is a substitute; both are copied into the requirement row.
    ''' </summary>
    Private _EsProductoSustituto As String
    Private _IDProductoBase As String
    '
    ' Data Properties
    '
    Private Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal val As Long)
            _IDBodega = val
        End Set
    End Property
    '
    Private Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal val As Long)
            _IDCompania = val
        End Set
    End Property
    '
    Private Property Dia() As String
        Get
            Dia = _Dia
        End Get
        Set(ByVal val As String)
            _Dia = val
        End Set
    End Property
    '
    Private Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal val As String)
            _IDUsuario = val
        End Set
    End Property
    '
    ' Manejo de transacciones
    '
    Private _InicioTransaccion As String
    Private _FinTransaccion As String
    ''' <summary>
    ''' Declared without a type, so calls on it are late-bound; it is created in _CompraProducto,
    ''' and its cmd is handed to every class that writes.
    ''' </summary>
    Private _TransaccionDB
    '
    Private Property InicioTransaccion() As String
        Get
            InicioTransaccion = _InicioTransaccion
        End Get
        Set(ByVal val As String)
            _InicioTransaccion = val
        End Set
    End Property
    '
    Private Property FinTransaccion() As String
        Get
            FinTransaccion = _FinTransaccion
        End Get
        Set(ByVal val As String)
            _FinTransaccion = val
        End Set
    End Property
    '
    Private Property TransaccionDB()
        Get
            TransaccionDB = _TransaccionDB
        End Get
        Set(ByVal val)
            _TransaccionDB = val
        End Set
    End Property
    '
    Private Sub _Rollback()
        ' The current error is replaced only when the rollback itself reports one, so the error
        ' that caused the rollback survives otherwise.
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
    '
    Private Sub _Procesa()
        ' With no pending error it commits and clears the error; if the commit fails, that error
        ' is recorded and a rollback is tried, and the rollback's error replaces it only if the
        ' rollback also fails. With a pending error it only rolls back.
        If _Err = False Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                Exit Sub
            Else
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
            ' Reached only after a failed commit, since a successful commit leaves the Sub above.
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        Else
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
                Exit Sub
            End If
        End If
    End Sub
    '
    Private Sub _AgregaRequerimientoProducto()
        ' Inserts one requirement row for the current product through the same TransaccionDB
        ' command used by the delete and the calendar updates, so it is committed or rolled back
        ' with them; _CalculaOrdenar and _ProductoSustituto must already have set every value
        ' copied here.
        Dim RequerimientoProducto As New RequerimientoProducto_Class
        RequerimientoProducto.Comando = TransaccionDB.cmd
        RequerimientoProducto.IDCompania = IDCompania
        RequerimientoProducto.IDProducto = _IDProducto
        RequerimientoProducto.CantidadPromedio = _Promedio
        RequerimientoProducto.CantidadInventarioMinimo = _CantidadInventarioSeguro
        RequerimientoProducto.CantidadMinima = _Minimo
        RequerimientoProducto.CantidadMaxima = _Maximo
        RequerimientoProducto.CantidadDisponible = _Disponible
        RequerimientoProducto.CantidadPorRecibir = _PorRecibir
        RequerimientoProducto.CantidadPorOrdenar = _Ordenar
        RequerimientoProducto.EsProductoSustituto = _EsProductoSustituto
        RequerimientoProducto.IDProductoBase = _IDProductoBase
        RequerimientoProducto.Agrega()
        If RequerimientoProducto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = RequerimientoProducto.Err
            _ErrorStr = RequerimientoProducto.ErrorStr
        End If
        RequerimientoProducto = Nothing
    End Sub
    '
    Private Sub _ProductoSustituto()

        ' Counts ProductoSustituto rows in which the current product is the substitute. A positive
        ' count marks it "SI" and takes IDProductoBase from the listing, a zero count marks it
        ' "NO" and clears the base, and a positive count with an empty listing is treated as an
        ' error.
        Dim ProductoSustituto As New ProductoSustituto_Class
        Dim lCuenta As Long
        Dim DataSet As DataSet
        Dim DataTable As DataTable
        '
        Dim iCuenta As Integer = 0

        '
        ProductoSustituto.IDCompania = IDCompania
        ProductoSustituto.IDProductoSustituto = _IDProducto


        lCuenta = ProductoSustituto.CuentaPorCondicion(ProductoSustituto_Class.OpcionCuenta.CuentaPorSustituto)
        If ProductoSustituto.Err = False Then
            If lCuenta > 0 Then
                _EsProductoSustituto = "SI"
                DataSet = ProductoSustituto.SeleccionaBuscaGeneral()
                If ProductoSustituto.Err = False Then
                    DataTable = DataSet.Tables(0)
                    If DataTable.Rows.Count > 0 Then
                        For Each DataRow As DataRow In DataTable.Rows
                            _Err = False
                            _ErrorStr = Nothing
                            ' iCuenta stays 0 and Exit For leaves after one pass, so only the
                            ' first row's base product is used.
                            ProductoSustituto.IDProductoBase = DataTable.Rows(iCuenta)("IDProductoBase")
                            _IDProductoBase = ProductoSustituto.IDProductoBase
                            Exit For
                        Next
                    Else
                        _Err = True
                        _ErrorStr = "Falta información en la entidad ProductoSustituto para el " _
                                  & "IDCompania " & ProductoSustituto.IDCompania.ToString() _
                                  & " IDProductoSustituto " & ProductoSustituto.IDProductoSustituto
                    End If
                Else
                    _Err = ProductoSustituto.Err
                    _ErrorStr = ProductoSustituto.ErrorStr
                End If
            Else
                _EsProductoSustituto = "NO"
                _IDProductoBase = Nothing
            End If
        Else
            _Err = ProductoSustituto.Err
            _ErrorStr = ProductoSustituto.ErrorStr
        End If
        '
        ProductoSustituto = Nothing
        If DataSet IsNot Nothing Then DataSet.Dispose() : DataSet = Nothing
        If DataTable IsNot Nothing Then DataTable.Dispose() : DataTable = Nothing

    End Sub

    Private Sub _Redondea()
        _Promedio = Math.Round(_Promedio, nDECIMALES)
        _DiasInventarioSeguro = Math.Round(_DiasInventarioSeguro, nDECIMALES)
        _DiasEntregaProveedor = Math.Round(_DiasEntregaProveedor, nDECIMALES)
        _CantidadInventarioSeguro = Math.Round(_CantidadInventarioSeguro, nDECIMALES)
        _Minimo = Math.Round(_Minimo, nDECIMALES)
        _Maximo = Math.Round(_Maximo, nDECIMALES)
        _Ordenar = Math.Round(_Ordenar, nDECIMALES)
    End Sub
    '
    ' Cálculos automáticos de compra
    '
    Private Sub _CalculaOrdenar()
        ' Minimo is the safety quantity itself and Maximo is twice that; Ordenar can be zero or
        ' negative when stock on hand plus incoming already reaches Maximo.
        _Minimo = _CantidadInventarioSeguro
        _Maximo = 2 * _Minimo
        _Ordenar = _Maximo - (_PorRecibir + _Disponible)
        ' A requirement is recorded only when Ordenar is above zero, which means Disponible plus
        ' PorRecibir lies under Maximo. With Minimo 10 and Maximo 20, stock 8 plus 4 incoming
        ' gives Ordenar 8, and stock 3 with nothing incoming gives 17; both are recorded.
        If _Ordenar > 0 Then
            '
            ' Se requiere pedir, se busca si es un producto sustituto
            '
            _ProductoSustituto()
            '
            ' Se agrega el requerimiento del producto
            '
            If _Err = False Then
                _AgregaRequerimientoProducto()
            End If
        End If
    End Sub
    '
    Private Sub _CalculaCantidadInventarioSeguridad()
        ' Both day counts are already in periods after the two conversion steps, so multiplying by
        ' the per-period average gives units. Weekly example: 14 safety days become 2, 7 lead days
        ' become 1, and an average of 7 gives 21; then Minimo is 21, Maximo 42, and with 30 on
        ' hand and 5 incoming Ordenar is 7.
        _CantidadInventarioSeguro = (_DiasInventarioSeguro + _DiasEntregaProveedor) * _Promedio
    End Sub
    Private Sub _CalculaTiempoEntrega()
        ' Converts the supplier lead time from days to periods of _TipoPromedio (7, 15, 30 or 365
        ' days each); a type that matches no case leaves the value in days.
        Select Case _TipoPromedio
            Case "Diario"
                _DiasEntregaProveedor = _DiasEntregaProveedor / 1
            Case "Semanal"
                _DiasEntregaProveedor = _DiasEntregaProveedor / 7
            Case "Quincenal"
                _DiasEntregaProveedor = _DiasEntregaProveedor / 15
            Case "Mensual"
                _DiasEntregaProveedor = _DiasEntregaProveedor / 30
            Case "Anual"
                _DiasEntregaProveedor = _DiasEntregaProveedor / 365
        End Select
    End Sub
    '
    Private Sub _CalculaInventarioSeguridad()
        ' Same in-place day-to-period division, applied to the safety days; since the field is
        ' divided where it sits, it must be run exactly once per product, after the row is read
        ' and before _CalculaCantidadInventarioSeguridad.
        Select Case _TipoPromedio
            Case "Diario"
                _DiasInventarioSeguro = _DiasInventarioSeguro / 1
            Case "Semanal"
                _DiasInventarioSeguro = _DiasInventarioSeguro / 7
            Case "Quincenal"
                _DiasInventarioSeguro = _DiasInventarioSeguro / 15
            Case "Mensual"
                _DiasInventarioSeguro = _DiasInventarioSeguro / 30
            Case "Anual"
                _DiasInventarioSeguro = _DiasInventarioSeguro / 365
        End Select
    End Sub
    '
    Private Sub _CalculaPromedio()
        ' Units per period over the window. Both operands are Double, so a zero _ValorPeriodo
        ' gives infinity, or NaN when Unidades is also 0, rather than raising an exception.
        _Promedio = _Unidades / _ValorPeriodo
    End Sub
    '
    ' Hace el control de la compra por producto
    '
    Private Sub _ControlaCalendarioCompra()
        ' Loads the inventory report for the current division and window and runs the chain for
        ' each product row. The order is average, safety-days conversion, lead-time conversion,
        ' safety quantity, order quantity, because each step reads fields the step before it
        ' wrote. An empty report is not an error.
        Dim InventarioBodega As New InventarioBodega_Class
        Dim DataSet As DataSet
        Dim DataTable As DataTable
        '
        Dim iCuenta As Integer = 0
        '
        InventarioBodega.IDBodega = IDBodega
        InventarioBodega.IDCompania = IDCompania
        InventarioBodega.IDDivisionProducto = _IDDivisionProducto
        InventarioBodega.FechaHoraInicial = ConvierteFecha(_FechaInicio)
        InventarioBodega.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(_FechaFin), 23, 59, 59)
        InventarioBodega.IDUsuario = IDUsuario
        ' _TipoCalculo chooses between the required, dispatched and adjustment reports; all three
        ' are given the properties set above.
        Select Case _TipoCalculo
            Case "Requerido"
                DataSet = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteRequeridoSinUbicAnden)
            Case "Consumido"
                DataSet = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteSurtidoSinUbicAnden)
            Case "Ajuste"
                DataSet = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReporteAjusteSinUbicAnden)
        End Select
        If InventarioBodega.Err = False Then
            DataTable = DataSet.Tables(0)
            If DataTable.Rows.Count > 0 Then
                For Each DataRow As DataRow In DataTable.Rows
                    _Err = False
                    _ErrorStr = Nothing
                    ' Toma el valor del Producto
                    InventarioBodega.IDProducto = DataTable.Rows(iCuenta)("IDProducto")
                    _IDProducto = InventarioBodega.IDProducto
                    '
                    _Unidades = IIf(IsDBNull(DataTable.Rows(iCuenta)("Unidades")), 0, DataTable.Rows(iCuenta)("Unidades"))
                    _Disponible = IIf(IsDBNull(DataTable.Rows(iCuenta)("Disponible")), 0, DataTable.Rows(iCuenta)("Disponible"))
                    _DiasInventarioSeguro = IIf(IsDBNull(DataTable.Rows(iCuenta)("DiasInventarioSeguro")), 0, DataTable.Rows(iCuenta)("DiasInventarioSeguro"))
                    _PorRecibir = IIf(IsDBNull(DataTable.Rows(iCuenta)("CantidadPorRecibir")), 0, DataTable.Rows(iCuenta)("CantidadPorRecibir"))
                    _DiasEntregaProveedor = IIf(IsDBNull(DataTable.Rows(iCuenta)("DiasEntregaProveedor")), 0, DataTable.Rows(iCuenta)("DiasEntregaProveedor"))
                    '
                    ' Hace los cálculos
                    ' 
                    _CalculaPromedio()
                    _CalculaInventarioSeguridad()
                    _CalculaTiempoEntrega()
                    _CalculaCantidadInventarioSeguridad()
                    _CalculaOrdenar()
                    If _Err = True Then
                        Exit For
                    End If
                    iCuenta = iCuenta + 1
                Next
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
        '
        If DataSet IsNot Nothing Then DataSet.Dispose() : DataSet = Nothing
        If DataTable IsNot Nothing Then DataTable.Dispose() : DataTable = Nothing
    End Sub
    '
    ' Calcula el valor del periodo a utilizar
    '
    Private Sub _RevisaFraccion(ByVal FechaInicial As Date, ByVal FechaFinal As Date, ByVal iRangoDias As Integer)
        ' Adjusts a whole-period count to the exact window. It lays _ValorPeriodo periods of
        ' iRangoDias days from FechaInicial and adds the signed day gap to FechaFinal as a
        ' fraction of a period. Monthly example: a 45-day window that crosses two month boundaries
        ' gives 2; the 60-day mark lands 15 days past the end, so lCuenta is -15, the fraction is
        ' -0.5, and the value becomes 1.5.
        Dim FechaValor As Date
        Dim lCuenta As Integer
        Dim nFraccion As Double
        '
        FechaValor = DateAdd(DateInterval.Day, _ValorPeriodo * iRangoDias, FechaInicial)
        If FechaValor = FechaFinal Then
            _ValorPeriodo = _ValorPeriodo
        Else
            If FechaValor < FechaFinal Then
                lCuenta = DateDiff(DateInterval.Day, FechaValor, FechaFinal)
            Else
                lCuenta = -DateDiff(DateInterval.Day, FechaFinal, FechaValor)
            End If
            ' The leftover day gap is measured as a signed count, negative when FechaValor passes
            ' FechaFinal, and expressed in units of iRangoDias.
            nFraccion = lCuenta / iRangoDias
            _ValorPeriodo = Math.Round(_ValorPeriodo + nFraccion, nDECIMALES)
        End If
    End Sub
    '
    Private Sub _CalculaValorPeriodo()
        ' Diario counts days inclusively, so a window of DiasCalculo days back from now gives
        ' DiasCalculo + 1. The other types start from DateDiff's whole count and let
        ' _RevisaFraccion add the remainder: Weekday counts whole 7-day spans, while Month and
        ' Year count calendar boundaries crossed.
        Select Case _TipoPromedio
            Case "Diario"
                _ValorPeriodo = DateDiff(DateInterval.Day, _FechaInicio, _FechaFin) + 1
            Case "Semanal"
                ' A 30-day window gives 4 weeks; the 28-day mark is 2 days short, so 2/7 is added,
                ' about 4.2857 before rounding.
                _ValorPeriodo = DateDiff(DateInterval.Weekday, _FechaInicio, _FechaFin)
                '
                _RevisaFraccion(_FechaInicio, _FechaFin, 7)
            Case "Quincenal"
                _ValorPeriodo = DateDiff(DateInterval.Weekday, _FechaInicio, _FechaFin)
                '
                _RevisaFraccion(_FechaInicio, _FechaFin, 7)
                ' Fortnights are weeks halved, so the 30-day example becomes about 2.14.
                _ValorPeriodo = Math.Round(_ValorPeriodo / 2, nDECIMALES)
            Case "Mensual"
                _ValorPeriodo = DateDiff(DateInterval.Month, _FechaInicio, _FechaFin)
                '
                _RevisaFraccion(_FechaInicio, _FechaFin, 30)
            Case "Anual"
                _ValorPeriodo = DateDiff(DateInterval.Year, _FechaInicio, _FechaFin)
                '
                _RevisaFraccion(_FechaInicio, _FechaFin, 365)
        End Select
    End Sub
    '
    Private Sub _ModificaCalendarioCompra()
        ' Writes the new FechaInicio and FechaFin back to this warehouse, company, division and
        ' day's calendar entry through the transaction's command, so a rollback undoes it along
        ' with everything else.
        Dim CalendarioCompra As New CalendarioCompra_Class
        '
        CalendarioCompra.Comando = TransaccionDB.cmd
        CalendarioCompra.IDBodega = IDBodega
        CalendarioCompra.IDCompania = IDCompania
        CalendarioCompra.IDDivisionProducto = _IDDivisionProducto
        CalendarioCompra.Dia = Dia
        CalendarioCompra.FechaInicio = _FechaInicio
        CalendarioCompra.FechaFin = _FechaFin
        CalendarioCompra.Modifica(CalendarioCompra_Class.TipoModificacion.Fechas)
        If CalendarioCompra.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = CalendarioCompra.Err
            _ErrorStr = CalendarioCompra.ErrorStr
        End If
        '
        CalendarioCompra = Nothing
    End Sub
    '
    Private Sub _DatosCalendarioCompra()
        ' Each calendar row names a product division, how many days back to look, the period type
        ' and the report type. For each row it sets the window, saves those dates, counts the
        ' periods and processes the division's products, stopping at the first error. Finding no
        ' rows at all is reported as missing calendar data.
        Dim CalendarioCompra As New CalendarioCompra_Class
        Dim DataSet As DataSet
        Dim DataTable As DataTable
        '
        Dim iCuenta As Integer = 0

        '
        CalendarioCompra.IDBodega = IDBodega
        CalendarioCompra.IDCompania = IDCompania
        CalendarioCompra.Dia = Dia
        DataSet = CalendarioCompra.SeleccionaBuscaGeneral
        If CalendarioCompra.Err = False Then
            DataTable = DataSet.Tables(0)
            If DataTable.Rows.Count > 0 Then
                For Each DataRow As DataRow In DataTable.Rows
                    _Err = False
                    _ErrorStr = Nothing
                    '
                    ' Toma los valores
                    CalendarioCompra.IDDivisionProducto = DataTable.Rows(iCuenta)("IDDivisionProducto")
                    CalendarioCompra.DiasCalculo = DataTable.Rows(iCuenta)("DiasCalculo")
                    CalendarioCompra.TipoPromedio = DataTable.Rows(iCuenta)("TipoPromedio")
                    CalendarioCompra.TipoCalculo = DataTable.Rows(iCuenta)("TipoCalculo")
                    _IDDivisionProducto = CalendarioCompra.IDDivisionProducto
                    _DiasCalculo = CalendarioCompra.DiasCalculo
                    '
                    ' Calcula los valores para el producto con el calendario
                    '
                    _FechaInicio = DateAdd(DateInterval.Day, CalendarioCompra.DiasCalculo * (-1), Date.Now())
                    _FechaFin = Date.Now()
                    _TipoPromedio = CalendarioCompra.TipoPromedio
                    _TipoCalculo = CalendarioCompra.TipoCalculo
                    '
                    ' Actualiza el CalendarioCompra
                    '
                    _ModificaCalendarioCompra()
                    If _Err = True Then
                        Exit For
                    End If
                    ' Calcula el Valor del Periodo
                    _CalculaValorPeriodo()
                    ' Controla Calendario Compra
                    _ControlaCalendarioCompra()
                    If _Err = True Then
                        Exit For
                    End If
                    iCuenta = iCuenta + 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CalendarioCompra para el " _
                            & "IDBodega " & CalendarioCompra.IDBodega.ToString() _
                            & " IDCompania " & CalendarioCompra.IDCompania.ToString() _
                            & " Dia " & CalendarioCompra.Dia
            End If
        Else
            _Err = CalendarioCompra.Err
            _ErrorStr = CalendarioCompra.ErrorStr
        End If
        '
        CalendarioCompra = Nothing
        If DataSet IsNot Nothing Then DataSet.Dispose() : DataSet = Nothing
        If DataTable IsNot Nothing Then DataTable.Dispose() : DataTable = Nothing
    End Sub
    '
    Private Sub _EliminaRequerimientoProducto()
        ' Clears the company's requirement rows before any are recomputed, through the
        ' transaction's command, so a failure later in the run restores them on rollback.
        Dim RequerimientoProducto As New RequerimientoProducto_Class
        '
        RequerimientoProducto.Comando = TransaccionDB.cmd
        RequerimientoProducto.IDCompania = IDCompania
        RequerimientoProducto.Elimina(RequerimientoProducto_Class.TipoEliminacion.Compania)
        If RequerimientoProducto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = RequerimientoProducto.Err
            _ErrorStr = RequerimientoProducto.ErrorStr
        End If
        '
        RequerimientoProducto = Nothing
    End Sub

    Private Sub _CompraProducto()
        ' CompraProducto always sets this flag, so TransaccionDB exists before the delete takes
        ' its command.
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        '
        ' Borra los requerimientos de producto de la compañía
        '
        Try
            ' Any exception from the delete or the calendar walk is turned into _Err and its
            ' message, so the commit-or-rollback step below still runs.
            _EliminaRequerimientoProducto()
            If _Err = False Then
                ' Obtiene Calendario Compra y por cada DivisionProducto revisa los Productos
                _DatosCalendarioCompra()
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try

        If _Err = False Then
            ' Commit happens only when FinTransaccion is "SI"; on error the rollback runs whatever
            ' that flag holds.
            If FinTransaccion = "SI" Then
                _Procesa()
            End If
        Else
            _Rollback()
        End If
    End Sub
    '
    Public Sub CompraProducto(ByVal lIDBodega As Long _
              , ByVal lIDCompania As Long _
              , ByVal sDia As String _
              , ByVal sIDUsuario As String)
        ' Each check runs on its own, so with several inputs missing only the last message is kept
        ' (IDUsuario over Dia over IDCompania over IDBodega). Comparing a Long with Nothing tests
        ' for 0, so a zero warehouse or company ID counts as missing.
        _Err = False
        _ErrorStr = Nothing
        '
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sDia = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Dia"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        '
        If _Err = False Then
            IDBodega = lIDBodega
            IDCompania = lIDCompania
            Dia = sDia
            IDUsuario = sIDUsuario
            '
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _CompraProducto()
        End If
    End Sub

End Class
