''' <summary>
''' Drives one pallet (held in _Conjunto) through the receiving workflow: reserving it for a user,
''' verifying or pre-verifying its counted quantity and lot data, releasing it, or removing it when
''' zero is entered. Each entry routine (_ApartaConjunto, _VerificaIngreso, _RechazaConjunto) first
''' obtains TransaccionDB when InicioTransaccion is "SI" and shares its cmd as _Conjunto.Comando
''' with every helper entity it creates. It then calls _DatosConjunto to load the pallet, its
''' receiving document and its receiving configuration, and then one chain of helper steps. Every
''' helper reports through _Err and _ErrorStr, and each caller tests _Err before the next step, so
''' the first failure skips the rest of the chain. _Procesa always ends the routine by committing on
''' success or rolling back on error.
''' </summary>
Public Class VerificaIngresoComun_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' Per-product receiving settings copied from ConfiguracionIngreso_Class. The string flags are
    ''' compared against literals such as "SI", "NO" and "OB", or against "UNIDADXCAJA",
    ''' "CAJAXCONJUNTO" and "LPROV_LFAB", by the validation and update steps below.
    ''' </summary>
    Protected Structure Configuracion
        Public PorcentajeReciboAdicional As Integer
        Public VerificaEstadoCalidad As String
        Public VerificaLoteFabricante As String
        Public VerificaLoteProveedor As String
        Public VerificaLoteInterno As String
        Public VerificaArmado As String
        Public VerificaProducto As String
        Public VerificaFechaCaducidad As String
        Public PesarProducto As String
        Public DistribucionIngreso As String
        Public AplicaPreVerificacion As String
        ''' <summary>
        ''' Clears every setting so that values from an earlier lookup cannot survive into the next
        ''' one.
        ''' </summary>
        Public Sub Reinicia()
            PorcentajeReciboAdicional = 0
            VerificaEstadoCalidad = Nothing
            VerificaLoteFabricante = Nothing
            VerificaLoteProveedor = Nothing
            VerificaLoteInterno = Nothing
            VerificaArmado = Nothing
            VerificaProducto = Nothing
            VerificaFechaCaducidad = Nothing
            PesarProducto = Nothing
            DistribucionIngreso = Nothing
            AplicaPreVerificacion = Nothing
        End Sub
        ''' <summary>
        ''' Copies each field from the loaded class. The caller runs it right after Reinicia on the
        ''' _ConfiguracionIngreso field; because that is a field and not a property, these mutating
        ''' calls change the stored structure and not a temporary copy.
        ''' </summary>
        Public Sub Asigna(ByVal ConfiguracionIngreso As ConfiguracionIngreso_Class)
            PorcentajeReciboAdicional = ConfiguracionIngreso.PorcentajeReciboAdicional
            VerificaEstadoCalidad = ConfiguracionIngreso.VerificaEstadoCalidad
            VerificaLoteFabricante = ConfiguracionIngreso.VerificaLoteFabricante
            VerificaLoteProveedor = ConfiguracionIngreso.VerificaLoteProveedor
            VerificaLoteInterno = ConfiguracionIngreso.VerificaLoteInterno
            VerificaArmado = ConfiguracionIngreso.VerificaArmado
            VerificaProducto = ConfiguracionIngreso.VerificaProducto
            VerificaFechaCaducidad = ConfiguracionIngreso.VerificaFechaCaducidad
            PesarProducto = ConfiguracionIngreso.PesarProducto
            DistribucionIngreso = ConfiguracionIngreso.DistribucionIngreso
            AplicaPreVerificacion = ConfiguracionIngreso.AplicaPreVerificacion
        End Sub
    End Structure
    ''' <summary>
    ''' Picking criteria for the product. They decide which pallet attributes become part of the
    ''' warehouse inventory key in _DatosInventarioBodega; each Aplica flag is compared with "SI".
    ''' </summary>
    Protected Structure CriterioSurtido
        Public AplicaTipoContenedor As String
        Public AplicaLote As String
        Public IDTipoLote As String
        Public AplicaArmado As String
        Public Sub Reinicia()
            AplicaTipoContenedor = Nothing
            AplicaLote = Nothing
            IDTipoLote = Nothing
            AplicaArmado = Nothing
        End Sub
        ''' <summary>
        ''' Called only after Reinicia, in _DatosCriterioSurtido, on the _CriterioSurtido field so
        ''' the stored structure is the one updated.
        ''' </summary>
        Public Sub AsignaCriterioSurtido(ByVal CriterioSurtido As CriterioSurtido_Class)
            AplicaTipoContenedor = CriterioSurtido.AplicaTipoContenedor
            AplicaLote = CriterioSurtido.AplicaLote
            IDTipoLote = CriterioSurtido.IDTipoLote
            AplicaArmado = CriterioSurtido.AplicaArmado
        End Sub
    End Structure
#Region "Enumeraciones"
    ''' <summary>
    ''' Generico is written as the container type of the inventory key when the container type does
    ''' not apply.
    ''' </summary>
    Protected Enum TipoContenedor
        Generico = -1
    End Enum
    ''' <summary>
    ''' Both members share the value -1, and _DatosInventarioBodega uses them as the
    ''' boxes-per-pallet and units-per-box values of the inventory key when the armado does not
    ''' apply.
    ''' </summary>
    Protected Enum Armado
        UnidadXCajaGenerico = -1
        CajaXConjuntoGenerico = -1
    End Enum
    Protected Enum NivelImpresionEtiqueta
        Ninguna = 1
    End Enum
    Protected Enum TipoCantidad
        CantidadRecibida = 0
        CantidadAduana = 1
    End Enum
    ''' <summary>
    ''' Transaction types written through _AgregaTransConjunto and, through IDTipoTransaccion, into
    ''' TransDetalleIngreso. The zero-quantity verification writes both VerificaConjunto and
    ''' VerificaConjuntoACero.
    ''' </summary>
    Protected Enum TipoTransaccion
        VerificaConjunto = 2
        VerificaConjuntoACero = 52
        PreverificacionConjunto = 59
    End Enum
    ''' <summary>
    ''' Task types stored on the pallet and its ConjuntoTarea. _DatosConjunto chooses between
    ''' PorVerificarConjunto and PorPreverificarConjunto, and a verified pallet moves to
    ''' PorAsignarUbicacion.
    ''' </summary>
    Protected Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorPreverificarConjunto = 13
    End Enum
    ''' <summary>
    ''' Result of _ArmadoConjunto, stored on the put-away task created by _AgregaTarea.
    ''' </summary>
    Protected Enum EstadoArmado
        Completo = 1
        Incompleto = 2
    End Enum
    ''' <summary>
    ''' States written on detail lines and on the receiving document by _ModificaEstadoIngreso,
    ''' _RevisaConjuntos and _RevisaDetalleIngreso.
    ''' </summary>
    Protected Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum
    ''' <summary>
    ''' States of a pallet task. PorEjecutarPorUsuario means waiting for a user, EnProcesoUsuario
    ''' means reserved by one user, and PorProcesarPorColaDePeticiones is written on tasks and task
    ''' details created for the request queue.
    ''' </summary>
    Protected Enum EstadoTarea
        PorProcesarPorColaDePeticiones = 1
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5
    End Enum
