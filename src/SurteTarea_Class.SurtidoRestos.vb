' Chooses where to take the leftover quantity for one picking-task detail, and then either
' reserves that stock or explains why it cannot be picked. Each of the two entry routines runs an
' ordered chain of stock searches through _Conjunto.SeleccionaSurtir, and the first search that
' returns 1 decides the outcome. One chain starts in general storage and the other starts in the
' picking aisle. A usable match goes to _ActualizaSurtirTareaRestos, which updates the task and
' the detail and calls _ApartaConjuntosParaSurtirRestos, all inside one transaction. A match that
' cannot be used leaves the task pending with a message, and no match at all falls back to
' conversion, cancellation or relaxed criteria. Search conditions live on the shared
' _Conjunto.CondicionesBusqueda and carry over from one step to the next, so the order of the
' steps matters.
Imports System.Math
Imports System.Data.SqlClient

Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class

#Region "Métodos Privados"
    ''' <summary>
    ''' Reserves as much of one found row as the detail still needs, capped by what the row has
    ''' free. In "Apartada" mode the row's set already has a task record, so its transit quantity is
    ''' raised. In any other mode a new task record is added holding the reserved amount.
    ''' Task-record errors are copied into this object's _Err and _ErrorStr so the caller can roll
    ''' back.
    ''' </summary>
    Private Sub _ApartaConjuntosParaSurtirRestos(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Conjunto As Conjunto_Class, ByRef _TablaDatos As DataTable, ByRef _Registro As DataRow, ByRef _TransaccionDB As Object, ByVal _TipoConsulta As String)
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        Dim _ConjuntoExistencia As New Conjunto_Class
        Dim _CantidadApartada As Double = 0
        Dim _CantidadAAlmacenar As Double = 0
        Dim _TotalApartado As Double = 0
        Dim _CantidadPendiente As Double

        ' Binds the task record to the caller's transaction command, so its reads and writes join
        ' that transaction.
        _ConjuntoTarea.Comando = _TransaccionDB.cmd

        ' Outstanding quantity is required minus already picked. For example, 10 required and 4
        ' picked leaves 6.
        _CantidadPendiente = _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida

        ' Only already-reserved rows carry a transit quantity to hold back. For an unreserved row
        ' the whole Cantidad counts as free.
        If _TipoConsulta = "Apartada" Then
            _CantidadApartada = _Registro("CantidadTransito")
        End If

        ' Takes the smaller of the free quantity and the outstanding quantity. A row of 8 with 3
        ' in transit has 5 free, which is at most 6, so 5 is reserved. A row of 12 with 3 in
        ' transit has 9 free, so only 6 is reserved.
        If _Registro("Cantidad") - _CantidadApartada <= _CantidadPendiente Then
            _CantidadAAlmacenar = (_Registro("Cantidad") - _CantidadApartada)
        Else
            _CantidadAAlmacenar = _CantidadPendiente
        End If


        ' A free quantity of zero or less reserves nothing and leaves the error state untouched.
        If _CantidadAAlmacenar > 0 Then
            If _TipoConsulta = "Apartada" Then
                _ConjuntoTarea.IDConjunto = _Registro("IDConjunto")
                _ConjuntoTarea.SeleccionaProceso()

                If Not _ConjuntoTarea.Err Then
                    _ConjuntoTarea.Comando = _TransaccionDB.cmd
                    ' Adds the new amount to the row's existing transit instead of replacing it.
                    ' In the example, 3 + 5 gives 8.
                    _ConjuntoTarea.CantidadTransito = _Registro("CantidadTransito") + _CantidadAAlmacenar
                    _ConjuntoTarea.Modifica()
                End If

            Else
                _ConjuntoTarea.Comando = _TransaccionDB.cmd
                _ConjuntoTarea.IDConjunto = _Registro("IDConjunto")
                ' The new task record has type 5 and state 4, sits at the row's location, and
                ' holds the reserved amount as its transit.
                _ConjuntoTarea.IDTipoTarea = 5
                _ConjuntoTarea.IDBodega = _DetalleTareaSurtido.IDBodega
                _ConjuntoTarea.IDUbicacionActual = _Registro("IDUbicacion")
                _ConjuntoTarea.IDEstadoTarea = 4
                _ConjuntoTarea.CantidadTransito = _CantidadAAlmacenar
                _ConjuntoTarea.Agrega()


            End If

            ' _TotalApartado starts at 0, so here it equals this reservation. It is passed on as
            ' the running total for any further reservation.
            _TotalApartado = _TotalApartado + _CantidadAAlmacenar

            If Not _ConjuntoTarea.Err Then
                ' When the row is at a location with use 2 and does not cover the outstanding
                ' quantity, the aisle routine reserves more at the same location. In the example 5
                ' of 6 is covered, so it is called. VB's And evaluates both operands.
                If _CantidadPendiente > _TotalApartado And _Registro("IDUsoUbicacion") = 2 Then
                    _ApartaConjuntosPasilloSurtido(_Conjunto, _ConjuntoTarea, _Registro("IDUbicacion"), _TotalApartado, _CantidadPendiente, _TransaccionDB)
                End If
            Else
                _Err = _ConjuntoTarea.Err
                _ErrorStr = _ConjuntoTarea.ErrorStr
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a found row to the task inside a single transaction from TipoTransaccionDB. The
    ''' steps are: task to state 4, detail to state 4 with its origin location, then the
    ''' reservation. Each step runs only if the previous one succeeded. Any failure calls Rollback
    ''' so the earlier updates in the same transaction are not kept, and full success calls Procesa.
    ''' </summary>
    Private Sub _ActualizaSurtirTareaRestos(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Conjunto As Conjunto_Class, ByRef _TablaDatos As DataTable, ByRef _Registro As DataRow, ByVal _TipoConsulta As String)
        Dim _TransaccionDB

        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        _Tarea.Comando = _TransaccionDB.cmd
        _Tarea.IDEstadoTarea = 4
        ' Clears the task's Mensaje as it moves to state 4 with a source location assigned.
        _Tarea.Mensaje = Nothing
        _Tarea.Modifica()

        If Not _Tarea.Err Then
            _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
            _DetalleTareaSurtido.IDEstadoTarea = 4
            _DetalleTareaSurtido.IDUbicacionOrigen = _Registro("IDUbicacion")
            ' Location use 2 is what the searches treat as the picking aisle. Only those rows have
            ' their Prioridad copied to the detail.
            If _Registro("IDUsoUbicacion") = 2 Then
                _DetalleTareaSurtido.PrioridadPasilloSurtido = _Registro("Prioridad")
            End If

            _DetalleTareaSurtido.Modifica()

            If Not _DetalleTareaSurtido.Err Then
                _ApartaConjuntosParaSurtirRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, _TransaccionDB, _TipoConsulta)

                ' Checks Me.Err because the reservation step reports task-record failures through
                ' this object's own error fields.
                If Not Me.Err Then
                    Procesa(_TransaccionDB)
                Else
                    Rollback(_TransaccionDB)
                End If
            Else
                _Err = True
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
                Rollback(_TransaccionDB)
            End If
        Else
            _Err = True
            _ErrorStr = _Tarea.ErrorStr
            Rollback(_TransaccionDB)
        End If
    End Sub

    ''' <summary>
    ''' Searches general storage first and only later looks at the aisle. The first three searches
    ''' can reserve stock. The later ones only describe where unusable stock lies, and the final
    ''' block handles the case where nothing exists at all.
    ''' </summary>
    Private Sub _SurteRestosSinPresurtidoDeAlmacen(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Conjunto As Conjunto_Class, ByRef _CriterioSurtido As CriterioSurtido_Class)
        Dim _Encontrado As Boolean = False
        Dim _TablaDatos As DataTable
        Dim _Registro As DataRow

        ' Excludes location uses 2 and 3, and this filter stays in force until a later step
        ' switches it to = 2. Sorting by free quantity ascending uses the smallest partially
        ' reserved remainder first, so free 2 comes before free 7.
        _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " NOT IN (2,3)"
        _Conjunto.CondicionesBusqueda.ApartadaCompleta = "NO"
        _Conjunto.CondicionesBusqueda.LstOrderBy = "C.Cantidad - CT.CantidadTransito ASC"
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralRestosApartadas, _TablaDatos, _Registro) = 1 Then
            _Encontrado = True
            _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "Apartada")
        End If


        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing
            ' With IndicaCaducidad set to SI, the earliest expiry is taken first and internal lot
            ' breaks ties. Otherwise internal lot alone decides.
            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If

            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralApartadas, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "Apartada")
            End If
        End If


        ' Looks for unblocked stock without considering reservations. A match gets a fresh task
        ' record, hence "NoApartada".
        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "NO"
            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "NoApartada")
            End If
        End If

        ' From here on a match is never reserved. It only leaves the task pending with a message
        ' saying where stock exists, beginning with blocked general-storage locations.
        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                Dim _Mensaje As String = "Existe producto en almacen general en ubicaciones bloqueadas"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If


        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
            ' Switches the location filter to use 2. The next search also inherits this filter,
            ' changing only EnBloqueo to SI.
            _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " = 2"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                Dim _Mensaje As String = "Existe producto en pasillo de surtido que no corresponde al producto"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If

        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
            _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " = 2"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                Dim _Mensaje As String = "Existe producto en pasillo de surtido que no corresponde al producto en ubicaciones bloqueadas"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If


        ' The last three probes look for stock being dragged, stock in movement, and sets in
        ' storage for reprocessing. Each probe still only leaves the task pending.
        If Not _Encontrado Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnArrastre, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                Dim _Mensaje As String = "Existe producto pendiente de arrastre"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If

        If Not _Encontrado Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnMovimiento, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                Dim _Mensaje As String = "Existe producto en movimiento"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If

        If Not _Encontrado Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ConjuntosEnAlmacen, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                Dim _Mensaje As String = "Para reprocesar"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If

        ' When no stock exists anywhere, the fallbacks are tried in this order. If the movement
        ' type is 2 and the criteria allow piece movements, the detail changes to type 3 and is
        ' converted. If AsignaExistencias is SI or the detail is in Fase 2, cancellation is
        ' prepared. Otherwise the non-mandatory criteria are removed.
        If Not _Encontrado Then
            If _DetalleTareaSurtido.IDTipoMovimiento = 2 And _CriterioSurtido.GeneraMovPiezas = "SI" Then
                _DetalleTareaSurtido.IDTipoMovimiento = 3
                _ConvierteMovAResto(_DetalleTareaSurtido)
            ElseIf _DetalleTareaSurtido.AsignaExistencias = "SI" Then
                _PreparaCancelacionTarea(_DetalleTareaSurtido)
            ElseIf _DetalleTareaSurtido.Fase = 2 Then
                _PreparaCancelacionTarea(_DetalleTareaSurtido)
            Else
                _EliminaCriteriosNoObligatorios(_DetalleTareaSurtido, _CriterioSurtido)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the warehouse-and-company setting that allows boxes and pieces to be taken from
    ''' general storage. On error it copies the error and returns Nothing, which never equals "SI"
    ''' in the caller's tests.
    ''' </summary>
    Private Function _SurtePzCjDeAlmacenGeneral(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class) As String
        Dim _ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        _ConfiguracionBodegaCompania.IDBodega = _DetalleTareaSurtido.IDBodega
        _ConfiguracionBodegaCompania.IDCompania = _DetalleTareaSurtido.IDCompania
        _ConfiguracionBodegaCompania.SeleccionaProceso()

        If Not _ConfiguracionBodegaCompania.Err Then
            Return _ConfiguracionBodegaCompania.SurteCjPzaDeAlmacenGral
        Else
            _Err = _ConfiguracionBodegaCompania.Err
            _ErrorStr = _ConfiguracionBodegaCompania.ErrorStr
        End If
    End Function

    ''' <summary>
    ''' Searches the picking aisle first, then general storage. General-storage matches are reserved
    ''' only when _SurteCantidadRestanteAlmGnral is SI. Otherwise they leave the task pending with a
    ''' request to replenish the aisle. The not-found fallbacks match the general-storage routine.
    ''' </summary>
    Private Sub _SurteRestosSinPresurtidoDePasillo(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Conjunto As Conjunto_Class, ByRef _CriterioSurtido As CriterioSurtido_Class)
        Dim _Encontrado As Boolean
        Dim _TablaDatos As DataTable
        Dim _Registro As DataRow
        Dim _Mensaje As String
        Dim _SurteCantidadRestanteAlmGnral As String
        Dim _DesgloseTareaSurtido As New DesgloseDetalleTareaSurtido_Class

        _Encontrado = False

        ' First tries aisle sets that are only partly reserved, using the smallest free quantity
        ' first.
        _Conjunto.CondicionesBusqueda.ApartadaCompleta = "NO"
        _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing
        _Conjunto.CondicionesBusqueda.LstOrderBy = "C.Cantidad - CT.CantidadTransito ASC"


        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoApartado, _TablaDatos, _Registro) = 1 Then
            _Encontrado = True
            _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "Apartada")
        End If

        If Not _Encontrado Then
            ' Next tries fully reserved aisle sets, ordered by expiry and then lot, or by lot
            ' alone.
            _Conjunto.CondicionesBusqueda.ApartadaCompleta = "SI"
            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If
            _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoApartado, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "Apartada")
            End If
        End If


        If Not _Encontrado Then
            ' Looks for unblocked aisle stock without considering reservations. A match creates a
            ' new task record.
            _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "NO"
            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoSinApartar, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "NoApartada")

            End If
        End If

        If Not _Encontrado Then
            ' Clears DisponibleSurtido before this search. Blocked aisle stock only leaves the
            ' task pending.
            _Conjunto.CondicionesBusqueda.DisponibleSurtido = Nothing
            _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoSinApartar, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _Mensaje = "Hay existencia del producto en pasillo de surtido en ubicaciones bloqueadas"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If

        ' Evaluated even when an aisle match was already found. The configuration value is forced
        ' to SI when the detail's quality state is "S" or when the task has an output
        ' distribution.
        _SurteCantidadRestanteAlmGnral = _SurtePzCjDeAlmacenGeneral(_DetalleTareaSurtido)
        If _DetalleTareaSurtido.IDEstadoCalidad = "S" Then
            _SurteCantidadRestanteAlmGnral = "SI"
        Else
            _DesgloseTareaSurtido.IDTarea = _DetalleTareaSurtido.IDTarea
            If _DesgloseTareaSurtido.TieneDistibucionSalida() Then
                _SurteCantidadRestanteAlmGnral = "SI"
            End If
        End If

        If Not _Encontrado Then
            ' Resets ApartadaCompleta to NO, because the aisle steps left it at SI. The location
            ' filter, sort order and blocking condition are also restored for the general-storage
            ' search.
            _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " NOT IN (2,3)"
            _Conjunto.CondicionesBusqueda.ApartadaCompleta = "NO"
            _Conjunto.CondicionesBusqueda.LstOrderBy = "C.Cantidad - CT.CantidadTransito ASC"
            _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralRestosApartadas, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                If _SurteCantidadRestanteAlmGnral = "SI" Then
                    _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "Apartada")
                Else
                    _Mensaje = "Se requiere resurtir pasillo de surtido, existe producto en almacen general"
                    _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
                End If
            End If
        End If

        ' Reserved general-storage sets are sorted by expiry and lot here. ApartadaCompleta stays
        ' NO from the step before.
        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing
            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If

            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralApartadas, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                If _SurteCantidadRestanteAlmGnral = "SI" Then
                    _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "Apartada")
                Else
                    _Mensaje = "Se requiere resurtir pasillo de surtido, existe producto en almacen general"
                    _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
                End If
            End If
        End If


        ' Unblocked general-storage stock without reservations is reserved as "NoApartada" only
        ' when taking from general storage is allowed.
        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "NO"
            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                If _SurteCantidadRestanteAlmGnral = "SI" Then
                    _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _TablaDatos, _Registro, "NoApartada")
                Else
                    _Mensaje = "Se requiere resurtir pasillo de surtido, existe producto en almacen general"
                    _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
                End If
            End If
        End If


        ' Blocked general-storage stock never gets reserved, whatever the setting.
        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _Mensaje = "Se requiere resurtir pasillo de surtido, existe producto en almacen general en ubicaciones bloqueadas"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If


        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
            ' The use-2 filter set here also applies to the blocked search that follows.
            _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " = 2 "

            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _Mensaje = "El producto esta en una ubicación de pasillo de surtido que no le corresponde"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If


        If Not _Encontrado Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _Mensaje = "El producto esta en una ubicación de pasillo de surtido que no le corresponde en ubicaciones bloqueadas"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If

        End If

        ' These last probes mirror the general-storage routine, but their messages ask for aisle
        ' replenishment.
        If Not _Encontrado Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnArrastre, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _Mensaje = "Se requiere resurtir pasillo de surtido, existe producto pendiente de arrastre"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If

        If Not _Encontrado Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnMovimiento, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _Mensaje = "Se requiere resurtir pasillo de surtido, existe producto en movimiento"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If

        If Not _Encontrado Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ConjuntosEnAlmacen, _TablaDatos, _Registro) = 1 Then
                _Encontrado = True
                _Mensaje = "Para reprocesar"
                _ActualizaPendienteTarea(_DetalleTareaSurtido, _Mensaje)
            End If
        End If

        If Not _Encontrado Then
            If _DetalleTareaSurtido.IDTipoMovimiento = 2 And _CriterioSurtido.GeneraMovPiezas = "SI" Then
                _DetalleTareaSurtido.IDTipoMovimiento = 3
                _ConvierteMovAResto(_DetalleTareaSurtido)
            ElseIf _DetalleTareaSurtido.AsignaExistencias = "SI" Then
                _PreparaCancelacionTarea(_DetalleTareaSurtido)
            ElseIf _DetalleTareaSurtido.Fase = 2 Then
                _PreparaCancelacionTarea(_DetalleTareaSurtido)
            Else
                _EliminaCriteriosNoObligatorios(_DetalleTareaSurtido, _CriterioSurtido)
            End If
        End If

        ' Releases the breakdown object created for the distribution check.
        _DesgloseTareaSurtido = Nothing
    End Sub

#End Region
End Class
