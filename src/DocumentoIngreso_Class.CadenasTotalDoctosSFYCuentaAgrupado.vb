' Builds SQL Server query text for DocumentoIngreso_Class from the object's filter members:
' warehouse, company, origin, destination, product, product hierarchy, date range and sort
' settings. _ControlaCreaCadenaTotalDoctosSF is the entry point for quantity totals. It takes the
' detail-based SELECT from _CreaCadenaTotalDoctosSF, appends a UNION ALL with the
' distribution-based SELECT from _CreaCadenaTotalDoctosSFDI when destinations matter, and then
' adds one ORDER BY built by _CreaOrdenamiento. Both SELECT builders share one shape: a projection
' from a helper, fixed joins, a transaction join chosen by the date range and _TipoConsulta,
' optional filters, and a grouping suffix from a helper. The three Cuenta functions return
' separate SELECT, FROM-with-WHERE and GROUP BY fragments for counting documents, all keyed on the
' same OpcionConsulta and date state so their column lists agree.
Partial Public Class DocumentoIngreso_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Returns one SELECT over DetalleIngreso lines. It starts with the projection prefix from
    ''' _CreaProyeccionDoctos, adds summed quantities, joins and a WHERE assembled from every filter
    ''' member that is set, and ends with the suffix from _CreaAgrupadoDoctos.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctosSF(ByVal OpcionConsulta As OpcionConsulta, cadOuter As String) As String

        Dim cad As String

        ' Crea proyección para la consulta.
        cad = _CreaProyeccionDoctos(OpcionConsulta)

        ' ISNULL turns a missing quantity into 0 before summing, so one null line does not make
        ' the whole group's sum null.
        cad += " SUM(ISNULL(DetI.CantidadImportada, 0)) AS CantidadImportada,"
        cad += "SUM(ISNULL(DetI.CantidadPedida, 0)) AS CantidadPedida, SUM(ISNULL(DetI.CantidadRecibida, 0)) AS CantidadRecibida, "
        ' Peso and Volumen are per-unit product values multiplied by CantidadAduana. A line with
        ' Peso 2.5 and CantidadAduana 4 adds 10 to Peso, and a line with no Peso adds 0.
        cad += " SUM(ISNULL(DetI.CantidadAduana, 0)) AS CantidadAduana, SUM(ISNULL(P.Peso, 0) * ISNULL(DetI.CantidadAduana, 0)) AS Peso, SUM(ISNULL(P.Volumen, 0) "
        cad += " * ISNULL(DetI.CantidadAduana, 0)) AS Volumen "

        ' Crea relación entre tablas para obtener los documentos de ingreso.
        cad += " FROM DocumentoIngreso AS DI INNER JOIN "
        cad += " Origen AS O ON DI.IDOrigen = O.IDOrigen "
        ' The two destination-grouped options need a real destination, so they use an inner join.
        ' Every other option uses an outer join, so documents without a destination still
        ' contribute, with null D columns.
        If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino _
            Or OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto Then
            cad += " INNER JOIN Destino AS D ON DI.IDDestino = D.IDDestino "
        Else
            cad += " LEFT OUTER JOIN Destino AS D ON DI.IDDestino = D.IDDestino "
        End If
        cad += " INNER JOIN DetalleIngreso AS DetI ON DI.IDDocumentoIngreso = DetI.IDDocumentoIngreso INNER JOIN "
        cad += " Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto "

        ' FechaInicial and FechaFinal equal Nothing when they hold the default date. With both
        ' unset, the undated view supplies transaction rows. If either is set, the date function
        ' is called with both bounds formatted by FormateaFecha.
        If (FechaInicial = Nothing And FechaFinal = Nothing) Then
            ' A _TipoConsulta of 0 joins transactions with LEFT OUTER JOIN. Any other value uses
            ' INNER JOIN and also requires DetI.CantidadRecibida > 0, so lines with nothing
            ' received drop out.
            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalle TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                cad += " INNER JOIN vTransDetalleIngresoAgrupadoDetalle TDetI"
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        Else
            If _TipoConsulta = 0 Then
                ' The same bounds are applied again in the WHERE below against TDetI.FechaHoraMin.
                cad += " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalle(" + FormateaFecha(FechaInicial) + "," + FormateaFecha(FechaFinal) + ") AS TDetI"
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            Else
                cad += " INNER JOIN fTransDetalleIngresoAgrupadoDetalle(" + FormateaFecha(FechaInicial) + "," + FormateaFecha(FechaFinal) + ") AS TDetI"
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
            End If
        End If

        ' TipoProducto and LineaVenta are inner joins, so a product lacking either is excluded.
        ' Division, group and family are outer joins, so a missing value there keeps the line.
        cad += " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cad += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cad += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cad += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cad += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta "

        ' Crea WHERE
        If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto Then
            ' Only the product-grouped option joins InventarioBodega, matched on warehouse,
            ' company and product. The I.IDEstadoCalidad condition added after WHERE refers to
            ' this alias, so both tests must keep checking the same option.
            cad += " LEFT OUTER JOIN InventarioBodega AS I ON DI.IDBodega = I.IDBodega AND DetI.IDCompania = I.IDCompania AND DetI.IDProducto = I.IDProducto"
        End If
        ' Every later condition begins with AND, so this fixed condition must stay first in the
        ' WHERE.
        cad += " WHERE TDetI.IDTipoTransaccion = 1"

        If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto Then
            cad += " AND I.IDEstadoCalidad = 'A'"
        End If

        ' A numeric filter of 0 means no restriction. Any nonzero value is inlined with ToString.
        If IDBodega <> 0 Then
            cad += " AND DI.IDBodega = " + IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            cad += " AND DI.IDCompania = " + IDCompania.ToString
        End If

        If IDOrigen <> Nothing Then
            ' A text filter is skipped when it is Nothing or empty, because VB's <> Nothing on a
            ' String treats both alike. Single quotes are doubled before quoting, so a value AB'C
            ' is written as 'AB''C'.
            cad += " AND DI.IDOrigen = '" + IDOrigen.Replace("'", "''") + "'"
        End If

        If IDDestino <> Nothing Then
            cad += " AND DI.IDDestino = '" + IDDestino.Replace("'", "''") + "'"
        End If

        If IDProducto <> Nothing Then
            cad += " AND DetI.IDProducto = '" + IDProducto.Replace("'", "''") + "'"
        End If

        If FechaInicial <> Nothing Then
            ' Together with the end bound, this forms a half-open range on FechaHoraMin: the start
            ' is inclusive and the end is exclusive. An end bound at midnight therefore excludes
            ' rows stamped at that midnight or later.
            cad += " AND TDetI.FechaHoraMin >= " + FormateaFecha(FechaInicial)
        End If

        If FechaFinal <> Nothing Then
            cad += " AND TDetI.FechaHoraMin < " + FormateaFecha(FechaFinal)
        End If

        If IDTipoProducto <> 0 Then
            cad += " AND P.IDTipoProducto = " + IDTipoProducto.ToString
        End If

        If IDDivisionProducto <> 0 Then
            cad += " AND P.IDDivisionProducto = " + IDDivisionProducto.ToString
        End If

        If IDGrupoProducto <> 0 Then
            cad += " AND P.IDGrupoProducto = " + IDGrupoProducto.ToString
        End If

        If IDFamiliaProducto <> 0 Then
            cad += " AND P.IDFamiliaProducto = " + IDFamiliaProducto.ToString
        End If

        If IDLineaVenta <> 0 Then
            cad += " AND P.IDLineaVenta = " + IDLineaVenta.ToString
        End If


        ' Crea relación para consulta de destinos.

        cad += _CreaAgrupadoDoctos(OpcionConsulta)

        Return cad

    End Function

    ''' <summary>
    ''' Works like _CreaCadenaTotalDoctosSF but reads quantities from DistribucionIngreso rows, so
    ''' each line is split by destination. It uses _CreaProyeccionDoctosDI and
    ''' _CreaAgrupadoDoctosDI, whose columns must match the detail SELECT in count and order for the
    ''' UNION ALL.
    ''' </summary>
    Private Function _CreaCadenaTotalDoctosSFDI(ByVal OpcionConsulta As OpcionConsulta, cadOuter As String) As String

        Dim cad As String

        ' Crea proyección para la consulta.
        cad = _CreaProyeccionDoctosDI(OpcionConsulta)

        ' In this half, both CantidadImportada and CantidadPedida sum DDI.CantidadPedida. Peso and
        ' Volumen are weighted by the distributed DDI.CantidadAduana.
        cad += " SUM(ISNULL(DDI.CantidadPedida, 0)) AS CantidadImportada, "
        cad += "SUM(ISNULL(DDI.CantidadPedida, 0)) AS CantidadPedida, SUM(ISNULL(DDI.CantidadRecibida, 0)) "
        cad += " AS CantidadRecibida, SUM(ISNULL(DDI.CantidadAduana, 0)) AS CantidadAduana, SUM(ISNULL(P.Peso, 0) * ISNULL(DDI.CantidadAduana, 0)) AS Peso, "
        cad += " SUM(ISNULL(P.Volumen, 0) * ISNULL(DDI.CantidadAduana, 0)) AS Volumen"

        ' Crea relación entre tablas para obtener los documentos de ingreso.
        cad += " FROM DocumentoIngreso AS DI INNER JOIN"
        cad += " Origen AS O ON DI.IDOrigen = O.IDOrigen INNER JOIN"
        cad += " DetalleIngreso AS DetI ON DI.IDDocumentoIngreso = DetI.IDDocumentoIngreso INNER JOIN"
        ' Distribution rows match on document, line and warehouse. Destino comes from the
        ' distribution row through an inner join, so lines without a distribution do not appear in
        ' this half.
        cad += " DistribucionIngreso AS DDI ON DetI.IDDocumentoIngreso = DDI.IDDocumentoIngreso AND DetI.IDDetalleIngreso = DDI.IDDetalleIngreso AND "
        cad += " DI.IDBodega = DDI.IDBodega INNER JOIN"
        cad += " Destino AS D ON DDI.IDDestino = D.IDDestino INNER JOIN"
        cad += " Producto AS P ON DetI.IDCompania = P.IDCompania AND DetI.IDProducto = P.IDProducto "

        ' The transaction source is the DI-level view or function. It is joined on DDI.IDDestino
        ' as well, so each distribution row pairs only with transactions for its own destination.
        If (FechaInicial = Nothing And FechaFinal = Nothing) Then
            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN vTransDetalleIngresoAgrupadoDetalleDI TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                cad += " AND DDI.IDDestino = TDetI.IDDestino"
            Else
                cad += " INNER JOIN vTransDetalleIngresoAgrupadoDetalleDI AS TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                cad += " AND DDI.IDDestino = TDetI.IDDestino"
            End If
        Else
            If _TipoConsulta = 0 Then
                cad += " LEFT OUTER JOIN fTransDetalleIngresoAgrupadoDetalleDI(" + FormateaFecha(FechaInicial) + "," + FormateaFecha(FechaFinal) + ") AS TDetI "
                cad += " ON DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                cad += " AND DDI.IDDestino = TDetI.IDDestino"
            Else
                cad += " INNER JOIN fTransDetalleIngresoAgrupadoDetalleDI(" + FormateaFecha(FechaInicial) + "," + FormateaFecha(FechaFinal) + ") AS TDetI "
                cad += " ON DetI.CantidadRecibida > 0"
                cad += " AND DetI.IDDocumentoIngreso = TDetI.IDDocumentoIngreso"
                cad += " AND DetI.IDDetalleIngreso = TDetI.IDDetalleIngreso"
                cad += " AND DDI.IDDestino = TDetI.IDDestino"
            End If
        End If


        cad += " INNER JOIN TipoProducto AS TP ON P.IDTipoProducto = TP.IDTipoProducto LEFT OUTER JOIN"
        cad += " DivisionProducto AS DP ON P.IDDivisionProducto = DP.IDDivisionProducto LEFT OUTER JOIN"
        cad += " GrupoProducto AS GP ON P.IDGrupoProducto = GP.IDGrupoProducto LEFT OUTER JOIN"
        cad += " FamiliaProducto AS FP ON P.IDFamiliaProducto = FP.IDFamiliaProducto INNER JOIN"
        cad += " LineaVenta AS LV ON P.IDLineaVenta = LV.IDLineaVenta"

        ' Crea WHERE
        If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto Then
            ' Same InventarioBodega rule as the detail query: this alias must exist whenever the
            ' I.IDEstadoCalidad test below is added.
            cad += " LEFT OUTER JOIN InventarioBodega AS I ON DI.IDBodega = I.IDBodega AND DetI.IDCompania = I.IDCompania AND DetI.IDProducto = I.IDProducto"
        End If

        cad += " WHERE TDetI.IDTipoTransaccion = 1"

        If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto Then
            cad += " AND I.IDEstadoCalidad = 'A'"
        End If

        If IDBodega <> 0 Then
            cad += " AND DI.IDBodega = " + IDBodega.ToString
        End If

        If IDCompania <> 0 Then
            cad += " AND DI.IDCompania = " + IDCompania.ToString
        End If

        If IDOrigen <> Nothing Then
            cad += " AND DI.IDOrigen = '" + IDOrigen.Replace("'", "''") + "'"
        End If

        If IDDestino <> Nothing Then
            ' In this half the destination filter applies to the distributed destination
            ' DDI.IDDestino, not to the document's DI.IDDestino.
            cad += " AND DDI.IDDestino = '" + IDDestino.Replace("'", "''") + "'"
        End If

        If IDProducto <> Nothing Then
            cad += " AND DetI.IDProducto = '" + IDProducto.Replace("'", "''") + "'"
        End If

        If FechaInicial <> Nothing Then
            cad += " AND TDetI.FechaHoraMin >= " + FormateaFecha(FechaInicial)
        End If

        If FechaFinal <> Nothing Then
            cad += " AND TDetI.FechaHoraMin < " + FormateaFecha(FechaFinal)
        End If

        If IDTipoProducto <> 0 Then
            cad += " AND P.IDTipoProducto = " + IDTipoProducto.ToString
        End If

        If IDDivisionProducto <> 0 Then
            cad += " AND P.IDDivisionProducto = " + IDDivisionProducto.ToString
        End If

        If IDGrupoProducto <> 0 Then
            cad += " AND P.IDGrupoProducto = " + IDGrupoProducto.ToString
        End If

        If IDFamiliaProducto <> 0 Then
            cad += " AND P.IDFamiliaProducto = " + IDFamiliaProducto.ToString
        End If

        If IDLineaVenta <> 0 Then
            cad += " AND P.IDLineaVenta = " + IDLineaVenta.ToString
        End If


        ' Crea relación para consulta de destinos.

        cad += _CreaAgrupadoDoctosDI(OpcionConsulta)

        Return cad

    End Function

    ''' <summary>
    ''' Assembles the full totals query. The detail SELECT is always produced. The distribution
    ''' SELECT is appended with UNION ALL for the two destination-grouped options, and for any other
    ''' option only when IDDestino is set. For example, SeleccionaTotalDoctosSFAgrupadoProducto
    ''' gives a single SELECT when IDDestino is empty and two when it is set.
    ''' </summary>
    Private Function _ControlaCreaCadenaTotalDoctosSF(ByVal OpcionConsulta As OpcionConsulta, cadOuter As String) As String

        Dim cad As String


        cad = _CreaCadenaTotalDoctosSF(OpcionConsulta, cadOuter)

        If OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino _
            Or OpcionConsulta = OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto Then

            cad += " UNION ALL "
            cad += _CreaCadenaTotalDoctosSFDI(OpcionConsulta, cadOuter)
        Else
            If IDDestino <> Nothing Then
                cad += " UNION ALL "
                cad += _CreaCadenaTotalDoctosSFDI(OpcionConsulta, cadOuter)
            End If
        End If

        ' ORDER BY is added once, after the union, so it sorts the combined rows. If either
        ' CampoOrdena or TipoOrdena is unset, the default document key is used. Otherwise the
        ' caller's field is passed through _CreaOrdenamiento.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) Then
            cad += " ORDER BY DI.IDDocumentoIngreso"
        Else
            cad += " ORDER BY " + _CreaOrdenamiento(CampoOrdena, TipoOrdena)
        End If

        Return cad
    End Function

    ''' <summary>
    ''' Turns a possibly qualified column name and a direction into ORDER BY text. Each
    ''' dot-separated part is trimmed, stripped of surrounding brackets, has any inner ] doubled and
    ''' is rewrapped in brackets. For example, campo " DI . [IDDocumentoIngreso]" with tipo "desc"
    ''' gives [DI].[IDDocumentoIngreso] DESC, and a part a]b becomes [a]]b]. Any tipo other than
    ''' DESC, ignoring case and spaces, gives ASC.
    ''' </summary>
    Private Function _CreaOrdenamiento(campo As String, tipo As String) As String
        Dim partes As String() = campo.Split("."c)
        For i As Integer = 0 To partes.Length - 1
            partes(i) = "[" + partes(i).Trim().Trim("["c, "]"c).Replace("]", "]]") + "]"
        Next
        Dim direccion As String = If(tipo.Trim().Equals("DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
        Return String.Join(".", partes) + " " + direccion
    End Function

    ''' <summary>
    ''' Returns the GROUP BY clause for the document-count options. The per-document option always
    ''' groups by all eight key columns. The origin, destination and distribution options do so only
    ''' when no date is set; with a date range they group by warehouse, company and the origin or
    ''' destination pair. Any other option returns Nothing.
    ''' </summary>
    Private Function _CreaAgrupadoCuentaDoctosAgrupado(OpcionConsulta As OpcionConsulta) As String

        Dim cad As String

        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDocto
                cad += " GROUP BY vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDocumentoIngreso, vDIAD.DocumentoReferencia,"
                cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino"

            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoOrigen
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    cad += " GROUP BY vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDocumentoIngreso, vDIAD.DocumentoReferencia,"
                    cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino"
                Else
                    cad += " GROUP BY vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDOrigen, vDIAD.NombreOrigen"
                End If

            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDestino
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    cad += " GROUP BY vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDocumentoIngreso, vDIAD.DocumentoReferencia,"
                    cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino"
                Else
                    cad += " GROUP BY vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDestino, vDIAD.NombreDestino"
                End If

            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDistribucionIngreso
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    cad += " GROUP BY vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDocumentoIngreso, vDIAD.DocumentoReferencia,"
                    cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino"
                Else
                    cad += " GROUP BY vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDestino, vDIAD.NombreDestino"
                End If

        End Select

        Return cad

    End Function

    ''' <summary>
    ''' Returns the FROM part, always ending in WHERE 1 = 1 so conditions can be appended with AND.
    ''' With a date range, every option reads a per-document view inner-joined to
    ''' fTransDetalleIngresoAgrupadoDocto on IDDocumentoIngreso. Only documents that the function
    ''' returns for the range are kept.
    ''' </summary>
    Private Function _CreaRelacionCuentaDoctosAgrupado(OpcionConsulta As OpcionConsulta) As String

        Dim cad As String

        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDocto
                ' Crea relación entre tablas para obtener los documentos de ingreso.
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    cad += " FROM vDoctoIngresoAgrupadoDocto AS vDIAD"
                    cad += " WHERE 1 = 1"
                Else
                    cad += " FROM vDoctoIngresoAgrupadoDocto vDIAD INNER JOIN fTransDetalleIngresoAgrupadoDocto("
                    cad += FormateaFecha(FechaInicial) + "," + FormateaFecha(FechaFinal) + ") AS fTDIA"
                    cad += " ON vDIAD.IDDocumentoIngreso = fTDIA.IDDocumentoIngreso WHERE 1 = 1"
                End If


            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoOrigen
                ' Crea relación entre tablas para obtener los documentos de ingreso.
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    ' Without dates, the origin-level view is used only when no destination filter
                    ' is set. With IDDestino set, the per-document view is read instead.
                    If IDDestino = Nothing Then
                        cad += " FROM vDoctoIngresoAgrupadoOrigen AS vDIAD"
                    Else
                        cad += " FROM vDoctoIngresoAgrupadoDocto AS vDIAD"
                    End If
                    cad += " WHERE 1 = 1"
                Else
                    cad += " FROM vDoctoIngresoAgrupadoDocto AS vDIAD INNER JOIN fTransDetalleIngresoAgrupadoDocto("
                    cad += FormateaFecha(FechaInicial) + "," + FormateaFecha(FechaFinal) + ") AS fTDIA"
                    cad += " ON vDIAD.IDDocumentoIngreso = fTDIA.IDDocumentoIngreso WHERE 1 = 1"

                End If


            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDestino

                ' Crea relación entre tablas para obtener los documentos de ingreso.
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    ' Same rule as the origin option: a destination filter switches from the
                    ' destination-level view to the per-document view.
                    If IDDestino = Nothing Then
                        cad += " FROM vDoctoIngresoAgrupadoDestino AS vDIAD"
                    Else
                        cad += " FROM vDoctoIngresoAgrupadoDocto AS vDIAD"
                    End If
                    cad += " WHERE 1 = 1"
                Else
                    cad += " FROM vDoctoIngresoAgrupadoDocto AS vDIAD INNER JOIN fTransDetalleIngresoAgrupadoDocto("
                    cad += FormateaFecha(FechaInicial) + "," + FormateaFecha(FechaFinal) + ") AS fTDIA"
                    cad += " ON vDIAD.IDDocumentoIngreso = fTDIA.IDDocumentoIngreso WHERE 1 = 1"
                End If

            ' The distribution option reads the DI variants of the views: the destination-level
            ' one without dates and the per-document one with dates.
            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDistribucionIngreso
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    cad += " FROM vDoctoIngresoAgrupadoDestinoDI AS vDIAD"
                    cad += " WHERE 1 = 1"
                Else
                    cad += " FROM vDoctoIngresoAgrupadoDoctoDI AS vDIAD INNER JOIN fTransDetalleIngresoAgrupadoDocto("
                    cad += FormateaFecha(FechaInicial) + "," + FormateaFecha(FechaFinal) + ") AS fTDIA"
                    cad += " ON vDIAD.IDDocumentoIngreso = fTDIA.IDDocumentoIngreso WHERE 1 = 1"
                End If

        End Select
        Return cad

    End Function

    ''' <summary>
    ''' Returns the SELECT list: eight key columns plus sums of TotalDocumentos, PorRecibir,
    ''' RecibidoParcial and Recibido. Column names and order are the same in every branch, so each
    ''' option and date state yields one result layout. The non-null key columns here are exactly
    ''' those grouped by _CreaAgrupadoCuentaDoctosAgrupado for the same state.
    ''' </summary>
    Private Function _CreaProyeccionCuentaDoctosAgrupado(OpcionConsulta As OpcionConsulta) As String

        Dim cad As String

        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDocto
                ' Crea proyección para la consulta.
                cad += " SELECT vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDocumentoIngreso, vDIAD.DocumentoReferencia,"
                cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino,"
                cad += " SUM(vDIAD.TotalDocumentos) AS TotalDocumentos, SUM(vDIAD.PorRecibir) AS PorRecibir,"
                cad += " SUM(vDIAD.RecibidoParcial) AS RecibidoParcial, SUM(vDIAD.Recibido) AS Recibido"

            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoOrigen
                ' Crea proyección para la consulta.
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    cad += " SELECT vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDocumentoIngreso, vDIAD.DocumentoReferencia,"
                    cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino,"
                    cad += " SUM(vDIAD.TotalDocumentos) AS TotalDocumentos, SUM(vDIAD.PorRecibir) AS PorRecibir,"
                    cad += " SUM(vDIAD.RecibidoParcial) AS RecibidoParcial, SUM(vDIAD.Recibido) AS Recibido"
                Else
                    ' With a date range, NULL literals fill the document and destination columns
                    ' while grouping collapses to one row per warehouse, company and origin. For
                    ' example, three documents from one origin within the range sum into a single
                    ' row whose IDDocumentoIngreso is NULL.
                    cad += " SELECT vDIAD.IDBodega, vDIAD.IDCompania, NULL IDDocumentoIngreso, NULL DocumentoReferencia,"
                    cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, NULL IDDestino, NULL NombreDestino,"
                    cad += " SUM(vDIAD.TotalDocumentos) AS TotalDocumentos, SUM(vDIAD.PorRecibir) AS PorRecibir,"
                    cad += " SUM(vDIAD.RecibidoParcial) AS RecibidoParcial, SUM(vDIAD.Recibido) AS Recibido"
                End If

            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDestino
                ' Crea proyección para la consulta.
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    cad += " SELECT vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDocumentoIngreso, vDIAD.DocumentoReferencia,"
                    cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino,"
                    cad += " SUM(vDIAD.TotalDocumentos) AS TotalDocumentos, SUM(vDIAD.PorRecibir) AS PorRecibir,"
                    cad += " SUM(vDIAD.RecibidoParcial) AS RecibidoParcial, SUM(vDIAD.Recibido) AS Recibido"
                Else
                    ' With a date range, the destination option keeps only the destination pair
                    ' and sets the document and origin columns to NULL. The grouping is one row
                    ' per warehouse, company and destination.
                    cad += " SELECT vDIAD.IDBodega, vDIAD.IDCompania, NULL IDDocumentoIngreso, NULL DocumentoReferencia,"
                    cad += " NULL IDOrigen, NULL NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino,"
                    cad += " SUM(vDIAD.TotalDocumentos) AS TotalDocumentos, SUM(vDIAD.PorRecibir) AS PorRecibir,"
                    cad += " SUM(vDIAD.RecibidoParcial) AS RecibidoParcial, SUM(vDIAD.Recibido) AS Recibido"
                End If

            Case OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDistribucionIngreso
                ' Crea proyección para la consulta.
                If FechaInicial = Nothing And FechaFinal = Nothing Then
                    cad += " SELECT vDIAD.IDBodega, vDIAD.IDCompania, vDIAD.IDDocumentoIngreso, vDIAD.DocumentoReferencia,"
                    cad += " vDIAD.IDOrigen, vDIAD.NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino,"
                    cad += " SUM(vDIAD.TotalDocumentos) AS TotalDocumentos, SUM(vDIAD.PorRecibir) AS PorRecibir,"
                    cad += " SUM(vDIAD.RecibidoParcial) AS RecibidoParcial, SUM(vDIAD.Recibido) AS Recibido"
                Else
                    ' The distribution option collapses the same way as the destination option,
                    ' sums taken from the DI per-document view.
                    cad += " SELECT vDIAD.IDBodega, vDIAD.IDCompania, NULL IDDocumentoIngreso, NULL DocumentoReferencia,"
                    cad += " NULL IDOrigen, NULL NombreOrigen, vDIAD.IDDestino, vDIAD.NombreDestino,"
                    cad += " SUM(vDIAD.TotalDocumentos) AS TotalDocumentos, SUM(vDIAD.PorRecibir) AS PorRecibir,"
                    cad += " SUM(vDIAD.RecibidoParcial) AS RecibidoParcial, SUM(vDIAD.Recibido) AS Recibido"
                End If

        End Select

        Return cad

    End Function


End Class
