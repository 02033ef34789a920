Imports Microsoft.VisualBasic
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.xml
Imports System.IO
Imports System.Web.HttpServerUtility
Partial Public Class ReportePDF_Class
    Inherits LORSANIX.ErrorGenerica_Class

    ''' <summary>
    ''' Routes to the layout for TipoAcuse. The match is on exact strings, and any value not listed
    ''' falls through, so nothing is written and ArchivoPDF is left as it was. IDDetalleEmbarque is
    ''' passed on only for "ELVOVIA" and "Talnerex".
    ''' </summary>
    Public Sub AcuseSalidaPDF(ByRef IDEmbarque As String, ByRef ArchivoPDF As String, Optional ByVal TipoAcuse As String = "General", Optional ByVal IDDetalleEmbarque As String = "")
        Select Case TipoAcuse

            Case "Lote"
                AcuseSalidaBCLote(IDEmbarque, ArchivoPDF)

            Case "General"
                AcuseSalidaBC(IDEmbarque, ArchivoPDF)

            Case "Etiqueta" : AcuseSalidaBCEtiqueta(IDEmbarque, ArchivoPDF)

            Case "ATA" : AcuseSalidaBCLoteATA(IDEmbarque, ArchivoPDF)

            Case "SYVELIN"
                AcuseSalidaSYVELIN(IDEmbarque, ArchivoPDF)

            Case "ELVOVIA", "Talnerex"
                AcuseSalidaProductoELVOVIA(IDEmbarque, IDDetalleEmbarque, ArchivoPDF)
        End Select
    End Sub

    ''' <summary>
    ''' Writes a one-page receipt acknowledgement to ArchivoPDF. The header, origin and observation
    ''' come from the first or last row, and each row adds one detail line. When the query returns
    ''' no rows, no file is created and any existing file at that path is kept.
    ''' </summary>
    Public Sub AcuseReciboBC(ByRef IDRecepcionIngreso As String, ByRef ArchivoPDF As String)
        ' Zero margins are harmless because all text goes through DirectContent at absolute
        ' positions, which ignore margins.
        Dim O_Doc As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim O_PdfWriter As PdfWriter
        Dim O_PdfContent As PdfContentByte
        Dim O_BaseFont As BaseFont
        ' Vertical positions are kept as distance from the top of the page and drawn at Height
        ' minus that value. For example, the first detail row at 240 lands at y = 552.
        Dim an_TopDetalle As Integer = 240
        Dim an_Totalcant As Integer, an_Totalpeso As Double
        Dim T_Recepcion As DataTable
        Dim ap_Indice As Integer = 0

        Try

            T_Recepcion = ObtieneDatosAcuseRecibo(IDRecepcionIngreso).Tables(0)

            If T_Recepcion.Rows.Count > 0 Then
                If File.Exists(ArchivoPDF) Then
                    File.Delete(ArchivoPDF)
                End If

                ' FileShare.None locks the file while it is being written. The writer does not close
                ' the stream it is given: the file is released below.
                Dim Archivo As New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None)
                O_PdfWriter = PdfWriter.GetInstance(O_Doc, Archivo)

                O_Doc.Open()
                O_PdfContent = O_PdfWriter.DirectContent
                O_Doc.NewPage()

                '*********************************************
                '*  La siguiente instrucción define el uso de 
                '*  texto en el documento y damos formato de color
                '*  y tipo de fuente
                '*********************************************
                O_PdfContent.BeginText()

                '*********************************************
                '*  Damos formato de color e Instanciamos una nueva 
                '*  fuente que definiremos a continuación
                '*********************************************
                O_BaseFont = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                O_PdfContent.SetColorFill(BaseColor.BLACK)


                '*********************************************
                '*  Declaramos los datos de titulo en el documento 
                '*  Titulo de Recibo
                '*  - Damos formato de tipo de letra y tamaño de texto
                '*  - Se declara un texto alineado
                '*********************************************
                O_PdfContent.SetFontAndSize(O_BaseFont, 11)
                ' Alignment codes are 0 left, 1 center and 2 right. For right-aligned text, x is
                ' the right edge of the column.
                O_PdfContent.ShowTextAligned(1, "RECEPCION: " & IDRecepcionIngreso, 325, PageSize.LETTER.Height - 160, 0)
                '*********************************************
                '*  Cargamos y cambiamos la fuente del texto
                '*********************************************
                O_PdfContent.SetFontAndSize(O_BaseFont, 9)
                O_PdfContent.ShowTextAligned(2, "FECHA: " & T_Recepcion.Rows(ap_Indice).Item("Fecha"), 550, PageSize.LETTER.Height - 160, 0)


                O_PdfContent.SetColorFill(BaseColor.GRAY)

                O_PdfContent.SetColorFill(BaseColor.BLACK)
                O_PdfContent.SetFontAndSize(O_BaseFont, 9)
                O_PdfContent.ShowTextAligned(0, UCase(T_Recepcion.Rows(ap_Indice).Item("Origen")), 40, PageSize.LETTER.Height - 170, 0)
                O_PdfContent.ShowTextAligned(0, UCase(T_Recepcion.Rows(ap_Indice).Item("CalleNumeroO")), 40, PageSize.LETTER.Height - 180, 0)
                O_PdfContent.ShowTextAligned(0, UCase(T_Recepcion.Rows(ap_Indice).Item("DelegacionMunicipioO")), 40, PageSize.LETTER.Height - 190, 0)

                O_PdfContent.SetFontAndSize(O_BaseFont, 8)
                O_PdfContent.ShowTextAligned(0, "TRANSFERENCIA:", 30, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(0, "TEMP: ", 100, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(0, "SKU - DESCRIPCIÓN ", 160, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(2, "CANT ", 430, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(2, "UNIDAD ", 470, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(2, "PESO ", 515, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(2, "TOTAL ", 560, PageSize.LETTER.Height - 210, 0)
                O_BaseFont = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                O_PdfContent.SetColorFill(BaseColor.BLACK)
                O_PdfContent.SetFontAndSize(O_BaseFont, 9)

                ' ap_Indice is advanced in step with the For Each, so each column reads the
                ' current row by position rather than through dr.
                For Each dr As DataRow In T_Recepcion.Rows    '*********************************************
                    '*  Desglosamos los datos que se utilizaran en el recorrido de
                    '*  las filas que se obtuvieron para pasarlos a la columna
                    '*  correspondiente.

                    '*********************************************
                    O_PdfContent.ShowTextAligned(0, T_Recepcion.Rows(ap_Indice).Item("IDDocumentoIngreso"), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                    O_PdfContent.ShowTextAligned(0, T_Recepcion.Rows(ap_Indice).Item("Temperatura"), 100, PageSize.LETTER.Height - an_TopDetalle, 0)
                    O_PdfContent.ShowTextAligned(0, T_Recepcion.Rows(ap_Indice).Item("Producto"), 160, PageSize.LETTER.Height - an_TopDetalle, 0)
                    O_PdfContent.ShowTextAligned(2, T_Recepcion.Rows(ap_Indice).Item("Nota2"), 430, PageSize.LETTER.Height - an_TopDetalle, 0)
                    O_PdfContent.ShowTextAligned(2, T_Recepcion.Rows(ap_Indice).Item("IDUnidadMedidaIngreso"), 470, PageSize.LETTER.Height - an_TopDetalle, 0)
                    ' In this layout the PESO column shows CantidadAduana, TOTAL shows Cantidad
                    ' and CANT shows Nota2. The totals below sum Nota2 and Cantidad.
                    O_PdfContent.ShowTextAligned(2, CDbl(T_Recepcion.Rows(ap_Indice).Item("CantidadAduana")).ToString, 515, PageSize.LETTER.Height - an_TopDetalle, 0)
                    O_PdfContent.ShowTextAligned(2, CDbl(T_Recepcion.Rows(ap_Indice).Item("Cantidad")).ToString, 560, PageSize.LETTER.Height - an_TopDetalle, 0)

                    '*********************************************
                    '*  Aumentamos la variable en cada iteración
                    '*********************************************
                    an_Totalcant += CInt(T_Recepcion.Rows(ap_Indice).Item("Nota2"))
                    ' Each Cantidad is added as the full Double, the same value the row prints.
                    ' For example, rows of 1.5 and 2.5 print as 1.5 and 2.5, and the total shows 4.
                    an_Totalpeso += CDbl(T_Recepcion.Rows(ap_Indice).Item("Cantidad"))
                    ap_Indice += 1
                    ' There is no page break. With rows starting 240 points from the top and 10
                    ' apart, plus about 100 more points for totals and observations, roughly 45
                    ' rows fit on the 792-point Letter page.
                    an_TopDetalle += 10
                Next
                ' The loop leaves ap_Indice equal to the row count, one past the last row.
                ' Stepping back makes the observation lines read the last row. The row count is at
                ' least one here, so the index never goes negative.
                ap_Indice -= 1
                an_TopDetalle += 10
                O_BaseFont = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                O_PdfContent.SetColorFill(BaseColor.BLACK)
                O_PdfContent.SetFontAndSize(O_BaseFont, 9)
                O_PdfContent.ShowTextAligned(0, "TOTALES ", 300, PageSize.LETTER.Height - an_TopDetalle, 0)
                O_PdfContent.ShowTextAligned(2, an_Totalcant.ToString, 430, PageSize.LETTER.Height - an_TopDetalle, 0)
                O_PdfContent.ShowTextAligned(2, an_Totalpeso.ToString, 560, PageSize.LETTER.Height - an_TopDetalle, 0)


                an_TopDetalle += 20
                O_PdfContent.ShowTextAligned(0, "OBSERVACION: ", 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.SetFontAndSize(O_BaseFont, 9)
                ' The observation is printed as seven slices of 100 characters each, so anything
                ' past character 700 is not shown. Mid returns an empty string past the end of the
                ' text, so shorter observations leave blank lines.
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 1, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 101, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 201, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 301, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 401, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 501, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 601, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)

                O_PdfContent.SetColorFill(BaseColor.GRAY)
                ' EndText must balance the BeginText above before the document is closed, or the
                ' content stream is left with an open text block.
                O_PdfContent.EndText()

                '*********************************************
                '*  Descargamos el archivo PDF con los datos
                '*  obtenidos
                '*********************************************
                O_PdfWriter.Flush()
                O_Doc.Close()
                Archivo.Close()
            End If

            '*********************************************
            '*  Capturamos un error en el caso de que exista 
            '*  y nos muestre un pequeño mensaje, ademas de eliminar
            '*  la creación del Archivo
            '*********************************************
        Catch ex As Exception
            ' The document is closed before deleting so the locked stream is released first. The
            ' original message is kept inside the new exception text.
            If File.Exists(ArchivoPDF) Then
                CierraDocumento(O_Doc, O_PdfContent)
                File.Delete(ArchivoPDF)
            End If
            Throw New Exception("Error al generar archivo PDF (" & ex.Message & ")")
        Finally
            O_PdfContent = Nothing
            O_PdfWriter = Nothing
            O_Doc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' SYVELIN receipt layout. It has a fixed heading, entry and folio lines, thousands-formatted
    ''' Double totals, weight in pounds and no observation label. An empty result writes no file,
    ''' the same as AcuseReciboBC.
    ''' </summary>
    Public Sub AcuseReciboSYVELIN(ByRef IDRecepcionIngreso As String, ByRef ArchivoPDF As String)
        Dim O_Doc As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim O_PdfWriter As PdfWriter
        Dim O_PdfContent As PdfContentByte
        Dim O_BaseFont As BaseFont
        Dim an_TopDetalle As Integer = 240
        Dim an_Totalcant, an_Totalpeso As Double
        Dim T_Recepcion As DataTable
        Dim ap_Indice As Integer = 0

        Try
            T_Recepcion = ObtieneDatosAcuseReciboSYVELIN(IDRecepcionIngreso).Tables(0)

            If T_Recepcion.Rows.Count > 0 Then

                '*********************************************
                '*  Validamos la existencia de un archivo con el mismo archivo PDF
                '*  Si existe se Elimina
                '*********************************************
                If File.Exists(ArchivoPDF) Then
                    File.Delete(ArchivoPDF)
                End If

                '*********************************************
                '*  INICALIZAMOS EL OBJETO O_PdfContent QUE va A ESPECIFICANDO
                '*  A QUE TIPO DE CONTENIDO SE LE PUEDE INSERTAR LA REFERENCIA
                '*  TEXTO, GRAFICOS, ETC
                '*********************************************
                O_PdfWriter = PdfWriter.GetInstance(O_Doc, New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None))


                O_Doc.Open()
                O_PdfContent = O_PdfWriter.DirectContent
                O_Doc.NewPage()

                '*********************************************
                '*  La siguiente instrucción define el uso de 
                '*  texto en el documento y damos formato de color
                '*  y tipo de fuente
                '*********************************************
                O_PdfContent.BeginText()

                '*********************************************
                '*  Damos formato de color e Instanciamos una nueva 
                '*  fuente que definiremos a continuación
                '*********************************************
                O_BaseFont = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                O_PdfContent.SetColorFill(BaseColor.BLACK)

                '*********************************************
                '*  Declaramos los datos de titulo en el documento 
                '*  Titulo de Recibo
                '*  - Damos formato de tipo de letra y tamaño de texto
                '*  - Se declara un texto alineado
                '*********************************************
                O_PdfContent.SetFontAndSize(O_BaseFont, 11)
                ' Text at Height minus 10 with an 11-point font sits against the top edge, since
                ' the margins are zero.
                O_PdfContent.ShowTextAligned(1, "ALMACENES DEL NORTE", 325, PageSize.LETTER.Height - 10, 0)
                O_PdfContent.ShowTextAligned(1, "ENTRADA   " & T_Recepcion.Rows(ap_Indice).Item("IDDocumentoIngreso"), 325, PageSize.LETTER.Height - 130, 0)
                O_PdfContent.ShowTextAligned(1, "FOLIO E:  " & T_Recepcion.Rows(ap_Indice).Item("Nota2F"), 325, PageSize.LETTER.Height - 140, 0)

                O_PdfContent.SetFontAndSize(O_BaseFont, 9)
                O_PdfContent.ShowTextAligned(2, T_Recepcion.Rows(ap_Indice).Item("Fecha"), 550, PageSize.LETTER.Height - 160, 0)


                O_PdfContent.SetColorFill(BaseColor.GRAY)

                O_PdfContent.SetColorFill(BaseColor.BLACK)
                O_PdfContent.SetFontAndSize(O_BaseFont, 9)
                O_PdfContent.ShowTextAligned(0, UCase(T_Recepcion.Rows(ap_Indice).Item("Origen")), 40, PageSize.LETTER.Height - 170, 0)
                O_PdfContent.ShowTextAligned(0, UCase(T_Recepcion.Rows(ap_Indice).Item("CalleNumeroO")), 40, PageSize.LETTER.Height - 180, 0)
                O_PdfContent.ShowTextAligned(0, UCase(T_Recepcion.Rows(ap_Indice).Item("DelegacionMunicipioO")), 40, PageSize.LETTER.Height - 190, 0)


                O_PdfContent.SetFontAndSize(O_BaseFont, 8)
                O_PdfContent.ShowTextAligned(0, "TEMP:", 30, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(0, "CODIGO ", 70, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(0, "DESCRIPCIÓN DEL PRODUCTO", 170, PageSize.LETTER.Height - 210, 0)


                O_PdfContent.ShowTextAligned(2, "  CANTIDAD ", 470, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(2, "PESO ", 515, PageSize.LETTER.Height - 210, 0)
                O_PdfContent.ShowTextAligned(2, "TOTAL ", 560, PageSize.LETTER.Height - 210, 0)
                O_BaseFont = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                O_PdfContent.SetColorFill(BaseColor.BLACK)
                O_PdfContent.SetFontAndSize(O_BaseFont, 7)
                For Each dr As DataRow In T_Recepcion.Rows
                    '*********************************************
                    '*  Desglosamos los datos que se utilizaran en el recorrido de
                    '*  las filas que se obtuvieron para pasarlos a la columna
                    '*  correspondiente.

                    '*********************************************
                    O_PdfContent.ShowTextAligned(0, T_Recepcion.Rows(ap_Indice).Item("Temperatura"), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                    O_PdfContent.ShowTextAligned(0, T_Recepcion.Rows(ap_Indice).Item("IDProducto"), 70, PageSize.LETTER.Height - an_TopDetalle, 0)
                    O_PdfContent.ShowTextAligned(0, T_Recepcion.Rows(ap_Indice).Item("NombreProducto"), 170, PageSize.LETTER.Height - an_TopDetalle, 0)
                    ' With the "###,###.##" format a zero prints as an empty string, and 1234567
                    ' prints as "1,234,567" using the current culture's group separator.
                    O_PdfContent.ShowTextAligned(2, CDbl(T_Recepcion.Rows(ap_Indice).Item("Cantidad")).ToString("###,###.##"), 460, PageSize.LETTER.Height - an_TopDetalle, 0)
                    O_PdfContent.ShowTextAligned(2, T_Recepcion.Rows(ap_Indice).Item("IDUnidadMedidaIngreso"), 480, PageSize.LETTER.Height - an_TopDetalle, 0)
                    ' Here CANTIDAD shows Cantidad, PESO shows Nota2 and TOTAL shows
                    ' CantidadAduana. The totals sum Cantidad and CantidadAduana.
                    O_PdfContent.ShowTextAligned(2, CInt(T_Recepcion.Rows(ap_Indice).Item("Nota2")).ToString("###,###"), 515, PageSize.LETTER.Height - an_TopDetalle, 0)
                    ' With "###,###.##", 1234.5 prints as "1,234.5", 0.25 as ".25" and 0 as an
                    ' empty string, so zero rows show a blank weight.
                    O_PdfContent.ShowTextAligned(2, CDbl(T_Recepcion.Rows(ap_Indice).Item("CantidadAduana")).ToString("###,###.##"), 560, PageSize.LETTER.Height - an_TopDetalle, 0)

                    '*********************************************
                    '*  Aumentamos la variable en cada iteración
                    '*********************************************
                    an_Totalcant += CDbl(T_Recepcion.Rows(ap_Indice).Item("Cantidad"))

                    an_Totalpeso += CDbl(T_Recepcion.Rows(ap_Indice).Item("CantidadAduana"))
                    ap_Indice += 1
                    an_TopDetalle += 10
                Next
                ' Steps back from one past the end to the last row, as in AcuseReciboBC, so
                ' Observacion is read from the final row.
                ap_Indice -= 1
                an_TopDetalle += 10
                O_BaseFont = FontFactory.GetFont(FontFactory.HELVETICA_BOLD, 12, Font.NORMAL).BaseFont
                O_PdfContent.SetColorFill(BaseColor.BLACK)
                O_PdfContent.SetFontAndSize(O_BaseFont, 9)
                O_PdfContent.ShowTextAligned(0, "TOTALES ----->", 300, PageSize.LETTER.Height - an_TopDetalle, 0)
                O_PdfContent.ShowTextAligned(2, an_Totalcant.ToString("###,###.##"), 460, PageSize.LETTER.Height - an_TopDetalle, 0)
                ' This total is placed at x 580, to the right of the 560 column edge, to leave
                ' room for the " LBS" suffix.
                O_PdfContent.ShowTextAligned(2, an_Totalpeso.ToString("###,###.##") + " LBS", 580, PageSize.LETTER.Height - an_TopDetalle, 0)


                an_TopDetalle += 20
                O_PdfContent.SetFontAndSize(O_BaseFont, 9)
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 1, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 101, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 201, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 301, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 401, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 501, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)
                an_TopDetalle += 10
                O_PdfContent.ShowTextAligned(0, UCase(Mid(T_Recepcion.Rows(ap_Indice).Item("Observacion"), 601, 100)), 30, PageSize.LETTER.Height - an_TopDetalle, 0)

                O_PdfContent.SetColorFill(BaseColor.GRAY)
                O_PdfContent.EndText()

                '*********************************************
                '*  Descargamos el archivo PDF con los datos
                '*  obtenidos
                '*********************************************
                O_PdfWriter.Flush()
                O_Doc.Close()
            End If

            '*********************************************
            '*  Capturamos un error en el caso de que exista 
            '*  y nos muestre un pequeño mensaje, ademas de eliminar
            '*  la creación del Archivo
            '*********************************************
        Catch ex As Exception
            ' Closing the document before deleting releases the FileShare.None lock on the output
            ' file.
            If File.Exists(ArchivoPDF) Then
                CierraDocumento(O_Doc, O_PdfContent)
                File.Delete(ArchivoPDF)
            End If
            Throw New Exception("Error al generar archivo PDF (" & ex.Message & ")")
        Finally
            O_PdfContent = Nothing
            O_PdfWriter = Nothing
            O_Doc = Nothing
        End Try
    End Sub

End Class
