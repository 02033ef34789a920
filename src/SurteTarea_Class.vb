' Records stock picking against picking tasks and the outgoing-document details they serve. A
' manual pick for one outgoing detail is spread over that detail's tasks: each task is loaded,
' stock sets matching its product, lot and packing are read, and each set's pallet, location and
' task states are updated inside the caller's transaction. Anything left over goes to the detail's
' last task, which also assigns stock per set. Other members check an extra pick against the
' product's allowed percentage, cancel a detail's tasks in one transaction, and create master
' labels. Errors pass through _Err and _ErrorStr, and nearly every step runs only while no error
' is set.
Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class

#Region " Propiedades "

    Private _Conexion As Object
    Public Property Conexion() As Object
        Get
            Return _Conexion
        End Get

        Set(ByVal Value As Object)
            _Conexion = Value
        End Set
    End Property

    Private _IDUsuario As String
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get

        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Private _IDBodega As Long
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get

        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Private _IDEquipo As Long
    Public Property IDEquipo() As Long
        Get
            Return _IDEquipo
        End Get

        Set(ByVal Value As Long)
            _IDEquipo = Value
        End Set
    End Property

    Private _IDRol As Integer
    Public Property IDRol() As Integer
        Get
            Return _IDRol
        End Get

        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property

    Private _IDTareaAnterior As String
    Public Property IDTareaAnterior() As String
        Get
            Return _IDTareaAnterior
        End Get

        Set(ByVal Value As String)
            _IDTareaAnterior = Value
        End Set
    End Property

    Private _EtiquetaMaestra As String
    Public Property EtiquetaMaestra() As String
        Get
            Return _EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _EtiquetaMaestra = Value
        End Set
    End Property

    ''' <summary>
    ''' _CargaTareaYDetalle writes IDTarea into this object, so Tarea must be set before any surtido
    ''' registration runs.
    ''' </summary>
    Private _Tarea As Tarea_Class
    Public Property Tarea() As Tarea_Class
        Get
            Return _Tarea
        End Get

        Set(ByVal Value As Tarea_Class)
            _Tarea = Value
        End Set
    End Property

    ''' <summary>
    ''' Each registration loop writes the current row's IDConjunto here, and manual registration
    ''' sets SurtidoManual to "SI", so this must be set before those calls.
    ''' </summary>
    Private _DatosSurtido As DatosSurtido_Class
    Public Property DatosSurtido() As DatosSurtido_Class
        Get
            Return _DatosSurtido
        End Get

        Set(ByVal Value As DatosSurtido_Class)
            _DatosSurtido = Value
        End Set
    End Property

    Private _IDEmbarque As String
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get

        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    Private _IDDetalleEmbarque As Long
    Public Property IDDetalleEmbarque() As Long
        Get
            Return _IDDetalleEmbarque
        End Get

        Set(ByVal Value As Long)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    Private _IDEstacion As Integer
    Public Property IDEstacion() As Integer
        Get
            Return _IDEstacion
        End Get

        Set(ByVal Value As Integer)
            _IDEstacion = Value
        End Set
    End Property

    ''' <summary>
    ''' The registration methods take their own _Pesar parameter, which hides this field inside
    ''' them.
    ''' </summary>
    Private _Pesar As String
    Private _SecuenciaCarga As Integer
    Public Property SecuenciaCarga() As Integer
        Get
            Return _SecuenciaCarga
        End Get

        Set(ByVal Value As Integer)
            _SecuenciaCarga = Value
        End Set
    End Property

    Private _ExisteProductoParaResurtir As Object

    Private _ConjuntoTarea As ConjuntoTarea_Class

    Private _oTransaccionDB As Object
    Public Property oTransaccionDB() As Object
        Get
            Return _oTransaccionDB
        End Get

        Set(ByVal Value As Object)
            _oTransaccionDB = Value
        End Set
    End Property

    Private _TipoSurtido As Integer
    Public Property TipoSurtido() As Integer
        Get
            Return _TipoSurtido
        End Get

        Set(ByVal Value As Integer)
            _TipoSurtido = Value
        End Set
    End Property

    Private _sIDConjunto As String
    Public Property sIDConjunto() As String
        Get
            Return _sIDConjunto
        End Get

        Set(ByVal Value As String)
            _sIDConjunto = Value
        End Set
    End Property

    Private _PrioridadPasilloSurtido As Long
    Public Property PrioridadPasilloSurtido() As Long
        Get
            Return _PrioridadPasilloSurtido
        End Get

        Set(ByVal Value As Long)
            _PrioridadPasilloSurtido = Value
        End Set
    End Property

    Private _RegistraTareaResurtido As Boolean

