''' <summary>
''' Runs the warehouse inventory export as database steps that share one transaction object.
''' InventarioBodegaExportacion opens the transaction, clears the export table through
''' _InicializaInventarioBodegaExportacion and reloads it through
''' _RegistraInventarioBodegaExportacion. It then passes the transaction to _Procesa, or to
''' _Rollback if a step failed. Each step reports through the inherited _Err and _ErrorStr fields,
''' and later steps run only while _Err is False, so the helpers depend on this order and on
''' _TransaccionDB being set first. IniciaInterfazInventarioBodegaExportacion is a separate public
''' entry that resets the interface state and writes no log entry.
''' </summary>
Public Class InterfazInventarioBodegaExportacion_Class
    Inherits InterfazComun_Class

    '****************************************************************************************************
    'Interfaz exportación del Inventario Bodega
    '****************************************************************************************************
    'Registra Inventario Bodega
    Private Sub _RegistraInventarioBodegaExportacion()
        Dim _InventarioBodegaExportacion As New InventarioBodegaExportacion_Class
        ' Binding to the transaction's command keeps the insert and the following count inside the
        ' same transaction as the earlier delete.
        _InventarioBodegaExportacion.Comando = _TransaccionDB.cmd
        ' Every row inserted by Agrega carries quality state "A".
        _InventarioBodegaExportacion.IDEstadoCalidad = "A"
        _InventarioBodegaExportacion.Agrega()
        If Not _InventarioBodegaExportacion.Err Then
            ' This counts every row after the insert, not only new ones, so the logged "added"
            ' figure equals the rows added only when the earlier delete left the table empty.
            Dim _Temp1 As Long = CLng(_InventarioBodegaExportacion.CuentaPorCondicion(InventarioBodegaExportacion_Class.OpcionCuenta.CuentaTodo))
            If Not _InventarioBodegaExportacion.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "Total de registros agregados: " & _Temp1.ToString)
            Else
                _Err = _InventarioBodegaExportacion.Err
                _ErrorStr = _InventarioBodegaExportacion.ErrorStr
                _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = _InventarioBodegaExportacion.Err
            _ErrorStr = _InventarioBodegaExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "...... " & _ErrorStr)
        End If
        _InventarioBodegaExportacion = Nothing
    End Sub

    '***********************************
    'Inicializa Inventario Bodega
    Private Sub _InicializaInventarioBodegaExportacion()
        Dim _InventarioBodegaExportacion As New InventarioBodegaExportacion_Class
        _InventarioBodegaExportacion.Comando = _TransaccionDB.cmd
        ' The count is taken before deleting so the log can report how many rows the delete
        ' removed. If the count fails, the delete is skipped and the error is passed on.
        Dim _Temp As Long = CLng(_InventarioBodegaExportacion.CuentaPorCondicion(InventarioBodegaExportacion_Class.OpcionCuenta.CuentaTodo))
        If Not _InventarioBodegaExportacion.Err Then
            _InventarioBodegaExportacion.Elimina(InventarioBodegaExportacion_Class.TipoEliminacion.CondicionCompleto)
            If Not _InventarioBodegaExportacion.Err Then
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "Total de registros eliminados: " & _Temp.ToString)
            Else
                _Err = _InventarioBodegaExportacion.Err
                _ErrorStr = _InventarioBodegaExportacion.ErrorStr
                _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = _InventarioBodegaExportacion.Err
            _ErrorStr = _InventarioBodegaExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "...... " & _ErrorStr)
        End If
        _InventarioBodegaExportacion = Nothing
    End Sub

    '****************************************************
    'Inicializa estado de la Interfaz Inventario Bodega
    Public Sub IniciaInterfazInventarioBodegaExportacion()

        ' No Comando is assigned, so this update does not use _TransaccionDB and does not depend
        ' on the export run having opened it.
        Dim _InventarioBodegaExportacion As New InventarioBodegaExportacion_Class
        ' Rows whose interface state equals the condition value 4 are set to 1. The result only
        ' updates _Err and _ErrorStr.
        _InventarioBodegaExportacion.IDEstadoInterfaz = 1
        _InventarioBodegaExportacion.IDEstadoInterfazCondicion = 4
        _InventarioBodegaExportacion.Modifica(InventarioBodegaExportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not _InventarioBodegaExportacion.Err Then
            _Err = False
            _ErrorStr = Nothing

        Else
            _Err = _InventarioBodegaExportacion.Err
            _ErrorStr = _InventarioBodegaExportacion.ErrorStr

        End If
    End Sub

    '****************************************************
    'Ejecuta la Interfaz Inventario Bodega
    Public Sub InventarioBodegaExportacion()
        'Definición de la tansacciones a la BD
        _TransaccionDB = TipoTransaccionDB("strConnInterfaz")
        ' Start and end markers around each step show in the log where a failed run stopped.
        _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "//Elimina inventario bodega//")

        'Inicializa inventario bodega
        _InicializaInventarioBodegaExportacion()
        _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "//Termina Elimina inventario bodega//")

        'Registra inventario bodega
        If Not _Err Then
            _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "//Inicia la Interfaz//")
            _RegistraInventarioBodegaExportacion()
            _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "//Termina la Interfaz//")
        End If

        'Procesamiento de la información
        If Not _Err Then
            'Procesa...
            _Procesa(_TransaccionDB)
            ' The "Exportado" entry is written only when _Procesa leaves _Err False.
            If Not _Err Then
                _RegistraBitacora(TipoIntercambio.InventarioBodegaExportacion, "---> Exportado")
            End If
        Else
            ' This branch is reached when either the clearing or the loading step set _Err, so
            ' neither _Procesa nor the "Exportado" log entry runs.
            _Rollback(_TransaccionDB)
        End If

        'Variables de la clase--------------------------------------
        '----------------------------------------------------------------------------------
        _TransaccionDB = Nothing
        '----------------------------------------------------------------------------------
    End Sub
End Class
