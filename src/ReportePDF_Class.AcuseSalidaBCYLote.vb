' Builds shipment exit receipts as letter-size PDF files with iTextSharp, drawing every string at
' fixed coordinates on the writer's direct content. Each public method loads rows for one
' shipment, writes a header from the first row, writes one line per row with running totals, and
' then writes an observation block from the last row. AcuseSalidaBC fits everything on one page
' and rethrows failures as a new exception. AcuseSalidaBCLote adds a warehouse header, a lot
' column and page breaks, and reports failures through _Err and _ErrorStr instead. Both methods
' delete a partial file on failure and close the stream in Finally.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO
Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class

#Region "Acuse Salida B2C"
    ''' <summary>
    ''' Writes a single-page receipt for IDEmbarque to the path ArchivoPDF. When the query returns
    ''' no rows, no file is created and any file already at that path stays untouched.
    ''' </summary>
    Public Sub AcuseSalidaBC(ByRef IDEmbarque As String, ByRef ArchivoPDF As String)

        ' Zero margins, so the x and y values below are absolute points on an 8.5 by 11 inch page
        ' (612 by 792 points).
        Dim oDocumento As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim oPDFWriter As PdfWriter
        Dim oArchivo As FileStream = Nothing
        Dim oContent As PdfContentByte
        Dim oFuente As BaseFont

        ' Distance from the top edge of the first item line; each y is drawn at LETTER.Height -
        ' intPosY, so 240 gives y = 552.
        Dim intPosY As Integer = 240
        Dim intNoItem As Integer = 1
        ' intPesoV accumulates the Detalle column as whole numbers, and intPesoT accumulates
        ' Cantidad as doubles; both are printed on the TOTALES line.
        Dim intPesoV As Integer = 0
        Dim intPesoT As Double = 0.0
        Dim dtAcuse As DataTable
        Dim iContArray As Integer = 0
        Try

            ' Only the first table of the returned DataSet is used. Its first row supplies the
            ' header, and its last row supplies the observation.
            dtAcuse = ObtieneDatosAcuseSalida(IDEmbarque).Tables(0)

            If (dtAcuse.Rows.Count > 0) Then
                ' The old file is removed up front because the stream below opens with
                ' FileShare.None and the file is rebuilt from scratch.
                If File.Exists(ArchivoPDF) Then File.Delete(ArchivoPDF)

                oArchivo = New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None)
                ' The writer must be bound to the document before Open; DirectContent is only read
                ' after Open.
                oPDFWriter = PdfWriter.GetInstance(oDocumento, oArchivo)
                oDocumento.Open()
                oContent = oPDFWriter.DirectContent

                oDocumento.NewPage()
                ' All drawing happens inside one BeginText/EndText block, so text operators such
                ' as SetFontAndSize and ShowTextAligned are valid until EndText.
                oContent.BeginText()

                '****************************************
                'ENCABEZADO
                '****************************************
                oFuente = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                ' The first argument of ShowTextAligned is the alignment: 0 left, 1 centre, 2
                ' right at the given x.
                oContent.SetColorFill(BaseColor.BLACK)
                oContent.SetFontAndSize(oFuente, 10)

                'IDEmbarque
                oContent.ShowTextAligned(1, "EMBARQUE: " & IDEmbarque, 325, PageSize.LETTER.Height - 160, 0)
                'Fecha
                oContent.ShowTextAligned(2, "FECHA: " & dtAcuse.Rows(iContArray).Item("Fecha"), 550, PageSize.LETTER.Height - 160, 0)

                oContent.SetColorFill(BaseColor.GRAY)
                ' The fill colour that applies to the text below is black, because it is set last.
                oContent.SetColorFill(BaseColor.BLACK)

                oContent.SetFontAndSize(oFuente, 9)
                'Direccion del cliente
                oContent.ShowTextAligned(0, UCase(dtAcuse.Rows(iContArray).Item("Destino")), 40, PageSize.LETTER.Height - 170, 0)
                ' Address lines are stacked 10 points apart under the client name, starting 170
                ' points from the top.
                oContent.ShowTextAligned(0, UCase(dtAcuse.Rows(iContArray).Item("CalleNumeroD")), 40, PageSize.LETTER.Height - 180, 0)
                oContent.ShowTextAligned(0, UCase(dtAcuse.Rows(iContArray).Item("DelegacionMunicipioD")), 40, PageSize.LETTER.Height - 190, 0)

                'Nombre de columnas
                ''*************
                oContent.SetFontAndSize(oFuente, 8)
                ' Column labels sit 30 points above the first item line; right-aligned labels
                ' share their x with the right-aligned values in the loop.
                oContent.ShowTextAligned(0, "TRANSFERENCIA ", 30, PageSize.LETTER.Height - 210, 0)
                oContent.ShowTextAligned(0, "TEMP: ", 100, PageSize.LETTER.Height - 210, 0)
                oContent.ShowTextAligned(0, "SKU - DESCRIPCIÓN", 160, PageSize.LETTER.Height - 210, 0)

                oContent.ShowTextAligned(2, "CANT ", 430, PageSize.LETTER.Height - 210, 0)
                oContent.ShowTextAligned(2, "UNIDAD ", 470, PageSize.LETTER.Height - 210, 0)
                oContent.ShowTextAligned(2, "PESO ", 515, PageSize.LETTER.Height - 210, 0)
                oContent.ShowTextAligned(2, "TOTAL ", 560, PageSize.LETTER.Height - 210, 0)

                oFuente = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                oContent.SetColorFill(BaseColor.BLACK)
                oContent.SetFontAndSize(oFuente, 9)

                ' Rows are read by the index iContArray, which advances once per pass, so it
                ' always points at the row being enumerated.
                For Each dataRow As DataRow In dtAcuse.Rows
                    oContent.ShowTextAligned(0, dtAcuse.Rows(iContArray).Item("IDDocumentoIngreso"), 30, PageSize.LETTER.Height - intPosY, 0) 'No.Item
                    oContent.ShowTextAligned(0, dtAcuse.Rows(iContArray).Item("Temperatura"), 100, PageSize.LETTER.Height - intPosY, 0) 'Temperatura
                    oContent.ShowTextAligned(0, dtAcuse.Rows(iContArray).Item("Producto"), 160, PageSize.LETTER.Height - intPosY, 0) 'Producto
                    oContent.ShowTextAligned(2, dtAcuse.Rows(iContArray).Item("Detalle"), 430, PageSize.LETTER.Height - intPosY, 0) 'Detalle
                    oContent.ShowTextAligned(2, dtAcuse.Rows(iContArray).Item("IDUnidadMedidaIngreso"), 470, PageSize.LETTER.Height - intPosY, 0) 'Unidad medida
                    ' The PESO column shows CantidadSurtida and the TOTAL column shows Cantidad,
                    ' both converted to Double before printing.
                    oContent.ShowTextAligned(2, CDbl(dtAcuse.Rows(iContArray).Item("CantidadSurtida")).ToString, 515, PageSize.LETTER.Height - intPosY, 0) 'Peso
                    oContent.ShowTextAligned(2, CDbl(dtAcuse.Rows(iContArray).Item("Cantidad")).ToString, 560, PageSize.LETTER.Height - intPosY, 0) 'Total

                    ' CInt rounds fractional values to the nearest integer, with halves going to
                    ' the even number, so 2.5 adds 2 and 3.5 adds 4.
                    intPesoV += CInt(dtAcuse.Rows(iContArray).Item("Detalle"))
                    intPesoT += CDbl(dtAcuse.Rows(iContArray).Item("Cantidad"))

                    iContArray = iContArray + 1
                    ' Lines are 10 points apart with no page break, so row n (from 0) lands at y =
                    ' 792 - (240 + 10n).
                    intPosY = intPosY + 10
                Next

                ' After the loop iContArray equals Rows.Count, so subtracting one points it at the
                ' last row for the observation text.
                iContArray = iContArray - 1
                ' Leaves one blank line between the last item and the totals line.
                intPosY = intPosY + 10
                'FOOTER
                oFuente = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                oContent.SetFontAndSize(oFuente, 9)

                oContent.ShowTextAligned(0, "TOTALES ", 300, PageSize.LETTER.Height - intPosY, 0)

                ' The quantity total is right-aligned at 430 to sit under CANT, and the Cantidad
                ' total at 560 to sit under TOTAL.
                oContent.ShowTextAligned(2, intPesoV.ToString, 430, PageSize.LETTER.Height - intPosY, 0)
                oContent.ShowTextAligned(2, intPesoT.ToString, 560, PageSize.LETTER.Height - intPosY, 0)

                intPosY = intPosY + 20

                ' The label sits 20 points below the totals, and the observation text starts 10
                ' points below the label.
                oContent.ShowTextAligned(0, "OBSERVACION: ", 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10

                oContent.SetFontAndSize(oFuente, 9)

                ' The observation is cut into seven 100-character slices, covering characters 1 to
                ' 700; Mid returns an empty string when the start is past the end, so short text
                ' leaves blank lines.
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 1, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 101, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 201, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 301, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 401, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 501, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 601, 100)), 30, PageSize.LETTER.Height - intPosY, 0)


                oContent.SetColorFill(BaseColor.GRAY)

                ' EndText closes the text block before the document is closed.
                oContent.EndText()

                ' Flush pushes buffered content to the writer, and Close on the document finishes
                ' the PDF and writes its trailer.
                oPDFWriter.Flush()
                oDocumento.Close()
            End If

        Catch ex As Exception
            ' Close and the stream's own Close release the file so the partial file can be deleted. A file already at
            ' this path is also removed when the failure happens before writing starts, as in
            ' ObtieneDatosAcuseSalida.
            If File.Exists(ArchivoPDF) Then
                ' CierraDocumento receives both the document and the content byte so the open text
                ' block and document can be ended before the file is deleted.
                CierraDocumento(oDocumento, oContent)
                If oArchivo IsNot Nothing Then oArchivo.Close()

                File.Delete(ArchivoPDF)
            End If
            ' Callers get a new exception whose message wraps the original one; the original is
            ' not attached as the inner exception.
            Throw New Exception("Error al generar archivo PDF (" + ex.Message + ")")
        Finally
            ' The PDF library leaves the file stream open on Close, so the file is released here.
            If oArchivo IsNot Nothing Then oArchivo.Close()
            ' Releasing the references lets the document objects be collected, whether or not the
            ' method failed.
            oContent = Nothing
            oPDFWriter = Nothing
            oDocumento = Nothing
        End Try
    End Sub
