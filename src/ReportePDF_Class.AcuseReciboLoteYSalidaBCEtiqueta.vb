' Builds two letter-size PDF reports with iTextSharp by drawing text at absolute coordinates on
' the writer's direct content. One is a receipt of lots for one reception; the other is a shipment
' report of packages grouped by outbound document. Each method loads its rows through a data
' method of the class and does nothing when there are no rows. Otherwise it deletes any existing
' file at the target path and follows the same order: Open, NewPage, BeginText, draw, EndText,
' Flush, Close. On failure both hand the document to CierraDocumento, delete the file and throw a
' new exception carrying the original message. Option Strict Off lets DataRow values and numbers
' be passed where ShowTextAligned expects strings.
Option Strict Off
Option Explicit On

Imports itextsharp
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports iTextSharp.text.html
Imports itextsharp.text.xml
Imports System.IO
Imports System.net.Mail
Imports System.Data.SqlClient

Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class

#Region " Métodos Generales "

    ''' <summary>
    ''' Writes the receipt for one reception to ArchivoPDF. The warehouse and origin header comes
    ''' from the first row, one detail line is drawn per row, and the observation text comes from
    ''' the last row. Every line goes on the first page, because intRenglon only grows from 160 by
    ''' 10 per row and no page break is taken. Neither ByRef argument is assigned here.
    ''' </summary>
    Public Sub AcuseReciboLote(ByRef IDRecepcionIngreso As String, _
                                        ByRef ArchivoPDF As String)

        'Declarando
        Dim objDocument As New iTextSharp.text.Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim objWriter As iTextSharp.text.pdf.PdfWriter
        Dim pdfContent As iTextSharp.text.pdf.PdfContentByte
        Dim pdfFont As iTextSharp.text.pdf.BaseFont

        ' Distance from the top edge, in points, of the next detail line. The first row lands 160
        ' points down, just under the column titles at 140.
        Dim intRenglon As Integer = 160
        Dim intPosDoc As Double = 0
        Dim dtDatos As DataTable
        ' Row index kept in step with the For Each loop. The loop body reads dtDatos.Rows(i)
        ' rather than rowDetalle, so i must rise by one each pass for both to name the same row.
        Dim i As Integer = 0

        Try
            ' Only the first table of the returned DataSet is used. An empty table skips all
            ' drawing, so no file is created and an existing file at ArchivoPDF is left in place.
            dtDatos = ObtieneDatosAcuseReciboLote(IDRecepcionIngreso).Tables(0)
            With dtDatos
                If .Rows.Count > 0 Then
                    'Eliminar el archivo si existe
                    If File.Exists(ArchivoPDF) Then
                        ' The old file is removed before the FileStream is opened in Create mode
                        ' with FileShare.None and handed to the writer.
                        System.IO.File.Delete(ArchivoPDF)
                    End If

                    'Creación del writer
                    objWriter = iTextSharp.text.pdf.PdfWriter.GetInstance(objDocument, New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None))

                    ' Apertura del documento
                    objDocument.Open()

                    'Obteniendo el área de contenido del documento
                    pdfContent = objWriter.DirectContent

                    objDocument.NewPage()

                    ' Text is placed with y measured up from the bottom edge, as in PDF, so
                    ' PageSize.LETTER.Height - n puts a line n points below the top.
                    pdfContent.BeginText()

                    '----------------------------------------------------------------------------
                    'Escribiendo nombre de la bodega
                    '----------------------------------------------------------------------------
                    pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                    pdfContent.SetColorFill(BaseColor.BLACK)
                    pdfContent.SetFontAndSize(pdfFont, 11)
                    ' Header values come from row 0 because i is still zero here. CStr throws if
                    ' Bodega is DBNull.
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_CENTER, CStr(dtDatos.Rows(i)("Bodega")), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 40, 0)

                    pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                    pdfContent.SetFontAndSize(pdfFont, 9)
                    ' Street and municipality of the warehouse are joined with a space on one
                    ' centred line, 50 points from the top.
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_CENTER, CStr(dtDatos.Rows(i)("CalleNumeroB") + " " + dtDatos.Rows(i)("DelegacionMunicipioB")), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 50, 0)
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "RECEPCION: " & IDRecepcionIngreso, PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 60, 0)

                    pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                    pdfContent.SetFontAndSize(pdfFont, 9)
                    ' Right alignment ends the date at x=550 whatever its length.
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CStr("FECHA: " & dtDatos.Rows(i)("Fecha")), 550, PageSize.LETTER.Height - 80, 0)

                    pdfContent.SetColorFill(BaseColor.GRAY)

                    pdfContent.SetColorFill(BaseColor.BLACK)
                    pdfContent.SetFontAndSize(pdfFont, 9)
                    ' The origin name and its two address lines are uppercased and stacked 10
                    ' points apart from x=40.
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(dtDatos.Rows(i)("Origen")), 40, PageSize.LETTER.Height - 90, 0)  'Cliente
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(dtDatos.Rows(i)("CalleNumeroO")), 40, PageSize.LETTER.Height - 100, 0)  'direccion1
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(dtDatos.Rows(i)("DelegacionMunicipioO")), 40, PageSize.LETTER.Height - 110, 0)   'DireccionEntrega2

                    pdfContent.SetFontAndSize(pdfFont, 8)
                    ' Column titles in 8-point bold. Their x positions (30, 110, 130, 430, 480,
                    ' 560) match those of the detail fields below, and CANTIDAD is right-aligned
                    ' at 560 like the amounts.
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DOCUMENTO ", 30, PageSize.LETTER.Height - 130, 0)
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "INGRESO ", 30, PageSize.LETTER.Height - 140, 0)
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DET ", 110, PageSize.LETTER.Height - 140, 0)
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "PRODUCTO ", 130, PageSize.LETTER.Height - 140, 0)
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "LOTE ", 430, PageSize.LETTER.Height - 140, 0)
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "UNIDAD ", 480, PageSize.LETTER.Height - 140, 0)
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "CANTIDAD ", 560, PageSize.LETTER.Height - 140, 0)

                    pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                    pdfContent.SetColorFill(BaseColor.BLACK)
                    pdfContent.SetFontAndSize(pdfFont, 9)

                    'Imprimiendo el detalle
                    For Each rowDetalle As DataRow In dtDatos.Rows

                        ' Detail fields are passed as row values, relying on Option Strict Off to
                        ' turn them into text.
                        pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dtDatos.Rows(i)("IDDocumentoIngreso"), 30, PageSize.LETTER.Height - intRenglon, 0)
                        pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dtDatos.Rows(i)("IDDetalleIngreso"), 110, PageSize.LETTER.Height - intRenglon, 0)
                        pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dtDatos.Rows(i)("Producto"), 130, PageSize.LETTER.Height - intRenglon, 0)
                        pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dtDatos.Rows(i)("LoteProveedor"), 430, PageSize.LETTER.Height - intRenglon, 0)
                        pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dtDatos.Rows(i)("IDUnidadMedidaIngreso"), 480, PageSize.LETTER.Height - intRenglon, 0)
                        ' CantidadAduana is shown with thousands separators and two decimals;
                        ' 1234.5 prints as 1,234.50 where comma and point are the culture's
                        ' separators. CDbl throws if the value is DBNull.
                        pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, Format(CDbl(dtDatos.Rows(i)("CantidadAduana")), "###,##0.00").ToString, 560, PageSize.LETTER.Height - intRenglon, 0)
                        intPosDoc = intPosDoc + CInt(dtDatos.Rows(i)("CantidadAduana"))
                        i = i + 1
                        intRenglon = intRenglon + 10

                    Next rowDetalle

                    ' After the loop i equals the row count, one past the last index. Stepping
                    ' back makes the observation below come from the last row.
                    i = i - 1
                    ' Two 10-point steps leave a blank line before the observation. With three
                    ' rows, the details sit at 160, 170 and 180, the label at 210 and the seven
                    ' observation lines at 220 through 280.
                    intRenglon = intRenglon + 10
                    pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                    pdfContent.SetColorFill(BaseColor.BLACK)
                    pdfContent.SetFontAndSize(pdfFont, 9)

                    intRenglon = intRenglon + 10
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "OBSERVACION: ", 30, PageSize.LETTER.Height - intRenglon, 0)
                    intRenglon = intRenglon + 10
                    ' Observacion is printed in seven slices of up to 100 characters, taken by Mid
                    ' at positions 1, 101 and so on up to 601, so only its first 700 characters
                    ' appear. A slice starting past the end is empty, so a 250-character note
                    ' fills three lines and leaves four blank. A DBNull note prints as blank
                    ' lines.
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(dtDatos.Rows(i)("Observacion").ToString(), 1, 100)), 30, PageSize.LETTER.Height - intRenglon, 0)
                    intRenglon = intRenglon + 10
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(dtDatos.Rows(i)("Observacion").ToString(), 101, 100)), 30, PageSize.LETTER.Height - intRenglon, 0)
                    intRenglon = intRenglon + 10
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(dtDatos.Rows(i)("Observacion").ToString(), 201, 100)), 30, PageSize.LETTER.Height - intRenglon, 0)
                    intRenglon = intRenglon + 10
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(dtDatos.Rows(i)("Observacion").ToString(), 301, 100)), 30, PageSize.LETTER.Height - intRenglon, 0)
                    intRenglon = intRenglon + 10
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(dtDatos.Rows(i)("Observacion").ToString(), 401, 100)), 30, PageSize.LETTER.Height - intRenglon, 0)
                    intRenglon = intRenglon + 10
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(dtDatos.Rows(i)("Observacion").ToString(), 501, 100)), 30, PageSize.LETTER.Height - intRenglon, 0)
                    intRenglon = intRenglon + 10
                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid(dtDatos.Rows(i)("Observacion").ToString(), 601, 100)), 30, PageSize.LETTER.Height - intRenglon, 0)

                    pdfContent.SetColorFill(BaseColor.GRAY)
                    pdfContent.EndText()

                    'Flush the byte buffer into the file
                    objWriter.Flush()
                    ' Close completes the PDF structure; until it runs the file is not a finished
                    ' document.
                    objDocument.Close()
                End If
            End With

        Catch Exp As Exception
            ' Cleanup is keyed on the file existing, not on how far the method got. A failure in
            ' the data call while an older file sits at the same path also closes the unopened
            ' document and deletes that file.
            If File.Exists(ArchivoPDF) Then
                CierraDocumento(objDocument, pdfContent)
                System.IO.File.Delete(ArchivoPDF)
            End If
            ' Only the message text of the original exception is carried into the new one.
            Throw New Exception("Error al generar archivo PDF (" & Exp.Message & ")")
        Finally
            pdfContent = Nothing
            objWriter = Nothing
            objDocument = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes the shipment report for IDEmbarque to ArchivoPDF. It lists each package label with
    ''' quantity and weight, grouped by consecutive IDDOCUMENTOSALIDA values, with a subtotal after
    ''' each group. Shipment totals sit at a fixed spot on the last page, followed by four signature
    ''' lines. Rows of one outbound document must be adjacent to form a single group; a document
    ''' whose rows are split gets one block per run.
    ''' </summary>
    Public Sub AcuseSalidaBCEtiqueta(ByRef IDEmbarque As String, _
                                  ByRef ArchivoPDF As String)

        'Declarando
        Dim objDocument As New iTextSharp.text.Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim objWriter As iTextSharp.text.pdf.PdfWriter
        Dim pdfContent As iTextSharp.text.pdf.PdfContentByte
        Dim pdfFont As iTextSharp.text.pdf.BaseFont

        ' Next line position in points from the top. The 240 start is replaced by 110 when the
        ' first row draws the header, and by 100 after each page break.
        Dim intRenglon As Integer = 240
        ' Running figures for the current group, printed and cleared at each group change and at
        ' the last row. dEmpaque counts rows, one package per row.
        Dim dPeso As Double = 0
        Dim dCantidad As Double = 0
        Dim dEmpaque As Integer = 0

        ' Shipment totals, fed from each group's figures when that group is closed.
        Dim TotalPeso As Double = 0
        Dim TotalCantidad As Double = 0
        Dim TotalEmpaque As Integer = 0

        ' Page number. The first page has no Hoja label; later pages show 2, 3 and so on.
        Dim NumeroHoja As Integer = 1
        Dim dsEmbarque As DataSet
        Dim dtEmbarque As DataTable

        ' i indexes the row being drawn and rCont counts rows drawn. They advance together, and
        ' rCont reaching Rows.Count marks the last row.
        Dim i As Integer = 0
        Dim rCont As Integer = 0

        ' The data call sits outside the Try, so its errors reach the caller unchanged and no file
        ' cleanup is attempted.
        dsEmbarque = ObtieneDatosAcuseSalidaEtiqueta(IDEmbarque)

        ' Id of the previous row's outbound document; a row whose id differs starts a new group.
        ' It starts as Nothing, which VB string comparison treats as an empty string.
        Dim strDocumentoSalida As String

        If dsEmbarque.Tables(0).Rows.Count > 0 Then

            Try

                dtEmbarque = dsEmbarque.Tables(0)

                With dtEmbarque

                    If dtEmbarque.Rows.Count > 0 Then

                        'Eliminar el archivo si existe
                        If File.Exists(ArchivoPDF) Then
                            System.IO.File.Delete(ArchivoPDF)
                        End If

                        'Creación del writer
                        objWriter = iTextSharp.text.pdf.PdfWriter.GetInstance(objDocument, New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None))

                        ' Apertura del documento
                        objDocument.Open()

                        'Obteniendo el área de contenido del documento
                        pdfContent = objWriter.DirectContent

                        objDocument.NewPage()

                        ' Coordinates below are measured from the top as Height - n, since PDF
                        ' places y = 0 at the bottom edge.
                        pdfContent.BeginText()

                        '----------------------------------------------------------------------------
                        'Escribiendo nombre de la bodega
                        '----------------------------------------------------------------------------
                        pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                        pdfContent.SetColorFill(BaseColor.BLACK)

                        'INFORMACION HEADER
                        For Each rowConceptos As DataRow In .Rows
                            ' The shipment header is drawn once, from the first row. Its date and
                            ' time come from the clock when the report is generated, not from the
                            ' data.
                            If rCont = 0 Then

                                pdfContent.SetFontAndSize(pdfFont, 9)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "GUIA DE EMBARQUE: " & IDEmbarque, (220), PageSize.LETTER.Height - 40, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "POR ETIQUETA MAESTRA / EMPAQUE " & IDEmbarque, (190), PageSize.LETTER.Height - 50, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "___________________________________________________________________________________________________________", (30), PageSize.LETTER.Height - 60, 0)

                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "FECHA: " & CStr(Now.Date), 550, PageSize.LETTER.Height - 70, 0)

                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "COMPAÑIA:         " & dtEmbarque.Rows(i)("COMPANIA"), 30, PageSize.LETTER.Height - 70, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "EMBARQUE:         " & dtEmbarque.Rows(i)("IDEMBARQUE"), 30, PageSize.LETTER.Height - 80, 0)

                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, FormatDateTime(Now, DateFormat.LongTime), 550, PageSize.LETTER.Height - 80, 0)

                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "BODEGA:           " & dtEmbarque.Rows(i)("BODEGA"), 30, PageSize.LETTER.Height - 90, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "ANDEN:            " & dtEmbarque.Rows(i)("IDANDEN"), 30, PageSize.LETTER.Height - 100, 0)

                                ' Grouping starts just below the header at 110, replacing the
                                ' initial 240.
                                intRenglon = 110
                            End If

                            ' A change of outbound document closes the running group, except
                            ' before the first row, and opens a new group header. CStr throws if
                            ' IDDOCUMENTOSALIDA is DBNull.
                            If CStr(dtEmbarque.Rows(i)("IDDOCUMENTOSALIDA")) <> strDocumentoSalida Then
                                'Agregar Totalizador
                                If rCont <> 0 Then
                                    ' Subtotal for the group that just ended: rule, counts, rule.
                                    ' Including the blank step after it, the block takes 30
                                    ' points.
                                    pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()

                                    pdfContent.SetFontAndSize(pdfFont, 9)
                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "___________________________________________________________________________________________________________", (30), PageSize.LETTER.Height - intRenglon, 0)
                                    intRenglon = intRenglon + 10
                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "# EMPAQUE", (80), PageSize.LETTER.Height - intRenglon, 0)
                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dEmpaque, (170), PageSize.LETTER.Height - intRenglon, 0)

                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "# PIEZAS", (280), PageSize.LETTER.Height - intRenglon, 0)
                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, dCantidad, (350), PageSize.LETTER.Height - intRenglon, 0)
                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "PESO", (430), PageSize.LETTER.Height - intRenglon, 0)
                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dPeso, (480), PageSize.LETTER.Height - intRenglon, 0)

                                    intRenglon = intRenglon + 10
                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "___________________________________________________________________________________________________________", (30), PageSize.LETTER.Height - intRenglon, 0)

                                    ' Group figures are moved into the shipment totals and then
                                    ' reset for the next group.
                                    TotalPeso = TotalPeso + dPeso
                                    TotalEmpaque = TotalEmpaque + dEmpaque
                                    TotalCantidad = TotalCantidad + dCantidad

                                    dPeso = 0
                                    dCantidad = 0
                                    dEmpaque = 0

                                    intRenglon = intRenglon + 10
                                End If

                                ' The group header spends 70 points. For the first group at 110,
                                ' the id prints at 120, type at 130, destination at 140, column
                                ' titles at 160, and the first detail row at 180.
                                pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                                pdfContent.SetFontAndSize(pdfFont, 9)

                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "___________________________________________________________________________________________________________", (30), PageSize.LETTER.Height - intRenglon, 0)
                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DOCUMENTO SALIDA: " & dtEmbarque.Rows(i)("IDDOCUMENTOSALIDA"), (30), PageSize.LETTER.Height - intRenglon, 0)
                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "TIPO SALIDA:      " & dtEmbarque.Rows(i)("TIPOSALIDA"), (30), PageSize.LETTER.Height - intRenglon, 0)
                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DESTINO:          " & dtEmbarque.Rows(i)("DESTINO"), (30), PageSize.LETTER.Height - intRenglon, 0)
                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "___________________________________________________________________________________________________________", (30), PageSize.LETTER.Height - intRenglon, 0)
                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "EMPAQUE / ETIQUETA", (100), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "CANTIDAD", (300), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "PESO", (450), PageSize.LETTER.Height - intRenglon, 0)
                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "___________________________________________________________________________________________________________", (30), PageSize.LETTER.Height - intRenglon, 0)

                                intRenglon = intRenglon + 10
                                pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                                pdfContent.SetFontAndSize(pdfFont, 9)

                            End If

                            pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                            pdfContent.SetFontAndSize(pdfFont, 9)
                            ' Each detail row prints label, quantity and weight, using an empty
                            ' string or 0 for DBNull. IIf evaluates both branches, which does not
                            ' throw here because reading a DBNull field returns DBNull.Value.
                            pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, IIf(dtEmbarque.Rows(i).IsNull("Etiqueta"), "", dtEmbarque.Rows(i)("Etiqueta")), (80), PageSize.LETTER.Height - intRenglon, 0)
                            pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, IIf(dtEmbarque.Rows(i).IsNull("Cantidad"), 0, dtEmbarque.Rows(i)("Cantidad")), (320), PageSize.LETTER.Height - intRenglon, 0)
                            pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, IIf(dtEmbarque.Rows(i).IsNull("Peso"), 0, dtEmbarque.Rows(i)("Peso")), (470), PageSize.LETTER.Height - intRenglon, 0)

                            ' Remembered so the next row can detect a document change.
                            strDocumentoSalida = dtEmbarque.Rows(i)("IDDOCUMENTOSALIDA")

                            ' Each row's weight and quantity are rounded to two decimals before
                            ' summing. Weights 1.234 and 2.346 add up as 1.23 + 2.35, giving about
                            ' 3.58.
                            dPeso = dPeso + Math.Round(IIf(dtEmbarque.Rows(i).IsNull("Peso"), 0, dtEmbarque.Rows(i)("Peso")), 2)
                            dCantidad = dCantidad + Math.Round(IIf(dtEmbarque.Rows(i).IsNull("Cantidad"), 0, dtEmbarque.Rows(i)("Cantidad")), 2)

                            i = i + 1
                            dEmpaque = dEmpaque + 1
                            intRenglon = intRenglon + 10

                            rCont = rCont + 1
                            ' Once a row pushes the position past 650, the page is ended and a new
                            ' one begins with only the Hoja label. The group header is not
                            ' repeated and rows continue at 100. Since positions move in steps of
                            ' 10, a row drawn at 650 is the one that triggers the break.
                            If intRenglon > 650 Then    'Indica que ya no hay renglones y hay que pasar a la siguente hoja
                                NumeroHoja = NumeroHoja + 1
                                'Cerrar hoja y cambiar a la otra
                                pdfContent.EndText()

                                objWriter.Flush()
                                objDocument.NewPage()

                                ' BeginText opens a text block on the new page; fill colour and
                                ' font are set again before drawing.
                                pdfContent.BeginText()

                                pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                                pdfContent.SetColorFill(BaseColor.BLACK)

                                pdfContent.SetFontAndSize(pdfFont, 11)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "Hoja: " & NumeroHoja, 80, PageSize.LETTER.Height - 60, 0)

                                pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()

                                ' This Helvetica face is only stored in pdfFont. The next detail
                                ' row applies its own font at size 9 before drawing.
                                pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                                intRenglon = 100

                            End If

                            ' The last row closes the final group and draws the shipment totals
                            ' and signatures; this is the only place the totals appear.
                            If rCont = (dtEmbarque.Rows.Count) Then

                                pdfFont = iTextSharp.text.FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont()
                                pdfContent.SetFontAndSize(pdfFont, 9)

                                ' Final subtotal block, 30 points like the others, except that its
                                ' piece count is left-aligned at 330.
                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "___________________________________________________________________________________________________________", (30), PageSize.LETTER.Height - intRenglon, 0)
                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "# EMPAQUE", (80), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dEmpaque, (170), PageSize.LETTER.Height - intRenglon, 0)

                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "# PIEZAS", (280), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dCantidad, (330), PageSize.LETTER.Height - intRenglon, 0)

                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "PESO", (430), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dPeso, (480), PageSize.LETTER.Height - intRenglon, 0)

                                ' Only this last group's sums are rounded again before being
                                ' added; earlier groups were added as summed.
                                TotalPeso = TotalPeso + Math.Round(dPeso, 2)
                                TotalEmpaque = TotalEmpaque + dEmpaque
                                TotalCantidad = TotalCantidad + Math.Round(dCantidad, 2)

                                dPeso = 0
                                dCantidad = 0
                                dEmpaque = 0

                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "___________________________________________________________________________________________________________", (30), PageSize.LETTER.Height - intRenglon, 0)

                                ' When the last subtotal reaches the area of the totals, the
                                ' totals go on a new page.
                                If intRenglon + 10 > 650 Then
                                    ' If a last row leaves the position at 610, the subtotal ends
                                    ' at 640, and 650 is not past 650, so the totals stay on this
                                    ' page. From 620 it ends at 650, 660 exceeds 650, and the
                                    ' totals move to a new page.
                                    NumeroHoja = NumeroHoja + 1
                                    pdfContent.EndText()
                                    objWriter.Flush()
                                    objDocument.NewPage()
                                    pdfContent.BeginText()
                                    pdfContent.SetColorFill(BaseColor.BLACK)
                                    ' pdfFont still holds the bold face set for the subtotal, so
                                    ' the Hoja label and the totals on the new page use
                                    ' Helvetica-Bold.
                                    pdfContent.SetFontAndSize(pdfFont, 11)
                                    pdfContent.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "Hoja: " & NumeroHoja, 80, PageSize.LETTER.Height - 60, 0)
                                    pdfContent.SetFontAndSize(pdfFont, 9)
                                End If

                                ' Totals and signature lines sit at fixed positions from the top
                                ' (650, 660, 720, 730) regardless of where the details ended.
                                intRenglon = 650
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "CANTIDAD EMBARQUE", (80), PageSize.LETTER.Height - intRenglon, 0)
                                intRenglon = 660
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "# EMPAQUE", (80), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, TotalEmpaque, (170), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "# PIEZAS", (280), PageSize.LETTER.Height - intRenglon, 0)
                                ' Totals are rounded to two decimals only for display.
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, Math.Round(TotalCantidad, 2), (330), PageSize.LETTER.Height - intRenglon, 0)

                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "PESO", (430), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, Math.Round(TotalPeso, 2), (480), PageSize.LETTER.Height - intRenglon, 0)

                                ' Four signature rules 130 points apart, captioned on the next
                                ' line with the four roles.
                                intRenglon = 720
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "_____________________", (50), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "_____________________", (180), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "_____________________", (310), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "_____________________", (440), PageSize.LETTER.Height - intRenglon, 0)

                                intRenglon = intRenglon + 10
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "EMBARCA", (80), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "VERIFICA", (210), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "TRANSPORTA", (330), PageSize.LETTER.Height - intRenglon, 0)
                                pdfContent.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "SEGURIDAD", (460), PageSize.LETTER.Height - intRenglon, 0)

                            End If

                        Next rowConceptos

                        ' EndText closes the text block of the last page before the writer is
                        ' flushed and the document closed.
                        pdfContent.EndText()
                        'Flush the byte buffer into the file
                        objWriter.Flush()
                        objDocument.Close()
                        dsEmbarque = Nothing
                        dtEmbarque = Nothing

                    End If
                End With

            Catch Exp As Exception
                ' As in AcuseReciboLote, cleanup depends only on a file existing at ArchivoPDF.
                If File.Exists(ArchivoPDF) Then
                    CierraDocumento(objDocument, pdfContent)
                    System.IO.File.Delete(ArchivoPDF)
                End If
                Throw New Exception("Error al generar archivo PDF (" & Exp.Message & ")")
            Finally
                pdfContent = Nothing
                objWriter = Nothing
                objDocument = Nothing
            End Try

        End If

    End Sub


#End Region

End Class
