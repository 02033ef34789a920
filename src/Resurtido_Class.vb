Public Class Resurtido_Class
    Inherits ErrorGenerica_Class

#Region "Variables"
    Private _IDTareaDiscriminar As String
    ''' <summary>
    ''' When set to a non-empty value, _ObtieneTareaConfirmar searches by this container instead of
    ''' by user, and _ModificaContenedor and _CreaNuevoConjunto put every taken conjunto into it.
    ''' When it is Nothing or empty, each taken conjunto becomes its own container, with
    ''' IDContenedor equal to IDConjunto.
    ''' </summary>
    Private _IDContenedor As String

    ''' <summary>
    ''' Both ObtenTareaResurtir overloads copy this into Tarea.CadenaPrioridadReabasto before the
    ''' candidate query runs; this class never parses or checks the string itself.
    ''' </summary>
    Private _CadenaPrioridad As String
    ''' <summary>
    ''' Reloaded from the RellenaPS column of the first ConfiguracionCompania row whenever a
    ''' threshold is evaluated or tasks are purged. "SI" makes the need test stock below Minimo +
    ''' Reordenar; any other value uses the alternative tests described at each threshold.
    ''' </summary>
    Private _RellenaPS As String
    ''' <summary>
    ''' When True, _ObtenTareaResurtir skips the first candidate row. Within this class only the
    ''' first ObtenTareaResurtir overload assigns it, so a value left by that overload stays in
    ''' force for later calls of the second overload on the same instance.
    ''' </summary>
    Private _SiguienteTarea As Boolean

    Public Enum CriterioReabasto
        TodoPasilloSurtido = 0
        PasilloParaSurtidoActual = 1
    End Enum

    ''' <summary>
    ''' Types written by _RegistraTransaccionConjunto: ResurtidoPasilloSurtido on the conjunto stock
    ''' is taken from, CreadoPorResurtidoAPasilloSurtido on a conjunto split off from it, and
    ''' UbicacionPorReabastoAPasillodeSurtido when a conjunto is placed at its destination.
    ''' </summary>
    Private Enum TipoTransaccion
        ResurtidoPasilloSurtido = 20
        CreadoPorResurtidoAPasilloSurtido = 43       'Ajuste de Conjunto a reabastecer a pasillo de surtido
        UbicacionPorReabastoAPasillodeSurtido = 57
    End Enum

    ' Ids of the lookup tables as the SQL of Tarea_Class and DetalleTareaResurtido_Class uses them
    ' for restocking (Tarea type 6; state 4 queued, 5 in process, 8 transfer confirmed).
    Private Enum TiposTareas
        ReabastodelPasillodeSurtido = 6
        ''' <summary>
        ''' Shares the value 6 with ReabastodelPasillodeSurtido, so the Traspaso test in
        ''' _ValidaConjuntoResurtido matches the conjunto links that _ApartaConjunto writes for
        ''' restock tasks.
        ''' </summary>
        Traspaso = 6
    End Enum

    ''' <summary>
    ''' States are compared as numbers: _EliminaTarea and _ApartaParaAnalisis accept any state
    ''' numbered Encolada or lower, so renumbering these values changes which tasks may be deleted
    ''' or claimed for analysis.
    ''' </summary>
    Private Enum EstadosTarea
        Encolada = 4
        EnProceso = 5
        EnAnalisis = 7
        TraspasoConfirmado = 8
    End Enum

    ''' <summary>
    ''' _IniciaDatosTareaResurtido stores Abierto for Armados replenishment and En_Tarea for every
    ''' other replenishment type.
    ''' </summary>
    Private Enum EstadosArmado
        Abierto = 1
        En_Tarea = 2
    End Enum

    ''' <summary>
    ''' Compared with Ubicacion.IDUsoUbicacion to tell a picking-aisle location from general
    ''' storage; this choice decides the piece path in _RegistraResurtido and
    ''' _AsignaProductoResurtido, the state rule in _AfectacionesUbicacion and whether a source row
    ''' suggests a conjunto.
    ''' </summary>
    Private Enum UsoUbicacion
        Almacen = 1
        PasillodeSurtido = 2
    End Enum

    ''' <summary>
    ''' Only a location of this type has its Fila record synchronised by _AfectacionesUbicacion
    ''' after stock leaves it.
    ''' </summary>
    Private Enum TipoUbicacion
        Pasillo = 3
    End Enum

    ''' <summary>
    ''' _AfectacionesUbicacion moves a location from Restringida back to DisponibleReabasto once
    ''' stock has left it; no method in this class sets Restringida.
    ''' </summary>
    Private Enum EstadosUbicacion
        DisponibleReabasto = 1
        Restringida = 2
    End Enum

    ''' <summary>
    ''' Several Select Case blocks test the literals 1, 2 and 3 with trailing comments instead of
    ''' these names, so renumbering here would not carry over to them.
    ''' </summary>
    Private Enum TipoReposicion
        Armados = 1
        Cajas = 2
        Piezas = 3
    End Enum
#End Region

#Region "Propiedades"
    Public Property IDTareaDiscriminar() As String
        Get
            Return (_IDTareaDiscriminar)
        End Get
        Set(ByVal Value As String)
            _IDTareaDiscriminar = Value
        End Set
    End Property

    ''' <summary>
    ''' Contenedor con el que se esta surtiendo. En caso de tomar producto se ubicará en este pallet
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IDContenedor() As String
        Get
            Return (_IDContenedor)
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property

    ''' <summary>
    ''' Cadena con la prioridad de resurtido a buscar
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CadenaPrioridad() As String
        Get
            Return (_CadenaPrioridad)
        End Get
        Set(ByVal Value As String)
            _CadenaPrioridad = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers may set this, but both _RequiereResurtido overloads, _DepuraTareas and both request
    ''' methods reload it from configuration before use, so a value set here never reaches a
    ''' threshold test.
    ''' </summary>
    Public Property RellenaPS() As String
        Get
            Return (_RellenaPS)
        End Get
        Set(ByVal Value As String)
            _RellenaPS = Value
        End Set
    End Property

    Public Property SiguienteTarea() As Boolean
        Get
            Return _SiguienteTarea
        End Get
        Set(ByVal Value As Boolean)
            _SiguienteTarea = Value
        End Set
    End Property
