' Builds the T-SQL SELECT text for six searches over Conjunto rows (sets): three that pick sets by
' their ConjuntoTarea tasks, a general search, expired sets, and sets expiring within a date
' range. Each function only returns a string. It reads the search properties already set on the
' instance, so those must be assigned before the call. Every function starts from a fixed column
' list and join, appends an AND clause for each optional property that holds a value, and ends
' with an ORDER BY built from CampoOrdena and TipoOrdena. In five of the six, the ConjuntoTarea
' rows a set has decide whether it is kept.
Imports System.Data.SqlClient

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements System.IDisposable

    '-------------------------------------'
    '-- Funciones que crean la cadena ----'
    '-- SQL para la generación de los ----'
    '-- diferentes procedimientos --------'
    '-------------------------------------'
    Private Function _CreaCadenaSeleccionaSinMovimientoPendienteAduanadoConContenedor(ByVal cadOuter As String) As String

        Dim cadena As String

        ' Lists sets that are not container rows and carry no task other than types 2 and 5, with
        ' the names of their warehouse, company, container type, quality state, product, unit,
        ' destination and location. The lookups matched in WHERE act as inner joins, so a set with
        ' no row in any one of those six lookup tables is dropped.
        cadena = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"

        cadena += " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"

        cadena += " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"

        cadena += " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"

        cadena += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"

        cadena += " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"

        cadena += " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"

        cadena += " FROM Bodega B(NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), Producto P(NOLOCK), "

        ' Conjunto C must stay last in this comma list. The LEFT OUTER JOINs bind only to the
        ' table written just before them, so their ON clauses can refer to C only while C is that
        ' table. Sets with no Ubicacion or Destino row are kept, with NULL in those columns.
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

        ' A set whose IDConjunto equals its IDContenedor is the container row itself, so this
        ' leaves container rows out of the result.
        cadena += " AND C.IDConjunto <> C.IDContenedor"

        ' A set is dropped if it has any ConjuntoTarea row of a type other than 2 or 5. Example: a
        ' set with tasks of types 2 and 5 stays, one with types 2 and 3 is dropped, and one with
        ' no task stays.
        cadena += " AND IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"

        cadena += " WHERE (IDTipoTarea <> 2 AND IDTipoTarea <> 5))"

        ' Comparing with Nothing compares with the type's default, so 0 for a number and Nothing
        ' or an empty string for a string skip the filter. Apostrophes are doubled so the value
        ' stays inside the literal. The trailing % makes this a prefix match: IDConjunto AB gives
        ' LIKE 'AB%', which matches AB1 and AB20.
        If Me.IDConjunto <> Nothing Then
            cadena = cadena & " AND IDConjunto LIKE '" & Replace(Me.IDConjunto, "'", "''") & "%'"
        End If

        If Me.IDBodega <> Nothing Then
            cadena = cadena & " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDCompania <> Nothing Then
            cadena = cadena & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If

        If Me.IDTipoContenedor <> Nothing Then
            cadena = cadena & " AND C.IDTipoContenedor = " & Me.IDTipoContenedor.ToString
        End If

        If Me.IDContenedor <> Nothing Then
            cadena = cadena & " AND IDContenedor LIKE '" & Replace(Me.IDContenedor, "'", "''") & "%'"
        End If

        If Me.IDDocumentoIngreso <> Nothing Then
            ' In this query the receipt document is a prefix match. The other functions here that
            ' filter on it compare it exactly.
            cadena = cadena & " AND IDDocumentoIngreso LIKE '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "%'"
        End If

        If Me.IDDetalleIngreso <> Nothing Then
            cadena = cadena & " AND IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        End If

        If Me.IDProducto <> Nothing Then
            cadena = cadena & " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "%'"
        End If

        If Me.IDUbicacion <> Nothing Then
            cadena = cadena & " AND C.IDUbicacion = " & Me.IDUbicacion.ToString
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            ' The quality state is an exact, quoted match, unlike the prefix filters around it.
            cadena = cadena & " AND C.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        End If

        If Me.LoteInterno <> Nothing Then
            cadena = cadena & " AND LoteInterno LIKE '" & Replace(Me.LoteInterno, "'", "''") & "%'"
        End If

        ' If either the sort field or the direction is missing, the order falls back to
        ' IDConjunto. Otherwise both are appended as given, so CampoOrdena must name a column or
        ' expression of this query and TipoOrdena a direction SQL Server accepts, or the statement
        ' is rejected.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cadena &= " ORDER BY IDConjunto"
        Else
            cadena = cadena & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return cadena

    End Function

    Private Function _CreaCadenaSeleccionaCreadoAduanado(ByVal cadOuter As String) As String

        Dim cadena As String

        ' Lists sets that have a task of type 1 or 2, with the same columns and lookups as the
        ' function above. Container rows are not excluded here.
        cadena = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"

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

        ' IN keeps each set once, however many type 1 or type 2 tasks it has.
        cadena += " AND C.IDConjunto IN (SELECT IDConjunto FROM ConjuntoTarea"

        cadena += " WHERE IDTipoTarea = 1 OR IDTipoTarea = 2)"

        If Me.IDConjunto <> Nothing Then
            cadena = cadena & " AND C.IDConjunto LIKE '" & Replace(Me.IDConjunto, "'", "''") & "%'"
        End If

        If Me.IDBodega <> Nothing Then
            cadena = cadena & " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDCompania <> Nothing Then
            cadena = cadena & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If

        If Me.IDTipoContenedor <> Nothing Then
            cadena = cadena & " AND C.IDTipoContenedor = " & Me.IDTipoContenedor.ToString
        End If

        If Me.IDContenedor <> Nothing Then
            cadena = cadena & " AND C.IDContenedor LIKE '" & Replace(Me.IDContenedor, "'", "''") & "%'"
        End If

        If Me.IDDocumentoIngreso <> Nothing Then
            ' The receipt document must match exactly here. The ID, container, product and lot
            ' filters are prefix matches.
            cadena = cadena & " AND C.IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
        End If

        If Me.IDDetalleIngreso <> Nothing Then
            cadena = cadena & " AND C.IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        End If

        If Me.IDProducto <> Nothing Then
            cadena = cadena & " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "%'"
        End If

        If Me.IDUbicacion <> Nothing Then
            cadena = cadena & " AND C.IDUbicacion = " & Me.IDUbicacion.ToString
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            cadena = cadena & " AND C.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        End If

        If Me.LoteInterno <> Nothing Then
            cadena = cadena & " AND C.LoteInterno LIKE '" & Replace(Me.LoteInterno, "'", "''") & "%'"
        End If

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cadena &= " ORDER BY IDConjunto"
        Else
            cadena = cadena & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return cadena

    End Function

    Private Function _CreaCadenaSeleccionaSinMovimientoPendienteSinApartar(ByVal cadOuter As String) As String

        Dim cadena As String

        ' Lists every set, container rows included, that has no ConjuntoTarea row of type 5. It
        ' also returns FechaFabricacion, which the two functions above do not select.
        cadena = "SELECT IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,"

        cadena += " Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, IDContenedor,"

        cadena += " IDDocumentoIngreso, IDDetalleIngreso, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,"

        cadena += " C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,"

        cadena += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"

        cadena += " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"

        cadena += " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.FechaFabricacion, U.NombreUbicacion"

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

        ' Example: a set with tasks of types 1 and 5 is dropped, while a set with only a type 1
        ' task stays.
        cadena += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"

        cadena += " WHERE IDTipoTarea = 5)"

        If Me.IDConjunto <> Nothing Then
            cadena = cadena & " AND C.IDConjunto LIKE '" & Replace(Me.IDConjunto, "'", "''") & "%'"
        End If

        If Me.IDBodega <> Nothing Then
            cadena = cadena & " AND C.IDBodega = " & Me.IDBodega.ToString
        End If

        If Me.IDCompania <> Nothing Then
            cadena = cadena & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If

        If Me.IDTipoContenedor <> Nothing Then
            cadena = cadena & " AND C.IDTipoContenedor = " & Me.IDTipoContenedor.ToString
        End If

        If Me.IDContenedor <> Nothing Then
            cadena = cadena & " AND C.IDContenedor LIKE '" & Replace(Me.IDContenedor, "'", "''") & "%'"
        End If

        If Me.IDDocumentoIngreso <> Nothing Then
            cadena = cadena & " AND C.IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
        End If

        If Me.IDDetalleIngreso <> Nothing Then
            cadena = cadena & " AND C.IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        End If

        If Me.IDProducto <> Nothing Then
            cadena = cadena & " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "%'"
        End If

        If Me.IDUbicacion <> Nothing Then
            cadena = cadena & " AND C.IDUbicacion = " & Me.IDUbicacion.ToString
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            cadena = cadena & " AND C.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        End If

        If Me.LoteInterno <> Nothing Then
            cadena = cadena & " AND C.LoteInterno LIKE '" & Replace(Me.LoteInterno, "'", "''") & "%'"
        End If

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cadena &= " ORDER BY IDConjunto"
        Else
            cadena = cadena & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return cadena

    End Function

    Private Function _CreaCadenaSeleccionaBuscaGeneral(ByVal cadOuter As String) As String

        Dim cadena As New System.Text.StringBuilder

        ' A general search over all sets, whatever tasks they have. It builds the text with a
        ' StringBuilder, appending each fragment in the order the statement needs.
        cadena.Append("SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania,")

        cadena.Append(" Cia.Nombre NombreCompania, C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.IDContenedor,")

        ' IDDocumentoSalida, IDDetalleSalida and IDSubdetalleSalida are constant NULL columns. No
        ' exit-document table is joined.
        cadena.Append(" C.IDDocumentoIngreso, C.IDDetalleIngreso, NULL IDDocumentoSalida, NULL IDDetalleSalida,")

        cadena.Append(" NULL IDSubdetalleSalida, C.IDEstadoCalidad, EC.Nombre NombreEstadoCalidad,")

        cadena.Append(" C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida, UM.Nombre NombreUnidadMedida,")

        cadena.Append(" C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,")

        cadena.Append(" C.IDDestino, De.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,")

        cadena.Append(" C.UnidadXCaja, C.Cantidad, C.FechaReanalisis, C.FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, C.ConjuntoOrigen, C.FechaFabricacion, U.NombreUbicacion")

        cadena.Append(" FROM Bodega B(NOLOCK), Compania Cia(NOLOCK), TipoContenedor TC(NOLOCK), EstadoCalidad EC(NOLOCK), Producto P(NOLOCK), ")

        ' DocumentoIngreso and DetalleIngreso are matched in WHERE, so a set is left out when its
        ' receipt detail or receipt document has no row. Here D is DocumentoIngreso, and Destino
        ' uses the alias De instead.
        cadena.Append(" UnidadMedida UM(NOLOCK), DocumentoIngreso D(NOLOCK), DetalleIngreso DI(NOLOCK), Conjunto C(NOLOCK) ")

        ' An aisle or side filter tests U columns, which are NULL for a set without a location, so
        ' such a set would fail that filter anyway and the INNER JOIN returns the same rows.
        ' Example: IDLado 2 gives INNER JOIN Ubicacion plus AND U.IDLado = 2. With neither filter
        ' set, sets with no location stay in the result.
        If Me.IDPasillo = Nothing And Me.IDLado = Nothing Then
            cadena.Append(" LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion ")
        Else
            cadena.Append(" INNER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion ")
        End If

        cadena.Append(" LEFT OUTER JOIN Destino De ON De.IDDestino = C.IDDestino ")

        cadena.Append(" WHERE C.IDBodega = B.IDBodega")

        cadena.Append(" AND C.IDCompania = Cia.IDCompania")

        cadena.Append(" AND C.IDTipoContenedor = TC.IDTipoContenedor")

        cadena.Append(" AND C.IDEstadoCalidad = EC.IDEstadoCalidad")

        cadena.Append(" AND C.IDCompania = P.IDCompania")

        cadena.Append(" AND C.IDProducto = P.IDProducto")

        cadena.Append(" AND C.IDUnidadMedida = UM.IDUnidadMedida")

        ' These three conditions tie each set to its own receipt detail and that detail to its
        ' document.
        cadena.Append(" AND C.IDDocumentoIngreso = DI.IDDocumentoIngreso")

        cadena.Append(" AND C.IDDetalleIngreso = DI.IDDetalleIngreso")

        cadena.Append(" AND DI.IDDocumentoIngreso = D.IDDocumentoIngreso")

        If Me.IDConjunto <> Nothing Then
            cadena.Append(" AND C.IDConjunto LIKE '")
            cadena.Append(Replace(Me.IDConjunto, "'", "''"))
            cadena.Append("%'")
        End If

        If Me.IDBodega <> Nothing Then
            cadena.Append(" AND C.IDBodega = ")
            cadena.Append(Me.IDBodega.ToString)
        End If

        If Me.IDCompania <> Nothing Then
            cadena.Append(" AND C.IDCompania = ")
            cadena.Append(Me.IDCompania.ToString)
        End If

        If Me.IDTipoContenedor <> Nothing Then
            cadena.Append(" AND C.IDTipoContenedor = ")
            cadena.Append(Me.IDTipoContenedor.ToString)
        End If

        If Me.IDContenedor <> Nothing Then
            cadena.Append(" AND C.IDContenedor LIKE '")
            cadena.Append(Replace(Me.IDContenedor, "'", "''"))
            cadena.Append("%'")
        End If

        If Me.IDDocumentoIngreso <> Nothing Then
            cadena.Append(" AND C.IDDocumentoIngreso = '")
            cadena.Append(Replace(Me.IDDocumentoIngreso, "'", "''"))
            cadena.Append("'")
        End If

        If Me.IDDetalleIngreso <> Nothing Then
            cadena.Append(" AND C.IDDetalleIngreso = ")
            cadena.Append(Me.IDDetalleIngreso.ToString)
        End If

        If Me.IDProducto <> Nothing Then
            cadena.Append(" AND C.IDProducto LIKE '")
            cadena.Append(Replace(Me.IDProducto, "'", "''"))
            cadena.Append("%'")
        End If

        'Ubicación Física
        'Pasillo
        If Me.IDPasillo <> Nothing Then
            ' The aisle is compared as a quoted string, while the side is appended as unquoted
            ' ToString text.
            cadena.Append(" AND U.IDPasillo = '")
            cadena.Append(Replace(Me.IDPasillo, "'", "''"))
            cadena.Append("'")
        End If

        'Lado
        If Me.IDLado <> Nothing Then
            cadena.Append(" AND U.IDLado = ")
            cadena.Append(Me.IDLado.ToString)
        End If

        'Ubicacion
        If Me.IDUbicacion <> Nothing Then
            cadena.Append(" AND C.IDUbicacion = ")
            cadena.Append(Me.IDUbicacion.ToString)
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            cadena.Append(" AND C.IDEstadoCalidad = '")
            cadena.Append(Replace(Me.IDEstadoCalidad, "'", "''"))
            cadena.Append("'")
        End If

        If Me.LoteInterno <> Nothing Then
            cadena.Append(" AND C.LoteInterno LIKE '")
            cadena.Append(Replace(Me.LoteInterno, "'", "''"))
            cadena.Append("%'")
        End If

        'Origen
        If Me.IDOrigen <> Nothing Then
            ' D is DocumentoIngreso here, so this filters on the origin of the set's receipt
            ' document.
            cadena.Append(" AND D.IDOrigen = '")
            cadena.Append(Replace(Me.IDOrigen, "'", "''"))
            cadena.Append("'")
        End If

        'Destino
        If Me.IDDestino <> Nothing Then
            cadena.Append(" AND C.IDDestino = '")
            cadena.Append(Replace(Me.IDDestino, "'", "''"))
            cadena.Append("'")
        End If

        'Lote Proveedor
        If Me.LoteProveedor <> Nothing Then
            ' Both lot filters are prefix matches, and a % or _ in the value also acts as a
            ' wildcard.
            cadena.Append(" AND C.LoteProveedor LIKE '")
            cadena.Append(Replace(Me.LoteProveedor, "'", "''"))
            cadena.Append("%'")
        End If

        'Lote Fabricante
        If Me.LoteFabricante <> Nothing Then
            cadena.Append(" AND C.LoteFabricante LIKE '")
            cadena.Append(Replace(Me.LoteFabricante, "'", "''"))
            cadena.Append("%'")
        End If

        ' Same fallback as the other functions: the result is ordered by IDConjunto unless both
        ' sort properties hold a value.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cadena.Append(" ORDER BY IDConjunto")
        Else
            cadena.Append(" ORDER BY ")
            cadena.Append(Me.CampoOrdena)
            cadena.Append(" ")
            cadena.Append(Me.TipoOrdena)
        End If

        Return cadena.ToString

    End Function

    Private Function _CreaCadenaSeleccionaCaducos(ByVal cadOuter As String) As String

        Dim cadena As String

        ' Lists expired sets of one warehouse and company, with location and destination. The
        ' product name is the only lookup name returned. Only Producto is matched in WHERE, so a
        ' set without a Producto row in its company is dropped, and no other lookup is required.
        cadena = "SELECT IDConjunto, C.IDBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso,"

        cadena += " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida,"

        cadena += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"

        cadena += " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"

        cadena += " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2,"

        ' DiasCaducidad counts the day boundaries from the current date, as formatted by
        ' General_Module.FormateaFecha, to the expiry date. This query keeps only sets expiring no
        ' later than now, so the value is zero or negative: a set that expired 3 days ago gives
        ' -3.
        cadena += " DateDiff(Day," & General_Module.FormateaFecha(Now) & ",C.FechaCaducidad) as DiasCaducidad, C.FechaFabricacion, U.NombreUbicacion "

        cadena += " FROM Producto P(NOLOCK), Conjunto C(NOLOCK) "

        cadena += " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "

        cadena += " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "

        cadena += " WHERE C.IDCompania = P.IDCompania"

        cadena += " AND C.IDProducto = P.IDProducto"

        ' A set is dropped if it has any task that is not type 5 in state 4. It is kept when it
        ' has no tasks, or when every task it has is type 5 in state 4. Example: tasks (5,4) and
        ' (5,2) drop the set because of the second.
        cadena += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea " & _
                  " WHERE IDTipoTarea <> 5 OR IDEstadoTarea <>4)"

        'Clausula de busqueda
        cadena = cadena & " AND C.IDBodega = " & Me.IDBodega.ToString
        ' Warehouse and company are always appended, not optional. A default value is searched for
        ' as given rather than skipped, so the caller must set both.
        cadena = cadena & " AND C.IDCompania = " & Me.IDCompania.ToString
        ' Sets with a NULL FechaCaducidad fail this comparison and never appear.
        cadena = cadena & " AND C.FechaCaducidad <= " & General_Module.FormateaFecha(Now)

        If Me.IDProducto <> Nothing Then
            ' With no trailing %, this is an exact match unless the value itself holds a % or _
            ' wildcard.
            cadena = cadena & " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        If Me.IDTipoProducto <> Nothing Then
            ' The product classification filters test Producto columns, not Conjunto, and each is
            ' skipped when its value is the default.
            cadena = cadena & " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        If Me.IDGrupoProducto <> Nothing Then
            cadena = cadena & " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        If Me.IDLineaVenta <> Nothing Then
            cadena = cadena & " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        If Me.IDDivisionProducto <> Nothing Then
            cadena = cadena & " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        If Me.IDFamiliaProducto <> Nothing Then
            cadena = cadena & " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cadena &= " ORDER BY IDConjunto"
        Else
            cadena = cadena & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return cadena

    End Function

    Private Function _CreaCadenaSeleccionaPorCaducarFechas(ByVal cadOuter As String) As String

        Dim cadena As String

        ' Uses the same columns, joins and task rule as the expired-set query. The expiry window
        ' comes from FechaInicio and FechaFin instead of the current date.
        cadena = "SELECT IDConjunto, C.IDBodega, C.IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso,"

        cadena += " IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, IDUnidadMedida,"

        cadena += " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"

        cadena += " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, Posicion, LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"

        cadena += " C.UnidadXCaja, C.Cantidad, FechaReanalisis, FechaCaducidad, C.Observacion, C.Nota1, C.Nota2,"

        ' DiasCaducidad is still measured from the current date, not from FechaInicio. A set
        ' expiring in 10 days gives 10, whatever range was asked for.
        cadena += " DateDiff(Day," & General_Module.FormateaFecha(Now) & ",C.FechaCaducidad) as DiasCaducidad, C.FechaFabricacion, U.NombreUbicacion "

        cadena += " FROM Producto P(NOLOCK), Conjunto C(NOLOCK) "

        cadena += " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "

        cadena += " LEFT OUTER JOIN Destino D ON D.IDDestino = C.IDDestino "

        cadena += " WHERE C.IDCompania = P.IDCompania"

        cadena += " AND C.IDProducto = P.IDProducto"

        cadena += " AND C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea " & _
                  " WHERE IDTipoTarea <> 5 OR IDEstadoTarea <>4)"

        'Clausula de Busqueda
        cadena = cadena & " AND C.IDBodega = " & Me.IDBodega.ToString
        ' As in the expired-set query, warehouse and company are always applied.
        cadena = cadena & " AND C.IDCompania = " & Me.IDCompania.ToString
        ' Both bounds are inclusive, and each is optional: an unset Date equals Nothing (its
        ' minimum value) and skips its bound. With neither bound set, every set of the warehouse
        ' and company passes, including those with a NULL FechaCaducidad.
        If Me.FechaInicio <> Nothing Then
            cadena = cadena & " AND C.FechaCaducidad >= " & General_Module.FormateaFecha(Me.FechaInicio)
        End If
        If Me.FechaFin <> Nothing Then
            cadena = cadena & " AND C.FechaCaducidad <= " & General_Module.FormateaFecha(Me.FechaFin)
        End If

        If Me.IDProducto <> Nothing Then
            cadena = cadena & " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "'"
        End If

        If Me.IDTipoProducto <> Nothing Then
            cadena = cadena & " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        End If

        If Me.IDGrupoProducto <> Nothing Then
            cadena = cadena & " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        End If

        If Me.IDLineaVenta <> Nothing Then
            cadena = cadena & " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        End If

        If Me.IDDivisionProducto <> Nothing Then
            cadena = cadena & " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        End If

        If Me.IDFamiliaProducto <> Nothing Then
            cadena = cadena & " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        End If

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cadena &= " ORDER BY IDConjunto"
        Else
            ' CampoOrdena and TipoOrdena go in unchanged, so together they must form a valid ORDER
            ' BY for this select list, such as DiasCaducidad DESC.
            cadena = cadena & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        Return cadena

    End Function

End Class
