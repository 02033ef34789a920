''' <summary>
''' Runs the cyclic-inventory import. It first cancels import records older than a configured number
''' of days. It then checks that records are waiting to be imported and that no product locations
''' are still in a count or awaiting adjustment. Only then does it register the import in three
''' location tables inside one transaction opened on "strConnSQL", and move pending interface
''' records from state 1 to 2 inside a second transaction on "strConnInterfaz"; the main transaction
''' is committed first, and on failure the open transactions are rolled back. Each step reports
''' through the inherited _Err and _ErrorStr, and the caller checks _Err before moving on.
''' </summary>
Public Class InterfazInventarioCiclicoImportacion_Class
    Inherits InterfazComun_Class


    ''' <summary>
    ''' Values are assigned to IDEstadoInventario of the location objects; the code below uses
    ''' ListaParaSegundoConteo, SegundoConteoEnProceso, InventariadaListaParaAjuste and
    ''' AjusteInventarioTerminado.
    ''' </summary>
    Private Enum EstadoInventario
        ListaParaPrimerConteo = 1
        ListaParaSegundoConteo = 2
        ListaParaTercerConteo = 3
        ListaParaCuartoConteo = 4
        PrimerConteoEnProceso = 5
        SegundoConteoEnProceso = 6
        TercerConteoEnProceso = 7
        CuartoConteoEnProceso = 8
        ConteoRealizado = 9
        InventariadaListaParaAjuste = 10
        EnProcesoDeAjuste = 11
        AjusteInventarioTerminado = 12
    End Enum

    ''' <summary>
    ''' Marks the imported interface records as processed, inside the interface transaction opened
    ''' by _ControlaInventarioCiclicoImportacion.
    ''' </summary>
    Private Sub _ModificaInventarioCiclicoImportacion()
        Dim InventarioCiclicoImportacion As New InventarioCiclicoImportacion_Class


        ' Binding to _TransaccionDB1's command makes the count and the update part of the
        ' interface transaction, so _Rollback(_TransaccionDB1) undoes them.
        InventarioCiclicoImportacion.Comando = _TransaccionDB1.cmd


        ' State 1 is the interface state that _ValidaInventarioCiclicoImportacion requires to be
        ' present before any work starts.
        InventarioCiclicoImportacion.IDEstadoInterfazCondicion = 1
        ' Counting before the update gives the number of rows about to move, which is what the
        ' success log reports.
        Dim CuentaRegistros As Double = InventarioCiclicoImportacion.CuentaPorCondicion(InventarioCiclicoImportacion_Class.OpcionCuenta.PorEstadoInterfaz)
        If Not InventarioCiclicoImportacion.Err Then
            ' The condition value 1 stays on the object, so the CondicionEdoIntFecha update is
            ' issued with condition 1, new state 2 and the run's _FechaHora.
            InventarioCiclicoImportacion.IDEstadoInterfaz = 2
            InventarioCiclicoImportacion.FechaHora = _FechaHora
            InventarioCiclicoImportacion.Modifica(InventarioCiclicoImportacion_Class.TipoModificacion.CondicionEdoIntFecha)
            If Not InventarioCiclicoImportacion.Err Then
                ' Clearing _Err here matters because _ControlaInventarioCiclicoImportacion decides
                ' commit or rollback from it.
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "Total de registros importados: " & CuentaRegistros.ToString)
            Else
                _Err = InventarioCiclicoImportacion.Err
                _ErrorStr = InventarioCiclicoImportacion.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = InventarioCiclicoImportacion.Err
            _ErrorStr = InventarioCiclicoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
        End If

        InventarioCiclicoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Inserts into UbicacionProductoInventarioSis through the main transaction and logs how many
    ''' rows are now in state InventariadaListaParaAjuste.
    ''' </summary>
    Private Sub _RegistraUbicacionProductoInventarioSis()
        Dim UbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class

        ' Uses _TransaccionDB, so the count below sees the uncommitted rows from Agrega and a
        ' rollback removes them.
        UbicacionProductoInventarioSis.Comando = _TransaccionDB.cmd

        ' Agrega's outcome is read only through Err; on failure the count is skipped and the
        ' object's message is copied to _ErrorStr.
        UbicacionProductoInventarioSis.Agrega(True)
        If Not UbicacionProductoInventarioSis.Err Then
            UbicacionProductoInventarioSis.IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste
            ' The count covers every row in state 10 visible through the transaction, not only the
            ' rows just added.
            Dim CuentaRegistros As Int64 = UbicacionProductoInventarioSis.CuentaPorCondicion(UbicacionProductoInventarioSis_Class.OpcionCuenta.PorEstadoInventario)
            If Not UbicacionProductoInventarioSis.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "Total de registros agregados en UbicacionProductoInventarioSis: " & CuentaRegistros.ToString)
            Else
                _Err = UbicacionProductoInventarioSis.Err
                _ErrorStr = UbicacionProductoInventarioSis.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = UbicacionProductoInventarioSis.Err
            _ErrorStr = UbicacionProductoInventarioSis.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
        End If

        UbicacionProductoInventarioSis = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as _RegistraUbicacionProductoInventarioSis, applied to
    ''' UbicacionProductoInventario.
    ''' </summary>
    Private Sub _RegistraUbicacionProductoInventario()
        Dim UbicacionProductoInventario As New UbicacionProductoInventario_Class

        UbicacionProductoInventario.Comando = _TransaccionDB.cmd

        UbicacionProductoInventario.Agrega(True)
        If Not UbicacionProductoInventario.Err Then
            ' _ValidaUbicacionProductoInventario required zero rows in this state before the run,
            ' so this count reflects the rows in state 10 after Agrega within this transaction.
            UbicacionProductoInventario.IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste
            Dim CuentaRegistros As Double = UbicacionProductoInventario.CuentaPorCondicion(UbicacionProductoInventario_Class.OpcionCuenta.PorEstadoInventario)
            If Not UbicacionProductoInventario.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "Total de registros agregados en UbicacionProductoInventario: " & CuentaRegistros.ToString)
            Else
                _Err = UbicacionProductoInventario.Err
                _ErrorStr = UbicacionProductoInventario.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = UbicacionProductoInventario.Err
            _ErrorStr = UbicacionProductoInventario.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
        End If

        UbicacionProductoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern for UbicacionInventario; it runs first in the chain, so its failure stops the
    ''' other two registrations.
    ''' </summary>
    Private Sub _RegistraUbicacionInventario()
        Dim UbicacionInventario As New UbicacionInventario_Class

        UbicacionInventario.Comando = _TransaccionDB.cmd

        UbicacionInventario.Agrega(True)
        If Not UbicacionInventario.Err Then
            UbicacionInventario.IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste
            ' This class is counted with CuentaTotalPorEstadoInventario rather than
            ' PorEstadoInventario as in the product tables.
            Dim CuentaRegistros As Double = UbicacionInventario.CuentaPorCondicion(UbicacionInventario_Class.OpcionCuenta.CuentaTotalPorEstadoInventario)
            If Not UbicacionInventario.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "Total de registros agregados en UbicacionInventario: " & CuentaRegistros.ToString)
            Else
                _Err = UbicacionInventario.Err
                _ErrorStr = UbicacionInventario.ErrorStr
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = UbicacionInventario.Err
            _ErrorStr = UbicacionInventario.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
        End If

        UbicacionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Guards UbicacionProductoInventarioSis: three counts must each be zero, checked in order, and
    ''' the first nonzero count or failed query sets _Err with its own message.
    ''' </summary>
    Private Sub _ValidaUbicacionProductoInventarioSis()
        Dim UbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class
        ' Reused for all three counts; each result is tested before the next query overwrites it.
        Dim CuentaPorCondicion As Double

        ' Rows still listed for a second count (value 2) block the import.
        UbicacionProductoInventarioSis.IDEstadoInventario = EstadoInventario.ListaParaSegundoConteo
        CuentaPorCondicion = UbicacionProductoInventarioSis.CuentaPorCondicion(UbicacionProductoInventarioSis_Class.OpcionCuenta.PorEstadoInventario)
        If Not UbicacionProductoInventarioSis.Err Then
            If CuentaPorCondicion = 0 Then
                ' Only reached when no rows are in state 2; rows with a second count running
                ' (value 6) also block it.
                UbicacionProductoInventarioSis.IDEstadoInventario = EstadoInventario.SegundoConteoEnProceso
                CuentaPorCondicion = UbicacionProductoInventarioSis.CuentaPorCondicion(UbicacionProductoInventarioSis_Class.OpcionCuenta.PorEstadoInventario)
                If Not UbicacionProductoInventarioSis.Err Then
                    If CuentaPorCondicion = 0 Then
                        ' The third count is made with estado 0, and a nonzero result is reported
                        ' with the generic "some inventory process" message.
                        UbicacionProductoInventarioSis.IDEstadoInventario = 0
                        CuentaPorCondicion = UbicacionProductoInventarioSis.CuentaPorCondicion(UbicacionProductoInventarioSis_Class.OpcionCuenta.PorEstadoInventario)
                        If Not UbicacionProductoInventarioSis.Err Then
                            If CuentaPorCondicion = 0 Then
                                ' _Err is set to False only when all three counts return zero.
                                _Err = False
                                _ErrorStr = Nothing
                            Else
                                _Err = True
                                _ErrorStr = "Existen ubicaciones con producto en algun proceso de inventario. Falta terminar el inventario ciclico de estas ubicaciones"
                                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
                            End If
                        Else
                            _Err = UbicacionProductoInventarioSis.Err
                            _ErrorStr = UbicacionProductoInventarioSis.ErrorStr
                            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "Existen ubicaciones con producto en estado de segundo conteo en proceso"
                        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
                    End If
                Else
                    _Err = UbicacionProductoInventarioSis.Err
                    _ErrorStr = UbicacionProductoInventarioSis.ErrorStr
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
                End If
            Else
                _Err = True
                _ErrorStr = "Existen ubicaciones con producto en estado lista de segundo conteo"
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = UbicacionProductoInventarioSis.Err
            _ErrorStr = UbicacionProductoInventarioSis.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
        End If

        UbicacionProductoInventarioSis = Nothing
    End Sub

    ''' <summary>
    ''' Guards UbicacionProductoInventario the same way as the Sis check, but with state 10, then
    ''' 12, then 0.
    ''' </summary>
    Private Sub _ValidaUbicacionProductoInventario()
        Dim UbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim CuentaPorCondicion As Double

        ' Rows already counted and waiting for adjustment (value 10) would mix with the newly
        ' registered rows, so any of them stops the import.
        UbicacionProductoInventario.IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste
        CuentaPorCondicion = UbicacionProductoInventario.CuentaPorCondicion(UbicacionProductoInventario_Class.OpcionCuenta.PorEstadoInventario)
        If Not UbicacionProductoInventario.Err Then
            If CuentaPorCondicion = 0 Then
                ' Rows in AjusteInventarioTerminado (value 12) are also rejected; the message asks
                ' for their cyclic inventory to be initialized first.
                UbicacionProductoInventario.IDEstadoInventario = EstadoInventario.AjusteInventarioTerminado
                CuentaPorCondicion = UbicacionProductoInventario.CuentaPorCondicion(UbicacionProductoInventario_Class.OpcionCuenta.PorEstadoInventario)
                If Not UbicacionProductoInventario.Err Then
                    If CuentaPorCondicion = 0 Then
                        UbicacionProductoInventario.IDEstadoInventario = 0
                        CuentaPorCondicion = UbicacionProductoInventario.CuentaPorCondicion(UbicacionProductoInventario_Class.OpcionCuenta.PorEstadoInventario)
                        If Not UbicacionProductoInventario.Err Then
                            If CuentaPorCondicion = 0 Then
                                _Err = False
                                _ErrorStr = Nothing
                            Else
                                _Err = True
                                _ErrorStr = "Existen ubicaciones con producto en algun proceso de inventario. Falta terminar el inventario ciclico de estas ubicaciones"
                                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
                            End If
                        Else
                            _Err = UbicacionProductoInventario.Err
                            _ErrorStr = UbicacionProductoInventario.ErrorStr
                            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "Existen ubicaciones con producto inventariado. Falta inicializar el inventario ciclico de estas ubicaciones"
                        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
                    End If
                Else
                    _Err = UbicacionProductoInventario.Err
                    _ErrorStr = UbicacionProductoInventario.ErrorStr
                    _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
                End If
            Else
                _Err = True
                _ErrorStr = "Existen ubicaciones con producto en estado inventariado listas para ajuste"
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = UbicacionProductoInventario.Err
            _ErrorStr = UbicacionProductoInventario.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
        End If

        UbicacionProductoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Succeeds only when at least one interface record in state 1 exists, so a run with nothing to
    ''' import stops before any transaction is opened.
    ''' </summary>
    Private Sub _ValidaInventarioCiclicoImportacion()
        Dim InventarioCiclicoImportacion As New InventarioCiclicoImportacion_Class
        Dim CuentaPorCondicion As Double

        InventarioCiclicoImportacion.IDEstadoInterfazCondicion = 1
        ' No Comando is assigned, so this count runs outside the transactions opened later.
        CuentaPorCondicion = InventarioCiclicoImportacion.CuentaPorCondicion(InventarioCiclicoImportacion_Class.OpcionCuenta.PorEstadoInterfaz)
        If Not InventarioCiclicoImportacion.Err Then
            ' Zero is treated as an error so that an empty import is logged, not treated as a
            ' silent success.
            If CuentaPorCondicion > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "No existe inventario ciclico a importar con estado interfaz por migrar"
                _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = InventarioCiclicoImportacion.Err
            _ErrorStr = InventarioCiclicoImportacion.ErrorStr
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
        End If

        InventarioCiclicoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Runs the three checks in order, each only if the previous left _Err False, so _Err holds the
    ''' first failure or False when all pass.
    ''' </summary>
    Private Sub _ControlaValidacionInventarioCiclicoImportacion()
        _ValidaInventarioCiclicoImportacion()
        If Not _Err Then
            _ValidaUbicacionProductoInventario()
            If Not _Err Then
                _ValidaUbicacionProductoInventarioSis()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates, then registers and commits in two transactions; validation failure skips all
    ''' database writes but still writes the closing log line.
    ''' </summary>
    Private Sub _ControlaInventarioCiclicoImportacion()
        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "//Valida importacion inventario ciclico//")
        _ControlaValidacionInventarioCiclicoImportacion()
        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "//Termina validacion importacion inventario ciclico//")

        ' _Err here comes from the last validation that ran, which also overwrites any error left
        ' by the earlier cancellation step.
        If Not _Err Then

            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "//Inicia la Interfaz//")

            ' The main transaction is opened before the three registrations because they all bind
            ' to _TransaccionDB.cmd.
            _TransaccionDB = General_Module.TipoTransaccionDB("strConnSQL")
            ' Records whether the interface transaction was opened, since a failure in the first
            ' three steps leaves _TransaccionDB1 unset.
            Dim TransaccionInterfazAbierta As Boolean = False
            ' The registrations are chained so that a failure leaves the remaining steps unrun and
            ' the main transaction ready for rollback.
            _RegistraUbicacionInventario()
            If Not _Err Then
                _RegistraUbicacionProductoInventario()
                If Not _Err Then
                    _RegistraUbicacionProductoInventarioSis()
                    If Not _Err Then
                        ' The interface transaction is opened only after all location inserts
                        ' succeeded, just before the state-1-to-2 update that needs it.
                        _TransaccionDB1 = General_Module.TipoTransaccionDB("strConnInterfaz")
                        TransaccionInterfazAbierta = True
                        _ModificaInventarioCiclicoImportacion()
                    End If
                End If
            End If

            If Not _Err Then
                ' The main transaction is committed before the interface one, so the records are
                ' marked as imported only after the location data has been committed.
                _Procesa(_TransaccionDB)
                If Not _Err Then
                    _Procesa(_TransaccionDB1)
                Else
                    ' If the main commit fails, the interface update is rolled back as well,
                    ' leaving the records in state 1 for the next run.
                    _Rollback(_TransaccionDB1)
                End If
            Else
                ' This branch is reached when a registration or the interface update failed.
                ' _TransaccionDB1 is open only if all three registrations succeeded.
                _Rollback(_TransaccionDB)
                If TransaccionInterfazAbierta Then
                    _Rollback(_TransaccionDB1)
                End If
            End If

            ' Both fields are cleared so a later call opens new transactions instead of reusing
            ' finished ones.
            _TransaccionDB1 = Nothing
            _TransaccionDB = Nothing

        End If

        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "//Termina la Interfaz//")
    End Sub

    ''' <summary>
    ''' Moves old import records to interface state 9, using a cutoff of _FechaHora minus
    ''' _DiasRegistroAntiguo days; for example, with 30 the cutoff is 30 days before _FechaHora.
    ''' </summary>
    Private Sub _CancelaInventarioCiclicoImportacionAntiguo()
        Dim InventarioCiclicoImportacion As New InventarioCiclicoImportacion_Class

        ' No Comando is assigned, so the cancellation is not part of the transactions opened later
        ' and a later rollback does not undo it.
        InventarioCiclicoImportacion.IDEstadoInterfaz = 9
        InventarioCiclicoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        InventarioCiclicoImportacion.Modifica(InventarioCiclicoImportacion_Class.TipoModificacion.CancelaDoctoAntiguo)
        If Not InventarioCiclicoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioCiclicoImportacion.Err
            _ErrorStr = InventarioCiclicoImportacion.ErrorStr
            ' Only failures are logged here; the caller logs an extra line with the configured day
            ' count.
            _RegistraBitacora(TipoIntercambio.InventarioCiclicoImportacion, "...... " & _ErrorStr)
        End If

        InventarioCiclicoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Separate entry point that resets the log and moves interface records from state 4 to state 9
    ''' through a CondicionEstadoInterfaz update.
    ''' </summary>
    Public Sub IniciaInterfazInventarioCiclicoImportacion()
        Dim InventarioCiclicoImportacion As New InventarioCiclicoImportacion_Class

        _InicializaBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion)

        InventarioCiclicoImportacion.IDEstadoInterfaz = 9
        InventarioCiclicoImportacion.IDEstadoInterfazCondicion = 4
        InventarioCiclicoImportacion.Modifica(InventarioCiclicoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        ' Unlike the other steps, a failure here only sets _Err and _ErrorStr and writes nothing
        ' to the log.
        If Not InventarioCiclicoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioCiclicoImportacion.Err
            _ErrorStr = InventarioCiclicoImportacion.ErrorStr
        End If

        InventarioCiclicoImportacion = Nothing
    End Sub

    ''' <summary>
    ''' Main entry point: loads configuration, cancels old records, then runs validation and import.
    ''' </summary>
    Public Sub InventarioCiclicoImportacion()
        Dim NombreInterfaz As String

        ' The InterfazConfig key must exist in appSettings, because GetValues returns Nothing for
        ' a missing key and the GetValue(0) call would then throw.
        NombreInterfaz = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)

        _InicializaBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion)

        ' The number of days read here drives the cancellation cutoff and is echoed in the error
        ' log line below.
        _DiasRegistroAntiguo = _ValorConfiguracionInterfaz("RestaDiasRegistroAntiguo", InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion)

        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "//Cancela inventario ciclico antiguo//")
        _CancelaInventarioCiclicoImportacionAntiguo()
        _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "//Termina cancela inventario ciclico antiguo//")
        ' A cancellation failure is only logged; the import below still runs, and its validation
        ' overwrites _Err.
        If _Err Then
            _RegistraBitacora(InterfazComun_Class.TipoIntercambio.InventarioCiclicoImportacion, "...... Error, no se realizo la cancelacion de inventarios ciclico antiguos de " & _DiasRegistroAntiguo & " dias del dia de hoy hacia atras")
        End If

        ' Always called, so each run attempts the import whatever the result of the cancellation
        ' step.
        _ControlaInventarioCiclicoImportacion()
    End Sub

End Class
