' Builds the text of one SQL statement for a per-product outbound report, reading rows from the
' live transaction table TransConjunto and from its history table HistTransConjunto. Type 7
' transactions are summed into CantidadSurtida next to the detail line's required and assigned
' quantities. Type 6 transactions are summed into CantidadCargada, with the other quantity columns
' set to zero. Every SELECT reads the same instance filters (bodega, optional destino, company,
' product, date range), and the closing ORDER BY reads the instance sort settings, so all of these
' must be set before the function runs. The finished string is returned; nothing here opens a
' connection or runs the query.
Imports System.Data.SqlClient

Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class

#Region "Consulta de datos"

    'Nueva Funcion de Concatenar con UNION
    'Funcion para armar el String con la consulta
    Private Function _CreaCadenaDetallesDeUnDocumentoPorProductoConsumo(ByVal iTipoReporte As Integer)
        ' Every SELECT must output these same eight columns in this order, because UNION and UNION
        ' ALL match columns by position. The first SELECT also fixes the column names that the
        ' final ORDER BY uses. The leading double parenthesis opens the group that the "))" after
        ' the second SELECT closes.
        Dim sSQL As String = "((SELECT TransC.IDDocumentoSalida, DocS.IDDestino, D.Nombre, TransC.IDTipoTransaccion, ISNULL(DS.CantidadRequerida, 0) AS CantidadRequerida, "

        sSQL = sSQL & " ISNULL(DS.CantidadAsignada, 0) AS CantidadAsignada, SUM(ISNULL(TransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        sSQL = sSQL & " FROM TransConjunto AS TransC INNER JOIN"
        sSQL = sSQL & " DetalleSalida AS DS ON TransC.IDDocumentoSalida = DS.IDDocumentoSalida AND TransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sSQL = sSQL & " TransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sSQL = sSQL & " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        ' This first query of the pair joins the inventory view with LEFT OUTER JOIN, so
        ' transactions with no matching view row are still counted. Its twin below uses INNER
        ' JOIN, and the UNION between them drops any row that comes out identical in both.
        sSQL = sSQL & " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        ' The value 1 joins vInventarioDisponibleTotal, 2 joins vInventarioDisponibleSinUbicacion
        ' and 3 joins vInventarioDisponibleEnUbicacion. Any other value appends no view name
        ' before the ON clause below, so callers must pass 1, 2 or 3. The same choice is repeated
        ' in all eight SELECTs.
        Select Case iTipoReporte
            Case 1
                sSQL += " vInventarioDisponibleTotal vID"
            Case 2
                sSQL += " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sSQL += " vInventarioDisponibleEnUbicacion vID"
        End Select
        ' No vID column is selected, but the view is joined before GROUP BY. When several view
        ' rows match one bodega, company and product, each transaction row appears once per match
        ' before SUM runs.
        sSQL += " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        ' IDBodega is appended as its ToString text without quotes, and so is IDCompania further
        ' down.
        sSQL = sSQL & " WHERE DocS.IDBodega = " & IDBodega.ToString
        ' In VB, comparing a String with Nothing treats Nothing as an empty string, so both a null
        ' and an empty IDDestino leave out the destination filter.
        If IDDestino <> Nothing Then
            ' Single quotes are doubled so that the value stays inside the literal: a destination
            ' AB'C is written as 'AB''C'. IDProducto is handled the same way below.
            sSQL = sSQL & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        ' In this pair, type 7 rows feed CantidadSurtida; the pairs further down handle type 6
        ' rows for CantidadCargada.
        sSQL = sSQL & " AND TransC.IDTipoTransaccion IN (7)"
        ' Both date bounds are inclusive. Their literal text comes from FormateaFechaHora.
        sSQL = sSQL & " AND TransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sSQL = sSQL & " AND TransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sSQL = sSQL & " AND TransC.IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' CantidadRequerida and CantidadAsignada are grouped on, so they pass through as plain
        ' per-detail values while only Cantidad is summed. Two detail lines of one document with
        ' different required or assigned figures therefore give separate rows.
        sSQL += " GROUP BY TransC.IDDocumentoSalida,DocS.IDDestino,D.Nombre, TransC.IDTipoTransaccion,"
        sSQL += " DS.CantidadRequerida, DS.CantidadAsignada)"
        ' Unlike the UNION ALL between groups, UNION removes duplicate rows, which merges the LEFT
        ' and INNER join variants of the same query.
        sSQL = sSQL & " UNION "

        sSQL += "(SELECT TransC.IDDocumentoSalida, DocS.IDDestino, D.Nombre, TransC.IDTipoTransaccion, ISNULL(DS.CantidadRequerida, 0) AS CantidadRequerida, "

        sSQL = sSQL & " ISNULL(DS.CantidadAsignada, 0) AS CantidadAsignada, SUM(ISNULL(TransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        sSQL = sSQL & " FROM TransConjunto AS TransC INNER JOIN"
        sSQL = sSQL & " DetalleSalida AS DS ON TransC.IDDocumentoSalida = DS.IDDocumentoSalida AND TransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sSQL = sSQL & " TransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sSQL = sSQL & " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        ' The query is the same as above, but the view is joined with INNER JOIN. Only
        ' transactions whose bodega, company and product have a row in the chosen view appear
        ' here.
        sSQL = sSQL & " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sSQL += " vInventarioDisponibleTotal vID"
            Case 2
                sSQL += " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sSQL += " vInventarioDisponibleEnUbicacion vID"
        End Select
        sSQL += " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sSQL = sSQL & " WHERE DocS.IDBodega = " & IDBodega.ToString
        If IDDestino <> Nothing Then
            sSQL = sSQL & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sSQL = sSQL & " AND TransC.IDTipoTransaccion IN (7)"
        sSQL = sSQL & " AND TransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sSQL = sSQL & " AND TransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sSQL = sSQL & " AND TransC.IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQL += " GROUP BY TransC.IDDocumentoSalida,DocS.IDDestino,D.Nombre, TransC.IDTipoTransaccion,"
        ' The extra parenthesis closes the group opened before the first SELECT.
        sSQL += " DS.CantidadRequerida, DS.CantidadAsignada))"

        ' UNION ALL keeps every row of the next group, even one identical to a row already
        ' produced, so rows are never merged across groups.
        sSQL = sSQL & " UNION ALL "

        ' Type 6 rows put their sum in CantidadCargada and return zero for the required, assigned
        ' and surtida columns, which keeps the eight-column shape the UNION needs.
        sSQL += "((SELECT TransC.IDDocumentoSalida, DocS.IDDestino, D.Nombre, TransC.IDTipoTransaccion, 0 AS CantidadRequerida, 0 AS CantidadAsignada, 0 AS CantidadSurtida, "
        sSQL = sSQL & " SUM(ISNULL(TransC.Cantidad, 0)) AS CantidadCargada"
        sSQL = sSQL & " FROM TransConjunto AS TransC INNER JOIN"
        sSQL = sSQL & " DetalleSalida AS DS ON TransC.IDDocumentoSalida = DS.IDDocumentoSalida AND TransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sSQL = sSQL & " TransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sSQL = sSQL & " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sSQL = sSQL & " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sSQL += " vInventarioDisponibleTotal vID"
            Case 2
                sSQL += " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sSQL += " vInventarioDisponibleEnUbicacion vID"
        End Select
        sSQL += " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sSQL = sSQL & " WHERE DocS.IDBodega = " & IDBodega.ToString
        If IDDestino <> Nothing Then
            sSQL = sSQL & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        ' Type 6 is the only difference from the surtida pair in the filters; the joins and other
        ' conditions are repeated unchanged.
        sSQL = sSQL & " AND TransC.IDTipoTransaccion IN (6)"
        sSQL = sSQL & " AND TransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sSQL = sSQL & " AND TransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sSQL = sSQL & " AND TransC.IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' The detail quantities are left out of the grouping because they are not selected. All
        ' type 6 rows of one document, destination and type therefore collapse into a single sum.
        sSQL += " GROUP BY TransC.IDDocumentoSalida,DocS.IDDestino,D.Nombre, TransC.IDTipoTransaccion)"

        ' As in the surtida pair, this UNION merges the LEFT and INNER join variants.
        sSQL = sSQL & " UNION "

        sSQL += "(SELECT TransC.IDDocumentoSalida, DocS.IDDestino, D.Nombre, TransC.IDTipoTransaccion, 0 AS CantidadRequerida, 0 AS CantidadAsignada, 0 AS CantidadSurtida, "
        sSQL = sSQL & " SUM(ISNULL(TransC.Cantidad, 0)) AS CantidadCargada"
        sSQL = sSQL & " FROM TransConjunto AS TransC INNER JOIN"
        sSQL = sSQL & " DetalleSalida AS DS ON TransC.IDDocumentoSalida = DS.IDDocumentoSalida AND TransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sSQL = sSQL & " TransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sSQL = sSQL & " DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sSQL = sSQL & " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sSQL += " vInventarioDisponibleTotal vID"
            Case 2
                sSQL += " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sSQL += " vInventarioDisponibleEnUbicacion vID"
        End Select
        sSQL += " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sSQL = sSQL & " WHERE DocS.IDBodega = " & IDBodega.ToString
        If IDDestino <> Nothing Then
            sSQL = sSQL & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sSQL = sSQL & " AND TransC.IDTipoTransaccion IN (6)"
        sSQL = sSQL & " AND TransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sSQL = sSQL & " AND TransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sSQL = sSQL & " AND TransC.IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND TransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQL += " GROUP BY TransC.IDDocumentoSalida,DocS.IDDestino,D.Nombre, TransC.IDTipoTransaccion))"

        ' From here on, the last two groups repeat the surtida and cargada queries against
        ' HistTransConjunto, so historic movements in the date range are reported next to live
        ' ones.
        sSQL = sSQL & " UNION ALL "

        sSQL += "((SELECT HTransC.IDDocumentoSalida, DocS.IDDestino, D.Nombre, HTransC.IDTipoTransaccion, ISNULL(DS.CantidadRequerida, 0) AS CantidadRequerida, "

        sSQL = sSQL & " ISNULL(DS.CantidadAsignada, 0) AS CantidadAsignada, SUM(ISNULL(HTransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        sSQL = sSQL & " FROM HistTransConjunto AS HTransC INNER JOIN"
        sSQL = sSQL & " DetalleSalida AS DS ON HTransC.IDDocumentoSalida = DS.IDDocumentoSalida AND HTransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sSQL = sSQL & " HTransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        ' DocumentoSalida is matched on HTransC.IDDocumentoSalida rather than on DS's column; the
        ' inner join above makes the two values equal.
        sSQL = sSQL & " DocumentoSalida AS DocS ON HTransC.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sSQL = sSQL & " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sSQL += " vInventarioDisponibleTotal vID"
            Case 2
                sSQL += " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sSQL += " vInventarioDisponibleEnUbicacion vID"
        End Select
        sSQL += " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sSQL = sSQL & " WHERE DocS.IDBodega = " & IDBodega.ToString
        If IDDestino <> Nothing Then
            sSQL = sSQL & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sSQL = sSQL & " AND HTransC.IDTipoTransaccion IN (7)"
        sSQL = sSQL & " AND HTransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sSQL = sSQL & " AND HTransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sSQL = sSQL & " AND HTransC.IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        ' Grouping matches the live surtida query, so live and historic rows for one document stay
        ' separate rows.
        sSQL += " GROUP BY HTransC.IDDocumentoSalida,DocS.IDDestino,D.Nombre, HTransC.IDTipoTransaccion,"
        sSQL += " DS.CantidadRequerida, DS.CantidadAsignada)"
        sSQL = sSQL & " UNION "

        sSQL += " (SELECT  HTransC.IDDocumentoSalida, DocS.IDDestino, D.Nombre, HTransC.IDTipoTransaccion, ISNULL(DS.CantidadRequerida, 0) AS CantidadRequerida, "
        sSQL = sSQL & " ISNULL(DS.CantidadAsignada, 0) AS CantidadAsignada, SUM(ISNULL(HTransC.Cantidad, 0)) AS CantidadSurtida, 0 AS CantidadCargada"
        sSQL = sSQL & " FROM HistTransConjunto AS HTransC INNER JOIN"
        sSQL = sSQL & " DetalleSalida AS DS ON HTransC.IDDocumentoSalida = DS.IDDocumentoSalida AND HTransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sSQL = sSQL & " HTransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sSQL = sSQL & " DocumentoSalida AS DocS ON HTransC.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sSQL = sSQL & " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sSQL += " vInventarioDisponibleTotal vID"
            Case 2
                sSQL += " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sSQL += " vInventarioDisponibleEnUbicacion vID"
        End Select
        sSQL += " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sSQL = sSQL & " WHERE DocS.IDBodega = " & IDBodega.ToString
        If IDDestino <> Nothing Then
            sSQL = sSQL & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sSQL = sSQL & " AND HTransC.IDTipoTransaccion IN (7)"
        sSQL = sSQL & " AND HTransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sSQL = sSQL & " AND HTransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sSQL = sSQL & " AND HTransC.IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQL += " GROUP BY HTransC.IDDocumentoSalida,DocS.IDDestino,D.Nombre, HTransC.IDTipoTransaccion,"
        sSQL += " DS.CantidadRequerida, DS.CantidadAsignada))"

        ' Historic cargada rows are appended with UNION ALL, like every other group.
        sSQL = sSQL & " UNION ALL "

        sSQL += "((SELECT HTransC.IDDocumentoSalida, DocS.IDDestino, D.Nombre, HTransC.IDTipoTransaccion, 0 AS CantidadRequerida, 0 AS CantidadAsignada, 0 AS CantidadSurtida, "
        sSQL = sSQL & " SUM(ISNULL(HTransC.Cantidad, 0)) AS CantidadCargada"
        sSQL = sSQL & " FROM HistTransConjunto AS HTransC INNER JOIN"
        sSQL = sSQL & " DetalleSalida AS DS ON HTransC.IDDocumentoSalida = DS.IDDocumentoSalida AND HTransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sSQL = sSQL & " HTransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sSQL = sSQL & " DocumentoSalida AS DocS ON HTransC.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sSQL = sSQL & " Destino AS D ON DocS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        Select Case iTipoReporte
            Case 1
                sSQL += " vInventarioDisponibleTotal vID"
            Case 2
                sSQL += " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sSQL += " vInventarioDisponibleEnUbicacion vID"
        End Select
        sSQL += " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sSQL = sSQL & " WHERE DocS.IDBodega = " & IDBodega.ToString
        If IDDestino <> Nothing Then
            sSQL = sSQL & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        ' The historic cargada pair filters on type 6 and uses the same bounds and filters as the
        ' live one.
        sSQL = sSQL & " AND HTransC.IDTipoTransaccion IN (6)"
        sSQL = sSQL & " AND HTransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sSQL = sSQL & " AND HTransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sSQL = sSQL & " AND HTransC.IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQL += " GROUP BY HTransC.IDDocumentoSalida,DocS.IDDestino,D.Nombre, HTransC.IDTipoTransaccion)"

        sSQL = sSQL & " UNION "

        sSQL += "(SELECT HTransC.IDDocumentoSalida, DocS.IDDestino, D.Nombre, HTransC.IDTipoTransaccion, 0 AS CantidadRequerida, 0 AS CantidadAsignada, 0 AS CantidadSurtida, "
        sSQL = sSQL & " SUM(ISNULL(HTransC.Cantidad, 0)) AS CantidadCargada"
        sSQL = sSQL & " FROM HistTransConjunto AS HTransC INNER JOIN"
        sSQL = sSQL & " DetalleSalida AS DS ON HTransC.IDDocumentoSalida = DS.IDDocumentoSalida AND HTransC.IDDetalleSalida = DS.IDDetalleSalida AND "
        sSQL = sSQL & " HTransC.IDSubDetalleSalida = DS.IDSubDetalleSalida INNER JOIN"
        sSQL = sSQL & " DocumentoSalida AS DocS ON HTransC.IDDocumentoSalida = DocS.IDDocumentoSalida INNER JOIN"
        sSQL = sSQL & " Destino AS D ON DocS.IDDestino = D.IDDestino INNER JOIN"
        Select Case iTipoReporte
            Case 1
                sSQL += " vInventarioDisponibleTotal vID"
            Case 2
                sSQL += " vInventarioDisponibleSinUbicacion vID"
            Case 3
                sSQL += " vInventarioDisponibleEnUbicacion vID"
        End Select
        sSQL += " ON DocS.IDBodega = vID.IDBodega AND DS.IDCompania = vID.IDCompania AND DS.IDProducto = vID.IDProducto"
        sSQL = sSQL & " WHERE DocS.IDBodega = " & IDBodega.ToString
        If IDDestino <> Nothing Then
            sSQL = sSQL & " AND DocS.IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        End If
        sSQL = sSQL & " AND HTransC.IDTipoTransaccion IN (6)"
        sSQL = sSQL & " AND HTransC.FechaHora >= " & FormateaFechaHora(FechaInicial)
        sSQL = sSQL & " AND HTransC.FechaHora <= " & FormateaFechaHora(FechaFinal)
        sSQL = sSQL & " AND HTransC.IDCompania = " & IDCompania.ToString
        sSQL = sSQL & " AND HTransC.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        sSQL += " GROUP BY HTransC.IDDocumentoSalida,DocS.IDDestino,D.Nombre, HTransC.IDTipoTransaccion))"


        ' The whole UNION result is sorted once. Or evaluates both sides, and each comparison with
        ' Nothing also matches an empty string. A missing or empty field or direction therefore
        ' falls back to IDDocumentoSalida in ascending order, and the helpers below, which call
        ' methods on their argument, never receive Nothing.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL = sSQL & " ORDER BY IDDocumentoSalida"
        Else
            ' The ORDER BY text is reduced to one bracketed identifier plus ASC or DESC. For
            ' example, CampoOrdena Nombre with TipoOrdena desc gives ORDER BY [Nombre] DESC.
            sSQL = sSQL & " ORDER BY " & _DelimitaIdentificador(CampoOrdena) & " " & _DireccionOrden(TipoOrdena)
        End If
        ' The string is returned through the function's undeclared return type, and callers
        ' receive it as built.
        Return sSQL
    End Function

    ''' <summary>
    ''' Wraps each dot-separated part of a name in square brackets and escapes a ] inside as ]], the
    ''' form T-SQL uses for delimited identifiers.
    ''' </summary>
    Private Shared Function _DelimitaIdentificador(ByVal sNombre As String) As String
        ' Each part is trimmed before it is quoted, so "DocS . Nombre" gives [DocS].[Nombre].
        Dim aPartes() As String = sNombre.Split("."c)
        For i As Integer = 0 To aPartes.Length - 1
            Dim sParte As String = aPartes(i).Trim()
            ' A part that is already in brackets is first unwrapped, and its ]] is turned back
            ' into ], so pre-quoted input is not quoted twice. For example, [Nombre] becomes
            ' Nombre and is then wrapped again as [Nombre].
            If sParte.Length >= 2 AndAlso sParte.StartsWith("[") AndAlso sParte.EndsWith("]") Then
                sParte = sParte.Substring(1, sParte.Length - 2).Replace("]]", "]")
            End If
            ' For example, DocS.a]b splits into DocS and a]b and comes back as [DocS].[a]]b].
            aPartes(i) = "[" & sParte.Replace("]", "]]") & "]"
        Next
        ' Parts are rejoined with dots in their original order.
        Return String.Join(".", aPartes)
    End Function

    ''' <summary>
    ''' Maps a requested sort direction to one of two fixed keywords, so no caller text reaches the
    ''' ORDER BY clause.
    ''' </summary>
    Private Shared Function _DireccionOrden(ByVal sTipo As String) As String
        ' The input is trimmed and the match ignores case: " desc " gives DESC, while "descending"
        ' or any other text falls through to ASC.
        If String.Equals(sTipo.Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then
            Return "DESC"
        End If
        Return "ASC"
    End Function
#End Region

End Class
