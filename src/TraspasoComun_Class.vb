''' <summary>
''' Moves a pallet set (conjunto) from its current location to a destination location inside one
''' database transaction, and also reserves or releases a set's transfer task ahead of the move.
''' Failures travel through the inherited _Err and _ErrorStr fields rather than exceptions: most
''' helpers clear them on success and copy the collaborator's error on failure, and callers test
''' _Err before the next step. A chain therefore stops at its first failure, and _Procesa then
''' commits or rolls back. The shared _Conjunto holds the set being worked on, and its Comando,
''' taken from _TransaccionDB, is handed to most entity objects created here so their writes share
''' the transaction. _TraspasoConjunto loads and checks the set, validates the destination's state,
''' usage, storage ranges, mixing rules and capacity, then frees the origin, relocates and positions
''' the set, logs the move and drops its task. When an ID names a container rather than a set, the
''' work goes to TraspasoContenedor_Class instead.
''' </summary>
Public Class TraspasoComun_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' The set being moved or reserved. _DatosConjunto, _ApartaDatosConjunto and
    ''' _RechazaDatosConjunto load it by key, and its Comando is copied into the entity objects the
    ''' helpers create. It is never created in this class, so it must be assigned before any entry
    ''' point runs. _TraspasoConjunto and _RechazaConjunto set it to Nothing when they finish, so a
    ''' fresh instance is needed before reuse, including before the IDConjunto property is read.
    ''' </summary>
    Protected _Conjunto As Conjunto_Class
    Protected _IDUsuario As String
    ''' <summary>
    ''' Transaction type written into the TransConjunto log by _AgregaTransConjunto.
    ''' _TraspasoConjunto overwrites it with TipoTransaccion.TraspasoInterno (11) before doing any
    ''' work.
    ''' </summary>
    Protected _IDTipoTransaccion As Integer
    Protected _IDRol As Integer
    ''' <summary>
    ''' Destination warehouse, used as the key for the destination location, for its capacity counts
    ''' and for its state update.
    ''' </summary>
    Protected _IDBodega As Long
    ''' <summary>
    ''' Destination location ID, compared with the set's current location and with the IDs returned
    ''' by range queries. _TraspasoConjunto may rewrite it before validation, and it is narrowed to
    ''' Integer when the location state is written, so it must fit in that range there.
    ''' </summary>
    Protected _IDUbicacion As Long
    ''' <summary>
    ''' Ingreso type read from the set's ingreso document by _DatosDocumentoIngreso. It is one of
    ''' the keys of the ConfiguracionUbicacion lookup, so the document must be read first.
    ''' </summary>
    Protected _IDTipoIngreso As Integer
    ''' <summary>
    ''' Completo or Incompleto, computed by _ArmadoConjunto while the set is loaded, and used as a
    ''' key of the ConfiguracionUbicacion lookup.
    ''' </summary>
    Protected _IDEstadoArmado As Integer
    ''' <summary>
    ''' These four fields are copied from the destination row by _ValidaUbicacion(Ubicacion) before
    ''' any check runs. Usage selects the fixed-picking or general capacity path, and type selects
    ''' both the capacity rule and the position rule. _Capacidad is the limit in CONJUNTO and PIEZA
    ''' modes, and _Volumen is the limit in VOLUMEN mode.
    ''' </summary>
    Protected _IDUsoUbicacion As Integer
    Protected _IDTipoUbicacion As Integer
    Protected _Capacidad As Integer
    Protected _Volumen As Double
    ''' <summary>
    ''' Origin code from the set's ingreso document; it chooses the RangoOrigen rows when the
    ''' configuration asks for origin ranges.
    ''' </summary>
    Protected _IDOrigen As String
    ''' <summary>
    ''' Set by _ExisteContenedor when the requested ID is found as a container. _Contenedor then
    ''' sends reservation, release and move down the TraspasoContenedor_Class path using this ID.
    ''' </summary>
    Protected _IDContenedor As String
    Protected _Contenedor As Boolean
    ''' <summary>
    ''' Only the exact string "SI" has an effect. InicioTransaccion makes the entry points obtain a
    ''' new transaction from TipoTransaccionDB with "strConnSQL", and FinTransaccion makes
    ''' _TraspasoConjunto run _Procesa at the end. When InicioTransaccion is not "SI", the caller
    ''' must already have put a transaction in TransaccionDB, because its cmd is read at once.
    ''' </summary>
    Protected _InicioTransaccion As String
    Protected _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction object whose members cmd, commit, rollback, Err and ErrorStr are
    ''' resolved at run time, so a wrong object only fails when one of them is reached.
    ''' </summary>
    Protected _TransaccionDB As Object
    ''' <summary>
    ''' Capacity unit of the destination: "CONJUNTO", "PIEZA" or "VOLUMEN". It starts as "CONJUNTO"
    ''' and is overwritten from ConfiguracionBodegaCompania by _CuentaConjuntoPorUbicacionEnDestino.
    ''' That count must therefore run before _CuentaConjuntoTareaPorUbicacionEnDestino and
    ''' _ComparaConjunto read this field.
    ''' </summary>
    Protected _CapacidadUbicacion As String = "CONJUNTO"
    ''' <summary>
    ''' Company, quantity, quality, product and origin location are copied from the set by
    ''' _DatosConjunto. _IDUbicacionOrigen keeps the origin after _ModificaConjunto has moved the
    ''' set, so _LiberaFila and the subproject rules can still see where it came from.
    ''' </summary>
    Protected _IDCompania As String
    Protected _Cantidad As Double
    Protected _IDEstadoCalidad As String
    Protected _IDProducto As String
    Protected _IDUbicacionOrigen As Long
    ''' <summary>
    ''' Both this field and _Comment receive the set's Observacion in _DatosConjunto and are passed
    ''' to the external per-pallet outbound call.
    ''' </summary>
    Protected _Descripcion As String
    Protected _Comment As String
    ''' <summary>
    ''' Scratch range reused by _ValidaRangoUbicacion. It is reset and refilled from each array
    ''' element, and _UbicacionEnRango reads its bounds.
    ''' </summary>
    Protected _RangoUbicacion As Rango
    ''' <summary>
    ''' Passed through to TraspasoContenedor_Class when a whole container is moved.
    ''' </summary>
    Protected _EsDeReabasto As String
    ''' <summary>
    ''' When True, reservation accepts a transfer task that belongs to another user or is in another
    ''' state. _DatosConjuntoTarea also uses it to take an existing task over for the current user.
    ''' </summary>
    Protected _EsTraspasoAutomatico As Boolean
    ''' <summary>
    ''' Reads and writes straight through _Conjunto, so it throws NullReferenceException while
    ''' _Conjunto is Nothing, for example after _TraspasoConjunto has finished.
    ''' </summary>
    Protected Property IDConjunto() As String
        Get
            IDConjunto = _Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            _Conjunto.IDConjunto = Value
        End Set
    End Property
    Protected Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Protected Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Protected Property IDUbicacion() As Long
        Get
            IDUbicacion = _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property
    Protected Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    Protected Property IDTipoTransaccion() As Integer
        Get
            IDTipoTransaccion = _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property
    Protected Property IDContenedor() As String
        Get
            IDContenedor = _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property
    Protected Property Contenedor() As Boolean
        Get
            Contenedor = _Contenedor
        End Get
        Set(ByVal Value As Boolean)
            _Contenedor = Value
        End Set
    End Property
    Protected Property InicioTransaccion() As String
        Get
            InicioTransaccion = _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property
    Protected Property FinTransaccion() As String
        Get
            FinTransaccion = _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property
    Protected Property TransaccionDB() As Object
        Get
            TransaccionDB = _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property
    Protected Property EsDeReabasto() As String
        Get
            EsDeReabasto = _EsDeReabasto
        End Get
        Set(ByVal value As String)
            _EsDeReabasto = value
        End Set
    End Property
    ''' <summary>
    ''' The only property exposed publicly. It is copied onto TraspasoContenedor_Class in the
    ''' container reservation path and read by the task ownership checks.
    ''' </summary>
    Public Property EsTraspasoAutomatico() As Boolean
        Get
            Return _EsTraspasoAutomatico
        End Get
        Set(ByVal value As Boolean)
            _EsTraspasoAutomatico = value
        End Set
    End Property
    Protected Property IDCompania() As String
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property
    Protected Property Cantidad() As Double
        Get
            Cantidad = _Cantidad
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Value
        End Set
    End Property
    Protected Property IDEstadoCalidad() As String
        Get
            IDEstadoCalidad = _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Protected Property IDProducto() As String
        Get
            IDProducto = _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Protected Property IDUbicacionOrigen() As Long
        Get
            IDUbicacionOrigen = _IDUbicacionOrigen
        End Get
        Set(ByVal Value As Long)
            _IDUbicacionOrigen = Value
        End Set
    End Property
    Protected Property Comment() As String
        Get
            Comment = _Comment
        End Get
        Set(ByVal Value As String)
            _Comment = Value
        End Set
    End Property
    Protected Property Descripcion() As String
        Get
            Descripcion = _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property
    ''' <summary>
    ''' Rolls back and keeps the earlier error, unless the rollback itself fails, in which case the
    ''' rollback's error replaces it.
    ''' </summary>
    Protected Sub _Rollback()
        _TransaccionDB.rollback()
        If _TransaccionDB.Err = True Then
            _Err = _TransaccionDB.Err
            _ErrorStr = _TransaccionDB.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Ends the transaction according to _Err. With no error it commits; if the commit fails, that
    ''' error is recorded and a rollback is tried, and a failing rollback replaces the commit's
    ''' error. With an error present it only rolls back, keeping the original message unless the
    ''' rollback fails. Every step must already have run on _TransaccionDB, since this call finishes
    ''' it.
    ''' </summary>
    Protected Sub _Procesa()
        If Not _Err Then
            _TransaccionDB.commit()
            If _TransaccionDB.Err = False Then
                ' Clears any leftover message so a successful commit reports success.
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = _TransaccionDB.Err
                _ErrorStr = _TransaccionDB.ErrorStr
                ' A failed commit is followed by a rollback so the pending work is undone. The
                ' commit's message stays unless the rollback also fails.
                _TransaccionDB.rollback()
                If _TransaccionDB.Err = True Then
                    _Err = _TransaccionDB.Err
                    _ErrorStr = _TransaccionDB.ErrorStr
                End If
            End If
        Else
            _TransaccionDB.rollback()
            If _TransaccionDB.Err = True Then
                _Err = _TransaccionDB.Err
                _ErrorStr = _TransaccionDB.ErrorStr
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reserves a whole container for transfer by delegating to TraspasoContenedor_Class and
    ''' passing the shared transaction object. EsTraspasoAutomatico is copied across so the same
    ''' ownership relaxation applies there.
    ''' </summary>
    Protected Sub _ApartaDatosConjuntoTareaContenedor()
        Dim ClassTraspasoContenedor As New TraspasoContenedor_Class
        ClassTraspasoContenedor.EsTraspasoAutomatico = EsTraspasoAutomatico
        ClassTraspasoContenedor.ApartaContenedorParaTraspaso(IDContenedor, IDUsuario, TransaccionDB)
        If Not ClassTraspasoContenedor.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassTraspasoContenedor.Err : _ErrorStr = ClassTraspasoContenedor.ErrorStr
        End If
        ClassTraspasoContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Turns an existing task into a transfer task: the type is forced to Traspaso (6), the state
    ''' and user are replaced, and the row is updated. The reservation path uses it to take over a
    ''' task of type Surtido_ApartadoXSurtido (5).
    ''' </summary>
    Protected Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iEstadoTarea As Integer, _
                                            ByVal sIDUsuario As String)
        ConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso
        ConjuntoTarea.IDEstadoTarea = iEstadoTarea
        ConjuntoTarea.IDUsuario = sIDUsuario
        ConjuntoTarea.Modifica()
        If Not ConjuntoTarea.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err : _ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Creates the transfer task when the set has none. The current location is the set's location,
    ''' the final location and equipment are 0, the state is EnProcesoUsuario (5), and the owner is
    ''' the current user, which is the value later ownership checks compare against.
    ''' </summary>
    Protected Sub _AgregaConjuntoTarea()
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ClassConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso
        ClassConjuntoTarea.IDBodega = _Conjunto.IDBodega
        ClassConjuntoTarea.IDUbicacionActual = _Conjunto.IDUbicacion
        ClassConjuntoTarea.IDUbicacionFinal = 0
        ClassConjuntoTarea.IDEquipo = 0
        ClassConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario
        ClassConjuntoTarea.CantidadTransito = 0
        ClassConjuntoTarea.IDUsuario = IDUsuario
        ClassConjuntoTarea.Agrega()
        If Not ClassConjuntoTarea.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Reserves the set for transfer by checking its task row. With no row, a new task is created,
    ''' and an existing Surtido_ApartadoXSurtido task is converted to a transfer task for the
    ''' current user. An existing Traspaso task passes when it is in EnProcesoUsuario and owned by
    ''' the current user, or when EsTraspasoAutomatico is True, and any other task type fails. For
    ''' example, a Traspaso task in state 5 held by another user fails with a message naming that
    ''' user unless the transfer is automatic.
    ''' </summary>
    Protected Sub _ApartaDatosConjuntoTarea()
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ' The number of task rows for the set's key decides between creating a task and checking
        ' the existing one.
        Dim iCuenta As Integer = ClassConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
        If Not ClassConjuntoTarea.Err Then
            If iCuenta = 0 Then
                _AgregaConjuntoTarea()
            Else
                ClassConjuntoTarea.SeleccionaProceso()
                If Not ClassConjuntoTarea.Err Then
                    If ClassConjuntoTarea.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                        _ModificaConjuntoTarea(ClassConjuntoTarea, EstadoTarea.EnProcesoUsuario, IDUsuario)
                    Else
                        If ClassConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso Then
                            If ClassConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Or _
                               EsTraspasoAutomatico Then
                                ' With EsTraspasoAutomatico, both this ownership test and the
                                ' state test above pass, so an automatic transfer reuses any
                                ' existing Traspaso task as it stands.
                                If ClassConjuntoTarea.IDUsuario = IDUsuario Or EsTraspasoAutomatico Then
                                    _Err = False : _ErrorStr = Nothing
                                Else
                                    _Err = True
                                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ClassConjuntoTarea.IDUsuario
                                End If
                            Else
                                _Err = True
                                ' ToString on the enum value gives its name, so the message shows
                                ' EnProcesoUsuario rather than 5.
                                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.EnProcesoUsuario.ToString
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "No hay traspaso porque el pallet " & _Conjunto.IDConjunto & " no se encuentra en conjunto tarea con valor " & TipoTarea.Traspaso.ToString
                        End If
                    End If
                Else
                    _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
                End If
            End If
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Loads the set by key for reservation. When the load fails, the ID is checked as a container;
    ''' if one exists, the error is cleared and Contenedor is True, so _ApartaConjunto takes the
    ''' container path instead of failing.
    ''' </summary>
    Protected Sub _ApartaDatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err : _ErrorStr = _Conjunto.ErrorStr
            _ExisteContenedor()
            If Me.Contenedor = True Then
                _Err = False : _ErrorStr = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reservation entry point. It opens the transaction when InicioTransaccion is "SI", points
    ''' _Conjunto at its command, loads the set or container and reserves its task. It always ends
    ''' with _Procesa, so success commits and failure rolls back here whatever FinTransaccion holds.
    ''' </summary>
    Protected Sub _ApartaConjunto()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        ' This must come before any load so the entity objects built from _Conjunto.Comando run on
        ' this transaction; with no transaction assigned, this line throws.
        _Conjunto.Comando = _TransaccionDB.cmd
        _ApartaDatosConjunto()
        If Not _Err Then
            If Not Contenedor Then
                _ApartaDatosConjuntoTarea()
            Else
                _ApartaDatosConjuntoTareaContenedor()
            End If
        End If
        _Procesa()
    End Sub
    Protected Sub _EliminaFila(ByVal Fila As Fila_Class)
        Fila.Elimina()
        If Not Fila.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = Fila.Err : _ErrorStr = Fila.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Fills the Fila key with the set's warehouse, origin location, company and product, then
    ''' counts matching rows into dProductos. When there is at least one row, it loads that row so
    ''' _EliminaFila can delete it. A count of 0 is not an error.
    ''' </summary>
    Protected Sub _DatosFila(ByRef Fila As Fila_Class, ByRef dProductos As Double)
        Fila.IDBodega = _Conjunto.IDBodega
        Fila.IDUbicacion = _IDUbicacionOrigen
        Fila.IDCompania = _Conjunto.IDCompania
        Fila.IDProducto = _Conjunto.IDProducto
        ' The count is returned into a Double, and only a value above 0.0 loads the row.
        dProductos = Fila.CuentaPorCondicion(Fila_Class.OpcionCuenta.CuentaPorLlave)
        If Not _Err Then
            If dProductos > 0.0 Then
                Fila.SeleccionaProceso()
                If Not Fila.Err Then
                    _Err = False : _ErrorStr = Nothing
                Else
                    _Err = Fila.Err : _ErrorStr = Fila.ErrorStr
                End If
            Else
                _Err = False : _ErrorStr = Nothing
            End If
        Else
            _Err = Fila.Err : _ErrorStr = Fila.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Deletes the origin's Fila row once the origin holds no pallets. It runs after
    ''' _ModificaConjunto in the move chain, so the moved set already carries its new location when
    ''' the origin is counted. For example, an origin that still counts one pallet keeps its row,
    ''' and a count of 0 removes it.
    ''' </summary>
    Protected Sub _LiberaFila()
        Dim ClassFila As New Fila_Class
        ClassFila.Comando = _Conjunto.Comando
        Dim dProductos As Double
        _DatosFila(ClassFila, dProductos)
        If Not _Err Then
            If dProductos > 0.0 Then
                Dim dPallets As Double
                Dim ClassConjunto As New Conjunto_Class
                ClassConjunto.Comando = _Conjunto.Comando
                ClassConjunto.IDBodega = _Conjunto.IDBodega
                ClassConjunto.IDUbicacion = _IDUbicacionOrigen
                ' Counts the pallets left at the origin; only an exact 0 deletes the row.
                dPallets = ClassConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
                If Not ClassConjunto.Err Then
                    If dPallets = 0 Then
                        _EliminaFila(ClassFila)
                    Else
                        _Err = False : _ErrorStr = Nothing
                    End If
                Else
                    _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
                End If
            Else
                _Err = False : _ErrorStr = Nothing
            End If
        End If
        ClassFila = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the set's task by IDConjunto after the move, which releases the reservation made
    ''' beforehand.
    ''' </summary>
    Protected Sub _EliminaConjuntoTarea()
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ClassConjuntoTarea.Elimina()
        If Not ClassConjuntoTarea.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Logs the move as a TransConjunto row copied from _Conjunto. It runs after _ModificaConjunto
    ''' and _PosicionConjunto, so the copy carries the destination and the new position. The
    ''' document fields are left as Nothing, equipment is 0, and the timestamp is the current local
    ''' time.
    ''' </summary>
    Protected Sub _AgregaTransConjunto()
        Dim ClassTransConjunto As New TransConjunto_Class
        ClassTransConjunto.Comando = _Conjunto.Comando
        ClassTransConjunto.CopiaConjunto(_Conjunto)
        ClassTransConjunto.FechaHora = Date.Now
        ClassTransConjunto.IDUsuario = IDUsuario
        ClassTransConjunto.IDTipoTransaccion = IDTipoTransaccion
        ClassTransConjunto.IDDocumentoMovimientoInterno = Nothing
        ClassTransConjunto.IDDocumentoSalida = Nothing
        ClassTransConjunto.IDDetalleSalida = Nothing
        ClassTransConjunto.IDSubdetalleSalida = Nothing
        ClassTransConjunto.IDRol = IDRol
        ClassTransConjunto.IDEquipo = 0
        ClassTransConjunto.Agrega()
        If Not ClassTransConjunto.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassTransConjunto.Err : _ErrorStr = ClassTransConjunto.ErrorStr
        End If
        ClassTransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Writes the given position onto the set and saves the set through Modifica.
    ''' </summary>
    Protected Sub AsignaPosicion(ByVal iPosicion As Integer)
        _Conjunto.Posicion = iPosicion
        _Conjunto.Modifica()
        If Not _Conjunto.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err : _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Returns the highest position held by pallets at the set's current location, which during a
    ''' move is already the destination. It returns 0 with _Err set when the query fails.
    ''' </summary>
    Protected Function _MaximaPosicion() As Integer
        _MaximaPosicion = 0
        Dim ClassConjunto As New Conjunto_Class
        ClassConjunto.Comando = _Conjunto.Comando
        ClassConjunto.IDBodega = _Conjunto.IDBodega
        ClassConjunto.IDUbicacion = _Conjunto.IDUbicacion
        Dim iMaxima As Integer
        ' The MaximaPosicion option makes CuentaPorCondicion return a highest position rather than
        ' a count.
        iMaxima = ClassConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.MaximaPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not ClassConjunto.Err Then
            _MaximaPosicion = iMaxima
        Else
            _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
        End If
        ClassConjunto = Nothing
        Return _MaximaPosicion
    End Function
    ''' <summary>
    ''' Returns the figure the Conjunto entity gives for the set's current location with the
    ''' CuentaPorUbicacionPosicion option. It returns 0 with _Err set on failure.
    ''' </summary>
    Protected Function _CuentaConfirmadas() As Integer
        _CuentaConfirmadas = 0
        Dim ClassConjunto As New Conjunto_Class
        ClassConjunto.Comando = _Conjunto.Comando
        ClassConjunto.IDBodega = _Conjunto.IDBodega
        ClassConjunto.IDUbicacion = _Conjunto.IDUbicacion
        Dim iCuenta As Integer
        iCuenta = ClassConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not ClassConjunto.Err Then
            _CuentaConfirmadas = iCuenta
        Else
            _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
        End If
        ClassConjunto = Nothing
        Return _CuentaConfirmadas
    End Function
    ''' <summary>
    ''' Chooses the set's position in the destination from the location type. Simple and Multiple
    ''' use 1. Fila and Fondo count from the back as capacity minus the counted sets plus 1, so
    ''' capacity 4 with 1 counted gives 4. Tunel appends after the highest position, so a maximum of
    ''' 3 gives 4. Any other type leaves the position at 0, and nothing is written when a query
    ''' fails.
    ''' </summary>
    Protected Sub _PosicionConjunto()
        Dim iPosicion As Integer, iConfirmadas As Integer
        Select Case _IDTipoUbicacion
            Case TipoUbicacion.Simple
                iPosicion = 1
            Case TipoUbicacion.Multiple
                iPosicion = 1
            Case TipoUbicacion.Fila
                iConfirmadas = _CuentaConfirmadas()
                iPosicion = _Capacidad - iConfirmadas + 1
            Case TipoUbicacion.Fondo
                iConfirmadas = _CuentaConfirmadas()
                iPosicion = _Capacidad - iConfirmadas + 1
            Case TipoUbicacion.Tunel
                iPosicion = _MaximaPosicion() + 1
        End Select
        If Not _Err Then
            AsignaPosicion(iPosicion)
        End If
    End Sub
    ''' <summary>
    ''' Moves the set to the destination, copies IDConjunto into IDContenedor and saves. The
    ''' position, log and Fila steps that follow depend on this new location.
    ''' </summary>
    Protected Sub _ModificaConjunto()
        _Conjunto.IDUbicacion = IDUbicacion
        _Conjunto.IDContenedor = _Conjunto.IDConjunto
        _Conjunto.Modifica()
        If Not _Conjunto.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err : _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Writes only the location state, through the EstadoUbicacion modification option. The
    ''' location ID parameter is an Integer, so Long IDs passed in are narrowed, explicitly with
    ''' CInt or implicitly, and throw OverflowException beyond the Integer range.
    ''' </summary>
    Protected Sub _ModificaEstadoUbicacion(ByVal lIDBodega As Long, ByVal iIDUbicacion As Integer, _
                                            ByVal iIDEstadoUbicacion As Integer)
        Dim ClassUbicacion As New Ubicacion_Class
        ClassUbicacion.Comando = _Conjunto.Comando
        ClassUbicacion.IDBodega = lIDBodega
        ClassUbicacion.IDUbicacion = iIDUbicacion
        ClassUbicacion.IDEstadoUbicacion = iIDEstadoUbicacion
        ClassUbicacion.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)
        If Not ClassUbicacion.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassUbicacion.Err : _ErrorStr = ClassUbicacion.ErrorStr
        End If
        ClassUbicacion = Nothing
    End Sub
    ''' <summary>
    ''' Tallies the pending tasks whose final location is the destination and whose type is
    ''' PorConfirmarUbicacion or Traspaso. iConjuntos receives the row count. For each row, the set
    ''' is loaded, and when it has the moved set's product, the product count, boxes and units are
    ''' increased. Those three outputs are added to rather than assigned, so the caller must pass
    ''' zeroed counters, and the scan stops at the first set that fails to load.
    ''' </summary>
    Protected Sub _ConjuntoCajaUnidadTareaEnDestino(ByRef iConjuntos As Integer, ByRef iConjuntosDelProducto As Integer,
                                              ByRef iCajas As Integer, ByRef iUnidades As Integer)
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        Dim ClassConjunto As New Conjunto_Class
        Dim DataSetConjuntoTarea As DataSet
        Dim DataTableConjuntoTarea As DataTable
        Dim iRow As Integer = 0
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDBodega = _IDBodega
        ClassConjuntoTarea.IDUbicacionFinal = _IDUbicacion
        ' The & operator turns each enum into its number, so the list sent is "3,6".
        ClassConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & _
                                            "," & TipoTarea.Traspaso
        DataSetConjuntoTarea = ClassConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacion)
        If Not ClassConjuntoTarea.Err Then
            DataTableConjuntoTarea = DataSetConjuntoTarea.Tables(0)
            If DataTableConjuntoTarea.Rows.Count > 0 Then
                Dim RowConjuntoTarea As DataRow
                ' Every pending set counts toward iConjuntos, whatever its product.
                iConjuntos = DataTableConjuntoTarea.Rows.Count
                For Each RowConjuntoTarea In DataTableConjuntoTarea.Rows
                    ClassConjuntoTarea.IDConjunto = DataTableConjuntoTarea.Rows(iRow).Item("IDConjunto")
                    ClassConjunto.Reinicia()
                    ClassConjunto.Comando = _Conjunto.Comando
                    ClassConjunto.IDConjunto = ClassConjuntoTarea.IDConjunto
                    ClassConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If Not ClassConjunto.Err Then
                        If _Conjunto.IDProducto = ClassConjunto.IDProducto Then
                            iConjuntosDelProducto += 1
                            ' Boxes are rounded up per set by _CuentaCajas. Two sets of 25 units
                            ' at 12 per box therefore add 3 + 3 = 6 boxes, while rounding their
                            ' combined 50 units once would give 5.
                            iCajas += _CuentaCajas(ClassConjunto.Cantidad, ClassConjunto.UnidadXCaja)
                            ' The Double quantity is added into an Integer, so fractional
                            ' quantities are rounded to the nearest whole number in this step.
                            iUnidades += ClassConjunto.Cantidad
                        End If
                        iRow += 1
                    Else
                        _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
                        Exit For
                    End If
                Next
            Else
                iConjuntos = 0
                iConjuntosDelProducto = 0
                iCajas = 0
                iUnidades = 0
            End If
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
        ClassConjunto = Nothing
        ' The DataTable is Nothing when the query failed, which is why each Dispose is guarded
        ' separately.
        If Not DataSetConjuntoTarea Is Nothing Then
            DataSetConjuntoTarea.Dispose()
            DataSetConjuntoTarea = Nothing
        End If
        If Not DataTableConjuntoTarea Is Nothing Then
            DataTableConjuntoTarea.Dispose()
            DataTableConjuntoTarea = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same tally as the pending-task version, for sets already stored at the destination. All rows
    ''' count toward iConjuntos, and rows with the moved set's product add to the product count,
    ''' boxes and units, which the caller must pass in as zero. Product, units per box and quantity
    ''' are read straight from the query rows, so no per-set load is needed.
    ''' </summary>
    Protected Sub _ConjuntoCajaUnidadEnDestino(ByRef iConjuntos As Integer, ByRef iConjuntosDelProducto As Integer, _
                                                ByRef iCajas As Integer, ByRef iUnidades As Integer)
        Dim ClassConjunto As New Conjunto_Class
        Dim DataSetConjunto As DataSet
        Dim DataTableConjunto As DataTable
        Dim iRow As Integer = 0
        ClassConjunto.Comando = _Conjunto.Comando
        ClassConjunto.IDBodega = _IDBodega
        ClassConjunto.IDUbicacion = _IDUbicacion
        DataSetConjunto = ClassConjunto.SeleccionaBuscaGeneral(False)
        If Not ClassConjunto.Err Then
            DataTableConjunto = DataSetConjunto.Tables(0)
            If DataTableConjunto.Rows.Count > 0 Then
                Dim RowConjunto As DataRow
                iConjuntos = DataTableConjunto.Rows.Count
                For Each RowConjunto In DataTableConjunto.Rows
                    ClassConjunto.IDProducto = DataTableConjunto.Rows(iRow).Item("IDProducto")
                    ClassConjunto.UnidadXCaja = DataTableConjunto.Rows(iRow).Item("UnidadXCaja")
                    ClassConjunto.Cantidad = DataTableConjunto.Rows(iRow).Item("Cantidad")
                    If _Conjunto.IDProducto = ClassConjunto.IDProducto Then
                        iConjuntosDelProducto += 1
                        iCajas += _CuentaCajas(ClassConjunto.Cantidad, ClassConjunto.UnidadXCaja)
                        iUnidades += ClassConjunto.Cantidad
                    End If
                    iRow += 1
                Next
            Else
                iConjuntos = 0
                iConjuntosDelProducto = 0
                iCajas = 0
                iUnidades = 0
            End If
        Else
            _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
        End If
        ClassConjunto = Nothing
        If Not DataSetConjunto Is Nothing Then
            DataSetConjunto.Dispose()
            DataSetConjunto = Nothing
        End If
        If Not DataTableConjunto Is Nothing Then
            DataTableConjunto.Dispose()
            DataTableConjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Capacity check for fixed-picking locations that hold more than one set. The stored and
    ''' pending tallies are combined, the moved set is added as one more set, and the pick-aisle
    ''' settings decide the unit. Conjunto reposition compares set counts, Caja compares boxes
    ''' including the moved set's boxes, and Unidad compares units including its quantity. For
    ''' example, 2 stored sets and 1 pending set give 4 sets once the moved set is counted.
    ''' </summary>
    Protected Sub _CuentaCajaUnidadSurtidoFijo()
        Dim iConjuntosEnDestino As Integer
        Dim iConjuntosDelProductoEnDestino As Integer
        Dim iMasCajaEnDestino As Integer
        Dim iMasUnidadEnDestino As Integer
        _ConjuntoCajaUnidadEnDestino(iConjuntosEnDestino, iConjuntosDelProductoEnDestino, iMasCajaEnDestino, iMasUnidadEnDestino)
        If Not _Err Then
            Dim iCantidadTareaEnDestino, iRestanteCajaTareaEnDestino, iCajaTareaEnDestino, iUnidadTareaEnDestino As Integer
            _ConjuntoCajaUnidadTareaEnDestino(iCantidadTareaEnDestino, iRestanteCajaTareaEnDestino, iCajaTareaEnDestino, _
                                            iUnidadTareaEnDestino)
            If Not _Err Then
                ' Adds the pending count plus 1 for the set being moved; the product count on the
                ' next line gets the same plus 1.
                iConjuntosEnDestino += iCantidadTareaEnDestino + 1
                iConjuntosDelProductoEnDestino += iRestanteCajaTareaEnDestino + 1
                iMasCajaEnDestino += iCajaTareaEnDestino
                iMasUnidadEnDestino += iUnidadTareaEnDestino
                Dim dCapacidad As Double, iIDTipoReposicion As Integer
                ' Capacity here is Minimo plus Reordenar from the pick-aisle row, not the
                ' location's own capacity.
                _DatosPasilloSurtido(dCapacidad, iIDTipoReposicion)
                If Not _Err Then
                    Select Case iIDTipoReposicion
                        Case TipoReposicion.Conjunto
                            _TraspasaUbicacionSurtidoFijoConjunto(iConjuntosEnDestino, iConjuntosDelProductoEnDestino, dCapacidad)
                        Case TipoReposicion.Caja
                            ' The moved set's boxes are added only for box reposition, and its
                            ' units only for unit reposition.
                            iMasCajaEnDestino += _CuentaCajas(_Conjunto.Cantidad, _Conjunto.UnidadXCaja)
                            _TraspasaUbicacionSurtidoFijoCajaUnidad(iMasCajaEnDestino, dCapacidad)
                        Case TipoReposicion.Unidad
                            ' The set's Double quantity is added into an Integer, so any fraction
                            ' is rounded.
                            iMasUnidadEnDestino += _Conjunto.Cantidad
                            _TraspasaUbicacionSurtidoFijoCajaUnidad(iMasUnidadEnDestino, dCapacidad)
                    End Select
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the mixing rules against stored sets, then against pending sets, and only then the
    ''' fixed-picking capacity check. A rejected mix already leaves _Err set with the specific
    ''' reason from the mixing check, so that message reaches the caller.
    ''' </summary>
    Protected Sub _RevisaNoSimpleSurtidoFijo(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)
        Dim bExito As Boolean
        bExito = _MezclaConjuntoEnDestino(CriterioAlmacenaje)
        If Not _Err Then
            If bExito Then
                bExito = _MezclaConjuntoTareaEnDestino(CriterioAlmacenaje)
                If Not _Err Then
                    If bExito Then
                        _CuentaCajaUnidadSurtidoFijo()
                    Else
                        _Err = True : _ErrorStr = "No hay capacidad en la localidad destino"
                    End If
                End If
            Else
                _Err = True : _ErrorStr = "No hay capacidad en la localidad destino"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets mode. The total set count must not exceed the location's capacity, and the product's
    ''' set count must not exceed the pick-aisle capacity. Reaching the location capacity exactly
    ''' marks it Ocupado; otherwise it stays Libre. For example, capacity 3 with 3 sets gives
    ''' Ocupado, and 4 sets fails.
    ''' </summary>
    Protected Sub _TraspasaUbicacionSurtidoFijoConjunto(ByVal iConjuntos As Integer, ByVal iConjuntosDelProducto As Integer, _
                                                        ByVal dCapacidad As Double)
        If iConjuntos <= _Capacidad Then
            Dim iEstadoUbicacion As Integer
            If iConjuntos = _Capacidad Then
                iEstadoUbicacion = EstadoUbicacion.Ocupado
            Else
                iEstadoUbicacion = EstadoUbicacion.Libre
            End If
            If iConjuntosDelProducto <= dCapacidad Then
                _ModificaEstadoUbicacion(_IDBodega, CInt(_IDUbicacion), iEstadoUbicacion)
            Else
                _Err = True : _ErrorStr = "No hay capacidad en la localidad destino"
            End If
        Else
            _Err = True : _ErrorStr = "No hay capacidad en la localidad destino"
        End If
    End Sub
    ''' <summary>
    ''' Boxes or units mode. A total within the pick-aisle capacity writes the state Libre, and a
    ''' larger total fails without writing anything. For example, 40 boxes against a capacity of 50
    ''' passes, and 60 fails.
    ''' </summary>
    Protected Sub _TraspasaUbicacionSurtidoFijoCajaUnidad(ByVal iCantidadTotal As Integer, ByVal dCapacidad As Double)
        If iCantidadTotal <= dCapacidad Then
            Dim iEstadoUbicacion As Integer
            If iCantidadTotal = dCapacidad Then
                iEstadoUbicacion = EstadoUbicacion.Libre
            Else
                iEstadoUbicacion = EstadoUbicacion.Libre
            End If
            _ModificaEstadoUbicacion(IDBodega, CInt(IDUbicacion), iEstadoUbicacion)
        Else
            _Err = True : _ErrorStr = "No hay capacidad en la ubicacion destino"
        End If
    End Sub

    ''' <summary>
    ''' Returns the quantity and units per box of the first pending set of the moved set's company
    ''' and product at the destination, or 0 and 0 when there is none. Only that first set is read.
    ''' </summary>
    Protected Sub _CantidadUnidadXCajaConjuntoTareaEnDestino(ByRef dCantidad As Double, ByRef dUnidadXCaja As Double)
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        Dim ClassConjunto As New Conjunto_Class
        Dim DataSetConjuntoTarea As DataSet
        Dim DataTableConjuntoTarea As DataTable
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDBodega = IDBodega
        ClassConjuntoTarea.IDUbicacionFinal = IDUbicacion
        ClassConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & _
                                            "," & TipoTarea.Traspaso
        ClassConjuntoTarea.IDCompania = _Conjunto.IDCompania
        ClassConjuntoTarea.IDProducto = _Conjunto.IDProducto
        DataSetConjuntoTarea = ClassConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacionProducto)
        If Not ClassConjuntoTarea.Err Then
            DataTableConjuntoTarea = DataSetConjuntoTarea.Tables(0)
            If DataTableConjuntoTarea.Rows.Count > 0 Then
                ' Only the first row is used; its IDConjunto is loaded to obtain the quantity and
                ' units per box.
                ClassConjuntoTarea.IDConjunto = DataTableConjuntoTarea.Rows(0).Item("IDConjunto")
                ClassConjunto.Comando = _Conjunto.Comando
                ClassConjunto.IDConjunto = ClassConjuntoTarea.IDConjunto
                ClassConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If Not ClassConjunto.Err Then
                    dCantidad = ClassConjunto.Cantidad
                    dUnidadXCaja = ClassConjunto.UnidadXCaja
                Else
                    _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
                End If
            Else
                dCantidad = 0
                dUnidadXCaja = 0
            End If
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
        ClassConjunto = Nothing
        If Not DataSetConjuntoTarea Is Nothing Then
            DataSetConjuntoTarea.Dispose()
            DataSetConjuntoTarea = Nothing
        End If
        If Not DataTableConjuntoTarea Is Nothing Then
            DataTableConjuntoTarea.Dispose()
            DataTableConjuntoTarea = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Stored-set counterpart of the pending version. It returns the quantity and units per box of
    ''' the first stored row for the destination, company and product, or 0 and 0 when there are no
    ''' rows.
    ''' </summary>
    Protected Sub _CantidadUnidadXCajaConjuntoEnDestino(ByRef dCantidad As Double, ByRef dUnidadXCaja As Double)
        Dim ClassConjunto As New Conjunto_Class
        Dim DataSetConjunto As DataSet
        Dim DataTableConjunto As DataTable
        ClassConjunto.Comando = _Conjunto.Comando
        ClassConjunto.IDBodega = IDBodega
        ClassConjunto.IDUbicacion = IDUbicacion
        ClassConjunto.IDCompania = _Conjunto.IDCompania
        ClassConjunto.IDProducto = _Conjunto.IDProducto
        DataSetConjunto = ClassConjunto.SeleccionaBuscaGeneral(False)
        If Not ClassConjunto.Err Then
            DataTableConjunto = DataSetConjunto.Tables(0)
            If DataTableConjunto.Rows.Count > 0 Then
                ClassConjunto.Cantidad = DataTableConjunto.Rows(0).Item("Cantidad")
                ClassConjunto.UnidadXCaja = DataTableConjunto.Rows(0).Item("UnidadXCaja")
                dCantidad = ClassConjunto.Cantidad
                dUnidadXCaja = ClassConjunto.UnidadXCaja
            Else
                dCantidad = 0
                dUnidadXCaja = 0
            End If
        Else
            _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
        End If
        ClassConjunto = Nothing
        If Not DataSetConjunto Is Nothing Then
            DataSetConjunto.Dispose()
            DataSetConjunto = Nothing
        End If
        If Not DataTableConjunto Is Nothing Then
            DataTableConjunto.Dispose()
            DataTableConjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Converts the first pending set of the moved set's product at the destination into boxes or
    ''' units, after a count shows that one exists. Caja returns boxes rounded up, Unidad returns
    ''' the quantity, and any other reposition type returns 0. A units-per-box value of 0 makes
    ''' _CuentaCajas set _Err.
    ''' </summary>
    Protected Function _CajasUnidadesConjuntoTareaEnDestino(ByVal iIDTipoReposicion As Integer) As Integer
        _CajasUnidadesConjuntoTareaEnDestino = 0

        Dim iConjuntos As Integer
        iConjuntos = _CuentaConjuntoTareaPorUbicacionProductoEnDestino()

        Dim dCantidad As Double, dUnidadXCaja As Double
        If Not _Err Then
            If iConjuntos > 0 Then
                _CantidadUnidadXCajaConjuntoTareaEnDestino(dCantidad, dUnidadXCaja)
                If Not _Err Then
                    Select Case iIDTipoReposicion
                        Case TipoReposicion.Caja
                            _CajasUnidadesConjuntoTareaEnDestino = _CuentaCajas(dCantidad, dUnidadXCaja)
                        Case TipoReposicion.Unidad
                            ' Assigning the Double quantity to the Integer result rounds it.
                            _CajasUnidadesConjuntoTareaEnDestino = dCantidad
                        Case Else
                    End Select
                End If
            Else
                _CajasUnidadesConjuntoTareaEnDestino = 0
            End If
        End If

        Return _CajasUnidadesConjuntoTareaEnDestino
    End Function
    
    ''' <summary>
    ''' Stored-set counterpart of the pending version. It counts stored sets of the product at the
    ''' destination and, when there is at least one, converts the first one's quantity into boxes or
    ''' units.
    ''' </summary>
    Protected Function _CajasUnidadesConjuntoEnDestino(ByVal iIDTipoReposicion As Integer) As Integer
        _CajasUnidadesConjuntoEnDestino = 0

        Dim iConjuntos As Integer
        iConjuntos = _CuentaConjuntoPorUbicacionProductoEnDestino()

        Dim dCantidad As Double, dUnidadXCaja As Double
        If Not _Err Then
            If iConjuntos > 0 Then
                _CantidadUnidadXCajaConjuntoEnDestino(dCantidad, dUnidadXCaja)
                If Not _Err Then
                    Select Case iIDTipoReposicion
                        Case TipoReposicion.Caja
                            _CajasUnidadesConjuntoEnDestino = _CuentaCajas(dCantidad, dUnidadXCaja)
                        Case TipoReposicion.Unidad
                            _CajasUnidadesConjuntoEnDestino = dCantidad
                        Case Else
                    End Select
                End If
            Else
                _CajasUnidadesConjuntoEnDestino = 0
            End If
        End If

        Return _CajasUnidadesConjuntoEnDestino
    End Function
    ''' <summary>
    ''' Rounds boxes up. For example, 25 units at 12 per box gives Fix(2.08) = 2, and the remainder
    ''' 1 adds a box, for 3. The remainder is rounded up, so any fractional remainder adds a
    ''' box. A zero UnidadXCaja makes the Double division non-finite. CInt of the resulting
    ''' NaN remainder throws OverflowException, which is caught into _Err, and 0 is returned.
    ''' </summary>
    Protected Function _CuentaCajas(ByVal dCantidad As Double, ByVal dUnidadXCaja As Double) As Integer
        _CuentaCajas = 0
        Try
            Dim dCajas As Double
            dCajas = dCantidad / dUnidadXCaja
            dCajas = Fix(dCajas)
            If CInt(Math.Ceiling(dCantidad Mod dUnidadXCaja)) > 0 Then
                dCajas += 1
            End If
            ' dCajas is already whole after Fix and the possible increment, so this conversion to
            ' Integer does not round.
            _CuentaCajas = dCajas
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString
        End Try
        Return _CuentaCajas
    End Function
    ''' <summary>
    ''' Loads the pick-aisle row for the destination and the moved set's product. Capacity is Minimo
    ''' plus Reordenar, so 20 and 30 give 50, and the reposition type chooses whether sets, boxes or
    ''' units are counted. The PasilloSurtido object is given no Comando here.
    ''' </summary>
    Protected Sub _DatosPasilloSurtido(ByRef dCapacidad As Double, ByRef iIDTipoReposicion As Integer)
        Dim ClassPasilloSurtido As New PasilloSurtido_Class
        ClassPasilloSurtido.IDBodega = _IDBodega
        ClassPasilloSurtido.IDUbicacion = _IDUbicacion
        ClassPasilloSurtido.IDCompania = _Conjunto.IDCompania
        ClassPasilloSurtido.IDProducto = _Conjunto.IDProducto
        ClassPasilloSurtido.SeleccionaProceso()
        If Not ClassPasilloSurtido.Err Then
            dCapacidad = ClassPasilloSurtido.Minimo + ClassPasilloSurtido.Reordenar
            iIDTipoReposicion = ClassPasilloSurtido.IDTipoReposicion
        Else
            _Err = ClassPasilloSurtido.Err : _ErrorStr = ClassPasilloSurtido.ErrorStr
        End If
        ClassPasilloSurtido = Nothing
    End Sub
    ''' <summary>
    ''' Capacity check for a simple fixed-picking location. Sets reposition uses the ordinary
    ''' simple-location rule. Box reposition adds the moved set's boxes to the boxes of the first
    ''' stored and the first pending set of the product, and unit reposition does the same with
    ''' units. For example, 25 units at 12 per box give 3 boxes; with 2 stored boxes and none
    ''' pending, the total is 5, which passes a capacity of 50.
    ''' </summary>
    Protected Sub _RevisaSimpleSurtidoFijo()
        Dim dCapacidad As Double, iIDTipoReposicion As Integer
        _DatosPasilloSurtido(dCapacidad, iIDTipoReposicion)
        If Not _Err Then
            Dim iCajas As Integer
            Select Case iIDTipoReposicion
                Case TipoReposicion.Conjunto
                    _RevisaSimple()
                Case TipoReposicion.Caja
                    iCajas = _CuentaCajas(_Conjunto.Cantidad, _Conjunto.UnidadXCaja)
                    If Not _Err Then
                        iCajas += _CajasUnidadesConjuntoEnDestino(iIDTipoReposicion)
                        If Not _Err Then
                            iCajas += _CajasUnidadesConjuntoTareaEnDestino(iIDTipoReposicion)
                            If Not _Err Then
                                _TraspasaUbicacionSurtidoFijoCajaUnidad(iCajas, dCapacidad)
                            End If
                        End If
                    End If
                Case TipoReposicion.Unidad
                    Dim iUnidades As Integer
                    ' The Double quantity is rounded into the Integer total.
                    iUnidades = _Conjunto.Cantidad
                    If Not _Err Then
                        iUnidades += _CajasUnidadesConjuntoEnDestino(iIDTipoReposicion)
                        If Not _Err Then
                            iUnidades += _CajasUnidadesConjuntoTareaEnDestino(iIDTipoReposicion)
                            If Not _Err Then
                                _TraspasaUbicacionSurtidoFijoCajaUnidad(iUnidades, dCapacidad)
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Simple fixed-picking locations get the single-location check, and the other four types share
    ''' the mixing-plus-capacity check. A type outside the enum does nothing and leaves _Err as it
    ''' was.
    ''' </summary>
    Protected Sub _RevisaUbicacionSurtidoFijo(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)
        Select Case _IDTipoUbicacion
            Case TipoUbicacion.Simple
                _RevisaSimpleSurtidoFijo()
            Case TipoUbicacion.Multiple
                _RevisaNoSimpleSurtidoFijo(CriterioAlmacenaje)
            Case TipoUbicacion.Fila
                _RevisaNoSimpleSurtidoFijo(CriterioAlmacenaje)
            Case TipoUbicacion.Fondo
                _RevisaNoSimpleSurtidoFijo(CriterioAlmacenaje)
            Case TipoUbicacion.Tunel
                _RevisaNoSimpleSurtidoFijo(CriterioAlmacenaje)
        End Select
    End Sub
    ''' <summary>
    ''' This is the rule shared by the six mixing checks below. Mixing is allowed outright when the
    ''' moved set's criteria and the destination set's criteria both hold the literal "SI";
    ''' otherwise the two values must be equal. For example, flags "SI" and "NO" with container
    ''' types 2 and 3 give False.
    ''' </summary>
    Protected Function _MezclarTipoContenedor(ByVal MezclarTipoContenedor As String, ByVal MezclarTipoContenedorEnDestino As String, _
                                        ByVal iTipoContenedor As Integer, ByVal iTipoContenedorEnDestino As Integer) As Boolean
        _MezclarTipoContenedor = False
        If MezclarTipoContenedor = "SI" And MezclarTipoContenedorEnDestino = "SI" Then
            _MezclarTipoContenedor = True
        Else
            If iTipoContenedor = iTipoContenedorEnDestino Then
                _MezclarTipoContenedor = True
            Else
                _MezclarTipoContenedor = False
            End If
        End If
        Return _MezclarTipoContenedor
    End Function
    ''' <summary>
    ''' Quality states may mix when both flags are "SI" or when the two state strings are equal.
    ''' </summary>
    Protected Function _MezclarEstadoCalidad(ByVal MezclarEstadoCalidad As String, ByVal MezclarEstadoCalidadEnDestino As String, _
                                                ByVal sEstadoCalidad As String, ByVal sEstadoCalidadEnDestino As String) As Boolean
        _MezclarEstadoCalidad = False
        If MezclarEstadoCalidad = "SI" And MezclarEstadoCalidadEnDestino = "SI" Then
            _MezclarEstadoCalidad = True
        Else
            If sEstadoCalidad = sEstadoCalidadEnDestino Then
                _MezclarEstadoCalidad = True
            Else
                _MezclarEstadoCalidad = False
            End If
        End If
        Return _MezclarEstadoCalidad
    End Function
    ''' <summary>
    ''' Expiry dates may mix when both flags are "SI" or when the Date values are equal. Date
    ''' equality includes the time of day, so the same day with different times does not match.
    ''' </summary>
    Protected Function _MezclarCaducidad(ByVal MezclarCaducidad As String, ByVal MezclarCaducidadEnDestino As String, _
                                            ByVal dFechaCaducidad As Date, ByVal dFechaCaducidadEnDestino As Date) As Boolean
        _MezclarCaducidad = False
        If MezclarCaducidad = "SI" And MezclarCaducidadEnDestino = "SI" Then
            _MezclarCaducidad = True
        Else
            If dFechaCaducidad = dFechaCaducidadEnDestino Then
                _MezclarCaducidad = True
            Else
                _MezclarCaducidad = False
            End If
        End If
        Return _MezclarCaducidad
    End Function
    ''' <summary>
    ''' Assembly may mix when both flags are "SI" or when boxes per set and units per box both
    ''' match. For example, 40 boxes of 12 against 40 boxes of 10 does not match.
    ''' </summary>
    Protected Function _MezclarArmado(ByVal MezclarArmado As String, ByVal MezclarArmadoEnDestino As String, _
                                        ByVal iCajaXConjunto As Integer, ByVal iCajaXConjuntoEnDestino As Integer, _
                                        ByVal dUnidadXCaja As Double, ByVal dUnidadXCajaEnDestino As Double) As Boolean
        _MezclarArmado = False
        If MezclarArmado = "SI" And MezclarArmadoEnDestino = "SI" Then
            _MezclarArmado = True
        Else
            If iCajaXConjunto = iCajaXConjuntoEnDestino And dUnidadXCaja = dUnidadXCajaEnDestino Then
                _MezclarArmado = True
            Else
                _MezclarArmado = False
            End If
        End If
        Return _MezclarArmado
    End Function
    ''' <summary>
    ''' Lots may mix when both flags are "SI" or when the LoteInterno strings are equal.
    ''' </summary>
    Protected Function _MezclarLote(ByVal MezclarLote As String, ByVal MezclarLoteEnDestino As String, _
                                    ByVal sLoteInterno As String, ByVal sLoteInternoEnDestino As String) As Boolean
        _MezclarLote = False
        If MezclarLote = "SI" And MezclarLoteEnDestino = "SI" Then
            _MezclarLote = True
        Else
            If sLoteInterno = sLoteInternoEnDestino Then
                _MezclarLote = True
            Else
                _MezclarLote = False
            End If
        End If
        Return _MezclarLote
    End Function
    ''' <summary>
    ''' Products may mix when both flags are "SI" or when the IDProducto values are the same; this
    ''' is the first rule checked.
    ''' </summary>
    Protected Function _MezclarProducto(ByVal MezclarProducto As String, ByVal MezclarProductoEnDestino As String, _
                                        ByVal sIDProducto As String, ByVal sIDProductoEnDestino As String) As Boolean
        _MezclarProducto = False
        If MezclarProducto = "SI" And MezclarProductoEnDestino = "SI" Then
            _MezclarProducto = True
        Else
            If sIDProducto = sIDProductoEnDestino Then
                _MezclarProducto = True
            Else
                _MezclarProducto = False
            End If
        End If
        Return _MezclarProducto
    End Function
    ''' <summary>
    ''' Loads the storage criteria for another set's warehouse, company and product, using the
    ''' destination's usage and type, into the object passed in. Each side of a mixing check
    ''' therefore uses its own flags.
    ''' </summary>
    Protected Sub _DatosCriterioAlmacenajeEnDestino(ByRef CriterioAlmacenaje As CriterioAlmacenaje_Class, _
                                                    ByVal iIDBodega As Integer, ByVal iIDCompania As Integer, _
                                                    ByVal iIDUsoUbicacion As Integer, ByVal iIDTipoUbicacion As Integer, _
                                                    ByVal iIDProducto As String)
        CriterioAlmacenaje.IDBodega = iIDBodega
        CriterioAlmacenaje.IDCompania = iIDCompania
        CriterioAlmacenaje.IDUsoUbicacion = iIDUsoUbicacion
        CriterioAlmacenaje.IDTipoUbicacion = iIDTipoUbicacion
        CriterioAlmacenaje.IDProducto = iIDProducto
        CriterioAlmacenaje.SeleccionaProceso()
        If Not CriterioAlmacenaje.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = CriterioAlmacenaje.Err : _ErrorStr = CriterioAlmacenaje.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Checks a pending set at the destination against the moved set. Each rule pairs the moved
    ''' set's flag from the criteria passed in with the pending set's flag from criteria loaded for
    ''' it. The rules run in order: product, lot, assembly, expiry, quality state, container type.
    ''' The first failure sets _Err with a message naming both products and returns False, and a
    ''' criteria load failure returns False with that load's error.
    ''' </summary>
    Protected Function _RevisaMezclarConjuntoTarea(ByVal CriterioAlmacenaProducto As CriterioAlmacenaje_Class, ByVal ConjuntoTareaEnDestino As Conjunto_Class) As Boolean
        _RevisaMezclarConjuntoTarea = False
        Dim CriterioAlmacenajeEnDestino As New CriterioAlmacenaje_Class
        _DatosCriterioAlmacenajeEnDestino(CriterioAlmacenajeEnDestino, ConjuntoTareaEnDestino.IDBodega, ConjuntoTareaEnDestino.IDCompania, _IDUsoUbicacion, _IDTipoUbicacion, ConjuntoTareaEnDestino.IDProducto)
        If Not _Err Then
            Dim bExito As Boolean
            bExito = _MezclarProducto(CriterioAlmacenaProducto.MezclarProducto, CriterioAlmacenajeEnDestino.MezclarProducto, _Conjunto.IDProducto, ConjuntoTareaEnDestino.IDProducto)
            If bExito Then
                bExito = _MezclarLote(CriterioAlmacenaProducto.MezclarLote, CriterioAlmacenajeEnDestino.MezclarLote, _Conjunto.LoteInterno, ConjuntoTareaEnDestino.LoteInterno)
                If bExito Then
                    bExito = _MezclarArmado(CriterioAlmacenaProducto.MezclarArmado, CriterioAlmacenajeEnDestino.MezclarArmado, _Conjunto.CajaXConjunto, ConjuntoTareaEnDestino.CajaXConjunto, _Conjunto.UnidadXCaja, ConjuntoTareaEnDestino.UnidadXCaja)
                    If bExito Then
                        bExito = _MezclarCaducidad(CriterioAlmacenaProducto.MezclarCaducidad, CriterioAlmacenajeEnDestino.MezclarCaducidad, _Conjunto.FechaCaducidad, ConjuntoTareaEnDestino.FechaCaducidad)
                        If bExito Then
                            bExito = _MezclarEstadoCalidad(CriterioAlmacenaProducto.MezclarEstadoCalidad, CriterioAlmacenajeEnDestino.MezclarEstadoCalidad, _Conjunto.IDEstadoCalidad, ConjuntoTareaEnDestino.IDEstadoCalidad)
                            If bExito Then
                                bExito = _MezclarTipoContenedor(CriterioAlmacenaProducto.MezclarTipoContenedor, CriterioAlmacenajeEnDestino.MezclarTipoContenedor, _Conjunto.IDTipoContenedor, ConjuntoTareaEnDestino.IDTipoContenedor)
                                If bExito Then
                                    _Err = False : _ErrorStr = Nothing
                                Else
                                    ' Every rejection message names only the two products,
                                    ' whichever rule failed.
                                    _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar tipos de contenedor " & _Conjunto.IDProducto & " con " & ConjuntoTareaEnDestino.IDProducto & ")"
                                End If
                            Else
                                _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad " & _Conjunto.IDProducto & " con " & ConjuntoTareaEnDestino.IDProducto & ")"
                            End If
                        Else
                            _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar caducidades " & _Conjunto.IDProducto & " con " & ConjuntoTareaEnDestino.IDProducto & ")"
                        End If
                    Else
                        _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar armados " & _Conjunto.IDProducto & " con " & ConjuntoTareaEnDestino.IDProducto & ")"
                    End If
                Else
                    _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes " & _Conjunto.IDProducto & " con " & ConjuntoTareaEnDestino.IDProducto & ")"
                End If
            Else
                _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos " & _Conjunto.IDProducto & " con " & ConjuntoTareaEnDestino.IDProducto & ")"
            End If
            _RevisaMezclarConjuntoTarea = bExito
        Else
            _RevisaMezclarConjuntoTarea = False
        End If
        CriterioAlmacenajeEnDestino = Nothing
        Return _RevisaMezclarConjuntoTarea
    End Function
    ''' <summary>
    ''' Runs the mixing check against every pending set whose final location is the destination.
    ''' With no pending rows it returns True. Otherwise the result is that of the last set checked,
    ''' and the loop stops at the first rejection or error. A failed query returns False with _Err
    ''' set.
    ''' </summary>
    Protected Function _MezclaConjuntoTareaEnDestino(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class) As Boolean
        _MezclaConjuntoTareaEnDestino = False
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        Dim ClassConjunto As New Conjunto_Class
        Dim DataSetConjuntoTarea As DataSet
        Dim DataTableConjuntoTarea As DataTable
        Dim iRow As Integer = 0
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDBodega = _IDBodega
        ClassConjuntoTarea.IDUbicacionFinal = _IDUbicacion
        ClassConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & _
                                            "," & TipoTarea.Traspaso
        DataSetConjuntoTarea = ClassConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacion)
        If Not ClassConjuntoTarea.Err Then
            DataTableConjuntoTarea = DataSetConjuntoTarea.Tables(0)
            If DataTableConjuntoTarea.Rows.Count > 0 Then
                Dim RowConjuntoTarea As DataRow
                For Each RowConjuntoTarea In DataTableConjuntoTarea.Rows
                    ClassConjuntoTarea.IDConjunto = DataTableConjuntoTarea.Rows(iRow).Item("IDConjunto")
                    ClassConjunto.Reinicia()
                    ClassConjunto.Comando = _Conjunto.Comando
                    ClassConjunto.IDConjunto = ClassConjuntoTarea.IDConjunto
                    ClassConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If Not ClassConjunto.Err Then
                        ' The result is overwritten for each set; it reflects all sets only
                        ' because the loop exits on the first False.
                        _MezclaConjuntoTareaEnDestino = _RevisaMezclarConjuntoTarea(CriterioAlmacenaje, ClassConjunto)
                        If _Err Then Exit For
                        If Not _MezclaConjuntoTareaEnDestino Then Exit For
                        iRow += 1
                    Else
                        _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
                        Exit For
                    End If
                Next
            Else
                _MezclaConjuntoTareaEnDestino = True
            End If
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
        ClassConjunto = Nothing
        If Not DataSetConjuntoTarea Is Nothing Then
            DataSetConjuntoTarea.Dispose()
            DataSetConjuntoTarea = Nothing
        End If
        If Not DataTableConjuntoTarea Is Nothing Then
            DataTableConjuntoTarea.Dispose()
            DataTableConjuntoTarea = Nothing
        End If
    End Function
    ''' <summary>
    ''' Same ordered mixing rules as the pending-set version, applied to a set already stored at the
    ''' destination.
    ''' </summary>
    Protected Function _RevisaMezclarConjunto(ByVal CriterioAlmacenaProducto As CriterioAlmacenaje_Class, ByVal ConjuntoEnDestino As Conjunto_Class) As Boolean
        _RevisaMezclarConjunto = False
        Dim CriterioAlmacenajeEnDestino As New CriterioAlmacenaje_Class
        _DatosCriterioAlmacenajeEnDestino(CriterioAlmacenajeEnDestino, ConjuntoEnDestino.IDBodega, ConjuntoEnDestino.IDCompania, _IDUsoUbicacion, _IDTipoUbicacion, ConjuntoEnDestino.IDProducto)
        If Not _Err Then
            Dim bExito As Boolean
            bExito = _MezclarProducto(CriterioAlmacenaProducto.MezclarProducto, CriterioAlmacenajeEnDestino.MezclarProducto, _Conjunto.IDProducto, ConjuntoEnDestino.IDProducto)
            If bExito Then
                bExito = _MezclarLote(CriterioAlmacenaProducto.MezclarLote, CriterioAlmacenajeEnDestino.MezclarLote, _Conjunto.LoteInterno, ConjuntoEnDestino.LoteInterno)
                If bExito Then
                    bExito = _MezclarArmado(CriterioAlmacenaProducto.MezclarArmado, CriterioAlmacenajeEnDestino.MezclarArmado, _Conjunto.CajaXConjunto, ConjuntoEnDestino.CajaXConjunto, _Conjunto.UnidadXCaja, ConjuntoEnDestino.UnidadXCaja)
                    If bExito Then
                        bExito = _MezclarCaducidad(CriterioAlmacenaProducto.MezclarCaducidad, CriterioAlmacenajeEnDestino.MezclarCaducidad, _Conjunto.FechaCaducidad, ConjuntoEnDestino.FechaCaducidad)
                        If bExito Then
                            bExito = _MezclarEstadoCalidad(CriterioAlmacenaProducto.MezclarEstadoCalidad, CriterioAlmacenajeEnDestino.MezclarEstadoCalidad, _Conjunto.IDEstadoCalidad, ConjuntoEnDestino.IDEstadoCalidad)
                            If bExito Then
                                bExito = _MezclarTipoContenedor(CriterioAlmacenaProducto.MezclarTipoContenedor, CriterioAlmacenajeEnDestino.MezclarTipoContenedor, _Conjunto.IDTipoContenedor, ConjuntoEnDestino.IDTipoContenedor)
                                If bExito Then
                                    _Err = False : _ErrorStr = Nothing
                                Else
                                    _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar tipos de contenedor " & _Conjunto.IDProducto & " con " & ConjuntoEnDestino.IDProducto & ")"
                                End If
                            Else
                                _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad " & _Conjunto.IDProducto & " con " & ConjuntoEnDestino.IDProducto & ")"
                            End If
                        Else
                            _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar caducidades " & _Conjunto.IDProducto & " con " & ConjuntoEnDestino.IDProducto & ")"
                        End If
                    Else
                        _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar armados " & _Conjunto.IDProducto & " con " & ConjuntoEnDestino.IDProducto & ")"
                    End If
                Else
                    _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes " & _Conjunto.IDProducto & " con " & ConjuntoEnDestino.IDProducto & ")"
                End If
            Else
                _Err = True : _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos " & _Conjunto.IDProducto & " con " & ConjuntoEnDestino.IDProducto & ")"
            End If
            _RevisaMezclarConjunto = bExito
        Else
            _RevisaMezclarConjunto = False
        End If
        CriterioAlmacenajeEnDestino = Nothing
        Return _RevisaMezclarConjunto
    End Function
    ''' <summary>
    ''' Runs the mixing check against every set stored at the destination. One reused object is
    ''' filled with the nine fields that the rules and the criteria lookup need from each row. With
    ''' no rows it returns True, the loop stops at the first rejection or error, and a failed query
    ''' returns False with _Err set.
    ''' </summary>
    Protected Function _MezclaConjuntoEnDestino(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class) As Boolean
        _MezclaConjuntoEnDestino = False
        Dim ClassConjunto As New Conjunto_Class
        Dim DataSetConjunto As DataSet
        Dim DataTableConjunto As DataTable
        Dim iRow As Integer = 0
        ClassConjunto.Comando = _Conjunto.Comando
        ClassConjunto.IDBodega = IDBodega
        ClassConjunto.IDUbicacion = IDUbicacion
        DataSetConjunto = ClassConjunto.SeleccionaBuscaGeneral(False)
        If Not ClassConjunto.Err Then
            DataTableConjunto = DataSetConjunto.Tables(0)
            If DataTableConjunto.Rows.Count > 0 Then
                Dim RowConjunto As DataRow
                For Each RowConjunto In DataTableConjunto.Rows
                    ' IDBodega is taken from each row, so the criteria lookup uses the stored
                    ' set's own warehouse.
                    ClassConjunto.IDBodega = DataTableConjunto.Rows(iRow).Item("IDBodega")
                    ClassConjunto.IDCompania = DataTableConjunto.Rows(iRow).Item("IDCompania")
                    ClassConjunto.IDProducto = DataTableConjunto.Rows(iRow).Item("IDProducto")
                    ClassConjunto.LoteInterno = DataTableConjunto.Rows(iRow).Item("LoteInterno")
                    ClassConjunto.CajaXConjunto = DataTableConjunto.Rows(iRow).Item("CajaXConjunto")
                    ClassConjunto.UnidadXCaja = DataTableConjunto.Rows(iRow).Item("UnidadXCaja")
                    ClassConjunto.FechaCaducidad = DataTableConjunto.Rows(iRow).Item("FechaCaducidad")
                    ClassConjunto.IDEstadoCalidad = DataTableConjunto.Rows(iRow).Item("IDEstadoCalidad")
                    ClassConjunto.IDTipoContenedor = DataTableConjunto.Rows(iRow).Item("IDTipoContenedor")
                    _MezclaConjuntoEnDestino = _RevisaMezclarConjunto(CriterioAlmacenaje, ClassConjunto)
                    If _Err Then Exit For
                    If Not _MezclaConjuntoEnDestino Then Exit For
                    iRow += 1
                Next
            Else
                _MezclaConjuntoEnDestino = True
            End If
        Else
            _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
        End If
        If Not DataSetConjunto Is Nothing Then
            DataSetConjunto.Dispose()
            DataSetConjunto = Nothing
        End If
        If Not DataTableConjunto Is Nothing Then
            DataTableConjunto.Dispose()
            DataTableConjunto = Nothing
        End If
        
        ClassConjunto = Nothing
    End Function
    ''' <summary>
    ''' Final capacity decision for general locations that hold several sets. The counts arrive
    ''' ByVal and are extended locally. CONJUNTO adds pending sets plus 1 and compares with
    ''' _Capacidad, PIEZA adds the moved set's quantity and compares with _Capacidad, and VOLUMEN
    ''' adds its container volume and compares with _Volumen. Equal to capacity writes Ocupado,
    ''' below writes Libre, and above writes Ocupado and sets the error. For example, capacity 3
    ''' with 1 stored and 1 pending set gives 3, so Ocupado.
    ''' </summary>
    Protected Sub _ComparaConjunto(ByVal iNumeroConjuntos As Double, ByVal iNumeroConjuntosTarea As Double)
        ' Any other mode string leaves the count unchanged and the capacity at 0.
        Dim iNumeroCapacidad As Double = 0.0
        Select Case _CapacidadUbicacion
            Case "CONJUNTO"
                iNumeroConjuntos += iNumeroConjuntosTarea + 1
                iNumeroCapacidad = _Capacidad
            Case "PIEZA"
                ' In PIEZA mode the pending count is 0, so this is stored quantity plus the moved
                ' quantity. For example, 30 stored plus 20 moved against a capacity of 50 gives
                ' exactly 50, so Ocupado.
                iNumeroConjuntos += iNumeroConjuntosTarea + _Conjunto.Cantidad
                iNumeroCapacidad = _Capacidad
            Case "VOLUMEN"
                iNumeroConjuntos += iNumeroConjuntosTarea + _Conjunto.VolumenContenedor
                iNumeroCapacidad = _Volumen
        End Select
        If iNumeroConjuntos = iNumeroCapacidad Then
            _ModificaEstadoUbicacion(IDBodega, CInt(IDUbicacion), EstadoUbicacion.Ocupado)
        Else
            If iNumeroConjuntos <= iNumeroCapacidad Then
                _ModificaEstadoUbicacion(IDBodega, CInt(IDUbicacion), EstadoUbicacion.Libre)
            Else
                _ModificaEstadoUbicacion(IDBodega, CInt(IDUbicacion), EstadoUbicacion.Ocupado)
                ' The Ocupado write is made before the error is set, and _Procesa rolls it back
                ' when it runs with _Err set.
                _Err = True : _ErrorStr = "No hay capacidad en la localidad destino"
            End If
        End If
    End Sub
    ''' <summary>
    ''' The order matters here. Counting stored sets also loads _CapacidadUbicacion, which decides
    ''' how pending tasks are counted next. Mixing is checked against stored sets before pending
    ''' sets are counted, and capacity is compared only when both mixing checks pass.
    ''' </summary>
    Protected Sub _RevisaNoSimple(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)
        'Primer paso: busca conjuntos en la ubicación destino
        Dim iConjuntos As Double
        iConjuntos = _CuentaConjuntoPorUbicacionEnDestino()
        If Not _Err Then
            Dim bExito As Boolean
            bExito = _MezclaConjuntoEnDestino(CriterioAlmacenaje)
            If Not _Err Then
                If bExito Then
                    'Segundo paso: busca conjuntos de tarea en la ubicación destino
                    Dim iConjuntosTarea As Double
                    iConjuntosTarea = _CuentaConjuntoTareaPorUbicacionEnDestino()
                    If Not _Err Then
                        bExito = _MezclaConjuntoTareaEnDestino(CriterioAlmacenaje)
                        If Not _Err Then
                            If bExito Then
                                _ComparaConjunto(iConjuntos, iConjuntosTarea)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counts pending tasks of the moved set's company and product whose final location is the
    ''' destination and whose type is in the "3,6" list. The Long count is narrowed with CInt.
    ''' </summary>
    Protected Function _CuentaConjuntoTareaPorUbicacionProductoEnDestino() As Integer
        _CuentaConjuntoTareaPorUbicacionProductoEnDestino = 0
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        Dim iConjuntosTarea As Long = 0
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDBodega = IDBodega
        ClassConjuntoTarea.IDUbicacionFinal = IDUbicacion
        ClassConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & _
                                            "," & TipoTarea.Traspaso
        ClassConjuntoTarea.IDCompania = _Conjunto.IDCompania
        ClassConjuntoTarea.IDProducto = _Conjunto.IDProducto
        iConjuntosTarea = ClassConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionProductoTipoTarea)
        If Not ClassConjuntoTarea.Err Then
            _CuentaConjuntoTareaPorUbicacionProductoEnDestino = CInt(iConjuntosTarea)
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
        Return _CuentaConjuntoTareaPorUbicacionProductoEnDestino
    End Function
    ''' <summary>
    ''' Counts pending tasks bound for the destination. In CONJUNTO mode it adds the tasks counted
    ''' directly to those counted through containers. In PIEZA and VOLUMEN modes pending tasks are
    ''' not counted and 0 is returned, so only stored quantity or volume plus the moved set decides
    ''' capacity. _CapacidadUbicacion must have been loaded first.
    ''' </summary>
    Protected Function _CuentaConjuntoTareaPorUbicacionEnDestino() As Integer
        _CuentaConjuntoTareaPorUbicacionEnDestino = 0
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        Dim iConjuntosTarea As Long = 0, iConjuntosTareaPrincipal As Long = 0
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDBodega = IDBodega
        ClassConjuntoTarea.IDUbicacionFinal = IDUbicacion
        ClassConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & _
                                            "," & TipoTarea.Traspaso
        If _CapacidadUbicacion = "CONJUNTO" Then
            iConjuntosTareaPrincipal = ClassConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTarea)
            If Not ClassConjuntoTarea.Err Then
                iConjuntosTarea = ClassConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTareaContenedor)
                If Not ClassConjuntoTarea.Err Then
                    _CuentaConjuntoTareaPorUbicacionEnDestino = CInt(iConjuntosTareaPrincipal + iConjuntosTarea)
                    _Err = False : _ErrorStr = Nothing
                Else
                    _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
                End If
            Else
                _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
            End If
        Else
            If _CapacidadUbicacion = "PIEZA" Then
                _CuentaConjuntoTareaPorUbicacionEnDestino = 0
            Else
                If _CapacidadUbicacion = "VOLUMEN" Then
                    _CuentaConjuntoTareaPorUbicacionEnDestino = 0
                End If
            End If
        End If
        ClassConjuntoTarea = Nothing
        Return _CuentaConjuntoTareaPorUbicacionEnDestino
    End Function
    ''' <summary>
    ''' Counts the pallets stored at the destination for the moved set's company and product.
    ''' </summary>
    Protected Function _CuentaConjuntoPorUbicacionProductoEnDestino() As Integer
        _CuentaConjuntoPorUbicacionProductoEnDestino = 0
        Dim ClassConjunto As New Conjunto_Class
        Dim iConjuntosTarea As Long = 0
        ClassConjunto.Comando = _Conjunto.Comando
        ClassConjunto.IDBodega = IDBodega
        ClassConjunto.IDUbicacion = IDUbicacion
        ClassConjunto.IDCompania = _Conjunto.IDCompania
        ClassConjunto.IDProducto = _Conjunto.IDProducto
        iConjuntosTarea = ClassConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not ClassConjunto.Err Then
            _CuentaConjuntoPorUbicacionProductoEnDestino = CInt(iConjuntosTarea)
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
        End If
        ClassConjunto = Nothing
        Return _CuentaConjuntoPorUbicacionProductoEnDestino
    End Function
    ''' <summary>
    ''' Reads the capacity unit for the warehouse and company into _CapacidadUbicacion, then
    ''' measures what is stored at the destination in that unit. CONJUNTO adds pallets stored
    ''' directly to pallets counted through containers, PIEZA returns the real quantity, and VOLUMEN
    ''' returns the real volume. The result is a Double because quantity and volume need not be
    ''' whole.
    ''' </summary>
    Protected Function _CuentaConjuntoPorUbicacionEnDestino() As Double
        _CuentaConjuntoPorUbicacionEnDestino = 0
        Dim ClassConjunto As New Conjunto_Class
        Dim iConjuntos As Long = 0, iConjuntosEnContenedor As Long = 0
        Dim ClassConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        ClassConfiguracionBodegaCompania.IDBodega = IDBodega
        ' IDCompania comes from _DatosConjunto, so the set must be loaded before this runs.
        ClassConfiguracionBodegaCompania.IDCompania = IDCompania
        ClassConfiguracionBodegaCompania.SeleccionaProceso()
        If Not ClassConfiguracionBodegaCompania.Err Then
            _CapacidadUbicacion = ClassConfiguracionBodegaCompania.CapacidadUbicacion
            ClassConjunto.Comando = _Conjunto.Comando
            ClassConjunto.IDBodega = IDBodega
            ClassConjunto.IDUbicacion = IDUbicacion
            If _CapacidadUbicacion = "CONJUNTO" Then
                iConjuntos = ClassConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
                If Not ClassConjunto.Err Then
                    iConjuntosEnContenedor = ClassConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not ClassConjunto.Err Then
                        _CuentaConjuntoPorUbicacionEnDestino = iConjuntos + iConjuntosEnContenedor
                        _Err = False : _ErrorStr = Nothing
                    Else
                        _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
                    End If
                Else
                    _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
                End If
            Else
                If _CapacidadUbicacion = "PIEZA" Then
                    _CuentaConjuntoPorUbicacionEnDestino = ClassConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicCantidadReal, Conjunto_Class.TipoCuenta.CuentaPallet)
                    ' _Err is copied as it stands here, so a successful count also clears it.
                    _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
                Else
                    If _CapacidadUbicacion = "VOLUMEN" Then
                        _CuentaConjuntoPorUbicacionEnDestino = ClassConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CadenaCuentaXUbicVolumenReal, Conjunto_Class.TipoCuenta.CuentaPallet)
                        _Err = ClassConjunto.Err : _ErrorStr = ClassConjunto.ErrorStr
                    End If
                End If
            End If
        Else
            _Err = ClassConfiguracionBodegaCompania.Err : _ErrorStr = ClassConfiguracionBodegaCompania.ErrorStr
        End If
        ClassConfiguracionBodegaCompania = Nothing
        ClassConjunto = Nothing
        Return _CuentaConjuntoPorUbicacionEnDestino
    End Function
    ''' <summary>
    ''' A simple location takes one set. It passes only when nothing is stored there and no pending
    ''' task targets it, and it is then marked Ocupado at once. In PIEZA and VOLUMEN modes the
    ''' pending count is always 0, so only stored content blocks it.
    ''' </summary>
    Protected Sub _RevisaSimple()
        'Primer paso: busca conjuntos en la ubicación destino
        Dim iConjuntos As Double
        iConjuntos = _CuentaConjuntoPorUbicacionEnDestino()
        If Not _Err Then
            ' Any stored content blocks a simple location, even a fractional quantity or volume.
            If iConjuntos = 0 Then
                'Segundo paso: busca conjuntos de tarea en la ubicación destino
                Dim iConjuntosTarea As Double
                iConjuntosTarea = _CuentaConjuntoTareaPorUbicacionEnDestino()
                If Not _Err Then
                    If iConjuntosTarea = 0 Then
                        _ModificaEstadoUbicacion(IDBodega, CInt(IDUbicacion), EstadoUbicacion.Ocupado)
                    Else
                        _Err = True : _ErrorStr = "No hay capacidad en la ubicacion destino"
                    End If
                End If
            Else
                _Err = True : _ErrorStr = "No hay capacidad en la ubicacion destino"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Simple locations must be empty, while the other four types go through the mixing and
    ''' capacity checks. A type outside the enum performs no check.
    ''' </summary>
    Protected Sub _RevisaUbicacion(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)
        Select Case _IDTipoUbicacion
            Case TipoUbicacion.Simple
                _RevisaSimple()
            Case TipoUbicacion.Multiple
                _RevisaNoSimple(CriterioAlmacenaje)
            Case TipoUbicacion.Fila
                _RevisaNoSimple(CriterioAlmacenaje)
            Case TipoUbicacion.Fondo
                _RevisaNoSimple(CriterioAlmacenaje)
            Case TipoUbicacion.Tunel
                _RevisaNoSimple(CriterioAlmacenaje)
        End Select
    End Sub
    ''' <summary>
    ''' Loads the storage criteria for the moved set's warehouse, company and product, using the
    ''' destination's usage and type, then picks the fixed-picking or general capacity path.
    ''' _ValidaUbicacion must have filled _IDUsoUbicacion and _IDTipoUbicacion before this runs.
    ''' </summary>
    Protected Sub _ValidaTraspaso()
        Dim ClassCriterioAlmacenaje As New CriterioAlmacenaje_Class
        ClassCriterioAlmacenaje.IDBodega = _Conjunto.IDBodega
        ClassCriterioAlmacenaje.IDCompania = _Conjunto.IDCompania
        ClassCriterioAlmacenaje.IDUsoUbicacion = _IDUsoUbicacion
        ClassCriterioAlmacenaje.IDTipoUbicacion = _IDTipoUbicacion
        ClassCriterioAlmacenaje.IDProducto = _Conjunto.IDProducto
        ClassCriterioAlmacenaje.SeleccionaProceso()
        If Not ClassCriterioAlmacenaje.Err Then
            If _IDUsoUbicacion = UsoUbicacion.SurtidoFijo Then
                _RevisaUbicacionSurtidoFijo(ClassCriterioAlmacenaje)
            Else
                _RevisaUbicacion(ClassCriterioAlmacenaje)
            End If
        Else
            _Err = ClassCriterioAlmacenaje.Err : _ErrorStr = ClassCriterioAlmacenaje.ErrorStr
        End If
        ClassCriterioAlmacenaje = Nothing

    End Sub
    ''' <summary>
    ''' Only requires that the pick-aisle row for the destination and product loads without error;
    ''' its capacity is checked later through _ValidaTraspaso.
    ''' </summary>
    Protected Sub _ValidaPasilloSurtido()
        Dim ClassPasilloSurtido As New PasilloSurtido_Class
        ClassPasilloSurtido.IDBodega = IDBodega
        ClassPasilloSurtido.IDUbicacion = IDUbicacion
        ClassPasilloSurtido.IDCompania = _Conjunto.IDCompania
        ClassPasilloSurtido.IDProducto = _Conjunto.IDProducto
        ClassPasilloSurtido.SeleccionaProceso()
        If Not ClassPasilloSurtido.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassPasilloSurtido.Err : _ErrorStr = ClassPasilloSurtido.ErrorStr
        End If
        ClassPasilloSurtido = Nothing
    End Sub
    ''' <summary>
    ''' Tests whether the destination lies in the current range. The query lists free, unblocked
    ''' locations inside the range's nave, area, sector, aisle, side and X/Y bounds, and bExito
    ''' becomes True when one of them has the destination's ID. A miss leaves _Err False and puts a
    ''' range-specific message in _ErrorStr, so the caller can try the next range. An empty result
    ''' leaves bExito False and _ErrorStr untouched.
    ''' </summary>
    Protected Sub _UbicacionEnRango(ByVal iIDTipoRangoUbicacion As Integer, ByRef bExito As Boolean)
        Dim ClassUbicacion As New Ubicacion_Class
        Dim DataSetUbicacion As DataSet
        Dim DataTableUbicacion As DataTable
        Dim iRow As Integer = 0
        ClassUbicacion.IDBodega = _Conjunto.IDBodega
        ClassUbicacion.IDNave = _RangoUbicacion.IDNave
        ClassUbicacion.IDArea = _RangoUbicacion.IDArea
        ClassUbicacion.IDSector = _RangoUbicacion.IDSector
        ClassUbicacion.IDPasillo = _RangoUbicacion.IDPasillo
        ClassUbicacion.IDLado = _RangoUbicacion.IDLado
        ClassUbicacion.IDBloqueo = Bloqueo.SinBloqueo
        ClassUbicacion.IDEstadoUbicacion = EstadoUbicacion.Libre
        ClassUbicacion.PosXI = _RangoUbicacion.PosXI
        ClassUbicacion.PosXF = _RangoUbicacion.PosXF
        ClassUbicacion.PosYI = _RangoUbicacion.PosYI
        ClassUbicacion.PosYF = _RangoUbicacion.PosYF
        ' The filter also requires Libre and SinBloqueo, the same conditions _ValidaUbicacion
        ' tests on the destination.
        DataSetUbicacion = ClassUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.RangoLocalidad)
        If Not ClassUbicacion.Err Then
            DataTableUbicacion = DataSetUbicacion.Tables(0)
            If DataTableUbicacion.Rows.Count > 0 Then
                Dim RowUbicacion As DataRow
                For Each RowUbicacion In DataTableUbicacion.Rows
                    ClassUbicacion.IDUbicacion = DataTableUbicacion.Rows(iRow).Item("IDUbicacion")
                    If ClassUbicacion.IDUbicacion = IDUbicacion Then
                        _Err = False : _ErrorStr = Nothing
                        ' Stops at the first match, and the message left by earlier rows is
                        ' cleared here.
                        bExito = True
                        Exit For
                    Else
                        _Err = False
                        Select Case iIDTipoRangoUbicacion
                            Case TipoRangoUbicacion.CriterioAlmacenaje
                                _ErrorStr = "La ubicacion destino no se encuentra en RangoDefinicionAlmacenaje"
                            Case TipoRangoUbicacion.Destino
                                _ErrorStr = "La ubicacion destino no se encuentra en RangoDestino"
                            Case TipoRangoUbicacion.Origen
                                _ErrorStr = "La ubicacion destino no se encuentra en RangoOrigen"
                        End Select
                        bExito = False
                    End If
                    iRow += 1
                Next
            Else
                bExito = False
            End If
        Else
            _Err = ClassUbicacion.Err : _ErrorStr = ClassUbicacion.ErrorStr
            bExito = False
        End If
        ClassUbicacion = Nothing
        If Not DataSetUbicacion Is Nothing Then
            DataSetUbicacion.Dispose()
            DataSetUbicacion = Nothing
        End If
        If Not DataTableUbicacion Is Nothing Then
            DataTableUbicacion.Dispose()
            DataTableUbicacion = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Tries each range in array order, which the loaders sort by Prioridad ascending, and stops at
    ''' the first match or error. When bExito is still False after the loop, _Err is set and the
    ''' generic message replaces the per-range one.
    ''' </summary>
    Protected Sub _ValidaRangoUbicacion(ByVal ArregloRangoUbicacion As Rango(), ByVal iIDTipoRangoUbicacion As Integer)
        Dim iUbicacion As Integer
        Dim bExito As Boolean
        For iUbicacion = 0 To ArregloRangoUbicacion.Length - 1
            _RangoUbicacion.Reinicia()
            ' Copies the element into the scratch range that _UbicacionEnRango reads.
            _RangoUbicacion.AsignaDeArreglo(ArregloRangoUbicacion(iUbicacion))
            _UbicacionEnRango(iIDTipoRangoUbicacion, bExito)
            If _Err Or bExito Then
                Exit For
            End If
        Next
        If Not bExito Then
            _Err = True : _ErrorStr = "La ubicacion no esta definida en rangodefinicionalmacenaje o rangodestino"
        End If
    End Sub
    ''' <summary>
    ''' Builds the origin range list for the set's warehouse, company, origin code and quality,
    ''' ordered by Prioridad ascending. The array is reset to one element, then grown by one with
    ''' ReDim Preserve for each row and filled from the reused RangoOrigen object. No rows is an
    ''' error whose message lists the key.
    ''' </summary>
    Protected Sub _DatosRangoOrigen(ByVal sIDOrigen As String, ByRef ArregloRangoOrigen As Rango())
        Dim ClassRangoOrigen As New RangoOrigen_Class
        Dim DataSetRangoOrigen As DataSet
        Dim DataTableRangoOrigen As DataTable
        Dim iRow As Integer = 0
        ClassRangoOrigen.IDBodega = _Conjunto.IDBodega
        ClassRangoOrigen.IDCompania = _Conjunto.IDCompania
        ClassRangoOrigen.IDOrigen = sIDOrigen
        ClassRangoOrigen.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        ClassRangoOrigen.CampoOrdena = "IDBodega, IDCompania, IDOrigen, IDEstadoCalidad, Prioridad"
        ClassRangoOrigen.TipoOrdena = "ASC"
        DataSetRangoOrigen = ClassRangoOrigen.SeleccionaBuscaGeneral()
        If Not ClassRangoOrigen.Err Then
            DataTableRangoOrigen = DataSetRangoOrigen.Tables(0)
            If DataTableRangoOrigen.Rows.Count > 0 Then
                Dim RowRangoOrigen As DataRow
                ReDim ArregloRangoOrigen(0)
                For Each RowRangoOrigen In DataTableRangoOrigen.Rows
                    ClassRangoOrigen.IDNave = DataTableRangoOrigen.Rows(iRow).Item("IDNave")
                    ClassRangoOrigen.IDArea = DataTableRangoOrigen.Rows(iRow).Item("IDArea")
                    ClassRangoOrigen.IDSector = DataTableRangoOrigen.Rows(iRow).Item("IDSector")
                    ClassRangoOrigen.IDPasillo = DataTableRangoOrigen.Rows(iRow).Item("IDPasillo")
                    ClassRangoOrigen.IDLado = DataTableRangoOrigen.Rows(iRow).Item("IDLado")
                    ClassRangoOrigen.PosXI = DataTableRangoOrigen.Rows(iRow).Item("PosXI")
                    ClassRangoOrigen.PosYI = DataTableRangoOrigen.Rows(iRow).Item("PosYI")
                    ClassRangoOrigen.PosXF = DataTableRangoOrigen.Rows(iRow).Item("PosXF")
                    ClassRangoOrigen.PosYF = DataTableRangoOrigen.Rows(iRow).Item("PosYF")
                    ReDim Preserve ArregloRangoOrigen(iRow)
                    ' Rango is a structure, but a method called on an array element works on the
                    ' element itself, so the reset and the copy stay in the array.
                    ArregloRangoOrigen(iRow).Reinicia()
                    ArregloRangoOrigen(iRow).AsignaOrigen(ClassRangoOrigen)
                    iRow += 1
                Next
            Else
                _Err = True : _ErrorStr = "Falta información en la entidad RangoOrigen para la  IDBodega " & _
                                            ClassRangoOrigen.IDBodega.ToString & " IDCompania " & ClassRangoOrigen.IDCompania.ToString & _
                                            " IDOrigen " & ClassRangoOrigen.IDOrigen & " IDEstadoCalidad " & _
                                            ClassRangoOrigen.IDEstadoCalidad
            End If
        Else
            _Err = ClassRangoOrigen.Err : _ErrorStr = ClassRangoOrigen.ErrorStr
        End If
        If Not DataSetRangoOrigen Is Nothing Then
            DataSetRangoOrigen.Dispose()
            DataSetRangoOrigen = Nothing
        End If
        If Not DataTableRangoOrigen Is Nothing Then
            DataTableRangoOrigen.Dispose()
            DataTableRangoOrigen = Nothing
        End If
        ClassRangoOrigen = Nothing
    End Sub
    ''' <summary>
    ''' Same build as the origin list, keyed by the set's destination code instead.
    ''' </summary>
    Protected Sub _DatosRangoDestino(ByVal sIDDestino As String, ByRef ArregloRangoDestino As Rango())
        Dim ClassRangoDestino As New RangoDestino_Class
        Dim DataSetRangoDestino As DataSet
        Dim DataTableRangoDestino As DataTable
        Dim iRow As Integer = 0
        ClassRangoDestino.IDBodega = _Conjunto.IDBodega
        ClassRangoDestino.IDCompania = _Conjunto.IDCompania
        ClassRangoDestino.IDDestino = sIDDestino
        ClassRangoDestino.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        ClassRangoDestino.CampoOrdena = "IDBodega, IDCompania, IDDestino, IDEstadoCalidad, Prioridad"
        ClassRangoDestino.TipoOrdena = "ASC"
        DataSetRangoDestino = ClassRangoDestino.SeleccionaBuscaGeneral()
        If Not ClassRangoDestino.Err Then
            DataTableRangoDestino = DataSetRangoDestino.Tables(0)
            If DataTableRangoDestino.Rows.Count > 0 Then
                Dim RowRangoDestino As DataRow
                ReDim ArregloRangoDestino(0)
                For Each RowRangoDestino In DataTableRangoDestino.Rows
                    ClassRangoDestino.IDNave = DataTableRangoDestino.Rows(iRow).Item("IDNave")
                    ClassRangoDestino.IDArea = DataTableRangoDestino.Rows(iRow).Item("IDArea")
                    ClassRangoDestino.IDSector = DataTableRangoDestino.Rows(iRow).Item("IDSector")
                    ClassRangoDestino.IDPasillo = DataTableRangoDestino.Rows(iRow).Item("IDPasillo")
                    ClassRangoDestino.IDLado = DataTableRangoDestino.Rows(iRow).Item("IDLado")
                    ClassRangoDestino.PosXI = DataTableRangoDestino.Rows(iRow).Item("PosXI")
                    ClassRangoDestino.PosYI = DataTableRangoDestino.Rows(iRow).Item("PosYI")
                    ClassRangoDestino.PosXF = DataTableRangoDestino.Rows(iRow).Item("PosXF")
                    ClassRangoDestino.PosYF = DataTableRangoDestino.Rows(iRow).Item("PosYF")
                    ReDim Preserve ArregloRangoDestino(iRow)
                    ArregloRangoDestino(iRow).Reinicia()
                    ArregloRangoDestino(iRow).AsignaDestino(ClassRangoDestino)
                    iRow += 1
                Next
            Else
                _Err = True : _ErrorStr = "Falta información en la entidad RangoDestino para la  IDBodega " & _
                                            ClassRangoDestino.IDBodega.ToString & " IDCompania " & ClassRangoDestino.IDCompania.ToString & _
                                            " IDDestino " & ClassRangoDestino.IDDestino & " IDEstadoCalidad " & _
                                            ClassRangoDestino.IDEstadoCalidad
            End If
        Else
            _Err = ClassRangoDestino.Err : _ErrorStr = ClassRangoDestino.ErrorStr
        End If
        If Not DataSetRangoDestino Is Nothing Then
            DataSetRangoDestino.Dispose()
            DataSetRangoDestino = Nothing
        End If
        If Not DataTableRangoDestino Is Nothing Then
            DataTableRangoDestino.Dispose()
            DataTableRangoDestino = Nothing
        End If
        ClassRangoDestino = Nothing
    End Sub
    ''' <summary>
    ''' Same build as the origin list, keyed by the product's storage definition.
    ''' </summary>
    Protected Sub _DatosRangoDefinicionAlmacenaje(ByVal iIDDefinicionAlmacenaje As Integer, ByRef ArregloRangoDefinicionAlmacenaje As Rango())
        Dim ClassRangoDefinicionAlmacenaje As New RangoDefinicionAlmacenaje_Class
        Dim DataSetRangoDefinicionAlmacenaje As DataSet
        Dim DataTableRangoDefinicionAlmacenaje As DataTable
        Dim iRow As Integer = 0
        ClassRangoDefinicionAlmacenaje.IDBodega = _Conjunto.IDBodega
        ClassRangoDefinicionAlmacenaje.IDCompania = _Conjunto.IDCompania
        ClassRangoDefinicionAlmacenaje.IDDefinicionAlmacenaje = iIDDefinicionAlmacenaje
        ClassRangoDefinicionAlmacenaje.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        ClassRangoDefinicionAlmacenaje.CampoOrdena = "IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, Prioridad"
        ClassRangoDefinicionAlmacenaje.TipoOrdena = "ASC"
        DataSetRangoDefinicionAlmacenaje = ClassRangoDefinicionAlmacenaje.SeleccionaBuscaGeneral()
        If Not ClassRangoDefinicionAlmacenaje.Err Then
            DataTableRangoDefinicionAlmacenaje = DataSetRangoDefinicionAlmacenaje.Tables(0)
            If DataTableRangoDefinicionAlmacenaje.Rows.Count > 0 Then
                Dim RowRangoDefinicionAlmacenaje As DataRow
                ReDim ArregloRangoDefinicionAlmacenaje(0)
                For Each RowRangoDefinicionAlmacenaje In DataTableRangoDefinicionAlmacenaje.Rows
                    ClassRangoDefinicionAlmacenaje.IDNave = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("IDNave")
                    ClassRangoDefinicionAlmacenaje.IDArea = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("IDArea")
                    ClassRangoDefinicionAlmacenaje.IDSector = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("IDSector")
                    ClassRangoDefinicionAlmacenaje.IDPasillo = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("IDPasillo")
                    ClassRangoDefinicionAlmacenaje.IDLado = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("IDLado")
                    ClassRangoDefinicionAlmacenaje.PosXI = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("PosXI")
                    ClassRangoDefinicionAlmacenaje.PosYI = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("PosYI")
                    ClassRangoDefinicionAlmacenaje.PosXF = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("PosXF")
                    ClassRangoDefinicionAlmacenaje.PosYF = DataTableRangoDefinicionAlmacenaje.Rows(iRow).Item("PosYF")
                    ReDim Preserve ArregloRangoDefinicionAlmacenaje(iRow)
                    ArregloRangoDefinicionAlmacenaje(iRow).Reinicia()
                    ArregloRangoDefinicionAlmacenaje(iRow).AsignaDefinicionAlmacenaje(ClassRangoDefinicionAlmacenaje)
                    iRow += 1
                Next
            Else
                _Err = True : _ErrorStr = "Falta información en la entidad RangoDefinicionAlmacenaje para la IDBodega " & _
                                            ClassRangoDefinicionAlmacenaje.IDBodega.ToString & " IDCompania " & _
                                            ClassRangoDefinicionAlmacenaje.IDCompania.ToString & " IDDefinicionAlmacenaje " & _
                                            ClassRangoDefinicionAlmacenaje.IDDefinicionAlmacenaje.ToString & " IDEstadoCalidad " & _
                                            ClassRangoDefinicionAlmacenaje.IDEstadoCalidad
            End If
        Else
            _Err = ClassRangoDefinicionAlmacenaje.Err : _ErrorStr = ClassRangoDefinicionAlmacenaje.ErrorStr
        End If
        If Not DataSetRangoDefinicionAlmacenaje Is Nothing Then
            DataSetRangoDefinicionAlmacenaje.Dispose()
            DataSetRangoDefinicionAlmacenaje = Nothing
        End If
        If Not DataTableRangoDefinicionAlmacenaje Is Nothing Then
            DataTableRangoDefinicionAlmacenaje.Dispose()
            DataTableRangoDefinicionAlmacenaje = Nothing
        End If
        ClassRangoDefinicionAlmacenaje = Nothing
    End Sub
    ''' <summary>
    ''' Reads the product's storage definition ID, which is needed when the range type is
    ''' CriterioAlmacenaje.
    ''' </summary>
    Protected Sub _DatosProducto(ByRef iIDDefinicionAlmacenaje As Integer)
        Dim ClassProducto As New Producto_Class
        ClassProducto.IDCompania = _Conjunto.IDCompania
        ClassProducto.IDProducto = _Conjunto.IDProducto
        ClassProducto.SeleccionaProceso()
        If Not ClassProducto.Err Then
            iIDDefinicionAlmacenaje = ClassProducto.IDDefinicionAlmacenaje
        Else
            _Err = ClassProducto.Err : _ErrorStr = ClassProducto.ErrorStr
        End If
        ClassProducto = Nothing
    End Sub
    ''' <summary>
    ''' Looks up which kind of range applies from the location configuration. The key is warehouse,
    ''' company, ingreso type, container type, assembly state, quality state and destination usage,
    ''' and only the matching range list is loaded. An error from the product lookup stays in _Err,
    ''' because the range loaders never clear it.
    ''' </summary>
    Protected Sub _DatosConfiguracionUbicacion(ByRef iIDTipoRangoUbicacion As Integer, _
                                                ByRef ArregloRangoDefinicionAlmacenaje As Rango(), _
                                                ByRef ArregloRangoDestino As Rango(), ByRef ArregloRangoOrigen As Rango())
        Dim ClassConfiguracionUbicacion As New ConfiguracionUbicacion_Class
        ClassConfiguracionUbicacion.IDBodega = _Conjunto.IDBodega
        ClassConfiguracionUbicacion.IDCompania = _Conjunto.IDCompania
        ClassConfiguracionUbicacion.IDTipoIngreso = _IDTipoIngreso
        ClassConfiguracionUbicacion.IDTipoContenedor = _Conjunto.IDTipoContenedor
        ClassConfiguracionUbicacion.IDEstadoArmado = _IDEstadoArmado
        ClassConfiguracionUbicacion.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        ClassConfiguracionUbicacion.IDUsoUbicacion = _IDUsoUbicacion
        ClassConfiguracionUbicacion.SeleccionaProceso()
        If Not ClassConfiguracionUbicacion.Err Then
            iIDTipoRangoUbicacion = ClassConfiguracionUbicacion.IDTipoRangoUbicacion
            Dim iIDDefinicionAlmacenaje As Integer
            _DatosProducto(iIDDefinicionAlmacenaje)
            ' Only the selected list is loaded; the other two keep their single empty element.
            Select Case iIDTipoRangoUbicacion
                Case TipoRangoUbicacion.CriterioAlmacenaje
                    _DatosRangoDefinicionAlmacenaje(iIDDefinicionAlmacenaje, ArregloRangoDefinicionAlmacenaje)
                Case TipoRangoUbicacion.Destino
                    _DatosRangoDestino(_Conjunto.IDDestino, ArregloRangoDestino)
                Case TipoRangoUbicacion.Origen
                    _DatosRangoOrigen(_IDOrigen, ArregloRangoOrigen)
            End Select
        Else
            _Err = ClassConfiguracionUbicacion.Err : _ErrorStr = ClassConfiguracionUbicacion.ErrorStr
        End If
        ClassConfiguracionUbicacion = Nothing
    End Sub
    ''' <summary>
    ''' Reads the ingreso type and origin code from the set's ingreso document. Both feed the range
    ''' lookup, so this runs first.
    ''' </summary>
    Protected Sub _DatosDocumentoIngreso()
        Dim ClassDocumentoIngreso As New DocumentoIngreso_Class
        ClassDocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        ClassDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not ClassDocumentoIngreso.Err Then
            _IDTipoIngreso = ClassDocumentoIngreso.IDTipoIngreso
            _IDOrigen = ClassDocumentoIngreso.IDOrigen
        Else
            _Err = ClassDocumentoIngreso.Err : _ErrorStr = ClassDocumentoIngreso.ErrorStr
        End If
        ClassDocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' General-storage range check. The ingreso document is read first, then the configuration and
    ''' the matching range list, and finally the destination is searched in that list. Each array
    ''' starts with one empty element that the loader replaces. A range type outside the enum
    ''' performs no check.
    ''' </summary>
    Protected Sub _ValidaDefinicionAlmacenaje()
        Dim iIDTipoRangoUbicacion As Integer
        Dim ArregloRangoDefinicionAlmacenaje(0) As Rango
        Dim ArregloRangoDestino(0) As Rango
        Dim ArregloRangoOrigen(0) As Rango
        _DatosDocumentoIngreso()
        If Not _Err Then
            _DatosConfiguracionUbicacion(iIDTipoRangoUbicacion, ArregloRangoDefinicionAlmacenaje, ArregloRangoDestino, ArregloRangoOrigen)
            If Not _Err Then
                Select Case iIDTipoRangoUbicacion
                    Case TipoRangoUbicacion.CriterioAlmacenaje
                        _ValidaRangoUbicacion(ArregloRangoDefinicionAlmacenaje, iIDTipoRangoUbicacion)
                    Case TipoRangoUbicacion.Destino
                        _ValidaRangoUbicacion(ArregloRangoDestino, iIDTipoRangoUbicacion)
                    Case TipoRangoUbicacion.Origen
                        _ValidaRangoUbicacion(ArregloRangoOrigen, iIDTipoRangoUbicacion)
                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks the destination row. Its usage, type, capacity and volume are copied to fields first,
    ''' even when a later test fails. The destination must be Libre, unblocked and different from
    ''' the set's current location. General-storage usage then goes through the range check,
    ''' fixed-picking usage through the pick-aisle check, and any other usage fails with the usage
    ''' name.
    ''' </summary>
    Protected Sub _ValidaUbicacion(ByVal Ubicacion As Ubicacion_Class)
        _IDUsoUbicacion = Ubicacion.IDUsoUbicacion
        _IDTipoUbicacion = Ubicacion.IDTipoUbicacion
        _Capacidad = Ubicacion.Capacidad
        _Volumen = Ubicacion.Volumen
        If Ubicacion.IDEstadoUbicacion = EstadoUbicacion.Libre Then
            If Ubicacion.IDBloqueo = Bloqueo.SinBloqueo Then
                If _Conjunto.IDUbicacion <> IDUbicacion Then
                    Select Case Ubicacion.IDUsoUbicacion
                        Case UsoUbicacion.AlmacenGeneral
                            _ValidaDefinicionAlmacenaje()
                        Case UsoUbicacion.SurtidoFijo
                            _ValidaPasilloSurtido()
                        Case Else
                            _Err = True : _ErrorStr = "No se puede traspasar producto a un uso ubicacion de " & Ubicacion.NombreUso
                    End Select
                Else
                    _Err = True : _ErrorStr = "La ubicacion destino es igual a la ubicacion actual"
                End If
            Else
                _Err = True : _ErrorStr = "La ubicacion destino se encuentra bloqueada"
            End If
        Else
            _Err = True : _ErrorStr = "La ubicacion destino se encuentra ocupada"
        End If
    End Sub
    ''' <summary>
    ''' Loads the destination and validates it, then checks mixing and capacity. The second stage
    ''' needs the fields that the first stage fills.
    ''' </summary>
    Protected Sub _ValidaUbicacionDestino()
        Dim ClassUbicacion As New Ubicacion_Class
        ClassUbicacion.IDBodega = IDBodega
        ClassUbicacion.IDUbicacion = IDUbicacion
        ClassUbicacion.SeleccionaProceso()
        If Not ClassUbicacion.Err Then
            _ValidaUbicacion(ClassUbicacion)
            If Not _Err Then
                _ValidaTraspaso()
            End If
        Else
            _Err = ClassUbicacion.Err : _ErrorStr = ClassUbicacion.ErrorStr
        End If
        ClassUbicacion = Nothing
    End Sub
    ''' <summary>
    ''' Checks the set's task before a move, and no task passes. With EsTraspasoAutomatico, the task
    ''' is reassigned to the current user in state EnProcesoUsuario and saved, so the checks that
    ''' follow pass for it. A Surtido_ApartadoXSurtido task passes. Any other task passes only when
    ''' it is in EnProcesoUsuario and owned by the current user, so another user's task or a task in
    ''' another state blocks the move.
    ''' </summary>
    Protected Sub _DatosConjuntoTarea()
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        Dim iCuenta As Integer = ClassConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
        If Not ClassConjuntoTarea.Err Then
            If iCuenta = 0 Then
                _Err = False : _ErrorStr = Nothing
            Else
                ClassConjuntoTarea.SeleccionaProceso()
                If Not ClassConjuntoTarea.Err Then
                    If EsTraspasoAutomatico Then
                        ClassConjuntoTarea.IDUsuario = IDUsuario
                        ClassConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario
                        ClassConjuntoTarea.Modifica()
                    End If

                    If ClassConjuntoTarea.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                        _Err = False : _ErrorStr = Nothing
                    Else
                        If ClassConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                            If ClassConjuntoTarea.IDUsuario = IDUsuario Then
                                _Err = False : _ErrorStr = Nothing
                            Else
                                _Err = True
                                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ClassConjuntoTarea.IDUsuario
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "No hay traspaso porque el pallet " & _Conjunto.IDConjunto & " esta en movimiento en conjunto tarea"
                        End If
                    End If
                Else
                    _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
                End If
            End If
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Moves a whole container to the destination through TraspasoContenedor_Class, passing the
    ''' destination, user, role, EsDeReabasto and the shared transaction object.
    ''' </summary>
    Protected Sub _ControlaTraspasoConjuntoEnContenedor()
        Dim ClassTraspasoContenedor As New TraspasoContenedor_Class
        ClassTraspasoContenedor.EsDeReabasto = EsDeReabasto
        ClassTraspasoContenedor.TraspasoInterno(IDContenedor, IDUsuario, _
                                                IDBodega, IDUbicacion, IDRol, TransaccionDB)
        If Not ClassTraspasoContenedor.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassTraspasoContenedor.Err : _ErrorStr = ClassTraspasoContenedor.ErrorStr
        End If
        ClassTraspasoContenedor = Nothing
    End Sub
    ''' <summary>
    ''' A set is complete when its quantity equals boxes per set times units per box. For example, 4
    ''' boxes of 12 make 48, so 48 units is Completo and 40 is Incompleto. The result is a key of
    ''' the ConfiguracionUbicacion lookup.
    ''' </summary>
    Protected Sub _ArmadoConjunto()
        Dim iUnidades As Double
        iUnidades = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
        If _Conjunto.Cantidad = iUnidades Then
            _IDEstadoArmado = EstadoArmado.Completo
        Else
            _IDEstadoArmado = EstadoArmado.Incompleto
        End If
    End Sub
    ''' <summary>
    ''' Checks whether IDConjunto names a container. A count above 0 records the ID as IDContenedor
    ''' and sets Contenedor. A count of 0 or a failed count sets Contenedor False without touching
    ''' _Err, so the caller's earlier error stays.
    ''' </summary>
    Protected Sub _ExisteContenedor()
        Dim ContenedorClass As New Contenedor_Class
        ContenedorClass.IDContenedor = IDConjunto
        ' This local shadows the IDContenedor property, which is why Me. is used below to reach
        ' the property.
        Dim IDContenedor As Long = ContenedorClass.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)
        If Not ContenedorClass.Err Then
            If IDContenedor > 0 Then
                Me.IDContenedor = IDConjunto
                Me.Contenedor = True
            Else
                Me.Contenedor = False
            End If
        Else
            Me.Contenedor = False
        End If
        ContenedorClass = Nothing
    End Sub
    ''' <summary>
    ''' Checks the set's current location, not the destination, and requires it to be unblocked.
    ''' </summary>
    Protected Sub _ValidaUbicacion()
        Dim ClassUbicacion As New Ubicacion_Class
        ClassUbicacion.IDBodega = _Conjunto.IDBodega
        ClassUbicacion.IDUbicacion = _Conjunto.IDUbicacion
        ClassUbicacion.SeleccionaProceso()
        If Not ClassUbicacion.Err Then
            If ClassUbicacion.IDBloqueo = Bloqueo.SinBloqueo Then
                _Err = False : _ErrorStr = Nothing
            Else
                _Err = True : _ErrorStr = "No se puede realizar el traspaso porque la ubicacion origen se encuentra bloqueada"
            End If
        Else
            _Err = ClassUbicacion.Err : _ErrorStr = ClassUbicacion.ErrorStr
        End If
        ClassUbicacion = Nothing
    End Sub
    ''' <summary>
    ''' Loads the set and copies its company, product, quantity, origin, quality and observation
    ''' into fields. It then checks, in order, the set's task, its origin location and its assembly
    ''' state. When the set cannot be loaded, a container with that ID clears the error and those
    ''' set checks are skipped.
    ''' </summary>
    Protected Sub _DatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        _IDCompania = _Conjunto.IDCompania
        _IDProducto = _Conjunto.IDProducto
        _Cantidad = _Conjunto.Cantidad
        _IDUbicacionOrigen = _Conjunto.IDUbicacion
        _IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        Me.Descripcion = _Conjunto.Observacion
        Me.Comment = _Conjunto.Observacion
        If Not _Conjunto.Err Then
            _DatosConjuntoTarea()
            If Not _Err Then
                _ValidaUbicacion()
                If Not _Err Then
                    _ArmadoConjunto()
                End If
            End If
        Else
            _Err = _Conjunto.Err : _ErrorStr = _Conjunto.ErrorStr
            _ExisteContenedor()
            If Me.Contenedor = True Then
                _Err = False : _ErrorStr = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Move chain for a single set, where each step runs only if the previous one left no error.
    ''' Destination validation is skipped when False is passed, which also clears _Err. The origin
    ''' is then marked Libre, the set is moved, positioned against the destination and logged, its
    ''' task is deleted, and the origin's Fila row is released. Positioning and logging come after
    ''' the move because they read the set's new location.
    ''' </summary>
    Protected Sub _ControlaTraspasoConjunto(Optional ByVal _fValidaDestino As Boolean = True)
        If _fValidaDestino Then
            _ValidaUbicacionDestino()
        Else
            _Err = False

        End If
        If Not _Err Then
            ' The origin is freed before the set moves, using the location the set was loaded
            ' with.
            _ModificaEstadoUbicacion(_Conjunto.IDBodega, _Conjunto.IDUbicacion, EstadoUbicacion.Libre)
            If Not _Err Then
                _ModificaConjunto()
                If Not _Err Then
                    _PosicionConjunto()
                    If Not _Err Then
                        _AgregaTransConjunto()
                        If Not _Err Then
                            _EliminaConjuntoTarea()
                            If Not Err Then
                                _LiberaFila()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Entry point for moving a set or container. It opens the transaction when asked, points
    ''' _Conjunto at its command, loads and checks the set, applies the subproject's location rules,
    ''' then runs the set or container move chain. When FinTransaccion is "SI", it applies the
    ''' subproject's follow-up updates and external calls and ends with _Procesa. _Conjunto is
    ''' released at the end in every case.
    ''' </summary>
    Protected Sub _TraspasoConjunto(Optional ByVal _fValidaDestino As Boolean = True)
        Dim ClassCommon As New Common_Class
        'Permite cambiar el IDTipoTransaccion
        IDTipoTransaccion = TipoTransaccion.TraspasoInterno
        'Siempre inicializa comando
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = _TransaccionDB.cmd
        _DatosConjunto()
        ' The subproject name is looked up from the company loaded by _DatosConjunto, and only the
        ' literal compared below enables the extra rules.
        Dim sProyecto As String = Common_Class.ObtieneSubProyecto(Me._IDCompania)
        If sProyecto = "LORMETIX" Then
            ' A move from origin 100000 to 100002 is redirected to 100003 before the rules below
            ' run, so that pair then passes them.
            If Me.IDUbicacionOrigen = "100000" And Me.IDUbicacion = "100002" Then
                Me.IDUbicacion = "100003"
            End If
            ' Rejected pairs are: into 100000 from any origin except 100001, from 100001 to
            ' anything but 100000, and from 100003 to anything but 100002. For example, 100001 to
            ' 100000 passes, while 100002 to 100000 fails.
            If (Not Me.IDUbicacionOrigen = "100001" And Me.IDUbicacion = "100000") _
            Or (Me.IDUbicacionOrigen = "100001" And Not Me.IDUbicacion = "100000") _
            Or (Me.IDUbicacionOrigen = "100003" And Not Me.IDUbicacion = "100002") Then
                Me._Err = True
                Me._ErrorStr = "No es posible realizar un traspaso directo a  la  ubicacion " & Me.IDUbicacion
            End If
        End If
        If Not _Err Then
            ' Contenedor was set by _ExisteContenedor when the ID did not load as a set.
            If Not Contenedor Then
                _ControlaTraspasoConjunto(_fValidaDestino)
            Else
                _ControlaTraspasoConjuntoEnContenedor()
            End If
        End If

        'Integracion con easywms
        If FinTransaccion = "SI" Then
            ' This follow-up runs only for the subproject and only when the move succeeded, and it
            ' uses the final destination after any redirect. A move into 100001 sets quality "ME"
            ' and calls the external entries interface. A move out of 100000 to anywhere else sets
            ' quality "A", and a move from 100000 to 100003 also calls the external per-pallet
            ' outbound interface.
            If (sProyecto = "LORMETIX") AndAlso Not _Err Then

                If Me.IDUbicacion = 100001 Then
                    _Conjunto.IDEstadoCalidad = "ME"
                    _Conjunto.Modifica()
                    GeneraTraspasoEntradasEasyWMS()
                Else
                    If (Not Me.IDUbicacion = 100000) And _
                        Me.IDUbicacionOrigen = 100000 Then
                        _Conjunto.IDEstadoCalidad = "A"
                        _Conjunto.Modifica()
                    End If

                    If (Me.IDUbicacionOrigen = 100000) And _
    (Me.IDUbicacion = 100003) Then
                        GeneraTraspasoSalidasPorPalletEasyWMS()
                    End If
                End If
            End If
            ' An error from the external calls reaches _Procesa, which then rolls back instead of
            ' committing.
            _Procesa()
        End If

        ' This is set to Nothing whether or not the transaction was finished, so the IDConjunto
        ' property cannot be used afterward until a new set object is assigned.
        _Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Sends the set ID, product, quantity and the literal "ME" to the external entries interface;
    ''' any reply other than "1" becomes the error text.
    ''' </summary>
    Private Sub GeneraTraspasoEntradasEasyWMS()
        Dim interfaz As New InterfazEasyWMS
        Dim msg As String = interfaz.Entradas(IDConjunto, _IDProducto, _Cantidad, "ME")
        If msg <> "1" Then
            _Err = True
            _ErrorStr = msg
        End If
    End Sub

    ''' <summary>
    ''' Sends quantity, description, comment, product, the literal "A" and the set ID to the
    ''' external per-pallet outbound interface; any reply other than "1" becomes the error text.
    ''' </summary>
    Private Sub GeneraTraspasoSalidasPorPalletEasyWMS()
        Dim interfaz As New InterfazEasyWMS
        Dim msg As String = interfaz.SalidasPorPallet(_Cantidad, _Descripcion, _Comment, _IDProducto, _
                                                     "A", IDConjunto)
        If msg <> "1" Then
            _Err = True
            _ErrorStr = msg
        End If
    End Sub
    ''' <summary>
    ''' Releases a container's transfer reservation through TraspasoContenedor_Class, passing the
    ''' shared transaction object.
    ''' </summary>
    Protected Sub _RechazaDatosConjuntoTareaContenedor()
        Dim ClassTraspasoContenedor As New TraspasoContenedor_Class
        ClassTraspasoContenedor.RechazaContenedorParaTraspaso(IDContenedor, IDUsuario, TransaccionDB)
        If Not ClassTraspasoContenedor.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ClassTraspasoContenedor.Err : _ErrorStr = ClassTraspasoContenedor.ErrorStr
        End If
        ClassTraspasoContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Overload that deletes an already loaded task object and copies its error.
    ''' </summary>
    Protected Sub _EliminaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class)
        ConjuntoTarea.Elimina()
        If Not ConjuntoTarea.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err : _ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Releases the set's reservation by deleting its task. This happens only when the task is of
    ''' type Traspaso, in state EnProcesoUsuario and owned by the current user. Unlike reservation,
    ''' EsTraspasoAutomatico grants no exception here, so another user's task always fails with a
    ''' message naming that user.
    ''' </summary>
    Protected Sub _RechazaDatosConjuntoTarea()
        Dim ClassConjuntoTarea As New ConjuntoTarea_Class
        ClassConjuntoTarea.Comando = _Conjunto.Comando
        ClassConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ClassConjuntoTarea.SeleccionaProceso()
        If Not ClassConjuntoTarea.Err Then
            If ClassConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso Then
                If ClassConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                    If ClassConjuntoTarea.IDUsuario = IDUsuario Then
                        _EliminaConjuntoTarea(ClassConjuntoTarea)
                    Else
                        _Err = True
                        _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ClassConjuntoTarea.IDUsuario
                    End If
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.EnProcesoUsuario.ToString
                End If
            Else
                _Err = True
                _ErrorStr = "No hay traspaso porque el pallet " & _Conjunto.IDConjunto & " no se encuentra en conjunto tarea con valor " & TipoTarea.Traspaso.ToString
            End If
        Else
            _Err = ClassConjuntoTarea.Err : _ErrorStr = ClassConjuntoTarea.ErrorStr
        End If
        ClassConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Same load-or-container logic as reservation, run before a release.
    ''' </summary>
    Protected Sub _RechazaDatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _Err = False : _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err : _ErrorStr = _Conjunto.ErrorStr
            _ExisteContenedor()
            If Me.Contenedor = True Then
                _Err = False : _ErrorStr = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Release entry point. It opens the transaction when InicioTransaccion is "SI", loads the set
    ''' or container, and deletes its transfer task or releases the container. It always ends with
    ''' _Procesa and then releases _Conjunto.
    ''' </summary>
    Protected Sub _RechazaConjunto()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = _TransaccionDB.cmd
        _RechazaDatosConjunto()
        If Not _Err Then
            If Not Contenedor Then
                _RechazaDatosConjuntoTarea()
            Else
                _RechazaDatosConjuntoTareaContenedor()
            End If
        End If
        _Procesa()
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Value type holding one range: nave, area, sector, aisle, side, and the X and Y start and end
    ''' positions. Because it is a structure, each array element keeps its own copy, and
    ''' _RangoUbicacion is filled by copying rather than by sharing.
    ''' </summary>
    Protected Structure Rango
        Dim IDNave As Integer
        Dim IDArea As Integer
        Dim IDSector As Integer
        Dim IDPasillo As String
        Dim IDLado As Integer
        Dim PosXI As Integer
        Dim PosYI As Integer
        Dim PosXF As Integer
        Dim PosYF As Integer
        ''' <summary>
        ''' Assigning Nothing gives each member its default value: 0 for the Integer members and
        ''' Nothing for IDPasillo.
        ''' </summary>
        Public Sub Reinicia()
            IDNave = Nothing : IDArea = Nothing : IDSector = Nothing : IDPasillo = Nothing : IDLado = Nothing
            PosXI = Nothing : PosYI = Nothing : PosXF = Nothing : PosYF = Nothing
        End Sub
        ''' <summary>
        ''' Copies the nine range fields from the loaded entity; AsignaDestino and AsignaOrigen
        ''' below do the same from their own entities.
        ''' </summary>
        Public Sub AsignaDefinicionAlmacenaje(ByVal RangoDefinicionAlmacenaje As RangoDefinicionAlmacenaje_Class)
            IDNave = RangoDefinicionAlmacenaje.IDNave
            IDArea = RangoDefinicionAlmacenaje.IDArea
            IDSector = RangoDefinicionAlmacenaje.IDSector
            IDPasillo = RangoDefinicionAlmacenaje.IDPasillo
            IDLado = RangoDefinicionAlmacenaje.IDLado
            PosXI = RangoDefinicionAlmacenaje.PosXI
            PosYI = RangoDefinicionAlmacenaje.PosYI
            PosXF = RangoDefinicionAlmacenaje.PosXF
            PosYF = RangoDefinicionAlmacenaje.PosYF
        End Sub
        Public Sub AsignaDestino(ByVal RangoDestino As RangoDestino_Class)
            IDNave = RangoDestino.IDNave
            IDArea = RangoDestino.IDArea
            IDSector = RangoDestino.IDSector
            IDPasillo = RangoDestino.IDPasillo
            IDLado = RangoDestino.IDLado
            PosXI = RangoDestino.PosXI
            PosYI = RangoDestino.PosYI
            PosXF = RangoDestino.PosXF
            PosYF = RangoDestino.PosYF
        End Sub
        Public Sub AsignaOrigen(ByVal RangoOrigen As RangoOrigen_Class)
            IDNave = RangoOrigen.IDNave
            IDArea = RangoOrigen.IDArea
            IDSector = RangoOrigen.IDSector
            IDPasillo = RangoOrigen.IDPasillo
            IDLado = RangoOrigen.IDLado
            PosXI = RangoOrigen.PosXI
            PosYI = RangoOrigen.PosYI
            PosXF = RangoOrigen.PosXF
            PosYF = RangoOrigen.PosYF
        End Sub
        ''' <summary>
        ''' Copies another Rango field by field; it is used to load an array element into
        ''' _RangoUbicacion.
        ''' </summary>
        Public Sub AsignaDeArreglo(ByVal Rango As TraspasoComun_Class.Rango)
            IDNave = Rango.IDNave
            IDArea = Rango.IDArea
            IDSector = Rango.IDSector
            IDPasillo = Rango.IDPasillo
            IDLado = Rango.IDLado
            PosXI = Rango.PosXI
            PosYI = Rango.PosYI
            PosXF = Rango.PosXF
            PosYF = Rango.PosYF
        End Sub
    End Structure
    ''' <summary>
    ''' Only the code this class tests is listed, and it must match the value stored for a location
    ''' with no block.
    ''' </summary>
    Protected Enum Bloqueo
        SinBloqueo = 1
    End Enum
    Protected Enum EstadoArmado
        Completo = 1
        Incompleto = 2
    End Enum
    ''' <summary>
    ''' Only state 5 is named, and every task state check here tests against it.
    ''' </summary>
    Protected Enum EstadoTarea
        EnProcesoUsuario = 5
    End Enum
    ''' <summary>
    ''' Values written as the location state: 1 is Libre and 2 is Ocupado.
    ''' </summary>
    Protected Enum EstadoUbicacion
        Libre = 1
        Ocupado = 2
    End Enum
    ''' <summary>
    ''' Result of the ConfiguracionUbicacion lookup; it selects which range list the destination
    ''' must fall in.
    ''' </summary>
    Protected Enum TipoRangoUbicacion
        CriterioAlmacenaje = 1
        Destino = 2
        Origen = 3
    End Enum
    ''' <summary>
    ''' Read from the pick-aisle row; it selects whether fixed-picking capacity is measured in sets,
    ''' boxes or units.
    ''' </summary>
    Protected Enum TipoReposicion
        Conjunto = 1
        Caja = 2
        Unidad = 3
    End Enum
    ''' <summary>
    ''' Task types used here; 3 and 6 together form the pending list sent to the destination
    ''' queries.
    ''' </summary>
    Protected Enum TipoTarea
        PorConfirmarUbicacion = 3
        Surtido_ApartadoXSurtido = 5
        Traspaso = 6
    End Enum
    ''' <summary>
    ''' Written to the log by _TraspasoConjunto for every move it performs.
    ''' </summary>
    Protected Enum TipoTransaccion
        TraspasoInterno = 11
    End Enum
    ''' <summary>
    ''' Destination location types; they select both the capacity path and the position rule.
    ''' </summary>
    Protected Enum TipoUbicacion
        Simple = 1
        Multiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5
    End Enum
    ''' <summary>
    ''' Only these two usages accept a transfer; any other usage fails in _ValidaUbicacion with the
    ''' usage name.
    ''' </summary>
    Protected Enum UsoUbicacion
        AlmacenGeneral = 1
        SurtidoFijo = 2
    End Enum
End Class
