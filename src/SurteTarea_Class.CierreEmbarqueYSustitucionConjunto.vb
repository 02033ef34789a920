' Closes a shipment detail and applies the stock effects of picking, all inside one
' caller-supplied transaction whose Cmd is handed to every entity object. _CierraEmbarque loads
' the shipment detail and its picking records, sends each record to _CierraEmbarqueRegistro (no
' IDConjunto) or _CierraEmbarqueRegistroConConjunto, and only if nothing failed deletes the
' picking data and updates the shipment detail. Partial picks go through _AfectaConjunto, which
' splits a new set off the source, records it, adjusts the source and repoints picking records to
' the new ID. The task helpers update quantities, task states, replenishment requests, locations
' and the shipment's overall state. Each step reports failure through the shared _Err and
' _ErrorStr, and most later steps check Err first, so the first failure stops the chain; the
' class-level EtiquetaMaestra and _Tarea are further state shared between methods.
Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Closes one picking record that has no set assigned by finding matching sets and consuming
    ''' them until the record's quantity is covered; failures are reported through _Err/_ErrorStr
    ''' rather than thrown.
    ''' </summary>
    Private Sub _CierraEmbarqueRegistro(ByRef _RegistroSurtido As DataRow, ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByVal _TransaccionDB As Object)
        Dim _Conjunto As New Conjunto_Class
        Dim _CantidadPorCerrar As Double
        Dim _CantidadConjunto, _CantidadAplicada As Double
        Dim _DataTableConjuntos As DataTable = Nothing
        Dim _DataRowConjunto As DataRow = Nothing
        Dim _I, _NumeroConjuntos As Integer

        ' All lookups and writes on the set go through the transaction's command, so they share
        ' the caller's transaction.
        _Conjunto.Comando = _TransaccionDB.Cmd
        ' When the shipment is loaded onto a truck, the amount to close is what was loaded (0 when
        ' not yet recorded), otherwise what was picked; both are rounded to 2 decimals so the
        ' later equality and subtraction work on clean values.
        If _DetalleEmbarque.CargaCamion = "SI" Then
            If Not _RegistroSurtido.IsNull("CantidadCargada") Then
                _CantidadPorCerrar = Math.Round(CDbl(_RegistroSurtido("CantidadCargada")), 2)
            Else
                _CantidadPorCerrar = 0
            End If
        Else
            _CantidadPorCerrar = Math.Round(CDbl(_RegistroSurtido("CantidadSurtida")), 2)
        End If
        ' A zero or negative amount skips the whole search, so nothing is written and no error is
        ' raised.
        If _CantidadPorCerrar > 0 Then
            With _Conjunto
                .IDBodega = CInt(_RegistroSurtido("IDBodega"))
                .IDCompania = CInt(_RegistroSurtido("IDCompania"))
                .IDProducto = CStr(_RegistroSurtido("IDProducto"))
                .IDEstadoCalidad = CStr(_RegistroSurtido("IDEstadoCalidad"))
                ' IIf evaluates both branches but only the selected one is converted; a null
                ' column becomes Nothing, which CInt/CDbl turn into 0 and CStr leaves as Nothing,
                ' so unset filters stay empty.
                .IDTipoContenedor = CInt(IIf(_RegistroSurtido.IsNull("IDTipoContenedor"), Nothing, _RegistroSurtido("IDTipoContenedor")))
                .CondicionesBusqueda.IDTipoLote = CStr(IIf(_RegistroSurtido.IsNull("IDTipoLote"), Nothing, _RegistroSurtido("IDTipoLote")))
                .CondicionesBusqueda.Lote = CStr(IIf(_RegistroSurtido.IsNull("Lote"), Nothing, _RegistroSurtido("Lote")))
                .UnidadXCaja = CDbl(IIf(_RegistroSurtido.IsNull("UnidadXCaja"), Nothing, _RegistroSurtido("UnidadXCaja")))
                .CajaXConjunto = CInt(IIf(_RegistroSurtido.IsNull("CajaXConjunto"), Nothing, _RegistroSurtido("CajaXConjunto")))
                ' With SIN_ETIQUETA_MAESTRA the label from the record is used as is; otherwise the
                ' label is stored in the class-level EtiquetaMaestra (later read by
                ' _CreaNuevoConjunto) and resolved through _RevisaContenedor to a container ID,
                ' which then serves as the label in the search.
                If _DetalleEmbarque.Nota1 = "SIN_ETIQUETA_MAESTRA" Then
                    .EtiquetaMaestra = CStr(IIf(_RegistroSurtido.IsNull("EtiquetaMaestra"), Nothing, _RegistroSurtido("EtiquetaMaestra")))
                Else
                    EtiquetaMaestra = CStr(IIf(_RegistroSurtido.IsNull("EtiquetaMaestra"), Nothing, _RegistroSurtido("EtiquetaMaestra")))
                    .IDContenedor = _RevisaContenedor(EtiquetaMaestra, _TransaccionDB)
                    .EtiquetaMaestra = .IDContenedor
                End If
                ' A result of 1 means matching sets were returned in _DataTableConjuntos; any
                ' other result is treated as no sets at all.
                If .SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.CierreEmbarque, _DataTableConjuntos, _DataRowConjunto) = 1 Then
                    _NumeroConjuntos = _DataTableConjuntos.Rows.Count
                    _I = 0
                    ' Sets are consumed in the order the query returned them. Example: 10 to close
                    ' with sets of 4 and 8 takes all 4 from the first (remaining 6) and 6 from the
                    ' second (remaining 0), leaving 2 in it.
                    Do While _CantidadPorCerrar > 0 And _I < _NumeroConjuntos And Not Err
                        _CantidadAplicada = 0
                        _DataRowConjunto = _DataTableConjuntos.Rows(_I)
                        _CantidadConjunto = Math.Round(CDbl(_DataRowConjunto("Cantidad")), 2)
                        If _CantidadConjunto < _CantidadPorCerrar Then
                            _CantidadAplicada = _CantidadConjunto
                        Else
                            _CantidadAplicada = _CantidadPorCerrar
                        End If
                        .IDConjunto = CStr(_DataRowConjunto("IDConjunto"))
                        ' Reloads the set by its key so the transaction and inventory calls see
                        ' its full data, not just the search fields.
                        .SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                        ' Movement type 7 is registered first; AndAlso skips the adjustment if
                        ' registration fails, and inventory is affected only when both succeed.
                        If _RegistraTransaccionConjunto(_Conjunto, _RegistroSurtido, _CantidadAplicada, 7, _TransaccionDB) AndAlso _AjustaConjunto(.IDConjunto, _CantidadAplicada, _TransaccionDB) Then
                            _AfectaInventario(_Conjunto, _RegistroSurtido, _CantidadAplicada, _TransaccionDB)
                        End If
                        ' Only a set whose whole rounded quantity was used goes to
                        ' _ConfirmaEliminarConjunto; a partly used set keeps its reduced quantity.
                        If _CantidadAplicada = _CantidadConjunto Then
                            _ConfirmaEliminarConjunto(.IDConjunto, _TransaccionDB)
                        End If
                        _CantidadPorCerrar -= _CantidadAplicada
                        _I += 1
                    Loop
                    ' Leftover quantity after the loop means the sets found did not cover the
                    ' record; the message identifies the record by document, detail, subdetail and
                    ' picking time.
                    If _CantidadPorCerrar > 0 Then
                        _Err = True
                        _ErrorStr = "No se encontro todo el producto asociado a los datos de surtido: " + _RegistroSurtido("IDDocumentoSalida") + ","
                        _ErrorStr += _RegistroSurtido("IDDetalleSalida").ToString() + "," + _RegistroSurtido("IDSubdetalleSalida").ToString() + ","
                        _ErrorStr += _RegistroSurtido("FechaHoraSurtido")
                    End If
                Else
                    _Err = True
                    _ErrorStr = "No existen conjuntos asociados a los datos de surtido: " + _RegistroSurtido("IDDocumentoSalida") + ","
                    _ErrorStr += _RegistroSurtido("IDDetalleSalida").ToString() + "," + _RegistroSurtido("IDSubdetalleSalida").ToString() + ","
                    _ErrorStr += _RegistroSurtido("FechaHoraSurtido")
                End If
            End With
        End If
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Closes the shipment detail named by the class's IDEmbarque and IDDetalleEmbarque within the
    ''' given transaction.
    ''' </summary>
    Private Sub _CierraEmbarque(ByVal _TransaccionDB As Object)
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _DetalleEmbarque As DetalleEmbarque_Class
        Dim _DataSetRegistroSurtido As DataSet = Nothing
        Dim _DataTableRegistroSurtido As DataTable = Nothing
        Dim _DataRowRegistroSurtido As DataRow
        Dim _I, _NumeroRegistrosSurtido As Integer

        _DetalleEmbarque = New DetalleEmbarque_Class

        With _DetalleEmbarque
            .IDEmbarque = IDEmbarque
            .IDDetalleEmbarque = IDDetalleEmbarque
            .Comando = _TransaccionDB.Cmd
            ' The shipment detail must load first because closing each record reads its
            ' CargaCamion and Nota1.
            .SeleccionaProceso()
            If Not .Err Then
                With _RegistroSurtido
                    .IDEmbarque = IDEmbarque
                    .IDDetalleEmbarque = IDDetalleEmbarque
                    ' Fetches the picking records selected for shipment closing; a query error is
                    ' copied into this instance's error fields and nothing is closed.
                    _DataSetRegistroSurtido = .Selecciona(RegistroSurtido_Class.TipoConsulta.CierreDeEmbarque)
                    If Not .Err Then
                        _DataTableRegistroSurtido = _DataSetRegistroSurtido.Tables(0)
                        If _DataTableRegistroSurtido.Rows.Count > 0 Then
                            With _DataTableRegistroSurtido
                                _NumeroRegistrosSurtido = _DataTableRegistroSurtido.Rows.Count
                                _I = 0
                                ' Records are processed one at a time and the loop stops once Err
                                ' is set, leaving later records untouched.
                                Do While _I < _NumeroRegistrosSurtido And Not Err
                                    _DataRowRegistroSurtido = _DataTableRegistroSurtido.Rows(_I)
                                    ' Records with no IDConjunto need a search for matching sets;
                                    ' records that carry one are passed to
                                    ' _CierraEmbarqueRegistroConConjunto instead.
                                    If _DataRowRegistroSurtido.IsNull("IDConjunto") Then
                                        _CierraEmbarqueRegistro(_DataRowRegistroSurtido, _DetalleEmbarque, _TransaccionDB)
                                    Else
                                        _CierraEmbarqueRegistroConConjunto(_DataRowRegistroSurtido, _DetalleEmbarque, _TransaccionDB)
                                    End If
                                    _I += 1
                                Loop
                            End With
                            ' Picking data is deleted and the shipment detail updated only when
                            ' every record closed without error; the deletion must succeed before
                            ' the detail is touched.
                            If Not Err Then
                                _EliminaDatosSurtido(_TransaccionDB)
                                If Not Err Then
                                    _AfectaDetalleEmbarque(_TransaccionDB)
                                End If
                            End If
                        Else
                            ' With no records to close, the same cleanup still runs, so an empty
                            ' shipment detail is closed as well.
                            If Not Err Then
                                _EliminaDatosSurtido(_TransaccionDB)
                                If Not Err Then
                                    _AfectaDetalleEmbarque(_TransaccionDB)
                                End If
                            End If
                        End If
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End With
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        _RegistroSurtido = Nothing
        _DetalleEmbarque = Nothing
        ' Both the data set and its table are disposed if they were created, including after
        ' errors.
        If Not _DataSetRegistroSurtido Is Nothing Then
            _DataSetRegistroSurtido.Dispose()
            _DataSetRegistroSurtido = Nothing
        End If
        If Not _DataTableRegistroSurtido Is Nothing Then
            _DataTableRegistroSurtido.Dispose()
            _DataTableRegistroSurtido = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Fills in the header task and the replenishment detail in memory only; nothing is saved here.
    ''' </summary>
    Private Sub _IniciaDatosTareaResurtido(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Tarea As Tarea_Class, ByRef _DetalleTareaResurtido As DetalleTareaResurtido_Class, ByVal _IDTipoReposicion As Integer)
        With _Tarea
            .IDBodega = _DetalleTareaSurtido.IDBodega
            .IDCompania = _DetalleTareaSurtido.IDCompania
            ' The task is type 6 in state 4 with priority 1; the armado state is 1 only for
            ' replenishment type 1, and 2 for any other type.
            .IDTipoTarea = 6
            If _IDTipoReposicion = 1 Then
                .IDEstadoArmado = 1
            Else
                .IDEstadoArmado = 2
            End If
            .FechaHora = Now
            .Prioridad = 1
            .IDEstadoTarea = 4
        End With
        With _DetalleTareaResurtido
            .IDCompania = _DetalleTareaSurtido.IDCompania
            .IDProducto = _DetalleTareaSurtido.IDProducto
            .IDBodega = _DetalleTareaSurtido.IDBodega
            ' Replenishment goes to the location the picking task took stock from, and the request
            ' time is copied from the task so both carry the same timestamp.
            .IDUbicacionDestino = _DetalleTareaSurtido.IDUbicacionOrigen
            .IDTipoReposicion = _IDTipoReposicion
            .FechaHoraSolicitud = _Tarea.FechaHora
            .IDEstadoTarea = 4
        End With
    End Sub

    ''' <summary>
    ''' Creates a replenishment task for the picked product at the picking origin location, using
    ''' the given replenishment type.
    ''' </summary>
    Private Sub _CreaTareaResurtido(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _IDTipoReposicion As Integer, ByVal _TransaccionDB As Object)
        Dim _Tarea As New Tarea_Class
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)

        _IniciaDatosTareaResurtido(_DetalleTareaSurtido, _Tarea, _DetalleTareaResurtido, _IDTipoReposicion)
        ' The product/location lookup decides whether to create anything: only when it sets Err
        ' does the method go on to generate an ID and insert; if it succeeds, nothing is written
        ' and no error is raised.
        _DetalleTareaResurtido.SeleccionaProceso(DetalleTareaResurtido_Class.TipoConsulta.ProductoUbicacion)
        If _DetalleTareaResurtido.Err Then
            With _Secuencia
                .IDBodega = _DetalleTareaSurtido.IDBodega
                .IDCompania = _DetalleTareaSurtido.IDCompania
                ' The new task ID comes from the task sequence for this warehouse and company and
                ' is shared by the task and its detail.
                _Tarea.IDTarea = .GeneraSecuencia()
                If Not .Err Then
                    _DetalleTareaResurtido.IDTarea = _Tarea.IDTarea
                    _Tarea.Comando = _TransaccionDB.Cmd
                    _DetalleTareaResurtido.Comando = _TransaccionDB.Cmd
                    ' The task header is inserted before the detail so the detail's IDTarea refers
                    ' to an existing task; a failed header insert skips the detail.
                    _Tarea.Agrega()
                    If Not _Tarea.Err Then
                        _DetalleTareaResurtido.Agrega()
                        If _DetalleTareaResurtido.Err Then
                            _Err = _DetalleTareaResurtido.Err
                            _ErrorStr = _DetalleTareaResurtido.ErrorStr
                        End If
                    Else
                        _Err = _Tarea.Err
                        _ErrorStr = _Tarea.ErrorStr
                    End If
                Else
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                End If
            End With
        End If
        _Tarea = Nothing
        _DetalleTareaResurtido = Nothing
        _Secuencia = Nothing
    End Sub

    ''' <summary>
    ''' Confirms cancellation for a shipment detail's tasks through the class-level _Tarea field, so
    ''' that object must already hold a usable command.
    ''' </summary>
    Private Sub _ConfirmaCancelacionTareas(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class)
        With _Tarea
            .IDEmbarque = _DetalleTareaSurtido.IDEmbarque
            .IDDetalleEmbarque = _DetalleTareaSurtido.IDDetalleEmbarque
            ' The tasks are confirmed first and the picking detail only if that succeeded; either
            ' failure sets _Err to True with the failing object's message.
            .Modifica(Tarea_Class.TipoModificacion.ConfirmaCancelacion)
            If Not .Err Then
                _DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.ConfirmaCancelacion)
                If _DetalleTareaSurtido.Err Then
                    _Err = True
                    _ErrorStr = _DetalleTareaSurtido.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = .ErrorStr
            End If
        End With
    End Sub

    ''' <summary>
    ''' Updates the picking origin location after stock leaves it: refreshes its row record when it
    ''' has one and may reopen the location.
    ''' </summary>
    Private Sub _AfectacionesUbicacion(ByVal _Ubicacion As Ubicacion_Class, ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _TransaccionDB As Object)
        Dim _Fila As Fila_Class
        Dim _Conjunto As Conjunto_Class
        Dim _CantidadActual As Double
        _Fila = New Fila_Class
        _Conjunto = New Conjunto_Class
        With _Conjunto
            .IDBodega = _DetalleTareaSurtido.IDBodega
            .IDUbicacion = _DetalleTareaSurtido.IDUbicacionOrigen
            .IDCompania = _DetalleTareaSurtido.IDCompania
            .IDProducto = _DetalleTareaSurtido.IDProducto
            .Comando = _TransaccionDB.Cmd
            ' Occupancy is the pallet count of sets of this product at the location plus those
            ' counted by the PorLlegar option.
            _CantidadActual = .CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntos, Conjunto_Class.TipoCuenta.CuentaPallet)
            _CantidadActual = _CantidadActual + .CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntosPorLlegar, Conjunto_Class.TipoCuenta.CuentaPallet)
        End With
        ' Only locations of type 3 keep a row record; the count decides in _AfectaFila whether it
        ' is kept or deleted.
        If _Ubicacion.IDTipoUbicacion = 3 Then
            _AfectaFila(_Ubicacion, _CantidadActual, _DetalleTareaSurtido, _TransaccionDB)
        End If
        _Ubicacion.Comando = _TransaccionDB.Cmd
        ' A location with usage 2 in state 2 is always set back to state 1; any other location is
        ' set to 1 only when occupancy is below capacity. Example: capacity 4 with 3 pallets
        ' present and none incoming gives 3 < 4, so a state-2 location becomes 1.
        If _Ubicacion.IDUsoUbicacion = 2 Then
            If _Ubicacion.IDEstadoUbicacion = 2 Then
                _Ubicacion.IDEstadoUbicacion = 1
                _Ubicacion.Modifica()
                If _Ubicacion.Err Then
                    _Err = _Ubicacion.Err
                    _ErrorStr = _Ubicacion.ErrorStr
                End If
            End If
        Else
            If _CantidadActual < _Ubicacion.Capacidad And _Ubicacion.IDEstadoUbicacion = 2 Then
                _Ubicacion.IDEstadoUbicacion = 1
                _Ubicacion.Modifica()
                If _Ubicacion.Err Then
                    _Err = _Ubicacion.Err
                    _ErrorStr = _Ubicacion.ErrorStr
                End If
            End If
        End If
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' The count arrives as an Integer, so the Double occupancy from the caller is converted on the
    ''' call.
    ''' </summary>
    Private Sub _AfectaFila(ByVal _Ubicacion As Ubicacion_Class, ByVal _CantidadActual As Integer, ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _TransaccionDB As Object)
        Dim _Fila As Fila_Class
        _Fila = New Fila_Class
        With _Fila
            .IDBodega = _Ubicacion.IDBodega
            .IDUbicacion = _Ubicacion.IDUbicacion
            .IDCompania = _DetalleTareaSurtido.IDCompania
            .IDProducto = _DetalleTareaSurtido.IDProducto
            .Comando = _TransaccionDB.cmd
            ' With pallets still present, the row record is looked up and inserted only if the
            ' lookup sets Err; a failed lookup followed by a successful insert leaves no error.
            ' With zero pallets the record is deleted.
            If _CantidadActual <> 0 Then
                .SeleccionaProceso()
                If .Err Then
                    .Agrega()
                    If .Err Then
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End If
            Else
                .Elimina()
                If .Err Then
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                End If
            End If
        End With
        _Fila = Nothing
    End Sub

    ''' <summary>
    ''' Gives the set a type-9 task row in state 1, inserting the row if the set has none or
    ''' updating the existing one.
    ''' </summary>
    Private Sub _AplicaSustitucionConjunto(ByVal _Conjunto As Conjunto_Class, ByRef _TransaccionDB As Object)
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        With _ConjuntoTarea
            .Comando = _TransaccionDB.cmd
            .IDConjunto = _Conjunto.IDConjunto
            .SeleccionaProceso()
            ' A lookup error is taken as no row; the insert then also needs the warehouse and
            ' current location of the set.
            If .Err Then
                .IDTipoTarea = 9
                .IDBodega = _Conjunto.IDBodega
                .IDUbicacionActual = _Conjunto.IDUbicacion
                .IDEstadoTarea = 1
                .Agrega()
                If .Err Then
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                End If
            Else
                .IDTipoTarea = 9
                .IDEstadoTarea = 1
                .Modifica()
                If .Err Then
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                End If
            End If
        End With
        _ConjuntoTarea = Nothing
    End Sub

    ''' <summary>
    ''' Builds in _ConjuntoAux, an object the caller keeps and reads afterwards, a copy of the
    ''' source set holding only the picked quantity, and inserts it with a new ID.
    ''' </summary>
    Private Sub _CreaNuevoConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _ConjuntoAux As Conjunto_Class, ByVal _CantidadSurtida As Double, ByRef _TransaccionDB As Object)
        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        _ConjuntoAux.Copia(_Conjunto)
        With _ConjuntoAux
            ' The new set has location 0, takes its container and label from the class-level
            ' EtiquetaMaestra, and records the source set in ConjuntoOrigen.
            .IDUbicacion = 0
            .Cantidad = _CantidadSurtida
            .IDContenedor = EtiquetaMaestra
            .EtiquetaMaestra = EtiquetaMaestra
            .ConjuntoOrigen = _Conjunto.IDConjunto
            .Observacion = "Creacion de conjunto por division en surtido"
        End With
        With _Secuencia
            .IDBodega = _Conjunto.IDBodega
            .IDCompania = _Conjunto.IDCompania
            ' The ID comes from the set sequence for the source's warehouse and company; if
            ' generation fails nothing is inserted.
            _ConjuntoAux.IDConjunto = .GeneraSecuencia
            If Not .Err Then
                _ConjuntoAux.Comando = _TransaccionDB.Cmd
                _ConjuntoAux.agrega()
                If _ConjuntoAux.Err Then
                    _Err = _ConjuntoAux.Err
                    _ErrorStr = _ConjuntoAux.ErrorStr
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        _Secuencia = Nothing

    End Sub

    ''' <summary>
    ''' Repoints picking records from the old set ID to the new one with a single
    ''' SustituyeConjuntoSurtido update.
    ''' </summary>
    Private Sub _SustituyeConjuntoEnRegistroSurtido(ByVal IDConjuntoAnterior As String, ByVal IDConjuntoNvo As String, ByVal TransaccionDB As Object)
        Dim RegistroSurtido As New RegistroSurtido_Class
        With RegistroSurtido
            .Comando = TransaccionDB.Cmd
            .IDConjuntoAnterior = IDConjuntoAnterior
            .IDConjunto = IDConjuntoNvo
            .Modifica(RegistroSurtido_Class.TipoModificacion.SustituyeConjuntoSurtido)
            If .Err Then
                _Err = True
                _ErrorStr = .ErrorStr
            End If
        End With
        RegistroSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Applies a pick to a set. Picking a whole set (tipo "Conjunto") just passes the set to
    ''' _AplicaEliminarConjunto; any other value splits off a new set.
    ''' </summary>
    Private Sub _AfectaConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _CantidadSurtida As Double, ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _TransaccionDB As Object, ByVal _TipoSurtido As String)
        Dim ConjuntoNvo As New Conjunto_Class

        If _TipoSurtido = "Conjunto" Then
            _AplicaEliminarConjunto(_Conjunto, _DetalleTareaSurtido, _TransaccionDB)
        Else
            ' Each split step runs only if the previous ones left no error: create the new set,
            ' register movement 42 for it, pass it to _AplicaEliminarConjunto, reduce the source
            ' by the picked amount, then mark the source and repoint the picking records.
            _CreaNuevoConjunto(_Conjunto, ConjuntoNvo, _CantidadSurtida, _TransaccionDB)
            If Not Err Then
                If _RegistraTransaccionConjuntoNvo(ConjuntoNvo, _CantidadSurtida, 42, _TransaccionDB) Then
                    _AplicaEliminarConjunto(ConjuntoNvo, _DetalleTareaSurtido, _TransaccionDB)
                    If Not Err Then
                        _AjustaConjunto(_Conjunto.IDConjunto, _CantidadSurtida, _TransaccionDB)
                        If Not Err Then
                            ' The comparison uses Cantidad held on the passed object, since
                            ' _AjustaConjunto receives only the ID. Example: source 10, picked 4
                            ' gives an adjustment; source 4, picked 4 gives the substitution task.
                            If _Conjunto.Cantidad = _CantidadSurtida Then
                                _AplicaSustitucionConjunto(_Conjunto, _TransaccionDB)
                            Else
                                _AplicaAjusteConjunto(_Conjunto, _TransaccionDB)
                            End If
                            If Not Err Then
                                ' Picking records still pointing at the source set are moved to
                                ' the new set that holds the picked quantity.
                                _SustituyeConjuntoEnRegistroSurtido(_Conjunto.IDConjunto, ConjuntoNvo.IDConjunto, _TransaccionDB)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ConjuntoNvo = Nothing
    End Sub

    ''' <summary>
    ''' Adds the document quantity to the detail's picked amount and saves it. The result is Not
    ''' _Err, so an error left by an earlier step also makes it return False.
    ''' </summary>
    Private Function _AfectaDetalleTarea(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean
        With _DetalleTareaSurtido
            .CantidadSurtida += _CantidadDocumento
            .Modifica()
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Return Not _Err
    End Function

    ''' <summary>
    ''' Sets the picking detail's state from its progress, saves it, and copies state, user and
    ''' equipment onto its parent task.
    ''' </summary>
    Private Function _AfectaEstadosTareaYDetalle(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _TransaccionDB As Object) As Boolean
        ' Exact equality on Doubles: the detail becomes state 8 only when picked equals required
        ' exactly, e.g. 10 of 10; 9.5 of 10 takes the other branch.
        If _DetalleTareaSurtido.CantidadSurtida = _DetalleTareaSurtido.CantidadRequerida Then
            _DetalleTareaSurtido.IDEstadoTarea = 8
        Else
            ' For non-manual picking an incomplete detail goes back to state 4 if
            ' _VerificaSurtirTarea allows it, otherwise 13, and is released from user and
            ' equipment; with manual picking its state is left as it was.
            If Not (DatosSurtido.SurtidoManual = "SI") Then
                If _VerificaSurtirTarea(_DetalleTareaSurtido, _TransaccionDB) Then
                    _DetalleTareaSurtido.IDEstadoTarea = 4
                Else
                    _DetalleTareaSurtido.IDEstadoTarea = 13
                End If
                _DetalleTareaSurtido.IDUsuario = Nothing
                _DetalleTareaSurtido.IDEquipo = 0
                ' The package number is reset only for TipoSurtido 1.
                If TipoSurtido = 1 Then
                    _DetalleTareaSurtido.NumeroPaquete = 0
                End If
            End If
        End If
        With _DetalleTareaSurtido
            .Modifica()
            If Not .Err Then
                ' The parent task is the class-level _Tarea, loaded by the detail's IDTarea, so it
                ' ends with the same state, user and equipment as the detail.
                With _Tarea
                    .IDTarea = _DetalleTareaSurtido.IDTarea
                    .SeleccionaProceso()
                    If Not .Err Then
                        .IDEstadoTarea = _DetalleTareaSurtido.IDEstadoTarea
                        .IDUsuario = _DetalleTareaSurtido.IDUsuario
                        .IDEquipo = _DetalleTareaSurtido.IDEquipo
                        .Modifica()
                        If .Err Then
                            _Err = .Err
                            _ErrorStr = .ErrorStr
                        End If
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End With
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Return Not _Err
    End Function

    ''' <summary>
    ''' Recomputes the shipment detail's picking, shipment and load states from its task totals and
    ''' pending picking records.
    ''' </summary>
    Private Sub _VerificaEstadoEmbarque(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _TransaccionDB As Object)
        Dim _NumeroTareas As Integer
        Dim _NumeroTareasCanTer As Integer
        Dim _DetalleEmbarque As DetalleEmbarque_Class
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _NumeroRegistrosSinUbicar As Integer
        Dim _SecuenciaCarga As Long

        ' Both totals are computed with SecuenciaCarga set to 0; the saved value is put back so
        ' the caller's object keeps its sequence.
        _SecuenciaCarga = _DetalleTareaSurtido.SecuenciaCarga
        _DetalleTareaSurtido.SecuenciaCarga = 0
        _NumeroTareas = _DetalleTareaSurtido.TotalTareasEmbarque
        _NumeroTareasCanTer = _DetalleTareaSurtido.TotalTareasEmbarqueCanTer()
        _DetalleTareaSurtido.SecuenciaCarga = _SecuenciaCarga
        ' Zero tasks is treated as an error and the shipment detail is not changed.
        If _NumeroTareas > 0 Then
            _DetalleEmbarque = New DetalleEmbarque_Class
            With _DetalleEmbarque
                .Comando = _TransaccionDB.cmd
                .IDEmbarque = _DetalleTareaSurtido.IDEmbarque
                .IDDetalleEmbarque = _DetalleTareaSurtido.IDDetalleEmbarque
                With _RegistroSurtido
                    .IDEmbarque = _DetalleTareaSurtido.IDEmbarque
                    .IDDetalleEmbarque = _DetalleTareaSurtido.IDDetalleEmbarque
                    .Comando = _TransaccionDB.cmd
                    ' Counts records still in the PorUbicarEnAnden query; the same object is
                    ' reused below for the SinCargarParaEmbarque count.
                    _NumeroRegistrosSinUbicar = .ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)
                End With
                .SeleccionaProceso()
                If Not .Err Then
                    ' Finished when the total equals TotalTareasEmbarqueCanTer and no record
                    ' awaits placement: states 6/6, plus load state 3 for truck-loaded shipments
                    ' with no SinCargarParaEmbarque records. Otherwise picking goes to 5 and
                    ' shipment to 4. Example: 5 tasks with 5 counted and 0 pending gives 6/6; 5
                    ' with 4 gives 5/4.
                    If _NumeroTareas = _NumeroTareasCanTer And _NumeroRegistrosSinUbicar = 0 Then
                        .IDEstadoEmbarque = 6
                        .IDEstadoSurtido = 6
                        If .CargaCamion = "SI" Then
                            If _RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.SinCargarParaEmbarque) = 0 Then
                                .IDEstadoCarga = 3
                            End If
                        End If
                    Else
                        .IDEstadoSurtido = 5
                        .IDEstadoEmbarque = 4
                    End If
                    .Modifica()
                    If .Err Then
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                Else
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                End If
            End With
        Else
            _Err = True
            _ErrorStr = "Ocurrio un error en la validación de los estados del embarque"
        End If
        _DetalleEmbarque = Nothing
    End Sub

End Class
