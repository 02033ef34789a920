' Imports rows staged in PasilloSurtidoImportacion into PasilloSurtido records and logs each step
' to the interface log. The public PasilloSurtidoImportacion entry first cancels staged rows older
' than the configured day count. It then returns rows that failed earlier to the Migrado state and
' reads the pending rows one at a time. Each row is validated, then applied inside its own
' database transaction as an update, insert or delete depending on Cantidad, and finally stamped
' with a result state. Every method reports through the shared _Err and _ErrorStr fields rather
' than exceptions, so each step acts on the flag the previous one left, and _IDEstadoInterfaz
' carries the chosen result state from validation to marking.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration

#End Region 'Imports

Public Class InterfazPasilloSurtidoImportacion_Class

    Inherits InterfazComun_Class

#Region "Metodos Privados"
    ''' <summary>
    ''' Replenishment type written to new PasilloSurtido rows; _RegistraPasilloSurtidoImportacion
    ''' sets Caja (2) on every insert.
    ''' </summary>
    Private Enum TipoReposicion As Integer
        Caja = 2
        Pieza = 3
    End Enum
    ''' <summary>
    ''' Records the outcome for one staged row through the CondicionUbicaProdEdoIntFecha
    ''' modification, keyed on bodega, ubicación, compañía and producto plus a time window. It is
    ''' called for every processed row, including rows that failed validation or whose transaction
    ''' was rolled back.
    ''' </summary>
    Private Sub _MarcaPasilloSurtidoImportacion(ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal _FechaHoraCondicion As Date)

        Dim PasilloSurtidoImportacion As New PasilloSurtidoImportacion_Class

        PasilloSurtidoImportacion.IDBodega = _IDBodega
        PasilloSurtidoImportacion.IDUbicacion = _IDUbicacion
        PasilloSurtidoImportacion.IDCompania = _IDCompania
        PasilloSurtidoImportacion.IDProducto = _IDProducto
        PasilloSurtidoImportacion.IDEstadoInterfazCondicion = 1
        ' Both bounds are built from the row's own timestamp through AgregaHoraAFecha and differ
        ' only in the last argument (0 versus 1), so the window is anchored to that timestamp.
        PasilloSurtidoImportacion.FechaHoraInicial = AgregaHoraAFecha(_FechaHoraCondicion, 0, 0, 0)
        PasilloSurtidoImportacion.FechaHoraFinal = AgregaHoraAFecha(_FechaHoraCondicion, 0, 0, 1)
        ' The state chosen by _ValidaPasilloSurtidoImportacion becomes the row's new state, and
        ' _FechaHora becomes the marking time.
        PasilloSurtidoImportacion.IDEstadoInterfaz = CInt(_IDEstadoInterfaz)
        PasilloSurtidoImportacion.FechaHora = _FechaHora

        PasilloSurtidoImportacion.Modifica(PasilloSurtidoImportacion_Class.TipoModificacion.CondicionUbicaProdEdoIntFecha)

        If Not PasilloSurtidoImportacion.Err Then

            ' The log line follows the state just written; 9 is the value a failed insert sets,
            ' logged here as Cuarentena. Any other state writes no log line.
            Select Case PasilloSurtidoImportacion.IDEstadoInterfaz
                Case EstadoInterfaz.ImportadoExportado
                    _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "---> Importado")
                Case EstadoInterfaz.ErrorImportacionExportacion
                    _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "---> Error Importacion")
                Case 9
                    _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "---> Cuarentena")
            End Select

        Else

            ' A failed mark overwrites the shared error fields; a successful one leaves them as
            ' the validation step left them.
            _Err = PasilloSurtidoImportacion.Err
            _ErrorStr = PasilloSurtidoImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)

        End If

        PasilloSurtidoImportacion = Nothing

    End Sub
    ''' <summary>
    ''' Handles Cantidad of zero or below by deleting the PasilloSurtido row with the same four-part
    ''' key. It runs on the open transaction's command, so the caller can roll it back.
    ''' </summary>
    Private Sub _EliminaPasilloSurtido(ByVal PasilloSurtidoImportacion As PasilloSurtidoImportacion_Class)

        Dim PasilloSurtido As New PasilloSurtido_Class

        PasilloSurtido.Comando = _TransaccionDB.cmd
        PasilloSurtido.IDBodega = PasilloSurtidoImportacion.IDBodega
        PasilloSurtido.IDUbicacion = PasilloSurtidoImportacion.IDUbicacion
        PasilloSurtido.IDCompania = PasilloSurtidoImportacion.IDCompania
        PasilloSurtido.IDProducto = PasilloSurtidoImportacion.IDProducto
        PasilloSurtido.Elimina()

        If Not PasilloSurtido.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = PasilloSurtido.Err
            _ErrorStr = PasilloSurtido.ErrorStr
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
        End If

        PasilloSurtido = Nothing

    End Sub
    ''' <summary>
    ''' Loads the existing row with SeleccionaProceso before changing Minimo and Reordenar, then
    ''' writes it back with Modifica. If the load fails, the write is skipped and the load error is
    ''' reported.
    ''' </summary>
    Private Sub _ModificaPasilloSurtido(ByVal PasilloSurtidoImportacion As PasilloSurtidoImportacion_Class)

        Dim PasilloSurtido As New PasilloSurtido_Class

        PasilloSurtido.Comando = _TransaccionDB.cmd
        PasilloSurtido.IDBodega = PasilloSurtidoImportacion.IDBodega
        PasilloSurtido.IDUbicacion = PasilloSurtidoImportacion.IDUbicacion
        PasilloSurtido.IDCompania = PasilloSurtidoImportacion.IDCompania
        PasilloSurtido.IDProducto = PasilloSurtidoImportacion.IDProducto

        PasilloSurtido.SeleccionaProceso()

        If Not PasilloSurtido.Err Then

            ' Minimum and reorder point are both half of Cantidad, rounded by Math.Round's default
            ' round-half-to-even rule. For example, 10 gives 5, 5 gives 2 (2.5 goes to the even
            ' neighbour) and 7 gives 4 (3.5).
            PasilloSurtido.Minimo = Math.Round(PasilloSurtidoImportacion.Cantidad / 2, 0)
            PasilloSurtido.Reordenar = Math.Round(PasilloSurtidoImportacion.Cantidad / 2, 0)
            PasilloSurtido.Modifica()

            If Not PasilloSurtido.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = PasilloSurtido.Err
                _ErrorStr = PasilloSurtido.ErrorStr
                _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
            End If

        Else
            _Err = PasilloSurtido.Err
            _ErrorStr = PasilloSurtido.ErrorStr
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
        End If

        PasilloSurtido = Nothing

    End Sub
    ''' <summary>
    ''' Inserts a new PasilloSurtido row for a key that _ExistePasilloSurtido did not find, using
    ''' the open transaction's command.
    ''' </summary>
    Private Sub _RegistraPasilloSurtidoImportacion(ByVal PasilloSurtidoImportacion As PasilloSurtidoImportacion_Class)

        Dim PasilloSurtido As New PasilloSurtido_Class

        PasilloSurtido.Comando = _TransaccionDB.cmd
        PasilloSurtido.IDBodega = PasilloSurtidoImportacion.IDBodega
        PasilloSurtido.IDUbicacion = PasilloSurtidoImportacion.IDUbicacion
        PasilloSurtido.IDCompania = PasilloSurtidoImportacion.IDCompania
        PasilloSurtido.IDProducto = PasilloSurtidoImportacion.IDProducto
        PasilloSurtido.IDTipoReposicion = TipoReposicion.Caja
        PasilloSurtido.Minimo = Math.Round(PasilloSurtidoImportacion.Cantidad / 2, 0)
        PasilloSurtido.Reordenar = Math.Round(PasilloSurtidoImportacion.Cantidad / 2, 0)
        ' Priority is copied directly from the location id, and the row is flagged available with
        ' "SI".
        PasilloSurtido.Prioridad = PasilloSurtidoImportacion.IDUbicacion
        PasilloSurtido.DisponibleSurtido = "SI"

        PasilloSurtido.Agrega()

        If Not PasilloSurtido.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            ' This value survives to the end of _ValidaPasilloSurtidoImportacion, whose fallback
            ' to ErrorImportacionExportacion applies only while the state is still Nothing. A
            ' failed insert is therefore marked 9 instead of as an import error.
            _IDEstadoInterfaz = 9
            _Err = PasilloSurtido.Err
            _ErrorStr = PasilloSurtido.ErrorStr
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
        End If

        PasilloSurtido = Nothing

    End Sub
    ''' <summary>
    ''' Counts rows by key with CuentaPorLlave; any count above zero means the row exists. On a
    ''' query error it returns False but leaves _Err set, so the caller's ElseIf Not _Err branch
    ''' does not attempt an insert.
    ''' </summary>
    Private Function _ExistePasilloSurtido(ByVal PasilloSurtidoImportacion As PasilloSurtidoImportacion_Class) As Boolean

        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim PasilloSurtidoExiste As Double
        Dim Existe As Boolean = False

        PasilloSurtido.Comando = _TransaccionDB.cmd
        PasilloSurtido.IDBodega = PasilloSurtidoImportacion.IDBodega
        PasilloSurtido.IDUbicacion = PasilloSurtidoImportacion.IDUbicacion
        PasilloSurtido.IDCompania = PasilloSurtidoImportacion.IDCompania
        PasilloSurtido.IDProducto = PasilloSurtidoImportacion.IDProducto.Trim()

        PasilloSurtidoExiste = PasilloSurtido.CuentaPorCondicion(PasilloSurtido_Class.OpcionCuenta.CuentaPorLlave)

        If Not PasilloSurtido.Err Then

            _Err = False
            _ErrorStr = Nothing

            If PasilloSurtidoExiste > 0 Then
                Existe = True
            Else
                Existe = False
            End If

        Else
            _Err = PasilloSurtido.Err
            _ErrorStr = PasilloSurtido.ErrorStr
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
        End If

        PasilloSurtido = Nothing
        Return Existe

    End Function
    ''' <summary>
    ''' Accepts the row only if its bodega appears in the comma-separated BodegaPermitidaPS setting,
    ''' and sets _Err either way.
    ''' </summary>
    Private Sub _ValidaSeInterfazaBodega(ByVal PasilloSurtidoImportacion As PasilloSurtidoImportacion_Class)
        Dim InterfazValor As String = CStr(ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0))

        Dim BodegaPermitidaPS As String
        Try
            ' Wrapping the list in commas and searching for ",id," matches whole entries only. For
            ' example, "1,5,12" becomes ",1,5,12,": bodega 5 finds ",5,", bodega 2 finds nothing,
            ' and bodega 1 does not match inside 12.
            BodegaPermitidaPS = "," & _ValorConfiguracionInterfaz("BodegaPermitidaPS", TipoIntercambio.PasilloSurtidoImportacion) & ","

        Catch Exc As Exception
            _Err = True
            _ErrorStr = Exc.Message
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
            Exit Sub
        Finally
            ' Finally still runs after the Exit Sub in Catch. BodegaPermitidaPS is then Nothing,
            ' InStr returns 0, and the rejection message replaces the exception text in _ErrorStr
            ' and is logged as well.
            If InStr(BodegaPermitidaPS, "," & CStr(PasilloSurtidoImportacion.IDBodega) & ",") > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "La bodega " & CStr(PasilloSurtidoImportacion.IDBodega) & " no se interfaza el pasillo de surtido"
                _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Checks bodega, ubicación, compañía and producto in that order, each only if the previous one
    ''' exists. The allow-list check runs only after all four pass, and this method sets _Err itself
    ''' only through that check.
    ''' </summary>
    Private Sub _ValidaCamposPasilloSurtidoImportacion(ByVal PasilloSurtidoImportacion As PasilloSurtidoImportacion_Class)

        If _ExisteBodega(PasilloSurtidoImportacion.IDBodega, TipoIntercambio.PasilloSurtidoImportacion) Then
            If _ExisteUbicacion(PasilloSurtidoImportacion.IDBodega, PasilloSurtidoImportacion.IDUbicacion, TipoIntercambio.PasilloSurtidoImportacion) Then
                If _ExisteCompania(PasilloSurtidoImportacion.IDCompania, TipoIntercambio.PasilloSurtidoImportacion) Then
                    ' Trimming changes the passed object, so the existence check, the
                    ' PasilloSurtido key and the later mark all use the trimmed producto.
                    If PasilloSurtidoImportacion.IDProducto <> vbNullString Then
                        PasilloSurtidoImportacion.IDProducto = PasilloSurtidoImportacion.IDProducto.Trim()
                    End If
                    If _ExisteProducto(PasilloSurtidoImportacion.IDCompania, PasilloSurtidoImportacion.IDProducto, TipoIntercambio.PasilloSurtidoImportacion) Then
                        _ValidaSeInterfazaBodega(PasilloSurtidoImportacion)
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Processes one staged row from start to finish: log, validate, apply in a transaction, choose
    ''' a result state, then mark the row.
    ''' </summary>
    Private Sub _ValidaPasilloSurtidoImportacion(ByVal PasilloSurtidoImportacion As PasilloSurtidoImportacion_Class)

        ' Cleared so that the end of this method can tell whether an earlier step already chose a
        ' state.
        _IDEstadoInterfaz = Nothing

        _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "---> Pasillo Surtido de Bodega: " & CStr(PasilloSurtidoImportacion.IDBodega) & _
                               " Ubicacion: " & CStr(PasilloSurtidoImportacion.IDUbicacion) & _
                               " Compañía: " & CStr(PasilloSurtidoImportacion.IDCompania) & _
                               " Producto: " & PasilloSurtidoImportacion.IDProducto)

        _ValidaCamposPasilloSurtidoImportacion(PasilloSurtidoImportacion)

        If Not _Err Then

            ' The transaction opens only after validation passes, so a row that fails validation
            ' changes no PasilloSurtido data but is still marked.
            _TransaccionDB = TipoTransaccionDB("strConnSQL")

            ' Cantidad above zero updates or inserts the row; zero or a negative value deletes it.
            If PasilloSurtidoImportacion.Cantidad > 0 Then

                If _ExistePasilloSurtido(PasilloSurtidoImportacion) Then
                    _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "---> Pasillo surtido existente")
                    _ModificaPasilloSurtido(PasilloSurtidoImportacion)
                ElseIf Not _Err Then
                    _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "---> Pasillo surtido nuevo")
                    _RegistraPasilloSurtidoImportacion(PasilloSurtidoImportacion)
                End If
            Else
                _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "---> Pasillo surtido a eliminar")
                _EliminaPasilloSurtido(PasilloSurtidoImportacion)
            End If

            ' All PasilloSurtido changes for this row went through _TransaccionDB.cmd, so they are
            ' passed to _Procesa together or undone together with _Rollback.
            If Not _Err Then
                _Procesa(_TransaccionDB)
            Else
                _Rollback(_TransaccionDB)
            End If

            _TransaccionDB = Nothing

        End If

        ' For example, a failed insert keeps 9, a failed validation or update still holds Nothing
        ' and becomes ErrorImportacionExportacion, and a success becomes ImportadoExportado.
        If Not _Err Then
            _IDEstadoInterfaz = EstadoInterfaz.ImportadoExportado
        Else
            If _IDEstadoInterfaz = Nothing Then
                _IDEstadoInterfaz = EstadoInterfaz.ErrorImportacionExportacion
            End If
        End If

        ' Runs whether or not the row succeeded, passing the row's own FechaHora as the time
        ' anchor.
        _MarcaPasilloSurtidoImportacion(PasilloSurtidoImportacion.IDBodega, PasilloSurtidoImportacion.IDUbicacion, PasilloSurtidoImportacion.IDCompania, PasilloSurtidoImportacion.IDProducto, PasilloSurtidoImportacion.FechaHora)

    End Sub
    ''' <summary>
    ''' Selects staged rows in the Migrado state using the cutoff date and processes them one at a
    ''' time, stopping after ValorMaximoProceso rows in a single run.
    ''' </summary>
    Private Sub _DatosPasilloSurtidoImportacion()

        Dim PasilloSurtidoImportacion As New PasilloSurtidoImportacion_Class
        Dim DatosPasilloSurtidoImportacion As DataSet
        Dim TablaPasilloSurtidoImportacion As DataTable
        Dim i As Integer = 0
        ' This limit is read before the _Err check below.
        Dim ValorMaximoProceso As Long = _ValorConfiguracionInterfaz("ValorMaximoProceso", TipoIntercambio.PasilloSurtidoImportacion)

        If Not _Err Then

            PasilloSurtidoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.Migrado
            ' The cutoff is _FechaHora minus _DiasRegistroAntiguo days, the same value the cancel
            ' and reprocess steps compute.
            PasilloSurtidoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

            DatosPasilloSurtidoImportacion = PasilloSurtidoImportacion.Selecciona()

            If Not PasilloSurtidoImportacion.Err Then

                ' i is still 0 here, so the first table is used; the same counter then serves as
                ' the row index.
                TablaPasilloSurtidoImportacion = DatosPasilloSurtidoImportacion.Tables(i)

                If TablaPasilloSurtidoImportacion.Rows.Count > 0 Then

                    ' Rows are read through Rows(i), not row; since i grows by one on each pass,
                    ' both refer to the same row. A single PasilloSurtidoImportacion object is
                    ' reused, and each field is overwritten before the row is processed.
                    For Each row As DataRow In TablaPasilloSurtidoImportacion.Rows

                        PasilloSurtidoImportacion.IDBodega = TablaPasilloSurtidoImportacion.Rows(i).Item("IDBodega")
                        PasilloSurtidoImportacion.IDUbicacion = TablaPasilloSurtidoImportacion.Rows(i).Item("IDUbicacion")
                        PasilloSurtidoImportacion.IDCompania = TablaPasilloSurtidoImportacion.Rows(i).Item("IDCompania")
                        PasilloSurtidoImportacion.IDProducto = TablaPasilloSurtidoImportacion.Rows(i).Item("IDProducto")
                        PasilloSurtidoImportacion.Cantidad = TablaPasilloSurtidoImportacion.Rows(i).Item("Cantidad")
                        PasilloSurtidoImportacion.FechaHora = TablaPasilloSurtidoImportacion.Rows(i).Item("DateTime")

                        ' A failed row does not stop the loop; only the row limit ends it early.
                        _ValidaPasilloSurtidoImportacion(PasilloSurtidoImportacion)
                        i = i + 1
                        ' The limit is checked after the row is processed, so with a limit of
                        ' 100 the loop stops once 100 rows have been handled. Rows left over
                        ' stay for the next run.
                        If i >= ValorMaximoProceso Then
                            _Err = True
                            _ErrorStr = "Se llego al maximo numero de registros a procesar que son " & ValorMaximoProceso.ToString() & ". Ejecute de nuevo la interfaz"
                            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
                            Exit For
                        End If
                    Next row

                Else
                    ' An empty selection is reported as an error, so after a run with nothing
                    ' pending _Err is True.
                    _Err = True
                    _ErrorStr = "No hay pasillos de producto para importar en la entidad PasilloSurtidoImportacion"
                    _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
                End If

            Else
                _Err = PasilloSurtidoImportacion.Err
                _ErrorStr = PasilloSurtidoImportacion.ErrorStr
                _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
            End If

        End If

        PasilloSurtidoImportacion = Nothing

        ' Each object is disposed only if it was assigned; when an earlier step fails, both stay
        ' Nothing.
        If Not DatosPasilloSurtidoImportacion Is Nothing Then
            DatosPasilloSurtidoImportacion.Dispose()
            DatosPasilloSurtidoImportacion = Nothing
        End If
        If Not TablaPasilloSurtidoImportacion Is Nothing Then
            TablaPasilloSurtidoImportacion.Dispose()
            TablaPasilloSurtidoImportacion = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Moves rows in ErrorImportacionExportacion back to Migrado through CondicionEstadoInterfaz,
    ''' with the cutoff date set, so _DatosPasilloSurtidoImportacion retries them in the same run.
    ''' </summary>
    Private Sub _ReprocesoPasilloSurtidoImportacion()

        Dim PasilloSurtidoImportacion As New PasilloSurtidoImportacion_Class

        PasilloSurtidoImportacion.IDEstadoInterfaz = EstadoInterfaz.Migrado
        PasilloSurtidoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion
        PasilloSurtidoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        PasilloSurtidoImportacion.Modifica(PasilloSurtidoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)

        If Not PasilloSurtidoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = PasilloSurtidoImportacion.Err
            _ErrorStr = PasilloSurtidoImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
        End If

        PasilloSurtidoImportacion = Nothing

    End Sub
    ''' <summary>
    ''' The reprocess step must run first; if it fails, the main import is skipped for this run.
    ''' </summary>
    Private Sub _ControlaPasilloSurtidoImportacion()
        _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "//Reproceso anterior//")
        _ReprocesoPasilloSurtidoImportacion()
        _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "//Termina reproceso anterior//")

        If Not _Err Then
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "//Inicia la Interfaz//")
            _DatosPasilloSurtidoImportacion()
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "//Termina la Interfaz//")
        End If

    End Sub
    ''' <summary>
    ''' Passes state 9 and the cutoff date to the CancelaDoctoAntiguo modification; success clears
    ''' _Err, and failure is logged.
    ''' </summary>
    Private Sub _CancelaPasilloSurtidoImportacionAntiguo()

        Dim PasilloSurtidoImportacion As New PasilloSurtidoImportacion_Class

        PasilloSurtidoImportacion.IDEstadoInterfaz = 9
        PasilloSurtidoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)

        PasilloSurtidoImportacion.Modifica(PasilloSurtidoImportacion_Class.TipoModificacion.CancelaDoctoAntiguo)

        If Not PasilloSurtidoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = PasilloSurtidoImportacion.Err
            _ErrorStr = PasilloSurtidoImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... " & _ErrorStr)
        End If

        PasilloSurtidoImportacion = Nothing

    End Sub