#End Region
    ''' <summary>
    ''' The pallet being processed. It must be assigned before any routine runs, because IDConjunto
    ''' and nearly every helper read it. _VerificaIngreso and _RechazaConjunto set it to Nothing at
    ''' their end.
    ''' </summary>
    Protected _Conjunto As Conjunto_Class
    ''' <summary>
    ''' Filled by _DatosConfiguracionIngreso during _DatosConjunto. Every later step reads it, so it
    ''' is meaningful only after that load has succeeded.
    ''' </summary>
    Protected _ConfiguracionIngreso As Configuracion
    ''' <summary>
    ''' Filled by _DatosCriterioSurtido just before _DatosInventarioBodega reads it.
    ''' </summary>
    Protected _CriterioSurtido As CriterioSurtido
    Protected _IDBodega As Long
    Protected _IDCompania As Long
    Protected _IDTipoIngreso As Integer
    Protected _IDUsuario As String
    ''' <summary>
    ''' Set to VerificaConjunto by _VerificaIngreso. It is then written on the TransDetalleIngreso
    ''' record and on the pallet transaction of the positive-quantity verification.
    ''' </summary>
    Protected _IDTipoTransaccion As Integer
    ''' <summary>
    ''' Quantity entered by the user. A negative value is rejected, zero removes the pallet and a
    ''' positive value verifies it. The Cantidad property stores it rounded.
    ''' </summary>
    Protected _Cantidad As Double
    Protected _IDRol As Integer
    Protected _IDNivelImpresionEtiqueta As Integer
    Protected _IDEstadoCalidad As String
    Protected _LoteFabricante As String
    Protected _LoteProveedor As String
    Protected _LoteInterno As String
    Protected _FechaCaducidad As Date
    Protected _CajaXConjunto As Integer
    Protected _UnidadXCaja As Double
    Protected _IDProducto As String
    Protected _IDDocumentoIngreso As String
    Protected _IDDetalleIngreso As String
    ''' <summary>
    ''' "SI" or "NO". Together with AplicaPreVerificacion it decides whether a pallet goes through
    ''' pre-verification or straight to verification, and which task type _ValidaConjunto retries
    ''' with.
    ''' </summary>
    Protected _PreverificacionConjunto As String
    ''' <summary>
    ''' When "SI", each entry routine obtains its own TransaccionDB. Otherwise TransaccionDB must
    ''' already be assigned before the call.
    ''' </summary>
    Protected _InicioTransaccion As String
    ''' <summary>
    ''' When "SI", a successful positive-quantity verification also runs _ConfiguracionBodega, which
    ''' can queue the put-away task.
    ''' </summary>
    Protected _FinTransaccion As String
    ''' <summary>
    ''' Declared without a type, so it is an Object. Calls on it such as commit, rollback, Err,
    ''' ErrorStr and cmd are bound late, at run time.
    ''' </summary>
    Protected _TransaccionDB
#Region "Propiedades"
    ''' <summary>
    ''' Reads and writes straight through to _Conjunto, so it throws if _Conjunto has not been
    ''' assigned.
    ''' </summary>
    Protected Property IDConjunto() As String
        Get
            Return _Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            _Conjunto.IDConjunto = Value
        End Set
    End Property
    Protected Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Protected Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Protected Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property
    Protected Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Protected Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounds both when storing and when reading to General_Module.nDECIMALES places. Math.Round
    ''' rounds halves to the even digit, so with 2 decimals 0.125 is stored as 0.12.
    ''' </summary>
    Protected Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, General_Module.nDECIMALES)
        End Set
    End Property
    Protected Property IDRol() As Integer
        Get
            Return _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    Protected Property IDNivelImpresionEtiqueta() As Integer
        Get
            Return _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresionEtiqueta = Value
        End Set
    End Property
    Protected Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Protected Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property
    Protected Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property
    Protected Property LoteInterno() As String
        Get
            Return _LoteInterno
        End Get
        Set(ByVal Value As String)
            _LoteInterno = Value
        End Set
    End Property
    Protected Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property
    Protected Property CajaXConjunto() As Integer
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Value As Integer)
            _CajaXConjunto = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounded in the same way as Cantidad, so the product CajaXConjunto * UnidadXCaja is built
    ''' from the rounded value.
    ''' </summary>
    Protected Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, General_Module.nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = Math.Round(Value, General_Module.nDECIMALES)
        End Set
    End Property
    Protected Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Protected Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property
    Protected Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property
    Protected Property PreverificacionConjunto() As String
        Get
            Return _PreverificacionConjunto
        End Get
        Set(ByVal Value As String)
            _PreverificacionConjunto = Value
        End Set
    End Property
    Protected Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property
    Protected Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property
    ''' <summary>
    ''' Untyped, matching _TransaccionDB, so any object that exposes the members used here can be
    ''' assigned.
    ''' </summary>
    Protected Property TransaccionDB()
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value)
            _TransaccionDB = Value
        End Set
    End Property
#End Region
#Region "Funciones y Procedimientos Generales"
    ''' <summary>
    ''' Rolls back and copies the transaction's error only when the rollback itself fails. Any
    ''' earlier _Err and _ErrorStr are left as they were otherwise.
    ''' </summary>
    Protected Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = CBool(TransaccionDB.Err)
            _ErrorStr = CStr(TransaccionDB.ErrorStr)
        End If
    End Sub
    ''' <summary>
    ''' Closing step of every entry routine. With no error it commits; with an error it rolls back.
    ''' This runs even when InicioTransaccion is not "SI", so a transaction supplied by the caller
    ''' is also committed or rolled back here.
    ''' </summary>
    Protected Sub _Procesa()
        If _Err = False Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                ' A failed commit is reported as the error, and the code then attempts a rollback.
                ' The commit message is replaced only if the rollback also fails.
                _Err = CBool(TransaccionDB.Err)
                _ErrorStr = CStr(TransaccionDB.ErrorStr)
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = CBool(TransaccionDB.Err)
                    _ErrorStr = CStr(TransaccionDB.ErrorStr)
                End If
            End If
        Else
            ' The earlier error message is kept unless the rollback fails, in which case the
            ' rollback's message replaces it.
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = CBool(TransaccionDB.Err)
                _ErrorStr = CStr(TransaccionDB.ErrorStr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the pallet's customs record, keyed only by IDConjunto, through the shared command.
    ''' Both verification paths call it after their other updates.
    ''' </summary>
    Protected Sub _EliminaConjuntoAduana()
        Dim ConjuntoAduana As New ConjuntoAduana_Class
        ConjuntoAduana.Comando = _Conjunto.Comando
        ConjuntoAduana.IDConjunto = _Conjunto.IDConjunto
        ConjuntoAduana.Elimina()
        If ConjuntoAduana.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoAduana.Err
            _ErrorStr = ConjuntoAduana.ErrorStr
        End If
        ConjuntoAduana = Nothing
    End Sub
    ''' <summary>
    ''' Loads the pallet's task and changes its type and state. The user is always cleared, because
    ''' sIDUsuario stays Nothing. A failed load leaves the task unchanged.
    ''' </summary>
    Protected Sub _DatosConjuntoTarea(ByVal iTipoTarea As Integer, ByVal iEstadoTarea As Integer)
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim sIDUsuario As String = Nothing
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then
            _ModificaConjuntoTarea(ConjuntoTarea, iTipoTarea, iEstadoTarea, sIDUsuario)
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Writes type, state and user onto an already-loaded task and saves it. The caller must have
    ''' run SeleccionaProceso on ConjuntoTarea so that the other fields hold.
    ''' </summary>
    Protected Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iTipoTarea As Integer, ByVal iEstadoTarea As Integer, ByVal sIDUsuario As String)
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
    ''' Loads the pallet under the task type set by _DatosConjunto. If that fails, it retries once
    ''' under the other verification task type, so a pallet is accepted in either the pre-verify or
    ''' the verify stage.
    ''' </summary>
    Protected Sub _ValidaConjunto()
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
        If _Conjunto.Err = False Then
            ' Values the user did not enter are taken from the pallet. A String equals Nothing
            ' when it is Nothing or "", and a Date equals Nothing when it holds the default Date
            ' value.
            If IDEstadoCalidad = Nothing Then IDEstadoCalidad = _Conjunto.IDEstadoCalidad
            If FechaCaducidad = Nothing Then FechaCaducidad = _Conjunto.FechaCaducidad
            _Err = False
            _ErrorStr = Nothing
        Else
            ' With "SI" the first attempt used PorPreverificarConjunto, so the retry looks for a
            ' pallet already waiting for verification.
            If PreverificacionConjunto = "SI" Then
                _Conjunto.IDTipoTarea = TipoTarea.PorVerificarConjunto
                _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
                If _Conjunto.Err = False Then
                    If IDEstadoCalidad = Nothing Then IDEstadoCalidad = _Conjunto.IDEstadoCalidad
                    If FechaCaducidad = Nothing Then FechaCaducidad = _Conjunto.FechaCaducidad
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _Conjunto.Err
                    _ErrorStr = _Conjunto.ErrorStr
                End If
            ElseIf PreverificacionConjunto = "NO" Then
                ' With "NO" the first attempt used PorVerificarConjunto, so the retry looks for a
                ' pallet still waiting for pre-verification.
                _Conjunto.IDTipoTarea = TipoTarea.PorPreverificarConjunto
                _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaTipoTarea)
                If _Conjunto.Err = False Then
                    If IDEstadoCalidad = Nothing Then IDEstadoCalidad = _Conjunto.IDEstadoCalidad
                    If FechaCaducidad = Nothing Then FechaCaducidad = _Conjunto.FechaCaducidad
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _Conjunto.Err
                    _ErrorStr = _Conjunto.ErrorStr
                End If
            Else
                ' Any other PreverificacionConjunto value gets no retry, and the first lookup
                ' error is reported.
                _Err = _Conjunto.Err
                _ErrorStr = _Conjunto.ErrorStr
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up the receiving configuration by warehouse, company, product and IDTipoIngreso. It
    ''' depends on _DatosDocumentoIngreso having already set IDTipoIngreso.
    ''' </summary>
    Protected Sub _DatosConfiguracionIngreso()
        Dim ConfiguracionIngreso As New ConfiguracionIngreso_Class
        ConfiguracionIngreso.IDBodega = _Conjunto.IDBodega
        ConfiguracionIngreso.IDCompania = _Conjunto.IDCompania
        ConfiguracionIngreso.IDTipoIngreso = IDTipoIngreso
        ConfiguracionIngreso.IDProducto = _Conjunto.IDProducto
        ConfiguracionIngreso.SeleccionaProceso()
        If ConfiguracionIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            ' Reinicia runs before Asigna, and both run only on success, so a failed lookup keeps
            ' whatever configuration was loaded before.
            _ConfiguracionIngreso.Reinicia()
            _ConfiguracionIngreso.Asigna(ConfiguracionIngreso)
        Else
            _Err = ConfiguracionIngreso.Err
            _ErrorStr = ConfiguracionIngreso.ErrorStr
        End If
        ConfiguracionIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Loads the document by its task type and copies only company and receiving type, not the
    ''' warehouse. On success it leaves _Err untouched instead of clearing it.
    ''' </summary>
    Protected Sub _DatosDocumentoIngreso(ByVal iIDTipoTarea As Integer)
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        DocumentoIngreso.Comando = _Conjunto.Comando
        DocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        DocumentoIngreso.IDTipoTarea = iIDTipoTarea
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTipoTarea)
        If DocumentoIngreso.Err = False Then
            IDCompania = DocumentoIngreso.IDCompania
            IDTipoIngreso = DocumentoIngreso.IDTipoIngreso
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
        End If
        DocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Loads the document by key and copies warehouse, company and receiving type into this object.
    ''' _DatosConfiguracionIngreso needs IDTipoIngreso from here, so the order of these two calls
    ''' matters.
    ''' </summary>
    Protected Sub _DatosDocumentoIngreso()
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        DocumentoIngreso.Comando = _Conjunto.Comando
        DocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If DocumentoIngreso.Err = False Then
            IDBodega = DocumentoIngreso.IDBodega
            IDCompania = DocumentoIngreso.IDCompania
            IDTipoIngreso = DocumentoIngreso.IDTipoIngreso
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
        End If
        DocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Loads everything the later steps need, in order: pallet existence, pallet data, document
    ''' data, receiving configuration, the expected task type, and finally validation of the pallet
    ''' under that task type.
    ''' </summary>
    Protected Sub _DatosConjunto()
        Dim dCuentaConjunto As Double
        _Conjunto.IDConjunto = IDConjunto
        ' Counts pallets with this key. The result only separates zero from not zero, and zero
        ' yields the "does not exist" error.
        dCuentaConjunto = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorLlave, Conjunto_Class.TipoCuenta.CuentaPallet)
        If _Conjunto.Err = False Then
            If dCuentaConjunto > 0 Then
                _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If _Conjunto.Err = False Then
                    _DatosDocumentoIngreso()
                    If _Err = False Then
                        _DatosConfiguracionIngreso()
                        If _Err = False Then
                            ' Task type selection: with pre-verification disabled, or with
                            ' PreverificacionConjunto "NO", the pallet is expected at
                            ' PorVerificarConjunto. Only when both allow it is
                            ' PorPreverificarConjunto expected.
                            If _ConfiguracionIngreso.AplicaPreVerificacion = "NO" Then
                                _Conjunto.IDTipoTarea = TipoTarea.PorVerificarConjunto
                            Else
                                If PreverificacionConjunto = "NO" Then
                                    _Conjunto.IDTipoTarea = TipoTarea.PorVerificarConjunto
                                Else
                                    _Conjunto.IDTipoTarea = TipoTarea.PorPreverificarConjunto
                                End If
                            End If
                            ' Validation relies on _Conjunto.IDTipoTarea set just above, and it
                            ' may fill IDEstadoCalidad and FechaCaducidad from the pallet.
                            _ValidaConjunto()
                        End If
                    End If
                Else
                    _Err = _Conjunto.Err
                    _ErrorStr = _Conjunto.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "El pallet indicado no existe en el sistema"
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Pre-verification with a positive quantity. It checks the entered amount against a maximum,
    ''' writes the figures to the customs record, logs a PreverificacionConjunto transaction and
    ''' moves the task to PorVerificarConjunto waiting for a user.
    ''' </summary>
    Protected Sub _PreverificacionAjustaConjunto()
        Dim dCantidadMaxima As Double
        ' Without weighing, or when the pallet itself is not weighed, the maximum is the pallet's
        ' stored armado: 4 boxes × 25 units allows up to 100.
        If _ConfiguracionIngreso.PesarProducto = "NO" Then
            dCantidadMaxima = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
        Else
            If _Conjunto.Pesar = "NO" Then
                dCantidadMaxima = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
            Else
                ' For weighed product the limit is the entered quantity raised by
                ' PorcentajeReciboAdicional percent. For example, Cantidad 50 with 10 percent
                ' gives 50 × 1.1 = 55.
                dCantidadMaxima = Cantidad * (_ConfiguracionIngreso.PorcentajeReciboAdicional / 100 + 1)
            End If
        End If
        ' The comparison is inclusive, so a quantity equal to the maximum is accepted.
        If Cantidad <= dCantidadMaxima Then
            _DatosConjuntoAduana()
            If _Err = False Then
                _AgregaTransConjunto(TipoTransaccion.PreverificacionConjunto)
                If _Err = False Then
                    _DatosConjuntoTarea(TipoTarea.PorVerificarConjunto, EstadoTarea.PorEjecutarPorUsuario)
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "La cantidad digitada es mayor que la del armado del conjunto"
        End If
    End Sub
    ''' <summary>
    ''' Updates an existing customs record, keeping its stored value for every field entered as
    ''' empty. Empty means Nothing or "" for strings, 0 for numbers and the default Date for the
    ''' date, so a zero Cantidad leaves the stored quantity unchanged.
    ''' </summary>
    Protected Sub _ModificaConjuntoAduana(ByVal ConjuntoAduana As ConjuntoAduana_Class)
        ConjuntoAduana.IDConjunto = IDConjunto
        If IDEstadoCalidad <> Nothing Then ConjuntoAduana.IDEstadoCalidad = IDEstadoCalidad
        If LoteInterno <> Nothing Then ConjuntoAduana.LoteInterno = LoteInterno
        If LoteFabricante <> Nothing Then ConjuntoAduana.LoteFabricante = LoteFabricante
        If LoteProveedor <> Nothing Then ConjuntoAduana.LoteProveedor = LoteProveedor
        If CajaXConjunto <> Nothing Then ConjuntoAduana.CajaXConjunto = CajaXConjunto
        If UnidadXCaja <> Nothing Then ConjuntoAduana.UnidadXCaja = UnidadXCaja
        If Cantidad <> Nothing Then ConjuntoAduana.Cantidad = Cantidad
        If FechaCaducidad <> Nothing Then ConjuntoAduana.FechaCaducidad = FechaCaducidad
        ConjuntoAduana.Modifica()
        If ConjuntoAduana.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoAduana.Err
            _ErrorStr = ConjuntoAduana.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Inserts a new customs record from the entered values. Unlike the update, it writes every
    ''' field, including empty ones.
    ''' </summary>
    Protected Sub _AgregaConjuntoAduana(ByVal ConjuntoAduana As ConjuntoAduana_Class)
        ConjuntoAduana.IDConjunto = IDConjunto
        ConjuntoAduana.IDEstadoCalidad = IDEstadoCalidad
        ConjuntoAduana.LoteInterno = LoteInterno
        ConjuntoAduana.LoteFabricante = LoteFabricante
        ConjuntoAduana.LoteProveedor = LoteProveedor
        ConjuntoAduana.CajaXConjunto = CajaXConjunto
        ConjuntoAduana.UnidadXCaja = UnidadXCaja
        ConjuntoAduana.Cantidad = Cantidad
        ConjuntoAduana.FechaCaducidad = FechaCaducidad
        ConjuntoAduana.Agrega()
        If ConjuntoAduana.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoAduana.Err
            _ErrorStr = ConjuntoAduana.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Upsert of the pallet's customs record: a key count above zero loads and updates the row, and
    ''' zero inserts it.
    ''' </summary>
    Protected Sub _DatosConjuntoAduana()
        Dim ConjuntoAduana As New ConjuntoAduana_Class
        Dim dCuentaConjuntoAduana As Double
        ConjuntoAduana.Comando = _Conjunto.Comando
        ConjuntoAduana.IDConjunto = IDConjunto
        dCuentaConjuntoAduana = ConjuntoAduana.CuentaPorCondicion(ConjuntoAduana_Class.OpcionCuenta.CuentaPorLlave)
        If ConjuntoAduana.Err = False Then
            If dCuentaConjuntoAduana > 0 Then
                ConjuntoAduana.SeleccionaProceso()
                If ConjuntoAduana.Err = False Then
                    _ModificaConjuntoAduana(ConjuntoAduana)
                Else
                    _Err = ConjuntoAduana.Err
                    _ErrorStr = ConjuntoAduana.ErrorStr
                End If
            Else
                _AgregaConjuntoAduana(ConjuntoAduana)
            End If
        Else
            _Err = ConjuntoAduana.Err
            _ErrorStr = ConjuntoAduana.ErrorStr
        End If
        ConjuntoAduana = Nothing
    End Sub
    ''' <summary>
    ''' Zero-quantity pre-verification. It skips the field checks and the maximum check, but still
    ''' runs the customs upsert, logs the transaction and moves the task to PorVerificarConjunto.
    ''' </summary>
    Protected Sub _PreverificacionEliminaConjunto()
        _DatosConjuntoAduana()
        If _Err = False Then
            _AgregaTransConjunto(TipoTransaccion.PreverificacionConjunto)
            If _Err = False Then
                _DatosConjuntoTarea(TipoTarea.PorVerificarConjunto, EstadoTarea.PorEjecutarPorUsuario)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds the receiving detail of a new task under the same IDTarea. It is queued for the request
    ''' processor, with no user and with zero equipment, locations and dock.
    ''' </summary>
    Protected Sub _AgregaDetalleTareaIngreso(ByVal sIDTarea As String)
        Dim DetalleTareaIngreso As New DetalleTareaIngreso_Class
        DetalleTareaIngreso.Comando = _Conjunto.Comando
        DetalleTareaIngreso.IDTarea = sIDTarea
        DetalleTareaIngreso.IDBodega = _Conjunto.IDBodega
        DetalleTareaIngreso.IDCompania = _Conjunto.IDCompania
        DetalleTareaIngreso.IDTipoIngreso = IDTipoIngreso
        DetalleTareaIngreso.IDEstadoTarea = EstadoTarea.PorProcesarPorColaDePeticiones
        DetalleTareaIngreso.IDUsuario = Nothing
        DetalleTareaIngreso.IDEquipo = 0
        DetalleTareaIngreso.IDUbicacionOrigen = 0
        DetalleTareaIngreso.IDUbicacionDestino = 0
        DetalleTareaIngreso.IDAnden = 0
        DetalleTareaIngreso.Agrega()
        If DetalleTareaIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleTareaIngreso.Err
            _ErrorStr = DetalleTareaIngreso.ErrorStr
        End If
        DetalleTareaIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Compares the pallet's stored quantity with its full armado using exact equality. For
    ''' example, 10 boxes × 12 units = 120, so 120 gives Completo and 119.5 or 121 gives Incompleto.
    ''' </summary>
    Protected Function _ArmadoConjunto() As Integer
        Dim iEstadoArmado As Integer
        Dim dCantidadMaxima As Double
        dCantidadMaxima = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
        If _Conjunto.Cantidad = dCantidadMaxima Then
            iEstadoArmado = EstadoArmado.Completo
        Else
            iEstadoArmado = EstadoArmado.Incompleto
        End If
        Return iEstadoArmado
    End Function
    ''' <summary>
    ''' Creates a put-away task: it takes a new ID from the task sequence for this warehouse and
    ''' company, inserts the Tarea and then its detail. A sequence or insert failure stops before
    ''' the detail is added.
    ''' </summary>
    Protected Sub _AgregaTarea()
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)
        Dim Tarea As New Tarea_Class
        Secuencia.IDBodega = _Conjunto.IDBodega
        Secuencia.IDCompania = _Conjunto.IDCompania
        Tarea.IDTarea = Secuencia.GeneraSecuencia()
        If Secuencia.Err = False Then
            Tarea.Comando = _Conjunto.Comando
            Tarea.IDBodega = _Conjunto.IDBodega
            Tarea.IDCompania = _Conjunto.IDCompania
            Tarea.IDTipoTarea = TipoTarea.PorAsignarUbicacion
            ' The armado state is computed from _Conjunto, which _ModificaConjunto has already
            ' updated with the verified quantity.
            Tarea.IDEstadoArmado = _ArmadoConjunto()
            Tarea.IDEquipo = 0
            Tarea.FechaHora = Date.Now
            Tarea.Prioridad = 1
            Tarea.IDEstadoTarea = EstadoTarea.PorProcesarPorColaDePeticiones
            Tarea.IDUsuario = Nothing
            Tarea.Agrega()
            If Tarea.Err = False Then
                _AgregaDetalleTareaIngreso(Tarea.IDTarea)
            Else
                _Err = Tarea.Err
                _ErrorStr = Tarea.ErrorStr
            End If
        Else
            _Err = Secuencia.Err
            _ErrorStr = Secuencia.ErrorStr
        End If
        Secuencia = Nothing
        Tarea = Nothing
    End Sub
    ''' <summary>
    ''' Queues the put-away only when the warehouse has both ProcesadorEnArrastre and
    ''' ProcesadorAsignaUbicacion set to "SI". Otherwise nothing changes and _Err keeps its incoming
    ''' value.
    ''' </summary>
    Protected Sub _ConfiguracionBodega()
        Dim ConfiguracionBodega As New ConfiguracionBodega_Class
        ConfiguracionBodega.IDBodega = _Conjunto.IDBodega
        ConfiguracionBodega.SeleccionaProceso()
        If ConfiguracionBodega.Err = False Then
            If ConfiguracionBodega.ProcesadorEnArrastre = "SI" Then
                If ConfiguracionBodega.ProcesadorAsignaUbicacion = "SI" Then
                    ' The pallet task moves to PorAsignarUbicacion in the queue state before the
                    ' new Tarea is created, and a failure here prevents creating that task.
                    _DatosConjuntoTarea(TipoTarea.PorAsignarUbicacion, EstadoTarea.PorProcesarPorColaDePeticiones)
                    If _Err = False Then
                        _AgregaTarea()
                    End If
                End If
            End If
        Else
            _Err = ConfiguracionBodega.Err
            _ErrorStr = ConfiguracionBodega.ErrorStr
        End If
        ConfiguracionBodega = Nothing
    End Sub
    ''' <summary>
    ''' Updates the receipt line of the document's transport receipt. The normal case sends only the
    ''' customs quantity. The zero case also sends the negated stored pallet quantity as received
    ''' quantity, for example -40 for a pallet that held 40.
    ''' </summary>
    Protected Sub _ModificaRecepcionDetIngreso(ByVal sIDRecepcion As String, ByVal bAduanaCero As Boolean)
        Dim RecepcionDetIngreso As New RecepcionDetIngreso_Class
        RecepcionDetIngreso.Comando = _Conjunto.Comando
        RecepcionDetIngreso.IDRecepcionTransporte = sIDRecepcion
        RecepcionDetIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        RecepcionDetIngreso.IDDetalleIngreso = _Conjunto.IDDetalleIngreso
        If bAduanaCero = False Then
            RecepcionDetIngreso.CantidadAduana = Cantidad
            RecepcionDetIngreso.Modifica(RecepcionDetIngreso_Class.TipoModificacion.Aduana)
        Else
            RecepcionDetIngreso.CantidadRecibida = (-1) * _Conjunto.Cantidad
            RecepcionDetIngreso.CantidadAduana = Cantidad
            RecepcionDetIngreso.Modifica(RecepcionDetIngreso_Class.TipoModificacion.RecibidaAduana)
        End If
        If RecepcionDetIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = RecepcionDetIngreso.Err
            _ErrorStr = RecepcionDetIngreso.ErrorStr
        End If
        RecepcionDetIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Finds the transport receipt that belongs to the document and passes its ID to
    ''' _ModificaRecepcionDetIngreso. Without that receipt the line is not touched and the lookup
    ''' error is reported.
    ''' </summary>
    Protected Sub _ControlaRecepcion(ByVal bAduanaCero As Boolean)
        Dim RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        RecepcionDoctoIngreso.Comando = _Conjunto.Comando
        RecepcionDoctoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        RecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
        If RecepcionDoctoIngreso.Err = False Then
            _ModificaRecepcionDetIngreso(RecepcionDoctoIngreso.IDRecepcionTransporte, bAduanaCero)
        Else
            _Err = RecepcionDoctoIngreso.Err
            _ErrorStr = RecepcionDoctoIngreso.ErrorStr
        End If
        RecepcionDoctoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Inserts a new inventory row with nothing assigned and the verified quantity as inventory.
    ''' The key fields were already set by _DatosInventarioBodega.
    ''' </summary>
    Protected Sub _AgregaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class)
        InventarioBodega.Asignado = 0
        InventarioBodega.Inventario = Cantidad
        InventarioBodega.Agrega()
        If InventarioBodega.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Writes the verified quantity to the existing row using the Inventario modification type.
    ''' </summary>
    Protected Sub _ModificaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class)
        InventarioBodega.Inventario = Cantidad
        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
        If InventarioBodega.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Upsert of warehouse inventory keyed by warehouse, company, product, quality state and
    ''' whichever of container type, lot and armado apply to the product. Attributes that do not
    ''' apply are replaced by generic markers, so such pallets share one inventory row.
    ''' </summary>
    Protected Sub _DatosInventarioBodega()
        Dim InventarioBodega As New InventarioBodega_Class
        Dim dCuentaInventarioBodega As Double
        InventarioBodega.Comando = _Conjunto.Comando
        InventarioBodega.IDBodega = _Conjunto.IDBodega
        InventarioBodega.IDCompania = _Conjunto.IDCompania
        InventarioBodega.IDProducto = _Conjunto.IDProducto
        ' Container type is part of the key only when the criterion is "SI"; otherwise it is
        ' TipoContenedor.Generico (-1).
        If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = _Conjunto.IDTipoContenedor
        Else
            InventarioBodega.IDTipoContenedor = TipoContenedor.Generico
        End If
        InventarioBodega.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        ' The internal lot enters the key only when lots apply and the lot type is "LoteInterno";
        ' otherwise the literal "GENERICO" is used.
        If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = _Conjunto.LoteInterno
        Else
            InventarioBodega.LoteInterno = "GENERICO"
        End If
        ' The armado is part of the key only when it applies; otherwise both values become -1 from
        ' the Armado enum.
        If _CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.CajaXConjunto = _Conjunto.CajaXConjunto
            InventarioBodega.UnidadXCaja = _Conjunto.UnidadXCaja
        Else
            InventarioBodega.CajaXConjunto = Armado.CajaXConjuntoGenerico
            InventarioBodega.UnidadXCaja = Armado.UnidadXCajaGenerico
        End If
        dCuentaInventarioBodega = InventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorLlave)
        If InventarioBodega.Err = False Then
            If dCuentaInventarioBodega > 0 Then
                InventarioBodega.SeleccionaProceso()
                If InventarioBodega.Err = False Then
                    _ModificaInventarioBodega(InventarioBodega)
                Else
                    _Err = InventarioBodega.Err
                    _ErrorStr = InventarioBodega.ErrorStr
                End If
            Else
                _AgregaInventarioBodega(InventarioBodega)
            End If
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
        InventarioBodega = Nothing
    End Sub
    ''' <summary>
    ''' Loads picking criteria by company and product. Reinicia and the copy run only on success, so
    ''' on failure the previous criteria remain in _CriterioSurtido.
    ''' </summary>
    Protected Sub _DatosCriterioSurtido()
        Dim CriterioSurtido As New CriterioSurtido_Class
        CriterioSurtido.IDCompania = _Conjunto.IDCompania
        CriterioSurtido.IDProducto = _Conjunto.IDProducto
        CriterioSurtido.SeleccionaProceso()
        If CriterioSurtido.Err = False Then
            _CriterioSurtido.Reinicia()
            _CriterioSurtido.AsignaCriterioSurtido(CriterioSurtido)
        Else
            _Err = CriterioSurtido.Err
            _ErrorStr = CriterioSurtido.ErrorStr
        End If
        CriterioSurtido = Nothing
    End Sub
    ''' <summary>
    ''' Logs a transaction record for a detail line. CopiaDetalle takes the line's data, and the
    ''' received and customs quantities are passed in separately; _ModificaDetalleIngreso passes 0
    ''' and Cantidad.
    ''' </summary>
    Protected Sub _AgregaTransDetalleIngreso(ByVal DetalleIngreso As DetalleIngreso_Class, ByVal dCantidadRecibida As Double, ByVal dCantidadAduana As Double)
        Dim TransDetalleIngreso As New TransDetalleIngreso_Class
        TransDetalleIngreso.Comando = _Conjunto.Comando
        TransDetalleIngreso.CopiaDetalle(DetalleIngreso)
        TransDetalleIngreso.FechaHora = Date.Now
        TransDetalleIngreso.IDUsuario = IDUsuario
        TransDetalleIngreso.IDTipoTransaccion = IDTipoTransaccion
        TransDetalleIngreso.CantidadRecibida = dCantidadRecibida
        TransDetalleIngreso.CantidadAduana = dCantidadAduana
        TransDetalleIngreso.Agrega()
        If TransDetalleIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransDetalleIngreso.Err
            _ErrorStr = TransDetalleIngreso.ErrorStr
        End If
        TransDetalleIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Updates the distribution line identified by document, detail, destination and warehouse,
    ''' with the same Aduana versus RecibidaAduana split as the other quantity updates. Callers
    ''' invoke it only when DistribucionIngreso is "SI".
    ''' </summary>
    Private Sub _ModificaDistribucionIngreso(ByVal bAduanaCero As Boolean)
        Dim DistribucionIngreso As New DistribucionIngreso_Class
        DistribucionIngreso.Comando = _Conjunto.Comando
        DistribucionIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        DistribucionIngreso.IDDetalleIngreso = _Conjunto.IDDetalleIngreso
        DistribucionIngreso.IDDestino = _Conjunto.IDDestino
        DistribucionIngreso.IDBodega = _Conjunto.IDBodega
        If bAduanaCero = False Then
            DistribucionIngreso.CantidadAduana = Cantidad
            DistribucionIngreso.Modifica(DistribucionIngreso_Class.TipoModificacion.Aduana)
        Else
            DistribucionIngreso.CantidadRecibida = (-1) * _Conjunto.Cantidad
            DistribucionIngreso.CantidadAduana = Cantidad
            DistribucionIngreso.Modifica(DistribucionIngreso_Class.TipoModificacion.RecibidaAduana)
        End If
        If DistribucionIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DistribucionIngreso.Err
            _ErrorStr = DistribucionIngreso.ErrorStr
        End If
        DistribucionIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Updates an existing received-detail row. The zero case sends the negated stored pallet
    ''' quantity as received and Cantidad (then 0) as customs.
    ''' </summary>
    Protected Sub _ModificaDetalleIngresoRecibido(ByVal DetalleIngresoRecibido As DetalleIngresoRecibido_Class, ByVal bAduanaCero As Boolean)
        If bAduanaCero = False Then
            DetalleIngresoRecibido.CantidadAduana = Cantidad
            DetalleIngresoRecibido.Modifica(DetalleIngresoRecibido_Class.TipoModificacion.Aduana)
        Else
            DetalleIngresoRecibido.CantidadRecibida = (-1) * _Conjunto.Cantidad
            DetalleIngresoRecibido.CantidadAduana = Cantidad
            DetalleIngresoRecibido.Modifica(DetalleIngresoRecibido_Class.TipoModificacion.RecibidaAduana)
        End If
        If DetalleIngresoRecibido.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If
        DetalleIngresoRecibido = Nothing
    End Sub
    ''' <summary>
    ''' Inserts a received-detail row with both received and customs quantity equal to the entered
    ''' Cantidad.
    ''' </summary>
    Protected Sub _AgregaDetalleIngresoRecibido(ByVal DetalleIngresoRecibido As DetalleIngresoRecibido_Class)
        DetalleIngresoRecibido.CantidadRecibida = Cantidad
        DetalleIngresoRecibido.CantidadAduana = Cantidad
        DetalleIngresoRecibido.Agrega()
        If DetalleIngresoRecibido.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Upsert of the received-detail row keyed by document, detail line, quality state and
    ''' warehouse. Verification passes the entered quality state, while the zero path passes the
    ''' pallet's stored one so that it finds the row the pallet was received under.
    ''' </summary>
    Protected Sub _DatosDetalleIngresoRecibido(ByVal sIDEstadoCalidad As String, ByVal bAduanaCero As Boolean)
        Dim DetalleIngresoRecibido As New DetalleIngresoRecibido_Class
        Dim dCuentaDetalleIngresoRecibido As Double
        DetalleIngresoRecibido.Comando = _Conjunto.Comando
        DetalleIngresoRecibido.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        DetalleIngresoRecibido.IDDetalleIngreso = _Conjunto.IDDetalleIngreso
        DetalleIngresoRecibido.IDEstadoCalidad = sIDEstadoCalidad
        DetalleIngresoRecibido.IDBodega = _Conjunto.IDBodega
        ' A count above zero loads and updates the row; zero inserts a new one. With bAduanaCero
        ' True and no row, the insert still uses Cantidad, which is zero in that path.
        dCuentaDetalleIngresoRecibido = DetalleIngresoRecibido.CuentaPorCondicion(DetalleIngresoRecibido_Class.OpcionCuenta.CuentaPorLlave)
        If DetalleIngresoRecibido.Err = False Then
            If dCuentaDetalleIngresoRecibido > 0 Then
                DetalleIngresoRecibido.SeleccionaProceso()
                If DetalleIngresoRecibido.Err = False Then
                    _ModificaDetalleIngresoRecibido(DetalleIngresoRecibido, bAduanaCero)
                Else
                    _Err = DetalleIngresoRecibido.Err
                    _ErrorStr = DetalleIngresoRecibido.ErrorStr
                End If
            Else
                _AgregaDetalleIngresoRecibido(DetalleIngresoRecibido)
            End If
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If
        DetalleIngresoRecibido = Nothing
    End Sub
    ''' <summary>
    ''' Loads the detail line, updates its quantities and then logs a TransDetalleIngreso. The load
    ''' must succeed first, because the log copies the line's data.
    ''' </summary>
    Protected Sub _ModificaDetalleIngreso(ByVal bAduanaCero As Boolean)
        Dim DetalleIngreso As New DetalleIngreso_Class
        DetalleIngreso.Comando = _Conjunto.Comando
        DetalleIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = _Conjunto.IDDetalleIngreso
        DetalleIngreso.SeleccionaProceso()
        If DetalleIngreso.Err = False Then
            If bAduanaCero = False Then
                DetalleIngreso.CantidadAduana = Cantidad
                DetalleIngreso.Modifica(DetalleIngreso_Class.TipoModificacion.Aduana)
            Else
                DetalleIngreso.CantidadRecibida = (-1) * _Conjunto.Cantidad
                DetalleIngreso.CantidadAduana = Cantidad
                DetalleIngreso.Modifica(DetalleIngreso_Class.TipoModificacion.RecibidaAduana)
            End If
            If DetalleIngreso.Err = False Then
                ' The log always records 0 received and Cantidad as customs, whichever
                ' modification type was used.
                _AgregaTransDetalleIngreso(DetalleIngreso, 0, Cantidad)
            Else
                _Err = DetalleIngreso.Err
                _ErrorStr = DetalleIngreso.ErrorStr
            End If
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If
        DetalleIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Logs a pallet transaction of the given type. It copies the pallet's current data, then sets
    ''' the user, role, quantity and timestamp, and blanks the exit and internal-move references.
    ''' </summary>
    Protected Sub _AgregaTransConjunto(ByVal iIDTipoTransaccion As Integer)
        Dim TransConjunto As New TransConjunto_Class
        TransConjunto.Comando = _Conjunto.Comando
        TransConjunto.CopiaConjunto(_Conjunto)
        TransConjunto.FechaHora = Date.Now
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.IDTipoTransaccion = iIDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = 0
        TransConjunto.IDSubdetalleSalida = 0
        TransConjunto.IDRol = IDRol
        TransConjunto.IDEquipo = 0
        ' The logged quantity is the entered one, not _Conjunto.Cantidad, although
        ' _ModificaConjunto makes them equal before the verification path logs.
        TransConjunto.Cantidad = Cantidad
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
    ''' Saves the verified values on the pallet. The quantity is always written; other fields change
    ''' only when the configuration asks for them to be checked.
    ''' </summary>
    Protected Sub _ModificaConjunto()
        _Conjunto.Cantidad = Cantidad
        If _ConfiguracionIngreso.VerificaEstadoCalidad = "SI" Then _Conjunto.IDEstadoCalidad = IDEstadoCalidad
        ' Lot fields and expiry date are copied for both "SI" and "OB", while quality state only
        ' for "SI".
        If _ConfiguracionIngreso.VerificaLoteFabricante = "SI" Or _ConfiguracionIngreso.VerificaLoteFabricante = "OB" Then _Conjunto.LoteFabricante = LoteFabricante
        If _ConfiguracionIngreso.VerificaLoteProveedor = "SI" Or _ConfiguracionIngreso.VerificaLoteProveedor = "OB" Then _Conjunto.LoteProveedor = LoteProveedor
        If _ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Or _ConfiguracionIngreso.VerificaFechaCaducidad = "OB" Then _Conjunto.FechaCaducidad = FechaCaducidad
        ' Either armado mode copies both boxes per pallet and units per box together.
        If _ConfiguracionIngreso.VerificaArmado = "UNIDADXCAJA" Or _ConfiguracionIngreso.VerificaArmado = "CAJAXCONJUNTO" Then
            _Conjunto.UnidadXCaja = UnidadXCaja
            _Conjunto.CajaXConjunto = CajaXConjunto
        End If
        ' In "LPROV_LFAB" mode the internal lot is the supplier lot followed by the manufacturer
        ' lot, so "A1" and "B2" give "A1B2". A database null counts as "", and the values used are
        ' the ones just updated above.
        If _ConfiguracionIngreso.VerificaLoteInterno = "LPROV_LFAB" Then
            _Conjunto.LoteInterno = IIf(IsDBNull(_Conjunto.LoteProveedor), "", _Conjunto.LoteProveedor) & IIf(IsDBNull(_Conjunto.LoteFabricante), "", _Conjunto.LoteFabricante)
        End If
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
    ''' Positive-quantity verification. After the maximum check it updates, in order, the detail
    ''' line, the received detail, the receipt, the optional distribution, the document state, the
    ''' pallet, its log and task, the picking criteria and inventory, removes the customs record and
    ''' may queue put-away.
    ''' </summary>
    Protected Sub _VerificacionAjustaConjunto()
        Dim dCantidadMaxima As Double
        ' Same maximum rule as pre-verification: the stored armado product, or for weighed pallets
        ' the entered amount raised by PorcentajeReciboAdicional percent.
        If _ConfiguracionIngreso.PesarProducto = "NO" Then
            dCantidadMaxima = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
        Else
            If _Conjunto.Pesar = "NO" Then
                dCantidadMaxima = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
            Else
                dCantidadMaxima = Cantidad * (_ConfiguracionIngreso.PorcentajeReciboAdicional / 100 + 1)
            End If
        End If
        If Cantidad <= dCantidadMaxima Then
            ' False selects the Aduana modification type in every quantity update of this chain.
            _ModificaDetalleIngreso(False)
            If _Err = False Then
                _DatosDetalleIngresoRecibido(IDEstadoCalidad, False)
                If _Err = False Then
                    _ControlaRecepcion(False)
                    If Err = False Then
                        If _ConfiguracionIngreso.DistribucionIngreso = "SI" Then _ModificaDistribucionIngreso(False)
                        If _Err = False Then
                            ' The document state is recomputed after its detail line changes, so
                            ' the document reflects that line's new state.
                            _RevisaDetalleIngreso()
                            If _Err = False Then
                                _ModificaConjunto()
                                If _Err = False Then
                                    _AgregaTransConjunto(IDTipoTransaccion)
                                    If _Err = False Then
                                        ' The task moves to PorAsignarUbicacion waiting for a
                                        ' user, with its user cleared, so the pallet is no longer
                                        ' reserved by the verifier.
                                        _DatosConjuntoTarea(TipoTarea.PorAsignarUbicacion, EstadoTarea.PorEjecutarPorUsuario)
                                        If _Err = False Then
                                            _DatosCriterioSurtido()
                                            If _Err = False Then
                                                ' Inventory is updated only after _ModificaConjunto,
                                                ' because the key reads quality state, lot and
                                                ' armado from the updated pallet.
                                                _DatosInventarioBodega()
                                                If Err = False Then
                                                    _EliminaConjuntoAduana()
                                                    If _Err = False Then
                                                        ' Put-away queuing runs only when the caller set
                                                        ' FinTransaccion to "SI".
                                                        If FinTransaccion = "SI" Then
                                                            _ConfiguracionBodega()
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "La cantidad digitada es mayor que la del armado del conjunto"
        End If
    End Sub
    ''' <summary>
    ''' Sets only the state of the pallet's detail line, using the EstadoIngreso modification type.
    ''' </summary>
    Protected Sub _ModificaEstadoIngreso(ByVal _IDEstadoIngreso As Integer)
        Dim DetalleIngreso As New DetalleIngreso_Class
        DetalleIngreso.Comando = _Conjunto.Comando
        DetalleIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = _Conjunto.IDDetalleIngreso
        DetalleIngreso.IDEstadoIngreso = _IDEstadoIngreso
        DetalleIngreso.Modifica(DetalleIngreso_Class.TipoModificacion.EstadoIngreso)
        If DetalleIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If
        DetalleIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Recomputes the detail line state from how many pallets remain on it: none gives PorRecibir,
    ''' any gives RecibidoParcial.
    ''' </summary>
    Protected Sub _RevisaConjuntos()
        Dim dCuentaConjunto As Double
        Dim Conjunto As New Conjunto_Class
        Conjunto.Comando = _Conjunto.Comando
        Conjunto.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        Conjunto.IDDetalleIngreso = _Conjunto.IDDetalleIngreso
        dCuentaConjunto = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaDetalleIngreso, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Conjunto.Err = False Then
            ' This runs after _EliminaConjunto, so the count reflects the pallets that remain on
            ' the detail line.
            If dCuentaConjunto = 0 Then
                _ModificaEstadoIngreso(EstadoIngreso.PorRecibir)
            Else
                _ModificaEstadoIngreso(EstadoIngreso.RecibidoParcial)
            End If
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If
        Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Deletes the pallet row itself through _Conjunto's own command.
    ''' </summary>
    Protected Sub _EliminaConjunto()
        _Conjunto.Elimina()
        If _Conjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Deletes the pallet's task.
    ''' </summary>
    Protected Sub _EliminaConjuntoTarea()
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
    ''' Moves the pallet's transaction records to history: it copies them first and deletes them
    ''' only if the copy succeeded, so a failed copy never loses records.
    ''' </summary>
    Protected Sub _CopiaAHistTransaccion()
        Dim TransConjunto As New TransConjunto_Class
        TransConjunto.Comando = _Conjunto.Comando
        TransConjunto.IDConjunto = _Conjunto.IDConjunto
        TransConjunto.CopiaAHistorico()
        If TransConjunto.Err = False Then
            TransConjunto.EliminaXConjunto()
            If TransConjunto.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransConjunto.Err
                _ErrorStr = TransConjunto.ErrorStr
            End If
        Else
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If
        TransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Writes the receiving state of the whole document.
    ''' </summary>
    Protected Sub _ModificaEstadoDocumentoIngreso(ByVal iIDEstado As Integer)
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        DocumentoIngreso.Comando = _Conjunto.Comando
        DocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        DocumentoIngreso.IDEstadoIngreso = iIDEstado
        DocumentoIngreso.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)
        If DocumentoIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
        End If
        DocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Derives the document state from its detail lines. All lines Recibido gives Recibido, some
    ''' gives RecibidoParcial; with none Recibido, any RecibidoParcial line still gives
    ''' RecibidoParcial, otherwise PorRecibir. A document with no lines is an error.
    ''' </summary>
    Protected Sub _RevisaDetalleIngreso()
        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim iCuentaDetalleIngreso As Integer
        Dim iCuentaDetalleIngresoEstado As Integer
        DetalleIngreso.Comando = _Conjunto.Comando
        DetalleIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        iCuentaDetalleIngreso = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)
        If DetalleIngreso.Err = False Then
            If iCuentaDetalleIngreso > 0 Then
                DetalleIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
                ' The same DetalleIngreso object is reused for each count, and IDEstadoIngreso
                ' selects which state CuentaPorDocumentoEstado counts.
                iCuentaDetalleIngresoEstado = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumentoEstado)
                If DetalleIngreso.Err = False Then
                    If iCuentaDetalleIngresoEstado > 0 Then
                        ' For example, 4 lines with 4 Recibido gives Recibido, while 4 lines with
                        ' 1 Recibido gives RecibidoParcial.
                        If iCuentaDetalleIngreso = iCuentaDetalleIngresoEstado Then
                            _ModificaEstadoDocumentoIngreso(EstadoIngreso.Recibido)
                        Else
                            _ModificaEstadoDocumentoIngreso(EstadoIngreso.RecibidoParcial)
                        End If
                    Else
                        ' Reached only when no line is Recibido. For example, 3 lines with 0
                        ' Recibido and 0 RecibidoParcial gives PorRecibir.
                        DetalleIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
                        iCuentaDetalleIngresoEstado = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumentoEstado)
                        If DetalleIngreso.Err = False Then
                            If iCuentaDetalleIngresoEstado > 0 Then
                                _ModificaEstadoDocumentoIngreso(EstadoIngreso.RecibidoParcial)
                            Else
                                _ModificaEstadoDocumentoIngreso(EstadoIngreso.PorRecibir)
                            End If
                        Else
                            _Err = DetalleIngreso.Err
                            _ErrorStr = DetalleIngreso.ErrorStr
                        End If
                    End If
                Else
                    _Err = DetalleIngreso.Err
                    _ErrorStr = DetalleIngreso.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & _Conjunto.IDDocumentoIngreso
            End If
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If
        DetalleIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Zero-quantity verification, which removes the pallet from receipt. It reverses its
    ''' quantities on the detail line, received detail, receipt and optional distribution, logs two
    ''' transactions, archives them, deletes task, customs record and pallet, then recomputes line
    ''' and document states.
    ''' </summary>
    Protected Sub _VerificacionEliminaConjunto()
        _ModificaDetalleIngreso(True)
        If _Err = False Then
            ' The pallet's stored quality state is used here, since the row to reverse is the one
            ' the pallet was originally received under.
            _DatosDetalleIngresoRecibido(_Conjunto.IDEstadoCalidad, True)
            If _Err = False Then
                _ControlaRecepcion(True)
                If _Err = False Then
                    If _ConfiguracionIngreso.DistribucionIngreso = "SI" Then _ModificaDistribucionIngreso(True)
                    If _Err = False Then
                        ' Both records are added before _CopiaAHistTransaccion, so they are
                        ' included in the history copy.
                        _AgregaTransConjunto(TipoTransaccion.VerificaConjunto)
                        If _Err = False Then
                            _AgregaTransConjunto(TipoTransaccion.VerificaConjuntoACero)
                            If _Err = False Then
                                _CopiaAHistTransaccion()
                                If _Err = False Then
                                    ' The task and customs record are deleted before the pallet
                                    ' row itself.
                                    _EliminaConjuntoTarea()
                                    If _Err = False Then
                                        _EliminaConjuntoAduana()
                                        If _Err = False Then
                                            _EliminaConjunto()
                                            If _Err = False Then
                                                ' Line and document states are recomputed last, once
                                                ' the pallet is gone.
                                                _RevisaConjuntos()
                                                If _Err = False Then
                                                    _RevisaDetalleIngreso()
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reserves the pallet's task for IDUsuario. A task waiting for a user is set in process with
    ''' this user, and the type follows AplicaPreVerificacion. Reserving again by the same user
    ''' succeeds without changes; another holder or any other state is an error.
    ''' </summary>
    Protected Sub _ApartaDatosConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then
            If ConjuntoTarea.IDEstadoTarea = EstadoTarea.PorEjecutarPorUsuario Then
                Dim iTipoTarea As Integer
                If _ConfiguracionIngreso.AplicaPreVerificacion = "NO" Then
                    iTipoTarea = TipoTarea.PorVerificarConjunto
                Else
                    iTipoTarea = TipoTarea.PorPreverificarConjunto
                End If
                _ModificaConjuntoTarea(ConjuntoTarea, iTipoTarea, EstadoTarea.EnProcesoUsuario, IDUsuario)
            ElseIf ConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                ' A repeated reservation by the same user succeeds without writing anything.
                If ConjuntoTarea.IDUsuario = IDUsuario Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                End If
            Else
                ' Enum ToString gives the member name, so the message ends with
                ' "PorEjecutarPorUsuario".
                _Err = True
                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.PorEjecutarPorUsuario.ToString()
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Entry point for reserving a pallet. It loads and validates the pallet, then marks its task
    ''' in process for IDUsuario, and commits or rolls back through _Procesa. Unlike the other two
    ''' entry points, it keeps _Conjunto afterwards.
    ''' </summary>
    Protected Sub _ApartaConjunto()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        ' Every helper copies _Conjunto.Comando, so this assignment must precede all of them for
        ' their work to share one transaction.
        _Conjunto.Comando = TransaccionDB.cmd
        _DatosConjunto()
        If _Err = False Then
            _ApartaDatosConjuntoTarea()
        End If
        _Procesa()
    End Sub
    ''' <summary>
    ''' Pre-verification entry after loading. Negative quantity is an error and zero goes straight
    ''' to the zero path without field checks. A positive quantity runs every required-field check
    ''' and adjusts only if none failed.
    ''' </summary>
    Protected Sub _Preverificacion()
        If Cantidad >= 0 Then
            If Cantidad = 0 Then
                _PreverificacionEliminaConjunto()
            ElseIf Cantidad > 0 Then
                ' All checks run, each overwriting _ErrorStr, so only the last failing one is
                ' reported. Missing both manufacturer lot and product reports "Falta el producto".
                If _ConfiguracionIngreso.VerificaEstadoCalidad = "SI" Then
                    If IDEstadoCalidad = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el estado de calidad"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaLoteFabricante = "OB" Then
                    If LoteFabricante = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el lote fabricante"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaLoteProveedor = "OB" Then
                    If LoteProveedor = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el lote proveedor"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaLoteInterno = "SI" Then
                    If LoteInterno = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el lote interno"
                    End If
                End If
                ' Armado fails when either factor is zero, for example 5 boxes with 0 units per
                ' box.
                If _ConfiguracionIngreso.VerificaArmado = "SI" Then
                    If CajaXConjunto = 0 Or UnidadXCaja = 0 Then
                        _Err = True
                        _ErrorStr = "Falta el armado"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaProducto = "SI" Then
                    If IDProducto = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el producto"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaFechaCaducidad = "OB" Then
                    If FechaCaducidad = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta la fecha caducidad"
                    End If
                End If
                ' Reached only when no check failed, and _Err must also have been False on entry,
                ' since the checks only ever set it to True.
                If _Err = False Then _PreverificacionAjustaConjunto()
            End If
        Else
            _Err = True
            _ErrorStr = "Falta la cantidad"
        End If
    End Sub
    ''' <summary>
    ''' Verification entry with the same checks as _Preverificacion. Zero removes the pallet through
    ''' _VerificacionEliminaConjunto; a positive quantity that passes every check updates it through
    ''' _VerificacionAjustaConjunto.
    ''' </summary>
    Protected Sub _Verificacion()
        If Cantidad >= 0 Then
            If Cantidad = 0 Then
                _VerificacionEliminaConjunto()
            ElseIf Cantidad > 0 Then
                If _ConfiguracionIngreso.VerificaEstadoCalidad = "SI" Then
                    If IDEstadoCalidad = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el estado de calidad"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaLoteFabricante = "OB" Then
                    If LoteFabricante = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el lote fabricante"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaLoteProveedor = "OB" Then
                    If LoteProveedor = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el lote proveedor"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaLoteInterno = "SI" Then
                    If LoteInterno = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el lote interno"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaArmado = "SI" Then
                    If CajaXConjunto = 0 Or UnidadXCaja = 0 Then
                        _Err = True
                        _ErrorStr = "Falta el armado"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaProducto = "SI" Then
                    If IDProducto = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta el producto"
                    End If
                End If
                If _ConfiguracionIngreso.VerificaFechaCaducidad = "OB" Then
                    If FechaCaducidad = Nothing Then
                        _Err = True
                        _ErrorStr = "Falta la fecha caducidad"
                    End If
                End If
                ' IDEstadoCalidad and FechaCaducidad may already have been filled from the pallet
                ' by _ValidaConjunto, so those checks fail only when the pallet lacks them too.
                If _Err = False Then _VerificacionAjustaConjunto()
            End If
        Else
            _Err = True
            _ErrorStr = "Falta la cantidad"
        End If
    End Sub
    ''' <summary>
    ''' Entry point for entering a count. It tags transactions as VerificaConjunto, loads the pallet
    ''' and routes it to verification or pre-verification with the same rule _DatosConjunto used to
    ''' choose the expected task type.
    ''' </summary>
    Protected Sub _VerificaIngreso()
        IDTipoTransaccion = TipoTransaccion.VerificaConjunto
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        _DatosConjunto()
        If _Err = False Then
            ' Verification is chosen when pre-verification is disabled or when
            ' PreverificacionConjunto is "NO"; only otherwise does pre-verification run.
            If _ConfiguracionIngreso.AplicaPreVerificacion = "NO" Then
                _Verificacion()
            ElseIf PreverificacionConjunto = "NO" Then
                _Verificacion()
            Else
                _Preverificacion()
            End If
        End If
        _Procesa()
        ' The pallet reference is dropped after commit or rollback, so _Conjunto must be assigned
        ' again before this object runs another routine.
        _Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Releases a reservation. Only a task in EnProcesoUsuario held by IDUsuario is returned to
    ''' PorEjecutarPorUsuario with its user cleared, and its type follows AplicaPreVerificacion.
    ''' </summary>
    Protected Sub _RechazaDatosConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim sIDUsuario As String = Nothing
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then
            If ConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                If ConjuntoTarea.IDUsuario = IDUsuario Then
                    Dim iTipoTarea As Integer
                    If _ConfiguracionIngreso.AplicaPreVerificacion = "NO" Then
                        iTipoTarea = TipoTarea.PorVerificarConjunto
                    Else
                        iTipoTarea = TipoTarea.PorPreverificarConjunto
                    End If
                    ' sIDUsuario is still Nothing here, which clears the task's user.
                    _ModificaConjuntoTarea(ConjuntoTarea, iTipoTarea, EstadoTarea.PorEjecutarPorUsuario, sIDUsuario)
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                End If
            Else
                _Err = True
                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.EnProcesoUsuario.ToString
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Entry point for releasing a pallet: it loads and validates it, returns its task to waiting
    ''' for a user, then commits or rolls back and drops _Conjunto.
    ''' </summary>
    Protected Sub _RechazaConjunto()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        _DatosConjunto()
        If _Err = False Then
            _RechazaDatosConjuntoTarea()
        End If
        _Procesa()
        _Conjunto = Nothing
    End Sub
#End Region
End Class