#End Region

    ''' <summary>
    ''' Checks whether taking _CantidadTomada more on a task would exceed the outgoing detail's
    ''' quantity by more than the product's extra-pick percentage. It reads four records in a chain:
    ''' the task detail, the picking criterion for its company and product, the task's breakdown,
    ''' and the outgoing detail that breakdown points to. A failure at any link copies that object's
    ''' error and stops. A passing check leaves _Err as it was, so callers should read Err only
    ''' after clearing it.
    ''' </summary>
    Public Sub _ValidaSurtidoAdicional(ByVal _IDTarea As String, ByVal _CantidadTomada As Double)
        Dim oDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim oCriterioSurtido As New CriterioSurtido_Class
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim oDesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class

        oDetalleTareaSurtido.IDTarea = _IDTarea
        oDetalleTareaSurtido.SeleccionaProceso()
        If Not oDetalleTareaSurtido.Err Then
            oCriterioSurtido.IDCompania = oDetalleTareaSurtido.IDCompania
            oCriterioSurtido.IDProducto = oDetalleTareaSurtido.IDProducto
            oCriterioSurtido.SeleccionaProceso()
            If Not oCriterioSurtido.Err Then
                oDesgloseDetalleTareaSurtido.IDTarea = _IDTarea
                ' The task's breakdown gives the three keys of the outgoing detail this task
                ' serves.
                oDesgloseDetalleTareaSurtido.SeleccionaProceso(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnaTarea)
                If Not oDesgloseDetalleTareaSurtido.Err Then
                    oDetalleSalida.IDDocumentoSalida = oDesgloseDetalleTareaSurtido.IDDocumentoSalida
                    oDetalleSalida.IDDetalleSalida = oDesgloseDetalleTareaSurtido.IDDetalleSalida
                    oDetalleSalida.IDSubDetalleSalida = oDesgloseDetalleTareaSurtido.IDSubDetalleSalida
                    oDetalleSalida.SeleccionaProceso()
                    If Not oDetalleSalida.Err Then
                        Dim CantidadRequerida As Double
                        ' When the task assigns stock, the baseline is the quantity assigned on
                        ' the detail. Otherwise it is the quantity requested.
                        If oDetalleTareaSurtido.AsignaExistencias = "SI" Then
                            CantidadRequerida = oDetalleSalida.CantidadAsignada
                        Else
                            CantidadRequerida = oDetalleSalida.CantidadRequerida
                        End If
                        Dim ValidaCantidadSurtidaYSurtidaAdicional As Double
                        ' Excess is the amount already picked plus this take minus the baseline. A
                        ' zero or negative result means there is no excess and the check passes.
                        ValidaCantidadSurtidaYSurtidaAdicional = oDetalleSalida.CantidadSurtida + _CantidadTomada - CantidadRequerida
                        If ValidaCantidadSurtidaYSurtidaAdicional > 0.0 Then
                            Dim MontoSurtidoAdicional As Double
                            ' The allowance is a percentage of the baseline. With a baseline of
                            ' 100, 95 already picked and 10 taken, the excess is 5. A 3 percent
                            ' criterion allows 3, so 5 > 3 fails. A 10 percent criterion allows
                            ' 10, so the take passes.
                            MontoSurtidoAdicional = ((CantidadRequerida * oCriterioSurtido.PorcentajeSurtidoAdicional) / 100.0)
                            If ValidaCantidadSurtidaYSurtidaAdicional > MontoSurtidoAdicional Then
                                _Err = True
                                _ErrorStr = "No se permite surtir mas del porcentaje definido en criterio de surtido para el producto  "
                            End If
                        End If
                    Else
                        _Err = oDetalleSalida.Err
                        _ErrorStr = oDetalleSalida.ErrorStr
                    End If
                Else
                    _Err = oDesgloseDetalleTareaSurtido.Err
                    _ErrorStr = oDesgloseDetalleTareaSurtido.ErrorStr
                End If
            Else
                _Err = oCriterioSurtido.Err
                _ErrorStr = oCriterioSurtido.ErrorStr
            End If
        Else
            _Err = oDetalleTareaSurtido.Err
            _ErrorStr = oDetalleTareaSurtido.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Cancels every picking task linked to one outgoing detail as a single unit of work. All tasks
    ''' are cancelled on one transaction, which is committed only if every cancellation succeeds and
    ''' rolled back otherwise. When the detail has no tasks, it reports an error that lists the
    ''' three keys.
    ''' </summary>
    Private Sub _CierraSurtidoManual(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Long, ByVal _IDSubDetalleSalida As Long)
        Dim oDesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable
        Dim oDataRow As DataRow
        Dim iIndice As Integer
        Dim iNumReg As Integer
        Dim TransaccionDB As Object
        oDesgloseDetalleTareaSurtido.IDDocumentoSalida = _IDDocumentoSalida
        oDesgloseDetalleTareaSurtido.IDDetalleSalida = _IDDetalleSalida
        oDesgloseDetalleTareaSurtido.IDSubDetalleSalida = _IDSubDetalleSalida
        oDataSet = oDesgloseDetalleTareaSurtido.Selecciona(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnDetalleSalida)
        If Not oDesgloseDetalleTareaSurtido.Err Then
            If oDataSet.Tables(0).Rows.Count > 0 Then
                oDataTable = oDataSet.Tables(0)
                iNumReg = oDataTable.Rows.Count
                iIndice = 0

                ' One transaction object is created here and handed to every _CancelaTarea call,
                ' so the cancellations commit or roll back together.
                TransaccionDB = TipoTransaccionDB("strConnSQL")

                ' The loop stops at the first task whose cancellation sets the error flag. Later
                ' tasks are not attempted.
                Do While iIndice < iNumReg And Err = False
                    oDataRow = oDataTable.Rows(iIndice)

                    _CancelaTarea(oDataRow("IDTarea"), TransaccionDB)
                    iIndice = iIndice + 1
                Loop

                ' Procesa clears the error state on a successful commit and rolls back on its own
                ' if the commit fails.
                If Err = False Then
                    Procesa(TransaccionDB)
                Else
                    Rollback(TransaccionDB)
                End If

            Else
                _Err = True
                _ErrorStr = "No existen tareas de surtido asociadas al detalle de salida IDDocumentoSalida,"
                _ErrorStr = _ErrorStr & " IDDetalleSalida,IDSubdetalleSalida " & _IDDocumentoSalida & "," _
                                        & _IDDetalleSalida.ToString & "," & _IDSubDetalleSalida.ToString
            End If
        Else
            _Err = oDesgloseDetalleTareaSurtido.Err
            _ErrorStr = oDesgloseDetalleTareaSurtido.ErrorStr
        End If

        ' Cleanup runs on every path, including when the breakdown query reported an error.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

        If Not oDataTable Is Nothing Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If

        oDesgloseDetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Rolls back the transaction and appends any rollback error, or exception message, to the
    ''' existing _ErrorStr after " - ". The error that caused the rollback stays readable, and no
    ''' exception leaves this method.
    ''' </summary>
    Private Sub Rollback(ByRef TransaccionDB As Object)
        Try
            TransaccionDB.rollback()
            If TransaccionDB.Err Then
                _Err = True
                _ErrorStr = _ErrorStr + " - " + TransaccionDB.ErrorStr

            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = _ErrorStr + " - " + ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Commits the transaction and sets the error flag if the commit fails or throws. Unlike
    ''' Procesa, it does not roll back, and it replaces _ErrorStr instead of appending.
    ''' </summary>
    Private Function _Procesa(ByRef TransaccionDB As Object) As Boolean
        Dim Resultado As Object = False
        Try
            TransaccionDB.commit()
            If TransaccionDB.Err Then
                _Err = True
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = TransaccionDB.ErrorStr + " - " + ex.Message
        End Try
        Return Resultado
    End Function
    ''' <summary>
    ''' Commits the transaction. On success it resets _Err and _ErrorStr and returns True, so
    ''' earlier error text is cleared. If the commit reports an error or throws, it sets _Err,
    ''' appends the message and tries a rollback. Any rollback error or exception is appended too.
    ''' All failure paths return False.
    ''' </summary>
    Private Function Procesa(ByRef TransaccionDB As Object) As Boolean
        Dim Resultado As Boolean = False
        Try
            TransaccionDB.commit()
            If Not TransaccionDB.err Then
                _Err = False
                _ErrorStr = Nothing
                Resultado = True
            Else
                _Err = True
                _ErrorStr = _ErrorStr + TransaccionDB.ErrorStr
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = _ErrorStr + TransaccionDB.ErrorStr
                End If
            End If

        Catch ex As Exception
            _Err = True
            _ErrorStr = _ErrorStr & ex.Message
            Try
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = _ErrorStr + TransaccionDB.ErrorStr
                End If
            Catch exc As Exception
                _Err = True
                _ErrorStr = _ErrorStr & exc.ToString
            End Try
        End Try
        Return Resultado
    End Function

    ''' <summary>
    ''' Loads the shared Tarea and then the given task detail for the same task ID. The detail is
    ''' read only when no error is set, whether the task load failed or an error was already set on
    ''' entry.
    ''' </summary>
    Private Sub _CargaTareaYDetalle(ByVal _IDTarea As String, ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class)
        Tarea.IDTarea = _IDTarea
        Tarea.SeleccionaProceso()
        If Tarea.Err Then
            _Err = _Tarea.Err
            _ErrorStr = _Tarea.ErrorStr
        End If

        If Not Err Then
            _DetalleTareaSurtido.IDTarea = _IDTarea
            _DetalleTareaSurtido.SeleccionaProceso()
            If _DetalleTareaSurtido.Err Then
                _Err = _DetalleTareaSurtido.Err
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the location within the task's warehouse using the transaction's command, then passes
    ''' it to _AfectacionesUbicacion. A failed load copies the location's error and skips the
    ''' update.
    ''' </summary>
    Private Sub _AfectaEstadosUbicacion(ByVal _IDUbicacion As Long, ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _TransaccionDB As Object)
        Dim oUbicacion As New Ubicacion_Class
        oUbicacion.IDUbicacion = _IDUbicacion
        oUbicacion.IDBodega = _DetalleTareaSurtido.IDBodega
        oUbicacion.Comando = _TransaccionDB.Cmd
        oUbicacion.SeleccionaProceso()
        If Not oUbicacion.Err Then
            _AfectacionesUbicacion(oUbicacion, _DetalleTareaSurtido, _TransaccionDB)
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If
        oUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Registers a pick on a task from whatever stock sets are available. It follows the same flow
    ''' as _RegistraSurtidoTarea but adds a stock step per set. When the task assigns stock,
    ''' _AsignaProducto runs. Otherwise _AfectaRegistrosTareaSinAsignar runs.
    ''' _RegistraSurtidoManualDetSal uses this for the quantity left over after every task has been
    ''' served.
    ''' </summary>
    Private Sub _RegistraSurtidoTareaRemanente(ByVal _IDTarea As String, ByVal _CantidadPorSurtir As Double, ByRef _CantidadSurtida As Double, ByVal _Pesar As String, ByVal _TransaccionDB As Object)
        Dim oDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim oConjunto As New Conjunto_Class
        Dim oDataSet As New DataSet
        Dim oDataTable As DataTable
        Dim oDataRow As DataRow
        Dim iIndice As Integer
        Dim iNumReg As Integer
        Dim CantidadPorTomar As Double

        ' The detail's command is set before loading, so here the task detail is read through the
        ' transaction. _RegistraSurtidoTarea sets it only after loading.
        oDetalleTareaSurtido.Comando = _TransaccionDB.Cmd

        _CargaTareaYDetalle(_IDTarea, oDetalleTareaSurtido)

        CantidadPorTomar = _CantidadPorSurtir

        ' Available sets are filtered by the task's warehouse, company, product, quality state,
        ' container type, lot type, lot, units per box and boxes per set.
        oConjunto.IDBodega = oDetalleTareaSurtido.IDBodega
        oConjunto.IDCompania = oDetalleTareaSurtido.IDCompania
        oConjunto.IDProducto = oDetalleTareaSurtido.IDProducto
        oConjunto.IDEstadoCalidad = oDetalleTareaSurtido.IDEstadoCalidad
        oConjunto.IDTipoContenedor = oDetalleTareaSurtido.IDTipoContenedor
        oConjunto.CondicionesBusqueda.IDTipoLote = oDetalleTareaSurtido.IDTipoLote
        oConjunto.CondicionesBusqueda.Lote = oDetalleTareaSurtido.Lote
        oConjunto.UnidadXCaja = oDetalleTareaSurtido.UnidadXCaja
        oConjunto.CajaXConjunto = oDetalleTareaSurtido.CajaXConjunto
        oConjunto.Comando = _TransaccionDB.Cmd

        ' Only a return of 1 counts as stock found. Any other value leads to the no-stock error
        ' below.
        If oConjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.DisponiblesSurtido, oDataTable, oDataRow) = 1 Then
            iIndice = 0
            iNumReg = oDataTable.Rows.Count
            oDetalleTareaSurtido.Comando = _TransaccionDB.cmd
            _Tarea.Comando = _TransaccionDB.cmd
            ' The loop walks the available sets in order. It stops when the quantity is covered,
            ' the rows run out or an error is set.
            Do While CantidadPorTomar > 0.0 And iIndice < iNumReg And Not Err
                oDataRow = oDataTable.Rows(iIndice)
                ' This is overwritten on every row, so after the loop it holds the last set
                ' processed.
                _DatosSurtido.IDConjunto = oDataRow("IDConjunto")
                Dim CantidadSurtir As Double
                ' Each row gives at most the quantity still requested. If a row holds 30 and 12 is
                ' requested, 12 is taken. If a row holds 8, all 8 are taken.
                If oDataRow("Cantidad") > CantidadPorTomar Then
                    CantidadSurtir = CantidadPorTomar
                Else
                    CantidadSurtir = oDataRow("Cantidad")
                End If

                If oDetalleTareaSurtido.AsignaExistencias = "SI" Then
                    _AsignaProducto(oDetalleTareaSurtido, CantidadSurtir, _TransaccionDB)
                Else
                    _AfectaRegistrosTareaSinAsignar(oDetalleTareaSurtido, CantidadSurtir, _TransaccionDB)
                End If
                If Not Err Then
                    _RegistraSurtidoTarima(oDetalleTareaSurtido, CantidadPorTomar, _TransaccionDB, "Resto")
                End If
                If Not Err Then
                    ' The amount taken is added to the caller's ByRef total, which the caller uses
                    ' to decide what remains.
                    _CantidadSurtida = _CantidadSurtida + CantidadSurtir
                    _AfectaEstadosUbicacion(oDataRow("IDUbicacion"), oDetalleTareaSurtido, _TransaccionDB)
                End If
                iIndice = iIndice + 1
            Loop

            ' Task and detail states are updated once, after all rows. The weighed variant runs
            ' when _Pesar is "SI". Cancellation confirmation and the shipment status check then
            ' follow, each only if no error is set.
            If Not Err Then
                If _Pesar = "SI" Then
                    _AfectaEstadosTareaYDetalleConPeso(oDetalleTareaSurtido, _TransaccionDB)

                Else
                    _AfectaEstadosTareaYDetalle(oDetalleTareaSurtido, _TransaccionDB)
                End If

                If Not Err Then
                    _ConfirmaCancelacionTareas(oDetalleTareaSurtido)
                End If

                If Not Err Then
                    _VerificaEstadoEmbarque(oDetalleTareaSurtido, _TransaccionDB)
                End If

            End If
        Else
            ' This message also covers an empty result from the stock search.
            _Err = True
            _ErrorStr = "No hay existencia del producto en la ubicacion, se asignara una nueva ubicación de donde surtir"
        End If
        oDetalleTareaSurtido = Nothing
    End Sub
    ''' <summary>
    ''' Registers a pick of _CantidadPorSurtir on one task. It loads the task, reads the available
    ''' stock sets that match its product and packing, and registers the pallet and location state
    ''' for each set. It then updates the task and detail states, confirms cancellations and checks
    ''' the shipment, adding what it took to the ByRef _CantidadSurtida.
    ''' </summary>
    Private Sub _RegistraSurtidoTarea(ByVal _IDTarea As String, ByVal _CantidadPorSurtir As Double, ByRef _CantidadSurtida As Double, ByVal _Pesar As String, ByVal _TransaccionDB As Object)
        Dim oDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim oConjunto As New Conjunto_Class
        Dim oDataSet As New DataSet
        Dim oDataTable As DataTable
        Dim oDataRow As DataRow
        Dim iIndice As Integer
        Dim iNumReg As Integer
        Dim CantidadPorTomar As Double

        ' The detail is loaded before its command is pointed at the transaction. Only later calls
        ' in this method run through _TransaccionDB.Cmd.
        _CargaTareaYDetalle(_IDTarea, oDetalleTareaSurtido)

        CantidadPorTomar = _CantidadPorSurtir

        oConjunto.IDBodega = oDetalleTareaSurtido.IDBodega
        oConjunto.IDCompania = oDetalleTareaSurtido.IDCompania
        oConjunto.IDProducto = oDetalleTareaSurtido.IDProducto
        oConjunto.IDEstadoCalidad = oDetalleTareaSurtido.IDEstadoCalidad
        oConjunto.IDTipoContenedor = oDetalleTareaSurtido.IDTipoContenedor
        oConjunto.CondicionesBusqueda.IDTipoLote = oDetalleTareaSurtido.IDTipoLote
        oConjunto.CondicionesBusqueda.Lote = oDetalleTareaSurtido.Lote
        oConjunto.UnidadXCaja = oDetalleTareaSurtido.UnidadXCaja
        oConjunto.CajaXConjunto = oDetalleTareaSurtido.CajaXConjunto
        oConjunto.Comando = _TransaccionDB.Cmd

        If oConjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.DisponiblesSurtido, oDataTable, oDataRow) = 1 Then
            iIndice = 0
            iNumReg = oDataTable.Rows.Count
            oDetalleTareaSurtido.Comando = _TransaccionDB.cmd
            _Tarea.Comando = _TransaccionDB.cmd
            Do While CantidadPorTomar > 0.0 And iIndice < iNumReg And Not Err
                oDataRow = oDataTable.Rows(iIndice)
                _DatosSurtido.IDConjunto = oDataRow("IDConjunto")
                Dim CantidadSurtir As Double
                If oDataRow("Cantidad") > CantidadPorTomar Then
                    CantidadSurtir = CantidadPorTomar
                Else
                    CantidadSurtir = oDataRow("Cantidad")
                End If

                ' No stock assignment step runs here, unlike the leftover path. The pallet
                ' registration comes right after the quantity cap.
                _RegistraSurtidoTarima(oDetalleTareaSurtido, CantidadPorTomar, _TransaccionDB, "Resto")
                If Not Err Then
                    _CantidadSurtida = _CantidadSurtida + CantidadSurtir
                    _AfectaEstadosUbicacion(oDataRow("IDUbicacion"), oDetalleTareaSurtido, _TransaccionDB)
                End If
                iIndice = iIndice + 1
            Loop

            ' After the loop, the weighed state update runs when _Pesar is "SI". Confirmation and
            ' the shipment check follow only while no error is set.
            If Not Err Then
                If _Pesar = "SI" Then
                    _AfectaEstadosTareaYDetalleConPeso(oDetalleTareaSurtido, _TransaccionDB)
                Else
                    _AfectaEstadosTareaYDetalle(oDetalleTareaSurtido, _TransaccionDB)
                End If
                If Not Err Then
                    _ConfirmaCancelacionTareas(oDetalleTareaSurtido)
                End If
                If Not Err Then
                    _VerificaEstadoEmbarque(oDetalleTareaSurtido, _TransaccionDB)
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "No hay existencia del producto en la ubicacion, se asignara una nueva ubicación de donde surtir"
        End If
        oDetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Creates a new master label for the warehouse of an outgoing document. It reads the document
    ''' for its warehouse, draws the next value from that warehouse's master-label sequence, returns
    ''' it through the ByRef parameter and inserts the label record. Because this parameter has the
    ''' same name as the class field, the class property EtiquetaMaestra is not changed here.
    ''' </summary>
    Private Sub _GeneraEtiquetaMaestra(ByVal _IDDocumentoSalida As String, ByRef _EtiquetaMaestra As String)
        Dim oDocumentoSalida As New DocumentoSalida_Class
        Dim oSecuenciaB As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra)
        Dim oEtiquetaMaestra As New EtiquetaMaestra_Class
        oDocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        oDocumentoSalida.SeleccionaProceso()
        If Not oDocumentoSalida.Err Then
            oSecuenciaB.IDBodega = oDocumentoSalida.IDBodega
            ' The label is written to the caller's variable before the sequence error is checked,
            ' so a failed generation still returns whatever GeneraSecuencia gave.
            _EtiquetaMaestra = oSecuenciaB.GeneraSecuencia()

            If Not oSecuenciaB.Err Then
                oEtiquetaMaestra.IDBodega = oDocumentoSalida.IDBodega
                oEtiquetaMaestra.EtiquetaMaestra = _EtiquetaMaestra
                oEtiquetaMaestra.IDTipoEtiquetaMaestra = -1
                oEtiquetaMaestra.Agrega()
                If oEtiquetaMaestra.Err Then
                    _Err = oEtiquetaMaestra.Err
                    _ErrorStr = oEtiquetaMaestra.ErrorStr
                End If
            Else
                _Err = oSecuenciaB.Err
                _ErrorStr = oSecuenciaB.ErrorStr
            End If
        Else
            _Err = oDocumentoSalida.Err
            _ErrorStr = oDocumentoSalida.ErrorStr
        End If
        oDocumentoSalida = Nothing
        oSecuenciaB = Nothing
        oEtiquetaMaestra = Nothing
    End Sub
    ''' <summary>
    ''' Fills the caller's DetalleSalida object with one outgoing detail, read through the
    ''' transaction's command. The caller reads the loaded fields from that same object, and any
    ''' load error is copied to this class.
    ''' </summary>
    Private Sub _CargaDetalleSalida(ByVal _DetalleSalida As DetalleSalida_Class, _
    ByVal _IDDocumentoSalida As String, _
    ByVal _IDDetalleSalida As Long, _
    ByVal _IDSubDetalleSalida As Long, _
    ByVal _TransaccionDB As Object)
        _DetalleSalida.Comando = _TransaccionDB.Cmd
        _DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
        _DetalleSalida.IDDetalleSalida = _IDDetalleSalida
        _DetalleSalida.IDSubDetalleSalida = _IDSubDetalleSalida
        _DetalleSalida.SeleccionaProceso()

        If _DetalleSalida.Err Then
            _Err = _DetalleSalida.Err
            _ErrorStr = _DetalleSalida.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Spreads a manually picked quantity over the picking tasks of one outgoing detail. Each task
    ''' with pending quantity gets up to what it still needs, through _RegistraSurtidoTarea, and the
    ''' amount each task reports taking is subtracted. Anything left after every task is passed to
    ''' the last task through _RegistraSurtidoTareaRemanente. All work uses the caller's
    ''' transaction, and committing is left to the caller.
    ''' </summary>
    Private Sub _RegistraSurtidoManualDetSal(ByVal _DetalleSalida As DetalleSalida_Class, _
                                             ByVal _CantidadSurtida As Double, _
                                             ByVal _Pesar As String, _
                                             ByVal _TransaccionDB As Object)
        Dim oDesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable
        Dim oDataRow As DataRow
        Dim CantidadPorTomarTarea As Double
        Dim CantidadPorTomar As Double
        Dim iIndice As Integer
        Dim iNumReg As Integer

        _DatosSurtido.SurtidoManual = "SI"
        ' The quantity is rounded to nDECIMALES here and after each subtraction, so tiny floating
        ' remainders do not keep the loop going or trigger a leftover pass.
        _CantidadSurtida = Math.Round(_CantidadSurtida, nDECIMALES)
        oDesgloseDetalleTareaSurtido.IDDocumentoSalida = _DetalleSalida.IDDocumentoSalida
        oDesgloseDetalleTareaSurtido.IDDetalleSalida = _DetalleSalida.IDDetalleSalida
        oDesgloseDetalleTareaSurtido.IDSubDetalleSalida = _DetalleSalida.IDSubDetalleSalida
        oDataSet = oDesgloseDetalleTareaSurtido.Selecciona(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnDetalleSalida)
        If Not oDesgloseDetalleTareaSurtido.Err Then
            If oDataSet.Tables(0).Rows.Count > 0 Then
                oDataTable = oDataSet.Tables(0)
                iNumReg = oDataTable.Rows.Count
                iIndice = 0
                ' The loop ends when the tasks run out, the quantity is used up or an error is
                ' set.
                Do While iIndice < iNumReg _
                         And _CantidadSurtida > 0.0 _
                         And Not Err
                    CantidadPorTomar = 0.0
                    ' Both values are reset for each task because the task call adds to
                    ' CantidadPorTomarTarea through ByRef.
                    CantidadPorTomarTarea = 0.0
                    oDataRow = oDataTable.Rows(iIndice)
                    ' A task's pending amount is its requested quantity minus what it has picked.
                    ' Tasks with nothing pending are skipped.
                    CantidadPorTomar = Math.Round(oDataRow("CantidadRequerida") - oDataRow("CantidadSurtida"), nDECIMALES)
                    If CantidadPorTomar > 0.0 Then
                        ' With 8 to distribute, task A (10 requested, 4 picked) is offered min(6,
                        ' 8) = 6. If A reports 6 taken, 2 remain. Task B (5 requested, 5 picked)
                        ' is then skipped.
                        If CantidadPorTomar > _CantidadSurtida Then
                            CantidadPorTomar = _CantidadSurtida
                        End If

                        _RegistraSurtidoTarea(oDataRow("IDTarea"), CantidadPorTomar, CantidadPorTomarTarea, _Pesar, _TransaccionDB)
                        If Not Err Then
                            ' The subtraction uses what the task reports taking, not what it was
                            ' offered, so any shortfall carries on to later tasks.
                            _CantidadSurtida = Math.Round(_CantidadSurtida - CantidadPorTomarTarea, nDECIMALES)
                        End If
                    End If
                    iIndice = iIndice + 1
                Loop

                ' The remaining 2 from the example above go to the last task in the breakdown,
                ' whatever its pending amount.
                If _CantidadSurtida > 0.0 And Not Err Then
                    CantidadPorTomar = _CantidadSurtida
                    oDataRow = oDataTable.Rows(iNumReg - 1)
                    CantidadPorTomarTarea = 0.0
                    _RegistraSurtidoTareaRemanente(oDataRow("IDTarea"), CantidadPorTomar, CantidadPorTomarTarea, _Pesar, _TransaccionDB)
                End If
            Else
                _Err = True
                _ErrorStr = "No existen tareas de surtido asociadas al detalle de salida IDDocumentoSalida,"
                _ErrorStr = _ErrorStr & " IDDetalleSalida,IDSubdetalleSalida " & _DetalleSalida.IDDocumentoSalida & "," _
                 & _DetalleSalida.IDDetalleSalida.ToString & "," & _DetalleSalida.IDSubDetalleSalida.ToString
            End If
        Else
            _Err = oDesgloseDetalleTareaSurtido.Err
            _ErrorStr = oDesgloseDetalleTareaSurtido.ErrorStr
        End If

        ' Cleanup runs on every path, after either the distribution or an error.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

        If Not oDataTable Is Nothing Then
            oDataTable.Dispose()
            oDataTable = Nothing
        End If

        oDesgloseDetalleTareaSurtido = Nothing
    End Sub

End Class