#End Region 'Metodos Privados

#Region "Metodos Publicos"

    ''' <summary>
    ''' Separate public entry that starts the log and moves rows in ErrorImportacionExportacion to
    ''' state 9 through CondicionEstadoInterfaz, with no cutoff date set. Rows in 9 are not among
    ''' those the reprocess step returns to Migrado. A failure sets _Err but is not logged.
    ''' </summary>
    Public Sub IniciaInterfazPasilloSurtidoImportacion()

        Dim PasilloSurtidoImportacion As New PasilloSurtidoImportacion_Class

        _InicializaBitacora(TipoIntercambio.PasilloSurtidoImportacion)

        PasilloSurtidoImportacion.IDEstadoInterfaz = 9
        PasilloSurtidoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion
        PasilloSurtidoImportacion.Modifica(PasilloSurtidoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)

        If Not PasilloSurtidoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = PasilloSurtidoImportacion.Err
            _ErrorStr = PasilloSurtidoImportacion.ErrorStr
        End If

        PasilloSurtidoImportacion = Nothing

    End Sub
    Public Sub PasilloSurtidoImportacion()

        Dim InterfazValor As String = CStr(ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0))

        _InicializaBitacora(TipoIntercambio.PasilloSurtidoImportacion)

        ' Must be read first, because the cancel, reprocess and selection steps all compute their
        ' cutoff from _DiasRegistroAntiguo.
        _DiasRegistroAntiguo = _ValorConfiguracionInterfaz("RestaDiasRegistroAntiguo", TipoIntercambio.PasilloSurtidoImportacion)

        _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "//Cancela pasillo surtido antiguo//")
        _CancelaPasilloSurtidoImportacionAntiguo()
        _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "//Termina cancela pasillo surtido antiguo//")

        ' A failed cancel is only logged. _ControlaPasilloSurtidoImportacion still runs, and a
        ' successful reprocess step then clears _Err.
        If _Err Then
            _RegistraBitacora(TipoIntercambio.PasilloSurtidoImportacion, "...... Error, no se realizo la cancelacion de pasillos de surtido antiguos de " & CStr(_DiasRegistroAntiguo) & " dias del dia de hoy hacia atras")
        End If

        _ControlaPasilloSurtidoImportacion()

    End Sub

#End Region

End Class
