''' <summary>
''' Plans the picking for one shipment detail inside a single database transaction. PreparaSurtido
''' loads the shipment and its detail. It clears any picking planned earlier for that detail, then
''' reads each product assigned to the detail. Using the product's presentation, it splits the
''' product's quantity into full sets, full boxes and loose pieces. Each non-empty part becomes
''' picking tasks, and each task's quantity is broken down across the outbound detail rows that
''' still have room. _Embarque and _DetalleEmbarque are the shared state that every step reads, and
''' the run is committed only when every product succeeds.
''' </summary>
Public Class PreparacionSurtido_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Working data for one product, filled in stages: the caller sets identity and CantidadTotal,
    ''' the presentation lookup sets UnidadXCaja and CajaXConjunto, and the split sets the counts
    ''' and amounts. The n fields count sets, boxes and pieces. CantidadConjuntos, CantidadCajas and
    ''' CantidadPiezas hold the same amounts in units, and units are what the task details and
    ''' breakdowns receive.
    ''' </summary>
    Private Structure DatosProducto_struc
        Public IDBodega As Int64
        Public IDCompania As Int64
        Public IDProducto As String
        Public UnidadXCaja As Double
        Public CajaXConjunto As Int32
        Public nConjuntos As Int32
        Public nCajas As Int32
        Public nPiezas As Int32
        Public CantidadConjuntos As Double
        Public CantidadCajas As Int32
        Public CantidadPiezas As Int32
        Public IDEstadoCalidad As String
        Public CantidadTotal As Double
        Public CantidadXConjunto As Double
        Public PrioridadPasilloCajas As Int64
        Public PrioridadPAsilloPzas As Int64
    End Structure

    ''' <summary>
    ''' Loaded by _PreparaSurtido from IDEmbarque; it supplies IDCompania and IDBodega to every
    ''' product processed.
    ''' </summary>
    Dim _Embarque As New Embarque_Class
    ''' <summary>
    ''' Loaded from IDEmbarque and IDDetalleEmbarque. Its keys scope every query and delete, and its
    ''' IDUbicacion becomes the destination of each task detail.
    ''' </summary>
    Dim _DetalleEmbarque As New DetalleEmbarque_Class
    Dim _IDEmbarque As String
    Dim _IDDetalleEmbarque As Int64
    Dim _IDUsuario As String

    ''' <summary>
    ''' Must be set, together with IDDetalleEmbarque, before PreparaSurtido is called, because both
    ''' are copied into the shipment objects when it starts.
    ''' </summary>
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
    End Property
    Public Property IDDetalleEmbarque() As Int64
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal value As Int64)
            _IDDetalleEmbarque = value
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    ''' <summary>
    ''' Creates one piece-picking task for CantidadPiezas units and spreads that amount over the
    ''' product's outbound detail rows, writing one breakdown row for each detail that still has
    ''' room. Failures are reported through _Err and _ErrorStr; the caller decides whether to commit
    ''' or roll back.
    ''' </summary>
    Private Sub GeneraMovtoPiezas(ByRef DatosProducto As DatosProducto_struc, ByRef TransaccionDB As Object)
        Dim Tarea As New Tarea_Class
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim DetalleSalida As New DetalleSalida_Class
        ' nPiezas is the amount still to place, nPiezasRest is what a detail row already has
        ' broken down, and nPiezasDesglose is what goes into the current breakdown row.
        Dim nPiezas, nPiezasDesglose, nPiezasRest As Double
        Dim Ds As Data.DataSet
        Dim DTable As Data.DataTable
        Dim DRow As Data.DataRow
        Dim nRows As Int32
        Dim i As Int32
        ' Cleared on the first failure so the row loop stops without touching further rows.
        Dim Bandera As Boolean = True
        ' The three task objects must share the transaction command before any insert, so their
        ' rows are undone together with everything else if the run is rolled back.
        _InciaTransaccionClases(Tarea, DetalleTareaSurtido, DesgloseDetalleTareaSurtido, TransaccionDB)
        _IniciaDatosTarea(Tarea, DatosProducto)
        _InicaDatosDetalleTareaSurtido(DetalleTareaSurtido, DatosProducto)
        DetalleTareaSurtido.IDTipoMovimiento = [LIB].Enumerados.TipoMovimiento_Enum.PICKING_PZAS
        DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadPiezas
        ' Inserts the task header and its detail; if either insert fails, _Err is set and the
        ' breakdown below is skipped.
        _GeneraTarea(Tarea, DetalleTareaSurtido, DatosProducto, TransaccionDB)
        nPiezas = DatosProducto.CantidadPiezas
        If _Err = False Then
            With DetalleSalida
                .Reinicia()
                .IDEmbarque = _DetalleEmbarque.IDEmbarque
                .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                .IDCompania = DatosProducto.IDCompania
                .IDProducto = DatosProducto.IDProducto
                .IDEstadoCalidad = DatosProducto.IDEstadoCalidad
                ' Reads the outbound detail rows for this shipment detail, product and quality
                ' state; the loop below consumes them in the order returned.
                Ds = .Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetalles_DALTETRO)
                If .Err = False Then
                    DTable = Ds.Tables(0)
                    nRows = DTable.Rows.Count
                    If nRows > 0 Then
                        ' Every breakdown row written in the loop belongs to the task just
                        ' created.
                        DesgloseDetalleTareaSurtido.IDTarea = Tarea.IDTarea
                        i = 0
                        ' Stops when the rows run out, the amount is fully placed, or an error
                        ' occurs. Example: 30 pieces over rows assigned 20 (5 already broken down)
                        ' and 40 (none). The first row gives 15, the second gives the remaining
                        ' 15, and the loop ends with nPiezas at 0.
                        Do While i < nRows And nPiezas > 0 And Bandera
                            nPiezasDesglose = 0
                            DRow = DTable.Rows(i)
                            DesgloseDetalleTareaSurtido.IDDocumentoSalida = DRow("IDDocumentoSalida")
                            DesgloseDetalleTareaSurtido.IDDetalleSalida = DRow("IDDetalleSalida")
                            DesgloseDetalleTareaSurtido.IDSubDetalleSalida = DRow("IDSubDetalleSalida")
                            ' DetalleSalida's CantidadAsignada serves only as a holder for the
                            ' current row's assigned amount.
                            .CantidadAsignada = DRow("CantidadAsignada")
                            ' Reads the amount already broken down for the detail row named by the
                            ' keys just set, so the keys must be set first; the Err check below
                            ' covers this read.
                            nPiezasRest = DesgloseDetalleTareaSurtido.TotalDetalleSalida

                            If DesgloseDetalleTareaSurtido.Err = False Then
                                ' Only rows with some assigned amount left take part; fully
                                ' broken-down rows are passed over without writing anything.
                                If .CantidadAsignada - nPiezasRest > 0 Then
                                    ' Takes the smaller of the room left in this row and the
                                    ' amount still to place.
                                    If .CantidadAsignada - nPiezasRest >= nPiezas Then
                                        nPiezasDesglose = nPiezas
                                    Else
                                        nPiezasDesglose = .CantidadAsignada - nPiezasRest
                                    End If
                                    DesgloseDetalleTareaSurtido.CantidadRequerida = nPiezasDesglose
                                    DesgloseDetalleTareaSurtido.Agrega()
                                    If DesgloseDetalleTareaSurtido.Err Then
                                        Bandera = False
                                        _Err = True
                                        _ErrorStr = DesgloseDetalleTareaSurtido.ErrorStr
                                    End If
                                    ' Runs even when the insert failed, but in that case Bandera
                                    ' has already ended the loop.
                                    nPiezas = nPiezas - nPiezasDesglose

                                End If
                            Else
                                Bandera = False
                                _Err = True
                                _ErrorStr = DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            i = i + 1
                        Loop
                    Else
                        ' Having no outbound rows to spread over counts as an error for the
                        ' product, so no further movements are generated for it.
                        Bandera = False
                        _Err = True
                        _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                    End If
                Else
                    Bandera = False
                    _Err = True
                    _ErrorStr = .ErrorStr
                End If
            End With
        Else
            Bandera = False
        End If
        ' Ds stays Nothing when the task insert failed before the query ran, hence the check.
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not DTable Is Nothing Then
            DTable.Dispose()
            DTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same flow as GeneraMovtoPiezas, but the task has the box-picking type and spreads
    ''' CantidadCajas. That amount is in units (nCajas times UnidadXCaja), not a box count.
    ''' </summary>
    Private Sub _GeneraMovtoCajas(ByRef DatosProducto As DatosProducto_struc, ByRef TransaccionDB As Object)
        Dim Tarea As New Tarea_Class
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim DetalleSalida As New DetalleSalida_Class
        Dim nCajas, nCajasDesglose, nCajasRest As Double
        Dim Ds As Data.DataSet
        Dim DTable As Data.DataTable
        Dim DRow As Data.DataRow
        Dim nRows As Int32
        Dim i As Int32
        Dim Bandera As Boolean = True
        _InciaTransaccionClases(Tarea, DetalleTareaSurtido, DesgloseDetalleTareaSurtido, TransaccionDB)
        _IniciaDatosTarea(Tarea, DatosProducto)
        _InicaDatosDetalleTareaSurtido(DetalleTareaSurtido, DatosProducto)
        DetalleTareaSurtido.IDTipoMovimiento = [LIB].Enumerados.TipoMovimiento_Enum.PICKING_CAJAS
        DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadCajas
        _GeneraTarea(Tarea, DetalleTareaSurtido, DatosProducto, TransaccionDB)
        nCajas = DatosProducto.CantidadCajas
        If _Err = False Then
            With DetalleSalida
                .Reinicia()
                .IDEmbarque = _DetalleEmbarque.IDEmbarque
                .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                .IDCompania = DatosProducto.IDCompania
                .IDProducto = DatosProducto.IDProducto
                .IDEstadoCalidad = DatosProducto.IDEstadoCalidad
                Ds = .Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetalles_DALTETRO)
                If .Err = False Then
                    DTable = Ds.Tables(0)
                    nRows = DTable.Rows.Count
                    If nRows > 0 Then
                        DesgloseDetalleTareaSurtido.IDTarea = Tarea.IDTarea
                        i = 0
                        ' Example: with 24 units to place and detail rows offering 10 and 30 units
                        ' of room, the first row gets 10 and the second gets 14.
                        Do While i < nRows And nCajas > 0 And Bandera
                            nCajasDesglose = 0
                            DRow = DTable.Rows(i)
                            DesgloseDetalleTareaSurtido.IDDocumentoSalida = DRow("IDDocumentoSalida")
                            DesgloseDetalleTareaSurtido.IDDetalleSalida = DRow("IDDetalleSalida")
                            DesgloseDetalleTareaSurtido.IDSubDetalleSalida = DRow("IDSubDetalleSalida")
                            .CantidadAsignada = DRow("CantidadAsignada")
                            nCajasRest = DesgloseDetalleTareaSurtido.TotalDetalleSalida

                            If DesgloseDetalleTareaSurtido.Err = False Then
                                If .CantidadAsignada - nCajasRest > 0 Then
                                    If .CantidadAsignada - nCajasRest >= nCajas Then
                                        nCajasDesglose = nCajas
                                    Else
                                        nCajasDesglose = .CantidadAsignada - nCajasRest
                                    End If
                                    DesgloseDetalleTareaSurtido.CantidadRequerida = nCajasDesglose
                                    DesgloseDetalleTareaSurtido.Agrega()
                                    If DesgloseDetalleTareaSurtido.Err Then
                                        Bandera = False
                                        _Err = True
                                        _ErrorStr = DesgloseDetalleTareaSurtido.ErrorStr
                                    End If
                                    ' Reduced after each breakdown so later rows receive only what
                                    ' is still missing.
                                    nCajas = nCajas - nCajasDesglose

                                End If
                            Else
                                Bandera = False
                                _Err = True
                                _ErrorStr = DesgloseDetalleTareaSurtido.ErrorStr
                            End If
                            i = i + 1
                        Loop
                    Else
                        Bandera = False
                        _Err = True
                        _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                    End If
                Else
                    Bandera = False
                    _Err = True
                    _ErrorStr = .ErrorStr
                End If
            End With
        Else
            Bandera = False
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not DTable Is Nothing Then
            DTable.Dispose()
            DTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Points the three objects at the same command of the transaction object. Their inserts and
    ''' deletes then take part in the one transaction that _PreparaSurtido_DALTETRO commits or rolls
    ''' back.
    ''' </summary>
    Private Sub _InciaTransaccionClases(ByRef Tarea As Tarea_Class, ByRef DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef DesgloseDetalleTareaSurtido As DesgloseDetalleTareaSurtido_Class, ByRef TransaccionDB As Object)
        Tarea.Comando = TransaccionDB.cmd
        DetalleTareaSurtido.Comando = TransaccionDB.cmd
        DesgloseDetalleTareaSurtido.Comando = TransaccionDB.cmd
    End Sub

    ''' <summary>
    ''' Inserts a task with a new ID from the sequence for the product's warehouse and company, then
    ''' inserts its surtido detail carrying that ID. If the task insert fails, the detail is never
    ''' inserted. Either failure is copied into _Err and _ErrorStr.
    ''' </summary>
    Private Sub _GeneraTarea(ByRef Tarea As Tarea_Class, ByVal DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef DatosProducto As DatosProducto_struc, ByRef TransaccionDB As Object)
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)
        Secuencia.IDBodega = DatosProducto.IDBodega
        Secuencia.IDCompania = DatosProducto.IDCompania
        ' A fresh ID on every call is what lets _GeneraMovtosConjunto create several tasks from
        ' the same Tarea object, overwriting IDTarea and FechaHora each time.
        Tarea.IDTarea = Secuencia.GeneraSecuencia
        Tarea.FechaHora = Now
        Tarea.Agrega()
        If Tarea.Err = False Then
            With DetalleTareaSurtido
                .IDTarea = Tarea.IDTarea
                .Agrega()
                If .Err Then
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                    Exit Sub
                End If
            End With
        Else
            _Err = Tarea.Err
            _ErrorStr = Tarea.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Fixed values shared by every task created here: simple picking type, active assembly state
    ''' and the standard picking priority. Only warehouse and company vary.
    ''' </summary>
    Private Sub _IniciaDatosTarea(ByRef Tarea As Tarea_Class, ByRef DatosProducto As DatosProducto_struc)
        Tarea.IDBodega = DatosProducto.IDBodega
        Tarea.IDCompania = DatosProducto.IDCompania
        Tarea.IDTipoTarea = [LIB].Enumerados.TipoTarea_Enum.SurtidoSimple
        Tarea.IDEstadoArmado = [LIB].Enumerados.EstadoTareaArmado_Enum.Activo
        Tarea.Prioridad = [LIB].Enumerados.StandarPrioridadTareas_Enum.PrioridadTipoTareaSurtido
    End Sub

    ''' <summary>
    ''' Fills the parts of the task detail that do not depend on the movement type; callers then set
    ''' IDTipoMovimiento and CantidadRequerida. It reads _DetalleEmbarque, so _PreparaSurtido must
    ''' have loaded it first.
    ''' </summary>
    Private Sub _InicaDatosDetalleTareaSurtido(ByRef DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef DatosProducto As DatosProducto_struc)
        With DetalleTareaSurtido
            .IDBodega = DatosProducto.IDBodega
            .IDCompania = DatosProducto.IDCompania
            .IDEstadoTarea = [LIB].Enumerados.EstadoTareaSurtido_Enum.Programada
            .IDProducto = DatosProducto.IDProducto
            .IDEstadoCalidad = DatosProducto.IDEstadoCalidad
            .UnidadXCaja = DatosProducto.UnidadXCaja
            .CajaXConjunto = DatosProducto.CajaXConjunto
            .IDEmbarque = _DetalleEmbarque.IDEmbarque
            .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            .IDUbicacionDestino = _DetalleEmbarque.IDUbicacion
        End With
    End Sub


    ''' <summary>
    ''' Creates one task per full set, nConjuntos in total, each requiring CantidadXConjunto units,
    ''' and breaks each set's amount down over the outbound detail rows as the box and piece
    ''' routines do. The detail object keeps its type and quantity across iterations; only its
    ''' IDTarea changes with each new task.
    ''' </summary>
    Private Sub _GeneraMovtosConjunto(ByRef DatosProducto As DatosProducto_struc, ByRef TransaccionDB As Object)
        Dim Tarea As New Tarea_Class
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim DetalleSalida As New DetalleSalida_Class
        Dim nSurtido, nSurtidoDesglose, nSurtidoRest As Double
        Dim Ds As Data.DataSet
        Dim DTable As Data.DataTable
        Dim DRow As Data.DataRow
        Dim nRows As Int32
        Dim i As Int32
        ' One-based set counter; the loop runs while it is not above nConjuntos.
        Dim iConjuntos As Int32 = 1
        Dim Bandera As Boolean = True
        _InciaTransaccionClases(Tarea, DetalleTareaSurtido, DesgloseDetalleTareaSurtido, TransaccionDB)
        _IniciaDatosTarea(Tarea, DatosProducto)
        _InicaDatosDetalleTareaSurtido(DetalleTareaSurtido, DatosProducto)
        DetalleTareaSurtido.IDTipoMovimiento = [LIB].Enumerados.TipoMovimiento_Enum.PICKING_CONJUNTOS
        DetalleTareaSurtido.CantidadRequerida = DatosProducto.CantidadXConjunto
        ' Example: nConjuntos of 4 gives four tasks, unless an error clears Bandera and stops the
        ' loop early.
        Do Until iConjuntos > DatosProducto.nConjuntos Or Bandera = False
            _GeneraTarea(Tarea, DetalleTareaSurtido, DatosProducto, TransaccionDB)
            ' Reset for each set, so each task breaks down exactly one set's worth of units.
            nSurtido = DatosProducto.CantidadXConjunto
            If _Err = False Then
                With DetalleSalida
                    .Reinicia()
                    .IDEmbarque = _DetalleEmbarque.IDEmbarque
                    .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                    .IDCompania = DatosProducto.IDCompania
                    .IDProducto = DatosProducto.IDProducto
                    .IDEstadoCalidad = DatosProducto.IDEstadoCalidad
                    ' The query is rerun for every set and TotalDetalleSalida is read again for
                    ' each row, so the room in each row is recomputed for every set rather than
                    ' carried over.
                    Ds = .Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtidoDetalles_DALTETRO)
                    If .Err = False Then
                        DTable = Ds.Tables(0)
                        nRows = DTable.Rows.Count
                        If nRows > 0 Then
                            DesgloseDetalleTareaSurtido.IDTarea = Tarea.IDTarea
                            i = 0
                            Do While i < nRows And nSurtido > 0 And Bandera
                                nSurtidoDesglose = 0
                                DRow = DTable.Rows(i)
                                DesgloseDetalleTareaSurtido.IDDocumentoSalida = DRow("IDDocumentoSalida")
                                DesgloseDetalleTareaSurtido.IDDetalleSalida = DRow("IDDetalleSalida")
                                DesgloseDetalleTareaSurtido.IDSubDetalleSalida = DRow("IDSubDetalleSalida")
                                .CantidadAsignada = DRow("CantidadAsignada")
                                nSurtidoRest = DesgloseDetalleTareaSurtido.TotalDetalleSalida

                                If DesgloseDetalleTareaSurtido.Err = False Then
                                    If .CantidadAsignada - nSurtidoRest > 0 Then
                                        If .CantidadAsignada - nSurtidoRest >= nSurtido Then
                                            nSurtidoDesglose = nSurtido
                                        Else
                                            nSurtidoDesglose = .CantidadAsignada - nSurtidoRest
                                        End If
                                        DesgloseDetalleTareaSurtido.CantidadRequerida = nSurtidoDesglose
                                        DesgloseDetalleTareaSurtido.Agrega()
                                        If DesgloseDetalleTareaSurtido.Err Then
                                            Bandera = False
                                            _Err = True
                                            _ErrorStr = DesgloseDetalleTareaSurtido.ErrorStr
                                        End If
                                        nSurtido = nSurtido - nSurtidoDesglose

                                    End If
                                Else
                                    Bandera = False
                                    _Err = True
                                    _ErrorStr = DesgloseDetalleTareaSurtido.ErrorStr
                                End If
                                i = i + 1
                            Loop
                        Else
                            Bandera = False
                            _Err = True
                            _ErrorStr = "No existen registros en detallesalida para procesar del producto " & DatosProducto.IDProducto
                        End If
                    Else
                        Bandera = False
                        _Err = True
                        _ErrorStr = .ErrorStr
                    End If
                End With
            Else
                Bandera = False
            End If
            iConjuntos = iConjuntos + 1
        Loop
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not DTable Is Nothing Then
            DTable.Dispose()
            DTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies CajaXConjunto and UnidadXCaja from the first presentation row found for the company
    ''' and product, ignoring any other rows. Finding no rows, or a failed query, sets _Err so that
    ''' the split is skipped.
    ''' </summary>
    Private Sub _ConsultaPresentacionProducto(ByRef DatosProducto As DatosProducto_struc)
        Dim Armado As New Armado_Class
        Dim Ds As Data.DataSet
        Dim DTable As Data.DataTable
        With Armado
            .IDCompania = DatosProducto.IDCompania
            .IDProducto = DatosProducto.IDProducto
            Ds = .SeleccionaBuscaGeneral()
            If .Err = False Then
                DTable = Ds.Tables(0)
                If DTable.Rows.Count > 0 Then
                    DatosProducto.CajaXConjunto = DTable.Rows(0)("CajaXConjunto")
                    DatosProducto.UnidadXCaja = DTable.Rows(0)("UnidadXCaja")
                Else
                    _Err = True
                    _ErrorStr = "No existen presentaciones para el producto " & DatosProducto.IDProducto
                End If
            Else
                _Err = True
                _ErrorStr = .ErrorStr
            End If
        End With
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not DTable Is Nothing Then
            DTable.Dispose()
            DTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Splits the product's total into full sets, then full boxes from the remainder, then loose
    ''' pieces, and generates tasks for each non-zero part in that order. Example: UnidadXCaja 12,
    ''' CajaXConjunto 10 and a total of 500 give 120 units per set, 4 sets (480 units), 1 box (12
    ''' units) and 8 pieces.
    ''' </summary>
    Private Sub _PreparaSurtidoProducto_DALTETRO(ByRef DatosProducto As DatosProducto_struc, ByRef TransaccionDB As Object)
        Dim nCajasRest As Double

        _ConsultaPresentacionProducto(DatosProducto)
        If Err = False Then
            DatosProducto.CantidadXConjunto = DatosProducto.UnidadXCaja * DatosProducto.CajaXConjunto
            ' Fix truncates, so only whole sets count. If UnidadXCaja or CajaXConjunto is zero,
            ' the division yields infinity or NaN and CInt throws an OverflowException. The Try in
            ' _PreparaSurtido_DALTETRO catches it and rolls back.
            DatosProducto.nConjuntos = CInt(Fix(DatosProducto.CantidadTotal / DatosProducto.CantidadXConjunto))
            DatosProducto.CantidadConjuntos = DatosProducto.nConjuntos * DatosProducto.CantidadXConjunto

            ' nCajasRest is reused: first it holds the units left after sets, then the units left
            ' after boxes.
            nCajasRest = DatosProducto.CantidadTotal - DatosProducto.CantidadConjuntos
            DatosProducto.nCajas = CInt(Fix(nCajasRest / DatosProducto.UnidadXCaja))
            ' CantidadCajas holds units, not boxes.
            DatosProducto.CantidadCajas = CInt(DatosProducto.nCajas * DatosProducto.UnidadXCaja)

            nCajasRest = nCajasRest - DatosProducto.CantidadCajas
            ' Pieces are the final remainder, below one box's worth whenever the presentation
            ' values are whole numbers.
            DatosProducto.nPiezas = CInt(nCajasRest)
            DatosProducto.CantidadPiezas = CInt(nCajasRest)
            ' Sets, boxes and pieces are generated in this order, and each later step runs only if
            ' the earlier ones left no error.
            If DatosProducto.nConjuntos > 0 Then
                _GeneraMovtosConjunto(DatosProducto, TransaccionDB)
            End If

            If Not Err AndAlso DatosProducto.nCajas > 0 Then
                _GeneraMovtoCajas(DatosProducto, TransaccionDB)
            End If

            If Not Err AndAlso DatosProducto.nPiezas > 0 Then
                GeneraMovtoPiezas(DatosProducto, TransaccionDB)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Removes what an earlier run planned for this shipment detail: first the breakdown rows, then
    ''' the task details, and last the tasks left without any surtido detail. Children go first so
    ''' the final delete finds those tasks orphaned. Each step runs only if the previous one
    ''' succeeded, and the first failure is copied into _Err and _ErrorStr.
    ''' </summary>
    Private Sub _EliminaProgramacionAnterior(ByRef TransaccionDB)
        Dim Tarea As New Tarea_Class
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        _InciaTransaccionClases(Tarea, DetalleTareaSurtido, DesgloseDetalleTareaSurtido, TransaccionDB)
        ''BORRADO DE DETALLETAREASURTIDO
        With DesgloseDetalleTareaSurtido
            .IDEmbarque = _DetalleEmbarque.IDEmbarque
            .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
            .Elimina(DesgloseDetalleTareaSurtido_Class.TipoElimina.TodoEmbarque)
            If .Err = False Then
                With DetalleTareaSurtido
                    .IDEmbarque = _DetalleEmbarque.IDEmbarque
                    .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                    .Elimina(DetalleTareaSurtido_Class.TipoElimina.TodoEmbarque)
                    If .Err = False Then
                        ' No keys are set on Tarea; which tasks are removed is decided by the
                        ' delete type alone.
                        Tarea.Elimina(Tarea_Class.TipoElimina.TodoNoEnDetalleSurtido)
                        If Tarea.Err Then
                            _Err = Tarea.Err
                            _ErrorStr = Tarea.ErrorStr
                            Exit Sub
                        End If
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                        Exit Sub
                    End If
                End With
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs the whole planning for the loaded shipment detail in one transaction: clear earlier
    ''' planning, read the products assigned to the detail and prepare each one. It commits only
    ''' when every product succeeds. An empty product list, a failed query, a failed clear, a
    ''' product error or an exception all lead to a rollback.
    ''' </summary>
    Private Sub _PreparaSurtido_DALTETRO()
        Dim DetalleSalida As New DetalleSalida_Class
        Dim Ds As Data.DataSet
        Dim TransaccionDB
        Dim Dtable As Data.DataTable
        Dim DR As Data.DataRow
        Dim DatosProducto As DatosProducto_struc
        Dim nRows, j As Int32
        Dim Bandera As Boolean = True
        ' Gets the transaction object for the strConnSQL connection; its cmd is handed to every
        ' writer through _InciaTransaccionClases.
        TransaccionDB = TipoTransaccionDB("strConnSQL")
        Try
        ' Runs inside the same transaction, so the old planning is removed only if the new
        ' planning commits.
        _EliminaProgramacionAnterior(TransaccionDB)
        If Err = False Then
            With DetalleSalida
                .IDEmbarque = _DetalleEmbarque.IDEmbarque
                .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                Ds = .Selecciona(DetalleSalida_Class.TipoConsulta.PreparaSurtido_DALTETRO)
                If .Err = False Then
                    Dtable = Ds.Tables(0)
                    If Dtable.Rows.Count > 0 Then
                        nRows = Dtable.Rows.Count
                        j = 0
                        ' The first product that fails clears Bandera, so later products are not
                        ' processed and the whole run is rolled back.
                        Do While j < nRows And Bandera
                            ' A fresh structure for each product, so no counts or presentation
                            ' values carry over from the previous one.
                            DatosProducto = New DatosProducto_struc
                            DatosProducto.IDCompania = _Embarque.IDCompania
                            DatosProducto.IDBodega = _Embarque.IDBodega
                            DR = Dtable.Rows(j)
                            DatosProducto.IDProducto = DR("IDProducto")
                            DatosProducto.IDEstadoCalidad = DR("IDEstadoCalidad")
                            ' The product's assigned amount becomes the total to split into sets,
                            ' boxes and pieces.
                            DatosProducto.CantidadTotal = DR("CantidadAsignada")
                            _PreparaSurtidoProducto_DALTETRO(DatosProducto, TransaccionDB)
                            If Err Then Bandera = False
                            j = j + 1
                        Loop
                        If Bandera Then
                            TransaccionDB.commit()
                        Else
                            TransaccionDB.rollback()
                        End If
                    Else
                        _Err = True
                        _ErrorStr = " El detalle de embarque no esta asociado a ningun detalle de salida"
                        TransaccionDB.rollback()
                    End If
                Else
                    _Err = True
                    _ErrorStr = .ErrorStr
                    TransaccionDB.rollback()
                End If
            End With
        Else
            TransaccionDB.rollback()
        End If
        Catch ex As Exception
            ' Any exception, including the overflow from a zero presentation value, is reported
            ' through _ErrorStr and undoes the transaction.
            _Err = True
            _ErrorStr = ex.Message
            TransaccionDB.rollback()
        End Try
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dtable Is Nothing Then
            Dtable.Dispose()
            Dtable = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Loads the shipment header, then the detail, from the public IDs before planning. A failure
    ''' in either is copied into _Err and _ErrorStr, and the transaction is never started.
    ''' </summary>
    Private Sub _PreparaSurtido()


        _Embarque.IDEmbarque = IDEmbarque
        _DetalleEmbarque.IDEmbarque = IDEmbarque
        _DetalleEmbarque.IDDetalleEmbarque = IDDetalleEmbarque
        _Embarque.SeleccionaProceso()
        If _Embarque.Err = False Then
            _DetalleEmbarque.SeleccionaProceso()
            If _DetalleEmbarque.Err = False Then
                _PreparaSurtido_DALTETRO()
            Else
                _Err = True
                _ErrorStr = _DetalleEmbarque.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _Embarque.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Entry point. IDEmbarque and IDDetalleEmbarque must be set first, and the outcome is read
    ''' afterwards from _Err and _ErrorStr, which this class inherits.
    ''' </summary>
    Public Sub PreparaSurtido()
        _PreparaSurtido()
    End Sub
End Class
