' Registers the exit of a transport reception by copying its detail rows, document rows and
' transaction log rows to history and then deleting them and the reception itself, all on one
' shared database command. _RegistroSalida drives the sequence, and each later step runs only
' while the inherited _Err flag is still False, so the first failure stops the chain and its _Err
' and _ErrorStr are kept. InicioTransaccion "SI" opens a new transaction, and FinTransaccion "NO"
' does the work. FinTransaccion "SI" skips the work and only commits or rolls back, so a caller
' runs the steps with "NO" and then calls again with "SI" to finish.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Public Class RegistraSalidaComun_Class
    Inherits ErrorGenerica_Class

#Region "Constantes de la Clase"
    ''' <summary>
    ''' Only the first member is given a value, so the rest count up from it: AsignacionAnden is 1,
    ''' ConfirmacionAnden is 2 and so on up to RegistraEntrada, which is 9.
    ''' </summary>
    Protected Enum EstadoRecepcion
        AsignacionAnden = 1
        ConfirmacionAnden
        ComienzaDescarga
        ComienzaCarga
        PendientePorLiberar
        EsperaAndenCajon
        AsignacionCajon
        ConfirmacionCajon
        RegistraEntrada
    End Enum

    Protected Enum TipoTransaccion
        ''' <summary>
        ''' _RegistroSalida stores this value, 40, in IDTipoTransaccion, and
        ''' _AgregaTransRecepcionTransporte stamps it on the log row it writes.
        ''' </summary>
        RegistraSalida = 40
    End Enum
#End Region

#Region "Declaraciones de Variables"
    ''' <summary>
    ''' Every helper below takes the reception's command and key from this object, so it must be set
    ''' before _RegistroSalida runs.
    ''' </summary>
    Protected _RecepcionTransporte As RecepcionTransporte_Class
    Protected _IDRecepcionTransporte As String
    Protected _IDBodega As Long
    Protected _IDUsuario As String
    Protected _IDTipoTransaccion As Integer
    Protected _InicioTransaccion As String
    Protected _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction object whose rollback, commit, Err, ErrorStr and cmd members are
    ''' called by name; it must hold across calls between opening and finishing.
    ''' </summary>
    Protected _TransaccionDB As Object
#End Region

#Region "Propiedades"
    Protected Property IDRecepcionTransporte() As String
        Get
            Return _IDRecepcionTransporte
        End Get
        Set(ByVal value As String)
            _IDRecepcionTransporte = value
        End Set
    End Property

    Protected Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Protected Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    Protected Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property

    Protected Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal value As String)
            _InicioTransaccion = value
        End Set
    End Property

    Protected Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal value As String)
            _FinTransaccion = value
        End Set
    End Property

    Protected Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal value As Object)
            _TransaccionDB = value
        End Set
    End Property
#End Region

