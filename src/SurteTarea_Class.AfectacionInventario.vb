' Posts stock outflows for picking records inside a database transaction supplied by the caller.
' _AfectaInventario picks the assigned or the unassigned path from the record's AsignaExistencias
' flag. Each path builds an inventory key from the picking criterion, the picking row and the
' conjunto, then queries matching inventory rows. It walks those rows in order, subtracting from
' each until the document quantity is used up. _CierraEmbarqueRegistroConConjunto works out how
' much of a conjunto to post, registers it and adjusts the conjunto before posting inventory.
' Every routine records failures in the shared _Err and _ErrorStr fields, and the functions return
' Not _Err.
Imports System.Transactions
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Partial Public Class SurteTarea_Class
    Inherits ErrorGenerica_Class

#Region " Metodos Privados "

    ''' <summary>
    ''' Reduces on-hand stock for a picked quantity when the record does not use assigned stock. It
    ''' reads the picking criterion for the record's company and product, builds an inventory key
    ''' from it, queries available inventory rows and subtracts from them in the order returned.
    ''' _Err is not cleared here, so an error left by an earlier call also makes it return False.
    ''' </summary>
    Private Function _AfectaInventarioNoAsignado(ByVal _Conjunto As Conjunto_Class, ByVal _RegistroSurtido As DataRow, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean

        Dim oInv As New InventarioBodega_Class
        Dim oCriterio As New CriterioSurtido_Class
        Dim Ds As DataSet = Nothing
        Dim Dr As DataTable = Nothing

        ' The criterion is looked up from the picking row's company and product. The inventory key
        ' below starts from the conjunto's warehouse, company, product and quality state.
        oCriterio.IDCompania = CLng(_RegistroSurtido("IDCompania"))
        oCriterio.IDProducto = CStr(_RegistroSurtido("IDProducto"))
        oCriterio.SeleccionaProceso()
        If Not oCriterio.Err Then
            ' Late-bound: _TransaccionDB must expose a cmd member. Passing it to oInv makes the
            ' queries and updates run on the caller's command.
            oInv.Comando = _TransaccionDB.cmd
            oInv.IDBodega = _Conjunto.IDBodega
            oInv.IDCompania = _Conjunto.IDCompania
            oInv.IDProducto = _Conjunto.IDProducto
            oInv.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
            'Revisar el criterio para cada uno de los elementos
            If oCriterio.AplicaTipoContenedor = "SI" Then
                If Not _RegistroSurtido.IsNull("IDTipoContenedor") Then
                    oInv.IDTipoContenedor = CInt(_RegistroSurtido("IDTipoContenedor"))
                Else
                    oInv.IDTipoContenedor = _Conjunto.IDTipoContenedor
                End If
            Else
                oInv.IDTipoContenedor = -1
            End If
            ' The lot comes from the row only when both the criterion's lot type and the row's
            ' IDTipoLote are "LoteInterno". Any other row lot type falls back to the conjunto's
            ' lot.
            If oCriterio.AplicaLote = "SI" And oCriterio.IDTipoLote = "LoteInterno" Then
                If Not _RegistroSurtido.IsNull("IDTipoLote") And Not _RegistroSurtido.IsNull("Lote") Then
                    If _RegistroSurtido("IDTipoLote") = "LoteInterno" Then
                        oInv.LoteInterno = CStr(_RegistroSurtido("Lote"))
                    Else
                        oInv.LoteInterno = _Conjunto.LoteInterno
                    End If
                Else
                    oInv.LoteInterno = _Conjunto.LoteInterno
                End If
            Else
                oInv.LoteInterno = "GENERICO"
            End If
            If oCriterio.AplicaArmado = "SI" Then
                ' UnidadXCaja and CajaXConjunto must both be non-null for the row's values to be
                ' used. If either is null, both come from the conjunto.
                If Not _RegistroSurtido.IsNull("UnidadXCaja") And Not _RegistroSurtido.IsNull("CajaXConjunto") Then
                    oInv.UnidadXCaja = CDbl(_RegistroSurtido("UnidadXCaja"))
                    oInv.CajaXConjunto = CInt(_RegistroSurtido("CajaXConjunto"))
                Else
                    oInv.UnidadXCaja = _Conjunto.UnidadXCaja
                    oInv.CajaXConjunto = _Conjunto.CajaXConjunto
                End If
            Else
                oInv.UnidadXCaja = -1
                oInv.CajaXConjunto = -1
            End If
            ' Rows are consumed in the order this query returns them; nothing here sorts them.
            Ds = oInv.Selecciona(InventarioBodega_Class.TipoConsulta.InventarioDisponible)
            If Not oInv.Err Then
                Dr = Ds.Tables(0)
                If Dr.Rows.Count > 0 Then
                    Dim oClave As DataRow
                    Dim oCursor As Integer = 0
                    Dim oRegistros As Integer = Dr.Rows.Count
                    Dim oCantidadAsignar As Double
                    ' Greedy allocation: each row gives at most its free stock, Inventario minus
                    ' Asignado. Example: a quantity of 10 over rows with free stock 4 and 8 takes
                    ' 4, then 6, and stops at 0. If the rows run out first, the loop ends with the
                    ' remainder unposted and sets no error for it.
                    While _CantidadDocumento > 0 And oCursor < oRegistros And Not Err
                        oClave = Dr.Rows(oCursor)
                        If _CantidadDocumento > oClave("Inventario") - oClave("Asignado") Then
                            oCantidadAsignar = oClave("Inventario") - oClave("Asignado")
                        Else
                            oCantidadAsignar = _CantidadDocumento
                        End If
                        ' The key is reloaded from the row itself, so Modifica updates that exact
                        ' inventory row rather than the filter values set above, which may hold -1
                        ' or "GENERICO".
                        oInv.IDBodega = CInt(oClave("IDBodega"))
                        oInv.IDCompania = CInt(oClave("IDCompania"))
                        oInv.IDProducto = CStr(oClave("IDProducto"))
                        oInv.IDEstadoCalidad = CStr(oClave("IDEstadoCalidad"))
                        oInv.IDTipoContenedor = CInt(oClave("IDTipoContenedor"))
                        oInv.LoteInterno = CStr(oClave("LoteInterno"))
                        oInv.UnidadXCaja = CDbl(oClave("UnidadXCaja"))
                        oInv.CajaXConjunto = CInt(oClave("CajaXConjunto"))
                        ' The Inventario update receives minus the allocated amount, so the stock
                        ' goes down by that amount.
                        oInv.Inventario = -1 * oCantidadAsignar
                        oInv.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
                        If oInv.Err Then
                            _Err = oInv.Err
                            _ErrorStr = oInv.ErrorStr
                        End If
                        ' The remaining quantity is reduced even when Modifica reported an error.
                        _CantidadDocumento -= oCantidadAsignar
                        oCursor += 1
                    End While
                Else
                    ' An empty result counts as an error here, unlike running out of rows partway
                    ' through the loop.
                    _Err = True
                    _ErrorStr = " No hay registros en inventario bodega para el producto para registrar la salida"
                End If
            Else
                _Err = oInv.Err
                _ErrorStr = oInv.ErrorStr
            End If
        Else
            _Err = oCriterio.Err
            _ErrorStr = oCriterio.ErrorStr
        End If
        oInv = Nothing
        oCriterio = Nothing
        ' The DataSet and its first table are disposed separately. When Dr is set, it is the same
        ' table object as Ds.Tables(0).
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Dr IsNot Nothing Then
            Dr.Dispose()
            Dr = Nothing
        End If
        Return Not _Err

    End Function

    ''' <summary>
    ''' Called by _AfectaInventarioAsignado after both the assigned and the available queries
    ''' returned no rows. It reuses the caller's InventarioBodega_Class with its key already set,
    ''' resets some dimensions, reruns the available-inventory query and hands the results back
    ''' through the ByRef arguments.
    ''' </summary>
    Private Function _BuscaInventarioAsignado(ByVal _InventarioBodega As InventarioBodega_Class, ByVal _RegistroSurtido As DataRow, ByRef _ConjuntoDatos As DataSet, ByRef _TablaDatos As DataTable, ByRef _Asignado As String, ByRef _iRegistros As Integer)

        ' A dimension is reset only when the picking row holds a value for it. Container type
        ' becomes -1; the lot becomes "GENERICO", only for a LoteInterno row; both packing fields
        ' become -1 when both are present. Values taken from the conjunto stay as they are.
        If Not _RegistroSurtido.IsNull("IDTipoContenedor") Then
            _InventarioBodega.IDTipoContenedor = -1
        End If
        If Not _RegistroSurtido.IsNull("IDTipoLote") And Not _RegistroSurtido.IsNull("Lote") Then
            If _RegistroSurtido("IDTipoLote") = "LoteInterno" Then
                _InventarioBodega.LoteInterno = "GENERICO"
            End If
        End If
        If Not _RegistroSurtido.IsNull("UnidadXCaja") And Not _RegistroSurtido.IsNull("CajaXConjunto") Then
            _InventarioBodega.UnidadXCaja = -1
            _InventarioBodega.CajaXConjunto = -1
        End If
        ' The new DataSet replaces the caller's through the ByRef argument.
        _ConjuntoDatos = _InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.InventarioDisponible)
        If Not _InventarioBodega.Err Then
            If _ConjuntoDatos.Tables(0).Rows.Count > 0 Then
                _TablaDatos = _ConjuntoDatos.Tables(0)
                _iRegistros = _TablaDatos.Rows.Count
                ' Although these rows come from the available-inventory query, the caller receives
                ' "SI". Its loop therefore caps each row by Asignado and reduces both Asignado and
                ' Inventario.
                _Asignado = "SI"
            Else
                ' When there are no rows, _TablaDatos and _iRegistros are left unchanged. In the
                ' caller they stay Nothing and 0, so its allocation loop does not run.
                _Err = True
                _ErrorStr = " No hay registros en inventario bodega para el producto "
                _ErrorStr &= _InventarioBodega.IDProducto & " para registrar la salida"
            End If
        Else
            _Err = _InventarioBodega.Err
            _ErrorStr = _InventarioBodega.ErrorStr
        End If
    End Function

    ''' <summary>
    ''' Posts a picked quantity for a record that uses assigned stock. It builds the key the same
    ''' way as _AfectaInventarioNoAsignado, but the lookup falls through three stages: assigned
    ''' rows, then available rows with the same key, then _BuscaInventarioAsignado with a looser
    ''' key. oAsignado records which kind of rows Dr holds, and it decides both the cap and the
    ''' update type in the loop.
    ''' </summary>
    Private Function _AfectaInventarioAsignado(ByVal _Conjunto As Conjunto_Class, ByVal _RegistroSurtido As DataRow, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean

        Dim oInv As New InventarioBodega_Class
        Dim oCriterio As New CriterioSurtido_Class
        Dim Ds As DataSet = Nothing
        Dim Dr As DataTable = Nothing
        Dim oClave As DataRow
        Dim oCursor As Integer
        Dim oRegistros As Integer
        Dim oCantidadAsignar As Double
        Dim oAsignado As String = Nothing

        oCriterio.IDCompania = CLng(_RegistroSurtido("IDCompania"))
        oCriterio.IDProducto = CStr(_RegistroSurtido("IDProducto"))
        oCriterio.SeleccionaProceso()
        If Not oCriterio.Err Then
            oInv.Comando = _TransaccionDB.cmd
            oInv.IDBodega = _Conjunto.IDBodega
            oInv.IDCompania = _Conjunto.IDCompania
            oInv.IDProducto = _Conjunto.IDProducto
            oInv.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
            'Revisar el criterio para cada uno de los elementos
            If oCriterio.AplicaTipoContenedor = "SI" Then
                If Not _RegistroSurtido.IsNull("IDTipoContenedor") Then
                    oInv.IDTipoContenedor = CInt(_RegistroSurtido("IDTipoContenedor"))
                Else
                    oInv.IDTipoContenedor = _Conjunto.IDTipoContenedor
                End If
            Else
                oInv.IDTipoContenedor = -1
            End If
            If oCriterio.AplicaLote = "SI" And oCriterio.IDTipoLote = "LoteInterno" Then
                If Not _RegistroSurtido.IsNull("IDTipoLote") And Not _RegistroSurtido.IsNull("Lote") Then
                    If _RegistroSurtido("IDTipoLote") = "LoteInterno" Then
                        oInv.LoteInterno = CStr(_RegistroSurtido("Lote"))
                    Else
                        oInv.LoteInterno = _Conjunto.LoteInterno
                    End If
                Else
                    oInv.LoteInterno = _Conjunto.LoteInterno
                End If
            Else
                oInv.LoteInterno = "GENERICO"
            End If
            If oCriterio.AplicaArmado = "SI" Then
                If Not _RegistroSurtido.IsNull("UnidadXCaja") And Not _RegistroSurtido.IsNull("CajaXConjunto") Then
                    oInv.UnidadXCaja = CDbl(_RegistroSurtido("UnidadXCaja"))
                    oInv.CajaXConjunto = CInt(_RegistroSurtido("CajaXConjunto"))
                Else
                    oInv.UnidadXCaja = _Conjunto.UnidadXCaja
                    oInv.CajaXConjunto = _Conjunto.CajaXConjunto
                End If
            Else
                oInv.UnidadXCaja = -1
                oInv.CajaXConjunto = -1
            End If
            ' First stage: rows that already carry assigned stock for this key.
            Ds = oInv.Selecciona(InventarioBodega_Class.TipoConsulta.Asignados)
            If Not oInv.Err Then
                If Ds.Tables(0).Rows.Count > 0 Then
                    Dr = Ds.Tables(0)
                    oRegistros = Dr.Rows.Count
                    ' "SI" makes the loop reduce both Asignado and Inventario on each row.
                    oAsignado = "SI"
                Else
                    ' Second stage, with the same key: rows with available stock. "NO" means only
                    ' Inventario is reduced.
                    Ds = oInv.Selecciona(InventarioBodega_Class.TipoConsulta.InventarioDisponible)
                    If Not oInv.Err Then
                        If Ds.Tables(0).Rows.Count > 0 Then
                            Dr = Ds.Tables(0)
                            oRegistros = Dr.Rows.Count
                            oAsignado = "NO"
                        Else
                            ' Third stage: Ds, Dr, oAsignado and oRegistros are filled by
                            ' reference.
                            _BuscaInventarioAsignado(oInv, _RegistroSurtido, Ds, Dr, oAsignado, oRegistros)
                        End If
                    Else
                        _Err = oInv.Err
                        _ErrorStr = oInv.ErrorStr
                    End If
                End If
            Else
                _Err = oInv.Err
                _ErrorStr = oInv.ErrorStr
            End If
            If Not Err Then
                oCursor = 0
                ' Example for "SI" rows: a quantity of 7 over rows with Asignado 5 and 3 takes 5,
                ' then 2. Any quantity left after the last row is not reported.
                While _CantidadDocumento > 0 And oCursor < oRegistros And Not Err
                    oClave = Dr.Rows(oCursor)
                    ' Assigned rows are capped by Asignado; rows from the available query are
                    ' capped by Inventario minus what is already assigned.
                    If oAsignado = "SI" Then
                        If _CantidadDocumento > oClave("Asignado") Then
                            oCantidadAsignar = CDbl(oClave("Asignado"))
                        Else
                            oCantidadAsignar = _CantidadDocumento
                        End If
                    Else
                        If _CantidadDocumento > oClave("Inventario") - oClave("Asignado") Then
                            oCantidadAsignar = CDbl(oClave("Inventario")) - CDbl(oClave("Asignado"))
                        Else
                            oCantidadAsignar = _CantidadDocumento
                        End If
                    End If
                    oInv.IDBodega = CInt(oClave("IDBodega"))
                    oInv.IDCompania = CInt(oClave("IDCompania"))
                    oInv.IDProducto = CStr(oClave("IDProducto"))
                    oInv.IDEstadoCalidad = CStr(oClave("IDEstadoCalidad"))
                    oInv.IDTipoContenedor = CInt(oClave("IDTipoContenedor"))
                    oInv.LoteInterno = CStr(oClave("LoteInterno"))
                    oInv.UnidadXCaja = CDbl(oClave("UnidadXCaja"))
                    oInv.CajaXConjunto = CInt(oClave("CajaXConjunto"))
                    ' InventarioAsignado updates pass the same negative amount for both fields, so
                    ' the assignment is released and the stock removed together.
                    If oAsignado = "SI" Then
                        oInv.Asignado = -1 * oCantidadAsignar
                        oInv.Inventario = -1 * oCantidadAsignar
                        oInv.Modifica(InventarioBodega_Class.TipoModificacion.InventarioAsignado)
                    Else
                        oInv.Inventario = -1 * oCantidadAsignar
                        oInv.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
                    End If
                    If oInv.Err Then
                        _Err = oInv.Err
                        _ErrorStr = oInv.ErrorStr
                    End If
                    _CantidadDocumento -= oCantidadAsignar
                    oCursor += 1
                End While
            End If
        Else
            _Err = oCriterio.Err
            _ErrorStr = oCriterio.ErrorStr
        End If
        oCriterio = Nothing
        oInv = Nothing
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Dr IsNot Nothing Then
            Dr.Dispose()
            Dr = Nothing
        End If
        Return Not _Err

    End Function

    ''' <summary>
    ''' Assigned-only variant. It builds the key directly from the picking row, without reading a
    ''' picking criterion or the conjunto's container type, lot or packing. It queries only assigned
    ''' rows and reduces both Asignado and Inventario on each. There is no fallback to available
    ''' stock, so finding no assigned rows is an error.
    ''' </summary>
    Private Function _AfectaInventarioAsignadoBack(ByVal _Conjunto As Conjunto_Class, ByVal _RegistroSurtido As DataRow, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean

        Dim oInv As New InventarioBodega_Class
        oInv.Comando = _TransaccionDB.cmd
        oInv.IDBodega = _Conjunto.IDBodega
        oInv.IDCompania = _Conjunto.IDCompania
        oInv.IDProducto = _Conjunto.IDProducto
        oInv.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        ' Null row values become -1 or "GENERICO". The row's lot is used only when its IDTipoLote
        ' is "LoteInterno".
        If Not _RegistroSurtido.IsNull("IDTipoContenedor") Then
            oInv.IDTipoContenedor = CInt(_RegistroSurtido("IDTipoContenedor"))
        Else
            oInv.IDTipoContenedor = -1
        End If
        If Not _RegistroSurtido.IsNull("IDTipoLote") And Not _RegistroSurtido.IsNull("Lote") Then
            If _RegistroSurtido("IDTipoLote") = "LoteInterno" Then
                oInv.LoteInterno = CStr(_RegistroSurtido("Lote"))
            Else
                oInv.LoteInterno = "GENERICO"
            End If
        Else
            oInv.LoteInterno = "GENERICO"
        End If
        If Not _RegistroSurtido.IsNull("UnidadXCaja") And Not _RegistroSurtido.IsNull("CajaXConjunto") Then
            oInv.UnidadXCaja = CDbl(_RegistroSurtido("UnidadXCaja"))
            oInv.CajaXConjunto = CInt(_RegistroSurtido("CajaXConjunto"))
        Else
            oInv.UnidadXCaja = -1
            oInv.CajaXConjunto = -1
        End If


        Dim oDs As DataSet = oInv.Selecciona(InventarioBodega_Class.TipoConsulta.Asignados)
        Dim oDr As DataTable = Nothing
        If Not oInv.Err Then
            oDr = oDs.Tables(0)
            If oDr.Rows.Count > 0 Then
                Dim oClave As DataRow
                Dim oCursor As Integer = 0
                Dim oRegistros As Integer = oDr.Rows.Count
                Dim oCantidadAsignar As Double

                ' The same greedy walk as the assigned branch of _AfectaInventarioAsignado: each
                ' row gives at most its Asignado.
                While _CantidadDocumento > 0 And oCursor < oRegistros And Not Err
                    oClave = oDr.Rows(oCursor)
                    If _CantidadDocumento > oClave("Asignado") Then
                        oCantidadAsignar = oClave("Asignado")
                    Else
                        oCantidadAsignar = _CantidadDocumento
                    End If
                    oInv.IDBodega = CInt(oClave("IDBodega"))
                    oInv.IDCompania = CInt(oClave("IDCompania"))
                    oInv.IDProducto = CStr(oClave("IDProducto"))
                    oInv.IDEstadoCalidad = CStr(oClave("IDEstadoCalidad"))
                    oInv.IDTipoContenedor = CInt(oClave("IDTipoContenedor"))
                    oInv.LoteInterno = CStr(oClave("LoteInterno"))
                    oInv.UnidadXCaja = CDbl(oClave("UnidadXCaja"))
                    oInv.CajaXConjunto = CInt(oClave("CajaXConjunto"))
                    oInv.Asignado = -1 * oCantidadAsignar
                    oInv.Inventario = -1 * oCantidadAsignar
                    oInv.Modifica(InventarioBodega_Class.TipoModificacion.InventarioAsignado)
                    If oInv.Err Then
                        _Err = oInv.Err
                        _ErrorStr = oInv.ErrorStr
                    End If
                    _CantidadDocumento -= oCantidadAsignar
                    oCursor += 1
                End While

            Else
                _Err = True
                _ErrorStr = " No hay registros en inventario bodega para el producto " & oInv.IDProducto & " para registrar la salida"
            End If
        Else
            _Err = oInv.Err
            _ErrorStr = oInv.ErrorStr
        End If
        oInv = Nothing
        If oDs IsNot Nothing Then
            oDs.Dispose()
            oDs = Nothing
        End If
        If oDr IsNot Nothing Then
            oDr.Dispose()
            oDr = Nothing
        End If
        Return Not _Err

    End Function

    ''' <summary>
    ''' Only the exact value "SI" in AsignaExistencias selects the assigned path; any other value
    ''' uses the unassigned one.
    ''' </summary>
    Private Function _AfectaInventario(ByVal _Conjunto As Conjunto_Class, ByVal _RegistroSurtido As DataRow, ByVal _CantidadDocumento As Double, ByRef _TransaccionDB As Object) As Boolean

        If _RegistroSurtido("AsignaExistencias") = "SI" Then
            Return _AfectaInventarioAsignado(_Conjunto, _RegistroSurtido, _CantidadDocumento, _TransaccionDB)
        Else
            Return _AfectaInventarioNoAsignado(_Conjunto, _RegistroSurtido, _CantidadDocumento, _TransaccionDB)
        End If

    End Function

    ''' <summary>
    ''' Resolves a label to a container ID. If the label matches a container (CuentaPorContenedor
    ''' count &gt; 0), it is returned unchanged. Otherwise it is tried as a conjunto key, and when
    ''' found, that conjunto's IDContenedor is returned. A label that matches neither comes back
    ''' unchanged.
    ''' </summary>
    Private Function _RevisaContenedor(ByVal EtiquetaMaestra As String, ByVal _TransaccionDB As Object) As String

        Dim oConjunto As New Conjunto_Class
        ' VB treats Nothing as an empty string in string comparison, so both Nothing and "" skip
        ' the lookups and return Nothing.
        If EtiquetaMaestra <> Nothing Then
            oConjunto.Comando = _TransaccionDB.Cmd
            oConjunto.IDContenedor = EtiquetaMaestra
            Dim oExisteMaestro As Double = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not oConjunto.Err Then
                If oExisteMaestro > 0 Then
                    EtiquetaMaestra = EtiquetaMaestra
                Else
                    oConjunto.IDConjunto = EtiquetaMaestra
                    ' Both counts pass CuentaPallet as the count type.
                    oExisteMaestro = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorLlave, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not oConjunto.Err Then
                        If oExisteMaestro > 0 Then
                            oConjunto.IDConjunto = EtiquetaMaestra
                            oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                            If Not oConjunto.Err Then
                                EtiquetaMaestra = oConjunto.IDContenedor
                            Else
                                ' On a failed lookup the error is recorded and the label that was
                                ' passed in is still returned.
                                _Err = oConjunto.Err
                                _ErrorStr = oConjunto.ErrorStr
                            End If
                        Else
                            EtiquetaMaestra = EtiquetaMaestra
                        End If
                    Else
                        _Err = oConjunto.Err
                        _ErrorStr = oConjunto.ErrorStr
                    End If
                End If
            Else
                _Err = oConjunto.Err
                _ErrorStr = oConjunto.ErrorStr
            End If
        Else
            EtiquetaMaestra = Nothing
        End If
        oConjunto = Nothing
        Return EtiquetaMaestra

    End Function

    ''' <summary>
    ''' Closes one picking record against its conjunto inside the shipment transaction. It computes
    ''' the quantity to post and caps it at the conjunto's quantity. It then registers the
    ''' transaction, adjusts the conjunto and posts inventory, in that order, each step running only
    ''' when the previous one returned True.
    ''' </summary>
    Private Sub _CierraEmbarqueRegistroConConjunto(ByRef _RegistroSurtido As DataRow, ByVal _DetalleEmbarque As DetalleEmbarque_Class, ByVal _TransaccionDB As Object)

        Dim oConjunto As New Conjunto_Class
        oConjunto.Comando = _TransaccionDB.Cmd
        Dim oCantidadRegistrarSubDetCon As Double
        ' With truck loading ("SI"), the loaded quantity counts, and a null CantidadCargada means
        ' nothing is posted. Otherwise the picked quantity counts. Both are rounded to 2 decimals,
        ' so 3.456 becomes 3.46.
        If _DetalleEmbarque.CargaCamion = "SI" Then
            If Not _RegistroSurtido.IsNull("CantidadCargada") Then
                oCantidadRegistrarSubDetCon = Math.Round(CDbl(_RegistroSurtido("CantidadCargada")), 2)
            Else
                oCantidadRegistrarSubDetCon = 0
            End If
        Else
            oCantidadRegistrarSubDetCon = Math.Round(CDbl(_RegistroSurtido("CantidadSurtida")), 2)
        End If
        ' A zero or negative quantity skips all the work, including the check for a remainder.
        If oCantidadRegistrarSubDetCon > 0 Then
            oConjunto.IDConjunto = _RegistroSurtido("IDConjunto")
            oConjunto.Comando = _TransaccionDB.Cmd
            oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

            Dim oCantidadConjunto As Double = oConjunto.Cantidad
            Dim oCantidadRegistrar As Double
            ' Cap example: the conjunto holds 5 and 7.46 was picked, so 5 is registered and 2.46
            ' is left over for the error below.
            If oCantidadConjunto < oCantidadRegistrarSubDetCon Then
                oCantidadRegistrar = oCantidadConjunto
            Else
                oCantidadRegistrar = oCantidadRegistrarSubDetCon
            End If
            ' The value 7 is passed as the transaction type. _AfectaInventario's return value is
            ' not used; its failures show up only through _Err and _ErrorStr.
            If _RegistraTransaccionConjunto(oConjunto, _RegistroSurtido, oCantidadRegistrar, 7, _TransaccionDB) Then
                If _AjustaConjunto(oConjunto.IDConjunto, oCantidadRegistrar, _TransaccionDB) Then
                    _AfectaInventario(oConjunto, _RegistroSurtido, oCantidadRegistrar, _TransaccionDB)
                End If
            End If
            ' This runs whether or not the three steps above succeeded. When the whole conjunto
            ' quantity was taken, its deletion is confirmed.
            If oCantidadRegistrar = oCantidadConjunto Then
                _ConfirmaEliminarConjunto(oConjunto.IDConjunto, _TransaccionDB)
            End If
            oCantidadRegistrarSubDetCon -= oCantidadRegistrar
            ' A remainder means the conjunto held less than the record requires. The message lists
            ' IDDocumentoSalida, IDDetalleSalida, IDSubdetalleSalida and FechaHoraSurtido,
            ' separated by commas.
            If oCantidadRegistrarSubDetCon > 0 Then
                _Err = True
                _ErrorStr = "No se encontro todo el producto asociado a los datos de surtido: " + _RegistroSurtido("IDDocumentoSalida") + ","
                _ErrorStr += _RegistroSurtido("IDDetalleSalida").ToString + "," + _RegistroSurtido("IDSubdetalleSalida").ToString + ","
                _ErrorStr += _RegistroSurtido("FechaHoraSurtido")
            End If
        End If
        oConjunto = Nothing

    End Sub

#End Region

End Class