#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Checks a container before its pallets are placed in a picking aisle. The container must
    ''' exist, the user must hold rights for the warehouse and the container's company, it must hold
    ''' at least one pallet, every pallet must belong to a restock task, and no RF session variable
    ''' may hold its id. Failures set only _ErrorStr, never _Err, so callers must rely on the return
    ''' value. Example: 3 pallets with 3 in restock tasks pass; 3 with 2 in tasks fail.
    ''' </summary>
    Private Function _ValidaContenedorAUbicar(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDContenedor As String) As Boolean
        Dim _Contenedor As New Contenedor_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim _CuentaPallet As Integer
        Dim _CuentaPalletTareaReabasto As Integer

        Dim _VarRF As New VariablesRF_Class
        _ValidaContenedorAUbicar = False
        _Contenedor.IDContenedor = _IDContenedor
        _Contenedor.SeleccionaProceso()

        If Not _Contenedor.Err Then

            _UsuarioBodegaCompania.IDBodega = _IDBodega
            _UsuarioBodegaCompania.IDUsuario = _IDUsuario
            _UsuarioBodegaCompania.IDCompania = _Contenedor.IDCompania
            _UsuarioBodegaCompania.SeleccionaProceso()

            If Not _UsuarioBodegaCompania.Err Then
                _Conjunto.IDContenedor = _IDContenedor
                ' Counts pallets in conjuntos carrying this container; zero fails here, unlike
                ' _ValidaContenedor, which accepts an empty container.
                _CuentaPallet = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)

                If _CuentaPallet > 0 Then
                    ' The same object still has IDContenedor set, so the second count is taken
                    ' with both the container and task type 6 filled in, and the two counts must
                    ' be equal to pass.
                    _Conjunto.IDTipoTarea = TiposTareas.ReabastodelPasillodeSurtido
                    _CuentaPalletTareaReabasto = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaTipoTarea, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If _CuentaPallet = _CuentaPalletTareaReabasto Then
                        _ValidaContenedorAUbicar = True
                    Else
                        _ErrorStr = "El contenedor NO esta en proceso de reabasto para pasillo de surtido"
                    End If
                Else
                    _ErrorStr = "No hay pallets asociados al contenedor indicado para ubicar en pasillo de surtido"
                End If

                ' The RF-variable query object gets no IDUsuario here, unlike in
                ' _ValidaContenedor; any matching count above zero rejects the container.
                If _ValidaContenedorAUbicar Then
                    _VarRF.NombreVariable = "IDContenedor"
                    _VarRF.Valor = _IDContenedor
                    If _VarRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorVariableyValor) > 0 Then
                        _ValidaContenedorAUbicar = False
                        _ErrorStr = "El contenedor esta en uso por otro proceso o por otro usuario"
                    End If
                End If
            Else
                _ErrorStr = "No se tiene permisos para la bodega y/o compañia a la que pertenenece el IDContenedor"
            End If
        Else
            _ErrorStr = "No existe el contenedor indicado"
        End If

        _Contenedor = Nothing
        _Conjunto = Nothing
        _UsuarioBodegaCompania = Nothing
        _VarRF = Nothing
    End Function

    ''' <summary>
    ''' Releases a user's restock work: the task, detail and conjunto-task rows are updated in
    ''' DesAsociaReabastoUsuario mode, in that order, on one transaction command, stopping at the
    ''' first failure and copying its error. The final test reads the shared Err, which is not
    ''' cleared on entry, so an error left by an earlier call also leads to a rollback.
    ''' </summary>
    Private Sub _DesAsociaDeUsuario(ByVal _IDUsuario As String)

        Dim _Tarea As New Tarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        ' The transaction exists from here on, so every branch below must reach the Commit or
        ' RollBack at the end.
        Dim _TransaccionDB As Object = TipoTransaccionDB("strConnSQL")

        _Tarea.IDUsuario = _IDUsuario
        _Tarea.Comando = _TransaccionDB.Cmd
        _DetalleTareaResurtido.IDUsuario = _IDUsuario
        _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd

        _ConjuntoTarea.IDUsuario = _IDUsuario
        _ConjuntoTarea.Comando = _TransaccionDB.Cmd

        _Tarea.Modifica(Tarea_Class.TipoModificacion.DesAsociaReabastoUsuario)
        If Not _Tarea.Err Then
            _DetalleTareaResurtido.Modifica(DetalleTareaResurtido_Class.TipoModicacion.DesAsociaReabastoUsuario)
            If Not _DetalleTareaResurtido.Err Then
                ' Reached only after the task and detail updates succeed; a failure at any step
                ' leaves the later rows untouched before the rollback.
                _ConjuntoTarea.Modifica(ConjuntoTarea_Class.TipoModificacion.DesAsociaReabastoUsuario)
                If _ConjuntoTarea.Err Then
                    _Err = _ConjuntoTarea.Err
                    _ErrorStr = _ConjuntoTarea.ErrorStr
                End If
            Else
                _Err = _DetalleTareaResurtido.Err
                _ErrorStr = _DetalleTareaResurtido.ErrorStr
            End If
        Else
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If

        If Not Err Then
            _TransaccionDB.Commit()
        Else
            _TransaccionDB.RollBack()
        End If
        _Tarea = Nothing
        _DetalleTareaResurtido = Nothing
        _ConjuntoTarea = Nothing
    End Sub


    ''' <summary>
    ''' Valida que el contenedor exista, que se tengan permisos para el y su compañia y si esta definido en algun conjunto, 
    ''' valida que ninguna de las tareas asociadas al contenedor no este en proceso o que algún otro usuario tenga control del pallet
    ''' </summary>
    ''' <param name="_IDUsuario"></param>
    ''' <param name="_IDBodega"></param>
    ''' <param name="_IDContenedor"></param>
    ''' <param name="_IdCompania"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function _ValidaContenedor(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDContenedor As String, ByRef _IDCompania As Long) As Boolean
        Dim _Contenedor As New Contenedor_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim _CuentaPallet As Integer
        Dim _CuentaPalletTarea As Integer      'Cuenta de Pallets asociados a tareas pendientes por efectuar

        Dim _VarRF As New VariablesRF_Class
        _ValidaContenedor = False
        _Contenedor.IDContenedor = _IDContenedor
        _Contenedor.SeleccionaProceso()

        If Not _Contenedor.Err Then
            _IDCompania = _Contenedor.IDCompania
            _UsuarioBodegaCompania.IDBodega = _IDBodega
            _UsuarioBodegaCompania.IDUsuario = _IDUsuario
            _UsuarioBodegaCompania.IDCompania = _Contenedor.IDCompania
            _UsuarioBodegaCompania.SeleccionaProceso()

            If Not _UsuarioBodegaCompania.Err Then
                _Conjunto.IDContenedor = _IDContenedor
                _CuentaPallet = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)

                If _CuentaPallet > 0 Then
                    _Conjunto.IDTipoTarea = TiposTareas.ReabastodelPasillodeSurtido
                    _CuentaPalletTarea = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaTipoTarea, Conjunto_Class.TipoCuenta.CuentaPallet)

                    If _CuentaPallet = _CuentaPalletTarea Then
                        _ValidaContenedor = True
                    Else
                        _ErrorStr = "El Contenedor esta en uso por otro proceso"
                    End If
                Else
                    ' No pallets means nothing can be tied to another process, so only the
                    ' RF-variable check remains to reject the container.
                    _ValidaContenedor = True
                End If

                If _ValidaContenedor Then
                    _VarRF.NombreVariable = "IDContenedor"
                    _VarRF.Valor = _IDContenedor
                    _VarRF.IDUsuario = _IDUsuario
                    If _VarRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorVariableyValor) > 0 Then
                        _ValidaContenedor = False
                        _ErrorStr = "El contenedor esta en uso por otro proceso o por otro usuario"
                    End If
                End If
            Else
                _ErrorStr = "No se tiene permisos para la bodega y/o compañia a la que pertenenece el IDContenedor"
            End If
        Else
            _ErrorStr = "No existe el contenedor indicado"
        End If

        _Contenedor = Nothing
        _Conjunto = Nothing
        _UsuarioBodegaCompania = Nothing
        _VarRF = Nothing
    End Function

    ''' <summary>
    ''' Clears both error fields. Only _LiberaYEncola calls it, so every other entry point keeps
    ''' whatever error an earlier call left on the instance.
    ''' </summary>
    Private Sub _IniciaVarError()
        _Err = False
        _ErrorStr = Nothing
    End Sub

    ''' <summary>
    ''' Busca si existe alguna tarea en proceso para el usuario. Regresa la IDTarea
    ''' </summary>
    ''' <remarks></remarks>
    Public Function _ObtieneTareaConfirmar(ByVal _IDUsuario As String, ByRef _IDTarea As String) As Boolean
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class

        _ObtieneTareaConfirmar = False
        If IDContenedor = Nothing Then
            _DetalleTareaResurtido.IDUsuario = _IDUsuario
            _DetalleTareaResurtido.SeleccionaProceso(DetalleTareaResurtido_Class.TipoConsulta.TareasResurtidas)
        Else
            _DetalleTareaResurtido.IDContenedor = Me.IDContenedor
            _DetalleTareaResurtido.SeleccionaProceso(DetalleTareaResurtido_Class.TipoConsulta.TareasResurtidasContenedor)
        End If
        If Not _DetalleTareaResurtido.Err Then

            _IDTarea = _DetalleTareaResurtido.IDTarea
            _ObtieneTareaConfirmar = True
        End If

        _DetalleTareaResurtido = Nothing
    End Function

    ''' <summary>
    ''' Puts a task back in the queue. It clears errors, reads the task and detail, then in one
    ''' transaction sets both to Encolada with no user and stamps the detail's FechaHoraSolicitud
    ''' with the current time. It differs from _LiberaTarea only by that error reset and the new
    ''' request time. No transaction is opened when either read fails.
    ''' </summary>
    Private Sub _LiberaYEncola(ByVal _IDTarea As String)

        Dim _Tarea As New Tarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _TransaccionDB As Object
        _IniciaVarError()

        _Tarea.IDTarea = _IDTarea
        _Tarea.SeleccionaProceso()
        If Not _Tarea.Err Then

            _DetalleTareaResurtido.IDTarea = _IDTarea
            _DetalleTareaResurtido.SeleccionaProceso()
            If Not _DetalleTareaResurtido.Err Then
                _TransaccionDB = TipoTransaccionDB("strConnSQL")
                _Tarea.Comando = _TransaccionDB.Cmd
                _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd

                ' Task and detail are changed on the same command, so they commit together or not
                ' at all.
                _Tarea.IDEstadoTarea = EstadosTarea.Encolada
                _Tarea.IDUsuario = Nothing
                _Tarea.Modifica()
                If Not _Tarea.Err Then
                    _DetalleTareaResurtido.IDEstadoTarea = EstadosTarea.Encolada
                    _DetalleTareaResurtido.IDUsuario = Nothing
                    _DetalleTareaResurtido.FechaHoraSolicitud = Now()
                    _DetalleTareaResurtido.Modifica()
                    If Not _DetalleTareaResurtido.Err Then
                        _TransaccionDB.Commit()
                    Else
                        _TransaccionDB.RollBack()
                        _Err = _DetalleTareaResurtido.Err
                        _ErrorStr = _DetalleTareaResurtido.ErrorStr

                    End If
                Else
                    _TransaccionDB.RollBack()
                    _Err = _Tarea.Err
                    _ErrorStr = _Tarea.ErrorStr
                End If
            Else
                _Err = _DetalleTareaResurtido.Err
                _ErrorStr = _DetalleTareaResurtido.ErrorStr
            End If
        Else
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If
        _Tarea = Nothing
        _DetalleTareaResurtido = Nothing
    End Sub

    ''' <summary>
    ''' Scans the TareaAResurtir query, run with the fields the caller set on _Tarea, for the first
    ''' task that still needs restocking, and reserves it for _Tarea.IDUsuario. Each candidate is
    ''' rechecked by _RequiereResurtido, which deletes tasks no longer needed, so scanning also
    ''' prunes the queue. On success _Tarea.IDTarea holds the chosen id. The loop stops at the first
    ''' success or as soon as Err is set.
    ''' </summary>
    Private Function _ObtenTareaResurtir(ByVal _Tarea As Tarea_Class) As Boolean
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _DataRow As DataRow

        Dim _i As Integer
        Dim _Registros As Integer
        Dim _CantidadRequerida As Double

        _ObtenTareaResurtir = False
        ' Clears the flag but not _ErrorStr, so a message from an earlier call can still be
        ' present after a successful scan.
        _Err = False
        _DataSet = _Tarea.Selecciona(Tarea_Class.TipoConsulta.TareaAResurtir)
        If Not _Tarea.Err Then
            If _DataSet.Tables(0).Rows.Count > 0 Then
                _DataTable = _DataSet.Tables(0)
                _Registros = _DataTable.Rows.Count
                _i = 0
                ' Example: with three rows and SiguienteTarea True, rows 1 and 2 are tried and row
                ' 0 never is; with one row and SiguienteTarea True the loop exits without trying
                ' anything.
                Do While (_i < _Registros) And Not _ObtenTareaResurtir And Not Err
                    If SiguienteTarea And _i = 0 Then
                        _i = 1
                        If _i >= _Registros Then Exit Do
                    End If
                    _DataRow = _DataTable.Rows(_i)
                    ' _CantidadRequerida comes back as Minimo + Reordenar minus the counted stock,
                    ' and _ApartaTarea stores it on the detail. A task that needs restock but has
                    ' no source stock returns False without error and is skipped.
                    If _RequiereResurtido(_DataRow("IDTarea"), _CantidadRequerida) Then
                        If Not Err Then
                            ' A failed reservation sets Err, which ends the loop, so the remaining
                            ' rows are not tried.
                            _ApartaTarea(_DataRow("IDTarea"), _Tarea.IDUsuario, _CantidadRequerida)

                            If Not Err Then
                                _ObtenTareaResurtir = True
                                _Tarea.IDTarea = _DataRow("IDTarea")
                            End If

                        End If
                    End If
                    _i = _i + 1
                Loop

            End If
        End If

        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
    End Function

    ''' <summary>
    ''' Public entry to _EliminaTarea; the second ObtenTareaResurtir overload calls it with the task
    ''' it has just reserved.
    ''' </summary>
    Public Sub EliiminaTarea(ByVal _IDTarea As String)
        _EliminaTarea(_IDTarea)
    End Sub
    ''' <summary>
    ''' Deletes a task only while its detail is in a state numbered Encolada (4) or lower: the
    ''' detail first, then the task, on one transaction. Example: a detail in EnProceso (5) is left
    ''' alone, and the transaction is rolled back with no error set. A missing detail is handled the
    ''' same silent way. Only the delete failures copy the failing object's error.
    ''' </summary>
    Private Sub _EliminaTarea(ByVal _IDTarea As String)
        Dim _Tarea As New Tarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        ' Opened before the read, so every path below has to end in Commit or RollBack.
        Dim _TransaccionDB As Object = TipoTransaccionDB("strConnSQL")

        _Tarea.IDTarea = _IDTarea
        _DetalleTareaResurtido.IDTarea = _IDTarea
        ' This read happens before Comando is pointed at the transaction.
        _DetalleTareaResurtido.SeleccionaProceso()


        If Not _DetalleTareaResurtido.Err Then

            If _DetalleTareaResurtido.IDEstadoTarea <= EstadosTarea.Encolada Then

                _Tarea.Comando = _TransaccionDB.Cmd
                _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd

                _DetalleTareaResurtido.Elimina()
                If Not _DetalleTareaResurtido.Err Then
                    _Tarea.Elimina()
                    If Not _Tarea.Err Then
                        _TransaccionDB.Commit()
                    Else
                        _TransaccionDB.RollBack()
                        _Err = _Tarea.Err
                        _ErrorStr = _Tarea.ErrorStr
                    End If
                Else
                    _TransaccionDB.RollBack()
                    _Err = _DetalleTareaResurtido.Err
                    _ErrorStr = _DetalleTareaResurtido.ErrorStr
                End If

            Else
                _TransaccionDB.RollBack()
            End If
        Else
            _TransaccionDB.RollBack()
        End If
        _Tarea = Nothing
        _DetalleTareaResurtido = Nothing
    End Sub

    ''' <summary>
    ''' Claims a queued task for the purge. Within one transaction it marks the task (ApartaTarea)
    ''' and the detail (Aparta), re-reads both, and moves both to EnAnalisis only if the task is
    ''' Encolada or lower. A task already taken produces the message below. Commit happens only when
    ''' the shared Err is clear, so a stale error from an earlier call also rolls back. Returns True
    ''' only after both state updates succeed.
    ''' </summary>
    Private Function _ApartaParaAnalisis(ByVal _IDTarea As String) As Boolean
        Dim _Tarea As New Tarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _TransaccionDB As Object
        _ApartaParaAnalisis = False
        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        _Tarea.IDTarea = _IDTarea
        _Tarea.Comando = _TransaccionDB.Cmd
        _Tarea.Modifica(Tarea_Class.TipoModificacion.ApartaTarea)
        If Not _Tarea.Err Then
            _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd
            _DetalleTareaResurtido.IDTarea = _IDTarea
            _DetalleTareaResurtido.Modifica(DetalleTareaResurtido_Class.TipoModicacion.Aparta)
            If Not _DetalleTareaResurtido.Err Then
                ' Comando already points at the transaction, so these re-reads go through it, and
                ' the state test sees the rows after this transaction has marked them.
                _Tarea.SeleccionaProceso()
                If Not _Tarea.Err Then
                    _DetalleTareaResurtido.SeleccionaProceso()
                    If Not _DetalleTareaResurtido.Err Then
                        If _Tarea.IDEstadoTarea <= EstadosTarea.Encolada Then
                            _Tarea.IDEstadoTarea = EstadosTarea.EnAnalisis
                            _Tarea.Modifica()
                            If Not _Tarea.Err Then
                                _DetalleTareaResurtido.IDEstadoTarea = EstadosTarea.EnAnalisis
                                _DetalleTareaResurtido.Modifica()
                                If Not _DetalleTareaResurtido.Err Then
                                    _ApartaParaAnalisis = True
                                Else
                                    _Err = _DetalleTareaResurtido.Err
                                    _ErrorStr = _DetalleTareaResurtido.ErrorStr
                                End If

                            Else
                                _Err = _Tarea.Err
                                _ErrorStr = _Tarea.ErrorStr
                            End If

                        Else
                            _Err = True
                            _ErrorStr = "El producto en la ubicación ya está en proceso de resurtido o ya fué resutido por otro usuario"
                        End If
                    Else
                        _Err = _DetalleTareaResurtido.Err
                        _ErrorStr = _DetalleTareaResurtido.ErrorStr

                    End If
                Else
                    _Err = _Tarea.Err
                    _ErrorStr = _Tarea.ErrorStr
                End If
            Else
                _Err = _DetalleTareaResurtido.Err
                _ErrorStr = _DetalleTareaResurtido.ErrorStr
            End If
        Else
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If

        If Not Err Then
            _TransaccionDB.Commit()
        Else
            _TransaccionDB.Rollback()
        End If

        _Tarea = Nothing
        _DetalleTareaResurtido = Nothing
    End Function

    ''' <summary>
    ''' Rechecks whether an existing task's destination still needs stock. It loads the detail and
    ''' the aisle definition for its warehouse, destination, company and product, then counts stock
    ''' present plus stock on its way for the replenishment type. When stock is no longer needed the
    ''' task is deleted. Returns True with _CantidadRequerida only when restock is needed and source
    ''' stock exists. Negative outcomes and lookup failures set no _Err here; only the deletion
    ''' through _EliminaTarea can set it.
    ''' </summary>
    Private Function _RequiereResurtido(ByRef _IDTarea As String, ByRef _CantidadRequerida As Double) As Boolean
        Dim _DBSql As New DBSql_Class
        Dim _DataTable As DataTable
        Dim _PasilloSurtido As New PasilloSurtido_Class
        Dim _Minimo As Boolean
        Dim _Conjunto As New Conjunto_Class
        Dim _Registro As DataRow
        Dim _ExistenciaGeneral As Double
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class

        _DataTable = _DBSql.TablaDB("Select RellenaPS From ConfiguracionCompania")
        ' Reads the first row of ConfiguracionCompania with no company filter; an empty table
        ' makes Rows(0) throw.
        _RellenaPS = _DataTable.Rows(0).Item("RellenaPS")
        _Minimo = False
        _DetalleTareaResurtido.IDTarea = _IDTarea
        _DetalleTareaResurtido.SeleccionaProceso()
        If Not _DetalleTareaResurtido.Err Then
            _ExistenciaGeneral = 0
            _PasilloSurtido.IDBodega = _DetalleTareaResurtido.IDBodega
            _PasilloSurtido.IDUbicacion = _DetalleTareaResurtido.IDUbicacionDestino
            _PasilloSurtido.IDCompania = _DetalleTareaResurtido.IDCompania
            _PasilloSurtido.IDProducto = _DetalleTareaResurtido.IDProducto
            _PasilloSurtido.SeleccionaProceso()
            If Not _PasilloSurtido.Err Then

                _Conjunto.IDBodega = _DetalleTareaResurtido.IDBodega
                _Conjunto.IDUbicacion = _DetalleTareaResurtido.IDUbicacionDestino
                _Conjunto.IDCompania = _DetalleTareaResurtido.IDCompania
                _Conjunto.IDProducto = _DetalleTareaResurtido.IDProducto
                ' Any type other than 1, 2 or 3 leaves the count at 0, so any positive Minimo
                ' reports a need.
                Select Case _PasilloSurtido.IDTipoReposicion

                    Case 1  'Tipo Reposicion(Armados o pallets)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntos, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntosPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                    Case 2  'Tipo Reposicion(Cajas)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajas, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajasPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                    Case 3  'Tipo Reposicion(Piezas)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzas, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzasPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                End Select

                ' Example with Minimo 10 and Reordenar 5: stock 12 needs restock in both modes and
                ' stock 15 in neither. With Reordenar 0 the modes differ at stock 10, where "SI"
                ' tests 10 < 10 (no) and the other mode tests 10 <= 10 (yes).
                If _RellenaPS = "SI" Then
                    _Minimo = (_ExistenciaGeneral < (_PasilloSurtido.Minimo + _PasilloSurtido.Reordenar))
                Else
                    _Minimo = (_ExistenciaGeneral <= _PasilloSurtido.Minimo) Or (_PasilloSurtido.Minimo < _ExistenciaGeneral _
                                                                           And _ExistenciaGeneral < (_PasilloSurtido.Minimo + _PasilloSurtido.Reordenar))
                End If

                If _Minimo Then
                    ' SeleccionaSurtir returns 1 when the ProductoParaResurtir search finds source
                    ' stock for the filters on _Conjunto. Example: Minimo 10, Reordenar 5 and
                    ' stock 6 give a required quantity of 9.
                    If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ProductoParaResurtir, _DataTable, _Registro) = 1 Then
                        _CantidadRequerida = _PasilloSurtido.Minimo + _PasilloSurtido.Reordenar - _ExistenciaGeneral
                        _RequiereResurtido = True
                    Else
                        _ErrorStr = "El producto requiere resurtido pero no hay existencias para reabastecer"
                    End If
                Else
                    _ErrorStr = "El producto no requiere resurtido en este momento"
                    _ErrorStr &= "Se eliminará la tarea: " & _DetalleTareaResurtido.IDTarea
                    ' The task is deleted during the recheck itself, so callers such as
                    ' _ObtenTareaResurtir and _AnalizaTarea may find it gone afterwards.
                    _EliminaTarea(_DetalleTareaResurtido.IDTarea)
                End If

            End If
        End If

        _PasilloSurtido = Nothing
        _DetalleTareaResurtido = Nothing
        _Conjunto = Nothing
        If (Not _DataTable Is Nothing) Then
            _DataTable.Dispose()
        End If
        _DataTable = Nothing
        _Registro = Nothing
    End Function
    ''' <summary>
    ''' Answers the need question for a location and product without a task. It uses the same counts
    ''' as the task recheck, but outside "SI" mode only stock at or below Minimo counts; source
    ''' stock is not checked and nothing is deleted. Example with Minimo 10, Reordenar 5 and stock
    ''' 12: "SI" gives True and the other mode False, whereas the task recheck gives True in both. A
    ''' failed aisle lookup returns False with no error.
    ''' </summary>
    Public Function _RequiereResurtido(ByVal lIDBodega As Long, ByVal lIDUbicacion As Long, ByVal lIDCompania As Long, ByVal sIDProducto As String) As Boolean
        Dim _DBSql As New DBSql_Class
        Dim _DataTable As DataTable
        Dim _PasilloSurtido As New PasilloSurtido_Class
        Dim _Minimo As Boolean
        Dim _Conjunto As New Conjunto_Class
        Dim _ExistenciaGeneral As Double

        _DataTable = _DBSql.TablaDB("Select RellenaPS From ConfiguracionCompania")
        _RellenaPS = _DataTable.Rows(0).Item("RellenaPS")
        _Minimo = False
        _ExistenciaGeneral = 0
        _PasilloSurtido.IDBodega = lIDBodega
        _PasilloSurtido.IDUbicacion = lIDUbicacion
        _PasilloSurtido.IDCompania = lIDCompania
        _PasilloSurtido.IDProducto = sIDProducto
        _PasilloSurtido.SeleccionaProceso()
        If Not _PasilloSurtido.Err Then

            _Conjunto.IDBodega = lIDBodega
            _Conjunto.IDUbicacion = lIDUbicacion
            _Conjunto.IDCompania = lIDCompania
            _Conjunto.IDProducto = sIDProducto
            Select Case _PasilloSurtido.IDTipoReposicion

                Case 1  'Tipo Reposicion(Armados o pallets)
                    _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntos, Conjunto_Class.TipoCuenta.CuentaPallet)
                    _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntosPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                Case 2  'Tipo Reposicion(Cajas)
                    _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajas, Conjunto_Class.TipoCuenta.CuentaPallet)
                    _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajasPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                Case 3  'Tipo Reposicion(Piezas)
                    _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzas, Conjunto_Class.TipoCuenta.CuentaPallet)
                    _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzasPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
            End Select

            If _RellenaPS = "SI" Then
                _Minimo = (_ExistenciaGeneral < (_PasilloSurtido.Minimo + _PasilloSurtido.Reordenar))
            Else
                _Minimo = (_ExistenciaGeneral <= _PasilloSurtido.Minimo)
            End If

        End If

        _PasilloSurtido = Nothing
        _Conjunto = Nothing
        _ExistenciaGeneral = Nothing
        _RequiereResurtido = _Minimo
    End Function
    ''' <summary>
    ''' Purge step for one task: claim it for analysis, recheck the need, then delete it when no
    ''' longer needed or put it back in the queue with no user when it is. _RequiereResurtido also
    ''' returns False without setting Err when no source stock exists or a lookup fails, so those
    ''' tasks take the delete path as well.
    ''' </summary>
    Private Sub _AnalizaTarea(ByVal _IDTarea As String)
        Dim _Tarea As New Tarea_Class
        Dim _Cantidad As Double
        If _ApartaParaAnalisis(_IDTarea) Then
            If Not Err Then
                If Not _RequiereResurtido(_IDTarea, _Cantidad) Then
                    If Not Err Then
                        _EliminaTarea(_IDTarea)
                    End If

                Else
                    If Not Err Then
                        _LiberaTarea(_IDTarea)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' In one transaction, deletes the details selected by EliminaTareasNoRequerida for the
    ''' warehouse and company on Tarea, then the tasks left without details. Resetting _Err first
    ''' makes each call's commit depend only on its own two deletes. The caller's Tarea object keeps
    ''' this transaction's command afterwards.
    ''' </summary>
    Private Sub _EliminaTareasNoPrioritarias(ByVal Tarea As Tarea_Class)
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _TransaccionDB As Object
        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        _DetalleTareaResurtido.IDBodega = Tarea.IDBodega
        _DetalleTareaResurtido.IDCompania = Tarea.IDCompania
        _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd
        _Err = False

        _DetalleTareaResurtido.Elimina(DetalleTareaResurtido_Class.TipoElimina.EliminaTareasNoRequerida)
        ' Details go first, so the EliminaTareasSinDetalle pass can then find the tasks that lost
        ' them.
        If Not _DetalleTareaResurtido.Err Then
            Tarea.Comando = _TransaccionDB.cmd
            Tarea.Elimina(Tarea_Class.TipoElimina.EliminaTareasSinDetalle)
            If Tarea.Err Then
                _Err = True
                _ErrorStr = Tarea.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If
        If Err Then
            _TransaccionDB.rollback()
        Else
            _TransaccionDB.commit()
        End If
        _DetalleTareaResurtido = Nothing
    End Sub
    ''' <summary>
    ''' Runs only when ConfiguracionSistema 1 has DepuraResurtidoConSurtido = "SI", the opposite of
    ''' the value _CreaTareasResurtido requires, so prioritised purging and bulk creation cannot
    ''' both be active. Each warehouse-company pair from BodegasCompanias is purged in its own
    ''' transaction, so a failure rolls back only that pair, and Err afterwards reflects the last
    ''' pair processed.
    ''' </summary>
    Private Sub DepuraTareasPorPrioridad()
        Dim _Tarea As New Tarea_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _DataRow As DataRow
        Dim _i As Integer
        Dim _Registros As Integer
        Dim _ConfiguracionSistema As ConfiguracionSistema_Class
        _ConfiguracionSistema = New ConfiguracionSistema_Class()
        _ConfiguracionSistema.IDSistema = 1
        _ConfiguracionSistema.SeleccionaProceso()
        If Not _ConfiguracionSistema.Err Then
            If _ConfiguracionSistema.DepuraResurtidoConSurtido = "SI" Then
                _DataSet = _Tarea.Selecciona(Tarea_Class.TipoConsulta.BodegasCompanias)
                If Not _Tarea.Err Then
                    If _DataSet.Tables(0).Rows.Count > 0 Then
                        _DataTable = _DataSet.Tables(0)
                        For _i = 0 To _DataTable.Rows.Count - 1
                            _DataRow = _DataTable.Rows(_i)
                            _Tarea.IDBodega = _DataRow("IDBodega")
                            _Tarea.IDCompania = _DataRow("IDCompania")
                            _EliminaTareasNoPrioritarias(_Tarea)
                        Next
                    End If
                End If
            End If
        End If
        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reviews every task from the DepuraResurtido query through _AnalizaTarea, then runs the
    ''' prioritised purge. The RellenaPS read here is reloaded again inside each recheck.
    ''' </summary>
    Private Sub _DepuraTareas()
        Dim _DBSql As New DBSql_Class
        Dim _Tarea As New Tarea_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _DataRow As DataRow
        Dim _i As Integer
        Dim _Registros As Integer

        _DataTable = _DBSql.TablaDB("Select RellenaPS From ConfiguracionCompania")
        _RellenaPS = _DataTable.Rows(0).Item("RellenaPS")
        'Script para depurar tareas
        _DataSet = _Tarea.Selecciona(Tarea_Class.TipoConsulta.DepuraResurtido)
        If Not _Tarea.Err Then
            If _DataSet.Tables(0).Rows.Count > 0 Then
                _DataTable = _DataSet.Tables(0)
                For _i = 0 To _DataTable.Rows.Count - 1
                    _DataRow = _DataTable.Rows(_i)
                    _AnalizaTarea(_DataRow("IDTarea"))
                    ' Clearing _Err after each task keeps one failure from stopping the loop, and
                    ' from rolling back the next task's analysis, which commits only when Err is
                    ' clear.
                    _Err = False
                Next
            End If
        End If
        DepuraTareasPorPrioridad()
        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Deletes the detail and then its task on the caller's transaction without committing, so the
    ''' caller decides Commit or RollBack from Err. A failure copies the failing object's error.
    ''' </summary>
    Private Sub _ActualizaTareaYDetalle(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _TransaccionDB As Object)
        Dim _Tarea As New Tarea_Class
        _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd
        _DetalleTareaResurtido.Elimina()
        If Not _DetalleTareaResurtido.Err Then
            _Tarea.IDTarea = _DetalleTareaResurtido.IDTarea
            _Tarea.Comando = _TransaccionDB.Cmd
            _Tarea.Elimina()
            If _Tarea.Err Then
                _Err = _Tarea.Err
                _ErrorStr = _Tarea.ErrorStr
            End If
        Else
            _Err = _DetalleTareaResurtido.Err
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If
        _Tarea = Nothing
    End Sub

    Private Sub _AfectaUbicaciones(ByVal _UbicacionOrigen As Ubicacion_Class, ByVal _UbicacionDestino As Ubicacion_Class, ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _TransaccionDB As Object)

    End Sub

    ''' <summary>
    ''' Updates the origin location after stock leaves it, on the caller's transaction. An
    ''' aisle-type location has its Fila record refreshed from the remaining pallet count. A
    ''' picking-aisle location in Restringida goes back to DisponibleReabasto. A storage location
    ''' does so only when its counted pallets and conjuntos are below its capacity. The first read
    ''' of the location runs before its Comando is pointed at the transaction.
    ''' </summary>
    Private Sub _AfectacionesUbicacion(ByVal _UbicacionOrigen As Ubicacion_Class, ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByRef _TransaccionDB As Object)
        Dim _Fila As New Fila_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _CuentaPallet As Double
        Dim _Caducidad As Date
        Dim _CtaPallet As Long
        Dim _CtaConjuntos As Long
        'Bloque para actualizar el estado de la ubicación
        'Actualiza estado de la ubicación en caso de ser pasillo
        _UbicacionOrigen.SeleccionaProceso()
        If Not _UbicacionOrigen.Err Then
            _Conjunto.IDBodega = _UbicacionOrigen.IDBodega
            _Conjunto.IDUbicacion = _UbicacionOrigen.IDUbicacion
            _Conjunto.IDCompania = _DetalleTareaResurtido.IDCompania
            _Conjunto.IDProducto = _DetalleTareaResurtido.IDProducto
            _Conjunto.Comando = _TransaccionDB.Cmd
            ' Procesamiento de PASILLO SURTIDO
            'Elimina, actualiza o adiciona a fila según la existencia del producto en la ubicacion
            If _UbicacionOrigen.IDTipoUbicacion = TipoUbicacion.Pasillo Then
                ' Counts conjuntos present plus those on their way for this product; a total of 0
                ' makes _AfectaFila delete the Fila record.
                _CuentaPallet = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntos, Conjunto_Class.TipoCuenta.CuentaPallet)
                _CuentaPallet += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntosPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                _AfectaFila(_UbicacionOrigen, _CuentaPallet, _DetalleTareaResurtido, _TransaccionDB)
            End If

            _UbicacionOrigen.Comando = _TransaccionDB.Cmd
            If _UbicacionOrigen.IDUsoUbicacion = UsoUbicacion.PasillodeSurtido Then
                'Bloque para pasillo a surtir
                If _UbicacionOrigen.IDEstadoUbicacion = EstadosUbicacion.Restringida Then
                    _UbicacionOrigen.IDEstadoUbicacion = EstadosUbicacion.DisponibleReabasto
                    _UbicacionOrigen.Modifica()
                    If _UbicacionOrigen.Err Then
                        _Err = _UbicacionOrigen.Err
                        _ErrorStr = _UbicacionOrigen.ErrorStr
                    End If
                End If
            Else
                ' Procesamiento de ALMACEN NORMAL
                _CtaPallet = CLng(_Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedores, Conjunto_Class.TipoCuenta.CuentaPallet)) + _
                             _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedorPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)

                ' Example with capacity 4: 2 containers, none on their way and 1 conjunto give 3 <
                ' 4, so a Restringida location becomes DisponibleReabasto, while a total of 4
                ' leaves it restricted. Containers and conjuntos are counted with separate options
                ' and simply added.
                _CtaConjuntos = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionConjuntos, Conjunto_Class.TipoCuenta.CuentaPallet)
                _CtaConjuntos += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionConjuntosPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)

                If _CtaPallet + _CtaConjuntos < _UbicacionOrigen.Capacidad And _UbicacionOrigen.IDEstadoUbicacion = EstadosUbicacion.Restringida Then
                    _UbicacionOrigen.IDEstadoUbicacion = EstadosUbicacion.DisponibleReabasto
                    _UbicacionOrigen.Modifica()
                    If _UbicacionOrigen.Err Then
                        _Err = _UbicacionOrigen.Err
                        _ErrorStr = _UbicacionOrigen.ErrorStr
                    End If
                End If
            End If
        Else
            _Err = _UbicacionOrigen.Err
            _ErrorStr = _UbicacionOrigen.ErrorStr

        End If
        'Verifica si tiene conjuntos que el producto requiere : NO los tiene entonces elimina el registro de existencia del producto en localidad de arrastre en fila
        'Verifica si tiene conjuntos que el producto requiere : SI los tiene entonces actualiz el registrode existencia del producto en localidad de arrastre en fila
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Keeps a Fila record for the product at the location while stock remains. A non-zero count
    ''' adds the record when the lookup fails and leaves an existing one unchanged; a zero count
    ''' deletes it. The count arrives as Integer, so the caller's Double is rounded on the way in:
    ''' 0.4 becomes 0 and triggers the delete.
    ''' </summary>
    Private Sub _AfectaFila(ByVal _Ubicacion As Ubicacion_Class, ByVal _CantidadActual As Integer, ByVal _DetalleTareaSurtido As DetalleTareaResurtido_Class, ByRef _TransaccionDB As Object)
        Dim _Fila As New Fila_Class
        _Fila.IDBodega = _Ubicacion.IDBodega
        _Fila.IDUbicacion = _Ubicacion.IDUbicacion
        _Fila.IDCompania = _DetalleTareaSurtido.IDCompania
        _Fila.IDProducto = _DetalleTareaSurtido.IDProducto
        _Fila.Comando = _TransaccionDB.cmd
        If _CantidadActual <> 0 Then
            _Fila.SeleccionaProceso()
            ' A failed lookup is taken to mean the record does not exist yet.
            If _Fila.Err Then
                _Fila.Agrega()
                If _Fila.Err Then
                    _Err = _Fila.Err
                    _ErrorStr = _Fila.ErrorStr
                End If
            End If
        Else
            _Fila.Elimina()
            If _Fila.Err Then
                _Err = _Fila.Err
                _ErrorStr = _Fila.ErrorStr
            End If
        End If
        _Fila = Nothing
    End Sub

    ''' <summary>
    ''' Places one conjunto at the task's destination on the caller's transaction. It reads the
    ''' conjunto and its conjunto-task link, sets warehouse and location from the detail, makes the
    ''' conjunto its own container, and saves. It then deletes the link and logs an
    ''' UbicacionPorReabastoAPasillodeSurtido transaction for the conjunto's whole quantity. Nothing
    ''' is committed here.
    ''' </summary>
    Private Sub _ConfirmaTraspasoConjunto(ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _IDConjunto As String, ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _TransaccionDB As Object)
        Dim _Conjunto As New Conjunto_Class
        Dim _ConjuntoTarea As New ConjuntoTarea_Class


        _Conjunto.IDConjunto = _IDConjunto
        _Conjunto.Comando = _TransaccionDB.Cmd
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _ConjuntoTarea.IDConjunto = _IDConjunto
            _ConjuntoTarea.Comando = _TransaccionDB.Cmd
            _ConjuntoTarea.SeleccionaProceso()
            If Not _ConjuntoTarea.Err Then
                _Conjunto.IDBodega = _DetalleTareaResurtido.IDBodega
                _Conjunto.IDUbicacion = _DetalleTareaResurtido.IDUbicacionDestino
                ' Resetting IDContenedor to the conjunto's own id takes it out of any shared
                ' container it was given by _ModificaContenedor or _CreaNuevoConjunto while
                ' IDContenedor was set.
                If _Conjunto.IDConjunto <> _Conjunto.IDContenedor Then
                    _Conjunto.IDContenedor = _Conjunto.IDConjunto
                End If
                _Conjunto.Modifica()
                If Not _Conjunto.Err Then
                    _ConjuntoTarea.Elimina()
                    If Not _ConjuntoTarea.Err Then
                        _RegistraTransaccionConjunto(_Conjunto, _IDUsuario, _IDRol, _Conjunto.Cantidad, TipoTransaccion.UbicacionPorReabastoAPasillodeSurtido, _TransaccionDB)
                    Else
                        _Err = _ConjuntoTarea.Err
                        _ErrorStr = _ConjuntoTarea.ErrorStr
                    End If

                Else
                    _Err = _Conjunto.Err
                    _ErrorStr = _Conjunto.ErrorStr
                End If
            Else
                _Err = _ConjuntoTarea.Err
                _ErrorStr = _ConjuntoTarea.ErrorStr
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
        _Conjunto = Nothing
        _ConjuntoTarea = Nothing
    End Sub

    ''' <summary>
    ''' Finishes a task. Every conjunto linked to it (ConjuntosTareaResurtido) is placed at the
    ''' destination, then the detail and task are deleted, all on one transaction, so a failure on
    ''' any conjunto undoes the earlier ones. A task with no linked conjuntos is an error and opens
    ''' no transaction. _Err is not cleared on entry, so a leftover error skips the loop and rolls
    ''' back.
    ''' </summary>
    Private Sub _ConfirmaResurtido(ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _IDTarea As String)
        Dim _TransaccionDB As Object
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _DataRow As DataRow
        Dim _i As Integer
        Dim _Registros As Integer

        _DetalleTareaResurtido.IDTarea = _IDTarea
        _DetalleTareaResurtido.SeleccionaProceso()
        If Not _DetalleTareaResurtido.Err Then
            _ConjuntoTarea.IDTarea = _IDTarea
            _DataSet = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.ConjuntosTareaResurtido)
            If Not _ConjuntoTarea.Err Then
                If _DataSet.Tables(0).Rows.Count > 0 Then
                    _TransaccionDB = TipoTransaccionDB("strConnSQL")
                    _DataTable = _DataSet.Tables(0)
                    _Registros = _DataTable.Rows.Count
                    _i = 0
                    ' Example: with five linked conjuntos and a failure on the third, the loop
                    ' stops and the first two placements are rolled back together with the rest.
                    Do While (_i < _Registros) And Not _Err
                        _DataRow = _DataTable.Rows(_i)
                        _ConfirmaTraspasoConjunto(_IDUsuario, _IDRol, _DataRow("IDConjunto"), _DetalleTareaResurtido, _TransaccionDB)
                        _i = _i + 1
                    Loop
                    If Not Err Then
                        'Elimina la tarea y el detalle
                        _ActualizaTareaYDetalle(_DetalleTareaResurtido, _TransaccionDB)
                    End If
                    If Not _Err Then
                        _TransaccionDB.Commit()
                    Else
                        _TransaccionDB.Rollback()
                    End If
                Else
                    _Err = True
                    _ErrorStr = "No existen conjuntos asociados a la tarea"
                End If
            Else
                _Err = _ConjuntoTarea.Err
                _ErrorStr = _ConjuntoTarea.ErrorStr
            End If
        Else
            _Err = _DetalleTareaResurtido.Err
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If
        _ConjuntoTarea = Nothing
        _DetalleTareaResurtido = Nothing
        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Obtine los datos de una Tarea de Resurtido para poder asignarla a un usuario
    ''' </summary>
    ''' <param name="_IDTarea"></param>
    ''' <param name="_DatosResurtir"></param>
    ''' <remarks></remarks>
    Private Sub _ObtieneDatosTarea(ByVal _IDTarea As String, ByVal _DatosResurtir As DatosResurtir_Class)
        Dim _DetalleTareaTraspaso As New DetalleTareaResurtido_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _EstadoCalidad As New EstadoCalidad_Class
        Dim _Producto As New Producto_Class
        Dim _EntidadABC As EntidadABC_Class

        Dim _CantidadPallets As Double
        Dim _Enteros As Double
        Dim _Decimales As Double
        Dim _UnidadXCaja As Double
        Dim _CajaXConjunto As Double
        _DetalleTareaTraspaso.IDTarea = _IDTarea
        _DetalleTareaTraspaso.SeleccionaProceso()
        If Not _DetalleTareaTraspaso.Err Then
            _Conjunto.IDTarea = _IDTarea
            ' The same object, with IDTarea set, is passed to _ObtienePresentacionTarea below for
            ' its ArmadosEnTarea search.
            _CantidadPallets = _Conjunto.TotalTarea()
            If _CantidadPallets > 0 Then
                _EstadoCalidad = New EstadoCalidad_Class
                _EstadoCalidad.IDEstadoCalidad = _DetalleTareaTraspaso.IDEstadoCalidad
                _EstadoCalidad.SeleccionaProceso()
                If Not _EstadoCalidad.Err Then
                    _DatosResurtir.IDEstadoCalidad = _DetalleTareaTraspaso.IDEstadoCalidad
                    _DatosResurtir.NombreEstadoCalidad = _EstadoCalidad.Nombre
                End If
                _Producto = New Producto_Class
                _Producto.IDCompania = _DetalleTareaTraspaso.IDCompania
                _Producto.IDProducto = _DetalleTareaTraspaso.IDProducto
                _Producto.SeleccionaProceso()

                If Not _Producto.Err Then
                    _DatosResurtir.IDProducto = _DetalleTareaTraspaso.IDProducto
                    _DatosResurtir.NombreProducto = _Producto.Nombre
                End If
                If _DetalleTareaTraspaso.IDTipoContenedor <> Nothing Then
                    _EntidadABC = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
                    _EntidadABC.ID = _DetalleTareaTraspaso.IDTipoContenedor
                    _EntidadABC.SeleccionaProceso()
                    _DatosResurtir.IDTipoContenedor = _DetalleTareaTraspaso.IDTipoContenedor

                    If Not _EntidadABC.Err Then
                        _DatosResurtir.NombreTipoContenedor = _EntidadABC.Nombre
                    End If
                End If
                If _DetalleTareaTraspaso.IDTipoLote <> Nothing Then
                    _DatosResurtir.IDTipoLote = _DetalleTareaTraspaso.IDTipoLote
                    _DatosResurtir.Lote = _DetalleTareaTraspaso.Lote
                End If

                If _DetalleTareaTraspaso.UnidadXCaja <> Nothing Then
                    _DatosResurtir.UnidadXCaja = _DetalleTareaTraspaso.UnidadXCaja
                End If
                If _DetalleTareaTraspaso.CajaXConjunto <> Nothing Then
                    _DatosResurtir.CajaXConjunto = _DetalleTareaTraspaso.CajaXConjunto
                End If

                'Asigna la cantidad maxima a surtir 
                _DatosResurtir.CantidadATomar = _CantidadPallets
                _ObtienePresentacionTarea(_UnidadXCaja, _CajaXConjunto, _Conjunto)

                'Calcula piezas a tomar
                _DatosResurtir.CantidadCajas = Fix(_DatosResurtir.CantidadATomar / _UnidadXCaja)
                If _DatosResurtir.CantidadCajas > 0 Then  'hay mas que una caja a tomar se actualizan
                    _DatosResurtir.CantidadPiezas = (_DatosResurtir.CantidadATomar - (_DatosResurtir.CantidadCajas * _UnidadXCaja))
                    _DatosResurtir.UnidadesXCaja = _UnidadXCaja
                Else
                    _DatosResurtir.CantidadCajas = 0
                    _DatosResurtir.CantidadPiezas = 0
                    _DatosResurtir.UnidadesXCaja = 0
                End If

            Else
                _Err = True
                _ErrorStr = "Ya no hay producto disponible en la localidad"
            End If
        Else
            _Err = _DetalleTareaTraspaso.Err
            _ErrorStr = _DetalleTareaTraspaso.ErrorStr
        End If
        _DetalleTareaTraspaso = Nothing
        _Conjunto = Nothing
        _EstadoCalidad = Nothing
        _Producto = Nothing
        _EntidadABC = Nothing

    End Sub

    ''' <summary>
    ''' Takes a piece quantity from conjuntos at a picking-aisle origin, on the caller's
    ''' transaction. It searches conjuntos matching the detail's warehouse, company, product,
    ''' quality, origin, container type, lot, presentation and expiry. It walks the rows, taking
    ''' from each the smaller of the remaining need and the row's quantity. If the rows run out
    ''' first, the rest is left untaken without error; finding no rows at all is an error.
    ''' </summary>
    Private Sub _RegistraResurtidoRestosPasSurt(ByRef _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _IDUsuario As String, ByVal _CantidadTraspaso As Double, ByVal _IDRol As Integer, ByVal _TransaccionDB As Object)
        Dim _Conjunto As New Conjunto_Class
        Dim _CantidadAAsignar As Double
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _i As Integer
        Dim _Registros As Integer
        Dim _Registro As DataRow

        _CantidadAAsignar = _CantidadTraspaso
        _Conjunto.IDBodega = _DetalleTareaResurtido.IDBodega
        _Conjunto.IDCompania = _DetalleTareaResurtido.IDCompania
        _Conjunto.IDProducto = _DetalleTareaResurtido.IDProducto
        _Conjunto.IDEstadoCalidad = _DetalleTareaResurtido.IDEstadoCalidad
        _Conjunto.IDUbicacion = _DetalleTareaResurtido.IDUbicacionOrigen
        _Conjunto.IDTipoContenedor = _DetalleTareaResurtido.IDTipoContenedor

        _Conjunto.CondicionesBusqueda.IDTipoLote = _DetalleTareaResurtido.IDTipoLote
        _Conjunto.CondicionesBusqueda.Lote = _DetalleTareaResurtido.Lote

        _Conjunto.UnidadXCaja = _DetalleTareaResurtido.UnidadXCaja
        _Conjunto.FechaCaducidad = _DetalleTareaResurtido.FechaCaducidad
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoResurtir, _DataTable, _Registro) = 1 Then
            _Registros = _DataTable.Rows.Count
            _i = 0
            _DetalleTareaResurtido.Comando = _TransaccionDB.cmd
            Do While _CantidadTraspaso > 0 And _i < _Registros And Not Err
                _Registro = _DataTable.Rows(_i)
                ' Example: a need of 30 with rows of 12 and 25 takes 12, then 18.
                If _CantidadTraspaso > _Registro("Cantidad") Then
                    _CantidadAAsignar = _Registro("Cantidad")
                Else
                    _CantidadAAsignar = _CantidadTraspaso
                End If
                ' _CantidadAAsignar is passed ByRef and may be lowered to the conjunto's reloaded
                ' quantity, so the subtraction below uses what was actually taken.
                _RegistraTraspasoConjunto(_DetalleTareaResurtido, _IDUsuario, _Registro("IDConjunto"), _IDRol, _CantidadAAsignar, _TransaccionDB)

                If Not Err Then
                    _CantidadTraspaso = _CantidadTraspaso - _CantidadAAsignar
                End If
                _i = _i + 1
            Loop

        Else
            _Err = True
            _ErrorStr = "No hay existencia del producto en la localidad, se asignara una nueva ubicación de donde surtir"

        End If
        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Marks the detail TraspasoConfirmado with the current time on the caller's transaction, then
    ''' copies that state onto the task. The task is read before its Comando is pointed at the
    ''' transaction. The result is Not _Err, so an error present before the call also yields False.
    ''' </summary>
    Private Function _AfectaEstadosTareaYDetalle(ByRef _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByRef _TransaccionDB As Object) As Boolean
        Dim _Tarea As New Tarea_Class
        _DetalleTareaResurtido.Comando = _TransaccionDB.cmd
        _DetalleTareaResurtido.IDEstadoTarea = EstadosTarea.TraspasoConfirmado
        _DetalleTareaResurtido.FechaHoraTraspaso = Now()
        _DetalleTareaResurtido.Modifica()
        If Not _DetalleTareaResurtido.Err Then
            _Tarea.IDTarea = _DetalleTareaResurtido.IDTarea
            _Tarea.SeleccionaProceso()
            If Not _Tarea.Err Then
                _Tarea.Comando = _TransaccionDB.cmd
                _Tarea.IDEstadoTarea = _DetalleTareaResurtido.IDEstadoTarea
                _Tarea.Modifica()
                If _Tarea.Err Then
                    _Err = _Tarea.Err
                    _ErrorStr = _Tarea.ErrorStr
                End If
            Else
                _Err = _Tarea.Err
                _ErrorStr = _Tarea.ErrorStr
            End If

        Else
            _Err = _DetalleTareaResurtido.Err
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If
        _Tarea = Nothing
        _AfectaEstadosTareaYDetalle = Not _Err
    End Function


    ''' <summary>
    ''' Writes one TransConjunto row: a copy of the conjunto's data, stamped with user, role,
    ''' current time, the transaction type and the moved quantity, which may differ from the
    ''' conjunto's own quantity. Returns Not _Err, so in the chained calls of
    ''' _RegistraTraspasoConjunto any earlier failure on the instance stops the later steps.
    ''' </summary>
    Private Function _RegistraTransaccionConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _CantidadTraspaso As Double, ByVal _IDTipoTransaccion As Integer, ByVal _TransaccionDB As Object) As Boolean
        Dim _TransConjunto As New TransConjunto_Class

        _TransConjunto.CopiaConjunto(_Conjunto)
        _TransConjunto.IDUsuario = _IDUsuario
        _TransConjunto.FechaHora = Now
        _TransConjunto.IDTipoTransaccion = _IDTipoTransaccion
        _TransConjunto.Cantidad = _CantidadTraspaso

        _TransConjunto.IDRol = _IDRol
        _TransConjunto.Comando = _TransaccionDB.Cmd
        _TransConjunto.Agrega()

        If _TransConjunto.Err Then
            _Err = _TransConjunto.Err
            _ErrorStr = _TransConjunto.ErrorStr
        End If

        _TransConjunto = Nothing
        _RegistraTransaccionConjunto = Not _Err
    End Function


    ''' <summary>
    ''' Links a conjunto to the task in ConjuntoTarea with task type 6, state TraspasoConfirmado,
    ''' its current location and the detail's destination, user and task. The existing link is read
    ''' first: when that read reports an error the link is inserted, otherwise it is updated. These
    ''' links are what _ConfirmaResurtido later reads and _ConfirmaTraspasoConjunto deletes.
    ''' </summary>
    Private Function _ApartaConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _TransaccionDB As Object) As Boolean
        Dim _ConjuntoEnTarea As New ConjuntoTarea_Class
        _ConjuntoEnTarea.IDConjunto = _Conjunto.IDConjunto
        ' This read runs before Comando is set, so it does not go through the caller's
        ' transaction.
        _ConjuntoEnTarea.SeleccionaProceso()
        _ConjuntoEnTarea.Comando = _TransaccionDB.Cmd
        _ConjuntoEnTarea.IDTipoTarea = TiposTareas.ReabastodelPasillodeSurtido
        _ConjuntoEnTarea.IDBodega = _DetalleTareaResurtido.IDBodega
        _ConjuntoEnTarea.IDUbicacionActual = _Conjunto.IDUbicacion
        _ConjuntoEnTarea.IDUbicacionFinal = _DetalleTareaResurtido.IDUbicacionDestino

        _ConjuntoEnTarea.IDEstadoTarea = EstadosTarea.TraspasoConfirmado
        _ConjuntoEnTarea.IDUsuario = _DetalleTareaResurtido.IDUsuario
        _ConjuntoEnTarea.IDTarea = _DetalleTareaResurtido.IDTarea
        If _ConjuntoEnTarea.Err Then
            _ConjuntoEnTarea.Agrega()
        Else
            _ConjuntoEnTarea.Modifica()
        End If

        If _ConjuntoEnTarea.Err Then
            _Err = _ConjuntoEnTarea.Err
            _ErrorStr = _ConjuntoEnTarea.ErrorStr
        End If
        _ConjuntoEnTarea = Nothing
        _ApartaConjunto = Not Err
    End Function

    ''' <summary>
    ''' Puts a conjunto taken whole into the operator's container when IDContenedor holds a
    ''' non-empty value, or makes it its own container otherwise, saving in ContenedorReabasto mode
    ''' on the caller's transaction. Returns Not Err.
    ''' </summary>
    Private Function _ModificaContenedor(ByVal _Conjunto As Conjunto_Class, ByRef _TransaccionDB As Object) As Boolean

        Dim _ConjuntoAux As New Conjunto_Class

        If Me.IDContenedor <> Nothing Then
            _ConjuntoAux.IDContenedor = Me.IDContenedor
        Else
            _ConjuntoAux.IDContenedor = _Conjunto.IDConjunto
        End If

        _ConjuntoAux.Comando = _TransaccionDB.Cmd
        _ConjuntoAux.IDConjunto = _Conjunto.IDConjunto
        _ConjuntoAux.Modifica(Conjunto_Class.TipoModificacion.ContenedorReabasto)

        If _ConjuntoAux.Err Then
            _Err = _ConjuntoAux.Err
            _ErrorStr = _ConjuntoAux.ErrorStr
        End If

        _ConjuntoAux = Nothing
        _ModificaContenedor = Not Err
    End Function

    ''' <summary>
    ''' Reduces the source conjunto by sending the taken quantity negated in Ajusta mode: taking 4
    ''' sends -4. Runs on the caller's transaction and returns Not Err.
    ''' </summary>
    Private Function _AjustaConjunto(ByVal _IDConjunto As String, ByVal _CantidadTraspaso As Double, ByRef _TransaccionDB As Object) As Boolean
        Dim _ConjuntoAux As New Conjunto_Class

        _ConjuntoAux.Comando = _TransaccionDB.Cmd
        _ConjuntoAux.IDConjunto = _IDConjunto
        _ConjuntoAux.Cantidad = _CantidadTraspaso * -1
        _ConjuntoAux.Modifica(Conjunto_Class.TipoModificacion.Ajusta)
        If _ConjuntoAux.Err Then
            _Err = _ConjuntoAux.Err
            _ErrorStr = _ConjuntoAux.ErrorStr
        End If

        _ConjuntoAux = Nothing
        _AjustaConjunto = Not Err
    End Function


    ''' <summary>
    ''' Splits off the taken quantity. It fills the caller's _ConjuntoAux as a copy of the source
    ''' with the new quantity, a link back to the source id and a fixed observation. It then gives
    ''' it a new id, sets its container and inserts it on the caller's transaction. A failed
    ''' sequence sets the error and inserts nothing. The source's quantity is not changed here;
    ''' _AjustaConjunto does that afterwards.
    ''' </summary>
    Private Sub _CreaNuevoConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _ConjuntoAux As Conjunto_Class, ByVal _CantidadSurtida As Double, ByRef _TransaccionDB As Object)

        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)

        'Crea el conjunto que se va a cortar 
        _ConjuntoAux.Copia(_Conjunto)

        _ConjuntoAux.Cantidad = _CantidadSurtida
        _ConjuntoAux.ConjuntoOrigen = _Conjunto.IDConjunto
        _ConjuntoAux.Observacion = "Creacion de conjunto por resurtido a pasillo de surtido"

        _Secuencia.IDBodega = _Conjunto.IDBodega
        _Secuencia.IDCompania = _Conjunto.IDCompania
        ' Ids come from the sequence for the source's warehouse and company; the value is used
        ' only when GeneraSecuencia reports no error.
        _ConjuntoAux.IDConjunto = _Secuencia.GeneraSecuencia()

        If Not _Secuencia.Err Then
            If Me.IDContenedor <> Nothing Then
                _ConjuntoAux.IDContenedor = Me.IDContenedor
            Else
                _ConjuntoAux.IDContenedor = _ConjuntoAux.IDConjunto
            End If
            _ConjuntoAux.Comando = _TransaccionDB.Cmd

            _ConjuntoAux.Agrega()
            If _ConjuntoAux.Err Then
                _Err = _ConjuntoAux.Err
                _ErrorStr = _ConjuntoAux.ErrorStr
            End If

            ' Assigned after the insert, so it only affects the in-memory object, whose location
            ' _ApartaConjunto then records as the current location.
            _ConjuntoAux.IDUbicacion = _Conjunto.IDUbicacion

        Else
            _Err = _Secuencia.Err
            _ErrorStr = _Secuencia.ErrorStr
        End If
        _Secuencia = Nothing
    End Sub

    ''' <summary>
    ''' Records taking _CantidadATraspasar from one conjunto. When the conjunto holds more, the
    ''' amount is split into a new conjunto, logged on the source, subtracted from it, and the new
    ''' conjunto is linked to the task and logged. Otherwise the conjunto is taken whole: the amount
    ''' is lowered to its quantity and written back to the caller, then it is moved into the
    ''' container, linked and logged. Each step runs only if the previous one succeeded.
    ''' </summary>
    Private Sub _RegistraTraspasoConjunto(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _IDUsuario As String, ByVal _IDConjunto As String, ByVal _IDRol As Integer, ByRef _CantidadATraspasar As Double, ByVal _TransaccionDB As Object)
        Dim _Conjunto As New Conjunto_Class
        Dim _ConjuntoAux As New Conjunto_Class

        _Conjunto.IDConjunto = _IDConjunto
        ' Read without the caller's transaction command, since Comando is never set on _Conjunto
        ' in this method.
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then

            ' Strictly greater: a conjunto holding exactly the amount asked is taken whole rather
            ' than split. Example: 10 on hand and 4 asked splits off 4; 12 asked takes all 10 and
            ' reports 10 back.
            If _Conjunto.Cantidad > _CantidadATraspasar Then

                _CreaNuevoConjunto(_Conjunto, _ConjuntoAux, _CantidadATraspasar, _TransaccionDB)
                'Ajusta el conjunto origen y genera la transaccion
                If Not Err Then
                    If _RegistraTransaccionConjunto(_Conjunto, _IDUsuario, _IDRol, _CantidadATraspasar, TipoTransaccion.ResurtidoPasilloSurtido, _TransaccionDB) Then
                        If _AjustaConjunto(_Conjunto.IDConjunto, _CantidadATraspasar, _TransaccionDB) Then
                            If _ApartaConjunto(_ConjuntoAux, _DetalleTareaResurtido, _TransaccionDB) Then
                                _RegistraTransaccionConjunto(_ConjuntoAux, _IDUsuario, _IDRol, _CantidadATraspasar, TipoTransaccion.CreadoPorResurtidoAPasilloSurtido, _TransaccionDB)
                            End If
                        End If
                    End If
                End If
            Else
                If _Conjunto.Cantidad <= _CantidadATraspasar Then
                    _CantidadATraspasar = _Conjunto.Cantidad
                End If
                ' Verifica si modifica el contenedor del conjunto y agrega a la tabla conjuntoenTarea y verifica que haya sido exitoso en el transaccional
                If _ModificaContenedor(_Conjunto, _TransaccionDB) Then
                    ' Verifica si aparto el conjunto
                    If _ApartaConjunto(_Conjunto, _DetalleTareaResurtido, _TransaccionDB) Then
                        ' Verifica si registro la transaccion del conjunto
                        _RegistraTransaccionConjunto(_Conjunto, _IDUsuario, _IDRol, _CantidadATraspasar, TipoTransaccion.ResurtidoPasilloSurtido, _TransaccionDB)
                    End If
                End If
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr

        End If
        _Conjunto = Nothing
        _ConjuntoAux = Nothing

    End Sub
    ''' <summary>
    ''' Works on a local copy because _RegistraTraspasoConjunto may lower the amount through its
    ''' ByRef parameter; the lowered value is not passed back from here.
    ''' </summary>
    Private Sub _RegistraResurtidoConjunto(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _IDUsuario As String, ByVal _IDConjunto As String, ByVal _CantidadTomada As Double, ByVal _IDRol As Integer, ByVal _TransaccionDB As Object)
        Dim _CantidadATraspasar As Double
        _CantidadATraspasar = _CantidadTomada
        _RegistraTraspasoConjunto(_DetalleTareaResurtido, _IDUsuario, _IDConjunto, _IDRol, _CantidadATraspasar, _TransaccionDB)
    End Sub

    ''' <summary>
    ''' Records what the operator took for a task in one transaction. It loads the detail and origin
    ''' location, then moves stock by replenishment type: boxes from a single conjunto; pieces from
    ''' conjuntos at a picking-aisle origin, or from a single conjunto elsewhere. It marks detail
    ''' and task TraspasoConfirmado, updates the origin location, and commits only if Err is clear.
    ''' For Armados or any other type no stock is moved, but the state and location steps still run.
    ''' </summary>
    Private Sub _RegistraResurtido(ByVal _IDUsuario As String, ByVal _IDTarea As String, ByVal _IDConjunto As String, ByVal _CantidadTomada As Double, ByVal _IDRol As Integer)

        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _TransaccionDB As Object

        _DetalleTareaResurtido.IDTarea = _IDTarea
        _DetalleTareaResurtido.SeleccionaProceso()
        If Not _DetalleTareaResurtido.Err Then
            _Ubicacion.IDBodega = _DetalleTareaResurtido.IDBodega
            _Ubicacion.IDUbicacion = _DetalleTareaResurtido.IDUbicacionOrigen
            _Ubicacion.SeleccionaProceso()
            If Not _Ubicacion.Err Then
                _TransaccionDB = TipoTransaccionDB("strConnSQL")
                Select Case _DetalleTareaResurtido.IDTipoReposicion

                    Case 2  'Tipo Reposicion(Cajas)
                        _RegistraResurtidoConjunto(_DetalleTareaResurtido, _IDUsuario, _IDConjunto, _CantidadTomada, _IDRol, _TransaccionDB)

                    Case 3  'Tipo Reposicion(Piezas)
                        ' Pieces taken at a picking-aisle origin may span several conjuntos, so
                        ' they go through the row-walking method; from any other origin the
                        ' operator's chosen conjunto is used.
                        If _Ubicacion.IDUsoUbicacion = UsoUbicacion.PasillodeSurtido Then
                            _RegistraResurtidoRestosPasSurt(_DetalleTareaResurtido, _IDUsuario, _CantidadTomada, _IDRol, _TransaccionDB)
                        Else
                            _RegistraResurtidoConjunto(_DetalleTareaResurtido, _IDUsuario, _IDConjunto, _CantidadTomada, _IDRol, _TransaccionDB)
                        End If
                End Select

                ' Each later step checks the shared Err, so the first failure skips the rest and
                ' leads to the rollback below.
                If Not Err Then
                    _AfectaEstadosTareaYDetalle(_DetalleTareaResurtido, _TransaccionDB)
                End If

                If Not Err Then
                    ' Verificar si elimina localidad de arrastre
                    _AfectacionesUbicacion(_Ubicacion, _DetalleTareaResurtido, _TransaccionDB)
                End If

                If Not Err Then
                    _TransaccionDB.Commit()
                Else
                    _TransaccionDB.RollBack()
                End If
            Else
                ' Read failures set _Err to True and copy the message; no transaction has been
                ' opened at this point.
                _Err = True
                _ErrorStr = _Ubicacion.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If
        _DetalleTareaResurtido = Nothing
        _Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Checks that the conjunto the operator scanned fits the task. The checks run in order, and
    ''' each later one runs only while the result is still True, so _ErrorStr holds the first
    ''' mismatch. Mismatches set only _ErrorStr; _Err is set only when the detail or conjunto cannot
    ''' be read.
    ''' </summary>
    Private Function _ValidaConjuntoResurtido(ByVal _IDTarea As String, ByVal _IDConjunto As String) As Boolean

        Dim _Conjunto As New Conjunto_Class
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class

        _ValidaConjuntoResurtido = True

        _DetalleTareaResurtido.IDTarea = _IDTarea
        _DetalleTareaResurtido.SeleccionaProceso()
        If Not _DetalleTareaResurtido.Err Then
            _Conjunto.IDConjunto = _IDConjunto
            _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            ' Warehouse, company, product, quality and origin location must all match. The
            ' optional attributes after that are checked only when the detail holds a value; a
            ' numeric 0 or an empty string compares equal to Nothing in VB, so those count as
            ' unset.
            If Not _Conjunto.Err Then
                'Verifica que tenga la misma bodega, compania, producto, estadocalidad
                'estado del producto, ubicacion origen
                If Not (_DetalleTareaResurtido.IDBodega = _Conjunto.IDBodega) Or _
                   Not (_DetalleTareaResurtido.IDCompania = _Conjunto.IDCompania) Or _
                   Not (_DetalleTareaResurtido.IDProducto = _Conjunto.IDProducto) Or _
                   Not (_DetalleTareaResurtido.IDEstadoCalidad = _Conjunto.IDEstadoCalidad) Or _
                   Not (_DetalleTareaResurtido.IDUbicacionOrigen = _Conjunto.IDUbicacion) Then

                    _ValidaConjuntoResurtido = False
                    _ErrorStr = "El conjunto indicado no coincide con la bodega, la compañia, el producto, estado de calidad,"
                    _ErrorStr &= " o ubicación indicados para el surtido "

                End If

                If _ValidaConjuntoResurtido Then
                    If _DetalleTareaResurtido.IDTipoContenedor <> Nothing Then
                        _ValidaConjuntoResurtido = _DetalleTareaResurtido.IDTipoContenedor = _Conjunto.IDTipoContenedor
                        If Not _ValidaConjuntoResurtido Then
                            _ErrorStr = "El tipo contenedor del conjunto no es el indicado para surtido"
                        End If
                    End If
                End If

                'Verifica presentación
                If _ValidaConjuntoResurtido Then
                    If _DetalleTareaResurtido.UnidadXCaja <> Nothing Then
                        _ValidaConjuntoResurtido = _DetalleTareaResurtido.UnidadXCaja = _Conjunto.UnidadXCaja
                        If Not _ValidaConjuntoResurtido Then
                            _ErrorStr = "El armado del conjunto no es el indicado para el surtido"
                        End If
                    End If
                End If
                If _ValidaConjuntoResurtido Then
                    If _DetalleTareaResurtido.CajaXConjunto <> Nothing Then
                        _ValidaConjuntoResurtido = _DetalleTareaResurtido.CajaXConjunto = _Conjunto.CajaXConjunto
                        If Not _ValidaConjuntoResurtido Then
                            _ErrorStr = "El armado del conjunto no es el indicado para el surtido"
                        End If
                    End If
                End If

                'Verifica lote
                If _ValidaConjuntoResurtido Then
                    ' The lot type is matched case-insensitively to one of three Conjunto lot
                    ' fields, and an unknown type leaves the result True. _ComplementaResurtido
                    ' stores "LoteInterno", which lands in the first case.
                    If _DetalleTareaResurtido.IDTipoLote <> Nothing And _DetalleTareaResurtido.Lote <> Nothing Then
                        Select Case _DetalleTareaResurtido.IDTipoLote.ToUpper
                            Case "LOTEINTERNO"
                                _ValidaConjuntoResurtido = _DetalleTareaResurtido.Lote = _Conjunto.LoteInterno
                            Case "LOTEPROVEEDOR"
                                _ValidaConjuntoResurtido = _DetalleTareaResurtido.Lote = _Conjunto.LoteProveedor
                            Case "LOTEFABRICANTE"
                                _ValidaConjuntoResurtido = _DetalleTareaResurtido.Lote = _Conjunto.LoteFabricante
                        End Select
                        If Not _ValidaConjuntoResurtido Then
                            _ErrorStr = "El lote no es el indicado para el surtido"
                        End If
                    End If
                End If

                If _ValidaConjuntoResurtido Then
                    _ConjuntoTarea.IDConjunto = _IDConjunto
                    _ConjuntoTarea.SeleccionaProceso()
                    If Not _ConjuntoTarea.Err Then
                        ' A conjunto with no ConjuntoTarea row passes, since the lookup error
                        ' skips this test; one with a row must be linked to a type-6 task that is
                        ' still Encolada.
                        If Not ((_ConjuntoTarea.IDTipoTarea = TiposTareas.Traspaso) And (_ConjuntoTarea.IDEstadoTarea = EstadosTarea.Encolada)) Then
                            _ValidaConjuntoResurtido = False
                            _ErrorStr = "El conjunto indicado no puede surtirse porque esta pendiente de otro proceso"
                        End If
                    End If
                End If
            Else
                _ValidaConjuntoResurtido = False
                _Err = _Conjunto.Err
                _ErrorStr = "El conjunto indicado no existe en el sistema"
            End If
        Else
            _ValidaConjuntoResurtido = False
            _Err = _DetalleTareaResurtido.Err
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If

        _Conjunto = Nothing
        _ConjuntoTarea = Nothing
        _DetalleTareaResurtido = Nothing
    End Function

    ''' <summary>
    ''' Obtiene la presentación de la Tarea de Traspaso seleccionada
    ''' </summary>
    ''' <param name="_UnidadesXCaja"></param>
    ''' <param name="_CajasXConjunto"></param>
    ''' <param name="_Conjunto"></param>
    ''' <remarks></remarks>
    Private Sub _ObtienePresentacionTarea(ByRef _UnidadesXCaja As Double, ByRef _CajasXConjunto As Integer, ByRef _Conjunto As Conjunto_Class)
        Dim _DataTable As DataTable
        Dim _Registro As DataRow

        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ArmadosEnTarea, _DataTable, _Registro) = 1 Then
            _UnidadesXCaja = _Registro("UnidadXCaja")
            _CajasXConjunto = _Registro("CajaXConjunto")
        Else
            'No hay existencia del producto para surtir
            _UnidadesXCaja = 1
            _CajasXConjunto = 1
        End If
    End Sub

    ''' <summary>
    ''' Same as _ObtienePresentacionTarea but reads the ArmadosEnPasilloSurt search, giving the
    ''' presentation of what is at the location now, for _AsignaProductoRestosPasSurt.
    ''' </summary>
    Private Sub _ObtienePresentacionActual(ByRef _UnidadesXCaja As Double, ByRef _CajasXConjunto As Integer, ByRef _Conjunto As Conjunto_Class)
        Dim _DataTable As DataTable
        Dim _Registro As DataRow

        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ArmadosEnPasilloSurt, _DataTable, _Registro) = 1 Then
            _UnidadesXCaja = _Registro("UnidadXCaja")
            _CajasXConjunto = _Registro("CajaXConjunto")
        Else
            'No hay existencia del producto para surtir
            _UnidadesXCaja = 1
            _CajasXConjunto = 1
        End If
    End Sub

    ''' <summary>
    ''' Fills the operator's view from the detail and the chosen source row: names come from the
    ''' row, ids from the detail. The criterion, product and unit lookups are not error-checked. The
    ''' amount to take is then capped by what the row holds, in boxes or in units depending on the
    ''' replenishment type.
    ''' </summary>
    Private Sub _ActualizaAsignacionProducto(ByRef _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _Registro As DataRow, ByRef _DatosResurtir As DatosResurtir_Class)
        Dim _Producto As New Producto_Class
        Dim _UnidadProducto As New UnidadProducto_Class
        Dim _CriterioSurtido As New CriterioSurtido_Class

        'Verifica si debe tomar piezas o cajas
        _CriterioSurtido.IDCompania = _DetalleTareaResurtido.IDCompania
        _CriterioSurtido.IDProducto = _DetalleTareaResurtido.IDProducto
        _CriterioSurtido.SeleccionaProceso()

        _DatosResurtir.SurtidoConCajas = _CriterioSurtido.SurtidoConCajas
        _DatosResurtir.IDTipoReposicion = _DetalleTareaResurtido.IDTipoReposicion
        _Producto.IDCompania = _DetalleTareaResurtido.IDCompania
        _Producto.IDProducto = _DetalleTareaResurtido.IDProducto
        _Producto.SeleccionaProceso()

        _UnidadProducto.IDUnidadProducto = _Producto.IDUnidadProducto
        _UnidadProducto.SeleccionaProceso()

        _DatosResurtir.IDProducto = _DetalleTareaResurtido.IDProducto
        _DatosResurtir.NombreProducto = _Registro("NombreProducto")

        _DatosResurtir.IDEstadoCalidad = _DetalleTareaResurtido.IDEstadoCalidad
        _DatosResurtir.NombreEstadoCalidad = _Registro("NombreEstadoCalidad")

        If Not _DetalleTareaResurtido.IDTipoContenedor = Nothing Then
            _DatosResurtir.IDTipoContenedor = _DetalleTareaResurtido.IDTipoContenedor
            _DatosResurtir.NombreTipoContenedor = _Registro("NombreTipoContenedor")
        End If
        If _DetalleTareaResurtido.IDTipoLote <> Nothing Then
            _DatosResurtir.IDTipoLote = _DetalleTareaResurtido.IDTipoLote
            _DatosResurtir.Lote = _DetalleTareaResurtido.Lote
        End If

        If _DetalleTareaResurtido.UnidadXCaja <> Nothing Then
            _DatosResurtir.UnidadXCaja = _DetalleTareaResurtido.UnidadXCaja
        End If
        If _DetalleTareaResurtido.CajaXConjunto <> Nothing Then
            _DatosResurtir.CajaXConjunto = _DetalleTareaResurtido.CajaXConjunto
        End If

        ' Only general-storage rows suggest a conjunto id; for a picking-aisle row IDConjunto is
        ' left as it already was on _DatosResurtir.
        If _Registro("IDUsoUbicacion") = UsoUbicacion.Almacen Then
            _DatosResurtir.IDConjunto = _Registro("IDConjunto")
        End If
        'Asigna la cantidad maxima a surtir 
        If _DetalleTareaResurtido.IDTipoReposicion = TipoReposicion.Cajas Then
            If _UnidadProducto.FactorSalidaAlmacen > 1 Then
                _DatosResurtir.FactorConversionCantidad = _UnidadProducto.FactorSalidaAlmacen
            Else 'Caja
                _DatosResurtir.FactorConversionCantidad = _Registro("UnidadXCaja")
            End If
            _DatosResurtir.UnidadCantidad = _UnidadProducto.IDUnidadMedidaSalida
            _DatosResurtir.CantidadATomar = _DetalleTareaResurtido.Cantidad

            Dim iCantidadCajas As Integer = Fix((_Registro("Cantidad") / _DatosResurtir.FactorConversionCantidad))
            If iCantidadCajas > 0 Then  'hay mas que una caja a tomar se actualizan
                If _DatosResurtir.CantidadATomar > iCantidadCajas Then
                    _DatosResurtir.CantidadATomar = iCantidadCajas
                End If
            Else
                _Err = True
                _ErrorStr = "La cantidad del pallet es menos de una caja. Se debe ajustar el pallet a multiplos de la unidad de medida para el producto "
                _ErrorStr &= _Producto.IDProducto & " " & _Producto.Nombre
            End If



        Else
            ' Every other type takes units one to one, capped at the row's quantity: 40 asked from
            ' a row of 25 gives 25.
            _DatosResurtir.FactorConversionCantidad = 1
            _DatosResurtir.UnidadCantidad = _UnidadProducto.IDUnidadMedidaSalida
            _DatosResurtir.CantidadATomar = _DetalleTareaResurtido.Cantidad
            If _DatosResurtir.CantidadATomar > _Registro("Cantidad") Then
                _DatosResurtir.CantidadATomar = _Registro("Cantidad")
            End If
        End If


        ' Pieces are also shown as boxes plus pieces using the row's UnidadXCaja: 30 at 12 per box
        ' gives 2 boxes and 6 pieces. Under 12 zeroes the three fields while CantidadATomar is
        ' kept.
        If _DetalleTareaResurtido.IDTipoReposicion = TipoReposicion.Piezas Then
            _DatosResurtir.CantidadCajas = Fix((_DatosResurtir.CantidadATomar / _Registro("UnidadXCaja")))
            If _DatosResurtir.CantidadCajas > 0 Then  'hay mas que una caja a tomar se actualizan
                _DatosResurtir.CantidadPiezas = (_DatosResurtir.CantidadATomar - (_DatosResurtir.CantidadCajas * _Registro("UnidadXCaja")))
                _DatosResurtir.UnidadesXCaja = _Registro("UnidadXCaja")
            Else
                _DatosResurtir.CantidadCajas = 0
                _DatosResurtir.CantidadPiezas = 0
                _DatosResurtir.UnidadesXCaja = 0
            End If

        End If
        _Producto = Nothing
        _UnidadProducto = Nothing
        _CriterioSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Proposes a piece take at a picking-aisle origin, using the quantity available there
    ''' (DisponibleLocalidad) and the presentation currently on hand. Name lookups that fail are
    ''' ignored. Example: a detail of 40 with 25 available gives 25 to take, shown at 12 per box as
    ''' 2 boxes and 1 piece. Nothing available is an error.
    ''' </summary>
    Public Sub _AsignaProductoRestosPasSurt(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _Conjunto As Conjunto_Class, ByRef _DatosResurtir As DatosResurtir_Class)
        Dim _Existencia As Double
        Dim _EstadoCalidad As EstadoCalidad_Class
        Dim _EntidadABC As EntidadABC_Class
        Dim _Producto As Producto_Class
        Dim _UnidadesXCaja As Double
        Dim _CajasXConjunto As Integer
        _Existencia = _Conjunto.DisponibleLocalidad()
        If _Existencia > 0 Then
            _EstadoCalidad = New EstadoCalidad_Class
            _EstadoCalidad.IDEstadoCalidad = _DetalleTareaResurtido.IDEstadoCalidad
            _EstadoCalidad.SeleccionaProceso()
            If Not _EstadoCalidad.Err Then
                _DatosResurtir.IDEstadoCalidad = _DetalleTareaResurtido.IDEstadoCalidad
                _DatosResurtir.NombreEstadoCalidad = _EstadoCalidad.Nombre
            End If
            _Producto = New Producto_Class
            _Producto.IDCompania = _DetalleTareaResurtido.IDCompania
            _Producto.IDProducto = _DetalleTareaResurtido.IDProducto
            _Producto.SeleccionaProceso()

            If Not _Producto.Err Then
                _DatosResurtir.IDProducto = _DetalleTareaResurtido.IDProducto
                _DatosResurtir.NombreProducto = _Producto.Nombre
            End If
            If _DetalleTareaResurtido.IDTipoContenedor <> Nothing Then
                _EntidadABC = New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
                _EntidadABC.ID = _DetalleTareaResurtido.IDTipoContenedor
                _EntidadABC.SeleccionaProceso()
                _DatosResurtir.IDTipoContenedor = _DetalleTareaResurtido.IDTipoContenedor

                If Not _EntidadABC.Err Then
                    _DatosResurtir.NombreTipoContenedor = _EntidadABC.Nombre
                End If
            End If
            If _DetalleTareaResurtido.IDTipoLote <> Nothing Then
                _DatosResurtir.IDTipoLote = _DetalleTareaResurtido.IDTipoLote
                _DatosResurtir.Lote = _DetalleTareaResurtido.Lote
            End If

            If _DetalleTareaResurtido.UnidadXCaja <> Nothing Then
                _DatosResurtir.UnidadXCaja = _DetalleTareaResurtido.UnidadXCaja
            End If
            If _DetalleTareaResurtido.CajaXConjunto <> Nothing Then
                _DatosResurtir.CajaXConjunto = _DetalleTareaResurtido.CajaXConjunto
            End If

            If _DetalleTareaResurtido.Cantidad > _Existencia Then
                _DatosResurtir.CantidadATomar = _Existencia

            Else
                _DatosResurtir.CantidadATomar = _DetalleTareaResurtido.Cantidad

            End If

            _ObtienePresentacionActual(_UnidadesXCaja, _CajasXConjunto, _Conjunto)
            _DatosResurtir.CantidadCajas = Fix((_DatosResurtir.CantidadATomar / _UnidadesXCaja))

            If _DatosResurtir.CantidadCajas > 0 Then  'hay mas que una caja a tomar se actualizan

                _DatosResurtir.CantidadPiezas = (_DatosResurtir.CantidadATomar - (_DatosResurtir.CantidadCajas * _UnidadesXCaja))
                _DatosResurtir.UnidadesXCaja = _UnidadesXCaja
            Else
                _DatosResurtir.CantidadCajas = 0
                _DatosResurtir.CantidadPiezas = 0
                _DatosResurtir.UnidadesXCaja = 0
            End If
        Else
            _Err = True
            _ErrorStr = "Ya no hay producto disponible en la localidad"
        End If


        _EstadoCalidad = Nothing
        _EntidadABC = Nothing
        _Producto = Nothing
    End Sub

    ''' <summary>
    ''' Proposes a source conjunto in general storage. The ResurtirGeneral search is ordered by the
    ''' company's rotation rule: PEPS by position then internal lot, UEPS by internal lot
    ''' descending, FEFO by expiry, anything else as PEPS. The view is filled from the first row. No
    ''' row, or no company configuration, is an error. These orders differ from those
    ''' _BuscaEnAlmGeneral uses for the same rule names.
    ''' </summary>
    Public Sub _AsignaProductoAlmGral(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _Conjunto As Conjunto_Class, ByRef _DatosResurtir As DatosResurtir_Class)
        Dim _dtConjuntos As DataTable
        Dim _drConjunto As DataRow
        Dim _ConfiguracionCompania As New ConfiguracionCompania_Class
        Dim _BuscaConjunto As Boolean = False

        _ConfiguracionCompania.IDCompania = _Conjunto.IDCompania
        _ConfiguracionCompania.SeleccionaProceso()

        If Not _ConfiguracionCompania.Err Then

            Select Case _ConfiguracionCompania.TipoRotacion
                Case "PEPS"
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.Posicion ASC, C.LoteInterno ASC"
                Case "UEPS"
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno DESC, C.Posicion ASC"
                Case "FEFO"
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC"
                Case Else
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.Posicion ASC, C.LoteInterno ASC"
            End Select

            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ResurtirGeneral, _dtConjuntos, _drConjunto) = 1 Then
                _BuscaConjunto = True
                _ActualizaAsignacionProducto(_DetalleTareaResurtido, _drConjunto, _DatosResurtir)
            End If

            If Not _BuscaConjunto Then
                _Err = True
                _ErrorStr = "Ya no hay producto disponible en la localidad"
            End If
        Else
            _Err = True
            _ErrorStr = _ConfiguracionCompania.ErrorStr
        End If

        _ConfiguracionCompania = Nothing
    End Sub

    ''' <summary>
    ''' Prepares the operator's take. It builds the search filters on one Conjunto from the detail,
    ''' including the operator as IDUsuario, reads the origin location and dispatches by
    ''' replenishment type. Armados and unknown types fill nothing and set no error, while read
    ''' failures set _Err.
    ''' </summary>
    Public Sub _AsignaProductoResurtido(ByVal _IDUsuario As String, ByVal _IDTarea As String, ByRef _DatosResurtir As DatosResurtir_Class)
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _Ubicacion As New Ubicacion_Class
        _DetalleTareaResurtido.IDTarea = _IDTarea
        _DetalleTareaResurtido.SeleccionaProceso()

        If Not _DetalleTareaResurtido.Err Then
            'Diferente DepuraReabasto
            _Conjunto.IDBodega = _DetalleTareaResurtido.IDBodega
            _Conjunto.IDCompania = _DetalleTareaResurtido.IDCompania
            _Conjunto.IDProducto = _DetalleTareaResurtido.IDProducto
            _Conjunto.IDEstadoCalidad = _DetalleTareaResurtido.IDEstadoCalidad
            _Conjunto.CondicionesBusqueda.Lote = _DetalleTareaResurtido.Lote
            _Conjunto.CondicionesBusqueda.IDTipoLote = _DetalleTareaResurtido.IDTipoLote
            _Conjunto.IDTipoContenedor = _DetalleTareaResurtido.IDTipoContenedor
            _Conjunto.UnidadXCaja = _DetalleTareaResurtido.UnidadXCaja
            _Conjunto.IDUbicacion = _DetalleTareaResurtido.IDUbicacionOrigen
            _Conjunto.FechaCaducidad = _DetalleTareaResurtido.FechaCaducidad
            _Conjunto.CondicionesBusqueda.IDUsuario = _IDUsuario
            _Ubicacion.IDUbicacion = _DetalleTareaResurtido.IDUbicacionOrigen
            _Ubicacion.IDBodega = _DetalleTareaResurtido.IDBodega
            _Ubicacion.SeleccionaProceso()
            If Not _Ubicacion.Err Then

                Select Case _DetalleTareaResurtido.IDTipoReposicion

                    Case 2  'Tipo Reposicion(Cajas)
                        _AsignaProductoAlmGral(_DetalleTareaResurtido, _Conjunto, _DatosResurtir)
                    Case 3  'Tipo Reposicion(Piezas)
                        If _Ubicacion.IDUsoUbicacion = UsoUbicacion.PasillodeSurtido Then
                            _AsignaProductoRestosPasSurt(_DetalleTareaResurtido, _Conjunto, _DatosResurtir)
                        Else
                            _AsignaProductoAlmGral(_DetalleTareaResurtido, _Conjunto, _DatosResurtir)
                        End If
                End Select
            Else
                _Err = True
                _ErrorStr = _Ubicacion.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If

        _DetalleTareaResurtido = Nothing
        _Conjunto = Nothing
        _Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Returns a task to the queue: in one transaction both the task and its detail become Encolada
    ''' with no user. The request time and any existing error are left as they were. _AnalizaTarea
    ''' uses it for tasks that still need restocking.
    ''' </summary>
    Private Sub _LiberaTarea(ByVal _IDTarea As String)

        Dim _Tarea As New Tarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _TransaccionDB As Object
        _Tarea.IDTarea = _IDTarea
        _Tarea.SeleccionaProceso()
        If Not _Tarea.Err Then

            _DetalleTareaResurtido.IDTarea = _IDTarea
            _DetalleTareaResurtido.SeleccionaProceso()
            If Not _DetalleTareaResurtido.Err Then
                _TransaccionDB = TipoTransaccionDB("strConnSQL")
                _Tarea.Comando = _TransaccionDB.Cmd
                _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd

                _Tarea.IDEstadoTarea = EstadosTarea.Encolada
                _Tarea.IDUsuario = Nothing
                _Tarea.Modifica()
                If Not _Tarea.Err Then
                    _DetalleTareaResurtido.IDEstadoTarea = EstadosTarea.Encolada
                    _DetalleTareaResurtido.IDUsuario = Nothing
                    _DetalleTareaResurtido.Modifica()
                    If Not _DetalleTareaResurtido.Err Then
                        _TransaccionDB.Commit()
                    Else
                        _TransaccionDB.RollBack()
                        _Err = _DetalleTareaResurtido.Err
                        _ErrorStr = _DetalleTareaResurtido.ErrorStr

                    End If
                Else
                    _TransaccionDB.RollBack()
                    _Err = _Tarea.Err
                    _ErrorStr = _Tarea.ErrorStr
                End If
            Else
                _Err = _DetalleTareaResurtido.Err
                _ErrorStr = _DetalleTareaResurtido.ErrorStr

            End If
        Else
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If
        _Tarea = Nothing
        _DetalleTareaResurtido = Nothing
    End Sub

    ''' <summary>
    ''' Looks for the piece task's source in a box picking aisle, in three tiers on the shared
    ''' _Conjunto. Available, unblocked stock becomes the new origin. Otherwise unavailable but
    ''' unblocked stock, and then blocked stock, each produce an explanatory error. If none of these
    ''' is found, a not-found error is set. Every tier after the first sets _Err, and that is what
    ''' makes _ProcesaTareaPiezas fall back to general storage.
    ''' </summary>
    Private Sub _SurteDePasilloCajas(ByRef _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByRef _Conjunto As Conjunto_Class)
        Dim _Encontro As Boolean
        Dim _DataTable As DataTable
        Dim _Registro As DataRow
        Dim _ErrorTmp As String

        ' DisponibleSurtido keeps the last value set in this method when _ProcesaTareaPiezas falls
        ' back, since _BuscaEnAlmGeneral replaces only the order, use and blocking conditions.
        _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC"


        _Conjunto.CondicionesBusqueda.DisponibleSurtido = "SI"
        _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoResurtir, _DataTable, _Registro) = 1 Then
            _Encontro = True
            _ActualizaResurtirTarea(_DetalleTareaResurtido, _Conjunto, _DataTable, _Registro)
        End If

        If Not _Encontro Then
            _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
            _Conjunto.CondicionesBusqueda.DisponibleSurtido = "NO"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoSinApartar, _DataTable, _Registro) = 1 Then
                _Encontro = True
                'Se bloquea para analizar resurtido
                _ErrorTmp = "Se requiere terminar de resurtir pasillo de surtido cajas para tomar de ahi el producto"
                _ErrorTmp &= " para resurtir la ubicacion " & _DetalleTareaResurtido.IDUbicacionDestino.ToString
                _ErrorTmp &= " con el producto " & _DetalleTareaResurtido.IDProducto
                _Err = True
                _ErrorStr = _ErrorTmp
            End If
        End If

        If Not _Encontro Then
            _Conjunto.CondicionesBusqueda.DisponibleSurtido = Nothing
            _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnPasilloSurtidoSinApartar, _DataTable, _Registro) = 1 Then
                _Encontro = True
                'Se bloquea para analizar resurtido
                _ErrorTmp = "Hay existencia del producto en pasillo de surtido en localidades bloqueadas"
                _ErrorTmp &= " para resurtir la ubicacion " & _DetalleTareaResurtido.IDUbicacionDestino.ToString
                _ErrorTmp &= " con el producto " & _DetalleTareaResurtido.IDProducto
                _Err = True
                _ErrorStr = _ErrorTmp
            End If
        End If


        If Not _Encontro Then
            _Err = True
            _ErrorStr = "No hay producto en pasillo de surtido cajas"
        End If
    End Sub

    ''' <summary>
    ''' Finds a source for piece replenishment. When PasilloSurtido.TienePasSurtido returns True for
    ''' the warehouse, company, product and type Cajas, the box aisle is tried first and any error
    ''' falls back to general storage; otherwise general storage is searched directly. A hit in
    ''' general storage clears the aisle's error.
    ''' </summary>
    Private Sub _ProcesaTareaPiezas(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _Conjunto As Conjunto_Class)
        Dim _PasilloSurtido As New PasilloSurtido_Class
        _PasilloSurtido.IDBodega = _DetalleTareaResurtido.IDBodega
        _PasilloSurtido.IDCompania = _DetalleTareaResurtido.IDCompania
        _PasilloSurtido.IDProducto = _DetalleTareaResurtido.IDProducto
        _PasilloSurtido.IDTipoReposicion = TipoReposicion.Cajas
        'Verifica si existe el producto en almacen general y si existe una ubicación restringida de pasillo de surtido
        If _PasilloSurtido.TienePasSurtido() Then
            ' This IDTipoReposicion condition stays on _Conjunto during the fallback search too.
            _Conjunto.CondicionesBusqueda.IDTipoReposicion = TipoReposicion.Cajas
            _SurteDePasilloCajas(_DetalleTareaResurtido, _Conjunto)
            If Err Then
                'Si no tiene PSC verifica si existe en el almacen (piso, tarimas y convencionales) para asignar una ubicación aleatoria
                _BuscaEnAlmGeneral(_DetalleTareaResurtido, _Conjunto)
            End If
        Else
            'Si no tiene PSC verifica si existe en el almacen (piso, tarimas y convencionales) para asignar una ubicación aleatoria
            _BuscaEnAlmGeneral(_DetalleTareaResurtido, _Conjunto)
        End If
    End Sub

    ''' <summary>
    ''' Records the chosen row's location as the task's origin and saves the detail with whatever
    ''' command it already has; no transaction is involved.
    ''' </summary>
    Private Sub _ActualizaResurtirTarea(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _Conjunto As Conjunto_Class, ByVal _TablaDatos As DataTable, ByVal _Registro As DataRow)

        _DetalleTareaResurtido.IDUbicacionOrigen = _Registro("IDUbicacion")
        _DetalleTareaResurtido.Modifica()
        If _DetalleTareaResurtido.Err Then
            _Err = _DetalleTareaResurtido.Err
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Searches general storage for the task's source in a fixed order. Available, unblocked stock
    ''' becomes the new origin and clears any earlier error. After that, hits in blocked locations
    ''' or in the EnArrasteResurtir, EnMovimientoResurtir and ConjuntosEnAlmacenResurtir searches
    ''' each produce an explanatory error, and the last one also deletes the task. Finding nothing
    ''' at all is a final error. The sort order comes from the company's rotation rule.
    ''' </summary>
    Private Sub _BuscaEnAlmGeneral(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _Conjunto As Conjunto_Class)
        Dim _dtConjuntos As DataTable
        Dim _drConjunto As DataRow
        Dim _ConfiguracionCompania As New ConfiguracionCompania_Class
        Dim _BuscaConjunto As Boolean
        Dim _ErrorTmp As String
        Dim _IDTarea As String
        _IDTarea = _DetalleTareaResurtido.IDTarea
        _ConfiguracionCompania.IDCompania = _Conjunto.IDCompania
        _ConfiguracionCompania.SeleccionaProceso()

        If Not _ConfiguracionCompania.Err Then

            Select Case _ConfiguracionCompania.TipoRotacion
                Case "PEPS"
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC, C.Posicion ASC, C.Cantidad ASC"
                Case "UEPS"
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno DESC, C.Posicion ASC, C.Cantidad ASC"
                Case "FEFO"
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.FechaCaducidad ASC, C.Posicion ASC, C.Cantidad ASC"
                Case Else
                    _Conjunto.CondicionesBusqueda.LstOrderBy = " C.LoteInterno ASC, C.Posicion ASC"
            End Select
            _BuscaConjunto = False
            ' LstUsosLocalidad and EnBloqueo are conditions carried on the shared _Conjunto. Once
            ' EnBloqueo becomes "SI" below, it stays so for the remaining searches, because
            ' nothing resets it.
            _Conjunto.CondicionesBusqueda.LstUsosLocalidad = " = 1"
            _Conjunto.CondicionesBusqueda.EnBloqueo = "NO"
            If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ResurtirGeneral, _dtConjuntos, _drConjunto) = 1 Then
                _BuscaConjunto = True
                ' Clearing the error here undoes a failure recorded earlier on the instance, such
                ' as one set by _SurteDePasilloCajas before the fallback.
                _Err = False
                _ErrorStr = Nothing
                _ActualizaResurtirTarea(_DetalleTareaResurtido, _Conjunto, _dtConjuntos, _drConjunto)
            End If

            If Not _BuscaConjunto Then
                _Conjunto.CondicionesBusqueda.EnBloqueo = "SI"
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ResurtirGeneral, _dtConjuntos, _drConjunto) = 1 Then
                    _BuscaConjunto = True

                    'Se bloquea para analizar resurtido
                    _ErrorTmp = "Existe producto en almacen general en localidades bloqueadas. Requiere desbloquear las "
                    _ErrorTmp &= " ubicaciones para poder disponer del producto "
                    _ErrorTmp &= " para resurtir la ubicacion " & _DetalleTareaResurtido.IDUbicacionDestino.ToString
                    _ErrorTmp &= " con el producto " & _DetalleTareaResurtido.IDProducto
                    _Err = True
                    _ErrorStr = _ErrorTmp
                End If
            End If

            If Not _BuscaConjunto Then
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnArrasteResurtir, _dtConjuntos, _drConjunto) = 1 Then
                    _BuscaConjunto = True

                    'Se bloquea para analizar resurtido
                    _ErrorTmp = "Existe producto pendiente de arrastre. Se" & _
                                " requiere ingresar el producto al almacen " & _
                                " para disponer de éste"
                    _ErrorTmp &= " para resurtir la ubicacion " & _DetalleTareaResurtido.IDUbicacionDestino.ToString
                    _ErrorTmp &= " con el producto " & _DetalleTareaResurtido.IDProducto
                    _Err = True
                    _ErrorStr = _ErrorTmp
                End If
            End If

            If Not _BuscaConjunto Then
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.EnMovimientoResurtir, _dtConjuntos, _drConjunto) = 1 Then
                    _BuscaConjunto = True
                    'Se bloquea para analizar resurtido
                    _ErrorTmp = "Existe producto en movimiento. El producto esta pendiente de un movimiento," & _
                                " esta en proceso de traspaso o inventario" & _
                                " y no se puede disponer de éste por el momento"
                    _ErrorTmp &= " para resurtir la ubicación " & _DetalleTareaResurtido.IDUbicacionDestino.ToString
                    _ErrorTmp &= " con el producto " & _DetalleTareaResurtido.IDProducto
                    _Err = True
                    _ErrorStr = _ErrorTmp
                End If
            End If
            If Not _BuscaConjunto Then
                If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ConjuntosEnAlmacenResurtir, _dtConjuntos, _drConjunto) = 1 Then
                    _BuscaConjunto = True
                    'Se bloquea para analizar resurtido
                    _ErrorTmp = "Existe producto en movimiento. El producto esta pendiente de un movimiento," & _
                                " esta en proceso de traspaso o inventario" & _
                                " y no se puede disponer de éste por el momento"
                    _ErrorTmp &= " para resurtir la ubicación " & _DetalleTareaResurtido.IDUbicacionDestino.ToString
                    _ErrorTmp &= " con el producto " & _DetalleTareaResurtido.IDProducto
                    _ErrorTmp &= " Se eliminara la tarea " & _DetalleTareaResurtido.IDTarea
                    _Err = True
                    _ErrorStr = _ErrorTmp
                    ' Deletes through _EliminaTarea, which acts only while the task is in a state
                    ' numbered Encolada or lower.
                    _EliminaTarea(_IDTarea)
                End If
            End If
            If Not _BuscaConjunto Then
                _ErrorTmp = "No hay existencia en la bodega para resurtir la ubicacion " & _DetalleTareaResurtido.IDUbicacionDestino.ToString
                _ErrorTmp &= " con el producto " & _DetalleTareaResurtido.IDProducto
                _Err = True
                _ErrorStr = _ErrorTmp
            End If
        Else
            _Err = True
            _ErrorStr = _ConfiguracionCompania.ErrorStr
        End If

        _ConfiguracionCompania = Nothing
    End Sub

    ''' <summary>
    ''' Chooses where a task will take stock from, by replenishment type: Armados needs nothing,
    ''' Cajas searches general storage, Piezas tries a box picking aisle first. The detail's filters
    ''' become search conditions on one Conjunto shared by the helpers. _Err is not cleared on
    ''' entry. The outcome is read back through Err, ErrorStr and the detail's IDUbicacionOrigen.
    ''' </summary>
    Private Sub _ProcesaTarea(ByVal _IDTarea As String, ByVal _IDUsuario As String)
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _Conjunto As New Conjunto_Class
        _DetalleTareaResurtido.IDTarea = _IDTarea
        _DetalleTareaResurtido.SeleccionaProceso()
        If Not _DetalleTareaResurtido.Err Then
            _Conjunto.IDBodega = _DetalleTareaResurtido.IDBodega
            _Conjunto.IDCompania = _DetalleTareaResurtido.IDCompania
            _Conjunto.IDProducto = _DetalleTareaResurtido.IDProducto
            _Conjunto.IDEstadoCalidad = _DetalleTareaResurtido.IDEstadoCalidad
            _Conjunto.CondicionesBusqueda.Lote = _DetalleTareaResurtido.Lote
            _Conjunto.CondicionesBusqueda.IDTipoLote = _DetalleTareaResurtido.IDTipoLote
            _Conjunto.IDTipoContenedor = _DetalleTareaResurtido.IDTipoContenedor
            _Conjunto.UnidadXCaja = _DetalleTareaResurtido.UnidadXCaja
            _Conjunto.FechaCaducidad = _DetalleTareaResurtido.FechaCaducidad
            _Conjunto.CondicionesBusqueda.IDUsuario = _IDUsuario
            Select Case _DetalleTareaResurtido.IDTipoReposicion

                Case TipoReposicion.Armados
                    'No requiere resurtido
                Case TipoReposicion.Cajas
                    _BuscaEnAlmGeneral(_DetalleTareaResurtido, _Conjunto)
                Case TipoReposicion.Piezas
                    _ProcesaTareaPiezas(_DetalleTareaResurtido, _Conjunto)
            End Select
        Else
            _Err = _DetalleTareaResurtido.Err
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If
        _DetalleTareaResurtido = Nothing
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Pins the task to what already sits at its destination. It reads the storage criteria for the
    ''' destination's use and type. For each attribute that may not be mixed, it copies the value
    ''' found at the destination onto the detail: lot as LoteInterno, units per box, expiry and
    ''' container type. The detail is saved even when nothing changed. The pinned values later act
    ''' as filters in _ProcesaTarea and as checks in _ValidaConjuntoResurtido.
    ''' </summary>
    Private Sub _ComplementaResurtido(ByVal _IDTarea As String)
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _CriterioAlmacenaje As New CriterioAlmacenaje_Class
        Dim _ConjuntodeTareaDetalle As New Conjunto_Class

        _DetalleTareaResurtido.IDTarea = _IDTarea
        _DetalleTareaResurtido.SeleccionaProceso()
        If Not _DetalleTareaResurtido.Err Then
            _Ubicacion.IDBodega = _DetalleTareaResurtido.IDBodega
            _Ubicacion.IDUbicacion = _DetalleTareaResurtido.IDUbicacionDestino
            _Ubicacion.SeleccionaProceso()
            If Not _Ubicacion.Err Then
                _CriterioAlmacenaje.IDBodega = _DetalleTareaResurtido.IDBodega
                _CriterioAlmacenaje.IDCompania = _DetalleTareaResurtido.IDCompania
                _CriterioAlmacenaje.IDUsoUbicacion = _Ubicacion.IDUsoUbicacion
                _CriterioAlmacenaje.IDTipoUbicacion = _Ubicacion.IDTipoUbicacion
                _CriterioAlmacenaje.IDProducto = _DetalleTareaResurtido.IDProducto
                _CriterioAlmacenaje.SeleccionaProceso()
                'Determinar los criterios que no espermite mezclar. Si alguna caracteristica del producto en la ubicación
                'es diferente se asigna a esa ubicación los valores
                If Not _CriterioAlmacenaje.Err Then
                    ' Any single attribute set to "NO" is enough to trigger the read of what is
                    ' stored at the destination.
                    If _CriterioAlmacenaje.MezclarLote = "NO" Or _CriterioAlmacenaje.MezclarArmado = "NO" Or _CriterioAlmacenaje.MezclarCaducidad = "NO" _
                    Or _CriterioAlmacenaje.MezclarEstadoCalidad = "NO" Or _CriterioAlmacenaje.MezclarTipoContenedor = "NO" Then
                        _ConjuntodeTareaDetalle.IDBodega = _DetalleTareaResurtido.IDBodega
                        _ConjuntodeTareaDetalle.IDUbicacion = _DetalleTareaResurtido.IDUbicacionDestino
                        _ConjuntodeTareaDetalle.IDCompania = _DetalleTareaResurtido.IDCompania
                        _ConjuntodeTareaDetalle.IDProducto = _DetalleTareaResurtido.IDProducto
                        ' When no product is found at the destination, nothing is copied, and the
                        ' detail is saved as it was.
                        _ConjuntodeTareaDetalle.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacion)
                        If Not _ConjuntodeTareaDetalle.Err Then
                            If _CriterioAlmacenaje.MezclarLote = "NO" Then
                                _DetalleTareaResurtido.IDTipoLote = "LoteInterno"
                                _DetalleTareaResurtido.Lote = _ConjuntodeTareaDetalle.LoteInterno
                            End If
                            If _CriterioAlmacenaje.MezclarArmado = "NO" Then
                                _DetalleTareaResurtido.UnidadXCaja = _ConjuntodeTareaDetalle.UnidadXCaja
                            End If
                            If _CriterioAlmacenaje.MezclarCaducidad = "NO" Then
                                _DetalleTareaResurtido.FechaCaducidad = _ConjuntodeTareaDetalle.FechaCaducidad
                            End If
                            If _CriterioAlmacenaje.MezclarTipoContenedor = "NO" Then
                                _DetalleTareaResurtido.IDTipoContenedor = _ConjuntodeTareaDetalle.IDTipoContenedor
                            End If
                        End If
                    End If

                    _DetalleTareaResurtido.Modifica()
                    If _DetalleTareaResurtido.Err Then
                        _Err = _DetalleTareaResurtido.Err
                        _ErrorStr = _DetalleTareaResurtido.ErrorStr
                    End If
                Else
                    _Err = _CriterioAlmacenaje.Err
                    _ErrorStr = _CriterioAlmacenaje.ErrorStr
                End If
            Else
                _Err = _Ubicacion.Err
                _ErrorStr = _Ubicacion.ErrorStr
            End If
        Else
            _Err = _DetalleTareaResurtido.Err
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If
        _DetalleTareaResurtido = Nothing
        _Ubicacion = Nothing
        _CriterioAlmacenaje = Nothing
        _ConjuntodeTareaDetalle = Nothing
    End Sub


    ''' <summary>
    ''' Prepares new task and detail records without writing them. The task gets the restock type,
    ''' an armado state by replenishment type, the timestamp and priority 1. It is set either to
    ''' EnProceso owned by the given user or to Encolada with no user. The detail mirrors the task's
    ''' time, state and user and takes the requested quantity.
    ''' </summary>
    Private Sub _IniciaDatosTareaResurtido(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByRef _Tarea As Tarea_Class, ByVal _IDUsuario As String, ByVal _Cantidad As Double, ByVal FechaHora As DateTime)
        _Tarea.IDBodega = _DetalleTareaResurtido.IDBodega
        _Tarea.IDCompania = _DetalleTareaResurtido.IDCompania
        _Tarea.IDTipoTarea = TiposTareas.ReabastodelPasillodeSurtido
        If _DetalleTareaResurtido.IDTipoReposicion = TipoReposicion.Armados Then
            _Tarea.IDEstadoArmado = EstadosArmado.Abierto
        Else
            _Tarea.IDEstadoArmado = EstadosArmado.En_Tarea
        End If
        _Tarea.FechaHora = FechaHora
        _Tarea.Prioridad = 1
        ' A Nothing or empty user string counts as no user, because VB compares a Nothing string
        ' as equal to "".
        If _IDUsuario <> Nothing Then
            _Tarea.IDEstadoTarea = EstadosTarea.EnProceso
            _Tarea.IDUsuario = _IDUsuario
        Else
            _Tarea.IDEstadoTarea = EstadosTarea.Encolada
            _Tarea.IDUsuario = Nothing
        End If
        _DetalleTareaResurtido.FechaHoraSolicitud = _Tarea.FechaHora
        _DetalleTareaResurtido.IDEstadoTarea = _Tarea.IDEstadoTarea
        _DetalleTareaResurtido.IDUsuario = _Tarea.IDUsuario
        _DetalleTareaResurtido.Cantidad = _Cantidad
    End Sub


    ''' <summary>
    ''' Creates a task. It fills the records and takes the next id from the warehouse-company
    ''' sequence before opening a transaction, then inserts the task and detail together, so a
    ''' failed detail insert rolls the task back. The new id is left on the detail object, where the
    ''' request methods read it afterwards.
    ''' </summary>
    Private Sub _CreaTareaResurtido(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _IDUsuario As String, ByVal _Cantidad As Double, ByVal FechaHora As DateTime)
        Dim _Tarea As New Tarea_Class
        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)
        Dim _TransaccionDB As Object
        _IniciaDatosTareaResurtido(_DetalleTareaResurtido, _Tarea, _IDUsuario, _Cantidad, FechaHora)
        _Secuencia.IDBodega = _DetalleTareaResurtido.IDBodega
        _Secuencia.IDCompania = _DetalleTareaResurtido.IDCompania
        _Tarea.IDTarea = _Secuencia.GeneraSecuencia()
        If Not _Secuencia.Err Then
            _TransaccionDB = TipoTransaccionDB("strConnSQL")

            _DetalleTareaResurtido.IDTarea = _Tarea.IDTarea

            _Tarea.Comando = _TransaccionDB.Cmd
            _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd
            _Tarea.Agrega()

            If Not _Tarea.Err Then
                _DetalleTareaResurtido.Agrega()
                If Not _DetalleTareaResurtido.Err Then
                    _TransaccionDB.Commit()
                Else
                    _TransaccionDB.Rollback()
                    _Err = _DetalleTareaResurtido.Err
                    _ErrorStr = _DetalleTareaResurtido.ErrorStr

                End If

            Else
                _TransaccionDB.Rollback()
                _Err = _Tarea.Err
                _ErrorStr = _Tarea.ErrorStr
            End If

        Else
            _Err = _Secuencia.Err
            _ErrorStr = _Secuencia.ErrorStr

        End If
        _Secuencia = Nothing
        _Tarea = Nothing
    End Sub

    ''' <summary>
    ''' Reserves a task in one transaction. It marks the task and detail (ApartaTarea, Aparta),
    ''' re-reads them, and accepts only a task that is Encolada or already EnProceso for the same
    ''' user. With a user the task becomes EnProceso owned by them; with none its state is set to
    ''' Encolada. The detail takes the state, user and new quantity. Example: a task EnProceso for
    ''' user A is refused to user B, but A can reserve it again with a new quantity.
    ''' </summary>
    Private Sub _ApartaTarea(ByRef _IDTarea As String, ByVal _IDUsuario As String, ByVal _Cantidad As Double)
        Dim _Tarea As New Tarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _TransaccionDB As Object
        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        _Tarea.IDTarea = _IDTarea
        _Tarea.Comando = _TransaccionDB.cmd
        _Tarea.Modifica(Tarea_Class.TipoModificacion.ApartaTarea)
        If Not _Tarea.Err Then

            _DetalleTareaResurtido.IDTarea = _IDTarea
            _DetalleTareaResurtido.Comando = _TransaccionDB.cmd
            _DetalleTareaResurtido.Modifica(DetalleTareaResurtido_Class.TipoModicacion.Aparta)
            If Not _DetalleTareaResurtido.Err Then
                _Tarea.SeleccionaProceso()
                If Not _Tarea.Err Then
                    _DetalleTareaResurtido.SeleccionaProceso()
                    If Not _DetalleTareaResurtido.Err Then
                        'Si la tarea esta en estado encolado o si el usuario que aparto es igual al
                        'que esta enviando la cantidad
                        If (_Tarea.IDEstadoTarea = EstadosTarea.Encolada) Or _
                            ((_Tarea.IDEstadoTarea = EstadosTarea.EnProceso) And (_Tarea.IDUsuario = _IDUsuario)) Then
                            ' With no user, only the state is set to Encolada; the task's
                            ' IDUsuario is not cleared here.
                            If _IDUsuario <> Nothing Then
                                _Tarea.IDEstadoTarea = EstadosTarea.EnProceso
                                _Tarea.IDUsuario = _IDUsuario

                            Else
                                _Tarea.IDEstadoTarea = EstadosTarea.Encolada
                            End If
                            _Tarea.Modifica()
                            If Not _Tarea.Err Then
                                _DetalleTareaResurtido.IDEstadoTarea = _Tarea.IDEstadoTarea
                                _DetalleTareaResurtido.IDUsuario = _Tarea.IDUsuario
                                _DetalleTareaResurtido.Cantidad = _Cantidad
                                _DetalleTareaResurtido.Modifica()
                                If _DetalleTareaResurtido.Err Then
                                    _Err = _DetalleTareaResurtido.Err
                                    _ErrorStr = _DetalleTareaResurtido.ErrorStr
                                End If
                            Else
                                _Err = _Tarea.Err
                                _ErrorStr = _Tarea.ErrorStr
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "El producto en la ubicación ya está en proceso de resurtido o ya fué resurtido por otro usuario. "
                        End If
                    Else
                        _Err = _DetalleTareaResurtido.Err
                        _ErrorStr = _DetalleTareaResurtido.ErrorStr

                    End If
                Else
                    _Err = _Tarea.Err
                    _ErrorStr = _Tarea.ErrorStr
                End If
            Else
                _Err = _DetalleTareaResurtido.Err
                _ErrorStr = _DetalleTareaResurtido.ErrorStr
            End If

        Else
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If

        If Not Err Then
            _TransaccionDB.Commit()
        Else
            _TransaccionDB.Rollback()
        End If

        _Tarea = Nothing
        _DetalleTareaResurtido = Nothing
    End Sub

    ''' <summary>
    ''' Precondition of both request methods: the destination location must exist, and storage
    ''' criteria must exist for its use, type, warehouse, company and product. A failure sets _Err,
    ''' which stops the request.
    ''' </summary>
    Private Sub _ValidaCriterioAlmacenaje(ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal _IDCompania As Long, ByVal _IDProducto As String)
        Dim _Ubicacion As New Ubicacion_Class
        Dim _CriterioAlmacenaje As New CriterioAlmacenaje_Class
        _Ubicacion.IDBodega = _IDBodega
        _Ubicacion.IDUbicacion = _IDUbicacion

        _Ubicacion.SeleccionaProceso()
        If Not _Ubicacion.Err Then
            _CriterioAlmacenaje.IDBodega = _IDBodega
            _CriterioAlmacenaje.IDCompania = _IDCompania
            _CriterioAlmacenaje.IDUsoUbicacion = _Ubicacion.IDUsoUbicacion
            _CriterioAlmacenaje.IDTipoUbicacion = _Ubicacion.IDTipoUbicacion
            _CriterioAlmacenaje.IDProducto = _IDProducto
            _CriterioAlmacenaje.SeleccionaProceso()

            If _CriterioAlmacenaje.Err Then
                _Err = True
                _ErrorStr = "No existen la definición de criterios de almacenaje para el producto en la ubicacion"
            End If
        Else
            _Err = _Ubicacion.Err
            _ErrorStr = _Ubicacion.ErrorStr
        End If
        _Ubicacion = Nothing
        _CriterioAlmacenaje = Nothing
    End Sub

    ''' <summary>
    ''' Moves an existing task's timestamp (ModificaPrioridad mode), then copies the task's
    ''' FechaHora onto the detail's request time. The two updates run without a transaction, so a
    ''' detail failure leaves the task already changed.
    ''' </summary>
    Private Sub _ModificaPrioridad(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal FechaHora As DateTime)
        Dim _Tarea As New Tarea_Class
        _Tarea.IDTarea = _DetalleTareaResurtido.IDTarea
        _Tarea.FechaHora = FechaHora
        _Tarea.Modifica(Tarea_Class.TipoModificacion.ModificaPrioridad)
        If Not _Tarea.Err Then
            _DetalleTareaResurtido.FechaHoraSolicitud = _Tarea.FechaHora
            _DetalleTareaResurtido.Modifica(DetalleTareaResurtido_Class.TipoModicacion.ModificaPrioridad)
            If _DetalleTareaResurtido.Err Then
                _Err = True
                _ErrorStr = _DetalleTareaResurtido.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _Tarea.ErrorStr
        End If
        _Tarea = Nothing
    End Sub


    ''' <summary>
    ''' Urgent variant of _SolicitaResurtido, using the same need test without a quality filter. A
    ''' new task is created queued with no user, stamped with Tarea.MinimaPrioridad. An existing
    ''' task is given that timestamp through _ModificaPrioridad, or deleted when no source stock
    ''' exists. The result is True only when a new task was created. The re-stamping branch leaves
    ''' it False and _IDTarea unchanged, so its success shows only as Err staying clear.
    ''' </summary>
    Private Function _SolicitaResurtidoConPrioridad(ByVal IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal _IDCompania As Long, _
                                       ByVal _IDProducto As String, ByRef _IDTarea As String) As Boolean
        Dim _PasilloSurtido As New PasilloSurtido_Class
        Dim _DBSql As New DBSql_Class
        Dim _DataTable As DataTable
        Dim _Minimo As Boolean
        Dim _Conjunto As New Conjunto_Class
        Dim _Registro As DataRow
        Dim _ExistenciaGeneral As Double
        Dim _CantidadRequerida As Double
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _Tarea As New Tarea_Class

        _DataTable = _DBSql.TablaDB("Select RellenaPS From ConfiguracionCompania")
        _RellenaPS = _DataTable.Rows(0).Item("RellenaPS")
        _SolicitaResurtidoConPrioridad = False

        _ValidaCriterioAlmacenaje(_IDBodega, _IDUbicacion, _IDCompania, _IDProducto)
        If Not Err Then

            _ExistenciaGeneral = 0
            _PasilloSurtido.IDBodega = _IDBodega
            _PasilloSurtido.IDUbicacion = _IDUbicacion
            _PasilloSurtido.IDCompania = _IDCompania
            _PasilloSurtido.IDProducto = _IDProducto
            _PasilloSurtido.SeleccionaProceso()
            If Not _PasilloSurtido.Err Then

                _Conjunto.IDBodega = _IDBodega
                _Conjunto.IDUbicacion = _IDUbicacion
                _Conjunto.IDCompania = _IDCompania
                _Conjunto.IDProducto = _IDProducto
                Select Case _PasilloSurtido.IDTipoReposicion

                    Case 1  'Tipo Reposicion(Armados o pallets)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntos, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntosPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                    Case 2  'Tipo Reposicion(Cajas)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajas, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajasPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                    Case 3  'Tipo Reposicion(Piezas)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzas, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzasPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                End Select

                If _RellenaPS = "SI" Then
                    _Minimo = (_ExistenciaGeneral < (_PasilloSurtido.Minimo + _PasilloSurtido.Reordenar))
                Else
                    _Minimo = (_ExistenciaGeneral <= _PasilloSurtido.Minimo)
                End If

                If _Minimo Then
                    ' A value of 1 means source stock exists; every branch below depends on it.
                    Dim idProductoX As Integer = _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ProductoParaResurtir, _DataTable, _Registro)
                    _CantidadRequerida = _PasilloSurtido.Minimo + _PasilloSurtido.Reordenar - _ExistenciaGeneral
                    _DetalleTareaResurtido.IDBodega = _IDBodega
                    _DetalleTareaResurtido.IDUbicacionDestino = _IDUbicacion
                    _DetalleTareaResurtido.IDCompania = _IDCompania
                    _DetalleTareaResurtido.IDProducto = _IDProducto
                    _DetalleTareaResurtido.SeleccionaProceso(DetalleTareaResurtido_Class.TipoConsulta.ProductoUbicacion)
                    _DetalleTareaResurtido.IDTipoReposicion = _PasilloSurtido.IDTipoReposicion

                    ' Here a lookup error means no task exists yet for this product and location,
                    ' so the branches are the reverse of those in _SolicitaResurtido.
                    If _DetalleTareaResurtido.Err Then

                        If idProductoX = 1 Then 'Si hay unidades de acarreo para resurtir la nueva tarea
                            _CreaTareaResurtido(_DetalleTareaResurtido, Nothing, _CantidadRequerida, _Tarea.MinimaPrioridad)
                            If Not Err Then
                                _SolicitaResurtidoConPrioridad = True
                                _IDTarea = _DetalleTareaResurtido.IDTarea
                            Else
                                _IDTarea = Nothing
                            End If

                        Else
                            _ErrorStr = "El producto requiere resurtido en la ubicación pero no hay existencias en la bodega para reabastecer"

                        End If
                    Else
                        ' Only the timestamps change in this branch; the task's stored quantity is
                        ' left as it was.
                        If idProductoX = 1 Then 'Si hay unidades de acarreo para resurtir se actualiza la prioridad y cantidad a surtir en la tarea
                            _ModificaPrioridad(_DetalleTareaResurtido, _Tarea.MinimaPrioridad)
                        Else 'No hay unidades de acarreo para resurtir, se elimina la tarea
                            _EliminaTarea(_DetalleTareaResurtido.IDTarea)
                            _ErrorStr = "El producto requiere resurtido en la ubicación pero no hay existencias en la bodega para reabastecer"
                        End If
                    End If

                Else
                    _ErrorStr = "El producto no requiere resurtido en este momento"
                End If

            Else
                _Err = _PasilloSurtido.Err
                _ErrorStr = _PasilloSurtido.ErrorStr
            End If

        End If

        _PasilloSurtido = Nothing
        _DetalleTareaResurtido = Nothing
        _Conjunto = Nothing
        _Tarea = Nothing
        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
        End If
        _DataTable = Nothing
        _Registro = Nothing
    End Function


    ''' <summary>
    ''' Crea una nueva tareareasurtido
    ''' </summary>
    ''' <param name="_IDBodega"></param>
    ''' <param name="_IDUbicacion"></param>
    ''' <param name="_IDCompania"></param>
    ''' <param name="_IDProducto"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _SolicitaResurtido(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal _IDCompania As Long,
                                        ByVal _IDProducto As String, ByRef _IDTarea As String, Optional ByRef _IDEstadoCalidad As String = "A") As Boolean
        Dim _DBSql As New DBSql_Class


        Dim _PasilloSurtido As New PasilloSurtido_Class
        Dim _DataTable As DataTable
        Dim _Minimo As Boolean
        Dim _Conjunto As New Conjunto_Class
        Dim _Registro As DataRow
        Dim _ExistenciaGeneral As Double
        Dim _CantidadRequerida As Double
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class


        _DataTable = _DBSql.TablaDB("Select RellenaPS From ConfiguracionCompania")
        _RellenaPS = _DataTable.Rows(0).Item("RellenaPS")
        _SolicitaResurtido = False

        _ValidaCriterioAlmacenaje(_IDBodega, _IDUbicacion, _IDCompania, _IDProducto)
        If Not Err Then

            _ExistenciaGeneral = 0
            _PasilloSurtido.IDBodega = _IDBodega
            _PasilloSurtido.IDUbicacion = _IDUbicacion
            _PasilloSurtido.IDCompania = _IDCompania
            _PasilloSurtido.IDProducto = _IDProducto
            _PasilloSurtido.SeleccionaProceso()
            If Not _PasilloSurtido.Err Then

                _Conjunto.IDBodega = _IDBodega
                _Conjunto.IDUbicacion = _IDUbicacion
                _Conjunto.IDCompania = _IDCompania
                _Conjunto.IDProducto = _IDProducto
                _Conjunto.IDEstadoCalidad = _IDEstadoCalidad
                Select Case _PasilloSurtido.IDTipoReposicion

                    Case 1  'Tipo Reposicion(Armados o pallets)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntos, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntosPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                    Case 2  'Tipo Reposicion(Cajas)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajas, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdCajasPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                    Case 3  'Tipo Reposicion(Piezas)
                        _ExistenciaGeneral = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzas, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _ExistenciaGeneral += _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicacionProdPzasPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
                End Select

                ' Example with Minimo 10 and Reordenar 5: stock 10 needs 5 in either mode, stock
                ' 12 needs 3 only in "SI" mode, and stock 15 needs nothing.
                If _RellenaPS = "SI" Then
                    _Minimo = (_ExistenciaGeneral < (_PasilloSurtido.Minimo + _PasilloSurtido.Reordenar))
                Else
                    _Minimo = (_ExistenciaGeneral <= _PasilloSurtido.Minimo)
                End If

                If _Minimo Then
                    Dim idProductoX As Integer = _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.ProductoParaResurtir, _DataTable, _Registro)
                    _CantidadRequerida = _PasilloSurtido.Minimo + _PasilloSurtido.Reordenar - _ExistenciaGeneral
                    _DetalleTareaResurtido.IDBodega = _IDBodega
                    _DetalleTareaResurtido.IDUbicacionDestino = _IDUbicacion
                    _DetalleTareaResurtido.IDCompania = _IDCompania
                    _DetalleTareaResurtido.IDProducto = _IDProducto
                    _DetalleTareaResurtido.IDEstadoCalidad = _IDEstadoCalidad
                    _DetalleTareaResurtido.SeleccionaProceso(DetalleTareaResurtido_Class.TipoConsulta.ProductoUbicacion)
                    _DetalleTareaResurtido.IDTipoReposicion = _PasilloSurtido.IDTipoReposicion

                    ' An existing task with source stock is reused: with a user it is reserved for
                    ' them and its quantity replaced, while without one its id is returned with
                    ' the quantity unchanged. An existing task without source stock goes to
                    ' _EliminaTarea, subject to its state rule.
                    If Not _DetalleTareaResurtido.Err Then

                        If idProductoX = 1 Then 'Si hay unidades de acarreo para resurtir, se actualiza la cantidad a surtir en la tarea

                            If _IDUsuario <> Nothing Then
                                _ApartaTarea(_DetalleTareaResurtido.IDTarea, _IDUsuario, _CantidadRequerida)

                                If Not Err Then
                                    _SolicitaResurtido = True
                                    _IDTarea = _DetalleTareaResurtido.IDTarea
                                Else
                                    _IDTarea = Nothing
                                End If
                            Else
                                _SolicitaResurtido = True
                                _IDTarea = _DetalleTareaResurtido.IDTarea
                            End If
                        Else 'No hay unidades de acarreo para resurtir, se elimina la tarea
                            _EliminaTarea(_DetalleTareaResurtido.IDTarea)
                            _ErrorStr = "El producto requiere resurtido pero no hay producto para reabastecer en el almacen"
                        End If
                    Else
                        ' No task exists yet, so one is created stamped now, owned by the user
                        ' when one is given (EnProceso) and queued otherwise.
                        If idProductoX = 1 Then 'Si hay unidades de acarreo para resurtir, se crea la tarea
                            _CreaTareaResurtido(_DetalleTareaResurtido, _IDUsuario, _CantidadRequerida, Now)

                            If Not Err Then
                                _SolicitaResurtido = True
                                _IDTarea = _DetalleTareaResurtido.IDTarea
                            Else
                                _IDTarea = Nothing
                            End If

                        Else
                            _ErrorStr = "El producto requiere resurtido pero no hay producto para reabastecer en el almacen"
                        End If
                    End If

                Else
                    _ErrorStr = "El producto no requiere resurtido en este momento"
                End If

            Else
                _Err = _PasilloSurtido.Err
                _ErrorStr = _PasilloSurtido.ErrorStr
            End If

        End If

        _PasilloSurtido = Nothing
        _DetalleTareaResurtido = Nothing
        _Conjunto = Nothing
        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
        End If
        _DataTable = Nothing
        _Registro = Nothing
    End Function

    ''' <summary>
    ''' Checks that an operator may restock a location. It takes the first nave row from the user's
    ''' permissions in the warehouse. The location must exist, be a picking aisle in that nave, have
    ''' products defined in the aisle, and have products the user may restock (ConPermisoUsuario).
    ''' With several naves, only the first row returned is compared. Failures set only _ErrorStr.
    ''' </summary>
    Private Function _ValidaUbicacion(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDUbicacion As Long) As Boolean
        Dim _Ubicacion As New Ubicacion_Class
        Dim _PasilloSurtido As New PasilloSurtido_Class
        Dim _DataSet As DataSet
        Dim _PermisoNave As New PermisoNave_Class

        _ValidaUbicacion = False

        _PermisoNave.IDUsuario = _IDUsuario
        _PermisoNave.IDBodega = _IDBodega
        _DataSet = _PermisoNave.SeleccionaBuscaGeneral()

        If Not _PermisoNave.Err Then
            If _DataSet.Tables(0).Rows.Count > 0 Then
                _PermisoNave.IDNave = _DataSet.Tables(0).Rows(0)("IDNave")

                _Ubicacion.IDBodega = _IDBodega
                _Ubicacion.IDUbicacion = _IDUbicacion
                _Ubicacion.SeleccionaProceso()


                If Not _Ubicacion.Err Then

                    If _Ubicacion.IDUsoUbicacion = UsoUbicacion.PasillodeSurtido Then
                        If _Ubicacion.IDNave = _PermisoNave.IDNave Then
                            _PasilloSurtido.IDBodega = _IDBodega
                            _PasilloSurtido.IDUbicacion = _IDUbicacion

                            _DataSet = _PasilloSurtido.SeleccionaBuscaGeneral()
                            If Not _PasilloSurtido.Err Then
                                If _DataSet.Tables(0).Rows.Count > 0 Then
                                    _PasilloSurtido.IDUsuario = _IDUsuario
                                    _DataSet = _PasilloSurtido.Selecciona(PasilloSurtido_Class.TipoConsulta.ConPermisoUsuario)
                                    If Not _PasilloSurtido.Err Then
                                        If _DataSet.Tables(0).Rows.Count > 0 Then
                                            _ValidaUbicacion = True
                                        Else
                                            _ErrorStr = "El usuario no tiene permisos para surtir los productos de la ubicación"
                                        End If
                                    Else
                                        _ErrorStr = _PasilloSurtido.ErrorStr
                                    End If
                                Else
                                    _ErrorStr = "No existe ningun producto definido en pasillo de surtido para la ubicación"
                                End If
                            Else
                                _ErrorStr = _PasilloSurtido.ErrorStr
                            End If
                        Else
                            _ErrorStr = "La ubicación no pertenece a la nave para la que se tienen permisos"
                        End If
                    Else
                        _ErrorStr = "La ubicación no es de pasillo de surtido"
                    End If

                Else
                    _ErrorStr = "La ubicación no existe " & _Ubicacion.ErrorStr
                End If

            Else
                _ErrorStr = "El usuario no tiene configurada una nave de trabajo"
            End If
        Else
            _ErrorStr = "El usuario no tiene configurada una nave de trabajo"
        End If

        _Ubicacion = Nothing
        _PasilloSurtido = Nothing
        _PermisoNave = Nothing
        If (Not _DataSet Is Nothing) Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
    End Function

    ''' <summary>
    ''' Crea todas las tareas de resurtido a pasillo de surtido para una bodega - compañia. Si Reabasto = PasillodeSurtidoActual, se estan creando solamente para aquellas ubicaciones de pasillo que estan actualmente activas
    ''' </summary>
    ''' <param name="IDCompania"></param>
    ''' <param name="IDBodega"></param>
    ''' <param name="OpcionReabasto"></param>
    ''' <remarks></remarks>
    Private Sub _CreaTareasResurtido(ByVal IDCompania As Long, ByVal IDBodega As Long, ByVal OpcionReabasto As CriterioReabasto)
        Dim _PasilloSurtido As New PasilloSurtido_Class
        Dim _ConfiguracionSistema As New ConfiguracionSistema_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _DataRow As DataRow
        Dim _TotReg As Integer
        Dim _Reg As Integer
        Dim _IDTarea As String


        _ConfiguracionSistema.IDSistema = 1
        _ConfiguracionSistema.SeleccionaProceso()
        If Not _ConfiguracionSistema.Err Then
            If _ConfiguracionSistema.DepuraResurtidoConSurtido = "NO" Then

                _PasilloSurtido.IDCompania = IDCompania
                _PasilloSurtido.IDBodega = IDBodega

                If OpcionReabasto = CriterioReabasto.TodoPasilloSurtido Then
                    _PasilloSurtido.NoBloqueo = "NO"
                    _DataSet = _PasilloSurtido.SeleccionaBuscaGeneral()
                Else
                    _DataSet = _PasilloSurtido.Selecciona(PasilloSurtido_Class.TipoConsulta.PickingParaSurtido)
                End If
                If Not _PasilloSurtido.Err Then

                    _DataTable = _DataSet.Tables(0)
                    If _DataTable.Rows.Count > 0 Then
                        _TotReg = _DataTable.Rows.Count
                        For _Reg = 0 To _TotReg - 1
                            _DataRow = _DataTable.Rows(_Reg)
                            ' The row's own warehouse, location, company and product are used, the
                            ' parameters serving only to filter the query; _IDTarea is overwritten
                            ' on every row and discarded.
                            SolicitaResurtido(Nothing, _DataRow("IDBodega"), _DataRow("IDUbicacion"), _DataRow("IDCompania"), _DataRow("IDProducto"), _IDTarea, "A")
                            _Err = False
                        Next

                    Else
                        _Err = True
                        _ErrorStr = "No existen registros por procesar"
                    End If
                Else
                    _Err = _PasilloSurtido.Err
                    _ErrorStr = _PasilloSurtido.ErrorStr
                End If

            Else
                _Err = True
                _ErrorStr = "El Parametro DepuraResurtidoConSurtido en ConfiguracionSistema se encuentra activado. Se debe poner con valor NO"
                _ErrorStr &= " para que se generen las tareas de reabasto de pasillo de surtido"
            End If
        Else
            _Err = _ConfiguracionSistema.Err
            _ErrorStr = _ConfiguracionSistema.ErrorStr
        End If
        _PasilloSurtido = Nothing
        _ConfiguracionSistema = Nothing

        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Crea todas las tareas de resurtido a pasillo de surtido para una bodega - compañia de los documentos creados en la fecha documento. Si Reabasto = PasillodeSurtidoActual, se estan creando solamente para aquellas ubicaciones de pasillo que estan actualmente activas
    ''' </summary>
    ''' <param name="IDCompania"></param>
    ''' <param name="IDBodega"></param>
    ''' <param name="FechaDocumento"></param>
    ''' <remarks></remarks>
    Private Sub _CreaTareasResurtido(ByVal IDCompania As Long, ByVal IDBodega As Long, ByVal FechaDocumento As Date)
        Dim _PasilloSurtido As New PasilloSurtido_Class
        Dim _ConfiguracionSistema As New ConfiguracionSistema_Class
        Dim _DataSet As DataSet
        Dim _DataTable As DataTable
        Dim _DataRow As DataRow
        Dim _TotReg As Integer
        Dim _Reg As Integer
        Dim _IDTarea As String


        _ConfiguracionSistema.IDSistema = 1
        _ConfiguracionSistema.SeleccionaProceso()
        If Not _ConfiguracionSistema.Err Then
            If _ConfiguracionSistema.DepuraResurtidoConSurtido = "NO" Then

                _PasilloSurtido.IDCompania = IDCompania
                _PasilloSurtido.IDBodega = IDBodega
                _PasilloSurtido.FechaDocumento = FechaDocumento
                _DataSet = _PasilloSurtido.Selecciona(PasilloSurtido_Class.TipoConsulta.ProductosDeDocumentoPorFecha)
                If Not _PasilloSurtido.Err Then

                    _DataTable = _DataSet.Tables(0)
                    If _DataTable.Rows.Count > 0 Then
                        _TotReg = _DataTable.Rows.Count
                        For _Reg = 0 To _TotReg - 1
                            _DataRow = _DataTable.Rows(_Reg)
                            SolicitaResurtido(Nothing, _DataRow("IDBodega"), _DataRow("IDUbicacion"), _DataRow("IDCompania"), _DataRow("IDProducto"), _IDTarea, "A")
                            _Err = False
                        Next

                    Else
                        _Err = True
                        _ErrorStr = "No existen registros por procesar"
                    End If
                Else
                    _Err = _PasilloSurtido.Err
                    _ErrorStr = _PasilloSurtido.ErrorStr
                End If

            Else
                _Err = True
                _ErrorStr = "El Parametro DepuraResurtidoConSurtido en ConfiguracionSistema se encuentra activado. Se debe poner con valor NO"
                _ErrorStr &= " para que se generen las tareas de reabasto de pasillo de surtido"
            End If
        Else
            _Err = _ConfiguracionSistema.Err
            _ErrorStr = _ConfiguracionSistema.ErrorStr
        End If
        _PasilloSurtido = Nothing
        _ConfiguracionSistema = Nothing

        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

        If Not _DataTable Is Nothing Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Clears a warehouse and company's restock work in one transaction: details selected by
    ''' EliminaTareasDeReabasto first, then tasks left without details. _Err is not reset on entry,
    ''' so an error left by an earlier call rolls the deletion back.
    ''' </summary>
    Private Sub _EliminaTareasReabasto(ByVal IDCompania As Long, ByVal IDBodega As Long)
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _Tarea As New Tarea_Class
        Dim _TransaccionDB As Object
        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        _DetalleTareaResurtido.IDBodega = IDBodega
        _DetalleTareaResurtido.IDCompania = IDCompania
        _DetalleTareaResurtido.Comando = _TransaccionDB.cmd
        _DetalleTareaResurtido.Elimina(DetalleTareaResurtido_Class.TipoElimina.EliminaTareasDeReabasto)
        ' Details are deleted first so that the EliminaTareasSinDetalle pass then finds the tasks
        ' that lost them.
        If Not _DetalleTareaResurtido.Err Then
            _Tarea.Comando = _TransaccionDB.cmd
            _Tarea.IDBodega = IDBodega
            _Tarea.IDCompania = IDCompania
            _Tarea.Elimina(Tarea_Class.TipoElimina.EliminaTareasSinDetalle)
            If _Tarea.Err Then
                _Err = True
                _ErrorStr = _Tarea.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DetalleTareaResurtido.ErrorStr
        End If

        If Err Then
            _TransaccionDB.RollBack()
        Else
            _TransaccionDB.Commit()
        End If

        _DetalleTareaResurtido = Nothing
        _Tarea = Nothing
    End Sub

    ''' <summary>
    ''' Public counterpart of _ConfirmaTraspasoConjunto for use inside a caller's transaction. The
    ''' destination comes from the link's IDUbicacionFinal, which _ApartaConjunto set from the
    ''' detail. It makes the conjunto its own container, deletes the link and logs the placement,
    ''' leaving Commit or RollBack to the caller based on Err.
    ''' </summary>
    Public Sub ConfirmaTraspasoConjuntoReabasto(ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _IDConjunto As String, ByVal _TransaccionDB As Object)
        Dim _Conjunto As New Conjunto_Class
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        _Conjunto.IDConjunto = _IDConjunto
        _Conjunto.Comando = _TransaccionDB.Cmd
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If Not _Conjunto.Err Then
            _ConjuntoTarea.IDConjunto = _IDConjunto
            _ConjuntoTarea.Comando = _TransaccionDB.Cmd
            _ConjuntoTarea.SeleccionaProceso()

            If Not _ConjuntoTarea.Err Then
                _Conjunto.IDBodega = _Conjunto.IDBodega
                _Conjunto.IDUbicacion = _ConjuntoTarea.IDUbicacionFinal
                If _Conjunto.IDConjunto <> _Conjunto.IDContenedor Then
                    _Conjunto.IDContenedor = _Conjunto.IDConjunto
                End If
                _Conjunto.Modifica()
                If Not _Conjunto.Err Then
                    _ConjuntoTarea.Elimina()
                    If Not _ConjuntoTarea.Err Then
                        _RegistraTransaccionConjunto(_Conjunto, _IDUsuario, _IDRol, _Conjunto.Cantidad, TipoTransaccion.UbicacionPorReabastoAPasillodeSurtido, _TransaccionDB)

                    Else
                        _Err = _ConjuntoTarea.Err
                        _ErrorStr = _ConjuntoTarea.ErrorStr
                    End If

                Else
                    _Err = _Conjunto.Err
                    _ErrorStr = _Conjunto.ErrorStr
                End If

            Else
                _Err = _ConjuntoTarea.Err
                _ErrorStr = _ConjuntoTarea.ErrorStr
            End If

        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

        _Conjunto = Nothing
        _ConjuntoTarea = Nothing
    End Sub

