' Builds T-SQL query text for outbound documents (DocumentoSalida) and their detail lines, taking
' its filters from the instance's own properties rather than from arguments. The totals builders
' take a TipoConsulta, prepend that grouping's SELECT list, append fixed SUM columns, joins and
' optional filters, then the matching GROUP BY and an ORDER BY. For any TipoConsulta the
' projection and grouping helpers must agree, because every non-aggregated projected column has to
' appear in the GROUP BY. Two list builders instead select whole documents by the state of their
' shipment details. Three builders send a chosen ordering through _CreaOrdenamiento. Text filter
' values are embedded as literals with single quotes doubled, and numeric ones through ToString.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Data.SqlClient
Partial Public Class DocumentoSalida_Class
    Inherits EntidadGenerica_Class

#Region "TotalDoctosSalidas"
#Region "Código anterior"
    Private Function _CreaCadenaTotalDoctos(ByVal TipoConsulta As TipoConsulta, ByVal cadOuter As String) As String

        Dim cad As String = _CreaProyeccionDoctos(TipoConsulta)

        ' Each quantity is wrapped in ISNULL before summing, so a NULL quantity counts as 0 and a
        ' group holding only NULLs reports 0 instead of NULL. Peso and Volumen weight each line by
        ' its CantidadSurtida: two lines of a product with Peso 2.5 and CantidadSurtida 4 and 6
        ' give 2.5*4 + 2.5*6 = 25.
        cad &= " SUM(ISNULL(DetS.CantidadImportada, 0)) AS CantidadImportada, "
        cad &= " SUM(ISNULL(DetS.CantidadRequerida, 0)) AS CantidadRequerida, SUM(ISNULL(DetS.CantidadAsignada, 0)) AS CantidadAsignada, SUM(ISNULL(DetS.CantidadSurtida, "
        cad &= " 0)) AS CantidadSurtida, SUM(ISNULL(DetS.CantidadCargada, 0)) AS CantidadCargada, SUM(ISNULL(P.Peso, 0) * ISNULL(DetS.CantidadSurtida, 0)) AS Peso, "
        cad &= " SUM(ISNULL(P.Volumen, 0) * ISNULL(DetS.CantidadSurtida, 0)) AS Volumen"
        cad &= " FROM DocumentoSalida AS DS LEFT OUTER JOIN"
        cad &= " Origen AS O ON DS.IDOrigen = O.IDOrigen INNER JOIN"
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        cad &= " DetalleSalida AS DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida INNER JOIN"
        ' With no date range the view is joined. Once either date is set, the table-valued
        ' function form is used instead, and both dates are formatted into its arguments.
        If FechaInicial = Nothing And FechaFinal = Nothing Then
            cad &= " vHistTransConjuntoAgrupadoDetalle HTC "
        Else
            cad &= " fHistTransConjuntoAgrupadoDetalle(" & General_Module.FormateaFecha(FechaInicial) & "," & General_Module.FormateaFecha(FechaFinal) & ") HTC "
        End If
        ' The three-part key ties each history row to one exact subdetail of a detail line.
        ' Because the join is INNER, detail lines with no matching history row add nothing to the
        ' totals.
        cad &= " ON DetS.IDDocumentoSalida = HTC.IDDocumentoSalida AND DetS.IDDetalleSalida = HTC.IDDetalleSalida AND "
        cad &= " DetS.IDSubDetalleSalida = HTC.IDSubdetalleSalida INNER JOIN"
        cad &= " DetalleIngreso AS DetI ON HTC.IDDocumentoIngreso = DetI.IDDocumentoIngreso AND HTC.IDDetalleIngreso = DetI.IDDetalleIngreso INNER JOIN"
        cad &= " vTransDetalleIngresoAgrupadoDetalle AS TDetI ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso AND "
        cad &= " DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso INNER JOIN"
        cad &= " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        cad &= " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cad &= " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cad &= " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cad &= " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cad &= " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        ' These two conditions are always present, so every optional filter below can be appended
        ' with AND.
        cad &= " WHERE HTC.IDTipoTransaccion = 7"
        cad &= " AND DetI.CantidadRecibida > 0"
        ' A filter is added only when its property is set. Numeric IDs count as unset at 0, and
        ' strings at Nothing; VB's = also treats an empty string as equal to Nothing. String
        ' values have single quotes doubled, so A'B is embedded as 'A''B'.
        If Not Me.IDBodega = 0 Then cad &= " AND DS.IDBodega = " & Me.IDBodega.ToString
        If Not Me.IDCompania = 0 Then cad &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        If Not Me.IDOrigen = Nothing Then cad &= " AND DS.IDOrigen = '" & Me.IDOrigen.Replace("'", "''") & "'"
        If Not Me.IDDestino = Nothing Then cad &= " AND DS.IDDestino = '" & Me.IDDestino.Replace("'", "''") & "'"
        If Not Me.IDProducto = Nothing Then cad &= " AND DetS.IDProducto = '" & Me.IDProducto.Replace("'", "''") & "'"
        ' The two bounds form a half-open range on TDetI.FechaHoraMin. A start at midnight of one
        ' day and an end at midnight of the next select exactly that day, and either bound may be
        ' set alone.
        If Not Me.FechaInicial = Nothing Then cad &= " AND TDetI.FechaHoraMin >= " & General_Module.FormateaFecha(FechaInicial)
        If Not Me.FechaFinal = Nothing Then cad &= " AND TDetI.FechaHoraMin < " & General_Module.FormateaFecha(FechaFinal)
        ' These IDs are embedded unquoted. If the properties are numeric, comparing them with
        ' Nothing is the same as comparing them with 0.
        If Not Me.IDTipoProducto = Nothing Then cad &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        If Not Me.IDDivisionProducto = Nothing Then cad &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        If Not Me.IDGrupoProducto = Nothing Then cad &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        If Not Me.IDFamiliaProducto = Nothing Then cad &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        If Not Me.IDLineaVenta = Nothing Then cad &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString

        ' This GROUP BY must list every non-aggregated column of the projection built at the start
        ' for the same TipoConsulta, so the two helpers have to change together.
        cad &= _CreaAgrupadoDoctos(TipoConsulta)
        ' If either the field or the direction is empty, the query falls back to ordering by the
        ' result's document column, which the groupings without a document leave NULL.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cad &= " ORDER BY IDDocumentoSalida"
        Else
            cad &= _CreaOrdenamiento()
        End If
        Return cad

    End Function
