' Builds SQL SELECT strings over Conjunto and its lookup tables from the filter properties of
' Conjunto_Class: IDBodega, IDCompania, IDProducto, IDEstadoCalidad, IDUsoUbicacion,
' IDTipoUbicacion, IDUbicacion, IDContenedor and IDUsuario. Each function only returns text and
' runs nothing, so the caller must set the relevant properties first and then execute the result.
' The 'Sin' queries leave out rows that have a type 8 task in state 9, and through UNION ALL they
' add rows with no IDUbicacion, placed at the IDUbicacionActual of a type 2 task. The 'En' queries
' return only the type 8, state 9 rows, and 'Con' returns both kinds without that exclusion.
' Aggregate builders total Cantidad per location use, location type and quality state, while
' detail builders list individual rows. Most builders end with an ORDER BY taken from CampoOrdena
' and TipoOrdena when both are set.
Imports Microsoft.Win32
Imports System.Data.SqlClient

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements IDisposable

    ''' <summary>
    ''' Totals units of one product per location use, location type and quality state, in two
    ''' grouped branches joined by UNION ALL. The first branch counts Conjunto rows at their own
    ''' IDUbicacion. The second counts rows whose IDUbicacion is null, placing them by the
    ''' IDUbicacionActual of their type 2 task. UNION ALL does not merge results, so the same group
    ''' key can come back twice, once from each branch, and a caller needing one total per group
    ''' must add them.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaInventarioProductoSinUbicacionAnden() As String
        Dim Str As String

        Str = "SELECT C.IDCompania, C.IDProducto, P.Nombre NombreProducto,"
        Str = Str & " U.IDUsoUbicacion, UU.Nombre NombreUsoUbicacion,"
        Str = Str & " U.IDTipoUbicacion, TU.Nombre NombreTipoUbicacion,"
        Str = Str & " C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        Str = Str & " SUM(Cantidad) Unidades"
        Str = Str & " FROM Conjunto C, Producto P, Ubicacion U, UsoUbicacion UU, TipoUbicacion TU, EstadoCalidad EC"
        Str = Str & " WHERE C.IDCompania = P.IDCompania"
        Str = Str & " AND C.IDProducto = P.IDProducto"
        Str = Str & " AND C.IDBodega = U.IDBodega"
        Str = Str & " AND C.IDUbicacion = U.IDUbicacion"
        Str = Str & " AND U.IDUsoUbicacion = UU.IDUsoUbicacion"
        Str = Str & " AND U.IDTipoUbicacion = TU.IDTipoUbicacion"
        Str = Str & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        ' The NOT IN subquery removes every Conjunto that has at least one ConjuntoTarea row of
        ' type 8 in state 9; the companion En builder returns exactly those rows.
        Str = Str & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        Str = Str & " WHERE IDTipoTarea = 8"
        Str = Str & " AND IDEstadoTarea = 9)"
        Str = Str & " AND C.IDBodega = " & IDBodega.ToString
        Str = Str & " AND C.IDCompania = " & IDCompania.ToString
        ' Single quotes in IDProducto are doubled so the literal stays closed; for example AB'1 is
        ' written as 'AB''1'.
        Str = Str & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' In VB, comparing a String with vbNullString treats Nothing and "" as equal. The quality
        ' filter is therefore added only when IDEstadoCalidad has text; otherwise every quality
        ' state is totaled.
        If IDEstadoCalidad <> vbNullString Then
            Str = Str & " AND C.IDEstadoCalidad = '" & IDEstadoCalidad & "'"
        End If
        Str = Str & " GROUP BY C.IDCompania, C.IDProducto, P.Nombre, "
        Str = Str & " U.IDUsoUbicacion, UU.Nombre, "
        Str = Str & " U.IDTipoUbicacion, TU.Nombre, "
        Str = Str & " C.IDEstadoCalidad, EC.Nombre"

        ' Both branches must keep the same ten columns in the same order, because UNION ALL pairs
        ' columns by position. A column added to one branch must also be added to the other.
        Str = Str & " UNION ALL"

        Str = Str & " SELECT C.IDCompania, C.IDProducto, P.Nombre NombreProducto,"
        Str = Str & " U.IDUsoUbicacion, UU.Nombre NombreUsoUbicacion, "
        Str = Str & " U.IDTipoUbicacion, TU.Nombre NombreTipoUbicacion, "
        Str = Str & " C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        Str = Str & " SUM(C.Cantidad) Unidades"
        Str = Str & " FROM Conjunto C, ConjuntoTarea CT, Producto P, Ubicacion U, UsoUbicacion UU, TipoUbicacion TU, EstadoCalidad EC"
        Str = Str & " WHERE C.IDConjunto = CT.IDConjunto"
        Str = Str & " AND C.IDCompania = P.IDCompania"
        Str = Str & " AND C.IDProducto = P.IDProducto"
        ' The location comes from the task row, not the Conjunto, because this branch only takes
        ' rows whose own IDUbicacion is null. Ubicacion is joined on CT.IDBodega and
        ' CT.IDUbicacionActual.
        Str = Str & " AND CT.IDBodega  = U.IDBodega"
        Str = Str & " AND CT.IDUbicacionActual = U.IDUbicacion"
        Str = Str & " AND U.IDUsoUbicacion = UU.IDUsoUbicacion"
        Str = Str & " AND U.IDTipoUbicacion = TU.IDTipoUbicacion"
        Str = Str & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        Str = Str & " AND C.IDBodega = " & IDBodega.ToString
        Str = Str & " AND C.IDCompania = " & IDCompania.ToString
        Str = Str & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        If IDEstadoCalidad <> vbNullString Then
            Str = Str & " AND C.IDEstadoCalidad = '" & IDEstadoCalidad & "'"
        End If
        ' The first branch needs C.IDUbicacion = U.IDUbicacion, which a null never satisfies.
        ' Requiring null here keeps the two branches from counting the same Conjunto.
        Str = Str & " AND C.IDUbicacion IS NULL"
        Str = Str & " AND CT.IDTipoTarea = 2"
        Str = Str & " GROUP BY C.IDCompania, C.IDProducto, P.Nombre, "
        Str = Str & " U.IDUsoUbicacion, UU.Nombre, "
        Str = Str & " U.IDTipoUbicacion, TU.Nombre, "
        Str = Str & " C.IDEstadoCalidad, EC.Nombre"

        ' Both sort fields must be non-empty to override the default. With CampoOrdena "Unidades"
        ' and TipoOrdena "DESC" the text ends " ORDER BY Unidades DESC"; if either is empty it
        ' ends " ORDER BY C.IDCompania, C.IDProducto". Placed after the last branch, the ORDER BY
        ' sorts the whole union.
        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            Str = Str & " ORDER BY C.IDCompania, C.IDProducto"
        Else
            Str = Str & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaInventarioProductoSinUbicacionAnden = Str
    End Function
    ''' <summary>
    ''' Totals the same groups as the Sin builder, but only for Conjunto rows at a location that
    ''' have a type 8 task in state 9. These rows are joined through ConjuntoTarea rather than
    ''' excluded by NOT IN. The single branch uses the Conjunto's own IDUbicacion, so rows with a
    ''' null IDUbicacion never appear.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaInventarioProductoEnUbicacionAnden() As String
        Dim Str As String

        Str = "SELECT C.IDCompania, C.IDProducto, P.Nombre NombreProducto,"
        Str = Str & " U.IDUsoUbicacion, UU.Nombre NombreUsoUbicacion,"
        Str = Str & " U.IDTipoUbicacion, TU.Nombre NombreTipoUbicacion,"
        Str = Str & " C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        Str = Str & " SUM(Cantidad) Unidades"
        Str = Str & " FROM Conjunto C, Producto P, Ubicacion U, UsoUbicacion UU, TipoUbicacion TU,"
        Str = Str & " EstadoCalidad EC, ConjuntoTarea CT"
        Str = Str & " WHERE C.IDCompania = P.IDCompania"
        Str = Str & " AND C.IDProducto = P.IDProducto"
        Str = Str & " AND C.IDBodega = U.IDBodega"
        Str = Str & " AND C.IDUbicacion = U.IDUbicacion"
        Str = Str & " AND U.IDUsoUbicacion = UU.IDUsoUbicacion"
        Str = Str & " AND U.IDTipoUbicacion = TU.IDTipoUbicacion"
        Str = Str & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        Str = Str & " AND C.IDConjunto = CT.IDConjunto"
        Str = Str & " AND CT.IDTipoTarea = 8"
        Str = Str & " AND CT.IDEstadoTarea = 9"
        Str = Str & " AND C.IDBodega = " & IDBodega.ToString
        Str = Str & " AND C.IDCompania = " & IDCompania.ToString
        Str = Str & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        If IDEstadoCalidad <> vbNullString Then
            Str = Str & " AND C.IDEstadoCalidad = '" & IDEstadoCalidad & "'"
        End If
        Str = Str & " GROUP BY C.IDCompania, C.IDProducto, P.Nombre, "
        Str = Str & " U.IDUsoUbicacion, UU.Nombre, "
        Str = Str & " U.IDTipoUbicacion, TU.Nombre, "
        Str = Str & " C.IDEstadoCalidad, EC.Nombre"

        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            Str = Str & " ORDER BY C.IDCompania, C.IDProducto"
        Else
            Str = Str & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaInventarioProductoEnUbicacionAnden = Str
    End Function
    ''' <summary>
    ''' Lists individual Conjunto rows for one product, location use, location type and quality
    ''' state, in two UNION ALL branches. The first takes rows at their own location with no task
    ''' filter; the second takes rows with null IDUbicacion, placed by a type 2 task's
    ''' IDUbicacionActual. Unlike the Sin variant, the first branch keeps rows that have a type 8
    ''' task in state 9. IDEstadoCalidad is always compared here, so an empty value matches only
    ''' rows whose state is the empty string.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalConUbicacionAnden(ByVal cadOuter As String) As String

        Dim consulta As String
        consulta = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        consulta = consulta & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        consulta = consulta & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        consulta = consulta & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        consulta = consulta & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        consulta = consulta & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        consulta = consulta & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"
        consulta = consulta & " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        consulta = consulta & " UnidadMedida UM, Ubicacion U, Conjunto C "
        ' Destino is left-joined, so a row with no IDDestino is kept with a null NombreDestino.
        ' All other lookups are inner joins and drop any Conjunto whose referenced row is missing.
        consulta = consulta & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        consulta = consulta & " WHERE C.IDBodega = B.IDBodega"
        consulta = consulta & " AND C.IDCompania = Cia.IDCompania"
        consulta = consulta & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        consulta = consulta & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        consulta = consulta & " AND C.IDCompania = P.IDCompania"
        consulta = consulta & " AND C.IDProducto = P.IDProducto"
        consulta = consulta & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        consulta = consulta & " AND C.IDBodega = U.IDBodega"
        consulta = consulta & " AND C.IDUbicacion = U.IDUbicacion"
        consulta = consulta & " AND C.IDBodega = " & IDBodega.ToString
        consulta = consulta & " AND C.IDCompania = " & IDCompania.ToString
        consulta = consulta & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        consulta = consulta & " AND U.IDUsoUbicacion = " & IDUsoUbicacion.ToString
        consulta = consulta & " AND U.IDTipoUbicacion = " & IDTipoUbicacion.ToString
        consulta = consulta & " AND C.IDEstadoCalidad = '" & IDEstadoCalidad & "'"

        consulta = consulta & " UNION ALL"

        ' C.IDConjunto is qualified here because ConjuntoTarea also has an IDConjunto column.
        ' CT.IDUbicacionActual is aliased as IDUbicacion so this branch's columns line up by name
        ' and position with the first branch.
        consulta = consulta & " SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        consulta = consulta & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        consulta = consulta & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        consulta = consulta & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        consulta = consulta & " CT.IDUbicacionActual IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        consulta = consulta & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        consulta = consulta & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"
        consulta = consulta & " FROM ConjuntoTarea CT, Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, "
        consulta = consulta & " Producto P, UnidadMedida UM, Ubicacion U, Conjunto C "
        consulta = consulta & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        consulta = consulta & " WHERE C.IDConjunto = CT.IDConjunto"
        consulta = consulta & " AND C.IDBodega = B.IDBodega"
        consulta = consulta & " AND C.IDCompania = Cia.IDCompania"
        consulta = consulta & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        consulta = consulta & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        consulta = consulta & " AND C.IDCompania = P.IDCompania"
        consulta = consulta & " AND C.IDProducto = P.IDProducto"
        consulta = consulta & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        consulta = consulta & " AND CT.IDBodega  = U.IDBodega"
        consulta = consulta & " AND CT.IDUbicacionActual = U.IDUbicacion"
        consulta = consulta & " AND C.IDBodega = " & IDBodega.ToString
        consulta = consulta & " AND C.IDCompania = " & IDCompania.ToString
        consulta = consulta & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' IDUsoUbicacion and IDTipoUbicacion filter the joined Ubicacion row, so in this branch
        ' they test the task's current location rather than the Conjunto's own.
        consulta = consulta & " AND U.IDUsoUbicacion = " & IDUsoUbicacion.ToString
        consulta = consulta & " AND U.IDTipoUbicacion = " & IDTipoUbicacion.ToString
        consulta = consulta & " AND C.IDEstadoCalidad = '" & IDEstadoCalidad & "'"
        consulta = consulta & " AND C.IDUbicacion IS NULL"
        consulta = consulta & " AND CT.IDTipoTarea = 2"

        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            consulta = consulta & " ORDER BY C.IDConjunto"
        Else
            consulta = consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalConUbicacionAnden = consulta
    End Function
    ''' <summary>
    ''' Row-level counterpart of the Sin totals, with the same two branches as the Con variant plus
    ''' the use and type filters. The first branch drops any Conjunto that has a type 8 task in
    ''' state 9 through the NOT IN subquery. The second branch still lists null-location rows
    ''' through their type 2 task.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalSinUbicacionAnden(ByVal cadOuter As String) As String

        Dim consulta As String
        consulta = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        consulta = consulta & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        consulta = consulta & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        consulta = consulta & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        consulta = consulta & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        consulta = consulta & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        consulta = consulta & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"
        consulta = consulta & " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        consulta = consulta & " UnidadMedida UM, Ubicacion U, Conjunto C "
        consulta = consulta & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        consulta = consulta & " WHERE C.IDBodega = B.IDBodega"
        consulta = consulta & " AND C.IDCompania = Cia.IDCompania"
        consulta = consulta & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        consulta = consulta & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        consulta = consulta & " AND C.IDCompania = P.IDCompania"
        consulta = consulta & " AND C.IDProducto = P.IDProducto"
        consulta = consulta & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        consulta = consulta & " AND C.IDBodega = U.IDBodega"
        consulta = consulta & " AND C.IDUbicacion = U.IDUbicacion"
        consulta = consulta & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        consulta = consulta & " WHERE IDTipoTarea = 8"
        consulta = consulta & " AND IDEstadoTarea = 9)"
        consulta = consulta & " AND C.IDBodega = " & IDBodega.ToString
        consulta = consulta & " AND C.IDCompania = " & IDCompania.ToString
        consulta = consulta & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        consulta = consulta & " AND U.IDUsoUbicacion = " & IDUsoUbicacion.ToString
        consulta = consulta & " AND U.IDTipoUbicacion = " & IDTipoUbicacion.ToString
        consulta = consulta & " AND C.IDEstadoCalidad = '" & IDEstadoCalidad & "'"

        consulta = consulta & " UNION ALL"

        consulta = consulta & " SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        consulta = consulta & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        consulta = consulta & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        consulta = consulta & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        consulta = consulta & " CT.IDUbicacionActual IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        consulta = consulta & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor,  C.FacturaOriginal, C.IDRecepcionTransporte, "
        consulta = consulta & " C.CajaXConjunto, C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion "
        consulta = consulta & " FROM ConjuntoTarea CT, Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, "
        consulta = consulta & " Producto P, UnidadMedida UM, Ubicacion U, Conjunto C "
        consulta = consulta & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        consulta = consulta & " WHERE C.IDConjunto = CT.IDConjunto"
        consulta = consulta & " AND C.IDBodega = B.IDBodega"
        consulta = consulta & " AND C.IDCompania = Cia.IDCompania"
        consulta = consulta & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        consulta = consulta & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        consulta = consulta & " AND C.IDCompania = P.IDCompania"
        consulta = consulta & " AND C.IDProducto = P.IDProducto"
        consulta = consulta & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        consulta = consulta & " AND CT.IDBodega  = U.IDBodega"
        consulta = consulta & " AND CT.IDUbicacionActual = U.IDUbicacion"
        consulta = consulta & " AND C.IDBodega = " & IDBodega.ToString
        consulta = consulta & " AND C.IDCompania = " & IDCompania.ToString
        consulta = consulta & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        consulta = consulta & " AND U.IDUsoUbicacion = " & IDUsoUbicacion.ToString
        consulta = consulta & " AND U.IDTipoUbicacion = " & IDTipoUbicacion.ToString
        consulta = consulta & " AND C.IDEstadoCalidad = '" & IDEstadoCalidad & "'"
        consulta = consulta & " AND C.IDUbicacion IS NULL"
        consulta = consulta & " AND CT.IDTipoTarea = 2"

        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            consulta = consulta & " ORDER BY C.IDConjunto"
        Else
            consulta = consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalSinUbicacionAnden = consulta
    End Function
    ''' <summary>
    ''' Row-level counterpart of the En totals: a single branch of Conjunto rows at their own
    ''' location, each joined to a ConjuntoTarea row of type 8 in state 9. It is filtered by
    ''' product, use, type and quality state. Rows without IDUbicacion are dropped by the inner join
    ''' to Ubicacion.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalEnUbicacionAnden(ByVal cadOuter As String) As String

        Dim consulta As String
        consulta = "SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        consulta = consulta & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        consulta = consulta & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        consulta = consulta & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        consulta = consulta & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        consulta = consulta & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        consulta = consulta & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"
        consulta = consulta & " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        consulta = consulta & " UnidadMedida UM, Ubicacion U, ConjuntoTarea CT, Conjunto C "
        consulta = consulta & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        consulta = consulta & " WHERE C.IDBodega = B.IDBodega"
        consulta = consulta & " AND C.IDCompania = Cia.IDCompania"
        consulta = consulta & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        consulta = consulta & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        consulta = consulta & " AND C.IDCompania = P.IDCompania"
        consulta = consulta & " AND C.IDProducto = P.IDProducto"
        consulta = consulta & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        consulta = consulta & " AND C.IDBodega = U.IDBodega"
        consulta = consulta & " AND C.IDUbicacion = U.IDUbicacion"
        consulta = consulta & " AND C.IDConjunto = CT.IDConjunto"
        consulta = consulta & " AND CT.IDTipoTarea = 8"
        consulta = consulta & " AND CT.IDEstadoTarea = 9"
        consulta = consulta & " AND C.IDBodega = " & IDBodega.ToString
        consulta = consulta & " AND C.IDCompania = " & IDCompania.ToString
        consulta = consulta & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        consulta = consulta & " AND U.IDUsoUbicacion = " & IDUsoUbicacion.ToString
        consulta = consulta & " AND U.IDTipoUbicacion = " & IDTipoUbicacion.ToString
        consulta = consulta & " AND C.IDEstadoCalidad = '" & IDEstadoCalidad & "'"

        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            consulta = consulta & " ORDER BY C.IDConjunto"
        Else
            consulta = consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaProductoUsoTipoUbicacionEdoCalEnUbicacionAnden = consulta
    End Function

    ''' <summary>
    ''' Lists every Conjunto in one container with its product, quality and location details. All
    ''' lookups are left joins, so a Conjunto with no location or no matching product or quality row
    ''' still appears, with nulls in those columns. Only IDContenedor filters the result; bodega,
    ''' company and the sort fields are not read, and no ORDER BY is added.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorContenedor(ByVal cadOuter As String) As String

        ' Assigning to the function name sets the return value. Starting it at "" lets each
        ' following line append to it.
        _CreaCadenaSeleccionaPorContenedor = ""
        _CreaCadenaSeleccionaPorContenedor = _CreaCadenaSeleccionaPorContenedor & "SELECT IDConjunto, C.IDProducto, P.Nombre NombreProducto, C.Cantidad, IDDocumentoIngreso, "
        _CreaCadenaSeleccionaPorContenedor = _CreaCadenaSeleccionaPorContenedor & "IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad, C.IDUbicacion, U.IDArea, "
        _CreaCadenaSeleccionaPorContenedor = _CreaCadenaSeleccionaPorContenedor & "U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, C.LoteInterno, C.LoteFabricante, C.LoteProveedor, "
        _CreaCadenaSeleccionaPorContenedor = _CreaCadenaSeleccionaPorContenedor & "U.NombreUbicacion FROM Conjunto C "
        _CreaCadenaSeleccionaPorContenedor = _CreaCadenaSeleccionaPorContenedor & "left join EstadoCalidad EC on C.IDEstadoCalidad=EC.IDEstadoCalidad "
        _CreaCadenaSeleccionaPorContenedor = _CreaCadenaSeleccionaPorContenedor & "left join Producto P on P.IDCompania=C.IDCompania and P.IDProducto=C.IDProducto "
        _CreaCadenaSeleccionaPorContenedor = _CreaCadenaSeleccionaPorContenedor & "left join Ubicacion U on C.IDBodega=U.IDBodega and C.IDUbicacion=U.IDUbicacion "
        _CreaCadenaSeleccionaPorContenedor = _CreaCadenaSeleccionaPorContenedor & "WHERE C.IDContenedor ='" & Replace(IDContenedor, "'", "''") & "'"

    End Function

    ''' <summary>
    ''' Lists pallets of one product at one bodega location for IDCompania, returning IDConjunto
    ''' under the alias Pallet together with product name and quantity. It reads IDUbicacion and
    ''' IDUsuario on top of the filters shared with the other builders, and adds no ORDER BY.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaParaRegistroSalida() As String
        _CreaCadenaSeleccionaParaRegistroSalida = ""
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & "SELECT IDConjunto Pallet, C.IDProducto, P.Nombre, Cantidad"
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " FROM Conjunto C, Producto P"
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " WHERE C.IDCompania = P.IDCompania"
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " AND C.IDProducto = P.IDProducto"
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " AND C.IDCompania = " & IDCompania.ToString
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " AND C.IDBodega = " & IDBodega.ToString
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " AND C.IDUbicacion = " & IDUbicacion.ToString
        ' A Conjunto passes when either test holds. Either it has no task of any type other than
        ' 5, or it has no task that is of a type other than 10, belongs to a user other than
        ' IDUsuario and is in state 5. A Conjunto with no ConjuntoTarea rows at all makes both
        ' subqueries miss, so it passes.
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " AND (C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea <> 5)"
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " OR C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea <> 10"
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " AND IDUsuario <> '" & Replace(IDUsuario, "'", "''") & "'"
        _CreaCadenaSeleccionaParaRegistroSalida = _CreaCadenaSeleccionaParaRegistroSalida & " AND IDEstadoTarea = 5))"
    End Function

    ''' <summary>
    ''' Lists all Conjunto rows of one product in a bodega and company. It leaves out any row with a
    ''' task of type 8 or 9 in any state, which is broader than the type 8, state 9 exclusion of the
    ''' Sin builders.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorProducto(ByVal cadOuter As String) As String

        Dim consulta As String
        consulta = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        consulta = consulta & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        consulta = consulta & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        consulta = consulta & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        consulta = consulta & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        consulta = consulta & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        consulta = consulta & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"
        consulta = consulta & " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        consulta = consulta & " UnidadMedida UM, Conjunto C "
        ' Ubicacion is outer-joined here, so Conjunto rows with a null IDUbicacion appear with
        ' null location columns instead of being dropped.
        consulta = consulta & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        consulta = consulta & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        consulta = consulta & " WHERE C.IDBodega = B.IDBodega"
        consulta = consulta & " AND C.IDCompania = Cia.IDCompania"
        consulta = consulta & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        consulta = consulta & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        consulta = consulta & " AND C.IDCompania = P.IDCompania"
        consulta = consulta & " AND C.IDProducto = P.IDProducto"
        consulta = consulta & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        consulta = consulta & " AND C.IDBodega = " & IDBodega.ToString
        consulta = consulta & " AND C.IDCompania = " & IDCompania.ToString
        consulta = consulta & " AND C.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        consulta = consulta & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea IN (8,9))"

        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            consulta = consulta & " ORDER BY IDConjunto"
        Else
            consulta = consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaPorProducto = consulta
    End Function

    ''' <summary>
    ''' Lists Conjunto rows across all products, in locations of use 3, for the current bodega and
    ''' company.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaSurtidosEnAlmacen() As String

        Dim consulta As String
        consulta = "SELECT IDConjunto,C.IDCompania,C.IDProducto,P.Nombre NombreProducto,C.IDUbicacion,"
        consulta = consulta & " U.IDNave,U.IDArea,U.IDSector,IDPasillo,IDLado,PosX,PosY,Cantidad, U.NombreUbicacion"
        consulta = consulta & " FROM Conjunto C, Ubicacion U, Producto P"
        consulta = consulta & " WHERE C.IDBodega = U.IDBodega"
        consulta = consulta & " AND C.IDUbicacion = U.IDUbicacion"
        consulta = consulta & " AND C.IDCompania = P.IDCompania"
        consulta = consulta & " AND C.IDProducto = P.IDProducto"
        consulta = consulta & " AND U.IDUsoUbicacion = 3"  'Area de Surtido en Almacen
        consulta = consulta & " AND C.IDBodega = " & IDBodega.ToString
        consulta = consulta & " AND C.IDCompania = " & IDCompania.ToString
        ' The subquery has no condition, so any Conjunto with a ConjuntoTarea row of any type or
        ' state is left out.
        consulta = consulta & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea)"

        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            consulta = consulta & " ORDER BY IDConjunto"
        Else
            consulta = consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaSurtidosEnAlmacen = consulta
    End Function

    ''' <summary>
    ''' Lists the Conjuntos at one location, given by IDBodega and IDUbicacion, for every company
    ''' and product, skipping any with a type 8 or 9 task. It is the only builder here that also
    ''' returns C.FechaFabricacion, so code reading that column must use this query.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorUbicacion(ByVal cadOuter As String) As String
        Dim consulta As String
        consulta = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"
        consulta = consulta & " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"
        consulta = consulta & " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"
        consulta = consulta & " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"
        consulta = consulta & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        consulta = consulta & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        consulta = consulta & " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion"
        consulta = consulta & " FROM Bodega B, Compania Cia, TipoContenedor TC, EstadoCalidad EC, Producto P, "
        consulta = consulta & " UnidadMedida UM, Ubicacion U, Conjunto C "
        consulta = consulta & " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "
        consulta = consulta & " WHERE C.IDBodega = B.IDBodega"
        consulta = consulta & " AND C.IDCompania = Cia.IDCompania"
        consulta = consulta & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        consulta = consulta & " AND C.IDEstadoCalidad = EC.IDEstadoCalidad"
        consulta = consulta & " AND C.IDCompania = P.IDCompania"
        consulta = consulta & " AND C.IDProducto = P.IDProducto"
        consulta = consulta & " AND C.IDUnidadMedida = UM.IDUnidadMedida"
        consulta = consulta & " AND C.IDBodega = U.IDBodega"
        consulta = consulta & " AND C.IDUbicacion = U.IDUbicacion"
        consulta = consulta & " AND C.IDBodega = " & IDBodega.ToString
        ' IDUbicacion is written unquoted through ToString, so it is compared as a number.
        consulta = consulta & " AND C.IDUbicacion = " & IDUbicacion.ToString
        consulta = consulta & " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea IN (8,9))"

        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            consulta = consulta & " ORDER BY IDConjunto"
        Else
            consulta = consulta & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        _CreaCadenaSeleccionaPorUbicacion = consulta
    End Function

End Class
