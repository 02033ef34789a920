''' <summary>
''' Records truck loading of picked stock for a master label at a dock. It keeps the picking records
''' (RegistroSurtido_Class), output detail lines, stock sets (Conjunto_Class), set transactions and
''' the shipment detail's load state in step. Public members only forward to private ones. The
''' private load routines read the label's picking rows, split a quantity over them, and post each
''' share to the row's own set or to sets matched by product attributes. They then set row and
''' shipment states and commit or roll back one database transaction, while validation members only
''' read and report through the inherited _Err and _ErrorStr. Those two fields are the only state
''' members share, and no line here sets _Err back to False, so an error left by one call makes
''' later Not Err checks on the same instance fail.
''' </summary>
Public Class CargaCamion_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Closes every picking row of the label and product while normally loading nothing, because
    ''' _CantidadProductoCargar starts at 0. Each row's remaining quantity (CantidadSurtida minus
    ''' CantidadFaltante) goes to set adjustments instead. Example: CantidadSurtida 10 and
    ''' CantidadFaltante 2 give _CantidadACargar 8, which is above 0, so _Cargar stays 0 and 8 is
    ''' adjusted out of the sets with transaction type 13. The row is then given state 7 and, after
    ''' all rows, the shipment detail's load state is recomputed.
    ''' </summary>
    Private Sub _RegistraCargaCero(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal _IDRol As Integer)
        Dim _Registro As DataRow
        Dim _TransaccionDB As Object
        Dim _Dt As DataTable
        Dim _Ds As DataSet
        Dim _i As Integer
        Dim _Total As Integer
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _CantidadProductoCargar As Double = 0
        Dim _Cargar As Double
        Dim _CantidadCargada As Double
        Dim _CantidadTotal As Double
        Dim _CantidadACargar As Double
        Dim _CantidadFaltante As Double

        _CantidadCargada = 0
        With New RegistroSurtido_Class
            .IDUsuario = _IDUsuario
            .EtiquetaMaestra = _EtiquetaMaestra
            .IDCompania = _IDCompania
            .IDProducto = _IDProducto
            ' The rows are read before any transaction exists and without a command, so this query
            ' runs outside the transaction opened below.
            _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.DetalleProductoPorCargarParaEtiqueta)
            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    _Total = _Dt.Rows.Count
                    ' The transaction object is used late-bound: its Cmd is handed to every helper
                    ' so all their writes share one transaction, and Commit or RollBack runs once
                    ' at the end. It is opened only when rows exist, so the empty case needs no
                    ' rollback.
                    _TransaccionDB = TipoTransaccionDB("strConnSQL")
                    _i = 0

                    ' The shipment detail key comes from the first row only; every row is assumed
                    ' to belong to that detail, which is the one whose load state is recomputed
                    ' after the loop.
                    _Registro = _Dt.Rows(_i)
                    _DetalleEmbarque.IDEmbarque = _Registro("IDEmbarque")
                    _DetalleEmbarque.IDDetalleEmbarque = _Registro("IDDetalleEmbarque")
                    ' The loop visits every row and stops early only when Err reports an error;
                    ' there is no condition on a remaining quantity here.
                    While (_i < _Total) And Not Err

                        _Cargar = 0
                        _Registro = _Dt.Rows(_i)
                        ' Null quantities count as 0, so a row with no CantidadFaltante yields its
                        ' whole CantidadSurtida as the amount to load.
                        _CantidadTotal = IIf(_Dt.Rows(_i).IsNull("CantidadSurtida"), 0, _Dt.Rows(_i).Item("CantidadSurtida"))
                        _CantidadFaltante = IIf(_Dt.Rows(_i).IsNull("CantidadFaltante"), 0, _Dt.Rows(_i).Item("CantidadFaltante"))
                        _CantidadACargar = _CantidadTotal - _CantidadFaltante
                        _CantidadCargada += _CantidadTotal
                        ' With _CantidadProductoCargar at 0, a positive _CantidadACargar leaves
                        ' _Cargar at 0. A zero or negative _CantidadACargar is copied into
                        ' _Cargar, so _Cargar is never positive on the first row.
                        If (_CantidadACargar > _CantidadProductoCargar) Then
                            If _CantidadProductoCargar > 0 Then
                                _Cargar = _CantidadProductoCargar
                            End If
                        Else
                            _Cargar = _CantidadACargar
                        End If

                        ' A row with no IDConjunto is loaded from sets found by product
                        ' attributes; a row with one is loaded only from that set.
                        If _Cargar > 0 Then
                            If _Registro.IsNull("IDConjunto") Then
                                _CargaRegistro(_Registro, _Cargar, _TransaccionDB, _IDUsuario, _IDRol)
                            Else
                                _CargaRegistroConConjunto(_Registro, _Cargar, _TransaccionDB, _IDUsuario, _IDRol)
                            End If
                        End If

                        If Not Err Then
                            ' Compares against the full picked quantity, so any row with
                            ' CantidadSurtida above _Cargar has the difference _CantidadACargar
                            ' minus _Cargar adjusted. When _Cargar equals a zero or negative
                            ' _CantidadACargar, that difference is 0 and still reaches the adjust
                            ' routine.
                            If _Cargar < _CantidadTotal Then
                                If _Registro.IsNull("IDConjunto") Then
                                    _AjustaConjuntos(_Registro, _IDUsuario, _IDRol, _CantidadACargar - _Cargar, _TransaccionDB)
                                Else
                                    _AjustaConjuntosConConjunto(_Registro, _IDUsuario, _IDRol, _CantidadACargar - _Cargar, _TransaccionDB)
                                End If
                            End If
                        End If

                        ' Runs outside the Not Err checks, so the row gets state 7 even after a
                        ' failure; the rollback below then discards that write with the rest.
                        _AfectaEstadoRegistroSurtido(_Registro, _TransaccionDB, False)

                        ' A negative _Cargar, from a row whose CantidadFaltante exceeds
                        ' CantidadSurtida, raises _CantidadProductoCargar here. Example: surtida 5
                        ' and faltante 7 give _Cargar -2, so the counter becomes 2, and a later
                        ' row with 10 to load gets _Cargar 2 and is really loaded.
                        _CantidadProductoCargar -= _Cargar
                        _i += 1
                    End While

                    ' The shipment detail state is recomputed only when every row succeeded, and
                    ' on the same transaction so it sees the rows just set to state 7.
                    If Not Err Then
                        If Not Err Then
                            _AfectaEstadoEmbarque(_DetalleEmbarque, _TransaccionDB)
                        End If
                    End If
                    If Not Err Then
                        _TransaccionDB.Commit()
                    Else
                        _TransaccionDB.RollBack()
                    End If
                Else
                    ' No rows means nothing to close; no transaction was opened on this path, so
                    ' nothing needs rolling back.
                    _Err = True
                    _ErrorStr = "No existen registros por cargar para el producto " & _IDProducto
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With

        _DetalleEmbarque = Nothing

        ' The DataSet and its first table are disposed whether or not the query succeeded; both
        ' stay Nothing when Selecciona failed before returning them.
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the TotalProductoEtiquetaPorCargar query for the label, company and
    ''' product returns a row. The product name and that row's CantidadSurtida are then returned
    ''' through the ByRef arguments. On failure the ByRef arguments keep whatever the caller passed,
    ''' and the reason goes to _ErrorStr.
    ''' </summary>
    Private Function _ValidaCargaProducto(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDCompania As Long, ByVal _IDProducto As String, ByRef _NombreProducto As String, ByRef _CantidadSistema As Double) As Boolean
        Dim _Ds As DataSet
        Dim _Dt As DataTable
        Dim _EsValido As Boolean = False

        With New RegistroSurtido_Class

            .IDCompania = _IDCompania
            .IDProducto = _IDProducto
            .EtiquetaMaestra = _EtiquetaMaestra
            _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.TotalProductoEtiquetaPorCargar)

            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    _NombreProducto = _Dt.Rows(0).Item("NombreProducto")
                    _CantidadSistema = _Dt.Rows(0).Item("CantidadSurtida")
                    _EsValido = True

                Else
                    _Err = True
                    _ErrorStr = "No existen registros de producto por cargar para el IDProducto, EtiquetaMaestra "
                    _ErrorStr &= _IDProducto & "," & _EtiquetaMaestra
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If

        Return _EsValido
    End Function

    ''' <summary>
    ''' Spreads a shortage quantity over the picking rows of one output detail line and label, in
    ''' the order the DetallesParaMermaCarga query returns them. Each row takes at most its own
    ''' CantidadSurtida. Example: shortage 7 over rows with 5 and 4 picked records 5 on the first
    ''' and 2 on the second, then the loop stops because nothing is left. Any part of the shortage
    ''' beyond the rows' total is not recorded and raises no error.
    ''' </summary>
    Private Sub _RegistraFaltante(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Long, ByVal _IDSubDetalleSalida As Long, ByVal _EtiquetaMaestra As String, ByVal _CantidadFaltante As Double)
        Dim _TransaccionDB As Object
        Dim _Ds As DataSet
        Dim _Dt As DataTable
        Dim _Registro As DataRow
        With New RegistroSurtido_Class
            .EtiquetaMaestra = _EtiquetaMaestra
            .IDDocumentoSalida = _IDDocumentoSalida
            .IDDetalleSalida = _IDDetalleSalida
            .IDSubDetalleSalida = _IDSubDetalleSalida
            _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.DetallesParaMermaCarga)
            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    ' The transaction is opened only after rows are found, and the same
                    ' RegistroSurtido instance is then pointed at its command so every
                    ' RegistraFaltante update joins it.
                    _TransaccionDB = TipoTransaccionDB("strConnSQL")
                    Dim _Total As Integer = _Dt.Rows.Count
                    Dim _i As Integer = 0
                    ' The Try covers the command hand-off and the whole loop, so an exception from
                    ' any row update turns into _Err and a rollback of all rows written so far.
                    Try
                    .Comando = _TransaccionDB.Cmd
                    ' Stops when rows run out, the shortage is used up or an update fails; a
                    ' shortage of 0 or less writes nothing and still commits.
                    While (_i < _Total) And (_CantidadFaltante > 0) And Not Err
                        _Registro = _Dt.Rows(_i)
                        Dim _CantidadCargar As Double = 0
                        Dim _CantidadRegistro As Double

                        _CantidadRegistro = _Registro("CantidadSurtida")

                        If _CantidadFaltante <= _CantidadRegistro Then
                            _CantidadCargar = _CantidadFaltante
                        Else
                            _CantidadCargar = _CantidadRegistro
                        End If
                        ' The query's own key fields of the instance are overwritten per row, so
                        ' each Modifica targets the row just read rather than the filter passed
                        ' in.
                        .IDDocumentoSalida = _Registro("IDDocumentoSalida")
                        .IDDetalleSalida = _Registro("IDDetalleSalida")
                        .IDSubDetalleSalida = _Registro("IDSubDetalleSalida")
                        .FechaHoraSurtido = _Registro("FechaHoraSurtido")
                        .CantidadFaltante = _CantidadCargar
                        .Modifica(RegistroSurtido_Class.TipoModificacion.RegistraFaltante)
                        If .Err Then
                            _Err = .Err
                            _ErrorStr = .ErrorStr
                        End If
                        ' Subtracting the share taken by this row carries the rest to the next
                        ' row; when a row absorbs the whole remainder this reaches 0 and ends the
                        ' loop.
                        _CantidadFaltante -= _CantidadCargar
                        _i += 1
                    End While
                    Catch ex As Exception
                        _Err = True
                        _ErrorStr = ex.Message
                    End Try
                    If Not Err Then
                        _TransaccionDB.Commit()
                    Else
                        _TransaccionDB.RollBack()
                    End If
                Else
                    _Err = True
                    _ErrorStr = "No se encontraron registros para el detalle de salida indicado"
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If

        End With
        ' The DataSet is disposed after the With block whether or not the update succeeded.
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Delegates the stock movement for a set and a picking row to
    ''' SurteTarea_Class.AfectaInventario on the given transaction. Both adjust routines call it
    ''' without checking the returned flag.
    ''' </summary>
    Private Function _AfectaInventario(ByVal _Conjunto As Conjunto_Class,
                                       ByVal _RegistroSurtido As DataRow,
                                       ByVal _CantidadAjuste As Double,
                                       ByRef _TransaccionDB As Object) As Boolean
        With New SurteTarea_Class
            Return .AfectaInventario(_Conjunto, _RegistroSurtido, _CantidadAjuste, _TransaccionDB)
        End With
    End Function

    ''' <summary>
    ''' Sends a LiberaDeCarga update for the label and user through RegistroSurtido_Class. No
    ''' transaction is opened here, so the update runs on whatever command that class uses by
    ''' default, and failures only set the error fields.
    ''' </summary>
    Private Sub _LiberaEtiqueta(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String)
        Dim _Ds As DataSet
        Dim _Dt As DataTable
        With New RegistroSurtido_Class
            .EtiquetaMaestra = _EtiquetaMaestra
            .IDUsuario = _IDUsuario
            .Modifica(RegistroSurtido_Class.TipoModificacion.LiberaDeCarga)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the load state of the shipment detail after rows were loaded. It re-reads the
    ''' detail, then chooses IDEstadoCarga from its IDEstadoSurtido and writes it with an
    ''' EstadoCarga update. A surtido state of 5 always gives 2. A state of 6 gives 2 while the
    ''' SinCargarParaEmbarque check still finds rows and 3 otherwise. Any other state leaves the
    ''' value read from the database and writes it back unchanged. _VerificaEstadoEmbarque's
    ''' messages describe carga state 2 as in loading and 3 as ready to close.
    ''' </summary>
    Private Sub _AfectaEstadoEmbarque(ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByVal _TransaccionDB As Object)
        With New RegistroSurtido_Class
            ' The read happens before the detail's Comando is set, so it does not go through the
            ' caller's transaction; only the later write does.
            _DetalleEmbarque.SeleccionaProceso()
            If Not _DetalleEmbarque.Err Then
                If _DetalleEmbarque.IDEstadoSurtido = 5 Then
                    _DetalleEmbarque.IDEstadoCarga = 2
                ElseIf _DetalleEmbarque.IDEstadoSurtido = 6 Then
                    .IDEmbarque = _DetalleEmbarque.IDEmbarque
                    .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                    .Comando = _TransaccionDB.Cmd
                    ' ExistenRegistros is compared with 1 as its found result; this check runs on
                    ' the transaction so it sees rows just set to state 7 by the caller.
                    If .ExistenRegistros(RegistroSurtido_Class.TipoConsulta.SinCargarParaEmbarque) = 1 Then
                        _DetalleEmbarque.IDEstadoCarga = 2
                    Else
                        _DetalleEmbarque.IDEstadoCarga = 3
                    End If
                End If
                ' The detail is pointed at the transaction only now, so the state write is
                ' committed or rolled back together with the caller's row updates.
                _DetalleEmbarque.Comando = _TransaccionDB.Cmd
                _DetalleEmbarque.Modifica(DetalleEmbarque_Class.TipoModificacion.EstadoCarga)
                If _DetalleEmbarque.Err Then
                    _Err = _DetalleEmbarque.Err
                    _ErrorStr = _DetalleEmbarque.ErrorStr
                End If
            Else
                _Err = _DetalleEmbarque.Err
                _ErrorStr = _DetalleEmbarque.ErrorStr
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads the set's task record by IDConjunto on the transaction and writes IDEstadoTarea 1
    ''' back. _AfectaConjunto calls it when an adjustment equals the set's whole quantity. A failed
    ''' lookup or write is copied into the error fields.
    ''' </summary>
    Private Sub _ConfirmaEliminarConjunto(ByVal _IDConjunto As String, ByRef _TransaccionDB As Object)
        With New ConjuntoTarea_Class
            .Comando = _TransaccionDB.cmd
            .IDConjunto = _IDConjunto
            .SeleccionaProceso()
            If Not .Err Then
                .IDEstadoTarea = 1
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

    End Sub

    ''' <summary>
    ''' Sends an Ajusta update for the set with the amount negated, on the caller's transaction.
    ''' Example: an adjustment of 3 is sent as Cantidad -3.
    ''' </summary>
    Private Sub _AjustaConjunto(ByVal _IDConjunto As String, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object)
        With New Conjunto_Class
            .Comando = _TransaccionDB.Cmd
            .IDConjunto = _IDConjunto
            .Cantidad = _CantidadDocumento * -1
            .Modifica(Conjunto_Class.TipoModificacion.Ajusta)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
    End Sub
    ''' <summary>
    ''' Either confirms the set's task or reduces the set, depending on whether the adjustment
    ''' equals the set's Cantidad as loaded, not its amount net of earlier type 6 transactions.
    ''' Example: Cantidad 10 and adjustment 10 go to _ConfirmaEliminarConjunto, while adjustment 4
    ''' sends -4 through _AjustaConjunto. The result reflects the shared error flag, so an error
    ''' left earlier also makes it False.
    ''' </summary>
    Private Function _AfectaConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _CantidadAjuste As Double, ByRef _TransaccionDB As Object) As Boolean
        ' This task object is never handed on; _ConfirmaEliminarConjunto creates its own.
        Dim _ConjuntoTarea As New ConjuntoTarea_Class

        If _CantidadAjuste = _Conjunto.Cantidad Then
            _ConfirmaEliminarConjunto(_Conjunto.IDConjunto, _TransaccionDB)
        Else
            _AjustaConjunto(_Conjunto.IDConjunto, _CantidadAjuste, _TransaccionDB)
        End If
        Return Not Err
    End Function

    ''' <summary>
    ''' Adjusts out an amount from the single set named in the picking row's IDConjunto, limited to
    ''' what that set still holds after type 6 transactions. Example: Cantidad 10 with a type 6
    ''' total of 6 leaves 4; a request of 8 is cut to 4. The remaining 4 is not carried anywhere,
    ''' because only a local copy is reduced.
    ''' </summary>
    Private Sub _AjustaConjuntosConConjunto(ByVal _RegistroSurtido As DataRow, ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _CantidadAAjustar As Double, ByVal _TransaccionDB As Object)
        Dim _Conjunto As New Conjunto_Class
        Dim _TransaccionConjunto As New TransConjunto_Class

        Dim _CantidadConjunto As Double
        Dim _CantidadAjustado As Double = 0

        Dim _CantidadTransacciones As Double

        ' The set is read on the transaction so its Cantidad includes changes already made in this
        ' transaction.
        _Conjunto.Comando = _TransaccionDB.Cmd
        _Conjunto.IDConjunto = _RegistroSurtido("IDConjunto")
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _CantidadConjunto = _Conjunto.Cantidad

            _TransaccionConjunto.IDConjunto = _RegistroSurtido("IDConjunto")
            _TransaccionConjunto.IDTipoTransaccion = 6
            _TransaccionConjunto.Comando = _TransaccionDB.Cmd
            ' The value returned for transaction type 6 on this set is treated as quantity already
            ' taken and subtracted from the set's Cantidad.
            _CantidadTransacciones = _TransaccionConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTotalXTipoTransConjunto)
            _CantidadConjunto -= IIf(_CantidadTransacciones = 0, 0, _CantidadTransacciones)

            ' A set with nothing left after type 6 transactions is skipped without error, so the
            ' requested amount is silently not adjusted.
            If _CantidadConjunto > 0 Then
                If _CantidadConjunto < _CantidadAAjustar Then
                    _CantidadAjustado = _CantidadConjunto
                Else
                    _CantidadAjustado = _CantidadAAjustar
                End If
                ' OrElse keeps the order: the type 13 transaction is written first, with no
                ' picking row so no document keys are attached. The set is changed only if that
                ' write succeeded, and inventory moves only if both succeeded.
                If Not _RegistraTransaccionConjunto(_Conjunto, Nothing, _CantidadAjustado, 13, _TransaccionDB, _IDUsuario, _IDRol) OrElse Not _AfectaConjunto(_Conjunto, _CantidadAjustado, _TransaccionDB) Then
                Else
                    _AfectaInventario(_Conjunto, _RegistroSurtido, _CantidadAjustado, _TransaccionDB)
                End If
                _CantidadAAjustar -= _CantidadAjustado
            End If
        Else
            _Err = True
            _ErrorStr = _Conjunto.ErrorStr
        End If
        _Conjunto = Nothing
        _TransaccionConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Adjusts out an amount for a picking row that has no IDConjunto. Matching sets are found
    ''' through the CierreEmbarque search and the amount is spread over them in the returned order.
    ''' Example: 7 to adjust over sets with 5 and 4 available takes 5 from the first and 2 from the
    ''' second, then stops. If no set matches, an error is recorded that names the label and
    ''' product.
    ''' </summary>
    Private Sub _AjustaConjuntos(ByVal _RegistroSurtido As DataRow, ByVal _IDUsuario As String, ByVal _IDRol As Integer, ByVal _CantidadAAjustar As Double, ByVal _TransaccionDB As Object)
        Dim _Conjunto As New Conjunto_Class
        Dim _TransaccionConjunto As New TransConjunto_Class

        Dim _Dt As DataTable
        Dim _RegistroConjunto As DataRow

        Dim _CantidadConjunto As Double
        Dim _CantidadAjustado As Double = 0

        Dim _CantidadTransacciones As Double

        _Conjunto.Comando = _TransaccionDB.Cmd
        _Conjunto.IDBodega = _RegistroSurtido("IDBodega")
        _Conjunto.IDCompania = _RegistroSurtido("IDCompania")
        _Conjunto.IDProducto = _RegistroSurtido("IDProducto")
        _Conjunto.IDEstadoCalidad = _RegistroSurtido("IDEstadoCalidad")
        ' Null attributes in the row are passed as Nothing so the set search does not filter on
        ' them; the label itself becomes the container filter.
        _Conjunto.IDTipoContenedor = IIf(_RegistroSurtido.IsNull("IDTipoContenedor"), Nothing, _RegistroSurtido("IDTipoContenedor"))
        _Conjunto.CondicionesBusqueda.IDTipoLote = IIf(_RegistroSurtido.IsNull("IDTipoLote"), Nothing, _RegistroSurtido("IDTipoLote"))
        _Conjunto.CondicionesBusqueda.Lote = IIf(_RegistroSurtido.IsNull("Lote"), Nothing, _RegistroSurtido("Lote"))
        _Conjunto.UnidadXCaja = IIf(_RegistroSurtido.IsNull("UnidadXCaja"), Nothing, _RegistroSurtido("UnidadXCaja"))
        _Conjunto.CajaXConjunto = IIf(_RegistroSurtido.IsNull("CajaXConjunto"), Nothing, _RegistroSurtido("CajaXConjunto"))
        _Conjunto.IDContenedor = IIf(_RegistroSurtido.IsNull("EtiquetaMaestra"), Nothing, _RegistroSurtido("EtiquetaMaestra"))
        ' A return of 1 means sets were found and _Dt filled; any other return is treated as none
        ' found.
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.CierreEmbarque, _Dt, _RegistroConjunto) = 1 Then
            Dim _Total As Integer = _Dt.Rows.Count
            Dim _i As Integer = 0
            ' The loop ends when the amount is used up, the sets run out or an error is recorded;
            ' any amount left after the last set stays unadjusted without error.
            While (_CantidadAAjustar > 0) And (_i < _Total) And Not Err
                _CantidadAjustado = 0
                _RegistroConjunto = _Dt.Rows(_i)
                _CantidadConjunto = _RegistroConjunto.Item("Cantidad")
                _TransaccionConjunto.IDConjunto = _RegistroConjunto("IDConjunto")
                _TransaccionConjunto.IDTipoTransaccion = 6
                _TransaccionConjunto.Comando = _TransaccionDB.Cmd
                _CantidadTransacciones = _TransaccionConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTotalXTipoTransConjunto)
                ' Each set's available quantity is its row Cantidad minus the value counted for
                ' its type 6 transactions; sets at 0 or below are skipped.
                _CantidadConjunto -= IIf(_CantidadTransacciones = 0, 0, _CantidadTransacciones)
                If _CantidadConjunto > 0 Then
                    If _CantidadConjunto < _CantidadAAjustar Then
                        _CantidadAjustado = _CantidadConjunto
                    Else
                        _CantidadAjustado = _CantidadAAjustar
                    End If
                    ' Reloading the set by key replaces the search filters with that set's full
                    ' data. CopiaConjunto and the whole-quantity test in _AfectaConjunto both rely
                    ' on it.
                    _Conjunto.IDConjunto = _RegistroConjunto("IDConjunto")
                    _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    ' Same order as in the single-set case: type 13 transaction first, then the
                    ' set, then inventory, each step only if the previous one succeeded.
                    If Not _RegistraTransaccionConjunto(_Conjunto, Nothing, _CantidadAjustado, 13, _TransaccionDB, _IDUsuario, _IDRol) OrElse Not _AfectaConjunto(_Conjunto, _CantidadAjustado, _TransaccionDB) Then
                    Else
                        _AfectaInventario(_Conjunto, _RegistroSurtido, _CantidadAjustado, _TransaccionDB)
                    End If
                    _CantidadAAjustar -= _CantidadAjustado
                End If
                _i += 1
            End While
        Else
            _Err = True
            _ErrorStr = "No existen conjuntos asociados a la etiqueta maestra y IDProducto " + _RegistroSurtido("EtiquetaMaestra")
            _ErrorStr += " " + _RegistroSurtido("IDProducto") + " para realizar el ajuste de la diferencia"
        End If
        _Conjunto = Nothing
        _TransaccionConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Writes one set transaction copied from the given set, stamped with the current time, user,
    ''' role, type and quantity, on the caller's transaction. The load routines pass type 6 and the
    ''' picking row. The adjust routines pass type 13 and Nothing. The type 6 rows written here are
    ''' what later availability checks subtract from a set's quantity.
    ''' </summary>
    Private Function _RegistraTransaccionConjunto(ByVal _Conjunto As Conjunto_Class, ByVal _Registro As DataRow, ByVal _CantidadDocumento As Double, ByVal _IDTipoTransaccion As Integer, ByRef _TransaccionDB As Object, ByVal _IDUsuario As String, ByVal _IDRol As Integer) As Boolean
        With New TransConjunto_Class
            .CopiaConjunto(_Conjunto)
            .IDUsuario = _IDUsuario
            .FechaHora = Now()
            .IDTipoTransaccion = _IDTipoTransaccion
            ' Only load postings carry the output document keys, which link the transaction to a
            ' detail line.
            If Not _Registro Is Nothing Then
                .IDDocumentoSalida = _Registro("IDDocumentoSalida")
                .IDDetalleSalida = _Registro("IDDetalleSalida")
                .IDSubdetalleSalida = _Registro("IDSubdetalleSalida")
            End If
            .Cantidad = _CantidadDocumento
            .IDRol = _IDRol
            .Comando = _TransaccionDB.Cmd
            .Agrega()
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        ' Reads _Err directly, so an error left by an earlier step also makes this return False
        ' and stops the OrElse chain in the caller.
        Return Not _Err
    End Function
    ''' <summary>
    ''' Adds a loaded quantity to the output detail line named by the picking row's document, detail
    ''' and subdetail keys, through a PorCargaCamion update on the caller's transaction. Returns
    ''' False when this or an earlier step left an error.
    ''' </summary>
    Private Function _AfectaDetalleSalida(ByVal _Registro As DataRow, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean
        With New DetalleSalida_Class
            .Comando = _TransaccionDB.Cmd
            .IDDocumentoSalida = _Registro("IDDocumentoSalida")
            .IDDetalleSalida = _Registro("IDDetalleSalida")
            .IDSubDetalleSalida = _Registro("IDSubdetalleSalida")
            .CantidadCargada = _CantidadDocumento
            .Modifica(DetalleSalida_Class.TipoModificacion.PorCargaCamion)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Return Not Err
    End Function

    ''' <summary>
    ''' Writes the loaded quantity onto the picking row, keyed by document, detail, subdetail and
    ''' FechaHoraSurtido, on the caller's transaction. The load routines run it only after the set
    ''' transaction and detail line updates succeeded.
    ''' </summary>
    Private Function _AfectaRegistroSurtido(ByVal _Registro As DataRow, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean
        With New RegistroSurtido_Class
            .Comando = _TransaccionDB.Cmd
            .IDDocumentoSalida = _Registro("IDDocumentoSalida")
            .IDDetalleSalida = _Registro("IDDetalleSalida")
            .IDSubDetalleSalida = _Registro("IDSubdetalleSalida")
            .FechaHoraSurtido = _Registro("FechaHoraSurtido")
            .CantidadCargada = _CantidadDocumento
            .Modifica(RegistroSurtido_Class.TipoModificacion.CantidadCargada)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Return Not Err
    End Function

    ''' <summary>
    ''' Re-reads the picking row on the caller's transaction and sets it to state 7. With
    ''' ValidaCantidad True, this happens only when CantidadSurtida equals CantidadCargada plus
    ''' CantidadFaltante, compared exactly as Double. Example: 10 = 8 + 2 sets state 7, but 10
    ''' against 7 + 2 leaves the row as it was. With False the state is set whatever the amounts.
    ''' The read goes through the same command as the earlier load writes, so it sees their amounts.
    ''' </summary>
    Private Function _AfectaEstadoRegistroSurtido(ByVal _Registro As DataRow, ByRef _TransaccionDB As Object, ByVal ValidaCantidad As Boolean) As Boolean
        With New RegistroSurtido_Class
            .Comando = _TransaccionDB.Cmd
            .IDDocumentoSalida = _Registro("IDDocumentoSalida")
            .IDDetalleSalida = _Registro("IDDetalleSalida")
            .IDSubDetalleSalida = _Registro("IDSubdetalleSalida")
            .FechaHoraSurtido = _Registro("FechaHoraSurtido")
            .SeleccionaProceso()
            If Not .Err Then
                If ValidaCantidad Then
                    If .CantidadSurtida = .CantidadCargada + .CantidadFaltante Then
                        .IDEstadoRegistroSurtido = 7
                        .Modifica(RegistroSurtido_Class.TipoModificacion.EstadoRegistroSurtido)
                    End If
                Else
                    .IDEstadoRegistroSurtido = 7
                    .Modifica(RegistroSurtido_Class.TipoModificacion.EstadoRegistroSurtido)

                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
            ' Catches a failed state update; a failed read already set the fields above, so this
            ' repeats them with the same values.
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        Return Not Err
    End Function
    ''' <summary>
    ''' Loads up to the requested amount from the single set in the picking row's IDConjunto. It
    ''' takes the smaller of the request and the set's quantity net of type 6 transactions. Example:
    ''' set 10, type 6 total 7 and request 5 load 3. If nothing is left in the set, nothing is
    ''' loaded and no error is set, so the caller's row simply stays partly loaded.
    ''' </summary>
    Private Sub _CargaRegistroConConjunto(ByRef _RegistroSurtido As DataRow, ByVal _CantidadACargar As Double, ByRef _TransaccionDB As Object, ByVal _IDUsuario As String, ByVal _IDRol As Integer)
        Dim _Conjunto As New Conjunto_Class
        Dim _TransaccionConjunto As New TransConjunto_Class

        Dim _CantidadConjunto As Double
        Dim _Cargar As Double

        Dim _CantidadTransacciones As Double

        _Conjunto.Comando = _TransaccionDB.Cmd
        _Conjunto.IDConjunto = _RegistroSurtido("IDConjunto")
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _CantidadConjunto = _Conjunto.Cantidad

            _TransaccionConjunto.IDConjunto = _Conjunto.IDConjunto
            _TransaccionConjunto.IDTipoTransaccion = 6
            _TransaccionConjunto.Comando = _TransaccionDB.Cmd
            _CantidadTransacciones = _TransaccionConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTotalXTipoTransConjunto)
            _CantidadConjunto -= IIf(_CantidadTransacciones = 0, 0, _CantidadTransacciones)
            If _CantidadConjunto > 0 Then
                If _CantidadConjunto < _CantidadACargar Then
                    _Cargar = _CantidadConjunto
                Else
                    _Cargar = _CantidadACargar
                End If

                ' The type 6 transaction and the detail line update come first; the picking row's
                ' CantidadCargada is written only if both succeeded, which keeps the three records
                ' agreeing within the transaction.
                If Not _RegistraTransaccionConjunto(_Conjunto, _RegistroSurtido, _Cargar, 6, _TransaccionDB, _IDUsuario, _IDRol) OrElse Not _AfectaDetalleSalida(_RegistroSurtido, _Cargar, _TransaccionDB) Then

                Else
                    _AfectaRegistroSurtido(_RegistroSurtido, _Cargar, _TransaccionDB)
                End If
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
        _Conjunto = Nothing
        _TransaccionConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Loads a picking row that has no IDConjunto from sets matched by its warehouse, company,
    ''' product, quality state, container type, lot, packing and label. It takes each set's quantity
    ''' net of type 6 transactions in turn until the request is met. Example: request 6 over sets
    ''' with 4 and 5 free loads 4 then 2. Each share gets its own set transaction, detail line
    ''' update and picking row update.
    ''' </summary>
    Private Sub _CargaRegistro(ByRef _RegistroSurtido As DataRow, ByVal _CantidadACargar As Double, ByRef _TransaccionDB As Object, ByVal _IDUsuario As String, ByVal _IDRol As Integer)
        Dim _Conjunto As New Conjunto_Class
        Dim _TransaccionConjunto As New TransConjunto_Class

        Dim _Dt As DataTable
        Dim _RegistroConjunto As DataRow

        Dim _CantidadConjunto As Double
        Dim _Cargar As Double

        Dim _CantidadTransacciones As Double

        _Conjunto.Comando = _TransaccionDB.Cmd
        _Conjunto.IDBodega = _RegistroSurtido("IDBodega")
        _Conjunto.IDCompania = _RegistroSurtido("IDCompania")
        _Conjunto.IDProducto = _RegistroSurtido("IDProducto")
        _Conjunto.IDEstadoCalidad = _RegistroSurtido("IDEstadoCalidad")
        _Conjunto.IDTipoContenedor = IIf(_RegistroSurtido.IsNull("IDTipoContenedor"), Nothing, _RegistroSurtido("IDTipoContenedor"))
        _Conjunto.CondicionesBusqueda.IDTipoLote = IIf(_RegistroSurtido.IsNull("IDTipoLote"), Nothing, _RegistroSurtido("IDTipoLote"))
        _Conjunto.CondicionesBusqueda.Lote = IIf(_RegistroSurtido.IsNull("Lote"), Nothing, _RegistroSurtido("Lote"))
        _Conjunto.UnidadXCaja = IIf(_RegistroSurtido.IsNull("UnidadXCaja"), Nothing, _RegistroSurtido("UnidadXCaja"))
        _Conjunto.CajaXConjunto = IIf(_RegistroSurtido.IsNull("CajaXConjunto"), Nothing, _RegistroSurtido("CajaXConjunto"))
        _Conjunto.IDContenedor = IIf(_RegistroSurtido.IsNull("EtiquetaMaestra"), Nothing, _RegistroSurtido("EtiquetaMaestra"))

        ' Only a return of 1 from SeleccionaSurtir counts as sets found; otherwise the error names
        ' the row's document keys, which are concatenated without separators.
        If _Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.CierreEmbarque, _Dt, _RegistroConjunto) = 1 Then
            Dim _Total As Integer = _Dt.Rows.Count
            Dim _i As Integer = 0
            ' Any request left when the sets run out is not loaded and raises no error; the
            ' caller's later state check then leaves the row open.
            While (_CantidadACargar > 0) And (_i < _Total) And Not Err
                _Cargar = 0
                _RegistroConjunto = _Dt.Rows(_i)
                _CantidadConjunto = _RegistroConjunto.Item("Cantidad")

                _TransaccionConjunto.IDConjunto = _RegistroConjunto("IDConjunto")
                _TransaccionConjunto.IDTipoTransaccion = 6
                _TransaccionConjunto.Comando = _TransaccionDB.Cmd
                _CantidadTransacciones = _TransaccionConjunto.CuentaPorCondicion(TransConjunto_Class.OpcionCuenta.CuentaTotalXTipoTransConjunto)
                _CantidadConjunto -= IIf(_CantidadTransacciones = 0, 0, _CantidadTransacciones)
                If _CantidadConjunto > 0 Then
                    If _CantidadConjunto < _CantidadACargar Then
                        _Cargar = _CantidadConjunto
                    Else
                        _Cargar = _CantidadACargar
                    End If

                    ' The set is reloaded by key before CopiaConjunto so the transaction carries
                    ' that set's own data rather than the search filters.
                    _Conjunto.IDConjunto = _RegistroConjunto("IDConjunto")
                    _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If Not _RegistraTransaccionConjunto(_Conjunto, _RegistroSurtido, _Cargar, 6, _TransaccionDB, _IDUsuario, _IDRol) OrElse Not _AfectaDetalleSalida(_RegistroSurtido, _Cargar, _TransaccionDB) Then

                    Else
                        _AfectaRegistroSurtido(_RegistroSurtido, _Cargar, _TransaccionDB)
                    End If
                    _CantidadACargar -= _Cargar
                End If
                _i += 1
            End While
        Else
            _Err = True
            _ErrorStr = "No existen conjuntos asociados a los datos de surtido: " + _RegistroSurtido("IDDocumentoSalida")
            _ErrorStr &= _RegistroSurtido("IDDetalleSalida").ToString & _RegistroSurtido("IDSubdetalleSalida").ToString
            _ErrorStr &= _RegistroSurtido("FechaHoraSurtido").ToString
        End If
        _Conjunto = Nothing
        _TransaccionConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Loads everything still outstanding on every picking row of the label, with no quantity
    ''' limit. Each row gets CantidadSurtida minus CantidadFaltante and CantidadCargada, and is then
    ''' set to state 7 only if its amounts now add up. The shipment detail's load state is
    ''' recomputed afterwards and everything commits or rolls back together.
    ''' </summary>
    Private Sub _RegistraCargaEtiqueta(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _IDRol As Integer)
        Dim _Cargar As Double
        Dim _CantidadTotal As Double
        Dim _CantidadFaltante As Double
        Dim _CantidadYaCargada As Double
        Dim _Total As Integer
        Dim _i As Integer
        Dim _Registro As DataRow
        Dim _TransaccionDB As Object
        Dim _Dt As DataTable
        Dim _Ds As DataSet
        With New RegistroSurtido_Class
            Dim _DetalleEmbarque As New DetalleEmbarque_Class
            ' The transaction is opened before the query and the query runs on its command, so
            ' commit or rollback at the end always has a transaction, even when no rows came back.
            _TransaccionDB = TipoTransaccionDB("strConnSQL")

            .EtiquetaMaestra = _EtiquetaMaestra
            .Comando = _TransaccionDB.Cmd
            _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.DetalleProductoEtiquetaSinApartar)

            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    _Total = _Dt.Rows.Count
                    _i = 0
                    ' The shipment detail key is taken from the first row only, and the load state
                    ' of that detail alone is recomputed after the loop.
                    _Registro = _Dt.Rows(_i)
                    _DetalleEmbarque.IDEmbarque = _Registro("IDEmbarque")
                    _DetalleEmbarque.IDDetalleEmbarque = _Registro("IDDetalleEmbarque")
                    While (_i < _Total) And Not Err
                        _Cargar = 0
                        _Registro = _Dt.Rows(_i)
                        _CantidadTotal = IIf(_Dt.Rows(_i).IsNull("CantidadSurtida"), 0, _Dt.Rows(_i).Item("CantidadSurtida"))
                        _CantidadFaltante = IIf(_Dt.Rows(_i).IsNull("CantidadFaltante"), 0, _Dt.Rows(_i).Item("CantidadFaltante"))
                        _CantidadYaCargada = IIf(_Dt.Rows(_i).IsNull("CantidadCargada"), 0, _Dt.Rows(_i).Item("CantidadCargada"))
                        ' Example: 10 picked, 1 short and 4 already loaded gives 5 to load now; a
                        ' result of 0 or below skips loading but still runs the state check.
                        _Cargar = _CantidadTotal - (_CantidadFaltante + _CantidadYaCargada)
                        If _Cargar > 0 Then
                            If _Registro.IsNull("IDConjunto") Then
                                _CargaRegistro(_Registro, _Cargar, _TransaccionDB, _IDUsuario, _IDRol)
                            Else
                                _CargaRegistroConConjunto(_Registro, _Cargar, _TransaccionDB, _IDUsuario, _IDRol)
                            End If
                        End If
                        If Not Err Then
                            ' Passing True means a row whose set search found too little stays out
                            ' of state 7, because its CantidadCargada plus CantidadFaltante still
                            ' falls short of CantidadSurtida.
                            _AfectaEstadoRegistroSurtido(_Registro, _TransaccionDB, True)
                        End If
                        _i += 1
                    End While
                    If Not Err Then
                        _AfectaEstadoEmbarque(_DetalleEmbarque, _TransaccionDB)
                    End If
                Else
                    _Err = True
                    _ErrorStr = "No existen registros por cargar para el producto " & _EtiquetaMaestra
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If

            ' With no rows or a failed query, Err is set here, so this path rolls back the empty
            ' transaction.
            If Not Err Then
                _TransaccionDB.Commit()
            Else
                _TransaccionDB.RollBack()
            End If
            ' Disposal happens inside the With block here, after the commit or rollback.
            If Not _Ds Is Nothing Then
                _Ds.Dispose()
                _Ds = Nothing
            End If
            If Not _Dt Is Nothing Then
                _Dt.Dispose()
                _Dt = Nothing
            End If

            _DetalleEmbarque = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Loads a requested quantity of one product from the label's outstanding picking rows. It
    ''' first checks that the request does not exceed the total still on the label for that product.
    ''' The request is then spread over rows in query order, each capped at its own outstanding
    ''' amount. Rows that end up fully accounted are set to state 7, and rows left partly loaded
    ''' keep their state.
    ''' </summary>
    Private Sub _RegistraCargaProducto(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal _IDRol As Integer, ByVal _CantidadTotalACargar As Double)
        Dim _Cargar As Double
        Dim _CantidadTotal As Double
        Dim _CantidadFaltante As Double
        Dim _CantidadYaCargada As Double
        Dim _Total As Integer
        Dim _i As Integer
        Dim _CantidadACargar As Double
        Dim _Registro As DataRow
        Dim _TransaccionDB As Object
        Dim _Dt As DataTable
        Dim _Ds As DataSet


        With New RegistroSurtido_Class
            Dim _DetalleEmbarque As New DetalleEmbarque_Class
            _TransaccionDB = TipoTransaccionDB("strConnSQL")

            .EtiquetaMaestra = _EtiquetaMaestra
            .IDCompania = _IDCompania
            .IDProducto = _IDProducto
            .Comando = _TransaccionDB.Cmd
            ' The query filters by label, company and product and runs on the transaction command.
            _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.DetalleProductoEtiquetaSinApartar)

            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    Dim _CantidadDisponible As Double
                    ' The available total comes from the RegistroSurtido instance after the query,
                    ' rounded to nDECIMALES places before comparing, so tiny Double remainders do
                    ' not block a request equal to the shown total.
                    _CantidadDisponible = Math.Round(.TotalCantidadEtiquetaProducto, nDECIMALES)

                    ' Example: available 12 accepts a request of 12 but rejects 12.5. An available
                    ' total of 0 rejects every request, including 0.
                    If (_CantidadDisponible > 0) And (_CantidadTotalACargar <= _CantidadDisponible) Then
                        _Total = _Dt.Rows.Count
                        _i = 0
                        _Registro = _Dt.Rows(_i)
                        _DetalleEmbarque.IDEmbarque = _Registro("IDEmbarque")
                        _DetalleEmbarque.IDDetalleEmbarque = _Registro("IDDetalleEmbarque")
                        ' Unlike _RegistraCarga, the loop also stops once the request is used up,
                        ' so later rows are not touched.
                        While (_i < _Total) And (_CantidadTotalACargar > 0) And Not Err
                            _Cargar = 0
                            _Registro = _Dt.Rows(_i)
                            _CantidadTotal = IIf(_Dt.Rows(_i).IsNull("CantidadSurtida"), 0, _Dt.Rows(_i).Item("CantidadSurtida"))
                            _CantidadFaltante = IIf(_Dt.Rows(_i).IsNull("CantidadFaltante"), 0, _Dt.Rows(_i).Item("CantidadFaltante"))
                            _CantidadYaCargada = IIf(_Dt.Rows(_i).IsNull("CantidadCargada"), 0, _Dt.Rows(_i).Item("CantidadCargada"))
                            _CantidadACargar = _CantidadTotal - (_CantidadFaltante + _CantidadYaCargada)
                            ' Example: request 12 over rows with 8 and 6 outstanding loads 8 from
                            ' the first, leaving 4. The second row's 6 exceeds 4, so it loads 4
                            ' and the request reaches 0.
                            If _CantidadACargar > _CantidadTotalACargar Then
                                If _CantidadTotalACargar > 0 Then
                                    _Cargar = _CantidadTotalACargar
                                End If
                            Else
                                _Cargar = _CantidadACargar
                            End If
                            If _Cargar > 0 Then
                                If _Registro.IsNull("IDConjunto") Then
                                    _CargaRegistro(_Registro, _Cargar, _TransaccionDB, _IDUsuario, _IDRol)
                                Else
                                    _CargaRegistroConConjunto(_Registro, _Cargar, _TransaccionDB, _IDUsuario, _IDRol)
                                End If
                            End If
                            If Not Err Then
                                _AfectaEstadoRegistroSurtido(_Registro, _TransaccionDB, True)
                            End If
                            ' Subtracts what was asked of this row, not what the set search
                            ' actually delivered, so a set shortfall is not carried to the next
                            ' row.
                            _CantidadTotalACargar -= _Cargar
                            _i += 1
                        End While
                        If Not Err Then
                            If Not Err Then
                                _AfectaEstadoEmbarque(_DetalleEmbarque, _TransaccionDB)
                            End If
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "La cantidad actual del producto " & _IDProducto
                        _ErrorStr &= " en el anden en la etiqueta " & _EtiquetaMaestra
                        _ErrorStr &= " es menor a la cantidad indicada para cargar"
                    End If
                Else
                    _Err = True
                    _ErrorStr = "No existen registros por cargar para el producto " & _IDProducto
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If

            ' Commit and rollback also cover the validation failures above, which leave the opened
            ' transaction with no writes.
            If Not Err Then
                _TransaccionDB.Commit()
            Else
                _TransaccionDB.RollBack()
            End If

            _DetalleEmbarque = Nothing
        End With
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Loads a requested quantity over all outstanding picking rows of the label and product, and
    ''' writes off the rest. Each row loads its share of the request, and any outstanding amount
    ''' beyond that share is adjusted out of the sets with type 13 transactions. Every row is then
    ''' put in state 7 whether or not its amounts add up. Example: request 6 with rows of 10 and 3
    ''' outstanding loads 6 and adjusts 4 on the first, then adjusts all 3 on the second.
    ''' </summary>
    Private Sub _RegistraCarga(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal _IDRol As Integer, ByVal _CantidadTotalACargar As Double)
        Dim _Cargar As Double
        Dim _CantidadTotal As Double
        Dim _CantidadFaltante As Double
        Dim _CantidadYaCargada As Double
        Dim _Total As Integer
        Dim _i As Integer
        Dim _CantidadACargar As Double
        Dim _Registro As DataRow
        Dim _TransaccionDB As Object
        Dim _Dt As DataTable
        Dim _Ds As DataSet
        With New RegistroSurtido_Class
            Dim _DetalleEmbarque As New DetalleEmbarque_Class
            Try
                .IDUsuario = _IDUsuario
                .EtiquetaMaestra = _EtiquetaMaestra
                .IDCompania = _IDCompania
                .IDProducto = _IDProducto
                ' This query runs before the transaction is opened and without its command; the
                ' transaction is created only once rows are found.
                _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.DetalleProductoEtiqueta)
                If Not .Err Then
                    _Dt = _Ds.Tables(0)
                    If _Dt.Rows.Count > 0 Then
                        _Total = _Dt.Rows.Count
                        _TransaccionDB = TipoTransaccionDB("strConnSQL")
                        _i = 0

                        _Registro = _Dt.Rows(_i)
                        _DetalleEmbarque.IDEmbarque = _Registro("IDEmbarque")
                        _DetalleEmbarque.IDDetalleEmbarque = _Registro("IDDetalleEmbarque")
                        ' There is no check on the remaining request, so rows after the request is
                        ' used up are still visited, getting _Cargar 0 and a full adjustment.
                        While (_i < _Total) And Not Err

                            _Cargar = 0
                            _Registro = _Dt.Rows(_i)
                            _CantidadTotal = IIf(_Dt.Rows(_i).IsNull("CantidadSurtida"), 0, _Dt.Rows(_i).Item("CantidadSurtida"))
                            _CantidadFaltante = IIf(_Dt.Rows(_i).IsNull("CantidadFaltante"), 0, _Dt.Rows(_i).Item("CantidadFaltante"))
                            _CantidadYaCargada = IIf(_Dt.Rows(_i).IsNull("CantidadCargada"), 0, _Dt.Rows(_i).Item("CantidadCargada"))
                            _CantidadACargar = _CantidadTotal - (_CantidadFaltante + _CantidadYaCargada)
                            ' A request already at 0 leaves _Cargar at 0; a row with nothing
                            ' outstanding copies its zero or negative amount and skips loading.
                            If _CantidadACargar > _CantidadTotalACargar Then
                                If _CantidadTotalACargar > 0 Then
                                    _Cargar = _CantidadTotalACargar
                                End If
                            Else
                                _Cargar = _CantidadACargar
                            End If
                            If _Cargar > 0 Then
                                If _Registro.IsNull("IDConjunto") Then
                                    _CargaRegistro(_Registro, _Cargar, _TransaccionDB, _IDUsuario, _IDRol)
                                Else
                                    _CargaRegistroConConjunto(_Registro, _Cargar, _TransaccionDB, _IDUsuario, _IDRol)
                                End If
                            End If
                            If Not Err Then
                                ' The adjustment is the row's outstanding amount minus what was
                                ' asked of it, so a share cut short by the set search is not
                                ' adjusted either.
                                If _Cargar < _CantidadACargar Then
                                    If _Registro.IsNull("IDConjunto") Then
                                        _AjustaConjuntos(_Registro, _IDUsuario, _IDRol, _CantidadACargar - _Cargar, _TransaccionDB)
                                    Else
                                        _AjustaConjuntosConConjunto(_Registro, _IDUsuario, _IDRol, _CantidadACargar - _Cargar, _TransaccionDB)
                                    End If
                                End If
                            End If

                            ' Runs outside the Not Err check and without the amount test, so even
                            ' a failed row is marked; a later rollback discards it.
                            _AfectaEstadoRegistroSurtido(_Registro, _TransaccionDB, False)

                            _CantidadTotalACargar -= _Cargar
                            _i += 1
                        End While
                        If Not Err Then
                            If Not Err Then
                                _AfectaEstadoEmbarque(_DetalleEmbarque, _TransaccionDB)
                            End If
                        End If


                        If Not Err Then
                            _TransaccionDB.Commit()
                        Else
                            _TransaccionDB.RollBack()
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "No existen registros por cargar para el producto " & _IDProducto
                    End If
                Else
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                End If
            Catch ex As Exception
                ' An exception after the transaction exists rolls it back here; one raised by the
                ' query happens before any transaction and only sets the error fields.
                If Not _TransaccionDB Is Nothing Then _TransaccionDB.RollBack()
                _Err = True
                _ErrorStr = ex.Message
            End Try
            _DetalleEmbarque = Nothing
        End With

        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Finds the product to validate on a label in two steps. The EnProcesoUltimoEnSurtir query,
    ''' filtered by user and label, supplies company, product and name from its first row. The
    ''' TotalProductoEtiqueta query for that product then supplies the system quantity. The first
    ''' three ByRef outputs are already overwritten when the second query fails or returns nothing.
    ''' </summary>
    Private Sub _ObtienProductoValidar(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String,
                                       ByRef _IDCompania As Long, ByRef _IDProducto As String, ByRef _NombreProducto As String, ByRef _CantidadSistema As Double)
        Dim _Ds As DataSet
        Dim _Dt As DataTable
        With New RegistroSurtido_Class
            .IDUsuario = _IDUsuario
            .EtiquetaMaestra = _EtiquetaMaestra
            _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.EnProcesoUltimoEnSurtir)
            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    _IDCompania = _Dt.Rows(0).Item("IDCompania")
                    _IDProducto = _Dt.Rows(0).Item("IDProducto")
                    _NombreProducto = _Dt.Rows(0).Item("Nombre")
                    ' Feeding the found company and product back into the same instance turns the
                    ' second query into a per-product total for this label.
                    .IDCompania = _IDCompania
                    .IDProducto = _IDProducto

                    _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.TotalProductoEtiqueta)
                    If Not .Err Then
                        _Dt = _Ds.Tables(0)
                        If _Dt.Rows.Count > 0 Then
                            _CantidadSistema = _Dt.Rows(0).Item("CantidadSurtida")

                        Else
                            _Err = True
                            _ErrorStr = "No hay producto por validar para la etiqueta " & _EtiquetaMaestra
                        End If
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                Else
                    _Err = True
                    _ErrorStr = "No hay producto por validar para la etiqueta " & _EtiquetaMaestra
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reserves a label for the user in two updates inside one transaction. ApartaParaCarga1 runs
    ''' on the label first. Then, with the user set, the PorCargarConEtiqueta query must find rows
    ''' before ApartaParaCarga2 runs. If the query finds nothing or anything fails, the rollback
    ''' also undoes the first update.
    ''' </summary>
    Private Sub _ApartaEtiqueta(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String)
        Dim _Ds As DataSet
        Dim _Dt As DataTable
        With New RegistroSurtido_Class
            Dim _TransaccionDB As Object
            ' _Reglon records the last step reached so the exception message names it. Example: a
            ' failure inside Selecciona leaves "a5", reported as "Reglon: a5 Error: " followed by
            ' the exception message.
            Dim _Reglon As String = "0"
            Try
                _Reglon = "a1"
                _TransaccionDB = TipoTransaccionDB("strConnSQL")
                _Reglon = "a2"
                .Comando = _TransaccionDB.Cmd
                _Reglon = "a3"
                .EtiquetaMaestra = _EtiquetaMaestra
                .Modifica(RegistroSurtido_Class.TipoModificacion.ApartaParaCarga1)
                _Reglon = "a4"
                If Not .Err Then
                    _Reglon = "a5"
                    .IDUsuario = _IDUsuario
                    ' This query runs on the transaction command, so it sees the effect of
                    ' ApartaParaCarga1 before it is committed.
                    _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.PorCargarConEtiqueta)
                    _Reglon = "a6"
                    If Not .Err Then
                        _Dt = _Ds.Tables(0)
                        _Reglon = "a7"
                        If _Dt.Rows.Count > 0 Then
                            _Reglon = "a8"
                            .IDUsuario = _IDUsuario
                            .Modifica(RegistroSurtido_Class.TipoModificacion.ApartaParaCarga2)
                            _Reglon = "a9"
                            If .Err Then
                                _Reglon = "a10"
                                _Err = .Err
                                _ErrorStr = .ErrorStr
                            End If
                        Else
                            _Reglon = "a11"
                            _Err = True
                            _ErrorStr = "No hay información para la carga de camión para la etiqueta"
                        End If
                    Else
                        _Reglon = "a12"
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                Else
                    _Reglon = "a13"
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                End If
                ' Reaching here means no exception occurred; commit happens only when neither
                ' update nor the query reported an error.
                If Not Err Then
                    _TransaccionDB.Commit()
                Else
                    _TransaccionDB.RollBack()
                End If
                _Reglon = "a14"
            Catch ex As Exception
                ' A failure while creating the transaction leaves _TransaccionDB Nothing, so only
                ' a transaction that exists is rolled back.
                If Not _TransaccionDB Is Nothing Then _TransaccionDB.RollBack()
                _Err = True
                _ErrorStr = "Reglon: " & _Reglon & " Error: " & ex.Message
            End Try
        End With
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Decides whether a label's load sequence may be loaded now. A label whose SecuenciaCarga
    ''' equals the sequence returned for its shipment detail passes at once. Otherwise every task at
    ''' the previous sequence must be counted as terminated, and no records of that sequence may
    ''' remain in the three pending counts. Several refusals only set _ErrorStr and return False
    ''' without setting _Err. Only a missing task list or a failed previous-sequence lookup also
    ''' sets _Err.
    ''' </summary>
    Private Function _ValidaSecuencias(ByVal _IDBodega As Long, ByVal _IDAnden As Long, ByVal _EtiquetaMaestra As String) As Boolean
        Dim _Ds As DataSet
        Dim _Dt As DataTable
        Dim _SecuenciaEtiqueta As Integer
        Dim _SecuenciaEmbarque As Integer
        Dim _DetalleEmbarque As New DetalleSalida_Class
        Dim _DetalleTarea As New DetalleTareaSurtido_Class
        Dim _SecuenciaAnterior As Integer
        Dim _TotalTareas As Integer
        Dim _TareasTerminadas As Integer
        Dim _TotalEnUbicacion As Integer
        Dim _TotalPorUbicar As Integer
        Dim _TotalPorUbicarAnden As Integer
        Dim _EsValido As Boolean = False

        With New RegistroSurtido_Class
            .IDBodega = _IDBodega
            .IDAnden = _IDAnden
            .EtiquetaMaestra = _EtiquetaMaestra
            _Ds = .Selecciona(RegistroSurtido_Class.TipoConsulta.SecuenciasDeCargaParaEtiqueta)

            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    ' Only the first row is used: its sequence and shipment detail keys drive all
                    ' later checks.
                    _SecuenciaEtiqueta = _Dt.Rows(0).Item("SecuenciaCarga")
                    _DetalleEmbarque.IDEmbarque = _Dt.Rows(0).Item("IDEmbarque")
                    _DetalleEmbarque.IDDetalleEmbarque = _Dt.Rows(0).Item("IDDetalleEmbarque")
                    ' The shipment detail's own sequence comes from DetalleSalida_Class; the local
                    ' name _DetalleEmbarque refers to that class here.
                    _Ds = _DetalleEmbarque.Selecciona(DetalleSalida_Class.TipoConsulta.SecuenciasDeCargaEmbarque)

                    If Not _DetalleEmbarque.Err Then
                        _Dt = _Ds.Tables(0)
                        If _Dt.Rows.Count > 0 Then
                            _SecuenciaEmbarque = _Dt.Rows(0).Item("SecuenciaCarga")
                            ' Equal sequences need no check of earlier loads.
                            If _SecuenciaEtiqueta = _SecuenciaEmbarque Then
                                _EsValido = True
                            Else
                                ' The previous sequence is returned through the last argument and
                                ' then becomes the filter for the task and record counts.
                                _DetalleTarea.ObtieneSecuenciaAnterior(_DetalleEmbarque.IDEmbarque, _DetalleEmbarque.IDDetalleEmbarque, _SecuenciaEtiqueta, _SecuenciaAnterior)
                                If Not _DetalleTarea.Err Then
                                    _DetalleTarea.IDEmbarque = _DetalleEmbarque.IDEmbarque
                                    _DetalleTarea.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                                    _DetalleTarea.SecuenciaCarga = _SecuenciaAnterior

                                    _TotalTareas = _DetalleTarea.TotalTareasEmbarque
                                    _TareasTerminadas = _DetalleTarea.TotalTareasEmbarqueCanTer

                                    ' Clearing warehouse, dock and label widens the counts from
                                    ' this label to every record of the shipment detail at the
                                    ' previous sequence.
                                    .IDBodega = 0
                                    .IDAnden = 0
                                    .EtiquetaMaestra = Nothing

                                    .IDEmbarque = _DetalleEmbarque.IDEmbarque
                                    .IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                                    .SecuenciaCarga = _SecuenciaAnterior
                                    ' This first count runs before the state filter is set, so it
                                    ' is not limited to state 6; the two counts after it are.
                                    _TotalPorUbicarAnden = .ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorCargarConEtiqueta)
                                    .IDEstadoRegistroSurtido = 6
                                    _TotalEnUbicacion = .ExistenRegistros(RegistroSurtido_Class.TipoConsulta.EnProcesoOCargadaConEtiqueta)
                                    _TotalPorUbicar = .ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)
                                    If _TotalTareas > 0 Then
                                        ' Valid only if at least one task exists, all of them are
                                        ' counted as terminated and all three record counts are 0.
                                        ' Example: 4 tasks with 4 terminated and a
                                        ' PorUbicarEnAnden count of 1 is refused.
                                        If _TotalTareas = _TareasTerminadas And _TotalPorUbicarAnden = 0 And _TotalEnUbicacion = 0 And _TotalPorUbicar = 0 Then
                                            _EsValido = True
                                        Else
                                            _ErrorStr = "No se puede cargar la etiqueta porque el producto de las secuencias de carga anteriores no se han cargado"
                                        End If
                                    Else
                                        _Err = True
                                        _ErrorStr = "No existen tareas para la secuencia"
                                    End If
                                Else
                                    _Err = True
                                    _ErrorStr = _DetalleTarea.ErrorStr
                                End If
                            End If
                        Else
                            _ErrorStr = "No existen registros de surtido asociados a la etiqueta " & _EtiquetaMaestra
                        End If
                    Else
                        _ErrorStr = _DetalleEmbarque.ErrorStr
                    End If
                Else
                    _ErrorStr = "No existen registros de surtido asociados a la etiqueta " & _EtiquetaMaestra
                End If
            Else
                _ErrorStr = .ErrorStr
            End If
        End With
        _DetalleTarea = Nothing
        _DetalleEmbarque = Nothing

        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        If Not _Dt Is Nothing Then
            _Dt.Dispose()
            _Dt = Nothing
        End If

        Return _EsValido
    End Function
    ''' <summary>
    ''' Decides whether a label may be loaded at this dock by the user. The label must pass the
    ''' ColaTarea check first. If records of the label are waiting to load, the sequence check
    ''' decides. Otherwise the label is accepted only when its records are in state 6 for this same
    ''' user, and the messages tell apart another user's label, an already validated label, and one
    ''' not yet picked or not at this dock.
    ''' </summary>
    Private Function _ValidaEtiqueta(ByVal _IDBodega As Long, ByVal _IDAnden As Long, ByVal _EtiquetaMaestra As String, Optional ByVal _IDUsuario As String = Nothing) As Boolean
        Dim _EsValido As Boolean = False
        Dim _Registro As New RegistroSurtido_Class

        With New ColaTarea_Class

            If .ValidaEtiquetaMaestraCarga(_EtiquetaMaestra) Then
                _Registro.IDBodega = _IDBodega
                _Registro.IDAnden = _IDAnden
                _Registro.EtiquetaMaestra = _EtiquetaMaestra

                ' ExistenRegistros is compared with 1 as its found result throughout this method.
                If _Registro.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorCargarConEtiqueta) = 1 Then
                    If _ValidaSecuencias(_IDBodega, _IDAnden, _EtiquetaMaestra) Then
                        _EsValido = True
                    End If
                Else
                    ' The state filter stays on the instance, so every later check here is limited
                    ' to that state.
                    _Registro.IDEstadoRegistroSurtido = 6
                    If _Registro.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.EnProcesoOCargadaConEtiqueta) = 1 Then
                        ' Adding the user to the same query separates a label this user is already
                        ' loading, which is accepted again, from one held by someone else.
                        _Registro.IDUsuario = _IDUsuario
                        If _Registro.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.EnProcesoOCargadaConEtiqueta) = 1 Then
                            _EsValido = True
                        Else
                            _ErrorStr = "La etiqueta se encuentra en proceso de carga por otro usuario"
                        End If
                    Else
                        ' Switching the filter to state 7 finds labels whose records were already
                        ' closed, which gets its own message.
                        _Registro.IDEstadoRegistroSurtido = 7
                        If _Registro.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.EnProcesoOCargadaConEtiqueta) = 1 Then
                            _ErrorStr = "La etiqueta ya fue validada para carga"
                        Else
                            _ErrorStr = "La etiqueta no pertenece al surtido del anden indicado o aun esta en proceso de surtido"
                        End If
                    End If
                End If
            Else
                _ErrorStr = "No existen registros de surtido asociados a la etiqueta indicada"
            End If
        End With
        _Registro = Nothing
        Return _EsValido
    End Function

    ''' <summary>
    ''' Explains why no active shipment was found for the dock, using the most recent shipment
    ''' detail there. _Err is always set first, so the call always reports failure. Example:
    ''' embarque state 6 with carga state 2 appends " El embarque actual en el anden ya se termino
    ''' de surtir, esta en proceso de carga". Embarque states not listed add nothing to the text.
    ''' </summary>
    Private Sub _VerificaEstadoEmbarque(ByVal _IDBodega As Long, ByVal _IDAnden As Long)
        With New DetalleEmbarque_Class
            _Err = True
            .IDBodega = _IDBodega
            .IDAnden = _IDAnden
            .SeleccionaProceso(DetalleEmbarque_Class.TipoConsulta.MasRecienteEnAnden)
            If Not .Err Then
                ' Messages for states are appended with &=, so any text already in _ErrorStr stays
                ' in front; the two cases below replace it instead.
                If .CargaCamion = "SI" Then
                    Select Case .IDEstadoEmbarque
                        Case 1, 2
                            _ErrorStr &= " El embarque actual en el anden aun no ha sido liberado"
                        Case 5
                            _ErrorStr &= " El embarque actual en el anden se encuentra en proceso de empaque"
                        Case 6
                            _ErrorStr &= " El embarque actual en el anden ya se termino de surtir"
                            Select Case .IDEstadoCarga
                                Case 1
                                    _ErrorStr &= ", esta listo para el proceso de carga"
                                Case 2
                                    _ErrorStr &= ", esta en proceso de carga"
                                Case 3
                                    _ErrorStr &= ", esta listo para cerrarse"
                            End Select
                        Case 7
                            _ErrorStr &= " El embarque actual en el anden ya se termino de surtir, se encuentra cerrado"
                    End Select
                Else
                    _ErrorStr = "El embarque actual en el anden no esta configurado para carga de camión"
                End If
            Else
                _ErrorStr = "No existen ningún embarque asociado al anden en este momento"
            End If
        End With

    End Sub
    ''' <summary>
    ''' Checks that a dock can start truck loading and returns the shipment keys, company and truck
    ''' load type through ByRef arguments. The dock must exist, and the user's active shipment
    ''' detail there must be set for truck loading. That shipment must have started picking, not be
    ''' finished loading, and have at least one label waiting to load. The ByRef arguments are
    ''' assigned only on the success path; the result is False whenever the error flag is set,
    ''' including by an earlier call.
    ''' </summary>
    Private Function _ValidaCarga(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDAnden As Long, ByRef _IDEmbarque As String, ByRef _IDDetalleEmbarque As Long, ByRef _IDCompania As Long, ByRef _IDTipoCargaCamion As Integer) As Boolean
        Dim _Anden As New Anden_Class
        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _Embarque As New Embarque_Class

        _Anden.IDAnden = _IDAnden
        _Anden.IDBodega = _IDBodega
        _Anden.SeleccionaProceso()
        If Not _Anden.Err Then
            _DetalleEmbarque.IDAnden = _IDAnden
            _DetalleEmbarque.IDBodega = _IDBodega
            _DetalleEmbarque.IDUsuario = _IDUsuario
            ' When no active detail is found, _VerificaEstadoEmbarque builds the explanation from
            ' the dock's most recent detail instead.
            _DetalleEmbarque.SeleccionaProceso(DetalleEmbarque_Class.TipoConsulta.Activo)
            If Not _DetalleEmbarque.Err Then
                If _DetalleEmbarque.CargaCamion = "SI" Then
                    ' Embarque states 2 and 3 are rejected as not yet picking; carga state 3 is
                    ' rejected below as fully loaded.
                    If (_DetalleEmbarque.IDEstadoEmbarque = 2 Or _DetalleEmbarque.IDEstadoEmbarque = 3) Then
                        _Err = True
                        _ErrorStr = "El embarque aun no comienza a surtirse."
                    ElseIf _DetalleEmbarque.IDEstadoCarga <> 3 Then
                        _RegistroSurtido.IDBodega = _IDBodega
                        _RegistroSurtido.IDAnden = _IDAnden
                        ' A count of 0 for PorCargarConEtiqueta on this warehouse and dock means
                        ' no label is free to load.
                        If _RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorCargarConEtiqueta) = 0 Then
                            _Err = True
                            _ErrorStr = "No existen pallets libres por cargar en el andén en este momento. "
                        Else
                            _IDEmbarque = _DetalleEmbarque.IDEmbarque
                            _IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                            _IDTipoCargaCamion = _DetalleEmbarque.IDTipoCargaCamion
                            _Embarque.IDEmbarque = _DetalleEmbarque.IDEmbarque
                            _Embarque.SeleccionaProceso()
                            If Not _Embarque.Err Then
                                ' The company comes from the shipment header, not from the detail,
                                ' which is why a second lookup is needed.
                                _IDCompania = _Embarque.IDCompania

                            Else
                                _Err = True
                                _ErrorStr = _Embarque.ErrorStr
                            End If
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "El embarque en el andén ya se termino de cargar"
                    End If
                Else
                    _Err = True
                    _ErrorStr = "El embarque activo en el andén no esta configurado para carga de camión"
                End If
            Else
                _VerificaEstadoEmbarque(_IDBodega, _IDAnden)

            End If
        Else
            _Err = _Anden.Err
            _ErrorStr = _Anden.ErrorStr
        End If
        _Anden = Nothing
        _DetalleEmbarque = Nothing
        _Embarque = Nothing
        _RegistroSurtido = Nothing
        Return Not Err
    End Function
    ''' <summary>
    ''' Public entry that returns _ValidaCarga's result unchanged, including False left by an
    ''' earlier error on this instance.
    ''' </summary>
    Function ValidaCarga(ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDAnden As Long, ByRef _IDEmbarque As String, ByRef _IDDetalleEmbarque As Long, ByRef _IDCompania As Long, ByRef _IDTipoCargaCamion As Integer) As Boolean
        Return _ValidaCarga(_IDUsuario, _IDBodega, _IDAnden, _IDEmbarque, _IDDetalleEmbarque, _IDCompania, _IDTipoCargaCamion)
    End Function
    ''' <summary>
    ''' Public entry for label validation; the optional user is passed through to the same-user
    ''' check.
    ''' </summary>
    Function ValidaEtiqueta(ByVal _IDBodega As Long, ByVal _IDAnden As Long, ByVal _EtiquetaMaestra As String, Optional ByVal _IDUsuario As String = Nothing) As Boolean
        Return _ValidaEtiqueta(_IDBodega, _IDAnden, _EtiquetaMaestra, _IDUsuario)
    End Function

    ''' <summary>
    ''' Public entry for reserving a label; the outcome is reported only through the error fields.
    ''' </summary>
    Sub ApartaEtiqueta(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String)
        _ApartaEtiqueta(_EtiquetaMaestra, _IDUsuario)
    End Sub

    Sub ObtienProductoValidar(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String,
                                       ByRef _IDCompania As Long, ByRef _IDProducto As String, ByRef _NombreProducto As String, ByRef _CantidadSistema As Double)
        _ObtienProductoValidar(_EtiquetaMaestra, _IDUsuario, _IDCompania, _IDProducto, _NombreProducto, _CantidadSistema)
    End Sub
    ''' <summary>
    ''' Public entry for the load that writes off what the request does not cover.
    ''' </summary>
    Sub RegistraCarga(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal _IDRol As Integer, ByVal _CantidadACargar As Double)
        _RegistraCarga(_EtiquetaMaestra, _IDUsuario, _IDBodega, _IDCompania, _IDProducto, _IDRol, _CantidadACargar)
    End Sub


    Sub LiberaEtiqueta(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String)
        _LiberaEtiqueta(_EtiquetaMaestra, _IDUsuario)
    End Sub

    ''' <summary>
    ''' Public entry for recording a shortage against one output detail line and label.
    ''' </summary>
    Sub RegistraFaltante(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Long, ByVal _IDSubDetalleSalida As Long, ByVal _EtiquetaMaestra As String, ByVal _CantidadFaltante As Double)
        _RegistraFaltante(_IDDocumentoSalida, _IDDetalleSalida, _IDSubDetalleSalida, _EtiquetaMaestra, _CantidadFaltante)
    End Sub
    ''' <summary>
    ''' Public entry for the load that refuses requests above the available total and leaves partial
    ''' rows open.
    ''' </summary>
    Sub RegistraCargaProducto(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal _IDRol As Integer, ByVal _CantidadACargar As Double)
        _RegistraCargaProducto(_EtiquetaMaestra, _IDUsuario, _IDBodega, _IDCompania, _IDProducto, _IDRol, _CantidadACargar)
    End Sub

    Function ValidaCargaProducto(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByRef _IDCompania As Long, ByRef _IDProducto As String, ByRef _NombreProducto As String, ByRef _CantidadSistema As Double) As Boolean
        Return _ValidaCargaProducto(_EtiquetaMaestra, _IDUsuario, _IDCompania, _IDProducto, _NombreProducto, _CantidadSistema)
    End Function
    ''' <summary>
    ''' Public entry for closing a label's product rows with nothing loaded.
    ''' </summary>
    Sub RegistraCargaACero(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _IDProducto As String, ByVal _IDRol As Integer)
        _RegistraCargaCero(_EtiquetaMaestra, _IDUsuario, _IDBodega, _IDCompania, _IDProducto, _IDRol)
    End Sub
    ''' <summary>
    ''' Public entry for loading everything still outstanding on a label.
    ''' </summary>
    Sub RegistraCargaEtiqueta(ByVal _EtiquetaMaestra As String, ByVal _IDUsuario As String, ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _IDRol As Integer)
        _RegistraCargaEtiqueta(_EtiquetaMaestra, _IDUsuario, _IDBodega, _IDCompania, _IDRol)
    End Sub
End Class
