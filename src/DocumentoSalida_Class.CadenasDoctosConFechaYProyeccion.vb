' Builds SQL text for queries over outbound documents from the object's own filter properties; the
' functions return strings and execute nothing. Every builder reads shared instance state
' (warehouse, company, destination, product, dates, search and sort fields), so callers must set
' those properties before calling one. The three missing-assignment builders share one WHERE
' clause and differ only in grouping level and in which columns they fill. _CreaProyeccionDoctos
' and _CreaAgrupadoDoctos are a pair keyed by the same TipoConsulta value: one gives the leading
' SELECT columns ending in a comma, the other the matching GROUP BY, and the caller supplies the
' aggregates and FROM between them.
Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Returns a SELECT over outbound documents of the current warehouse and company that have at
    ''' least one detail line linked to a shipment detail in state 7. It can add optional exact
    ''' filters, one prefix search and a sort.
    ''' </summary>
    Private Function _CreaCadenaDoctosFacturados()
        Dim Cadena As String

        Cadena = "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.DocumentoAlternativo, " +
            "DS.IDDestino, D.Nombre AS NombreDestino, DS.FechaInicio, DS.FechaFin"
        Cadena += " FROM DocumentoSalida AS DS INNER JOIN Destino AS D ON DS.IDDestino = D.IDDestino"
        ' The LEFT join keeps documents that have no exit type; TS is referenced only by the
        ' TipoSalida search case.
        Cadena += " LEFT OUTER JOIN TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida"
        ' Warehouse and company always constrain the result; the filters that follow are optional.
        Cadena += " WHERE DS.IDBodega = " + Me.IDBodega.ToString
        Cadena += " AND DS.IDCompania = " + Me.IDCompania.ToString
        ' Each optional filter is skipped when its property is Nothing. VB compares a Nothing
        ' string as equal to an empty one, so empty values are skipped too.
        If Me.IDOrigen <> Nothing Then Cadena += " AND DS.IDOrigen = '" + Me.IDOrigen + "'"
        If Me.IDDestino <> Nothing Then Cadena += " AND DS.IDDestino = '" + Me.IDDestino + "'"
        If Me.IDDocumentoSalida <> Nothing Then _
            Cadena += " AND DS.IDDocumentoSalida = '" + Me.IDDocumentoSalida + "'"
        'SELECCIONA SEGUN EL CAMPO DE BUSQUEDA
        Select Case Me.CampoBusca
            ' Only the listed field names add a condition. Any other CampoBusca value, including
            ' Nothing, adds no search condition.
            Case "IDDocumentoSalida"
                ' Single quotes are doubled so the search text stays inside the literal, e.g.
                ' ValorBusca O'Neil gives LIKE 'O''Neil%', a prefix match. IDTipoSalida below is
                ' the one case that uses equality instead of a prefix.
                Cadena += " AND DS.IDDocumentoSalida LIKE '" + Replace(Me.ValorBusca, "'", "''") + "%'"
            Case "IDTipoSalida"
                Cadena += " AND DS.IDTipoSalida = '" + Replace(Me.ValorBusca, "'", "''") + "'"
            Case "TipoSalida"
                Cadena += " AND TS.Nombre LIKE '" + Replace(Me.ValorBusca, "'", "''") + "%'"
            Case "IDDestino"
                Cadena += " AND DS.IDDestino LIKE '" + Replace(Me.ValorBusca, "'", "''") + "%'"
            Case "Destino"
                Cadena += " AND D.Nombre LIKE '" + Replace(Me.ValorBusca, "'", "''") + "%'"
            Case "IDOrigen"
                Cadena += " AND DS.IDOrigen LIKE '" + Replace(Me.ValorBusca, "'", "''") + "%'"
            Case "DocumentoReferencia"
                Cadena += " AND DS.DocumentoReferencia LIKE '" + Replace(Me.ValorBusca, "'", "''") + "%'"
        End Select

        ' The subquery keeps documents whose detail lines join DetalleEmbarque on both the
        ' shipment and shipment-detail keys with IDEstadoEmbarque 7. One matching line is enough,
        ' and IN returns each document once, where a join would repeat it per line.
        Cadena += " AND DS.IDDocumentosalida IN (SELECT IDDocumentoSalida"
        Cadena += " FROM DetalleSalida AS DetS INNER JOIN"
        Cadena += " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque"
        Cadena += " AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque"
        Cadena += " WHERE DetE.IDEstadoEmbarque = 7)"

        ' Or evaluates both sides. When either sort part is Nothing the default order applies;
        ' otherwise both are appended verbatim, e.g. D.Nombre and DESC give ORDER BY D.Nombre
        ' DESC, so CampoOrdena must name a column or alias valid in this query.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Cadena += " ORDER BY DS.IDDocumentoSalida"

        Else
            Cadena += " ORDER BY " + Me.CampoOrdena + " " + Me.TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Returns one row per document that has picking-task lines for the shipment detail given by
    ''' IDEmbarque and IDDetalleEmbarque, both always required, and that is still not fully picked.
    ''' </summary>
    Private Function _CreaCadenaEmbarquesPorSurtirse()
        Dim Cadena As String

        Cadena = "SELECT  DocS.IDDocumentoSalida, DocS.IDDestino, D.Nombre AS NombreDestino, DocS.FechaDocumento,"
        Cadena += " DocS.FechaInicio, DocS.FechaFin, DocS.IDTipoBackOrder, "
        Cadena += " TB.Nombre AS NombreTipoBackorder"
        Cadena += " FROM DetalleSalida AS DetS INNER JOIN"
        Cadena += " DocumentoSalida AS DocS ON DetS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        Cadena += " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Cadena += " TipoBackOrder AS TB ON DocS.IDTipoBackOrder = TB.IDTipoBackOrder INNER JOIN"
        ' Joins each detail line to its pick breakdown on the three-part key (document, detail,
        ' subdetail), then to the task row that carries shipment, state, warehouse and origin
        ' location.
        Cadena += " DesgloseDetalleTareaSurtido AS DDTS ON DetS.IDDocumentoSalida = DDTS.IDDocumentoSalida"
        Cadena += " AND DetS.IDDetalleSalida = DDTS.IDDetalleSalida AND "
        Cadena += " DetS.IDSubDetalleSalida = DDTS.IDSubDetalleSalida INNER JOIN"
        Cadena += " DetalleTareaSurtido AS DTS ON DDTS.IDTarea = DTS.IDTarea"
        Cadena += " WHERE DTS.IDEmbarque = '" + Me.IDEmbarque + "'"
        Cadena += " AND DTS.IDDetalleEmbarque = " + Me.IDDetalleEmbarque.ToString
        ' With a station list, tasks in state 4 count only if their origin location belongs to one
        ' of the listed stations in this warehouse. ListaEstaciones goes inside IN ( ) as is, so
        ' it must already be a comma-separated list such as 1,2.
        If Me.ListaEstaciones <> Nothing Then
            Cadena += " AND ((DTS.IDEstadoTarea = 4 "
            Cadena += " AND DTS.IDBodega = " + Me.IDBodega.ToString
            Cadena += " AND DTS.IDUbicacionOrigen in (SELECT IDUbicacion"
            Cadena += " FROM EstacionUbicacion"
            Cadena += " WHERE IDEstacion IN (" + Me.ListaEstaciones + ")"
            Cadena += " AND IDBodega = " + Me.IDBodega.ToString + "))"
            ' The parentheses balance in both branches. With "SI", tasks in states 1, 2, 3, 5 and
            ' 6 also pass regardless of station. Otherwise only the station-bound state-4 tasks
            ' qualify.
            If Me.IncluyeSinEstacion = "SI" Then
                Cadena += " OR (DTS.IDEstadoTarea IN (1,2,3,5,6)))"
            Else
                Cadena += " )"
            End If
        Else
            ' Without a station list, state 4 is not selected at all; only states 1, 2, 3, 5 and 6
            ' qualify.
            Cadena += " AND (DTS.IDEstadoTarea IN (1,2,3,5,6))"
        End If
        ' Keeps breakdown rows that are unpicked (NULL) or partly picked. With CantidadRequerida
        ' 10, a picked quantity of 4 passes, while 0 or 10 is excluded.
        Cadena += " AND (DDTS.CantidadSurtida is NULL OR "
        Cadena += " (DDTS.CantidadSurtida > 0 and DDTS.CantidadSurtida < DTS.CantidadRequerida))"
        ' Grouping on every selected column collapses the many task lines of a document into one
        ' row.
        Cadena += " GROUP BY DocS.IDDocumentoSalida,DocS.IDDestino,D.Nombre,DocS.FechaDocumento,"
        Cadena += " DocS.FechaInicio,DocS.FechaFin,DocS.IDTipoBackOrder,TB.Nombre"
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Cadena += " ORDER BY DocS.IDDocumentoSalida"

        Else
            Cadena += " ORDER BY " + Me.CampoOrdena + " " + Me.TipoOrdena
        End If
        Return Cadena
    End Function


    ''' <summary>
    ''' Lists outbound detail lines that are not yet on a shipment and not fully assigned, summed
    ''' per document and product. bHistorico switches from uncancelled lines to lines with
    ''' cancellation reason 4. The two Consol variants below repeat this WHERE clause exactly and
    ''' change only the grouping.
    ''' </summary>
    Private Function _CreaCadenaDoctosFalAsignacionConFecha(ByVal bHistorico As Boolean, ByVal cadOuter As String)
        Dim Cadena As String

        ' NULL AS CantidadDisponible keeps the same eleven columns in the same order as the two
        ' consolidated variants.
        Cadena = " SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre AS NombreDestino, DetS.IDProducto, P.Nombre AS NombreProducto, NULL "
        ' ISNULL inside SUM counts missing quantities as 0, so a group whose lines all lack a
        ' value reports 0 instead of NULL.
        Cadena += " AS CantidadDisponible, SUM(ISNULL(DetS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DetS.CantidadAsignada, 0)) AS CantidadAsignada, "
        Cadena += " SUM(ISNULL(DetS.CantidadSurtida, 0)) AS CantidadSurtida, SUM(ISNULL(DetS.CantidadCargada, 0)) AS CantidadCargada"
        Cadena += " FROM DocumentoSalida AS DS INNER JOIN"
        Cadena += " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        Cadena += " DetalleSalida AS DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida INNER JOIN"
        Cadena += " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        ' The inner joins to EstadoCalidad, TipoProducto and LineaVenta drop lines with no
        ' matching row there. Division, group and family use outer joins, so products without them
        ' stay. None of these tables adds a column.
        Cadena += " EstadoCalidad AS EC ON DetS.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        Cadena += " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        Cadena += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        Cadena += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        Cadena += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        Cadena += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        ' Both shipment keys must be NULL, meaning the line is not yet attached to any shipment
        ' detail.
        Cadena += " WHERE DetS.IDEmbarque IS NULL"
        Cadena += " AND DetS.IDDetalleEmbarque IS NULL"
        If Not bHistorico Then
            Cadena += " AND DetS.IDMotivoCancelacion IS NULL"
        Else
            Cadena += " AND DetS.IDMotivoCancelacion = 4"
        End If
        ' A line qualifies when nothing is assigned yet or when required exceeds assigned. For
        ' example, required 10 with 6 assigned passes, and 10 assigned does not.
        Cadena += " AND (DetS.CantidadAsignada IS NULL OR (DetS.CantidadRequerida > DetS.CantidadAsignada))"
        Cadena += " AND DS.IDBodega = " + Me.IDBodega.ToString
        Cadena += " AND DS.IDCompania = " + Me.IDCompania.ToString
        If Me.IDDestino <> Nothing Then Cadena += " AND DS.IDDestino = '" + Me.IDDestino + "'"
        If Me.IDProducto <> Nothing Then Cadena += " AND DetS.IDProducto = '" + Me.IDProducto + "'"
        ' The date range applies only when FechaInicio is set, and then FechaFin always supplies
        ' the upper bound. Both bounds are inclusive and compare against DS.FechaInicio;
        ' FormateaFecha turns each date into SQL text.
        If Me.FechaInicio <> Nothing Then
            Cadena += " AND DS.FechaInicio >= " + LORSANIX.General_Module.FormateaFecha(Me.FechaInicio)
            Cadena += " AND DS.FechaInicio <= " + LORSANIX.General_Module.FormateaFecha(Me.FechaFin)
        End If
        If Me.IDEstadoCalidad <> Nothing Then Cadena += " AND DetS.IDEstadoCalidad = '" + Me.IDEstadoCalidad + "'"
        If Me.IDTipoProducto <> Nothing Then Cadena += " AND P.IDTipoProducto = " + Me.IDTipoProducto.ToString
        If Me.IDDivisionProducto <> Nothing Then Cadena += " AND P.IDDivisionProducto = " + Me.IDDivisionProducto.ToString
        If Me.IDGrupoProducto <> Nothing Then Cadena += " AND P.IDGrupoProducto = " + Me.IDGrupoProducto.ToString
        If Me.IDFamiliaProducto <> Nothing Then Cadena += " AND P.IDFamiliaProducto = " + Me.IDFamiliaProducto.ToString
        If Me.IDLineaVenta <> Nothing Then Cadena += " AND P.IDLineaVenta = " + Me.IDLineaVenta.ToString
        ' Grouping per document and product sums several lines of the same product in one document
        ' into one row.
        Cadena += " GROUP BY DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre, DetS.IDProducto, P.Nombre"

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Cadena += " ORDER BY DS.IDDocumentoSalida"
        Else
            Cadena += " ORDER BY " + Me.CampoOrdena + " " + Me.TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Uses the same filters as _CreaCadenaDoctosFalAsignacionConFecha but merges totals across
    ''' documents per destination and product. The document columns come back NULL, and the default
    ''' order is by destination.
    ''' </summary>
    Private Function _CreaCadenaDoctosFalAsignacionConFechaConsolDestino(ByVal bHistorico As Boolean, ByVal cadOuter As String)
        Dim Cadena As String

        Cadena = "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, DS.IDDestino, D.Nombre AS NombreDestino, DetS.IDProducto, P.Nombre AS NombreProducto, NULL "
        Cadena += " AS CantidadDisponible, SUM(ISNULL(DetS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DetS.CantidadAsignada, 0)) AS CantidadAsignada, "
        Cadena += " SUM(ISNULL(DetS.CantidadSurtida, 0)) AS CantidadSurtida, SUM(ISNULL(DetS.CantidadCargada, 0)) AS CantidadCargada"
        Cadena += " FROM DocumentoSalida AS DS INNER JOIN"
        Cadena += " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        Cadena += " DetalleSalida AS DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida INNER JOIN"
        Cadena += " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        Cadena += " EstadoCalidad AS EC ON DetS.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        Cadena += " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        Cadena += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        Cadena += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        Cadena += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        Cadena += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        Cadena += " WHERE DetS.IDEmbarque IS NULL"
        Cadena += " AND DetS.IDDetalleEmbarque IS NULL"
        If Not bHistorico Then
            Cadena += " AND DetS.IDMotivoCancelacion IS NULL"
        Else
            Cadena += " AND DetS.IDMotivoCancelacion = 4"
        End If
        Cadena += " AND (DetS.CantidadAsignada IS NULL OR (DetS.CantidadRequerida > DetS.CantidadAsignada))"
        Cadena += " AND DS.IDBodega = " + Me.IDBodega.ToString
        Cadena += " AND DS.IDCompania = " + Me.IDCompania.ToString
        If Me.IDDestino <> Nothing Then Cadena += " AND DS.IDDestino = '" + Me.IDDestino + "'"
        If Me.IDProducto <> Nothing Then Cadena += " AND DetS.IDProducto = '" + Me.IDProducto + "'"
        If Me.FechaInicio <> Nothing Then
            Cadena += " AND DS.FechaInicio >= " + LORSANIX.General_Module.FormateaFecha(Me.FechaInicio)
            Cadena += " AND DS.FechaInicio <= " + LORSANIX.General_Module.FormateaFecha(Me.FechaFin)
        End If
        If Me.IDEstadoCalidad <> Nothing Then Cadena += " AND DetS.IDEstadoCalidad = '" + Me.IDEstadoCalidad + "'"
        If Me.IDTipoProducto <> Nothing Then Cadena += " AND P.IDTipoProducto = " + Me.IDTipoProducto.ToString
        If Me.IDDivisionProducto <> Nothing Then Cadena += " AND P.IDDivisionProducto = " + Me.IDDivisionProducto.ToString
        If Me.IDGrupoProducto <> Nothing Then Cadena += " AND P.IDGrupoProducto = " + Me.IDGrupoProducto.ToString
        If Me.IDFamiliaProducto <> Nothing Then Cadena += " AND P.IDFamiliaProducto = " + Me.IDFamiliaProducto.ToString
        If Me.IDLineaVenta <> Nothing Then Cadena += " AND P.IDLineaVenta = " + Me.IDLineaVenta.ToString
        ' Leaving the document keys out of GROUP BY is what merges documents. Two documents for
        ' one destination needing 5 and 3 of a product yield one row with CantidadRequerida 8.
        Cadena += " GROUP BY DS.IDDestino, D.Nombre, DetS.IDProducto, P.Nombre"

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Cadena += " ORDER BY DS.IDDestino"
        Else
            Cadena += " ORDER BY " + Me.CampoOrdena + " " + Me.TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Consolidates to product level: totals across all destinations and documents per product,
    ''' plus the free quality-'A' stock in the document's warehouse.
    ''' </summary>
    Private Function _CreaCadenaDoctosFalAsignacionConFechaConsolProducto(ByVal bHistorico As Boolean, ByVal cadOuter As String)
        Dim Cadena As String

        Cadena = "SELECT  NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, NULL AS IDDestino, NULL AS NombreDestino, DetS.IDProducto, P.Nombre AS NombreProducto, "
        ' Available quantity is inventory minus assigned, each defaulting to 0. Inventario 50 with
        ' Asignado 20 gives 30, and a product with no InventarioBodega row gives 0.
        Cadena += " ISNULL(I.Inventario, 0) - ISNULL(I.Asignado, 0) AS CantidadDisponible, SUM(ISNULL(DetS.CantidadRequerida, 0)) AS CantidadRequerida, "
        Cadena += " SUM(ISNULL(DetS.CantidadAsignada, 0)) AS CantidadAsignada, SUM(ISNULL(DetS.CantidadSurtida, 0)) AS CantidadSurtida, SUM(ISNULL(DetS.CantidadCargada, 0)) "
        Cadena += " AS CantidadCargada"
        Cadena += " FROM DocumentoSalida AS DS INNER JOIN"
        Cadena += " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        Cadena += " DetalleSalida AS DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida INNER JOIN"
        Cadena += " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        Cadena += " EstadoCalidad AS EC ON DetS.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        Cadena += " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        Cadena += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        Cadena += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        Cadena += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        Cadena += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta LEFT OUTER JOIN"
        ' The outer join lets products with no stock row still appear. IDEstadoCalidad 'A' sits in
        ' the ON clause, so unmatched lines are kept with NULL stock; the same test in WHERE would
        ' remove them.
        Cadena += " InventarioBodega AS I ON DS.IDBodega = I.IDBodega AND DetS.IDCompania = I.IDCompania AND DetS.IDProducto = I.IDProducto AND I.IDEstadoCalidad = 'A'"
        Cadena += " WHERE DetS.IDEmbarque IS NULL"
        Cadena += " AND DetS.IDDetalleEmbarque IS NULL"
        If Not bHistorico Then
            Cadena += " AND DetS.IDMotivoCancelacion IS NULL"
        Else
            Cadena += " AND DetS.IDMotivoCancelacion = 4"
        End If
        Cadena += " AND (DetS.CantidadAsignada IS NULL OR (DetS.CantidadRequerida > DetS.CantidadAsignada))"
        Cadena += " AND DS.IDBodega = " + Me.IDBodega.ToString
        Cadena += " AND DS.IDCompania = " + Me.IDCompania.ToString
        If Me.IDDestino <> Nothing Then Cadena += " AND DS.IDDestino = '" + Me.IDDestino + "'"
        If Me.IDProducto <> Nothing Then Cadena += " AND DetS.IDProducto = '" + Me.IDProducto + "'"
        If Me.FechaInicio <> Nothing Then
            Cadena += " AND DS.FechaInicio >= " + LORSANIX.General_Module.FormateaFecha(Me.FechaInicio)
            Cadena += " AND DS.FechaInicio <= " + LORSANIX.General_Module.FormateaFecha(Me.FechaFin)
        End If
        If Me.IDEstadoCalidad <> Nothing Then Cadena += " AND DetS.IDEstadoCalidad = '" + Me.IDEstadoCalidad + "'"
        If Me.IDTipoProducto <> Nothing Then Cadena += " AND P.IDTipoProducto = " + Me.IDTipoProducto.ToString
        If Me.IDDivisionProducto <> Nothing Then Cadena += " AND P.IDDivisionProducto = " + Me.IDDivisionProducto.ToString
        If Me.IDGrupoProducto <> Nothing Then Cadena += " AND P.IDGrupoProducto = " + Me.IDGrupoProducto.ToString
        If Me.IDFamiliaProducto <> Nothing Then Cadena += " AND P.IDFamiliaProducto = " + Me.IDFamiliaProducto.ToString
        If Me.IDLineaVenta <> Nothing Then Cadena += " AND P.IDLineaVenta = " + Me.IDLineaVenta.ToString
        ' The availability expression is not aggregated, so it must appear in GROUP BY, written
        ' with the same ISNULL form as in the SELECT.
        Cadena += " GROUP BY DetS.IDProducto, P.Nombre, ISNULL(I.Inventario,0) - ISNULL(I.Asignado,0)"

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Cadena += " ORDER BY DetS.IDProducto"
        Else
            Cadena += " ORDER BY " + Me.CampoOrdena + " " + Me.TipoOrdena
        End If

        Return Cadena
    End Function

    ''' <summary>
    ''' Returns the GROUP BY clause that matches the projection _CreaProyeccionDoctos builds for the
    ''' same TipoConsulta; the grouped columns are exactly the non-NULL projected ones. Cadena
    ''' starts as Nothing, which VB concatenation treats as empty, and any TipoConsulta not listed
    ''' returns Nothing.
    ''' </summary>
    Private Function _CreaAgrupadoDoctos(ByVal TipoConsulta As DocumentoSalida_Class.TipoConsulta) As String
        Dim Cadena As String

        Select Case TipoConsulta
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDocto
                ' Grouping by document also lists the origin and destination columns, because they
                ' are projected without aggregation.
                Cadena += " GROUP BY DS.IDDocumentoSalida, DS.DocumentoReferencia, " + _
                        "DS.IDOrigen, O.Nombre, DS.IDDestino, D.Nombre"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle
                ' The line ends in a comma so the next append continues the same column list down
                ' to the detail line and product.
                Cadena += " GROUP BY DS.IDDocumentoSalida, DS.DocumentoReferencia, " + _
                        "DS.IDOrigen, O.Nombre, DS.IDDestino, D.Nombre,"
                Cadena += " DetS.IDDetalleSalida, DetS.IDProducto, P.Nombre"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigen
                Cadena += " GROUP BY DS.IDOrigen, O.Nombre"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto
                Cadena += " GROUP BY DS.IDOrigen, O.Nombre, DetS.IDProducto, P.Nombre"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDestino
                Cadena += " GROUP BY DS.IDDestino, D.Nombre"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto
                Cadena += " GROUP BY DS.IDDestino, D.Nombre, DetS.IDProducto, P.Nombre"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoProducto
                Cadena += " GROUP BY DetS.IDProducto, P.Nombre"
        End Select

        Return Cadena
    End Function

    ''' <summary>
    ''' Builds the opening of a SELECT with nine columns in a fixed order: document, reference,
    ''' origin and its name, destination and its name, detail, product and its name. Levels not
    ''' grouped are NULL, so every TipoConsulta yields the same shape. Each result ends in a comma,
    ''' so the caller must append aggregate columns and a FROM that defines DS, O, D, DetS and P.
    ''' </summary>
    Private Function _CreaProyeccionDoctos(ByVal TipoConsulta As DocumentoSalida_Class.TipoConsulta) As String
        Dim Cadena As String

        Select Case TipoConsulta
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDocto
                ' The document level keeps the document, origin and destination columns and blanks
                ' the detail and product columns, matching its GROUP BY in _CreaAgrupadoDoctos.
                Cadena += "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDOrigen,"
                Cadena += " O.Nombre AS NombreOrigen, DS.IDDestino, D.Nombre AS NombreDestino,"
                Cadena += " NULL AS IDDetalleSalida, NULL AS IDProducto, NULL AS NombreProducto,"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle
                Cadena += "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDOrigen,"
                Cadena += " O.Nombre AS NombreOrigen, DS.IDDestino, D.Nombre AS NombreDestino,"
                Cadena += " DetS.IDDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto,"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigen
                Cadena += "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, DS.IDOrigen,"
                Cadena += " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                Cadena += " NULL AS IDDetalleSalida, NULL AS IDProducto, NULL AS NombreProducto,"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto
                Cadena += "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, DS.IDOrigen,"
                Cadena += " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                Cadena += " NULL AS IDDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto,"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDestino
                Cadena += "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                Cadena += " NULL AS NombreOrigen, DS.IDDestino, D.Nombre AS NombreDestino,"
                Cadena += " NULL AS IDDetalleSalida, NULL AS IDProducto, NULL AS NombreProducto,"
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto
                Cadena += "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                Cadena += " NULL AS NombreOrigen, DS.IDDestino, D.Nombre AS NombreDestino,"
                Cadena += " NULL AS IDDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto,"
            ' The product-only level blanks all six document, origin and destination columns,
            ' leaving just the product pair that its GROUP BY names.
            Case DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoProducto
                Cadena += "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                Cadena += " NULL AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                Cadena += " NULL AS IDDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto,"
        End Select

        Return Cadena
    End Function

End Class
