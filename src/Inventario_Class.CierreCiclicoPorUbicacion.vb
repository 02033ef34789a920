' Closes a cyclic inventory count for one warehouse location, either for the whole location at
' once or one product row at a time. The whole-location path opens the transaction and checks
' through _DatosUbicacionInventario that the location is not already in state 12. It then loads
' the counted rows and the system rows, both filtered to state 10, passes both arrays to the two
' Recorre routines, and updates row states, location state and lock in a fixed chain. Every helper
' reports through the shared _Err and _ErrorStr fields, and each next step runs only while _Err is
' False. The per-product path picks an action by TipoAccion and closes the location only once
' every row of both tables is in state 12; afterwards _Procesa runs and queued internal-movement
' and ingreso document IDs go to the interface calls.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Partial Public Class Inventario_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Fills the ByRef array with the system-side rows of the current IDBodega and IDUbicacion,
    ''' sorted by company and then product. On a query error the array is not resized and the error
    ''' is copied to _Err and _ErrorStr. A caller's fresh local then stays Nothing, which the
    ''' closing chain never reads because it stops on _Err.
    ''' </summary>
    Private Sub _DatosListaUbicacionProductoInventarioSis(ByRef ArregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis)
        ' Si regresa un arreglo esta lleno de datos, si no, no hay datos
        ' Se agrega un registro al arreglo por cada registro en la tabla
        ' de UbicacionProductoInventario. IDProducto = "NOPRODUCTO" si no hay datos
        Dim oUbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class
        Dim dsInventario As DataSet
        Dim dtInventario As DataTable
        Dim lIndice As Integer

        ' Inicia valores
        lIndice = 0

        ' Pasa parametros de entrada
        oUbicacionProductoInventarioSis.IDBodega = IDBodega
        oUbicacionProductoInventarioSis.IDUbicacion = IDUbicacion
        ' Only rows in state 10 are requested; state 12 is the value the per-product updates later
        ' write.
        oUbicacionProductoInventarioSis.IDEstadoInventario = 10
        oUbicacionProductoInventarioSis.CampoOrdena = "UPI.IDCompania, UPI.IDProducto"
        oUbicacionProductoInventarioSis.TipoOrdena = "ASC"

        ' Busca datos
        dsInventario = oUbicacionProductoInventarioSis.Selecciona(UbicacionProductoInventarioSis_Class.OpcionConsulta.PorUbicacionEstadoInventario, Nothing)

        ' Analiza resultados
        If oUbicacionProductoInventarioSis.Err = False Then
            ' Only the first table of the returned DataSet is read.
            dtInventario = dsInventario.Tables(0)

            ' Si hay renglones regresa datos
            If dtInventario.Rows.Count > 0 Then
                ' Inicia arreglo
                ReDim ArregloUbicacionProductoInventarioSis(0)
                ' Recorre renglones del dt
                For Each drRenglon As DataRow In dtInventario.Rows
                    ' Pasa datos del dt a la clase
                    oUbicacionProductoInventarioSis.IDProducto = dtInventario.Rows(lIndice).Item("IDProducto")
                    ' Rows are read through lIndice rather than drRenglon. Both move together
                    ' because lIndice starts at 0 and grows by one per pass, so pass n reads row
                    ' n.
                    oUbicacionProductoInventarioSis.Cantidad = dtInventario.Rows(lIndice).Item("Cantidad")
                    ' IIf evaluates both branches, so Item is read even for a null column. The
                    ' DBNull it returns is discarded and Nothing is assigned instead.
                    oUbicacionProductoInventarioSis.FechaCaducidad = IIf(dtInventario.Rows(lIndice).IsNull("FechaCaducidad"), Nothing, dtInventario.Rows(lIndice).Item("FechaCaducidad"))
                    oUbicacionProductoInventarioSis.LoteFabricante = IIf(dtInventario.Rows(lIndice).IsNull("LoteFabricante"), Nothing, dtInventario.Rows(lIndice).Item("LoteFabricante"))
                    oUbicacionProductoInventarioSis.LoteProveedor = IIf(dtInventario.Rows(lIndice).IsNull("LoteProveedor"), Nothing, dtInventario.Rows(lIndice).Item("LoteProveedor"))
                    oUbicacionProductoInventarioSis.cajaConjunto = IIf(dtInventario.Rows(lIndice).IsNull("CajaXConjunto"), Nothing, dtInventario.Rows(lIndice).Item("CajaXConjunto"))
                    oUbicacionProductoInventarioSis.unidadCaja = IIf(dtInventario.Rows(lIndice).IsNull("UnidadXCaja"), Nothing, dtInventario.Rows(lIndice).Item("UnidadXCaja"))
                    ' Asigna datos a estructura Carga
                    ReDim Preserve ArregloUbicacionProductoInventarioSis(lIndice)
                    ' ReDim Preserve grows the array by one each pass, so three rows end with
                    ' upper bound 2 and three elements. Reinicia clears the new element before
                    ' AsignaDeClase copies the class's current values into it.
                    ArregloUbicacionProductoInventarioSis(lIndice).Reinicia()
                    ArregloUbicacionProductoInventarioSis(lIndice).AsignaDeClase(oUbicacionProductoInventarioSis)
                    ' Incrementa indice
                    lIndice = lIndice + 1
                Next
            Else
                ' With this placeholder, a successful query always yields at least one element, so
                ' the Recorre routines never receive an empty array from this loader.
                oUbicacionProductoInventarioSis.IDProducto = "NOPRODUCTO"
                oUbicacionProductoInventarioSis.Cantidad = 0
                ' Asigna datos a estructura Ubicacion
                ReDim Preserve ArregloUbicacionProductoInventarioSis(lIndice)
                ' ReDim Preserve with lIndice 0 creates a single element even when the ByRef array
                ' arrived as Nothing.
                ArregloUbicacionProductoInventarioSis(lIndice).Reinicia()
                ArregloUbicacionProductoInventarioSis(lIndice).AsignaDeClase(oUbicacionProductoInventarioSis)
            End If
        Else
            _Err = oUbicacionProductoInventarioSis.Err
            _ErrorStr = oUbicacionProductoInventarioSis.ErrorStr
        End If

        ' Termina clase
        oUbicacionProductoInventarioSis = Nothing
        ' Termina DataSet
        If Not dsInventario Is Nothing Then
            ' The DataSet is disposed first. The DataTable reference was taken from it and is
            ' released afterwards.
            dsInventario.Dispose()
            dsInventario = Nothing
        End If
        ' Termina DataTable
        If Not dtInventario Is Nothing Then
            dtInventario.Dispose()
            dtInventario = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as the system-row loader, but reads the counted
    ''' UbicacionProductoInventario data. The box and unit columns go into _CajasXConjunto and
    ''' _UnidadesXCaja, and Selecciona takes a single argument.
    ''' </summary>
    Private Sub _DatosListaUbicacionProductoInventario(ByRef ArregloUbicacionProductoInventario() As UbicacionProductoInventario)
        ' Si regresa un arreglo esta lleno de datos, si no, no hay datos
        ' Se agrega un registro al arreglo por cada registro en la tabla
        ' de UbicacionProductoInventario. IDProducto = "NOPRODUCTO" si no hay datos
        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class
        Dim dsInventario As DataSet
        Dim dtInventario As DataTable
        Dim lIndice As Integer

        ' Inicia valores
        lIndice = 0

        ' Pasa parametros de entrada
        oUbicacionProductoInventario.IDBodega = IDBodega
        oUbicacionProductoInventario.IDUbicacion = IDUbicacion
        ' Uses the same location, state 10 filter and ascending company/product order as the
        ' system-row loader, so both arrays come back in the same key order.
        oUbicacionProductoInventario.IDEstadoInventario = 10
        oUbicacionProductoInventario.CampoOrdena = "UPI.IDCompania, UPI.IDProducto"
        oUbicacionProductoInventario.TipoOrdena = "ASC"

        ' Busca datos
        dsInventario = oUbicacionProductoInventario.Selecciona(UbicacionProductoInventario_Class.OpcionConsulta.PorUbicacionEstadoInventario)

        ' Analiza resultados
        If oUbicacionProductoInventario.Err = False Then
            dtInventario = dsInventario.Tables(0)

            ' Si hay renglones regresa datos
            If dtInventario.Rows.Count > 0 Then
                ' Inicia arreglo
                ReDim ArregloUbicacionProductoInventario(0)
                ' Recorre renglones del dt
                For Each drRenglon As DataRow In dtInventario.Rows
                    ' Pasa datos del dt a la clase
                    oUbicacionProductoInventario.IDProducto = dtInventario.Rows(lIndice).Item("IDProducto")
                    oUbicacionProductoInventario.Cantidad = dtInventario.Rows(lIndice).Item("Cantidad")
                    oUbicacionProductoInventario.FechaCaducidad = IIf(dtInventario.Rows(lIndice).IsNull("FechaCaducidad"), Nothing, dtInventario.Rows(lIndice).Item("FechaCaducidad"))
                    oUbicacionProductoInventario.LoteFabricante = IIf(dtInventario.Rows(lIndice).IsNull("LoteFabricante"), Nothing, dtInventario.Rows(lIndice).Item("LoteFabricante"))
                    oUbicacionProductoInventario.LoteProveedor = IIf(dtInventario.Rows(lIndice).IsNull("LoteProveedor"), Nothing, dtInventario.Rows(lIndice).Item("LoteProveedor"))
                    oUbicacionProductoInventario._CajasXConjunto = IIf(dtInventario.Rows(lIndice).IsNull("CajaXConjunto"), Nothing, dtInventario.Rows(lIndice).Item("CajaXConjunto"))
                    oUbicacionProductoInventario._UnidadesXCaja = IIf(dtInventario.Rows(lIndice).IsNull("UnidadXCaja"), Nothing, dtInventario.Rows(lIndice).Item("UnidadXCaja"))
                    ' Asigna datos a estructura Carga
                    ReDim Preserve ArregloUbicacionProductoInventario(lIndice)
                    ArregloUbicacionProductoInventario(lIndice).Reinicia()
                    ArregloUbicacionProductoInventario(lIndice).AsignaDeClase(oUbicacionProductoInventario)
                    ' Incrementa indice
                    lIndice = lIndice + 1
                Next
            Else
                oUbicacionProductoInventario.IDProducto = "NOPRODUCTO"
                oUbicacionProductoInventario.Cantidad = 0
                ' Asigna datos a estructura Ubicacion
                ReDim Preserve ArregloUbicacionProductoInventario(lIndice)
                ArregloUbicacionProductoInventario(lIndice).Reinicia()
                ArregloUbicacionProductoInventario(lIndice).AsignaDeClase(oUbicacionProductoInventario)
            End If
        Else
            _Err = oUbicacionProductoInventario.Err
            _ErrorStr = oUbicacionProductoInventario.ErrorStr
        End If

        ' Termina clase
        oUbicacionProductoInventario = Nothing
        ' Termina DataSet
        If Not dsInventario Is Nothing Then
            dsInventario.Dispose()
            dsInventario = Nothing
        End If
        ' Termina DataTable
        If Not dtInventario Is Nothing Then
            dtInventario.Dispose()
            dtInventario = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads the location's inventory header on TransaccionDB.cmd and returns True unless its state
    ''' is 12, so TransaccionDB must be assigned before the call. On success it clears _Err and
    ''' _ErrorStr, which erases any earlier error. On failure it returns False with _Err set, and
    ''' callers test _Err before trusting the result.
    ''' </summary>
    Private Function _DatosUbicacionInventario() As Boolean
        ' Regresa cierto si esta en inventario, falso si no
        Dim oUbicacionInventario As New UbicacionInventario_Class
        Dim bRegreso As Boolean

        bRegreso = False

        ' Pasa parámetros de entrada
        oUbicacionInventario.Comando = TransaccionDB.cmd
        oUbicacionInventario.IDBodega = IDBodega
        oUbicacionInventario.IDUbicacion = IDUbicacion

        ' Busca datos
        oUbicacionInventario.SeleccionaProceso()

        If oUbicacionInventario.Err = False Then
            ' Asigna errores
            _Err = False
            _ErrorStr = Nothing

            ' Example: a header in state 10 returns True and the close proceeds. A header in state
            ' 12 returns False, so callers change nothing.
            If oUbicacionInventario.IDEstadoInventario <> 12 Then
                bRegreso = True
            Else
                bRegreso = False
            End If
        Else
            _Err = oUbicacionInventario.Err
            _ErrorStr = oUbicacionInventario.ErrorStr
        End If

        ' Termina clase
        oUbicacionInventario = Nothing
        Return bRegreso
    End Function
    ''' <summary>
    ''' Runs the whole-location close. Each step runs only while _Err stays False, in this order:
    ''' header check, counted load, system load, the two cross-walks, updates on both row tables,
    ''' location state, then lock.
    ''' </summary>
    Private Sub _CierreInventarioCiclicoPorUbicacion(ByVal bUnaUbicacion As Boolean)
        ' bUnaUbicacion = Cierto si se cierra por Ubicacion
        '               = Falso si se cierra por Bodega
        Dim ArregloUbicacionProductoInventario() As UbicacionProductoInventario
        Dim ArregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis

        Dim bEsPropia As Boolean = False

        ' Opens the transaction on every call, unlike the parameterless overload, which opens it
        ' only when InicioTransaccion is "SI".
        TransaccionDB = TipoTransaccionDB("strConnSQL")

        bEsPropia = _DatosUbicacionInventario()

        ' When the location is already in state 12 nothing is changed, yet _Procesa and the
        ' interface sends below still run.
        If _Err = False Then
            ' Si es propia continua en otro caso regresa y no hace nada
            If bEsPropia = True Then
                ' Busca datos de la ubicacion en inventario
                Call _DatosListaUbicacionProductoInventario(ArregloUbicacionProductoInventario)

                If _Err = False Then
                    Call _DatosListaUbicacionProductoInventarioSis(ArregloUbicacionProductoInventarioSis)

                    If _Err = False Then
                        ' Each Recorre routine receives both arrays, with their roles swapped in
                        ' the second call. Both arrays hold at least one element here, because
                        ' each loader yields one on any successful query.
                        Call _RecorreUbicacionProductoInventario(ArregloUbicacionProductoInventario, ArregloUbicacionProductoInventarioSis)

                        If _Err = False Then
                            Call _RecorreUbicacionProductoInventarioSis(ArregloUbicacionProductoInventarioSis, ArregloUbicacionProductoInventario)

                            If _Err = False Then
                                ' These updates take a Boolean argument. The parameterless
                                ' versions in this file set state 12 for a single product key
                                ' only.
                                Call _ModificaUbicacionProductoInventario(True)

                                If _Err = False Then
                                    Call _ModificaUbicacionProductoInventarioSis(True)

                                    If _Err = False Then
                                        ' The location header update receives IDUbicacion
                                        ' explicitly. The lock step runs last and only after every
                                        ' earlier step succeeded.
                                        Call _ModificaEstadoUbicacionInventario(IDUbicacion)

                                        If _Err = False Then
                                            Call _ModificaBloqueoUbicacion()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' _Procesa runs whether the chain above finished, failed or was skipped.
        Call _Procesa()

        Dim sMINT As String = ""

        ' The For upper bound is evaluated once, so the loop pops exactly as many IDs as were
        ' queued when it began. Empty IDs are popped but not sent; for example, three queued IDs
        ' with one empty give two interface calls.
        For i As Integer = 0 To _PilaIDMovimientosInterno.Count - 1
            sMINT = _PilaIDMovimientosInterno.Pop()
            If sMINT.Length > 0 Then
                InterfazDocumentoMovimientoInterno(sMINT)
            End If

        Next i

        ' Ingreso document IDs are popped until the collection is empty, and each is passed to
        ' InterfazDocumentoIngreso.
        While _pilaDocumentosIngresos.Count > 0
            InterfazDocumentoIngreso(_pilaDocumentosIngresos.Pop())
        End While

    End Sub

    ''' <summary>
    ''' Variant driven by the InicioTransaccion and FinTransaccion flags. The transaction is opened
    ''' only on a "SI" start, and work and settlement happen in separate calls.
    ''' </summary>
    Private Sub _CierreInventarioCiclicoPorUbicacion()
        Dim ArregloUbicacionProductoInventario() As UbicacionProductoInventario
        Dim ArregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis

        Dim bEsPropia As Boolean = False

        ' Without "SI" the existing TransaccionDB is reused, so an earlier call must already have
        ' opened it.
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")

        End If

        bEsPropia = _DatosUbicacionInventario()

        ' Changes are made only while FinTransaccion is "NO". A call with "SI" only checks the
        ' header and then reaches _Procesa below.
        If _Err = False Then
            ' Si es propia continua en otro caso regresa y no hace nada
            If bEsPropia = True AndAlso FinTransaccion = "NO" Then
                ' Busca datos de la ubicacion en inventario
                Call _DatosListaUbicacionProductoInventario(ArregloUbicacionProductoInventario)

                If _Err = False Then
                    Call _DatosListaUbicacionProductoInventarioSis(ArregloUbicacionProductoInventarioSis)

                    If _Err = False Then
                        Call _RecorreUbicacionProductoInventario(ArregloUbicacionProductoInventario, ArregloUbicacionProductoInventarioSis)

                        If _Err = False Then
                            Call _RecorreUbicacionProductoInventarioSis(ArregloUbicacionProductoInventarioSis, ArregloUbicacionProductoInventario)

                            If _Err = False Then
                                Call _ModificaUbicacionProductoInventario(True)

                                If _Err = False Then
                                    Call _ModificaUbicacionProductoInventarioSis(True)

                                    If _Err = False Then
                                        Call _ModificaEstadoUbicacionInventario(IDUbicacion)

                                        If _Err = False Then
                                            Call _ModificaBloqueoUbicacion()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' _Procesa
        If FinTransaccion = "SI" Then
            ' This path calls _Procesa but does not send the queued movement or ingreso documents
            ' the way the other closing routines do.
            Call _Procesa()
            Exit Sub
        Else
            ' When FinTransaccion is not "SI", a failure rolls back. A success leaves the
            ' transaction open, with no _Procesa call here.
            If _Err Then
                Call _Rollback()
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Fills two counts for the current location from the system rows: all rows, and rows in state
    ''' 12. The second query reuses the same object after setting IDEstadoInventario, and both run
    ''' on the transaction command. If the first count fails, the second ByRef value is left as the
    ''' caller passed it.
    ''' </summary>
    Private Sub _CuentaUbicacionProductoInventarioSis(ByRef EnUbicacionProductoInventarioSis As Long, ByRef EnUnEstadoUbicacionProductoInventarioSis As Long)
        ' Regresa el total de IDProducto diferentes que hay en el Almacen en particular y
        ' el Estado de Inventario en particular
        Dim oUbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class

        ' Pasa parametros de entrada
        oUbicacionProductoInventarioSis.Comando = TransaccionDB.cmd
        oUbicacionProductoInventarioSis.IDBodega = IDBodega
        oUbicacionProductoInventarioSis.IDUbicacion = IDUbicacion

        ' Busca datos en todas las ubicaciones
        EnUbicacionProductoInventarioSis = oUbicacionProductoInventarioSis.CuentaPorCondicion(UbicacionProductoInventarioSis_Class.OpcionCuenta.PorUbicacion)

        If oUbicacionProductoInventarioSis.Err = False Then
            oUbicacionProductoInventarioSis.IDEstadoInventario = 12
            EnUnEstadoUbicacionProductoInventarioSis = oUbicacionProductoInventarioSis.CuentaPorCondicion(UbicacionProductoInventarioSis_Class.OpcionCuenta.PorUbicacionEstadoInventario)

            If oUbicacionProductoInventarioSis.Err = False Then
                ' Asigna errores
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oUbicacionProductoInventarioSis.Err
                _ErrorStr = oUbicacionProductoInventarioSis.ErrorStr
            End If
        Else
            _Err = oUbicacionProductoInventarioSis.Err
            _ErrorStr = oUbicacionProductoInventarioSis.ErrorStr
        End If

        ' Termina clase
        oUbicacionProductoInventarioSis = Nothing
    End Sub

    ''' <summary>
    ''' Takes the same two counts as the system-row version, but from the counted rows.
    ''' </summary>
    Private Sub _CuentaUbicacionProductoInventario(ByRef EnUbicacionProductoInventario As Long, ByRef EnUnEstadoUbicacionProductoInventario As Long)
        ' Regresa el total de IDProducto diferentes que hay en el Almacen en particular y
        ' el Estado de Inventario en particular
        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class

        ' Pasa parametros de entrada
        oUbicacionProductoInventario.Comando = TransaccionDB.cmd
        oUbicacionProductoInventario.IDBodega = IDBodega
        oUbicacionProductoInventario.IDUbicacion = IDUbicacion

        ' Busca datos en todas las ubicaciones
        EnUbicacionProductoInventario = oUbicacionProductoInventario.CuentaPorCondicion(UbicacionProductoInventario_Class.OpcionCuenta.PorUbicacion)

        If oUbicacionProductoInventario.Err = False Then
            oUbicacionProductoInventario.IDEstadoInventario = 12
            EnUnEstadoUbicacionProductoInventario = oUbicacionProductoInventario.CuentaPorCondicion(UbicacionProductoInventario_Class.OpcionCuenta.PorUbicacionEstadoInventario)

            If oUbicacionProductoInventario.Err = False Then
                ' Asigna errores
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oUbicacionProductoInventario.Err
                _ErrorStr = oUbicacionProductoInventario.ErrorStr
            End If
        Else
            _Err = oUbicacionProductoInventario.Err
            _ErrorStr = oUbicacionProductoInventario.ErrorStr
        End If

        ' Termina clase
        oUbicacionProductoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Adds the counted and system totals and the two state-12 totals, then returns True only when
    ''' the sums match. Since each state-12 count can't exceed its table's total, a match means
    ''' every row of both tables is in state 12. Example: 3 counted rows with 2 done plus 2 system
    ''' rows with 2 done gives 5 against 4, False; after the last counted row is updated it is 5
    ''' against 5, True. An empty location gives 0 against 0, True.
    ''' </summary>
    Private Function _RevisaUbicacionProductoInventario() As Boolean
        ' Regresa cierto si terminaron de revisarse todos los
        ' productos en la ubicacion para esta auditoria
        ' Regresa falso si falta algun producto por revisar
        Dim lEnUbicacionProductoInventario As Long
        Dim lEnUnEstadoUbicacionProductoInventario As Long
        Dim lEnUbicacionProductoInventarioSis As Long
        Dim lEnUnEstadoUbicacionProductoInventarioSis As Long
        Dim bTermino As Boolean = False

        ' Carga el total de prodcutos que hay en la ubicacion
        Call _CuentaUbicacionProductoInventario(lEnUbicacionProductoInventario, lEnUnEstadoUbicacionProductoInventario)

        If _Err = False Then
            Call _CuentaUbicacionProductoInventarioSis(lEnUbicacionProductoInventarioSis, lEnUnEstadoUbicacionProductoInventarioSis)

            If _Err = False Then
                lEnUbicacionProductoInventario = lEnUbicacionProductoInventario + lEnUbicacionProductoInventarioSis
                lEnUnEstadoUbicacionProductoInventario = lEnUnEstadoUbicacionProductoInventario + lEnUnEstadoUbicacionProductoInventarioSis

                If lEnUbicacionProductoInventario = lEnUnEstadoUbicacionProductoInventario Then
                    bTermino = True
                Else
                    ' A mismatch only means rows are still pending, so it is not treated as an
                    ' error. A count failure, by contrast, leaves _Err set and returns False.
                    _Err = False
                    _ErrorStr = Nothing
                End If
            End If
        End If

        Return bTermino

    End Function

    ''' <summary>
    ''' Sets the system row keyed by company, product, lots and expiry to state 12, on the
    ''' transaction command. The key uses LoteFabricanteAux, LoteProveedorAux and FechaCaducidadAux,
    ''' not the LoteFabricante, LoteProveedor and FechaCaducidad fields the row readers below use.
    ''' </summary>
    Private Sub _ModificaUbicacionProductoInventarioSis()
        ' Modifica la información de la ubicación
        Dim oUbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class

        ' Pasa parametros de entrada

        oUbicacionProductoInventarioSis.Comando = TransaccionDB.cmd
        oUbicacionProductoInventarioSis.IDBodega = IDBodega
        oUbicacionProductoInventarioSis.IDUbicacion = IDUbicacion
        oUbicacionProductoInventarioSis.IDCompania = IDCompania
        oUbicacionProductoInventarioSis.IDProducto = IDProducto
        oUbicacionProductoInventarioSis.IDEstadoInventario = 12
        oUbicacionProductoInventarioSis.LoteFabricante = LoteFabricanteAux
        oUbicacionProductoInventarioSis.LoteProveedor = LoteProveedorAux
        oUbicacionProductoInventarioSis.FechaCaducidad = FechaCaducidadAux

        oUbicacionProductoInventarioSis.Modifica(UbicacionProductoInventarioSis_Class.TipoModificacion.EstadoInvPorLlave)

        If oUbicacionProductoInventarioSis.Err = False Then
            ' Asigna errores
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicacionProductoInventarioSis.Err
            _ErrorStr = oUbicacionProductoInventarioSis.ErrorStr
        End If

        ' Termina clase
        oUbicacionProductoInventarioSis = Nothing
    End Sub

    ''' <summary>
    ''' Counted-row twin of the method above, with the same key and the same target state 12. Every
    ''' per-product action calls this one first and the system version second.
    ''' </summary>
    Private Sub _ModificaUbicacionProductoInventario()
        ' Modifica la información de la ubicación

        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class

        ' Pasa parametros de entrada

        oUbicacionProductoInventario.Comando = TransaccionDB.cmd
        oUbicacionProductoInventario.IDBodega = IDBodega
        oUbicacionProductoInventario.IDUbicacion = IDUbicacion
        oUbicacionProductoInventario.IDCompania = IDCompania
        oUbicacionProductoInventario.IDProducto = IDProducto
        oUbicacionProductoInventario.IDEstadoInventario = 12
        oUbicacionProductoInventario.LoteFabricante = LoteFabricanteAux
        oUbicacionProductoInventario.LoteProveedor = LoteProveedorAux
        oUbicacionProductoInventario.FechaCaducidad = FechaCaducidadAux

        oUbicacionProductoInventario.Modifica(UbicacionProductoInventario_Class.TipoModificacion.EstadoInvPorLlave)

        If oUbicacionProductoInventario.Err = False Then
            ' Asigna errores
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicacionProductoInventario.Err
            _ErrorStr = oUbicacionProductoInventario.ErrorStr
        End If

        ' Termina clase
        oUbicacionProductoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Reads the single system row matching the current company, product, lots and expiry into
    ''' element 0. On error the array is not touched, and the Controla routines read element 0 only
    ''' when _Err is False.
    ''' </summary>
    Private Sub _DatosUbicacionProductoInventarioSis(ByRef ArregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis)
        Dim oUbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class

        ' Pasa parametros de entrada
        oUbicacionProductoInventarioSis.IDBodega = IDBodega
        oUbicacionProductoInventarioSis.IDUbicacion = IDUbicacion
        oUbicacionProductoInventarioSis.IDCompania = IDCompania
        oUbicacionProductoInventarioSis.IDProducto = IDProducto
        oUbicacionProductoInventarioSis.LoteFabricante = LoteFabricante
        oUbicacionProductoInventarioSis.LoteProveedor = LoteProveedor
        oUbicacionProductoInventarioSis.FechaCaducidad = FechaCaducidad

        ' Busca datos
        oUbicacionProductoInventarioSis.SeleccionaProceso()
        If oUbicacionProductoInventarioSis.Err = False Then
            ' ReDim Preserve to bound 0 always leaves exactly one element, which Reinicia then
            ' clears before the copy.
            ReDim Preserve ArregloUbicacionProductoInventarioSis(0)
            ArregloUbicacionProductoInventarioSis(0).Reinicia()
            ArregloUbicacionProductoInventarioSis(0).AsignaDeClase(oUbicacionProductoInventarioSis)
        Else
            _Err = oUbicacionProductoInventarioSis.Err
            _ErrorStr = oUbicacionProductoInventarioSis.ErrorStr
        End If
        ' Termina clase
        oUbicacionProductoInventarioSis = Nothing
    End Sub



    ''' <summary>
    ''' Counted-row twin of the reader above. AgrupaLotProvLotFabFecCad is set to 1 only in this
    ''' reader.
    ''' </summary>
    Private Sub _DatosUbicacionProductoInventario(ByRef ArregloUbicacionProductoInventario() As UbicacionProductoInventario)

        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class

        ' Pasa parametros de entrada
        oUbicacionProductoInventario.IDBodega = IDBodega
        oUbicacionProductoInventario.IDUbicacion = IDUbicacion
        oUbicacionProductoInventario.IDCompania = IDCompania
        oUbicacionProductoInventario.IDProducto = IDProducto
        oUbicacionProductoInventario.LoteFabricante = LoteFabricante
        oUbicacionProductoInventario.LoteProveedor = LoteProveedor
        oUbicacionProductoInventario.FechaCaducidad = FechaCaducidad
        oUbicacionProductoInventario.AgrupaLotProvLotFabFecCad = 1

        ' Busca datos
        oUbicacionProductoInventario.SeleccionaProceso()
        If oUbicacionProductoInventario.Err = False Then
            ReDim Preserve ArregloUbicacionProductoInventario(0)
            ArregloUbicacionProductoInventario(0).Reinicia()
            ArregloUbicacionProductoInventario(0).AsignaDeClase(oUbicacionProductoInventario)
        Else
            _Err = oUbicacionProductoInventario.Err
            _ErrorStr = oUbicacionProductoInventario.ErrorStr
        End If

        ' Termina clase
        oUbicacionProductoInventario = Nothing

    End Sub

    ''' <summary>
    ''' Per-product action 4: adds an ingreso document, builds a set from the counted row, marks
    ''' both rows in state 12, and closes the location once _RevisaUbicacionProductoInventario
    ''' reports every row done.
    ''' </summary>
    Private Sub ControlaCreacionPallet()
        Dim arregloUbicacionProductoInventario() As UbicacionProductoInventario
        Dim bTermino As Boolean = False

        'Pasa parametros de entrada
        Call _DatosUbicacionProductoInventario(arregloUbicacionProductoInventario)
        If _Err = False Then
            _AgregaDocumentoIngreso()

            If Err = False Then
                ' Detail numbering is set to 1 right after the ingreso document is added and
                ' before the set is created.
                _IDDetalleIngreso = 1
                ' The quantity is the class's own Cantidad field. Only the expiry is taken from
                ' the counted row read above.
                Call _CreaConjuntoCierreInventarioCiclico(Cantidad, arregloUbicacionProductoInventario(0).FechaCaducidad)

                If _Err = False Then
                    Call _ModificaUbicacionProductoInventario()
                    If _Err = False Then
                        Call _ModificaUbicacionProductoInventarioSis()
                        If _Err = False Then
                            ' While rows remain outside state 12, bTermino is False and the
                            ' location stays open without any error.
                            bTermino = _RevisaUbicacionProductoInventario()
                            If _Err = False Then
                                If bTermino = True Then
                                    Call _ModificaEstadoUbicacionInventario(IDUbicacion)
                                    If _Err = False Then
                                        Call _ModificaBloqueoUbicacion()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Per-product action 3: reads the counted and system rows for the product key. It then passes
    ''' both quantities, the counted expiry and the current lots to
    ''' _AjustaConjuntoCierreInventarioCiclico before the mark-and-close chain.
    ''' </summary>
    Private Sub ControlaAjusteMas()
        Dim arregloUbicacionProductoInventario() As UbicacionProductoInventario
        Dim arregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis

        Dim bTermino As Boolean = False

        ' Quantities are held as Double, so fractional amounts reach the adjust helper unrounded.
        Dim lCantidadConjunto As Double
        Dim lCantidadConjuntoSis As Double
        Dim dFechaCaducidadConjunto As Date
        Dim dFechaCaducidadConjuntoAux As Date
        'Pasa parametros de entrada
        Call _DatosUbicacionProductoInventario(arregloUbicacionProductoInventario)
        If _Err = False Then
            Call _DatosUbicacionProductoInventarioSis(arregloUbicacionProductoInventarioSis)
            If _Err = False Then
                lCantidadConjunto = arregloUbicacionProductoInventario(0).Cantidad
                lCantidadConjuntoSis = arregloUbicacionProductoInventarioSis(0).Cantidad
                dFechaCaducidadConjunto = arregloUbicacionProductoInventario(0).FechaCaducidad
                dFechaCaducidadConjuntoAux = arregloUbicacionProductoInventarioSis(0).FechaCaducidad
                Call _AjustaConjuntoCierreInventarioCiclico(lCantidadConjunto, lCantidadConjuntoSis, dFechaCaducidadConjunto, LoteFabricante, LoteProveedor)

                If _Err = False Then
                    Call _ModificaUbicacionProductoInventario()
                    If _Err = False Then
                        Call _ModificaUbicacionProductoInventarioSis()
                        If _Err = False Then
                            bTermino = _RevisaUbicacionProductoInventario()
                            If _Err = False Then
                                If bTermino = True Then
                                    Call _ModificaEstadoUbicacionInventario(IDUbicacion)
                                    If _Err = False Then
                                        Call _ModificaBloqueoUbicacion()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Per-product action 2: runs the zero-set adjustment without reading any rows, then the same
    ''' mark-and-close chain as the other actions.
    ''' </summary>
    Private Sub ControlaAjusteCero()
        Dim bTermino As Boolean = False

        _AjustaConjuntoCeroCierreInventarioCiclico()

        If Err = False Then

            Call _ModificaUbicacionProductoInventario()
            If _Err = False Then
                Call _ModificaUbicacionProductoInventarioSis()
                If _Err = False Then
                    bTermino = _RevisaUbicacionProductoInventario()
                    If _Err = False Then
                        If bTermino = True Then
                            Call _ModificaEstadoUbicacionInventario(IDUbicacion)
                            If _Err = False Then
                                Call _ModificaBloqueoUbicacion()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Per-product action 1: performs the same reads, the same adjust call and the same chain as
    ''' ControlaAjusteMas, line for line.
    ''' </summary>
    Private Sub ControlaAjusteMenos()
        Dim arregloUbicacionProductoInventario() As UbicacionProductoInventario
        Dim arregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis

        Dim bTermino As Boolean = False

        Dim lCantidadConjunto As Double
        Dim lCantidadConjuntoSis As Double
        Dim dFechaCaducidadConjunto As Date
        Dim dFechaCaducidadConjuntoAux As Date
        'Pasa parametros de entrada
        Call _DatosUbicacionProductoInventario(arregloUbicacionProductoInventario)
        If _Err = False Then
            Call _DatosUbicacionProductoInventarioSis(arregloUbicacionProductoInventarioSis)
            If _Err = False Then
                lCantidadConjunto = arregloUbicacionProductoInventario(0).Cantidad
                lCantidadConjuntoSis = arregloUbicacionProductoInventarioSis(0).Cantidad
                dFechaCaducidadConjunto = arregloUbicacionProductoInventario(0).FechaCaducidad
                dFechaCaducidadConjuntoAux = arregloUbicacionProductoInventarioSis(0).FechaCaducidad
                Call _AjustaConjuntoCierreInventarioCiclico(lCantidadConjunto, lCantidadConjuntoSis, dFechaCaducidadConjunto, LoteFabricante, LoteProveedor)

                If _Err = False Then
                    Call _ModificaUbicacionProductoInventario()
                    If _Err = False Then
                        Call _ModificaUbicacionProductoInventarioSis()
                        If _Err = False Then
                            bTermino = _RevisaUbicacionProductoInventario()
                            If _Err = False Then
                                If bTermino = True Then
                                    Call _ModificaEstadoUbicacionInventario(IDUbicacion)
                                    If _Err = False Then
                                        Call _ModificaBloqueoUbicacion()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Per-product action 0: no stock change. It only marks both rows in state 12 and closes the
    ''' location once every row is done.
    ''' </summary>
    Private Sub ControlaNingunaAccion()
        Dim bTermino As Boolean = False
        Call _ModificaUbicacionProductoInventario()
        If _Err = False Then
            Call _ModificaUbicacionProductoInventarioSis()
            If _Err = False Then
                bTermino = _RevisaUbicacionProductoInventario()
                If _Err = False Then
                    If bTermino = True Then
                        Call _ModificaEstadoUbicacionInventario(IDUbicacion)
                        If _Err = False Then
                            Call _ModificaBloqueoUbicacion()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Per-product close: opens the transaction, checks the location header and dispatches on
    ''' TipoAccion, then always runs _Procesa and the interface sends. A TipoAccion outside 0 to 4
    ''' matches no case, so nothing changes but _Procesa still runs.
    ''' </summary>
    Private Sub _CierraInventarioCiclicoPorUbicacionProducto()
        ' Lo llama el dll del WMS
        Dim bEsPropia As Boolean = False

        TransaccionDB = TipoTransaccionDB("strConnSQL")

        bEsPropia = _DatosUbicacionInventario()

        If _Err = False Then

            ' Si es propia continua en otro caso regresa y no hace nada
            If bEsPropia Then
                Select Case TipoAccion
                    Case Is = 0
                        Call ControlaNingunaAccion()
                    Case Is = 1
                        Call ControlaAjusteMenos()
                    Case Is = 2
                        Call ControlaAjusteCero()
                    Case Is = 3
                        Call ControlaAjusteMas()
                    Case Is = 4
                        Call ControlaCreacionPallet()
                End Select
            End If
        End If

        Call _Procesa()

        Dim sMINT As String = ""

        ' Uses the same evaluate-once pop loop as the whole-location close, so only the IDs queued
        ' before the loop are sent.
        For i As Integer = 0 To _PilaIDMovimientosInterno.Count - 1
            sMINT = _PilaIDMovimientosInterno.Pop()
            If sMINT.Length > 0 Then
                InterfazDocumentoMovimientoInterno(sMINT)
            End If
        Next i

        ' The ingreso ID is sent only when it differs from its type's default value.
        ' ControlaCreacionPallet is the only action here that calls _AgregaDocumentoIngreso
        ' directly.
        If _IDDocumentoIngreso <> Nothing Then
            InterfazDocumentoIngreso(_IDDocumentoIngreso)
        End If

    End Sub

    ''' <summary>
    ''' Public entry for closing a whole location. It validates every argument, copies them into the
    ''' class fields the private helpers read, and then runs the close that opens its own
    ''' transaction.
    ''' </summary>
    Public Sub CierraInventarioCiclicoPorUbicacion(ByVal lIDBodega As Long, ByVal lIDCompania As Long,
                                                 ByVal sIDUsuario As String, ByVal iIDRol As Integer, ByVal iIDTipoIngreso As Integer, ByVal sIDOrigen As String, ByVal lIDUbicacion As Long)
        ' Inicia Error
        _Err = False
        _ErrorStr = Nothing

        ' Valida que vengan los parámetros indispensables
        If lIDBodega = 0 Then
            ' Every check runs even after one fails. With several values missing, _ErrorStr keeps
            ' the message of the last failing check; a missing IDBodega and IDUbicacion leave only
            ' "Falta el IDUbicacion".
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        ' Comparing an Integer with Nothing compares it with 0, so a role, tipo ingreso or
        ' ubicacion of 0 counts as missing. For the string arguments, an empty string also equals
        ' Nothing in this comparison.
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
        If lIDUbicacion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If

        ' When any argument is missing, no field or database row is written, and the caller reads
        ' the result from _Err and _ErrorStr.
        If _Err = False Then
            ' Pasa datos a rutinas que no son interface
            IDBodega = lIDBodega
            IDCompania = lIDCompania

            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDTipoIngreso = iIDTipoIngreso
            IDOrigen = sIDOrigen

            ' These fields must be set before the close, because every helper reads IDBodega,
            ' IDUbicacion and the other identifiers from them rather than from arguments.
            IDUbicacion = lIDUbicacion
            Observacion = "Creacion de conjunto por inventario ciclico"
            _CierreInventarioCiclicoPorUbicacion(True)
        End If
    End Sub

End Class
