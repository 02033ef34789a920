Imports System.Data.SqlClient
Imports System
Imports LORSANIX.General_Module

Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class
#Region "Declaraciones"
#End Region
#Region "Metodos"
#Region "SurteTarea"
    ''' <summary>
    ''' Search cascade for a remainder pick. Each block runs only while _Reabasteci is False, so the
    ''' first search that returns 1 wins and stops the rest. A hit on reserved or free stock picks
    ''' from it. A hit on blocked, dragged, moving or unconfirmed stock only marks the task pending,
    ''' but still stops the cascade. _Conjunto.CondicionesBusqueda is changed in place and never
    ''' reset, so each block also inherits every condition the blocks before it left set. Reordering
    ''' the blocks changes what later searches match.
    ''' </summary>
    Private Sub _SurteRestosSinPresurtidoDePasilloBACK(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, _
                                               ByRef _Conjunto As Conjunto_Class, ByRef _CriterioSurtido As CriterioSurtido_Class)
        'Variable de control que indica cuando se inserto una transferencia de reabasto
        Dim _Reabasteci As Boolean = False

        'Producto Apartado Prioritario
        'Condiciones de busqueda 
        'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
        'El producto esta en una ubicación que se apartó para la tarea de surtido
        'El producto tiene existencia en la localidad Tipo 2 (pasillo de surtido, tarimas, Almacen General?) 
        _Conjunto.CondicionesBusqueda.ApartadaCompleta = "NO"
        _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing
        ' Smallest net stock first, so the task empties the smallest remainder. Example: locations
        ' with Cantidad 10, CantidadTransito 4 (net 6) and Cantidad 20, CantidadTransito 0 (net
        ' 20); the net 6 location comes first.
        _Conjunto.CondicionesBusqueda.LstOrderBy = "C.Cantidad - CT.CantidadTransito ASC"
        Dim _dtsConjuntos As DataTable
        Dim _drwConjunto As DataRow
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoApartado, _dtsConjuntos, _drwConjunto) = 1 Then
            _Reabasteci = True

            Call _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _dtsConjuntos, _drwConjunto, "Apartada")
        End If

        'Producto Apartado 
        'Condiciones de busqueda 
        'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
        'El producto esta en una ubicación que se apartó para la tarea de surtido
        'El producto tiene existencia en la localidad Tipo 2 (pasillo de surtido, tarimas, Almacen General?)
        If _Reabasteci = False Then
            ' Reserved locations holding the full quantity. With IndicaCaducidad "SI", the
            ' earliest expiry is taken first, then the lowest internal lot.
            _Conjunto.CondicionesBusqueda.ApartadaCompleta = "SI"
            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If
            _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoApartado, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Call _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _dtsConjuntos, _drwConjunto, "Apartada")
            End If
        End If

        'Producto sin apartar Prioritario
        'Condiciones de busqueda 
        'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
        'El producto NO esta en una ubicación que se apartó para la tarea de surtido
        'El producto tiene existencia en la localidad Tipo 2 (pasillo de surtido, tarimas, Almacen General?) 
        'EN BLOQUEO = NO
        If _Reabasteci = False Then
            ' From here on reserved locations are excluded and blocked ones are skipped. Those
            ' flags persist into later blocks until they are set again.
            _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "NO"

            If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
            Else
                _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
            End If
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoSinApartar, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Call _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _dtsConjuntos, _drwConjunto, "NoApartada")
            End If
        End If

        'Producto sin apartar que esta bloqueado o no disponible para surtido
        'Condiciones de busqueda 
        'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
        'El producto tiene existencia en la localidad Tipo 2 (pasillo de surtido, tarimas, Almacen General?) 
        If _Reabasteci = False Then
            ' DisponibleSurtido is cleared and EnBloqueo is "SI", so this search reaches stock
            ' that cannot be picked. A hit only leaves the task pending with the comment.
            _Conjunto.CondicionesBusqueda.DisponibleSurtido = Nothing
            _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
            _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"

            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoSinApartar, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Dim _Comentario As String = "Hay existencia del producto en pasillo de surtido en ubicaciones bloqueadas"
                Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
            End If
        End If

        ' The general storage searches run only when this returns "SI". Otherwise a miss in the
        ' picking aisle goes straight to the fallback below.
        If _SurtePzCjDeAlmacenGeneral(_DetalleTareaSurtido) = "SI" Then
            'Producto Apartado Prioritario
            'Condiciones de busqueda 
            'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
            'El producto esta en una ubicación que se apartó para la tarea de surtido
            'El producto tiene existencia en la localidad Tipo Almacen General? 
            If _Reabasteci = False Then
                ' Excludes location uses 2 and 3, so picking aisles and fixed replenishment
                ' locations are left out. The string carries its own operator. This value stays in
                ' force until the block that sets " = 2 ".
                _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " NOT IN (2,3)"
                ' Same smallest-net-stock-first order as the aisle search, now over general
                ' storage.
                _Conjunto.CondicionesBusqueda.LstOrderBy = "C.Cantidad - CT.CantidadTransito ASC"
                _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing

                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralRestosApartadas, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Call _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _dtsConjuntos, _drwConjunto, "Apartada")
                End If
            End If

            'Producto Apartado 
            'Condiciones de busqueda 
            'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
            'El producto esta en una ubicación que se apartó para la tarea de surtido
            'El producto tiene existencia en la localidad Tipo Almacen General?
            If _Reabasteci = False Then
                _Conjunto.CondicionesBusqueda.EnBloqueo = Nothing
                If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
                Else
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
                End If

                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralApartadas, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Call _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _dtsConjuntos, _drwConjunto, "Apartada")
                End If
            End If

            'Producto sin Apartar  
            'Condiciones de busqueda 
            'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
            'El producto NO esta en una ubicación que se apartó para la tarea de surtido
            'El producto esta en localidad tipo 1 (Almacen General?)
            'No de ubic bloqueada
            If _Reabasteci = False Then
                ' Unreserved, unblocked general storage stock. Finding it picks it and, through
                ' "NoApartada", moves the set to the task.
                _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
                _Conjunto.CondicionesBusqueda.ConsideraApartadas = "NO"
                If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
                Else
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
                End If

                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Call _ActualizaSurtirTareaRestos(_DetalleTareaSurtido, _Conjunto, _dtsConjuntos, _drwConjunto, "NoApartada")
                End If
            End If

            'Producto sin Apartar Bloqueado 
            'Condiciones de busqueda 
            'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
            'El producto esta en localidad tipo 0- 1 (Almacen General)
            'Si de ubic bloqueada
            If _Reabasteci = False Then
                ' Keeps the general storage filter and ordering from the previous block; only
                ' blocked stock is added, and a hit leaves the task pending.
                _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
                _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Dim _Comentario As String = "Se requiere resurtir pasillo de surtido, existe producto en almacen general en ubicaciones bloqueadas"
                    Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
                End If
            End If

            'Producto en ubicación tipo 2 de pasillos de surtido
            'Condiciones de busqueda 
            'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
            'El producto esta en Ubicacion de pasillo de surtido
            'No de ubic bloqueada
            If _Reabasteci = False Then
                ' Narrows the search to picking aisle locations (use 2). It finds stock sitting in
                ' an aisle that is not the product's, which leaves the task pending rather than
                ' picking it.
                _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
                _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
                _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " = 2 "

                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Dim _Comentario As String = "El producto esta en una ubicación de pasillo de surtido que no le corresponde"
                    Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
                End If
            End If

            'Producto en ubicación tipo 2 bloqueado de pasillos de surtido
            'Condiciones de busqueda 
            'La ubicación de tomada no debe de ser la ubicación actual de la tarea 
            'El producto esta en Ubicacion de pasillo de surtido
            'Si de ubic bloqueada
            If _Reabasteci = False Then
                _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
                _Conjunto.CondicionesBusqueda.ConsideraApartadas = "SI"
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Dim _Comentario As String = "El producto esta en una ubicación de pasillo de surtido que no le corresponde en ubicaciones bloqueadas"
                    Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
                End If
            End If

            'Producto En Arrastre
            'Condiciones de busqueda
            'El producto tiene existencia en una localidad correcta(pasillo surtido, tarimas, almacen general,)
            'La ubicación a consultar no debe ser la ubicación actual de la tarea
            'El producto deberá estar en proceso de arrastre,  transferencia parcial, o transferencia
            If _Reabasteci = False Then
                ' These last three searches set no conditions of their own. They run with what the
                ' previous block left: EnBloqueo = "SI", ConsideraApartadas = "SI" and
                ' LstUsosLocalidad " = 2 ".
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnArrastre, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Dim _Comentario As String = "Se requiere resurtir pasillo de surtido, existe producto pendiente de arrastre"
                    Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
                End If
            End If

            'Producto en Movimiento
            'Condiciones de busqueda
            'El producto tiene existencia en una localidad correcta(pasillo surtido, tarimas, almacen general,)
            'La ubicación a consultar no debe ser la ubicación actual de la tarea
            'El producto deberá estar en proceso de movimiento en stage,  transferencia parcial, o pendiente de transferencia
            If _Reabasteci = False Then
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnMovimiento, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Dim _Comentario As String = "Se requiere resurtir pasillo de surtido, existe producto en movimiento"
                    Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
                End If
            End If

            'Producto por Ingresar
            'Condiciones 
            'El producto se recibió pero esta pendiente de confirmaciones 
            If _Reabasteci = False Then
                ' Stock received but not yet confirmed; the task is left pending for a later pass.
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ConjuntosEnAlmacen, _dtsConjuntos, _drwConjunto) = 1 Then
                    _Reabasteci = True

                    Dim _Comentario As String = "Para reprocesar"
                    Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
                End If
            End If
        End If

        ' When every search finds nothing, the order of these branches decides the outcome. A type
        ' 2 movement with GeneraMovPiezas = "SI" becomes a type 3 remainder. Otherwise
        ' AsignaExistencias = "SI" or Fase 2 prepares cancellation. Only when none of these apply
        ' are the optional criteria dropped. And evaluates both operands, so _CriterioSurtido must
        ' not be Nothing even when the movement type is not 2.
        If Not _Reabasteci Then
            If _DetalleTareaSurtido.IDTipoMovimiento = 2 And _CriterioSurtido.GeneraMovPiezas = "SI" Then
                ' The new movement type is set on the detail before _ConvierteMovAResto receives
                ' it.
                _DetalleTareaSurtido.IDTipoMovimiento = 3
                Call _ConvierteMovAResto(_DetalleTareaSurtido)
            ElseIf _DetalleTareaSurtido.AsignaExistencias = "SI" Then
                Call _PreparaCancelacionTarea(_DetalleTareaSurtido)
            ElseIf _DetalleTareaSurtido.Fase = 2 Then
                Call _PreparaCancelacionTarea(_DetalleTareaSurtido)
            Else
                Call _EliminaCriteriosNoObligatorios(_DetalleTareaSurtido, _CriterioSurtido)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Tries the remainder search first. Only if the detail is still in state 3 afterwards is it
    ''' assigned to the first unblocked, pick-enabled aisle location. The task and the detail then
    ''' move to state 4 in one transaction.
    ''' </summary>
    Private Sub _SurteTareaDeSuPasillo(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _PasilloSurtido As PasilloSurtido_Class, _
                                        ByVal _Conjunto As Conjunto_Class, ByVal _CriterioSurtido As CriterioSurtido_Class)
        Call _SurteRestosSinPresurtidoDePasillo(_DetalleTareaSurtido, _Conjunto, _CriterioSurtido)
        Dim _dts As DataSet = Nothing
        Dim _dtPasSurtido As DataTable = Nothing
        If _DetalleTareaSurtido.IDEstadoTarea = 3 Then
            _PasilloSurtido.NoBloqueo = "NO"
            _PasilloSurtido.DisponibleSurtido = "SI"
            _dts = _PasilloSurtido.SeleccionaBuscaGeneral()
            If Not _PasilloSurtido.Err Then
                _dtPasSurtido = _dts.Tables(0)
                ' With no available aisle location nothing is written and no error is raised, so
                ' the detail stays in state 3.
                If _dtPasSurtido.Rows.Count > 0 Then
                    ' Only the first row is used; which aisle location that is depends on the
                    ' order SeleccionaBuscaGeneral returns.
                    Dim _dr As DataRow = _dtPasSurtido.Rows(0)
                    Dim _TransDB = General_Module.TipoTransaccionDB("strConnSQL")

                    'Asigna el estado y las existencias del pasillo
                    _Tarea.Comando = _TransDB.cmd
                    ' The task is updated before the detail. If the task update fails, the detail
                    ' is never touched and the whole transaction is rolled back.
                    _Tarea.IDEstadoTarea = 4
                    _Tarea.Modifica()
                    If Not _Tarea.Err Then
                        _DetalleTareaSurtido.Comando = _TransDB.cmd
                        _DetalleTareaSurtido.IDEstadoTarea = 4
                        _DetalleTareaSurtido.IDUbicacionOrigen = _dr.Item("IDUbicacion")

                        _DetalleTareaSurtido.PrioridadPasilloSurtido = _dr.Item("Prioridad")

                        _DetalleTareaSurtido.Modifica()
                        If _DetalleTareaSurtido.Err Then
                            _Err = True
                            _ErrorStr = _DetalleTareaSurtido.ErrorStr
                        End If
                    Else
                        _Err = True
                        _ErrorStr = _Tarea.ErrorStr
                    End If

                    ' Commit only when no error was recorded on this object; otherwise both
                    ' updates are undone together.
                    If Not Me.Err Then
                        Call Procesa(_TransDB)
                    Else
                        Call Rollback(_TransDB)
                    End If
                End If
            Else
                _Err = True
                _ErrorStr = _PasilloSurtido.ErrorStr
            End If
        End If

        ' The DataSet and its table are disposed whether or not the assignment succeeded.
        If Not _dts Is Nothing Then
            _dts.Dispose()
            _dts = Nothing
        End If
        If Not _dtPasSurtido Is Nothing Then
            _dtPasSurtido.Dispose()
            _dtPasSurtido = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Piece picking, replenishment type 3. It runs only when SurtidoInterno is "NO"; internal
    ''' picks return without changes. Aisle stock is used only when the task forces replenishment in
    ''' picking. Second-quality stock ("S") or an outbound distribution always skips it, and
    ''' distribution is checked first.
    ''' </summary>
    Private Sub _SurteTareaPiezas(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Conjunto As Conjunto_Class, _
                                  ByRef _CriterioSurtido As CriterioSurtido_Class)
        Dim _Desglose As New DesgloseDetalleTareaSurtido_Class
        Dim _UsaExistenciaPasillo As String
        Dim _PasilloSurtido As New PasilloSurtido_Class
        If _DetalleTareaSurtido.SurtidoInterno = "NO" Then
            _PasilloSurtido.IDBodega = _DetalleTareaSurtido.IDBodega
            _PasilloSurtido.IDCompania = _DetalleTareaSurtido.IDCompania
            _PasilloSurtido.IDProducto = _DetalleTareaSurtido.IDProducto
            _PasilloSurtido.IDTipoReposicion = 3
            _PasilloSurtido.Conexion = Me.Conexion
            If _PasilloSurtido.TienePasSurtido Then
                ' The search conditions carry the same replenishment type as the aisle check, so
                ' later searches stay within it.
                _Conjunto.CondicionesBusqueda.IDTipoReposicion = 3
                If _DetalleTareaSurtido.IDEstadoCalidad = "S" Then
                    'Si es segunda no usar la existencia del pasillo
                    _UsaExistenciaPasillo = "NO"
                Else
                    _Desglose.IDTarea = _DetalleTareaSurtido.IDTarea
                    If _Desglose.TieneDistibucionSalida() Then
                        _UsaExistenciaPasillo = "NO"
                    ElseIf _Desglose.TieneForzarReabastoEnSurtido Then
                        _UsaExistenciaPasillo = "SI"
                    Else
                        _UsaExistenciaPasillo = "NO"
                    End If
                End If

                If _UsaExistenciaPasillo = "NO" Then
                    Call _SurteRestosSinPresurtidoDePasillo(_DetalleTareaSurtido, _Conjunto, _CriterioSurtido)
                Else
                    Call _SurteTareaDeSuPasillo(_DetalleTareaSurtido, _PasilloSurtido, _Conjunto, _CriterioSurtido)
                End If

            Else
                ' Products with no picking aisle of this replenishment type are searched in
                ' general storage instead.
                Call _SurteRestosSinPresurtidoDeAlmacen(_DetalleTareaSurtido, _Conjunto, _CriterioSurtido)
            End If
        End If
        _Desglose = Nothing
        _PasilloSurtido = Nothing
    End Sub
    ''' <summary>
    ''' Box picking; same decision as piece picking but with replenishment type 2.
    ''' </summary>
    Private Sub _SurteTareaCajas(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Conjunto As Conjunto_Class, _
                                  ByRef _CriterioSurtido As CriterioSurtido_Class)
        Dim _Desglose As New DesgloseDetalleTareaSurtido_Class
        Dim _UsaExistenciaPasillo As String
        Dim _PasilloReabasto As New PasilloSurtido_Class

        If _DetalleTareaSurtido.SurtidoInterno = "NO" Then
            _PasilloReabasto.IDBodega = _DetalleTareaSurtido.IDBodega
            _PasilloReabasto.IDCompania = _DetalleTareaSurtido.IDCompania
            _PasilloReabasto.IDProducto = _DetalleTareaSurtido.IDProducto
            _PasilloReabasto.IDTipoReposicion = 2
            _PasilloReabasto.Conexion = Me.Conexion
            If _PasilloReabasto.TienePasSurtido Then
                _Conjunto.CondicionesBusqueda.IDTipoReposicion = 2
                If _DetalleTareaSurtido.IDEstadoCalidad = "S" Then
                    'Si es segunda no usar la existencia del pasillo
                    _UsaExistenciaPasillo = "NO"
                Else
                    _Desglose.IDTarea = _DetalleTareaSurtido.IDTarea
                    If _Desglose.TieneDistibucionSalida() Then
                        _UsaExistenciaPasillo = "NO"
                    ElseIf _Desglose.TieneForzarReabastoEnSurtido Then
                        _UsaExistenciaPasillo = "SI"
                    Else
                        _UsaExistenciaPasillo = "NO"
                    End If
                End If
                If _UsaExistenciaPasillo = "NO" Then
                    Call _SurteRestosSinPresurtidoDePasillo(_DetalleTareaSurtido, _Conjunto, _CriterioSurtido)
                Else
                    Call _SurteTareaDeSuPasillo(_DetalleTareaSurtido, _PasilloReabasto, _Conjunto, _CriterioSurtido)
                End If

            Else
                Call _SurteRestosSinPresurtidoDeAlmacen(_DetalleTareaSurtido, _Conjunto, _CriterioSurtido)
            End If
        End If
        _Desglose = Nothing
        _PasilloReabasto = Nothing
    End Sub
    ''' <summary>
    ''' Moves the task and detail to state 4 with the found location as origin, in one transaction.
    ''' For "NoApartada" stock it also adds a type 5 ConjuntoTarea for the set in that same
    ''' transaction. Any failure rolls everything back. _Registro must hold IDUbicacion, and
    ''' IDConjunto for "NoApartada".
    ''' </summary>
    Private Sub _ActualizaSurtirTareaConjunto(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _Registro As DataRow, _
                                            ByVal _TipoConsulta As String)
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        Dim _TransaccionDB = General_Module.TipoTransaccionDB("strConnSQL")

        'Asigna el estado y las existencias del pasillo
        _Tarea.Comando = _TransaccionDB.cmd
        _Tarea.IDEstadoTarea = 4
        _Tarea.Modifica()
        If Not _Tarea.Err Then
            _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
            _DetalleTareaSurtido.IDEstadoTarea = 4
            _DetalleTareaSurtido.IDUbicacionOrigen = _Registro.Item("IDUbicacion")
            _DetalleTareaSurtido.Modifica()
            If Not _DetalleTareaSurtido.Err Then
                'Si uso existencia del almacen pasa el conjunto a la ubic de surtido
                If _TipoConsulta = "NoApartada" Then
                    'Para completar la tarima
                    _ConjuntoTarea.IDConjunto = _Registro.Item("IDConjunto")
                    _ConjuntoTarea.IDTipoTarea = 5
                    _ConjuntoTarea.IDBodega = _DetalleTareaSurtido.IDBodega
                    _ConjuntoTarea.IDUbicacionActual = _Registro.Item("IDUbicacion")
                    _ConjuntoTarea.IDEstadoTarea = 4

                    _ConjuntoTarea.Comando = _TransaccionDB.cmd
                    _ConjuntoTarea.Agrega()
                    If Not _ConjuntoTarea.Err Then
                        Call Procesa(_TransaccionDB)
                    Else
                        _Err = True
                        _ErrorStr = _ConjuntoTarea.ErrorStr
                        Call Rollback(_TransaccionDB)
                    End If
                Else
                    Call Procesa(_TransaccionDB)
                End If
            Else
                _Err = True
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
                Call Rollback(_TransaccionDB)
            End If
        Else
            _Err = True
            _ErrorStr = _Tarea.ErrorStr
            Call Rollback(_TransaccionDB)
        End If
    End Sub
    ''' <summary>
    ''' Full-pallet pick: only sets whose quantity covers the whole CantidadRequerida qualify. Same
    ''' first-hit cascade as the remainder search. When nothing qualifies, the task becomes a type 2
    ''' remainder.
    ''' </summary>
    Private Sub _SurteConjuntoSinPresurtido(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Conjunto As Conjunto_Class)
        Dim _UbicacionNueva As New Ubicacion_Class
        Dim _Reabasteci As Boolean = False
        Dim _dtsConjuntos As DataTable
        Dim _drwConjunto As DataRow

        If _Conjunto.CondicionesBusqueda.IndicaCaducidad = "SI" Then
            _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.LoteInterno ASC"
        Else
            _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"
        End If

        _Conjunto.CondicionesBusqueda.TarimaCompleta = "SI"
        _Conjunto.CondicionesBusqueda.CantidadCompleta = _DetalleTareaSurtido.CantidadRequerida

        'CONJUNTO--SURTIR CONJUNTO SIN PRESURTIDO
        '***************************************************************************************************************
        'BUSQUEDA DEL CONJUNTO SOLO SI HAY EXIST COMPLETA
        'Producto disponible  en almacen en ubicaciones completas (Tarimas) fuera de pasillos de surtido 
        'Condiciones de busqueda 
        'En ubicaciones no bloqueadas para surtido
        'La ubicación de tomada debe ser diferente a la ubicación de la tarea
        'En lotes  no bloqueados para surtido y con existencia 
        'EN BLOQUEO = NO
        'NO esta en una ubicación que se apartó para la tarea de surtido
        'Dentro de el almacen general ademas no considera las ubics de pasillos o ubicaciones fijas de reabasteci
        _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " NOT IN (2,3)"
        _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
        'Consigue en fila
        _UbicacionNueva.Conexion = Me.Conexion
        ' Row locations are searched first, and only when any exist. Otherwise the search starts
        ' outside rows.
        If _UbicacionNueva.ExistenFilas Then
            _Conjunto.CondicionesBusqueda.EnFila = "SI"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Call _ActualizaSurtirTareaConjunto(_DetalleTareaSurtido, _drwConjunto, "NoApartada")
            End If
        End If

        If _Reabasteci = False Then
            'Busca fuera en fila
            _Conjunto.CondicionesBusqueda.EnFila = "NO"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Call _ActualizaSurtirTareaConjunto(_DetalleTareaSurtido, _drwConjunto, "NoApartada")
            End If
        End If

        'Busca el producto entre las ubicaciones apartadas
        If _Reabasteci = False Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneralApartadas, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Call _ActualizaSurtirTareaConjunto(_DetalleTareaSurtido, _drwConjunto, "Apartada")
            End If
        End If

        'Busca el producto en ubicaciones bloqueadas
        If _Reabasteci = False Then
            ' A hit on blocked locations does not pick; it leaves the task pending.
            _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.SurtirGeneral, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Dim _Comentario As String = "Hay existencia para el producto en ubicaciones bloqueadas"
                Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
            End If
        End If

        'Verifica si existe en una ubicación de movimiento en arrastre
        If _Reabasteci = False Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnArrastre, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Dim _Comentario As String = "Hay existencia para el producto pendiente de arrastre"
                Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
            End If
        End If

        'Verifica si esta en una ubicación en proceso de movimiento
        If _Reabasteci = False Then
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnMovimiento, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Dim _Comentario As String = "Hay existencia para el producto en proceso de movimiento"
                Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
            End If
        End If

        'Verifica si esta en una ubicación de tipo 2, entonces convierte el presurtido en una tarea de resto
        If _Reabasteci = False Then
            ' Narrows to picking aisle locations (use 2). A full quantity there is picked as a
            ' remainder instead of a whole pallet. The " IN (2)" filter stays set for the next
            ' search too.
            _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " IN (2)"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ConjuntosEnAlmacenPasilloSurtido, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                'Cuando esta en pasillos de surtido convierte a resto
                _DetalleTareaSurtido.IDTipoMovimiento = 2
                Call _ConvierteMovAResto(_DetalleTareaSurtido)
            End If
        End If

        'Revisa si existe en el almacen general en una ubicación con otro producto para embarcar
        If _Reabasteci = False Then
            ' Stock found here is left pending for the next reprocess, not picked.
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ConjuntosEnAlmacen, _dtsConjuntos, _drwConjunto) = 1 Then
                _Reabasteci = True

                Dim _Comentario As String = "Pendiente para siguiente reproceso"
                Call _ActualizaPendienteTarea(_DetalleTareaSurtido, _Comentario)
            End If
        End If

        ' Final fallback: no full quantity anywhere, so the pallet task becomes a remainder.
        If _Reabasteci = False Then
            'Convierte la tarea en resto cuando no hay exist completa en el almacen
            _DetalleTareaSurtido.IDTipoMovimiento = 2
            Call _ConvierteMovAResto(_DetalleTareaSurtido)
        End If
        '************************************************************************************************************
    End Sub
    Private Sub _SurteTareaConjunto(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Conjunto As Conjunto_Class, _
                                    ByRef _CriterioSurtido As CriterioSurtido_Class)
        ' Internal picks are skipped without changing the task.
        If _DetalleTareaSurtido.SurtidoInterno = "NO" Then
            Call _SurteConjuntoSinPresurtido(_DetalleTareaSurtido, _Conjunto)
        End If
    End Sub
    Public Sub VerificaEstadoEmbarque(ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByRef _TransaccionDB As Object)
        Call _VerificaEstadoEmbarque(_DetalleEmbarque, _TransaccionDB)
    End Sub
    Public Sub AfectaEstadosDetalleEmbarque(ByRef _DetalleEmbarque As DetalleEmbarque_Class, ByRef _TransaccionDB As Object)
        Call _AfectaEstadosDetalleEmbarque(_DetalleEmbarque, _TransaccionDB)
    End Sub
    Public Function AfectaInventario(ByVal _Conjunto As Conjunto_Class, ByVal _RegistroSurtido As DataRow, ByVal _CantidadDocumento As Double, _
                        ByRef _TransaccionDB As Object) As Boolean
        Return _AfectaInventario(_Conjunto, _RegistroSurtido, _CantidadDocumento, _TransaccionDB)
    End Function
    Public Sub ProcesaTareaSurtido(ByVal ConexionDB As Object)
        Call _ProcesaTareaSurtido(ConexionDB)
    End Sub
#End Region
    Public Sub AsignaTareaSurtido()
        Call _AsignaTareaSurtido()
    End Sub
    Public Sub AsignaProductoSurtido()
        Call _AsignaProductoSurtido()
    End Sub
    Public Sub RegistraSurtido()
        Call _RegistraSurtido()
    End Sub
    
    Public Sub RegistraSurtidoConPeso()
        Call _RegistraSurtidoConPeso()
    End Sub
    Public Sub CierraEmbarque(_TransaccionDB As Object)
        Call _CierraEmbarque(_TransaccionDB)
    End Sub
    Public Sub CancelaTareaSurtido()
        Call _CancelaTareaSurtido()
    End Sub
    Public Sub LiberaTarea(ByVal _IDTarea As String)
        Call _LiberaTarea(_IDTarea)
    End Sub
    Public Sub LiberaTarea(ByVal _IDTarea As String, ByVal _IDEstadoTarea As Integer)
        Call _LiberaTarea(_IDTarea, _IDEstadoTarea)
    End Sub
    Public Function ValidaEtiquetaMaestraCarga(ByVal _EtiquetaMaestra As String) As Boolean
        Return _ValidaEtiquetaMaestraCarga(_EtiquetaMaestra)
    End Function
    Public Function ValidaEtiquetaMaestra(ByVal _EtiquetaMaestra As String) As Boolean
        Return _ValidaEtiquetaMaestra(_EtiquetaMaestra)
    End Function
    Public Function ValidaEtiquetaMaestra(ByVal _EtiquetaMaestra As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Long, _
                                            ByVal _SecuenciaCarga As Integer, ByVal _IDUsuario As String) As Boolean
        Return _ValidaEtiquetaMaestra(_EtiquetaMaestra, _IDEmbarque, _IDDetalleEmbarque, _SecuenciaCarga, _IDUsuario)
    End Function
    Public Sub ValidaAnden(ByVal _IDUsuario As String, ByVal _IDBodega As Integer, ByVal _IDAnden As Integer, ByRef _IDEmbarque As String, ByRef _IDDetalleEmbarque As Integer)
        Call _ValidaAnden(_IDUsuario, _IDBodega, _IDAnden, _IDEmbarque, _IDDetalleEmbarque)
    End Sub
    Public Sub ValidaAndenSalida(ByVal _IDUsuario As String, ByVal _IDBodega As Integer, ByVal _IDAnden As Integer)
        Call _ValidaAndenSalida(_IDUsuario, _IDBodega, _IDAnden)
    End Sub
    Public Sub ConfirmaSalidaConjuntos()
        Call _ConfirmaSalidaConjuntos()
    End Sub

    ''' <summary>
    ''' The properties are set before the private routine runs. _IDCompania is -1 when the caller
    ''' omits it and is passed on as given.
    ''' </summary>
    Public Sub UbicaSurtidoEnAnden(ByVal _IDUsuario As String, ByVal _IDEquipo As Long, ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, _
                                    ByVal _IDAnden As Integer, ByVal _EtiquetaMaestra As String, Optional ByRef _IDCompania As Integer = -1)
        IDUsuario = _IDUsuario
        IDEquipo = _IDEquipo
        IDBodega = _IDBodega
        EtiquetaMaestra = _EtiquetaMaestra
        Call _UbicaSurtidoEnAnden(_IDUsuario, _IDEquipo, _IDBodega, _IDUbicacion, _IDAnden, _EtiquetaMaestra, _IDCompania)
    End Sub
    Public Function ValidaConjuntoSurtido(ByVal _IDTarea As String, _IDConjunto As String) As Boolean
        Return _ValidaConjuntoSurtido(_IDTarea, _IDConjunto)
    End Function
    Public Sub ConfirmacionCancelacionTareas()
        Call _ConfirmacionCancelacionTareas()
    End Sub
    ''' <summary>
    ''' The ID is converted with CStr, so numeric IDs are accepted. DBNull raises an
    ''' InvalidCastException.
    ''' </summary>
    Public Sub CancelaTarea(ByVal _IDTarea As Object)
        Call _CancelaTarea(CStr(_IDTarea))
    End Sub
    Public Sub RegistraSurtidoManual(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Long, ByVal _IDSubDetalleSalida As Long, ByVal _CantidadSurtida As Double, ByVal _IDUsuario As String, ByVal _IDRol As Integer)
        Call _RegistraSurtidoManual(_IDDocumentoSalida, _IDDetalleSalida, _IDSubDetalleSalida, _CantidadSurtida, _IDUsuario, _IDRol)
    End Sub
    Public Sub CierraSurtidoManual(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Long, ByVal _IDSubDetalleSalida As Long)
        Call _CierraSurtidoManual(_IDDocumentoSalida, _IDDetalleSalida, _IDSubDetalleSalida)
    End Sub
    Public Sub ValidaSurtidoAdicional(ByVal _IDTarea As String, ByVal _CantidadTomada As Double)
        Call _ValidaSurtidoAdicional(_IDTarea, _CantidadTomada)
    End Sub
    Public Sub ValidaDocumento(ByVal IDUsuario As String, ByVal IDBodega As Integer, ByVal sIDDocumento As String, _
                        ByRef IDAnden As Integer, ByRef IDEmbarque As String, ByRef IDDetalleEmbarque As Integer)
        Call _ValidaDocumento(IDUsuario, IDBodega, sIDDocumento, IDAnden, IDEmbarque, IDDetalleEmbarque)
    End Sub
    Public Sub VerificaEstadoEmbarqueEmpaque(ByVal sIDEmbarque As String, ByVal IDDetalleEmbarque As Long)
        Call _VerificaEstadoEmbarqueEmpaque(sIDEmbarque, IDDetalleEmbarque)
    End Sub
#End Region

    ''' <summary>
    ''' A single Tarea_Class instance is shared by every update in this object. Each transaction
    ''' binds its own command to it before Modifica.
    ''' </summary>
    Public Sub New()
        _Tarea = New Tarea_Class
    End Sub
    Public Enum TiposSurtido
        Embarque
        MultiAnden
    End Enum
End Class
