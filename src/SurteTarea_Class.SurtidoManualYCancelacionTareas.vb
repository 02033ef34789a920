' Registers product picked by hand at the dock, cancels and confirms the cancellation of picking
' tasks, moves shipment details between states, and places a picked set on a dock location or bay.
' The methods share the class error state (_Err and _ErrorStr, read back through Err) and the
' _Tarea field, and most steps run only while Err is still false, so one failure stops the writes
' that follow. Methods that open their own transaction with TipoTransaccionDB end with Procesa
' when Err is false and with Rollback otherwise. Overloads that receive a transaction only attach
' their commands to its Cmd and leave the commit to the caller. _ConfirmacionCancelacionTareas
' runs its two confirmation passes in a fixed order.
Imports LORSANIX.General_Module
Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class

#Region "Registro de Surtido Manual"

    ''' <summary>
    ''' Loads the exit detail, then the product's picking criterion. It checks the quantity against
    ''' what is still pending, creates the master label and registers the picking, all inside one
    ''' transaction that is committed or rolled back at the end. If Err is already true on entry,
    ''' every step is skipped and the transaction is rolled back.
    ''' </summary>
    Private Sub _RegistraSurtidoManual(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Long, ByVal _IDSubDetalleSalida As Long, ByVal _CantidadSurtida As Double, ByVal _IDUsuario As String, ByVal _IDRol As Integer)
        '*************************************************************************************************
        'Fecha: 09 junio 2011
        'Proposito: Registrar el producto que se armo directamente en el anden
        '*************************************************************************************************
        Dim _DetalleSalida As New DetalleSalida_Class
        ' The criterion is looked up by the detail's company and product. Its Pesar flag and
        ' PorcentajeSurtidoAdicional decide whether picking past the pending quantity is allowed.
        Dim _CriterioSurtido As New CriterioSurtido_Class
        Dim _TransaccionDB As Object
        Dim _CantidadPendiente, _PorcentajeSurtidoAdicional As Double

        ' The transaction is opened before the detail is loaded and is passed to
        ' _CargaDetalleSalida. Every path below ends in exactly one Procesa or Rollback on it.
        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        Call _CargaDetalleSalida(_DetalleSalida, _IDDocumentoSalida, _IDDetalleSalida, _IDSubDetalleSalida, _TransaccionDB)
        If Not Err Then
            _CriterioSurtido.IDCompania = _DetalleSalida.IDCompania
            _CriterioSurtido.IDProducto = _DetalleSalida.IDProducto
            _CriterioSurtido.SeleccionaProceso()
            ' The criterion's own error is copied into the class state so that the later Err
            ' checks stop the process.
            If _CriterioSurtido.Err Then
                _Err = _CriterioSurtido.Err
                _ErrorStr = _CriterioSurtido.ErrorStr
            End If
        End If
        If Not Err Then
            ' Pending is worked out from the assigned quantity when there is one, and from the
            ' required quantity otherwise. For example, required 10, assigned 0 and picked 4 gives
            ' pending 6, while required 10, assigned 8 and picked 4 gives pending 4.
            If _DetalleSalida.CantidadAsignada = 0 Then
                _CantidadPendiente = _DetalleSalida.CantidadRequerida - _DetalleSalida.CantidadSurtida
            Else
                _CantidadPendiente = _DetalleSalida.CantidadAsignada - _DetalleSalida.CantidadSurtida
            End If
            ' A quantity equal to or below pending is accepted without consulting the criterion.
            ' Only an excess goes through the checks below.
            If _CantidadSurtida > _CantidadPendiente Then
                ' When Pesar is exactly "NO", any excess is rejected. Every other value falls
                ' through to the percentage tolerance.
                If _CriterioSurtido.Pesar = "NO" Then
                    _Err = True
                    _ErrorStr = "No se puede surtir mas de la cantidad requerida o asignada para el detalle de salida "
                    _ErrorStr += " IDDocumentoSalida,IDDetalleSalida,IDSubdetalleSalida "
                    _ErrorStr += _IDDocumentoSalida & "," & _IDDetalleSalida.ToString & "," & _IDSubDetalleSalida.ToString
                Else
                    ' The tolerance is a percentage of the required quantity, not of the pending
                    ' one, rounded to nDECIMALES. For example, required 100 at 5 percent gives a
                    ' tolerance of 5; with pending 6, picking 10 is an excess of 4 and is
                    ' accepted, while picking 12 is an excess of 6 and is rejected.
                    _PorcentajeSurtidoAdicional = Math.Round(_DetalleSalida.CantidadRequerida * _CriterioSurtido.PorcentajeSurtidoAdicional / 100, nDECIMALES)
                    ' The excess is rounded to the same decimals as the tolerance, so leftover
                    ' floating point error cannot push an excess that sits exactly at the limit
                    ' past it.
                    If Math.Round(_CantidadSurtida - _CantidadPendiente, nDECIMALES) > _PorcentajeSurtidoAdicional Then
                        _Err = True
                        _ErrorStr = "No se permite surtir mas del porcentaje definido en criterio de surtido para el producto  "
                    End If
                End If
            End If
        End If
        If Not Err Then
            ' The master label is generated into the EtiquetaMaestra property before the picking
            ' is registered. A failure here prevents the registration and leads to the rollback
            ' below.
            _GeneraEtiquetaMaestra(_IDDocumentoSalida, EtiquetaMaestra)
            If Not Err Then
                ' Picking data is reset to a fresh instance, and the caller's user and role are
                ' stored on the class, before the detail registration runs.
                DatosSurtido = New DatosSurtido_Class
                IDUsuario = _IDUsuario
                IDRol = _IDRol
                ' The Pesar flag from the criterion is passed on with the detail, the quantity and
                ' the open transaction.
                _RegistraSurtidoManualDetSal(_DetalleSalida, _CantidadSurtida, _CriterioSurtido.Pesar, _TransaccionDB)
            End If
        End If
        ' This is the only commit point. It commits only when loading, validation, label
        ' generation and registration all left Err false.
        If Not Err Then
            Call Procesa(_TransaccionDB)
        Else
            Call Rollback(_TransaccionDB)
        End If
        _DetalleSalida = Nothing
        _CriterioSurtido = Nothing
    End Sub

