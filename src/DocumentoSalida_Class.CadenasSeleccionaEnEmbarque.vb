' Builds SQL SELECT text for DocumentoSalida rows, joined with the names of their warehouse,
' company, exit type, destination, origin, product, priority and back-order type, for a caller to
' run. Each builder reads its filters from the object's own properties, and most filters are
' skipped when the property is zero or Nothing. The builders differ in how they pick documents
' through DetalleSalida and DetalleEmbarque: by shipment state below 7, by state 7 or more, by a
' link in EquipoDoctoSalida, by reference document, or by one shipment line. Text values are
' embedded as quoted literals with single quotes doubled. All builders except the
' reference-document one end with an ORDER BY, which _ClausulaOrden produces when both CampoOrdena
' and TipoOrdena are set.
Imports System.Data.SqlClient

Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class

#Region "Funciones Privadas"
    ''' <summary>
    ''' Selects documents not listed in EquipoDoctoSalida that have at least one DetalleSalida line
    ''' of one of two kinds: a line on a shipment detail whose IDEstadoEmbarque is below 7, or a
    ''' line with no shipment and no cancellation motive. Joining DetalleSalida yields one row per
    ''' line, so DISTINCT folds them back to one row per document. Every table is read with NOLOCK,
    ''' so rows from uncommitted transactions can appear.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDocumentosEnEmbarqueSinCerrar(ByVal cadOuter As String) As String
        Dim cad As String = "SELECT DISTINCT DS.IDDocumentoSalida,DS.IDBodega,B.Nombre NombreBodega,DS.IDCompania, C.Nombre NombreCompania,DS.IDTipoSalida,"
        cad = cad & " 	TS.Nombre NombreTipoSalida,DS.IDDestino, D.Nombre NombreDestino,DS.IDOrigen,O.Nombre NombreOrigen,DS.IDProducto,Pr.Nombre NombreProducto, "
        cad = cad & " 	DS.IDPrioridad,P.Nombre NombrePrioridad,DS.IDTipoBackOrder,TB.Nombre NombreTipoBackOrder, DS.DocumentoReferencia,DS.DocumentoAlternativo, "
        cad = cad & "         DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, DS.Nota1, DS.Nota2"
        cad = cad & " FROM DocumentoSalida DS(NOLOCK) "
        cad = cad & " 	INNER JOIN Bodega B(NOLOCK)ON DS.IDBodega = B.IDBodega "
        cad = cad & " 	INNER JOIN Compania C(NOLOCK)ON DS.IDCompania = C.IDCompania"
        cad = cad & " 	INNER JOIN TipoSalida TS(NOLOCK)ON DS.IDTipoSalida = TS.IDTipoSalida "
        cad = cad & " 	INNER JOIN Destino D(NOLOCK)ON DS.IDDestino = D.IDDestino "
        cad = cad & " 	INNER JOIN TipoBackOrder TB(NOLOCK)ON DS.IDTipoBackOrder = TB.IDTipoBackOrder "
        ' Matching on IDCompania as well keeps lines that share the document number under another
        ' company out of the test.
        cad = cad & " 	INNER JOIN DetalleSalida DetS(NOLOCK)ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida AND DS.IDCompania = DetS.IDCompania"
        ' LEFT JOIN keeps lines with no shipment. For those lines DE.IDEstadoEmbarque is NULL, so
        ' the < 7 test is unknown and only the second OR branch can admit them.
        cad = cad & " 	LEFT JOIN DetalleEmbarque DE(NOLOCK)ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        ' Origen, Producto and Prioridad are optional: a document without them still appears, with
        ' NULL names. A document with no matching warehouse, company, exit type, destination or
        ' back-order type is dropped by the inner joins above.
        cad = cad & " 	LEFT JOIN Origen O(NOLOCK)ON DS.IDOrigen = O.IDOrigen "
        cad = cad & " 	LEFT JOIN Producto Pr(NOLOCK)ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto "
        cad = cad & " 	LEFT JOIN Prioridad P(NOLOCK)ON DS.IDPrioridad = P.IDPrioridad "
        ' The parentheses make every AND filter appended later apply to both branches.
        cad = cad & " WHERE(DE.IDEstadoEmbarque < 7 Or (DetS.IDEmbarque Is NULL And DetS.IDDetalleEmbarque Is NULL And DetS.IDMotivoCancelacion Is NULL))"
        ' Documents already assigned to equipment are excluded here;
        ' _CreaCadenaSeleccionaDocumentosEnEmbarqueSinCerrarConEquipo returns those instead.
        cad = cad & " 	AND DS.IDDocumentoSalida NOT IN (SELECT IDDocumentoSalida FROM EquipoDoctoSalida(NOLOCK)) "
        ' A zero ID means no filter; numeric IDs are appended as bare numbers.
        If Me.IDBodega <> 0 Then cad &= " AND DS.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then cad &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        ' IDEmbarque is compared as text, and quotes are doubled, so A'1 becomes 'A''1'. Once a
        ' shipment is given, lines with a NULL IDEmbarque fail this test, so only lines of that
        ' shipment count.
        If Me.IDEmbarque <> Nothing Then cad &= " AND DetS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        If Me.IDDetalleEmbarque <> 0 Then cad &= " AND DetS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
        ' CampoBusca picks one prefix search on ValorBusca, and a field name not listed adds no
        ' search filter. Text searches use LIKE 'value%', so ValorBusca AB finds AB, AB12 and so
        ' on.
        Select Case Me.CampoBusca
            Case "IDDocumentoSalida"
                cad &= " AND DS.IDDocumentoSalida LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida"
                ' Val reads the leading number, and Str renders it with a leading space for
                ' positive values. For example, 12abc gives " 12", and a non-numeric value gives "
                ' 0", which matches IDTipoSalida 0.
                cad &= " AND DS.IDTipoSalida = " & Str(Val(Me.ValorBusca))
            Case "TipoSalida"
                cad &= " AND TS.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDDestino"
                cad &= " AND DS.IDDestino LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Destino"
                cad &= " AND D.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                cad &= " AND DS.IDOrigen LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                cad &= " AND DS.DocumentoReferencia LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select
        ' In VB a string compared with Nothing is equal when it is empty too. A blank field or
        ' blank direction therefore falls back to sorting by document number, which matters
        ' because _ClausulaOrden needs both values set.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cad &= " ORDER BY DS.IDDocumentoSalida"
        Else
            cad = cad & _ClausulaOrden()
        End If
        Return cad
    End Function
    ''' <summary>
    ''' Selects documents that do appear in EquipoDoctoSalida, optionally limited to one IDEquipo,
    ''' whose lines sit on a shipment detail with IDEstadoEmbarque below 7, or that have no shipment
    ''' and no cancellation motive when no shipment filter is given. The outer query joins
    ''' EquipoDoctoSalida directly and has no DISTINCT, so a document linked to several matching
    ''' equipment rows comes back once per link.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDocumentosEnEmbarqueSinCerrarConEquipo(ByVal cadOuter As String) As String
        Dim cad As String = "SELECT DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        cad &= " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, "
        cad &= " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, "
        cad &= " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, "
        cad &= " DS.Nota1, DS.Nota2"
        cad &= " FROM DocumentoSalida AS DS INNER JOIN"
        cad &= " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        cad &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        cad &= " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        cad &= " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        cad &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        cad &= " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN"
        cad &= " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder INNER JOIN"
        cad &= " EquipoDoctoSalida AS EDS ON DS.IDDocumentoSalida = EDS.IDDocumentoSalida"
        ' Inside this subquery DS is DetalleSalida, not the outer DocumentoSalida. The CROSS JOIN,
        ' together with the equality tests below, pairs each shipped line with its own shipment
        ' detail, and DISTINCT removes the repeats.
        cad &= " WHERE DS.IDDocumentoSalida IN (SELECT DISTINCT DS.IDDocumentoSalida FROM DetalleSalida AS DS CROSS JOIN DetalleEmbarque AS DE"
        cad &= " WHERE (DS.IDEmbarque = DE.IDEmbarque"
        cad &= " AND DS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        ' The shipment filters sit inside the first branch. The OR branch for lines with no
        ' shipment is added only when IDEmbarque and IDDetalleEmbarque add no filter.
        If Me.IDEmbarque <> Nothing Then cad &= " AND DS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        If Me.IDDetalleEmbarque <> 0 Then cad &= " AND DS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
        cad &= " AND DE.IDEstadoEmbarque < 7)"
        If Me.IDEmbarque = Nothing AndAlso Me.IDDetalleEmbarque = 0 Then cad &= " OR (DS.IDEmbarque IS NULL AND DS.IDDetalleEmbarque IS NULL AND DS.IDMotivoCancelacion IS NULL)"
        ' This closes the IN subquery. From here on DS again means DocumentoSalida, so the
        ' warehouse and company filters test the document header.
        cad &= " )"
        If Me.IDBodega <> 0 Then cad &= " AND DS.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then cad &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        ' EDS comes from the outer join, so this keeps only documents assigned to the given
        ' equipment.
        If Me.IDEquipo <> 0 Then cad &= " AND EDS.IDEquipo = " & Me.IDEquipo.ToString
        Select Case Me.CampoBusca
            Case "IDDocumentoSalida"
                cad &= " AND DS.IDDocumentoSalida LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida"
                cad &= " AND DS.IDTipoSalida = " & Str(Val(Me.ValorBusca))
            Case "TipoSalida"
                cad &= " AND TS.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDDestino"
                cad &= " AND DS.IDDestino LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Destino"
                cad &= " AND D.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                cad &= " AND DS.IDOrigen LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                cad &= " AND DS.DocumentoReferencia LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cad &= " ORDER BY DS.IDDocumentoSalida"
        Else
            cad = cad & _ClausulaOrden()
        End If
        Return cad
    End Function
    ''' <summary>
    ''' Selects documents that have at least one DetalleSalida line on a shipment detail whose
    ''' IDEstadoEmbarque is 7 or more. Both tables are inner-joined, so lines without a shipment
    ''' never qualify. One qualifying line is enough: a document with two lines at state 3 and one
    ''' at state 7 is returned. Unlike the other builders, this one also takes exact filters on
    ''' IDOrigen, IDDestino and IDDocumentoSalida.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDocumentosAlMenosCerrado(ByVal cadOuter As String)
        Dim cad As String = "SELECT DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        cad &= " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, "
        cad &= " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, "
        cad &= " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, "
        cad &= " DS.Nota1, DS.Nota2"
        cad &= " FROM DocumentoSalida AS DS INNER JOIN"
        cad &= " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        cad &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        cad &= " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        cad &= " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        cad &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        cad &= " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN"
        cad &= " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder"
        cad &= " WHERE DS.IDDocumentosalida IN (SELECT DISTINCT IDDocumentoSalida FROM DetalleSalida AS DetS INNER JOIN"
        cad &= " DetalleEmbarque AS DetE ON DetS.IDEmbarque = DetE.IDEmbarque AND DetS.IDDetalleEmbarque = DetE.IDDetalleEmbarque"
        cad &= " WHERE DetE.IDEstadoEmbarque >= 7"
        ' These shipment filters narrow which lines may qualify inside the subquery, not the
        ' document header.
        If Me.IDEmbarque <> Nothing Then cad &= " AND DetS.IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "'"
        If Me.IDDetalleEmbarque <> 0 Then cad &= " AND DetS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString
        cad &= " )"
        If Me.IDBodega <> 0 Then cad &= " AND DS.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then cad &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        ' These are exact matches. When CampoBusca also searches the same column, both the exact
        ' match and the prefix test must hold.
        If Me.IDOrigen <> Nothing Then cad &= " AND DS.IDOrigen = '" & Replace(Me.IDOrigen, "'", "''") & "'"
        If Me.IDDestino <> Nothing Then cad &= " AND DS.IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
        If Me.IDDocumentoSalida <> Nothing Then cad &= " AND DS.IDDocumentoSalida = '" & Replace(Me.IDDocumentoSalida, "'", "''") & "'"
        Select Case Me.CampoBusca
            Case "IDDocumentoSalida"
                cad &= " AND DS.IDDocumentoSalida LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida"
                cad &= " AND DS.IDTipoSalida = " & Str(Val(Me.ValorBusca))
            Case "TipoSalida"
                cad &= " AND TS.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDDestino"
                cad &= " AND DS.IDDestino LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Destino"
                cad &= " AND D.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDOrigen"
                cad &= " AND DS.IDOrigen LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia"
                cad &= " AND DS.DocumentoReferencia LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cad &= " ORDER BY DS.IDDocumentoSalida"
        Else
            cad = cad & _ClausulaOrden()
        End If

        Return Cad

    End Function

    ''' <summary>
    ''' Returns the documents whose DocumentoReferencia equals the property exactly. No other filter
    ''' and no ORDER BY are added, so the row order is whatever SQL Server produces.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorDocumentoReferencia(ByVal cadOuter As String) As String
        Return "SELECT  DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, " & _
                " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, " & _
                " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, " & _
                " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, " & _
                " DS.Nota1, DS.Nota2" & _
                " FROM DocumentoSalida AS DS INNER JOIN" & _
                " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN" & _
                " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN" & _
                " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN" & _
                " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN" & _
                " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN" & _
                " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN" & _
                " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN" & _
                " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder" & _
                " WHERE DS.DocumentoReferencia = '" & Replace(Me.DocumentoReferencia, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Returns the documents that have at least one DetalleSalida line on the given shipment line.
    ''' IDEmbarque and IDDetalleEmbarque are always applied, even when zero. For example, IDEmbarque
    ''' A'1 with IDDetalleEmbarque 3 yields IDEmbarque = 'A''1' AND IDDetalleEmbarque = 3.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorEmbarque(ByVal cadOuter As String) As String


        Dim cad As String = "SELECT  DS.IDDocumentoSalida, DS.IDBodega, B.Nombre AS NombreBodega, DS.IDCompania, C.Nombre AS NombreCompania, DS.IDTipoSalida, "
        cad &= " TS.Nombre AS NombreTipoSalida, DS.IDDestino, D.Nombre AS NombreDestino, DS.IDOrigen, O.Nombre AS NombreOrigen, DS.IDProducto, "
        cad &= " Pr.Nombre AS NombreProducto, DS.IDPrioridad, P.Nombre AS NombrePrioridad, DS.IDTipoBackOrder, TB.Nombre AS NombreTipoBackOrder, "
        cad &= " DS.DocumentoReferencia, DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, "
        cad &= " DS.Nota1, DS.Nota2"
        cad &= " FROM DocumentoSalida AS DS INNER JOIN"
        cad &= " Bodega AS B ON DS.IDBodega = B.IDBodega INNER JOIN"
        cad &= " Compania AS C ON DS.IDCompania = C.IDCompania INNER JOIN"
        cad &= " TipoSalida AS TS ON DS.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino LEFT OUTER JOIN"
        cad &= " Origen AS O ON DS.IDOrigen = O.IDOrigen LEFT OUTER JOIN"
        cad &= " Producto AS Pr ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto LEFT OUTER JOIN"
        cad &= " Prioridad AS P ON DS.IDPrioridad = P.IDPrioridad INNER JOIN"
        cad &= " TipoBackOrder AS TB ON DS.IDTipoBackOrder = TB.IDTipoBackOrder"
        cad &= " WHERE DS.IDDocumentoSalida IN (SELECT DISTINCT IDDocumentoSalida FROM DetalleSalida"
        cad &= "                   WHERE IDEmbarque = '" & Replace(Me.IDEmbarque, "'", "''") & "' AND IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString & ")"
        ' Only warehouse and company narrow the result further; CampoBusca is not read by this
        ' builder.
        If Me.IDBodega <> 0 Then cad &= " AND DS.IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then cad &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cad &= " ORDER BY DS.IDDocumentoSalida"
        Else
            cad = cad & _ClausulaOrden()
        End If
        Return cad

    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from CampoOrdena and TipoOrdena, both of which must be
    ''' non-Nothing; each builder here calls it only after checking. Each dot-separated part is
    ''' trimmed, any surrounding brackets are removed, closing brackets are doubled, and the part is
    ''' bracketed again. So DS.FechaInicio becomes [DS].[FechaInicio], [Nombre] stays [Nombre], and
    ''' a]b becomes [a]]b].
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim partes() As String = Me.CampoOrdena.Split("."c)
        For i As Integer = 0 To partes.Length - 1
            Dim parte As String = partes(i).Trim()
            If parte.Length >= 2 AndAlso parte.StartsWith("[") AndAlso parte.EndsWith("]") Then parte = parte.Substring(1, parte.Length - 2)
            partes(i) = "[" & parte.Replace("]", "]]") & "]"
        Next
        ' Only DESC, in any letter case and ignoring surrounding spaces, sorts descending; any
        ' other TipoOrdena, such as down, sorts ascending.
        Dim direccion As String = If(String.Equals(Me.TipoOrdena.Trim(), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
        Return " ORDER BY " & String.Join(".", partes) & " " & direccion
    End Function
#End Region
End Class