#End Region

#Region "AcuseSalidaBCLote"
    ''' <summary>
    ''' Writes the receipt with warehouse header, lots and paging. Failures set _Err and _ErrorStr
    ''' instead of throwing, and remove the partial file.
    ''' </summary>
    Public Sub AcuseSalidaBCLote(ByRef IDEmbarque As String, ByRef ArchivoPDF As String)
        ' Same setup as AcuseSalidaBC: a zero-margin letter page with absolute coordinates.
        Dim oDocumento As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim oPDFWriter As PdfWriter
        Dim oArchivo As FileStream = Nothing
        Dim oContent As PdfContentByte
        Dim oFuente As BaseFont
        ' Item lines on page 1 start 160 points from the top, because the header here is shorter
        ' than in AcuseSalidaBC.
        Dim intPosY As Integer = 160
        Dim intPesoT As Double = 0.0
        Dim iPag As Integer = 1
        Dim dtAcuse As DataTable
        Dim iContArray As Integer = 0
        ' vNumLineasDoc is the number of item lines on page 1; later pages hold 67 lines, as set
        ' by the page-break test.
        Dim vNumLineasDoc As Int32 = 55
        Dim vLineasEstaPag As Int32

        Try

            ' The lot query must return the warehouse columns (Bodega, CalleNumeroB,
            ' DelegacionMunicipioB) and Lote, in addition to the columns used by AcuseSalidaBC.
            dtAcuse = ObtieneDatosAcuseSalidaLote(IDEmbarque).Tables(0)

            ' An empty result writes nothing and leaves any existing file in place, as in
            ' AcuseSalidaBC.
            If (dtAcuse.Rows.Count > 0) Then
                If File.Exists(ArchivoPDF) Then File.Delete(ArchivoPDF)

                oArchivo = New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None)
                oPDFWriter = PdfWriter.GetInstance(oDocumento, oArchivo)
                oDocumento.Open()
                oContent = oPDFWriter.DirectContent

                oDocumento.NewPage()
                oContent.BeginText()

                '****************************************
                'ENCABEZADO
                '****************************************
                oFuente = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                oContent.SetColorFill(BaseColor.BLACK)
                ' The warehouse name is centred at half the page width, 306 points, 40 points
                ' below the top.
                oContent.SetFontAndSize(oFuente, 11)

                'Bodega
                oContent.ShowTextAligned(1, dtAcuse.Rows(iContArray).Item("Bodega"), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 40, 0)
                'Direccion Bodega
                oFuente = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                oContent.SetFontAndSize(oFuente, 9)
                ' The street and municipality are joined with a space into one centred line.
                oContent.ShowTextAligned(1, dtAcuse.Rows(iContArray).Item("CalleNumeroB") + " " + dtAcuse.Rows(iContArray).Item("DelegacionMunicipioB"), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 50, 0)
                'IDEmbarque
                oContent.ShowTextAligned(1, "EMBARQUE: " & IDEmbarque, PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 60, 0)
                'Fecha
                oFuente = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                oContent.SetFontAndSize(oFuente, 9)
                ' The date is right-aligned at 550, 80 points from the top, using the first row's
                ' Fecha.
                oContent.ShowTextAligned(2, "FECHA: " & dtAcuse.Rows(iContArray).Item("Fecha"), 550, PageSize.LETTER.Height - 80, 0)

                oContent.SetColorFill(BaseColor.BLACK)
                '*****************

                oContent.SetFontAndSize(oFuente, 9)
                'Direccion del cliente
                oContent.ShowTextAligned(0, UCase(dtAcuse.Rows(iContArray).Item("Destino")), 40, PageSize.LETTER.Height - 90, 0)
                ' The client address occupies y offsets 90 to 110, which is above the column
                ' labels at 130 and 140.
                oContent.ShowTextAligned(0, UCase(dtAcuse.Rows(iContArray).Item("CalleNumeroD")), 40, PageSize.LETTER.Height - 100, 0)
                oContent.ShowTextAligned(0, UCase(dtAcuse.Rows(iContArray).Item("DelegacionMunicipioD")), 40, PageSize.LETTER.Height - 110, 0)

                'Nombre de columnas
                ''*************
                oContent.SetFontAndSize(oFuente, 8)
                ' The first column's label is split over two lines, 130 and 140 points from the
                ' top; all the other labels share the 140 line.
                oContent.ShowTextAligned(0, "DOCUMENTO", 30, PageSize.LETTER.Height - 130, 0)
                oContent.ShowTextAligned(0, "SALIDA: ", 30, PageSize.LETTER.Height - 140, 0)
                oContent.ShowTextAligned(0, "DET", 110, PageSize.LETTER.Height - 140, 0)
                oContent.ShowTextAligned(0, "PRODUCTO ", 130, PageSize.LETTER.Height - 140, 0)

                oContent.ShowTextAligned(2, "UNIDAD ", 430, PageSize.LETTER.Height - 140, 0)
                oContent.ShowTextAligned(0, "Lote ", 440, PageSize.LETTER.Height - 140, 0)
                oContent.ShowTextAligned(2, "TOTAL ", 560, PageSize.LETTER.Height - 140, 0)

                oFuente = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                oContent.SetColorFill(BaseColor.BLACK)
                oContent.SetFontAndSize(oFuente, 9)

                ' Rows are addressed through iContArray, as in AcuseSalidaBC.
                For Each dataRow As DataRow In dtAcuse.Rows
                    oContent.ShowTextAligned(0, dtAcuse.Rows(iContArray).Item("IDDocumentoSalida"), 30, PageSize.LETTER.Height - intPosY, 0)
                    oContent.ShowTextAligned(0, dtAcuse.Rows(iContArray).Item("IDDetalleSalida"), 110, PageSize.LETTER.Height - intPosY, 0)
                    oContent.ShowTextAligned(0, dtAcuse.Rows(iContArray).Item("Producto"), 130, PageSize.LETTER.Height - intPosY, 0) 'Producto
                    oContent.ShowTextAligned(2, dtAcuse.Rows(iContArray).Item("IDUnidadMedidaIngreso"), 430, PageSize.LETTER.Height - intPosY, 0) 'Unidad de Medida
                    ' ToString is used for Lote so that a non-string value still prints.
                    oContent.ShowTextAligned(0, dtAcuse.Rows(iContArray).Item("Lote").ToString(), 440, PageSize.LETTER.Height - intPosY, 0) 'Numero de Lote
                    ' The quantity is formatted with thousands separators and two decimals, so
                    ' 1234.5 prints as 1,234.50, using the current culture's separators.
                    oContent.ShowTextAligned(2, Format(CDbl(dtAcuse.Rows(iContArray).Item("Cantidad")), "###,##0.00").ToString, 560, PageSize.LETTER.Height - intPosY, 0) 'Cantidad
                    intPesoT += CDbl(dtAcuse.Rows(iContArray).Item("Cantidad"))

                    ' iContArray now counts the rows drawn. The test below breaks after row 55 on
                    ' page 1 (55 Mod 55 = 0 with iPag = 1), then after every 67 rows, at 122, 189
                    ' and so on, because (iContArray - 55) Mod 67 = 0. Before row 55 that
                    ' difference stays between -54 and -1, so the second test cannot fire.
                    iContArray = iContArray + 1
                    intPosY = intPosY + 10

                    'Al llenarse la hoja se inicia una nueva pagina y se vuelve a generar el encabezado de columnas
                    If (iContArray Mod vNumLineasDoc = 0 And iPag = 1) Or (iContArray - vNumLineasDoc) Mod 67 = 0 Then
                        ' Continuation pages start items 60 points from the top, so 67 lines run
                        ' from y = 732 down to y = 72.
                        intPosY = 60
                        ' The text block is ended before NewPage and reopened afterwards, because
                        ' a text block cannot span pages.
                        oContent.EndText()
                        oDocumento.NewPage()

                        oContent.BeginText()
                        'Incrementamos el numero de página
                        iPag = iPag + 1
                        'Numero de Página --*****************
                        oFuente = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                        oContent.SetColorFill(BaseColor.BLACK)
                        oContent.SetFontAndSize(oFuente, 8)
                        ' The page number is right-aligned at the top corner; page 1 has no
                        ' number.
                        oContent.ShowTextAligned(2, "Pag. " & iPag.ToString, 560, PageSize.LETTER.Height - 20, 0)


                        'Nombre de columnas
                        ''*************
                        oFuente = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                        oContent.SetFontAndSize(oFuente, 8)
                        ' Column labels are redrawn at 30 and 40 points from the top, above the
                        ' first item line at 60.
                        oContent.ShowTextAligned(0, "DOCUMENTO", 30, PageSize.LETTER.Height - 30, 0)
                        oContent.ShowTextAligned(0, "SALIDA: ", 30, PageSize.LETTER.Height - 40, 0)
                        oContent.ShowTextAligned(0, "DET", 110, PageSize.LETTER.Height - 40, 0)
                        oContent.ShowTextAligned(0, "PRODUCTO ", 130, PageSize.LETTER.Height - 40, 0)

                        oContent.ShowTextAligned(2, "UNIDAD ", 430, PageSize.LETTER.Height - 40, 0)
                        oContent.ShowTextAligned(0, "Lote ", 440, PageSize.LETTER.Height - 40, 0)
                        oContent.ShowTextAligned(2, "TOTAL ", 560, PageSize.LETTER.Height - 40, 0)

                        oFuente = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                        oContent.SetColorFill(BaseColor.BLACK)
                        oContent.SetFontAndSize(oFuente, 9)
                    End If

                Next

                ' The grand total has no label and is printed on the line after the last item,
                ' under TOTAL. When the last row fills a page exactly, it lands at the top of the
                ' new page.
                oContent.ShowTextAligned(2, Format(CDbl(intPesoT), "###,##0.00").ToString, 560, PageSize.LETTER.Height - intPosY, 0)


                ' The loop leaves iContArray equal to Rows.Count, so subtracting one points it at
                ' the last row for the observation.
                iContArray = iContArray - 1
                intPosY = intPosY + 10
                'FOOTER
                oFuente = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                oContent.SetFontAndSize(oFuente, 9)
                ' Together with the previous increment, this puts the observation label 20 points
                ' below the total line.
                intPosY = intPosY + 10

                oContent.ShowTextAligned(0, "OBSERVACION: ", 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10

                ' Seven 100-character slices of Observacion are drawn, as in AcuseSalidaBC; there
                ' is no page-break check here, so the block is drawn wherever the item lines
                ' ended.
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 1, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 101, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 201, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 301, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 401, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 501, 100)), 30, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 10
                oContent.ShowTextAligned(0, UCase(Mid(dtAcuse.Rows(iContArray).Item("Observacion"), 601, 100)), 30, PageSize.LETTER.Height - intPosY, 0)

                oContent.SetColorFill(BaseColor.GRAY)

                ' The text block is closed before the document is flushed and closed.
                oContent.EndText()

                oPDFWriter.Flush()
                oDocumento.Close()
            End If

        Catch ex As Exception
            ' Errors are recorded in _Err and _ErrorStr and not rethrown, so callers must check
            ' _Err after the call.
            _Err = True
            _ErrorStr = ex.Message
            ' The document is closed before the stream so its pending output does not keep the
            ' file in use when it is deleted.
            CierraDocumento(oDocumento, oContent)
            ' The partial file is released before it is deleted.
            If oArchivo IsNot Nothing Then
                oArchivo.Close()
                ' Deletion depends only on the stream having been opened; a failure during the
                ' query leaves any existing file in place.
                File.Delete(ArchivoPDF)
            End If
        Finally
            ' The PDF library leaves the file stream open on Close, so the file is released here.
            If oArchivo IsNot Nothing Then oArchivo.Close()
            ' The references are cleared on both the success path and the error path.
            oContent = Nothing
            oPDFWriter = Nothing
            oDocumento = Nothing
        End Try
    End Sub
#End Region

End Class
