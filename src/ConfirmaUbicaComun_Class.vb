''' <summary>
''' Holds the shared logic for reserving, confirming and releasing the put-away of a pallet set or
''' of a whole container, all inside one database transaction. Each flow first loads the set with
''' _DatosConjunto, which also sets the Contenedor flag. That flag decides whether the work goes to
''' ConfirmaUbicaContenedor_Class or is done here against ConjuntoTarea, Ubicacion and TransConjunto
''' records. Most helpers write their outcome into _Err and _ErrorStr and reset both on success, so
''' callers check _Err after each step and stop at the first failure. Flows finish through _Procesa
''' or _Rollback, except a first phase that deliberately leaves the transaction open. _Conjunto must
''' be assigned before any flow starts.
''' </summary>
Public Class ConfirmaUbicaComun_Class
    Inherits ErrorGenerica_Class
#Region "Variables Globales Privadas"
    ''' <summary>
    ''' Record of the set being processed; the IDConjunto property reads and writes through it, and
    ''' its command object is handed to every helper record so all of them work in the same
    ''' transaction.
    ''' </summary>
    Protected _Conjunto As Conjunto_Class
    Protected _ConfiguracionIngreso As Configuracion
    Protected _IDBodega As Long
    Protected _IDCompania As Long
    Protected _IDTipoIngreso As Integer
    Protected _IDUsuario As String
    Protected _IDRol As Integer
    Protected _IDNivelImpresionEtiqueta As Integer
    Protected _IDTipoTransaccion As Integer
    Protected _IDEquipo As Integer
    Protected _IDEstadoCalidad As String
    Protected _Cantidad As Double
    Protected _LoteFabricante As String
    Protected _LoteProveedor As String
    Protected _LoteInterno As String
    Protected _CajaXConjunto As Integer
    Protected _UnidadXCaja As Double
    Protected _IDDocumentoIngreso As String
    Protected _IDDetalleIngreso As String
    Protected _IDContenedor As String
    Protected _Contenedor As Boolean
    ''' <summary>
    ''' Holds "SI" when a flow must open its own transaction from the "strConnSQL" connection; any
    ''' other value means the caller must already have placed a live transaction in TransaccionDB.
    ''' </summary>
    Protected _InicioTransaccion As String
    ''' <summary>
    ''' Read only by the parameterless _ConfirmaUbicacion: "NO" runs the work and leaves the
    ''' transaction open, "SI" skips the work and only finishes the transaction.
    ''' </summary>
    Protected _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction object; the code relies on it exposing cmd, commit, rollback, Err and
    ''' ErrorStr, and every record in a flow shares its cmd so all changes commit or roll back
    ''' together.
    ''' </summary>
    Protected _TransaccionDB As Object
    Protected _IDImpresora As String
#End Region
#Region "Propiedades"
    ''' <summary>
    ''' Pass-through to _Conjunto, so reading or setting it while _Conjunto is Nothing raises a null
    ''' reference error.
    ''' </summary>
    Protected Property IDConjunto() As String
        Get
            IDConjunto = _Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            _Conjunto.IDConjunto = Value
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
    Protected Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Protected Property IDTipoIngreso() As Integer
        Get
            IDTipoIngreso = _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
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
    Protected Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    Protected Property IDNivelImpresionEtiqueta() As Integer
        Get
            IDNivelImpresionEtiqueta = _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresionEtiqueta = Value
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
    Protected Property IDEquipo() As Integer
        Get
            IDEquipo = _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
        End Set
    End Property
    Protected Property IDDocumentoIngreso() As String
        Get
            IDDocumentoIngreso = _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property
    Protected Property IDDetalleIngreso() As Integer
        Get
            IDDetalleIngreso = _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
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
    Protected Property IDImpresora() As String
        Get
            IDImpresora = _IDImpresora
        End Get
        Set(ByVal Value As String)
            _IDImpresora = Value
        End Set
    End Property
