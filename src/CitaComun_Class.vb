''' <summary>
''' Runs the full lifecycle of a transport appointment: creating it, modifying it, deleting it,
''' periodically reviewing whether it is overdue, recording its fulfilment and archiving it. All
''' public properties forward to one shared CitaTransporte_Class record. Each top-level operation
''' binds that record's Comando to TransaccionDB and loads the configuration it needs. It then runs
''' a chain of helpers, each of which sets _Err and _ErrorStr and stops the chain at the first
''' failure. Most steps append a TransCitaTransporte history row stamped with IDTipoTransaccion, and
''' the operation ends in _Procesa or _Rollback according to InicioTransaccion and FinTransaccion.
''' Callers must set IDUsuario, these two flags and, when not opening a transaction, TransaccionDB
''' before calling.
''' </summary>
Public Class CitaComun_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' The single record every public property reads and writes. Each operation sets its Comando to
    ''' TransaccionDB.cmd. The helper objects for history, document links and sequences copy that
    ''' same Comando, so their writes join the one open transaction.
    ''' </summary>
    Protected _CitaTransporte As New CitaTransporte_Class

    Protected _IDUsuario As String
    ''' <summary>
    ''' _IDUnidadTiempo, _TiempoTolerancia, _TiempoCancelacion and the three permission flags are
    ''' filled only by _ConfiguracionCita. They keep stale values if that load fails or is skipped,
    ''' so the state checks and deadline math assume it ran for the current bodega, company and
    ''' reception type.
    ''' </summary>
    Protected _IDUnidadTiempo As Integer
    Protected _TiempoTolerancia As Integer
    Protected _TiempoCancelacion As Integer
    ''' <summary>
    ''' Flags are compared as exact strings. Only the literal "SI" enables anden assignment or
    ''' editing and deleting of Incumplida appointments. _AplicaModuloPatios is compared with "NO",
    ''' so Nothing or any other value takes the patios-module path.
    ''' </summary>
    Protected _AsignaAnden As String
    Protected _ModificaIncumplida As String
    Protected _EliminaIncumplida As String
    Protected _AplicaModuloPatios As String

    ''' <summary>
    ''' Transaction type stamped on the next history row. Every operation assigns it before the
    ''' helpers call _AgregaTransCitaTransporte, which copies it.
    ''' </summary>
    Protected _IDTipoTransaccion As Integer
    Protected _TipoDocumento As Integer
    ''' <summary>
    ''' Comma-separated document IDs consumed by _AgregaCitaDoctoIngreso.
    ''' </summary>
    Protected _ListaDocumentos As String
    ''' <summary>
    ''' With InicioTransaccion "SI" the operation opens its own transaction through
    ''' TipoTransaccionDB; otherwise the caller must already have assigned TransaccionDB. With
    ''' FinTransaccion "SI" the operation finishes the transaction itself through _Procesa.
    ''' </summary>
    Protected _InicioTransaccion As String
    Protected _FinTransaccion As String
    ''' <summary>
    ''' Late-bound. The code only calls cmd, commit, rollback, Err and ErrorStr on it, so a wrong
    ''' object fails only at run time.
    ''' </summary>
    Protected _TransaccionDB As Object

    ''' <summary>
    ''' This and the following public properties hold no state of their own: they read and write
    ''' _CitaTransporte directly. Reloading the record with SeleccionaProceso therefore replaces
    ''' whatever a caller assigned.
    ''' </summary>
    Public Property IDCitaTransporte() As String
        Get
            Return _CitaTransporte.IDCitaTransporte
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.IDCitaTransporte = Value
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _CitaTransporte.IDBodega
        End Get
        Set(ByVal Value As Long)
            _CitaTransporte.IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Integer
        Get
            Return _CitaTransporte.IDCompania
        End Get
        Set(ByVal Value As Integer)
            _CitaTransporte.IDCompania = Value
        End Set
    End Property
    Public Property IDTipoRecepcion() As Integer
        Get
            Return _CitaTransporte.IDTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _CitaTransporte.IDTipoRecepcion = Value
        End Set
    End Property
    Public Property IDEstadoCita() As Integer
        Get
            Return _CitaTransporte.IDEstadoCita
        End Get
        Set(ByVal Value As Integer)
            _CitaTransporte.IDEstadoCita = Value
        End Set
    End Property
    Public Property IDTipoTransporte() As Integer
        Get
            Return _CitaTransporte.IDTipoTransporte
        End Get
        Set(ByVal Value As Integer)
            _CitaTransporte.IDTipoTransporte = Value
        End Set
    End Property
    Public Property IDUnidadTransporte() As Integer
        Get
            Return _CitaTransporte.IDUnidadTransporte
        End Get
        Set(ByVal Value As Integer)
            _CitaTransporte.IDUnidadTransporte = Value
        End Set
    End Property
    Public Property IDAnden() As Integer
        Get
            Return _CitaTransporte.IDAnden
        End Get
        Set(ByVal Value As Integer)
            _CitaTransporte.IDAnden = Value
        End Set
    End Property
    Public Property IDOrigen() As String
        Get
            Return _CitaTransporte.IDOrigen
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.IDOrigen = Value
        End Set
    End Property
    Public Property IDDestino() As String
        Get
            Return _CitaTransporte.IDDestino
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.IDDestino = Value
        End Set
    End Property
    Public Property IDPeriodoCita() As Integer
        Get
            Return _CitaTransporte.IDPeriodoCita
        End Get
        Set(ByVal Value As Integer)
            _CitaTransporte.IDPeriodoCita = Value
        End Set
    End Property
    Public Property FechaHoraInicio() As Date
        Get
            Return _CitaTransporte.FechaHoraInicio
        End Get
        Set(ByVal Value As Date)
            _CitaTransporte.FechaHoraInicio = Value
        End Set
    End Property
    Public Property FechaHoraFin() As Date
        Get
            Return _CitaTransporte.FechaHoraFin
        End Get
        Set(ByVal Value As Date)
            _CitaTransporte.FechaHoraFin = Value
        End Set
    End Property
    Public Property FechaHoraEntrada() As Date
        Get
            Return _CitaTransporte.FechaHoraEntrada
        End Get
        Set(ByVal Value As Date)
            _CitaTransporte.FechaHoraEntrada = Value
        End Set
    End Property
    Public Property NombreOperador() As String
        Get
            Return _CitaTransporte.NombreOperador
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.NombreOperador = Value
        End Set
    End Property
    Public Property PlacaTractor() As String
        Get
            Return _CitaTransporte.PlacaTractor
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.PlacaTractor = Value
        End Set
    End Property
    Public Property PlacaRemolque1() As String
        Get
            Return _CitaTransporte.PlacaRemolque1
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.PlacaRemolque1 = Value
        End Set
    End Property
    Public Property PlacaRemolque2() As String
        Get
            Return _CitaTransporte.PlacaRemolque2
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.PlacaRemolque2 = Value
        End Set
    End Property
    Public Property NoEcoTractor() As String
        Get
            Return _CitaTransporte.NoEcoTractor
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.NoEcoTractor = Value
        End Set
    End Property
    Public Property NoEcoRemolque1() As String
        Get
            Return _CitaTransporte.NoEcoRemolque1
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.NoEcoRemolque1 = Value
        End Set
    End Property
    Public Property NoEcoRemolque2() As String
        Get
            Return _CitaTransporte.NoEcoRemolque2
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.NoEcoRemolque2 = Value
        End Set
    End Property
    Public Property Observacion() As String
        Get
            Return _CitaTransporte.Observacion
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.Observacion = Value
        End Set
    End Property
    Public Property Nota1() As String
        Get
            Return _CitaTransporte.Nota1
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.Nota1 = Value
        End Set
    End Property
    Public Property Nota2() As String
        Get
            Return _CitaTransporte.Nota2
        End Get
        Set(ByVal Value As String)
            _CitaTransporte.Nota2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Decides what happens with ListaDocumentos. Only DocumentoEntrada triggers an insert; the
    ''' other two cases match and do nothing.
    ''' </summary>
    Protected Enum TpoDocumento
        DocumentoEntrada = 1
        DocumentoSalida = 2
        Embarque = 3
    End Enum

    ''' <summary>
    ''' Action passed to _VerificaEstadoCita to pick which current states permit it.
    ''' </summary>
    Protected Enum TipoAccion
        Elimina = 1
        Modifica = 2
        Verifica = 3
        Cumple = 4
        Cumplida = 5
    End Enum

    ''' <summary>
    ''' Written as IDTipoTransaccion on history rows. These numbers differ from EstadoCita, so one
    ''' enum cannot be cast into the other; Incumplida is 47 here but 4 there.
    ''' </summary>
    Protected Enum TipoTransaccion
        Programada = 44
        CumplidaATiempo = 45
        CumplidaTarde = 46
        Incumplida = 47
        Modificada = 48
        Cancelada = 49
        Eliminada = 50
    End Enum

    ''' <summary>
    ''' Compared with _CitaTransporte.IDEstadoCita and passed to _ModificaEstadoCita as the value to
    ''' store.
    ''' </summary>
    Protected Enum EstadoCita
        Programada = 1
        CumplidaATiempo = 2
        CumplidaTarde = 3
        Incumplida = 4
        Cancelada = 5
    End Enum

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
    Protected Property TipoDocumento() As Integer
        Get
            Return _TipoDocumento
        End Get
        Set(ByVal Value As Integer)
            _TipoDocumento = Value
        End Set
    End Property
    Protected Property ListaDocumentos() As String
        Get
            Return _ListaDocumentos
        End Get
        Set(ByVal Value As String)
            _ListaDocumentos = Value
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

    Protected Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the error only when the rollback itself reports one. The error that caused the
    ''' rollback therefore survives a successful rollback and reaches the caller.
    ''' </summary>
    Protected Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Commits when no step flagged _Err, and clears the error on success. A failed commit records
    ''' its message, then tries a rollback whose own failure overwrites that message. When _Err is
    ''' already set, it only rolls back and keeps the first failing step's message unless the
    ''' rollback also fails.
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
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub

    Private Sub _EliminaCitaTransporte()
        _CitaTransporte.Elimina()
        If Not _CitaTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CitaTransporte.Err
            _ErrorStr = _CitaTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Moves this appointment's history rows: CopiaAHistorico copies them, and only if that worked
    ''' are they deleted from the live table by appointment. A failed copy therefore never loses
    ''' rows, and both steps run on the shared Comando.
    ''' </summary>
    Protected Sub _CopiaHistTransaccion()
        Dim oTransCitaTransporte As New TransCitaTransporte_Class

        oTransCitaTransporte.Comando = _CitaTransporte.Comando
        oTransCitaTransporte.IDCitaTransporte = _CitaTransporte.IDCitaTransporte
        oTransCitaTransporte.CopiaAHistorico()
        If Not oTransCitaTransporte.Err Then
            oTransCitaTransporte.Elimina(TransCitaTransporte_Class.TipoElimina.PorCita)
            If Not oTransCitaTransporte.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oTransCitaTransporte.Err
                _ErrorStr = oTransCitaTransporte.ErrorStr
            End If
        Else
            _Err = oTransCitaTransporte.Err
            _ErrorStr = oTransCitaTransporte.ErrorStr
        End If
        oTransCitaTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Removes every document link for the appointment. _ModificaCita calls this before re-adding
    ''' links from ListaDocumentos, so a modification replaces the whole set rather than merging it.
    ''' </summary>
    Protected Sub _EliminaCitaDoctoIngresoXCita()
        Dim oCitaDoctoIngreso As New CitaDoctoIngreso_Class

        oCitaDoctoIngreso.Comando = _CitaTransporte.Comando
        oCitaDoctoIngreso.IDCitaTransporte = _CitaTransporte.IDCitaTransporte
        oCitaDoctoIngreso.Elimina(CitaDoctoIngreso_Class.TipoElimina.PorCita)
        If Not oCitaDoctoIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oCitaDoctoIngreso.Err
            _ErrorStr = oCitaDoctoIngreso.ErrorStr
        End If
        oCitaDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Sets _Err when the current state forbids the action. Elimina and Modifica pass Programada,
    ''' and pass Incumplida only when the matching flag is exactly "SI". Verifica passes Programada
    ''' or Incumplida, and Cumple passes states 1 to 4. Cumplida passes CumplidaATiempo,
    ''' CumplidaTarde or Incumplida. Example: state 4 with _EliminaIncumplida "NO" fails Elimina
    ''' with the configuration message. A TipoAccion outside the enum matches no case and leaves
    ''' _Err untouched.
    ''' </summary>
    Protected Sub _VerificaEstadoCita(ByVal iTipo As TipoAccion)
        Select Case iTipo
            Case TipoAccion.Elimina
                If _CitaTransporte.IDEstadoCita = EstadoCita.Programada Then
                    _Err = False
                    _ErrorStr = Nothing
                ElseIf _CitaTransporte.IDEstadoCita = EstadoCita.Incumplida Then
                    If _EliminaIncumplida = "SI" Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "Solo se puede eliminar una cita en estado programada o incumplida si se puede eliminar en configuracion cita"
                    End If
                Else
                    _Err = True
                    _ErrorStr = "Solo se puede eliminar una cita en estado programada o incumplida"
                End If
            Case TipoAccion.Modifica
                If _CitaTransporte.IDEstadoCita = EstadoCita.Programada Then
                    _Err = False
                    _ErrorStr = Nothing
                ElseIf _CitaTransporte.IDEstadoCita = EstadoCita.Incumplida Then
                    If _ModificaIncumplida = "SI" Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "Solo se puede modificar una cita en estado programada o incumplida si se puede modificar en configuracion cita"
                    End If
                Else
                    _Err = True
                    _ErrorStr = "Solo se puede modificar una cita en estado programada o incumplida"
                End If
            Case TipoAccion.Verifica
                If _CitaTransporte.IDEstadoCita = EstadoCita.Programada Or _
                    _CitaTransporte.IDEstadoCita = EstadoCita.Incumplida Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "Solo se puede verificar el cumplimiento de una cita en estado programada o incumplida"
                End If
            Case TipoAccion.Cumple
                If _CitaTransporte.IDEstadoCita = EstadoCita.Programada Or _
                    _CitaTransporte.IDEstadoCita = EstadoCita.CumplidaATiempo Or _
                    _CitaTransporte.IDEstadoCita = EstadoCita.CumplidaTarde Or _
                    _CitaTransporte.IDEstadoCita = EstadoCita.Incumplida Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "Solo se puede cumplir una cita en estado programada, cumplida a tiempo, cumplida tarde o incumplida"
                End If
            Case TipoAccion.Cumplida
                If _CitaTransporte.IDEstadoCita = EstadoCita.CumplidaATiempo Or _
                    _CitaTransporte.IDEstadoCita = EstadoCita.CumplidaTarde Or _
                    _CitaTransporte.IDEstadoCita = EstadoCita.Incumplida Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "Solo se puede mandar al historico una cita en estado cumplida a tiempo o cumplida tarde"
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Reloads the record by its key through the shared Comando. The checks that follow then see
    ''' stored values, not the ones a caller assigned to the forwarding properties.
    ''' </summary>
    Protected Sub _DatosCitaTransporte()
        _CitaTransporte.IDCitaTransporte = IDCitaTransporte
        _CitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If Not _CitaTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CitaTransporte.Err
            _ErrorStr = _CitaTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Appends a history row. CopiaCita copies the record as it is in memory, then the current
    ''' time, IDUsuario and IDTipoTransaccion are stamped. IDTipoTransaccion must be set first. The
    ''' row captures in-memory values at call time, so during a modification it holds the new
    ''' values, and before a state change it holds the old state.
    ''' </summary>
    Protected Sub _AgregaTransCitaTransporte()
        Dim oTransCitaTransporte As New TransCitaTransporte_Class

        oTransCitaTransporte.Comando = _CitaTransporte.Comando
        oTransCitaTransporte.CopiaCita(_CitaTransporte)
        oTransCitaTransporte.FechaHora = Date.Now
        oTransCitaTransporte.IDUsuario = IDUsuario
        oTransCitaTransporte.IDTipoTransaccion = IDTipoTransaccion
        oTransCitaTransporte.Agrega()
        If Not oTransCitaTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oTransCitaTransporte.Err
            _ErrorStr = oTransCitaTransporte.ErrorStr
        End If
        oTransCitaTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Loads timing and permission settings keyed on bodega, company and reception type. Unlike
    ''' most helpers it never clears _Err on success, so an error already set stays set.
    ''' </summary>
    Protected Sub _ConfiguracionCita()
        Dim oConfiguracionCita As New ConfiguracionCita_Class

        oConfiguracionCita.IDBodega = IDBodega
        oConfiguracionCita.IDCompania = IDCompania
        oConfiguracionCita.IDTipoRecepcion = IDTipoRecepcion
        oConfiguracionCita.SeleccionaProceso()
        If Not oConfiguracionCita.Err Then
            _IDUnidadTiempo = oConfiguracionCita.IDUnidadTiempo
            _TiempoTolerancia = oConfiguracionCita.TiempoTolerancia
            _TiempoCancelacion = oConfiguracionCita.TiempoCancelacion
            _AsignaAnden = oConfiguracionCita.AsignaAnden
            _ModificaIncumplida = oConfiguracionCita.ModificaIncumplida
            _EliminaIncumplida = oConfiguracionCita.EliminaIncumplida
        Else
            _Err = oConfiguracionCita.Err
            _ErrorStr = oConfiguracionCita.ErrorStr
        End If
        oConfiguracionCita = Nothing
    End Sub

    ''' <summary>
    ''' Loads the patios-module flag for the bodega and company, on which
    ''' _ControlaRevisionCitaIncumplida branches. Like _ConfiguracionCita, it does not clear _Err on
    ''' success.
    ''' </summary>
    Protected Sub _ConfiguracionBodegaCompania()
        Dim oConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        oConfiguracionBodegaCompania.IDBodega = IDBodega
        oConfiguracionBodegaCompania.IDCompania = IDCompania
        oConfiguracionBodegaCompania.SeleccionaProceso()
        If Not oConfiguracionBodegaCompania.Err Then
            _AplicaModuloPatios = oConfiguracionBodegaCompania.AplicaModuloPatios
        Else
            _Err = oConfiguracionBodegaCompania.Err
            _ErrorStr = oConfiguracionBodegaCompania.ErrorStr
        End If
        oConfiguracionBodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' Inserts one link per document ID, each pass taking the next comma-separated piece through
    ''' ObtieneSubCadena. Nothing else in the loop changes ListaDocumentos, so the loop ends only
    ''' when that call leaves it Nothing or empty, or when an insert fails. VB treats a Nothing
    ''' String as equal to "", so either ends it. One object is reused for every insert, so its Err
    ''' after the loop is that of the last insert.
    ''' </summary>
    Protected Sub _AgregaCitaDoctoIngreso()
        Dim oCitaDoctoIngreso As New CitaDoctoIngreso_Class
        Dim sDocumento As String

        oCitaDoctoIngreso.Comando = _CitaTransporte.Comando
        While ListaDocumentos <> Nothing And Not oCitaDoctoIngreso.Err
            sDocumento = ObtieneSubCadena(ListaDocumentos, ",")
            oCitaDoctoIngreso.IDCitaTransporte = IDCitaTransporte
            oCitaDoctoIngreso.IDDocumentoIngreso = sDocumento
            oCitaDoctoIngreso.Agrega()
        End While
        If Not oCitaDoctoIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oCitaDoctoIngreso.Err
            _ErrorStr = oCitaDoctoIngreso.ErrorStr
        End If
        oCitaDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' The public properties forward to _CitaTransporte, so these copies leave every value as it is
    ''' except FechaHoraEntrada. That field is reset to the default Date (year 1, midnight), so a
    ''' newly inserted appointment starts with no entry time.
    ''' </summary>
    Protected Sub _AsignaPropiedades()

        _CitaTransporte.IDCitaTransporte = IDCitaTransporte
        _CitaTransporte.IDBodega = IDBodega
        _CitaTransporte.IDCompania = IDCompania
        _CitaTransporte.IDTipoRecepcion = IDTipoRecepcion
        _CitaTransporte.IDEstadoCita = IDEstadoCita
        _CitaTransporte.IDTipoTransporte = IDTipoTransporte
        _CitaTransporte.IDUnidadTransporte = IDUnidadTransporte
        _CitaTransporte.IDAnden = IDAnden
        _CitaTransporte.IDOrigen = IDOrigen
        _CitaTransporte.IDDestino = IDDestino
        _CitaTransporte.IDPeriodoCita = IDPeriodoCita
        _CitaTransporte.FechaHoraInicio = FechaHoraInicio
        _CitaTransporte.FechaHoraFin = FechaHoraFin
        _CitaTransporte.FechaHoraEntrada = CDate(Nothing)
        _CitaTransporte.NombreOperador = NombreOperador
        _CitaTransporte.PlacaTractor = PlacaTractor
        _CitaTransporte.PlacaRemolque1 = PlacaRemolque1
        _CitaTransporte.PlacaRemolque2 = PlacaRemolque2
        _CitaTransporte.NoEcoTractor = NoEcoTractor
        _CitaTransporte.NoEcoRemolque1 = NoEcoRemolque1
        _CitaTransporte.NoEcoRemolque2 = NoEcoRemolque2
        _CitaTransporte.Observacion = Observacion
        _CitaTransporte.Nota1 = Nota1
        _CitaTransporte.Nota2 = Nota2
    End Sub

    ''' <summary>
    ''' Asks Secuencia_Class for the next appointment number, scoped by bodega and company. The
    ''' value is returned even when generation fails, so callers must test _Err before trusting it.
    ''' </summary>
    Protected Function _SecuenciaCita() As String
        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaCitaTransporte)

        oSecuencia.IDBodega = IDBodega
        oSecuencia.IDCompania = IDCompania
        _SecuenciaCita = oSecuencia.GeneraSecuencia()
        If Not oSecuencia.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If
        oSecuencia = Nothing

    End Function

    ''' <summary>
    ''' Insert chain: new key, record insert, history row, then document links. Each step runs only
    ''' if the previous one succeeded. Links are written only for DocumentoEntrada and only when
    ''' ListaDocumentos is not empty.
    ''' </summary>
    Protected Sub _ControlaRegistroCita()
        IDCitaTransporte = _SecuenciaCita()

        If Not _Err Then
            _AsignaPropiedades()
            _CitaTransporte.Agrega()
            If Not _CitaTransporte.Err Then
                _AgregaTransCitaTransporte()
                If Not Err Then
                    If ListaDocumentos <> Nothing Then
                        Select Case TipoDocumento
                            Case TpoDocumento.DocumentoEntrada
                                _AgregaCitaDoctoIngreso()
                            Case TpoDocumento.DocumentoSalida
                            Case TpoDocumento.Embarque
                        End Select
                    End If
                End If
            Else
                _Err = _CitaTransporte.Err
                _ErrorStr = _CitaTransporte.ErrorStr
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires a positive IDAnden only when the configuration says "SI"; with any other setting
    ''' _Err is left as it was. Depends on _ConfiguracionCita having loaded _AsignaAnden.
    ''' </summary>
    Protected Sub _VerificaAnden()
        If _AsignaAnden = "SI" Then
            If IDAnden > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "Falta el anden. La configuracion de la cita es para asignar un anden"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates an appointment and stamps its first history row as Programada. The stored
    ''' IDEstadoCita is whatever the caller assigned. On failure without FinTransaccion "SI", it
    ''' rolls back here; on success without it, the commit is left to the caller.
    ''' </summary>
    Protected Sub _AgregaCita()
        IDTipoTransaccion = TipoTransaccion.Programada

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        ' Binding must precede every helper call, since each helper copies _CitaTransporte.Comando
        ' into its own object.
        _CitaTransporte.Comando = TransaccionDB.cmd
        _ConfiguracionCita()
        If Not _Err Then
            If Not _Err Then
                _ControlaRegistroCita()
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        ElseIf _Err Then
            _Rollback()
        End If
    End Sub

    ''' <summary>
    ''' Full update of the record with whatever values are in memory, reported through _Err like the
    ''' other helpers.
    ''' </summary>
    Private Sub _ModificaCitaTransporte()
        _CitaTransporte.Modifica()
        If Not _CitaTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CitaTransporte.Err
            _ErrorStr = _CitaTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' The history row is written before the update. If the update fails, the rollback of the
    ''' shared transaction must also remove that row.
    ''' </summary>
    Protected Sub _ControlaModificaCita()
        _AgregaTransCitaTransporte()
        If Not _Err Then
            _ModificaCitaTransporte()
        End If
    End Sub

    ''' <summary>
    ''' Unlike _AsignaPropiedades, it leaves IDCitaTransporte and FechaHoraEntrada as the caller set
    ''' them, so a modification keeps the existing entry time.
    ''' </summary>
    Public Sub _AsignaDatosCitaTransporte()
        _CitaTransporte.IDBodega = IDBodega
        _CitaTransporte.IDCompania = IDCompania
        _CitaTransporte.IDTipoRecepcion = IDTipoRecepcion
        _CitaTransporte.IDEstadoCita = IDEstadoCita
        _CitaTransporte.IDTipoTransporte = IDTipoTransporte
        _CitaTransporte.IDUnidadTransporte = IDUnidadTransporte
        _CitaTransporte.IDAnden = IDAnden
        _CitaTransporte.IDOrigen = IDOrigen
        _CitaTransporte.IDDestino = IDDestino
        _CitaTransporte.IDPeriodoCita = IDPeriodoCita
        _CitaTransporte.FechaHoraInicio = FechaHoraInicio
        _CitaTransporte.FechaHoraFin = FechaHoraFin
        _CitaTransporte.FechaHoraEntrada = FechaHoraEntrada
        _CitaTransporte.NombreOperador = NombreOperador
        _CitaTransporte.PlacaTractor = PlacaTractor
        _CitaTransporte.PlacaRemolque1 = PlacaRemolque1
        _CitaTransporte.PlacaRemolque2 = PlacaRemolque2
        _CitaTransporte.NoEcoTractor = NoEcoTractor
        _CitaTransporte.NoEcoRemolque1 = NoEcoRemolque1
        _CitaTransporte.NoEcoRemolque2 = NoEcoRemolque2
        _CitaTransporte.Observacion = Observacion
        _CitaTransporte.Nota1 = Nota1
        _CitaTransporte.Nota2 = Nota2
    End Sub

    ''' <summary>
    ''' Nothing here reloads the record, so the state check reads the IDEstadoCita the caller
    ''' assigned. The order is: check state, drop all document links, write history and update, then
    ''' re-add links. Any failure stops the chain and ends in rollback, either below or inside
    ''' _Procesa.
    ''' </summary>
    Protected Sub _ModificaCita()
        IDTipoTransaccion = TipoTransaccion.Modificada
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _CitaTransporte.Comando = TransaccionDB.cmd
        _AsignaDatosCitaTransporte()
        If Not _Err Then
            _VerificaEstadoCita(TipoAccion.Modifica)
            If Not _Err Then
                _EliminaCitaDoctoIngresoXCita()
                If Not _Err Then
                    _ControlaModificaCita()
                    If Not Err Then
                        If ListaDocumentos <> Nothing Then
                            Select Case TipoDocumento
                                Case TpoDocumento.DocumentoEntrada
                                    _AgregaCitaDoctoIngreso()
                                Case TpoDocumento.DocumentoSalida
                                Case TpoDocumento.Embarque
                            End Select
                        End If
                    End If
                End If
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        ElseIf _Err Then
            _Rollback()
        End If
    End Sub

    ''' <summary>
    ''' Records an anden for an appointment at reception time and stamps the history row
    ''' CumplidaATiempo. The caller's anden, transport type and unit are saved first, because the
    ''' key reload can overwrite them through the forwarding properties. They are then put back
    ''' before AgregaAnden. After success the record is reloaded so the history row copies the
    ''' stored values.
    ''' </summary>
    Protected Sub _AgregaAndenACita(ByVal _IDRecepcionTransporte As String)
        IDTipoTransaccion = TipoTransaccion.CumplidaATiempo
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _CitaTransporte.Comando = TransaccionDB.cmd
        Dim iIDAnden As Integer = IDAnden
        Dim iIDTipoTransporte As Integer = IDTipoTransporte
        Dim iIDUnidadTransporte As Integer = IDUnidadTransporte
        _CitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
        _CitaTransporte.IDAnden = iIDAnden
        _CitaTransporte.IDCitaTransporte = IDCitaTransporte
        _CitaTransporte.IDTipoTransporte = iIDTipoTransporte
        _CitaTransporte.IDUnidadTransporte = iIDUnidadTransporte
        _CitaTransporte.AgregaAnden(_IDRecepcionTransporte)
        If _CitaTransporte.Err Then
            _Err = _CitaTransporte.Err
            _ErrorStr = _CitaTransporte.ErrorStr
        Else
            _CitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
            _AgregaTransCitaTransporte()
        End If

        ' This ending ignores FinTransaccion and always closes the transaction. Because _Procesa
        ' also checks _Err, a failed history insert still ends in rollback.
        If Not _CitaTransporte.Err Then
            _Procesa()
        Else
            _Rollback()
        End If
    End Sub

    Private Sub refreshCampos()
        Dim oCitaTransporte As New CitaTransporte_Class

        oCitaTransporte.IDCitaTransporte = IDCitaTransporte
        oCitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If Not oCitaTransporte.Err Then
        End If
        oCitaTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Archives the history rows after writing one last Eliminada row, so the archive holds the
    ''' deletion itself.
    ''' </summary>
    Protected Sub _ControlaEliminaCita()
        _AgregaTransCitaTransporte()
        If Not _Err Then
            _CopiaHistTransaccion()
            If Not _Err Then
                'No se elimina el estado de la cita en la misma transaccion porque
                'afecta los reportes de historicos
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes an appointment. It reloads the record so the state check sees the stored state,
    ''' verifies Elimina, drops the document links, then archives the history. No step after a
    ''' failure runs.
    ''' </summary>
    Protected Sub _EliminaCita()
        IDTipoTransaccion = TipoTransaccion.Eliminada

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _CitaTransporte.Comando = TransaccionDB.cmd
        _DatosCitaTransporte()
        If Not _Err Then
            _VerificaEstadoCita(TipoAccion.Elimina)
            If Not _Err Then
                _EliminaCitaDoctoIngresoXCita()
                If Not _Err Then
                    _ControlaEliminaCita()
                End If
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        ElseIf _Err Then
            _Rollback()
        End If
    End Sub

    ''' <summary>
    ''' Releases the anden held by the given reception through AndenPatio_Class. Passing the shared
    ''' TransaccionDB makes the release commit or roll back together with the cancellation.
    ''' </summary>
    Private Sub _ControlaRecepcionTransporte(ByVal sIDRecepcionTransporte As String)
        Dim oAnden As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)

        oAnden.LiberaAndenSP(sIDRecepcionTransporte, IDUsuario, "NO", "NO", TransaccionDB)
        If Not oAnden.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oAnden.Err
            _ErrorStr = oAnden.ErrorStr
        End If
        oAnden = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the count of receptions for the appointment is zero. A positive count
    ''' returns False, and so does a failed count, which is the only case that sets _Err.
    ''' </summary>
    Private Function _VerificaRecepcionCP() As Boolean
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        Dim lCuenta As Long
        Dim bExiste As Boolean

        bExiste = False
        oRecepcionTransporte.IDCitaTransporte = IDCitaTransporte
        lCuenta = oRecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorCita)
        If Not oRecepcionTransporte.Err Then
            If lCuenta > 0 Then
                bExiste = False
            Else
                bExiste = True
            End If
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If
        Return bExiste
    End Function

    ''' <summary>
    ''' When the appointment has at least one reception, loads it by appointment and frees its
    ''' anden. With none it does nothing and leaves _Err unchanged.
    ''' </summary>
    Private Sub _VerificaRecepcionSP()
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        Dim lCuenta As Long

        oRecepcionTransporte.IDCitaTransporte = IDCitaTransporte
        lCuenta = oRecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorCita)
        If Not oRecepcionTransporte.Err Then
            If lCuenta > 0 Then
                oRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCita)
                If Not oRecepcionTransporte.Err Then
                    _ControlaRecepcionTransporte(oRecepcionTransporte.IDRecepcionTransporte)
                Else
                    _Err = oRecepcionTransporte.Err
                    _ErrorStr = oRecepcionTransporte.ErrorStr
                End If
            End If
        Else
            _Err = oRecepcionTransporte.Err
            _ErrorStr = oRecepcionTransporte.ErrorStr
        End If
        oRecepcionTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Sets the new state in memory, then asks Modifica for its state-only variant rather than a
    ''' full update.
    ''' </summary>
    Private Sub _ModificaEstadoCita(ByVal iIDEstadoCita As Integer)
        _CitaTransporte.IDEstadoCita = iIDEstadoCita
        _CitaTransporte.Modifica(CitaTransporte_Class.TipoModificacion.EstadoCita)
        If Not _CitaTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CitaTransporte.Err
            _ErrorStr = _CitaTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Cancels in three steps: a history row (the caller has set the Cancelada type), the state
    ''' moved to Cancelada, then history rows moved to the historic table. Each step runs only if
    ''' the previous one left _Err false.
    ''' </summary>
    Protected Sub _CitaIncumplidaParaCancelar()
        _AgregaTransCitaTransporte()
        If Not _Err Then
            _ModificaEstadoCita(EstadoCita.Cancelada)
            If Not _Err Then
                _CopiaHistTransaccion()
                If Not _Err Then
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Without the patios module, any reception's anden is freed before cancelling. With it, the
    ''' appointment is cancelled only when no reception exists. Example: patios on and one reception
    ''' found leaves the appointment untouched.
    ''' </summary>
    Protected Sub _ControlaRevisionCitaIncumplida()
        If _AplicaModuloPatios = "NO" Then
            _VerificaRecepcionSP()
            If Not _Err Then
                _CitaIncumplidaParaCancelar()
            End If
        Else
            If _VerificaRecepcionCP() Then
                If Not _Err Then
                    _CitaIncumplidaParaCancelar()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves an overdue Programada appointment to Incumplida after writing its history row; the
    ''' caller has already set the Incumplida transaction type.
    ''' </summary>
    Protected Sub _ControlaRevisionCitaProgramada()
        _AgregaTransCitaTransporte()
        If Not _Err Then
            _ModificaEstadoCita(EstadoCita.Incumplida)
        End If
    End Sub

    ''' <summary>
    ''' Extends FechaHoraFin, not FechaHoraInicio, by iTiempo in the unit named by _IDUnidadTiempo.
    ''' Only the first positive of months, hours or days is applied, in that order. If all are zero,
    ''' or an exception is caught, the result is the default Date (year 1), which is earlier than
    ''' any real time. Callers comparing it with now then treat the limit as passed; with an
    ''' exception, _Err is also set.
    ''' </summary>
    Private Function CalculaFechaHoraFin(ByVal iTiempo As Integer) As DateTime
        Dim iMeses As Integer
        Dim iDias As Integer
        Dim iHoras As Integer
        'VERIFICA EL TIPO DE UNIDAD DE TIEMPO
        'TEST1: CALCULA LA FECHAHORA FIN.
        AgregaUnidadTiempo(_IDUnidadTiempo, iTiempo, iMeses, iHoras, iDias)
        If iMeses > 0 Then
            Try
                CalculaFechaHoraFin = AgregaHoraAFecha(_CitaTransporte.FechaHoraFin, 0, iMeses, 0)
            Catch ex As Exception
                _Err = True
                _ErrorStr = ex.Message
            End Try
        ElseIf iHoras > 0 Then
            Try
                CalculaFechaHoraFin = AgregaHoraAFecha(_CitaTransporte.FechaHoraFin, iHoras, 0, 0)
            Catch ex As Exception
                _Err = True
                _ErrorStr = ex.Message
            End Try
        ElseIf iDias > 0 Then
            Try
                CalculaFechaHoraFin = AgregaDiaAFecha(_CitaTransporte.FechaHoraFin, iDias)
            Catch ex As Exception
                _Err = True
                _ErrorStr = ex.Message
            End Try
        End If
    End Function

    ''' <summary>
    ''' True when now is past the start, the end and the end extended by the cancellation time. It
    ''' is declared without a type, so it returns Object. After a calculation error it returns
    ''' Nothing, which the caller's ElseIf converts to False.
    ''' </summary>
    Protected Function _RevisaEstadoIncumplida()
        Dim dFechaHora As DateTime

        dFechaHora = Date.Now
        'TEST1: VERIFICA SI TIENE EL ESTADO DE CITA INCUMPLIDA.
        If _CitaTransporte.FechaHoraInicio < dFechaHora Then
            'TEST2: VERIFICA SI LA FECHAHORA FIN TIENE ACTIVIDAD, PARA VER SI PASO EL RANGO
            If _CitaTransporte.FechaHoraFin < dFechaHora Then
                'TEST3: CALCULA FECHAHORA FIN CON TIEMPO DE CANCELACION Y VERIFICA SI ES MENOR A LA FECHA ACTUAL.
                Dim dFechaHoraFin As Date
                dFechaHoraFin = CalculaFechaHoraFin(_TiempoCancelacion)
                If Not _Err Then
                    If dFechaHoraFin < dFechaHora Then
                        'TEST4: CITA NO CUMPLIDA. HAY QUE CANCELARLA.
                        _RevisaEstadoIncumplida = True
                    Else
                        _RevisaEstadoIncumplida = False
                    End If
                End If
            Else
                'TEST3: CITA CUMPLIDA
                _RevisaEstadoIncumplida = False
            End If
        Else
            'TEST2: CITA CUMPLIDA
            _RevisaEstadoIncumplida = False
        End If
    End Function

    ''' <summary>
    ''' Same test using the tolerance time. Example: start 8:00, end 9:00, tolerance limit working
    ''' out to 9:30. At 8:30 it returns False because the end has not passed; at 9:15 False; at 9:45
    ''' True. On a calculation error it returns the default Boolean, False.
    ''' </summary>
    Protected Function _RevisaEstadoProgramada() As Boolean
        Dim dFechaHora As DateTime

        dFechaHora = Date.Now
        'TEST1: VERIFICA SI TIENE EL ESTADO DE CITA PROGRAMADA.
        If _CitaTransporte.FechaHoraInicio < dFechaHora Then
            'TEST2: VERIFICA SI LA FECHAHORA FIN TIENE ACTIVIDAD, PARA VER SI PASO EL RANGO
            If _CitaTransporte.FechaHoraFin < dFechaHora Then
                'TEST3: CALCULA FECHAHORA FIN CON TIEMPO DE TOLERANCIA Y VERIFICA SI ES MENOR A LA FECHA ACTUAL.
                Dim dFechaHoraFin As Date
                dFechaHoraFin = CalculaFechaHoraFin(_TiempoTolerancia)
                If Not _Err Then
                    If dFechaHoraFin < dFechaHora Then
                        'TEST4: CITA NO CUMPLIDA. PASA A ESTADO INCUMPLIDA.
                        _RevisaEstadoProgramada = True
                    Else
                        _RevisaEstadoProgramada = False
                    End If
                End If
            Else
                'TEST3: CITA CUMPLIDA
                _RevisaEstadoProgramada = False
            End If
        Else
            'TEST2: CITA CUMPLIDA
            _RevisaEstadoProgramada = False
        End If
    End Function

    ''' <summary>
    ''' Programada appointments past tolerance become Incumplida. Every other state is tested
    ''' against the cancellation limit; after the Verifica check that state can only be Incumplida.
    ''' </summary>
    Protected Sub _ControlaRevisaCita()
        If _CitaTransporte.IDEstadoCita = EstadoCita.Programada Then
            If _RevisaEstadoProgramada() Then
                IDTipoTransaccion = TipoTransaccion.Incumplida
                'SE CONTROLA LA TRANSACCION
                _ControlaRevisionCitaProgramada()
            End If
        ElseIf _RevisaEstadoIncumplida() Then
            IDTipoTransaccion = TipoTransaccion.Cancelada
            'SI EXISTE ALGUNA RECEPCION PENDIENTE, ENTONCES SE CANCELA. SINO SOLO SE HISTORIZA
            'SE CONTROLA LA TRANSACCION
            _ControlaRevisionCitaIncumplida()
        End If
    End Sub

    ''' <summary>
    ''' Reviews one appointment identified by IDCitaTransporte. The review runs only when
    ''' FinTransaccion is exactly "NO". With "SI" the call only closes an existing transaction; with
    ''' any other value nothing runs, and only an existing error triggers rollback. The reload and
    ''' both configuration loads must precede the review, which uses the state, flags and times they
    ''' supply.
    ''' </summary>
    Protected Sub _RevisaCita(ByVal bUnaCita As Boolean)
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        If FinTransaccion = "NO" Then
            _CitaTransporte.Comando = TransaccionDB.cmd

            _DatosCitaTransporte()
            If Not _Err Then
                _ConfiguracionBodegaCompania()
                If Not _Err Then
                    'TEST0: OBTIENE LOS DATOS DE CONFIGURACION PARA EL CALCULO DE UNA FECHAHORAFIN.
                    _ConfiguracionCita()
                    If Not _Err Then
                        'TEST1: VERIFICA EL ESTADO DE LA CITA
                        _VerificaEstadoCita(TipoAccion.Verifica)
                        If Not _Err Then
                            _ControlaRevisaCita()
                        End If
                    End If
                End If
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        ElseIf _Err Then
            _Rollback()
        End If
    End Sub

    ''' <summary>
    ''' Batch review of every appointment returned by SeleccionaPorCumplir for the bodega. Each row
    ''' clears _Err, sets key and state, reloads, loads both configurations, verifies and reviews.
    ''' The first failure exits the loop, leaving later rows unreviewed and the whole batch to be
    ''' rolled back by the caller. iCuenta advances with the For Each, so Rows(iCuenta) is always
    ''' the current row.
    ''' </summary>
    Private Sub _DatosCita()
        Dim dtCitaTransporte As DataTable
        Dim row As DataRow
        Dim dsCitaTransporte As DataSet
        Dim iCuenta As Integer

        iCuenta = 0
        _CitaTransporte.IDBodega = IDBodega
        dsCitaTransporte = _CitaTransporte.Selecciona(CitaTransporte_Class.OpcionConsulta.SeleccionaPorCumplir)
        If Not _CitaTransporte.Err Then
            dtCitaTransporte = dsCitaTransporte.Tables(0)
            If dtCitaTransporte.Rows.Count > 0 Then
                For Each row In dtCitaTransporte.Rows
                    _Err = False
                    _ErrorStr = Nothing
                    _CitaTransporte.IDCitaTransporte = dtCitaTransporte.Rows(iCuenta).Item("IDCitaTransporte")
                    _CitaTransporte.IDEstadoCita = dtCitaTransporte.Rows(iCuenta).Item("IDEstadoCita")
                    _DatosCitaTransporte()
                    If _Err Then
                        Exit For
                    End If
                    _ConfiguracionBodegaCompania()
                    If _Err Then
                        Exit For
                    End If
                    _ConfiguracionCita()
                    If _Err Then
                        Exit For
                    End If
                    _VerificaEstadoCita(TipoAccion.Verifica)
                    If _Err Then
                        Exit For
                    End If
                    _ControlaRevisaCita()
                    If _Err Then
                        Exit For
                    End If
                    iCuenta = iCuenta + 1
                Next
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = _CitaTransporte.Err
            _ErrorStr = _CitaTransporte.ErrorStr
        End If
        ' Disposal runs after the loop whether it finished or exited early.
        If dsCitaTransporte IsNot Nothing Then
            dsCitaTransporte.Dispose()
            dsCitaTransporte = Nothing
        End If
        If dtCitaTransporte IsNot Nothing Then
            dtCitaTransporte.Dispose()
            dtCitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Batch counterpart of _RevisaCita(Boolean). Here the batch always runs, whatever
    ''' FinTransaccion says, inside a single transaction.
    ''' </summary>
    Protected Sub _RevisaCita()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        _CitaTransporte.Comando = TransaccionDB.cmd
        _DatosCita()
        If FinTransaccion = "SI" Then
            _Procesa()
        ElseIf _Err Then
            _Rollback()
        End If
    End Sub

    ''' <summary>
    ''' For Programada, arriving before the start or before the end counts as on time. After the end
    ''' it is on time while now is within the tolerance-extended limit, and late otherwise. Example:
    ''' end 9:00, limit 9:30; fulfilled at 9:20 gives CumplidaATiempo, at 9:40 CumplidaTarde. The
    ''' history row is written before the state change, so it shows the previous state.
    ''' </summary>
    Protected Sub _ControlaCumpleCita()
        Dim dFechaHora As DateTime
        Dim dFechaHoraFin As DateTime
        Dim iEstado As Integer

        dFechaHora = Date.Now
        If _CitaTransporte.IDEstadoCita = EstadoCita.Programada Then
            If _CitaTransporte.FechaHoraInicio < dFechaHora Then
                If _CitaTransporte.FechaHoraFin < dFechaHora Then
                    dFechaHoraFin = CalculaFechaHoraFin(_TiempoTolerancia)
                    If Not _Err Then
                        If dFechaHoraFin < dFechaHora Then
                            iEstado = EstadoCita.CumplidaTarde
                            IDTipoTransaccion = TipoTransaccion.CumplidaTarde
                        Else
                            iEstado = EstadoCita.CumplidaATiempo
                            IDTipoTransaccion = TipoTransaccion.CumplidaATiempo
                        End If
                    End If
                Else
                    iEstado = EstadoCita.CumplidaATiempo
                    IDTipoTransaccion = TipoTransaccion.CumplidaATiempo
                End If
            Else
                iEstado = EstadoCita.CumplidaATiempo
                IDTipoTransaccion = TipoTransaccion.CumplidaATiempo
            End If
            If Not _Err Then
                _AgregaTransCitaTransporte()
            End If
            If Not _Err Then
                _ModificaEstadoCita(iEstado)
            End If
        Else
            ' After the Cumple check, the states reaching here are CumplidaATiempo, CumplidaTarde
            ' or Incumplida, and every one of them is stamped late.
            IDTipoTransaccion = TipoTransaccion.CumplidaTarde
            _AgregaTransCitaTransporte()
            If Not _Err Then
                _ModificaEstadoCita(EstadoCita.CumplidaTarde)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does its work only when FinTransaccion is exactly "NO". It never rolls back on its own, so
    ''' when FinTransaccion is not "SI", both commit and rollback after a failure fall to the
    ''' caller.
    ''' </summary>
    Protected Sub _CumpleCita()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        If FinTransaccion = "NO" Then
            _CitaTransporte.Comando = TransaccionDB.cmd
            _DatosCitaTransporte()
            If Not _Err Then
                _ConfiguracionCita()
                If Not _Err Then
                    _VerificaEstadoCita(TipoAccion.Cumple)
                    If Not _Err Then
                        _ControlaCumpleCita()
                    End If
                End If
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        End If
    End Sub

    ''' <summary>
    ''' Incumplida appointments pass the Cumplida check but skip this block, so for them only the
    ''' document links removed earlier change.
    ''' </summary>
    Protected Sub _ControlaCumplidaCita()
        If _CitaTransporte.IDEstadoCita <> EstadoCita.Incumplida Then
            _AgregaTransCitaTransporte()
            If Not _Err Then
                _CopiaHistTransaccion()
                If Not _Err Then
                    'No se elimina el estado de la cita en la misma transaccion porque
                    'afecta los reportes de historicos
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Archives a fulfilled appointment: the final history row uses the Eliminada type, document
    ''' links are dropped and history moves to the historic table. Like _CumpleCita, it never rolls
    ''' back on its own.
    ''' </summary>
    Protected Sub _CumplidaCita()
        IDTipoTransaccion = TipoTransaccion.Eliminada

        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _CitaTransporte.Comando = TransaccionDB.cmd
        _DatosCitaTransporte()
        If Not _Err Then
            _VerificaEstadoCita(TipoAccion.Cumplida)
            If Not _Err Then
                _EliminaCitaDoctoIngresoXCita()
                If Not _Err Then
                    _ControlaCumplidaCita()
                End If
            End If
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        End If
    End Sub

End Class
