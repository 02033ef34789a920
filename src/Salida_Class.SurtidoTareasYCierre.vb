' Picks the pending tasks of one shipment detail and maintains the shipment data used when it is
' closed. _SurtidoTareas loads the detail's tasks in location order and _RecorreTareas walks them
' after making sure a master label exists. For each pending row, _SurtidoTarea reserves the task
' in its own transaction, _SurtidoProducto chooses weighed or unweighed picking, and
' _ValidaDatosSurtido caps and rounds the quantity taken. The remaining members restore or claim
' transport units and the dock, update the shipment detail, check readiness and call the closing
' routine, most of them through the shared TransaccionDB command. Each step reports failure by
' setting the inherited _Err and _ErrorStr, which the loop checks after every row to stop early,
' and _EtiquetaMaestra carries the label from its creation into every row.
Imports Microsoft.VisualBasic

Partial Public Class Salida_Class : Inherits ErrorGenerica_Class

#Region "Declaraciones Privadas"

#End Region

#Region "Funciones Privadas"

#Region "Surtido de Tarea"

#Region "Valida Datos de Surtido"
    ''' <summary>
    ''' Decides how much one task takes and whether picking may continue; _Cantidad is ByRef and
    ''' leaves reduced by what was taken. With a set IDConjunto the take is capped by the pallet
    ''' quantity, so asking for 10 from a pallet of 6 takes 6 and leaves 4; without one the whole
    ''' amount is taken and _Cantidad becomes 0. Quantity and set-check failures set _Err and
    ''' _ErrorStr here, while a failed _ObtieneCantidadConjunto returns False without setting them
    ''' in this method.
    ''' </summary>
    Private Function _ValidaDatosSurtido(ByRef _DatosSurtir As LORSANIX.DatosSurtir_Class, ByRef _Cantidad As Double) As Boolean
        Dim Tarea As New ColaTarea_Class
        Dim Validado As Boolean = False


        ' Validado starts False, so when _ObtieneCantidadConjunto returns False none of the
        ' branches below run and the method returns False.
        If _DatosSurtir.IDConjunto <> Nothing Then
            'Obtiene cantidad a Surtir Anterior de acuerdo al tipo de movimiento
            If _ObtieneCantidadConjunto(_DatosSurtir) = True Then

                ' Taking the smaller of the requested amount and the pallet quantity keeps the
                ' take within what the set holds.
                If _Cantidad <= _DatosSurtir.CantidadTarima Then
                    _DatosSurtir.CantidadTomada = _Cantidad
                Else
                    _DatosSurtir.CantidadTomada = _DatosSurtir.CantidadTarima
                End If

                ' Because _Cantidad is ByRef, the caller sees the remaining amount after this
                ' reduction.
                _Cantidad = _Cantidad - _DatosSurtir.CantidadTomada

                'Es salida (El surtido de la tarea es anterior)
                If _DatosSurtir.IDTipoMovimiento = 1 Then
                    ' Only movement type 1 needs ColaTarea_Class to confirm that the set belongs
                    ' to the task; other types pass with the capped amount. On a failed check,
                    ' Tarea's error replaces this object's error.
                    If Tarea.ValidaConjuntoSurtido(_DatosSurtir.IDTarea, _DatosSurtir.IDConjunto) = True Then
                        Validado = True
                        ' Clearing the flags means a stale error from an earlier row cannot stop
                        ' the caller's loop once this check passes.
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        Validado = False
                        _Err = Tarea.Err
                        _ErrorStr = Tarea.ErrorStr
                    End If
                Else
                    Validado = True
                End If
            End If
        Else
            Validado = True
            _DatosSurtir.CantidadTomada = _Cantidad
            _Cantidad = _Cantidad - _DatosSurtir.CantidadTomada
        End If


        'si no tiene ningun problema con el conjunto procede a realizar la validación de cantidades
        If Validado = True Then

            If Not IsNothing(_DatosSurtir.CantidadTomada) Then
                'Verifica que se encuentre disponible para surtirse
                If IsNumeric(_DatosSurtir.CantidadTomada) = True Then
                    ' A zero take is accepted only if
                    ' DesgloseDetalleTareaSurtido_Class.CancelaSurtidoSurtidor succeeds for the
                    ' task. Both CantidadATomar and CantidadTomada then end at 0, and
                    ' _SurtidoProductoSinPeso reads that value to decide between closing and
                    ' registering.
                    If _DatosSurtir.CantidadTomada = 0 Then
                        Dim Tareas As New DesgloseDetalleTareaSurtido_Class

                        Tareas.IDTarea = _DatosSurtir.IDTarea()

                        If Tareas.CancelaSurtidoSurtidor() = True Then
                            Validado = True
                            _DatosSurtir.CantidadATomar = _DatosSurtir.CantidadTomada
                            _DatosSurtir.CantidadTomada = 0
                        Else
                            Validado = False
                            _Err = True
                            _ErrorStr = "La cantidad a surtir debe ser mayor a cero para el producto " & _DatosSurtir.IDProducto
                        End If

                        Tareas = Nothing


                    Else
                        Validado = True
                        ' CantidadATomar keeps the unrounded amount while CantidadTomada is
                        ' rounded to nDECIMALES places; for example, 2.3456 with nDECIMALES = 2
                        ' leaves 2.3456 in CantidadATomar and 2.35 in CantidadTomada.
                        _DatosSurtir.CantidadATomar = _DatosSurtir.CantidadTomada
                        'Coloca la cantidad a surtir con los decimales permitidos
                        _DatosSurtir.CantidadTomada = Math.Round(_DatosSurtir.CantidadTomada, nDECIMALES)

                    End If

                Else
                    Validado = False
                    _Err = True
                    _ErrorStr = "La cantidad a surtir debe ser un valor numérico para el producto " & _DatosSurtir.IDProducto
                End If
            Else
                Validado = False
                _Err = True
                _ErrorStr = "No ha indicado la cantidad a surtir para el producto " & _DatosSurtir.IDProducto

            End If
        End If

        'libera el objeto
        Tarea = Nothing

        _ValidaDatosSurtido = Validado
    End Function
