' Builds the SQL text for container and pallet queries, using the filter and sort properties
' already set on the instance. Three builders return one row per container and differ only in
' which locations qualify: location use other than 3, location use 3, or any location with a
' destination set. Each appends only the filters that are set and doubles single quotes in text
' values, and each sends a custom sort through _CreaOrdenamiento. A fourth builder lists every
' matching Conjunto row with prefix LIKE filters. The last two helpers return the select list and
' the GROUP BY for the same OpcionConsulta, and the caller joins them around its own aggregates
' and FROM clause.
Imports System.Data.SqlClient
Imports System.Web
Imports itextsharp.text.pdf
Imports itextsharp.text
Imports System.Web.Mail
Imports System.Text.RegularExpressions

Partial Public Class Conjunto_Class
    Inherits ConjuntoGenerica_Class
    Implements IDisposable

#Region " Metodos Personalizado "
#Region "Privado"

    ''' <summary>
    ''' The inner derived table Contenedor picks the containers that have at least one row passing
    ''' the filters. The outer query then joins back on IDContenedor only, so every Conjunto row of
    ''' a qualifying container is summed, not just the rows that matched. Filters therefore decide
    ''' which containers appear, not which quantities are counted.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPalletsXSinMovPendAgrupadoContenedor() As String
        ' Lista el contenido de las ubicaciones NO Operacionales y sin movimientos pendientes de las bodegas
        ' Carga de Estantería y Pasillo de Piso

        Dim StrSelect As String

        ' MAX collapses each container's rows to one value per column. For text columns it
        ' compares the values as strings. If a container mixes rows where IDConjunto equals
        ' IDContenedor with rows where it does not, the real value is compared against the literal
        ' 'Consolidado' or 'MultiProducto', and the result depends on the text.
        StrSelect = "SELECT IDContenedor, MAX(IDDocumentoIngreso) AS IDDocumentoIngreso,"
        StrSelect = StrSelect & " MAX(IDDetalleIngreso) AS IDDetalleIngreso, MAX(IDProducto) AS IDProducto,"
        StrSelect = StrSelect & " MAX(Nombre) AS NombreProducto, SUM(Cantidad) AS Cantidad, MAX(IDUbicacion) AS IDUbicacion,"
        StrSelect = StrSelect & " MAX(IDSector) AS IDSector, MAX(IDPasillo) AS IDPasillo, MAX(IDLado) AS IDLado,"
        StrSelect = StrSelect & " MAX(PosX) AS PosX, MAX(PosY) AS PosY, MAX(IDDestino) As IDDestino,MAX(Nota2) as DocumentoAlternativo"
        StrSelect = StrSelect & " FROM"
        StrSelect = StrSelect & "  (SELECT Conjunto.IDContenedor, Conjunto.Nota2,"
        ' A row whose IDConjunto equals its IDContenedor reports its own document, detail, product
        ' and name. Any other row reports 'Consolidado', NULL, 'MultiProducto' and NULL. MAX
        ' ignores NULLs, so a container made only of such rows yields a NULL IDDetalleIngreso and
        ' a NULL NombreProducto.
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDDocumentoIngreso ELSE 'Consolidado' END AS IDDocumentoIngreso,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDDetalleIngreso ELSE NULL END AS IDDetalleIngreso,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDProducto ELSE 'MultiProducto' END AS IDProducto,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Producto.Nombre ELSE NULL END AS Nombre,"
        StrSelect = StrSelect & "      Conjunto.Cantidad, Conjunto.IDUbicacion, IDSector, IDPasillo, IDLado, PosX, PosY, Conjunto.IDDestino"
        StrSelect = StrSelect & "   FROM"
        StrSelect = StrSelect & "      Conjunto INNER JOIN (SELECT DISTINCT Conjunto.IDContenedor,"
        StrSelect = StrSelect & "      Ubicacion.IDSector IDSector, Ubicacion.IDPasillo IDPasillo, Ubicacion.IDLado IDLado,"
        StrSelect = StrSelect & "      Ubicacion.PosX PosX, Ubicacion.PosY PosY"
        StrSelect = StrSelect & "      FROM"
        StrSelect = StrSelect & "         Conjunto INNER JOIN DocumentoIngreso"
        StrSelect = StrSelect & "            ON Conjunto.IDDocumentoIngreso = DocumentoIngreso.IDDocumentoIngreso"
        StrSelect = StrSelect & "                  INNER JOIN DetalleIngreso"
        StrSelect = StrSelect & "            ON Conjunto.IDDocumentoIngreso = DetalleIngreso.IDDocumentoIngreso"
        StrSelect = StrSelect & "            AND Conjunto.IDDetalleIngreso = DetalleIngreso.IDDetalleIngreso"
        StrSelect = StrSelect & "                  INNER JOIN Ubicacion"
        StrSelect = StrSelect & "            ON Conjunto.IDBodega = Ubicacion.IDBodega"
        StrSelect = StrSelect & "            AND Conjunto.IDUbicacion = Ubicacion.IDUbicacion"
        StrSelect = StrSelect & "                  LEFT JOIN ConjuntoTarea"
        StrSelect = StrSelect & "            ON Conjunto.IDConjunto = ConjuntoTarea.IDConjunto"
        ' Keeps a row when it has no ConjuntoTarea at all (the LEFT JOIN gives NULL) or when its
        ' task type is 5. Several tasks on one row multiply the join rows, but SELECT DISTINCT
        ' folds them back to one row per container and location.
        StrSelect = StrSelect & "      WHERE (ConjuntoTarea.IDConjunto IS NULL OR ConjuntoTarea.IDTipoTarea =5)"

        'Filtros específicos
        If Me.IDBodega <> 0 Then StrSelect = StrSelect & " AND Conjunto.IDBodega = " & Me.IDBodega.ToString
        ' Numeric filters apply only when non-zero, and string filters only when not Nothing. For
        ' example, IDBodega = 2 appends " AND Conjunto.IDBodega = 2", and IDProducto AB'C becomes
        ' 'AB''C'. All of these conditions land inside the derived table.
        If Me.IDCompania <> 0 Then StrSelect = StrSelect & " AND Conjunto.IDCompania = " & Me.IDCompania.ToString
        If Me.IDConjunto <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        If Me.IDContenedor <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDContenedor = '" & Replace(Me.IDContenedor, "'", "''") & "'"
        If Me.IDProducto <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        If Me.IDEstadoCalidad <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        If Me.IDUbicacion <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDUbicacion = " & Me.IDUbicacion.ToString
        ' These two conditions use the DocumentoIngreso join, so they test the header of the
        ' intake document rather than the Conjunto row.
        If Me.IDDocumentoIngreso <> Nothing Then StrSelect = StrSelect & " AND DocumentoIngreso.IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
        If Me.IDOrigen <> Nothing Then StrSelect = StrSelect & " AND DocumentoIngreso.IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        If Me.IDDestino <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"

        ' This closes the derived table and keeps only locations whose use is not 3. The outer
        ' Conjunto rows are not tested against location use again.
        StrSelect = StrSelect & " AND Ubicacion.IDUsoUbicacion != 3 ) Contenedor"
        StrSelect = StrSelect & "         ON Conjunto.IDContenedor = Contenedor.IDContenedor"
        ' An inner join, so rows whose product has no matching IDCompania/IDProducto row in
        ' Producto are dropped from the sums.
        StrSelect = StrSelect & "            INNER JOIN Producto"
        StrSelect = StrSelect & "       ON Conjunto.IDCompania = Producto.IDCompania"
        StrSelect = StrSelect & "       AND Conjunto.IDProducto = Producto.IDProducto) AS Conjuntos"
        ' Everything outside IDContenedor is aggregated, so the result has exactly one row per
        ' container.
        StrSelect = StrSelect & " GROUP BY IDContenedor"

        'Ordenamiento de la Consulta
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            ' By default the rows are ordered by DocumentoAlternativo, which is the largest Nota2
            ' among the container's rows, and then by container.
            StrSelect = StrSelect & " ORDER BY DocumentoAlternativo,IDContenedor"
        Else
            ' This branch runs only when both CampoOrdena and TipoOrdena are set. Because the
            ' query is grouped, the field must be one of the output column names, such as Cantidad
            ' or NombreProducto.
            StrSelect = StrSelect & " ORDER BY " & _CreaOrdenamiento(Me.CampoOrdena, Me.TipoOrdena)
        End If
        '-------------------------

        Return StrSelect
    End Function

    ''' <summary>
    ''' Same shape and join logic as _CreaCadenaSeleccionaPalletsXSinMovPendAgrupadoContenedor, with
    ''' three differences: it has no DocumentoAlternativo column, it accepts only locations whose
    ''' use is 3, and its default order is by container alone.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPalletsXSinMovPendAgrupadoContenedorRemision() As String
        ' Lista el contenido de las ubicaciones NO Operacionales y sin movimientos pendientes de las bodegas

        Dim StrSelect As String

        StrSelect = "SELECT IDContenedor, MAX(IDDocumentoIngreso) AS IDDocumentoIngreso,"
        StrSelect = StrSelect & " MAX(IDDetalleIngreso) AS IDDetalleIngreso, MAX(IDProducto) AS IDProducto,"
        StrSelect = StrSelect & " MAX(Nombre) AS NombreProducto, SUM(Cantidad) AS Cantidad, MAX(IDUbicacion) AS IDUbicacion,"
        StrSelect = StrSelect & " MAX(IDSector) AS IDSector, MAX(IDPasillo) AS IDPasillo, MAX(IDLado) AS IDLado,"
        StrSelect = StrSelect & " MAX(PosX) AS PosX, MAX(PosY) AS PosY, MAX(IDDestino) As IDDestino"
        StrSelect = StrSelect & " FROM"
        StrSelect = StrSelect & "  (SELECT Conjunto.IDContenedor,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDDocumentoIngreso ELSE 'Consolidado' END AS IDDocumentoIngreso,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDDetalleIngreso ELSE NULL END AS IDDetalleIngreso,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDProducto ELSE 'MultiProducto' END AS IDProducto,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Producto.Nombre ELSE NULL END AS Nombre,"
        StrSelect = StrSelect & "      Conjunto.Cantidad, Conjunto.IDUbicacion, IDSector, IDPasillo, IDLado, PosX, PosY, Conjunto.IDDestino"
        StrSelect = StrSelect & "   FROM"
        StrSelect = StrSelect & "      Conjunto INNER JOIN (SELECT DISTINCT Conjunto.IDContenedor,"
        StrSelect = StrSelect & "      Ubicacion.IDSector IDSector, Ubicacion.IDPasillo IDPasillo, Ubicacion.IDLado IDLado,"
        StrSelect = StrSelect & "      Ubicacion.PosX PosX, Ubicacion.PosY PosY"
        StrSelect = StrSelect & "      FROM"
        StrSelect = StrSelect & "         Conjunto INNER JOIN DocumentoIngreso"
        StrSelect = StrSelect & "            ON Conjunto.IDDocumentoIngreso = DocumentoIngreso.IDDocumentoIngreso"
        StrSelect = StrSelect & "                  INNER JOIN DetalleIngreso"
        StrSelect = StrSelect & "            ON Conjunto.IDDocumentoIngreso = DetalleIngreso.IDDocumentoIngreso"
        StrSelect = StrSelect & "            AND Conjunto.IDDetalleIngreso = DetalleIngreso.IDDetalleIngreso"
        StrSelect = StrSelect & "                  INNER JOIN Ubicacion"
        StrSelect = StrSelect & "            ON Conjunto.IDBodega = Ubicacion.IDBodega"
        StrSelect = StrSelect & "            AND Conjunto.IDUbicacion = Ubicacion.IDUbicacion"
        StrSelect = StrSelect & "                  LEFT JOIN ConjuntoTarea"
        StrSelect = StrSelect & "            ON Conjunto.IDConjunto = ConjuntoTarea.IDConjunto"
        StrSelect = StrSelect & "      WHERE (ConjuntoTarea.IDConjunto IS NULL OR ConjuntoTarea.IDTipoTarea =5)"

        'Filtros específicos
        If Me.IDBodega <> 0 Then StrSelect = StrSelect & " AND Conjunto.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then StrSelect = StrSelect & " AND Conjunto.IDCompania = " & Me.IDCompania.ToString
        If Me.IDConjunto <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        If Me.IDContenedor <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDContenedor = '" & Replace(Me.IDContenedor, "'", "''") & "'"
        If Me.IDProducto <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        If Me.IDEstadoCalidad <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        If Me.IDUbicacion <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDUbicacion = " & Me.IDUbicacion.ToString
        If Me.IDDocumentoIngreso <> Nothing Then StrSelect = StrSelect & " AND DocumentoIngreso.IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
        If Me.IDOrigen <> Nothing Then StrSelect = StrSelect & " AND DocumentoIngreso.IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        If Me.IDDestino <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"

        ' This is the only location condition that differs from the first builder: here the
        ' location use must equal 3.
        StrSelect = StrSelect & "  AND Ubicacion.IDUsoUbicacion = 3 ) Contenedor"
        StrSelect = StrSelect & "         ON Conjunto.IDContenedor = Contenedor.IDContenedor"
        StrSelect = StrSelect & "            INNER JOIN Producto"
        StrSelect = StrSelect & "       ON Conjunto.IDCompania = Producto.IDCompania"
        StrSelect = StrSelect & "       AND Conjunto.IDProducto = Producto.IDProducto) AS Conjuntos"
        StrSelect = StrSelect & " GROUP BY IDContenedor"

        'Ordenamiento de la Consulta
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            StrSelect = StrSelect & " ORDER BY IDContenedor"
        Else
            StrSelect = StrSelect & " ORDER BY " & _CreaOrdenamiento(Me.CampoOrdena, Me.TipoOrdena)
        End If
        '-------------------------

        Return StrSelect
    End Function

    ''' <summary>
    ''' Same shape as the location-use-3 builder but with no location-use condition. Instead, a
    ''' container qualifies through any row that has a destination, and the other filters still
    ''' apply.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPalletsXSinMovPendAgrupadoContenedorCruceAnden() As String
        ' Lista el contenido de las ubicaciones NO Operacionales y sin movimientos pendientes de las bodegas

        Dim StrSelect As String

        StrSelect = "SELECT IDContenedor, MAX(IDDocumentoIngreso) AS IDDocumentoIngreso,"
        StrSelect = StrSelect & " MAX(IDDetalleIngreso) AS IDDetalleIngreso, MAX(IDProducto) AS IDProducto,"
        StrSelect = StrSelect & " MAX(Nombre) AS NombreProducto, SUM(Cantidad) AS Cantidad, MAX(IDUbicacion) AS IDUbicacion,"
        StrSelect = StrSelect & " MAX(IDSector) AS IDSector, MAX(IDPasillo) AS IDPasillo, MAX(IDLado) AS IDLado,"
        StrSelect = StrSelect & " MAX(PosX) AS PosX, MAX(PosY) AS PosY, MAX(IDDestino) As IDDestino"
        StrSelect = StrSelect & " FROM"
        StrSelect = StrSelect & "  (SELECT Conjunto.IDContenedor,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDDocumentoIngreso ELSE 'Consolidado' END AS IDDocumentoIngreso,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDDetalleIngreso ELSE NULL END AS IDDetalleIngreso,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Conjunto.IDProducto ELSE 'MultiProducto' END AS IDProducto,"
        StrSelect = StrSelect & "      CASE WHEN Conjunto.IDConjunto = Conjunto.IDContenedor THEN Producto.Nombre ELSE NULL END AS Nombre,"
        StrSelect = StrSelect & "      Conjunto.Cantidad, Conjunto.IDUbicacion, IDSector, IDPasillo, IDLado, PosX, PosY, Conjunto.IDDestino"
        StrSelect = StrSelect & "   FROM"
        StrSelect = StrSelect & "      Conjunto INNER JOIN (SELECT DISTINCT Conjunto.IDContenedor,"
        StrSelect = StrSelect & "      Ubicacion.IDSector IDSector, Ubicacion.IDPasillo IDPasillo, Ubicacion.IDLado IDLado,"
        StrSelect = StrSelect & "      Ubicacion.PosX PosX, Ubicacion.PosY PosY"
        StrSelect = StrSelect & "      FROM"
        StrSelect = StrSelect & "         Conjunto INNER JOIN DocumentoIngreso"
        StrSelect = StrSelect & "            ON Conjunto.IDDocumentoIngreso = DocumentoIngreso.IDDocumentoIngreso"
        StrSelect = StrSelect & "                  INNER JOIN DetalleIngreso"
        StrSelect = StrSelect & "            ON Conjunto.IDDocumentoIngreso = DetalleIngreso.IDDocumentoIngreso"
        StrSelect = StrSelect & "            AND Conjunto.IDDetalleIngreso = DetalleIngreso.IDDetalleIngreso"
        StrSelect = StrSelect & "                  INNER JOIN Ubicacion"
        StrSelect = StrSelect & "            ON Conjunto.IDBodega = Ubicacion.IDBodega"
        StrSelect = StrSelect & "            AND Conjunto.IDUbicacion = Ubicacion.IDUbicacion"
        StrSelect = StrSelect & "                  LEFT JOIN ConjuntoTarea"
        StrSelect = StrSelect & "            ON Conjunto.IDConjunto = ConjuntoTarea.IDConjunto"
        StrSelect = StrSelect & "      WHERE (ConjuntoTarea.IDConjunto IS NULL OR ConjuntoTarea.IDTipoTarea =5)"
        ' This is tested per row inside the derived table. Other rows of the same container may
        ' have a NULL IDDestino, but MAX(IDDestino) ignores those NULLs.
        StrSelect = StrSelect & "       AND   Conjunto.IDDestino IS NOT NULL"

        'Filtros específicos
        If Me.IDBodega <> 0 Then StrSelect = StrSelect & " AND Conjunto.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then StrSelect = StrSelect & " AND Conjunto.IDCompania = " & Me.IDCompania.ToString
        If Me.IDConjunto <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
        If Me.IDContenedor <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDContenedor = '" & Replace(Me.IDContenedor, "'", "''") & "'"
        If Me.IDProducto <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDProducto = '" & Replace(Me.IDProducto, "'", "''") & "'"
        If Me.IDEstadoCalidad <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        If Me.IDUbicacion <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDUbicacion = " & Me.IDUbicacion.ToString
        If Me.IDDocumentoIngreso <> Nothing Then StrSelect = StrSelect & " AND DocumentoIngreso.IDDocumentoIngreso = '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "'"
        If Me.IDOrigen <> Nothing Then StrSelect = StrSelect & " AND DocumentoIngreso.IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        If Me.IDDestino <> Nothing Then StrSelect = StrSelect & " AND Conjunto.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"


        ' This closes the derived table without any Ubicacion.IDUsoUbicacion condition.
        StrSelect = StrSelect & "         ) Contenedor"
        StrSelect = StrSelect & "         ON Conjunto.IDContenedor = Contenedor.IDContenedor"
        StrSelect = StrSelect & "            INNER JOIN Producto"
        StrSelect = StrSelect & "       ON Conjunto.IDCompania = Producto.IDCompania"
        StrSelect = StrSelect & "       AND Conjunto.IDProducto = Producto.IDProducto) AS Conjuntos"
        StrSelect = StrSelect & " GROUP BY IDContenedor"

        'Ordenamiento de la Consulta
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            StrSelect = StrSelect & " ORDER BY IDContenedor"
        Else
            StrSelect = StrSelect & " ORDER BY " & _CreaOrdenamiento(Me.CampoOrdena, Me.TipoOrdena)
        End If
        '-------------------------

        Return StrSelect
    End Function

    ''' <summary>
    ''' Returns one row per Conjunto rather than per container, joined to its container type,
    ''' product, warehouse, location and destination names. NOLOCK reads the listed tables without
    ''' taking shared locks, so it can see uncommitted rows.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPalletsXContenedor(ByVal cadOuter As String) As String
        Dim StrSelect As String

        StrSelect = "SELECT C.IDConjunto, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Con.IDTipoContenedor, C.IDContenedor, C.IDDocumentoIngreso,"
        StrSelect = StrSelect & " C.IDDetalleIngreso, C.IDEstadoCalidad, C.IDProducto, P.Nombre NombreProducto, C.IDUnidadMedida,"
        StrSelect = StrSelect & " C.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad,"
        StrSelect = StrSelect & " C.IDDestino, D.Nombre NombreDestino, C.ConjuntoOrigen, C.EtiquetaMaestra, C.Posicion, C.LoteInterno, C.LoteFabricante, C.LoteProveedor, C.FacturaOriginal, C.IDRecepcionTransporte, C.CajaXConjunto,"
        StrSelect = StrSelect & " C.UnidadXCaja, C.Cantidad, C.FechaReanalisis, C.FechaCaducidad, C.Observacion, C.Nota1, C.Nota2, U.NombreUbicacion"
        ' The LEFT OUTER JOINs bind to Conjunto C, the last comma-listed table, which is why their
        ' ON clauses can reference C. Rows with no location or no destination are kept, with NULL
        ' in those columns.
        StrSelect = StrSelect & " FROM Contenedor Con(NOLOCK), Producto P(NOLOCK), Bodega B(NOLOCK), Conjunto C(NOLOCK) "
        StrSelect = StrSelect & " LEFT OUTER JOIN Ubicacion U ON U.IDBodega = C.IDBodega AND U.IDUbicacion = C.IDUbicacion "
        StrSelect = StrSelect & " LEFT OUTER JOIN Destino D ON D.IDDestino = c.IDDestino "
        StrSelect = StrSelect & " WHERE C.IDContenedor = Con.IDContenedor"
        StrSelect = StrSelect & " AND C.IDCompania = P.IDCompania"
        StrSelect = StrSelect & " AND C.IDProducto = P.IDProducto"
        StrSelect = StrSelect & " AND C.IDBodega = B.IDBodega"

        ' Filtros Obligatorios
        If Me.IDConjunto <> Nothing Then StrSelect = StrSelect & " AND C.IDConjunto LIKE '" & Replace(Me.IDConjunto, "'", "''") & "%'"
        ' The text filters here match by prefix. IDConjunto P10 matches P10, P100 and P10A. Only
        ' quotes are doubled, so a % or _ typed in the value still acts as a wildcard. The numeric
        ' filters apply only when non-zero.
        If Me.IDTipoContenedor <> Nothing Then StrSelect = StrSelect & " AND Con.IDTipoContenedor = " & Me.IDTipoContenedor.ToString
        If Me.IDContenedor <> Nothing Then StrSelect = StrSelect & " AND Con.IDContenedor LIKE '" & Replace(Me.IDContenedor, "'", "''") & "%'"
        If Me.IDDocumentoIngreso <> Nothing Then StrSelect = StrSelect & " AND C.IDDocumentoIngreso LIKE '" & Replace(Me.IDDocumentoIngreso, "'", "''") & "%'"
        If Me.IDDetalleIngreso <> Nothing Then StrSelect = StrSelect & " AND C.IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        If Me.IDProducto <> Nothing Then StrSelect = StrSelect & " AND C.IDProducto LIKE '" & Replace(Me.IDProducto, "'", "''") & "%'"
        If Me.IDUbicacion <> Nothing Then StrSelect = StrSelect & " AND C.IDUbicacion = " & Me.IDUbicacion.ToString
        ' Quality state is the one text filter here that uses an exact match instead of a prefix.
        If Me.IDEstadoCalidad <> Nothing Then StrSelect = StrSelect & " AND C.IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "'"
        If Me.LoteInterno <> Nothing Then StrSelect = StrSelect & " AND LoteInterno LIKE '" & Replace(Me.LoteInterno, "'", "''") & "%'"

        'Se hace de forma especial acá porque se necesita que el campo IDConjunto sea LIKE
        'Ordenamiento de la Consulta
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            ' By default the rows are ordered by IDConjunto, which keeps the rows from the same
            ' prefix search together.
            StrSelect = StrSelect & " ORDER BY IDConjunto"
        Else
            StrSelect = StrSelect & " ORDER BY " & _CreaOrdenamiento(Me.CampoOrdena, Me.TipoOrdena)
        End If

        Return StrSelect
    End Function

    ''' <summary>
    ''' Turns a comma-separated field list into bracket-quoted identifiers and appends the direction
    ''' once, at the end. For example, "C.IDConjunto, Cantidad" with "desc" gives "[C].[IDConjunto],
    ''' [Cantidad] DESC". The direction applies only to the last field; the earlier ones sort
    ''' ascending by default.
    ''' </summary>
    Private Function _CreaOrdenamiento(ByVal pCampoOrdena As String, ByVal pTipoOrdena As String) As String
        Dim Campos() As String = pCampoOrdena.Split(","c)
        For i As Integer = 0 To Campos.Length - 1
            ' Each dotted part is quoted on its own, so a table alias and a column name both
            ' survive as separate identifiers.
            Dim Partes() As String = Campos(i).Trim().Split("."c)
            For j As Integer = 0 To Partes.Length - 1
                ' Existing outer brackets are stripped first so they are not doubled. Any ] left
                ' inside the name is doubled so it cannot close the identifier, for example
                ' "[a]b]" becomes "[a]]b]".
                Partes(j) = "[" & Partes(j).Trim().TrimStart("["c).TrimEnd("]"c).Replace("]", "]]") & "]"
            Next
            Campos(i) = String.Join(".", Partes)
        Next
        Dim Tipo As String = pTipoOrdena.Trim().ToUpperInvariant()
        ' Any value other than ASC or DESC, for example "up", is dropped, and the sort then falls
        ' back to ascending.
        If Tipo <> "ASC" AndAlso Tipo <> "DESC" Then Tipo = ""
        Return String.Join(", ", Campos) & If(Tipo = "", "", " " & Tipo)
    End Function

    ''' <summary>
    ''' Returns the GROUP BY clause for the option, and it is meant to pair with
    ''' _CreaProyeccionConjuntos for the same option. For each option it groups by exactly the
    ''' non-NULL columns of that option's select list, so both helpers must change together. The
    ''' aliases DI, DetI, O, D, P and DDI must exist in the caller's FROM clause.
    ''' </summary>
    Private Function _CreaAgrupadoConjuntos(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim StrSelect As String

        'Inicializa Variables
        StrSelect = Nothing
        '---------------------

        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto
                StrSelect = StrSelect & " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle
                StrSelect = StrSelect & " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                StrSelect = StrSelect & " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen
                StrSelect = StrSelect & " GROUP BY DI.IDOrigen, O.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto
                StrSelect = StrSelect & " GROUP BY DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino
                StrSelect = StrSelect & " GROUP BY DI.IDDestino, D.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoDistribucion
                ' The Distribucion variants group by DDI.IDDestino instead of DI.IDDestino, so the
                ' caller's FROM must expose DDI, with D joined to it.
                StrSelect = StrSelect & " GROUP BY DDI.IDDestino, D.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto
                StrSelect = StrSelect & " GROUP BY DI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProductoDistribucion
                StrSelect = StrSelect & " GROUP BY DDI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto
                StrSelect = StrSelect & " GROUP BY DetI.IDProducto, P.Nombre"

        End Select

        ' An option with no case returns Nothing, which & concatenation treats as empty, so the
        ' caller gets no grouping.
        Return StrSelect

    End Function

    ''' <summary>
    ''' Every case emits the same nine columns with the same names and in the same order. Columns
    ''' that are not grouped are filled with NULL literals, so every option returns the same shape.
    ''' The text ends with a comma, so the caller must append the aggregate columns and the FROM
    ''' clause.
    ''' </summary>
    Private Function _CreaProyeccionConjuntos(ByVal OpcionConsulta As OpcionConsulta) As String
        Dim StrSelect As String

        'Inicializa Variables
        StrSelect = Nothing
        '---------------------

        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto
                StrSelect = StrSelect & "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                StrSelect = StrSelect & " O.Nombre NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                ' These NULL literals stand in for the detail and product columns, which this
                ' option does not group by. They keep the column positions fixed for code that
                ' reads the results.
                StrSelect = StrSelect & " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto,"

            Case OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle
                StrSelect = StrSelect & "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                StrSelect = StrSelect & " O.Nombre NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                StrSelect = StrSelect & " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto,"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen
                StrSelect = StrSelect & "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, DI.IDOrigen,"
                StrSelect = StrSelect & " O.Nombre NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                StrSelect = StrSelect & " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto,"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto
                StrSelect = StrSelect & "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, DI.IDOrigen,"
                StrSelect = StrSelect & " O.Nombre NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                StrSelect = StrSelect & " NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto,"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino
                StrSelect = StrSelect & "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                StrSelect = StrSelect & " NULL NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                StrSelect = StrSelect & " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto,"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoDistribucion
                StrSelect = StrSelect & "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                StrSelect = StrSelect & " NULL NombreOrigen, DDI.IDDestino, D.Nombre NombreDestino,"
                StrSelect = StrSelect & " NULL IDDetalleIngreso, NULL IDProducto, NULL NombreProducto,"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto
                StrSelect = StrSelect & "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                StrSelect = StrSelect & " NULL NombreOrigen, DI.IDDestino, D.Nombre NombreDestino,"
                StrSelect = StrSelect & " NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto,"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProductoDistribucion
                StrSelect = StrSelect & "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                StrSelect = StrSelect & " NULL NombreOrigen, DDI.IDDestino, D.Nombre NombreDestino,"
                StrSelect = StrSelect & " NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto,"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto
                StrSelect = StrSelect & "SELECT NULL IDDocumentoIngreso, NULL DocumentoReferencia, NULL IDOrigen,"
                StrSelect = StrSelect & " NULL NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                StrSelect = StrSelect & " NULL IDDetalleIngreso, DetI.IDProducto, P.Nombre NombreProducto,"
        End Select

        ' An option with no case returns Nothing here as well, leaving the caller with no select
        ' list.
        Return StrSelect

    End Function
#End Region
#End Region


End Class