#End Region
#Region "Enumeraciones"
    ''' <summary>
    ''' The numeric values of these enumerations are compared with IDs read from task, location and
    ''' transaction records, so they must match the stored codes.
    ''' </summary>
    Protected Enum TipoTarea As Integer
        PorConfirmarUbicacion = 3
    End Enum
    Protected Enum TipoTransaccion As Integer
        ConfirmaUbicacion = 4
    End Enum
    Protected Enum EstadoTarea As Integer
        PorProcesarPorColaDePeticiones = 1
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5
    End Enum
    Protected Enum Bloqueo As Integer
        SinBloqueo = 1
    End Enum
    ''' <summary>
    ''' Location kinds that decide how _PosicionConjunto numbers the slot a set takes inside a
    ''' location.
    ''' </summary>
    Protected Enum TipoUbicacion As Integer
        Simple = 1
        Multiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5
    End Enum
    Protected Enum NivelImpresionEtiqueta As Integer
        Ninguna = 1
    End Enum
#End Region
#Region "Estructuras"
    ''' <summary>
    ''' Captures the income distribution setting from a ConfiguracionIngreso_Class; Reinicia clears
    ''' it back to Nothing.
    ''' </summary>
    Protected Structure Configuracion
        Dim DistribucionIngreso As String
        Public Sub Reinicia()
            DistribucionIngreso = Nothing
        End Sub
        Public Sub Asigna(ByVal ConfiguracionIngreso As ConfiguracionIngreso_Class)
            DistribucionIngreso = ConfiguracionIngreso.DistribucionIngreso
        End Sub
    End Structure