#End Region

#Region "Surtido Producto sin Peso"
    ''' <summary>
    ''' Realiza El proceso del surtido de producto cuando el producto no requiere ser pesado
    ''' </summary>
    ''' <param name="_DatosSurtir">Objeto tipo DatosSurtir en donde se encuentra la información a surtir, así como la información del usuario, equipo, etc</param>
    ''' <param name="_Cantidad">Cantidad a Surtir</param>
    ''' <returns>True/False</returns>
    Private Function _SurtidoProductoSinPeso(ByVal _DatosSurtir As LORSANIX.DatosSurtir_Class, ByRef _Cantidad As Double) As Boolean

        ' Defaults to False, so each failed validation returns False; only the close or register
        ' branches can turn it True.
        _SurtidoProductoSinPeso = False

        'Realiza todas las validacione(s) de la surtidora
        If _ValidaDatosSurtido(_DatosSurtir, _Cantidad) = True Then

            'Valida cantidades
            If _ValidaCantidades(_DatosSurtir) = True Then

                'Verifica que la cantidad a surtir sea mayor a cero para cerrar la tarea (ya surtido??), si hay alguna razón para que no pueda surtirse el producto, debe suspenderse la tarea
                If _DatosSurtir.CantidadTomada = 0 And _DatosSurtir.IDTipoMovimiento <> 1 Then
                    'Cierra la tarea
                    If _CierraTarea(_DatosSurtir) = True Then
                        ' Reached only for a zero take on a movement type other than 1, and the
                        ' result depends solely on _CierraTarea; a zero take on type 1 goes
                        ' through the register branch instead.
                        _SurtidoProductoSinPeso = True
                    End If
                Else
                    'Realiza el surtido (entidad DetalleTareaSurtido, ColaTAreas)
                    If _RegistraSurtido(_DatosSurtir) = True Then
                        ' The result comes from _RegistraProductoEnAnden. The label is copied back
                        ' only after _RegistraSurtido succeeds, and it is taken from the shared
                        ' _EtiquetaMaestra set by _CreaEtiquetaSurtido or _BuscaEtiquetaDocumento.
                        _SurtidoProductoSinPeso = _RegistraProductoEnAnden(_DatosSurtir)
                        'indica la etiqueta maestra utilizada para surtir la tarea
                        _DatosSurtir.EtiquetaMaestra = _EtiquetaMaestra
                    End If
                End If
            Else
                _SurtidoProductoSinPeso = False
            End If


        Else
            _SurtidoProductoSinPeso = False
        End If

    End Function
#End Region

#Region "Valida Si Existe Producto a Surtir"
    ''' <summary>
    ''' Asks ColaTarea_Class to assign the task's product to the user; on success, the set and the
    ''' weighing flag are copied into _DatosSurtir for the dispatch in _SurtidoProducto. On failure
    ''' the task is released through LiberaTarea with 1 and False is returned, without Tarea's error
    ''' being copied to this object.
    ''' </summary>
    Private Function _ExisteProductoSurtir(ByRef _DatosSurtir As LORSANIX.DatosSurtir_Class) As Boolean
        Dim Tarea As New ColaTarea_Class
        Dim ExisteProducto As Boolean = False

        Tarea.AsignaProductoSurtido(_DatosSurtir.IDUsuario, _DatosSurtir.IDTarea)

        If Tarea.Err = False Then
            _DatosSurtir.IDConjunto = Tarea.DatosSurtido.IDConjunto
            ' _SurtidoProducto compares this value with "NO" to choose the picking path.
            _DatosSurtir.ConPeso = Tarea.DatosSurtido.Pesar
            ExisteProducto = True
        Else
            'si hay un error lo libera
            Tarea.LiberaTarea(_DatosSurtir.IDTarea, 1)
        End If


        Tarea = Nothing
        Return ExisteProducto

    End Function

#End Region

#Region "Surtido de Producto"
    ''' <summary>
    ''' Routes a reserved task to weighed or unweighed picking: a ConPeso of exactly "NO" uses
    ''' _SurtidoProductoSinPeso and any other value uses _SurtidoProductoConPeso. When no product
    ''' could be assigned it still returns True, so _RecorreTareas moves on to the next row instead
    ''' of releasing the task and stopping.
    ''' </summary>
    Private Function _SurtidoProducto(ByVal _DatosSurtir As LORSANIX.DatosSurtir_Class, ByRef _Cantidad As Double) As Boolean


        _SurtidoProducto = False

        'Verifica que exista un producto a surtir
        If _ExisteProductoSurtir(_DatosSurtir) = True Then
            'valida el tipo de surtido (Con peso o sin peso)
            If _DatosSurtir.ConPeso = "NO" Then
                'sin peso (cantidad entera)
                _SurtidoProducto = _SurtidoProductoSinPeso(_DatosSurtir, _Cantidad)
            Else
                _SurtidoProducto = _SurtidoProductoConPeso(_DatosSurtir, _Cantidad)

            End If
        Else
            'Se libera la tarea en _ExisteProductoSurtir
            _SurtidoProducto = True
        End If

    End Function
#End Region