#Region "Procedimientos emcapsulados"
    ''' <summary>
    ''' Rolls back and replaces the error only if the rollback itself fails, so otherwise the error
    ''' that caused the rollback is kept.
    ''' </summary>
    Protected Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then 'Valida los errores de la TransaccionDB
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Finishes the transaction: it commits when no error is pending and rolls back otherwise.
    ''' </summary>
    Protected Sub _Procesa()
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
    ''' Deletes the reception row as the last step of _ControlaRecepcion, after its log rows have
    ''' gone to history.
    ''' </summary>
    Protected Sub _EliminaRecepcionTransporte()
        _RecepcionTransporte.Elimina()
        If Not _RecepcionTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Copies every log row for this reception to history and then deletes them by reception, which
    ''' includes the row just added by _AgregaTransRecepcionTransporte; the delete is skipped if the
    ''' copy fails.
    ''' </summary>
    Protected Sub _CopiaHistTransaccion()
        Dim TransRecepcionTransporte As New TransRecepcionTransporte_Class
        TransRecepcionTransporte.Comando = _RecepcionTransporte.Comando
        TransRecepcionTransporte.IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        TransRecepcionTransporte.CopiaAHistorico()
        If Not TransRecepcionTransporte.Err Then
            TransRecepcionTransporte.Elimina(TransRecepcionTransporte_Class.TipoElimina.PorRecepcion)
            If Not TransRecepcionTransporte.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransRecepcionTransporte.Err
                _ErrorStr = TransRecepcionTransporte.ErrorStr
            End If
        Else
            _Err = TransRecepcionTransporte.Err
            _ErrorStr = TransRecepcionTransporte.ErrorStr
        End If
        TransRecepcionTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Writes one log row built from the loaded reception, stamped with the current time, the user
    ''' and the transaction type, on the same command so that it shares the open transaction.
    ''' </summary>
    Protected Sub _AgregaTransRecepcionTransporte()
        Dim TransRecepcionTransporte As New TransRecepcionTransporte_Class
        TransRecepcionTransporte.Comando = _RecepcionTransporte.Comando
        TransRecepcionTransporte.CopiaRecepcion(_RecepcionTransporte)
        TransRecepcionTransporte.FechaHora = Date.Now
        TransRecepcionTransporte.IDUsuario = IDUsuario
        TransRecepcionTransporte.IDTipoTransaccion = IDTipoTransaccion
        TransRecepcionTransporte.Agrega()
        If Not TransRecepcionTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransRecepcionTransporte.Err
            _ErrorStr = TransRecepcionTransporte.ErrorStr
        End If
        TransRecepcionTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Order matters here: the exit row is logged first so that it goes to history with the rest
    ''' before the reception is deleted.
    ''' </summary>
    Protected Sub _ControlaRecepcion()
        _AgregaTransRecepcionTransporte()
        If Not _Err Then
            _CopiaHistTransaccion()
            If Not _Err Then
                _EliminaRecepcionTransporte()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the reception's document rows to history and then deletes them by reception; a failed
    ''' copy leaves the rows in place and sets the error.
    ''' </summary>
    Protected Sub _EliminaRecepcionDoctoIngresoXRecepcion()
        Dim RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        RecepcionDoctoIngreso.Comando = _RecepcionTransporte.Comando
        RecepcionDoctoIngreso.IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        RecepcionDoctoIngreso.CopiaAHistorico()
        If Not RecepcionDoctoIngreso.Err Then
            RecepcionDoctoIngreso.Elimina(RecepcionDoctoIngreso_Class.TipoElimina.PorRecepcion)
            If Not RecepcionDoctoIngreso.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = RecepcionDoctoIngreso.Err
                _ErrorStr = RecepcionDoctoIngreso.ErrorStr
            End If
        Else
            _Err = RecepcionDoctoIngreso.Err
            _ErrorStr = RecepcionDoctoIngreso.ErrorStr
        End If
        RecepcionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Same copy-then-delete pattern as for document rows, applied to the reception's detail rows.
    ''' </summary>
    Protected Sub _EliminaRecepcionDetIngresoXRecepcion()
        Dim RecepcionDetIngreso As New RecepcionDetIngreso_Class
        RecepcionDetIngreso.Comando = _RecepcionTransporte.Comando
        RecepcionDetIngreso.IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        RecepcionDetIngreso.CopiaAHistorico()
        If Not RecepcionDetIngreso.Err Then
            RecepcionDetIngreso.Elimina(RecepcionDetIngreso_Class.TipoElimina.PorRecepcion)
            If Not RecepcionDetIngreso.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = RecepcionDetIngreso.Err
                _ErrorStr = RecepcionDetIngreso.ErrorStr
            End If
        Else
            _Err = RecepcionDetIngreso.Err
            _ErrorStr = RecepcionDetIngreso.ErrorStr
        End If
        RecepcionDetIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Loads the reception by its key so that later steps copy its current values, then writes the
    ''' key back from the loaded object.
    ''' </summary>
    Protected Sub _DatosRecepcionXRecepcion()
        _RecepcionTransporte.IDRecepcionTransporte = IDRecepcionTransporte
        _RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If Not _RecepcionTransporte.Err Then
            ' On failure the error is set here, and _RegistroSalida then skips the deletes and
            ' rolls back.
            IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If
    End Sub

    Protected Sub _RegistroSalida()
        IDTipoTransaccion = TipoTransaccion.RegistraSalida
        ' A new transaction is opened only on "SI"; any other value reuses the TransaccionDB set
        ' by an earlier call.
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        ' The work runs only on "NO", in the order detail rows, document rows, then log rows and
        ' the reception; each step waits for the one before it to succeed.
        If FinTransaccion = "NO" Then
            _RecepcionTransporte.Comando = TransaccionDB.cmd
            _DatosRecepcionXRecepcion()
            If Not _Err Then
                _EliminaRecepcionDetIngresoXRecepcion()
                If Not _Err Then
                    _EliminaRecepcionDoctoIngresoXRecepcion()
                    If Not _Err Then
                        _ControlaRecepcion()
                    End If
                End If
            End If
        End If
        ' On "SI" the transaction is committed or rolled back according to _Err; on any other
        ' value it stays open unless an error forces a rollback.
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub
#End Region

End Class
