' Builds two shipment PDFs with iTextSharp and writes each to the path the caller passes in.
' AcuseSalidaSYVELIN takes its header from the first data row. It then places one text line per
' row, moving down the page itself, and ends with totals and the observation of the last row.
' AcuseSalidaProductoELVOVIA reads shipment and detail records, then re-runs the detail query ten
' rows at a time. Each page is drawn through InsertarTabla, and the last page gets signature
' labels and a totals table. Both methods remove an existing file only when there is data. On
' failure they pass the document to CierraDocumento, delete the partial file and rethrow with the
' message wrapped. Option Strict Off lets Object values from DataRow cells go straight into
' ShowTextAligned and late-binds the arithmetic on Object locals.
Option Strict Off

Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class ReportePDF_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Every header field comes from row 0, because Rowlen stays 0 until the detail loop. When the
    ''' query returns no rows, nothing is written and an existing file at ArchivoPDF is left as it
    ''' is.
    ''' </summary>
    Public Sub AcuseSalidaSYVELIN(ByRef IDEmbarque As String, ByRef ArchivoPDF As String)
        'Estrucutura del PDF
        Dim mDocumento As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim mEscrituraPDF As PdfWriter
        Dim mContenidoPDF As PdfContentByte
        Dim mFuentePDF As BaseFont
        ' The distance from the top of the page, in points, of the next detail line. Each y is
        ' Height - verticalCaracter, so 240 puts the first row at 792 - 240 = 552, which is 30
        ' points below the column headings at 210.
        Dim verticalCaracter As Int32 = 240
        Dim TotalCantidad As Double = 0
        Dim TotalCantidadSurtida As Double = 0
        Dim mListaCSV As DataTable
        Dim Rowlen As Int32 = 0
        'Tratamos de generar pdf
        Try
            ' Only the first table of the returned DataSet is used.
            mListaCSV = Me.ObtieneDatosAcuseSalidaSYVELIN(IDEmbarque).Tables(0)
            If mListaCSV.Rows.Count > 0 Then
                If File.Exists(ArchivoPDF) Then File.Delete(ArchivoPDF)
                'Se define la estructura del PDF
                mEscrituraPDF = PdfWriter.GetInstance(mDocumento, New FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None))
                mDocumento.Open()
                mContenidoPDF = mEscrituraPDF.DirectContent
                'Se define el encabezado del PDF
                mDocumento.NewPage()
                'Se imprime
                mContenidoPDF.BeginText()
                ' Only the BaseFont is kept. The size of 12 is discarded, and SetFontAndSize sets
                ' the size that is drawn.
                mFuentePDF = FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont
                mContenidoPDF.SetColorFill(BaseColor.BLACK)
                mContenidoPDF.SetFontAndSize(mFuentePDF, 11)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "ALMACEN DE EJEMPLO", 325, PageSize.LETTER.Height - 10, 0)

                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "SALIDA   " & mListaCSV.Rows(Rowlen).Item("IDDocumentoSalida"), 325, PageSize.LETTER.Height - 130, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "FOLIO S: " & mListaCSV.Rows(Rowlen).Item("Nota1"), 325, PageSize.LETTER.Height - 140, 0)

                mContenidoPDF.SetFontAndSize(mFuentePDF, 9)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, mListaCSV.Rows(Rowlen).Item("Fecha"), 550, PageSize.LETTER.Height - 160, 0)
                mContenidoPDF.SetColorFill(BaseColor.GRAY)

                'Escribiendo datos
                mContenidoPDF.SetColorFill(BaseColor.BLACK)
                mContenidoPDF.SetFontAndSize(mFuentePDF, 9)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(mListaCSV.Rows(Rowlen).Item("Destino")), 40, PageSize.LETTER.Height - 170, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(mListaCSV.Rows(Rowlen).Item("CalleNumeroD")), 40, PageSize.LETTER.Height - 180, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(mListaCSV.Rows(Rowlen).Item("DelegacionMunicipioD")), 40, PageSize.LETTER.Height - 190, 0)

                'Escribimos el encabezado del detalle
                mContenidoPDF.SetFontAndSize(mFuentePDF, 8)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "TEMP:", 30, PageSize.LETTER.Height - 210, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "CODIGO ", 70, PageSize.LETTER.Height - 210, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DESCRIPCIÓN DEL PRODUCTO", 160, PageSize.LETTER.Height - 210, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DOC. ING.", 385, PageSize.LETTER.Height - 210, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "  CANT. ", 470, PageSize.LETTER.Height - 210, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "PESO ", 515, PageSize.LETTER.Height - 210, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "TOTAL ", 560, PageSize.LETTER.Height - 210, 0)

                ' The regular weight replaces the bold font for the detail rows. The bold font is
                ' fetched again for the totals.
                mFuentePDF = FontFactory.GetFont("Helvetica", 12, iTextSharp.text.Font.NORMAL).BaseFont
                mContenidoPDF.SetColorFill(BaseColor.BLACK)
                mContenidoPDF.SetFontAndSize(mFuentePDF, 7)
                'Escribe el detalle de productos que se surte
                For Each mDataRow As DataRow In mListaCSV.Rows
                    ' A row whose offset would exceed 772 (792 - 20) starts a new page at offset
                    ' 20. With a start of 240 and a step of 10, rows 0 to 53 fit on the first page
                    ' (the last at 770) and row 54 would be at 780, so it moves to page two. The
                    ' font is set again because a new page's content starts without one.
                    If verticalCaracter > PageSize.LETTER.Height - 20 Then
                        mContenidoPDF.EndText()
                        mDocumento.NewPage()
                        mContenidoPDF.BeginText()
                        mContenidoPDF.SetFontAndSize(mFuentePDF, 7)
                        verticalCaracter = 20
                    End If
                    ' Cells are read through Rowlen, not mDataRow. Rowlen advances once per pass,
                    ' so both refer to the same row.
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, mListaCSV.Rows(Rowlen).Item("Temperatura"), 30, PageSize.LETTER.Height - verticalCaracter, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, mListaCSV.Rows(Rowlen).Item("IDProducto"), 70, PageSize.LETTER.Height - verticalCaracter, 0)
                    ' Product names are cut to 51 characters to keep them left of the DOC. ING.
                    ' column at x 385.
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, If(mListaCSV.Rows(Rowlen).Item("NombreProducto").ToString.Length > 51, mListaCSV.Rows(Rowlen).Item("NombreProducto").ToString.Substring(0, 51), mListaCSV.Rows(Rowlen).Item("NombreProducto")), 160, PageSize.LETTER.Height - verticalCaracter, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, mListaCSV.Rows(Rowlen).Item("IDDocumentoIngreso"), 385, PageSize.LETTER.Height - verticalCaracter, 0)
                    ' CInt rounds Cantidad. The "###,###" pattern has no zero placeholder, so 1234
                    ' prints as "1,234" and 0 prints as an empty string.
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CInt(mListaCSV.Rows(Rowlen).Item("Cantidad")).ToString("###,###"), 460, PageSize.LETTER.Height - verticalCaracter, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, mListaCSV.Rows(Rowlen).Item("IDUnidadMedidaIngreso"), 480, PageSize.LETTER.Height - verticalCaracter, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CDbl(mListaCSV.Rows(Rowlen).Item("Detalle")).ToString("###,###"), 515, PageSize.LETTER.Height - verticalCaracter, 0)
                    ' Up to two decimals show: 1234.5 prints "1,234.5", and zero again prints
                    ' nothing.
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, CDbl(mListaCSV.Rows(Rowlen).Item("CantidadSurtida")).ToString("###,###.##"), 560, PageSize.LETTER.Height - verticalCaracter, 0)
                    ' The totals add the unrounded values, so TotalCantidad can differ from the
                    ' sum of the rounded figures printed per row.
                    TotalCantidad += CDbl(mListaCSV.Rows(Rowlen).Item("Cantidad"))
                    TotalCantidadSurtida += CDbl(mListaCSV.Rows(Rowlen).Item("CantidadSurtida"))
                    Rowlen += 1
                    verticalCaracter += 10
                Next mDataRow
                ' After the loop Rowlen equals the row count. Stepping back one makes it point at
                ' the last row, whose Observacion is printed below.
                Rowlen -= 1
                verticalCaracter += 10
                ' The totals line plus seven observation lines need 20 + 6 × 10 = 80 points. For
                ' example, an offset of 700 gives 780 > 772, so the block moves to a new page. The
                ' font is not reset here because it is set just below.
                If verticalCaracter + 80 > PageSize.LETTER.Height - 20 Then
                    mContenidoPDF.EndText()
                    mDocumento.NewPage()
                    mContenidoPDF.BeginText()
                    verticalCaracter = 20
                End If
                mFuentePDF = FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont
                mContenidoPDF.SetColorFill(BaseColor.BLACK)
                mContenidoPDF.SetFontAndSize(mFuentePDF, 9)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "TOTALES ----->", 300, PageSize.LETTER.Height - verticalCaracter, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, TotalCantidad.ToString("###,###.##"), 460, PageSize.LETTER.Height - verticalCaracter, 0)
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, TotalCantidadSurtida.ToString("###,###.##") + " LBS", 580, PageSize.LETTER.Height - verticalCaracter, 0)
                verticalCaracter += 20
                mContenidoPDF.SetFontAndSize(mFuentePDF, 9)
                ' The observation is printed in up to seven slices of 100 characters, which covers
                ' characters 1 to 700. Mid$ returns an empty string when the start is past the end
                ' of the text, so short observations leave blank lines.
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid$(mListaCSV.Rows(Rowlen).Item("Observacion"), 1, 100)), 30, PageSize.LETTER.Height - verticalCaracter, 0)
                verticalCaracter += 10
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid$(mListaCSV.Rows(Rowlen).Item("Observacion"), 101, 100)), 30, PageSize.LETTER.Height - verticalCaracter, 0)
                verticalCaracter += 10
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid$(mListaCSV.Rows(Rowlen).Item("Observacion"), 201, 100)), 30, PageSize.LETTER.Height - verticalCaracter, 0)
                verticalCaracter += 10
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid$(mListaCSV.Rows(Rowlen).Item("Observacion"), 301, 100)), 30, PageSize.LETTER.Height - verticalCaracter, 0)
                verticalCaracter += 10
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid$(mListaCSV.Rows(Rowlen).Item("Observacion"), 401, 100)), 30, PageSize.LETTER.Height - verticalCaracter, 0)
                verticalCaracter += 10
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid$(mListaCSV.Rows(Rowlen).Item("Observacion"), 501, 100)), 30, PageSize.LETTER.Height - verticalCaracter, 0)
                verticalCaracter += 10
                mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, UCase(Mid$(mListaCSV.Rows(Rowlen).Item("Observacion"), 601, 100)), 30, PageSize.LETTER.Height - verticalCaracter, 0)

                'Fin de marco de celdas
                mContenidoPDF.SetColorFill(BaseColor.GRAY)
                ' Text must be closed before the document is closed, and Close writes out the
                ' finished file.
                mContenidoPDF.EndText()
                mEscrituraPDF.Flush()
                mDocumento.Close()
            End If
        Catch ex As Exception
            ' The document goes to CierraDocumento before the delete. While the writer's
            ' FileShare.None stream is still open, File.Delete cannot remove the file.
            If File.Exists(ArchivoPDF) Then
                CierraDocumento(mDocumento, mContenidoPDF)
                File.Delete(ArchivoPDF)
            End If
            ' Callers receive a new Exception that carries only the original message text.
            Throw New Exception("Error al generar archivo PDF (" & ex.Message & ")")
        Finally
            ' Setting the locals to Nothing releases references only and closes nothing.
            mContenidoPDF = Nothing
            mEscrituraPDF = Nothing
            mDocumento = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Draws a landscape shipment guide for one detail line of a shipment. The detail rows are
    ''' paged ten per page, each page is fetched by its own query, and the last page adds signatures
    ''' and totals.
    ''' </summary>
    Public Sub AcuseSalidaProductoELVOVIA(ByRef IDEmbarque As String, _
                                  ByVal IDDetalleEmbarque As String, _
                                  ByRef ArchivoPDF As String)
        'Estrucutura del PDF
        Dim mDocumento As New Document(PageSize.LETTER.Rotate, 0, 0, 0, 0)
        Dim mEscrituraPDF As PdfWriter
        Dim mContenidoPDF As PdfContentByte
        Dim mFuentePDF As BaseFont

        ' Rotate swaps the page sides, so the height is 612 and the width is 792. Both are Object,
        ' so the subtractions below are late-bound.
        Dim dimensionY As Object = iTextSharp.text.PageSize.LETTER.Rotate().Height
        Dim dimensionX As Object = iTextSharp.text.PageSize.LETTER.Rotate().Width

        Dim dsAux As DataSet
        Dim dtAux, dtCab As DataTable
        Dim mDet As New DetalleSalida_Class
        Dim mCon As New DBNew_Class
        ' The queries from here up to the Try run outside its handler. Their exceptions propagate
        ' unwrapped, and no file cleanup happens for them.
        Dim Cadena As String = mDet.CreaCadenaGuiaDetalleEmbarqueElvovia(IDEmbarque, IDDetalleEmbarque, True)
        Dim Cadena2 As String
        Dim logo As Image
        'Tratamos de generar pdf
        'Inf Incremento: datos generales del documento
        'Inf Incremento: tamaño del logo
        Dim tamanioLogoX As Single = 5
        ' The logo's position is measured from the bottom-left corner: 5 points in and 540 up,
        ' which is 72 points below the top edge.
        Dim tamanioLogoY As Single = 540
        'Inf Incremento: datos para construir la guia
        Dim numLin As Object = 10
        Dim cont As Object = 0
        Dim rowlen As Object = 9
        Dim totPag As Object = 1
        Dim numPagActual As Object = 1
        ' The time is taken once, so every page shows the same timestamp, in 12-hour form with an
        ' AM/PM designator.
        Dim fecha As Object = Date.Now.ToString("dd/MM/yyyy hh:mm:ss tt")
        'Se agregan datos de Placa/Transportista/Observaciones
        Dim objDetalleEmbarque As New Embarque_Class
        Dim placa As Object = ""
        Dim transportista As Object = ""
        Dim observaciones As Object = ""

        objDetalleEmbarque.IDEmbarque = IDEmbarque

        ' Only Nota1, Nota2 and observacion of the first row are read, and a DBNull becomes "N/A".
        ' With no row found, all three stay empty strings.
        dsAux = objDetalleEmbarque.SeleccionaLlave
        dtAux = dsAux.Tables(0)

        If dtAux.Rows.Count > 0 Then

            If IsDBNull(dtAux.Rows(0)("Nota1")) = True Then
                placa = "N/A"
            Else
                placa = dtAux.Rows(0)("Nota1")
            End If


            If IsDBNull(dtAux.Rows(0)("Nota2")) = True Then
                transportista = "N/A"
            Else
                transportista = dtAux.Rows(0)("Nota2")
            End If

            If IsDBNull(dtAux.Rows(0)("observacion")) = True Then
                observaciones = "N/A"
            Else
                observaciones = dtAux.Rows(0)("observacion")
            End If

        End If

        If dsAux IsNot Nothing Then
            dsAux.Dispose()
            dsAux = Nothing
        End If
        If dtAux IsNot Nothing Then
            dtAux.Dispose()
            dtAux = Nothing
        End If


        Dim detalleEmbarque As New DetalleEmbarque_Class
        ' HttpContext.Current is Nothing outside a web request, and the session reads below would
        ' then fail. DirectCast to Long needs the session value boxed as a Long exactly.
        Dim httpCont As System.Web.HttpContext = System.Web.HttpContext.Current
        Dim cia As Object = DirectCast(httpCont.Session("CiaDesc"), String)
        Dim cveCia As Object = DirectCast(httpCont.Session("Cia"), Long)
        Dim recepcion As Object = ""

        detalleEmbarque.IDEmbarque = IDEmbarque
        detalleEmbarque.IDDetalleEmbarque = IDDetalleEmbarque

        detalleEmbarque.SeleccionaProceso()

        If IsDBNull(detalleEmbarque.IDRecepcionTransporte) Then
            recepcion = "N/A"
        Else
            recepcion = detalleEmbarque.IDRecepcionTransporte
        End If

        Try
            ' The first connection is disposed right after use. Every later query opens its own
            ' DBNew_Class.
            dsAux = mCon.ObtienConsulta(Cadena)
            mCon.Dispose()
            mCon = Nothing

            dtCab = dsAux.Tables(0)

            If dtCab.Rows.Count > 0 Then
                'SE CALCULA EL TOTAL DE PAGINAS QUE MANEJA EL REPORTE
                totPag = Math.Ceiling(dtCab.Rows.Count / numLin)
                If File.Exists(ArchivoPDF) Then File.Delete(ArchivoPDF)
                'Se define la estructura del PDF
                mEscrituraPDF = PdfWriter.GetInstance(mDocumento, New _
                    FileStream(ArchivoPDF, FileMode.Create, FileAccess.Write, FileShare.None))
                mDocumento.Open()
                mContenidoPDF = mEscrituraPDF.DirectContent

                'SE CREA LA CONDICION DE PAGINACION PARA LA GUIA
                While (dtCab.Rows.Count >= rowlen + 1) Or (totPag = numPagActual)

                    ' The detail query is wrapped in ROW_NUMBER ordered by its Det column, so that
                    ' query must return a Det column. The full query runs again for each page, and
                    ' only its FILA window is kept.
                    Cadena2 = ""
                    Cadena2 += "SELECT * FROM ( "
                    Cadena2 += "SELECT x.*, ROW_NUMBER() OVER (ORDER BY Det) AS FILA "
                    Cadena2 += "FROM (" & Cadena & ") as x "
                    Cadena2 += ") AS ALIAS WHERE FILA > " & cont.ToString & " AND FILA <= " & (rowlen + 1).ToString & " "

                    Dim mCon2 As New DBNew_Class
                    dtAux = mCon2.ObtienConsulta(Cadena2).Tables(0)
                    mCon2.Dispose()


                    'Se define el encabezado del PDF

                    mDocumento.NewPage()
                    'Se imprime
                    mContenidoPDF.BeginText()
                    mFuentePDF = FontFactory.GetFont("Helvetica-Bold", 12, iTextSharp.text.Font.NORMAL).BaseFont
                    mContenidoPDF.SetColorFill(BaseColor.BLACK)
                    mContenidoPDF.SetFontAndSize(mFuentePDF, 11)

                    'SE CREA EL LOGO DE LA EMPRESA
                    logo = Image.GetInstance("C:\WMS\WEB\LORSANIX\Images\logo-elvovia.jpg")
                    logo.SetAbsolutePosition(tamanioLogoX, tamanioLogoY)
                    mDocumento.Add(logo)

                    'Inf Incremento: en esta seccion se crean todos los datos de encabezado
                    mContenidoPDF.SetFontAndSize(mFuentePDF, 7)
                    ' "Page n of m" and the timestamp sit 10 points from the right edge (x = 782)
                    ' near the top.
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "Página " & numPagActual.ToString() & " de " & totPag.ToString(), dimensionX - 10, dimensionY - 30, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, fecha, dimensionX - 10, dimensionY - 20, 0)
                    mContenidoPDF.SetFontAndSize(mFuentePDF, 11)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "GUÍA DE EMBARQUE POR PRODUCTO", 5, dimensionY - 80, 0)

                    mContenidoPDF.SetFontAndSize(mFuentePDF, 9)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Datos Generales", 5, dimensionY - 89, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Bodega: " & detalleEmbarque.IDBodega.ToString & ". " & detalleEmbarque.NombreBodega, 5, dimensionY - 105, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Compañía: " & cveCia.ToString & ". " + cia, 300, dimensionY - 105, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Embarque: " + IDEmbarque, 5, dimensionY - 115, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Det. Embarque: " + IDDetalleEmbarque, 300, dimensionY - 115, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Andén: " & detalleEmbarque.IDAnden.ToString & ". " & detalleEmbarque.NombreAnden, 5, dimensionY - 125, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Recepción: " + recepcion, 300, dimensionY - 125, 0)

                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DETALLE DEL(LOS) DOCUMENTO(S): ", 5, dimensionY - 145, 0)

                    ' The vehicle, carrier and observation lines are drawn at the bottom of every
                    ' page, not only the last.
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Placa: " + placa, 5, 75, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Transportista: " + transportista, 5, 65, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Observaciones: " + observaciones, 5, 55, 0)

                    mContenidoPDF.SetFontAndSize(mFuentePDF, 7)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Elvovia S.A de C.V", 5, 30, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Usuario: " + Me.GetUserName(), 620, 30, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "RFC XAXX010101000", 5, 20, 0)
                    mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Calle Ejemplo # 100, Piso 1, Colonia Centro, 00000, Ciudad Ejemplo.", 5, 10, 0)

                    'Escribe el detalle de productos que se surte
                    mContenidoPDF.SetFontAndSize(mFuentePDF, 9)
                    ' The last page is either the one numbered totPag or the one whose upper bound
                    ' covers the remaining rows. With 20 rows, page 2 meets both (20 ≤ 20).
                    ' Signature labels go at y 110 and the totals table is drawn downward from y
                    ' 145.
                    If (numPagActual = totPag) Or (dtCab.Rows.Count <= rowlen + 1) Then
                        mContenidoPDF.SetFontAndSize(mFuentePDF, 9)
                        mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Embarca", 105, 110, 0)
                        mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Verifica", 280, 110, 0)
                        mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Transporta", 460, 110, 0)
                        mContenidoPDF.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Seguridad", 640, 110, 0)

                        'INF Incremento: Se sacan los totales que se manejan
                        Dim auxCadena As Object = mDet.CreaCadenaGuiaDetalleEmbarqueElvoviaTotal(IDEmbarque, IDDetalleEmbarque)
                        Dim dsTotales As DataSet
                        Dim mCon3 As New DBNew_Class
                        dsTotales = mCon3.ObtienConsulta(auxCadena)
                        mCon3.Dispose()

                        Dim dtTotales As DataTable = dsTotales.Tables(0)

                        'Inf Incremento: se insertan los Totales en el Archivo PDF
                        InsertarTabla(mContenidoPDF, dtTotales, New Single() {2, 3, 2, 1, 2, 3, 2, 2, 2, 2, 2, 2, 2, 2}, False, 5, 145)

                        'DESECHAMOS LA VARIABLE TOTALES
                        If dtTotales IsNot Nothing Then
                            dtTotales.Dispose()
                            dtTotales = Nothing
                        End If

                    End If

                    'Inf Incremento: se insertan las filas correspondientes al detalle de la guia en el Archivo PDF
                    InsertarTabla(mContenidoPDF, dtAux, New Single() {2, 3, 2, 1, 2, 3, 2, 2, 2, 2, 2, 2, 2, 2, 0}, True, 5, dimensionY - 150)

                    ' Moves the FILA window forward by one page: 0 to 10 becomes 10 to 20.
                    cont += numLin
                    rowlen += numLin
                    numPagActual += 1

                    ' Text is closed on each page before the next NewPage reopens it.
                    mContenidoPDF.EndText()
                    mEscrituraPDF.Flush()

                End While

                ' Closing once after the loop writes the file. An empty detail result skips all of
                ' this, and no file is created.
                mDocumento.Close()


            End If
        Catch ex As Exception
            If File.Exists(ArchivoPDF) Then
                CierraDocumento(mDocumento, mContenidoPDF)
                File.Delete(ArchivoPDF)
            End If
            Throw New Exception("Error al generar archivo PDF (" & ex.Message & ")")
        Finally
            mContenidoPDF = Nothing
            mEscrituraPDF = Nothing
            mDocumento = Nothing
            detalleEmbarque = Nothing
        End Try
    End Sub


    Public Function GetUserName() As String
        If TypeOf (My.User.CurrentPrincipal) Is System.Security.Principal.WindowsPrincipal Then
            Dim parts As String() = Split(My.User.Name, "\")
            Dim username As String = parts(1)
            Return username
        Else
            Return My.User.Name
        End If
    End Function


    'FUNCION GENERAL PARA INSERTAR UNA TABLA DESDE UN DATATABLE
    'INF: pCB- es el Campo del Documento 
    'INF: pTabla - recibe un datatable con el que se construira la tabla
    'INF: pDimensionColumnas - el total de columnas que se agregaran a la tabla
    'INF: pImprimeTitulo - define si se pondra el titulo para la tabla a construir
    Private Sub InsertarTabla(ByRef pCb As PdfContentByte, _
        ByRef pTabla As DataTable, _
        ByRef pDimensionColumnas() As Single, _
        ByVal pIncluirEncabezado As Boolean, ByVal iniciaX As Int32, _
        ByVal iniciaY As Int32)

        ' The table gets one column per DataTable column, so pDimensionColumnas must hold exactly
        ' that many relative widths or SetWidths throws.
        Dim tablaGeneral As New PdfPTable(pTabla.Columns.Count)
        ' The page width less 10 leaves 5 points on each side when iniciaX is 5. WriteSelectedRows
        ' needs TotalWidth set before it can lay out the columns.
        tablaGeneral.TotalWidth = pCb.PdfDocument.PageSize.Width - (10)
        tablaGeneral.SetWidths(pDimensionColumnas)
        tablaGeneral.SpacingBefore = 1
        tablaGeneral.SpacingAfter = 1
        'SE INCLUYE EL ENCABEZADO DE LA TABLA
        If pIncluirEncabezado = True Then
            ' Creamos una fuente que imprimiremos en negrita
            Dim _standardFontBlack As Font = FontFactory.GetFont("Helvetica-Bold", 8, Font.NORMAL)
            ' Header text uses Caption, which equals the column name unless the query sets
            ' otherwise.
            For Each columna As DataColumn In pTabla.Columns
                Dim celda As New PdfPCell(New Phrase(columna.Caption, _standardFontBlack))
                celda.Colspan = 1
                celda.Padding = 5
                celda.BackgroundColor = BaseColor.LightGray
                celda.HorizontalAlignment = PdfPCell.ALIGN_CENTER
                celda.VerticalAlignment = PdfPCell.ALIGN_TOP
                tablaGeneral.AddCell(celda)
            Next
        End If
        'SE ESCRIBEN LAS FILAS RESULTANTES DEL QUERY
        Dim _standardFontBlack1 As Font = FontFactory.GetFont("Courier", 7, Font.NORMAL)
        For Each fila As DataRow In pTabla.Rows
            For Each columna As DataColumn In pTabla.Columns
                ' CStr throws on a DBNull cell, so every value in the table must be non-null, or
                ' the error reaches the caller's catch.
                Dim celda As New PdfPCell(New Phrase(CStr(fila(columna)), _standardFontBlack1))
                celda.Colspan = 1
                celda.Padding = 3
                celda.HorizontalAlignment = PdfPCell.ALIGN_CENTER
                celda.VerticalAlignment = PdfPCell.ALIGN_TOP
                tablaGeneral.AddCell(celda)
            Next
        Next

        ' Rows 0 to -1 means all rows. The table is written as one block with its top edge at
        ' iniciaY, directly on the page content, and it does not break across pages.
        tablaGeneral.WriteSelectedRows(0, -1, iniciaX, iniciaY, pCb)

    End Sub


End Class