#End Region
#Region "Código Nuevo"
    ''' <summary>
    ''' Returns the GROUP BY for each E grouping: the columns that _CreaProyeccionDoctosE leaves
    ''' non-NULL for that grouping, plus FechaSurtido, FechaEntrega, DS.IDBodega and DS.IDCompania.
    ''' Bodega and compania are grouped but not projected. With IDBodega at 0, one product held in
    ''' two warehouses therefore comes back as two rows that look alike. Every case ends without a
    ''' trailing comma because the caller appends one more column after this text.
    ''' </summary>
    Private Function _CreaAgrupadoDoctosE(ByVal TipoConsulta As TipoConsulta) As String
        Dim cad As String

        Select Case TipoConsulta
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoDoctoE
                ' Observacion is grouped only in this grouping, matching the projection, which
                ' selects it only here and gives NULL elsewhere.
                cad &= " GROUP BY DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDOrigen, O.Nombre, DS.IDDestino, D.Nombre,"
                cad &= " FechaSurtido, FechaEntrega, DS.Observacion, DS.IDBodega, DS.IDCompania "
            Case TipoConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalleE
                cad &= " GROUP BY DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDOrigen, O.Nombre, DS.IDDestino, D.Nombre,"
                cad &= " DetS.IDDetalleSalida, DetS.IDProducto, P.Nombre, DetS.IDEmbarque, DetS.IDDetalleEmbarque,"
                cad &= " FechaSurtido, FechaEntrega, DetS.Lote, DS.IDBodega, DS.IDCompania "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenE
                cad &= " GROUP BY DS.IDOrigen, O.Nombre, FechaSurtido, FechaEntrega, DS.IDBodega, DS.IDCompania "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenProductoE
                cad &= " GROUP BY DS.IDOrigen, O.Nombre, DetS.IDProducto, P.Nombre, FechaSurtido, FechaEntrega, DS.IDBodega, DS.IDCompania "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoE
                cad &= " GROUP BY DS.IDDestino, D.Nombre, FechaSurtido, FechaEntrega, DS.IDBodega, DS.IDCompania "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoProductoE
                cad &= " GROUP BY DS.IDDestino, D.Nombre, DetS.IDProducto, P.Nombre, FechaSurtido, FechaEntrega, DS.IDBodega, DS.IDCompania "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoProductoE
                cad &= " GROUP BY DetS.IDProducto, P.Nombre, FechaSurtido, FechaEntrega, DS.IDBodega, DS.IDCompania "
        End Select
        Return cad

    End Function
    ''' <summary>
    ''' Each case emits the same thirteen leading columns, in the same order and under the same
    ''' names, with NULL AS standing for columns outside the grouping, so every grouping returns one
    ''' result shape. Each case ends with a comma so the caller can append the SUM columns directly.
    ''' </summary>
    Private Function _CreaProyeccionDoctosE(ByVal TipoConsulta As TipoConsulta) As String
        Dim cad As String

        Select Case TipoConsulta
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoDoctoE
                cad &= "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDOrigen,"
                cad &= " O.Nombre AS NombreOrigen, DS.IDDestino, D.Nombre AS NombreDestino, "
                cad &= " NULL AS IDDetalleSalida, NULL AS IDProducto, NULL AS NombreProducto, NULL AS IDEmbarque, "
                ' DetS.IDDetalleEmbarque is projected here without aggregation. This is valid only
                ' because _CreaCadenaTotalDoctosE appends that column to every GROUP BY, which
                ' also yields one row per shipment detail within each document.
                cad &= " DetS.IDDetalleEmbarque, NULL AS Lote,DS.Observacion, "
            Case TipoConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalleE
                cad &= "SELECT DS.IDDocumentoSalida, DS.DocumentoReferencia, DS.IDOrigen,"
                cad &= " O.Nombre AS NombreOrigen, DS.IDDestino, D.Nombre AS NombreDestino,"
                cad &= " DetS.IDDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, DetS.IDEmbarque,"
                cad &= " DetS.IDDetalleEmbarque, DetS.Lote, NULL AS Observacion, "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenE
                cad &= "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, DS.IDOrigen,"
                cad &= " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad &= " NULL AS IDDetalleSalida, NULL AS IDProducto, NULL AS NombreProducto, NULL AS IDEmbarque, NULL AS IDDetalleEmbarque, "
                cad &= " NULL AS Lote, NULL AS Observacion, "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenProductoE
                cad &= "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, DS.IDOrigen,"
                cad &= " O.Nombre AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad &= " NULL AS IDDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, NULL AS IDEmbarque, "
                cad &= " NULL AS IDDetalleEmbarque, NULL AS Lote, NULL AS Observacion, "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoE
                cad &= "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad &= " NULL AS NombreOrigen, DS.IDDestino, D.Nombre AS NombreDestino,"
                cad &= " NULL AS IDDetalleSalida, NULL AS IDProducto, NULL AS NombreProducto, NULL AS IDEmbarque, "
                cad &= " NULL AS IDDetalleEmbarque, NULL AS Lote, NULL AS Observacion, "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoProductoE
                cad &= "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad &= " NULL AS NombreOrigen, DS.IDDestino, D.Nombre AS NombreDestino,"
                cad &= " NULL AS IDDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, NULL AS IDEmbarque, "
                cad &= " NULL AS IDDetalleEmbarque, NULL AS Lote, NULL AS Observacion, "
            Case TipoConsulta.SeleccionaTotalDoctosAgrupadoProductoE
                cad &= "SELECT NULL AS IDDocumentoSalida, NULL AS DocumentoReferencia, NULL AS IDOrigen,"
                cad &= " NULL AS NombreOrigen, NULL AS IDDestino, NULL AS NombreDestino,"
                cad &= " NULL AS IDDetalleSalida, DetS.IDProducto, P.Nombre AS NombreProducto, NULL AS IDEmbarque, "
                cad &= " NULL AS IDDetalleEmbarque, NULL AS Lote, NULL AS Observacion, "
        End Select
        Return cad

    End Function

    ''' <summary>
    ''' Produces the same kind of totals as _CreaCadenaTotalDoctos, but reaches them through each
    ''' line's shipment detail (DE) and shipment (E) instead of the history and receipt tables. The
    ''' date range applies to E.FechaSurtido. The INNER JOINs keep only detail lines whose
    ''' IDEmbarque and IDDetalleEmbarque match a DetalleEmbarque row.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctosE(ByVal TipoConsulta As TipoConsulta, ByVal cadOuter As String) As String

        Dim cad As String = _CreaProyeccionDoctosE(TipoConsulta)
        cad &= "  SUM(ISNULL(DetS.CantidadImportada, 0)) AS CantidadImportada, SUM(ISNULL(DetS.CantidadRequerida, 0)) AS CantidadRequerida, "
        cad &= " SUM(ISNULL(DetS.CantidadAsignada, 0)) AS CantidadAsignada, SUM(ISNULL(DetS.CantidadSurtida, 0)) AS CantidadSurtida, SUM(ISNULL(DetS.CantidadCargada, 0)) "
        cad &= " AS CantidadCargada, SUM(ISNULL(P.Peso, 0) * ISNULL(DetS.CantidadSurtida, 0)) AS Peso, SUM(ISNULL(P.Volumen, 0) * ISNULL(DetS.CantidadSurtida, 0)) AS Volumen, "
        ' EtiquetasMaestras is a constant 0 column, placed between the aggregates and the two
        ' shipment dates.
        cad &= " 0 AS EtiquetasMaestras,"
        cad &= " E.FechaSurtido, E.FechaEntrega"
        cad &= " FROM DocumentoSalida AS DS LEFT OUTER JOIN"
        cad &= " Origen AS O ON DS.IDOrigen = O.IDOrigen INNER JOIN"
        cad &= " Destino AS D ON DS.IDDestino = D.IDDestino INNER JOIN"
        cad &= " DetalleSalida AS DetS ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida INNER JOIN"
        cad &= " Producto AS P ON DetS.IDCompania = P.IDCompania AND DetS.IDProducto = P.IDProducto INNER JOIN"
        cad &= " DetalleEmbarque AS DE ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque INNER JOIN"
        cad &= " Embarque AS E ON DE.IDEmbarque = E.IDEmbarque INNER JOIN"
        cad &= " TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cad &= " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cad &= " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cad &= " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cad &= " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"
        ' 1 = 1 gives the WHERE a fixed start, so every optional filter below, including the
        ' first, can begin with AND.
        cad &= " WHERE 1 = 1"
        ' This test reads the instance field _TipoConsulta, not the TipoConsulta argument, so that
        ' field must be set on the object before the call for the filter to apply.
        If Me._TipoConsulta = 1 Then cad &= " AND DetS.CantidadSurtida > 0 "
        If Not Me.IDBodega = 0 Then cad &= " AND DS.IDBodega = " & Me.IDBodega.ToString
        If Not Me.IDCompania = 0 Then cad &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        If Not Me.IDOrigen = Nothing Then cad &= " AND DS.IDOrigen = '" & Me.IDOrigen.Replace("'", "''") & "'"
        If Not Me.IDDestino = Nothing Then cad &= " AND DS.IDDestino = '" & Me.IDDestino.Replace("'", "''") & "'"
        If Not Me.IDProducto = Nothing Then cad &= " AND DetS.IDProducto = '" & Me.IDProducto.Replace("'", "''") & "'"
        ' These bounds form a half-open range on the shipment's FechaSurtido, following the same
        ' rule as the older builder.
        If Not Me.FechaInicial = Nothing Then cad &= " AND E.FechaSurtido >= " & General_Module.FormateaFecha(FechaInicial)
        If Not Me.FechaFinal = Nothing Then cad &= " AND E.FechaSurtido < " & General_Module.FormateaFecha(FechaFinal)
        If Not Me.IDTipoProducto = Nothing Then cad &= " AND P.IDTipoProducto = " & Me.IDTipoProducto.ToString
        If Not Me.IDDivisionProducto = Nothing Then cad &= " AND P.IDDivisionProducto = " & Me.IDDivisionProducto.ToString
        If Not Me.IDGrupoProducto = Nothing Then cad &= " AND P.IDGrupoProducto = " & Me.IDGrupoProducto.ToString
        If Not Me.IDFamiliaProducto = Nothing Then cad &= " AND P.IDFamiliaProducto = " & Me.IDFamiliaProducto.ToString
        If Not Me.IDLineaVenta = Nothing Then cad &= " AND P.IDLineaVenta = " & Me.IDLineaVenta.ToString
        cad &= _CreaAgrupadoDoctosE(TipoConsulta)
        ' Appended to whichever GROUP BY was chosen, so every total row is also split by shipment
        ' detail. For example, with origin totals, one origin whose lines sit on three shipment
        ' details yields three rows.
        cad &= ",DetS.IDDetalleEmbarque"
        ' As in _CreaCadenaTotalDoctos, the fallback order is the result's document column.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cad &= " ORDER BY IDDocumentoSalida"
        Else
            cad &= _CreaOrdenamiento()
        End If
        Return cad

    End Function

#End Region
#End Region

#Region "Documentos en embarque liberados sin cerrar-Reporte LORSANIX 17"
    ''' <summary>
    ''' Lists whole documents that have at least one detail line on a shipment detail in state 3 or
    ''' 4 and that do not appear in EquipoDoctoSalida. All selected columns are document-level, so
    ''' DISTINCT collapses the one row per detail line produced by the DetalleSalida join into one
    ''' row per document.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDocumentosEnEmbarqueLiberadosSinCerrar(ByVal cadOuter As String) As String

        Dim cad As String = "SELECT DISTINCT DS.IDDocumentoSalida,DS.IDBodega,B.Nombre NombreBodega,DS.IDCompania, C.Nombre NombreCompania,DS.IDTipoSalida,"
        cad &= " 	TS.Nombre NombreTipoSalida,DS.IDDestino, D.Nombre NombreDestino,DS.IDOrigen,O.Nombre NombreOrigen,DS.IDProducto,Pr.Nombre NombreProducto, "
        cad &= " 	DS.IDPrioridad,P.Nombre NombrePrioridad,DS.IDTipoBackOrder,TB.Nombre NombreTipoBackOrder, DS.DocumentoReferencia,DS.DocumentoAlternativo, "
        cad &= "         DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, DS.Observacion, DS.Nota1, DS.Nota2"
        cad &= " FROM DocumentoSalida DS(NOLOCK) "
        cad &= " 	INNER JOIN Bodega B(NOLOCK)ON DS.IDBodega = B.IDBodega "
        cad &= " 	INNER JOIN Compania C(NOLOCK)ON DS.IDCompania = C.IDCompania"
        cad &= " 	INNER JOIN TipoSalida TS(NOLOCK)ON DS.IDTipoSalida = TS.IDTipoSalida "
        cad &= " 	INNER JOIN Destino D(NOLOCK)ON DS.IDDestino = D.IDDestino "
        cad &= " 	INNER JOIN TipoBackOrder TB(NOLOCK)ON DS.IDTipoBackOrder = TB.IDTipoBackOrder "
        cad &= " 	INNER JOIN DetalleSalida DetS(NOLOCK)ON DS.IDDocumentoSalida = DetS.IDDocumentoSalida AND DS.IDCompania = DetS.IDCompania"
        ' DetalleEmbarque is LEFT JOINed, yet the WHERE test on DE.IDEstadoEmbarque drops rows
        ' without a match, because NULL never passes the IN test.
        cad &= " 	LEFT JOIN DetalleEmbarque DE(NOLOCK)ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        cad &= " 	LEFT JOIN Origen O(NOLOCK)ON DS.IDOrigen = O.IDOrigen "
        cad &= " 	LEFT JOIN Producto Pr(NOLOCK)ON DS.IDCompania = Pr.IDCompania AND DS.IDProducto = Pr.IDProducto "
        cad &= " 	LEFT JOIN Prioridad P(NOLOCK)ON DS.IDPrioridad = P.IDPrioridad "
        cad &= " WHERE(DE.IDEstadoEmbarque in(3,4))"
        cad &= " 	AND DS.IDDocumentoSalida NOT IN (SELECT IDDocumentoSalida FROM EquipoDoctoSalida(NOLOCK)) "

        If Not Me.IDBodega = 0 Then cad &= " AND DS.IDBodega = " & Me.IDBodega.ToString
        If Not Me.IDCompania = 0 Then cad &= " AND DS.IDCompania = " & Me.IDCompania.ToString
        ' IDEmbarque is treated as text and quoted, while IDDetalleEmbarque is numeric and counts
        ' as unset at 0.
        If Not Me.IDEmbarque = Nothing Then cad &= " AND DetS.IDEmbarque = '" & Me.IDEmbarque.Replace("'", "''") & "'"
        If Not Me.IDDetalleEmbarque = 0 Then cad &= " AND DetS.IDDetalleEmbarque = " & Me.IDDetalleEmbarque.ToString

        'validar si buscamos por una llave o algo diferente a ella
        Select Case Me.CampoBusca
            ' Text keys and names match by prefix with LIKE 'value%', so AB finds both AB and ABC.
            ' A CampoBusca that is not listed here adds no search filter.
            Case "IDDocumentoSalida" : cad &= " AND DS.IDDocumentoSalida LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            ' Val reads the leading number of ValorBusca, so 12x gives 12, and text with no
            ' leading digits gives 0. Formatting with the invariant culture keeps any decimal
            ' point as "." in the SQL.
            Case "IDTipoSalida" : cad &= " AND DS.IDTipoSalida = " & Val(Me.ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "TipoSalida" : cad &= " AND TS.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDDestino" : cad &= " AND DS.IDDestino LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "Destino" : cad &= " AND D.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDOrigen" : cad &= " AND DS.IDOrigen LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "DocumentoReferencia" : cad &= " AND DS.DocumentoReferencia LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select
        ' Unlike the totals builders, this fallback ORDER BY qualifies the column with DS.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            cad &= " ORDER BY DS.IDDocumentoSalida"
        Else
            cad &= _CreaOrdenamiento()
        End If

        Return cad

    End Function
    ''' <summary>
    ''' Lists documents that have at least one detail line on a shipment detail whose
    ''' IDEstadoEmbarque is below 7. The detail lines stay inside the correlated IN subquery, so
    ''' they do not multiply the outer rows. Only the bodega and compania filters apply, and no
    ''' ORDER BY is added, so row order is left to the server.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaDocumentosPorSurtir() As String

        Dim cad As String = "SELECT DISTINCT DS.IDDocumentoSalida,DS.IDBodega,B.Nombre NombreBodega,DS.IDCompania, C.Nombre NombreCompania,DS.IDTipoSalida,"
        cad &= " 	 TS.Nombre NombreTipoSalida,DS.IDDestino, D.Nombre NombreDestino, DS.IDPrioridad,DS.IDTipoBackOrder,TB.Nombre NombreTipoBackOrder, "
        cad &= " 	 DS.DocumentoReferencia,DS.DocumentoAlternativo, DS.FechaDocumento, DS.FechaInicio, DS.FechaFin, DS.Cantidad, DS.FechaCaducidad, "
        cad &= " 	 DS.Observacion, DS.Nota1, DS.Nota2"
        cad &= "  FROM DocumentoSalida DS(NOLOCK) "
        cad &= " 	 INNER JOIN Bodega B(NOLOCK)ON DS.IDBodega = B.IDBodega "
        cad &= " 	 INNER JOIN Compania C(NOLOCK)ON DS.IDCompania = C.IDCompania"
        cad &= " 	 INNER JOIN TipoSalida TS(NOLOCK)ON DS.IDTipoSalida = TS.IDTipoSalida "
        cad &= " 	 INNER JOIN Destino D(NOLOCK)ON DS.IDDestino = D.IDDestino "
        cad &= " 	 INNER JOIN TipoBackOrder TB(NOLOCK)ON DS.IDTipoBackOrder = TB.IDTipoBackOrder "
        cad &= " 	WHERE DS.IDDocumentoSalida IN(SELECT IDDocumentoSalida FROM DetalleSalida DetS(NOLOCK)INNER JOIN DetalleEmbarque DE(NOLOCK)ON DetS.IDEmbarque = DE.IDEmbarque AND DetS.IDDetalleEmbarque = DE.IDDetalleEmbarque"
        cad &= " 	    WHERE DS.IDDocumentoSalida = DetS.IDDocumentoSalida AND DS.IDCompania = DetS.IDCompania AND DE.IDEstadoEmbarque < 7 ) "

        ' If IDBodega and IDCompania are numeric, comparing them with Nothing is comparing them
        ' with 0, which matches the = 0 tests in the other builders.
        If Not Me.IDBodega = Nothing Then cad &= " AND DS.IDBodega = " & Me.IDBodega.ToString
        If Not Me.IDCompania = Nothing Then cad &= " AND DS.IDCompania = " & Me.IDCompania.ToString


        Return cad

    End Function
    ''' <summary>
    ''' Each field of the comma-separated list has each dotted part bracketed, and any "]" inside
    ''' it doubled, so it is read as an identifier, and takes the direction. For example,
    ''' "DS.Nombre, DetS.IDProducto" becomes "[DS].[Nombre] ASC, [DetS].[IDProducto] ASC". Existing
    ''' outer brackets are trimmed first so they are not doubled.
    ''' </summary>
    Private Function _CreaOrdenamiento() As String
        ' Precondition: CampoOrdena and TipoOrdena are non-empty, which each caller checks before
        ' calling. Only DESC, in any letter case and with surrounding spaces ignored, gives DESC;
        ' any other value falls back to ASC. The one direction applies to every field in the list.
        Dim direccion As String = If(String.Equals(Me.TipoOrdena.Trim(), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
        Dim campos() As String = Me.CampoOrdena.Split(","c)
        For c As Integer = 0 To campos.Length - 1
            Dim partes() As String = campos(c).Split("."c)
            For i As Integer = 0 To partes.Length - 1
                ' Dots always separate parts, even inside brackets: [a.b] splits into [a and b]
                ' and comes out as [a].[b]. TrimStart and TrimEnd remove every leading [ and every
                ' trailing ], not just one of each.
                partes(i) = "[" & partes(i).Trim().TrimStart("["c).TrimEnd("]"c).Replace("]", "]]") & "]"
            Next
            campos(c) = String.Join(".", partes) & " " & direccion
        Next
        Return " ORDER BY " & String.Join(", ", campos)
    End Function
#End Region

End Class
