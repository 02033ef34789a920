' Builds the packing list of one shipment as a Letter-size PDF by placing every string at absolute
' coordinates on the writer's direct content. ListaEmpaque loads the rows, starts a page whenever
' the next row would fall past the bottom margin, and calls EncabezadoListaEmpaque to draw the
' heading, which returns the offset where rows begin. The shared variable intPosY is a distance
' from the top of the page; each call turns it into a PDF y as page height minus intPosY. A text
' block must be open (BeginText) while text is drawn and must be closed (EndText) before NewPage
' or Close.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO
Partial Public Class ReportePDF_Class

#Region "Lista de empaque"
    ''' <summary>
    ''' Writes the packing list of the shipment (ObtieneDatosListaEmpaque: one row per package label,
    ''' product and detail line) to ArchivoPDF, replacing any existing file. Called by
    ''' ImpresionEmpaquePDF. On failure it removes the partial file and throws with a wrapped message.
    ''' </summary>
    Public Sub ListaEmpaque(ByRef IDEmbarque As String, ByRef ArchivoPDF As String)
        ' Zero margins are enough here, because every string is positioned explicitly rather than
        ' flowed into the document.
        Dim oDocumento As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim oPDFWriter As PdfWriter
        Dim oContent As PdfContentByte
        Dim oFuente As BaseFont
        Dim oFuenteB As BaseFont
        Dim dtLista As DataTable
        Dim intPosY As Integer
        ' Quantity is added once per row; weight only once per package label.
        Dim dblCantidadT As Double = 0.0
        Dim dblPesoT As Double = 0.0
        ' Holds the last label printed, so that a change of label triggers the package columns.
        Dim strEtiqueta As String = vbNullString
        ' iTextSharp.LGPLv2.Core leaves the output stream open when the document closes.
        Dim oArchivo As FileStream = Nothing
        Try
            dtLista = ObtieneDatosListaEmpaque(IDEmbarque).Tables(0)

            ' With no rows, nothing is written and any existing file at ArchivoPDF is left as it
            ' was.
            If (dtLista.Rows.Count > 0) Then
                If File.Exists(ArchivoPDF) Then File.Delete(ArchivoPDF)

                ' FileShare.None keeps other processes from opening the file while it is being
                ' written.
                oArchivo = New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None)
                oPDFWriter = PdfWriter.GetInstance(oDocumento, oArchivo)
                oDocumento.Open()
                oContent = oPDFWriter.DirectContent
                ' The bold font is used for the heading and the totals; the regular one is used
                ' for rows at size 8.
                oFuenteB = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                oFuente = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                oContent.SetColorFill(BaseColor.BLACK)

                ' Starting at the full page height makes the first pass draw the heading without
                ' ending a page: 792 > 752 is true, while 792 < 792 is false.
                intPosY = PageSize.LETTER.Height
                For Each dataRow As DataRow In dtLista.Rows
                    ' A new page (with the heading) when the next row would pass the bottom margin.
                    If intPosY > PageSize.LETTER.Height - 40 Then
                        ' This is only true after a page already has rows; the open text block is
                        ' closed before NewPage.
                        If intPosY < PageSize.LETTER.Height Then
                            oContent.EndText()
                            oDocumento.NewPage()
                        End If
                        oContent.BeginText()
                        ' Every page takes its heading from the first row, so all pages show the
                        ' same company, warehouse and destination.
                        intPosY = EncabezadoListaEmpaque(oContent, oFuenteB, dtLista.Rows(0), IDEmbarque)
                        ' The heading leaves the bold font selected, so rows switch back to the
                        ' regular font.
                        oContent.SetFontAndSize(oFuente, 8)
                    End If

                    ' Label, box and weight are printed once per package; its product lines follow.
                    If dataRow.Item("EtiquetaEmpaque") & "" <> strEtiqueta Then
                        strEtiqueta = dataRow.Item("EtiquetaEmpaque") & ""
                        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, strEtiqueta, 30, PageSize.LETTER.Height - intPosY, 0)
                        oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, dataRow.Item("NumeroCaja") & "", 160, PageSize.LETTER.Height - intPosY, 0)
                        oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, dataRow.Item("Peso") & "", 560, PageSize.LETTER.Height - intPosY, 0)
                        ' Val reads the leading number and gives 0 for non-numeric text, so
                        ' "12.5kg" adds 12.5.
                        dblPesoT += Val(dataRow.Item("Peso") & "")
                    End If
                    oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dataRow.Item("IDDocumentoSalida") & "", 170, PageSize.LETTER.Height - intPosY, 0)
                    oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dataRow.Item("EAN13") & "", 250, PageSize.LETTER.Height - intPosY, 0)
                    oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(dataRow.Item("Titulo") & " " & dataRow.Item("Autor"), 1, 40)), 320, PageSize.LETTER.Height - intPosY, 0)
                    oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dataRow.Item("NombreContenedor") & "", 470, PageSize.LETTER.Height - intPosY, 0)
                    ' CDbl throws on a null quantity, which sends the whole report to the Catch
                    ' block.
                    oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CDbl(dataRow.Item("CantidadSurtida")).ToString, 520, PageSize.LETTER.Height - intPosY, 0)
                    dblCantidadT += CDbl(dataRow.Item("CantidadSurtida"))
                    ' Rows are 10 points apart. From 160 the rows at 160 through 750 fit (60
                    ' rows); at 760 a new page starts.
                    intPosY = intPosY + 10
                Next

                intPosY = intPosY + 10
                oContent.SetFontAndSize(oFuenteB, 9)
                ' The totals use the same x positions as their columns: 520 for quantity and 560
                ' for weight.
                oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "TOTALES ", 320, PageSize.LETTER.Height - intPosY, 0)
                oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, dblCantidadT.ToString, 520, PageSize.LETTER.Height - intPosY, 0)
                oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, dblPesoT.ToString, 560, PageSize.LETTER.Height - intPosY, 0)
                intPosY = intPosY + 20
                oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "OBSERVACION: " & UCase(Mid(dtLista.Rows(0).Item("Observacion") & "", 1, 100)), 30, PageSize.LETTER.Height - intPosY, 0)

                oContent.EndText()
                oPDFWriter.Flush()
                ' Close finishes the PDF; the stream itself is released in Finally.
                oDocumento.Close()
            End If

        Catch ex As Exception
            If File.Exists(ArchivoPDF) Then
                CierraDocumento(oDocumento, oContent)
                ' The stream is released before File.Delete, because the file cannot be deleted
                ' while this process holds it open with FileShare.None.
                If oArchivo IsNot Nothing Then oArchivo.Dispose()
                File.Delete(ArchivoPDF)
            End If
            ' Only the message text of the original exception is kept; the exception is not
            ' attached as InnerException.
            Throw New Exception("Error al generar archivo PDF (" + ex.Message + ")")
        Finally
            If oArchivo IsNot Nothing Then oArchivo.Dispose()
            oContent = Nothing
            oPDFWriter = Nothing
            oDocumento = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes the company, warehouse, shipment and destination heading and the column names; returns
    ''' the offset from the top of the page where the first row goes.
    ''' </summary>
    Private Function EncabezadoListaEmpaque(ByVal oContent As PdfContentByte, ByVal oFuente As BaseFont, ByVal Fila As DataRow, ByVal IDEmbarque As String) As Integer
        oContent.SetFontAndSize(oFuente, 12)
        ' 306 is half of the 612-point Letter width, which centres the title.
        oContent.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "LISTA DE EMPAQUE", 306, PageSize.LETTER.Height - 40, 0)
        oContent.SetFontAndSize(oFuente, 9)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Fila.Item("CompaniaRazonSocial") & ""), 30, PageSize.LETTER.Height - 60, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Fila.Item("BodegaNombre") & " " & Fila.Item("BodegaCalleNumero") & " " & Fila.Item("BodegaColoniaPoblacion")), 30, PageSize.LETTER.Height - 70, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "EMBARQUE: " & IDEmbarque, 30, PageSize.LETTER.Height - 90, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "FECHA: " & Fila.Item("FechaHora"), 560, PageSize.LETTER.Height - 90, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Fila.Item("DestinoNombre") & ""), 30, PageSize.LETTER.Height - 105, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Fila.Item("DestinoCallenumero") & " " & Fila.Item("DestinoColoniaPoblacion")), 30, PageSize.LETTER.Height - 115, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Fila.Item("DestinoDelegacionMunicipio") & " " & Fila.Item("DestinoEstadoFederativo") & " " & Fila.Item("DestinoCodigoPostal")), 30, PageSize.LETTER.Height - 125, 0)

        ' The column names sit 145 below the top, at the same x positions and alignments that
        ' ListaEmpaque uses for its row values.
        oContent.SetFontAndSize(oFuente, 8)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "ETIQUETA", 30, PageSize.LETTER.Height - 145, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "CAJAS", 160, PageSize.LETTER.Height - 145, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DOCUMENTO", 170, PageSize.LETTER.Height - 145, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "EAN13", 250, PageSize.LETTER.Height - 145, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "TITULO - AUTOR", 320, PageSize.LETTER.Height - 145, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "CONTENEDOR", 470, PageSize.LETTER.Height - 145, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "CANT", 520, PageSize.LETTER.Height - 145, 0)
        oContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "PESO", 560, PageSize.LETTER.Height - 145, 0)
        ' The first row goes 15 points below the column names.
        Return 160
    End Function
#End Region

End Class