#Region "Valida Etiqueta Maestra"
    ''' <summary>
    ''' Returns True only when a label is set and ColaTarea_Class.ValidaEtiquetaMaestra accepts it;
    ''' a label equal to Nothing is rejected without a lookup, and the error fields are not touched
    ''' either way.
    ''' </summary>
    Private Function _ValidaEtiqueta(ByVal _DatosSurtir As LORSANIX.DatosSurtir_Class) As Boolean
        Dim Tarea As New ColaTarea_Class
        Dim EtiquetaValida As Boolean = False

        If _DatosSurtir.EtiquetaMaestra <> Nothing Then
            If Tarea.ValidaEtiquetaMaestra(_DatosSurtir.EtiquetaMaestra) = True Then
                EtiquetaValida = True
            End If
        End If

        'libera el objeto
        Tarea = Nothing

        Return EtiquetaValida
    End Function
#End Region

#Region "Busca Etiqueta Maestra del Documento"
    ''' <summary>
    ''' Looks up a master label already recorded for this shipment detail through
    ''' DetalleSalida_Class's EtiquetaMaestra query and stores the first returned row's value in the
    ''' shared _EtiquetaMaestra. It returns False for no rows or a query error, which makes
    ''' _CreaEtiquetaSurtido generate a new label, and DetalleSalida's error is not copied here.
    ''' </summary>
    Private Function _BuscaEtiquetaDocumento() As Boolean
        Dim Encontrada As Boolean = False
        Dim DetalleSalida As New DetalleSalida_Class
        Dim ConjuntoDatos As DataSet
        Dim TablaDatos As DataTable = Nothing

        DetalleSalida.IDEmbarque = DetalleEmbarque.IDEmbarque
        DetalleSalida.IDDetalleEmbarque = DetalleEmbarque.IDDetalleEmbarque
        ConjuntoDatos = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.EtiquetaMaestra)

        If DetalleSalida.Err = False Then
            TablaDatos = ConjuntoDatos.Tables(0)
            If TablaDatos.Rows.Count > 0 Then
                'Toma la etiqueta maestra ya asignada al documento
                _EtiquetaMaestra = TablaDatos.Rows(0).Item("EtiquetaMaestra")
                Encontrada = True
            End If
        End If

        'Libera objetos
        If Not ConjuntoDatos Is Nothing Then
            ' The data set and table are disposed whether or not a label was found, and the
            ' Nothing checks let this run even when neither was obtained.
            ConjuntoDatos.Dispose()
            ConjuntoDatos = Nothing
        End If

        If Not TablaDatos Is Nothing Then
            TablaDatos.Dispose()
            TablaDatos = Nothing
        End If

        Return Encontrada
    End Function
#End Region

#Region "Crea Etiqueta de Surtido"
    ''' <summary>
    ''' Ensures a master label exists before any task is picked. An existing label is reused and
    ''' only _EtiquetaMaestra is set. Otherwise a new value is drawn from the
    ''' SecuenciaEtiquetaMaestra sequence for the warehouse, written to _DatosSurtir, stored as an
    ''' EtiquetaMaestra_Class record, and copied into _EtiquetaMaestra once the insert succeeds.
    ''' </summary>
    Private Function _CreaEtiquetaSurtido(ByRef _DatosSurtir As LORSANIX.DatosSurtir_Class) As Boolean
        Dim Secuencia As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra)
        Dim Etiqueta As New EtiquetaMaestra_Class
        Dim Creada As Boolean = False

        'Si el documento no tiene etiqueta maestra genera una nueva
        If _BuscaEtiquetaDocumento() = False Then
            Secuencia.IDBodega = _DatosSurtir.IDBodega
            _DatosSurtir.EtiquetaMaestra = Secuencia.GeneraSecuencia()

            If Secuencia.Err = False Then
                Etiqueta.EtiquetaMaestra = _DatosSurtir.EtiquetaMaestra
                Etiqueta.IDBodega = _DatosSurtir.IDBodega
                Etiqueta.IDTipoEtiquetaMaestra = -1
                Etiqueta.Agrega()

                If Etiqueta.Err = False Then
                    Creada = True
                    ' _RecorreTareas copies _EtiquetaMaestra into every row, so it is assigned
                    ' only after the record was added.
                    _EtiquetaMaestra = Etiqueta.EtiquetaMaestra
                Else
                    _Err = True
                    _ErrorStr = Etiqueta.ErrorStr
                End If
            Else
                _Err = Secuencia.Err
                _ErrorStr = Secuencia.ErrorStr
            End If
        Else
            ' An existing label counts as created because _BuscaEtiquetaDocumento has already
            ' placed it in _EtiquetaMaestra.
            Creada = True
        End If

        'Libera los objetos
        Etiqueta = Nothing
        Secuencia = Nothing

        Return Creada
    End Function
#End Region

#Region "Modifica Estado de la Tarea"
    ''' <summary>
    ''' Moves a reserved task to state 5 and ends the transaction opened by _ApartaTarea. It commits
    ''' only when the detail read, the Tarea_Class update and the DetalleTareaSurtido_Class update
    ''' all succeed, and otherwise rolls back and copies the failing object's error. The transaction
    ''' is therefore finished on every path and cannot be used after this returns.
    ''' </summary>
    Private Function _ModificaEstadoTarea(ByVal _DatosSurtir As LORSANIX.DatosSurtir_Class, ByVal _Tarea As Tarea_Class, ByVal _TransaccionDB As Object) As Boolean
        Dim DetalleTarea As New DetalleTareaSurtido_Class
        Dim Modificado As Boolean = False

        DetalleTarea.IDTarea = _DatosSurtir.IDTarea
        DetalleTarea.Comando = _TransaccionDB.Cmd
        ' Reading the detail before any update means a missing or unreadable detail rolls back
        ' before the task's state is touched.
        DetalleTarea.SeleccionaProceso()

        If DetalleTarea.Err = False Then
            _Tarea.IDEstadoTarea = 5
            _Tarea.IDUsuario = _DatosSurtir.IDUsuario
            _Tarea.IDEquipo = _DatosSurtir.IDEquipo
            ' The task is updated before its detail; because both share the transaction, a failed
            ' detail update rolls back the task change as well.
            _Tarea.Modifica()

            If _Tarea.Err = False Then
                DetalleTarea.Comando = _TransaccionDB.cmd
                DetalleTarea.IDEstadoTarea = 5
                DetalleTarea.IDUsuario = _DatosSurtir.IDUsuario
                DetalleTarea.IDEquipo = _DatosSurtir.IDEquipo
                DetalleTarea.Modifica()

                If DetalleTarea.Err = False Then
                    _TransaccionDB.Commit()
                    Modificado = True
                Else
                    _TransaccionDB.RollBack()
                    _Err = DetalleTarea.Err
                    _ErrorStr = DetalleTarea.ErrorStr
                End If
            Else
                _TransaccionDB.RollBack()
                _Err = _Tarea.Err
                _ErrorStr = _Tarea.ErrorStr
            End If
        Else
            _TransaccionDB.Rollback()
            _Err = DetalleTarea.Err
            _ErrorStr = DetalleTarea.ErrorStr
        End If

        'Libera el objeto
        DetalleTarea = Nothing

        Return Modificado
    End Function
#End Region

#Region "Aparta Tarea"
    ''' <summary>
    ''' Reserves a task for the current user and equipment in a new transaction from
    ''' TipoTransaccionDB("strConnSQL"). It applies the ApartaTarea modification and rereads the
    ''' task on the same command. A task that is free, or already held by the same user and
    ''' equipment, is handed with the open transaction to _ModificaEstadoTarea to commit. A task
    ''' held by anyone else, or any failed step, rolls back and sets the error.
    ''' </summary>
    Private Function _ApartaTarea(ByVal _DatosSurtir As LORSANIX.DatosSurtir_Class) As Boolean
        Dim Tarea As New Tarea_Class
        Dim TransaccionTarea As Object
        Dim Apartada As Boolean = False

        TransaccionTarea = TipoTransaccionDB("strConnSQL")

        Tarea.IDTarea = _DatosSurtir.IDTarea
        Tarea.Comando = TransaccionTarea.Cmd
        Tarea.Modifica(Tarea_Class.TipoModificacion.ApartaTarea)

        If Tarea.Err = False Then
            Tarea.SeleccionaProceso()

            If Tarea.Err = False Then
                'La tarea no está apartada o ya la tiene apartada el mismo usuario con el mismo equipo
                If Tarea.IDUsuario = Nothing And Tarea.IDEquipo = 0 Then
                    ' A free task is one with no user and equipment 0, and both conditions must
                    ' hold.
                    Apartada = _ModificaEstadoTarea(_DatosSurtir, Tarea, TransaccionTarea)
                ElseIf Tarea.IDUsuario = _DatosSurtir.IDUsuario And Tarea.IDEquipo = _DatosSurtir.IDEquipo Then
                    ' Because _SurtidoTarea always sets IDEquipo to -1, a task reserved earlier by
                    ' the same user through this path passes this check again.
                    Apartada = _ModificaEstadoTarea(_DatosSurtir, Tarea, TransaccionTarea)
                Else
                    TransaccionTarea.Rollback()
                    _Err = True
                    ' The message names the current holder's user and equipment, taken from the
                    ' reread row.
                    _ErrorStr = "El producto " & _DatosSurtir.IDProducto & " ya fue apartado por el usuario " & Tarea.IDUsuario & " con el equipo " & Tarea.IDEquipo
                End If
            Else
                TransaccionTarea.Rollback()
                _Err = Tarea.Err
                _ErrorStr = Tarea.ErrorStr
            End If
        Else
            TransaccionTarea.Rollback()
            _Err = Tarea.Err
            _ErrorStr = Tarea.ErrorStr
        End If

        'Libera el objeto
        Tarea = Nothing

        Return Apartada
    End Function
