''' <summary>
''' Links a pallet (Conjunto) to a container inside one database transaction; it can also merge like
''' pallets already in a container, or read a container's warehouse, company and type.
''' AsociarConjunto validates the input. _AsociarConjunto then checks that the container exists and
''' suits the pallet's destination, loads the container's mixing configuration, loads and classifies
''' the pallet by its pending task, and compares it with the pallets already in the container. Last,
''' it rewrites tasks, locations and the pallet's container link, and _Procesa commits or rolls
''' back. Every step reports through the inherited _Err and _ErrorStr, and each later step runs only
''' while no error is set, so the first failure stops the chain. The shared _Conjunto holds the
''' pallet and the command that helper objects copy to join the transaction; ConsultaContenedor and
''' AsociarConjunto set it to Nothing when they finish.
''' </summary>
Public Class AsociaContenedor_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' Holds the pallet being associated. _AsociarConjunto sets its Comando, and helpers copy that
    ''' command so their reads and writes run in the same transaction. Once it is Nothing,
    ''' IDConjunto and every helper that reads it fail, so an instance serves one such call.
    ''' </summary>
    Private _Conjunto As New Conjunto_Class
    ''' <summary>
    ''' Target container, set by the public entry points and used by every container lookup and by
    ''' _ModificaContenedorConjunto when the link is written.
    ''' </summary>
    Private Property IDContenedor As String 'Contenedor
    ''' <summary>
    ''' The key is stored in _Conjunto, not in a field of its own, so it survives the reload in
    ''' _DatosConjunto and is gone once _Conjunto is Nothing.
    ''' </summary>
    Private Property IDConjunto As String 'Conjunto
        Get
            Return _Conjunto.IDConjunto
        End Get
        Set(value As String)
            _Conjunto.IDConjunto = value
        End Set
    End Property
    ''' <summary>
    ''' The history rows take this user, while the _Revisa routines pass Nothing as the user for
    ''' task rows.
    ''' </summary>
    Private Property IDUsuario As String 'Usuario
    ''' <summary>
    ''' Set just before each _AgregaTransConjunto call, which records whatever value it holds at
    ''' that moment.
    ''' </summary>
    Private Property IDTipoTransaccion As Integer 'TipoTransaccion
    ''' <summary>
    ''' Copied into every history row written by _AgregaTransConjunto.
    ''' </summary>
    Private Property IDRol As Integer 'Rol
    ''' <summary>
    ''' Origin from the incoming pallet's entry document; it is filled only when _MezclarOrigen is
    ''' "NO" and is compared in _ValidaMezclarOrigen.
    ''' </summary>
    Private _IDOrigen As String 'DocumentoIngreso
    ''' <summary>
    ''' Destination of the incoming pallet, always copied in _DatosConjunto and compared with each
    ''' container pallet unless destination mixing is "SI".
    ''' </summary>
    Private _IDDestino As String 'Conjunto
    ''' <summary>
    ''' Quality state of the incoming pallet, captured only when _MezclarEstadoCalidad is "NO".
    ''' </summary>
    Private _IDEstadoCalidad As String 'Conjunto
    ''' <summary>
    ''' Container type. A value of 0 means not yet known, which lets _DatosContenedor(Contenedor)
    ''' fill it without overwriting a type chosen from a destination.
    ''' </summary>
    Private _IDTipoContenedor As Integer 'Contenedor
    ''' <summary>
    ''' Warehouse, company and container type together form the key for
    ''' _DatosConfiguracionContenedor, so the container must be loaded first.
    ''' </summary>
    Private _IDBodega As Long 'Contenedor
    Private _IDCompania As Long 'Contenedor
    ''' <summary>
    ''' The four configuration flags are compared as "SI"/"NO" text. "SI" allows mixing or
    ''' full-pallet association, and the values to compare are gathered only when a flag is exactly
    ''' "NO".
    ''' </summary>
    Private _MezclarOrigen As String 'ConfiguracionContenedor
    Private _MezclarDestino As String 'ConfiguracionContenedor
    Private _MezclarEstadoCalidad As String 'ConfiguracionContenedor
    Private _AsociaArmadoCompleto As String 'ConfiguracionContenedor
    ''' <summary>
    ''' Association type chosen by the parameterless _DatosConjuntoTarea from the pallet's pending
    ''' task; it selects the branch in each _Revisa routine. Its default 0 equals Tipo.Aduanado.
    ''' </summary>
    Private _TipoAsociacion As Integer
    ''' <summary>
    ''' Both are set to "SI" by the public entry points; only InicioTransaccion is read, to decide
    ''' whether _AsociarConjunto opens a transaction.
    ''' </summary>
    Private Property InicioTransaccion As String
    Private Property FinTransaccion As String
    Private _TransaccionDB As Object
    ''' <summary>
    ''' Late-bound transaction object: commit, rollback, Err, ErrorStr and cmd are resolved at run
    ''' time, so a missing member fails only when it is called.
    ''' </summary>
    Private Property TransaccionDB As Object
        Set(value As Object)
            _TransaccionDB = value
        End Set
        Get
            Return _TransaccionDB
        End Get
    End Property
    ''' <summary>
    ''' Copies the transaction's error only when the rollback itself fails; otherwise any earlier
    ''' error stays in place.
    ''' </summary>
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Ends the transaction from the final error state: it commits when _Err is False and rolls
    ''' back otherwise. A failed commit records the commit error and then rolls back, and if that
    ''' rollback also fails, its error replaces the commit error. So one failing step undoes every
    ''' earlier write of the same association.
    ''' </summary>
    Private Sub _Procesa()
        If _Err = False Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If
        Else
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the new task type, state, user and final location onto a task row that is already
    ''' loaded, saves it, and mirrors the outcome into _Err.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, iTipoTarea As Integer, iEstadoTarea As Integer, sIDUsuario As String, lIDUbicacion As Long)
        ConjuntoTarea.IDTipoTarea = iTipoTarea
        ConjuntoTarea.IDUbicacionFinal = lIDUbicacion
        ConjuntoTarea.IDEstadoTarea = iEstadoTarea
        ConjuntoTarea.IDUsuario = sIDUsuario
        ConjuntoTarea.Modifica()
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Loads the pallet's existing task and then rewrites it through _ModificaConjuntoTarea. If the
    ''' load fails, the update is skipped and the load error is kept.
    ''' </summary>
    Private Sub _DatosConjuntoTarea(sIDConjunto As String, iIDTipoTarea As Integer, iIDEstadoTarea As Integer, sIDUsuario As String, lIDUbicacion As Long)
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        ' Shares the transaction's command, so the read and the following update both run inside
        ' it.
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = sIDConjunto
        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then
            _ModificaConjuntoTarea(ConjuntoTarea, iIDTipoTarea, iIDEstadoTarea, sIDUsuario, lIDUbicacion)
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Returns how many task rows exist for the pallet key. Callers take 0 as no pending movement
    ''' and a positive count as a task to update or delete.
    ''' </summary>
    Private Function _CuentaConjuntoTarea(sIDConjunto As String) As Long
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        ConjuntoTarea.IDConjunto = sIDConjunto
        _CuentaConjuntoTarea = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Function
    ''' <summary>
    ''' Creates a task for the pallet in _Conjunto at its current location, with final location,
    ''' equipment and in-transit quantity all 0. Callers use it only after _CuentaConjuntoTarea
    ''' found no task.
    ''' </summary>
    Private Sub _AgregaConjuntoTarea(iIDTipoTarea As Integer, iIDEstadoTarea As Integer, sIDUsuario As String)
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ConjuntoTarea.IDTipoTarea = iIDTipoTarea
        ConjuntoTarea.IDBodega = _Conjunto.IDBodega
        ConjuntoTarea.IDUbicacionActual = _Conjunto.IDUbicacion
        ConjuntoTarea.IDUbicacionFinal = 0
        ConjuntoTarea.IDEquipo = 0
        ConjuntoTarea.IDEstadoTarea = iIDEstadoTarea
        ConjuntoTarea.CantidadTransito = 0
        ConjuntoTarea.IDUsuario = sIDUsuario
        ConjuntoTarea.Agrega()
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Appends a history row that copies _Conjunto as it is now, stamped with the current time and
    ''' holding the user, role and the transaction type in IDTipoTransaccion. Since the copy is made
    ''' here, callers must change _Conjunto and set IDTipoTransaccion before calling. Output and
    ''' internal-movement fields are cleared and equipment is 0.
    ''' </summary>
    Private Sub _AgregaTransConjunto(lIDUbicacion As Long)
        Dim TransConjunto As New TransConjunto_Class
        TransConjunto.Comando = _Conjunto.Comando
        TransConjunto.CopiaConjunto(_Conjunto)
        TransConjunto.FechaHora = DateTime.Now
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.IDTipoTransaccion = IDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = 0
        TransConjunto.IDSubdetalleSalida = 0
        TransConjunto.IDUbicacion = lIDUbicacion
        TransConjunto.IDRol = IDRol
        TransConjunto.IDEquipo = 0
        TransConjunto.Agrega()
        If TransConjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If
        TransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Points the pallet at the target container and saves the whole _Conjunto row, so a location
    ''' change made earlier in memory is saved as well.
    ''' </summary>
    Private Sub _ModificaContenedorConjunto()
        _Conjunto.IDContenedor = IDContenedor
        _Conjunto.Modifica()
        If _Conjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Saves the container link and, only if that worked, logs it as AsociarAContenedor with the
    ''' given location. Every association path that places the pallet ends here.
    ''' </summary>
    Private Sub _ModificaContenedor(lIDUbicacion As Long)
        _ModificaContenedorConjunto()
        If Not Err Then
            IDTipoTransaccion = TipoTransaccion.AsociarAContenedor
            _AgregaTransConjunto(lIDUbicacion)
        End If
    End Sub
    ''' <summary>
    ''' Reads the container's warehouse, company and type into fields for ConsultaContenedor. Unlike
    ''' the overload that takes a Contenedor, it always replaces _IDTipoContenedor.
    ''' </summary>
    Private Sub _DatosContenedor()
        Dim Contenedor As New Contenedor_Class
        Contenedor.IDContenedor = IDContenedor
        Contenedor.SeleccionaProceso()
        If Contenedor.Err = False Then
            _IDBodega = Contenedor.IDBodega
            _IDCompania = Contenedor.IDCompania
            _IDTipoContenedor = Contenedor.IDTipoContenedor
        Else
            _Err = Contenedor.Err
            _ErrorStr = Contenedor.ErrorStr
        End If
        Contenedor = Nothing
    End Sub
    ''' <summary>
    ''' Confirm-location path for a pallet that holds a location. It makes sure a
    ''' PorConfirmarUbicacion task in PorEjecutarPorUsuario state exists (adding or updating it),
    ''' frees the current location, moves the pallet to lIDUbicacion and links it. The freeing must
    ''' come before _ModificaUbicacionConjunto, because it frees whatever location _Conjunto holds
    ''' at that moment; in the other order, the new location would be marked Libre.
    ''' </summary>
    Private Sub _ModificaUbicacionParaConfirmarUbicacion(sIDUsuario As String, lIDUbicacion As Long)
        Dim lConjuntoTarea As Long = 0
        lConjuntoTarea = _CuentaConjuntoTarea(IDConjunto)
        If Not Err Then
            ' A count of 0 means no task row exists yet, so one is created; otherwise the existing
            ' row is rewritten in place.
            If lConjuntoTarea = 0 Then
                _AgregaConjuntoTarea(TipoTarea.PorConfirmarUbicacion, EstadoTarea.PorEjecutarPorUsuario, sIDUsuario)
            Else
                _DatosConjuntoTarea(IDConjunto, TipoTarea.PorConfirmarUbicacion, EstadoTarea.PorEjecutarPorUsuario, sIDUsuario, lIDUbicacion)
            End If
            If Not _Err Then
                _ModificaEstadoUbicacion(EstadoUbicacion.Libre)
                If Not _Err Then
                    _ModificaUbicacionConjunto(lIDUbicacion)
                    If Not _Err Then
                        _ModificaContenedor(lIDUbicacion)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Confirm-location path when there is no location to free: it moves the pallet, updates its
    ''' existing task and links it. No task is added here, so the task update reports an error if
    ''' none exists.
    ''' </summary>
    Private Sub _ParaConfirmarUbicacion(sIDUsuario As String, lIDUbicacion As Long)
        _ModificaUbicacionConjunto(lIDUbicacion)
        If Not _Err Then
            _DatosConjuntoTarea(IDConjunto, TipoTarea.PorConfirmarUbicacion, EstadoTarea.PorEjecutarPorUsuario, sIDUsuario, lIDUbicacion)
            If Not _Err Then
                _ModificaContenedor(lIDUbicacion)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks the confirm-location path by association type, with a Nothing user for the task. For
    ''' ApartadoParaAsociarAContenedor, the freeing path is used only while the pallet still has a
    ''' non-zero location.
    ''' </summary>
    Private Sub _RevisaParaConfirmarUbicacion(lIDUbicacion As Long)
        Dim sIDUsuario As String = Nothing
        Select Case _TipoAsociacion
            Case Tipo.Aduanado
                _ParaConfirmarUbicacion(sIDUsuario, lIDUbicacion)
            Case Tipo.SinMovimientoPendiente
                _ModificaUbicacionParaConfirmarUbicacion(sIDUsuario, lIDUbicacion)
            Case Tipo.ApartadoXSurtido
                _ModificaUbicacionParaConfirmarUbicacion(sIDUsuario, lIDUbicacion)
            Case Tipo.ApartadoParaAsociarAContenedor
                If _Conjunto.IDUbicacion <> 0 Then
                    _ModificaUbicacionParaConfirmarUbicacion(sIDUsuario, lIDUbicacion)
                Else
                    _ParaConfirmarUbicacion(sIDUsuario, lIDUbicacion)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Sets the state of the pallet's current location (warehouse and location taken from
    ''' _Conjunto) through the shared command, changing only the state per
    ''' TipoModificacion.EstadoUbicacion.
    ''' </summary>
    Private Sub _ModificaEstadoUbicacion(iIDEstadoUbicacion As Integer)
        Dim Ubicacion As New Ubicacion_Class
        Ubicacion.Comando = _Conjunto.Comando
        Ubicacion.IDBodega = _Conjunto.IDBodega
        Ubicacion.IDUbicacion = _Conjunto.IDUbicacion
        Ubicacion.IDEstadoUbicacion = iIDEstadoUbicacion
        Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)
        If Ubicacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Moves the pallet to the given location in memory and saves it at once. _ModificaContenedor
    ''' later saves the same row again with the container link.
    ''' </summary>
    Private Sub _ModificaUbicacionConjunto(lIDUbicacion As Long)
        _Conjunto.IDUbicacion = lIDUbicacion
        _Conjunto.Modifica()
        If _Conjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the confirm path, but the task is PorAsignarUbicacion in
    ''' PorProcesarPorColaDePeticiones state. Because the caller passes location 0, the old location
    ''' is freed and the pallet is left with no location.
    ''' </summary>
    Private Sub _ModificaUbicacionParaAsignarUbicacion(sIDUsuario As String, lIDUbicacion As Long)
        Dim lConjuntoTarea As Long = 0
        lConjuntoTarea = _CuentaConjuntoTarea(IDConjunto)
        If Not Err Then
            If lConjuntoTarea = 0 Then
                _AgregaConjuntoTarea(TipoTarea.PorAsignarUbicacion, EstadoTarea.PorProcesarPorColaDePeticiones, sIDUsuario)
            Else
                _DatosConjuntoTarea(IDConjunto, TipoTarea.PorAsignarUbicacion, EstadoTarea.PorProcesarPorColaDePeticiones, sIDUsuario, lIDUbicacion)
            End If
            If Not _Err Then
                _ModificaEstadoUbicacion(EstadoUbicacion.Libre)
                If Not _Err Then
                    _ModificaUbicacionConjunto(lIDUbicacion)
                    If Not _Err Then
                        _ModificaContenedor(lIDUbicacion)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assign path without freeing: it updates the existing task and links the container, and the
    ''' pallet's own location is not rewritten.
    ''' </summary>
    Private Sub _ParaAsignarUbicacion(sIDUsuario As String, lIDUbicacion As Long)
        _DatosConjuntoTarea(IDConjunto, TipoTarea.PorAsignarUbicacion, EstadoTarea.PorProcesarPorColaDePeticiones, sIDUsuario, lIDUbicacion)
        If Not _Err Then
            _ModificaContenedor(lIDUbicacion)
        End If
    End Sub
    ''' <summary>
    ''' Every branch passes location 0 and a Nothing user. Example: a SinMovimientoPendiente pallet
    ''' at location 37 gets a new task, location 37 is marked Libre, and the pallet ends in the
    ''' container with location 0.
    ''' </summary>
    Private Sub _RevisaParaAsignarUbicacion()
        Dim sIDUsuario As String = Nothing
        Dim lIDUbicacion As Long = 0
        Select Case _TipoAsociacion
            Case Tipo.Aduanado
                _ParaAsignarUbicacion(sIDUsuario, lIDUbicacion)
            Case Tipo.SinMovimientoPendiente
                _ModificaUbicacionParaAsignarUbicacion(sIDUsuario, lIDUbicacion)
            Case Tipo.ApartadoXSurtido
                _ModificaUbicacionParaAsignarUbicacion(sIDUsuario, lIDUbicacion)
            Case Tipo.ApartadoParaAsociarAContenedor
                If _Conjunto.IDUbicacion <> 0 Then
                    _ModificaUbicacionParaAsignarUbicacion(sIDUsuario, lIDUbicacion)
                Else
                    _ParaAsignarUbicacion(sIDUsuario, lIDUbicacion)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Deletes the tasks matching the pallet's key, so a pallet that takes a container pallet's
    ''' location carries no pending task afterwards.
    ''' </summary>
    Private Sub _EliminaConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ConjuntoTarea.Elimina()
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Change-location path: it removes any task, frees the current location, moves the pallet to
    ''' the container pallet's location and links it. Deletion is skipped when the count found no
    ''' task.
    ''' </summary>
    Private Sub _ModificaUbicacionParaCambiarUbicacion(lIDUbicacion As Long)
        Dim lConjuntoTarea As Long = 0
        lConjuntoTarea = _CuentaConjuntoTarea(IDConjunto)
        If Not Err Then
            If lConjuntoTarea > 0 Then
                _EliminaConjuntoTarea()
            End If
            If Not Err Then
                _ModificaEstadoUbicacion(EstadoUbicacion.Libre)
                If Not _Err Then
                    _ModificaUbicacionConjunto(lIDUbicacion)
                    If Not _Err Then
                        _ModificaContenedor(lIDUbicacion)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Change-location path when nothing needs freeing: it moves the pallet, deletes its tasks and
    ''' links it. The delete runs whether or not a task exists.
    ''' </summary>
    Private Sub _ParaCambiarUbicacion(lIDUbicacion As Long)
        _ModificaUbicacionConjunto(lIDUbicacion)
        If Not _Err Then
            _EliminaConjuntoTarea()
            If Not _Err Then
                _ModificaContenedor(lIDUbicacion)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Dispatches like the other _Revisa routines. The location given belongs to a pallet already
    ''' in the container, so the new pallet joins it there.
    ''' </summary>
    Private Sub _RevisaParaCambiarUbicacion(lIDUbicacion As Long)
        Select Case _TipoAsociacion
            Case Tipo.Aduanado
                _ParaCambiarUbicacion(lIDUbicacion)
            Case Tipo.SinMovimientoPendiente
                _ModificaUbicacionParaCambiarUbicacion(lIDUbicacion)
            Case Tipo.ApartadoXSurtido
                _ModificaUbicacionParaCambiarUbicacion(lIDUbicacion)
            Case Tipo.ApartadoParaAsociarAContenedor
                If _Conjunto.IDUbicacion <> 0 Then
                    _ModificaUbicacionParaCambiarUbicacion(lIDUbicacion)
                Else
                    _ParaCambiarUbicacion(lIDUbicacion)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Aligns the incoming pallet with a pallet already in the container, passed in by _Asociar. If
    ''' that pallet has no task, the new one moves to its location. Otherwise its task type is
    ''' probed in order: PorAsignarUbicacion leads to the assign path, PorConfirmarUbicacion to the
    ''' confirm path at its location, and Surtido_ApartadoXSurtido to the move path. A probe that
    ''' reports Err counts as "not this type"; if all three do, the third probe's error is kept.
    ''' </summary>
    Private Sub _DatosConjuntoEnContenedor(ConjuntoEnContenedor As Conjunto_Class)
        Dim Conjunto As New Conjunto_Class
        Dim lConjuntoTarea As Long = 0
        ' The count is taken on the container pallet, not on the incoming one.
        lConjuntoTarea = _CuentaConjuntoTarea(ConjuntoEnContenedor.IDConjunto)
        If Not Err Then
            If lConjuntoTarea = 0 Then
                _RevisaParaCambiarUbicacion(ConjuntoEnContenedor.IDUbicacion)
            Else
                Conjunto.IDConjunto = ConjuntoEnContenedor.IDConjunto
                Conjunto.IDTipoTarea = TipoTarea.PorAsignarUbicacion
                ' Setting the key plus a task type asks whether that pallet's task is of this
                ' type.
                Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
                If Conjunto.Err = False Then
                    _RevisaParaAsignarUbicacion()
                Else
                    Conjunto.IDTipoTarea = TipoTarea.PorConfirmarUbicacion
                    Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
                    If Conjunto.Err = False Then
                        _RevisaParaConfirmarUbicacion(ConjuntoEnContenedor.IDUbicacion)
                    Else
                        Conjunto.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido
                        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
                        If Conjunto.Err = False Then
                            _RevisaParaCambiarUbicacion(ConjuntoEnContenedor.IDUbicacion)
                        Else
                            _Err = Conjunto.Err
                            _ErrorStr = Conjunto.ErrorStr
                        End If
                    End If
                End If
            End If
        End If
        Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Reads the entry document and returns its origin through sIDOrigen only when origin mixing is
    ''' "NO"; otherwise sIDOrigen is left unchanged. A lookup error is still reported when mixing is
    ''' allowed.
    ''' </summary>
    Private Sub _DatosDocumentoIngreso(sIDDocumentoIngreso As String, ByRef sIDOrigen As String)
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        DocumentoIngreso.IDDocumentoIngreso = sIDDocumentoIngreso
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If DocumentoIngreso.Err = False Then
            If _MezclarOrigen = "NO" Then
                sIDOrigen = DocumentoIngreso.IDOrigen
            End If
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
        End If
        DocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Unless full-pallet association is "SI", a container pallet is full once its quantity reaches
    ''' boxes per pallet times units per box. Example: 10 boxes of 12 units make 120, so a quantity
    ''' of 119 passes and 120 fails.
    ''' </summary>
    Private Sub _ValidaAsociaArmadoCompleto(Conjunto As Conjunto_Class)
        If _AsociaArmadoCompleto = "SI" Then
            _Err = False
            _ErrorStr = Nothing
        Else
            Dim dCantXConjunto As Double
            dCantXConjunto = Conjunto.CajaXConjunto * Conjunto.UnidadXCaja
            If Conjunto.Cantidad < dCantXConjunto Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El pallet del contenedor " & Conjunto.IDConjunto & " con el armado que se ingreso es un pallet completo por lo cual no se le puede asociar el pallet " & IDConjunto
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passes when quality mixing is "SI" or the two quality states are equal; the incoming value
    ''' was captured in _DatosConjunto.
    ''' </summary>
    Private Sub _ValidaMezclarEstadoCalidad(Conjunto As Conjunto_Class)
        If _MezclarEstadoCalidad = "SI" Then
            _Err = False
            _ErrorStr = Nothing
        Else
            If _IDEstadoCalidad = Conjunto.IDEstadoCalidad Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El pallet que se quiere asociar tiene el estado calidad " & _IDEstadoCalidad & " que es diferente al estado calidad de un pallet del contenedor que es " & Conjunto.IDEstadoCalidad
            End If
        End If
    End Sub
    ''' <summary>
    ''' sIDDestino is the container pallet's destination and is compared with the incoming pallet's
    ''' _IDDestino.
    ''' </summary>
    Private Sub _ValidaMezclarDestino(sIDDestino As String)
        If _MezclarDestino = "SI" Then
            _Err = False
            _ErrorStr = Nothing
        Else
            If _IDDestino = sIDDestino Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El pallet que se quiere asociar tiene el destino " & _IDDestino & " que es diferente al destino de un pallet del contenedor que es " & sIDDestino
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both origins come from entry documents: _IDOrigen from the incoming pallet's and sIDOrigen
    ''' from the container pallet's.
    ''' </summary>
    Private Sub _ValidaMezclarOrigen(sIDOrigen As String)
        If _MezclarOrigen = "SI" Then
            _Err = False
            _ErrorStr = Nothing
        Else
            If _IDOrigen = sIDOrigen Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El pallet que se quiere asociar tiene el origen " & _IDOrigen & " que es diferente al origen de un pallet del contenedor que es " & sIDOrigen
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks the incoming pallet against the pallets already in the container and then places it.
    ''' An empty container only gets the link at the pallet's own location, with no task or location
    ''' changes. Otherwise each row is loaded into one reused Conjunto and goes through the
    ''' blocked-location, origin, destination, quality and full-pallet checks in that order, each
    ''' only if the one before passed. The last row loaded is the one handed to
    ''' _DatosConjuntoEnContenedor.
    ''' </summary>
    Private Sub _Asociar()
        Dim Conjunto As New Conjunto_Class
        Dim DsConjunto As System.Data.DataSet
        Dim DtConjunto As System.Data.DataTable
        Dim sIDOrigen As String
        Dim sIDDestino As String
        Dim i As Integer = 0
        Conjunto.IDContenedor = IDContenedor
        ' The rows returned for this IDContenedor are read by column name below.
        DsConjunto = Conjunto.SeleccionaBuscaGeneral(False)
        If Conjunto.Err = False Then
            DtConjunto = DsConjunto.Tables(0)
            If DtConjunto.Rows.Count > 0 Then
                _Err = False
                _ErrorStr = Nothing
                For Each Row As System.Data.DataRow In DtConjunto.Rows
                    ' Rows are read by the counter i, which advances only after a row passes and
                    ' quality mixing is not "SI".
                    Conjunto.IDConjunto = CStr(DtConjunto.Rows(i).Item("IDConjunto"))
                    Conjunto.IDBodega = DtConjunto.Rows(i).Item("IDBodega")
                    ' IIf evaluates both of its arguments. A null location is stored as Nothing,
                    ' and the blocked-location check below runs only for a non-zero location.
                    Conjunto.IDUbicacion = IIf(DtConjunto.Rows(i).IsNull("IDUbicacion"), Nothing, DtConjunto.Rows(i).Item("IDUbicacion"))
                    Conjunto.IDDestino = IIf(DtConjunto.Rows(i).IsNull("IDDestino"), Nothing, DtConjunto.Rows(i).Item("IDDestino"))
                    Conjunto.IDDocumentoIngreso = CStr(DtConjunto.Rows(i).Item("IDDocumentoIngreso"))
                    Conjunto.IDEstadoCalidad = CStr(DtConjunto.Rows(i).Item("IDEstadoCalidad"))
                    Conjunto.CajaXConjunto = DtConjunto.Rows(i).Item("CajaXConjunto")
                    Conjunto.UnidadXCaja = DtConjunto.Rows(i).Item("UnidadXCaja")
                    Conjunto.Cantidad = DtConjunto.Rows(i).Item("Cantidad")
                    'validamos que la ubicación que traiga el conjunto no este bloqueada
                    If Conjunto.IDUbicacion <> 0 Then
                        ' Message 2 names the container's location, because this row is a pallet
                        ' already in the container.
                        _ValidaUbicacion(Conjunto.IDBodega, Conjunto.IDUbicacion, 2)
                    End If
                    If Not _Err Then
                        ' sIDDestino is filled only when destination mixing is "NO"; in any other
                        ' case _ValidaMezclarDestino accepts without reading it.
                        If _MezclarDestino = "NO" Then
                            sIDDestino = Conjunto.IDDestino
                        End If
                        ' The entry document is read for every container pallet, and its origin is
                        ' copied only when origin mixing is "NO".
                        _DatosDocumentoIngreso(Conjunto.IDDocumentoIngreso, sIDOrigen)
                        If Not _Err Then
                            _ValidaMezclarOrigen(sIDOrigen)
                            If Not _Err Then
                                _ValidaMezclarDestino(sIDDestino)
                                If Not _Err Then
                                    _ValidaMezclarEstadoCalidad(Conjunto)
                                    If Not _Err Then
                                        _ValidaAsociaArmadoCompleto(Conjunto)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If Not _Err Then
                        ' With quality mixing allowed, one passing container pallet is enough and
                        ' the loop stops; otherwise the remaining rows are checked as well.
                        If _MezclarEstadoCalidad = "SI" Then
                            Exit For
                        Else
                            i = i + 1
                        End If
                    End If
                Next
                If Not _Err Then
                    _DatosConjuntoEnContenedor(Conjunto)
                End If
            Else
                ' Empty container: the pallet keeps its own location and is just linked.
                _ModificaContenedor(_Conjunto.IDUbicacion)
            End If
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        ' The data set and table are Nothing if the lookup failed, hence the checks before
        ' Dispose.
        If (Not DsConjunto Is Nothing) Then
            DsConjunto.Dispose()
            DsConjunto = Nothing
        End If
        If (Not DtConjunto Is Nothing) Then
            DtConjunto.Dispose()
            DtConjunto = Nothing
        End If
        Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Fails when the location's IDBloqueo is anything but SinBloqueo. iMensaje picks the text: 1
    ''' blames the incoming pallet's location, and any other value blames the location of a pallet
    ''' in the container.
    ''' </summary>
    Protected Sub _ValidaUbicacion(lIDBodega As Long, lIDUbicacion As Long, iMensaje As Integer)
        Dim Ubicacion As New Ubicacion_Class
        Ubicacion.IDBodega = lIDBodega
        Ubicacion.IDUbicacion = lIDUbicacion
        Ubicacion.SeleccionaProceso()
        If Ubicacion.Err = False Then
            If Ubicacion.IDBloqueo = Bloqueo.SinBloqueo Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                If iMensaje = 1 Then
                    _ErrorStr = "No se puede asociar el conjunto al contenedor porque la ubicacion del conjunto se encuentra bloqueada"
                Else
                    _ErrorStr = "No se puede asociar al conjunto al contenedor porque la ubicacion del contenedor se encuentra bloqueada"
                End If
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Classifies the incoming pallet by its task. No task gives SinMovimientoPendiente, a
    ''' Surtido_ApartadoXSurtido task gives ApartadoXSurtido, a PorAsignarUbicacion task gives
    ''' Aduanado, and any other task type rejects the association. The count comes first, so
    ''' SeleccionaProceso runs only when a task exists.
    ''' </summary>
    Private Sub _DatosConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim iConjuntoTarea As Integer
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        iConjuntoTarea = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
        If ConjuntoTarea.Err = False Then
            If iConjuntoTarea = 0 Then
                _TipoAsociacion = Tipo.SinMovimientoPendiente
                _Err = False
                _ErrorStr = Nothing
            Else
                ConjuntoTarea.SeleccionaProceso()
                If ConjuntoTarea.Err = False Then
                    If ConjuntoTarea.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                        _TipoAsociacion = Tipo.ApartadoXSurtido
                        _Err = False
                        _ErrorStr = Nothing
                    ElseIf ConjuntoTarea.IDTipoTarea = TipoTarea.PorAsignarUbicacion Then
                        _TipoAsociacion = Tipo.Aduanado
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "No hay asociacion al contenedor porque el pallet " & _Conjunto.IDConjunto & " no esta en conjunto tarea con un valor de " & TipoTarea.PorAsignarUbicacion.ToString & " o libre de movimiento"
                    End If
                Else
                    _Err = ConjuntoTarea.Err
                    _ErrorStr = ConjuntoTarea.ErrorStr
                End If
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Rejects a pallet already in the target container, then classifies the pallet and checks that
    ''' its location, if any, is not blocked. The first branch handles a pallet whose container
    ''' field equals its own key. A pallet recorded in some other container also gets a
    ''' DesasociarAContenedor history entry, with location 0, ahead of the later AsociarAContenedor
    ''' entry.
    ''' </summary>
    Private Sub _RevisaDatosConjunto()
        'SIN MOVIMIENTO PENDIENTE
        'APARTADO PARA ASOCIAR A CONTENEDOR
        'ADUANADO
        Dim lIDUbicacion As Long = 0
        If _Conjunto.IDContenedor <> IDContenedor Then
            If _Conjunto.IDConjunto = _Conjunto.IDContenedor Then
                _DatosConjuntoTarea()
                If Not _Err Then
                    If _Conjunto.IDUbicacion <> 0 Then
                        _ValidaUbicacion(_Conjunto.IDBodega, _Conjunto.IDUbicacion, 1)
                    End If
                End If
            Else
                _DatosConjuntoTarea()
                If Not _Err Then
                    If _Conjunto.IDUbicacion <> 0 Then
                        _ValidaUbicacion(_Conjunto.IDBodega, _Conjunto.IDUbicacion, 1)
                    End If
                    If Not _Err Then
                        IDTipoTransaccion = TipoTransaccion.DesasociarAContenedor
                        ' The copy still shows the previous container, because
                        ' _ModificaContenedorConjunto has not yet run.
                        _AgregaTransConjunto(lIDUbicacion)
                    End If
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "El pallet " & IDConjunto & " ya esta asociado al contenedor " & IDContenedor
        End If
    End Sub
    ''' <summary>
    ''' Loads the incoming pallet by key into _Conjunto, keeping the command already set, and
    ''' gathers the values later compared with the container's pallets: the destination always, and
    ''' origin and quality only when their mixing flag is "NO". It then applies the full-pallet rule
    ''' to the incoming pallet itself, but only when that flag is exactly "NO".
    ''' </summary>
    Private Sub _DatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If _Conjunto.Err = False Then
            _IDDestino = _Conjunto.IDDestino
            _RevisaDatosConjunto()
            If Not Err Then
                _DatosDocumentoIngreso(_Conjunto.IDDocumentoIngreso, _IDOrigen)
                If Not Err Then
                    If _MezclarEstadoCalidad = "NO" Then
                        _IDEstadoCalidad = _Conjunto.IDEstadoCalidad
                    End If
                    'validamos que no este  con todo el pallet
                    If _AsociaArmadoCompleto = "NO" Then
                        Dim dCantXConjunto As Double
                        dCantXConjunto = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
                        ' Same product as in _ValidaAsociaArmadoCompleto: with 8 boxes of 25
                        ' units, 200 or more counts as a full pallet and is refused.
                        If _Conjunto.Cantidad < dCantXConjunto Then
                            _Err = False
                            _ErrorStr = Nothing
                        Else
                            _Err = True
                            _ErrorStr = "El pallet " & IDConjunto & " con el armado que se ingreso es un pallet completo por lo cual no se puede asociar a un contenedor"
                        End If
                    End If
                End If
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Loads the mixing rules keyed by warehouse, company and container type. _ValidaContenedor
    ''' must have filled those three fields first, including any retyping done from a destination.
    ''' </summary>
    Private Sub _DatosConfiguracionContenedor()
        Dim ConfiguracionContenedor As New ConfiguracionContenedor_Class
        ConfiguracionContenedor.IDBodega = _IDBodega
        ConfiguracionContenedor.IDCompania = _IDCompania
        ConfiguracionContenedor.IDTipoContenedor = _IDTipoContenedor
        ConfiguracionContenedor.SeleccionaProceso()
        If ConfiguracionContenedor.Err = False Then
            _MezclarOrigen = ConfiguracionContenedor.MezclarOrigen
            _MezclarDestino = ConfiguracionContenedor.MezclarDestino
            _MezclarEstadoCalidad = ConfiguracionContenedor.MezclarEstadoCalidad
            _AsociaArmadoCompleto = ConfiguracionContenedor.AsociaArmadoCompleto
        Else
            _Err = ConfiguracionContenedor.Err
            _ErrorStr = ConfiguracionContenedor.ErrorStr
        End If
        ConfiguracionContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Saves only the container-type column, using the value in _IDTipoContenedor.
    ''' </summary>
    Private Sub _ModificaTipoContenedor(Contenedor As Contenedor_Class)
        Contenedor.IDTipoContenedor = _IDTipoContenedor
        Contenedor.Modifica(Contenedor_Class.TipoModificacion.TipoContenedor)
        If Contenedor.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Contenedor.Err
            _ErrorStr = Contenedor.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Reloads the container and takes its warehouse and company. The type is taken only while
    ''' _IDTipoContenedor is 0, so a type set from a destination is kept.
    ''' </summary>
    Private Sub _DatosContenedor(Contenedor As Contenedor_Class)
        Contenedor.IDContenedor = IDContenedor
        Contenedor.SeleccionaProceso()
        If Contenedor.Err = False Then
            _IDBodega = Contenedor.IDBodega
            _IDCompania = Contenedor.IDCompania
            If _IDTipoContenedor = 0 Then
                _IDTipoContenedor = Contenedor.IDTipoContenedor
            End If
        Else
            _Err = Contenedor.Err
            _ErrorStr = Contenedor.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' For an empty container receiving a pallet with a destination, it takes the container type
    ''' from the first DestinoTipoContenedor row for that destination, writes it to the container
    ''' and reloads the container data. A destination with no rows is an error, and the container is
    ''' then left untouched.
    ''' </summary>
    Private Sub _DatosDestinoTipoContenedor(Contenedor As Contenedor_Class, sIDDestino As String)
        Dim DsDestinoTipoContenedor As System.Data.DataSet
        Dim DtDestinoTipoContenedor As System.Data.DataTable
        Dim DestinoTipoContenedor As New DestinoTipoContenedor_Class
        Dim lCuenta As Long = 0
        Dim i As Integer = 0
        DestinoTipoContenedor.IDDestino = sIDDestino
        lCuenta = DestinoTipoContenedor.CuentaPorCondicion(DestinoTipoContenedor_Class.OpcionCuenta.CuentaPorDestino)
        If DestinoTipoContenedor.Err = False Then
            If lCuenta > 0 Then
                DsDestinoTipoContenedor = DestinoTipoContenedor.Selecciona(DestinoTipoContenedor_Class.TipoConsulta.PorDestino)
                If DestinoTipoContenedor.Err = False Then
                    DtDestinoTipoContenedor = DsDestinoTipoContenedor.Tables(0)
                    If DtDestinoTipoContenedor.Rows.Count > 0 Then
                        ' Only the first row is read, because the loop exits after one pass.
                        For Each Row As System.Data.DataRow In DtDestinoTipoContenedor.Rows
                            DestinoTipoContenedor.IDTipoContenedor = DtDestinoTipoContenedor.Rows(i).Item("IDTipoContenedor")
                            Exit For
                        Next
                        _IDTipoContenedor = DestinoTipoContenedor.IDTipoContenedor
                        _ModificaTipoContenedor(Contenedor)
                        If Not _Err Then
                            _DatosContenedor(Contenedor)
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "Falta información en la entidad DestinoTipoContenedor para el IDDestino " & sIDDestino
                    End If
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DestinoTipoContenedor para el IDDestino " & sIDDestino
            End If
        Else
            _Err = DestinoTipoContenedor.Err
            _ErrorStr = DestinoTipoContenedor.ErrorStr
        End If
        If (Not DsDestinoTipoContenedor Is Nothing) Then
            DsDestinoTipoContenedor.Dispose()
            DsDestinoTipoContenedor = Nothing
        End If
        If (Not DtDestinoTipoContenedor Is Nothing) Then
            DtDestinoTipoContenedor.Dispose()
            DtDestinoTipoContenedor = Nothing
        End If
        DestinoTipoContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Decides how the container data is loaded. If the container holds no pallets yet and the
    ''' incoming pallet has a destination, the container is retyped from that destination; otherwise
    ''' its current data is read unchanged.
    ''' </summary>
    Private Sub _ValidaExistenciaConjunto(Contenedor As Contenedor_Class)
        Dim Conjunto As New Conjunto_Class
        Dim iContenedor As Long = 0
        Conjunto.IDContenedor = IDContenedor
        ' Counts pallets in the container (CuentaPallet); 0 marks it as empty.
        iContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Conjunto.Err = False Then
            If iContenedor = 0 Then
                Conjunto.IDConjunto = IDConjunto
                Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If Conjunto.Err = False Then
                    If Conjunto.IDDestino = Nothing Then
                        _DatosContenedor(Contenedor)
                    Else
                        _DatosDestinoTipoContenedor(Contenedor, Conjunto.IDDestino)
                    End If
                Else
                    _Err = Conjunto.Err
                    _ErrorStr = Conjunto.ErrorStr
                End If
            Else
                _DatosContenedor(Contenedor)
            End If
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If
        Conjunto = Nothing
    End Sub
    'valida destino con el contenedor
    Private Sub _DatosDestinoTipoContenedor(iIDTipoContenedor As Integer, sIDDestino As String)
        ' Accepts the container type when any DestinoTipoContenedor row for the destination lists
        ' it. Each row that does not match sets an error and the scan goes on; a match clears the
        ' error and stops the scan. Example: rows with types 2 and 4 and a type 4 container fail
        ' on the first row and pass on the second, while a type 3 container ends with the message
        ' naming type 4.
        Dim DsDestinoTipoContenedor As System.Data.DataSet
        Dim DtDestinoTipoContenedor As System.Data.DataTable
        Dim DestinoTipoContenedor As New DestinoTipoContenedor_Class
        Dim lCuenta As Long = 0
        Dim i As Integer = 0
        DestinoTipoContenedor.IDDestino = sIDDestino
        lCuenta = DestinoTipoContenedor.CuentaPorCondicion(DestinoTipoContenedor_Class.OpcionCuenta.CuentaPorDestino)
        If DestinoTipoContenedor.Err = False Then
            If lCuenta > 0 Then
                DsDestinoTipoContenedor = DestinoTipoContenedor.Selecciona(DestinoTipoContenedor_Class.TipoConsulta.PorDestino)
                If DestinoTipoContenedor.Err = False Then
                    DtDestinoTipoContenedor = DsDestinoTipoContenedor.Tables(0)
                    If DtDestinoTipoContenedor.Rows.Count > 0 Then
                        For Each Row As System.Data.DataRow In DtDestinoTipoContenedor.Rows
                            ' The rows come from a query by destination, so the destination
                            ' normally matches; the other branch gives a destination-specific
                            ' message.
                            DestinoTipoContenedor.IDDestino = DtDestinoTipoContenedor.Rows(i).Item("IDDestino")
                            DestinoTipoContenedor.IDTipoContenedor = DtDestinoTipoContenedor.Rows(i).Item("IDTipoContenedor")
                            If sIDDestino = DestinoTipoContenedor.IDDestino Then
                                If iIDTipoContenedor = DestinoTipoContenedor.IDTipoContenedor Then
                                    _Err = False
                                    _ErrorStr = Nothing
                                    Exit For
                                Else
                                    i = i + 1
                                    _Err = True
                                    _ErrorStr = "No se puede asociar el conjunto al contenedor porque este es tipo contenedor " & iIDTipoContenedor & " y el conjunto solo puede ir en un contenedor genérico o de tipo " & DestinoTipoContenedor.IDTipoContenedor
                                End If
                            Else
                                i = i + 1
                                _Err = True
                                _ErrorStr = "No se puede asociar el conjunto al contenedor porque este es tipo contenedor " & iIDTipoContenedor & " y el conjunto solo puede ir en un contenedor genérico o de tipos asociados al destino " & DestinoTipoContenedor.IDDestino
                            End If
                        Next
                    Else
                        _Err = True
                        _ErrorStr = "Falta información en la entidad DestinoTipoContenedor para el IDDestino " & sIDDestino
                    End If
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DestinoTipoContenedor para el IDDestino " & sIDDestino
            End If
        Else
            _Err = DestinoTipoContenedor.Err
            _ErrorStr = DestinoTipoContenedor.ErrorStr
        End If
        If (Not DsDestinoTipoContenedor Is Nothing) Then
            DsDestinoTipoContenedor.Dispose()
            DsDestinoTipoContenedor = Nothing
        End If
        If (Not DtDestinoTipoContenedor Is Nothing) Then
            DtDestinoTipoContenedor.Dispose()
            DtDestinoTipoContenedor = Nothing
        End If
        DestinoTipoContenedor = Nothing
    End Sub
    ''' <summary>
    ''' A pallet without a destination fits any container; otherwise the container type must be
    ''' allowed for that destination.
    ''' </summary>
    Private Sub _ValidaDestinoDelConjunto(iIDTipoContenedor As Integer)
        Dim Conjunto As New Conjunto_Class
        Conjunto.IDConjunto = IDConjunto
        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Conjunto.Err = False Then
            If Conjunto.IDDestino = Nothing Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DatosDestinoTipoContenedor(iIDTipoContenedor, Conjunto.IDDestino)
            End If
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If
        Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Generic containers take any pallet. The container row is reloaded here, so IDContenedor must
    ''' already be set, as _ValidaContenedor does.
    ''' </summary>
    Private Sub _ValidaTipoContenedor(Contenedor As Contenedor_Class)
        Contenedor.SeleccionaProceso()
        If Contenedor.Err = False Then
            If Contenedor.IDTipoContenedor = TipoContenedor.Generico Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _ValidaDestinoDelConjunto(Contenedor.IDTipoContenedor)
            End If
        Else
            _Err = Contenedor.Err
            _ErrorStr = Contenedor.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Checks that the container exists, using the shared command, then runs the type and
    ''' destination checks, then loads the container data (retyping an empty container from the
    ''' pallet's destination). The fields it fills select the configuration in the next step.
    ''' </summary>
    Private Sub _ValidaContenedor()
        Dim Contenedor As New Contenedor_Class
        Contenedor.Comando = _Conjunto.Comando
        Contenedor.IDContenedor = IDContenedor
        Dim lContenedor As Long = 0
        lContenedor = Contenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)
        If Contenedor.Err = False Then
            If lContenedor > 0 Then
                _ValidaTipoContenedor(Contenedor)
                'validaciones de asociacion
                If Not _Err Then
                    _ValidaExistenciaConjunto(Contenedor)
                End If
            Else
                _Err = True
                _ErrorStr = "El contenedor " & IDContenedor & " no existe "
            End If
        Else
            _Err = Contenedor.Err
            _ErrorStr = Contenedor.ErrorStr
        End If
        Contenedor = Nothing
    End Sub
    ''' <summary>
    ''' Runs one association inside one transaction. The transaction is opened first and its command
    ''' is placed on _Conjunto, which the helpers copy, so all their writes share it. The order
    ''' matters: the container checks fill the warehouse, company and type that select the
    ''' configuration, and the configuration flags decide what _DatosConjunto and _Asociar gather
    ''' and compare.
    ''' </summary>
    Private Sub _AsociarConjunto()
        If InicioTransaccion = "SI" Then
            ' TipoTransaccionDB receives the connection name strConnSQL.
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        _ValidaContenedor()
        If Not _Err Then
            _DatosConfiguracionContenedor()
            If Not _Err Then
                _DatosConjunto()
                If Not _Err Then
                    _Asociar()
                End If
            End If
        End If
        ' This is always reached. A failure in container validation, configuration, pallet
        ' data or association is rolled back here; success is committed once.
        _Procesa()
        _Conjunto = Nothing
    End Sub
    'Creo una funcion para el script, el sp no estaba optimizado y tardaba un poco mas, me genero la
    'necesidad de optimizarlo, para no generar otra version donde se podria afectar otra parte, se crea la funcion
    'la funcion se reemplazo con el sp a la hora del script
    Public Sub _AgrupaContenedor()
        ' Merges duplicate pallets inside the container in one SQL batch run through DBNew, apart
        ' from TransaccionDB. Pallets match when product, supplier and maker lots (nulls taken as
        ' empty), expiry, container type, location and quality state are equal, in groups of more
        ' than one. In each group the largest pallet is kept; each other pallet adds its quantity
        ' to it, gets a final history entry, has its history moved to HistTransConjunto and is
        ' deleted with its tasks.
        Dim DBNew As New DBNew_Class
        Dim Statement As String
        Statement &= "	DECLARE @IDProducto VARCHAR(40),@FechaCaducidad DATETIME,@IDTipoContenedor INT,@IDUbicacion INT,@IDEstadoCalidad VARCHAR(8)" & vbCrLf
        Statement &= "	DECLARE @IDContenedor VARCHAR(40),@LoteProveedor VARCHAR(40),@LoteFabricante VARCHAR(40),@IDConjunto VARCHAR(40),@Cantidad DECIMAL(16,2)" & vbCrLf
        Statement &= "	DECLARE @n INT,@IDConjuntoAux VARCHAR(40),@CantidadAux DECIMAL(16,2),@IDUsuario VARCHAR(100)" & vbCrLf
        Statement &= "	BEGIN TRY" & vbCrLf
        Statement &= "	BEGIN TRAN" & vbCrLf
        ' Single quotes are doubled so the value fits inside the SQL string literal.
        Statement &= "		SET @IDContenedor='" & Replace(IDContenedor, "'", "''") & "'" & vbCrLf
        Statement &= "		SET @IDUsuario='" & Replace(IDUsuario, "'", "''") & "'" & vbCrLf
        Statement &= "		DECLARE Contenedor_Cursor CURSOR " & vbCrLf
        Statement &= "		FOR" & vbCrLf
        Statement &= "			SELECT IDProducto,ISNULL(LoteProveedor,'')LoteProveedor,ISNULL(LoteFabricante,'')LoteFabricante,FechaCaducidad,IDTipoContenedor,IDUbicacion,IDEstadoCalidad" & vbCrLf
        Statement &= "			FROM Conjunto(NOLOCK)" & vbCrLf
        Statement &= "			WHERE IDContenedor=@IDContenedor" & vbCrLf
        Statement &= "			GROUP BY IDProducto,ISNULL(LoteProveedor,''),ISNULL(LoteFabricante,''),FechaCaducidad,IDTipoContenedor,IDUbicacion,IDEstadoCalidad" & vbCrLf
        ' Only groups with at least two pallets are merged.
        Statement &= "			HAVING COUNT(*)>1" & vbCrLf
        Statement &= "		OPEN Contenedor_Cursor" & vbCrLf
        Statement &= "		FETCH NEXT FROM Contenedor_Cursor INTO @IDProducto,@LoteProveedor,@LoteFabricante,@FechaCaducidad,@IDTipoContenedor,@IDUbicacion,@IDEstadoCalidad" & vbCrLf
        Statement &= "		WHILE @@FETCH_STATUS = 0" & vbCrLf
        Statement &= "			BEGIN" & vbCrLf
        Statement &= "				SET @n=1" & vbCrLf
        Statement &= "				SET @CantidadAux=0" & vbCrLf
        Statement &= "				" & vbCrLf
        Statement &= "				DECLARE Conjunto_Cursor CURSOR " & vbCrLf
        Statement &= "				FOR" & vbCrLf
        Statement &= "					SELECT IDConjunto,Cantidad " & vbCrLf
        Statement &= "					FROM Conjunto(NOLOCK)" & vbCrLf
        Statement &= "					WHERE IDProducto=@IDProducto AND FechaCaducidad=@FechaCaducidad" & vbCrLf
        Statement &= "						AND IDTipoContenedor=@IDTipoContenedor AND IDUbicacion=@IDUbicacion AND IDContenedor=@IDContenedor AND IDEstadoCalidad=@IDEstadoCalidad" & vbCrLf
        Statement &= "						AND ISNULL(LoteProveedor,'')=@LoteProveedor AND ISNULL(LoteFabricante,'')=@LoteFabricante" & vbCrLf
        ' Descending quantity makes the first row, the pallet that is kept, the largest in the
        ' group.
        Statement &= "					ORDER BY Cantidad DESC" & vbCrLf
        Statement &= "				OPEN Conjunto_Cursor" & vbCrLf
        Statement &= "				FETCH NEXT FROM Conjunto_Cursor INTO @IDConjunto, @Cantidad" & vbCrLf
        Statement &= "				WHILE @@FETCH_STATUS = 0" & vbCrLf
        Statement &= "					BEGIN" & vbCrLf
        ' @n = 1 marks the first pallet. Its newest history row is copied again with transaction
        ' type 67 and the current user, and it becomes @IDConjuntoAux.
        Statement &= "						IF @n=1 BEGIN" & vbCrLf
        Statement &= "							SET @IDConjuntoAux=@IDConjunto" & vbCrLf
        Statement &= "							INSERT INTO TransConjunto(IDConjunto,FechaHora,IDUsuario,IDTipoTransaccion,IDBodega,IDCompania,IDTipoContenedor,IDContenedor," & vbCrLf
        Statement &= "								IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoMovimientoInterno,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDEstadoCalidad," & vbCrLf
        Statement &= "								IDProducto,IDUnidadMedida,IDUbicacion,IDRol,IDEquipo,IDDestino,ConjuntoOrigen,EtiquetaMaestra,Posicion,LoteInterno,LoteFabricante," & vbCrLf
        Statement &= "								LoteProveedor,CajaXConjunto,UnidadXCaja,Cantidad,FechaReanalisis,FechaCaducidad,Observacion,Nota1,Nota2,IDRecepcionTransporte," & vbCrLf
        Statement &= "								idUnidadMedidaAux,CantidadAux,Precio)" & vbCrLf
        Statement &= "							SELECT TOP 1 IDConjunto,GETDATE(),@IDUsuario,67 IDTipoTransaccion,IDBodega,IDCompania,IDTipoContenedor,IDContenedor," & vbCrLf
        Statement &= "								IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoMovimientoInterno,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDEstadoCalidad," & vbCrLf
        Statement &= "								IDProducto,IDUnidadMedida,IDUbicacion,IDRol,IDEquipo,IDDestino,ConjuntoOrigen,EtiquetaMaestra,Posicion,LoteInterno,LoteFabricante," & vbCrLf
        Statement &= "								LoteProveedor,CajaXConjunto,UnidadXCaja,Cantidad,FechaReanalisis,FechaCaducidad,Observacion,Nota1,Nota2,IDRecepcionTransporte," & vbCrLf
        Statement &= "								idUnidadMedidaAux,CantidadAux,Precio" & vbCrLf
        Statement &= "							FROM TransConjunto(NOLOCK)" & vbCrLf
        Statement &= "							WHERE IDConjunto=@IDConjunto" & vbCrLf
        Statement &= "							ORDER BY FechaHora DESC" & vbCrLf
        Statement &= "						END ELSE BEGIN" & vbCrLf
        ' Right-hand values use the row before the update, so both columns get the old quantity
        ' plus the absorbed one. Example: 50, 30 and 20 give 80 after the second pallet and 100
        ' after the third, and @CantidadAux ends at 100.
        Statement &= "							UPDATE Conjunto SET Cantidad=Cantidad+@Cantidad,CajaXConjunto=(Cantidad+@Cantidad) WHERE IDConjunto=@IDConjuntoAux" & vbCrLf
        Statement &= "							INSERT INTO TransConjunto(IDConjunto,FechaHora,IDUsuario,IDTipoTransaccion,IDBodega,IDCompania,IDTipoContenedor,IDContenedor," & vbCrLf
        Statement &= "								IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoMovimientoInterno,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDEstadoCalidad," & vbCrLf
        Statement &= "								IDProducto,IDUnidadMedida,IDUbicacion,IDRol,IDEquipo,IDDestino,ConjuntoOrigen,EtiquetaMaestra,Posicion,LoteInterno,LoteFabricante," & vbCrLf
        Statement &= "								LoteProveedor,CajaXConjunto,UnidadXCaja,Cantidad,FechaReanalisis,FechaCaducidad,Observacion,Nota1,Nota2,IDRecepcionTransporte," & vbCrLf
        Statement &= "								idUnidadMedidaAux,CantidadAux,Precio)" & vbCrLf
        ' Logs the absorbed pallet's newest history row with type 68 before its history is moved
        ' and deleted.
        Statement &= "							SELECT TOP 1 IDConjunto,GETDATE(),@IDUsuario,68 IDTipoTransaccion,IDBodega,IDCompania,IDTipoContenedor,IDContenedor," & vbCrLf
        Statement &= "								IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoMovimientoInterno,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDEstadoCalidad," & vbCrLf
        Statement &= "								IDProducto,IDUnidadMedida,IDUbicacion,IDRol,IDEquipo,IDDestino,ConjuntoOrigen,EtiquetaMaestra,Posicion,LoteInterno,LoteFabricante," & vbCrLf
        Statement &= "								LoteProveedor,CajaXConjunto,UnidadXCaja,Cantidad,FechaReanalisis,FechaCaducidad,Observacion,Nota1,Nota2,IDRecepcionTransporte," & vbCrLf
        Statement &= "								idUnidadMedidaAux,CantidadAux,Precio" & vbCrLf
        Statement &= "							FROM TransConjunto(NOLOCK)" & vbCrLf
        Statement &= "							WHERE IDConjunto=@IDConjunto" & vbCrLf
        Statement &= "							ORDER BY FechaHora DESC" & vbCrLf
        Statement &= "							INSERT INTO HistTransConjunto(IDConjunto,FechaHora,IDUsuario,IDTipoTransaccion,IDBodega,IDCompania,IDTipoContenedor,IDContenedor," & vbCrLf
        Statement &= "								IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoMovimientoInterno,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDEstadoCalidad," & vbCrLf
        Statement &= "								IDProducto,IDUnidadMedida,IDUbicacion,IDRol,IDEquipo,IDDestino,ConjuntoOrigen,EtiquetaMaestra,Posicion,LoteInterno,LoteFabricante," & vbCrLf
        Statement &= "								LoteProveedor,CajaXConjunto,UnidadXCaja,Cantidad,FechaReanalisis,FechaCaducidad,Observacion,Nota1,Nota2,IDRecepcionTransporte," & vbCrLf
        Statement &= "								idUnidadMedidaAux,CantidadAux,Precio)" & vbCrLf
        Statement &= "							SELECT IDConjunto,FechaHora,IDUsuario,IDTipoTransaccion,IDBodega,IDCompania,IDTipoContenedor,IDContenedor," & vbCrLf
        Statement &= "								IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoMovimientoInterno,IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDEstadoCalidad," & vbCrLf
        Statement &= "								IDProducto,IDUnidadMedida,IDUbicacion,IDRol,IDEquipo,IDDestino,ConjuntoOrigen,EtiquetaMaestra,Posicion,LoteInterno,LoteFabricante," & vbCrLf
        Statement &= "								LoteProveedor,CajaXConjunto,UnidadXCaja,Cantidad,FechaReanalisis,FechaCaducidad,Observacion,Nota1,Nota2,IDRecepcionTransporte," & vbCrLf
        Statement &= "								idUnidadMedidaAux,CantidadAux,Precio" & vbCrLf
        Statement &= "							FROM TransConjunto(NOLOCK)" & vbCrLf
        Statement &= "							WHERE IDConjunto=@IDConjunto" & vbCrLf
        ' Tasks, history and the pallet row are deleted only after the history has been copied.
        Statement &= "							DELETE FROM ConjuntoTarea WHERE IDConjunto=@IDConjunto" & vbCrLf
        Statement &= "							DELETE FROM TransConjunto WHERE IDConjunto=@IDConjunto" & vbCrLf
        Statement &= "							DELETE FROM Conjunto WHERE IDConjunto=@IDConjunto" & vbCrLf
        Statement &= "						END" & vbCrLf
        Statement &= "						SET @CantidadAux=@CantidadAux+@Cantidad" & vbCrLf
        Statement &= "						SET @n=@n+1" & vbCrLf
        Statement &= "						FETCH NEXT FROM Conjunto_Cursor INTO @IDConjunto, @Cantidad" & vbCrLf
        Statement &= "					END" & vbCrLf
        Statement &= "				CLOSE Conjunto_Cursor" & vbCrLf
        Statement &= "				DEALLOCATE Conjunto_Cursor" & vbCrLf
        Statement &= "				PRINT @IDConjuntoAux" & vbCrLf
        Statement &= "				PRINT @CantidadAux" & vbCrLf
        Statement &= "				PRINT '----------------------------------------------------------------'" & vbCrLf
        Statement &= "				FETCH NEXT FROM Contenedor_Cursor INTO @IDProducto,@LoteProveedor,@LoteFabricante,@FechaCaducidad,@IDTipoContenedor,@IDUbicacion,@IDEstadoCalidad" & vbCrLf
        Statement &= "			END" & vbCrLf
        Statement &= "		CLOSE Contenedor_Cursor" & vbCrLf
        Statement &= "		DEALLOCATE Contenedor_Cursor" & vbCrLf
        ' 'EXITO' comes back first only on the success path; the catch block returns the error
        ' message instead and rolls back.
        Statement &= "		SELECT 'EXITO'" & vbCrLf
        Statement &= "		COMMIT " & vbCrLf
        Statement &= "	END TRY" & vbCrLf
        Statement &= "	BEGIN CATCH " & vbCrLf
        Statement &= "		SELECT error_message()" & vbCrLf
        Statement &= "		ROLLBACK TRAN" & vbCrLf
        Statement &= "	END CATCH " & vbCrLf
        Dim sResp As String = DBNew.ObtienePrimerDato(Statement)
        ' Any first value other than 'EXITO' is taken as the error text.
        If sResp <> "EXITO" Then
            _Err = True
            _ErrorStr = sResp
        End If
    End Sub
    ''' <summary>
    ''' Reads the container's warehouse, company and type into fields. The transaction flags are
    ''' set, but no transaction is opened on this path.
    ''' </summary>
    Public Sub ConsultaContenedor(ByVal sIDContenedor As String)
        _Err = False
        _ErrorStr = Nothing
        ' A missing container id stops the call before any lookup.
        If sIDContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDContenedor"
        End If
        If Not _Err Then
            IDContenedor = sIDContenedor
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _DatosContenedor()
            _Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Validates both ids and runs the merge batch. When both are missing, the later check's
    ''' message is the one kept.
    ''' </summary>
    Public Sub AgrupaContenedor(ByVal sIDContenedor As String, ByVal sIDUsuario As String)
        _Err = False
        _ErrorStr = Nothing
        If sIDContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDContenedor"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If Not _Err Then
            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario
            _AgrupaContenedor()
        End If
    End Sub
    ''' <summary>
    ''' Entry point for association: it resets the error state, validates all four inputs, stores
    ''' them and runs _AsociarConjunto. Each failing check overwrites _ErrorStr, so with both the
    ''' user and the role missing the message is 'Falta el Rol'.
    ''' </summary>
    Public Sub AsociarConjunto(ByVal sIDContenedor As String, ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal iIDRol As Integer)
        _Err = False
        _ErrorStr = Nothing
        If sIDContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDContenedor"
        End If
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        ' An Integer compared with Nothing is compared with 0, so role 0 counts as missing.
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If Not _Err Then
            IDContenedor = sIDContenedor
            ' IDConjunto writes into _Conjunto, which must still exist at this point; it is
            ' Nothing after this call.
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AsociarConjunto()
            _Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Only the unblocked value is named here; any other IDBloqueo marks the location as blocked.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum
    Private Enum EstadoTarea
        PorProcesarPorColaDePeticiones = 1
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5
    End Enum
    ''' <summary>
    ''' Libre is written to a pallet's old location when the pallet leaves it.
    ''' </summary>
    Private Enum EstadoUbicacion
        Libre = 1
        Ocupado = 2
    End Enum
    ''' <summary>
    ''' Tipo.Aduanado is 0, which is also the default value of _TipoAsociacion.
    ''' </summary>
    Private Enum Tipo
        Aduanado = 0
        ApartadoXSurtido = 1
        SinMovimientoPendiente = 2
        ApartadoParaAsociarAContenedor = 3
    End Enum
    ''' <summary>
    ''' Containers of this type skip the destination check.
    ''' </summary>
    Private Enum TipoContenedor
        Generico = 1
    End Enum
    ''' <summary>
    ''' _DatosConjuntoEnContenedor probes these types in the order PorAsignarUbicacion,
    ''' PorConfirmarUbicacion, Surtido_ApartadoXSurtido.
    ''' </summary>
    Private Enum TipoTarea
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
        Surtido_ApartadoXSurtido = 5
    End Enum
    ''' <summary>
    ''' Placed in IDTipoTransaccion before each history entry is written.
    ''' </summary>
    Private Enum TipoTransaccion
        AsociarAContenedor = 18
        DesasociarAContenedor = 19
    End Enum
End Class
