' Builds SQL text for inventory queries over the Conjunto table and its related task, product,
' location and destination tables. Every function reads its filter values from the class's own
' properties rather than from arguments, and returns only the query string; running it is left to
' the caller. Most optional filters are added only when the property differs from Nothing, so a
' property left at its default value means "no filter on this column". Text values pass through
' EscapaTextoSql or Replace before being placed between quotes, while numeric values are appended
' with ToString.
Imports System.Data.OleDb
Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements IDisposable

#Region "Sentencias SQL"

#Region "Sentencias SQL: Inventario"
    ''' <summary>
    ''' Returns a single-value query, aliased nRegistros, that sums Cantidad over sets joined to at
    ''' least one ConjuntoTarea row of the requested task type or types. Because CriterioSurtido is
    ''' an inner join, sets whose company and product have no CriterioSurtido row add nothing to the
    ''' sum. The two left joins never remove rows, so sets with no location or no destination still
    ''' count.
    ''' </summary>
    Private Function _CreaCadenaSumaCantidadPorTipoTarea() As String
        Dim cmd2 As String = "SELECT SUM(C.Cantidad)nRegistros" & ControlChars.NewLine
        cmd2 &= " FROM Conjunto C" & ControlChars.NewLine
        cmd2 &= "   INNER JOIN ConjuntoTarea CT ON C.IDConjunto = CT.IDConjunto" & ControlChars.NewLine
        cmd2 &= "   INNER JOIN Producto P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto" & ControlChars.NewLine
        cmd2 &= "   INNER JOIN CriterioSurtido CS ON P.IDCompania = CS.IDCompania AND P.IDProducto = CS.IDProducto" & ControlChars.NewLine
        cmd2 &= "   LEFT JOIN Ubicacion U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion" & ControlChars.NewLine
        cmd2 &= "   LEFT JOIN Destino D ON C.IDDestino = D.IDDestino" & ControlChars.NewLine
        ' The constant true condition lets every filter below begin with " AND" whether or not an
        ' earlier filter was added.
        cmd2 &= " WHERE 1=1" & ControlChars.NewLine

        ' A ListaTipoTarea equal to Nothing selects the single IDTipoTarea value. Otherwise
        ' _ListaEnteros turns the list into the body of an IN clause, and IDTipoTarea is ignored.
        If ListaTipoTarea = Nothing Then
            cmd2 &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString & ControlChars.NewLine
        Else
            cmd2 &= " AND CT.IDTipoTarea IN (" & _ListaEnteros(ListaTipoTarea) & ")" & ControlChars.NewLine
        End If
        ' LIKE with a trailing % is a prefix match. For example, IDConjunto "AB" matches sets
        ' "AB", "AB1" and "AB123".
        If IDConjunto <> Nothing Then cmd2 &= " AND C.IDConjunto LIKE '" & EscapaTextoSql(IDConjunto) & "%'" & ControlChars.NewLine
        ' Numeric filters are appended unquoted through ToString, so their text must be a valid
        ' SQL number.
        If IDBodega <> Nothing Then cmd2 &= " AND C.IDBodega = " & IDBodega.ToString & ControlChars.NewLine
        If IDCompania <> Nothing Then cmd2 &= " AND C.IDCompania = " & IDCompania.ToString & ControlChars.NewLine
        If IDTipoContenedor <> Nothing Then cmd2 &= " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString & ControlChars.NewLine
        If IDContenedor <> Nothing Then cmd2 &= " AND C.IDContenedor LIKE '" & EscapaTextoSql(IDContenedor) & "%'" & ControlChars.NewLine
        If IDDocumentoIngreso <> Nothing Then cmd2 &= " AND C.IDDocumentoIngreso = '" & EscapaTextoSql(IDDocumentoIngreso) & "'" & ControlChars.NewLine
        If IDDetalleIngreso <> Nothing Then cmd2 &= " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString & ControlChars.NewLine
        If IDProducto <> Nothing Then cmd2 &= " AND C.IDProducto LIKE '" & EscapaTextoSql(IDProducto) & "%'" & ControlChars.NewLine
        If IDUbicacion <> Nothing Then cmd2 &= " AND C.IDUbicacion = " & IDUbicacion.ToString & ControlChars.NewLine
        If IDEstadoCalidad <> Nothing Then cmd2 &= " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'" & ControlChars.NewLine
        If LoteInterno <> Nothing Then cmd2 &= " AND C.LoteInterno LIKE '" & EscapaTextoSql(LoteInterno) & "%'" & ControlChars.NewLine
        If IDDestino <> Nothing Then cmd2 &= " AND C.IDDestino = '" & EscapaTextoSql(IDDestino) & "'" & ControlChars.NewLine
        Return cmd2
    End Function

    ''' <summary>
    ''' Uses the same joins and filters as the sum query above but counts sets instead of adding
    ''' quantities. COUNT(DISTINCT) makes a set that matches several ConjuntoTarea rows count only
    ''' once. Keep the two builders' filter lists identical, or a count and a sum taken for the same
    ''' criteria will describe different sets of rows.
    ''' </summary>
    Private Function _CreaCadenaSumaDistintosConjuntoPorTipoTarea() As String
        Dim cmd3 As String = "SELECT COUNT(DISTINCT C.IDCONJUNTO)nRegistros" & ControlChars.NewLine
        cmd3 &= " FROM Conjunto C" & ControlChars.NewLine
        cmd3 &= "   INNER JOIN ConjuntoTarea CT ON C.IDConjunto = CT.IDConjunto" & ControlChars.NewLine
        cmd3 &= "   INNER JOIN Producto P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto" & ControlChars.NewLine
        cmd3 &= "   INNER JOIN CriterioSurtido CS ON P.IDCompania = CS.IDCompania AND P.IDProducto = CS.IDProducto" & ControlChars.NewLine
        cmd3 &= "   LEFT JOIN Ubicacion U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion" & ControlChars.NewLine
        cmd3 &= "   LEFT JOIN Destino D ON C.IDDestino = D.IDDestino" & ControlChars.NewLine
        cmd3 &= " WHERE 1=1" & ControlChars.NewLine

        ' The task-type filter works the same way as in the sum query, either one IDTipoTarea or
        ' an IN list built from ListaTipoTarea.
        If ListaTipoTarea = Nothing Then
            cmd3 &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString & ControlChars.NewLine
        Else
            cmd3 &= " AND CT.IDTipoTarea IN (" & _ListaEnteros(ListaTipoTarea) & ")" & ControlChars.NewLine
        End If
        If IDConjunto <> Nothing Then cmd3 &= " AND C.IDConjunto LIKE '" & EscapaTextoSql(IDConjunto) & "%'" & ControlChars.NewLine
        If IDBodega <> Nothing Then cmd3 &= " AND C.IDBodega = " & IDBodega.ToString & ControlChars.NewLine
        If IDCompania <> Nothing Then cmd3 &= " AND C.IDCompania = " & IDCompania.ToString & ControlChars.NewLine
        If IDTipoContenedor <> Nothing Then cmd3 &= " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString & ControlChars.NewLine
        If IDContenedor <> Nothing Then cmd3 &= " AND C.IDContenedor LIKE '" & EscapaTextoSql(IDContenedor) & "%'" & ControlChars.NewLine
        If IDDocumentoIngreso <> Nothing Then cmd3 &= " AND C.IDDocumentoIngreso = '" & EscapaTextoSql(IDDocumentoIngreso) & "'" & ControlChars.NewLine
        If IDDetalleIngreso <> Nothing Then cmd3 &= " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString & ControlChars.NewLine
        If IDProducto <> Nothing Then cmd3 &= " AND C.IDProducto LIKE '" & EscapaTextoSql(IDProducto) & "%'" & ControlChars.NewLine
        If IDUbicacion <> Nothing Then cmd3 &= " AND C.IDUbicacion = " & IDUbicacion.ToString & ControlChars.NewLine
        If IDEstadoCalidad <> Nothing Then cmd3 &= " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'" & ControlChars.NewLine
        If LoteInterno <> Nothing Then cmd3 &= " AND C.LoteInterno LIKE '" & EscapaTextoSql(LoteInterno) & "%'" & ControlChars.NewLine
        If IDDestino <> Nothing Then cmd3 &= " AND C.IDDestino = '" & EscapaTextoSql(IDDestino) & "'" & ControlChars.NewLine
        Return cmd3
    End Function

    ''' <summary>
    ''' Lists full set details for sets that have no ConjuntoTarea row with task type 1 or 13,
    ''' whatever other tasks they carry. Here CriterioSurtido is a left outer join, so sets without
    ''' a criterion are kept and their Pesar column comes back NULL.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaConjuntosYaVerificados(ByVal cadOuter As String) As String
        Dim cmd As String = "SELECT C.IDConjunto, C.IDBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso,"
        cmd &= " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida,"
        cmd &= " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cmd &= " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        cmd &= " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, U.NombreUbicacion"
        cmd &= " FROM Conjunto C "
        cmd &= " INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto "
        cmd &= " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        cmd &= " LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto "
        cmd &= " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        ' The subquery is not tied to the outer row, so it checks every task row in the table. A
        ' set is excluded as soon as any one of its tasks has type 1 or 13.
        cmd &= " WHERE C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea CT WHERE CT.IDTipoTarea IN (1,13)) "
        If IDConjunto <> Nothing Then cmd &= " AND C.IDConjunto LIKE '" & EscapaTextoSql(IDConjunto) & "%'"
        If IDBodega <> Nothing Then cmd &= " AND C.IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then cmd &= " AND C.IDCompania = " & IDCompania.ToString
        If IDTipoContenedor <> Nothing Then cmd &= " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        If IDContenedor <> Nothing Then cmd &= " AND C.IDContenedor LIKE '" & EscapaTextoSql(IDContenedor) & "%'"
        If IDDocumentoIngreso <> Nothing Then cmd &= " AND C.IDDocumentoIngreso = '" & EscapaTextoSql(IDDocumentoIngreso) & "'"
        If IDDetalleIngreso <> Nothing Then cmd &= " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        If IDProducto <> Nothing Then cmd &= " AND C.IDProducto LIKE '" & EscapaTextoSql(IDProducto) & "%'"
        If IDUbicacion <> Nothing Then cmd &= " AND C.IDUbicacion = " & IDUbicacion.ToString
        If IDEstadoCalidad <> Nothing Then cmd &= " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        If LoteInterno <> Nothing Then cmd &= " AND C.LoteInterno LIKE '" & EscapaTextoSql(LoteInterno) & "%'"
        If IDDestino <> Nothing Then cmd &= " AND C.IDDestino = '" & EscapaTextoSql(IDDestino) & "'"
        ' Both CampoOrdena and TipoOrdena must be set before ClausulaOrden is used. If either is
        ' missing, the result falls back to ordering by IDConjunto.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cmd &= " ORDER BY C.IDConjunto"
        Else
            cmd &= ClausulaOrden(CampoOrdena, TipoOrdena)
        End If
        Return cmd
    End Function

    'Seleccona Pendientes de inventario
    Private Function _CreaCadenaSeleccionaTipoTareaConDetalleConAnden(ByVal cadOuter As String) As String
        ' Each set is joined to its tasks of type IDTipoTarea. Through UbicacionAnden, the task's
        ' current location (CT.IDUbicacionActual in CT.IDBodega) is then linked to an Anden row,
        ' which supplies A.IDAnden and A.Nombre.
        Dim cmd As String = "SELECT C.IDConjunto, C.IDBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso,"
        cmd &= " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida,"
        cmd &= " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cmd &= " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        cmd &= " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar,"
        cmd &= " A.IDAnden, A.Nombre, U.NombreUbicacion"
        ' The comma-separated tables are inner joins, with their conditions in the WHERE clause. A
        ' set whose task's current location has no UbicacionAnden and Anden match is left out of
        ' the result.
        cmd &= " FROM ConjuntoTarea CT, UbicacionAnden UA, Anden A, Conjunto C "
        cmd &= " INNER JOIN Producto P ON P.IDCompania = C.IDCompania AND P.IDProducto = C.IDProducto "
        cmd &= " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        cmd &= " LEFT OUTER JOIN CriterioSurtido CS ON CS.IDCompania = P.IDCompania AND CS.IDProducto = P.IDProducto "
        cmd &= " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        cmd &= " WHERE C.IDConjunto = CT.IDConjunto "
        ' IDTipoTarea is always applied here and is never optional, unlike the other filters.
        ' IDEstadoTarea further limits the tasks to one state only when it is set.
        cmd &= " AND CT.IDTipoTarea = " & IDTipoTarea.ToString
        If IDEstadoTarea <> Nothing Then cmd &= " AND CT.IDEstadoTarea = " & IDEstadoTarea.ToString
        cmd &= " AND CT.IDBodega = UA.IDBodega"
        cmd &= " AND CT.IDUbicacionActual = UA.IDUbicacion"
        cmd &= " AND UA.IDBodega = A.IDBodega"
        cmd &= " AND UA.IDAnden = A.IDAnden"
        If IDConjunto <> Nothing Then cmd &= " AND C.IDConjunto LIKE '" & EscapaTextoSql(IDConjunto) & "%'"
        If IDBodega <> Nothing Then cmd &= " AND C.IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then cmd &= " AND C.IDCompania = " & IDCompania.ToString
        If IDTipoContenedor <> Nothing Then cmd &= " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        If IDContenedor <> Nothing Then cmd &= " AND C.IDContenedor LIKE '" & EscapaTextoSql(IDContenedor) & "%'"
        If IDDocumentoIngreso <> Nothing Then cmd &= " AND C.IDDocumentoIngreso = '" & EscapaTextoSql(IDDocumentoIngreso) & "'"
        If IDDetalleIngreso <> Nothing Then cmd &= " AND C.IDDetalleIngreso = " & IDDetalleIngreso.ToString
        If IDProducto <> Nothing Then cmd &= " AND C.IDProducto LIKE '" & EscapaTextoSql(IDProducto) & "%'"
        If IDUbicacion <> Nothing Then cmd &= " AND C.IDUbicacion = " & IDUbicacion.ToString
        If IDEstadoCalidad <> Nothing Then cmd &= " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        If LoteInterno <> Nothing Then cmd &= " AND C.LoteInterno LIKE '" & EscapaTextoSql(LoteInterno) & "%'"
        ' The dock filter uses A.IDAnden from the task's current location, not the set's own
        ' IDUbicacion.
        If IDAnden <> Nothing Then cmd &= " AND A.IDAnden = " & IDAnden.ToString

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cmd &= " ORDER BY C.IDConjunto"
        Else
            cmd &= ClausulaOrden(CampoOrdena, TipoOrdena)
        End If
        Return cmd
    End Function

    ''' <summary>
    ''' Lists sets of one product at one exact location, along with the display names of their
    ''' warehouse, company, container type, quality state and unit of measure. The four key filters
    ''' IDBodega, IDUbicacion, IDCompania and IDProducto are always added, so callers must fill them
    ''' in first.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaProductoUbicacion(ByVal cadOuter As String) As String
        Dim cmd As String = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        cmd &= " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        cmd &= " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        cmd &= " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        cmd &= " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cmd &= " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        ' NULL IDOrigen adds a constant empty column, so the result has an IDOrigen field even
        ' though no table provides it.
        cmd &= " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar,C.FechaFabricacion, U.NombreUbicacion, C.IDArmadoOrigen, A.VolumenContenedor, NULL IDOrigen,C.Precio,C.Peso,C.Contador"
        ' All of these comma-listed tables are inner joins. A set missing any matching Bodega,
        ' Compania, TipoContenedor, EstadoCalidad, Producto, UnidadMedida or CriterioSurtido row
        ' is not returned.
        cmd &= " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        cmd &= " UnidadMedida UM, CriterioSurtido CS, Conjunto C "
        cmd &= " LEFT OUTER JOIN Ubicacion U ON U.IDBodega =C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        cmd &= " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        ' The Armado join only supplies VolumenContenedor from the set's IDArmadoOrigen. Sets with
        ' no matching Armado row still appear, with NULL volume.
        cmd &= " LEFT OUTER JOIN Armado A ON A.IDArmado = C.IDArmadoOrigen "
        cmd &= " WHERE C.IDBodega = B.IDBodega"
        cmd &= " AND C.IDCompania = Cia.IDCompania"
        cmd &= " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        cmd &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        cmd &= " AND C.IDCompania = P.IDCompania"
        cmd &= " AND C.IDProducto = P.IDProducto"
        cmd &= " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        cmd &= " AND P.IDCompania = CS.IDCompania"
        cmd &= " AND P.IDProducto = CS.IDProducto"
        cmd &= " AND C.IDBodega = " & IDBodega.ToString
        cmd &= " AND C.IDUbicacion = " & IDUbicacion.ToString
        cmd &= " AND C.IDCompania = " & IDCompania.ToString
        ' Replace doubles each single quote so the value stays inside the SQL literal. For
        ' example, O'B becomes O''B.
        cmd &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' This is the only builder with no default order. Unless both sort properties are set, no
        ' ORDER BY is added and the row order is left to the database.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing Then cmd &= ClausulaOrden(CampoOrdena, TipoOrdena)
        Return cmd
    End Function

    ''' <summary>
    ''' Lists the same product-at-location rows as the previous builder, but only for sets with no
    ''' task other than type 5. Sets with no tasks, or with only type 5 tasks, remain. Optional lot,
    ''' expiry, quality and pack-size filters can narrow the match further.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaProductoUbicacionSinMovimientoPendiente(ByVal cadOuter As String) As String
        Dim cmd As String = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        cmd &= " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        cmd &= " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        cmd &= " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        cmd &= " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        cmd &= " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        cmd &= " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, CS.Pesar, U.NombreUbicacion, C.IDArmadoOrigen"
        cmd &= " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        cmd &= " UnidadMedida UM, CriterioSurtido CS, Conjunto C "
        cmd &= " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        cmd &= " LEFT OUTER JOIN  Destino D ON D.IDDestino = C.IDDestino "
        cmd &= " WHERE C.IDBodega = B.IDBodega"
        cmd &= " AND C.IDCompania = Cia.IDCompania"
        cmd &= " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        cmd &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        cmd &= " AND C.IDCompania = P.IDCompania"
        cmd &= " AND C.IDProducto = P.IDProducto"
        cmd &= " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        cmd &= " AND P.IDCompania = CS.IDCompania"
        cmd &= " AND P.IDProducto = CS.IDProducto"
        ' The subquery collects every set that has at least one task whose type is not 5. Any such
        ' set is removed, even if it also has a type 5 task.
        cmd &= " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea <> 5)"
        cmd &= " AND C.IDBodega = " & IDBodega.ToString
        cmd &= " AND C.IDUbicacion = " & IDUbicacion.ToString
        cmd &= " AND C.IDCompania = " & IDCompania.ToString
        cmd &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        If LoteProveedor <> Nothing Then cmd &= " AND C.LoteProveedor = '" & EscapaTextoSql(LoteProveedor) & "'"
        If LoteFabricante <> Nothing Then cmd &= " AND C.LoteFabricante = '" & EscapaTextoSql(LoteFabricante) & "'"
        ' FechaCaducidad is turned into SQL text by General_Module.FormateaFecha and appended
        ' without added quotes, so that function's output must already form a complete date
        ' literal.
        If FechaCaducidad <> Nothing Then cmd &= " AND C.FechaCaducidad = " & General_Module.FormateaFecha(FechaCaducidad)
        If IDEstadoCalidad <> Nothing Then cmd &= " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        ' The pack-size filter is applied only when both CajaXConjunto and UnidadXCaja are set. If
        ' only one is set, neither condition is added.
        If CajaXConjunto <> Nothing And UnidadXCaja <> Nothing Then cmd &= " AND C.CajaXConjunto='" & CajaXConjunto & "'" & " AND C.UnidadXCaja='" & UnidadXCaja & "'"
        ' The default order puts sets with a higher IDEstadoCalidad first, then orders by
        ' IDConjunto.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cmd &= " ORDER BY C.IDEstadoCalidad DESC, IDConjunto ASC"
        Else
            cmd &= ClausulaOrden(CampoOrdena, TipoOrdena)
        End If
        Return cmd
    End Function


    'Compara inventario Actualizado con Inventario fisico
    Private Function _CreaCadenaSeleccionaInventarioProductoConUbicacionAnden() As String
        'Inventario existente
        Dim cmd As String = "SELECT C.IDCompania, C.IDProducto, P.Nombre NombreProducto,"
        ' The first branch totals the units already stored, grouped by the use and type of the
        ' location each set occupies (C.IDBodega and C.IDUbicacion).
        cmd &= " U.IDUsoUbicacion, UU.Nombre NombreUsoUbicacion,"
        cmd &= " U.IDTipoUbicacion, TU.Nombre NombreTipoUbicacion,"
        cmd &= " C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        cmd &= " SUM(C.Cantidad) Unidades"
        cmd &= " FROM Conjunto C, Producto P, Ubicacion U, UsoUbicacion UU, TipoUbicacion TU, EstadoCalidad EC"
        cmd &= " WHERE C.IDCompania = P.IDCompania"
        cmd &= " AND C.IDProducto = P.IDProducto"
        cmd &= " AND C.IDBodega = U.IDBodega"
        cmd &= " AND C.IDUbicacion = U.IDUbicacion"
        cmd &= " AND U.IDUsoUbicacion = UU.IDUsoUbicacion"
        cmd &= " AND U.IDTipoUbicacion = TU.IDTipoUbicacion"
        cmd &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        cmd &= " AND C.IDBodega = " & IDBodega.ToString
        cmd &= " AND C.IDCompania = " & IDCompania.ToString
        cmd &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        If IDEstadoCalidad <> Nothing Then cmd &= " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        ' Every non-aggregated column in the select list must appear in this GROUP BY. If a column
        ' is added above without being added here, the query fails.
        cmd &= " GROUP BY C.IDCompania, C.IDProducto, P.Nombre, "
        cmd &= " U.IDUsoUbicacion, UU.Nombre, "
        cmd &= " U.IDTipoUbicacion, TU.Nombre, "
        cmd &= " C.IDEstadoCalidad, EC.Nombre"
        ' UNION ALL keeps both branches' rows even when they share the same grouping. For example,
        ' 10 units of quality state A already in a storage-type location and 4 pending units whose
        ' task location has the same use and type come back as two rows, 10 and 4, rather than one
        ' row of 14.
        cmd &= " UNION ALL"
        'Inventario proximo a ingresar
        cmd &= " SELECT C.IDCompania, C.IDProducto, P.Nombre NombreProducto,"
        cmd &= " U.IDUsoUbicacion, UU.Nombre NombreUsoUbicacion, "
        cmd &= " U.IDTipoUbicacion, TU.Nombre NombreTipoUbicacion, "
        cmd &= " C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        cmd &= " SUM(Cantidad) Unidades"
        cmd &= " FROM Conjunto C, ConjuntoTarea CT, Producto P, Ubicacion U, UsoUbicacion UU, TipoUbicacion TU, EstadoCalidad EC"
        cmd &= " WHERE C.IDConjunto = CT.IDConjunto"
        cmd &= " AND C.IDCompania = P.IDCompania"
        cmd &= " AND C.IDProducto = P.IDProducto"
        ' Sets without a location of their own take their location use and type from the task's
        ' current location, joined on CT.IDBodega and CT.IDUbicacionActual.
        cmd &= " AND CT.IDBodega  = U.IDBodega"
        cmd &= " AND CT.IDUbicacionActual = U.IDUbicacion"
        cmd &= " AND U.IDUsoUbicacion = UU.IDUsoUbicacion"
        cmd &= " AND U.IDTipoUbicacion = TU.IDTipoUbicacion"
        cmd &= " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        cmd &= " AND C.IDBodega = " & IDBodega.ToString
        cmd &= " AND C.IDCompania = " & IDCompania.ToString
        cmd &= " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        If IDEstadoCalidad <> Nothing Then cmd &= " AND C.IDEstadoCalidad = '" & EscapaTextoSql(IDEstadoCalidad) & "'"
        ' The IS NULL check limits this branch to sets that have no location yet. A set counted
        ' here therefore cannot also be counted in the first branch, which requires a matching
        ' Ubicacion row for C.IDUbicacion.
        cmd &= " AND C.IDUbicacion IS NULL"
        cmd &= " AND CT.IDTipoTarea = 2" 'Ingreso
        cmd &= " GROUP BY C.IDCompania, C.IDProducto, P.Nombre, "
        cmd &= " U.IDUsoUbicacion, UU.Nombre, "
        cmd &= " U.IDTipoUbicacion, TU.Nombre, "
        cmd &= " C.IDEstadoCalidad, EC.Nombre"

        ' The ORDER BY comes after the second branch and sorts the combined union. Any columns
        ' passed through CampoOrdena must use names that are valid for the whole union result.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cmd &= " ORDER BY C.IDCompania, C.IDProducto"
        Else
            cmd &= ClausulaOrden(CampoOrdena, TipoOrdena)
        End If
        Return cmd
    End Function

#End Region ' "Sentencias SQL: Inventario"

#End Region ' "Sentencias SQL"

End Class
