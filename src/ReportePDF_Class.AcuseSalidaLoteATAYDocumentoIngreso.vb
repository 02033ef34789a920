' Builds two acknowledgement PDFs with iTextSharp by drawing every piece of text at absolute
' coordinates on Letter-size pages through the writer's direct content. Both public methods follow
' the same order: fetch a DataTable, stop without writing anything when it has no rows, replace
' the target file, open the Document, open a text block, draw the header, the column headings and
' one line per row, then end the text block, flush and close. Y is measured in points from the top
' of the page and is turned into PDF coordinates as PageSize.LETTER.Height - Y, because PDF y
' values grow upward from the bottom edge. The two methods report failure differently: the
' shipment report records it in _Err and _ErrorStr, while the receipt report deletes its partial
' file and throws. Both Catch blocks use CierraDocumento to close whatever was left open.
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Configuration


Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class

#Region " PDF - FORMATO PDF "

    ''' <summary>
    ''' Writes the exit report for IDEmbarque into ArchivoPDF; both ByRef parameters are only read.
    ''' Errors are not rethrown but set _Err and _ErrorStr, so callers must check those after the
    ''' call. A query that returns no rows writes no file and flags no error.
    ''' </summary>
    Public Sub AcuseSalidaBCLoteATA(ByRef IDEmbarque As String, ByRef ArchivoPDF As String)
        '==================================================================================
        Dim Doc As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim PDFWriter As PdfWriter
        Dim cb As PdfContentByte
        Dim bfHelvetica As BaseFont
        ' First detail line is 160 points from the top, one 10-point step below the column
        ' headings drawn at 140.
        Dim Y As Integer = 160
        Dim cantidad As Double = 0
        Dim DtsDatos As DataTable
        Dim I As Integer = 0

        Try

            DtsDatos = ObtieneDatosAcuseSalidaLoteATA(IDEmbarque).Tables(0)
            If DtsDatos.Rows.Count > 0 Then

                'ELIMINANDO EL ARCHIVO 
                If File.Exists(ArchivoPDF) Then File.Delete(ArchivoPDF)
                'CREANDO EL ARCHIVO 
                PDFWriter = PdfWriter.GetInstance(Doc, New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None))
                'ABRIENDO EL ARCHIVO 
                Doc.Open()
                'ASIGNANDO ESPACIOS AL DOCUMENTO
                cb = PDFWriter.DirectContent
                Doc.NewPage()

                '============= ENCABEZADO ==================

                cb.BeginText()

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                cb.SetColorFill(BaseColor.BLACK)
                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 11)

                'FUENTE DE LETRA PARA EL ENCABEZADO
                cb.ShowTextAligned(PdfContentByte.ALIGN_CENTER, CStr(DtsDatos.Rows(I).Item("Bodega")), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 40, 0)

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 9)
                'FUENTE DE LETRA PARA EL ENCABEZADO
                cb.ShowTextAligned(PdfContentByte.ALIGN_CENTER, CStr(DtsDatos.Rows(I).Item("CalleNumeroB") + " " + DtsDatos.Rows(I).Item("DelegacionMunicipioB")), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 50, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "EMBARQUE: " + IDEmbarque, PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 60, 0)

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                'FUENTE DE LETRA PARA EL ENCABEZADO
                cb.SetFontAndSize(bfHelvetica, 9)
                ' Right alignment at x=550 makes the date end at that point whatever its length.
                cb.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CStr("FECHA: " & DtsDatos.Rows(I).Item("Fecha")), 550, PageSize.LETTER.Height - 80, 0)

                cb.SetColorFill(BaseColor.BLACK)
                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 9)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(DtsDatos.Rows(I).Item("Destino")), 40, PageSize.LETTER.Height - 90, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(DtsDatos.Rows(I).Item("CalleNumeroD")), 40, PageSize.LETTER.Height - 100, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(DtsDatos.Rows(I).Item("DelegacionMunicipioD")), 40, PageSize.LETTER.Height - 110, 0)

                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 8)

                'ENCABEZADO DEL DETALLE
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("DOCUMENTO"), 30, PageSize.LETTER.Height - 130, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("SALIDA: "), 30, PageSize.LETTER.Height - 140, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("DET"), 110, PageSize.LETTER.Height - 140, 0)

                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("PRODUCTO "), 130, PageSize.LETTER.Height - 140, 0)
                ' UNIDAD, CANTAUX and TOTAL are right-aligned at 400, 510 and 560, the same x and
                ' alignment as their values in the loop, so headings and figures share a right
                ' edge.
                cb.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CStr("UNIDAD "), 400, PageSize.LETTER.Height - 140, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("LOTE "), 410, PageSize.LETTER.Height - 140, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CStr("CANTAUX"), 510, PageSize.LETTER.Height - 140, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CStr("TOTAL "), 560, PageSize.LETTER.Height - 140, 0)

                '=========== CUERPO ================================


                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                cb.SetColorFill(BaseColor.BLACK)
                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 9)


                For Each row As DataRow In DtsDatos.Rows

                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(DtsDatos.Rows(I).Item("IDDocumentoSalida")), 30, PageSize.LETTER.Height - Y, 0)
                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(DtsDatos.Rows(I).Item("IDDetalleSalida")), 110, PageSize.LETTER.Height - Y, 0)

                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(DtsDatos.Rows(I).Item("Producto")), 130, PageSize.LETTER.Height - Y, 0)
                    cb.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CStr(DtsDatos.Rows(I).Item("IDUnidadMedidaIngreso")), 400, PageSize.LETTER.Height - Y, 0)
                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, DtsDatos.Rows(I).Item("Lote").ToString, 410, PageSize.LETTER.Height - Y, 0)
                    cb.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, DtsDatos.Rows(I).Item("UnidadXCaja").ToString, 510, PageSize.LETTER.Height - Y, 0)
                    ' Two decimals with thousands grouping, for example 1234.5 prints as
                    ' "1,234.50".
                    cb.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CStr(Format(CDbl(DtsDatos.Rows(I).Item("Cantidad")), "###,##0.00")).ToString, 560, PageSize.LETTER.Height - Y, 0)
                    cantidad = cantidad + CInt(DtsDatos.Rows(I).Item("Cantidad"))
                    I = I + 1
                    Y = Y + 10

                Next row
                I = I - 1
                Y = Y + 10

                '=========== PIE ================================

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                cb.SetFontAndSize(bfHelvetica, 9)


                ' Trace with 3 rows: the loop leaves Y at 190, the previous line makes it 200, and
                ' this makes it 210 for the label, leaving a blank gap under the last detail line.
                ' The seven text slices then fall at 220 through 280.
                Y = Y + 10
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("OBSERVACION: "), 30, PageSize.LETTER.Height - Y, 0)

                Y = Y + 10
                ' Observacion is split into seven 100-character slices with the 1-based Mid, so at
                ' most 700 characters appear. Slices that start past the end of the text come back
                ' empty. A DBNull value makes CStr throw, which ends in the Catch.
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(CStr(DtsDatos.Rows(I).Item("Observacion")), 1, 100)), 30, PageSize.LETTER.Height - Y, 0)
                Y = Y + 10
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(CStr(DtsDatos.Rows(I).Item("Observacion")), 101, 100)), 30, PageSize.LETTER.Height - Y, 0)
                Y = Y + 10
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(CStr(DtsDatos.Rows(I).Item("Observacion")), 201, 100)), 30, PageSize.LETTER.Height - Y, 0)

                Y = Y + 10
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(CStr(DtsDatos.Rows(I).Item("Observacion")), 301, 100)), 30, PageSize.LETTER.Height - Y, 0)
                Y = Y + 10
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(CStr(DtsDatos.Rows(I).Item("Observacion")), 401, 100)), 30, PageSize.LETTER.Height - Y, 0)
                Y = Y + 10
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(CStr(DtsDatos.Rows(I).Item("Observacion")), 501, 100)), 30, PageSize.LETTER.Height - Y, 0)
                Y = Y + 10
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(CStr(DtsDatos.Rows(I).Item("Observacion")), 601, 100)), 30, PageSize.LETTER.Height - Y, 0)

                cb.SetColorFill(BaseColor.GRAY)

                ' The text block opened by BeginText must be ended before the document is closed.
                ' Close then writes out the page and finishes the file.
                cb.EndText()
                PDFWriter.Flush()

                Doc.Close()

            End If

        Catch ex As Exception
            ' The partial file is left at ArchivoPDF on this path. Only the flag and the message
            ' tell the caller that the generation failed.
            _Err = True
            _ErrorStr = ex.Message
            CierraDocumento(Doc, cb)
        Finally
            cb = Nothing
            PDFWriter = Nothing
            Doc = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes a receipt acknowledgement for _IDDocumentoIngreso. Company, reception number and
    ''' origin come from the parameters, and the detail rows come from DetalleIngreso_Class. The
    ''' file name is built from the configuration, so callers must rebuild it to find the file.
    ''' Failures are thrown to the caller.
    ''' </summary>
    Public Sub AcuseDocumentoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDBodega As Long, ByVal _Origen As String, ByVal _NumRecepcion As String, ByVal _NombreCompania As String, ByVal _Sufijo As String)
        '=========================================================================================================================================================================
        Dim Doc As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim PDFWriter As PdfWriter
        Dim cb As PdfContentByte
        Dim bfHelvetica As BaseFont
        Dim Y As Integer = 100
        Dim cantidad As Double = 0
        Dim oE_DetalleDocIngreso As New DetalleIngreso_Class
        Dim DtsDatos As DataTable
        Dim I As Integer = 0
        ' Path is the first value of the strRutaArchivoAdjunto app setting, followed by suffix,
        ' document id, "_" and warehouse. For example, suffix "A", id "123" and warehouse 4 give
        ' the setting followed by "A123_4.pdf". This line runs before the Try, so a missing key
        ' fails here without the wrapping message.
        Dim ArchivoPDF As String = ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) & _Sufijo & _IDDocumentoIngreso & "_" & _IDBodega.ToString & ".pdf"

        Try

            oE_DetalleDocIngreso.IDDocumentoIngreso = _IDDocumentoIngreso

            ' Only IDDocumentoIngreso is set on the filter object before the search, so that id
            ' alone selects the detail rows.
            DtsDatos = oE_DetalleDocIngreso.SeleccionaBusca().Tables(0)

            If DtsDatos.Rows.Count > 0 Then

                'ELIMINANDO EL ARCHIVO 
                If File.Exists(ArchivoPDF) Then File.Delete(ArchivoPDF)
                'CREANDO EL ARCHIVO 
                ' The writer does not close the stream it is given: the file is released below.
                Dim Archivo As New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None)
                PDFWriter = PdfWriter.GetInstance(Doc, Archivo)
                'ABRIENDO EL ARCHIVO 
                Doc.Open()
                'ASIGNANDO ESPACIOS AL DOCUMENTO
                cb = PDFWriter.DirectContent
                Doc.NewPage()

                '============= ENCABEZADO ==================

                cb.BeginText()

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                cb.SetColorFill(BaseColor.BLACK)
                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 11)

                'FUENTE DE LETRA PARA EL ENCABEZADO
                cb.ShowTextAligned(PdfContentByte.ALIGN_CENTER, UCase(_NombreCompania), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 40, 0)

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 9)
                'FUENTE DE LETRA PARA EL ENCABEZADO
                cb.ShowTextAligned(PdfContentByte.ALIGN_CENTER, UCase("RECEPCIÓN: " & _NumRecepcion), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 50, 0)

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                'FUENTE DE LETRA PARA EL ENCABEZADO
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(_Origen & ""), 30, PageSize.LETTER.Height - 60, 0)
                ' The date is the moment of generation, not a value from the data. It prints the
                ' day without a leading zero, a two-digit month and a four-digit year.
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase("FECHA: " & Format(Now(), "d/MM/yyyy")), 510, PageSize.LETTER.Height - 60, 0)

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 7)

                'ENCABEZADO DEL DETALLE
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("PRODUCTO "), 30, PageSize.LETTER.Height - 90, 0)
                ' Every heading here is left-aligned at the same x as its column's values in the
                ' loop.
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("NOMBRE "), 90, PageSize.LETTER.Height - 90, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("LOTE PROV."), 330, PageSize.LETTER.Height - 90, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("CANT. "), 390, PageSize.LETTER.Height - 90, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("CANT. ADUANA"), 440, PageSize.LETTER.Height - 90, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("ESTADO "), 510, PageSize.LETTER.Height - 90, 0)
                cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr("UNIDAD "), 560, PageSize.LETTER.Height - 90, 0)

                '=========== CUERPO ================================


                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                cb.SetColorFill(BaseColor.BLACK)
                'fuente de letras al contenido
                cb.SetFontAndSize(bfHelvetica, 7)


                For Each row As DataRow In DtsDatos.Rows

                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(DtsDatos.Rows(I).Item("IDProducto")), 30, PageSize.LETTER.Height - Y, 0)
                    ' Product names longer than 60 characters are cut to their first 60; shorter
                    ' names print whole.
                    If Len(DtsDatos.Rows(I).Item("NombreProducto")) > 60 Then
                        cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(DtsDatos.Rows(I).Item("NombreProducto").Substring(0, 60)), 90, PageSize.LETTER.Height - Y, 0)
                    Else
                        cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(DtsDatos.Rows(I).Item("NombreProducto")), 90, PageSize.LETTER.Height - Y, 0)
                    End If
                    ' A DBNull supplier lot prints as an empty string instead of failing in CStr.
                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(IIf(IsDBNull(DtsDatos.Rows(I).Item("LoteProveedor")) = True, "", DtsDatos.Rows(I).Item("LoteProveedor"))), 330, PageSize.LETTER.Height - Y, 0)
                    ' Whole numbers with thousands grouping and no decimals, for example 1234.4
                    ' prints as "1,234".
                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(Format(CDbl(DtsDatos.Rows(I).Item("CantidadPedida")), "###,##0")).ToString, 390, PageSize.LETTER.Height - Y, 0)
                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(Format(CDbl(DtsDatos.Rows(I).Item("CantidadAduana")), "###,##0")).ToString, 440, PageSize.LETTER.Height - Y, 0)
                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(IIf(IsDBNull(DtsDatos.Rows(I).Item("EstadoCalidad")) = True, "", DtsDatos.Rows(I).Item("IDEstadoCalidad"))), 510, PageSize.LETTER.Height - Y, 0)
                    cb.ShowTextAligned(PdfContentByte.ALIGN_LEFT, CStr(DtsDatos.Rows(I).Item("IDUnidadMedidaIngreso")), 560, PageSize.LETTER.Height - Y, 0)

                    cantidad = cantidad + CInt(DtsDatos.Rows(I).Item("CantidadAduana"))
                    I = I + 1
                    Y = Y + 10


                    ' With the first row at Y=100, page one holds 68 rows (Y 100 to 770) before Y
                    ' reaches 780, 12 points above the bottom. Each later page starts at 40 and
                    ' holds 74 rows. If the last row triggers the break, an extra page is still
                    ' started.
                    If Y >= 780 Then
                        cb.EndText()
                        PDFWriter.Flush()
                        Doc.NewPage()
                        ' Text state does not carry over to the new page. The content is fetched
                        ' again, a new text block is begun, and the font and size are set before
                        ' any ShowTextAligned call.
                        cb = PDFWriter.DirectContent
                        cb.BeginText()
                        bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                        cb.SetColorFill(BaseColor.BLACK)
                        cb.SetFontAndSize(bfHelvetica, 7)
                        ' Continuation rows start 40 points from the top, and the column headings
                        ' are not repeated there.
                        Y = 40
                    End If
                Next row
                I = I - 1
                Y = Y + 10

                '=========== PIE ================================

                'DECLARANDO FUENTES
                bfHelvetica = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                cb.SetColorFill(BaseColor.BLACK)
                cb.SetFontAndSize(bfHelvetica, 9)

                ' No footer text is drawn; the open text block is ended so the document can close.
                cb.EndText()
                PDFWriter.Flush()

                Doc.Close()
                ' The stream is released only on this success path; the Catch path relies on
                ' CierraDocumento before deleting the file.
                Archivo.Close()

            End If


        Catch ex As Exception
            ' The partial file exists only if the FileStream was created. It is closed and then
            ' deleted so no half-written PDF remains.
            If File.Exists(ArchivoPDF) Then
                CierraDocumento(Doc, cb)
                'ELIMINANDO EL ARCHIVO 
                File.Delete(ArchivoPDF)
            End If
            ' The caller gets a new Exception whose message wraps the original message in
            ' parentheses.
            Throw New Exception("Error al generar archivo PDF (" & ex.Message & ")")

        Finally
            ' Finally also runs after the rethrow. The IsOpen check skips the close when the
            ' normal path or CierraDocumento already closed the document.
            If Doc.IsOpen Then Doc.Close()
            cb = Nothing
            PDFWriter = Nothing
            Doc = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Closes a document left open by an error, ending any open text block first. Errors while
    ''' closing are ignored so that the original error is kept.
    ''' </summary>
    Friend Shared Sub CierraDocumento(ByVal Doc As Document, ByVal cb As PdfContentByte)
        ' Returns at once when setup failed before the Document existed or after it was closed.
        ' This lets a Catch call it whatever point the work had reached.
        If Doc Is Nothing OrElse Not Doc.IsOpen Then Exit Sub
        If cb IsNot Nothing Then
            Try
                ' cb may be outside a text block, either because the error came before BeginText
                ' or after EndText. The exception raised here is discarded.
                cb.EndText()
            Catch
            End Try
        End If
        Try
            ' Close writes whatever pages were started, so the file holds partial content. The
            ' file is left on disk unless the caller deletes it.
            Doc.Close()
        Catch
        End Try
    End Sub

#End Region

End Class