#End Region

#Region "Surtido de la Tarea"
    ''' <summary>
    ''' Picks one task row. It fills _DatosSurtir with the shipment detail's warehouse, company,
    ''' user, dock and this object's role, plus the fixed equipment -1, and reads the task detail.
    ''' It then reserves the task and copies the movement type and destination before calling
    ''' _SurtidoProducto. A failed detail read returns False with that error, and a failed
    ''' reservation returns False with the error set by _ApartaTarea.
    ''' </summary>
    Private Function _SurtidoTarea(ByRef _DatosSurtir As LORSANIX.DatosSurtir_Class, ByRef _Cantidad As Double) As Boolean
        ' Declared As Object, so its members are bound at run time.
        Dim DetalleTarea As Object = New DetalleTareaSurtido_Class
        Dim IDBodega As Long = DetalleEmbarque.IDBodega
        Dim IDCompania As Long = DetalleEmbarque.IDCompania
        Dim IDUsuario As String = DetalleEmbarque.IDUsuario
        Dim IDRol As Integer = _IDRol
        Dim IDEquipo As Integer = -1
        Dim IDAnden As Integer = DetalleEmbarque.IDAnden
        Dim Surtido As Boolean = False

        'Datos del usuario, equipo y anden que realizan el surtido
        _DatosSurtir.IDBodega = IDBodega
        _DatosSurtir.IDCompania = IDCompania
        _DatosSurtir.IDUsuario = IDUsuario
        _DatosSurtir.IDRol = IDRol
        _DatosSurtir.IDEquipo = IDEquipo
        _DatosSurtir.IDAnden = IDAnden

        DetalleTarea.IDTarea = _DatosSurtir.IDTarea
        ' No Comando is assigned to this object, unlike the reads inside _ApartaTarea; its
        ' movement type and destination are used only after the reservation succeeds.
        DetalleTarea.SeleccionaProceso()

        If DetalleTarea.Err = False Then
            If _ApartaTarea(_DatosSurtir) = True Then
                _DatosSurtir.IDTipoMovimiento = DetalleTarea.IDTipoMovimiento
                _DatosSurtir.IDUbicacionDestino = DetalleTarea.IDUbicacionDestino
                Surtido = _SurtidoProducto(_DatosSurtir, _Cantidad)
            Else
                Surtido = False
            End If
        Else
            _Err = DetalleTarea.Err
            _ErrorStr = DetalleTarea.ErrorStr
        End If

        'Libera el objeto
        DetalleTarea = Nothing

        Return Surtido
    End Function
#End Region

#End Region

#Region "Recorre Detalle Embarque"
    ''' <summary>
    ''' Walks the task rows in the order supplied by _SurtidoTareas and picks each pending one,
    ''' after ensuring a master label exists. If _CreaEtiquetaSurtido fails, no row is read and the
    ''' function returns False with that error. The result is the outcome of the most recent
    ''' _SurtidoTarea call, so it stays False when no row needed picking.
    ''' </summary>
    Private Function _RecorreTareas(ByVal ConjuntoDatos As DataSet) As Boolean
        Dim TablaDatos As DataTable
        Dim i As Integer = 0
        Dim IDUbicacionOrigen As Long
        Dim CantidadRequerida, CantidadAsignada, CantidadSurtida As Double
        Dim IDEstadoTarea As Integer
        Dim IDUsuario As String

        Dim DatosSurtido As New DatosSurtir_Class
        Dim Surtido As Double
        Dim SurtidoProducto As Boolean = False


        DatosSurtido.IDBodega = DetalleEmbarque.IDBodega
        If _CreaEtiquetaSurtido(DatosSurtido) = True Then

            TablaDatos = ConjuntoDatos.Tables(0)

            If TablaDatos.Rows.Count > 0 Then


                For Each Fila As DataRow In TablaDatos.Rows
                    ' Each row starts from a fresh DatosSurtir_Class carrying the shared label, so
                    ' fields set while picking one task do not leak into the next.
                    DatosSurtido = Nothing
                    DatosSurtido = New DatosSurtir_Class
                    DatosSurtido.EtiquetaMaestra = _EtiquetaMaestra
                    ' Null columns become Nothing, which reads as 0 once assigned to these numeric
                    ' variables; the tests below treat 0 as no origin location or no assigned
                    ' amount.
                    IDUbicacionOrigen = IIf(TablaDatos.Rows(i).IsNull("IDUbicacionOrigen") = True, Nothing, TablaDatos.Rows(i).Item("IDUbicacionOrigen"))
                    CantidadRequerida = TablaDatos.Rows(i).Item("CantidadRequerida")
                    CantidadAsignada = IIf(TablaDatos.Rows(i).IsNull("CantidadAsignada") = True, Nothing, TablaDatos.Rows(i).Item("CantidadAsignada"))
                    CantidadSurtida = TablaDatos.Rows(i).Item("CantidadSurtida")
                    IDEstadoTarea = TablaDatos.Rows(i).Item("IDEstadoTarea")
                    IDUsuario = IIf(TablaDatos.Rows(i).IsNull("IDUsuario") = True, Nothing, TablaDatos.Rows(i).Item("IDUsuario"))
                    ' The pending amount is the assigned quantity when one exists, otherwise the
                    ' required one, minus what was already picked. For example, required 10 with
                    ' assigned Null and picked 3 gives 7, while assigned 8 with picked 3 gives 5.
                    If CantidadAsignada = 0 Then
                        Surtido = CantidadRequerida - CantidadSurtida
                    Else
                        Surtido = CantidadAsignada - CantidadSurtida
                    End If

                    ' Only tasks in states 1 to 6 and 12 are considered; rows in any other state
                    ' are skipped with the error flags cleared.
                    If IDEstadoTarea = 1 Or IDEstadoTarea = 2 Or IDEstadoTarea = 3 Or IDEstadoTarea = 4 Or IDEstadoTarea = 5 Or IDEstadoTarea = 6 Or IDEstadoTarea = 12 Then
                        'Debe de revisar si su tarea tiene una ubicación de origen, si ésta no tiene ubicación es porque no hay existencia para obtenerla (Borrarla)
                        If Surtido > 0 Then
                            ' A row with nothing pending or no origin location is skipped with the
                            ' error flags cleared, so a stale _Err does not end the walk.
                            If IDUbicacionOrigen > 0 Then
                                DatosSurtido.IDTarea = TablaDatos.Rows(i).Item("IDTarea")
                                DatosSurtido.IDProducto = TablaDatos.Rows(i).Item("IDProducto")
                                DatosSurtido.IDUbicacion = TablaDatos.Rows(i).Item("IDUbicacionOrigen")
                                ' Surtido is passed ByRef and may be reduced by the pick, but it
                                ' is recomputed from the next row, so the reduction does not carry
                                ' over.
                                SurtidoProducto = _SurtidoTarea(DatosSurtido, Surtido)
                                If SurtidoProducto = True Then
                                Else
                                    ' A failed pick releases that task through _LiberaTarea and
                                    ' ends the walk at once, leaving later rows untouched and the
                                    ' result False.
                                    _LiberaTarea(DatosSurtido)
                                    GoTo Sale
                                End If
                            Else
                                'Señala que todo esta bien
                                _Err = False
                                _ErrorStr = Nothing
                            End If

                        Else
                            'Señala que todo esta bien
                            _Err = False
                            _ErrorStr = Nothing

                        End If
                    Else
                        'Señala que todo esta bien
                        _Err = False
                        _ErrorStr = Nothing

                    End If


                    'Si existe algún error sale
                    If _Err = True Then
                        ' Any error left after a row stops the walk, including one set during a
                        ' pick that still returned True.
                        GoTo Sale

                    End If

                    ' i advances once per pass, so TablaDatos.Rows(i) stays on the same row as
                    ' Fila until a GoTo leaves the loop.
                    i = i + 1
                Next

            Else
                ' An empty task list is reported as an error, and the result stays False.
                _Err = True
                _ErrorStr = "Falta información en la entidad Conjunto para el IDConjunto "

            End If


' Reached after the loop and from both GoTo jumps, so the table is disposed before the result is
' set on every path inside the label block.
Sale:       If Not TablaDatos Is Nothing Then
                TablaDatos.Dispose()
                TablaDatos = Nothing
            End If


            _RecorreTareas = SurtidoProducto


        End If

    End Function
#End Region

#Region "Surtido de Tareas"
    ''' <summary>
    ''' Loads the tasks through the TareasDeEmbarque query, sorted ascending by IDSector, IDPasillo,
    ''' IDLado, Posx, PosY, then product and task, and hands them to _RecorreTareas. On a query
    ''' error it copies that error, and the result stays False because it is never assigned on that
    ''' path. The data set is disposed in both cases.
    ''' </summary>
    Private Function _SurtidoTareas() As Boolean
        Dim TareasSurtidas As New DetalleTareaSurtido_Class
        Dim ConjuntoDatos As DataSet

        'Campo por el cual se desea ordenar la consulta
        TareasSurtidas.CampoOrdena = "U.IDSector,U.IDPasillo,U.IDLado,U.Posx,U.PosY,DTS.IDProducto,DTS.IDTarea"
        'Tipo de orden ASC/DESC
        TareasSurtidas.TipoOrdena = "ASC"
        TareasSurtidas.IDEmbarque = DetalleEmbarque.IDEmbarque
        TareasSurtidas.IDDetalleEmbarque = DetalleEmbarque.IDDetalleEmbarque
        ConjuntoDatos = TareasSurtidas.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasDeEmbarque)

        If TareasSurtidas.Err = False Then
            _SurtidoTareas = _RecorreTareas(ConjuntoDatos)
        Else
            _Err = TareasSurtidas.Err
            _ErrorStr = TareasSurtidas.ErrorStr
        End If

        'Libera objeto
        TareasSurtidas = Nothing

        If Not ConjuntoDatos Is Nothing Then
            ConjuntoDatos.Dispose()
            ConjuntoDatos = Nothing
        End If

    End Function
#End Region

#Region "Envia Interfaz"
    ''' <summary>
    ''' Exports the shipment detail as a DocumentoSalidaExportacion interchange. A failed first
    ''' attempt is retried up to five times, with a 2-second wait before each retry, but only while
    ''' the error text contains the busy, deadlock or timeout message. The first success or any
    ''' other error ends the retries, and the final error stays on NuevaInterfaz without being
    ''' copied into _Err.
    ''' </summary>
    Private Sub Interfaz()
        Dim NuevaInterfaz As New Interfaz_Class
        Dim NumeroIntentos As Integer = 0


        'Indica que es una exportación automática
        NuevaInterfaz.OpcionExportacionEmbarque = 2

        'Envia la información al archivo
        NuevaInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, DetalleEmbarque.IDEmbarque, DetalleEmbarque.IDDetalleEmbarque)
        If NuevaInterfaz.Err = True Then

            Do While NumeroIntentos < 5


                ' CompareMethod.Text makes the matching case-insensitive. Example: the first call
                ' times out, retry 1 deadlocks and retry 2 succeeds, for three calls in total; the
                ' most calls possible is six.
                If InStr(NuevaInterfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or InStr(NuevaInterfaz.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or InStr(NuevaInterfaz.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                    System.Threading.Thread.Sleep(2000)
                    NuevaInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, DetalleEmbarque.IDEmbarque, DetalleEmbarque.IDDetalleEmbarque)
                    If NuevaInterfaz.Err = False Then
                        Exit Do
                    End If
                Else
                    Exit Do
                End If

                NumeroIntentos = NumeroIntentos + 1

            Loop

        End If


        'libera el objeto
        NuevaInterfaz = Nothing

    End Sub
#End Region

#Region "Cambio de Unidad de Transporte"
    ''' <summary>
    ''' Replaces the shipment's transport unit. The new unit from DetalleEmbarque must be in state 1
    ''' and is switched to 2; only then is the previous unit in _IDUnidadTransporte reloaded into
    ''' the same object and set back to 1. Claiming first means that a new unit not in state 1, or
    ''' one that fails to update, leaves the previous unit untouched.
    ''' </summary>
    Private Sub CambioUnidadTransporteCE(ByVal _UnidadTransporte As LORSANIX.UnidadTransporte_Class)
        'Indica si es una nueva asignación o un cambio de unidad de transporte
        _UnidadTransporte.IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte
        _UnidadTransporte.SeleccionaProceso()

        If _UnidadTransporte.Err = False Then
            'Si el estado de la unidad de transporte nueva es disponible la asigna
            If _UnidadTransporte.IDEstadoUnidadTransporte = 1 Then
                'Captura la unidad de transporte actual como no disponible
                _UnidadTransporte.IDEstadoUnidadTransporte = 2
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = False Then
                    'Realiza la liberación de la unidad de transporte anterior
                    _UnidadTransporte.IDUnidadTransporte = _IDUnidadTransporte
                    ' The same object is reused, so the previous unit's own data is loaded before
                    ' its state changes.
                    _UnidadTransporte.SeleccionaProceso()
                    If _UnidadTransporte.Err = False Then
                        _UnidadTransporte.IDEstadoUnidadTransporte = 1
                        _UnidadTransporte.Modifica()
                        If _UnidadTransporte.Err = False Then

                            'Asigna mensaje de que todo es correcto
                            _Err = False
                            _ErrorStr = Nothing
                        Else
                            _Err = _UnidadTransporte.Err
                            _ErrorStr = _UnidadTransporte.ErrorStr
                        End If

                    Else
                        _Err = _UnidadTransporte.Err
                        _ErrorStr = _UnidadTransporte.ErrorStr
                    End If

                Else
                    _Err = _UnidadTransporte.Err
                    _ErrorStr = _UnidadTransporte.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "La unidad de transporte " & DetalleEmbarque.IDUnidadTransporte & " ya se encuentra asignada por otro usuario"
            End If
        Else
            _Err = _UnidadTransporte.Err
            _ErrorStr = _UnidadTransporte.ErrorStr
        End If

    End Sub
#End Region

#Region "Unidad de Transporte Desasignada"
    ''' <summary>
    ''' Releases the previous transport unit when the shipment no longer has one, setting state 2
    ''' back to 1. A unit in any other state is left as it is, and _Err keeps whatever value it had.
    ''' </summary>
    Private Sub UnidadTransporteDesasignadaCE(ByVal _UnidadTransporte As LORSANIX.UnidadTransporte_Class)


        _UnidadTransporte.IDUnidadTransporte = _IDUnidadTransporte
        _UnidadTransporte.SeleccionaProceso()

        If _UnidadTransporte.Err = False Then
            'Si el estado de da unidad de transporte actual es No disponible la cambia a Disponible
            If _UnidadTransporte.IDEstadoUnidadTransporte = 2 Then
                _UnidadTransporte.IDEstadoUnidadTransporte = 1
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = False Then

                    'Asigna mensaje de que todo es correcto
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _UnidadTransporte.Err
                    _ErrorStr = _UnidadTransporte.ErrorStr
                End If

            End If
        Else
            _Err = _UnidadTransporte.Err
            _ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub
#End Region

#Region "Unidad de Transporte Asignada"
    ''' <summary>
    ''' Claims a transport unit newly given to the shipment: only a unit in state 1 is switched to
    ''' 2, and any other state is reported as taken by another user without being changed.
    ''' </summary>
    Private Sub UnidadTransporteAsignadaCE(ByVal _UnidadTransporte As LORSANIX.UnidadTransporte_Class)
        'Indica la unidad de transporte
        _UnidadTransporte.IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte
        _UnidadTransporte.SeleccionaProceso()

        If _UnidadTransporte.Err = False Then
            'Si el estado de la unidad de transporte nueva es disponible la asigna
            If _UnidadTransporte.IDEstadoUnidadTransporte = 1 Then
                _UnidadTransporte.IDEstadoUnidadTransporte = 2
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = False Then
                    'Asigna mensaje de que todo es correcto
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _UnidadTransporte.Err
                    _ErrorStr = _UnidadTransporte.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "La unidad de transporte " & DetalleEmbarque.IDUnidadTransporte & " ya se encuentra asignada por otro usuario"
            End If
        Else
            _Err = _UnidadTransporte.Err
            _ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub
#End Region

#Region "Unidad de Transporte Cambio/Eliminado"
    ''' <summary>
    ''' Compares the requested unit in DetalleEmbarque with the previously recorded
    ''' _IDUnidadTransporte and runs the matching handler. Neither set changes nothing, only the new
    ''' one set claims it, and only the old one set releases it. Both set changes nothing when they
    ''' are equal and swaps the units otherwise. The handlers work through TransaccionDB's command.
    ''' </summary>
    Private Sub UnidadTransporteCE()

        Dim UnidadTransporte As New LORSANIX.UnidadTransporte_Class

        UnidadTransporte.Comando = TransaccionDB.cmd

        If DetalleEmbarque.IDUnidadTransporte = Nothing And _IDUnidadTransporte = Nothing Then
            'No asignado y No se asigno
            _Err = False
            _ErrorStr = Nothing
        ElseIf DetalleEmbarque.IDUnidadTransporte <> Nothing And _IDUnidadTransporte = Nothing Then
            'asignaron una unidad de transporte
            UnidadTransporteAsignadaCE(UnidadTransporte)
        ElseIf DetalleEmbarque.IDUnidadTransporte = Nothing And _IDUnidadTransporte <> Nothing Then
            'quitaron la unidad de transporte
            UnidadTransporteDesasignadaCE(UnidadTransporte)
        ElseIf DetalleEmbarque.IDUnidadTransporte <> Nothing And _IDUnidadTransporte <> Nothing Then
            'cambio la unidad de transporte
            If DetalleEmbarque.IDUnidadTransporte = _IDUnidadTransporte Then
                _Err = False
                _ErrorStr = Nothing
            Else
                CambioUnidadTransporteCE(UnidadTransporte)
            End If
        End If

        'libera el objeto
        UnidadTransporte = Nothing

    End Sub
#End Region

#Region "Anden Cambio/Eliminado"
    ''' <summary>
    ''' When the shipment has a dock, reloads it within TransaccionDB and sets its state to 1; with
    ''' no dock nothing changes and _Err is left as it was.
    ''' </summary>
    Private Sub AndenCE()
        Dim Anden As New LORSANIX.Anden_Class

        Anden.Comando = TransaccionDB.cmd


        If DetalleEmbarque.IDAnden <> Nothing Then
            Anden.IDBodega = DetalleEmbarque.IDBodega
            Anden.IDAnden = DetalleEmbarque.IDAnden
            Anden.SeleccionaProceso()
            If Anden.Err = False Then

                Anden.IDEstadoAnden = 1
                Anden.Modifica()
                If Anden.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = Anden.Err
                    _ErrorStr = Anden.ErrorStr
                End If

            Else
                _Err = Anden.Err
                _ErrorStr = Anden.ErrorStr

            End If
        End If

        'libera el objeto
        Anden = Nothing

    End Sub
#End Region

#Region "Verifica si el Detalle de Embarque puede ser cerrado"
    ''' <summary>
    ''' Delegates closing to CierreEmbarque_Class.Cierre with the shipment detail's keys, this
    ''' object's user and role, and the shared _TransaccionDB, then mirrors its result in _Err and
    ''' _ErrorStr, clearing them on success.
    ''' </summary>
    Private Sub _Cierre()
        Dim Cierra As New CierreEmbarque_Class


        Cierra.Cierre(DetalleEmbarque.IDBodega, DetalleEmbarque.IDCompania, DetalleEmbarque.IDEmbarque, DetalleEmbarque.IDDetalleEmbarque, _IDUsuario, _IDRol, _TransaccionDB)

        If Cierra.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Cierra.Err
            _ErrorStr = Cierra.ErrorStr
        End If

        'Libera el objeto
        Cierra = Nothing

    End Sub
#End Region

#Region "Modifica Detalle Embarque Cambio/Eliminado"
    ''' <summary>
    ''' Updates the stored shipment detail, overwriting its transport type and unit only with values
    ''' set on DetalleEmbarque, so unset values keep what was stored. The instance was read by
    ''' _DatosDetalleEmbarqueCE with the transaction's command, and Modifica runs on that same
    ''' instance.
    ''' </summary>
    Private Sub _ModificaDetalleEmbarqueCE(ByVal _DetalleEmbarque As LORSANIX.DetalleEmbarque_Class)


        'Indica si es una nueva asignación o un cambio de tipo de vehiculo
        If DetalleEmbarque.IDTipoTransporte <> Nothing Then
            _DetalleEmbarque.IDTipoTransporte = DetalleEmbarque.IDTipoTransporte
        End If

        'Indica si es una nueva asignación o un cambio de unidad de transporte
        If DetalleEmbarque.IDUnidadTransporte <> Nothing Then
            _DetalleEmbarque.IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte

        End If

        'Modifica el detalle embarque
        _DetalleEmbarque.Modifica()
        If _DetalleEmbarque.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DetalleEmbarque.Err
            _ErrorStr = _DetalleEmbarque.ErrorStr
        End If

        'Libera el objeto
        _DetalleEmbarque = Nothing

    End Sub
#End Region

#Region "Obtiene los datos del Detalle Embarque para Cambiar/Eliminar"
    ''' <summary>
    ''' Reads the stored shipment detail inside TransaccionDB and copies its warehouse and dock into
    ''' DetalleEmbarque, where AndenCE and other members read them. The transport unit is copied
    ''' only when none was supplied, so a requested unit wins over the stored one. A failed read
    ''' sets the error and skips the update.
    ''' </summary>
    Private Sub _DatosDetalleEmbarqueCE()
        Dim DetalleEmbarqueConsulta As New DetalleEmbarque_Class

        'Obtiene dato de la tabla
        DetalleEmbarqueConsulta.Comando = TransaccionDB.Cmd
        DetalleEmbarqueConsulta.IDEmbarque = DetalleEmbarque.IDEmbarque
        DetalleEmbarqueConsulta.IDDetalleEmbarque = DetalleEmbarque.IDDetalleEmbarque
        DetalleEmbarqueConsulta.SeleccionaProceso()

        If DetalleEmbarqueConsulta.Err = False Then
            _Err = False
            _ErrorStr = Nothing

            'Predetermina valores a DetalleEmbarque (Clase Principal)
            DetalleEmbarque.IDBodega = DetalleEmbarqueConsulta.IDBodega
            DetalleEmbarque.IDAnden = DetalleEmbarqueConsulta.IDAnden
            If DetalleEmbarque.IDUnidadTransporte = Nothing Then DetalleEmbarque.IDUnidadTransporte = DetalleEmbarqueConsulta.IDUnidadTransporte

            'Modifica el Detalle Embarque
            _ModificaDetalleEmbarqueCE(DetalleEmbarqueConsulta)

        Else
            _Err = DetalleEmbarqueConsulta.Err
            _ErrorStr = DetalleEmbarqueConsulta.ErrorStr

        End If

        'liberar el objeto
        DetalleEmbarqueConsulta = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Counts rows that meet the CuentaPorEmbarqueListoCierre condition inside TransaccionDB. A
    ''' count above zero clears the error, zero sets a not-ready error, and a failed count copies
    ''' that error.
    ''' </summary>
    Private Sub _ValidaCierreEmbarque()
        Dim DetEmbarque As New LORSANIX.DetalleEmbarque_Class
        Dim Cuenta As Long

        DetEmbarque.Comando = TransaccionDB.Cmd
        DetEmbarque.IDEmbarque = DetalleEmbarque.IDEmbarque
        DetEmbarque.IDDetalleEmbarque = DetalleEmbarque.IDDetalleEmbarque
        Cuenta = DetEmbarque.CuentaPorCondicion(LORSANIX.DetalleEmbarque_Class.OpcionCuenta.CuentaPorEmbarqueListoCierre)

        If DetEmbarque.Err = False Then
            If Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El embarque " & DetalleEmbarque.IDEmbarque & " no se encuentra listo para cierre"
            End If
        Else
            _Err = DetEmbarque.Err
            _ErrorStr = DetEmbarque.ErrorStr
        End If

        DetEmbarque = Nothing


    End Sub

#End Region
End Class
