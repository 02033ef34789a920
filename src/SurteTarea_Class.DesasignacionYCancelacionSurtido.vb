' Cancels a picking task and releases the stock that was reserved for it, inside one database
' transaction. _CancelaTareaSurtido opens the transaction and marks the task and its detail as
' state 7. It then calls _CancelaDetallesSalida, which marks each unfilled output line and can
' call _DesAsignaExistencias. That method walks the assignment rows, calls _DesAsignaInventario to
' lower warehouse inventory, and then lowers the output line and the shipment. Every step reports
' failure through the shared _Err and _ErrorStr, and later steps check these before running. The
' transaction is committed with Procesa or undone with Rollback once, at the end. The remaining
' methods delete picking data for a shipment detail or update state fields, using a transaction
' passed in by the caller.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System

Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class


#Region "Metodos y funciones privadas"

    ''' <summary>
    ''' Lowers the assigned quantity of one output line by sending the negated amount through the
    ''' AgregaAsignada modification. For example, 5 units released becomes CantidadAsignada -5. It
    ''' runs on the caller's transaction command, so it commits or rolls back together with the
    ''' inventory changes. A failure is copied into _Err and _ErrorStr for the caller to check.
    ''' </summary>
    Private Sub _AfectaDesAsignaDetalleSalida(ByVal _Registro As DataRow, ByVal _CantidadDesasignada As Double, ByVal _TransaccionDB As Object)
        Dim oDetalleSalida As New DetalleSalida_Class

        oDetalleSalida.IDDocumentoSalida = _Registro("IDDocumentoSalida")
        oDetalleSalida.IDDetalleSalida = _Registro("IDDetalleSalida")
        oDetalleSalida.IDSubDetalleSalida = _Registro("IDSubDetalleSalida")
        oDetalleSalida.Comando = _TransaccionDB.Cmd
        oDetalleSalida.CantidadAsignada = -1 * _CantidadDesasignada
        oDetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.AgregaAsignada)
        If oDetalleSalida.Err Then
            _Err = oDetalleSalida.Err
            _ErrorStr = oDetalleSalida.ErrorStr
        End If
        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Fills the inventory key filters from an assignment row, replacing nulls with defaults. A
    ''' null container type, UnidadXCaja or CajaXConjunto becomes -1. The lot is "GENERICO" unless
    ''' IDTipoLote is "LoteInterno" and Lote is not null, in which case the row's Lote is used.
    ''' </summary>
    Private Sub _IniciaCondicionesDesasignacion(ByRef _InventarioBodega As InventarioBodega_Class, ByVal _dtRegistroDEA As System.Data.DataRow)
        _InventarioBodega.IDBodega = _dtRegistroDEA("IDBodega")
        _InventarioBodega.IDCompania = _dtRegistroDEA("IDCompania")
        _InventarioBodega.IDProducto = _dtRegistroDEA("IDProducto")
        _InventarioBodega.IDEstadoCalidad = _dtRegistroDEA("IDEstadoCalidad")
        If _dtRegistroDEA.IsNull("IDTipoContenedor") Then
            _InventarioBodega.IDTipoContenedor = -1
        Else
            _InventarioBodega.IDTipoContenedor = _dtRegistroDEA("IDTipoContenedor")
        End If

        If _dtRegistroDEA.IsNull("IDTipoLote") Then
            _InventarioBodega.LoteInterno = "GENERICO"
        Else
            If _dtRegistroDEA.IsNull("Lote") Then
                _InventarioBodega.LoteInterno = "GENERICO"
            Else
                If _dtRegistroDEA("IDTipoLote") = "LoteInterno" Then
                    _InventarioBodega.LoteInterno = _dtRegistroDEA("Lote")
                Else
                    _InventarioBodega.LoteInterno = "GENERICO"
                End If
            End If
        End If

        If _dtRegistroDEA.IsNull("UnidadXCaja") Then
            _InventarioBodega.UnidadXCaja = -1
        Else
            _InventarioBodega.UnidadXCaja = _dtRegistroDEA("UnidadXCaja")
        End If

        If _dtRegistroDEA.IsNull("CajaXConjunto") Then
            _InventarioBodega.CajaXConjunto = -1
        Else
            _InventarioBodega.CajaXConjunto = _dtRegistroDEA("CajaXConjunto")
        End If
    End Sub

    ''' <summary>
    ''' Releases up to _CantidadADesasignar units of warehouse inventory assignment for the row's
    ''' product, but never more than the amount by which the product's general assigned total
    ''' exceeds its picked total. For example, if 50 units are assigned, 30 are picked and 25 are
    ''' requested, the excess is 20, so only 20 units are released. If the assigned total is not
    ''' above the picked total, nothing changes and no error is raised.
    ''' </summary>
    Private Sub _DesAsignaInventario(ByVal _dtRegistroDEA As System.Data.DataRow, ByVal _CantidadADesasignar As Double, ByVal _TransaccionDB As Object)
        Dim oInventarioBodega As New InventarioBodega_Class
        Dim oConjunto As Conjunto_Class
        Dim dtsInventarios As System.Data.DataSet
        Dim dttInventarios As System.Data.DataTable
        Dim dttRegInventarios As System.Data.DataRow
        Dim intTotInventarios As Integer
        Dim intInventario As Integer
        Dim dblCantidaDesasignarEnLote As Double
        Dim dblCantidadLote As Double
        Dim dblCantidadDesasignar As Double = _CantidadADesasignar
        Dim dblTotalSurtidoDeProducto As Double
        Dim dblTotalAsignadoProducto As Double


        oConjunto = New Conjunto_Class
        oConjunto.Comando = _TransaccionDB.Cmd
        oConjunto.IDBodega = _dtRegistroDEA("IDBodega")
        oConjunto.IDCompania = _dtRegistroDEA("IDCompania")
        oConjunto.IDProducto = _dtRegistroDEA("IDProducto")
        oConjunto.IDEstadoCalidad = _dtRegistroDEA("IDEstadoCalidad")

        ' Conjunto_Class supplies the total already picked for this bodega, company, product and
        ' quality state. It is compared below with the general assigned figure read from the
        ' inventory object.
        dblTotalSurtidoDeProducto = oConjunto.TotalSurtidoProducto
        oInventarioBodega.Comando = _TransaccionDB.Cmd
        oInventarioBodega.IDBodega = _dtRegistroDEA("IDBodega")
        oInventarioBodega.IDCompania = _dtRegistroDEA("IDCompania")
        oInventarioBodega.IDProducto = _dtRegistroDEA("IDProducto")
        oInventarioBodega.IDEstadoCalidad = _dtRegistroDEA("IDEstadoCalidad")

        dblTotalAsignadoProducto = oInventarioBodega.AsignadoGeneral

        ' Assignments that are already covered by picked stock are left in place. Only the surplus
        ' can be released.
        If dblTotalAsignadoProducto > dblTotalSurtidoDeProducto Then
            ' Caps the request at the surplus. When the surplus is larger than the request, the
            ' full request is kept.
            If (dblTotalAsignadoProducto - dblTotalSurtidoDeProducto) <= dblCantidadDesasignar Then
                dblCantidadDesasignar = dblTotalAsignadoProducto - dblTotalSurtidoDeProducto
            End If

            ' Narrows the inventory object to the row's container, lot and pack sizes, so that
            ' DetalleAsignadoGeneral returns only matching inventory rows.
            _IniciaCondicionesDesasignacion(oInventarioBodega, _dtRegistroDEA)

            oInventarioBodega.Comando = _TransaccionDB.Cmd
            dtsInventarios = oInventarioBodega.DetalleAsignadoGeneral

            If Not oInventarioBodega.Err Then
                dttInventarios = dtsInventarios.Tables(0)
                intTotInventarios = dttInventarios.Rows.Count
                If intTotInventarios > 0 Then
                    intInventario = 0
                    oInventarioBodega.Comando = _TransaccionDB.cmd
                    ' Stops at the end of the rows, once the remaining amount reaches zero, or
                    ' after an error. For example, with 20 remaining and rows holding 12 and 15
                    ' assigned, it releases 12 and then 8.
                    Do While intInventario < intTotInventarios And dblCantidadDesasignar > 0 And Not Err
                        dttRegInventarios = dttInventarios.Rows(intInventario)
                        dblCantidadLote = dttRegInventarios("Asignado")
                        If dblCantidadLote > dblCantidadDesasignar Then
                            dblCantidaDesasignarEnLote = dblCantidadDesasignar
                        Else
                            dblCantidaDesasignarEnLote = dblCantidadLote
                        End If

                        ' Replaces the filter values set earlier with this inventory row's own
                        ' key, so that Modifica updates exactly this row.
                        oInventarioBodega.IDBodega = dttRegInventarios("IDBodega")
                        oInventarioBodega.IDCompania = dttRegInventarios("IDCompania")
                        oInventarioBodega.IDProducto = dttRegInventarios("IDProducto")
                        oInventarioBodega.IDTipoContenedor = dttRegInventarios("IDTipoContenedor")
                        oInventarioBodega.IDEstadoCalidad = dttRegInventarios("IDEstadoCalidad")
                        oInventarioBodega.LoteInterno = dttRegInventarios("LoteInterno")
                        oInventarioBodega.UnidadXCaja = dttRegInventarios("UnidadXCaja")
                        oInventarioBodega.CajaXConjunto = dttRegInventarios("CajaXConjunto")

                        oInventarioBodega.Inventario = dttRegInventarios("Inventario")

                        ' Negative so the Asignado modification lowers the row's assignment by the
                        ' amount taken from it.
                        oInventarioBodega.Asignado = -1 * dblCantidaDesasignarEnLote
                        oInventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Asignado)
                        If oInventarioBodega.Err Then
                            _Err = oInventarioBodega.Err
                            _ErrorStr = oInventarioBodega.ErrorStr
                        End If

                        ' The remaining amount decreases by what this row released. The next
                        ' iteration continues with the next row.
                        dblCantidadDesasignar -= dblCantidaDesasignarEnLote
                        intInventario += 1
                    Loop
                End If
            Else
                _Err = True
                _ErrorStr = oInventarioBodega.ErrorStr
            End If
        End If


        ' Releases the query results. The caller's transaction command is not touched here.
        oInventarioBodega = Nothing
        If dtsInventarios IsNot Nothing Then
            dtsInventarios.Dispose()
            dtsInventarios = Nothing
        End If
        If dttInventarios IsNot Nothing Then
            dttInventarios.Dispose()
            dttInventarios = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Releases the part of an output line that was not picked: CantidadRequerida minus
    ''' CantidadSurtida. For example, 10 required and 4 picked gives 6. Matching assignment rows
    ''' come from the DesAsignacionParcial query, filtered by the task detail's quality, container,
    ''' lot and pack values. The amount is split across those rows. The accumulated total is then
    ''' applied once to the output line and once to the shipment.
    ''' </summary>
    Private Sub _DesAsignaExistencias(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _Registro As DataRow, ByRef _TransaccionDB As Object)
        Dim oDesatignaExistencia As New DetalleAsignaExistencia_Class
        Dim dtsDesAsignacion As DataSet
        Dim dttDesAsignacion As DataTable
        Dim dttRegDesAsignacion As DataRow
        Dim intTotAsignacionExistencias As Integer
        Dim intDesAsignacionExistencias As Integer
        Dim dblATotalDesasignar As Double = 0
        Dim dblCantidadADesasignar As Double
        Dim dblTotalLote As Double

        dblCantidadADesasignar = _Registro("CantidadRequerida") - _Registro("CantidadSurtida")

        oDesatignaExistencia.IDDocumentoSalida = _Registro("IDDocumentoSalida")
        oDesatignaExistencia.IDDetalleSalida = _Registro("IDDetalleSalida")
        oDesatignaExistencia.IDSubDetalleSalida = _Registro("IDSubDetalleSalida")

        oDesatignaExistencia.IDEstadoCalidad = _DetalleTareaSurtido.IDEstadoCalidad
        oDesatignaExistencia.IDTipoContenedor = _DetalleTareaSurtido.IDTipoContenedor
        oDesatignaExistencia.IDTipoLote = _DetalleTareaSurtido.IDTipoLote
        oDesatignaExistencia.Lote = _DetalleTareaSurtido.Lote
        oDesatignaExistencia.UnidadXCaja = _DetalleTareaSurtido.UnidadXCaja
        oDesatignaExistencia.CajaXConjunto = _DetalleTareaSurtido.CajaXConjunto

        dtsDesAsignacion = oDesatignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.DesAsignacionParcial)

        If Not (oDesatignaExistencia.Err) Then
            dttDesAsignacion = dtsDesAsignacion.Tables(0)
            If dttDesAsignacion.Rows.Count > 0 Then
                intTotAsignacionExistencias = dttDesAsignacion.Rows.Count
                intDesAsignacionExistencias = 0
                oDesatignaExistencia.Comando = _TransaccionDB.Cmd

                ' For each row, takes the smaller of the row's CantidadAsignada and the amount
                ' still to release. For example, with 6 to release and rows of 4 and 5, it takes 4
                ' and then 2.
                Do While intDesAsignacionExistencias < intTotAsignacionExistencias And Not _Err And dblCantidadADesasignar > 0
                    dttRegDesAsignacion = dttDesAsignacion.Rows(intDesAsignacionExistencias)
                    If dttRegDesAsignacion("CantidadAsignada") > dblCantidadADesasignar Then
                        dblTotalLote = dblCantidadADesasignar
                    Else
                        dblTotalLote = dttRegDesAsignacion("CantidadAsignada")
                    End If
                    ' The inventory is released before the assignment row is changed. If that
                    ' fails, _Err skips the row update and ends the loop.
                    _DesAsignaInventario(dttRegDesAsignacion, dblTotalLote, _TransaccionDB)

                    If _Err = False Then
                        oDesatignaExistencia.IDDocumentoSalida = dttRegDesAsignacion("IDDocumentoSalida")
                        oDesatignaExistencia.IDDetalleSalida = dttRegDesAsignacion("IDDetalleSalida")
                        oDesatignaExistencia.IDSubDetalleSalida = dttRegDesAsignacion("IDSubDetalleSalida")
                        oDesatignaExistencia.IDDetalleAsignaExistencia = dttRegDesAsignacion("IDDetalleAsignaExistencia")


                        ' A row whose whole assignment was taken is deleted. A row that was only
                        ' partly taken is lowered by the negated amount, so the 5-unit row in the
                        ' example above keeps 3.
                        If dttRegDesAsignacion("CantidadAsignada") = dblTotalLote Then
                            oDesatignaExistencia.Elimina()
                        Else
                            oDesatignaExistencia.CantidadAsignada = -1 * dblTotalLote
                            oDesatignaExistencia.Modifica(DetalleAsignaExistencia_Class.TipoModificacion.CantidadAsignada)
                        End If
                        If oDesatignaExistencia.Err Then
                            _Err = oDesatignaExistencia.Err
                            _ErrorStr = oDesatignaExistencia.ErrorStr
                        End If
                    End If
                    ' The total accumulated here is what the output line and the shipment are
                    ' lowered by after the loop.
                    dblATotalDesasignar += dblTotalLote
                    dblCantidadADesasignar -= dblTotalLote

                    intDesAsignacionExistencias += 1
                Loop

                ' The output line and the shipment are updated only when the row-by-row release
                ' left no error.
                If Not (Err) Then
                    _AfectaDesAsignaDetalleSalida(_Registro, dblATotalDesasignar, _TransaccionDB)
                End If

                If Not (Err) Then
                    _AfectaDesAsignaEmbarque(_Registro, dblATotalDesasignar, _TransaccionDB)
                End If

            Else
                ' Having no assignment rows is treated as an error, because there is nothing that
                ' could be released. The message lists the three output-line keys.
                _Err = True
                _ErrorStr = "No se encontraron los registros de la asignación para el "
                _ErrorStr += " IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida "
                _ErrorStr += _Registro("IDDocumentoSalida") + ", " + _Registro("IDDetalleSalida").ToString
                _ErrorStr += ", " & _Registro("IDSubdetalleSalida").ToString
            End If

        Else
            _Err = oDesatignaExistencia.Err
            _ErrorStr = oDesatignaExistencia.ErrorStr
        End If

        oDesatignaExistencia = Nothing
        If dtsDesAsignacion IsNot Nothing Then
            dtsDesAsignacion.Dispose()
            dtsDesAsignacion = Nothing
        End If
        If dttDesAsignacion IsNot Nothing Then
            dttDesAsignacion.Dispose()
            dttDesAsignacion = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Marks each unfilled breakdown line of the task with IDEstadoSurtido 4 on its output line.
    ''' Stock is released for that line only when both the task detail's AsignaExistencias and
    ''' _ConDesasignacion are "SI". A failed state update stops the loop. An error raised inside
    ''' _DesAsignaExistencias sets _Err, but only blnCancelaDetallesSalida controls this loop.
    ''' </summary>
    Private Sub _CancelaDetallesSalida(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _ConDesasignacion As String, ByRef _TransaccionDB As Object)
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim dtsTareasSurtido As DataSet
        Dim dttTareasSurtido As DataTable
        Dim dtrTareasSurtido As DataRow
        Dim intIndex As Integer
        Dim intTotRegistros As Integer
        Dim blnCancelaDetallesSalida As Boolean = True
        Dim oDesgloseDetTareaSurtido As New DesgloseDetalleTareaSurtido_Class

        oDetalleSalida.Comando = _TransaccionDB.cmd
        'DesgloseDetalleTareaSurtido
        oDesgloseDetTareaSurtido.IDTarea = _DetalleTareaSurtido.IDTarea
        dtsTareasSurtido = oDesgloseDetTareaSurtido.Selecciona(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeTareaNoSurtidos)
        If Not (oDesgloseDetTareaSurtido.Err) Then
            dttTareasSurtido = dtsTareasSurtido.Tables(0)
            intTotRegistros = dttTareasSurtido.Rows.Count
            ' intIndex starts at its default value of zero.
            Do While (intIndex < intTotRegistros) And (blnCancelaDetallesSalida)
                dtrTareasSurtido = dttTareasSurtido.Rows(intIndex)
                oDetalleSalida.IDDocumentoSalida = dtrTareasSurtido("IDDocumentoSalida")
                oDetalleSalida.IDDetalleSalida = dtrTareasSurtido("IDDetalleSalida")
                oDetalleSalida.IDSubDetalleSalida = dtrTareasSurtido("IDSubDetalleSalida")
                oDetalleSalida.IDEstadoSurtido = 4
                oDetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.EstadoSurtido)
                If Not oDetalleSalida.Err Then
                    ' Both strings are compared exactly, so any value other than "SI" skips the
                    ' release.
                    If _DetalleTareaSurtido.AsignaExistencias = "SI" And _ConDesasignacion = "SI" Then
                        _DesAsignaExistencias(_DetalleTareaSurtido, dtrTareasSurtido, _TransaccionDB)
                    End If
                Else
                    blnCancelaDetallesSalida = False
                    _Err = True
                    _ErrorStr = oDetalleSalida.ErrorStr
                End If

                intIndex += 1
            Loop

        Else
            _Err = True
            _ErrorStr = oDesgloseDetTareaSurtido.ErrorStr
        End If

        If Not (dtsTareasSurtido Is Nothing) Then
            dtsTareasSurtido.Dispose()
            dtsTareasSurtido = Nothing
        End If

        If Not (dttTareasSurtido Is Nothing) Then
            dttTareasSurtido.Dispose()
            dttTareasSurtido = Nothing
        End If

        oDetalleSalida = Nothing
    End Sub
    ''' <summary>
    ''' Cancels the current task (_Tarea) in a new transaction. The shelf stock is released only
    ''' when the task detail's IDEstadoTarea is 13. In order, it sets the task and the detail to
    ''' state 7, cancels the output lines, checks the shipment state, and then commits. A failure at
    ''' any step rolls everything back. After a failure, a second transaction records the error text
    ''' on the task.
    ''' </summary>
    Private Sub _CancelaTareaSurtido()
        Dim oDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim strConDesasignacion As String
        Dim _TransaccionDB As Object

        oDetalleTareaSurtido.IDTarea = _Tarea.IDTarea
        oDetalleTareaSurtido.SeleccionaProceso()
        ' If the detail cannot be loaded, no transaction has been opened yet, so there is nothing
        ' to roll back.
        If Not (oDetalleTareaSurtido.Err) Then

            If oDetalleTareaSurtido.IDEstadoTarea = 13 Then
                strConDesasignacion = "SI"
            Else
                strConDesasignacion = "NO"
            End If

            ' All the changes below share this transaction's command, so Rollback undoes the task,
            ' detail, output-line and inventory changes together.
            _TransaccionDB = TipoTransaccionDB("strConnSQL")

            _Tarea.Comando = _TransaccionDB.cmd
            _Tarea.IDEstadoTarea = 7
            _Tarea.Mensaje = "La tarea fue cancelada porque no hay existencia para producto"
            _Tarea.Modifica()

            If Not (_Tarea.Err) Then
                oDetalleTareaSurtido.Comando = _TransaccionDB.cmd
                oDetalleTareaSurtido.IDEstadoTarea = 7
                oDetalleTareaSurtido.Modifica()
                If Not oDetalleTareaSurtido.Err Then
                    _CancelaDetallesSalida(oDetalleTareaSurtido, strConDesasignacion, _TransaccionDB)
                    If Not (Err) Then

                        _VerificaEstadoEmbarque(oDetalleTareaSurtido, _TransaccionDB)
                        If Not (Err) Then
                            Procesa(_TransaccionDB)
                        Else
                            Rollback(_TransaccionDB)
                        End If
                    Else
                        Rollback(_TransaccionDB)
                    End If
                Else
                    _Err = True
                    _ErrorStr = oDetalleTareaSurtido.ErrorStr
                    Rollback(_TransaccionDB)
                End If
            Else
                _Err = True
                _ErrorStr = _Tarea.ErrorStr
                Rollback(_TransaccionDB)
            End If
        Else
            _Err = oDetalleTareaSurtido.Err
            _ErrorStr = oDetalleTareaSurtido.ErrorStr
        End If

        ' Runs after any failure, including the rollback above. It reloads the task in a fresh
        ' transaction and stores ErrorStr in its Mensaje, so the reason for the failure is saved
        ' even though the cancellation was undone. An exception here is recorded in _ErrorStr.
        If Err Then
            Try
                _TransaccionDB = TipoTransaccionDB("strConnSQL")
                _Tarea.Comando = _TransaccionDB.cmd

                _Tarea.SeleccionaProceso()
                If Not _Tarea.Err Then

                    _Tarea.Mensaje = ErrorStr
                    _Tarea.Modifica()

                    Procesa(_TransaccionDB)
                Else
                    _Err = _Tarea.Err
                    _ErrorStr = _Tarea.ErrorStr
                    Rollback(_TransaccionDB)
                End If
            Catch ex As Exception
                _Err = True
                _ErrorStr = ex.Message.ToString

            End Try
        End If
        oDetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Sets the shipment detail identified by the class's IDEmbarque and IDDetalleEmbarque to state
    ''' 7. It uses the caller's transaction, and any failure is copied into _Err and _ErrorStr.
    ''' </summary>
    Private Sub _AfectaDetalleEmbarque(ByRef _TransaccionDB As Object)
        Dim odetalleEmbarque As New DetalleEmbarque_Class

        odetalleEmbarque.IDEmbarque = IDEmbarque
        odetalleEmbarque.IDDetalleEmbarque = IDDetalleEmbarque
        odetalleEmbarque.Comando = _TransaccionDB.cmd
        odetalleEmbarque.IDEstadoEmbarque = 7
        odetalleEmbarque.Modifica(DetalleEmbarque_Class.TipoModificacion.EstadoEmbarque)
        If odetalleEmbarque.Err Then
            _Err = odetalleEmbarque.Err
            _ErrorStr = odetalleEmbarque.ErrorStr
        End If

        odetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the picking data of the current shipment detail in a fixed order, all inside the
    ''' caller's transaction. The order is: master labels of both kinds, the task breakdown for the
    ''' whole shipment, the tasks of the detail, the task details, and finally the picking records.
    ''' Each step runs only if the one before it succeeded. The first error stops the chain and is
    ''' copied into _Err and _ErrorStr.
    ''' </summary>
    Private Sub _EliminaDatosSurtido(ByRef _TransaccionDB As Object)
        Dim oRegistroSurtido As New RegistroSurtido_Class
        Dim odetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim oDesgloseDetTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim oEtiquetaMaestra As New EtiquetaMaestra_Class

        oRegistroSurtido.Comando = _TransaccionDB.cmd
        oEtiquetaMaestra.Comando = _TransaccionDB.cmd
        oEtiquetaMaestra.IDEmbarque = IDEmbarque
        oEtiquetaMaestra.IDDetalleEmbarque = IDDetalleEmbarque
        ' The labels are removed in two passes, first the EnEmbarqueLiberacion kind and then the
        ' EnEmbarqueCierre kind. The second pass runs only if the first succeeded.
        oEtiquetaMaestra.Elimina(EtiquetaMaestra_Class.TipoElimina.EnEmbarqueLiberacion)
        If Not oEtiquetaMaestra.Err Then
            oEtiquetaMaestra.Elimina(EtiquetaMaestra_Class.TipoElimina.EnEmbarqueCierre)
            If Not oEtiquetaMaestra.Err Then

                odetalleTareaSurtido.Comando = _TransaccionDB.cmd

                oDesgloseDetTareaSurtido.Comando = _TransaccionDB.cmd
                oDesgloseDetTareaSurtido.IDEmbarque = IDEmbarque
                oDesgloseDetTareaSurtido.IDDetalleEmbarque = IDDetalleEmbarque
                oDesgloseDetTareaSurtido.Elimina(DesgloseDetalleTareaSurtido_Class.TipoElimina.TodoEmbarque)
                If Not (oDesgloseDetTareaSurtido.Err) Then

                    _Tarea.IDEmbarque = IDEmbarque
                    _Tarea.IDDetalleEmbarque = IDDetalleEmbarque
                    _Tarea.Comando = _TransaccionDB.cmd
                    _Tarea.Elimina(Tarea_Class.TipoElimina.TodoDeDetalleEmbarque)

                    If Not _Tarea.Err Then

                        odetalleTareaSurtido.IDEmbarque = IDEmbarque
                        odetalleTareaSurtido.IDDetalleEmbarque = IDDetalleEmbarque
                        odetalleTareaSurtido.Elimina(DetalleTareaSurtido_Class.TipoElimina.TodoEmbarque)

                        If Not (odetalleTareaSurtido.Err) Then
                            oRegistroSurtido.IDEmbarque = IDEmbarque
                            oRegistroSurtido.IDDetalleEmbarque = IDDetalleEmbarque
                            ' The picking records are copied to history before they are deleted.
                            ' Only the error state read after Elimina is checked.
                            oRegistroSurtido.AgregaHistRegistroSurtido()
                            oRegistroSurtido.Elimina(RegistroSurtido_Class.TipoElimina.DeEmbarque)
                            If oRegistroSurtido.Err Then
                                _Err = oRegistroSurtido.Err
                                _ErrorStr = oRegistroSurtido.ErrorStr
                            End If
                        Else
                            _Err = odetalleTareaSurtido.Err
                            _ErrorStr = odetalleTareaSurtido.ErrorStr
                        End If
                    Else
                        _Err = _Tarea.Err
                        _ErrorStr = _Tarea.ErrorStr
                    End If
                Else
                    _Err = oDesgloseDetTareaSurtido.Err
                    _ErrorStr = oDesgloseDetTareaSurtido.ErrorStr
                End If

            Else
                _Err = oEtiquetaMaestra.Err
                _ErrorStr = oEtiquetaMaestra.ErrorStr
            End If
        Else
            _Err = oEtiquetaMaestra.Err
            _ErrorStr = oEtiquetaMaestra.ErrorStr
        End If

        oEtiquetaMaestra = Nothing
        oRegistroSurtido = Nothing
        odetalleTareaSurtido = Nothing
        oDesgloseDetTareaSurtido = Nothing
        oEtiquetaMaestra = Nothing
    End Sub
    ''' <summary>
    ''' Loads the set task for _IDConjunto and sets its IDEstadoTarea to 1, using the caller's
    ''' transaction. An error from either the load or the update is copied into _Err and _ErrorStr.
    ''' </summary>
    Private Sub _ConfirmaEliminarConjunto(ByVal _IDConjunto As String, ByRef _TransaccionDB As Object)
        Dim oConjuntoTarea As ConjuntoTarea_Class

        oConjuntoTarea = New ConjuntoTarea_Class
        oConjuntoTarea.Comando = _TransaccionDB.cmd
        oConjuntoTarea.IDConjunto = _IDConjunto
        oConjuntoTarea.SeleccionaProceso()
        If Not (oConjuntoTarea.Err) Then
            oConjuntoTarea.IDEstadoTarea = 1
            oConjuntoTarea.Modifica()
            If oConjuntoTarea.Err Then
                _Err = oConjuntoTarea.Err
                _ErrorStr = oConjuntoTarea.ErrorStr
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing
    End Sub

#End Region


End Class
