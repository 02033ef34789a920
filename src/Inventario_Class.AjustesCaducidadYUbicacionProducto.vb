' Reconciles counted stock at one warehouse location against system stock when a cyclic inventory
' is closed, and writes the differences back as set-level (Conjunto) changes.
' _RecorreUbicacionProductoInventario walks the counted entries, finds each one's system entry,
' then either raises or lowers set quantities, fixes expiration dates, or opens an ingress
' document and creates a new set for stock the system does not know.
' _RecorreUbicacionProductoInventarioSis walks the system entries and zeroes any that were not
' counted. Every helper object is given Me.TransaccionDB.cmd, and errors are copied into the
' shared _Err/_ErrorStr pair, which the loops check before each next entry.
Imports System.Data.SqlClient

Partial Public Class Inventario_Class
    Inherits ErrorGenerica_Class

#Region "Metodos/Funciones privadas"

    ''' <summary>
    ''' Spreads a reduction of dCantidadAjuste across the sets that match product, location, lots,
    ''' expiry and box layout. Each set is either zeroed through _AjusteACero or partly reduced
    ''' through _AjusteAMenos until nothing is left to remove. Example: adjustment 7 over sets
    ''' holding 5 and 4 zeroes the first set (7-5 leaves 2), then takes 2 from the second, and the
    ''' remainder reaches 0.
    ''' </summary>
    Private Sub _AjustaConjuntoAMenosCierreInventarioCiclico(ByVal dCantidadAjuste As Double, ByVal cajasConjunto As Integer, ByVal unidadesCaja As Double, ByVal loteFabricante As String, ByVal loteProveedor As String)
        Dim dtSelectConjunto As DataTable
        Dim dsSelectConjunto As DataSet
        Dim oConjunto As New Conjunto_Class
        Dim drowConjunto As DataRow
        Dim IDX As Integer = 0

        ' Every helper object in this class is handed the transaction's command, so its reads and
        ' writes go through the same command as the rest of the closing.
        oConjunto.Comando = Me.TransaccionDB.cmd
        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto
        oConjunto.IDEstadoCalidad = Nothing
        oConjunto.LoteFabricante = loteFabricante
        oConjunto.LoteProveedor = loteProveedor
        oConjunto.FechaCaducidad = Me.FechaCaducidad
        oConjunto.CajaXConjunto = cajasConjunto
        oConjunto.UnidadXCaja = unidadesCaja

        ' Only sets without a pending movement are candidates, so stock that is already committed
        ' to another movement is never lowered by this adjustment.
        dsSelectConjunto = oConjunto.Selecciona(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)
        If Not oConjunto.Err Then
            dtSelectConjunto = dsSelectConjunto.Tables.Item(0)
            If dtSelectConjunto.Rows.Count > 0 Then
                For Each drowConjunto In dtSelectConjunto.Rows
                    ' IDX advances in step with the For Each, so Rows(IDX) is the same row as
                    ' drowConjunto.
                    oConjunto.IDConjunto = dtSelectConjunto.Rows(IDX).Item("IDConjunto")
                    oConjunto.Cantidad = dtSelectConjunto.Rows(IDX).Item("Cantidad")
                    ' Stops as soon as the whole amount has been taken, so later sets are left
                    ' untouched.
                    If dCantidadAjuste <= 0 Then Exit For
                    ' A set holding no more than the remainder is emptied completely. Otherwise
                    ' only the remainder is taken from it, which finishes the adjustment.
                    If oConjunto.Cantidad <= dCantidadAjuste Then
                        Me._AjusteACero(oConjunto.IDConjunto, oConjunto.Cantidad)
                        dCantidadAjuste -= oConjunto.Cantidad
                    Else
                        Me._AjusteAMenos(oConjunto.IDConjunto, dCantidadAjuste)
                        ' Subtracting the variable from itself sets the remainder to 0, so the
                        ' next pass leaves the loop.
                        dCantidadAjuste -= dCantidadAjuste
                    End If
                    ' _AjusteACero and _AjusteAMenos report through Me.Err, and the first failure
                    ' stops further changes to sets.
                    If Me.Err Then Exit For
                    IDX += 1
                Next
            Else
                ' Finding no matching sets is not treated as an error. The reduction simply does
                ' nothing.
                Me._Err = False
                Me._ErrorStr = Nothing
            End If
        Else
            Me._Err = oConjunto.Err
            Me._ErrorStr = oConjunto.ErrorStr
        End If
        oConjunto = Nothing
        ' When Selecciona fails, dtSelectConjunto is never assigned and keeps its default of
        ' Nothing, which is why both objects are checked before Dispose.
        If Not IsNothing(dsSelectConjunto) Then
            dsSelectConjunto.Dispose()
            dsSelectConjunto = Nothing
        End If

        If Not IsNothing(dtSelectConjunto) Then
            dtSelectConjunto.Dispose()
            dtSelectConjunto = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Gives every matching set at this location the new expiration date. Each set is reloaded by
    ''' key and saved with Modifica, one at a time, stopping at the first failure.
    ''' </summary>
    Private Sub _AjustaFechaCaducidadCierreInventarioCiclicoPorUbicacion(ByVal dtFechaCaducidad As Date)
        Dim oConjunto As New Conjunto_Class
        Dim dsSelectConjunto As DataSet
        Dim dtSelectConjunto As DataTable
        Dim drowConjunto As DataRow
        Dim IDX As Integer = 0

        oConjunto.Comando = Me.TransaccionDB.cmd
        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto
        ' The select in this overload receives the new date as its FechaCaducidad value. The other
        ' overload sets lots and box layout instead.
        oConjunto.FechaCaducidad = dtFechaCaducidad
        oConjunto.IDEstadoCalidad = Nothing
        dsSelectConjunto = oConjunto.Selecciona(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)
        If Not oConjunto.Err Then
            dtSelectConjunto = dsSelectConjunto.Tables.Item(0)
            If dtSelectConjunto.Rows.Count > 0 Then
                For Each drowConjunto In dtSelectConjunto.Rows
                    oConjunto.IDConjunto = dtSelectConjunto.Rows(IDX).Item("IDConjunto")
                    ' Reloads the set by its IDConjunto before changing FechaCaducidad, so
                    ' Modifica saves the loaded record with only the expiry replaced.
                    oConjunto.SeleccionaProceso(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If Not oConjunto.Err Then
                        oConjunto.FechaCaducidad = dtFechaCaducidad
                        oConjunto.Modifica()
                        If Not oConjunto.Err Then
                            Me._Err = False
                            Me._ErrorStr = Nothing
                        Else
                            Me._Err = oConjunto.Err
                            Me._ErrorStr = oConjunto.ErrorStr
                        End If
                    Else
                        Me._Err = oConjunto.Err
                        Me._ErrorStr = oConjunto.ErrorStr
                    End If
                    ' A failure in either the reload or Modifica leaves _Err set and ends the
                    ' loop. Sets that were already saved keep their new date.
                    If Me._Err Then Exit For
                    IDX += 1
                Next
            Else
                Me._Err = False
                Me._ErrorStr = Nothing
            End If
        Else
            Me._Err = oConjunto.Err
            Me._ErrorStr = oConjunto.ErrorStr
        End If
        oConjunto = Nothing
        If Not IsNothing(dsSelectConjunto) Then
            dsSelectConjunto.Dispose()
            dsSelectConjunto = Nothing
        End If

        If Not IsNothing(dtSelectConjunto) Then
            dtSelectConjunto.Dispose()
            dtSelectConjunto = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Box-layout variant of the expiry update. It selects sets by cajasConjunto, unidadesCaja and
    ''' the current Me lots rather than by date, then rewrites each set's FechaCaducidad the same
    ''' way.
    ''' </summary>
    Private Sub _AjustaFechaCaducidadCierreInventarioCiclicoPorUbicacion(ByVal dtFechaCaducidad As Date, ByVal cajasConjunto As Integer, ByVal unidadesCaja As Double)
        Dim oConjunto As New Conjunto_Class
        Dim dsSelectConjunto As DataSet
        Dim dtSelectConjunto As DataTable
        Dim drowConjunto As DataRow
        Dim IDX As Integer = 0

        oConjunto.Comando = Me.TransaccionDB.cmd
        oConjunto.IDBodega = Me.IDBodega
        oConjunto.IDUbicacion = Me.IDUbicacion
        oConjunto.IDCompania = Me.IDCompania
        oConjunto.IDProducto = Me.IDProducto
        oConjunto.IDEstadoCalidad = Nothing
        oConjunto.CajaXConjunto = cajasConjunto
        oConjunto.UnidadXCaja = unidadesCaja
        oConjunto.LoteProveedor = Me.LoteProveedor
        oConjunto.LoteFabricante = Me.LoteFabricante
        dsSelectConjunto = oConjunto.Selecciona(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)
        If Not oConjunto.Err Then
            dtSelectConjunto = dsSelectConjunto.Tables.Item(0)
            If dtSelectConjunto.Rows.Count > 0 Then
                For Each drowConjunto In dtSelectConjunto.Rows
                    oConjunto.IDConjunto = dtSelectConjunto.Rows(IDX).Item("IDConjunto")
                    oConjunto.SeleccionaProceso(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If Not oConjunto.Err Then
                        oConjunto.FechaCaducidad = dtFechaCaducidad
                        oConjunto.Modifica()
                        If Not oConjunto.Err Then
                            Me._Err = False
                            Me._ErrorStr = Nothing
                        Else
                            Me._Err = oConjunto.Err
                            Me._ErrorStr = oConjunto.ErrorStr
                        End If
                    Else
                        Me._Err = oConjunto.Err
                        Me._ErrorStr = oConjunto.ErrorStr
                    End If
                    If Me._Err Then Exit For
                    IDX += 1
                Next
            Else
                Me._Err = False
                Me._ErrorStr = Nothing
            End If
        Else
            Me._Err = oConjunto.Err
            Me._ErrorStr = oConjunto.ErrorStr
        End If
        oConjunto = Nothing
        If Not IsNothing(dsSelectConjunto) Then
            dsSelectConjunto.Dispose()
            dsSelectConjunto = Nothing
        End If

        If Not IsNothing(dtSelectConjunto) Then
            dtSelectConjunto.Dispose()
            dtSelectConjunto = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Chooses the direction of the adjustment from counted versus system quantity. Example:
    ''' counted 8 against system 10 lowers the sets by 2, while counted 12 against system 10 raises
    ''' them by 2. Equal quantities are filtered out by the caller, but if they arrive here they
    ''' take the raise branch with 0.
    ''' </summary>
    Private Sub _AjustaConjuntoCierreInventarioCiclico(ByVal dCantidad As Double, ByVal dCantidadSis As Double, ByVal dtFechaCaducidad As Date)
        Dim dCantidadAjuste As Double

        If dCantidad < dCantidadSis Then
            dCantidadAjuste = dCantidadSis - dCantidad
            Me._AjustaConjuntoAMenosCierreInventarioCiclico(dCantidadAjuste)
        Else
            dCantidadAjuste = dCantidad - dCantidadSis
            Me._AjustaConjuntoAMasCierreInventarioCiclico(dCantidadAjuste, dtFechaCaducidad)
        End If
    End Sub

    ''' <summary>
    ''' Same split as the basic overload, but the box layout is also passed down, so only sets with
    ''' that layout are affected.
    ''' </summary>
    Private Sub _AjustaConjuntoCierreInventarioCiclico(ByVal dCantidad As Double, ByVal dCantidadSis As Double, ByVal dtFechaCaducidad As Date, ByVal cajaConjunto As Integer, ByVal unidadesCaja As Double)
        Dim dCantidadAjuste As Double

        If dCantidad < dCantidadSis Then
            dCantidadAjuste = dCantidadSis - dCantidad
            Me._AjustaConjuntoAMenosCierreInventarioCiclico(dCantidadAjuste, cajaConjunto, unidadesCaja)
        Else
            dCantidadAjuste = dCantidad - dCantidadSis
            Me._AjustaConjuntoAMasCierreInventarioCiclico(dCantidadAjuste, dtFechaCaducidad, cajaConjunto, unidadesCaja)
        End If
    End Sub


    ''' <summary>
    ''' Lot-aware version of the split. Fabricante and proveedor lots narrow which sets are raised
    ''' or lowered.
    ''' </summary>
    Private Sub _AjustaConjuntoCierreInventarioCiclico(ByVal dCantidad As Double, ByVal dCantidadSis As Double, ByVal dtFechaCaducidad As Date, ByVal loteFabricante As String, ByVal loteProveedor As String)
        Dim dCantidadAjuste As Double

        If dCantidad < dCantidadSis Then
            dCantidadAjuste = dCantidadSis - dCantidad
            Me._AjustaConjuntoAMenosCierreInventarioCiclico(dCantidadAjuste, loteFabricante, loteProveedor)
        Else
            dCantidadAjuste = dCantidad - dCantidadSis
            Me._AjustaConjuntoAMasCierreInventarioCiclico(dCantidadAjuste, dtFechaCaducidad, loteFabricante, loteProveedor)
        End If
    End Sub


    ''' <summary>
    ''' Combines box layout and lots, for products that request both armado and lot or expiry
    ''' tracking.
    ''' </summary>
    Private Sub _AjustaConjuntoCierreInventarioCiclico(ByVal dCantidad As Double, ByVal dCantidadSis As Double, ByVal dtFechaCaducidad As Date, ByVal cajaConjunto As Integer, ByVal unidadesCaja As Double, ByVal loteFabricante As String, ByVal loteProveedor As String)
        Dim dCantidadAjuste As Double

        If dCantidad < dCantidadSis Then
            dCantidadAjuste = dCantidadSis - dCantidad
            Me._AjustaConjuntoAMenosCierreInventarioCiclico(dCantidadAjuste, cajaConjunto, unidadesCaja, loteFabricante, loteProveedor)
        Else
            dCantidadAjuste = dCantidad - dCantidadSis
            Me._AjustaConjuntoAMasCierreInventarioCiclico(dCantidadAjuste, dtFechaCaducidad, cajaConjunto, unidadesCaja, loteFabricante, loteProveedor)
        End If
    End Sub


    ''' <summary>
    ''' Updates expiry only when the counted date differs from the system date.
    ''' </summary>
    Private Sub _AjustaFechaCaducidadCierreInventarioCiclico(ByVal dtFechaCaducidad As Date, ByVal dtFechaCaducidadSis As Date)
        If DateTime.Compare(dtFechaCaducidad, dtFechaCaducidadSis) <> 0 Then
            ' A Date compared with Nothing is compared with DateTime.MinValue, so a counted entry
            ' that carries no date never overwrites the system date.
            If DateTime.Compare(dtFechaCaducidad, Nothing) <> 0 Then
                Me._AjustaFechaCaducidadCierreInventarioCiclicoPorUbicacion(dtFechaCaducidad)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same two date checks as the basic overload, but the update is limited to sets with the given
    ''' box layout.
    ''' </summary>
    Private Sub _AjustaFechaCaducidadCierreInventarioCiclico(ByVal dtFechaCaducidad As Date, ByVal dtFechaCaducidadSis As Date, ByVal cajasConjunto As Integer, ByVal unidadesCaja As Double)
        If DateTime.Compare(dtFechaCaducidad, dtFechaCaducidadSis) <> 0 Then
            If DateTime.Compare(dtFechaCaducidad, Nothing) <> 0 Then
                Me._AjustaFechaCaducidadCierreInventarioCiclicoPorUbicacion(dtFechaCaducidad, cajasConjunto, unidadesCaja)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Puts the location under the cyclic-inventory lock and reports the outcome in _Err/_ErrorStr.
    ''' </summary>
    Private Sub _ModificaBloqueoUbicacion()
        Dim oUbicacion As New Ubicacion_Class

        oUbicacion.Comando = Me.TransaccionDB.cmd
        oUbicacion.IDBodega = Me.IDBodega
        oUbicacion.IDUbicacion = Me.IDUbicacion
        oUbicacion.IDBloqueo = 1 'Inventario Ciclico
        oUbicacion.Modifica(Ubicacion_Class.TipoModificacion.Bloqueo)
        If Not oUbicacion.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = oUbicacion.Err
            Me._ErrorStr = oUbicacion.ErrorStr
        End If
        oUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Changes the inventory state of every system-side product record at this location in a single
    ''' Modifica call. bPorUbicacion does not affect what is sent.
    ''' </summary>
    Private Sub _ModificaUbicacionProductoInventarioSis(ByVal bPorUbicacion As Boolean)
        Dim oUbicacionProductoInvSis As New UbicacionProductoInventarioSis_Class

        oUbicacionProductoInvSis.Comando = Me.TransaccionDB.cmd
        oUbicacionProductoInvSis.IDBodega = Me.IDBodega
        oUbicacionProductoInvSis.IDUbicacion = Me.IDUbicacion
        oUbicacionProductoInvSis.IDEstadoInventario = 12 ' en proceso

        oUbicacionProductoInvSis.Modifica(UbicacionProductoInventarioSis_Class.TipoModificacion.EstadoInvPorUbicacion)
        If Not oUbicacionProductoInvSis.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = oUbicacionProductoInvSis.Err
            Me._ErrorStr = oUbicacionProductoInvSis.ErrorStr
        End If

        oUbicacionProductoInvSis = Nothing
    End Sub

    ''' <summary>
    ''' Counted-side counterpart of the state change. In addition to location, it sends the current
    ''' Me lots and expiry along with the new state.
    ''' </summary>
    Private Sub _ModificaUbicacionProductoInventario(ByVal bPorUbicacion As Boolean)
        Dim oUbicacionProductoInventario As New UbicacionProductoInventario_Class

        oUbicacionProductoInventario.Comando = Me.TransaccionDB.cmd
        oUbicacionProductoInventario.IDBodega = Me.IDBodega
        oUbicacionProductoInventario.IDUbicacion = Me.IDUbicacion
        oUbicacionProductoInventario.IDEstadoInventario = 12 ' en proceso
        oUbicacionProductoInventario.LoteFabricante = Me.LoteFabricante
        oUbicacionProductoInventario.LoteProveedor = Me.LoteProveedor
        oUbicacionProductoInventario.FechaCaducidad = Me.FechaCaducidad

        oUbicacionProductoInventario.Modifica(UbicacionProductoInventario_Class.TipoModificacion.EstadoInvPorUbicacion)
        If Not oUbicacionProductoInventario.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = oUbicacionProductoInventario.Err
            Me._ErrorStr = oUbicacionProductoInventario.ErrorStr
        End If

        oUbicacionProductoInventario = Nothing
    End Sub

    ''' <summary>
    ''' Linear search that reports whether a system entry, described by the current Me product, lots
    ''' and expiry, also appears among the counted entries.
    ''' </summary>
    Private Function _BuscaUbicacionProductoInventario(ByVal ArregloUbicacionProductoInventario() As UbicacionProductoInventario) As Boolean
        Dim contador As Integer
        Dim upperBound As Integer
        Dim boolEncontrado As Boolean = False
        ' The product's inventory configuration decides whether lots take part in the match. It is
        ' loaded once, before the loop.
        Dim oConfig As New ConfiguracionInventario_Class

        oConfig.IDProducto = Me.IDProducto
        oConfig.IDCompania = Me.IDCompania
        oConfig.IDTipoInventario = 2
        oConfig.SeleccionaProceso()

        contador = 0
        upperBound = ArregloUbicacionProductoInventario.GetUpperBound(0)
        While contador <= upperBound And Not boolEncontrado
            ' Lots that are Nothing become empty strings so that ToUpper cannot fail. Array
            ' elements are written in place, so the caller's array keeps the normalized values.
            ArregloUbicacionProductoInventario(contador).loteFabricante = IIf(ArregloUbicacionProductoInventario(contador).loteFabricante = Nothing, "", ArregloUbicacionProductoInventario(contador).loteFabricante)
            ArregloUbicacionProductoInventario(contador).loteProveedor = IIf(ArregloUbicacionProductoInventario(contador).loteProveedor = Nothing, "", ArregloUbicacionProductoInventario(contador).loteProveedor)
            Me.LoteProveedor = IIf(Me.LoteProveedor = Nothing, "", Me.LoteProveedor)
            Me.LoteFabricante = IIf(Me.LoteFabricante = Nothing, "", Me.LoteFabricante)
            ' Product is matched ignoring case. A lot is compared only when the configuration sets
            ' its flag to "SI". Expiry is always compared. Example: with SolicitaLoteFabricante
            ' "NO", entries that differ only in fabricante lot still match.
            If (System.String.Compare(IDProducto.ToUpper(), ArregloUbicacionProductoInventario(contador).IDProducto.ToUpper()) = 0 And (oConfig.SolicitaLoteFabricante <> "SI" Or String.Compare(Me.LoteFabricante.ToUpper, ArregloUbicacionProductoInventario(contador).loteFabricante.ToUpper) = 0) And (oConfig.SolicitaLoteProveedor <> "SI" Or String.Compare(Me.LoteProveedor.ToUpper, ArregloUbicacionProductoInventario(contador).loteProveedor.ToUpper) = 0) And String.Compare(Me.FechaCaducidad, ArregloUbicacionProductoInventario(contador).FechaCaducidad) = 0) Then
                boolEncontrado = True
                ' Setting contador to upperBound means the following increment ends the loop, on
                ' top of boolEncontrado.
                contador = upperBound
            End If
            contador += 1
        End While
        Return boolEncontrado
    End Function

    'busqueda de locacion e producto ciclica con armado 
    Private Function _BuscaUbicacionProductoInventario(ByVal ArregloUbicacionProductoInventario() As UbicacionProductoInventario, ByVal cajaConjunto As Integer, ByVal unidadCaja As Double) As Boolean
        Dim inferior As Integer
        Dim superior As Integer
        Dim indice As Integer
        Dim boolEncontrado As Boolean = False

        ' Binary search keyed on product (ignoring case), then cajasConjunto, then unidadesCaja.
        ' It returns correct results only when the counted array is sorted in that order. Lots and
        ' expiry are not compared.
        inferior = 0
        superior = ArregloUbicacionProductoInventario.GetUpperBound(0)
        While inferior <= superior And Not boolEncontrado
            ' The midpoint of the current window is the probe. The window shrinks past it on each
            ' mismatch until it is empty or a match is found.
            indice = CInt(Fix(inferior + superior) / 2)
            ' The box fields are only compared once the product matches. A product mismatch moves
            ' the window by product order alone.
            If String.Compare(Me.IDProducto.ToUpper(), ArregloUbicacionProductoInventario(indice).IDProducto.ToUpper()) = 0 Then
                If cajaConjunto = ArregloUbicacionProductoInventario(indice).cajasConjunto Then
                    If unidadCaja = ArregloUbicacionProductoInventario(indice).unidadesCaja Then
                        boolEncontrado = True
                    ElseIf unidadCaja > ArregloUbicacionProductoInventario(indice).unidadesCaja Then
                        inferior = indice + 1
                    Else
                        superior = indice - 1
                    End If
                ElseIf cajaConjunto > ArregloUbicacionProductoInventario(indice).cajasConjunto Then
                    inferior = indice + 1
                Else
                    superior = indice - 1
                End If
            Else
                If String.Compare(Me.IDProducto.ToUpper(), ArregloUbicacionProductoInventario(indice).IDProducto.ToUpper()) > 0 Then
                    inferior = indice + 1
                Else
                    superior = indice - 1
                End If
            End If
        End While
        Return boolEncontrado
    End Function


    ''' <summary>
    ''' Second pass of the closing. For each system entry without a counted counterpart, the set is
    ''' adjusted to zero, using the box-layout variant for products that request armado.
    ''' </summary>
    Private Sub _RecorreUbicacionProductoInventarioSis(ByVal ArregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis, ByVal ArregloUbicacionProductoInventario() As UbicacionProductoInventario)
        Dim indice As Integer = 0
        Dim indiceMax As Integer = ArregloUbicacionProductoInventarioSis.GetUpperBound(0)


        ' Stops at the first error from an earlier zeroing, leaving the remaining entries
        ' unprocessed.
        While indice <= indiceMax And Not Me._Err
            Me.IDProducto = ArregloUbicacionProductoInventarioSis(indice).IDProducto
            Me.LoteFabricante = ArregloUbicacionProductoInventarioSis(indice).loteFabricante
            Me.LoteProveedor = ArregloUbicacionProductoInventarioSis(indice).loteProveedor
            Me.FechaCaducidad = ArregloUbicacionProductoInventarioSis(indice).FechaCaducidad
            Dim caja As Integer = ArregloUbicacionProductoInventarioSis(indice).cajasConjunto
            Dim unidadCaja As Double = ArregloUbicacionProductoInventarioSis(indice).unidadesCaja
            ' An IDProducto of "NOPRODUCTO" ends the walk, so entries after it are never examined.
            If Me.IDProducto = "NOPRODUCTO" Then Exit While

            ' Each entry's configuration decides which search is used: the binary search on box
            ' layout or the linear search on lots and expiry.
            If Me._CompruebaSolicitudArmado() Then
                If Me._BuscaUbicacionProductoInventario(ArregloUbicacionProductoInventario, caja, unidadCaja) Then
                    Me._Err = False
                    Me._ErrorStr = Nothing
                Else
                    ' The zeroing helper reads the Me fields set at the top of this iteration to
                    ' identify the product, lots and expiry.
                    Me._AjustaConjuntoCeroCierreInventarioCiclico(caja, unidadCaja) 'ajuste para armado
                End If
            Else
                If Me._BuscaUbicacionProductoInventario(ArregloUbicacionProductoInventario) Then
                    Me._Err = False
                    Me._ErrorStr = Nothing
                Else
                    Me._AjustaConjuntoCeroCierreInventarioCiclico() 'ajuste normal
                End If
            End If

            indice += 1
        End While


    End Sub

    ''' <summary>
    ''' Linear search of the system entries for the current Me product, lots and expiry, using the
    ''' same configuration-driven rules as the counted-side search. On a match it returns that
    ''' entry's quantity and expiry through the ByRef parameters.
    ''' </summary>
    Private Function _BuscaUbicacionProductoInventarioSis(ByVal ArregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis, ByRef dCantidadSis As Double, ByRef dtFechaCaducidadSis As Date) As Boolean
        Dim contador As Integer
        Dim upperBound As Integer
        Dim boolEncontrado As Boolean = False
        Dim indiceEncontrado As Integer
        Dim oConfig As New ConfiguracionInventario_Class


        oConfig.IDProducto = Me.IDProducto
        oConfig.IDCompania = Me.IDCompania
        oConfig.IDTipoInventario = 2
        oConfig.SeleccionaProceso()
        contador = 0
        ' Stays -1 unless a match is found. It is only read after boolEncontrado is confirmed.
        indiceEncontrado = -1
        upperBound = ArregloUbicacionProductoInventarioSis.GetUpperBound(0)
        While contador <= upperBound And Not boolEncontrado
            Me.LoteFabricante = IIf(Me.LoteFabricante = Nothing, "", Me.LoteFabricante)
            ArregloUbicacionProductoInventarioSis(contador).loteFabricante = IIf(ArregloUbicacionProductoInventarioSis(contador).loteFabricante = Nothing, "", ArregloUbicacionProductoInventarioSis(contador).loteFabricante)
            Me.LoteProveedor = IIf(Me.LoteProveedor = Nothing, "", Me.LoteProveedor)
            ArregloUbicacionProductoInventarioSis(contador).loteProveedor = IIf(ArregloUbicacionProductoInventarioSis(contador).loteProveedor = Nothing, "", ArregloUbicacionProductoInventarioSis(contador).loteProveedor)
            If (String.Compare(IDProducto.ToUpper(), ArregloUbicacionProductoInventarioSis(contador).IDProducto.ToUpper()) = 0 And (oConfig.SolicitaLoteFabricante <> "SI" Or String.Compare(Me.LoteFabricante.ToUpper, ArregloUbicacionProductoInventarioSis(contador).loteFabricante.ToUpper) = 0) And (oConfig.SolicitaLoteProveedor <> "SI" Or String.Compare(Me.LoteProveedor.ToUpper, ArregloUbicacionProductoInventarioSis(contador).loteProveedor.ToUpper) = 0) And String.Compare(Me.FechaCaducidad, ArregloUbicacionProductoInventarioSis(contador).FechaCaducidad) = 0) Then
                boolEncontrado = True
                indiceEncontrado = contador
                contador = upperBound
            End If
            contador += 1
        End While
        ' When nothing matches, dCantidadSis and dtFechaCaducidadSis keep whatever values the
        ' caller passed in.
        If boolEncontrado Then
            dCantidadSis = ArregloUbicacionProductoInventarioSis(indiceEncontrado).Cantidad
            dtFechaCaducidadSis = ArregloUbicacionProductoInventarioSis(indiceEncontrado).FechaCaducidad
        End If
        Return boolEncontrado
    End Function

    ''' <summary>
    ''' Binary search of the system entries by product, cajasConjunto and unidadesCaja. The array
    ''' must be sorted in that order. On a match it writes the system quantity and expiry to the
    ''' ByRef outputs.
    ''' </summary>
    Private Function _ComparaArmadoUbicacion(ByVal ArregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis, ByVal unidadCaja As Double, ByVal cajaConjunto As Integer, ByRef dCantidad As Double, ByRef dtFechaCaducidad As Date) As Boolean
        Dim inferior As Integer
        Dim superior As Integer
        Dim indice As Integer
        Dim boolEncontrado As Boolean = False
        Dim oConfig As New ConfiguracionInventario_Class


        inferior = 0
        superior = ArregloUbicacionProductoInventarioSis.GetUpperBound(0)
        While inferior <= superior And Not boolEncontrado
            indice = CInt(Fix(inferior + superior) / 2)
            ' This product comparison is case-sensitive, unlike the counted-side binary search, so
            ' both arrays must use the same casing for a match.
            If String.Compare(Me.IDProducto, ArregloUbicacionProductoInventarioSis(indice).IDProducto) = 0 Then
                If cajaConjunto = ArregloUbicacionProductoInventarioSis(indice).cajasConjunto Then
                    If unidadCaja = ArregloUbicacionProductoInventarioSis(indice).unidadesCaja Then
                        boolEncontrado = True
                    ElseIf unidadCaja > ArregloUbicacionProductoInventarioSis(indice).unidadesCaja Then
                        inferior = indice + 1
                    Else
                        superior = indice - 1
                    End If
                ElseIf cajaConjunto > ArregloUbicacionProductoInventarioSis(indice).cajasConjunto Then
                    inferior = indice + 1
                Else
                    superior = indice - 1
                End If
            Else
                If String.Compare(Me.IDProducto, ArregloUbicacionProductoInventarioSis(indice).IDProducto) > 0 Then
                    inferior = indice + 1
                Else
                    superior = indice - 1
                End If
            End If
        End While
        ' indice still points at the matched element here, because the loop exits without moving
        ' it.
        If boolEncontrado Then
            dCantidad = ArregloUbicacionProductoInventarioSis(indice).Cantidad
            dtFechaCaducidad = ArregloUbicacionProductoInventarioSis(indice).FechaCaducidad

        End If
        Return boolEncontrado
    End Function

    ''' <summary>
    ''' Reads the product's configuration and returns True only when SolicitaArmado is "SI".
    ''' </summary>
    Private Function _CompruebaSolicitudArmado() As Boolean

        Dim oConfig As New ConfiguracionInventario_Class

        '*****************************
        '*** se revisa el armado ***
        '*****************************
        oConfig.IDProducto = Me.IDProducto
        oConfig.IDCompania = Me.IDCompania
        oConfig.IDTipoInventario = 2
        oConfig.SeleccionaProceso()
        ' If the configuration lookup fails, no Return runs, and the function yields the Boolean
        ' default of False.
        If Not oConfig.Err Then
            If oConfig.SolicitaArmado = "SI" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' First pass of the closing. For each counted entry it finds the matching system entry,
    ''' adjusts quantity and expiry when they differ, or records the stock as new when there is no
    ''' system entry.
    ''' </summary>
    Private Sub _RecorreUbicacionProductoInventario(ByVal ArregloUbicacionProductoInventario() As UbicacionProductoInventario, ByVal ArregloUbicacionProductoInventarioSis() As UbicacionProductoInventarioSis)
        Dim indice As Integer
        Dim indiceMax As Integer
        Dim dCantidad As Double
        Dim dCantidadSis As Double
        Dim dtFechaCaducidad As Date
        Dim dtFechaCaducidadSis As Date
        Dim unidadesCaja As Double
        Dim cajasConjunto As Integer
        Dim loteProveedor As String
        Dim loteFabricante As String
        Dim boolEncontradoUbicacionProductoInventarioSis As Boolean = False
        Dim oConfig As New ConfiguracionInventario_Class
        indice = 0
        'codigo para revisar armado
        Me._IDDocumentoIngreso = Nothing
        ' Resets the ingress document so that at most one document is opened per call. Detail
        ' numbers restart at 1 within it.
        Me._IDDetalleIngreso = 0
        indiceMax = ArregloUbicacionProductoInventario.GetUpperBound(0)
        While indice <= indiceMax And Not Me._Err
            Me.IDProducto = ArregloUbicacionProductoInventario(indice).IDProducto
            Me.LoteFabricante = ArregloUbicacionProductoInventario(indice).loteFabricante
            Me.LoteProveedor = ArregloUbicacionProductoInventario(indice).loteProveedor
            Me.FechaCaducidad = ArregloUbicacionProductoInventario(indice).FechaCaducidad
            dCantidad = ArregloUbicacionProductoInventario(indice).Cantidad
            dtFechaCaducidad = ArregloUbicacionProductoInventario(indice).FechaCaducidad
            unidadesCaja = ArregloUbicacionProductoInventario(indice).unidadesCaja
            cajasConjunto = ArregloUbicacionProductoInventario(indice).cajasConjunto

            loteProveedor = ArregloUbicacionProductoInventario(indice).loteProveedor
            loteFabricante = ArregloUbicacionProductoInventario(indice).loteFabricante

            ' The same end-of-data marker as in the system walk. Entries after it are ignored.
            If Me.IDProducto = "NOPRODUCTO" Then Exit While
            oConfig.IDProducto = Me.IDProducto
            oConfig.IDCompania = Me.IDCompania
            oConfig.IDTipoInventario = 2
            oConfig.SeleccionaProceso()
            ' A configuration failure ends the walk but does not set _Err.
            If oConfig.Err Then Exit While

            ' Products with armado are matched by box layout, and their IDArmado is resolved from
            ' that layout. Other products are matched by lots and expiry and get IDArmado 0.
            If oConfig.SolicitaArmado = "SI" Then
                boolEncontradoUbicacionProductoInventarioSis = Me._ComparaArmadoUbicacion(ArregloUbicacionProductoInventarioSis, unidadesCaja, cajasConjunto, dCantidadSis, dtFechaCaducidadSis)
                ' Looks up IDArmado for this box layout so that later set changes carry it.
                Me._busquedaArmado(unidadesCaja, cajasConjunto)
            Else
                boolEncontradoUbicacionProductoInventarioSis = Me._BuscaUbicacionProductoInventarioSis(ArregloUbicacionProductoInventarioSis, dCantidadSis, dtFechaCaducidadSis)
                Me.IDArmado = 0
            End If


            ' Found means the counted entry exists in the system. Its quantity and expiry are
            ' compared with the values returned through the ByRef outputs.
            If boolEncontradoUbicacionProductoInventarioSis Then
                ' Exact equality of the Double quantities means no set change. Any difference,
                ' however small, triggers an adjustment.
                If dCantidad = dCantidadSis Then
                    Me._Err = False
                    Me._ErrorStr = Nothing
                Else
                    If oConfig.SolicitaArmado = "SI" Then
                        ' When the product tracks none of lot proveedor, lot fabricante or expiry,
                        ' the adjustment ignores lots. Otherwise the lots are passed down so only
                        ' matching sets change.
                        If oConfig.SolicitaLoteProveedor <> "SI" And oConfig.SolicitaLoteFabricante <> "SI" And oConfig.SolicitaFechaCaducidad <> "SI" Then
                            Me._AjustaConjuntoCierreInventarioCiclico(dCantidad, dCantidadSis, dtFechaCaducidad, cajasConjunto, unidadesCaja)
                        Else
                            Me._AjustaConjuntoCierreInventarioCiclico(dCantidad, dCantidadSis, dtFechaCaducidad, cajasConjunto, unidadesCaja, loteFabricante, loteProveedor)
                        End If
                    Else
                        If oConfig.SolicitaLoteProveedor <> "SI" And oConfig.SolicitaLoteFabricante <> "SI" And oConfig.SolicitaFechaCaducidad <> "SI" Then
                            Me._AjustaConjuntoCierreInventarioCiclico(dCantidad, dCantidadSis, dtFechaCaducidad)
                        Else
                            Me._AjustaConjuntoCierreInventarioCiclico(dCantidad, dCantidadSis, dtFechaCaducidad, loteFabricante, loteProveedor)
                        End If
                    End If
                End If
                ' The expiry update runs even when quantities matched, because the dates may still
                ' differ.
                If oConfig.SolicitaArmado = "SI" Then
                    Me._AjustaFechaCaducidadCierreInventarioCiclico(dtFechaCaducidad, dtFechaCaducidadSis, cajasConjunto, unidadesCaja)
                Else
                    Me._AjustaFechaCaducidadCierreInventarioCiclico(dtFechaCaducidad, dtFechaCaducidadSis)
                End If
            Else
                ' The first unmatched entry opens the ingress document and pushes its ID onto
                ' _pilaDocumentosIngresos. Later unmatched entries reuse it.
                If Me._IDDocumentoIngreso = Nothing Then
                    Me._AgregaDocumentoIngreso()
                    Me._pilaDocumentosIngresos.Push(Me.IDDocumentoIngreso)
                Else
                    Me._Err = False
                    Me._ErrorStr = Nothing
                End If
                If Not Me._Err Then
                    ' Each new set gets the next detail number in the shared ingress document.
                    ' Nothing is created if opening the document failed.
                    Me._IDDetalleIngreso += 1
                    Me._CreaConjuntoCierreInventarioCiclico(dCantidad, dtFechaCaducidad)
                End If
            End If

            indice += 1
        End While
    End Sub


    ''' <summary>
    ''' Resolves IDArmado for the current product and the given box layout. cajaConjunto arrives as
    ''' a Double and is assigned to CajaXConjunto unchanged.
    ''' </summary>
    Private Sub _busquedaArmado(ByVal unidadCaja As Double, ByVal cajaConjunto As Double)
        Dim oConfig As New ConfiguracionInventario_Class
        Dim oArmado As New Armado_Class
        Dim dsArmado As New DataSet
        Dim dtArmado As New DataTable

        '*****************************
        '*** se revisa el armado ***
        '*****************************
        oConfig.IDProducto = Me.IDProducto
        oConfig.IDCompania = Me.IDCompania
        oConfig.IDTipoInventario = 2
        oConfig.SeleccionaProceso()
        ' The armado lookup also runs when the configuration lookup reports an error.
        If oConfig.Err OrElse oConfig.SolicitaArmado = "SI" Then


            oArmado.IDCompania = Me.IDCompania
            oArmado.IDProducto = Me.IDProducto
            oArmado.UnidadXCaja = unidadCaja
            oArmado.CajaXConjunto = cajaConjunto


            ' The search uses company, product, units per box and boxes per set as its criteria.
            dsArmado = oArmado.SeleccionaBuscaGeneral
            dtArmado = dsArmado.Tables(0)

            If dtArmado.Rows.Count > 0 Then
                ' The first returned row supplies IDArmado. With no rows, IDArmado keeps the value
                ' it had before this call.
                Me.IDArmado = dtArmado.Rows(0).Item("IDArmado")
            End If

        End If

    End Sub

#End Region

End Class
