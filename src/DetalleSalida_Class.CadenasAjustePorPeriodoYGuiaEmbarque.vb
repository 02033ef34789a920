' Builds SQL SELECT text for queries over outgoing-document details: period adjustments for one
' product, cancelled lines, lines still to be picked for a shipment, overdue unshipped lines,
' shipment guides with their totals, a document's shipments, picked lots and master labels. Each
' builder reads its filters from the instance's properties (IDBodega, IDCompania, IDProducto,
' IDDocumentoSalida, IDEmbarque, IDDetalleEmbarque, FechaInicial, FechaFinal, ListaEstaciones),
' writes them into the text as literals and returns the string without running it, so those
' properties must be set before the call. Text values are embedded with single quotes doubled,
' numbers through ToString and dates through FormateaFecha or FormateaFechaHora. Several builders
' take their ORDER BY from CampoOrdena and TipoOrdena through _CadenaOrdena, and fall back to a
' fixed order when either is unset. The station filter takes its IN list from
' _CadenaListaEstaciones.
Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class


#Region "Metodos Privados Parciales"

    ''' <summary>
    ''' Returns four grouped SELECTs for the product in IDProducto, warehouse and company, limited
    ''' to FechaInicial through FechaFinal inclusive. Each adds up quantities per FechaHora and
    ''' IDDocumentoMovimientoInterno for type 8 and 10 transactions that are not tied to any
    ''' outgoing document, detail or subdetail. The internal-movement id is aliased as
    ''' IDDocumentoSalida, and the other three quantity columns are fixed at 0, so every branch has
    ''' the same shape and the branches can be combined.
    ''' </summary>
    Private Function _CreaCadenaDetallesDeUnDocumentoPorProductoAjustePorPeriodo(ByVal iTipoReporte As Integer)
        Dim sCadena As String
        sCadena = "((SELECT TransC.FechaHora, TransC.IDDocumentoMovimientoInterno IDDocumentoSalida,"
        sCadena = sCadena & " 0 CantidadRequerida,"
        sCadena = sCadena & " 0 CantidadAsignada,"
        sCadena = sCadena & " SUM(ISNULL(TransC.Cantidad,0)) CantidadSurtida,"
        sCadena = sCadena & " 0 CantidadCargada"
        sCadena = sCadena & " FROM TransConjunto TransC LEFT OUTER JOIN"
        ' iTipoReporte selects the availability view that is joined: 1 is total, 2 is without
        ' location, 3 is in location. Any other value adds no view name after the JOIN keyword.
        ' The view's columns are never selected, so the join only changes which transaction rows
        ' are counted and how often.
        Select Case iTipoReporte
            Case 1
                sCadena = sCadena & " vInventarioDisponibleTotal vID"
            Case 2
                sCadena = sCadena & " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena = sCadena & " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena = sCadena & " ON  TransC.IDBodega = vID.IDBodega"
        sCadena = sCadena & " AND TransC.IDCompania = vID.IDCompania"
        sCadena = sCadena & " AND TransC.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE TransC.IDDocumentoSalida IS NULL"
        sCadena = sCadena & " AND TransC.IDDetalleSalida IS NULL"
        sCadena = sCadena & " AND TransC.IDSubDetalleSalida IS NULL"
        sCadena = sCadena & " AND TransC.IDBodega = " & IDBodega.ToString
        sCadena = sCadena & " AND TransC.IDTipoTransaccion IN (8,10)"
        sCadena = sCadena & " AND TransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND TransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND TransC.IDCompania = " & IDCompania.ToString
        sCadena = sCadena & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena = sCadena & " GROUP BY TransC.FechaHora, TransC.IDDocumentoMovimientoInterno)"
        ' UNION removes rows that are identical between the LEFT OUTER and INNER JOIN branches
        ' over TransConjunto. If both branches yield (FechaHora X, doc D, 5, ...), one row is
        ' kept.
        sCadena = sCadena & " UNION "
        sCadena = sCadena & "(SELECT TransC.FechaHora, TransC.IDDocumentoMovimientoInterno IDDocumentoSalida,"
        sCadena = sCadena & " 0 CantidadRequerida,"
        sCadena = sCadena & " 0 CantidadAsignada,"
        sCadena = sCadena & " SUM(ISNULL(TransC.Cantidad,0)) CantidadSurtida,"
        sCadena = sCadena & " 0 CantidadCargada"
        sCadena = sCadena & " FROM TransConjunto TransC INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena = sCadena & " vInventarioDisponibleTotal vID"
            Case 2
                sCadena = sCadena & " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena = sCadena & " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena = sCadena & " ON TransC.IDBodega = vID.IDBodega"
        sCadena = sCadena & " AND TransC.IDCompania = vID.IDCompania"
        sCadena = sCadena & " AND TransC.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE TransC.IDDocumentoSalida IS NULL"
        sCadena = sCadena & " AND TransC.IDDetalleSalida IS NULL"
        sCadena = sCadena & " AND TransC.IDSubDetalleSalida IS NULL"
        sCadena = sCadena & " AND TransC.IDBodega = " & IDBodega.ToString
        sCadena = sCadena & " AND TransC.IDTipoTransaccion IN (8,10)"
        sCadena = sCadena & " AND TransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND TransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND TransC.IDCompania = " & IDCompania.ToString
        sCadena = sCadena & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena = sCadena & " GROUP BY TransC.FechaHora, TransC.IDDocumentoMovimientoInterno))"
        ' UNION ALL keeps the current and historical results side by side even when they match. A
        ' TransConjunto row (X, D, 5) and a HistTransConjunto row (X, D, 5) both appear in the
        ' output.
        sCadena = sCadena & " UNION ALL "
        sCadena = sCadena & "((SELECT HTransC.FechaHora, HTransC.IDDocumentoMovimientoInterno IDDocumentoSalida,"
        sCadena = sCadena & " 0 CantidadRequerida,"
        sCadena = sCadena & " 0 CantidadAsignada,"
        sCadena = sCadena & " SUM(ISNULL(HTransC.Cantidad,0)) CantidadSurtida,"
        sCadena = sCadena & " 0 CantidadCargada"
        sCadena = sCadena & " FROM HistTransConjunto HTransC LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena = sCadena & " vInventarioDisponibleTotal vID"
            Case 2
                sCadena = sCadena & " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena = sCadena & " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena = sCadena & " ON HTransC.IDBodega = vID.IDBodega"
        sCadena = sCadena & " AND HTransC.IDCompania = vID.IDCompania"
        sCadena = sCadena & " AND HTransC.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE HTransC.IDDocumentoSalida IS NULL"
        sCadena = sCadena & " AND HTransC.IDDetalleSalida IS NULL"
        sCadena = sCadena & " AND HTransC.IDSubDetalleSalida IS NULL"
        sCadena = sCadena & " AND HTransC.IDBodega = " & IDBodega.ToString
        sCadena = sCadena & " AND HTransC.IDTipoTransaccion IN (8,10)"
        sCadena = sCadena & " AND HTransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND HTransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND HTransC.IDCompania = " & IDCompania.ToString
        sCadena = sCadena & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena = sCadena & " GROUP BY HTransC.FechaHora, HTransC.IDDocumentoMovimientoInterno)"
        sCadena = sCadena & " UNION "
        sCadena = sCadena & "(SELECT HTransC.FechaHora, HTransC.IDDocumentoMovimientoInterno IDDocumentoSalida,"
        sCadena = sCadena & " 0 CantidadRequerida,"
        sCadena = sCadena & " 0 CantidadAsignada,"
        sCadena = sCadena & " SUM(ISNULL(HTransC.Cantidad,0)) CantidadSurtida,"
        sCadena = sCadena & " 0 CantidadCargada"
        sCadena = sCadena & " FROM HistTransConjunto HTransC INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena = sCadena & " vInventarioDisponibleTotal vID"
            Case 2
                sCadena = sCadena & " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena = sCadena & " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena = sCadena & " ON HTransC.IDBodega = vID.IDBodega"
        sCadena = sCadena & " AND HTransC.IDCompania = vID.IDCompania"
        sCadena = sCadena & " AND HTransC.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE HTransC.IDDocumentoSalida IS NULL"
        sCadena = sCadena & " AND HTransC.IDDetalleSalida IS NULL"
        sCadena = sCadena & " AND HTransC.IDSubDetalleSalida IS NULL"
        sCadena = sCadena & " AND HTransC.IDBodega = " & IDBodega.ToString
        sCadena = sCadena & " AND HTransC.IDTipoTransaccion IN (8,10)"
        sCadena = sCadena & " AND HTransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND HTransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND HTransC.IDCompania = " & IDCompania.ToString
        sCadena = sCadena & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena = sCadena & " GROUP BY HTransC.FechaHora, HTransC.IDDocumentoMovimientoInterno))"
        ' The fixed order names the result alias IDDocumentoSalida, which holds the
        ' internal-movement id. The custom order uses the field names exactly as _CadenaOrdena
        ' brackets them.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            sCadena = sCadena & " ORDER BY IDDocumentoSalida"
        Else
            sCadena = sCadena & " ORDER BY " & _CadenaOrdena()
        End If
        Return sCadena
    End Function
    ''' <summary>
    ''' Lists the detail lines of the document in IDDocumentoSalida that carry a cancellation
    ''' reason, together with product and origin names. Because these are inner joins, a line whose
    ''' product or origin row is missing is left out.
    ''' </summary>
    Private Function _CreaCadenaDetallesDeUnDocumentoCancelados()
        Dim sCadena As String

        sCadena = " SELECT  DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, DetS.CantidadImportada, "
        sCadena = sCadena & " DetS.CantidadRequerida, DetS.CantidadAsignada, DetS.CantidadSurtida, DetS.CantidadCargada, DetS.IDProcedencia, Proce.Nombre AS NombreProcedencia, "
        ' The shipment-state columns are returned as NULL, so the result has those column names
        ' without joining any shipment table.
        sCadena = sCadena & " DetS.IDEmbarque, DetS.IDDetalleEmbarque, NULL AS IDEstadoEmbarque, NULL AS NombreEstadoEmbarque"
        sCadena = sCadena & " FROM DetalleSalida AS DetS INNER JOIN"
        sCadena = sCadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        sCadena = sCadena & " Procedencia AS Proce ON DetS.IDProcedencia = Proce.IDProcedencia"
        sCadena = sCadena & " WHERE DetS.IDDocumentoSalida  = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        sCadena = sCadena & " AND DetS.IDMotivoCancelacion IS NOT NULL"

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            sCadena = sCadena & " ORDER BY DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        Else
            sCadena = sCadena & " ORDER BY " & _CadenaOrdena()
        End If

        Return sCadena
    End Function

    ''' <summary>
    ''' Lists the document's detail lines that have picking tasks on the shipment detail given by
    ''' IDEmbarque and IDDetalleEmbarque. Those tasks are still unpicked or only partly picked. The
    ''' task state and station filters decide which tasks count.
    ''' </summary>
    Private Function _CreaCadenaEmbarquesPorSurtirse()
        Dim sCadena As String
        sCadena = "SELECT DetS.IDDocumentoSalida,DetS.IDDetalleSalida,DetS.IDSubdetalleSalida,DetS.IDProducto,P.Nombre,"
        sCadena = sCadena & " DetS.CantidadRequerida,DetS.CantidadAsignada,DetS.CantidadSurtida,"
        sCadena = sCadena & " DetS.CantidadCargada,DetS.IDEmbarque,DetS.IDDetalleEmbarque"
        sCadena = sCadena & " FROM DetalleSalida AS DetS INNER JOIN"
        sCadena = sCadena & " DesgloseDetalleTareaSurtido AS DDTS ON DetS.IDDocumentoSalida = DDTS.IDDocumentoSalida AND DetS.IDDetalleSalida = DDTS.IDDetalleSalida AND "
        sCadena = sCadena & " DetS.IDSubDetalleSalida = DDTS.IDSubDetalleSalida INNER JOIN"
        sCadena = sCadena & " DetalleTareaSurtido AS DTS ON DDTS.IDTarea = DTS.IDTarea INNER JOIN"
        sCadena = sCadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto"
        sCadena = sCadena & " WHERE DetS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        sCadena = sCadena & " AND DTS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        sCadena = sCadena & " AND DTS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        ' When a station list is set, state-4 tasks count only if they are in this warehouse and
        ' their origin location belongs to one of the listed stations. IncluyeSinEstacion must
        ' equal "SI" exactly, case included, to also accept tasks in states 1, 2, 3, 5 and 6
        ' wherever they are.
        If ListaEstaciones <> Nothing Then
            ' The text opens two parentheses here. The closing text on either branch below ends
            ' the outer group, so a change in one branch has to keep the parentheses balanced with
            ' the other.
            sCadena = sCadena & " AND ((DTS.IDEstadoTarea = 4"
            sCadena = sCadena & " AND DTS.IDBodega = " & IDBodega.ToString
            sCadena = sCadena & " AND DTS.IDUbicacionOrigen in (SELECT IDUbicacion"
            sCadena = sCadena & " FROM EstacionUbicacion"
            sCadena = sCadena & " WHERE IDEstacion IN (" & _CadenaListaEstaciones() & ")"
            sCadena = sCadena & " AND IDBodega = " & IDBodega.ToString & "))"
            If IncluyeSinEstacion = "SI" Then
                sCadena = sCadena & " OR (DTS.IDEstadoTarea IN (1,2,3,5,6)))"
            Else
                sCadena = sCadena & " )"
            End If
        Else
            ' With no station list, only the state filter applies, with no warehouse or location
            ' condition on the task.
            sCadena = sCadena & " AND (DTS.IDEstadoTarea IN (1,2,3,5,6))"
        End If

        ' Keeps breakdowns with nothing picked yet, or picked above zero but below the task's
        ' requirement. With a requirement of 10, a pick of 4 stays, while picks of 0 or 10 are
        ' dropped.
        sCadena = sCadena & " AND (DDTS.CantidadSurtida is NULL OR "
        sCadena = sCadena & " (DDTS.CantidadSurtida > 0 and DDTS.CantidadSurtida < DTS.CantidadRequerida))"
        ' Grouping by every selected column turns several matching breakdown rows for one detail
        ' line into a single row.
        sCadena = sCadena & " GROUP BY DetS.IDDocumentoSalida,DetS.IDDetalleSalida,DetS.IDSubdetalleSalida,"
        sCadena = sCadena & " DetS.IDProducto,P.Nombre,DetS.CantidadRequerida,DetS.CantidadAsignada,"
        sCadena = sCadena & " DetS.CantidadSurtida,DetS.CantidadCargada,DetS.IDEmbarque,DetS.IDDetalleEmbarque"
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            sCadena = sCadena & " ORDER BY " & "DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        Else
            sCadena = sCadena & " ORDER BY " & _CadenaOrdena()
        End If
        Return sCadena
    End Function

    ''' <summary>
    ''' Lists detail lines not assigned to any shipment and not cancelled, whose document's FechaFin
    ''' is earlier than the current moment as formatted by FormateaFecha. This query never has an
    ''' ORDER BY and does not read CampoOrdena.
    ''' </summary>
    Private Function _CreaCadenaDocumentosVencidos() As String
        Dim sCadena As String
        Dim dFechaActual As DateTime
        dFechaActual = Now
        sCadena = sCadena & " SELECT DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida,"
        sCadena = sCadena & " DetS.CantidadAsignada,DetS.IDEstadoAsignacion"
        sCadena = sCadena & " FROM DetalleSalida DetS INNER JOIN DocumentoSalida DocS ON DetS.IDDocumentoSalida = DocS.IDDocumentoSalida"
        sCadena = sCadena & " WHERE DetS.IDEmbarque IS NULL"
        sCadena = sCadena & " AND DetS.IDDetalleEmbarque IS NULL"
        sCadena = sCadena & " AND DocS.FechaFin < " & FormateaFecha(dFechaActual)
        sCadena = sCadena & " AND DetS.IDMotivoCancelacion IS NULL"

        Return sCadena
    End Function
    ''' <summary>
    ''' Builds the guide rows for one shipment detail. Every quantity is replaced by 0 when null,
    ''' and weight and volume are computed from the picked quantity. Lines whose document, product
    ''' or destination row is missing are dropped by the inner joins.
    ''' </summary>
    Private Function _CreaCadenaGuiaDetalleEmbarque() As String
        Dim sCadena As String

        sCadena = " SELECT DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DS.DocumentoReferencia, DS.IDDestino, D.Nombre AS NombreDestino, DetS.IDCompania, "
        sCadena = sCadena & " DetS.DocumentoAlternativo, DetS.IDProducto, P.Nombre AS NombreProducto, DetS.IDMotivoCancelacion, DetS.IDEstadoSurtido, ISNULL(DetS.CantidadImportada, 0) "
        sCadena = sCadena & " AS CantidadImportada, ISNULL(DetS.CantidadRequerida, 0) AS CantidadRequerida, ISNULL(DetS.CantidadAsignada, 0) AS CantidadAsignada, "
        sCadena = sCadena & " ISNULL(DetS.CantidadSurtida, 0) AS CantidadSurtida, ISNULL(DetS.CantidadCargada, 0) AS CantidadCargada, DS.IDTipoBackOrder, DS.FechaInicio, DS.FechaFin, "
        ' Peso and Volumen are the product's unit value times CantidadSurtida: a unit weight of
        ' 2.5 and a picked quantity of 4 give 10. A null unit value or quantity counts as 0.
        sCadena = sCadena & " ISNULL(P.Peso, 0) * ISNULL(DetS.CantidadSurtida, 0) AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DetS.CantidadSurtida, 0) AS Volumen"
        sCadena = sCadena & " FROM DetalleSalida AS DetS INNER JOIN"
        sCadena = sCadena & " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        sCadena = sCadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        sCadena = sCadena & " Destino AS D ON DS.IDDestino = D.IDDestino"
        sCadena = sCadena & " WHERE DetS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        sCadena = sCadena & " AND DetS.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            sCadena = sCadena & " ORDER BY DetS.IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        Else
            sCadena = sCadena & " ORDER BY " & _CadenaOrdena()
        End If

        Return sCadena

    End Function

    ''' <summary>
    ''' Builds the guide in two layouts. ParaPDF gives display captions and filters on the
    ''' IDEmbarque and IDDetalleEmbarque parameters, with the detail compared as quoted text.
    ''' Otherwise the query uses internal column names and filters on the instance's own properties,
    ''' not the parameters. In both layouts, IDDocumentoSalida and IDDestino get fixed text
    ''' prefixes, and quantities are converted to DECIMAL(20, 0), which turns 3.6 into 4.
    ''' </summary>
    Private Function _CreaCadenaGuiaDetalleEmbarqueElvovia(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As String, ByVal ParaPDF As Boolean) As String
        Dim sCadena As String
        If ParaPDF = True Then
            sCadena = " SELECT  '456_' + DS.IDDestino AS 'ID Destino', D.Nombre AS Destino, 'KUA_' + DetS.IDDocumentoSalida AS 'Docto.', DetS.IDDetalleSalida AS Det, "
            ' In the PDF layout a null DUN14 becomes an empty string. The other layout returns it
            ' unchanged under the name NombreProducto.
            sCadena = sCadena & " DetS.IDProducto AS 'ID Producto', ISNULL(P.DUN14, '') AS Producto, DS.FechaInicio AS 'Fecha Inicio', DS.FechaFin AS 'Fecha Fin', CONVERT(DECIMAL(20, 0), "
            sCadena = sCadena & " ISNULL(DetS.CantidadRequerida, 0)) AS 'Cant. Req.', CONVERT(DECIMAL(20, 0), ISNULL(DetS.CantidadAsignada, 0)) AS 'Cant. Asignada', CONVERT(DECIMAL(20, 0), "
            sCadena = sCadena & " ISNULL(DetS.CantidadSurtida, 0)) AS 'Cant. Surtida', CONVERT(DECIMAL(20, 0), ISNULL(DetS.CantidadCargada, 0)) AS 'Cant. Cargada', ISNULL(P.Peso, 0) "
            sCadena = sCadena & " * ISNULL(DetS.CantidadSurtida, 0) AS Peso, ISNULL(P.Volumen, 0) * ISNULL(DetS.CantidadSurtida, 0) AS Volumen"
            sCadena = sCadena & " FROM DetalleSalida AS DetS INNER JOIN"
            sCadena = sCadena & " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
            sCadena = sCadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
            sCadena = sCadena & " Destino AS D ON DS.IDDestino = D.IDDestino"
            sCadena = sCadena & " WHERE DetS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
            sCadena = sCadena & " AND DetS.IDDetalleEmbarque = '" & Replace(IDDetalleEmbarque, "'", "''") & "' "
            ' The ORDER BY sits inside a SQL comment, so the PDF rows come back in no guaranteed
            ' order.
            sCadena = sCadena & " /*ORDER BY DetS.IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida*/"
        Else
            sCadena = " SELECT 'KUA_' + DetS.IDDocumentoSalida AS IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubDetalleSalida, DS.DocumentoReferencia, "
            sCadena = sCadena & " '456_' + DS.IDDestino AS IDDestino, D.Nombre AS NombreDestino, DetS.IDCompania, DetS.DocumentoAlternativo, DetS.IDProducto, P.DUN14 AS NombreProducto, "
            sCadena = sCadena & " DetS.IDMotivoCancelacion, DetS.IDEstadoSurtido, CONVERT(DECIMAL(20, 0), ISNULL(DetS.CantidadImportada, 0)) AS CantidadImportada, CONVERT(DECIMAL(20, 0), "
            sCadena = sCadena & " ISNULL(DetS.CantidadRequerida, 0)) AS CantidadRequerida, CONVERT(DECIMAL(20, 0), ISNULL(DetS.CantidadAsignada, 0)) AS CantidadAsignada, "
            sCadena = sCadena & " CONVERT(DECIMAL(20, 0), ISNULL(DetS.CantidadSurtida, 0)) AS CantidadSurtida, CONVERT(DECIMAL(20, 0), ISNULL(DetS.CantidadCargada, 0)) AS CantidadCargada, "
            sCadena = sCadena & " DS.IDTipoBackOrder, DS.FechaInicio, DS.FechaFin, ISNULL(P.Peso, 0) * ISNULL(DetS.CantidadSurtida, 0) AS Peso, ISNULL(P.Volumen, 0) "
            sCadena = sCadena & " * ISNULL(DetS.CantidadSurtida, 0) AS Volumen"
            sCadena = sCadena & " FROM DetalleSalida AS DetS INNER JOIN"
            sCadena = sCadena & " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
            sCadena = sCadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
            sCadena = sCadena & " Destino AS D ON DS.IDDestino = D.IDDestino"
            ' Me. selects the class properties here, because the parameters of the same names
            ' would otherwise hide them. This branch also uses a fixed order and ignores
            ' CampoOrdena.
            sCadena = sCadena & " WHERE DetS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
            sCadena = sCadena & " AND DetS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
            sCadena = sCadena & " ORDER BY DetS.IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        End If

        Return sCadena
    End Function

    ''' <summary>
    ''' The total row lines up column for column with the ParaPDF query of
    ''' _CreaCadenaGuiaDetalleEmbarqueElvovia. The record count sits under columns 1 and 2, the
    ''' quantity sums under 9 to 12, then Peso and Volumen. Changing the column order of either
    ''' query means changing the other.
    ''' </summary>
    Private Function _CreaCadenaGuiaDetalleEmbarqueElvoviaTotal(ByVal IDEmbarque As String, ByVal IDDetalleEmbarque As String) As String
        Dim sCadena As String
        ' Uses the same joins and filters as the PDF query, so the count and sums cover exactly
        ' the rows that query lists. An aggregate without GROUP BY still returns one row when
        ' nothing matches: COUNT is 0 and the SUMs are NULL.
        sCadena = " SELECT  'Registros' AS '1', COUNT(DetS.IDDetalleSalida) AS '2', 'Total:' AS '3', '' AS '4', '' AS '5', '' AS '6', '' AS '7', '' AS '8', CONVERT(DECIMAL(20, 0), "
        sCadena = sCadena & " SUM(ISNULL(DetS.CantidadRequerida, 0))) AS '9', CONVERT(DECIMAL(20, 0), SUM(ISNULL(DetS.CantidadAsignada, 0))) AS '10', CONVERT(DECIMAL(20, 0), "
        sCadena = sCadena & " SUM(ISNULL(DetS.CantidadSurtida, 0))) AS '11', CONVERT(DECIMAL(20, 0), SUM(ISNULL(DetS.CantidadCargada, 0))) AS '12', SUM(ISNULL(P.Peso, 0) "
        sCadena = sCadena & " * ISNULL(DetS.CantidadSurtida, 0)) AS Peso, SUM(ISNULL(P.Volumen, 0) * ISNULL(DetS.CantidadSurtida, 0)) AS Volumen"
        sCadena = sCadena & " FROM DetalleSalida AS DetS INNER JOIN"
        sCadena = sCadena & " DocumentoSalida AS DS ON DetS.IDDocumentoSalida = DS.IDDocumentoSalida INNER JOIN"
        sCadena = sCadena & " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        sCadena = sCadena & " Destino AS D ON DS.IDDestino = D.IDDestino"
        sCadena = sCadena & " WHERE DetS.IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        sCadena = sCadena & " AND DetS.IDDetalleEmbarque = '" & Replace(IDDetalleEmbarque, "'", "''") & "' "

        Return sCadena
    End Function

    ''' <summary>
    ''' Lists the distinct shipments and docks holding lines of the document in IDDocumentoSalida.
    ''' The shipment must be type 3, and its detail must be in state 3 with picking state 1, or
    ''' state 4 with picking state 5. Grouping by the three selected columns removes repeats when
    ''' several lines share a shipment detail.
    ''' </summary>
    Private Function _CreaCadenaEmbarquesDocumento() As String
        Dim sCadena As String
        sCadena = " SELECT DS.IDEmbarque, DS.IDDetalleEmbarque,DE.IDAnden" _
                & " FROM DetalleSalida DS INNER JOIN DetalleEmbarque DE ON  DS.IDEmbarque = DE.IDEmbarque" _
                & " AND DS.IDDetalleEmbarque = DE.IDDetalleEmbarque INNER JOIN Embarque E ON" _
                & " DE.IDEmbarque = E.IDEmbarque" _
                & " WHERE E.IDTipoEmbarque = 3" _
                & " AND ((DE.IDEstadoEmbarque = 3 and DE.IDEstadoSurtido = 1)" _
                & " OR (DE.IDEstadoEmbarque = 4 and DE.IDEstadoSurtido = 5))" _
                & " AND DS.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'" _
                & " GROUP BY DS.IDEmbarque, DS.IDDetalleEmbarque,DE.IDAnden" _
                & " ORDER BY DS.IDEmbarque, DS.IDDetalleEmbarque,DE.IDAnden"

        Return sCadena
    End Function

    ''' <summary>
    ''' Returns the picked lots for the document's lines on one shipment detail. Type 7 and 8
    ''' transactions from current and historical storage are matched to those lines and to the
    ''' incoming detail and document they came from, which supply lot dates and the observation.
    ''' </summary>
    Private Function _CreaCadenaDetalleSurtido() As String
        Dim sCadena As String

        sCadena = "SELECT TC.IDConjunto,TC.IDBodega, TC.IDCompania, DS.IDEmbarque, DS.IDDetalleEmbarque,"
        sCadena = sCadena & " TC.IDDocumentoIngreso, TC.IDDetalleIngreso, "
        sCadena = sCadena & " TC.IDDocumentoSalida, TC.IDDetalleSalida, TC.IDSubDetalleSalida, TC.IDEstadoCalidad,"
        sCadena = sCadena & " TC.IDProducto, TC.LoteInterno, TC.LoteFabricante, TC.LoteProveedor,"
        sCadena = sCadena & " D.FechaDocumento, D.FechaInicio, D.FechaFin,"
        ' EtiquetaMaestra falls back to IDContenedor when the transaction has no master label.
        sCadena = sCadena & " TC.Cantidad, ISNULL(TC.EtiquetaMaestra,TC.IDContenedor)EtiquetaMaestra, DI.Observacion, TC.IDTipoContenedor, TC.FechaCaducidad, TC.Precio, TC.Nota1, TC.Nota2 "
        sCadena = sCadena & " FROM"
        ' SELECT * is used on both sides of the UNION, so both tables must keep the same column
        ' count and order. UNION also drops a row that appears identically in both.
        sCadena = sCadena & " (SELECT * FROM HistTransConjunto WHERE IDTipoTransaccion in (7,8) AND IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        sCadena = sCadena & " UNION"
        sCadena = sCadena & " SELECT * FROM TransConjunto WHERE IDTipoTransaccion in (7,8) AND IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "') TC,"
        sCadena = sCadena & " (SELECT IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDEmbarque, IDDetalleEmbarque"
        sCadena = sCadena & " FROM Detallesalida"
        sCadena = sCadena & " WHERE IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
        sCadena = sCadena & " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        sCadena = sCadena & " AND IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "') DS,"
        ' The comma-listed sources are joined by the equality tests in the WHERE clause, which
        ' makes them inner joins. A transaction without a matching incoming detail or document is
        ' left out.
        sCadena = sCadena & " DetalleIngreso DI, DocumentoIngreso D"
        sCadena = sCadena & " WHERE TC.IDDocumentoSalida = DS.IDDocumentoSalida"
        sCadena = sCadena & " AND TC.IDDetalleSalida = DS.IDDetalleSalida"
        sCadena = sCadena & " AND TC.IDSubDetalleSalida = DS.IDSubDetalleSalida"
        sCadena = sCadena & " AND TC.IDDocumentoIngreso = DI.IDDocumentoIngreso"
        sCadena = sCadena & " AND TC.IDDetalleIngreso = DI.IDDetalleIngreso"
        sCadena = sCadena & " AND TC.IDTipoTransaccion in (7, 8)"
        sCadena = sCadena & " AND TC.IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
        sCadena = sCadena & " AND DI.IDDocumentoIngreso = D.IDDocumentoIngreso "

        Return sCadena

    End Function

    ''' <summary>
    ''' Returns each distinct, non-null master label on the lines of one shipment detail.
    ''' IDDetalleEmbarque is appended without quotes, so it is written in as a number.
    ''' </summary>
    Private Function _CreaCadenaEtiquetaMaestra() As String
        Dim sCadena As New System.Text.StringBuilder
        sCadena.Append("SELECT DISTINCT EtiquetaMaestra as EtiquetaMaestra")
        sCadena.Append(" FROM DetalleSalida")
        sCadena.Append(" WHERE IDEmbarque = '")
        sCadena.Append(Replace(IDEmbarque, "'", "''"))
        sCadena.Append("'")
        sCadena.Append(" AND IDDetalleEmbarque = ")
        sCadena.Append(IDDetalleEmbarque)
        sCadena.Append(" AND EtiquetaMaestra IS NOT NULL")

        Return sCadena.ToString
    End Function

    ''' <summary>
    ''' Turns CampoOrdena into bracketed ORDER BY text. It splits on commas, splits each field on
    ''' dots, trims each part, strips outer brackets, doubles any inner closing bracket and wraps
    ''' the part in brackets. "DetS.IDProducto, [Nombre]" becomes "[DetS].[IDProducto], [Nombre]".
    ''' </summary>
    Private Function _CadenaOrdena() As String
        Dim aCampos() As String = Split(CStr(Me.CampoOrdena), ",")
        For iCampo As Integer = 0 To aCampos.Length - 1
            Dim aPartes() As String = Split(Trim(aCampos(iCampo)), ".")
            For iParte As Integer = 0 To aPartes.Length - 1
                aPartes(iParte) = "[" & Replace(Trim(aPartes(iParte)).Trim("["c, "]"c), "]", "]]") & "]"
            Next
            aCampos(iCampo) = Join(aPartes, ".")
        Next
        ' Only a TipoOrdena that trims to "desc", in any case, gives DESC; every other value gives
        ' ASC. The direction is written once at the end, so it applies only to the last field:
        ' "A,B" with DESC gives "[A], [B] DESC", and A stays ascending.
        Dim sDireccion As String = "ASC"
        If String.Equals(Trim(CStr(TipoOrdena)), "DESC", StringComparison.OrdinalIgnoreCase) Then
            sDireccion = "DESC"
        End If
        Return Join(aCampos, ", ") & " " & sDireccion
    End Function

    ''' <summary>
    ''' Rewrites each comma-separated station as a SQL literal. Whole numbers with an optional sign
    ''' are written in invariant form, so "+007" becomes 7. Anything else is quoted with its single
    ''' quotes doubled.
    ''' </summary>
    Private Function _CadenaListaEstaciones() As String
        Dim aEstaciones() As String = Split(CStr(ListaEstaciones), ",")
        Dim lNumero As Long
        For i As Integer = 0 To aEstaciones.Length - 1
            Dim sEstacion As String = Trim(aEstaciones(i))
            If Long.TryParse(sEstacion, System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture, lNumero) Then
                aEstaciones(i) = lNumero.ToString(System.Globalization.CultureInfo.InvariantCulture)
            Else
                ' A value already in single quotes is unwrapped and its doubled quotes are
                ' restored first, so re-quoting does not double them twice. "'A''B'" becomes A'B
                ' and then 'A''B' again, while a bare AB becomes 'AB'.
                If sEstacion.Length >= 2 AndAlso sEstacion.StartsWith("'") AndAlso sEstacion.EndsWith("'") Then
                    sEstacion = Replace(sEstacion.Substring(1, sEstacion.Length - 2), "''", "'")
                End If
                aEstaciones(i) = "'" & Replace(sEstacion, "'", "''") & "'"
            End If
        Next
        Return Join(aEstaciones, ",")
    End Function

#End Region

End Class