#End Region

#Region "Miembros Publicos Compartidos"

    ''' <summary>
    ''' These public members forward to the private methods and report failures through the same
    ''' instance's Err and ErrorStr; several report some failures only in ErrorStr, so check the
    ''' return value as well.
    ''' </summary>
    Public Function ValidaContenedorAUbicar(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDContenedor As String) As Boolean
        Return _ValidaContenedorAUbicar(_IDUsuario, _IDBodega, _IDContenedor)
    End Function

    Public Sub DesAsociaDeUsuario(ByVal _IDUsuario As String)
        _DesAsociaDeUsuario(_IDUsuario)
    End Sub


    Public Function ValidaContenedor(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDContenedor As String, ByRef _IDCompania As Long) As Boolean
        Return _ValidaContenedor(_IDUsuario, _IDBodega, _IDContenedor, _IDCompania)
    End Function
    Public Function ValidaUbicacion(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDUbicacion As Long) As Boolean
        Return _ValidaUbicacion(_IDUsuario, _IDBodega, _IDUbicacion)
    End Function

    ''' <summary>
    ''' _IDEstadoCalidad defaults to "A" and filters both the stock count and the lookup of an
    ''' existing task.
    ''' </summary>
    Public Function SolicitaResurtido(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal _IDCompania As Long,
                                      ByVal _IDProducto As String, ByRef _IDTarea As String,
                                      Optional ByRef _IDEstadoCalidad As String = "A") As Boolean
        Return _SolicitaResurtido(_IDUsuario, _IDBodega, _IDUbicacion, _IDCompania, _IDProducto, _IDTarea, _IDEstadoCalidad)
    End Function


    Public Function SolicitaResurtidoConPrioridad(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal _IDCompania As Long,
                                   ByVal _IDProducto As String, ByRef _IDTarea As String) As Boolean
        Return _SolicitaResurtidoConPrioridad(_IDUsuario, _IDBodega, _IDUbicacion, _IDCompania, _IDProducto, _IDTarea)
    End Function


    Public Sub ComplementaResurtido(ByVal _IDTarea As String)
        _ComplementaResurtido(_IDTarea)
    End Sub

    Public Sub ProcesaTarea(ByVal _IDTarea As String, ByVal _IDUsuario As String)
        _ProcesaTarea(_IDTarea, _IDUsuario)
    End Sub


    Public Sub LiberaTarea(ByVal _IDTarea As String)
        _LiberaTarea(_IDTarea)
    End Sub

    Public Sub LiberaYEncola(ByVal _IDTarea As String)
        _LiberaYEncola(_IDTarea)
    End Sub

    Public Sub AsignaProductoResurtido(ByVal _IDUsuario As String, ByVal _IDTarea As String, ByRef _DatosResurtir As DatosResurtir_Class)
        _AsignaProductoResurtido(_IDUsuario, _IDTarea, _DatosResurtir)
    End Sub

    Public Function ValidaConjuntoResurtido(ByVal _IDTarea As String, ByVal _IDconjunto As String) As Boolean
        Return (_ValidaConjuntoResurtido(_IDTarea, _IDconjunto))
    End Function
    Public Sub RegistraResurtido(ByVal _IDUsuario As String, ByVal _IDTarea As String, ByVal _IDConjunto As String, ByVal _CantidadTomada As Double, ByVal _IDRol As Integer)
        _RegistraResurtido(_IDUsuario, _IDTarea, _IDConjunto, _CantidadTomada, _IDRol)
    End Sub

    Public Sub ObtieneDatosTarea(ByVal _IDTarea As String, ByVal _DatosResurtir As DatosResurtir_Class)
        _ObtieneDatosTarea(_IDTarea, _DatosResurtir)
    End Sub

    Public Sub ConfirmaResurtido(ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _IDTarea As String)
        _ConfirmaResurtido(_IDUsuario, _IDRol, _IDTarea)
    End Sub

    Public Sub DepuraTareas()
        _DepuraTareas()
    End Sub

    ''' <summary>
    ''' Reserves the next restock task for a user at a station. It sets the filters and
    ''' SiguienteTarea, then returns True with the id on success. On failure the result stays False
    ''' and _IDTarea keeps its previous value. An omitted _IDEstacionOrigen is Nothing, which
    ''' becomes 0 for an Integer.
    ''' </summary>
    Public Function ObtenTareaResurtir(ByVal _IDUsuario As String, ByRef _IDTarea As String, ByVal _IDBodega As Long, ByVal _IDEstacion As Integer, Optional ByVal _BsiguienteTarea As Boolean = False, Optional ByVal _IDEstacionOrigen As Integer = Nothing) As Boolean
        Dim _Tarea As New Tarea_Class
        _Tarea.IDBodega = _IDBodega
        _Tarea.IDEstacion = _IDEstacion
        _Tarea.IDUsuario = _IDUsuario

        _Tarea.CadenaPrioridadReabasto = CadenaPrioridad
        _Tarea.IDEstacionOrigen = _IDEstacionOrigen
        SiguienteTarea = _BsiguienteTarea
        If _ObtenTareaResurtir(_Tarea) Then
            _IDTarea = _Tarea.IDTarea
            ObtenTareaResurtir = True
        End If
        _Tarea = Nothing
    End Function

    ''' <summary>
    ''' Same search with a company filter added. SiguienteTarea is left as an earlier call set it,
    ''' and the reserved id is passed to EliiminaTarea before returning.
    ''' </summary>
    Public Function ObtenTareaResurtir(ByVal _IDUsuario As String, ByRef _IDTarea As String, ByVal _IDBodega As Long, ByVal _IDEstacion As Long, ByVal _IDCompania As Long, Optional ByVal _IDEstacionOrigen As Integer = Nothing) As Boolean
        Dim _Tarea As New Tarea_Class
        _Tarea.IDBodega = _IDBodega
        _Tarea.IDEstacion = _IDEstacion
        _Tarea.IDUsuario = _IDUsuario
        _Tarea.IDCompania = _IDCompania

        _Tarea.CadenaPrioridadReabasto = CadenaPrioridad
        _Tarea.IDEstacionOrigen = _IDEstacionOrigen

        If _ObtenTareaResurtir(_Tarea) Then
            _IDTarea = _Tarea.IDTarea
            EliiminaTarea(_IDTarea)
            ObtenTareaResurtir = True
        End If
        _Tarea = Nothing
    End Function


    Public Function ObtieneTareaConfirmar(ByVal _IDUsuario As String, ByRef _IDTarea As String) As Boolean
        Return _ObtieneTareaConfirmar(_IDUsuario, _IDTarea)
    End Function

    ''' <summary>
    ''' Crea todas las tareas de resurtido a pasillo de surtido para una bodega - compañia. Si Reabasto = PasillodeSurtidoActual, se estan creando solamente para aquellas ubicaciones de pasillo que estan actualmente activas
    ''' </summary>
    ''' <param name="IDCompania"></param>
    ''' <param name="IDBodega"></param>
    ''' <param name="OpcionReabasto"></param>
    ''' <remarks></remarks>
    Public Sub CreaTareasResurtido(ByVal IDCompania As Long, ByVal IDBodega As Long, ByVal OpcionReabasto As CriterioReabasto)
        _CreaTareasResurtido(IDCompania, IDBodega, OpcionReabasto)
    End Sub

    Public Sub CreaTareasResurtido(ByVal IDCompania As Long, ByVal IDBodega As Long, ByVal FechaDocumento As Date)
        _CreaTareasResurtido(IDCompania, IDBodega, FechaDocumento)
    End Sub


    Public Sub EliminaTareasReabasto(ByVal IDCompania As Long, ByVal IDBodega As Long)
        _EliminaTareasReabasto(IDCompania, IDBodega)
    End Sub

    ''' <summary>
    ''' Uses the four-argument overload, which works without a task and never deletes one.
    ''' </summary>
    Public Function RequiereResurtido(ByVal lIDBodega As Long, ByVal lIDUbicacion As Long, ByVal lIDCompania As Long, ByVal sIDProducto As String) As Boolean
        Return _RequiereResurtido(lIDBodega, lIDUbicacion, lIDCompania, sIDProducto)
    End Function
#End Region

End Class
