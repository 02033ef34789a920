' Builds SQL SELECT text from the class's filter and sort properties; nothing is executed here,
' and each property is read when a string is built, so callers must set them first. A filter
' property left at zero or Nothing drops its condition, and text values are embedded with single
' quotes doubled. One query totals history rows per container. The totals queries chain three
' steps: a fixed nine-column projection, then joins and filters, then a GROUP BY picked by the
' same option; a controller unions destination totals with distribution-based ones and adds one
' ORDER BY. Another query lists current sets tied to one shipment detail.
Partial Public Class HistTransConjunto_Class
    Inherits ConjuntoGenerica_Class

#Region " Declaraciones "

#Region " Variables "

#End Region

#End Region

#Region " Metodos "

    ''' <summary>
    ''' Returns one row per IDContenedor. The derived table Contenedor picks containers with at
    ''' least one history row passing the filters and takes their highest location coordinates. The
    ''' outer query then joins back to every history row of those containers. Example: if container
    ''' C has rows of 10 and 5 and only the 10 row matches IDProducto, C still reports Cantidad 15.
    ''' </summary>
    Private Function _SeleccionaPalletsXAgrupadoContenedor(ByVal OpcionConsulta As OpcionConsulta) As String

        Dim _SqlStr As String

        ' MAX keeps one value per container for the columns that are not summed. For
        ' IDDetalleIngreso and Nombre, other rows give NULL, which MAX ignores, so the container's
        ' own value survives. For IDDocumentoIngreso and IDProducto, the placeholder strings
        ' compete with real values, and MAX returns whichever sorts highest under the column
        ' collation.
        _SqlStr = "SELECT IDContenedor, MAX(IDDocumentoIngreso) AS IDDocumentoIngreso,"
        _SqlStr &= " MAX(IDDetalleIngreso) AS IDDetalleIngreso, MAX(IDProducto) AS IDProducto,"
        _SqlStr &= " MAX(Nombre) AS NombreProducto, SUM(Cantidad) AS Cantidad, MAX(IDUbicacion) AS IDUbicacion,"
        _SqlStr &= " MAX(IDSector) AS IDSector, MAX(IDPasillo) AS IDPasillo, MAX(IDLado) AS IDLado,"
        _SqlStr &= " MAX(PosX) AS PosX, MAX(PosY) AS PosY, MAX(Posicion) AS Posicion"
        _SqlStr &= " FROM"
        ' A row whose IDConjunto equals IDContenedor keeps its document, detail, product and name.
        ' Any other row of the same container contributes 'Consolidado', 'MultiProducto' or NULL
        ' instead.
        _SqlStr &= "  (SELECT HistTransConjunto.IDContenedor,"
        _SqlStr &= "      CASE WHEN HistTransConjunto.IDConjunto = HistTransConjunto.IDContenedor THEN HistTransConjunto.IDDocumentoIngreso ELSE 'Consolidado' END AS IDDocumentoIngreso,"
        _SqlStr &= "      CASE WHEN HistTransConjunto.IDConjunto = HistTransConjunto.IDContenedor THEN HistTransConjunto.IDDetalleIngreso ELSE NULL END AS IDDetalleIngreso,"
        _SqlStr &= "      CASE WHEN HistTransConjunto.IDConjunto = HistTransConjunto.IDContenedor THEN HistTransConjunto.IDProducto ELSE 'MultiProducto' END AS IDProducto,"
        _SqlStr &= "      CASE WHEN HistTransConjunto.IDConjunto = HistTransConjunto.IDContenedor THEN Producto.Nombre ELSE NULL END AS Nombre,"
        _SqlStr &= "      HistTransConjunto.Cantidad, HistTransConjunto.IDUbicacion, IDSector, IDPasillo, IDLado, PosX, PosY, HistTransConjunto.Posicion"
        _SqlStr &= "   FROM"
        ' Because DocumentoIngreso and DetalleIngreso are inner joins, a history row qualifies its
        ' container only if its receipt document and line exist. The LEFT JOIN to Ubicacion keeps
        ' rows without a location, with NULL coordinates. WHERE 1=1 lets each optional filter
        ' below start with AND.
        _SqlStr &= "      HistTransConjunto INNER JOIN (SELECT DISTINCT HistTransConjunto.IDContenedor,"
        _SqlStr &= "      MAX(Ubicacion.IDSector) IDSector, MAX(Ubicacion.IDPasillo) IDPasillo, MAX(Ubicacion.IDLado) IDLado,"
        _SqlStr &= "      MAX(Ubicacion.PosX) PosX, MAX(Ubicacion.PosY) PosY"
        _SqlStr &= "      FROM"
        _SqlStr &= "         HistTransConjunto INNER JOIN DocumentoIngreso"
        _SqlStr &= "            ON HistTransConjunto.IDDocumentoIngreso = DocumentoIngreso.IDDocumentoIngreso"
        _SqlStr &= "                  INNER JOIN DetalleIngreso"
        _SqlStr &= "            ON HistTransConjunto.IDDocumentoIngreso = DetalleIngreso.IDDocumentoIngreso"
        _SqlStr &= "            AND HistTransConjunto.IDDetalleIngreso = DetalleIngreso.IDDetalleIngreso"
        _SqlStr &= "                  LEFT JOIN Ubicacion"
        _SqlStr &= "            ON HistTransConjunto.IDBodega = Ubicacion.IDBodega"
        _SqlStr &= "            AND HistTransConjunto.IDUbicacion = Ubicacion.IDUbicacion"
        _SqlStr &= "      WHERE 1=1"

        ' Zero means no warehouse or company filter; both values go in as unquoted numbers.
        If IDBodega <> 0 Then
            _SqlStr &= " AND HistTransConjunto.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            _SqlStr &= " AND HistTransConjunto.IDCompania = " & IDCompania.ToString
        End If

        ' Text filters double each single quote before embedding, so A'B becomes 'A''B'.
        If IDConjunto <> Nothing Then
            _SqlStr &= " AND HistTransConjunto.IDConjunto = '" & Replace(IDConjunto, "'", "''") & "'"
        End If

        If IDContenedor <> Nothing Then
            _SqlStr &= " AND HistTransConjunto.IDContenedor = '" & Replace(IDContenedor, "'", "''") & "'"
        End If

        If IDProducto <> Nothing Then
            _SqlStr &= " AND HistTransConjunto.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If

        If IDEstadoCalidad <> Nothing Then
            _SqlStr &= " AND HistTransConjunto.IDEstadoCalidad = '" & Replace(IDEstadoCalidad, "'", "''") & "'"
        End If

        ' IDUbicacion is placed without quotes, so its ToString text must be a valid SQL number.
        If IDUbicacion <> Nothing Then
            _SqlStr &= " AND HistTransConjunto.IDUbicacion = " & IDUbicacion.ToString
        End If

        If IDDocumentoIngreso <> Nothing Then
            _SqlStr &= " AND DocumentoIngreso.IDDocumentoIngreso = '" & Replace(IDDocumentoIngreso, "'", "''") & "'"
        End If

        If IDOrigen <> Nothing Then
            _SqlStr &= " AND DocumentoIngreso.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            _SqlStr &= " AND HistTransConjunto.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        ' Lot filters are prefix matches: L12 becomes LIKE 'L12%' and matches L120 or L12-A. Only
        ' quotes are doubled, so a % or _ in the value also acts as a wildcard.
        If LoteProveedor <> Nothing Then
            _SqlStr &= " AND HistTransConjunto.LoteProveedor LIKE '" & Replace(LoteProveedor, "'", "''") & "%'"
        End If

        If LoteFabricante <> Nothing Then
            _SqlStr &= " AND HistTransConjunto.LoteFabricante LIKE '" & Replace(LoteFabricante, "'", "''") & "%'"
        End If

        ' This text is inserted before the derived table's GROUP BY, so it continues
        ' that WHERE clause. It must be empty or start with AND, and it limits which containers
        ' qualify, not which rows are summed.
        _SqlStr &= _ArmaTipoTransaccion(OpcionConsulta)

        _SqlStr &= "         GROUP BY HistTransConjunto.IDContenedor) Contenedor"
        _SqlStr &= "         ON HistTransConjunto.IDContenedor = Contenedor.IDContenedor"
        ' The inner join to Producto drops history rows whose company and product pair has no
        ' Producto row. Their Cantidad is not summed, and a container holding only such rows
        ' disappears.
        _SqlStr &= "            INNER JOIN Producto"
        _SqlStr &= "       ON HistTransConjunto.IDCompania = Producto.IDCompania"
        _SqlStr &= "       AND HistTransConjunto.IDProducto = Producto.IDProducto) AS Conjuntos"
        _SqlStr &= " GROUP BY IDContenedor"

        ' A sort field outside this grouped result makes SQL Server reject the query.
        _SqlStr &= _ArmaOrdenamiento("IDContenedor")

        Return _SqlStr

    End Function

    ''' <summary>
    ''' Returns the GROUP BY that matches _CreaProyeccionDoctos for the same option; every non-NULL
    ''' projected column must appear here or SQL Server rejects the query. The Distribucion options
    ''' group by DDI.IDDestino, which exists only in the joins of _CreaCadenaTotalDoctosSFDI. For an
    ''' unlisted option no case matches, and the Nothing result adds no text.
    ''' </summary>
    Private Function _CreaAgrupadoDoctos(ByVal OpcionConsulta As OpcionConsulta) As String

        Dim _SqlStr As String

        Select Case OpcionConsulta

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto
                _SqlStr &= " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle
                _SqlStr &= " GROUP BY DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre,"
                _SqlStr &= " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen
                _SqlStr &= " GROUP BY DI.IDOrigen, O.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto
                _SqlStr &= " GROUP BY DI.IDOrigen, O.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino
                _SqlStr &= " GROUP BY DI.IDDestino, D.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoDistribucion
                _SqlStr &= " GROUP BY DDI.IDDestino, D.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto
                _SqlStr &= " GROUP BY DI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProductoDistribucion
                _SqlStr &= " GROUP BY DDI.IDDestino, D.Nombre, DetI.IDProducto, P.Nombre"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto
                _SqlStr &= " GROUP BY DetI.IDProducto, P.Nombre"
        End Select

        Return _SqlStr

    End Function

    ''' <summary>
    ''' Emits the same nine columns in the same order for every option, with NULL in place of
    ''' ungrouped ones. This keeps the result shape fixed, so both halves of the UNION ALL line up
    ''' column by column. For SeleccionaTotalDoctosSFAgrupadoOrigen only IDOrigen and NombreOrigen
    ''' carry data. The text ends without a comma, and callers append the aggregates starting with
    ''' one.
    ''' </summary>
    Private Function _CreaProyeccionDoctos(ByVal OpcionConsulta As OpcionConsulta) As String

        Dim _SqlStr As String

        Select Case OpcionConsulta

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto
                _SqlStr &= "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                _SqlStr &= " O.Nombre AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                _SqlStr &= " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle
                _SqlStr &= "SELECT DI.IDDocumentoIngreso, DI.DocumentoReferencia, DI.IDOrigen,"
                _SqlStr &= " O.Nombre AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                _SqlStr &= " DetI.IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen
                _SqlStr &= "SELECT NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, DI.IDOrigen,"
                _SqlStr &= " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                _SqlStr &= " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto
                _SqlStr &= "SELECT NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, DI.IDOrigen,"
                _SqlStr &= " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                _SqlStr &= " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino
                _SqlStr &= "SELECT NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                _SqlStr &= " NULL AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                _SqlStr &= " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoDistribucion
                _SqlStr &= "SELECT NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                _SqlStr &= " NULL AS NombreOrigen, DDI.IDDestino, D.Nombre AS NombreDestino,"
                _SqlStr &= " NULL AS IDDetalleIngreso, NULL AS IDProducto, NULL AS NombreProducto"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto
                _SqlStr &= "SELECT NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                _SqlStr &= " NULL AS NombreOrigen, DI.IDDestino, D.Nombre AS NombreDestino,"
                _SqlStr &= " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProductoDistribucion
                _SqlStr &= "SELECT NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                _SqlStr &= " NULL AS NombreOrigen, DDI.IDDestino, D.Nombre AS NombreDestino,"
                _SqlStr &= " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

            Case OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto
                _SqlStr &= "SELECT NULL AS IDDocumentoIngreso, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                _SqlStr &= " NULL AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                _SqlStr &= " NULL AS IDDetalleIngreso, DetI.IDProducto, P.Nombre AS NombreProducto"

        End Select

        Return _SqlStr

    End Function

    ''' <summary>
    ''' Totals history rows of transaction type 5 whose receipt line has a TDetI row of type 1, with
    ''' the destination taken from DI.IDDestino. Weight and volume multiply unit values by each
    ''' row's quantity before summing, with NULL counted as 0. Example: rows of 3 and 2 units of a
    ''' product weighing 1.5 give CantidadSurtida 5 and Peso 7.5.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctosSF(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String

        Dim _SqlStr As String

        _SqlStr = _CreaProyeccionDoctos(OpcionConsulta)

        _SqlStr &= " ,SUM(ISNULL(HTC.Cantidad, 0)) AS CantidadSurtida, SUM(ISNULL(P.Peso, 0) * ISNULL(HTC.Cantidad, 0)) AS Peso, "
        _SqlStr &= " SUM(ISNULL(P.Volumen, 0) * ISNULL(HTC.Cantidad, 0)) AS Volumen"
        _SqlStr &= " FROM HistTransConjunto AS HTC INNER JOIN"
        _SqlStr &= " DetalleIngreso AS DetI ON HTC.IDDocumentoIngreso = DetI.IDDocumentoIngreso AND HTC.IDDetalleIngreso = DetI.IDDetalleIngreso INNER JOIN"
        _SqlStr &= " DocumentoIngreso AS DI ON DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        _SqlStr &= " Origen AS O ON DI.IDOrigen = O.IDOrigen "

        ' For the destination groupings, the inner join drops documents without a matching Destino
        ' row. In other groupings the left join keeps them with a NULL NombreDestino.
        If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino Or OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto Then
            _SqlStr &= " INNER JOIN Destino AS D ON DI.IDDestino = D.IDDestino"
        Else
            _SqlStr &= " LEFT OUTER JOIN Destino AS D ON DI.IDDestino = D.IDDestino"
        End If

        _SqlStr &= " INNER JOIN Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto"

        ' With no dates, the view supplies TDetI; otherwise the table function receives both
        ' formatted dates. A _TipoConsulta of 0 gives an outer join; any other value gives an
        ' inner join limited to CantidadRecibida above 0. The WHERE clause requires
        ' TDetI.IDTipoTransaccion = 1, so lines without a TDetI row are excluded in both modes.
        If FechaInicial = Nothing And FechaFinal = Nothing Then
            If _TipoConsulta = 0 Then
                _SqlStr &= " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                _SqlStr &= " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _SqlStr &= " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                _SqlStr &= " INNER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                _SqlStr &= " ON DetI.CantidadRecibida > 0"
                _SqlStr &= " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _SqlStr &= " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        Else
            If _TipoConsulta = 0 Then
                _SqlStr &= " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalle("
                _SqlStr &= General_Module.FormateaFecha(FechaInicial) & "," & General_Module.FormateaFecha(FechaFinal) & ") AS TDetI "
                _SqlStr &= " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _SqlStr &= " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                _SqlStr &= " INNER JOIN fTransDetalleIngresoAgrupadoDetalle("
                _SqlStr &= General_Module.FormateaFecha(FechaInicial) & "," & General_Module.FormateaFecha(FechaFinal) & ") AS TDetI "
                _SqlStr &= " ON DetI.CantidadRecibida > 0"
                _SqlStr &= " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _SqlStr &= " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        End If

        ' These classification joins add no columns. The inner joins to TipoProducto and
        ' LineaVenta drop products whose type or sales line has no row.
        _SqlStr &= " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        _SqlStr &= " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        _SqlStr &= " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        _SqlStr &= " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        _SqlStr &= " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        _SqlStr &= " WHERE TDetI.IDTipoTransaccion = 1"
        _SqlStr &= " AND HTC.IDTipoTransaccion IN (5)"

        ' Warehouse and company filter the receipt document, not the history row.
        If IDBodega <> 0 Then
            _SqlStr &= " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            _SqlStr &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        If IDOrigen <> Nothing Then
            _SqlStr &= " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        ' The destination filter tests HTC.IDDestino, while the grouped destination comes from
        ' DI.IDDestino.
        If IDDestino <> Nothing Then
            _SqlStr &= " AND HTC.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        If IDProducto <> Nothing Then
            _SqlStr &= " AND DetI.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If

        ' Dates bound TDetI.FechaHoraMin as a half-open range: the start is included and the end
        ' excluded.
        If FechaInicial <> Nothing Then
            _SqlStr &= " AND TDetI.FechaHoraMin >= " & General_Module.FormateaFecha(FechaInicial)
        End If

        If FechaFinal <> Nothing Then
            _SqlStr &= " AND TDetI.FechaHoraMin < " & General_Module.FormateaFecha(FechaFinal)
        End If

        If IDTipoProducto <> Nothing Then
            _SqlStr &= " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If

        If IDDivisionProducto <> Nothing Then
            _SqlStr &= " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If

        If IDGrupoProducto <> Nothing Then
            _SqlStr &= " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If

        If IDFamiliaProducto <> Nothing Then
            _SqlStr &= " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If

        If IDLineaVenta <> Nothing Then
            _SqlStr &= " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If

        ' GROUP BY goes last. ORDER BY is added once by _ControlaCreaCadenaTotalDoctosSF so that
        ' it can follow a UNION ALL.
        _SqlStr &= _CreaAgrupadoDoctos(OpcionConsulta)

        Return _SqlStr

    End Function

    ''' <summary>
    ''' Distribution variant of the totals. The destination comes from the history row, which must
    ''' match a DistribucionIngreso line on document, detail, destination and warehouse; TDetI must
    ''' match that destination too. Product is joined on the history row's company and product
    ''' rather than the receipt line's.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctosSFDI(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String

        Dim _SqlStr As String

        _SqlStr = _CreaProyeccionDoctos(OpcionConsulta)

        _SqlStr &= " , SUM(ISNULL(HTC.Cantidad, 0)) AS CantidadSurtida, SUM(ISNULL(P.Peso, 0) "
        _SqlStr &= " * ISNULL(HTC.Cantidad, 0)) AS Peso, SUM(ISNULL(P.Volumen, 0) * ISNULL(HTC.Cantidad, 0)) AS Volumen"
        _SqlStr &= " FROM HistTransConjunto AS HTC INNER JOIN"
        _SqlStr &= " DetalleIngreso AS DetI ON HTC.IDDocumentoIngreso = DetI.IDDocumentoIngreso AND HTC.IDDetalleIngreso = DetI.IDDetalleIngreso INNER JOIN"
        _SqlStr &= " DocumentoIngreso AS DI ON DetI.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN"
        _SqlStr &= " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        ' The inner join on HTC.IDDestino leaves out history rows whose destination has no Destino
        ' row.
        _SqlStr &= " Destino AS D ON HTC.IDDestino = D.IDDestino INNER JOIN"
        _SqlStr &= " Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto "

        If FechaInicial = Nothing And FechaFinal = Nothing Then
            If _TipoConsulta = 0 Then
                _SqlStr &= " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI "
                _SqlStr &= " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _SqlStr &= " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                _SqlStr &= " AND HTC.IDDestino = TDetI.IDDestino"
            Else
                _SqlStr &= " INNER JOIN vTransDetalleIngresoAgrupadoDetalle AS TDetI"
                _SqlStr &= " ON DetI.CantidadRecibida > 0"
                _SqlStr &= " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _SqlStr &= " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                _SqlStr &= " AND HTC.IDDestino = TDetI.IDDestino"
            End If
        Else
            If _TipoConsulta = 0 Then
                _SqlStr &= " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalle("
                _SqlStr &= General_Module.FormateaFecha(FechaInicial) & "," & General_Module.FormateaFecha(FechaFinal) & ") AS TDetI"
                _SqlStr &= " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _SqlStr &= " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                _SqlStr &= " AND HTC.IDDestino = TDetI.IDDestino"
            Else
                _SqlStr &= " INNER JOIN fTransDetalleIngresoAgrupadoDetalle("
                _SqlStr &= General_Module.FormateaFecha(FechaInicial) & "," & General_Module.FormateaFecha(FechaFinal) & ") AS TDetI"
                _SqlStr &= " ON DetI.CantidadRecibida > 0"
                _SqlStr &= " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                _SqlStr &= " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                _SqlStr &= " AND HTC.IDDestino = TDetI.IDDestino"
            End If
        End If

        _SqlStr &= " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        _SqlStr &= " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        _SqlStr &= " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        _SqlStr &= " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        _SqlStr &= " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta INNER JOIN"
        _SqlStr &= " DistribucionIngreso AS DDI ON HTC.IDDocumentoIngreso = DDI.IDDocumentoIngreso AND HTC.IDDetalleIngreso = DDI.IDDetalleIngreso AND "
        _SqlStr &= " HTC.IDDestino = DDI.IDDestino And HTC.IDBodega = DDI.IDBodega"
        _SqlStr &= " WHERE TDetI.IDTipoTransaccion = 1"
        _SqlStr &= " AND HTC.IDTipoTransaccion IN (5)"

        ' These filters mirror _CreaCadenaTotalDoctosSF, so both halves of a union apply the same
        ' criteria.
        If IDBodega <> 0 Then
            _SqlStr &= " AND DI.IDBodega = " & IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            _SqlStr &= " AND DI.IDCompania = " & IDCompania.ToString
        End If

        If IDOrigen <> Nothing Then
            _SqlStr &= " AND DI.IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
        End If

        If IDDestino <> Nothing Then
            _SqlStr &= " AND HTC.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If

        If IDProducto <> Nothing Then
            _SqlStr &= " AND DetI.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If

        If FechaInicial <> Nothing Then
            _SqlStr &= " AND TDetI.FechaHoraMin >= " & General_Module.FormateaFecha(FechaInicial)
        End If

        If FechaFinal <> Nothing Then
            _SqlStr &= " AND TDetI.FechaHoraMin < " & General_Module.FormateaFecha(FechaFinal)
        End If

        If IDTipoProducto <> Nothing Then
            _SqlStr &= " AND P.IDTipoProducto = " & IDTipoProducto.ToString
        End If

        If IDDivisionProducto <> Nothing Then
            _SqlStr &= " AND P.IDDivisionProducto = " & IDDivisionProducto.ToString
        End If

        If IDGrupoProducto <> Nothing Then
            _SqlStr &= " AND P.IDGrupoProducto = " & IDGrupoProducto.ToString
        End If

        If IDFamiliaProducto <> Nothing Then
            _SqlStr &= " AND P.IDFamiliaProducto = " & IDFamiliaProducto.ToString
        End If

        If IDLineaVenta <> Nothing Then
            _SqlStr &= " AND P.IDLineaVenta = " & IDLineaVenta.ToString
        End If

        _SqlStr &= _CreaAgrupadoDoctos(OpcionConsulta)

        Return _SqlStr

    End Function

    ''' <summary>
    ''' Builds the full totals query. For SeleccionaTotalDoctosSFAgrupadoDestino and
    ''' SeleccionaTotalDoctosSFAgrupadoDestinoProducto, it appends after UNION ALL the distribution
    ''' query for the matching Distribucion option. Reassigning the ByVal parameter leaves the
    ''' caller's value untouched. UNION ALL keeps both halves, so a destination found in each yields
    ''' two rows, not one summed row.
    ''' </summary>
    Private Function _ControlaCreaCadenaTotalDoctosSF(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String

        Dim _SqlStr As String

        _SqlStr = _CreaCadenaTotalDoctosSF(OpcionConsulta, cadOuter)

        If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino _
        Or OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto Then
            _SqlStr &= " UNION ALL "
            If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino Then
                OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoDistribucion
            Else
                OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProductoDistribucion
            End If
            _SqlStr &= _CreaCadenaTotalDoctosSFDI(OpcionConsulta, cadOuter)
        End If

        ' A single ORDER BY sorts the combined rows. In origin, destination or product groupings
        ' the default IDDocumentoIngreso is NULL on every row, so those rows follow no data order
        ' unless a sort field is set.
        _SqlStr &= _ArmaOrdenamiento("IDDocumentoIngreso")

        Return _SqlStr

    End Function

    ''' <summary>
    ''' Uses CampoOrdena and TipoOrdena only when both are set and pass the checks; otherwise it
    ''' returns the default column. TipoOrdena is trimmed, upper-cased and must be ASC or DESC.
    ''' CampoOrdena may hold only letters, digits, underscore and dot, so spaces, commas, brackets
    ''' or semicolons fall back to the default. Example: ' Cantidad ' with 'desc' gives ' ORDER BY
    ''' Cantidad DESC'; 'Nombre, Cantidad' gives the default.
    ''' </summary>
    Private Function _ArmaOrdenamiento(ByVal OrdenDefault As String) As String

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return " ORDER BY " & OrdenDefault
        End If

        Dim _Tipo As String = TipoOrdena.ToString.Trim.ToUpperInvariant
        If _Tipo <> "ASC" AndAlso _Tipo <> "DESC" Then
            Return " ORDER BY " & OrdenDefault
        End If

        Dim _Campo As String = CampoOrdena.ToString.Trim
        If _Campo.Length = 0 Then
            Return " ORDER BY " & OrdenDefault
        End If

        ' A single disallowed character rejects the whole field; nothing is stripped.
        For Each _Caracter As Char In _Campo
            If Not (Char.IsLetterOrDigit(_Caracter) OrElse _Caracter = "_"c OrElse _Caracter = "."c) Then
                Return " ORDER BY " & OrdenDefault
            End If
        Next

        Return " ORDER BY " & _Campo & " " & _Tipo

    End Function

    ''' <summary>
    ''' Lists current TransConjunto rows, not history, of transaction types 5 and 8 whose output
    ''' detail belongs to the shipment detail given by IDEmbarque and IDDetalleEmbarque. Inner joins
    ''' require a product, receipt document, output document and output detail, so sets lacking any
    ''' of these are omitted; Ubicacion may be missing. IDEmbarque is quoted with its quotes
    ''' doubled, IDDetalleEmbarque goes in unquoted, and no sort or other filter is applied.
    ''' </summary>
    Private Function _ConjuntosVigentePorEmbarque(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String

        Return "SELECT TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, TC.IDBodega, TC.IDCompania, TC.IDTipoContenedor, TC.IDContenedor, TC.IDDocumentoIngreso, " & _
                " TC.IDDetalleIngreso, TC.IDDocumentoMovimientoInterno, DI.IDTipoIngreso, TC.IDDocumentoSalida, TC.IDDetalleSalida, TC.IDSubDetalleSalida, DS.IDTipoSalida, " & _
                " TC.IDEstadoCalidad, TC.IDProducto, P.Nombre AS NombreProducto, TC.IDUnidadMedida, TC.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY, " & _
                " TC.IDRol, TC.IDEquipo, TC.IDDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, TC.LoteInterno, TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, " & _
                " TC.UnidadXCaja, TC.Cantidad, TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, TC.Nota1, TC.Nota2, DetS.DocumentoAlternativo" & _
                " FROM TransConjunto AS TC INNER JOIN" & _
                " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto INNER JOIN" & _
                " DocumentoIngreso AS DI ON TC.IDDocumentoIngreso = DI.IDDocumentoIngreso AND TC.IDDocumentoIngreso = DI.IDDocumentoIngreso INNER JOIN" & _
                " DocumentoSalida AS DS ON TC.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN" & _
                " DetalleSalida AS DetS ON TC.IDDocumentoSalida = DetS.IDDocumentoSalida AND TC.IDDetalleSalida = DetS.IDDetalleSalida AND " & _
                " TC.IDSubDetalleSalida = DetS.IDSubDetalleSalida LEFT OUTER JOIN" & _
                " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion INNER JOIN" & _
                " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque" & _
                " WHERE TC.IDTipoTransaccion IN (5, 8)" & _
                " AND DE.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & _
                "' AND DE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

    End Function

#End Region

End Class
