' Builds the SQL text for two per-product reports over outbound and adjustment transactions, for
' one warehouse, company and product within a date range. The consumption query stacks four blocks
' with UNION ALL: current and historical transaction tables, each split into type 7 rows that fill
' the supplied columns and type 6 rows that fill the loaded column. The adjustment query reads
' type 8 and 10 rows that carry no outbound document, from both tables. Both queries join one
' availability view, picked by the report type argument, and both end with the same ORDER BY logic
' built through the two shared helpers at the end.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System

Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Returns one SQL string with six columns per row: FechaHora, IDDocumentoSalida,
    ''' CantidadRequerida, CantidadAsignada, CantidadSurtida and CantidadCargada. Supplied rows
    ''' leave CantidadCargada at 0, and loaded rows leave the other three quantities at 0, so a
    ''' caller can add rows together per document or timestamp. The string is built only from the
    ''' instance's filter members and runs nothing itself.
    ''' </summary>
    Private Function _CreaCadenaDetallesDeUnDocumentoPorProductoConsumoPorPeriodo(ByVal iTipoReporte As Integer) As Object
        ' Transactions are first totalled per detail line and FechaHora, so each detail line's
        ' requested and assigned quantities are summed once per timestamp.
        Dim sCadena As String = "((SELECT TransC.FechaHora, TransC.IDDocumentoSalida, SUM(ISNULL(DS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DS.CantidadAsignada, 0)) "
        sCadena &= " AS CantidadAsignada, SUM(ISNULL(TransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        ' The inner query also keeps type, company and product in its grouping so the outer WHERE
        ' can filter on them after the per-timestamp totals are taken.
        sCadena &= " FROM (SELECT FechaHora, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDTipoTransaccion, IDCompania, IDProducto, SUM(ISNULL(Cantidad, 0)) AS Cantidad FROM TransConjunto GROUP BY FechaHora, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDTipoTransaccion, IDCompania, IDProducto) AS TransC INNER JOIN"
        sCadena &= " DetalleSalida AS DS ON TransC.IDDocumentoSalida = DS.IDDocumentoSalida AND TransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sCadena &= " TransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sCadena &= " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        ' This first half of each pair joins the availability view with LEFT OUTER JOIN, so
        ' transactions with no matching view row still appear in it.
        sCadena &= " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        ' iTipoReporte is expected to be 1, 2 or 3. Each value picks one availability view, and
        ' the same choice is repeated in every block below so that all halves join the same view.
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        ' No view column is selected, so the join only decides which rows take part and how many
        ' times each one is counted in the sums.
        sCadena &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        ' The warehouse filter applies to the outbound document's warehouse, not to the
        ' transaction, and IDBodega goes in without quotes.
        sCadena = sCadena & " WHERE DocS.IDBodega = " & IDBodega.ToString()
        ' The destination filter is added only when IDDestino is set. In VB, comparing a string to
        ' Nothing is also true for an empty string, so "" skips the filter as well.
        If IDDestino <> Nothing Then
            ' Single quotes inside the value are doubled so the text stays one SQL string literal;
            ' for example O'Hara becomes 'O''Hara'.
            sCadena = sCadena & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        ' Only type 7 rows feed the requested, assigned and supplied totals in this block.
        sCadena &= " AND TransC.IDTipoTransaccion IN (7)"
        ' The text returned by FormateaFechaHora is appended as-is, with no quotes added here.
        ' Both date bounds use >= and <=, so transactions exactly at FechaInicial or FechaFinal
        ' are included.
        sCadena = sCadena & " AND TransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND TransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND TransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' Worked example: detail lines with Requerida 10 and 5 and transaction totals 4 and 5
        ' under the same document and timestamp give one row with Requerida 15, Surtida 9 and
        ' Cargada 0.
        sCadena &= " GROUP BY TransC.FechaHora, TransC.IDDocumentoSalida)"
        ' UNION drops rows that are identical in every column, so a group returned by both the
        ' LEFT and the INNER half appears only once in the combined result.
        sCadena &= " UNION "
        sCadena &= "(SELECT TransC.FechaHora, TransC.IDDocumentoSalida, SUM(ISNULL(DS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DS.CantidadAsignada, 0)) "
        sCadena &= " AS CantidadAsignada, SUM(ISNULL(TransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        sCadena &= " FROM (SELECT FechaHora, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDTipoTransaccion, IDCompania, IDProducto, SUM(ISNULL(Cantidad, 0)) AS Cantidad FROM TransConjunto GROUP BY FechaHora, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDTipoTransaccion, IDCompania, IDProducto) AS TransC INNER JOIN"
        sCadena &= " DetalleSalida AS DS ON TransC.IDDocumentoSalida = DS.IDDocumentoSalida AND TransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sCadena &= " TransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sCadena &= " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        ' This second half uses INNER JOIN, so it returns only groups whose product, company and
        ' warehouse have a row in the chosen view.
        sCadena &= " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE DocS.IDBodega = " & IDBodega.ToString()
        If IDDestino <> Nothing Then
            sCadena = sCadena & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sCadena &= " AND TransC.IDTipoTransaccion IN (7)"
        sCadena = sCadena & " AND TransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND TransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND TransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' The doubled closing parenthesis ends both the second SELECT and the parenthesised pair,
        ' which must balance the "((" that opened the block.
        sCadena &= " GROUP BY TransC.FechaHora, TransC.IDDocumentoSalida))"
        ' UNION ALL keeps every row of the separate blocks, so supplied and loaded rows for the
        ' same document and timestamp both stay as separate lines.
        sCadena &= " UNION ALL "
        ' The loaded block sets the three supply-side quantities to 0 and puts its sum only into
        ' CantidadCargada, which keeps the six-column shape that UNION needs.
        sCadena &= "((SELECT  TransC.FechaHora, TransC.IDDocumentoSalida, 0 AS CantidadRequerida, 0 AS CantidadAsignada, 0 AS CantidadSurtida, SUM(ISNULL(TransC.Cantidad, 0)) "
        sCadena &= " AS CantidadCargada"
        ' This block sums TransConjunto rows directly, without the pre-grouping subquery, and it
        ' sums no DetalleSalida quantity, so each transaction row adds its Cantidad once per
        ' joined detail match.
        sCadena &= " FROM TransConjunto AS TransC INNER JOIN"
        sCadena &= " DetalleSalida AS DS ON TransC.IDDocumentoSalida = DS.IDDocumentoSalida AND TransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sCadena &= " TransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sCadena &= " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sCadena &= " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE DocS.IDBodega = " & IDBodega.ToString()
        If IDDestino <> Nothing Then
            sCadena = sCadena & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        ' Only type 6 rows feed CantidadCargada in this block.
        sCadena &= " AND TransC.IDTipoTransaccion IN (6)"
        sCadena = sCadena & " AND TransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND TransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND TransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY TransC.FechaHora, TransC.IDDocumentoSalida)"
        sCadena &= " UNION "
        sCadena &= "(SELECT  TransC.FechaHora, TransC.IDDocumentoSalida, 0 AS CantidadRequerida, 0 AS CantidadAsignada, 0 AS CantidadSurtida, SUM(ISNULL(TransC.Cantidad, 0)) "
        sCadena &= " AS CantidadCargada"
        sCadena &= " FROM TransConjunto AS TransC INNER JOIN"
        sCadena &= " DetalleSalida AS DS ON TransC.IDDocumentoSalida = DS.IDDocumentoSalida AND TransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sCadena &= " TransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sCadena &= " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sCadena &= " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE DocS.IDBodega = " & IDBodega.ToString()
        If IDDestino <> Nothing Then
            sCadena = sCadena & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sCadena &= " AND TransC.IDTipoTransaccion IN (6)"
        sCadena = sCadena & " AND TransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND TransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND TransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY TransC.FechaHora, TransC.IDDocumentoSalida))"
        ' The last two blocks repeat the supplied and loaded logic against HistTransConjunto, so
        ' the result covers both current and historical transactions in one date range.
        sCadena &= " UNION ALL "
        sCadena &= "((SELECT HTransC.FechaHora, HTransC.IDDocumentoSalida, SUM(ISNULL(DS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DS.CantidadAsignada, 0)) "
        sCadena &= " AS CantidadAsignada, SUM(ISNULL(HTransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        sCadena &= " FROM (SELECT FechaHora, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDTipoTransaccion, IDCompania, IDProducto, SUM(ISNULL(Cantidad, 0)) AS Cantidad FROM HistTransConjunto GROUP BY FechaHora, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDTipoTransaccion, IDCompania, IDProducto) AS HTransC INNER JOIN"
        sCadena &= " DetalleSalida AS DS ON HTransC.IDDocumentoSalida = DS.IDDocumentoSalida AND HTransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sCadena &= " HTransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        ' DocS is joined on HTransC.IDDocumentoSalida here, which equals DS.IDDocumentoSalida
        ' because of the detail join above.
        sCadena &= " DocumentoSalida AS DocS ON HTransC.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sCadena &= " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE DocS.IDBodega = " & IDBodega.ToString()
        If IDDestino <> Nothing Then
            sCadena = sCadena & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sCadena &= " AND HTransC.IDTipoTransaccion IN (7)"
        sCadena = sCadena & " AND HTransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND HTransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND HTransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY HTransC.FechaHora, HTransC.IDDocumentoSalida)"
        sCadena &= " UNION "
        sCadena &= "(SELECT HTransC.FechaHora, HTransC.IDDocumentoSalida, SUM(ISNULL(DS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DS.CantidadAsignada, 0)) "
        sCadena &= " AS CantidadAsignada, SUM(ISNULL(HTransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        sCadena &= " FROM (SELECT FechaHora, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDTipoTransaccion, IDCompania, IDProducto, SUM(ISNULL(Cantidad, 0)) AS Cantidad FROM HistTransConjunto GROUP BY FechaHora, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDTipoTransaccion, IDCompania, IDProducto) AS HTransC INNER JOIN"
        sCadena &= " DetalleSalida AS DS ON HTransC.IDDocumentoSalida = DS.IDDocumentoSalida AND HTransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sCadena &= " HTransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sCadena &= " DocumentoSalida AS DocS ON HTransC.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sCadena &= " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE DocS.IDBodega = " & IDBodega.ToString()
        If IDDestino <> Nothing Then
            sCadena = sCadena & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sCadena &= " AND HTransC.IDTipoTransaccion IN (7)"
        sCadena = sCadena & " AND HTransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND HTransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND HTransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY HTransC.FechaHora, HTransC.IDDocumentoSalida))"
        sCadena &= " UNION ALL "
        ' This is the historical loaded block; like the current one, it sums raw rows and zeroes
        ' the supply-side columns.
        sCadena &= "((SELECT HTransC.FechaHora, HTransC.IDDocumentoSalida, 0 AS CantidadRequerida, 0 AS CantidadAsignada, 0 AS CantidadSurtida, SUM(ISNULL(HTransC.Cantidad, 0)) "
        sCadena &= " AS CantidadCargada"
        sCadena &= " FROM HistTransConjunto AS HTransC INNER JOIN"
        sCadena &= " DetalleSalida AS DS ON HTransC.IDDocumentoSalida = DS.IDDocumentoSalida AND HTransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sCadena &= " HTransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sCadena &= " DocumentoSalida AS DocS ON HTransC.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sCadena &= " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE DocS.IDBodega = " & IDBodega.ToString()
        If IDDestino <> Nothing Then
            sCadena = sCadena & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sCadena &= " AND HTransC.IDTipoTransaccion IN (6)"
        sCadena = sCadena & " AND HTransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND HTransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND HTransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY HTransC.FechaHora, HTransC.IDDocumentoSalida)"
        sCadena &= " UNION "
        sCadena &= "(SELECT HTransC.FechaHora, HTransC.IDDocumentoSalida, 0 AS CantidadRequerida, 0 AS CantidadAsignada, 0 AS CantidadSurtida, SUM(ISNULL(HTransC.Cantidad, 0)) "
        sCadena &= " AS CantidadCargada"
        sCadena &= " FROM HistTransConjunto AS HTransC INNER JOIN"
        sCadena &= " DetalleSalida AS DS ON HTransC.IDDocumentoSalida = DS.IDDocumentoSalida AND HTransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sCadena &= " HTransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sCadena &= " DocumentoSalida AS DocS ON HTransC.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sCadena &= " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sCadena = sCadena & " WHERE DocS.IDBodega = " & IDBodega.ToString()
        If IDDestino <> Nothing Then
            sCadena = sCadena & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sCadena &= " AND HTransC.IDTipoTransaccion IN (6)"
        sCadena = sCadena & " AND HTransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND HTransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND HTransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY HTransC.FechaHora, HTransC.IDDocumentoSalida))"
        ' Both sort settings must be non-empty to use a custom order, because `Or` together with
        ' the Nothing comparison treats either one missing or "" as "use the default order by
        ' document".
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sCadena &= " ORDER BY IDDocumentoSalida"
        Else
            ' The field name is bracket-delimited and the direction is reduced to ASC or DESC
            ' before it goes into the SQL text.
            sCadena = sCadena & " ORDER BY " & _DelimitaCampoOrdena(CampoOrdena) & " " & _DireccionOrdena(TipoOrdena)
        End If
        ' The value is a String but is returned typed as Object, so callers convert it before use.
        Return sCadena
    End Function

    ''' <summary>
    ''' Returns one SQL string for adjustment-type transactions. Its columns are IDDocumentoSalida,
    ''' IDDestino, Nombre, IDTipoTransaccion and the four quantities, with no FechaHora, so its
    ''' shape differs from the consumption query and callers must read it as such.
    ''' </summary>
    Private Function _CreaCadenaDetallesDeUnDocumentoPorProductoAjuste(ByVal iTipoReporte As Integer) As Object
        ' Appending to a Nothing string in VB treats it as "", so the first `&=` simply starts the
        ' text.
        Dim sCadena As String = Nothing
        ' IDDocumentoMovimientoInterno is exposed under the IDDocumentoSalida name, and
        ' destination and name come back as NULL, because these rows have no outbound document or
        ' destination.
        sCadena &= "((SELECT TransC.IDDocumentoMovimientoInterno AS IDDocumentoSalida, NULL AS IDDestino, NULL AS Nombre, TransC.IDTipoTransaccion, 0 AS CantidadRequerida, "
        sCadena &= " 0 AS CantidadAsignada, SUM(ISNULL(TransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        sCadena &= " FROM TransConjunto AS TransC LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON TransC.IDBodega = vID.IDBodega AND TransC.IDCompania = vID.IDCompania AND "
        sCadena &= " TransC.IDProducto = vID.IDProducto"
        ' All three outbound keys must be NULL, so only transactions that belong to no outbound
        ' document, detail line or sub-detail are counted.
        sCadena &= " WHERE TransC.IDDocumentoSalida IS NULL"
        sCadena &= " AND TransC.IDDetalleSalida IS NULL"
        sCadena &= " AND TransC.IDSubDetalleSalida IS NULL"
        ' With no document joined, the warehouse filter applies to the transaction's own IDBodega,
        ' and no destination filter is applied in this query.
        sCadena = sCadena & " AND TransC.IDBodega = " & IDBodega.ToString()
        ' Types 8 and 10 are read together, but IDTipoTransaccion is part of the grouping, so each
        ' type gets its own row.
        sCadena &= " AND TransC.IDTipoTransaccion IN (8,10)"
        sCadena = sCadena & " AND TransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND TransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND TransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' Worked example: three type-8 rows of 2, 3 and -1 on one internal movement document give
        ' a single row with CantidadSurtida 4.
        sCadena &= " GROUP BY TransC.IDDocumentoMovimientoInterno, TransC.IDTipoTransaccion)"
        ' As in the consumption query, the LEFT OUTER half and the INNER half are combined with
        ' UNION, so groups found by both halves appear once.
        sCadena &= " UNION "
        sCadena &= "(SELECT TransC.IDDocumentoMovimientoInterno IDDocumentoSalida, NULL IDDestino, NULL Nombre, TransC.IDTipoTransaccion,"
        sCadena &= " 0 CantidadRequerida,"
        sCadena &= " 0 CantidadAsignada,"
        sCadena &= " SUM(isnull(TransC.Cantidad,0)) CantidadSurtida,"
        sCadena &= " 0 CantidadCargada"
        ' This INNER JOIN half keeps only transactions whose warehouse, company and product have a
        ' row in the chosen view.
        sCadena &= " FROM TransConjunto TransC INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON TransC.IDBodega = vID.IDBodega"
        sCadena &= " AND TransC.IDCompania = vID.IDCompania"
        sCadena &= " AND TransC.IDProducto = vID.IDProducto"
        sCadena &= " WHERE TransC.IDDocumentoSalida IS NULL"
        sCadena &= " AND TransC.IDDetalleSalida IS NULL"
        sCadena &= " AND TransC.IDSubDetalleSalida IS NULL"
        sCadena = sCadena & " AND TransC.IDBodega = " & IDBodega.ToString()
        sCadena &= " AND TransC.IDTipoTransaccion IN (8,10)"
        sCadena = sCadena & " AND TransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND TransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND TransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY TransC.IDDocumentoMovimientoInterno, TransC.IDTipoTransaccion))"
        ' UNION ALL appends the historical pair, so current and historical rows for the same
        ' internal document are listed separately rather than merged.
        sCadena &= " UNION ALL "
        sCadena &= "((SELECT HTransC.IDDocumentoMovimientoInterno IDDocumentoSalida, NULL IDDestino, NULL Nombre, HTransC.IDTipoTransaccion,"
        sCadena &= " 0 CantidadRequerida,"
        sCadena &= " 0 CantidadAsignada,"
        sCadena &= " SUM(ISNULL(HTransC.Cantidad,0)) CantidadSurtida,"
        sCadena &= " 0 CantidadCargada"
        ' The historical half has the same filters and grouping as the current half, read from
        ' HistTransConjunto.
        sCadena &= " FROM HistTransConjunto HTransC LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON HTransC.IDBodega = vID.IDBodega"
        sCadena &= " AND HTransC.IDCompania = vID.IDCompania"
        sCadena &= " AND HTransC.IDProducto = vID.IDProducto"
        sCadena &= " WHERE HTransC.IDDocumentoSalida IS NULL"
        sCadena &= " AND HTransC.IDDetalleSalida IS NULL"
        sCadena &= " AND HTransC.IDSubDetalleSalida IS NULL"
        sCadena = sCadena & " AND HTransC.IDBodega = " & IDBodega.ToString()
        sCadena &= " AND HTransC.IDTipoTransaccion IN (8,10)"
        sCadena = sCadena & " AND HTransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND HTransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND HTransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY HTransC.IDDocumentoMovimientoInterno, HTransC.IDTipoTransaccion)"
        sCadena &= " UNION "
        sCadena &= "(SELECT HTransC.IDDocumentoMovimientoInterno IDDocumentoSalida, NULL IDDestino, NULL Nombre, HTransC.IDTipoTransaccion,"
        sCadena &= " 0 CantidadRequerida,"
        sCadena &= " 0 CantidadAsignada,"
        sCadena &= " SUM(ISNULL(HTransC.Cantidad,0)) CantidadSurtida,"
        sCadena &= " 0 CantidadCargada"
        sCadena &= " FROM HistTransConjunto HTransC INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sCadena &= " vInventarioDisponibleTotal vID"
            Case 2
                sCadena &= " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sCadena &= " vInventarioDisponibleEnUbicacion vID"
        End Select
        sCadena &= " ON HTransC.IDBodega = vID.IDBodega"
        sCadena &= " AND HTransC.IDCompania = vID.IDCompania"
        sCadena &= " AND HTransC.IDProducto = vID.IDProducto"
        sCadena &= " WHERE HTransC.IDDocumentoSalida IS NULL"
        sCadena &= " AND HTransC.IDDetalleSalida IS NULL"
        sCadena &= " AND HTransC.IDSubDetalleSalida IS NULL"
        sCadena = sCadena & " AND  HTransC.IDBodega = " & IDBodega.ToString()
        sCadena &= " AND HTransC.IDTipoTransaccion IN (8,10)"
        sCadena = sCadena & " AND HTransC.FechaHora >= " & General_Module.FormateaFechaHora(FechaInicial)
        sCadena = sCadena & " AND HTransC.FechaHora <= " & General_Module.FormateaFechaHora(FechaFinal)
        sCadena = sCadena & " AND HTransC.IDCompania = " & IDCompania.ToString()
        sCadena = sCadena & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sCadena &= " GROUP BY HTransC.IDDocumentoMovimientoInterno, HTransC.IDTipoTransaccion))"
        ' Same ordering rule as the consumption query: the default sorts by the aliased
        ' IDDocumentoSalida column, which is present in both result shapes.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sCadena &= " ORDER BY IDDocumentoSalida"
        Else
            sCadena = sCadena & " ORDER BY " & _DelimitaCampoOrdena(CampoOrdena) & " " & _DireccionOrdena(TipoOrdena)
        End If
        Return sCadena
    End Function

    ''' <summary>
    ''' Turns a possibly dotted field name into bracket-delimited parts so it can only be read as an
    ''' identifier in ORDER BY. Example: " DocS.FechaHora " becomes [DocS].[FechaHora]. It is called
    ''' only after CampoOrdena has been checked as non-empty.
    ''' </summary>
    Private Shared Function _DelimitaCampoOrdena(ByVal sCampo As String) As String
        Dim aPartes() As String = sCampo.Trim().Split("."c)
        For i As Integer = 0 To aPartes.Length - 1
            ' Each part is trimmed and loses any outer brackets, then every inner "]" is doubled.
            ' For example, [a]b] is trimmed to a]b and becomes [a]]b], and an empty part between
            ' two dots becomes [].
            aPartes(i) = "[" & aPartes(i).Trim().Trim("["c, "]"c).Replace("]", "]]") & "]"
        Next
        Return String.Join(".", aPartes)
    End Function

    ''' <summary>
    ''' Maps any sort text to one of two keywords. Only a case-insensitive "DESC", after trimming,
    ''' gives DESC; everything else, including "descending", gives ASC.
    ''' </summary>
    Private Shared Function _DireccionOrdena(ByVal sTipo As String) As String
        ' Trim runs first, so " desc " matches. sTipo is not Nothing here, because callers reach
        ' this only after the empty check on TipoOrdena.
        If String.Equals(sTipo.Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then
            Return "DESC"
        End If
        Return "ASC"
    End Function

End Class