#End Region
#Region "Procedimientos y Funciones Protegidos"
    ''' <summary>
    ''' Undoes the transaction; any error already recorded is kept unless the rollback itself fails,
    ''' in which case the rollback error replaces it.
    ''' </summary>
    Protected Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Final step of each flow: commits when no error is pending, otherwise rolls back. A failed
    ''' commit records the commit error and then attempts a rollback, whose own error, if any,
    ''' overwrites the commit error. A clean commit clears _Err and _ErrorStr.
    ''' </summary>
    Protected Sub _Procesa()
        If Not _Err Then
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
            ' Pending error path; the step's original message survives unless the rollback also
            ' reports an error.
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub
    ''' <summary>
    ''' Updates task type, state and owner on a task record the caller already selected, then
    ''' mirrors the Modifica result into _Err and _ErrorStr.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iTipoTarea As Integer, ByVal iEstadoTarea As Integer, _
    ByVal sIDUsuario As String)
        ConjuntoTarea.IDTipoTarea = iTipoTarea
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
    ''' Checks whether the set ID is also a container key. A count of one or more copies the ID into
    ''' IDContenedor and raises the Contenedor flag; a lookup error is treated the same as not being
    ''' a container.
    ''' </summary>
    Private Sub _ExisteContenedor()
        Dim Contenedor As Contenedor_Class
        Dim NumContenedores As Long

        Contenedor = New Contenedor_Class
        Contenedor.IDContenedor = IDConjunto
        NumContenedores = Contenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)
        If Contenedor.Err = False Then
            If NumContenedores > 0 Then
                IDContenedor = IDConjunto
                Me.Contenedor = True
            Else
                Me.Contenedor = False
            End If
        Else
            Me.Contenedor = False
        End If
    End Sub
    ''' <summary>
    ''' Loads the set with task type PorConfirmarUbicacion. A found set passes only when its own ID
    ''' equals its IDContenedor; a set held inside a different container is refused with a message
    ''' asking for that container to be confirmed. Contenedor is not touched on this path, so it
    ''' stays False unless set earlier.
    ''' </summary>
    Protected Sub _DatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.IDTipoTarea = ConfirmaUbicaComun_Class.TipoTarea.PorConfirmarUbicacion
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
        If _Conjunto.Err = False Then
            If _Conjunto.IDConjunto = _Conjunto.IDContenedor Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El pallet " & _Conjunto.IDConjunto & " pertenece al contenedor " & _Conjunto.IDContenedor & " el cual debe confirmarse"
            End If
        Else
            ' Set not found: its error is kept, but it is cleared when the ID turns out to be a
            ' container, so the flow continues on the container path.
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr

            _ExisteContenedor()

            If Contenedor = True Then
                _Err = False
                _ErrorStr = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reserves the whole container for this user through ConfirmaUbicaContenedor_Class inside the
    ''' same transaction.
    ''' </summary>
    Protected Sub _ApartaDatosConjuntoTareaContenedor()
        Dim ConfirmaUbicaContenedor As ConfirmaUbicaContenedor_Class

        ConfirmaUbicaContenedor = New ConfirmaUbicaContenedor_Class
        ConfirmaUbicaContenedor.ApartaContenedorParaConfirmaUbica(IDContenedor, IDUsuario, TransaccionDB)
        If ConfirmaUbicaContenedor.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConfirmaUbicaContenedor.Err
            _ErrorStr = ConfirmaUbicaContenedor.ErrorStr
        End If
        ConfirmaUbicaContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Claims the set's task for the current user. State PorEjecutarPorUsuario moves to
    ''' EnProcesoUsuario owned by IDUsuario. A task already EnProcesoUsuario passes only for the
    ''' same user, so a repeated claim by that user is harmless. Any other state is an error.
    ''' </summary>
    Protected Sub _ApartaDatosConjuntoTarea()
        Dim ConjuntoTarea As ConjuntoTarea_Class

        ConjuntoTarea = New ConjuntoTarea_Class
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto

        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then
            If ConjuntoTarea.IDEstadoTarea = ConfirmaUbicaComun_Class.EstadoTarea.PorEjecutarPorUsuario Then
                _ModificaConjuntoTarea(ConjuntoTarea, ConfirmaUbicaComun_Class.TipoTarea.PorConfirmarUbicacion, ConfirmaUbicaComun_Class.EstadoTarea.EnProcesoUsuario, IDUsuario)
            ElseIf ConjuntoTarea.IDEstadoTarea = ConfirmaUbicaComun_Class.EstadoTarea.EnProcesoUsuario Then
                If ConjuntoTarea.IDUsuario = IDUsuario Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                End If
            Else
                _Err = True
                ' Enum ToString yields the member name, so the message shows PorEjecutarPorUsuario
                ' rather than its number.
                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & ConfirmaUbicaComun_Class.EstadoTarea.PorEjecutarPorUsuario.ToString
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Reserve flow: optional transaction start, load the set, then claim either the single task or
    ''' the container, and always finish through _Procesa so the claim is committed or undone.
    ''' </summary>
    Protected Sub _ApartaConjunto()
        ' Inicia una transaccion
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        ' Every record created later takes this command, which ties it to the open transaction.
        _Conjunto.Comando = TransaccionDB.cmd

        'Se buscan los datos del Conjunto
        _DatosConjunto()

        ' Only a successfully loaded set or container is reserved; _Procesa below still runs on
        ' error so the transaction is rolled back.
        If _Err = False Then
            If Not Contenedor = True Then
                _ApartaDatosConjuntoTarea()
            Else
                _ApartaDatosConjuntoTareaContenedor()
            End If
        End If

        _Procesa()
    End Sub
    ''' <summary>
    ''' Delegates the confirmation of a whole container to ConfirmaUbicaContenedor_Class, passing
    ''' user, role and the shared transaction.
    ''' </summary>
    Private Sub ConfimaUbicacionContenedor()
        Dim ConfirmaUbicaContenedor As ConfirmaUbicaContenedor_Class

        ConfirmaUbicaContenedor = New ConfirmaUbicaContenedor_Class
        ConfirmaUbicaContenedor.ConfirmaUbicacion(IDContenedor, IDUsuario, IDRol, TransaccionDB, 0)
        If ConfirmaUbicaContenedor.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConfirmaUbicaContenedor.Err
            _ErrorStr = ConfirmaUbicaContenedor.ErrorStr
        End If
        ConfirmaUbicaContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Writes the audit movement for the set: a copy of its data stamped with local time, user,
    ''' role, device and transaction type, with outbound and internal document references cleared.
    ''' </summary>
    Protected Sub _AgregaTransConjunto()
        Dim TransConjunto As TransConjunto_Class

        TransConjunto = New TransConjunto_Class

        TransConjunto.Comando = _Conjunto.Comando
        TransConjunto.CopiaConjunto(_Conjunto)
        TransConjunto.FechaHora = Date.Now
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.IDTipoTransaccion = IDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = Nothing
        TransConjunto.IDSubdetalleSalida = Nothing
        TransConjunto.IDRol = IDRol
        TransConjunto.IDEquipo = IDEquipo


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
    ''' Stores the computed slot on the set and saves it through the shared command; success resets
    ''' the error state.
    ''' </summary>
    Protected Sub AsignaPosicion(ByVal iPosicion As Integer)
        _Conjunto.Posicion = iPosicion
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
    ''' Asks for the highest pallet position already used in the set's location. On error it sets
    ''' _Err and returns 0.
    ''' </summary>
    Protected Function _MaximaPosicion() As Integer
        Dim MaximaPosicion As Integer
        Dim NumFilas As Integer
        Dim Conjunto As Conjunto_Class

        Conjunto = New Conjunto_Class
        Conjunto.Comando = _Conjunto.Comando
        Conjunto.IDBodega = _Conjunto.IDBodega
        Conjunto.IDUbicacion = _Conjunto.IDUbicacion
        NumFilas = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.MaximaPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Conjunto.Err = False Then
            MaximaPosicion = NumFilas
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If
        Conjunto = Nothing

        _MaximaPosicion = MaximaPosicion
    End Function
    ''' <summary>
    ''' Counts the pallets that already hold a position in the set's location; on error it sets _Err
    ''' and returns 0.
    ''' </summary>
    Protected Function _CuentaConfirmadas() As Integer
        Dim CuentaConfirmadas As Integer
        Dim NumFilas As Integer
        Dim Conjunto As Conjunto_Class

        Conjunto = New Conjunto_Class
        Conjunto.Comando = _Conjunto.Comando
        Conjunto.IDBodega = _Conjunto.IDBodega
        Conjunto.IDUbicacion = _Conjunto.IDUbicacion
        NumFilas = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Conjunto.Err = False Then
            CuentaConfirmadas = NumFilas
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If
        Conjunto = Nothing

        _CuentaConfirmadas = CuentaConfirmadas
    End Function
    ''' <summary>
    ''' Picks the slot for the set from the location kind. Simple and Multiple always give 1. Fila
    ''' and Fondo fill from the back: capacity 5 with 2 confirmed gives position 3. Tunel appends
    ''' after the highest used slot, so a maximum of 4 gives 5. Any other kind leaves the default 0.
    ''' </summary>
    Protected Function _PosicionConjunto(ByVal iIDTipoUbicacion As Integer, ByVal iCapacidad As Integer) As Integer
        Dim PosicionConjunto As Integer
        Dim CuentaConfirmadas As Integer

        Select Case iIDTipoUbicacion
            Case ConfirmaUbicaComun_Class.TipoUbicacion.Simple
                PosicionConjunto = 1

            Case ConfirmaUbicaComun_Class.TipoUbicacion.Multiple
                PosicionConjunto = 1

            Case ConfirmaUbicaComun_Class.TipoUbicacion.Fila
                ' If the count fails it returns 0, giving the full capacity as position, but _Err
                ' is then set and the caller stops before saving.
                CuentaConfirmadas = _CuentaConfirmadas()
                PosicionConjunto = iCapacidad - CuentaConfirmadas

            Case ConfirmaUbicaComun_Class.TipoUbicacion.Fondo
                CuentaConfirmadas = _CuentaConfirmadas()
                PosicionConjunto = iCapacidad - CuentaConfirmadas

            Case ConfirmaUbicaComun_Class.TipoUbicacion.Tunel
                PosicionConjunto = _MaximaPosicion() + 1

        End Select

        _PosicionConjunto = PosicionConjunto
    End Function
    ''' <summary>
    ''' Deletes the set's task record once its put-away is done, so it no longer shows up as pending
    ''' work.
    ''' </summary>
    Protected Sub _EliminaConjuntoTarea()
        Dim ConjuntoTarea As ConjuntoTarea_Class

        ConjuntoTarea = New ConjuntoTarea_Class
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
    ''' Reads the location's type and capacity into the ByRef arguments. They are filled whenever
    ''' the read succeeds, even when the location is then refused for being blocked; on a read error
    ''' they keep the caller's values.
    ''' </summary>
    Protected Sub _DatosUbicacion(ByRef iIDTipoUbicacion As Integer, ByRef iCapacidad As Integer)
        Dim Ubicacion As Ubicacion_Class

        Ubicacion = New Ubicacion_Class
        Ubicacion.Comando = _Conjunto.Comando
        Ubicacion.IDBodega = _Conjunto.IDBodega
        Ubicacion.IDUbicacion = _Conjunto.IDUbicacion

        Ubicacion.SeleccionaProceso()
        If Ubicacion.Err = False Then
            iIDTipoUbicacion = Ubicacion.IDTipoUbicacion
            iCapacidad = Ubicacion.Capacidad
            ' Only a location without a block can receive a confirmation.
            If Ubicacion.IDBloqueo = ConfirmaUbicaComun_Class.Bloqueo.SinBloqueo Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "La ubicacion a confirmar se encuentra bloqueada"
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Confirms one set. Position, save, task removal and audit each run only if the previous step
    ''' left _Err False, and a container is handed to ConfimaUbicacionContenedor instead. The
    ''' transaction is committed or rolled back afterwards.
    ''' </summary>
    Protected Sub _ConfirmaUbicacion(ByVal bUnConjunto As Boolean)
        Dim iIDTipoUbicacion As Integer
        Dim iCapacidad As Integer

        ' Stored on the audit movement written by _AgregaTransConjunto.
        IDTipoTransaccion = ConfirmaUbicaComun_Class.TipoTransaccion.ConfirmaUbicacion

        ' Inicia una transaccion
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        _Conjunto.Comando = TransaccionDB.cmd

        'Se buscan los datos del Conjunto
        _DatosConjunto()

        If _Err = False Then
            If Not Contenedor = True Then
                _DatosUbicacion(iIDTipoUbicacion, iCapacidad)
                If _Err = False Then
                    ' The position is computed before the task is removed, the reverse of the
                    ' order in the parameterless overload.
                    Dim iPosicion As Integer = _PosicionConjunto(iIDTipoUbicacion, iCapacidad)
                    If _Err = False Then
                        AsignaPosicion(iPosicion)
                        If _Err = False Then
                            _EliminaConjuntoTarea()
                            If _Err = False Then
                                _AgregaTransConjunto()
                            End If
                        End If
                    End If
                End If
            Else
                ConfimaUbicacionContenedor()
            End If
        End If

        _Procesa()

        ' Released after every confirmation, so a new _Conjunto must be assigned before the next
        ' flow.
        _Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Two-phase confirm for callers that group several sets in one transaction. With
    ''' FinTransaccion "NO" the work runs; on success the transaction stays open, and on error it is
    ''' rolled back. A later call with FinTransaccion "SI" skips the work and only commits or rolls
    ''' back through _Procesa.
    ''' </summary>
    Protected Sub _ConfirmaUbicacion()
        Dim iIDTipoUbicacion As Integer
        Dim iCapacidad As Integer

        IDTipoTransaccion = ConfirmaUbicaComun_Class.TipoTransaccion.ConfirmaUbicacion
        ' Inicia una transaccion
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        If FinTransaccion = "NO" Then
            _Conjunto.Comando = TransaccionDB.cmd
            'Se buscan los datos del Conjunto
            _DatosConjunto()

            If _Err = False Then
                If Not Contenedor = True Then
                    _DatosUbicacion(iIDTipoUbicacion, iCapacidad)
                    If _Err = False Then
                        ' Here the task is removed before the position is counted, so that count
                        ' already runs without this set's task.
                        _EliminaConjuntoTarea()
                        If _Err = False Then
                            Dim iPosicion As Integer = _PosicionConjunto(iIDTipoUbicacion, iCapacidad)
                            If _Err = False Then
                                AsignaPosicion(iPosicion)
                                If _Err = False Then
                                    _AgregaTransConjunto()
                                End If
                            End If
                        End If
                    End If
                Else
                    ConfimaUbicacionContenedor()
                End If
            End If
        End If

        ' Any value other than "SI" or "NO" does no work and only rolls back if an error is
        ' already pending in _Err.
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If

        _Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Releases a container reservation through ConfirmaUbicaContenedor_Class inside the shared
    ''' transaction.
    ''' </summary>
    Protected Sub _RechazaDatosConjuntoTareaContenedor()
        Dim ConfirmaUbicaContenedor As ConfirmaUbicaContenedor_Class

        ConfirmaUbicaContenedor = New ConfirmaUbicaContenedor_Class
        ConfirmaUbicaContenedor.RechazaConjuntoParaConfirmaUbica(IDContenedor, IDUsuario, TransaccionDB)
        If ConfirmaUbicaContenedor.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConfirmaUbicaContenedor.Err
            _ErrorStr = ConfirmaUbicaContenedor.ErrorStr
        End If
        ConfirmaUbicaContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Releases a claim. A task EnProcesoUsuario held by this user returns to PorEjecutarPorUsuario
    ''' with no owner, while one held by another user is refused. Tasks still
    ''' PorProcesarPorColaDePeticiones or PorEjecutarPorUsuario are accepted unchanged, and any
    ''' other state is an error.
    ''' </summary>
    Protected Sub _RechazaDatosConjuntoTarea()
        Dim ConjuntoTarea As ConjuntoTarea_Class
        Dim IDUsuarioLimpiar As String

        ' Nothing is written as the owner, so the released task can be claimed again by any user.
        IDUsuarioLimpiar = Nothing
        ConjuntoTarea = New ConjuntoTarea_Class
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto

        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then
            If ConjuntoTarea.IDEstadoTarea = ConfirmaUbicaComun_Class.EstadoTarea.EnProcesoUsuario Then
                If ConjuntoTarea.IDUsuario = IDUsuario Then
                    _ModificaConjuntoTarea(ConjuntoTarea, ConfirmaUbicaComun_Class.TipoTarea.PorConfirmarUbicacion, _
                    ConfirmaUbicaComun_Class.EstadoTarea.PorEjecutarPorUsuario, IDUsuarioLimpiar)
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                End If
            ElseIf ConjuntoTarea.IDEstadoTarea = ConfirmaUbicaComun_Class.EstadoTarea.PorProcesarPorColaDePeticiones Or _
            ConjuntoTarea.IDEstadoTarea = ConfirmaUbicaComun_Class.EstadoTarea.PorEjecutarPorUsuario Then
                ' Nothing was claimed yet, so releasing is accepted without writing anything.
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & _
                ConfirmaUbicaComun_Class.EstadoTarea.EnProcesoUsuario.ToString
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Reject flow mirroring _ApartaConjunto: load the set, release the single task or the
    ''' container, then commit or undo through _Procesa.
    ''' </summary>
    Protected Sub _RechazaConjunto()
        ' Inicia una transaccion
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        _Conjunto.Comando = TransaccionDB.cmd

        'Se buscan los datos del Conjunto
        _DatosConjunto()

        If _Err = False Then
            If Not Contenedor = True Then
                _RechazaDatosConjuntoTarea()
            Else
                _RechazaDatosConjuntoTareaContenedor()
            End If
        End If

        _Procesa()

        ' As after confirmation, _Conjunto must be assigned again before another flow.
        _Conjunto = Nothing
    End Sub
#End Region
End Class
