' Records the picking of a warehouse task and carries the picked quantities into the task,
' breakdown and outbound-order records. _RegistraSurtido and _RegistraSurtidoConPeso load the task
' detail and its origin location, then dispatch by IDTipoMovimiento: type 1 goes to
' _RegistraSurtidoConjunto, and types 2 and 3 go to a remainder routine, which for the weighed
' variant is _RegistraSurtidoRestosConPeso. When the weighed quantity taken exceeds what is still
' pending, _ValidaCantidadesYAsigna raises the required quantities and, if the detail asks for it,
' reserves more warehouse inventory through _AsignaProducto, _GeneraCondicionAsignacion and
' _AfectaAsignacionInvBod. The record updates of a pick share one transaction command, and errors
' travel through the inherited _Err/_ErrorStr pair, so each step runs only while Err is still
' False and the transaction ends with Procesa or Rollback. SorterGalvarel separately pushes picked
' quantities to an Embarque table on the interface connection.
Option Strict Off
Imports System.Math
Imports System.Web.UI.WebControls
Imports System.Web

Partial Public Class SurteTarea_Class
    Inherits LORSANIX.ErrorGenerica_Class

#Region "Propiedades"

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Actualiza campo cantidad surtida en la interfaz de Embarque
    ''' </summary>
    ''' <param name="_DetalleTareaSurtido"></param>
    ''' <param name="_Cantidad">Cantidad que va a sumarse a la cantidad surtida</param>
    ''' <remarks></remarks>
    Private Sub SorterGalvarel(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByRef _Cantidad As Double)
        Dim DB As New DBNew_Class
        Try
            Dim cQuery As String
            ' Finds the DUN14 of the product behind the task by following the task breakdown to
            ' its outbound-order detail and then to Producto; TOP 1 keeps a single code even when
            ' the task has several breakdown rows.
            cQuery = "  SELECT TOP 1 P.DUN14" & vbNewLine
            cQuery += " FROM DesgloseDetalleTareaSurtido DDTS(NOLOCK)" & vbNewLine
            cQuery += "   INNER JOIN DetalleSalida DS(NOLOCK)ON DDTS.IDDocumentoSalida=DS.IDDocumentoSalida AND DDTS.IDDetalleSalida=DS.IDDetalleSalida AND DDTS.IDSubDetalleSalida=DS.IDSubDetalleSalida" & vbNewLine
            cQuery += " " & vbTab & "INNER JOIN Producto P ON DS.IDCompania=P.IDCompania AND P.IDProducto=DS.IDProducto" & vbNewLine
            ' IDTarea is embedded as a quoted literal with single quotes doubled, the same
            ' escaping used for every text value concatenated into these statements.
            cQuery += " WHERE DDTS.IDTarea='" & Replace(CStr(_DetalleTareaSurtido.IDTarea), "'", "''") & "'" & vbNewLine

            Dim GTINSurtido As String
            GTINSurtido = DB.ObtienePrimerDato(cQuery)

            ' The DUN14 is matched against Embarque.CodigoDeBarras; the first UPDATE adds
            ' _Cantidad and sets IDEstadoInterfaz to 3, and the second moves the row to 4 once
            ' CantidadSurtida has reached CantidadRequerida, e.g. required 10, previously 7,
            ' _Cantidad 3 gives 10 and state 4.
            If GTINSurtido <> "" Then
                cQuery = " BEGIN TRANSACTION BEGIN TRY" & vbNewLine
                cQuery += "   UPDATE Embarque SET CantidadSurtida=CantidadSurtida+" & _Cantidad.ToString & ",IDEstadoInterfaz=3 WHERE IDEmbarque='" & Replace(CStr(_DetalleTareaSurtido.IDEmbarque), "'", "''") & "' AND CodigoDeBarras='" & Replace(GTINSurtido, "'", "''") & "'" & vbNewLine
                cQuery += "   UPDATE Embarque SET IDEstadoInterfaz=4 WHERE IDEmbarque='" & Replace(CStr(_DetalleTareaSurtido.IDEmbarque), "'", "''") & "' AND CodigoDeBarras='" & Replace(GTINSurtido, "'", "''") & "' AND CantidadSurtida>=CantidadRequerida" & vbNewLine
                cQuery += "   SELECT 'EXITO'As Mensaje" & vbNewLine
                cQuery += "   COMMIT" & vbNewLine
                cQuery += " END TRY" & vbNewLine
                ' On a SQL error the CATCH block returns ERROR_MESSAGE and rolls back both UPDATEs
                ' together, so the quantity and the state never change separately.
                cQuery += " BEGIN CATCH" & vbNewLine
                cQuery += "   SELECT ERROR_MESSAGE() As Mensaje;" & vbNewLine
                cQuery += "   ROLLBACK TRANSACTION" & vbNewLine
                cQuery += " END CATCH" & vbNewLine
            End If
            ' TipoDB is switched only here, after the lookup, so the DUN14 query runs on the
            ' default connection of DBNew_Class while the Embarque statement goes to
            ' strConnInterfaz.
            DB.TipoDB = "strConnInterfaz"
            ' The returned Mensaje, success or error text, is not read, and any .NET exception is
            ' caught below and dropped, so callers receive no error signal from this method.
            DB.ObtienePrimerDato(cQuery)

        Catch ex As Exception

        Finally
            DB = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Picks the whole outstanding quantity of a type-1 movement in one pass. When _oTransaccionDB
    ''' is already set the work joins that outer transaction and commit, rollback and location
    ''' release are left to its owner; otherwise a new transaction on strConnSQL is opened and
    ''' finished here.
    ''' </summary>
    Private Sub _RegistraSurtidoConjunto(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _Ubicacion As Ubicacion_Class)
        Dim _TransaccionDB As Object
        Dim nCantidadTotalSurtir As Double
        If Not _oTransaccionDB Is Nothing Then
            _TransaccionDB = _oTransaccionDB
        Else
            _TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        If Not _TransaccionDB.err Then
            ' Pointing the detail and the task at the transaction's command makes their Modifica
            ' calls part of the same unit of work as the pallet pick.
            _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
            _Tarea.Comando = _TransaccionDB.cmd
            ' Example: required 10, already picked 4 gives 6 to pick from the pallet.
            nCantidadTotalSurtir = _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida
            _RegistraSurtidoTarima(_DetalleTareaSurtido, nCantidadTotalSurtir, _TransaccionDB, "Conjunto")
            ' Each later step runs only if Err is still False, so the first failure skips the rest
            ' and leads to Rollback when this method owns the transaction.
            If Not Err Then
                _AfectaEstadosTareaYDetalle(_DetalleTareaSurtido, _TransaccionDB)
            End If
            If Not Err Then
                _ConfirmaCancelacionTareas(_DetalleTareaSurtido)
            End If
            If Not Err Then
                _VerificaEstadoEmbarque(_DetalleTareaSurtido, _TransaccionDB)
            End If
            If Not Err Then
                _AfectacionesUbicacion(_Ubicacion, _DetalleTareaSurtido, _TransaccionDB)
            End If
            ' Commit and rollback happen only for a transaction opened here; a borrowed one is
            ' left open for its owner.
            If _oTransaccionDB Is Nothing Then
                If Not Err Then
                    Procesa(_TransaccionDB)
                    If Not Err Then
                        ' LiberaUbicacion runs only after a successful commit, so the origin
                        ' location is not released when the pick is rolled back.
                        General_Module.LiberaUbicacion(_DetalleTareaSurtido.IDBodega, _DetalleTareaSurtido.IDUbicacionOrigen)
                    End If
                Else
                    Rollback(_TransaccionDB)
                End If
            End If
        Else
            ' If the transaction cannot be opened nothing is written and its error text becomes
            ' this object's.
            _Err = True
            _ErrorStr = _TransaccionDB.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Registra el surtido de productos conjunto o adicionales
    ''' </summary>
    Private Sub _RegistraSurtido()

        ' The detail for the current Tarea is read first because the location lookup and the
        ' dispatch depend on its IDBodega, IDUbicacionOrigen and IDTipoMovimiento.
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim _Ubicacion As New Ubicacion_Class

        _DetalleTareaSurtido.IDTarea = Tarea.IDTarea
        _DetalleTareaSurtido.SeleccionaProceso()

        If Not _DetalleTareaSurtido.Err Then
            ' The master label is filled from the detail only when it is still empty and
            ' TipoSurtido is 1.
            If EtiquetaMaestra = Nothing AndAlso TipoSurtido = 1 Then
                EtiquetaMaestra = _DetalleTareaSurtido.EtiquetaMaestra
            End If
            ' The lot captured during picking replaces the detail's lot only when both type and
            ' lot are present; otherwise the detail keeps its own. Both sides of And are
            ' evaluated.
            If DatosSurtido.IDTipoLote <> Nothing And DatosSurtido.Lote <> Nothing Then
                _DetalleTareaSurtido.IDTipoLote = DatosSurtido.IDTipoLote
                _DetalleTareaSurtido.Lote = DatosSurtido.Lote
            End If
            _Ubicacion.IDBodega = _DetalleTareaSurtido.IDBodega
            _Ubicacion.IDUbicacion = _DetalleTareaSurtido.IDUbicacionOrigen
            _Ubicacion.SeleccionaProceso()
            If Not _Ubicacion.Err Then
                ' Details with SurtidoInterno other than NO, and movement types other than 1 to 3,
                ' fall through with nothing recorded and no error set.
                If _DetalleTareaSurtido.SurtidoInterno = "NO" Then
                    'Se agrega el tipo de movimiento 1 Conjunto
                    Select Case _DetalleTareaSurtido.IDTipoMovimiento
                        Case 1
                            _RegistraSurtidoConjunto(_DetalleTareaSurtido, _Ubicacion)
                        ' Types 2 and 3 share the same remainder routine.
                        Case 2 'Resto
                            _RegistraSurtidoRestos(_DetalleTareaSurtido, _Ubicacion)
                        Case 3 'Adicionales
                            _RegistraSurtidoRestos(_DetalleTareaSurtido, _Ubicacion)
                    End Select
                End If
            Else
                _Err = True
                _ErrorStr = _Ubicacion.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DetalleTareaSurtido.ErrorStr
        End If
        _DetalleTareaSurtido = Nothing
        _Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' Actualiza los estados en la tarea y las asignaciones en el detalle de la tarea
    ''' </summary>
    ''' <param name="_DetalleTareaSurtido">Detalle de tarea y salida que se van a actualizar</param>
    Private Function _AfectaEstadosTareaYDetalleConPeso(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, _
    ByRef _TransaccionDB As Object) As Boolean
        ' Weighed quantities are compared after rounding CantidadSurtida to 2 decimals, e.g. 9.996
        ' rounds to 10.00 and matches a requirement of 10; a partial pick leaves both states
        ' untouched.
        If Math.Round(_DetalleTareaSurtido.CantidadSurtida, 2) = _DetalleTareaSurtido.CantidadRequerida Then
            ' Setting IDEstadoTarea to 8 here is what later lets _RegistraSurtidoRestosConPeso
            ' release the origin location.
            _DetalleTareaSurtido.IDEstadoTarea = 8
            _DetalleTareaSurtido.Modifica()
            If Not _DetalleTareaSurtido.Err Then
                ' The task header is reloaded and given the detail's state, with its user and
                ' equipment cleared, so header and detail stay in step.
                _Tarea.IDTarea = _DetalleTareaSurtido.IDTarea
                _Tarea.SeleccionaProceso()
                If Not _Tarea.Err Then
                    _Tarea.IDEstadoTarea = _DetalleTareaSurtido.IDEstadoTarea
                    _Tarea.IDUsuario = Nothing
                    _Tarea.IDEquipo = 0
                    _Tarea.Modifica()
                    If _Tarea.Err Then
                        _Err = _Tarea.Err
                        _ErrorStr = _Tarea.ErrorStr
                    End If
                Else
                    _Err = _Tarea.Err
                    _ErrorStr = _Tarea.ErrorStr
                End If
            Else
                _Err = _DetalleTareaSurtido.Err
                _ErrorStr = _DetalleTareaSurtido.ErrorStr
            End If
        End If
        ' The result mirrors _Err, which may already be True from an earlier step;
        ' _RegistraSurtidoRestosConPeso ignores the return value and tests Err instead.
        Return Not _Err
    End Function

    ''' <summary>
    ''' Spreads the weighed quantity over the sets available for picking in the origin location,
    ''' setting DatosSurtido.IDConjunto from each returned row in order and calling
    ''' _RegistraSurtidoTarima, until nCantidadTotalSurtir is no longer positive, the rows run out
    ''' or an error is raised.
    ''' </summary>
    Private Sub _RegistraSurtidoRestosPasSurtConPeso(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, _
  ByVal _Ubicacion As Ubicacion_Class, ByVal _TransaccionDB As Object)
        Dim _Conjunto As New Conjunto_Class
        Dim Ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim nRegistros, nRegistro As Integer
        Dim nCantidadTotalSurtir As Double
        ' Starts from the full weighed quantity, not the pending one; any excess has already been
        ' added to the requirement by _ValidaCantidadesYAsigna.
        nCantidadTotalSurtir = DatosSurtido.CantidadTomada

        ' The search is narrowed to the same warehouse, company, product, quality state, location,
        ' container type, lot and packing as the task detail.
        _Conjunto.IDBodega = _DetalleTareaSurtido.IDBodega
        _Conjunto.IDCompania = _DetalleTareaSurtido.IDCompania
        _Conjunto.IDProducto = _DetalleTareaSurtido.IDProducto
        _Conjunto.IDEstadoCalidad = _DetalleTareaSurtido.IDEstadoCalidad
        _Conjunto.IDUbicacion = _DetalleTareaSurtido.IDUbicacionOrigen
        _Conjunto.IDTipoContenedor = _DetalleTareaSurtido.IDTipoContenedor
        _Conjunto.CondicionesBusqueda.IDTipoLote = _DetalleTareaSurtido.IDTipoLote
        _Conjunto.CondicionesBusqueda.Lote = _DetalleTareaSurtido.Lote
        _Conjunto.UnidadXCaja = _DetalleTareaSurtido.UnidadXCaja
        _Conjunto.CajaXConjunto = _DetalleTareaSurtido.CajaXConjunto

        ' A return value of 1 is treated as rows found; anything else is reported as no stock in
        ' the location and the pick is not recorded.
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.DisponiblesSurtido, dt, dr) = 1 Then
            nRegistro = 0
            nRegistros = dt.Rows.Count
            _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
            Tarea.Comando = _TransaccionDB.cmd
            Do While (nCantidadTotalSurtir > 0 And nRegistro < nRegistros And Not Err)
                dr = dt.Rows(nRegistro)
                DatosSurtido.IDConjunto = dr.Item("IDConjunto")
                _RegistraSurtidoTarima(_DetalleTareaSurtido, nCantidadTotalSurtir, _TransaccionDB, "Resto")
                nRegistro += 1
            Loop
        Else
            _Err = True
            _ErrorStr = "No hay existencia del producto en la ubicacion, se asignara una nueva obicacin de donde surtir"
        End If
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Used when the detail does not reserve inventory: finds the outbound-order line behind the
    ''' task and raises the required quantities through _AfectaRegistrosTarea with NO, so no
    ''' inventory assignment is touched.
    ''' </summary>
    Private Sub _AfectaRegistrosTareaSinAsignar(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _CantidadAAsignar As Double, _
  ByVal _TransaccionDB As Object)

        Dim _DetalleSalida As New DetalleSalida_Class
        Dim _DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim _Diferencia As Double

        _Diferencia = _CantidadAAsignar
        _DesgloseDetalleTareaSurtido.IDTarea = _DetalleTareaSurtido.IDTarea
        _DesgloseDetalleTareaSurtido.Comando = _TransaccionDB.Cmd
        ' DeUnaTarea loads the breakdown of this task; its three IDs identify the outbound-order
        ' detail, and both reads run on the transaction command.
        _DesgloseDetalleTareaSurtido.SeleccionaProceso(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnaTarea)
        If Not _DesgloseDetalleTareaSurtido.Err Then
            _DetalleSalida.IDDocumentoSalida = _DesgloseDetalleTareaSurtido.IDDocumentoSalida
            _DetalleSalida.IDDetalleSalida = _DesgloseDetalleTareaSurtido.IDDetalleSalida
            _DetalleSalida.IDSubDetalleSalida = _DesgloseDetalleTareaSurtido.IDSubDetalleSalida
            _DetalleSalida.Comando = _TransaccionDB.Cmd
            _DetalleSalida.SeleccionaProceso()
            If Not _DetalleSalida.Err Then

                _AfectaRegistrosTarea(_DetalleTareaSurtido, _DesgloseDetalleTareaSurtido, _DetalleSalida, _Diferencia, "NO", _TransaccionDB)

            Else
                _Err = True
                _ErrorStr = _DetalleSalida.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
        End If

        _DetalleSalida = Nothing
        _DesgloseDetalleTareaSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Applies the extra quantity to three records in order: task detail, task breakdown, then the
    ''' outbound-order detail, each only if the previous Modifica succeeded. All use the same
    ''' command, so a later failure is undone by the caller's Rollback.
    ''' </summary>
    Private Sub _AfectaRegistrosTarea(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, _
  ByRef _DesgloseDetalleTareaSurtido As DesgloseDetalleTareaSurtido_Class, ByRef _DetalleSalida As DetalleSalida_Class, _
  ByVal _CantidadAdicional As Double, ByVal AsignaExistencias As String, _
  ByRef _TransaccionDB As Object)

        ' The property carries only the extra amount for the AgregaRequerida mode, so the object
        ' no longer holds the full requirement until _ValidaCantidadesYAsigna reloads it.
        _DetalleTareaSurtido.CantidadRequerida = _CantidadAdicional
        _DetalleTareaSurtido.Comando = _TransaccionDB.Cmd
        _DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.AgregaRequerida)
        If Not _DetalleTareaSurtido.Err Then

            _DesgloseDetalleTareaSurtido.CantidadRequerida = _CantidadAdicional
            _DesgloseDetalleTareaSurtido.Comando = _TransaccionDB.Cmd
            _DesgloseDetalleTareaSurtido.Modifica(DesgloseDetalleTareaSurtido_Class.TipoModificacion.AgregaRequerida)
            If Not _DesgloseDetalleTareaSurtido.Err Then

                _DetalleSalida.Comando = _TransaccionDB.Cmd
                ' SI applies the amount to the order line's assigned quantity, matching the
                ' inventory just reserved; any other value applies it to the required quantity.
                If AsignaExistencias = "SI" Then
                    _DetalleSalida.CantidadAsignada = _CantidadAdicional
                    _DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.AgregaAsignada)
                Else
                    _DetalleSalida.CantidadRequerida = _CantidadAdicional
                    _DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.AgregaRequerida)
                End If

                If _DetalleSalida.Err Then
                    _Err = _DetalleSalida.Err
                    _ErrorStr = _DetalleSalida.ErrorStr
                End If
            Else
                _Err = _DesgloseDetalleTareaSurtido.Err
                _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
            End If
        Else
            _Err = _DetalleTareaSurtido.Err
            _ErrorStr = _DetalleTareaSurtido.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Reserves up to _CantidadPorAsignar across the rows returned by DetalleDisponibleGeneral, in
    ''' their returned order, taking from each no more than Inventario minus Asignado. Example: need
    ''' 6, rows free 3, 0 and 5: the first row gets 3, the second is skipped, the third gets 3 and
    ''' the loop stops.
    ''' </summary>
    Private Sub _AfectaAsignacionInvBod(ByRef InventarioBodega As InventarioBodega_Class, ByVal _CantidadPorAsignar As Double, ByRef TransaccionDB As Object)

        Dim InventarioBodegaUpdate As New InventarioBodega_Class
        Dim _DisponibleLinea As Double
        Dim _aCantidadAAsignar As Double
        Dim dt As DataTable

        Dim ds As DataSet = InventarioBodega.DetalleDisponibleGeneral
        If Not InventarioBodega.Err Then
            dt = ds.Tables(0)
            Dim n As Integer = dt.Rows.Count
            Dim i As Integer
            Dim dr As DataRow
            If n > 0 Then
                i = 0
                ' One update object is reused for every row; each key field is reassigned from the
                ' current row before Modifica, so no value leaks from the previous row.
                InventarioBodegaUpdate.Comando = TransaccionDB.cmd
                Do While i < n And _CantidadPorAsignar > 0 And Not Err
                    dr = dt.Rows(i)
                    _DisponibleLinea = dr.Item("Inventario") - dr.Item("Asignado")
                    If _DisponibleLinea > 0 Then
                        If _DisponibleLinea > _CantidadPorAsignar Then
                            _aCantidadAAsignar = _CantidadPorAsignar
                        Else
                            _aCantidadAAsignar = _DisponibleLinea
                        End If
                        InventarioBodegaUpdate.IDBodega = dr.Item("IDBodega")
                        InventarioBodegaUpdate.IDCompania = dr.Item("IDCompania")
                        InventarioBodegaUpdate.IDProducto = dr.Item("IDProducto")
                        InventarioBodegaUpdate.IDTipoContenedor = dr.Item("IDTipoContenedor")
                        InventarioBodegaUpdate.IDEstadoCalidad = dr.Item("IDEstadoCalidad")
                        InventarioBodegaUpdate.LoteInterno = dr.Item("LoteInterno")
                        InventarioBodegaUpdate.UnidadXCaja = dr.Item("UnidadXCaja")
                        InventarioBodegaUpdate.CajaXConjunto = dr.Item("CajaXConjunto")
                        InventarioBodegaUpdate.Inventario = dr.Item("Inventario")
                        ' Asignado holds only this row's share, not the row's existing assigned
                        ' total.
                        InventarioBodegaUpdate.Asignado = _aCantidadAAsignar
                        InventarioBodegaUpdate.Modifica(InventarioBodega_Class.TipoModificacion.Asignado)
                        If InventarioBodegaUpdate.Err Then
                            _Err = InventarioBodegaUpdate.Err
                            _ErrorStr = InventarioBodegaUpdate.ErrorStr
                        Else
                            ' The remainder drops only after a successful update, and a failure
                            ' sets Err, which ends the loop.
                            _CantidadPorAsignar -= _aCantidadAAsignar
                        End If
                    End If
                    i += 1
                Loop
            Else
                ' An empty result is an error; if rows exist but together hold less than asked,
                ' the loop simply ends with the rest unreserved.
                _Err = True
                _ErrorStr = " Ocurrió un error al asignar el producto que se esta consumiendo adicional"
                _ErrorStr += " para la tarea. No hay registros en inventario por asignar"
            End If
        Else
            _Err = True
            _ErrorStr = " Ocurrió un error al asignar el producto que se esta consumiendo adicional"
            _ErrorStr += " para la tarea. " & InventarioBodega.ErrorStr
        End If
        InventarioBodegaUpdate = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the inventory filter from the product's picking criteria: warehouse from the task
    ''' detail, company, product and quality state from the order line, and container type, internal
    ''' lot and packing only where the criteria enable them.
    ''' </summary>
    Private Sub _GeneraCondicionAsignacion(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _DetalleSalida As DetalleSalida_Class, ByRef _CriterioSurtido As CriterioSurtido_Class, ByRef _InventarioBodega As InventarioBodega_Class)

        _CriterioSurtido.IDCompania = _DetalleTareaSurtido.IDCompania
        _CriterioSurtido.IDProducto = _DetalleTareaSurtido.IDProducto

        _CriterioSurtido.SeleccionaProceso()

        If Not _CriterioSurtido.Err Then

            _InventarioBodega.IDBodega = _DetalleTareaSurtido.IDBodega
            _InventarioBodega.IDCompania = _DetalleSalida.IDCompania
            _InventarioBodega.IDProducto = _DetalleSalida.IDProducto
            _InventarioBodega.IDEstadoCalidad = _DetalleSalida.IDEstadoCalidad

            If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
                _InventarioBodega.IDTipoContenedor = _DetalleSalida.IDTipoContenedor
            End If
            ' The order line's lot is used only when lots apply and the lot type is LoteInterno;
            ' other lot types add no lot filter.
            If _CriterioSurtido.AplicaLote = "SI" And _
            _CriterioSurtido.IDTipoLote = "LoteInterno" Then
                _InventarioBodega.LoteInterno = _DetalleSalida.Lote
            End If
            If _CriterioSurtido.AplicaArmado = "SI" Then
                _InventarioBodega.UnidadXCaja = _DetalleSalida.UnidadXCaja
                _InventarioBodega.CajaXConjunto = _DetalleSalida.CajaXConjunto
            End If
        Else
            ' On failure the filter is left without warehouse or product values and the error is
            ' carried in _Err.
            _Err = _CriterioSurtido.Err
            _ErrorStr = _CriterioSurtido.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Afecta existencias en inventario y detalle de salida para producto requerido
    ''' Afecta movimientos de desperdicios en caso que hubiera
    ''' </summary>
    ''' <param name="_DetalleTareaSurtido">Detalle de tarea que se esta actualizando</param>
    ''' <param name="_CantidadAAsignar">Cantidad que se surte para poder ser asignada</param>
    Private Sub _AsignaProducto(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _CantidadAAsignar As Double, ByVal _TransaccionDB As Object)

        ' Handles the extra quantity when the detail reserves stock. _CantidadAAsignar may be cut
        ' down to what is available, while _Diferencia keeps the original amount for the task,
        ' breakdown and order records. Example: extra 6, available 4: inventory gets 4 more
        ' assigned, the records still grow by 6.
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim _DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim InventarioBodega As New InventarioBodega_Class
        Dim _disponible As Double
        Dim _CriterioSurtido As New CriterioSurtido_Class
        Dim _CantidadPorAsignar As Double
        Dim _Diferencia As Double

        _CantidadPorAsignar = 0
        _Diferencia = _CantidadAAsignar

        _DesgloseDetalleTareaSurtido.IDTarea = _DetalleTareaSurtido.IDTarea
        _DesgloseDetalleTareaSurtido.Comando = _TransaccionDB.Cmd
        _DesgloseDetalleTareaSurtido.SeleccionaProceso(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnaTarea)
        If Not _DesgloseDetalleTareaSurtido.Err Then

            _DetalleSalida.IDDocumentoSalida = _DesgloseDetalleTareaSurtido.IDDocumentoSalida
            _DetalleSalida.IDDetalleSalida = _DesgloseDetalleTareaSurtido.IDDetalleSalida
            _DetalleSalida.IDSubDetalleSalida = _DesgloseDetalleTareaSurtido.IDSubDetalleSalida
            _DetalleSalida.Comando = _TransaccionDB.Cmd
            _DetalleSalida.SeleccionaProceso()
            If Not _DetalleSalida.Err Then
                InventarioBodega.Comando = _TransaccionDB.cmd
                _GeneraCondicionAsignacion(_DetalleTareaSurtido, _DetalleSalida, _CriterioSurtido, InventarioBodega)
                ' With nothing available no inventory is reserved, but the records are still
                ' updated with the full amount.
                _disponible = InventarioBodega.DisponibleGeneral
                If _disponible > 0 Then
                    If _disponible < _CantidadAAsignar Then
                        _CantidadAAsignar = _disponible
                    End If
                    _AfectaAsignacionInvBod(InventarioBodega, _CantidadAAsignar, _TransaccionDB)
                End If
                If Not Err Then
                    _AfectaRegistrosTarea(_DetalleTareaSurtido, _DesgloseDetalleTareaSurtido, _DetalleSalida, _Diferencia, "SI", _TransaccionDB)
                End If
            Else
                _Err = True
                _ErrorStr = _DetalleSalida.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DesgloseDetalleTareaSurtido.ErrorStr
        End If

        _DetalleSalida = Nothing
        _DesgloseDetalleTareaSurtido = Nothing
        InventarioBodega = Nothing
        _CriterioSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Acts only when the weighed quantity taken exceeds what is still pending. Example: required
    ''' 10, picked 4, taken 6.5: pending 6, excess 0.5 goes to _AsignaProducto or
    ''' _AfectaRegistrosTareaSinAsignar depending on AsignaExistencias.
    ''' </summary>
    Private Sub _ValidaCantidadesYAsigna(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class, _
    ByVal _TransaccionDB As Object)
        Dim nCantidadAsignable As Double
        If _DatosSurtido.CantidadTomada > _DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida Then
            nCantidadAsignable = Math.Round(_DatosSurtido.CantidadTomada - _
            (_DetalleTareaSurtido.CantidadRequerida - _DetalleTareaSurtido.CantidadSurtida), nDECIMALES)
            If _DetalleTareaSurtido.AsignaExistencias = "SI" Then
                _AsignaProducto(_DetalleTareaSurtido, nCantidadAsignable, _TransaccionDB)
            Else
                _AfectaRegistrosTareaSinAsignar(_DetalleTareaSurtido, nCantidadAsignable, _TransaccionDB)
            End If
            If Not Err Then
                ' Reloading makes the detail reflect the raised requirement before the pick is
                ' recorded and the completion check compares quantities.
                _DetalleTareaSurtido.SeleccionaProceso()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Weighed pick for remainder and additional movements. Unlike _RegistraSurtidoConjunto it
    ''' always opens its own transaction on strConnSQL and ignores _oTransaccionDB. The order is:
    ''' extend the requirement for any excess, record the pick, close the task if complete, run the
    ''' shared follow-up steps, then commit or roll back.
    ''' </summary>
    Private Sub _RegistraSurtidoRestosConPeso(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _Ubicacion As Ubicacion_Class)
        Dim _TransaccionDB As Object
        Dim nCantidadTotalSurtir As Double

        _TransaccionDB = TipoTransaccionDB("strConnSQL")
        If _TransaccionDB.err Then
            _Err = True
            _ErrorStr = _TransaccionDB.ErrorStr
            Exit Sub
        End If
        _ValidaCantidadesYAsigna(_DetalleTareaSurtido, _TransaccionDB)
        If Not Err Then
            ' Locations with IDUsoUbicacion 2 are picked set by set; any other location takes the
            ' whole rounded quantity from the pallet in one call.
            If _Ubicacion.IDUsoUbicacion = 2 Then
                _RegistraSurtidoRestosPasSurtConPeso(_DetalleTareaSurtido, _Ubicacion, _TransaccionDB)
            Else
                _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
                _Tarea.Comando = _TransaccionDB.cmd
                ' Rounded to nDECIMALES, the same precision used for the excess in
                ' _ValidaCantidadesYAsigna.
                nCantidadTotalSurtir = Math.Round(DatosSurtido.CantidadTomada, nDECIMALES)
                _RegistraSurtidoTarima(_DetalleTareaSurtido, nCantidadTotalSurtir, _TransaccionDB, "Restos")
            End If
        End If
        If Not Err Then
            _AfectaEstadosTareaYDetalleConPeso(_DetalleTareaSurtido, _TransaccionDB)
        End If
        If Not Err Then
            _ConfirmaCancelacionTareas(_DetalleTareaSurtido)
        End If
        If Not Err Then
            _VerificaEstadoEmbarque(_DetalleTareaSurtido, _TransaccionDB)
        End If
        If Not Err Then
            _AfectacionesUbicacion(_Ubicacion, _DetalleTareaSurtido, _TransaccionDB)
        End If
        If Not Err Then
            Procesa(_TransaccionDB)
            If Not Err Then 'Se aplica al tratar de evitar el pico de la cantidad surtida
                If _DetalleTareaSurtido.IDEstadoTarea = 8 Then
                    ' Si la cantidad a ser surtida es cero no se deberá liberar la ubicacion
                    General_Module.LiberaUbicacion(_DetalleTareaSurtido.IDBodega, _DetalleTareaSurtido.IDUbicacionOrigen)
                End If
            End If
        Else
            ' Any failure after the transaction opened undoes every write made through its
            ' command, including requirement changes from _ValidaCantidadesYAsigna.
            Rollback(_TransaccionDB)
        End If
    End Sub

    ''' <summary>
    ''' Weighed counterpart of _RegistraSurtido: same task and location lookups, but no master-label
    ''' handling, the lot override applied after the location is read, and types 2 and 3 routed to
    ''' _RegistraSurtidoRestosConPeso; type 1 uses the same _RegistraSurtidoConjunto.
    ''' </summary>
    Private Sub _RegistraSurtidoConPeso()

        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim _Ubicacion As New Ubicacion_Class

        _DetalleTareaSurtido.IDTarea = Tarea.IDTarea
        _DetalleTareaSurtido.SeleccionaProceso()

        If Not _DetalleTareaSurtido.Err Then
            _Ubicacion.IDBodega = _DetalleTareaSurtido.IDBodega
            _Ubicacion.IDUbicacion = _DetalleTareaSurtido.IDUbicacionOrigen
            _Ubicacion.SeleccionaProceso()
            If Not _Ubicacion.Err Then
                If DatosSurtido.IDTipoLote <> Nothing And DatosSurtido.Lote <> Nothing Then
                    _DetalleTareaSurtido.IDTipoLote = DatosSurtido.IDTipoLote
                    _DetalleTareaSurtido.Lote = DatosSurtido.Lote
                End If
                If _DetalleTareaSurtido.SurtidoInterno = "NO" Then
                    'Se agrega el tipo de movimiento 1 Conjunto
                    Select Case _DetalleTareaSurtido.IDTipoMovimiento
                        Case 1
                            _RegistraSurtidoConjunto(_DetalleTareaSurtido, _Ubicacion)
                        Case 2 'Resto
                            _RegistraSurtidoRestosConPeso(_DetalleTareaSurtido, _Ubicacion)
                        Case 3 'Adicionales
                            _RegistraSurtidoRestosConPeso(_DetalleTareaSurtido, _Ubicacion)
                    End Select
                End If
            Else
                _Err = True
                _ErrorStr = _Ubicacion.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DetalleTareaSurtido.ErrorStr
        End If
        _DetalleTareaSurtido = Nothing
        _Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' Copies the order line's picked and required totals into _DatosSurtido together with the
    ''' _Pesar flag; when the detail reserves stock, CantidadAsignada stands in for the requirement.
    ''' Reads run without a transaction command, and if either lookup fails the totals keep their
    ''' previous values and no error is set.
    ''' </summary>
    Private Sub _ActualizaDatosDetalle(ByRef _DetalleTareaSurtido As DetalleTareaSurtido_Class)

        Dim _DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class
        Dim _DetalleSalida As New DetalleSalida_Class

        _DatosSurtido.Pesar = _Pesar

        _DesgloseDetalleTareaSurtido.IDTarea = _DetalleTareaSurtido.IDTarea
        _DesgloseDetalleTareaSurtido.SeleccionaProceso(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnaTarea)
        If Not _DesgloseDetalleTareaSurtido.Err Then

            _DetalleSalida.IDDocumentoSalida = _DesgloseDetalleTareaSurtido.IDDocumentoSalida
            _DetalleSalida.IDDetalleSalida = _DesgloseDetalleTareaSurtido.IDDetalleSalida
            _DetalleSalida.IDSubDetalleSalida = _DesgloseDetalleTareaSurtido.IDSubDetalleSalida
            _DetalleSalida.SeleccionaProceso()
            If Not _DetalleSalida.Err Then
                _DatosSurtido.CantidadTotalSurtida = _DetalleSalida.CantidadSurtida
                If _DetalleTareaSurtido.AsignaExistencias = "SI" Then
                    _DatosSurtido.CantidadTotalRequerida = _DetalleSalida.CantidadAsignada
                Else
                    _DatosSurtido.CantidadTotalRequerida = _DetalleSalida.CantidadRequerida
                End If
            End If

        End If

        _DesgloseDetalleTareaSurtido = Nothing
        _DetalleSalida = Nothing

    End Sub


#End Region

End Class
