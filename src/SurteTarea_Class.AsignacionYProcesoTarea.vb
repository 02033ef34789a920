' Assigns picking tasks to the signed-in user and equipment, and makes the state changes around
' them. _AsignaTareaSurtido chooses a shipment search or a general search, and both fill the
' shared _Tarea with warehouse, user, shipment filters, task states 4 and 6 and a priority
' ceiling. The shipment path first rechecks the location of a task found by
' SurtidoAtrapadoUsuario; in every other case the candidates go to _ApartaTarea, with
' _VerificaSituacionEmbarque or a fixed message when nothing is found. _ProcesaTareaSurtido builds
' a Conjunto search from the task detail and its criteria, runs the set, box or piece routine, and
' then checks whether less than one set remains. The helpers that change state each open their own
' transaction through TipoTransaccionDB and end with Procesa or Rollback, and failures are
' recorded in _Err and _ErrorStr.
Imports System.Data.SqlClient
Imports LORSANIX.General_Module


Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class

#Region "Metodos Privados"

    ''' <summary>
    ''' The shipment path runs only when shipment, shipment detail and load sequence are all
    ''' non-zero, because `&lt;&gt; Nothing` compares against the type's default. With `And`, all
    ''' three tests are evaluated. In any other case the general path works out the load sequence
    ''' itself.
    ''' </summary>
    Private Sub _AsignaTareaSurtido()
        'Cambio realizado para tarea por secuencia de embarque'
        If IDEmbarque <> Nothing And IDDetalleEmbarque <> Nothing And SecuenciaCarga <> Nothing Then
            _AsignaTareaSurtidoParaEmbarque()
        Else
            _AsignaTareaSurtidoGeneral()
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the origin location of the task in _Tarea.IDTarea has IDBloqueo 1. It reads the
    ''' task detail and then the location in IDBodega, and writes IDBloqueo 1 with the Bloqueo
    ''' modification only when the value is not already 1. On success the error fields are cleared;
    ''' otherwise the error of the first object that failed (detail read, location read or block
    ''' update) is copied, so the caller reads the outcome from this object.
    ''' </summary>
    Private Sub _ValidaUbicacion()
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim Ubicacion As New Ubicacion_Class

        DetalleTareaSurtido.IDTarea = _Tarea.IDTarea
        DetalleTareaSurtido.SeleccionaProceso()

        If DetalleTareaSurtido.Err = False Then
            Ubicacion.IDBodega = IDBodega
            Ubicacion.IDUbicacion = DetalleTareaSurtido.IDUbicacionOrigen
            Ubicacion.SeleccionaProceso()
            If Ubicacion.Err = False Then
                If Ubicacion.IDBloqueo = 1 Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    Ubicacion.IDBloqueo = 1
                    Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.Bloqueo)
                    If Ubicacion.Err = False Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = Ubicacion.Err
                        _ErrorStr = Ubicacion.ErrorStr
                    End If
                End If
            Else
                _Err = Ubicacion.Err
                _ErrorStr = Ubicacion.ErrorStr
            End If
        Else
            _Err = DetalleTareaSurtido.Err
            _ErrorStr = DetalleTareaSurtido.ErrorStr
        End If
        Ubicacion = Nothing
        DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Looks for a task within the given shipment, detail and load sequence by trying three queries
    ''' in order. The first is SurtidoAtrapadoUsuario. The second is SurtidoXProcesarUsuario with
    ''' PrioridadPasilloSurtido, and the third is the same query with aisle priority 0. The first
    ''' query that returns rows wins. When none of them does, _Err is set and the shipment situation
    ''' or a fixed message explains the result.
    ''' </summary>
    Private Sub _AsignaTareaSurtidoParaEmbarque()
        Dim Ds As DataSet
        Dim Dt As DataTable
        Dim Dr As DataRow
        Dim pasilloSurtido As PasilloSurtido_Class
        Dim nMaxPrioridad As Long

        'se obtiene el número de prioridades del área de surtido con el fin de buscar en las áreas de picking
        pasilloSurtido = New PasilloSurtido_Class()
        pasilloSurtido.IDBodega = IDBodega
        nMaxPrioridad = pasilloSurtido.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.MaxPrioridad)
        ' The priority ceiling is the highest picking-aisle priority of the warehouse plus 50000.
        ' For example, a maximum of 12 gives 50012, which is passed to the task queries as
        ' MaxPrioridad.
        nMaxPrioridad += 50000

        _Tarea.IDBodega = IDBodega
        _Tarea.IDUsuario = IDUsuario
        _Tarea.IDEquipo = IDEquipo
        _Tarea.IDEstacion = IDEstacion
        _Tarea.IDEmbarque = IDEmbarque
        _Tarea.IDDetalleEmbarque = IDDetalleEmbarque
        _Tarea.SecuenciaCarga = SecuenciaCarga
        ' LstEstadosTarea holds the text of an SQL IN clause rather than a single value, so only
        ' task states 4 and 6 are searched, and the leading space is part of the text.
        _Tarea.LstEstadosTarea = " IN (4,6)"
        _Tarea.MaxPrioridad = nMaxPrioridad
        Ds = _Tarea.Selecciona(Tarea_Class.TipoConsulta.SurtidoAtrapadoUsuario)
        If _Tarea.Err = False Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                ' The task id is taken from the first column of the first row, so the column order
                ' of this query matters. A task found by this query is not passed to _ApartaTarea;
                ' only its origin location is checked through _ValidaUbicacion.
                _Tarea.IDTarea = Dt.Rows(0).Item(0).ToString
                _ValidaUbicacion()

            Else
                'Verifica si hay prioridad de pasillo de surtido cuando se asigna la tarea desde surtido de tarima o después de surtir una tarima cuando se haga el surtido por piezas'
                If PrioridadPasilloSurtido <> Nothing Then
                    ' When PrioridadPasilloSurtido is zero, nothing is assigned here and _Tarea
                    ' keeps whatever aisle priority it already carries.
                    _Tarea.PrioridadPasilloSurtido = PrioridadPasilloSurtido
                End If
                Ds = _Tarea.Selecciona(Tarea_Class.TipoConsulta.SurtidoXProcesarUsuario)
                If _Tarea.Err = False Then
                    Dt = Ds.Tables(0)
                    If Dt.Rows.Count > 0 Then
                        Dr = Dt.Rows(0)
                        'Cambio realizado Mayo 12 de 2016
                        'Se cambió la función que se va a ejecutar, para que llame a aparta tarea en lugar de actualizar estado de la tarea
                        _ApartaTarea(Dt)
                    Else
                        '09 de agosto de 2017
                        'Verifica si hay prioridad de pasillo
                        'Si hay prioridad de pasillo entonces consulta ahora sin prioridad de pasillo
                        If PrioridadPasilloSurtido <> Nothing And PrioridadPasilloSurtido > 0 Then
                            ' The retry happens only when a positive aisle priority was in force.
                            ' The same query runs again with priority 0, so a task outside the
                            ' preferred aisle can still be handed out. A zero or negative priority
                            ' skips the retry and goes straight to the no-task handling below.
                            _Tarea.PrioridadPasilloSurtido = 0
                            Ds = _Tarea.Selecciona(Tarea_Class.TipoConsulta.SurtidoXProcesarUsuario)
                            If _Tarea.Err = False Then
                                Dt = Ds.Tables(0)
                                If Dt.Rows.Count > 0 Then
                                    Dr = Dt.Rows(0)
                                    'Cambio realizado Mayo 12 de 2016
                                    'Se cambió la función que se va a ejecutar, para que llame a aparta tarea en lugar de actualizar estado de la tarea
                                    _ApartaTarea(Dt)
                                Else
                                    ' _Err is raised before _VerificaSituacionEmbarque runs, so
                                    ' the failure stands unless that call changes it. Without both
                                    ' a shipment and a detail, the generic no-task message is used
                                    ' instead.
                                    _Err = True
                                    If IDEmbarque <> Nothing And IDDetalleEmbarque <> Nothing Then
                                        _VerificaSituacionEmbarque()
                                    Else
                                        _ErrorStr = "Por el momento no hay tareas de surtido para ejecutar para el usuario y el equipo firmados"
                                    End If
                                End If
                            Else
                                _Err = True
                                _ErrorStr = _Tarea.ErrorStr

                            End If
                        Else
                            _Err = True
                            If IDEmbarque <> Nothing And IDDetalleEmbarque <> Nothing Then
                                _VerificaSituacionEmbarque()
                            Else
                                _ErrorStr = "Por el momento no hay tareas de surtido para ejecutar para el usuario y el equipo firmados"
                            End If
                        End If
                    End If
                Else
                    _Err = True
                    _ErrorStr = _Tarea.ErrorStr

                End If
            End If
        Else
            _Err = True
            _ErrorStr = _Tarea.ErrorStr

        End If
        ' Dt is never assigned when the first query fails, which is why both objects are tested
        ' for Nothing before Dispose.
        If Not (Ds Is Nothing) Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not (Dt Is Nothing) Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Finds a task when no explicit load sequence was given. It first asks SecuenciaDeSurtido for
    ''' the next shipment, detail and load sequence to pick, narrowed to the caller's shipment and
    ''' detail when both are set. It then searches for a task inside that sequence, as the shipment
    ''' path does, with states 4 and 6 and the same priority ceiling. When IDTareaAnterior is set,
    ''' that next sequence must match the previous task's shipment, detail and load sequence, or no
    ''' task is given.
    ''' </summary>
    Private Sub _AsignaTareaSurtidoGeneral()
        Dim Ds As DataSet
        Dim Dt As DataTable
        Dim Dr As DataRow
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim Valida As Boolean = False
        Dim nMaxPrioridad As Long

        PasilloSurtido.IDBodega = IDBodega
        nMaxPrioridad = PasilloSurtido.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.MaxPrioridad)
        nMaxPrioridad += 50000

        ' The previous task's detail is loaded only when IDTareaAnterior is non-zero, and its Err
        ' takes part in the check below.
        If IDTareaAnterior <> Nothing Then
            DetalleTareaSurtido.IDTarea = IDTareaAnterior
            DetalleTareaSurtido.SeleccionaProceso()
        End If

        _Tarea.IDBodega = IDBodega
        _Tarea.IDUsuario = IDUsuario
        If IDEmbarque <> Nothing And IDDetalleEmbarque <> Nothing Then
            _Tarea.IDEmbarque = IDEmbarque
            _Tarea.IDDetalleEmbarque = IDDetalleEmbarque
        End If
        Ds = _Tarea.Selecciona(Tarea_Class.TipoConsulta.SecuenciaDeSurtido)
        If _Tarea.Err = False Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                Valida = True
            End If
        End If
        ' Dr is read only when the sequence query returned rows. Example: a previous task in
        ' shipment 10, detail 2, sequence 3, with a next-sequence row of 10/2/3, keeps Valida
        ' True. A row of 10/2/4 turns Valida False, and the user gets the no-task handling.
        If Valida = True And DetalleTareaSurtido.Err = False Then
            Dr = Dt.Rows(0)
            If IDTareaAnterior <> Nothing Then
                If (DetalleTareaSurtido.IDEmbarque = Dr("IDEmbarque")) And (DetalleTareaSurtido.IDDetalleEmbarque = Dr("IDDetalleEmbarque")) And (DetalleTareaSurtido.SecuenciaCarga = Dr("SecuenciaCarga")) Then
                    Valida = True
                Else
                    Valida = False
                End If
            End If
        Else
            ' This branch is reached when no sequence row was found or the previous detail failed
            ' to load; in either case Valida ends False.
            Valida = (Valida And (DetalleTareaSurtido.Err = False))
        End If
        ' The task query now uses the shipment, detail and sequence from the sequence row, which
        ' replace the caller's values set on _Tarea above.
        If Valida = True Then
            _Tarea.IDBodega = IDBodega
            _Tarea.IDUsuario = IDUsuario
            _Tarea.IDEquipo = IDEquipo
            _Tarea.IDEstacion = IDEstacion
            _Tarea.IDEmbarque = Dr("IDEmbarque")
            _Tarea.IDDetalleEmbarque = Dr("IDDetalleEmbarque")
            _Tarea.SecuenciaCarga = Dr("SecuenciaCarga")
            _Tarea.LstEstadosTarea = " IN (4,6)"
            _Tarea.MaxPrioridad = nMaxPrioridad
            Ds = _Tarea.Selecciona(Tarea_Class.TipoConsulta.SurtidoXProcesarUsuario)
            If _Tarea.Err = False Then
                Dt = Ds.Tables(0)
                If Dt.Rows.Count > 0 Then
                    Dr = Dt.Rows(0)
                    _ApartaTarea(Dt)
                Else
                    _Err = True
                    If IDEmbarque <> Nothing And IDDetalleEmbarque <> Nothing Then
                        _VerificaSituacionEmbarque()
                    Else
                        _ErrorStr = "Por el momento no hay tareas de surtido para ejecutar para el usuario y el equipo firmados"
                    End If
                End If
            Else
                _Err = True
                _ErrorStr = _Tarea.ErrorStr

            End If
        Else
            _Err = True
            If IDEmbarque <> Nothing And IDDetalleEmbarque <> Nothing Then
                _VerificaSituacionEmbarque()
            Else
                _ErrorStr = "Por el momento no hay tareas de surtido para ejecutar para el usuario y el equipo firmados"
            End If
        End If
        If Not (Ds Is Nothing) Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not (Dt Is Nothing) Then
            Dt.Dispose()
            Dt = Nothing
        End If
        DetalleTareaSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Returns False only when a set of conditions all hold: the product is picked in boxes, is not
    ''' weighed, has no output distribution in TransaccionDB, has a quality state other than S, and
    ''' less than one whole set is still outstanding. Every other case returns True, including a
    ''' failed criteria read. A set is the unit's FactorSalidaAlmacen when that is above 1, and
    ''' otherwise Armado's UnidadXCaja. Example: required 30, picked 10 and factor 24 give
    ''' Fix(20/24) = 0, so the result is False; factor 1 with 12 per box gives Fix(20/12) = 1, so
    ''' the result is True.
    ''' </summary>
    Private Function _VerificaSurtirTarea(ByVal DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal TransaccionDB As Object) As Boolean
        Dim DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim CriterioSurtido As New CriterioSurtido_Class
        Dim Producto As New Producto_Class
        Dim UnidadProducto As New UnidadProducto_Class
        Dim Armado As New Armado_Class
        Dim nCantidadSurtir As Double
        Dim retorno As Boolean = True
        Dim CajaXConjunto As Double

        CriterioSurtido.IDCompania = DetalleTareaSurtido.IDCompania
        CriterioSurtido.IDProducto = DetalleTareaSurtido.IDProducto
        CriterioSurtido.SeleccionaProceso()
        If Not (CriterioSurtido.Err) Then
            If (CriterioSurtido.SurtidoConCajas = "SI") AndAlso (CriterioSurtido.Pesar = "NO") Then
                ' TransaccionDB is late-bound, and its cmd member becomes the connection for the
                ' distribution check, so that check runs through the caller's transaction command.
                DesgloseDetalleTareaSurtido.Conexion = TransaccionDB.cmd
                DesgloseDetalleTareaSurtido.IDTarea = DetalleTareaSurtido.IDTarea
                If DesgloseDetalleTareaSurtido.TieneDistibucionSalida() = False Then
                    If DetalleTareaSurtido.IDEstadoCalidad <> "S" Then
                        Armado.IDCompania = DetalleTareaSurtido.IDCompania
                        Armado.IDProducto = DetalleTareaSurtido.IDProducto
                        Armado.MaximaPresentacion()
                        ' Falling back to 1 keeps the divisor below from being zero when the
                        ' assembly has no box size.
                        If Armado.UnidadXCaja = Nothing Then
                            Armado.UnidadXCaja = 1
                        End If
                        Producto.IDCompania = DetalleTareaSurtido.IDCompania
                        Producto.IDProducto = DetalleTareaSurtido.IDProducto
                        Producto.SeleccionaProceso()
                        UnidadProducto.IDUnidadProducto = Producto.IDUnidadProducto
                        UnidadProducto.SeleccionaProceso()
                        'Cambio realizado 17 de enero de 2017 para que aparte por completo la tarima si es que está configurado'
                        If CriterioSurtido.SurtidoConCajas = "SI" Then
                            'Si es tarima y el factor de la unidad de producto es mayor a 1 entonces asigna ese factor pues es el que determina la tarima'
                            If UnidadProducto.FactorSalidaAlmacen > 1 Then
                                CajaXConjunto = UnidadProducto.FactorSalidaAlmacen
                            Else
                                CajaXConjunto = Armado.UnidadXCaja
                            End If
                        Else
                            CajaXConjunto = 1
                        End If
                        ' Fix truncates toward zero, so any remainder smaller than one set counts
                        ' as 0. For example, 5 of 12 gives 0, and so does -5 of 12.
                        nCantidadSurtir = Fix((DetalleTareaSurtido.CantidadRequerida - DetalleTareaSurtido.CantidadSurtida) / CajaXConjunto)
                        If nCantidadSurtir = 0 Then
                            retorno = False

                        End If
                    End If
                End If
            End If
        End If
        CriterioSurtido = Nothing
        DesgloseDetalleTareaSurtido = Nothing
        Producto = Nothing
        UnidadProducto = Nothing
        Armado = Nothing
        Return (retorno)
    End Function

    ''' <summary>
    ''' Runs after a picking pass. It rereads the detail of Tarea.IDTarea on the given connection
    ''' and, for tasks in state 4 or below, applies the same box, weight, distribution and quality
    ''' tests and the same set size as _VerificaSurtirTarea, using the criteria the caller already
    ''' loaded. When less than one whole set remains, the detail is handed to
    ''' _PreparaCancelacionTareaDesasignacion. Nothing is returned and no error is set here.
    ''' </summary>
    Private Sub _VerificaSurtidoTarea(ByRef CriterioSurtido As CriterioSurtido_Class, ByVal ConexionDB As Object)
        Dim DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim Producto As New Producto_Class
        Dim UnidadProducto As New UnidadProducto_Class
        Dim Armado As New Armado_Class
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim nCantidadSurtir As Double
        Dim CajaXConjunto As Double

        'Valida primero si existe existencia por lo menos de de un conjunto por surtir'
        'Si no hay se cancela la tarea
        DetalleTareaSurtido.Conexion = ConexionDB
        DetalleTareaSurtido.IDTarea = Tarea.IDTarea
        DetalleTareaSurtido.SeleccionaProceso()

        If DetalleTareaSurtido.Err = False Then
            'Valida que sea necesario revisar la cantidad faltante de la tarea
            If DetalleTareaSurtido.IDEstadoTarea <= 4 Then
                If (CriterioSurtido.SurtidoConCajas = "SI") AndAlso (CriterioSurtido.Pesar = "NO") Then
                    DesgloseDetalleTareaSurtido.Conexion = ConexionDB
                    DesgloseDetalleTareaSurtido.IDTarea = Tarea.IDTarea
                    If DesgloseDetalleTareaSurtido.TieneDistibucionSalida() = False Then
                        If DetalleTareaSurtido.IDEstadoCalidad <> "S" Then
                            Armado.Conexion = ConexionDB
                            Armado.IDCompania = DetalleTareaSurtido.IDCompania
                            Armado.IDProducto = DetalleTareaSurtido.IDProducto
                            Armado.MaximaPresentacion()
                            If Armado.UnidadXCaja = Nothing Then
                                Armado.UnidadXCaja = 1
                            End If
                            Producto.Conexion = ConexionDB
                            Producto.IDCompania = DetalleTareaSurtido.IDCompania
                            Producto.IDProducto = DetalleTareaSurtido.IDProducto
                            Producto.SeleccionaProceso()
                            UnidadProducto.Conexion = ConexionDB
                            UnidadProducto.IDUnidadProducto = Producto.IDUnidadProducto
                            UnidadProducto.SeleccionaProceso()
                            'Cambio realizado 17 de enero de 2017 para que aparte por completo la tarima si es que está configurado'
                            If CriterioSurtido.SurtidoConCajas = "SI" Then
                                'Si es tarima y el factor de la unidad de producto es mayor a 1 entonces asigna ese factor pues es el que determina la tarima'
                                If UnidadProducto.FactorSalidaAlmacen > 1 Then
                                    CajaXConjunto = UnidadProducto.FactorSalidaAlmacen
                                Else
                                    CajaXConjunto = Armado.UnidadXCaja
                                End If
                            Else
                                CajaXConjunto = 1
                            End If
                            ' Example: required 50, picked 45 and CajaXConjunto 6 give Fix(5/6) =
                            ' 0, so the task is sent to cancellation even though 5 units are still
                            ' outstanding.
                            nCantidadSurtir = Fix((DetalleTareaSurtido.CantidadRequerida - DetalleTareaSurtido.CantidadSurtida) / CajaXConjunto)
                            If nCantidadSurtir = 0 Then
                                _PreparaCancelacionTareaDesasignacion(DetalleTareaSurtido)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        DesgloseDetalleTareaSurtido = Nothing
        Producto = Nothing
        UnidadProducto = Nothing
        Armado = Nothing
    End Sub

    ''' <summary>
    ''' Runs one picking pass for Tarea.IDTarea on the caller's connection. The task detail fills
    ''' the Conjunto search (warehouse, product, quality, lot, container and packing), the product's
    ''' criteria set the expiry filter, and IDTipoMovimiento chooses the set, box or piece routine.
    ''' Movement types other than 1 to 3 pick nothing but still reach the remainder check. An
    ''' exception becomes _Err plus its message instead of propagating.
    ''' </summary>
    Private Sub _ProcesaTareaSurtido(ByVal ConexionDB As Object)
        'A) Carga información sobre la tarea de surtido
        'B) Carga los criterios de búsqueda a partir del detalle de la tarea
        '   se carga en el campo BúsquedaConjunto.Condiciones de la clase Conjunto
        'b.1) Se valida la caducidad del producto
        'C) Valida el tipo de surtido (Por Cajas, Por piezas)
        'D) Llama a la función según el tipo de surtido
        Dim DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim Conjunto As New Conjunto_Class
        Dim CriterioSurtido As New CriterioSurtido_Class

        Try
            ' The connection is stored on this object as well as on each helper object created
            ' below.
            Conexion = ConexionDB

            'A)
            'Selecciona el detalle de la tarea para obtener los
            'filtros de busqueda
            DetalleTareaSurtido.Conexion = ConexionDB
            DetalleTareaSurtido.IDTarea = Tarea.IDTarea
            DetalleTareaSurtido.SeleccionaProceso()

            If DetalleTareaSurtido.Err = False Then
                'B)
                Conjunto.IDBodega = DetalleTareaSurtido.IDBodega
                Conjunto.IDCompania = DetalleTareaSurtido.IDCompania
                Conjunto.IDProducto = DetalleTareaSurtido.IDProducto
                Conjunto.IDEstadoCalidad = DetalleTareaSurtido.IDEstadoCalidad
                Conjunto.CondicionesBusqueda.Lote = DetalleTareaSurtido.Lote
                Conjunto.CondicionesBusqueda.IDTipoLote = DetalleTareaSurtido.IDTipoLote
                Conjunto.IDTipoContenedor = DetalleTareaSurtido.IDTipoContenedor
                Conjunto.UnidadXCaja = DetalleTareaSurtido.UnidadXCaja
                Conjunto.CajaXConjunto = DetalleTareaSurtido.CajaXConjunto
                Conjunto.Conexion = ConexionDB

                'b.1
                CriterioSurtido.Conexion = ConexionDB
                CriterioSurtido.IDCompania = DetalleTareaSurtido.IDCompania
                CriterioSurtido.IDProducto = DetalleTareaSurtido.IDProducto
                CriterioSurtido.SeleccionaProceso()

                ' If the criteria cannot be read, the expiry conditions keep their Conjunto
                ' defaults, and the picking routines still run with that criteria object.
                If Not (CriterioSurtido.Err) Then
                    Conjunto.CondicionesBusqueda.IndicaCaducidad = CriterioSurtido.AplicaCaducidad
                    Conjunto.CondicionesBusqueda.DiasCaducidad = CriterioSurtido.DiasCaducidad
                    ' The expiry limit is the current time plus DiasCaducidad days. Because Now is
                    ' used, the time of day is included: 30 days read at noon gives noon 30 days
                    ' later.
                    Dim TS As New TimeSpan(CriterioSurtido.DiasCaducidad, 0, 0, 0)
                    Conjunto.CondicionesBusqueda.FechaCaducidad = Now.Add(TS)
                    ' Phase 2 is what _EliminaCriteriosNoObligatorios writes after relaxing
                    ' optional criteria. In that phase the expiry filter is also dropped, but only
                    ' when stock is not pre-assigned and expiry is not mandatory.
                    If (DetalleTareaSurtido.AsignaExistencias = "NO") AndAlso (DetalleTareaSurtido.Fase = 2) AndAlso (CriterioSurtido.CaducidadObligatoria = "NO") Then
                        Conjunto.CondicionesBusqueda.IndicaCaducidad = "NO"
                    End If
                End If

                'C)
                Select Case DetalleTareaSurtido.IDTipoMovimiento
                    'D)
                    Case 1 'Por Conjunto
                        _SurteTareaConjunto(DetalleTareaSurtido, Conjunto, CriterioSurtido)
                    Case 2 'Por Cajas
                        _SurteTareaCajas(DetalleTareaSurtido, Conjunto, CriterioSurtido)
                    Case 3 'Por piezas
                        _SurteTareaPiezas(DetalleTareaSurtido, Conjunto, CriterioSurtido)
                End Select

                'Valida la cantidad que falta por surtir, si es menor a 1 caja cancela la tarea
                _VerificaSurtidoTarea(CriterioSurtido, ConexionDB)

            Else
                _Err = DetalleTareaSurtido.Err
                _ErrorStr = DetalleTareaSurtido.ErrorStr
            End If

        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        Finally
            DetalleTareaSurtido = Nothing
            Conjunto = Nothing
            CriterioSurtido = Nothing


        End Try

    End Sub

    ''' <summary>
    ''' Marks the task and its detail Pendiente with the given message in one new transaction from
    ''' TipoTransaccionDB. The task is written first and then the detail, and Procesa runs only when
    ''' both succeed. The first failure copies its error and rolls back. The detail object's state
    ''' field stays changed in memory even after a rollback.
    ''' </summary>
    Private Sub _ActualizaPendienteTarea(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _Mensaje As String)
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim TransaccionDB As Object = TipoTransaccionDB("strConnSQL")

        ' Both objects take the same transaction command, so their two updates are finished or
        ' discarded together.
        _Tarea.Comando = TransaccionDB.cmd
        _Tarea.IDEstadoTarea = Tarea_Class.EstadoTarea.Pendiente
        _Tarea.Mensaje = _Mensaje
        _Tarea.Modifica()
        If _Tarea.Err = False Then
            _DetalleTareaSurtido.Comando = TransaccionDB.cmd
            _DetalleTareaSurtido.IDEstadoTarea = Tarea_Class.EstadoTarea.Pendiente
            _DetalleTareaSurtido.Modifica()
            If _DetalleTareaSurtido.Err = False Then
                Procesa(TransaccionDB)
            Else
                _Err = True
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
                Rollback(TransaccionDB)
            End If
        Else
            _Err = True
            _ErrorStr = _Tarea.ErrorStr
            Rollback(TransaccionDB)
        End If
    End Sub

    ''' <summary>
    ''' Returns the task and its detail to Capturada in one transaction, clearing the task message
    ''' and setting IDEstadoArmado to 2. The write order and the rollback rule are the same as in
    ''' _ActualizaPendienteTarea.
    ''' </summary>
    Private Sub _ConvierteMovAResto(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class)
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim TransaccionDB As Object = TipoTransaccionDB("strConnSQL")

        _Tarea.Comando = TransaccionDB.cmd
        _Tarea.IDEstadoTarea = Tarea_Class.EstadoTarea.Capturada
        _Tarea.Mensaje = Nothing
        _Tarea.IDEstadoArmado = 2 '(2 No requerido)
        _Tarea.Modifica()
        If _Tarea.Err = False Then
            _DetalleTareaSurtido.Comando = TransaccionDB.cmd
            _DetalleTareaSurtido.IDEstadoTarea = Tarea_Class.EstadoTarea.Capturada
            _DetalleTareaSurtido.Modifica()
            If _DetalleTareaSurtido.Err = False Then
                Procesa(TransaccionDB)
            Else
                _Err = True
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
                Rollback(TransaccionDB)
            End If
        Else
            _Err = True
            _ErrorStr = _Tarea.ErrorStr
            Rollback(TransaccionDB)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the cancelled state from the shipment detail. A state above Aplicado gives
    ''' CanceladaEnConfirmacion, and exactly Aplicado gives CanceladaEnAplicacion. A state below
    ''' Aplicado leaves the variable at its Integer default of 0, which is then written. The task,
    ''' with a fixed message, and its detail are updated in one transaction; if the shipment detail
    ''' cannot be read, nothing is written.
    ''' </summary>
    Private Sub _PreparaCancelacionTarea(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class)
        Dim IDEstadoTareaCancelacion As Integer
        Dim DetalleEmbarque As New DetalleEmbarque_Class
        Dim TransaccionDB As Object

        DetalleEmbarque.IDEmbarque = _DetalleTareaSurtido.IDEmbarque
        DetalleEmbarque.IDDetalleEmbarque = _DetalleTareaSurtido.IDDetalleEmbarque
        DetalleEmbarque.SeleccionaProceso()
        If DetalleEmbarque.Err = False Then
            If DetalleEmbarque.IDEstadoEmbarque > Embarque_Class.EstadoEmbarque.Aplicado Then
                IDEstadoTareaCancelacion = Tarea_Class.EstadoTarea.CanceladaEnConfirmacion
            ElseIf DetalleEmbarque.IDEstadoEmbarque = Embarque_Class.EstadoEmbarque.Aplicado Then
                IDEstadoTareaCancelacion = Tarea_Class.EstadoTarea.CanceladaEnAplicacion
            End If
            TransaccionDB = TipoTransaccionDB("strConnSQL")

            _Tarea.Comando = TransaccionDB.cmd
            _Tarea.IDEstadoTarea = IDEstadoTareaCancelacion
            _Tarea.Mensaje = "La tarea va a ser cancelada porque no hay  existencia para producto"
            _Tarea.Modifica()
            If _Tarea.Err = False Then
                _DetalleTareaSurtido.Comando = TransaccionDB.cmd
                _DetalleTareaSurtido.IDEstadoTarea = IDEstadoTareaCancelacion
                _DetalleTareaSurtido.Modifica()
                If _DetalleTareaSurtido.Err = False Then
                    ' The inherited Err flag is checked before Procesa. An error already flagged
                    ' on this object therefore rolls back the cancellation even when both updates
                    ' succeeded.
                    If Err = False Then
                        Procesa(TransaccionDB)
                    Else
                        Rollback(TransaccionDB)
                    End If
                Else
                    _Err = True
                    _ErrorStr = _DetalleTareaSurtido.ErrorStr
                    Rollback(TransaccionDB)
                End If
            Else
                _Err = True
                _ErrorStr = _Tarea.ErrorStr
                Rollback(TransaccionDB)
            End If

        Else
            _Err = DetalleEmbarque.Err
            _ErrorStr = DetalleEmbarque.ErrorStr
        End If
        DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Each criterion whose flag is NO is cleared: container type goes to 0, lot and lot type to
    ''' Nothing, and packing to 0. The detail then moves to Fase 2 and state 1, and the task returns
    ''' to Capturada. The detail is saved before the task, in one transaction. The relaxed values
    ''' stay on the passed object even after a rollback, and phase 2 is what lets
    ''' _ProcesaTareaSurtido drop the expiry filter as well.
    ''' </summary>
    Private Sub _EliminaCriteriosNoObligatorios(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _CriterioSurtido As CriterioSurtido_Class)
        Dim TransaccionDB As Object

        If _CriterioSurtido.TipoContenedorObligatorio = "NO" Then
            _DetalleTareaSurtido.IDTipoContenedor = 0
        End If
        If _CriterioSurtido.LoteObligatorio = "NO" Then
            _DetalleTareaSurtido.Lote = Nothing
            _DetalleTareaSurtido.IDTipoLote = Nothing
        End If
        If _CriterioSurtido.ArmadoObligatorio = "NO" Then
            _DetalleTareaSurtido.UnidadXCaja = 0
            _DetalleTareaSurtido.CajaXConjunto = 0
        End If
        _DetalleTareaSurtido.Fase = 2
        _DetalleTareaSurtido.IDEstadoTarea = 1

        'Actualiza el detalle de la tarea de surtido
        TransaccionDB = TipoTransaccionDB("strConnSQL")

        _DetalleTareaSurtido.Comando = TransaccionDB.cmd
        _DetalleTareaSurtido.Modifica()
        If _DetalleTareaSurtido.Err = False Then
            _Tarea.Comando = TransaccionDB.cmd
            _Tarea.IDEstadoTarea = Tarea_Class.EstadoTarea.Capturada
            _Tarea.Modifica()
            If _Tarea.Err = False Then
                Procesa(TransaccionDB)
            Else
                _Err = True
                _ErrorStr = _Tarea.ErrorStr
                Rollback(TransaccionDB)
            End If
        Else
            _Err = True
            _ErrorStr = _DetalleTareaSurtido.ErrorStr
            Rollback(TransaccionDB)
        End If
    End Sub

    ''' <summary>
    ''' Reserves stock at one picking-aisle location, up to _CantidadRequerida, in two passes inside
    ''' the caller's transaction. The first pass tops up sets that already have a ConjuntoTarea row,
    ''' least free quantity first, by raising their CantidadTransito. If the total is still short,
    ''' the second pass adds new ConjuntoTarea rows in process state for unreserved sets. Because
    ''' _CantidadApartada is passed ByVal, the running total is not returned, and the reservations
    ''' exist only as ConjuntoTarea rows.
    ''' </summary>
    Private Sub _ApartaConjuntosPasilloSurtido(ByRef _Conjunto As Conjunto_Class, ByRef _ConjuntoTarea As ConjuntoTarea_Class, ByVal _IDUbicacion As Long, ByVal _CantidadApartada As Double, ByVal _CantidadRequerida As Double, ByRef _TransaccionDB As Object)
        Dim Dt As DataTable
        Dim Dr As DataRow
        Dim i As Integer
        Dim nCantidadApartar As Double = 0

        'Aparta los conjuntos disponibles en tránsito
        _Conjunto.Comando = _TransaccionDB.cmd
        _Conjunto.IDUbicacion = _IDUbicacion
        _Conjunto.CondicionesBusqueda.DisponibleSurtido = Nothing
        _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
        _Conjunto.CondicionesBusqueda.LstOrderBy = "C.Cantidad - CT.CantidadTransito ASC"
        ' Only a return value of 1 from SeleccionaSurtir lets the pass read Dt; any other value
        ' skips this pass.
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoApartado, Dt, Dr) = 1 Then
            i = 0
            Do While i < Dt.Rows.Count And _CantidadApartada < _CantidadRequerida
                Dr = Dt.Rows(i)
                nCantidadApartar = 0
                ' Each set contributes the smaller of two amounts: its free quantity (Cantidad
                ' minus CantidadTransito) and what is still missing.
                If (Dr("Cantidad") - Dr("CantidadTransito")) <= (_CantidadRequerida - _CantidadApartada) Then
                    nCantidadApartar = CDbl(Dr("Cantidad") - Dr("CantidadTransito"))
                Else
                    nCantidadApartar = CDbl(_CantidadRequerida - _CantidadApartada)
                End If
                _ConjuntoTarea.Reinicia()
                _ConjuntoTarea.IDConjunto = Dr("IDConjunto")
                _ConjuntoTarea.SeleccionaProceso()
                If _ConjuntoTarea.Err = False Then
                    ' The new transit amount is the row's CantidadTransito from the query plus
                    ' this share, not a value from the reloaded ConjuntoTarea. The running total
                    ' grows only when the update reports no error and at least one row touched, so
                    ' a set that fails is simply passed over.
                    _ConjuntoTarea.CantidadTransito = CDbl(Dr("CantidadTransito") + nCantidadApartar)
                    _ConjuntoTarea.Modifica()
                    If _ConjuntoTarea.Err = False And _ConjuntoTarea.nRegistros > 0 Then
                        _CantidadApartada += nCantidadApartar
                    End If
                End If
                i += 1
            Loop
        End If
        ' Example: 10 required and nothing reserved. The first pass finds free amounts of 3 and 5
        ' and reserves 8. The second pass finds a set of 6 and takes min(6, 2) = 2, which reaches
        ' 10 and ends the loop.
        If _CantidadApartada < _CantidadRequerida Then
            ' Expiry order applies only when the expiry filter is on, putting the earliest expiry
            ' first; otherwise internal lot order alone decides.
            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If
            _Conjunto.CondicionesBusqueda.DisponibleSurtido = "SI"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoSinApartar, Dt, Dr) = 1 Then
                i = 0
                Do While i < Dt.Rows.Count And _CantidadApartada < _CantidadRequerida
                    Dr = Dt.Rows(i)
                    nCantidadApartar = 0
                    If Dr("Cantidad") <= (_CantidadRequerida - _CantidadApartada) Then
                        nCantidadApartar = CDbl(Dr("Cantidad"))
                    Else
                        nCantidadApartar = CDbl(_CantidadRequerida - _CantidadApartada)
                    End If
                    ' ConjuntoTarea is a single shared object, reset with Reinicia and refilled
                    ' with the set, task type, warehouse, current location, process state and
                    ' transit amount before each Agrega.
                    _ConjuntoTarea.Reinicia()
                    _ConjuntoTarea.IDConjunto = Dr("IDConjunto")
                    _ConjuntoTarea.IDTipoTarea = Tarea_Class.TipoTarea.Surtido
                    _ConjuntoTarea.IDBodega = _Conjunto.IDBodega
                    _ConjuntoTarea.IDUbicacionActual = Dr("IDUbicacion")
                    _ConjuntoTarea.IDEstadoTarea = Tarea_Class.EstadoTarea.Proceso
                    _ConjuntoTarea.CantidadTransito = nCantidadApartar
                    _ConjuntoTarea.Agrega()
                    If _ConjuntoTarea.Err = False And _ConjuntoTarea.nRegistros > 0 Then
                        _CantidadApartada += nCantidadApartar
                    End If
                    i += 1
                Loop
            End If
        End If

    End Sub

#End Region


End Class