#End Region

#Region "Dessasignanación por cancelacion del embarque o de un detalle del embarque"

    ''' <summary>
    ''' Uses its own transaction to cancel the task already loaded in the shared _Tarea field and
    ''' the given task detail, setting both to state 13. The task row is updated first and the
    ''' detail second. A failure in either rolls back both, so the two rows never end up in
    ''' different states. _Tarea must have been loaded beforehand, as _CancelaTarea does.
    ''' </summary>
    Private Sub _PreparaCancelacionTareaDesasignacion(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class)
        '*************************************************************************************************
        'Fecha: 05 junio 2011
        'Proposito: Cancelar las tareas de surtido que se han provocado por una desasinación debido 
        '*************************************************************************************************
        Dim _TransaccionDB As Object
        Dim _IDEstadoTarea As Integer = 13  'Estado de cancelada por decision operativa

        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        ' Both Modifica calls use this transaction's command, which lets a failure in the detail
        ' update undo the task update.
        _Tarea.Comando = _TransaccionDB.cmd
        'Cambiamos el estado de la tarea pendiente a cancelada
        _Tarea.IDEstadoTarea = _IDEstadoTarea
        ' The message is stored along with the state change of the task.
        _Tarea.Mensaje = "La tarea va a ser cancelada por decisión operativa"
        _Tarea.Modifica()
        If Not _Tarea.Err Then
            'Cambiamos el estado del detalle de la tarea a cancelada
            _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
            _DetalleTareaSurtido.IDEstadoTarea = _IDEstadoTarea
            _DetalleTareaSurtido.Modifica()
            If Not _DetalleTareaSurtido.Err Then
                ' Even when both updates succeed, an error already present in the class state
                ' causes a rollback instead of a commit.
                If Not Err Then
                    Call Procesa(_TransaccionDB)
                Else
                    Call Rollback(_TransaccionDB)
                End If
            Else
                ' The detail's error text replaces the class error, and the rollback also undoes
                ' the task update that already succeeded.
                _Err = True
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
                Call Rollback(_TransaccionDB)
            End If
        Else
            _Err = True
            _ErrorStr = _Tarea.ErrorStr
            Call Rollback(_TransaccionDB)
        End If
    End Sub

    ''' <summary>
    ''' Performs the same two updates as the other overload, but on the caller's transaction, and
    ''' never commits or rolls back. The caller must check Err and finish the transaction itself.
    ''' </summary>
    Private Sub _PreparaCancelacionTareaDesasignacion(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _TransaccionDB As Object)
        '*************************************************************************************************
        'Fecha: 05 junio 2011
        'Proposito: Cancelar las tareas de surtido que se han provocado por una desasinación debido 
        '*************************************************************************************************
        Dim _IDEstadoTarea As Integer = 13  'Estado de cancelada por decision operativa

        _Tarea.Comando = _TransaccionDB.cmd
        'Cambiamos el estado de la tarea pendiente a cancelada
        _Tarea.IDEstadoTarea = _IDEstadoTarea
        _Tarea.Mensaje = "La tarea va a ser cancelada por decisión operativa"
        _Tarea.Modifica()
        If Not _Tarea.Err Then
            'Cambiamos el estado del detalle de la tarea a cancelada
            _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
            _DetalleTareaSurtido.IDEstadoTarea = _IDEstadoTarea
            _DetalleTareaSurtido.Modifica()
            ' Only the error is recorded here. The task update stays pending in the caller's
            ' transaction until the caller decides what to do with it.
            If _DetalleTareaSurtido.Err Then
                _Err = True
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _Tarea.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Loads the task into the shared _Tarea field by its ID, then the task detail by the same ID,
    ''' and hands both to the overload that works on the caller's transaction. A failure to load
    ''' either one copies that object's error and cancels nothing.
    ''' </summary>
    Private Sub _CancelaTarea(ByVal _IDTarea As String, ByVal _TransaccionDB As Object)
        '*************************************************************************************************
        'Fecha: 05 junio 2011
        'Proposito: Cancelar las tareas de surtido que se han provocado por una desasinación debido 
        '*************************************************************************************************
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        ' Loading overwrites whatever task _Tarea held before, and that loaded task is the one the
        ' cancellation then modifies.
        _Tarea.IDTarea = _IDTarea
        _Tarea.SeleccionaProceso()
        If Not _Tarea.Err Then
            _DetalleTareaSurtido.IDTarea = _IDTarea
            _DetalleTareaSurtido.SeleccionaProceso()
            If Not _DetalleTareaSurtido.Err Then
                ' The transaction argument selects the overload that neither commits nor rolls
                ' back.
                _PreparaCancelacionTareaDesasignacion(_DetalleTareaSurtido, _TransaccionDB)
            Else
                _Err = _DetalleTareaSurtido.Err
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
            End If
        Else
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If
        _DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Follows the same lookup path as the overload above, but delegates to the version that opens
    ''' and finishes its own transaction. Each call is therefore committed on its own.
    ''' </summary>
    Private Sub _CancelaTarea(ByVal _IDTarea As String)
        '*************************************************************************************************
        'Fecha: 29 mayo
        'Proposito: Cancelar las tareas de surtido que se han provocado por una desasinación debido 
        '           a atender un pedido o un embarque especial, o por el proceso de cancelación de
        '           un embarque.
        '*************************************************************************************************
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        _Tarea.IDTarea = _IDTarea
        _Tarea.SeleccionaProceso()
        If Not _Tarea.Err Then
            _DetalleTareaSurtido.IDTarea = _IDTarea
            _DetalleTareaSurtido.SeleccionaProceso()
            If Not _DetalleTareaSurtido.Err Then
                _PreparaCancelacionTareaDesasignacion(_DetalleTareaSurtido)
            Else
                _Err = _DetalleTareaSurtido.Err
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
            End If
        Else
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If
        _DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Decides the picking and shipment state of one shipment detail from two task counts and from
    ''' the number of records still waiting to be placed on the dock. When the two counts match and
    ''' nothing is left to place, both states become 6. Otherwise the picking state becomes 5 and
    ''' the shipment state 4. A detail with no tasks is treated as an error. For example, 4 and 4
    ''' with nothing to place gives 6, while 4 and 3 gives 5 and 4.
    ''' </summary>
    Private Sub _VerificaEstadoEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Long)
        '*************************************************************************************************
        'Fecha: 01 junio 2011
        'Proposito: Verificar si el estado del embarque debe cambiar a surtido completo
        '*************************************************************************************************
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _Pendientes, _Completados As Integer

        _DetalleTareaSurtido.IDEmbarque = _IDEmbarque
        _DetalleTareaSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
        _Pendientes = _DetalleTareaSurtido.TotalTareasEmbarque()
        _Completados = _DetalleTareaSurtido.TotalTareasEmbarqueCanTer()

        _RegistroSurtido.IDEmbarque = _IDEmbarque
        _RegistroSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
        ' A nonzero count of records waiting for the dock keeps the detail out of state 6, even
        ' when every task is counted in the second total.
        Dim _CantidadUbicacion As Integer = _RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)
        ' With zero tasks, nothing is loaded or written and a generic validation error is raised.
        If _Pendientes > 0 Then
            _DetalleEmbarque.IDEmbarque = _DetalleTareaSurtido.IDEmbarque
            _DetalleEmbarque.IDDetalleEmbarque = _DetalleTareaSurtido.IDDetalleEmbarque
            _DetalleEmbarque.SeleccionaProceso()
            If Not _DetalleEmbarque.Err Then
                'El surtido de todos los productos del embarque se ha completado
                If _Pendientes = _Completados And _CantidadUbicacion = 0 Then
                    _DetalleEmbarque.IDEstadoEmbarque = 6
                    _DetalleEmbarque.IDEstadoSurtido = 6
                    'Verificamos si el embarque tiene cargue de camion
                    If _DetalleEmbarque.CargaCamion = "SI" Then
                        'Verificamos si hay registros sin cargar
                        If _RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.SinCargarParaEmbarque) = 0 Then
                            ' If records remain that have not been loaded, the load state is left
                            ' as it was loaded.
                            _DetalleEmbarque.IDEstadoCarga = 3  'Carga Completa
                        End If
                    End If
                Else
                    ' This branch also runs when the two counts match but records are still
                    ' waiting to be placed on the dock.
                    _DetalleEmbarque.IDEstadoSurtido = 5
                    _DetalleEmbarque.IDEstadoEmbarque = 4
                End If
                ' Comando is not assigned in this method, so this write is not tied to any
                ' transaction opened by the callers shown here.
                _DetalleEmbarque.Modifica()
                If _DetalleEmbarque.Err Then
                    _Err = _DetalleEmbarque.Err
                    _ErrorStr = _DetalleEmbarque.ErrorStr
                End If
            Else
                _Err = _DetalleEmbarque.Err
                _ErrorStr = _DetalleEmbarque.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = "Ocurrio un error en la validación de los estados del embarque"
        End If
        _DetalleEmbarque = Nothing
        _DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Applies the same counts and state rules as _VerificaEstadoEmbarque, step for step. A change
    ''' to one of these rules needs to be made in both methods to keep them in agreement.
    ''' </summary>
    Private Sub _VerificaEstadoEmbarqueEmpaque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Long)
        '*************************************************************************************************
        'Fecha: 01 junio 2011
        'Proposito: Verificar si el estado del embarque debe cambiar a surtido completo
        '*************************************************************************************************
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _Pendientes, _Completados As Integer

        _DetalleTareaSurtido.IDEmbarque = _IDEmbarque
        _DetalleTareaSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
        _Pendientes = _DetalleTareaSurtido.TotalTareasEmbarque()
        _Completados = _DetalleTareaSurtido.TotalTareasEmbarqueCanTer()

        _RegistroSurtido.IDEmbarque = _IDEmbarque
        _RegistroSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
        Dim _CantidadUbicacion As Integer = _RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)
        If _Pendientes > 0 Then
            _DetalleEmbarque.IDEmbarque = _DetalleTareaSurtido.IDEmbarque
            _DetalleEmbarque.IDDetalleEmbarque = _DetalleTareaSurtido.IDDetalleEmbarque
            _DetalleEmbarque.SeleccionaProceso()
            If Not _DetalleEmbarque.Err Then
                'El surtido de todos los productos del embarque se ha completado
                If _Pendientes = _Completados And _CantidadUbicacion = 0 Then
                    _DetalleEmbarque.IDEstadoEmbarque = 6
                    _DetalleEmbarque.IDEstadoSurtido = 6
                    'Verificamos si el embarque tiene cargue de camion
                    If _DetalleEmbarque.CargaCamion = "SI" Then
                        'Verificamos si hay registros sin cargar
                        If _RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.SinCargarParaEmbarque) = 0 Then
                            _DetalleEmbarque.IDEstadoCarga = 3  'Carga Completa
                        End If
                    End If
                Else
                    _DetalleEmbarque.IDEstadoSurtido = 5
                    _DetalleEmbarque.IDEstadoEmbarque = 4
                End If
                _DetalleEmbarque.Modifica()
                If _DetalleEmbarque.Err Then
                    _Err = _DetalleEmbarque.Err
                    _ErrorStr = _DetalleEmbarque.ErrorStr
                End If
            Else
                _Err = _DetalleEmbarque.Err
                _ErrorStr = _DetalleEmbarque.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = "Ocurrio un error en la validación de los estados del embarque"
        End If
        _DetalleEmbarque = Nothing
        _DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Moves all tasks of one shipment detail, and then their task details, to confirmed
    ''' cancellation, using the caller's transaction. On failure only the _Err flag is raised. The
    ''' caller decides whether to commit or roll back.
    ''' </summary>
    Private Sub _ConfirmaCancelacionTareasEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Long, ByVal _TransaccionDB As Object)
        '*************************************************************************************************
        'Fecha: 31 mayo 2011
        'Proposito: Cancelar las tareas de un detalle de embarque que est? en confirmaci?n de cancelado
        '*************************************************************************************************
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class

        ' The filter is set by shipment and shipment detail rather than by task ID, so the update
        ' applies to the tasks of that detail in the ConfirmaCancelacion mode.
        _Tarea.Comando = _TransaccionDB.Cmd
        _Tarea.IDEmbarque = _IDEmbarque
        _Tarea.IDDetalleEmbarque = _IDDetalleEmbarque
        _Tarea.Modifica(LORSANIX.Tarea_Class.TipoModificacion.ConfirmaCancelacion)
        If Not _Tarea.Err Then
            _DetalleTareaSurtido.IDEmbarque = _IDEmbarque
            _DetalleTareaSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
            _DetalleTareaSurtido.Comando = _TransaccionDB.Cmd
            _DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.ConfirmaCancelacion)
            If _DetalleTareaSurtido.Err Then
                _Err = True
            End If
        Else
            _Err = True
        End If
        _DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Runs the TareasConfirmarCancelacion update on the task headers and then on the task details,
    ''' with no filter set in this method, inside its own transaction. Both updates are committed
    ''' together or rolled back together.
    ''' </summary>
    Private Sub _ConfirmaCancelacionTodasLasTareas()
        '*************************************************************************************************
        'Fecha: 02 junio 2011
        'Proposito: Cancelar todas las tareas que no tienen surtido en un embarque que se esta confirmando
        '           su cancelacion
        '*************************************************************************************************

        Dim _TransaccionDB As Object
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        _TransaccionDB = TipoTransaccionDB("strConnSQL")

        ' The task update runs first. The detail update is attempted only if the task update
        ' succeeded.
        _Tarea.Comando = _TransaccionDB.Cmd
        _Tarea.Modifica(Tarea_Class.TipoModificacion.TareasConfirmarCancelacion)
        If Not _Tarea.Err Then
            _DetalleTareaSurtido.Comando = _TransaccionDB.Cmd
            _DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.TareasConfirmarCancelacion)
            If _DetalleTareaSurtido.Err Then
                _Err = True
            End If
        Else
            _Err = True
        End If
        If Not Err Then
            Call Procesa(_TransaccionDB)
        Else
            Call Rollback(_TransaccionDB)
        End If
        _DetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Loads one shipment detail and sets its shipment and picking states to 6. When it has truck
    ''' loading, it also sets load state 3, without checking for records that have not been loaded.
    ''' The write goes on the caller's transaction.
    ''' </summary>
    Private Sub _ActualizaEstadosEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Long, ByVal _TransaccionDB As Object)
        '*************************************************************************************************
        'Fecha: 02 junio 2011
        'Proposito: Pasar los estados del detalle de embarque a cancelado
        '*************************************************************************************************
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        _DetalleEmbarque.IDEmbarque = _IDEmbarque
        _DetalleEmbarque.IDDetalleEmbarque = _IDDetalleEmbarque
        _DetalleEmbarque.SeleccionaProceso()
        If Not _DetalleEmbarque.Err Then
            _DetalleEmbarque.IDEstadoEmbarque = 6
            _DetalleEmbarque.IDEstadoSurtido = 6
            'Verificamos si el embarque tiene cargue de camion
            If _DetalleEmbarque.CargaCamion = "SI" Then
                _DetalleEmbarque.IDEstadoCarga = 3  'Carga Completa
            End If
            ' Comando is assigned only after the read, so only the update is tied to the caller's
            ' transaction.
            _DetalleEmbarque.Comando = _TransaccionDB.Cmd
            _DetalleEmbarque.Modifica()
            If _DetalleEmbarque.Err Then
                _Err = _DetalleEmbarque.Err
                _ErrorStr = _DetalleEmbarque.ErrorStr
            End If
        Else
            _Err = _DetalleEmbarque.Err
            _ErrorStr = _DetalleEmbarque.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Lists shipment details awaiting cancellation confirmation. For each one whose total task
    ''' count equals its count of tasks awaiting confirmation, it confirms the cancellation and
    ''' closes the detail's states. Each qualifying detail gets its own transaction, so details
    ''' committed earlier stay committed if a later one fails.
    ''' </summary>
    Private Sub _ConfirmaCancelacionTareasTodoCancelado()
        '*************************************************************************************************
        'Fecha: 02 junio 2011
        'Proposito: Buscar los detalles de embarque que estan en confirmación de cancelación y que se han
        '           cancelado todos sus pedidos
        '*************************************************************************************************
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim _DS As DataSet
        Dim _DT As DataTable
        Dim _TransaccionDB As Object

        Try
            _DS = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.EmbarqueConfirmarCancelacion)
            If Not _DetalleTareaSurtido.Err Then
                _DT = _DS.Tables(0)
                If _DT.Rows.Count > 0 Then
                    ' When an error is already set on entry, for example left by the first pass of
                    ' _ConfirmacionCancelacionTareas, the loop does not run at all.
                    If Not Err Then
                        Dim _DR As DataRow
                        Dim _CantidadTareas, _CantidadTareasCan As Double
                        For i As Integer = 0 To _DT.Rows.Count - 1
                            _DR = _DT.Rows(i)
                            ' One DetalleTareaSurtido instance is reused for every row. Its
                            ' shipment IDs are overwritten each iteration and then read back for
                            ' the counts and the calls.
                            _DetalleTareaSurtido.IDEmbarque = _DR.Item("IDEmbarque")
                            _DetalleTareaSurtido.IDDetalleEmbarque = _DR.Item("IDDetalleEmbarque")
                            _CantidadTareas = _DetalleTareaSurtido.TotalTareasEmbarque()
                            _CantidadTareasCan = _DetalleTareaSurtido.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaTareasConfirmaCancelacion)
                            ' All three conditions must hold. For example, 3 tasks with 3 awaiting
                            ' confirmation qualifies; 3 with 2 does not; 0 with 0 is skipped
                            ' because both counts must be nonzero.
                            If _CantidadTareas <> 0 And _
                               _CantidadTareasCan <> 0 And _
                               _CantidadTareas = _CantidadTareasCan Then
                                'Pasamos las tareas a cancelado
                                _TransaccionDB = TipoTransaccionDB("strConnSQL")
                                ' A new transaction is opened just before this call, for this row
                                ' only. The task confirmation and the state update below are
                                ' committed or rolled back together.
                                Call _ConfirmaCancelacionTareasEmbarque(_DetalleTareaSurtido.IDEmbarque, _DetalleTareaSurtido.IDDetalleEmbarque, _TransaccionDB)
                                ' Err is never cleared inside the loop. After one failure, every
                                ' later qualifying row is rolled back.
                                If Not Err Then
                                    Call _ActualizaEstadosEmbarque(_DetalleTareaSurtido.IDEmbarque, _DetalleTareaSurtido.IDDetalleEmbarque, _TransaccionDB)
                                    If Not Err Then
                                        Call Procesa(_TransaccionDB)
                                    Else
                                        Call Rollback(_TransaccionDB)
                                    End If
                                Else
                                    Call Rollback(_TransaccionDB)
                                End If
                            End If
                        Next
                    End If
                End If
            Else
                _Err = _DetalleTareaSurtido.Err
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
            End If
        Catch ex As Exception
            ' Any exception is turned into the class error with its message, so callers see it
            ' through Err like any other failure.
            _Err = True
            _ErrorStr = ex.Message
        Finally
            _DetalleTareaSurtido = Nothing
        End Try
        ' The dataset and table are released after the Try block, whether or not an exception
        ' occurred.
        If Not _DS Is Nothing Then
            _DS.Dispose()
            _DS = Nothing
        End If
        If Not _DT Is Nothing Then
            _DT.Dispose()
            _DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads the task details awaiting cancellation confirmation. When there are any, it confirms
    ''' all such tasks at once in their own transaction. It then re-checks the shipment state of
    ''' each detail in the list it read earlier. If nothing is pending, nothing is written.
    ''' </summary>
    Private Sub _ConfirmaCancelacionTareasConSurtido()
        '*************************************************************************************************
        'Fecha: 02 junio 2011
        'Proposito: Buscar los detalles de las tareas que el pickeador u operario requieren confirmar su
        '           cancelación
        '*************************************************************************************************
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim _DS As DataSet
        Dim _DT As DataTable

        Try
            _DS = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasConfirmarCancelacion)
            If Not _DetalleTareaSurtido.Err Then
                _DT = _DS.Tables(0)
                If _DT.Rows.Count > 0 Then
                    'Confirmamos las cancelaciones de las tareas de surtido que no tienen surtido
                    Call _ConfirmaCancelacionTodasLasTareas()
                    If Not Err Then
                        'Recorremos todos los detalles de tareas que estan confirmando su cancelación y
                        'verificamos si el embarque que las contiene han cambiado los estado a surtido
                        'completo.
                        Dim _DR As DataRow
                        For i As Integer = 0 To _DT.Rows.Count - 1
                            _DR = _DT.Rows(i)
                            ' Each state check writes on its own. The loop does not stop on Err,
                            ' so later rows are still checked after one of them fails.
                            Call _VerificaEstadoEmbarque(_DR("IDEmbarque"), _DR("IDDetalleEmbarque"))
                        Next
                    End If
                End If
            Else
                _Err = _DetalleTareaSurtido.Err
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        Finally
            _DetalleTareaSurtido = Nothing
        End Try
        If Not _DS Is Nothing Then
            _DS.Dispose()
            _DS = Nothing
        End If
        If Not _DT Is Nothing Then
            _DT.Dispose()
            _DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The order matters. The tasks awaiting confirmation are confirmed and their shipments
    ''' re-evaluated first. Only then are the fully cancelled shipment details closed, and that
    ''' second pass skips its loop if the first one left Err set.
    ''' </summary>
    Private Sub _ConfirmacionCancelacionTareas()
        '*************************************************************************************************
        'Fecha: 02 junio 2011
        'Proposito: Confirmacion de cancelación de las tareas que no tienen surtido y ls tareas que ya 
        '           se han surtido pero que su embarque se encuentra en confirmación, esto por opción o por
        '           que su pedido se cancelo.
        '*************************************************************************************************
        Call _ConfirmaCancelacionTareasConSurtido()
        ' This runs even after a failure in the first pass, but its loop is skipped while Err is
        ' true.
        Call _ConfirmaCancelacionTareasTodoCancelado()
    End Sub

#End Region

#Region "UbicaSurtidoEnAnden"

    ''' <summary>
    ''' Returns True only when the given set matches the picking task. The checks run in a fixed
    ''' order: warehouse, company, product and quality, then container type, packing, lot, quantity,
    ''' and finally the set's current task. Each check runs only if the earlier ones passed, so
    ''' _ErrorStr holds the message of the first failure. A mismatch returns False without setting
    ''' _Err. A failed lookup sets both.
    ''' </summary>
    Private Function _ValidaConjuntoSurtido(ByVal _IDTarea As String, ByVal _IDConjunto As String) As Boolean
        '*************************************************************************************************
        'Fecha: 16 septiembe 2011
        'Proposito: Validar que el conjunto indicado para el surtido sea el correcto
        '*************************************************************************************************
        Dim _Conjunto As New Conjunto_Class
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        ' The result starts as True and each check can only switch it to False.
        _ValidaConjuntoSurtido = True

        _DetalleTareaSurtido.IDTarea = _IDTarea
        _DetalleTareaSurtido.SeleccionaProceso()
        If Not _DetalleTareaSurtido.Err Then
            _Conjunto.IDConjunto = _IDConjunto
            _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If Not _Conjunto.Err Then
                ' Or evaluates all four comparisons. A difference in any one of them fails the
                ' check.
                If _DetalleTareaSurtido.IDBodega <> _Conjunto.IDBodega Or _
                  _DetalleTareaSurtido.IDCompania <> _Conjunto.IDCompania Or _
                  _DetalleTareaSurtido.IDProducto <> _Conjunto.IDProducto Or _
                  _DetalleTareaSurtido.IDEstadoCalidad <> _Conjunto.IDEstadoCalidad Then
                    _ValidaConjuntoSurtido = False
                    _ErrorStr = "El conjunto indicado no coincide con la bodega, la compañia, el producto, estado de calidad,"
                    _ErrorStr += " o ubicación indicados para el surtido "
                End If
                If _ValidaConjuntoSurtido Then
                    ' A container type of 0 on the task means any container type is accepted.
                    If _DetalleTareaSurtido.IDTipoContenedor <> 0 Then
                        _ValidaConjuntoSurtido = _DetalleTareaSurtido.IDTipoContenedor = _Conjunto.IDTipoContenedor
                        If Not _ValidaConjuntoSurtido Then
                            _ErrorStr = "El tipo contenedor del conjunto no es el indicado para surtido"
                        End If
                    End If
                End If
                If _ValidaConjuntoSurtido Then
                    ' Packing is compared only when both values on the task are nonzero. For
                    ' example, a task with 12 units per box and 10 boxes per set rejects a set
                    ' with 12 and 8.
                    If _DetalleTareaSurtido.UnidadXCaja <> 0 And _DetalleTareaSurtido.CajaXConjunto <> 0 Then
                        _ValidaConjuntoSurtido = _DetalleTareaSurtido.UnidadXCaja = _Conjunto.UnidadXCaja And _
                                                 _DetalleTareaSurtido.CajaXConjunto = _Conjunto.CajaXConjunto
                        If Not _ValidaConjuntoSurtido Then
                            _ErrorStr = "El armado del conjunto no es el indicado para el surtido"
                        End If
                    End If
                End If
                If _ValidaConjuntoSurtido Then
                    ' The lot is compared only when the task has both a lot type and a lot.
                    If _DetalleTareaSurtido.IDTipoLote <> Nothing And _DetalleTareaSurtido.Lote <> Nothing Then
                        ' The lot type is upper-cased before matching, so case does not matter. A
                        ' type that matches no case leaves the result True without comparing the
                        ' lot.
                        Select Case _DetalleTareaSurtido.IDTipoLote.ToUpper
                            Case "LOTEINTERNO"
                                _ValidaConjuntoSurtido = _DetalleTareaSurtido.Lote = _Conjunto.LoteInterno
                            Case "LOTEPROVEEDOR"
                                _ValidaConjuntoSurtido = _DetalleTareaSurtido.Lote = _Conjunto.LoteProveedor
                            ' Both spellings select the manufacturer lot.
                            Case "LOTEFAFRICANTE", "LOTEFABRICANTE"
                                _ValidaConjuntoSurtido = _DetalleTareaSurtido.Lote = _Conjunto.LoteFabricante
                        End Select
                        If Not _ValidaConjuntoSurtido Then
                            _ErrorStr = "El lote no es el indicado para el surtido"
                        End If
                    End If
                End If
                If _ValidaConjuntoSurtido Then
                    ' Only for movement type 1 must the set's quantity equal the required quantity
                    ' exactly. Other movement types skip this check.
                    If _DetalleTareaSurtido.IDTipoMovimiento = 1 Then
                        _ValidaConjuntoSurtido = _DetalleTareaSurtido.CantidadRequerida = _Conjunto.Cantidad
                        If Not _ValidaConjuntoSurtido Then
                            _ErrorStr = "La cantidad del conjunto no satisface el requerimiento del surtido"
                        End If
                    End If
                End If
                If _ValidaConjuntoSurtido Then
                    _ConjuntoTarea.IDConjunto = _IDConjunto
                    _ConjuntoTarea.SeleccionaProceso()
                    If Not _ConjuntoTarea.Err Then
                        ' The set is accepted only if its task record has type 5 and state 4. If
                        ' that lookup itself reports an error, this check is not applied.
                        If Not (_ConjuntoTarea.IDTipoTarea = 5 And _ConjuntoTarea.IDEstadoTarea = 4) Then
                            _ValidaConjuntoSurtido = False
                            _ErrorStr = "El conjunto indicado no puede surtirse porque esta pendiente de otro proceso"
                        End If
                    End If
                End If
            Else
                ' The set's error flag is kept, but the message is always replaced with the
                ' not-found text, whatever caused the error.
                _ValidaConjuntoSurtido = False
                _Err = _Conjunto.Err
                _ErrorStr = "El conjunto indicado no existe en el sistema"
            End If
        Else
            _ValidaConjuntoSurtido = False
            _Err = _DetalleTareaSurtido.Err
            _ErrorStr = _DetalleTareaSurtido.ErrorStr
        End If
        _Conjunto = Nothing
        _ConjuntoTarea = Nothing
        _DetalleTareaSurtido = Nothing
        Return _ValidaConjuntoSurtido
    End Function

    ''' <summary>
    ''' When the detail has truck loading and its load state is still 0, the load state becomes 1 on
    ''' the caller's transaction. Any other combination writes nothing. A log entry is written in
    ''' either case.
    ''' </summary>
    Private Sub _AfectaEstadosDetalleEmbarque(ByRef _DetalleEmbarque As DetalleEmbarque_Class, ByRef _TransaccionDB As Object)
        '*************************************************************************************************
        'Fecha: 01 julio 2011
        'Proposito: Modificar el estado de la carga del embarque a pendiente
        '*************************************************************************************************
        'Afecta el estado de carga del embarque
        If _DetalleEmbarque.CargaCamion = "SI" And _DetalleEmbarque.IDEstadoCarga = 0 Then
            _DetalleEmbarque.Comando = _TransaccionDB.Cmd
            _DetalleEmbarque.IDEstadoCarga = 1
            _DetalleEmbarque.Modifica()
            If _DetalleEmbarque.Err Then
                _Err = _DetalleEmbarque.Err
                _ErrorStr = _DetalleEmbarque.ErrorStr
            End If
        End If
        ' The log takes the warehouse, user, device and master label from class properties, and
        ' records whatever ErrorStr holds at that moment.
        LORSANIX.Bitacora_Class.EscribeBitacora(IDBodega, CInt(LORSANIX.General_Module.BITACORASURTIDO), IDUsuario, IDEquipo, Nothing, "SurteTarea_Class.UbicaSurtidoEnAnden._UbicaSurtidoEnAnden._AfectaEstadosDetalleEmbarque", "Embarque: " & _DetalleEmbarque.IDEmbarque & " DetalleEmbarque: " & _DetalleEmbarque.IDDetalleEmbarque & " Etiqueta Maestra: " & EtiquetaMaestra & " Afecta el estado de la carga del embarque, si hay carga de camion", ErrorStr)
    End Sub

    ''' <summary>
    ''' Finds the registration records for a master label and loads into the given DetalleEmbarque
    ''' the shipment and detail taken from the first row. If there are no rows, it raises an error
    ''' that names the label. A log entry is written whether or not the lookup succeeded.
    ''' </summary>
    Private Sub _ObtieneDetalleEmbarque(ByRef _DetalleEmbarque As DetalleEmbarque_Class, ByVal _EtiquetaMaestra As String)
        '*************************************************************************************************
        'Fecha: 01 julio 2011
        'Proposito: Mover la cantidad de producto a la ubicación indicada
        '*************************************************************************************************
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _DS As DataSet
        Dim _DT As DataTable
        Dim _DR As DataRow

        _RegistroSurtido.EtiquetaMaestra = _EtiquetaMaestra
        _DS = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.ValidaEtiquetaMaestra)
        If Not _RegistroSurtido.Err Then
            _DT = _DS.Tables(0)
            If _DT.Rows.Count > 0 Then
                ' Only the first row is used, so every record for the label is assumed to belong
                ' to the same shipment detail.
                _DR = _DT.Rows(0)
                _DetalleEmbarque.IDEmbarque = _DR.Item("IDEmbarque")
                _DetalleEmbarque.IDDetalleEmbarque = _DR.Item("IDDetalleEmbarque")
                _DetalleEmbarque.SeleccionaProceso()
                If _DetalleEmbarque.Err Then
                    _Err = _DetalleEmbarque.Err
                    _ErrorStr = _DetalleEmbarque.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "No existen registros por ubicar en el anden para la etiqueta maestra " & _EtiquetaMaestra
            End If
        Else
            _Err = _RegistroSurtido.Err
            _ErrorStr = _RegistroSurtido.ErrorStr
        End If
        _RegistroSurtido = Nothing
        ' Logging happens before the dataset is released, so it records either the loaded shipment
        ' IDs or the error text.
        LORSANIX.Bitacora_Class.EscribeBitacora(IDBodega, CInt(LORSANIX.General_Module.BITACORASURTIDO), IDUsuario, IDEquipo, Nothing, "SurteTarea_Class.UbicaSurtidoEnAnden._UbicaSurtidoEnAnden._ObtieneDetalleEmbarque", "Embarque: " & _DetalleEmbarque.IDEmbarque & " DetalleEmbarque: " & _DetalleEmbarque.IDDetalleEmbarque & " Etiqueta Maestra: " & EtiquetaMaestra & " Trae los registros asociados a la etiqueta maestra", ErrorStr)
        If Not _DS Is Nothing Then
            _DS.Dispose()
            _DS = Nothing
        End If
        If Not _DT Is Nothing Then
            _DT.Dispose()
            _DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Places the product for a master label on a location or dock bay. The shipment detail is
    ''' looked up first. Then, in one transaction, the registration records are marked as placed,
    ''' the load state is adjusted and the shipment state is re-checked, and everything is committed
    ''' or rolled back together.
    ''' </summary>
    Private Sub _UbicaSurtidoEnAnden(ByVal _IDUsuario As String, ByVal _IDEquipo As Long, ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal _IDAnden As Integer, ByVal _EtiquetaMaestra As String, Optional ByVal _IDCompania As Long = -1)
        '*************************************************************************************************
        'Fecha: 01 julio 2011
        'Proposito: Ubicar un conjunto de surtido 
        '*************************************************************************************************
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _TransaccionDB As Object
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        ' Either a location or a dock bay is enough. When both are 0, nothing is done and an error
        ' is raised.
        If _IDUbicacion <> 0 Or _IDAnden <> 0 Then
            Call _ObtieneDetalleEmbarque(_DetalleEmbarque, _EtiquetaMaestra)
            If Not Err Then
                ' The transaction is opened only after the lookup succeeds, so a missing label
                ' leaves nothing to roll back.
                _TransaccionDB = TipoTransaccionDB("strConnSQL")
                _RegistroSurtido.Comando = _TransaccionDB.Cmd
                _RegistroSurtido.IDUsuario = _IDUsuario
                _RegistroSurtido.IDEquipo = _IDEquipo
                _RegistroSurtido.IDBodega = _IDBodega
                _RegistroSurtido.IDUbicacionActual = _IDUbicacion
                _RegistroSurtido.IDAnden = _IDAnden
                _RegistroSurtido.EtiquetaMaestra = _EtiquetaMaestra
                _RegistroSurtido.IDTipoProcesoBitacora = BITACORASURTIDO
                _RegistroSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
                _RegistroSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                ' The update is filtered by master label and carries the user, device, warehouse,
                ' location, bay and the shipment IDs found in the lookup.
                _RegistroSurtido.Modifica(RegistroSurtido_Class.TipoModificacion.UbicaEnAnden)
                ' The log is written right after the update with the record's own error text,
                ' before that error is checked.
                LORSANIX.Bitacora_Class.EscribeBitacora(IDBodega, CInt(LORSANIX.General_Module.BITACORASURTIDO), IDUsuario, IDEquipo, Nothing, "SurteTarea_Class.UbicaSurtidoEnAnden._UbicaSurtidoEnAnden._RegistroSurtido.Modifica", "Embarque: " & _DetalleEmbarque.IDEmbarque & " DetalleEmbarque: " & _DetalleEmbarque.IDDetalleEmbarque & " Etiqueta Maestra: " & EtiquetaMaestra, _RegistroSurtido.ErrorStr)
                If Not _RegistroSurtido.Err Then
                    'Cambios de estados del detalle de embarque
                    Call _AfectaEstadosDetalleEmbarque(_DetalleEmbarque, _TransaccionDB)
                    If Not Err Then
                        ' The shipment state check receives the same transaction. Procesa runs
                        ' only if placement, load state and this check all left Err false.
                        Call _VerificaEstadoEmbarque(_DetalleEmbarque, _TransaccionDB)
                        If Not Err Then
                            Call Procesa(_TransaccionDB)
                        Else
                            Call Rollback(_TransaccionDB)
                        End If
                    Else
                        Call Rollback(_TransaccionDB)
                    End If
                Else
                    ' The registration error is copied into the class state before the rollback,
                    ' so the caller sees why the placement failed.
                    _Err = _RegistroSurtido.Err
                    _ErrorStr = _RegistroSurtido.ErrorStr
                    Call Rollback(_TransaccionDB)
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "No se ha especificado la ubicación o el anden para dejar el producto"
        End If
        _RegistroSurtido = Nothing
        _DetalleEmbarque = Nothing
    End Sub

#End Region

End Class
