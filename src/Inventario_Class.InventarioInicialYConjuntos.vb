' Closes the initial inventory of a warehouse and company, and prepares or closes cycle counts for
' a location. CierraInventarioInicial validates its inputs and hands off to
' _CierreInventarioInicial. That method adds an ingreso document and builds a product list, then
' _RecorreProducto handles each product: detail line, lot, and one conjunto per initial-inventory
' row with its stock and detail updates. IniciaInventarioCiclico copies a location to history and
' deletes its inventory inside a transaction that can be shared across calls through its ByRef
' argument. _CreaConjuntoCierreInventarioCiclico splits a counted quantity into full sets plus a
' remainder. All steps share state through class fields such as IDBodega, IDProducto,
' _IDDetalleIngreso and _Err, and each step runs only while no earlier step has set an error.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class Inventario_Class
    Inherits ErrorGenerica_Class

#Region "PrivateAtributos"
#End Region

#Region "PrivateMetodos"
    'Metodo que recorre el inventario inicial del producto y crea los conjuntos correspondientes
    'Recibe el lote interno generado para el producto
    Private Sub _DatosInventarioInicial(ByVal sIDLote As String)
        ' For one product, reads its initial-inventory rows and, for each row, creates a conjunto,
        ' updates warehouse stock and adds the row's Cantidad to the current detalle de ingreso.
        ' _RecorreProducto calls it after _AgregaDetalleIngreso and _AgregaLote, so
        ' _IDDetalleIngreso and sIDLote already belong to this product.
        Dim oInventarioInicial As InventarioInicial_Class = New InventarioInicial_Class
        Dim oDetalleIngreso As DetalleIngreso_Class = New DetalleIngreso_Class
        Dim dsInventarioInicial As DataSet
        Dim dtInventarioInicial As DataTable = Nothing
        Dim iRenglon As Integer = 0

        ' The query object uses the transaction command, so the rows read here are the ones
        ' visible inside the transaction that the later inserts and updates use.
        oInventarioInicial.Comando = TransaccionDB.cmd
        oInventarioInicial.IDBodega = IDBodega
        oInventarioInicial.IDCompania = IDCompania
        oInventarioInicial.IDProducto = IDProducto
        dsInventarioInicial = oInventarioInicial.Selecciona(InventarioInicial_Class.OpcionConsulta.PorProductoConteoUno)

        If Not oInventarioInicial.Err Then
            oDetalleIngreso.Comando = TransaccionDB.cmd
            dtInventarioInicial = dsInventarioInicial.Tables(0)

            ' An empty result for this product is treated as an error, which also stops
            ' _RecorreProducto before the next product.
            If dtInventarioInicial.Rows.Count > 0 Then
                For Each drInventarioInicial As DataRow In dtInventarioInicial.Rows
                    ' Rows are read through the counter iRenglon, which advances once per pass of
                    ' the For Each, so it points at the same row as drInventarioInicial.
                    oInventarioInicial.IDConjunto = CStr(dtInventarioInicial.Rows(iRenglon).Item("IDConjunto"))
                    oInventarioInicial.IDCompania = CLng(dtInventarioInicial.Rows(iRenglon).Item("IDCompania"))
                    oInventarioInicial.IDProducto = CStr(dtInventarioInicial.Rows(iRenglon).Item("IDProducto"))
                    oInventarioInicial.IDTipoContenedor = CInt(dtInventarioInicial.Rows(iRenglon).Item("IDTipoContenedor"))
                    oInventarioInicial.IDContenedor = CStr(dtInventarioInicial.Rows(iRenglon).Item("IDContenedor"))
                    oInventarioInicial.IDEstadoCalidad = CStr(dtInventarioInicial.Rows(iRenglon).Item("IDEstadoCalidad"))
                    oInventarioInicial.IDBodega = CLng(dtInventarioInicial.Rows(iRenglon).Item("IDBodega"))
                    oInventarioInicial.IDUbicacion = CLng(dtInventarioInicial.Rows(iRenglon).Item("IDUbicacion"))
                    ' LoteFabricante and LoteProveedor become Nothing when their column is null,
                    ' instead of failing in CStr on DBNull.
                    oInventarioInicial.LoteFabricante = CStr(IIf(dtInventarioInicial.Rows(iRenglon).IsNull("LoteFabricante"), Nothing, dtInventarioInicial.Rows(iRenglon).Item("LoteFabricante")))
                    oInventarioInicial.LoteProveedor = CStr(IIf(dtInventarioInicial.Rows(iRenglon).IsNull("LoteProveedor"), Nothing, dtInventarioInicial.Rows(iRenglon).Item("LoteProveedor")))
                    oInventarioInicial.CajaXConjunto = CInt(dtInventarioInicial.Rows(iRenglon).Item("CajaXConjunto"))
                    oInventarioInicial.UnidadXCaja = CDbl(dtInventarioInicial.Rows(iRenglon).Item("UnidadXCaja"))
                    oInventarioInicial.Cantidad = CDbl(dtInventarioInicial.Rows(iRenglon).Item("Cantidad"))
                    ' For the nullable date columns, a null becomes Nothing, and CDate(Nothing)
                    ' yields Date.MinValue.
                    oInventarioInicial.FechaReanalisis = CDate(IIf(dtInventarioInicial.Rows(iRenglon).IsNull("FechaReanalisis"), Nothing, dtInventarioInicial.Rows(iRenglon).Item("FechaReanalisis")))
                    oInventarioInicial.FechaCaducidad = CDate(dtInventarioInicial.Rows(iRenglon).Item("FechaCaducidad"))
                    oInventarioInicial.FechaFabricacion = CDate(IIf(dtInventarioInicial.Rows(iRenglon).IsNull("FechaFabricacion"), Nothing, dtInventarioInicial.Rows(iRenglon).Item("FechaFabricacion")))

                    ' Order per row: the conjunto comes first, then the surtido criterion that
                    ' _DatosInventarioBodega reads, then the stock, then the ingreso detail
                    ' quantities. Each step runs only if the previous one left no error.
                    _AgregaConjunto(oInventarioInicial, sIDLote)

                    If Not Err Then
                        _DatosCriterioSurtido()

                        If Not Err Then
                            _DatosInventarioBodega(sIDLote, oInventarioInicial)

                            If Not Err Then
                                _ModificaDetalleIngreso(oDetalleIngreso, oInventarioInicial.Cantidad)

                                If Not Err Then
                                    ' IDEstadoCalidad is taken from the row just before
                                    ' _DatosDetalleIngresoRecibido, so that step sees this row's
                                    ' quality state.
                                    IDEstadoCalidad = oInventarioInicial.IDEstadoCalidad
                                    _DatosDetalleIngresoRecibido(oInventarioInicial.Cantidad)

                                    If Not _Err Then
                                        _DatosDetalleIngreso(oInventarioInicial.Cantidad)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Leaving the loop here keeps the error for the caller; otherwise _Err and
                    ' _ErrorStr are cleared so the next row starts with no message.
                    If Err Then Exit For

                    _Err = False
                    _ErrorStr = Nothing
                    iRenglon += 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad InventarioInicial para el IDBodega " & oInventarioInicial.IDBodega & " IDCompania " & oInventarioInicial.IDCompania
            End If
        Else
            _Err = oInventarioInicial.Err
            _ErrorStr = oInventarioInicial.ErrorStr
        End If

        oInventarioInicial = Nothing
        oDetalleIngreso = Nothing

        ' Cleanup runs on every path; both the DataSet and the table taken from it are disposed
        ' when they are set.
        If dsInventarioInicial IsNot Nothing Then
            dsInventarioInicial.Dispose()
            dsInventarioInicial = Nothing
        End If

        If dtInventarioInicial IsNot Nothing Then
            dtInventarioInicial.Dispose()
            dtInventarioInicial = Nothing
        End If
    End Sub

    'Metodo que obtiene los datos del producto, su unidad y su caducidad
    Private Sub _DatosProducto()
        ' Loads the product by company and product id, then its unit, then its caducidad. A failed
        ' product lookup copies the product object's error into this class and skips both
        ' follow-up lookups.
        Dim oProducto As Producto_Class = New Producto_Class

        oProducto.IDCompania = IDCompania
        oProducto.IDProducto = IDProducto
        oProducto.SeleccionaProceso()

        If Not oProducto.Err Then
            _DatosUnidadProducto(CInt(oProducto.IDUnidadProducto))

            If Not Err Then
                _DatosCaducidad(oProducto.IDCaducidad)
            End If
        Else
            _Err = oProducto.Err
            _ErrorStr = oProducto.ErrorStr
        End If

        oProducto = Nothing
    End Sub

    'Metodo que recorre los productos del inventario inicial y genera su detalle de ingreso, lote y conjuntos
    Private Sub _RecorreProducto(ByVal ArregloProducto() As String)
        ' iLimite is the upper bound, so an array of 3 products runs iContador 0, 1, 2. The loop
        ' also ends as soon as _Err is set, leaving the remaining products unprocessed.
        Dim iContador As Integer = 0
        Dim iLimite As Integer = ArregloProducto.GetUpperBound(0)

        ' _IDDetalleIngreso is a numeric string counter restarted for each close: the first
        ' product gets "1", the second "2", and so on, giving each product its own detail line in
        ' the document.
        _IDDetalleIngreso = CStr(0)

        Do While iContador <= iLimite And Not _Err
            Dim sIDLote As String

            _IDDetalleIngreso = CStr(CDbl(_IDDetalleIngreso) + 1)
            ' IDProducto is a class field that every following step reads, so it must be set
            ' before _AgregaDetalleIngreso runs.
            IDProducto = ArregloProducto(iContador)
            _AgregaDetalleIngreso()

            If Not _Err Then
                _DatosProducto()

                If Not _Err Then
                    ' The lot id returned here is passed on to every conjunto and stock entry
                    ' created for this product.
                    sIDLote = _AgregaLote()

                    If Not _Err Then
                        _DatosInventarioInicial(sIDLote)
                    End If
                End If
            End If

            iContador += 1
        Loop
    End Sub

    'Metodo que llena el arreglo con los productos del inventario inicial de la bodega y compania
    Private Sub _DatosInventarioInicial(ByRef ArregloProducto() As String)
        Dim oInventarioInicial As InventarioInicial_Class = New InventarioInicial_Class
        Dim dsInventarioInicial As DataSet
        Dim dtInventarioInicial As DataTable = Nothing
        Dim iRenglon As Integer = 0

        oInventarioInicial.IDBodega = IDBodega
        oInventarioInicial.IDCompania = IDCompania
        ' Builds the product list for _RecorreProducto from the rows grouped by product for this
        ' bodega and company.
        dsInventarioInicial = oInventarioInicial.Selecciona(InventarioInicial_Class.OpcionConsulta.AgrupadoPorProductoConteoUno)

        If Not oInventarioInicial.Err Then
            dtInventarioInicial = dsInventarioInicial.Tables(0)

            If dtInventarioInicial.Rows.Count > 0 Then
                ' ReDim (0) followed by ReDim Preserve on each row sizes the array to exactly one
                ' slot per row; for example, 3 rows give indices 0 to 2. With no rows the array is
                ' left untouched and an error is set instead.
                ReDim ArregloProducto(0)

                For Each drInventarioInicial As DataRow In dtInventarioInicial.Rows
                    oInventarioInicial.IDProducto = CStr(dtInventarioInicial.Rows(iRenglon).Item("IDProducto"))
                    ReDim Preserve ArregloProducto(iRenglon)
                    ArregloProducto(iRenglon) = oInventarioInicial.IDProducto
                    iRenglon += 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad InventarioInicial para el IDBodega " & oInventarioInicial.IDBodega.ToString & " IDCompania " & oInventarioInicial.IDCompania.ToString
            End If
        Else
            _Err = oInventarioInicial.Err
            _ErrorStr = oInventarioInicial.ErrorStr
        End If

        oInventarioInicial = Nothing

        If dsInventarioInicial IsNot Nothing Then
            dsInventarioInicial.Dispose()
            dsInventarioInicial = Nothing
        End If

        If dtInventarioInicial IsNot Nothing Then
            dtInventarioInicial.Dispose()
            dtInventarioInicial = Nothing
        End If
    End Sub

    'Metodo privado que realiza el cierre del inventario inicial dentro de una transaccion
    Private Sub _CierreInventarioInicial()
        ' The steps run in a fixed order: document, product list, per-product processing, document
        ' state, then locations. _Procesa runs at the end whatever _Err holds, so the outcome of
        ' the whole close is settled there.
        Dim ArregloProducto() As String = Nothing

        IDTipoTransaccion = 16
        ' The helpers in this close bind their Comando to this transaction's cmd, so their writes
        ' share it.
        TransaccionDB = TipoTransaccionDB("strConnSQL")
        _AgregaDocumentoIngreso()

        If Not _Err Then
            _DatosInventarioInicial(ArregloProducto)

            If Not _Err Then
                _RecorreProducto(ArregloProducto)

                If Not _Err Then
                    _ModificaEstadoDocumentoIngreso()

                    If Not _Err Then
                        _DatosUbicaciones()
                    End If
                End If
            End If
        End If

        _Procesa()
    End Sub

    'Metodo que elimina la ubicacionProductoInventario
    'Recibe los parametros IDBodega y IDUbicacion
    Private Sub _EliminaUbicacionProductoInventario()
        ' Deletes by bodega and location through the shared transaction. On success the error
        ' state is cleared explicitly; on failure the child object's error is copied. The other
        ' delete and history helpers below follow the same pattern.
        Dim oUbicacionProductoInventario As UbicacionProductoInventario_Class = New UbicacionProductoInventario_Class

        oUbicacionProductoInventario.Comando = TransaccionDB.cmd
        oUbicacionProductoInventario.IDBodega = IDBodega
        oUbicacionProductoInventario.IDUbicacion = IDUbicacion
        oUbicacionProductoInventario.EliminaXUbicacion()

        If Not oUbicacionProductoInventario.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicacionProductoInventario.Err
            _ErrorStr = oUbicacionProductoInventario.ErrorStr
        End If

        oUbicacionProductoInventario = Nothing
    End Sub

    'Metodo que elimina la ubicacionProductoInventarioSis
    'Recibe los parametros IDBodega y IDUbicacion
    Private Sub _EliminaUbicacionProductoInventarioSis()
        ' Same pattern as the previous helper, applied to the Sis product-inventory records of the
        ' location.
        Dim oUbicacionProductoInventarioSis As UbicacionProductoInventarioSis_Class = New UbicacionProductoInventarioSis_Class

        oUbicacionProductoInventarioSis.Comando = TransaccionDB.cmd
        oUbicacionProductoInventarioSis.IDBodega = IDBodega
        oUbicacionProductoInventarioSis.IDUbicacion = IDUbicacion
        oUbicacionProductoInventarioSis.EliminaXUbicacion()

        If Not oUbicacionProductoInventarioSis.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicacionProductoInventarioSis.Err
            _ErrorStr = oUbicacionProductoInventarioSis.ErrorStr
        End If

        oUbicacionProductoInventarioSis = Nothing
    End Sub

    'Metodo que elimina la ubicacionInventario
    'Recibe como parametros el IDBodega y el IDUbicacion, es necesario tener estos valores para realizar
    '   la transaccion 
    Private Sub _EliminaUbicacionInventario()
        ' Removes the location's UbicacionInventario record. IDBodega and IDUbicacion must already
        ' be set, as IniciaInventarioCiclico does.
        Dim oUbicacionInventario As UbicacionInventario_Class = New UbicacionInventario_Class

        oUbicacionInventario.Comando = TransaccionDB.cmd
        oUbicacionInventario.IDBodega = IDBodega
        oUbicacionInventario.IDUbicacion = IDUbicacion
        oUbicacionInventario.Elimina()

        If Not oUbicacionInventario.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicacionInventario.Err
            _ErrorStr = oUbicacionInventario.ErrorStr
        End If

        oUbicacionInventario = Nothing
    End Sub

    'Metodo que agrega la ubicacionProductoInvSis al historial hist_ubicacionProductoInvSis
    'Recibe los parametros IDBodega e IDUbicacion
    Private Sub _HistUbicacionProductoInvSis()
        ' Copies the location's Sis product inventory to its history table;
        ' _InicioInventarioCiclico runs this before deleting those records.
        Dim oHistUbicacionProductoInvSis As HistUbicacionProductoInvSis_Class = New HistUbicacionProductoInvSis_Class

        oHistUbicacionProductoInvSis.Comando = TransaccionDB.cmd
        oHistUbicacionProductoInvSis.IDBodega = IDBodega
        oHistUbicacionProductoInvSis.IDUbicacion = IDUbicacion
        oHistUbicacionProductoInvSis.CopiaAHistorico()

        If Not oHistUbicacionProductoInvSis.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oHistUbicacionProductoInvSis.Err
            _ErrorStr = oHistUbicacionProductoInvSis.ErrorStr
        End If

        oHistUbicacionProductoInvSis = Nothing
    End Sub

    'Metodo que agrega un historial
    'Parametros que utiliza el Historial son: IDBodega e IDUbicacion
    Private Sub _HistUbicacionProductoInv()
        ' Copies the location's product inventory to history; it is reached only when the
        ' location's state is 12.
        Dim oHistUbicacionProductoInv As HistUbicacionProductoInv_Class = New HistUbicacionProductoInv_Class

        oHistUbicacionProductoInv.Comando = TransaccionDB.cmd
        oHistUbicacionProductoInv.IDBodega = IDBodega
        oHistUbicacionProductoInv.IDUbicacion = IDUbicacion
        oHistUbicacionProductoInv.CopiaAHistorico()

        If Not oHistUbicacionProductoInv.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oHistUbicacionProductoInv.Err
            _ErrorStr = oHistUbicacionProductoInv.ErrorStr
        End If

        oHistUbicacionProductoInv = Nothing
    End Sub

    'Metodo que verifica si el Estado de la ubicacion es "InventarioCiclicoPendiente"
    '   para copiar su informacion a los historicos antes del inventario fisico
    'Parametros utilizados:
    '   IDBodega
    '   IDUbicacion
    Private Sub _UbicacionInventario()
        ' The initialization history copy always runs once the location is found. The two extra
        ' history copies run only when IDEstadoInventario is 12 and the first copy succeeded; any
        ' other state just clears the error.
        Dim oUbicacionInventario As UbicacionInventario_Class = New UbicacionInventario_Class

        oUbicacionInventario.IDBodega = IDBodega
        oUbicacionInventario.IDUbicacion = IDUbicacion
        oUbicacionInventario.SeleccionaProceso()

        If Not oUbicacionInventario.Err Then
            'Saco la información de la ubicacion en la tabla hist_UbicacionProductoInvInicializacion
            _HistUbicacionProductoInvInicializacion()

            If Not _Err AndAlso oUbicacionInventario.IDEstadoInventario = 12 Then
                _HistUbicacionProductoInv()
                If Not _Err Then _HistUbicacionProductoInvSis()
            ElseIf Not _Err Then
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = oUbicacionInventario.Err
            _ErrorStr = oUbicacionInventario.ErrorStr
        End If

        oUbicacionInventario = Nothing
    End Sub

    'Metodo privado que determina cuando se inicia una transaccion y cuando se procesa
    'Requiere cual la transaccionDB
    Private Sub _InicioInventarioCiclico()
        ' With InicioTransaccion "SI" a new transaction is opened here; with "NO" the one passed
        ' in through IniciaInventarioCiclico is kept.
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")

        ' The work runs only when FinTransaccion is "NO", and "SI" only finishes the transaction,
        ' so a caller does the work in one call and processes it in a later call with the same
        ' TransaccionDB. History copies come before the deletes so the location data is saved
        ' first. A value other than "SI" or "NO" does neither.
        If FinTransaccion = "NO" Then
            _UbicacionInventario()

            If Not Err Then _EliminaUbicacionInventario()

            If Not Err Then _EliminaUbicacionProductoInventarioSis()

            If Not Err Then _EliminaUbicacionProductoInventario()

            If Not _Err Then _ModificaBloqueoUbicacion()
        End If

        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            ' When FinTransaccion is not "SI", an error rolls back at once; a successful call
            ' leaves the transaction open for the next call.
            If _Err Then _Rollback()
        End If
    End Sub

    'Metodo que agrega la InventarioInicializacion al historial hist_UbicacionProductoInvInicializacion
    'Recibe los parametros IDBodega e IDUbicacion y IDUsuario
    Private Sub _HistUbicacionProductoInvInicializacion()
        ' Same copy-to-history pattern, but it also passes IDUsuario and uses the initialization
        ' copy.
        Dim oHistUbicacionProductoInv As HistUbicacionProductoInv_Class = New HistUbicacionProductoInv_Class

        oHistUbicacionProductoInv.Comando = TransaccionDB.cmd
        oHistUbicacionProductoInv.IDBodega = IDBodega
        oHistUbicacionProductoInv.IDUbicacion = IDUbicacion
        oHistUbicacionProductoInv.IDUsuario = IDUsuario
        oHistUbicacionProductoInv.CopiaAHistoricoInicializacion()

        If Not oHistUbicacionProductoInv.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oHistUbicacionProductoInv.Err
            _ErrorStr = oHistUbicacionProductoInv.ErrorStr
        End If

        oHistUbicacionProductoInv = Nothing
    End Sub

    'Metodo que actualiza las cantidades del detalle de ingreso
    Private Sub _ModificaDetalleIngreso(ByVal dCantidad As Double)
        ' Reads the current detail line, sets estado 3, and adds dCantidad to the requested,
        ' received and customs quantities. For example, CantidadRecibida 10 with dCantidad 5 gives
        ' 15. Because it adds rather than overwrites, calling it twice with the same quantity
        ' counts that quantity twice.
        Dim oDetalleIngreso As DetalleIngreso_Class = New DetalleIngreso_Class

        oDetalleIngreso.Comando = TransaccionDB.cmd
        oDetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        oDetalleIngreso.IDDetalleIngreso = CInt(_IDDetalleIngreso)
        oDetalleIngreso.SeleccionaProceso()

        If Not oDetalleIngreso.Err Then
            oDetalleIngreso.IDEstadoIngreso = 3
            oDetalleIngreso.CantidadPedida += dCantidad
            oDetalleIngreso.CantidadRecibida += dCantidad
            oDetalleIngreso.CantidadAduana += dCantidad
            oDetalleIngreso.Modifica()

            If Not oDetalleIngreso.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oDetalleIngreso.Err
                _ErrorStr = oDetalleIngreso.ErrorStr
            End If
        Else
            _Err = oDetalleIngreso.Err
            _ErrorStr = oDetalleIngreso.ErrorStr
        End If

        oDetalleIngreso = Nothing
    End Sub

    'Metodo que agrega o modifica el inventario de la bodega segun el criterio de surtido
    Private Sub _DatosInventarioBodega(ByVal sIDLote As String, ByVal dCantidad As Double)
        ' The stock key is built from the surtido criterion. Dimensions the criterion does not
        ' apply are stored as -1, or as "GENERICO" for the lot, so quantities that lack those
        ' dimensions share one row.
        Dim oInventarioBodega As InventarioBodega_Class = New InventarioBodega_Class

        oInventarioBodega.Comando = TransaccionDB.cmd
        oInventarioBodega.IDBodega = CInt(IDBodega)
        oInventarioBodega.IDCompania = CInt(IDCompania)
        oInventarioBodega.IDProducto = IDProducto

        If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
            oInventarioBodega.IDTipoContenedor = IDTipoContenedor
        Else
            oInventarioBodega.IDTipoContenedor = -1
        End If

        oInventarioBodega.IDEstadoCalidad = IDEstadoCalidad

        ' Only a LoteInterno lot type with AplicaLote "SI" keeps the real lot id; every other case
        ' falls back to "GENERICO".
        If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
            oInventarioBodega.LoteInterno = sIDLote
        Else
            oInventarioBodega.LoteInterno = "GENERICO"
        End If

        If _CriterioSurtido.AplicaArmado = "SI" Then
            oInventarioBodega.CajaXConjunto = CInt(_CajaXConjunto)
            oInventarioBodega.UnidadXCaja = _UnidadXCaja
        Else
            oInventarioBodega.CajaXConjunto = -1
            oInventarioBodega.UnidadXCaja = -1
        End If

        ' The key count decides between updating an existing row (count above 0, loaded first with
        ' SeleccionaProceso) and inserting a new one.
        Dim dConteo As Double = oInventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorLlave)

        If Not oInventarioBodega.Err Then
            If dConteo > 0 Then
                oInventarioBodega.SeleccionaProceso()

                If Not oInventarioBodega.Err Then
                    _ModificaInventarioBodega(oInventarioBodega, dCantidad)
                Else
                    _Err = oInventarioBodega.Err
                    _ErrorStr = oInventarioBodega.ErrorStr
                End If
            Else
                _AgregaInventarioBodega(oInventarioBodega, dCantidad)
            End If
        Else
            _Err = oInventarioBodega.Err
            _ErrorStr = oInventarioBodega.ErrorStr
        End If

        oInventarioBodega = Nothing
    End Sub

    'Metodo que agrega un conjunto con la secuencia de la bodega y compania
    Private Sub _AgregaConjunto(ByVal sIDLote As String, ByVal dCantidad As Double, ByVal dtFechaCaducidad As Date)
        ' The conjunto id comes from the bodega and company sequence, and the conjunto also uses
        ' it as its own container id.
        Dim oSecuencia As Secuencia_Class = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        Dim oConjunto As Conjunto_Class = New Conjunto_Class

        oSecuencia.IDBodega = IDBodega
        oSecuencia.IDCompania = IDCompania
        oConjunto.IDConjunto = oSecuencia.GeneraSecuencia()

        If Not oSecuencia.Err Then
            oConjunto.Comando = TransaccionDB.cmd
            oConjunto.IDBodega = CInt(IDBodega)
            oConjunto.IDCompania = CInt(IDCompania)
            oConjunto.IDTipoContenedor = IDTipoContenedor
            oConjunto.IDContenedor = oConjunto.IDConjunto
            oConjunto.IDDocumentoIngreso = _IDDocumentoIngreso
            oConjunto.IDDetalleIngreso = CInt(_IDDetalleIngreso)
            oConjunto.IDEstadoCalidad = IDEstadoCalidad
            oConjunto.IDProducto = IDProducto
            oConjunto.IDUnidadMedida = _IDUnidadMedida
            oConjunto.IDUbicacion = IDUbicacion
            oConjunto.IDDestino = Nothing
            oConjunto.ConjuntoOrigen = Nothing
            oConjunto.EtiquetaMaestra = Nothing
            oConjunto.Posicion = 0
            oConjunto.LoteInterno = sIDLote
            oConjunto.LoteFabricante = LoteFabricante
            oConjunto.LoteProveedor = LoteProveedor
            oConjunto.CajaXConjunto = CInt(_CajaXConjunto)
            oConjunto.UnidadXCaja = _UnidadXCaja
            oConjunto.Cantidad = dCantidad
            oConjunto.FechaReanalisis = _FechaReanalisis

            ' Date.MinValue means no date was passed, so the field _FechaCaducidad is used;
            ' otherwise the given date wins.
            If dtFechaCaducidad = Date.MinValue Then
                oConjunto.FechaCaducidad = _FechaCaducidad
            Else
                oConjunto.FechaCaducidad = dtFechaCaducidad
            End If

            oConjunto.Observacion = Observacion
            oConjunto.Nota1 = Nothing
            oConjunto.Nota2 = Nothing
            oConjunto.Agrega()

            ' The transaction record is added only when the conjunto insert succeeded and no
            ' earlier error is set.
            If Not oConjunto.Err Then
                If Not _Err Then
                    _AgregaTransConjunto(oConjunto)
                End If
            Else
                _Err = oConjunto.Err
                _ErrorStr = oConjunto.ErrorStr
            End If
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If

        oSecuencia = Nothing
        oConjunto = Nothing
    End Sub

    'Metodo que crea los conjuntos del arreglo de cantidades y actualiza el detalle y documento de ingreso
    Private Sub _ControlaCreaConjunto(ByVal ArregloCantidadConjunto() As Double, ByVal dtFechaCaducidad As Date)
        ' Walks the quantity array from its last index down to 0 and creates one conjunto per
        ' entry, all under one new lot. For the array [5, 7.5, 7.5] the two full sets are created
        ' first and the remainder set of 5 last; the total of 20 is then added to the ingreso
        ' detail once.
        Dim iIndice As Integer = ArregloCantidadConjunto.GetUpperBound(0)
        Dim dCantidadConjunto As Double
        Dim dCantidadTotal As Double = 0
        Dim sIDLote As String = _AgregaLote()

        If Not _Err Then
            ' The loop stops at the first error, and the detail and document updates after it are
            ' then skipped.
            Do While iIndice >= 0 And Not _Err
                dCantidadConjunto = ArregloCantidadConjunto(iIndice)
                dCantidadTotal += dCantidadConjunto
                _AgregaConjunto(sIDLote, dCantidadConjunto, dtFechaCaducidad)

                If Not _Err Then
                    _DatosCriterioSurtido()

                    If Not Err Then
                        _DatosInventarioBodega(sIDLote, dCantidadConjunto)
                    End If
                End If

                iIndice -= 1
            Loop

            If Not Err Then
                _ModificaDetalleIngreso(dCantidadTotal)

                If Not _Err Then
                    _DatosDetalleIngresoRecibido(dCantidadTotal)

                    If Not _Err Then
                        _DatosDetalleIngreso(dCantidadTotal)

                        If Not _Err Then
                            _ModificaEstadoDocumentoIngreso()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    'Metodo que arma el arreglo con la cantidad de cada conjunto
    Private Sub _ArmaConjuntos(ByVal dNumeroConjunto As Double, ByVal dRestoConjunto As Double, ByRef ArregloCantidadConjunto() As Double)
        ' Builds one entry per set, with the remainder (if any) in slot 0 and full capacity in
        ' every other slot. For example, 3 sets with remainder 5 and capacity 7.5 give [5, 7.5,
        ' 7.5]. When dNumeroConjunto is 0 the loop does not run and the array keeps its single
        ' slot holding 0.
        Dim dCantidadXConjunto As Double
        Dim dCantidad As Double
        Dim iIndice As Integer = 0

        Try
            ReDim ArregloCantidadConjunto(0)
            dCantidadXConjunto = _UnidadXCaja * _CajaXConjunto

            Do While dNumeroConjunto > 0
                If iIndice > 0 Then
                    ReDim Preserve ArregloCantidadConjunto(iIndice)
                End If

                ' The remainder is used only once: after the first pass dRestoConjunto is 0, so
                ' every later set gets full capacity.
                If dRestoConjunto > 0 Then
                    dCantidad = dRestoConjunto
                    dRestoConjunto = 0
                Else
                    ' A full set holds the whole per-set capacity: 2.5 units per box
                    ' times 3 boxes is 7.5, stored as 7.5.
                    dCantidad = dCantidadXConjunto
                End If

                ArregloCantidadConjunto(iIndice) = dCantidad
                iIndice += 1
                dNumeroConjunto -= 1
            Loop
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString
        End Try
    End Sub

    'Metodo que calcula el numero de conjuntos y el resto segun las unidades por caja y cajas por conjunto
    Private Sub _CalculaConjuntos(ByVal dCantidad As Double, ByRef dNumeroConjunto As Double, ByRef dRestoConjunto As Double)
        Try
            ' Capacity per set is units per box times boxes per set. Trace: 20 units with capacity
            ' 7.5 give 20/7.5 = 2.67, Fix gives 2, 2 * 7.5 = 15, remainder 5, so 3 sets. 15 units
            ' give exactly 2 sets with remainder 0.
            Dim dCantidadXConjunto As Double = _UnidadXCaja * _CajaXConjunto

            If dCantidad > dCantidadXConjunto Then
                If dCantidadXConjunto > 0 Then
                    dNumeroConjunto = dCantidad / dCantidadXConjunto
                    dNumeroConjunto = Fix(dNumeroConjunto)
                    dRestoConjunto = dNumeroConjunto * dCantidadXConjunto
                    dRestoConjunto = dCantidad - dRestoConjunto

                    If dRestoConjunto > 0 Then
                        dNumeroConjunto = dNumeroConjunto + 1
                    End If
                Else
                    ' A capacity of zero or less with a larger quantity yields no sets and no
                    ' remainder.
                    dNumeroConjunto = 0
                    dRestoConjunto = 0
                End If
            Else
                ' A quantity at or below capacity always yields one set. An equal quantity gives a
                ' full set with remainder 0; a smaller one gives one set holding the quantity as
                ' remainder, for example 4 units with capacity 7.5 give 1 set with remainder 4.
                If dCantidad = dCantidadXConjunto Then
                    dRestoConjunto = 0
                Else
                    dRestoConjunto = dCantidad
                End If

                dNumeroConjunto = 1
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString
        End Try
    End Sub

    'Metodo que obtiene los datos del producto, su unidad, su caducidad y su armado
    Private Sub _DatosProducto(ByVal bInventarioCiclico As Boolean)
        ' Same lookups as the parameterless overload, plus the armado: a positive IDArmado is
        ' loaded directly, otherwise one is searched for.
        Dim oProducto As Producto_Class = New Producto_Class

        oProducto.IDCompania = IDCompania
        oProducto.IDProducto = IDProducto
        oProducto.SeleccionaProceso()

        If Not oProducto.Err Then
            _DatosUnidadProducto(CInt(oProducto.IDUnidadProducto))

            If Not Err Then
                _DatosCaducidad(oProducto.IDCaducidad)

                If Not _Err Then
                    If IDArmado > 0 Then
                        _DatosArmado()
                    Else
                        _BuscaArmado()
                    End If
                End If
            End If
        Else
            _Err = oProducto.Err
            _ErrorStr = oProducto.ErrorStr
        End If

        oProducto = Nothing
    End Sub

    'Metodo que obtiene el estado de calidad y el tipo de contenedor de la configuracion de ingreso
    Private Sub _DatosConfiguracionIngreso()
        ' Fills IDEstadoCalidad and IDTipoContenedor from the ingreso configuration matching this
        ' bodega, company, ingreso type and product.
        Dim oConfiguracionIngreso As ConfiguracionIngreso_Class = New ConfiguracionIngreso_Class

        oConfiguracionIngreso.IDBodega = IDBodega
        oConfiguracionIngreso.IDCompania = IDCompania
        oConfiguracionIngreso.IDTipoIngreso = IDTipoIngreso
        oConfiguracionIngreso.IDProducto = IDProducto
        oConfiguracionIngreso.SeleccionaProceso()

        If Not oConfiguracionIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
            IDEstadoCalidad = oConfiguracionIngreso.IDEstadoCalidad
            IDTipoContenedor = oConfiguracionIngreso.IDTipoContenedor
        Else
            _Err = oConfiguracionIngreso.Err
            _ErrorStr = oConfiguracionIngreso.ErrorStr
        End If

        oConfiguracionIngreso = Nothing
    End Sub

    'Metodo que crea los conjuntos de la cantidad contada al cierre del inventario ciclico
    Private Sub _CreaConjuntoCierreInventarioCiclico(ByVal dCantidad As Double, ByVal dtFechaCaducidad As Date)
        ' Builds conjuntos for a counted quantity under transaction type 17. The steps are: detail
        ' line, product data, set count, per-set quantities, optional configuration, then creation
        ' and location update, each only if no error so far. FechaCaducidad is stored before any
        ' step runs.
        Dim dNumeroConjunto As Double = 0
        Dim dRestoConjunto As Double = 0
        Dim ArregloCantidadConjunto() As Double = Nothing

        FechaCaducidad = dtFechaCaducidad
        IDTipoTransaccion = 17
        _AgregaDetalleIngreso()

        If Not _Err Then
            _DatosProducto(True)

            If Not _Err Then
                ' _CalculaConjuntos and _ArmaConjuntos read _UnidadXCaja and _CajaXConjunto, so
                ' these fields must hold this product's values by this point.
                _CalculaConjuntos(dCantidad, dNumeroConjunto, dRestoConjunto)

                If Not _Err Then
                    _ArmaConjuntos(dNumeroConjunto, dRestoConjunto, ArregloCantidadConjunto)

                    If Not _Err Then
                        ' The configuration lookup runs only when neither a container type nor a
                        ' quality state is set; if either is already set, both keep their current
                        ' values.
                        If IDTipoContenedor = 0 And IDEstadoCalidad = Nothing Then
                            _DatosConfiguracionIngreso()
                        End If

                        If Not _Err Then
                            _ControlaCreaConjunto(ArregloCantidadConjunto, dtFechaCaducidad)

                            If Not _Err Then
                                _DatosUbicacion()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "PublicMetodos"
    'Metodo que cierra el inventario inicial de la bodega y compania
    Public Sub CierraInventarioInicial(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, ByVal iIDRol As Integer, ByVal iIDTipoIngreso As Integer, ByVal sIDOrigen As String)
        ' Every check runs, and each failing one overwrites _ErrorStr, so with several missing
        ' values the message names the last one. For example, a missing bodega and usuario report
        ' "Falta el IDUsuario". For the numeric arguments, "= Nothing" means zero.
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDRol"
        End If

        If iIDTipoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If

        If sIDOrigen = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDOrigen"
        End If

        If Not _Err Then
            ' Inputs are copied into the class fields that the private steps read; Observacion is
            ' stored on each conjunto added through _AgregaConjunto.
            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDTipoIngreso = iIDTipoIngreso
            IDOrigen = sIDOrigen
            Observacion = "Creacion de conjunto por inventario inicial"

            _CierreInventarioInicial()
        End If
    End Sub

    Public Sub IniciaInventarioCiclico(ByVal lIDBodega As Long, ByVal lIDUbicacion As Long, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        ' Uses the same validation style as CierraInventarioInicial, where the last failing check
        ' sets the message. A string compared to Nothing is also equal when it is empty.
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDUbicacion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        ' With InicioTransaccion "NO" no new transaction is opened, so the caller must supply an
        ' existing transaction object.
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If

        If Not _Err Then
            IDBodega = lIDBodega
            IDUbicacion = lIDUbicacion
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB

            _InicioInventarioCiclico()

            ' The transaction is handed back through the ByRef argument so the caller can pass it
            ' again with InicioTransaccion "NO", for example in a later call with FinTransaccion
            ' "SI" that processes it.
            oTransaccionDB = TransaccionDB
        End If
    End Sub
#End Region
End Class
