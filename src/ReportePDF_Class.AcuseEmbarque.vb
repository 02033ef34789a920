' Builds a shipment acknowledgement PDF on a Letter page from the rows that
' DetalleSalida_Class.SeleccionaBuscaEmbarque returns for the given shipment, shipment detail and
' outgoing document. It draws a header with the company, shipment, destination and date, then
' column titles, then one text line per row, and starts a new page when the running vertical
' offset reaches its limit. When the query returns no rows, no file is written. On failure the
' partial file is removed and the error is rethrown; the Finally block always closes the document
' and the file stream.
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.IO
Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class


    'Acuse de embarque
    Public Sub AcuseEmbarque(ByVal _IDDocumentoSalida As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal _IDBodega As Long, ByVal _Destino As String, ByVal _NombreCompania As String, ByVal _Sufijo As String)

        Dim elDocumento As iTextSharp.text.Document = New iTextSharp.text.Document(iTextSharp.text.PageSize.LETTER, 0, 0, 0, 0)
        Dim elEscritor As iTextSharp.text.pdf.PdfWriter
        Dim elArchivo As FileStream = Nothing
        Dim elContenedor As iTextSharp.text.pdf.PdfContentByte
        Dim fuente As iTextSharp.text.pdf.BaseFont
        ' Distance in points from the top edge of the page; text is drawn at Height - x, so the
        ' first row sits 100 points below the top and each row moves 10 points further down.
        Dim x As Integer = 100
        'Obtenemos los datos del documento
        Dim oDatosDocto As New DocumentoSalida_Class
        Dim oDocto As New DetalleSalida_Class
        Dim oDatos As DataTable
        'Contador de los renglones
        Dim contador As Integer = 0
        ' The configured path is joined directly to the suffix, document id and warehouse, so the
        ' setting must end with a separator. For example, suffix "A", document "123" and warehouse
        ' 5 give "<path>A123_5.pdf".
        Dim strNombreArchivo As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) & _Sufijo & _IDDocumentoSalida & "_" & _IDBodega.ToString & ".pdf"

        Try
            oDocto.IDEmbarque = _IDEmbarque
            oDocto.IDDetalleEmbarque = _IDDetalleEmbarque
            oDocto.IDDocumentoSalida = _IDDocumentoSalida
            oDatos = oDocto.SeleccionaBuscaEmbarque().Tables(0)

            ' With no rows, nothing is created and any earlier file of the same name is left as it
            ' is.
            If oDatos.Rows.Count > 0 Then
                'Creamos el documento PDF
                If File.Exists(strNombreArchivo) Then
                    ' The previous file is removed so each run replaces it.
                    File.Delete(strNombreArchivo)
                End If

                ' FileShare.None keeps the file locked until the stream is closed in Finally.
                elArchivo = New FileStream(strNombreArchivo, FileMode.Create, FileAccess.Write, FileShare.None)
                elEscritor = iTextSharp.text.pdf.PdfWriter.GetInstance(elDocumento, elArchivo)

                elDocumento.Open()

                elContenedor = elEscritor.DirectContent
                elDocumento.NewPage()
                ' Text operators must sit between BeginText and EndText, so the page-break branch
                ' and the footer close this block and the break opens a new one.
                elContenedor.BeginText()
                fuente = iTextSharp.text.FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, iTextSharp.text.Font.NORMAL).BaseFont
                elContenedor.SetColorFill(BaseColor.BLACK)
                elContenedor.SetFontAndSize(fuente, 11)

                'Encabezado del documento
                elContenedor.ShowTextAligned(Element.ALIGN_CENTER, UCase(_NombreCompania), iTextSharp.text.PageSize.LETTER.Width / 2, iTextSharp.text.PageSize.LETTER.Height - 40, 0)

                'MANDAMOS EL FOLIO DEL CAMION
                fuente = iTextSharp.text.FontFactory.GetFont(FontFactory.HELVETICA, 12, iTextSharp.text.Font.NORMAL).BaseFont
                elContenedor.SetFontAndSize(fuente, 9)
                elContenedor.ShowTextAligned(Element.ALIGN_CENTER, UCase("EMBARQUE: " & _IDEmbarque), iTextSharp.text.PageSize.LETTER.Width / 2, iTextSharp.text.PageSize.LETTER.Height - 50, 0)

                'Mandamos la informacion del documento
                fuente = iTextSharp.text.FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, iTextSharp.text.Font.NORMAL).BaseFont
                ' No SetFontAndSize follows the font change, so the destination and the date are
                ' drawn with the 9-point regular font still active.
                elContenedor.ShowTextAligned(Element.ALIGN_LEFT, UCase(_Destino), 30, iTextSharp.text.PageSize.LETTER.Height - 60, 0)
                elContenedor.ShowTextAligned(Element.ALIGN_LEFT, UCase("FECHA: " & Format(Now, "d/MM/yyyy")), 510, iTextSharp.text.PageSize.LETTER.Height - 60, 0)

                'Titulo de los detalles
                fuente = iTextSharp.text.FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, iTextSharp.text.Font.NORMAL).BaseFont
                elContenedor.SetFontAndSize(fuente, 7)
                ' The column titles sit at 90 points from the top, and the first detail row sits
                ' 10 points below them. The X positions here must match those used for each row.
                elContenedor.ShowTextAligned(Element.ALIGN_LEFT, "PRODUCTO ", 30, iTextSharp.text.PageSize.LETTER.Height - 90, 0)
                elContenedor.ShowTextAligned(Element.ALIGN_LEFT, "NOMBRE ", 90, iTextSharp.text.PageSize.LETTER.Height - 90, 0)
                elContenedor.ShowTextAligned(Element.ALIGN_LEFT, "LOTE PROV.", 330, iTextSharp.text.PageSize.LETTER.Height - 90, 0)
                elContenedor.ShowTextAligned(Element.ALIGN_LEFT, "CANT. ", 440, iTextSharp.text.PageSize.LETTER.Height - 90, 0)
                elContenedor.ShowTextAligned(Element.ALIGN_LEFT, "ESTADO ", 510, iTextSharp.text.PageSize.LETTER.Height - 90, 0)
                elContenedor.ShowTextAligned(Element.ALIGN_LEFT, "UNIDAD ", 560, iTextSharp.text.PageSize.LETTER.Height - 90, 0)


                'Mandamos los detalles
                fuente = iTextSharp.text.FontFactory.GetFont(FontFactory.HELVETICA, 12, iTextSharp.text.Font.NORMAL).BaseFont
                elContenedor.SetColorFill(BaseColor.BLACK)
                elContenedor.SetFontAndSize(fuente, 7)

                For Each elRenglon As DataRow In oDatos.Rows

                    ' The loop indexes rows by contador instead of elRenglon; both refer to the
                    ' same row because contador goes up once per pass.
                    elContenedor.ShowTextAligned(Element.ALIGN_LEFT, oDatos.Rows(contador).Item("IDProducto"), 30, iTextSharp.text.PageSize.LETTER.Height - x, 0)
                    ' Names longer than 60 characters are cut to their first 60 so they end before
                    ' the lot column at X = 330.
                    If Len(oDatos.Rows(contador).Item("NombreProducto")) > 60 Then
                        elContenedor.ShowTextAligned(Element.ALIGN_LEFT, oDatos.Rows(contador).Item("NombreProducto").Substring(0, 60), 90, iTextSharp.text.PageSize.LETTER.Height - x, 0)
                    Else
                        elContenedor.ShowTextAligned(Element.ALIGN_LEFT, oDatos.Rows(contador).Item("NombreProducto"), 90, iTextSharp.text.PageSize.LETTER.Height - x, 0)
                    End If

                    ' A null lot or quality state prints as an empty string.
                    elContenedor.ShowTextAligned(Element.ALIGN_LEFT, IIf(IsDBNull(oDatos.Rows(contador).Item("Lote")), "", oDatos.Rows(contador).Item("Lote")), 330, iTextSharp.text.PageSize.LETTER.Height - x, 0)
                    ' CantidadSurtida is used when CantidadCargada is null. The value is formatted
                    ' with grouping and no decimals, so 12345.6 becomes "12,346". If both
                    ' quantities are null, CDbl throws and the Catch block handles it.
                    elContenedor.ShowTextAligned(Element.ALIGN_LEFT, Format(CDbl(IIf(IsDBNull(oDatos.Rows(contador).Item("CantidadCargada")), oDatos.Rows(contador).Item("CantidadSurtida"), oDatos.Rows(contador).Item("CantidadCargada"))), "###,##0").ToString, 440, iTextSharp.text.PageSize.LETTER.Height - x, 0)
                    elContenedor.ShowTextAligned(Element.ALIGN_LEFT, IIf(IsDBNull(oDatos.Rows(contador).Item("NombreEstadoCalidad")), "", oDatos.Rows(contador).Item("NombreEstadoCalidad")), 510, iTextSharp.text.PageSize.LETTER.Height - x, 0)
                    elContenedor.ShowTextAligned(Element.ALIGN_LEFT, oDatos.Rows(contador).Item("IDUnidadMedidaSalida"), 560, iTextSharp.text.PageSize.LETTER.Height - x, 0)

                    contador += 1
                    x += 10

                    'Esto es para cuando se llena el documento tengamos mas hojas
                    If x >= 780 Then
                        elContenedor.EndText()
                        elEscritor.Flush()
                        elDocumento.NewPage()
                        ' The content and the font are set up again after NewPage, because the
                        ' text block and its state were closed with the previous page.
                        elContenedor = elEscritor.DirectContent
                        elContenedor.BeginText()
                        fuente = iTextSharp.text.FontFactory.GetFont(FontFactory.HELVETICA, 12, iTextSharp.text.Font.NORMAL).BaseFont
                        elContenedor.SetColorFill(BaseColor.BLACK)
                        elContenedor.SetFontAndSize(fuente, 7)
                        x = 40
                    End If
                Next

                'Pie del documento
                contador -= 1
                x += 10

                fuente = iTextSharp.text.FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, iTextSharp.text.Font.NORMAL).BaseFont
                elContenedor.SetColorFill(BaseColor.BLACK)
                elContenedor.SetFontAndSize(fuente, 9)
                ' This closes the last text block so the document can be closed cleanly.
                elContenedor.EndText()
                elEscritor.Flush()

                ' Closing the document finishes the PDF output to the stream.
                elDocumento.Close()
            End If

        Catch ex As Exception
            ' Cleanup runs only when the file was already created. CierraDocumento receives the
            ' document and the content so the file can be deleted afterwards.
            If File.Exists(strNombreArchivo) Then
                CierraDocumento(elDocumento, elContenedor)

                File.Delete(strNombreArchivo)
            End If
            ' Only the original message is carried into the new exception.
            Throw New Exception("Error al generar archivo PDF (" & ex.Message & ")")
        Finally
            ' The document is closed here if it is still open after an early exit or an error.
            If elDocumento.IsOpen Then
                elDocumento.Close()
            End If
            ' The PDF library leaves the file stream open on Close, so the file is released here.
            If elArchivo IsNot Nothing Then elArchivo.Close()
            elContenedor = Nothing
            elEscritor = Nothing
            elDocumento = Nothing

        End Try

    End Sub


End Class
