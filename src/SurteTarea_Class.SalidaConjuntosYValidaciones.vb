' Supports warehouse picking by confirming the dispatch of sets, deciding whether a master label
' may be used or reused, releasing picking tasks, validating docks and outbound documents, and
' reducing shipment-detail weight and volume after a de-assignment. Multi-step database work runs
' in one transaction from TipoTransaccionDB("strConnSQL"). Each data object in that transaction is
' given its Comando, and the work ends with Procesa to commit or Rollback to undo. Results and
' messages go back through the inherited _Err and _ErrorStr, but the meaning of _Err differs
' between methods, so read each one. _ConfirmaSalidaConjuntos drives _ConfirmaSalidaConjunto
' through the shared _ConjuntoTarea field, which must hold the set to confirm before that call.
Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class

#Region "Variables"

#End Region

#Region "Metodos Privados"
    ''' <summary>
    ''' Runs inside a transaction owned by the caller and never commits or rolls back. It deletes
    ''' the Fila row for the set's warehouse, location, company and product. If the location's use
    ''' is 2 (pasillo surtido), it also marks the matching pasillo row unavailable for picking. If
    ''' no other rows remain available, it calls DisponeParaSurtido. It returns True on success and
    ''' False when a step fails, so the local _Err means "ok" here, not "error".
    ''' </summary>
    Private Function _AfectacionesPorUltimoConjunto(ByVal _Conjunto As Conjunto_Class, ByRef _TransaccionDB As Object) As Boolean
        'Objetos y Variables
        Dim Objfila As New Fila_Class
        Dim ObjUbicacion As New Ubicacion_Class
        Dim ObjPasillo As New PasilloSurtido_Class
        Dim _Err As Boolean = True

        'Busca  y elimina la fila
        Objfila.IDBodega = _Conjunto.IDBodega
        Objfila.IDUbicacion = _Conjunto.IDUbicacion
        Objfila.IDCompania = _Conjunto.IDCompania
        Objfila.IDProducto = _Conjunto.IDProducto
        Objfila.Comando = _TransaccionDB.cmd
        Objfila.Elimina()

        ' From here on, _Err stays True only while every step has succeeded, and each later step
        ' runs only under that condition.
        _Err = Not Objfila.Err

        If _Err Then
            'Verifica el tipo de uso de la ubicación
            ObjUbicacion.IDBodega = _Conjunto.IDBodega
            ObjUbicacion.IDUbicacion = _Conjunto.IDUbicacion
            ' This lookup is not given _TransaccionDB.cmd. Only the delete and the pasillo calls
            ' from the update onward use the caller's command.
            ObjUbicacion.SeleccionaProceso()

            If Not ObjUbicacion.Err Then

                'Si es una ubicación de Pasillo Surtido
                If ObjUbicacion.IDUsoUbicacion = 2 Then

                    'Busca la ubicación como pasillo surtido y valida si esta disponible para surtido
                    ObjPasillo.IDBodega = _Conjunto.IDBodega
                    ObjPasillo.IDUbicacion = _Conjunto.IDUbicacion
                    ObjPasillo.IDCompania = _Conjunto.IDCompania
                    ObjPasillo.IDProducto = _Conjunto.IDProducto
                    ObjPasillo.SeleccionaProceso()

                    ' If the pasillo lookup reports an error, the update is skipped and the result
                    ' stays True.
                    If Not ObjPasillo.Err Then
                        'Si no está disponible se desactiva para surtido
                        ObjPasillo.DisponibleSurtido = "NO"

                        ' This Comando stays set for ExistenDisponibles and DisponeParaSurtido
                        ' below, so all three calls share the caller's transaction.
                        ObjPasillo.Comando = _TransaccionDB.cmd
                        ObjPasillo.Modifica()

                        If Not ObjPasillo.Err Then
                            ' From here, the availability check and DisponeParaSurtido run with
                            ' IDUbicacion 0 instead of the location just marked "NO".
                            ObjPasillo.IDUbicacion = 0

                            ' DisponeParaSurtido is called only when ExistenDisponibles returns
                            ' False, and only then can its error change the result.
                            If Not ObjPasillo.ExistenDisponibles Then
                                ObjPasillo.DisponeParaSurtido()

                                _Err = Not ObjPasillo.Err
                            End If

                        Else
                            _Err = Not ObjPasillo.Err
                        End If
                    End If
                End If
            Else
                ' A failed location lookup makes the result False, so the caller can roll back the
                ' delete done above.
                _Err = Not ObjUbicacion.Err
            End If
        End If

        ObjUbicacion = Nothing
        ObjPasillo = Nothing

        Return _Err

    End Function

    ''' <summary>
    ''' Precondition: the _ConjuntoTarea field must already hold the IDConjunto to confirm. All
    ''' changes share one transaction in this order: copy the set's TransConjunto rows to history,
    ''' delete them, move the location from state 2 to 1, delete the set-task row, then delete the
    ''' set. Any failed step skips the rest and rolls everything back. The outcome is not written to
    ''' _Err or _ErrorStr.
    ''' </summary>
    Private Sub _ConfirmaSalidaConjunto()
        'Objetos y variables
        Dim COBodega As Object
        Dim OconjTarea As New TransConjunto_Class
        Dim OConjunto As New Conjunto_Class
        Dim OUbicacion As New Ubicacion_Class

        Dim _Err As Boolean = True

        'Seleccina el conjunto de tarea a confirmar su salida
        _ConjuntoTarea.SeleccionaProceso()

        If Not _ConjuntoTarea.Err Then
            'Inicia la transacción
            COBodega = TipoTransaccionDB("strConnSQL")

            OConjunto.IDConjunto = _ConjuntoTarea.IDConjunto
            ' The set is loaded by key to get IDBodega and IDUbicacion for the location step. This
            ' read is not bound to COBodega.
            OConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            _Err = Not OConjunto.Err

            If _Err Then
                OconjTarea.Comando = COBodega.cmd
                OconjTarea.IDConjunto = _ConjuntoTarea.IDConjunto
                ' History is written before EliminaXConjunto, so the rows deleted next have
                ' already been copied. If the copy fails, nothing is deleted.
                OconjTarea.CopiaAHistorico()

                _Err = Not OconjTarea.Err
            End If

            If _Err Then
                ' OconjTarea still carries the Comando and IDConjunto set for the copy, so the
                ' delete hits the same rows in the same transaction.
                OconjTarea.EliminaXConjunto()
                _Err = Not OconjTarea.Err
            End If

            If _Err Then
                OUbicacion.IDBodega = OConjunto.IDBodega
                OUbicacion.IDUbicacion = OConjunto.IDUbicacion
                OUbicacion.Comando = COBodega.cmd
                OUbicacion.SeleccionaProceso()

                ' A failed location lookup does not stop the chain. _Err stays True and the
                ' deletions below still run. Only a failed Modifica stops them.
                If Not OUbicacion.Err Then
                    ' Only a location in state 2 is changed, to state 1. A location in any other
                    ' state is left as it is.
                    If OUbicacion.IDEstadoUbicacion = 2 Then
                        OUbicacion.IDEstadoUbicacion = 1
                        OUbicacion.Modifica()

                        _Err = Not OUbicacion.Err
                    End If
                End If
            End If

            If _Err Then
                ' _ConjuntoTarea gets the transaction command here, because its first lookup ran
                ' before the transaction was opened.
                _ConjuntoTarea.Comando = COBodega.cmd
                _ConjuntoTarea.Elimina()

                _Err = Not _ConjuntoTarea.Err
            End If

            If _Err Then
                OConjunto.Comando = COBodega.cmd
                OConjunto.Elimina()

                _Err = Not OConjunto.Err
            End If

            ' A commit happens only if every step kept _Err True. Otherwise all earlier writes in
            ' COBodega are undone together.
            If _Err Then
                'Se confirma la transacción
                Me.Procesa(COBodega)
            Else
                'Se deshace la transacción
                Me.Rollback(COBodega)
            End If

        End If
        OconjTarea = Nothing

        OConjunto = Nothing
        OUbicacion = Nothing

    End Sub

    ''' <summary>
    ''' Selects every set whose dispatch is pending confirmation and confirms each one through
    ''' _ConfirmaSalidaConjunto, one transaction per set. A set that fails is rolled back on its own
    ''' and the loop continues, because no per-set result is read. An exception stops the loop and
    ''' is recorded with _Err = True, so here True means failure.
    ''' </summary>
    Private Sub _ConfirmaSalidaConjuntos()
        'Objetos y Variables
        Dim ODataSet As DataSet
        Dim ODataTable As DataTable
        Dim ORow As DataRow

        Dim OconjTarea As New ConjuntoTarea_Class

        Try
            ' If the query reports an error, nothing is processed and the error is not copied to
            ' _Err.
            ODataSet = OconjTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorConfirmarSalida)

            If Not OconjTarea.Err Then
                ODataTable = ODataSet.Tables(0)

                'Si existen conjuntos pendientes de confirmarse la salida
                If ODataTable.Rows.Count > 0 Then
                    For Each ORow In ODataTable.Rows
                        ' A fresh object for each row keeps state from the previous set out of the
                        ' shared field that _ConfirmaSalidaConjunto reads.
                        _ConjuntoTarea = New ConjuntoTarea_Class

                        _ConjuntoTarea.IDConjunto = ORow.Item("IDConjunto")

                        _ConfirmaSalidaConjunto()

                        ' Clearing the field after each set means the catch block below appends an
                        ' IDConjunto only when the exception happened while a set was loaded.
                        _ConjuntoTarea = Nothing
                    Next
                End If
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            If Not _ConjuntoTarea Is Nothing Then
                _ErrorStr = ex.Message + " " + _ConjuntoTarea.IDConjunto
            End If
        Finally
            OconjTarea = Nothing
        End Try

        ' These checks run after the Try, so the data set is still disposed when the loop threw.
        ' It stays Nothing when Selecciona itself threw.
        If Not ODataSet Is Nothing Then
            ODataSet.Dispose()
            ODataSet = Nothing
        End If

        If Not ODataTable Is Nothing Then
            ODataTable.Dispose()
            ODataTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Decides whether a master label may be reused for the given shipment, shipment detail, load
    ''' sequence and user, and returns that decision. The reason for a rejection is left in
    ''' _ErrorStr. The label must be at most 15 characters, exist in EtiquetaMaestra, and have zero
    ''' counts in DetalleSalida and DetalleTareaSurtido. Its picking records from the reuse query
    ''' then decide the result: zero rows allow reuse, one or two rows are checked against the
    ''' shipment and state, and three or more are rejected.
    ''' </summary>
    Private Function _ValidaEtiquetaMaestra(ByVal _EtiquetaMaestra As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Int64, ByVal _SecuenciaCarga As Int32, ByVal _IDUsuario As String) As Boolean
        'Objetos y variables
        Dim OregistroS As New RegistroSurtido_Class
        Dim ODetEmbarque As New DetalleEmbarque_Class
        Dim ODetTareaS As New DetalleTareaSurtido_Class
        Dim OEtiquetaMaestra As New EtiquetaMaestra_Class
        Dim ODetalleSalida As New DetalleSalida_Class

        Dim _ExisteEtiquetaReutilizable As Boolean = False

        Dim DataSet As DataSet
        Dim Datatable As DataTable
        Dim DataRow As DataRow

        ' The label must not be Nothing, because Length is read directly. A 16-character label is
        ' rejected at once with the length message.
        If _EtiquetaMaestra.Length <= 15 Then
            OEtiquetaMaestra.EtiquetaMaestra = _EtiquetaMaestra
            OEtiquetaMaestra.SeleccionaProceso()

            If Not OEtiquetaMaestra.Err Then

                ODetalleSalida.EtiquetaMaestra = _EtiquetaMaestra

                'Valida que la etiqueta no este siendo utilizada para un surtido por selección abierto
                If ODetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorEtiquetaMaestra) = 0 Then

                    ODetTareaS.EtiquetaMaestra = _EtiquetaMaestra

                    If ODetTareaS.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaTareasDeEtiqMtra) = 0 Then
                        OregistroS.EtiquetaMaestra = _EtiquetaMaestra
                        DataSet = OregistroS.Selecciona(RegistroSurtido_Class.TipoConsulta.ValidaEtiquetaMaestraReuso)

                        If Not OregistroS.Err Then
                            Datatable = DataSet.Tables(0)

                            'Si no existe información se puede utilizar la etiqueta (No se ha utilizado para surtir)
                            If Datatable.Rows.Count = 0 Then
                                ' With no picking records, the label has never been used to pick
                                ' and can be reused freely.
                                _ExisteEtiquetaReutilizable = True

                                'Si solo existe un registro
                            ElseIf Datatable.Rows.Count = 1 Then
                                'Recuperá la información del registro
                                DataRow = Datatable.Rows(0)

                                'Verifica que el registro es del mismo embarque y secuencia de embarque del que se esta surtiendo
                                If DataRow.Item("IDEmbarque") = _IDEmbarque And DataRow.Item("IDDetalleEmbarque") = _IDDetalleEmbarque And DataRow.Item("SecuenciaCarga") = _SecuenciaCarga Then

                                    'Valida que el destino permita el uso de varias etiquetas maestras
                                    'Si no lo permite la etiqueta que se intenta utilizar no es válida para surtir
                                    ODetEmbarque.IDEmbarque = _IDEmbarque
                                    ODetEmbarque.IDDetalleEmbarque = _IDDetalleEmbarque
                                    ODetEmbarque.SeleccionaProceso()

                                    If Not ODetEmbarque.Err Then
                                        'Si el embarque es de cargas completas la etiqueta permite la reutilización de la misma etiqueta maestra
                                        If ODetEmbarque.CargaCamion = "SI" Then

                                            If DataRow.Item("IDEstadoRegistroSurtido") = 5 Then
                                                _ExisteEtiquetaReutilizable = True

                                            Else
                                                _ErrorStr = "La etiqueta no puede ser reutilizada por el momento"
                                            End If

                                            'Si la carga no es por cargas enteras de camión, la etiqueta permite la reutilización de la misma etiqueta maestra
                                        Else

                                            If DataRow.Item("IDEstadoRegistroSurtido") = 7 Then
                                                _ExisteEtiquetaReutilizable = True

                                            Else
                                                _ErrorStr = "La etiqueta no puede ser reutilizada por el momento"
                                            End If

                                        End If
                                    Else
                                        _Err = False
                                        _ErrorStr = ODetEmbarque.ErrorStr
                                    End If
                                Else
                                    _ErrorStr = "La etiqueta que se desea utilizar es de un embarque o secuencia de embarque diferente a la que se esta surtiendo"
                                End If

                                'Si existen dos registros
                            ElseIf Datatable.Rows.Count = 2 Then
                                ' The flag starts True and either row can clear it. Once it is
                                ' False, the check below skips the second row, so _ErrorStr keeps
                                ' the first row's reason.
                                _ExisteEtiquetaReutilizable = True
                                Dim i As Int16 = 0

                                ' The loop runs exactly twice, with i = 0 and i = 1, one pass for
                                ' each of the two rows.
                                Do
                                    If _ExisteEtiquetaReutilizable = True Then
                                        DataRow = Datatable.Rows(i)

                                        'Verifica que el registro sea di mismo embarque y la secuencia de embarque del que se esta surtiendo
                                        If DataRow.Item("IDEmbarque") = _IDEmbarque And DataRow.Item("IDDetalleEmbarque") = _IDDetalleEmbarque And DataRow.Item("SecuenciaCarga") = _SecuenciaCarga Then
                                            'Verifica que la etiqueta se encuentre en estado liberado, con el mismo IDUsuario y con el mismo destino con multietiqueta
                                            'O que este en estado surtido, cargada o verificada
                                            If DataRow.Item("IDEstadoRegistroSurtido") = 1 Then

                                                ' A state-1 record is accepted only when it carries
                                                ' the same non-null IDUsuario. For example, row user
                                                ' "A" with caller "A" keeps the flag, while caller
                                                ' "B" or a null user clears it.
                                                If Not DataRow.IsNull("IDUsuario") Then

                                                    If DataRow.Item("IDUsuario") <> _IDUsuario Then
                                                        _ExisteEtiquetaReutilizable = False
                                                        _ErrorStr = "La etiqueta no puede ser reutilizada por el momento"
                                                    End If

                                                Else
                                                    _ExisteEtiquetaReutilizable = False
                                                    _ErrorStr = "La etiqueta no puede ser reutilizada por el momento"
                                                End If

                                            Else
                                                'Si la carga no es por cargas enteras de camión, la etiqueta maestra se puede usar si esta ya fue surtida
                                                ODetEmbarque.IDEmbarque = _IDEmbarque
                                                ODetEmbarque.IDDetalleEmbarque = _IDDetalleEmbarque
                                                ' For any state other than 1, the shipment detail is
                                                ' reloaded for this row. The record must then be in
                                                ' state 5 when CargaCamion is "SI" and in state 7
                                                ' otherwise. For example, rows in state 1 (same
                                                ' user) and state 7 with CargaCamion "NO" allow
                                                ' reuse.
                                                ODetEmbarque.SeleccionaProceso()

                                                If Not ODetEmbarque.Err Then
                                                    If ODetEmbarque.CargaCamion = "SI" Then

                                                        If DataRow.Item("IDEstadoRegistroSurtido") <> 5 Then
                                                            _ExisteEtiquetaReutilizable = False
                                                            _ErrorStr = "La etiqueta no puede ser reutilizada por el momento"
                                                        End If

                                                    ElseIf DataRow.Item("IDEstadoRegistroSurtido") <> 7 Then
                                                        _ExisteEtiquetaReutilizable = False
                                                        _ErrorStr = "La etiqueta no puede ser reutilizada por el momento"
                                                    End If
                                                Else
                                                    _ExisteEtiquetaReutilizable = False
                                                    _Err = False
                                                    _ErrorStr = ODetEmbarque.ErrorStr
                                                End If

                                            End If
                                        Else
                                            _ExisteEtiquetaReutilizable = False
                                            _ErrorStr = "La etiqueta que se desea utilizar es de un embarque o secuencia de embarque diferente a la que se esta surtiendo"
                                        End If
                                    End If
                                    i = i + 1
                                Loop While i <= 1

                            Else
                                ' Three or more picking records always reject the label.
                                _ErrorStr = "La etiqueta no puede ser reutilizada por el momento"
                            End If
                        Else
                            ' A query error copies its message and leaves the result False.
                            _ErrorStr = OregistroS.ErrorStr
                        End If
                    Else
                        _Err = False
                        _ErrorStr = "La etiqueta se encuentra en uso para surtido multianden"
                    End If
                Else
                    _Err = False
                    _ErrorStr = "La etiqueta se encuentra en uso para surtido por selección"
                End If
            Else
                _ErrorStr = "La etiqueta maestra indicada no es valida para el sistema. No existe en el sistema en la entidad EtiquetaMaestra"
            End If
        Else
            _ErrorStr = "La longitud de la etiqueta maestra no debe exceder los 15 caracteres"
        End If

        OregistroS = Nothing
        OEtiquetaMaestra = Nothing
        ODetEmbarque = Nothing
        ODetTareaS = Nothing
        ODetalleSalida = Nothing

        If Not DataSet Is Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If

        If Not Datatable Is Nothing Then
            Datatable.Dispose()
            Datatable = Nothing
        End If

        DataRow = Nothing

        ' True only when one of the accepted paths above set the flag. Every other path returns
        ' False.
        Return _ExisteEtiquetaReutilizable
    End Function

    ''' <summary>
    ''' Validates a master label for first use. It applies the same length, existence and in-use
    ''' checks as the reuse overload, then requires that the label has no picking records at all.
    ''' The outcome goes to _Err with the opposite of the usual sense: True when the label is valid,
    ''' False with a message in _ErrorStr for every rejection.
    ''' </summary>
    Private Function _ValidaEtiquetaMaestra(ByVal _EtiquetaMaestra As String) As Boolean
        'Objetos y variables
        Dim OregistroS As New RegistroSurtido_Class
        Dim ODetTareaS As New DetalleTareaSurtido_Class
        Dim OEtiquetaMaestra As New EtiquetaMaestra_Class
        Dim ODetalleSalida As New DetalleSalida_Class

        Dim DataSet As DataSet
        Dim Datatable As DataTable

        If _EtiquetaMaestra.Length <= 15 Then
            OEtiquetaMaestra.EtiquetaMaestra = _EtiquetaMaestra
            OEtiquetaMaestra.SeleccionaProceso()

            If Not OEtiquetaMaestra.Err Then

                ODetalleSalida.EtiquetaMaestra = _EtiquetaMaestra

                'Valida que la etiqueta no este siendo utilizada para un surtido por selección abierto
                If ODetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorEtiquetaMaestra) = 0 Then
                    ODetTareaS.EtiquetaMaestra = _EtiquetaMaestra

                    If ODetTareaS.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaTareasDeEtiqMtra) = 0 Then
                        OregistroS.EtiquetaMaestra = _EtiquetaMaestra
                        DataSet = OregistroS.Selecciona(RegistroSurtido_Class.TipoConsulta.ValidaEtiquetaMaestra)

                        If Not OregistroS.Err Then
                            Datatable = DataSet.Tables(0)

                            'Si no existe información se puede utilizar la etiqueta (No se ha utilizado para surtir)
                            If Datatable.Rows.Count = 0 Then
                                ' _ErrorStr is cleared on acceptance, so a message from an earlier
                                ' call does not remain alongside a True _Err.
                                _Err = True
                                _ErrorStr = Nothing
                            Else
                                ' Any picking record, even one, marks the label as already
                                ' registered.
                                _Err = False
                                _ErrorStr = "La etiqueta indicada ya se encuentra registrada"
                            End If
                        Else
                            _Err = False
                            _ErrorStr = OregistroS.ErrorStr
                        End If
                    Else
                        _Err = False
                        _ErrorStr = "La etiqueta se encuentra en uso para surtido multianden"
                    End If
                Else
                    _Err = False
                    _ErrorStr = "La etiqueta se encuentra en uso para surtido por selección"
                End If

            Else
                _Err = False
                _ErrorStr = "La etiqueta no es valida para el sistema. No existe en la entidad EtiquetaMaestra"
            End If
        Else
            _Err = False
            _ErrorStr = "La longitud de la etiqueta maestra no debe exceder los 15 caracteres"
        End If

        OregistroS = Nothing
        OEtiquetaMaestra = Nothing
        ODetTareaS = Nothing
        ODetalleSalida = Nothing

        If Not DataSet Is Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If

        If Not Datatable Is Nothing Then
            Datatable.Dispose()
            Datatable = Nothing
        End If

        Return Err
    End Function

    ''' <summary>
    ''' Validates a label for loading, which is the reverse of the first-use check: the label must
    ''' already have at least one picking record. No length, existence or in-use checks are made.
    ''' _Err is True with a cleared message when records exist, and False with a message when none
    ''' exist or the query fails.
    ''' </summary>
    Private Function _ValidaEtiquetaMaestraCarga(ByVal _EtiquetaMaestra As String) As Boolean
        Dim OregistroS As New RegistroSurtido_Class
        Dim DataSet As DataSet
        Dim Datatable As DataTable

        OregistroS.EtiquetaMaestra = _EtiquetaMaestra
        DataSet = OregistroS.Selecciona(RegistroSurtido_Class.TipoConsulta.ValidaEtiquetaMaestra)

        If Not OregistroS.Err Then
            Datatable = DataSet.Tables(0)

            'Si no existe información no se puede utilizar la etiqueta seleccionada (No se ha surtido)
            If Datatable.Rows.Count > 0 Then
                _Err = True
                _ErrorStr = Nothing
            Else
                _Err = False
                _ErrorStr = "No existen registros de surtido asociados a la etiqueta"
            End If
        Else
            _Err = False
            _ErrorStr = OregistroS.ErrorStr
        End If

        OregistroS = Nothing

        If Not DataSet Is Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If

        If Not Datatable Is Nothing Then
            Datatable.Dispose()
            Datatable = Nothing
        End If

        Return Err
    End Function

    ''' <summary>
    ''' Releases a task in one transaction. It loads the task and its picking detail, clears the
    ''' user, sets the equipment to 0 and sets state 4 on both, then commits. Both objects share the
    ''' transaction command, so the reads also run inside it. Any failure copies the failing
    ''' object's Err and ErrorStr into _Err and _ErrorStr, so True means failure here, and rolls
    ''' back.
    ''' </summary>
    Private Sub _LiberaTarea(ByVal _IDTarea As String)
        'Objetos y Variables
        Dim ObjTarea As New Tarea_Class
        Dim ObjDetTareaS As New DetalleTareaSurtido_Class
        Dim CompaniaODBDb As Object

        CompaniaODBDb = TipoTransaccionDB("strConnSQL")

        ObjTarea.Comando = CompaniaODBDb.Cmd
        ObjDetTareaS.Comando = CompaniaODBDb.Cmd

        ObjTarea.IDTarea = _IDTarea
        ObjTarea.SeleccionaProceso()

        If Not ObjTarea.Err Then
            ObjDetTareaS.IDTarea = _IDTarea
            ObjDetTareaS.SeleccionaProceso()

            If Not ObjDetTareaS.Err Then
                'Libera la tarea
                ObjTarea.IDUsuario = Nothing
                ObjTarea.IDEquipo = 0
                ObjTarea.IDEstadoTarea = 4 'liberada
                ' The task is written before its detail. If the detail write fails, the rollback
                ' also undoes this task change.
                ObjTarea.Modifica()

                If Not ObjTarea.Err Then
                    'Concluye el detalle de tarea
                    ObjDetTareaS.IDUsuario = Nothing
                    ObjDetTareaS.IDEquipo = 0
                    ObjDetTareaS.IDEstadoTarea = 4 'liberada
                    ObjDetTareaS.Modifica()

                    If Not ObjDetTareaS.Err Then
                        Me.Procesa(CompaniaODBDb)
                    Else
                        _Err = ObjDetTareaS.Err
                        _ErrorStr = ObjDetTareaS.ErrorStr
                        Me.Rollback(CompaniaODBDb)
                    End If
                Else
                    _Err = ObjTarea.Err
                    _ErrorStr = ObjTarea.ErrorStr

                    'Deshace la transacción
                    Me.Rollback(CompaniaODBDb)
                End If

            Else

                _Err = ObjDetTareaS.Err
                _ErrorStr = ObjDetTareaS.ErrorStr
                'Deshace la transacción
                Me.Rollback(CompaniaODBDb)
            End If
        Else
            _Err = ObjTarea.Err
            _ErrorStr = ObjTarea.ErrorStr
            'Deshace la transacción
            Me.Rollback(CompaniaODBDb)

        End If

        ObjTarea = Nothing
        ObjDetTareaS = Nothing

    End Sub

    ''' <summary>
    ''' Same release as the other overload, but the caller chooses the state written to the task and
    ''' its detail. Inside the same transaction it also unblocks the detail's origin location
    ''' (IDBloqueo 1) and runs the LiberacionTareas updates on the task and detail. The commit
    ''' happens only after all six database calls succeed. Otherwise the first failure's Err and
    ''' ErrorStr are copied and everything is rolled back.
    ''' </summary>
    Private Sub _LiberaTarea(ByVal _IDTarea As String, ByVal _IDEstadoTarea As Integer)
        'Objetos y Variables
        Dim ObjTarea As New Tarea_Class
        Dim ObjDetTareaS As New DetalleTareaSurtido_Class
        Dim ObjUbicacion As New Ubicacion_Class
        Dim CompaniaODBDb As Object

        CompaniaODBDb = TipoTransaccionDB("strConnSQL")

        ObjTarea.Comando = CompaniaODBDb.Cmd
        ObjDetTareaS.Comando = CompaniaODBDb.Cmd
        ObjUbicacion.Comando = CompaniaODBDb.Cmd

        ObjTarea.IDTarea = _IDTarea
        ObjTarea.SeleccionaProceso()

        If Not ObjTarea.Err Then
            ObjDetTareaS.IDTarea = _IDTarea
            ObjDetTareaS.SeleccionaProceso()

            If Not ObjDetTareaS.Err Then
                'Libera la tarea
                ObjTarea.IDUsuario = Nothing
                ObjTarea.IDEquipo = 0
                ObjTarea.IDEstadoTarea = _IDEstadoTarea
                ObjTarea.Modifica()

                If Not ObjTarea.Err Then
                    'Concluye el detalle de tarea
                    ObjDetTareaS.IDUsuario = Nothing
                    ObjDetTareaS.IDEquipo = 0
                    ObjDetTareaS.IDEstadoTarea = _IDEstadoTarea
                    ObjDetTareaS.Modifica()

                    If Not ObjDetTareaS.Err Then

                        ' The location comes from the detail's warehouse and origin location.
                        ' IDBodega is converted with CInt, which throws if the value cannot be
                        ' converted.
                        ObjUbicacion.IDBodega = CInt(ObjDetTareaS.IDBodega)
                        ObjUbicacion.IDUbicacion = ObjDetTareaS.IDUbicacionOrigen
                        ObjUbicacion.SeleccionaProceso()

                        If Not ObjUbicacion.Err Then
                            ObjUbicacion.IDBloqueo = 1 'Libre/No bloqueada
                            ObjUbicacion.Modifica()

                            If Not ObjUbicacion.Err Then
                                'Actualiza la cantidad surtida en unidad de manejo y origen
                                ObjTarea.IDBodega = ObjDetTareaS.IDBodega
                                ObjTarea.IDUbicacion = ObjDetTareaS.IDUbicacionOrigen
                                ObjTarea.IDCompania = ObjDetTareaS.IDCompania
                                ObjTarea.IDProducto = ObjDetTareaS.IDProducto
                                ObjTarea.Modifica(Tarea_Class.TipoModificacion.LiberacionTareas)

                                If Not ObjTarea.Err Then
                                    ObjDetTareaS.Modifica(DetalleTareaSurtido_Class.TipoModicacion.LiberacionTareas)

                                    If Not ObjDetTareaS.Err Then
                                        Me.Procesa(CompaniaODBDb)
                                    Else
                                        _Err = ObjDetTareaS.Err
                                        _ErrorStr = ObjDetTareaS.ErrorStr
                                        'Deshace la transacción
                                        Me.Rollback(CompaniaODBDb)
                                    End If
                                Else
                                    _Err = ObjTarea.Err
                                    _ErrorStr = ObjTarea.ErrorStr
                                    'Deshace la transacción
                                    Me.Rollback(CompaniaODBDb)
                                End If
                            Else
                                _Err = ObjUbicacion.Err
                                _ErrorStr = ObjUbicacion.ErrorStr

                                'Deshace la transacción
                                Me.Rollback(CompaniaODBDb)
                            End If
                        Else
                            ' A failed location lookup also rolls back the task and detail updates
                            ' already made in this transaction.
                            _Err = ObjUbicacion.Err
                            _ErrorStr = ObjUbicacion.ErrorStr

                            'Deshace la transacción
                            Me.Rollback(CompaniaODBDb)
                        End If
                    Else
                        _Err = ObjDetTareaS.Err
                        _ErrorStr = ObjDetTareaS.ErrorStr
                        'Deshace la transacción
                        Me.Rollback(CompaniaODBDb)

                    End If
                Else
                    _Err = ObjTarea.Err
                    _ErrorStr = ObjTarea.ErrorStr

                    'Deshace la transacción
                    Me.Rollback(CompaniaODBDb)
                End If
            Else

                _Err = ObjDetTareaS.Err
                _ErrorStr = ObjDetTareaS.ErrorStr
                'Deshace la transacción
                Me.Rollback(CompaniaODBDb)
            End If
        Else
            _Err = ObjTarea.Err
            _ErrorStr = ObjTarea.ErrorStr
            'Deshace la transacción
            Me.Rollback(CompaniaODBDb)

        End If

        ObjTarea = Nothing
        ObjDetTareaS = Nothing
        ObjUbicacion = Nothing

    End Sub
    ''' <summary>
    ''' Appends a description of the dock's most recent shipment detail to the existing _ErrorStr.
    ''' The lookup uses the keys already set on the object passed in, which _ValidaAnden fills with
    ''' warehouse and dock. States 3 and 4 add nothing, and a failed lookup adds nothing. _Err is
    ''' never changed here.
    ''' </summary>
    Private Sub _VerificaEmbarqueActualEnAnden(ByVal _DetalleEmbarque As DetalleEmbarque_Class)
        'Consulta el detalle de embarque más reciente que esta en el anden
        _DetalleEmbarque.SeleccionaProceso(DetalleEmbarque_Class.TipoConsulta.MasRecienteEnAnden)

        'Verifica último movimiento del embarque
        If Not _DetalleEmbarque.Err Then
            ' Each fragment starts with a space and is added with &=. For example, state 6 with
            ' load state 2 yields the base message plus " El embarque actual en el anden ya se
            ' termino de surtir, esta en proceso de carga".
            Select Case _DetalleEmbarque.IDEstadoEmbarque
                Case 3 'Empaquetado

                Case 4 'Despachado

                Case 1, 2       'Autorizado, Programado
                    _ErrorStr &= " El embarque actual en el anden aun no ha sido liberado"

                Case 5          'Empacando
                    _ErrorStr &= " El embarque actual en el anden se encuentra en proceso de empaque"

                Case 6          'En surtido
                    _ErrorStr &= " El embarque actual en el anden ya se termino de surtir"

                    'Verifica el estado de la carga
                    Select Case _DetalleEmbarque.IDEstadoCarga
                        Case 1 'En espera de cargar  
                            _ErrorStr &= ", esta listo para el proceso de carga"

                        Case 2 'En carga
                            _ErrorStr &= ", esta en proceso de carga"

                        Case 3 'Cerrado
                            _ErrorStr &= ", esta listo para cerrarse"

                    End Select
                Case 7
                    _ErrorStr &= " El embarque actual en el anden ya se termino de surtir, se encuentra cerrado"

            End Select

        End If


    End Sub

    ''' <summary>
    ''' Checks that the dock exists and has a shipment detail waiting to be picked. On success it
    ''' returns that detail's IDEmbarque and IDDetalleEmbarque through the ByRef parameters and
    ''' leaves _Err untouched. On failure the ByRef values keep whatever the caller passed, and _Err
    ''' = True signals the error.
    ''' </summary>
    Private Sub _ValidaAnden(ByVal _IDUsuario As String, ByVal _IDBodega As Int32, ByVal _IDAnden As Int32, ByRef _IDEmbarque As String, ByRef _IDDetalleEmbarque As Int32)
        'Objetos y Variables
        Dim ObjAnden As New Anden_Class
        Dim ObjDetEmbarque As New DetalleEmbarque_Class

        'Valida que el anden destino sea válido
        ObjAnden.IDBodega = _IDBodega
        ObjAnden.IDAnden = _IDAnden
        ObjAnden.SeleccionaProceso()

        If Not ObjAnden.Err Then
            ' verifica que existe algun pendiente de surtir en el anden 
            ObjDetEmbarque.IDBodega = _IDBodega
            ObjDetEmbarque.IDAnden = _IDAnden
            ' The PorSurtirEnAnden query uses only the warehouse and dock set here.
            ObjDetEmbarque.SeleccionaProceso(DetalleEmbarque_Class.TipoConsulta.PorSurtirEnAnden)

            If Not ObjDetEmbarque.Err Then
                'Recupera el embarque, secuencia de carga y secuencia 
                _IDEmbarque = ObjDetEmbarque.IDEmbarque
                _IDDetalleEmbarque = ObjDetEmbarque.IDDetalleEmbarque

            Else

                'Si hubo error
                _Err = True
                ' ObjDetEmbarque still holds the warehouse and dock, so the follow-up query
                ' inspects the same dock and appends its current state to this message.
                _ErrorStr = "No existe ningún detalle de embarque por surtirse en el anden indicado."

                'Verifica que el anden se encuentre libre o en proceso de surtido
                _VerificaEmbarqueActualEnAnden(ObjDetEmbarque)

            End If

        Else
            ' A failed dock lookup copies the dock object's Err and ErrorStr, so the shipment
            ' query is never run.
            _Err = ObjAnden.Err
            _ErrorStr = ObjAnden.ErrorStr
        End If

        ObjAnden = Nothing
        ObjDetEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Only checks that the dock exists and copies the dock object's Err and ErrorStr, replacing
    ''' any earlier _Err and _ErrorStr values, including on success.
    ''' </summary>
    Private Sub _ValidaAndenSalida(ByVal _IDUsuario As String, ByVal _IDBodega As Int32, ByVal _IDAnden As Int32)
        'Objetos y Variables
        Dim ObjAnden As New Anden_Class
        Dim ODetEmbarque As New DetalleEmbarque_Class

        'Valida que el anden destino sea válido
        ObjAnden.IDBodega = _IDBodega
        ObjAnden.IDAnden = _IDAnden
        ObjAnden.SeleccionaProceso()

        'Regresa la información del error de existir
        _Err = ObjAnden.Err
        _ErrorStr = ObjAnden.ErrorStr

        ObjAnden = Nothing
        ODetEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Resolves an outbound document from its own ID or, failing that, from a reference document
    ''' with the same string. It then returns the shipment, shipment detail and dock of its first
    ''' EmbarquesDocumento row through the ByRef parameters. Any failure sets _Err = True with a
    ''' message and leaves the ByRef values unchanged.
    ''' </summary>
    Private Sub _ValidaDocumento(ByVal IDUsuario As String, ByVal IDBodega As Int32, ByVal sIDDocumento As String, ByRef IDAnden As Int32, ByRef IDEmbarque As String, ByRef IDDetalleEmbarque As Int32)
        Dim ODocumentoS As New DocumentoSalida_Class
        Dim OAnden As New Anden_Class
        Dim ODetallee As New DetalleEmbarque_Class
        Dim ODetalleS As New DetalleSalida_Class

        Dim DSDocumentoS As DataSet
        Dim DTDocumentoS As DataTable

        ODocumentoS.IDDocumentoSalida = sIDDocumento
        ODocumentoS.SeleccionaProceso()

        'Si no existe el documento indicado
        If ODocumentoS.Err() Then
            'Busca el documento por el documento de referencia
            ODocumentoS.DocumentoReferencia = sIDDocumento
            ' The same input string is tried as a DocumentoReferencia only when the direct ID
            ' lookup fails.
            ODocumentoS.SeleccionaProceso(DocumentoSalida_Class.TipoConsulta.SeleccionaPorDocumentoReferencia)
        End If

        'Si existe el documento
        If Not ODocumentoS.Err Then

            'Por el id del documento recupera el anden del detalle
            ODetalleS.IDDocumentoSalida = ODocumentoS.IDDocumentoSalida
            ' The ID resolved by whichever lookup succeeded is used, so a document found by
            ' reference still supplies its real IDDocumentoSalida.
            DSDocumentoS = ODetalleS.Selecciona(DetalleSalida_Class.TipoConsulta.EmbarquesDocumento)

            If Not ODetalleS.Err() Then
                DTDocumentoS = DSDocumentoS.Tables(0)

                If DTDocumentoS.Rows.Count > 0 Then
                    ' When the document spans several shipments, only the first returned row is
                    ' used.
                    IDEmbarque = DTDocumentoS.Rows(0).Item("IDEmbarque")
                    IDDetalleEmbarque = DTDocumentoS.Rows(0).Item("IDDetalleEmbarque")
                    IDAnden = DTDocumentoS.Rows(0).Item("IDAnden")
                Else
                    _Err = True
                    _ErrorStr = "Verifique las condiciones del documento. No esta en condiciones para ser surtido por este proceso"
                End If
            Else
                _Err = True
                _ErrorStr = ODetalleS.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = "El documento indicado no existe en el sistema"
        End If

        If Not DSDocumentoS Is Nothing Then
            DSDocumentoS.Dispose()
            DSDocumentoS = Nothing
        End If

        If Not DTDocumentoS Is Nothing Then
            DTDocumentoS.Dispose()
            DTDocumentoS = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Runs inside the caller's transaction and never commits or rolls back. It loads the outbound
    ''' detail named by the row's document, detail and subdetail keys, works out the weight and
    ''' volume of the de-assigned quantity, and subtracts them from the shipment detail's totals.
    ''' Any failure copies that object's Err and ErrorStr, and success leaves _Err as it was.
    ''' </summary>
    Private Sub _AfectaDesAsignaEmbarque(ByVal _Registro As DataRow, ByVal _CantidadDesasignada As Double, ByVal _TransaccionDB As Object)
        Dim ODetalleS As New DetalleSalida_Class
        Dim ODetalleE As New DetalleEmbarque_Class
        Dim OProducto As New Producto_Class
        Dim dPesoTotalDesasignar, dVolumenTotalDesasignar, dPesoTotalDetE, dVolumenTotalDetE As Double

        ODetalleS.IDDocumentoSalida = _Registro.Item("IDDocumentoSalida")
        ODetalleS.IDDetalleSalida = _Registro.Item("IDDetalleSalida")
        ODetalleS.IDSubDetalleSalida = _Registro.Item("IDSubdetalleSalida")
        ODetalleS.Comando = _TransaccionDB.Cmd

        ODetalleS.SeleccionaProceso()

        If Not ODetalleS.Err() Then
            OProducto.IDCompania = ODetalleS.IDCompania
            OProducto.IDProducto = ODetalleS.IDProducto
            ' The product lookup is not given the transaction command, unlike the outbound detail
            ' and shipment detail calls.
            OProducto.SeleccionaProceso()

            If Not OProducto.Err() Then

                ' A product with IDUnidadCubicacion 1 uses Peso and Volumen. Any other value uses
                ' PesoPieza and VolumenPieza. For example, Peso 2.5 and Volumen 0.1 with 4 units
                ' de-assigned gives 10 and 0.4.
                If OProducto.IDUnidadCubicacion = 1 Then
                    dPesoTotalDesasignar = OProducto.Peso * _CantidadDesasignada
                    dVolumenTotalDesasignar = OProducto.Volumen * _CantidadDesasignada
                Else
                    dPesoTotalDesasignar = OProducto.PesoPieza * _CantidadDesasignada
                    dVolumenTotalDesasignar = OProducto.VolumenPieza * _CantidadDesasignada
                End If

                ODetalleE.Comando = _TransaccionDB.Cmd
                ODetalleE.IDEmbarque = ODetalleS.IDEmbarque
                ODetalleE.IDDetalleEmbarque = ODetalleS.IDDetalleEmbarque

                ODetalleE.SeleccionaProceso()

                If Not ODetalleE.Err() Then

                    ' No lower bound is applied. For example, a detail Peso of 100 minus 10 gives
                    ' 90, and de-assigning more than is recorded gives a negative total.
                    dPesoTotalDetE = ODetalleE.Peso - dPesoTotalDesasignar
                    dVolumenTotalDetE = ODetalleE.Volumen - dVolumenTotalDesasignar
                    ODetalleE.Peso = dPesoTotalDetE
                    ODetalleE.Volumen = dVolumenTotalDetE

                    ODetalleE.Modifica()
                    ' Only a failed update writes _Err and _ErrorStr. The caller must check them
                    ' to decide on a rollback.
                    If ODetalleE.Err() Then
                        _Err = ODetalleE.Err()
                        _ErrorStr = ODetalleE.ErrorStr()

                    End If

                Else
                    _Err = ODetalleE.Err()
                    _ErrorStr = ODetalleE.ErrorStr()

                End If
            Else
                _Err = OProducto.Err()
                _ErrorStr = OProducto.ErrorStr()

            End If
        Else
            _Err = ODetalleS.Err()
            _ErrorStr = ODetalleS.ErrorStr()

        End If

        ODetalleE = Nothing
        OProducto = Nothing
        ODetalleS = Nothing
    End Sub

#End Region


End Class
