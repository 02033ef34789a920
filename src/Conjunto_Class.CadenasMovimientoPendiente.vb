' Builds the SQL Server SELECT text for listing, grouping and totalling Conjunto rows. Each query
' builder reads the filter and sort values held on the instance and returns the finished string
' without running it. Most of these queries leave out any conjunto listed in ConjuntoTarea with a
' task type other than 5. The pending-movement query instead keeps exactly those conjuntos, with
' one row per such task, and the customs variant also lets task type 2 through. Optional filters
' are added only when their value is not Nothing or 0, and text values go through EscapaTextoSql
' before being quoted. A caller-given sort goes through ClausulaOrden; otherwise a fixed ORDER BY
' is used.
Imports Microsoft.VisualBasic
Imports System

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements IDisposable

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal; for example a'b
    ''' becomes a''b. Only quotes are changed, so % and _ still act as wildcards where the result
    ''' feeds a LIKE. A Nothing value would throw on Replace, which is why every caller first checks
    ''' the value against Nothing.
    ''' </summary>
    Private Function EscapaTextoSql(ByVal valor As String) As String
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Wraps each dotted part of each comma-separated sort field in brackets, so
    ''' "C.IDConjunto,Cantidad" becomes [C].[IDConjunto], [Cantidad]. Brackets already present are
    ''' stripped first, and a closing bracket inside a part is doubled.
    ''' </summary>
    Private Function ClausulaOrden(ByVal campo As String, ByVal tipo As String) As String
        ' Callers reach this only after checking that both CampoOrdena and TipoOrdena are not
        ' Nothing or empty, so Split and Trim here never see Nothing.
        Dim campos As String() = campo.Split(","c)
        For c As Integer = 0 To campos.Length - 1
            Dim partes As String() = campos(c).Trim().Split("."c)
            For i As Integer = 0 To partes.Length - 1
                ' The order of operations is outer blanks first, then stray brackets, then
                ' doubling any ] left inside. For example " [a]b] " becomes a]b and then [a]]b],
                ' so a part can never close its own bracket early.
                partes(i) = "[" & partes(i).Trim().Trim("["c, "]"c).Replace("]", "]]") & "]"
            Next
            campos(c) = String.Join(".", partes)
        Next
        ' Only DESC, compared after trimming and ignoring case, gives a descending sort. Any other
        ' text, such as "xyz", gives ASC, so the direction word put into the SQL is always one of
        ' those two.
        Dim direccion As String = If(String.Equals(tipo.Trim(), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
        Return " ORDER BY " & String.Join(", ", campos) & " " & direccion
    End Function

    ''' <summary>
    ''' Lists up to 500 containers, one row per container and location group, with COUNT(*) as
    ''' Cantidad. Per-item columns are filled with the literal 'S/N' so the rows carry the same
    ''' column names as the ungrouped listing. IDContenedor is also exposed under the name
    ''' IDConjunto, so the default ORDER BY IDConjunto sorts by container.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaSinMovimientoPendienteAgrupadoContenedor(ByVal cadOuter As String) As String
        Dim cadena As String = "SELECT TOP 500 IDContenedor IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        cadena += " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        cadena += " 'S/N' IDDocumentoIngreso, 'S/N' IDDetalleIngreso, 'S/N' IDEstadoCalidad, 'S/N' NombreEstadoCalidad,"
        cadena += " 'S/N' IDProducto, 'S/N' NombreProducto, 'S/N' IDUnidadMedida, 'S/N' NombreUnidadMedida,"
        cadena += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cadena += " 'S/N' IDDestino, 'S/N' NombreDestino, 'S/N' ConjuntoOrigen, 'S/N' EtiquetaMaestra, C.Posicion, 'S/N' LoteInterno, 'S/N' LoteFabricante, 'S/N' LoteProveedor, 'S/N' CajaXConjunto,"
        cadena += " 'S/N' UnidadXCaja, COUNT(*)Cantidad,'S/N' FechaReanalisis,'S/N' FechaCaducidad, 'S/N' Observacion, 'S/N' Nota1, 'S/N' Nota2, 'S/N' FechaFabricacion"
        ' The comma joins with EstadoCalidad, Producto and UnidadMedida are matched in the WHERE
        ' below. A conjunto with no matching row in any of those tables drops out, even though
        ' none of their columns are shown in this grouped result.
        cadena += " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        cadena += " UnidadMedida UM, Conjunto C "
        cadena += " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = c.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        cadena += " LEFT OUTER JOIN Destino D ON D.IDDestino = c.IDDestino "
        cadena += " WHERE C.IDBodega = B.IDBodega"
        cadena += " AND C.IDCompania = Cia.IDCompania"
        cadena += " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        cadena += " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        cadena += " AND C.IDCompania = P.IDCompania"
        cadena += " AND C.IDProducto = P.IDProducto"
        cadena += " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        ' A conjunto is left out as soon as it has any task whose type is not 5. Conjuntos with no
        ' task at all, or with only type-5 tasks, stay in the list.
        cadena += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        cadena += " WHERE IDTipoTarea <> 5)"
        ' Both checks test the same value, so the "(" opened here is always closed by the ")"
        ' added in the next block. The OR then matches the text as a prefix of either the conjunto
        ' id or the container id, and the rest of the WHERE stays ANDed. Any change must keep this
        ' pair together.
        If IDConjunto <> Nothing Then
            cadena = cadena & " AND (C.IDConjunto LIKE '" & EscapaTextoSql(IDConjunto) & "%'"
        End If
        If IDConjunto <> Nothing Then
            cadena = cadena & " OR C.IDContenedor LIKE '" & EscapaTextoSql(IDConjunto) & "%')"
        End If
        ' Numeric filters treat 0 as "not set", so no filter can ask for id 0 itself.
        If IDBodega <> 0 Then
            cadena = cadena & " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            cadena = cadena & " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDTipoContenedor <> 0 Then
            cadena = cadena & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString()
        End If
        If IDContenedor <> Nothing Then
            cadena = cadena & " AND C.IDContenedor LIKE '" & EscapaTextoSql(IDContenedor) & "%'"
        End If
        If IDDocumentoIngreso <> Nothing Then
            cadena = cadena & " AND C.IDDocumentoIngreso = '" & EscapaTextoSql(IDDocumentoIngreso) & "'"
        End If
        If IDDetalleIngreso <> 0 Then
            cadena = cadena & " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString()
        End If
        If IDProducto <> Nothing Then
            cadena = cadena & " AND C.IDProducto LIKE '" & EscapaTextoSql(IDProducto) & "%'"
        End If
        If IDUbicacion <> 0 Then
            cadena = cadena & " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            cadena = cadena & " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            cadena = cadena & " AND C.LoteInterno LIKE '" & EscapaTextoSql(LoteInterno) & "%'"
        End If
        If IDDestino <> Nothing Then
            cadena = cadena & " AND C.IDDestino = '" & EscapaTextoSql(IDDestino) & "'"
        End If
        If LoteProveedor <> Nothing Then
            cadena = cadena & " AND C.LoteProveedor LIKE '" & EscapaTextoSql(LoteProveedor) & "%'"
        End If
        If LoteFabricante <> Nothing Then
            cadena = cadena & " AND C.LoteFabricante LIKE '" & EscapaTextoSql(LoteFabricante) & "%'"
        End If
        ' Builds the date as year, then two-digit month, then two-digit day by adding a leading
        ' zero when needed; for example month 3 gives "03" and day 15 stays "15". The value is
        ' appended without quotes and compared against characters 2–5, 6–7 and 8–9 of IDConjunto
        ' joined together. The range test therefore expects those positions of the id to hold the
        ' year, month and day.
        Dim fecha As String
        If FechaInicial <> Date.MinValue Then
            fecha = FechaInicial.Year.ToString()
            If FechaInicial.Month.ToString().Length = 1 Then
                fecha = fecha & "0" & FechaInicial.Month.ToString()
            Else
                fecha += FechaInicial.Month.ToString()
            End If
            If FechaInicial.Day.ToString().Length = 1 Then
                fecha = fecha & "0" & FechaInicial.Day.ToString()
            Else
                fecha += FechaInicial.Day.ToString()
            End If
            cadena = cadena & " AND (SUBSTRING(C.IDConjunto, 2, 4) + SUBSTRING(C.IDConjunto, 6, 2) + SUBSTRING(C.IDConjunto, 8, 2)) >= " & fecha
        End If
        ' Same construction as the start date, giving an inclusive upper bound. With both dates
        ' set, the two conditions together form a closed range over the date embedded in the id.
        If FechaFinal <> Date.MinValue Then
            fecha = FechaFinal.Year.ToString()
            If FechaFinal.Month.ToString().Length = 1 Then
                fecha = fecha & "0" & FechaFinal.Month.ToString()
            Else
                fecha += FechaFinal.Month.ToString()
            End If
            If FechaFinal.Day.ToString().Length = 1 Then
                fecha = fecha & "0" & FechaFinal.Day.ToString()
            Else
                fecha += FechaFinal.Day.ToString()
            End If
            cadena = cadena & " AND (SUBSTRING(C.IDConjunto, 2, 4) + SUBSTRING(C.IDConjunto, 6, 2) + SUBSTRING(C.IDConjunto, 8, 2)) <= " & fecha
        End If
        ' Every column in the select list that is not aggregated or a literal must appear here.
        ' Adding a real column to the SELECT means adding it to this GROUP BY as well.
        cadena += "GROUP BY C.IDContenedor , C.IDBodega, B.Nombre , C.IDCompania,"
        cadena += " Cia.Nombre , C.IDTipoContenedor, TC.Nombre, "
        cadena += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cadena += " C.Posicion "
        ' Or evaluates both sides. The custom sort is used only when both the field and the
        ' direction are set; if either one is empty, the list falls back to ordering by
        ' IDConjunto.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadena += " ORDER BY IDConjunto"
        Else
            cadena = cadena & ClausulaOrden(CampoOrdena, TipoOrdena)
        End If
        Return cadena
    End Function

    ''' <summary>
    ''' Ungrouped listing of up to 500 conjuntos with their names, location and lots, using the same
    ''' exclusion rule, filters and date range as the grouped container list. Unlike that list, it
    ''' uses explicit INNER JOINs and adds U.NombreUbicacion.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaSinMovimientoPendiente(ByVal cadOuter As String) As String
        Dim cadena As String = "SELECT TOP 500 IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor, IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida, C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.CajaXConjunto, C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion "
        cadena += " FROM Conjunto C"
        cadena += " INNER JOIN Bodega B(NOLOCK) ON C.IDBodega = B.IDBodega"
        cadena += " INNER JOIN Compania Cia(NOLOCK) ON C.IDCompania = Cia.IDCompania"
        cadena += " INNER JOIN TipoContenedor TC(NOLOCK) ON C.IDTipoContenedor = TC.IDTipoContenedor"
        cadena += " INNER JOIN EstadoCalidad EC(NOLOCK) ON C.IDEstadoCalidad = EC.IDEstadoCalidad"
        ' Product rows are matched on company and product id together, so the same product id
        ' under another company does not join.
        cadena += " INNER JOIN Producto P(NOLOCK) ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto"
        cadena += " INNER JOIN UnidadMedida UM(NOLOCK) ON C.IDUnidadMedida = UM.IDUnidadMedida"
        ' Location and destination are LEFT JOINs, so a conjunto with no location or no
        ' destination is still listed with NULL in those columns.
        cadena += " LEFT JOIN Ubicacion U(NOLOCK) ON C.IDBodega = U.IDBodega and C.IDUbicacion = U.IDUbicacion"
        cadena += " LEFT JOIN Destino D(NOLOCK) ON C.IDDestino = D.IDDestino"
        cadena += " WHERE C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        cadena += " WHERE IDTipoTarea <> 5)"
        If IDConjunto <> Nothing Then
            cadena = cadena & " AND (C.IDConjunto LIKE '" & EscapaTextoSql(IDConjunto) & "%'"
        End If
        If IDConjunto <> Nothing Then
            cadena = cadena & " OR C.IDContenedor LIKE '" & EscapaTextoSql(IDConjunto) & "%')"
        End If
        If IDBodega <> 0 Then
            cadena = cadena & " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            cadena = cadena & " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDTipoContenedor <> 0 Then
            cadena = cadena & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString()
        End If
        If IDContenedor <> Nothing Then
            cadena = cadena & " AND C.IDContenedor LIKE '" & EscapaTextoSql(IDContenedor) & "%'"
        End If
        If IDDocumentoIngreso <> Nothing Then
            cadena = cadena & " AND C.IDDocumentoIngreso = '" & EscapaTextoSql(IDDocumentoIngreso) & "'"
        End If
        If IDDetalleIngreso <> 0 Then
            cadena = cadena & " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString()
        End If
        If IDProducto <> Nothing Then
            cadena = cadena & " AND C.IDProducto LIKE '" & EscapaTextoSql(IDProducto) & "%'"
        End If
        If IDUbicacion <> 0 Then
            cadena = cadena & " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            cadena = cadena & " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            cadena = cadena & " AND C.LoteInterno LIKE '" & EscapaTextoSql(LoteInterno) & "%'"
        End If
        If IDDestino <> Nothing Then
            cadena = cadena & " AND C.IDDestino = '" & EscapaTextoSql(IDDestino) & "'"
        End If
        If LoteProveedor <> Nothing Then
            cadena = cadena & " AND C.LoteProveedor LIKE '" & EscapaTextoSql(LoteProveedor) & "%'"
        End If
        If LoteFabricante <> Nothing Then
            cadena = cadena & " AND C.LoteFabricante LIKE '" & EscapaTextoSql(LoteFabricante) & "%'"
        End If
        Dim fecha As String
        If FechaInicial <> Date.MinValue Then
            fecha = FechaInicial.Year.ToString()
            If FechaInicial.Month.ToString().Length = 1 Then
                fecha = fecha & "0" & FechaInicial.Month.ToString()
            Else
                fecha += FechaInicial.Month.ToString()
            End If
            If FechaInicial.Day.ToString().Length = 1 Then
                fecha = fecha & "0" & FechaInicial.Day.ToString()
            Else
                fecha += FechaInicial.Day.ToString()
            End If
            cadena = cadena & " AND (SUBSTRING(C.IDConjunto, 2, 4) + SUBSTRING(C.IDConjunto, 6, 2) + SUBSTRING(C.IDConjunto, 8, 2)) >= " & fecha
        End If
        If FechaFinal <> Date.MinValue Then
            fecha = FechaFinal.Year.ToString()
            If FechaFinal.Month.ToString().Length = 1 Then
                fecha = fecha & "0" & FechaFinal.Month.ToString()
            Else
                fecha += FechaFinal.Month.ToString()
            End If
            If FechaFinal.Day.ToString().Length = 1 Then
                fecha = fecha & "0" & FechaFinal.Day.ToString()
            Else
                fecha += FechaFinal.Day.ToString()
            End If
            cadena = cadena & " AND (SUBSTRING(C.IDConjunto, 2, 4) + SUBSTRING(C.IDConjunto, 6, 2) + SUBSTRING(C.IDConjunto, 8, 2)) <= " & fecha
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadena += " ORDER BY IDConjunto"
        Else
            cadena = cadena & ClausulaOrden(CampoOrdena, TipoOrdena)
        End If
        Return cadena
    End Function

    ''' <summary>
    ''' Totals Cantidad per destination for one product (or every product) at a single location,
    ''' ordered by the destination priority. Company, warehouse and location are always added to the
    ''' WHERE, even when they hold 0, so all three must be set before calling. No task-based
    ''' exclusion is applied here.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorUbicacionPorProductoPorDestino() As String
        Dim cadena As String = "  SELECT D.IDDestino,D.Nombre NombreDestino,P.IDProducto,P.Nombre NombreProducto,SUM(C.Cantidad)Cantidad"
        cadena += " FROM Conjunto C"
        ' These are INNER JOINs, so conjuntos without a destination are not counted in any total.
        cadena += "   INNER JOIN Destino D ON D.IDDestino=C.IDDestino"
        cadena += "   INNER JOIN Producto P ON P.IDCompania=C.IDCompania AND P.IDProducto=C.IDProducto"
        cadena = cadena & " WHERE C.IDCompania = " & IDCompania.ToString()
        cadena = cadena & "   AND C.IDBodega = " & IDBodega.ToString()
        If IDProducto <> Nothing Then
            ' Product is matched exactly here, not as a prefix like in the listings.
            cadena = cadena & "   AND C.IDProducto = '" & EscapaTextoSql(IDProducto) & "'"
        End If
        cadena = cadena & "   AND C.IDUbicacion = " & IDUbicacion.ToString()
        ' D.IDPrioridad is part of the GROUP BY only so the ORDER BY below can use it; it does not
        ' add rows, as long as each destination has one priority.
        cadena += " GROUP BY D.IDDestino,D.Nombre,P.IDProducto,P.Nombre,D.IDPrioridad"
        cadena += " ORDER BY D.IDPrioridad"
        Return cadena
    End Function

    ''' <summary>
    ''' Sums Cantidad into Inventario per container type, quality state, product and supplier lot.
    ''' Only the warehouse, company and product filters apply, and the same exclusion on non-5 task
    ''' types is used as in the listings. The GROUP BY and ORDER BY name the same columns, so the
    ''' rows come out sorted by the grouping key.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaInventarioAgrupado(ByVal cadOuter As String) As String
        Dim cadena As String = "SELECT C.IDTipoContenedor, TC.Nombre NombreTipoContenedor,"
        cadena += " C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        cadena += " C.IDProducto, P.Nombre NombreProducto,"
        cadena += " C.LoteProveedor,"
        cadena += " SUM(C.Cantidad)Inventario"
        cadena += " FROM Bodega B (NOLOCK), Compania Cia (NOLOCK), TipoContenedor TC (NOLOCK), EstadoCalidad EC (NOLOCK), Producto P (NOLOCK), "
        cadena += " UnidadMedida UM (NOLOCK), Conjunto C (NOLOCK) "
        cadena += " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        cadena += " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        cadena += " WHERE C.IDBodega = B.IDBodega"
        cadena += " AND C.IDCompania = Cia.IDCompania"
        cadena += " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        cadena += " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        cadena += " AND C.IDCompania = P.IDCompania"
        cadena += " AND C.IDProducto = P.IDProducto"
        cadena += " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        cadena += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        cadena += " WHERE IDTipoTarea <> 5)"
        If IDBodega <> 0 Then
            cadena = cadena & " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            cadena = cadena & " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDProducto <> Nothing Then
            ' Exact product match, so a partial product id returns nothing instead of a prefix
            ' match.
            cadena = cadena & " AND C.IDProducto = '" & EscapaTextoSql(IDProducto) & "'"
        End If
        cadena += " GROUP BY C.IDTipoContenedor, TC.Nombre,"
        cadena += " C.IDEstadoCalidad, EC.Nombre,"
        cadena += " C.IDProducto, P.Nombre,"
        cadena += " C.LoteProveedor"
        cadena += " ORDER BY C.IDTipoContenedor, TC.Nombre,"
        cadena += " C.IDEstadoCalidad, EC.Nombre,"
        cadena += " C.IDProducto, P.Nombre,"
        cadena += " C.LoteProveedor"
        Return cadena
    End Function

    ''' <summary>
    ''' Lists conjuntos that do have a task of a type other than 5, together with the task type and
    ''' state names. CT is matched by an inner condition, so a conjunto with two such tasks appears
    ''' once per task. Rows also need a matching DocumentoIngreso and DetalleIngreso. This query has
    ''' no TOP limit.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaConMovimientoPendiente(ByVal cadOuter As String) As String
        Dim cadena As String = "SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        cadena += " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.IDContenedor,"
        cadena += " C.IDDocumentoIngreso, C.IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        cadena += " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        cadena += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cadena += " C.IDDestino, De.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        cadena += " C.UnidadXCaja, C.Cantidad, C.FechaReanalisis, C.FechaCaducidad, C.Observacion, C.Nota1, C.Nota2,"
        cadena += " CT.IDTipoTarea, TT.Nombre NombreTipoTarea, CT.IDEstadoTarea, ET.Nombre NombreEstadoTarea, U.NombreUbicacion"
        cadena += " FROM Bodega B (NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), Producto P(NOLOCK), "
        ' Here the alias D is DocumentoIngreso, while Destino is aliased De. Filters written for
        ' the other builders, where D means Destino, cannot be copied into this one unchanged.
        cadena += " UnidadMedida UM(NOLOCK), DocumentoIngreso D(NOLOCK), DetalleIngreso DI(NOLOCK), ConjuntoTarea CT(NOLOCK), "
        cadena += " TipoTarea TT(NOLOCK), EstadoTarea ET(NOLOCK), Conjunto C(NOLOCK) "
        cadena += " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        cadena += " LEFT OUTER JOIN Destino De ON De.IDDestino = C.IDDestino "
        cadena += " WHERE C.IDBodega = B.IDBodega"
        cadena += " AND C.IDCompania = Cia.IDCompania"
        cadena += " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        cadena += " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        cadena += " AND C.IDCompania = P.IDCompania"
        cadena += " AND C.IDProducto = P.IDProducto"
        cadena += " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        cadena += " AND C.IDDocumentoIngreso = DI.IDDocumentoIngreso"
        cadena += " AND C.IDDetalleIngreso = DI.IDDetalleIngreso"
        cadena += " AND DI.IDDocumentoIngreso = D.IDDocumentoIngreso"
        cadena += " AND C.IDConjunto = CT.IDConjunto"
        cadena += " AND CT.IDTipoTarea = TT.IDTipoTarea"
        cadena += " AND CT.IDEstadoTarea = ET.IDEstadoTarea"
        cadena += " AND CT.IDTipoTarea <> 5"
        ' Only the conjunto id is prefix-matched here; the container-id alternative used by the
        ' other listings is not part of this query.
        If IDConjunto <> Nothing Then
            cadena = cadena & " AND C.IDConjunto LIKE '" & EscapaTextoSql(IDConjunto) & "%'"
        End If
        If IDBodega <> 0 Then
            cadena = cadena & " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            cadena = cadena & " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDTipoContenedor <> 0 Then
            cadena = cadena & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString()
        End If
        If IDContenedor <> Nothing Then
            cadena = cadena & " AND C.IDContenedor LIKE '" & EscapaTextoSql(IDContenedor) & "%'"
        End If
        If IDDocumentoIngreso <> Nothing Then
            cadena = cadena & " AND C.IDDocumentoIngreso = '" & EscapaTextoSql(IDDocumentoIngreso) & "'"
        End If
        If IDDetalleIngreso <> 0 Then
            cadena = cadena & " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString()
        End If
        If IDProducto <> Nothing Then
            cadena = cadena & " AND C.IDProducto LIKE '" & EscapaTextoSql(IDProducto) & "%'"
        End If
        If IDUbicacion <> 0 Then
            cadena = cadena & " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            cadena = cadena & " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            cadena = cadena & " AND C.LoteInterno LIKE '" & EscapaTextoSql(LoteInterno) & "%'"
        End If
        ' IDOrigen filters on the linked intake document, which is why this filter exists only in
        ' the query that joins DocumentoIngreso.
        If IDOrigen <> Nothing Then
            cadena = cadena & " AND D.IDOrigen = '" & EscapaTextoSql(IDOrigen) & "'"
        End If
        If IDDestino <> Nothing Then
            cadena = cadena & " AND C.IDDestino = '" & EscapaTextoSql(IDDestino) & "'"
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadena += " ORDER BY C.IDConjunto"
        Else
            cadena = cadena & ClausulaOrden(CampoOrdena, TipoOrdena)
        End If
        Return cadena
    End Function

    ''' <summary>
    ''' Like the plain listing without pending movement, but a conjunto is excluded only by tasks of
    ''' a type other than both 2 and 5. Conjuntos whose tasks are all type 2 or type 5 are therefore
    ''' still listed. There is no TOP limit, and the date range and lot filters are not applied
    ''' here.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaSinMovimientoPendienteAduanado(ByVal cadOuter As String) As String
        Dim cadena As String = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        cadena += " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        cadena += " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        cadena += " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        cadena += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cadena += " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        cadena += " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"
        cadena += " FROM Bodega B(NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), Producto P(NOLOCK), "
        cadena += " UnidadMedida UM(NOLOCK), Conjunto C(NOLOCK) "
        cadena += " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        cadena += " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        cadena += " WHERE C.IDBodega = B.IDBodega"
        cadena += " AND C.IDCompania = Cia.IDCompania"
        cadena += " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        cadena += " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        cadena += " AND C.IDCompania = P.IDCompania"
        cadena += " AND C.IDProducto = P.IDProducto"
        cadena += " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        ' This exclusion test differs from the other listings by also ignoring type 2: for
        ' example, a conjunto whose only task is type 2 stays in this result but is left out of
        ' the others.
        cadena += " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        cadena += " WHERE (IDTipoTarea <> 2 AND IDTipoTarea <> 5))"
        If IDConjunto <> Nothing Then
            cadena = cadena & " AND IDConjunto LIKE '" & EscapaTextoSql(IDConjunto) & "%'"
        End If
        If IDBodega <> 0 Then
            cadena = cadena & " AND C.IDBodega = " & IDBodega.ToString()
        End If
        If IDCompania <> 0 Then
            cadena = cadena & " AND C.IDCompania = " & IDCompania.ToString()
        End If
        If IDTipoContenedor <> 0 Then
            cadena = cadena & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString()
        End If
        If IDContenedor <> Nothing Then
            cadena = cadena & " AND IDContenedor LIKE '" & EscapaTextoSql(IDContenedor) & "%'"
        End If
        ' Unlike the other builders, the intake document id is prefix-matched with LIKE here
        ' rather than compared for equality.
        If IDDocumentoIngreso <> Nothing Then
            cadena = cadena & " AND IDDocumentoIngreso LIKE '" & EscapaTextoSql(IDDocumentoIngreso) & "%'"
        End If
        If IDDetalleIngreso <> 0 Then
            cadena = cadena & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString()
        End If
        If IDProducto <> Nothing Then
            cadena = cadena & " AND C.IDProducto LIKE '" & EscapaTextoSql(IDProducto) & "%'"
        End If
        If IDUbicacion <> 0 Then
            cadena = cadena & " AND C.IDUbicacion = " & IDUbicacion.ToString()
        End If
        If IDEstadoCalidad <> Nothing Then
            cadena = cadena & " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        End If
        If LoteInterno <> Nothing Then
            cadena = cadena & " AND LoteInterno LIKE '" & EscapaTextoSql(LoteInterno) & "%'"
        End If
        ' The default sort uses the unqualified IDConjunto, the same column the exclusion test
        ' above refers to.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadena += " ORDER BY IDConjunto"
        Else
            cadena = cadena & ClausulaOrden(CampoOrdena, TipoOrdena)
        End If
        Return cadena
    End Function
End Class
