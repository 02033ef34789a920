' Builds transport appointments and their PDF reports. Each public operation resets _Err and
' _ErrorStr, validates its arguments, copies them onto instance properties and transaction flags,
' calls the matching underscored routine, then clears _CitaTransporte. Callers read _Err and
' _ErrorStr afterwards instead of catching exceptions for missing input. Five operations run in
' their own transaction by setting both flags to "SI". The second RevisaCita, CumpleCita and
' CumplidaCita can join a caller's transaction and hand it back by reference. GenerarPDFCita
' builds the appointment PDF from IDBodega and IDCitaTransporte already set on the instance, and
' calls GenerarPDFDocumentoIngreso once per row, so both write to the same error fields.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Net.Mail
Imports System.Configuration
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO

''' <summary>
''' Operations pass their data to the underscored routines through instance properties rather than
''' parameters. Each public call therefore overwrites the IDUsuario, IDCitaTransporte and
''' transaction flags left by the previous one.
''' </summary>
Public Class Cita_Class
    Inherits LORSANIX.CitaComun_Class
    'Objetos


    '-----------FUNCIONES Y SUBRUTINAS PÚBLICOS------------
    Public Sub AgregaCita(ByVal sIDUsuario As String, ByVal iTipoDocumento As Integer, ByVal sIDDocumento As String, ByRef sIDCitaTransporte As String)
        ' Creates an appointment in its own transaction. Comparing a String to Nothing with = also
        ' matches an empty string, so "" is rejected as a missing user just like Nothing.
        _Err = False
        _ErrorStr = Nothing
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If Not _Err Then
            Me.IDUsuario = sIDUsuario
            Me.TipoDocumento = iTipoDocumento
            Me.ListaDocumentos = sIDDocumento
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            '
            Me._AgregaCita()
            ' The ByRef argument is only assigned on this path, so when validation fails the
            ' caller's variable keeps whatever value it had.
            sIDCitaTransporte = Me.IDCitaTransporte
            '
            _CitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The checks run in order and each failure overwrites _ErrorStr. With both IDs missing, _Err
    ''' is True and the message names the user, because that is the last check that failed.
    ''' </summary>
    Public Sub ModificaCita(ByVal sIDCitaTransporte As String, ByVal sIDUsuario As String, _
                            ByVal iTipoDocumento As Integer, ByVal sIDDocumento As String, _
                            Optional ByVal sIDPeriodo As String = Nothing)
        _Err = False
        _ErrorStr = Nothing
        If sIDCitaTransporte = Nothing Then _Err = True : _ErrorStr = "Falta el IDCitaTransporte"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If Not _Err Then
            Me.IDUsuario = sIDUsuario
            Me.IDCitaTransporte = sIDCitaTransporte
            Me.IDUsuario = sIDUsuario
            Me.TipoDocumento = iTipoDocumento
            Me.ListaDocumentos = sIDDocumento
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            ' sIDPeriodo is optional, and CInt turns a Nothing string into 0. Non-numeric text
            ' throws InvalidCastException here, outside the _Err mechanism.
            Me.IDPeriodoCita = CInt(sIDPeriodo)
            '
            Me._ModificaCita()
            '
            _CitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Assigns a dock to an existing appointment. _IDRecepcionTransporte is not validated and goes
    ''' straight to _AgregaAndenACita as a parameter, while the other values travel through instance
    ''' properties.
    ''' </summary>
    Public Sub AgregaAndenACita(ByVal sIDCitaTransporte As String, ByVal sIDUsuario As String, _
                                ByVal sIDAnden As String, ByVal _IDRecepcionTransporte As String)
        _Err = False
        _ErrorStr = Nothing
        If sIDCitaTransporte = Nothing Then _Err = True : _ErrorStr = "Falta el IDCitaTransporte"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If sIDAnden = Nothing Then _Err = True : _ErrorStr = "Falta el IDAnden"
        If Not _Err Then
            Me.IDUsuario = sIDUsuario
            Me.IDCitaTransporte = sIDCitaTransporte
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            ' The dock ID must be numeric text, since CInt throws on anything else rather than
            ' setting _Err.
            Me.IDAnden = CInt(sIDAnden)
            '
            Me._AgregaAndenACita(_IDRecepcionTransporte)
            '
            _CitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Deletes an appointment inside its own transaction. Only the appointment and user IDs are
    ''' set, so any TipoDocumento or ListaDocumentos left by an earlier call on this instance stay
    ''' as they were.
    ''' </summary>
    Public Sub EliminaCita(ByVal sIDCitaTransporte As String, ByVal sIDUsuario As String)
        _Err = False
        _ErrorStr = Nothing
        If sIDCitaTransporte = Nothing Then _Err = True : _ErrorStr = "Falta el IDCitaTransporte"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If Not _Err Then
            Me.IDUsuario = sIDUsuario
            Me.IDCitaTransporte = sIDCitaTransporte
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            '
            Me._EliminaCita()
            '
            _CitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Warehouse-wide review. For a Long, = Nothing compares against 0, so a warehouse ID of 0 is
    ''' reported as missing. This overload calls the parameterless _RevisaCita, while the
    ''' per-appointment overload below calls _RevisaCita(True).
    ''' </summary>
    Public Sub RevisaCita(ByVal lIDBodega As Long, ByVal sIDUsuario As String)
        _Err = False
        _ErrorStr = Nothing
        If lIDBodega = Nothing Then _Err = True : _ErrorStr = "Falta la IDBodega"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If Not _Err Then
            Me.IDBodega = lIDBodega
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            '
            Me._RevisaCita()
            '
            _CitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Per-appointment review that can join a caller's transaction. After the call, the ByRef
    ''' argument receives Me.TransaccionDB, so the caller gets back whatever transaction object the
    ''' routine left there, ready to pass into the next call of a chain.
    ''' </summary>
    Public Sub RevisaCita(ByVal sIDCitaTransporte As String, ByVal sIDUsuario As String, _
                          ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, _
                          ByRef oTransaccionDB As Object)
        _Err = False
        _ErrorStr = Nothing
        If sIDCitaTransporte = Nothing Then _Err = True : _ErrorStr = "Falta el IDCitaTransporte"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If sInicioTransaccion = Nothing Then _Err = True : _ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then _Err = True : _ErrorStr = "Falta el valor de FinTransaccion"
        '
        If sInicioTransaccion = "NO" Then
            ' A transaction is only required when the caller says it is not starting one. An
            ' object whose ToString yields an empty string counts as missing, the same as Nothing.
            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString() = Nothing Then _Err = True : _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        '
        If Not _Err Then
            Me.IDCitaTransporte = sIDCitaTransporte
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            ' The object is copied even when the flag is "SI", so a transaction passed alongside
            ' "SI" still lands in TransaccionDB.
            Me.TransaccionDB = oTransaccionDB
            '
            Me._RevisaCita(True)
            '
            oTransaccionDB = Me.TransaccionDB
            _CitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same validation order, "NO" check and transaction hand-back as the per-appointment
    ''' RevisaCita, but runs _CumpleCita.
    ''' </summary>
    Public Sub CumpleCita(ByVal sIDCitaTransporte As String, ByVal sIDUsuario As String, _
                          ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, _
                          ByRef oTransaccionDB As Object)
        _Err = False
        _ErrorStr = Nothing
        If sIDCitaTransporte = Nothing Then _Err = True : _ErrorStr = "Falta el IDCitaTransporte"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If sInicioTransaccion = Nothing Then _Err = True : _ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then _Err = True : _ErrorStr = "Falta el valor de FinTransaccion"
        '
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString() = Nothing Then _Err = True : _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        '
        If Not _Err Then
            Me.IDCitaTransporte = sIDCitaTransporte
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            '
            Me._CumpleCita()
            '
            oTransaccionDB = Me.TransaccionDB
            _CitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Mirrors CumpleCita and calls _CumplidaCita. Flags, validation and the returned transaction
    ''' object behave identically.
    ''' </summary>
    Public Sub CumplidaCita(ByVal sIDCitaTransporte As String, ByVal sIDUsuario As String, _
                          ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, _
                          ByRef oTransaccionDB As Object)
        _Err = False
        _ErrorStr = Nothing
        If sIDCitaTransporte = Nothing Then _Err = True : _ErrorStr = "Falta el IDCitaTransporte"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If sInicioTransaccion = Nothing Then _Err = True : _ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then _Err = True : _ErrorStr = "Falta el valor de FinTransaccion"
        '
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString() = Nothing Then _Err = True : _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        '
        If Not _Err Then
            Me.IDCitaTransporte = sIDCitaTransporte
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            '
            Me._CumplidaCita()
            '
            oTransaccionDB = Me.TransaccionDB
            _CitaTransporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes the appointment summary PDF and one PDF per listed income document. It returns their
    ''' file names as a comma-prefixed list: rows for D1 and D2 give ",D1.pdf,D2.pdf". IDBodega and
    ''' IDCitaTransporte must already be set on the instance. With no rows or a query error it
    ''' returns "" and sets _Err. Exceptions inside the Try are rethrown wrapped.
    ''' </summary>
    Public Function GenerarPDFCita() As String
        Dim document As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim writer As PdfWriter
        Dim canvas As PdfContentByte
        Dim baseFont As BaseFont
        ' The first configured value is concatenated directly with the ID, so the setting must end
        ' with a path separator. Appointment 57 becomes the folder value followed by 57.pdf.
        Dim strFileName As String = ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) & IDCitaTransporte & ".pdf"
        ' Offset from the top of the page for the first document row, 10 points below the column
        ' headers at 180.
        Dim line As Integer = 190
        Dim varTipoDocumento As Integer = 0
        Dim varCantidad As Double = 0
        Dim ListaDoctoIngresos As String = ""
        Dim CitaDoctoIngreso As New CitaDoctoIngreso_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim i As Integer = 0
        CitaDoctoIngreso.IDBodega = IDBodega
        CitaDoctoIngreso.IDCitaTransporte = IDCitaTransporte
        ' This query runs before the Try, so an exception from it is neither wrapped nor cleaned
        ' up by the Catch below.
        ds = CitaDoctoIngreso.SeleccionaCitaReportePDF()
        Try
            If CitaDoctoIngreso.Err Then
                _Err = True
                _ErrorStr = CitaDoctoIngreso.ErrorStr
            Else
                dt = ds.Tables(0)
                If dt.Rows.Count > 0 Then
                    ' The file is only created once rows exist, so an empty result leaves no file
                    ' on disk and only sets _Err.
                    ' Document.Close leaves the stream open with this PDF library, so it is closed after it.
                    Dim Flujo As New FileStream(strFileName, FileMode.Create, FileAccess.Write, FileShare.None)
                    writer = PdfWriter.GetInstance(document, Flujo)
                    document.Open()
                    canvas = writer.DirectContent
                    document.NewPage()
                    canvas.BeginText()

                    ' Only the BaseFont of this Helvetica font is used. The size 12 has no effect,
                    ' because SetFontAndSize sets every size explicitly below.
                    baseFont = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                    canvas.SetFontAndSize(baseFont, 9)
                    canvas.SetColorFill(BaseColor.BLACK)
                    ' PDF coordinates start at the bottom-left, so Height minus n puts text n
                    ' points below the top edge. On Letter (612 by 792 points) the company name is
                    ' centred at x 306, y 752.
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_CENTER, dt.Rows(i)("RazonSocialC"), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 40, 0)

                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DATOS DE CITA", 30, PageSize.LETTER.Height - 70, 0)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.SetFontAndSize(baseFont, 6)
                    ' The gray underscore string, drawn 2 points under the heading at a smaller
                    ' size, acts as a rule line.
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "____________________________________________________________________", 30, PageSize.LETTER.Height - 72, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.SetFontAndSize(baseFont, 7)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "FOLIO: " & dt.Rows(i)("IDCitaTransporte") & " FECHAHORA: " & dt.Rows(i)("FechaHoraInicio"), 40, PageSize.LETTER.Height - 80, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "ORIGEN: " & dt.Rows(i)("IDOrigen") & " " & dt.Rows(i)("NombreOrigen"), 40, PageSize.LETTER.Height - 90, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "EMAIL: " & dt.Rows(i)("CorreoElectronicoO"), 40, PageSize.LETTER.Height - 100, 0)

                    canvas.SetFontAndSize(baseFont, 9)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "ENTREGAR EN", 30, PageSize.LETTER.Height - 120, 0)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.SetFontAndSize(baseFont, 6)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "____________________________________________________________________", 30, PageSize.LETTER.Height - 122, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.SetFontAndSize(baseFont, 7)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "BODEGA: " & dt.Rows(i)("IDBodega") & " " & dt.Rows(i)("RazonSocialB"), 40, PageSize.LETTER.Height - 130, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DIRECCION: " & dt.Rows(i)("CalleNumeroB") & " CP: " & dt.Rows(i)("CodigoPostalB"), 40, PageSize.LETTER.Height - 140, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "TELEFONO: " & dt.Rows(i)("Telefono1B") & " FAX: " & dt.Rows(i)("FaxB"), 40, PageSize.LETTER.Height - 150, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "EMAIL: " & dt.Rows(i)("CorreoElectronicoB"), 40, PageSize.LETTER.Height - 160, 0)

                    canvas.SetFontAndSize(baseFont, 8)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DOCUMENTOS ", 220, PageSize.LETTER.Height - 180, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "No. SKUS ", 330, PageSize.LETTER.Height - 180, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "CANTIDAD ", 380, PageSize.LETTER.Height - 180, 0)
                    canvas.SetFontAndSize(baseFont, 6)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "_________________________________________________", 220, PageSize.LETTER.Height - 182, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.SetFontAndSize(baseFont, 7)

                    ' Rows are read through the counter i rather than dr. i must start at 0 and
                    ' advance exactly once per iteration to stay in step with the enumeration.
                    For Each dr As DataRow In dt.Rows
                        canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dt.Rows(i)("IDDocumentoIngreso"), 220, PageSize.LETTER.Height - line, 0)
                        canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, dt.Rows(i)("Variedad"), 330, PageSize.LETTER.Height - line, 0)
                        canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, dt.Rows(i)("CantidadPza"), 380, PageSize.LETTER.Height - line, 0)
                        ' Both columns pass through CInt before summing, so fractional quantities
                        ' round to whole numbers: 2.5 becomes 2 under banker's rounding. A DBNull
                        ' value throws into the Catch.
                        varTipoDocumento = varTipoDocumento + CInt(dt.Rows(i)("Variedad"))
                        varCantidad = varCantidad + CInt(dt.Rows(i)("CantidadPza"))
                        ' Each income document's own PDF is generated while this one is still
                        ' open. Its empty-result errors set the shared _Err even if the summary
                        ' completes. Its exceptions reach this method's Catch and also delete the
                        ' summary file. A document listed twice is generated twice, with the
                        ' second run overwriting the file.
                        Me.GenerarPDFDocumentoIngreso(dt.Rows(i)("IDDocumentoIngreso"))
                        line = line + 10
                        ' Only income-document files are listed; the appointment PDF itself is not
                        ' part of the returned string.
                        ListaDoctoIngresos = ListaDoctoIngresos + ("," & dt.Rows(i)("IDDocumentoIngreso") & ".pdf")
                        i += 1
                    Next
                    ' After the loop, i equals the row count, so stepping back once points at the
                    ' last row, which supplies the observation and footer. With 3 rows, i ends at
                    ' 2.
                    i -= 1

                    canvas.SetFontAndSize(baseFont, 6)
                    canvas.SetColorFill(BaseColor.GRAY)
                    ' With 3 rows, the entries sit at 190, 200 and 210 and line ends at 220. This
                    ' rule is drawn at 210, underlining the last row, and the totals at 220.
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "_________________________________________________", 220, PageSize.LETTER.Height - line + 10, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.SetFontAndSize(baseFont, 8)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Totales ", 220, PageSize.LETTER.Height - line, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, varTipoDocumento.ToString, 330, PageSize.LETTER.Height - line, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, varCantidad.ToString, 380, PageSize.LETTER.Height - line, 0)

                    canvas.SetFontAndSize(baseFont, 6)
                    ' The footer uses fixed offsets of 750 to 770 from the top, that is 42 down to
                    ' 22 points above the bottom of a Letter page, whatever the number of rows.
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "OBSERVACION: " & dt.Rows(i)("ObservacionC"), 30, PageSize.LETTER.Height - 750, 0)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "_______________________________________________________________________________________________________________________________________________________________", 30, PageSize.LETTER.Height - 752, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "DIRECCION: " & dt.Rows(i)("CalleNumeroC") & " CP: " & dt.Rows(i)("CodigoPostalC"), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 760, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "TELEFONO: " & dt.Rows(i)("Telefono1C") & " FAX: " & dt.Rows(i)("FaxC") & " EMAIL: " & dt.Rows(i)("CorreoElectronicoC"), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 770, 0)
                    canvas.EndText()
                    ' Ending the text block, flushing and closing the document in this order
                    ' completes the PDF before the file stream is released.
                    writer.Flush()
                    document.Close()
                    Flujo.Close()
                Else
                    _Err = True
                    _ErrorStr = "No hay registros para generar el reporte."
                End If
            End If

        Catch ex As Exception
            ' Cleanup runs only for a file that was actually created. A failure before the stream
            ' opened goes straight to the rethrow.
            If (File.Exists(strFileName)) Then
                ReportePDF_Class.CierraDocumento(document, canvas)
                File.Delete(strFileName)
            End If
            ' The caller receives a plain Exception whose message embeds the original one.
            Throw New Exception("Error al generar archivo PDF (" & ex.Message & ")")
        Finally
            canvas = Nothing
            writer = Nothing
            document = Nothing
            CitaDoctoIngreso = Nothing
        End Try
        ' Returns "" when no rows were drawn, since the list only grows inside the row loop.
        Return ListaDoctoIngresos
    End Function

    ''' <summary>
    ''' Builds a single income-document PDF named after the trimmed document ID, and the same
    ''' trimmed value keys the detail query. The argument is ByRef but only read. Errors go to the
    ''' same _Err and _ErrorStr used by GenerarPDFCita, so an empty result here flags the whole
    ''' instance.
    ''' </summary>
    Sub GenerarPDFDocumentoIngreso(ByRef _sIDDocumentoIngreso As String)
        Dim document As New Document(PageSize.LETTER, 0, 0, 0, 0)
        Dim writer As PdfWriter
        Dim canvas As PdfContentByte
        Dim baseFont As BaseFont
        Dim strFileName As String = ConfigurationSettings.AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) & _sIDDocumentoIngreso.Trim & ".pdf"
        ' Detail rows start 10 points below the column headers drawn at 150.
        Dim line As Integer = 160
        Dim varCantidad As Double = 0
        Dim CitaDoctoIngreso As New CitaDoctoIngreso_Class

        Try
            CitaDoctoIngreso.IDDocumentoIngreso = _sIDDocumentoIngreso.Trim
            ' Unlike in GenerarPDFCita, this query runs inside the Try, so its exceptions are
            ' wrapped and rethrown like drawing errors.
            Dim ds As DataSet = CitaDoctoIngreso.SeleccionaDocumentoIngresoReportePDF()
            If CitaDoctoIngreso.Err Then
                _Err = True
                _ErrorStr = CitaDoctoIngreso.ErrorStr
            Else
                Dim dt As DataTable = ds.Tables(0)
                Dim i As Integer = 0
                If dt.Rows.Count > 0 Then
                    ' Document.Close leaves the stream open with this PDF library, so it is closed after it.
                    Dim Flujo As New FileStream(strFileName, FileMode.Create, FileAccess.Write, FileShare.None)
                    writer = PdfWriter.GetInstance(document, Flujo)
                    document.Open()
                    canvas = writer.DirectContent
                    document.NewPage()
                    canvas.BeginText()

                    baseFont = FontFactory.GetFont(FontFactory.HELVETICA, 12, Font.NORMAL).BaseFont
                    canvas.SetFontAndSize(baseFont, 9)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_CENTER, dt.Rows(i)("RazonSocialC"), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 40, 0)

                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DOCUMENTO INGRESO", 30, PageSize.LETTER.Height - 70, 0)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.SetFontAndSize(baseFont, 6)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "____________________________________________________________________", 30, PageSize.LETTER.Height - 72, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.SetFontAndSize(baseFont, 7)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DOCUMENTO: " & dt.Rows(i)("IDDocumentoIngreso"), 40, PageSize.LETTER.Height - 80, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "BODEGA: " & dt.Rows(i)("IDBodega") & " " & dt.Rows(i)("RazonSocialB"), 40, PageSize.LETTER.Height - 90, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "TIPO INGRESO: " & dt.Rows(i)("NombreIngreso"), 40, PageSize.LETTER.Height - 100, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "ORIGEN: " & dt.Rows(i)("IDOrigen") & " " & dt.Rows(i)("NombreOrigen"), 40, PageSize.LETTER.Height - 110, 0)

                    canvas.SetFontAndSize(baseFont, 9)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "DETALLES DEL DOCUMENTO", 30, PageSize.LETTER.Height - 130, 0)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.SetFontAndSize(baseFont, 6)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "____________________________________________________________________", 30, PageSize.LETTER.Height - 132, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.SetFontAndSize(baseFont, 8)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "IDPRODUCTO ", 40, PageSize.LETTER.Height - 150, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "NOMBRE ", 130, PageSize.LETTER.Height - 150, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, "CANTIDAD ", 480, PageSize.LETTER.Height - 150, 0)
                    canvas.SetFontAndSize(baseFont, 6)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "________________________________________________________________________________________________________________________________________", 40, PageSize.LETTER.Height - 152, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.SetFontAndSize(baseFont, 7)

                    ' Rows are not paginated. Starting at 160 and stepping 10, the 59th row lands
                    ' at 740, just above the observation line at 750.
                    For Each dr As DataRow In dt.Rows
                        canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dt.Rows(i)("IDDetalleIngreso"), 30, PageSize.LETTER.Height - line, 0)
                        canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dt.Rows(i)("IDProducto"), 40, PageSize.LETTER.Height - line, 0)
                        canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, dt.Rows(i)("NombreProducto"), 130, PageSize.LETTER.Height - line, 0)
                        canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, dt.Rows(i)("CantidadPedida"), 480, PageSize.LETTER.Height - line, 0)
                        ' CantidadPedida is summed through CInt, so fractional amounts round to
                        ' whole units in the total.
                        varCantidad = varCantidad + CInt(dt.Rows(i)("CantidadPedida"))
                        i += 1
                        line = line + 10
                    Next
                    ' Steps i back to the last row, whose observation and contact fields fill the
                    ' footer.
                    i -= 1

                    canvas.SetFontAndSize(baseFont, 6)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "________________________________________________________________________________________________________________________________________", 40, PageSize.LETTER.Height - line + 10, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.SetFontAndSize(baseFont, 8)
                    ' The totals label sits at x 430, just left of the quantity column, which is
                    ' right-aligned at 480.
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "Totales ", 430, PageSize.LETTER.Height - line, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_RIGHT, varCantidad.ToString, 480, PageSize.LETTER.Height - line, 0)

                    canvas.SetFontAndSize(baseFont, 6)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "OBSERVACION: " & dt.Rows(i)("Observacion"), 30, PageSize.LETTER.Height - 750, 0)
                    canvas.SetColorFill(BaseColor.GRAY)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_LEFT, "_______________________________________________________________________________________________________________________________________________________________", 30, PageSize.LETTER.Height - 752, 0)
                    canvas.SetColorFill(BaseColor.BLACK)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "DIRECCION: " & dt.Rows(i)("CalleNumeroC") & " CP: " & dt.Rows(i)("CodigoPostalC"), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 760, 0)
                    canvas.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "TELEFONO: " & dt.Rows(i)("Telefono1C") & " FAX: " & dt.Rows(i)("FaxC") & " EMAIL: " & dt.Rows(i)("CorreoElectronicoC"), PageSize.LETTER.Width / 2, PageSize.LETTER.Height - 770, 0)
                    canvas.EndText()
                    writer.Flush()
                    document.Close()
                    Flujo.Close()
                Else
                    _Err = True
                    _ErrorStr = "No hay registros para generar el reporte."
                End If
            End If
        Catch ex As Exception
            ' As in the summary, the partial file is closed and deleted only when it already
            ' exists on disk.
            If (File.Exists(strFileName)) Then
                ReportePDF_Class.CierraDocumento(document, canvas)
                File.Delete(strFileName)
            End If
            Throw New Exception("Error al generar archivo PDF (" & ex.Message & ")")
        Finally
            canvas = Nothing
            writer = Nothing
            document = Nothing
            CitaDoctoIngreso = Nothing
        End Try
    End Sub
End Class
