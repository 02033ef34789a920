' Tests that drive receiving pages through a signed-in Navegador as C7ADMIN and check each page's
' effect outside the page: label text in the spool folder, mail files, PDF content and rows
' written to tables. Each test gets a DBNew_Class from CreaRecepcion, adds its own rows with
' EjecutaQuery, opens pages, fills fields and clicks buttons, then asserts on page text, query
' results or files. A Finally block in each test runs LimpiaRecepcion, plus any other restore the
' test needs, so the shared data is reset whether the assertions pass or fail. Correo and
' BorraCorreo find mail files by matching their Subject header line: the tests that check mail
' delete old matches first, so that Correo can only return a mail written by the current run.
Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

' Receiving jobs with an outside need, each through its page: label files in the spool folder
' (H12), mail through the SMTP stand-in (H9), PDFs (strRutaPDF / strRutaArchivoAdjunto) and the
' interface tables (H2). They run as their own user C7ADMIN (role 1, warehouse 1) and share one
' reception: document C7DI1 (receipt type 9300, product C7P1) with pallet C7CJ1.
Public Class EntradasExternosTests
    Inherits PruebaEnSitio

    ' The mail the SMTP stand-in wrote with subject Asunto: its headers and parts, each base64 part
    ' decoded; "" when none.
    Private Shared Function Correo(ByVal Asunto As String) As String
        ' Scans every .eml file in the mail folder and stops at the first whose subject matches,
        ' so any leftover file with the same subject could be returned instead of the current
        ' run's mail.
        For Each Archivo As String In Directory.GetFiles("/tmp/lorsanix/mail", "*.eml")
            Dim Texto As String = File.ReadAllText(Archivo)
            ' Multiline lets ^ and $ match at each header line, and the optional \r allows CRLF
            ' line ends, because $ matches only before \n. Escaping the subject makes its dots
            ' match literally.
            If Not Regex.IsMatch(Texto, "^Subject: " & Regex.Escape(Asunto) & "\r?$", RegexOptions.Multiline) Then Continue For
            ' The lookbehind only accepts a run that starts right after a blank line, which is
            ' where MIME part bodies begin. Headers contain spaces and colons, so they never form
            ' a 16-character base64 run, and only part bodies are replaced by their UTF-8 decoded
            ' text.
            Return Regex.Replace(Texto, "(?<=\n\r?\n)[A-Za-z0-9+/=\r\n]{16,}", Function(M) Encoding.UTF8.GetString(Convert.FromBase64String(M.Value)))
        Next
        ' With no matching file the empty string is returned, so the callers' Contains assertions
        ' then fail.
        Return ""
    End Function

    ' Removes the mails with subject Asunto that earlier runs left.
    Private Shared Sub BorraCorreo(ByVal Asunto As String)
        For Each Archivo As String In Directory.GetFiles("/tmp/lorsanix/mail", "*.eml")
            ' Unlike Correo, this deletes every matching file, not only the first one.
            If Regex.IsMatch(File.ReadAllText(Archivo), "^Subject: " & Regex.Escape(Asunto) & "\r?$", RegexOptions.Multiline) Then File.Delete(Archivo)
        Next
    End Sub

    ' ent_ReimpresionConjunto (H12): the ticked pallet's label, built from its receipt type's
    ' template at the pallet level, goes to the spool folder under the chosen printer's name.
    <Fact>
    Public Sub ReimpresionConjuntoDejaLaEtiquetaDelPallet()
        ' When EnOtroDominio is true the test returns before any setup, and xUnit counts it as
        ' passed.
        If EnOtroDominio() Then Return
        ' The returned DBNew_Class is used both for the extra setup queries and for the cleanup in
        ' Finally.
        Dim DB As DBNew_Class = CreaRecepcion()
        ' The return of this first call is discarded. Only the call made after printing is
        ' asserted.
        EtiquetaEnCola("C7ZEBRAC7ADMINConjunto00.txt")
        Try
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_ReimpresionConjunto.aspx?IDBodega=1&IDConjuntoFiltro=C7CJ1")
            ' The pallet filter comes in through the query string, and the grid is only filled
            ' after cmdAplicaFiltro is clicked.
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("C7DI1", N.Texto)
            ' Fills the row's check box and the printer list, then posts the print button. The
            ' chosen printer name becomes the start of the spool file name.
            N.Llena(N.Nombre("chkImprime"), "on").Llena(N.Nombre("ddlIDImpresora"), "C7ZEBRA").Clic(N.Nombre("cmdImprimir"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Impresión completada con exito", N.Html)
            ' The expected text is the pallet, then the product, each on its own CRLF line,
            ' followed by one more CRLF after the last field.
            Assert.Equal("^XA" & vbCrLf & "^FDC7CJ1" & vbCrLf & "^FDC7P1" & vbCrLf & vbCrLf, EtiquetaEnCola("C7ZEBRAC7ADMINConjunto00.txt"))
        Finally
            ' Cleanup runs even when an assertion above throws, so later tests start from the same
            ' reception.
            DB.EjecutaQuery(LimpiaRecepcion)
        End Try
    End Sub

    ' ent_PesoProducto (H12): a weight accepted for a weighed product, with "print on accept"
    ' ticked, goes to the spool folder as the product's label (line number and weight).
    <Fact>
    Public Sub PesoProductoImprimeLaEtiquetaDelPeso()
        If EnOtroDominio() Then Return
        Dim DB As DBNew_Class = CreaRecepcion()
        EtiquetaEnCola("C7ADMINProducto93010.txt")
        Try
            ' Adds a type-6 template with three fields in this order: product, line number,
            ' weight. The product configuration row copies receipt type 9300's settings, but
            ' wherever the column list names IDEtiqueta the select puts the constant 9301 in its
            ' place, so the product points at the new template.
            DB.EjecutaQuery(Criterio &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9301, 'Peso C7', 6, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9301, 1, 'IDProducto', 'SI', '^FD');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9301, 2, 'Detalle', 'SI', '^FD');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9301, 3, 'Peso', 'SI', '^FD');" &
                " Insert Into ConfiguracionProductoIngreso (IDBodega, IDCompania, IDProducto, " & Configuracion & ")" &
                " Select IDBodega, IDCompania, 'C7P1', " & Configuracion.Replace("IDEtiqueta", "9301") & " From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 9300")
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_PesoProducto.aspx")
            ' The weight 12.5 is typed with a dot, and the same text appears unchanged in the
            ' label.
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtProductoID"), "C7P1").Llena(N.Nombre("txtPeso"), "12.5")
            N.Llena(N.Nombre("chAceptarImprimir"), "on").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Impresión completada con exito", N.Html)
            ' Fields come out in IDDetalleEtiqueta order (1, 2, 3), each prefixed by its '^FD'
            ' value and ended by CRLF because SaltoLinea is 'SI': C7P1, then 1, then 12.5.
            Assert.Equal("^FDC7P1" & vbCrLf & "^FD1" & vbCrLf & "^FD12.5" & vbCrLf & vbCrLf, EtiquetaEnCola("C7ADMINProducto93010.txt"))
        Finally
            DB.EjecutaQuery(LimpiaRecepcion)
        End Try
    End Sub

    ' ent_DoctosEntEnAnden (H9): associating a pending document with the truck at dock 9300,
    ' with the receipt type's EnviarAlerta on, e-mails the supplier the reception and the lines to verify.
    <Fact>
    Public Sub DoctosEnAndenAvisaAlProveedor()
        If EnOtroDominio() Then Return
        Dim DB As DBNew_Class = CreaRecepcion()
        ' The subject is fixed per document, so it both finds the mail and tells it apart from the
        ' acknowledgement mail of the other test.
        Dim Asunto As String = "Documento C7DI1 Por Verificarse. By receive and verify"
        BorraCorreo(Asunto)
        Try
            ' The alert flag is set per warehouse, company and receipt type. Only type 9300's row
            ' is changed here.
            DB.EjecutaQuery("Update ConfiguracionIngreso Set EnviarAlerta = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 9300")
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_DoctosEntEnAnden.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAnden"), "9300").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("C7DI1", N.Texto)
            ' Posting cmdAsocia with the row ticked is what links the document to the truck's
            ' reception and triggers the mail.
            N.Llena(N.Nombre("chkAsocia"), "on").Clic(N.Nombre("cmdAsocia"))
            Assert.Equal("", N.ErrorServidor)
            ' The link is stored in RecepcionDoctoIngreso, and the assertion checks that it points
            ' at reception C7RT1.
            Assert.Equal("C7RT1", DB.ObtienePrimerDato("Select IDRecepcionTransporte From RecepcionDoctoIngreso Where IDDocumentoIngreso = 'C7DI1'"))
            ' The text is decoded so that the HTML body, including the accented "recepción", can
            ' be matched as plain text.
            Dim Recibido As String = Correo(Asunto)
            Assert.Contains("To: proveedor.c7@prueba.local", Recibido)
            Assert.Contains("No. De recepción: <b>C7RT1</b>", Recibido)
            Assert.Contains("<td>C7P1</td><td>Caja C7</td>", Recibido)
        Finally
            DB.EjecutaQuery(LimpiaRecepcion)
        End Try
    End Sub

    ' ent_ReporteAcuseReciboXRecepcion (PDF): the reprint link of a closed reception (PDF=true)
    ' writes the acknowledgement PDF to strRutaPDF (relative to src/, where start.sh runs the site)
    ' and sends the browser to it: reception, supplier, document line, observation.
    <Fact>
    Public Sub ReimpresionAcuseReciboGeneraElPdf()
        If EnOtroDominio() Then Return
        ' The current directory is saved here and restored in Finally, since the whole process
        ' shares it.
        Dim Carpeta As String = Environment.CurrentDirectory
        ' strRutaPDF is relative, and Path.GetFullPath resolves it against the current directory,
        ' so both the site and the test must resolve it from the application's root.
        Environment.CurrentDirectory = Web.HttpRuntime.AppDomainAppPath
        Dim DB As DBNew_Class = CreaRecepcion()
        Dim Pdf As String = Path.GetFullPath(ConfigurationSettings.AppSettings("strRutaPDF") & "C7RT1.pdf")
        ' File.Delete does nothing when the file is absent. Removing a stale PDF first means the
        ' reader can only open the file this run writes.
        File.Delete(Pdf)
        Try
            DB.EjecutaQuery("Update DetalleIngreso Set CantidadAduana = 10, Nota2 = '2' Where IDDocumentoIngreso = 'C7DI1';" &
                " Insert Into HistRecepcionDetIngreso (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('C7RT1', 'C7DI1', 1, 10, 10, 10);" &
                " Insert Into HistTransRecepcionTransporte (FechaHora, IDUsuario, IDTipoTransaccion, IDRecepcionTransporte, IDBodega, IDCompania, Nota1, Observacion) Values ('2024-03-05 10:00:00', 'C7ADMIN', 40, 'C7RT1', 1, 1, '4', 'Sin danos')")
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_ReporteAcuseReciboXRecepcion.aspx?IDRecepcion=C7RT1&Tipo=1&PDF=true&TipoReporte=General")
            ' The final page address being the PDF shows that the browser was redirected to the
            ' written file.
            Assert.Equal("PDF/C7RT1.pdf", N.Pagina)
            Dim Lector As New iTextSharp.text.pdf.PdfReader(Pdf)
            ' PDF content streams hold shown text as string literals in parentheses, so the
            ' assertions below search for "(…)". Page numbers in PdfReader start at 1.
            Dim Contenido As String = Encoding.Default.GetString(Lector.GetPageContent(1))
            Lector.Close()
            ' The closing observation 'Sin danos' appears upper-cased in the output, as asserted
            ' at the end.
            Assert.Contains("(RECEPCION: C7RT1)", Contenido)
            Assert.Contains("(PROVEEDOR C7 SA)", Contenido)
            Assert.Contains("(C7DI1)", Contenido)
            Assert.Contains("(C7P1  Caja C7)", Contenido)
            Assert.Contains("(SIN DANOS)", Contenido)
        Finally
            DB.EjecutaQuery(LimpiaRecepcion)
            File.Delete(Pdf)
            ' The directory is restored last, after the delete above has used the full path
            ' already resolved.
            Environment.CurrentDirectory = Carpeta
        End Try
    End Sub

    ' ent_ReporteAcuseReciboXRecepcion (PDF, SYVELIN layout): two alike lines of 10 units with
    ' factor 2 print as one row whose TOTAL is 20 x 2 = 40, the factor taken once.
    <Fact>
    Public Sub ReimpresionAcuseReciboSyvelinAplicaUnaVezElFactor()
        If EnOtroDominio() Then Return
        Dim Carpeta As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Web.HttpRuntime.AppDomainAppPath
        Dim DB As DBNew_Class = CreaRecepcion()
        Dim Pdf As String = Path.GetFullPath(ConfigurationSettings.AppSettings("strRutaPDF") & "C7RT1.pdf")
        File.Delete(Pdf)
        Try
            DB.EjecutaQuery("Update DetalleIngreso Set CantidadAduana = 10, Nota2 = '2' Where IDDocumentoIngreso = 'C7DI1';" &
                " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, CantidadRecibida, IDEstadoIngreso, IDEstadoCalidad, CajaXConjunto, UnidadXCaja, CantidadAduana, Nota2)" &
                " Values ('C7DI1', 2, 1, 'C7P1', 10, 10, 1, 'A', 1, 10, 10, '2');" &
                " Insert Into HistRecepcionDetIngreso (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('C7RT1', 'C7DI1', 1, 10, 10, 10);" &
                " Insert Into HistRecepcionDetIngreso (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('C7RT1', 'C7DI1', 2, 10, 10, 10);" &
                " Insert Into HistTransRecepcionTransporte (FechaHora, IDUsuario, IDTipoTransaccion, IDRecepcionTransporte, IDBodega, IDCompania, Nota1, Observacion) Values ('2024-03-05 10:00:00', 'C7ADMIN', 40, 'C7RT1', 1, 1, '4', 'Sin danos')")
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_ReporteAcuseReciboXRecepcion.aspx?IDRecepcion=C7RT1&Tipo=1&PDF=true&TipoReporte=SYVELIN")
            Assert.Equal("PDF/C7RT1.pdf", N.Pagina)
            ' This layout does not close the file stream it writes through; its finalizer releases it.
            GC.Collect()
            ' Waiting for finalizers after the collection releases the file before PdfReader opens
            ' it.
            GC.WaitForPendingFinalizers()
            Dim Lector As New iTextSharp.text.pdf.PdfReader(Pdf)
            Dim Contenido As String = Encoding.Default.GetString(Lector.GetPageContent(1))
            Lector.Close()
            ' 10 + 10 = 20 units times the factor 2 gives 40. Applying the factor again to the
            ' summed row would give 80, which this assertion rejects.
            Assert.Contains("(40 LBS)", Contenido)
        Finally
            DB.EjecutaQuery(LimpiaRecepcion)
            File.Delete(Pdf)
            Environment.CurrentDirectory = Carpeta
        End Try
    End Sub

    ' ent_PreingresoDoctoIngreso (H12): pre-receiving 2 units of a line of a document at a dock
    ' takes 2 folios and prints one pallet label per folio (receipt type 1, as the page asks for it).
    <Fact>
    Public Sub PreingresoImprimeUnaEtiquetaPorFolio()
        If EnOtroDominio() Then Return
        Dim DB As DBNew_Class = CreaRecepcion()
        Dim Archivo As String = "C7ZEBRAC7ADMINConjunto00.txt"
        EtiquetaEnCola(Archivo)
        ' TipoUno is true only when warehouse 1, company 1 has no configuration for receipt type
        ' 1. It decides both the insert below and the delete in Finally.
        Dim TipoUno As Boolean = DB.ObtienePrimerDato("Select Count(*) From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1") = "0"
        Try
            DB.EjecutaQuery("Update ConfiguracionIngreso Set PreIngreso = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 9300;" &
                " Update DetalleIngreso Set CantidadImportada = 10 Where IDDocumentoIngreso = 'C7DI1';" &
                " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('C7RT1', 'C7DI1')")
            ' Copies type 9300's configuration, including the PreIngreso 'SI' set just above, as
            ' type 1. A configuration that already existed is left as it is.
            If TipoUno Then DB.EjecutaQuery("Insert Into ConfiguracionIngreso (IDBodega, IDCompania, IDTipoIngreso, " & Configuracion & ", " & ConfiguracionTipo & ")" &
                " Select IDBodega, IDCompania, 1, " & Configuracion & ", " & ConfiguracionTipo & " From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 9300")
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_PreingresoDoctoIngreso.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtBusqueda"), "C7DI1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("1 C7P1 Caja C7", N.Texto)
            N.Llena(N.Nombre("txtCantidad"), "2").Llena(N.Nombre("ddlIDImpresora"), "C7ZEBRA").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            ' The lowest folio of the document is the first one this run took, because
            ' LimpiaRecepcion runs after every test.
            Dim Folio As Long = CLng(DB.ObtienePrimerDato("Select Min(Folio) From Preingreso Where IDDocumentoIngreso = 'C7DI1'"))
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From Preingreso Where IDDocumentoIngreso = 'C7DI1' And IDDetalleIngreso = 1"))
            ' Expects two label blocks with consecutive folios. For example, a Min(Folio) of 500
            ' gives ^FD500 and then ^FD501, each followed by C7P1.
            Assert.Equal("^XA" & vbCrLf & "^FD" & Folio & vbCrLf & "^FDC7P1" & vbCrLf & "^XA" & vbCrLf & "^FD" & (Folio + 1) & vbCrLf & "^FDC7P1" & vbCrLf & vbCrLf, EtiquetaEnCola(Archivo))
        Finally
            ' Deletes the type 1 configuration only when this test created it, so existing data is
            ' never removed.
            If TipoUno Then DB.EjecutaQuery("Delete From ConfiguracionIngreso Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 1")
            DB.EjecutaQuery(LimpiaRecepcion)
        End Try
    End Sub

    ' ent_AcuseRecibo (H9, H2, PDF): releasing the dock of a received document, with the receipt
    ' type's EnviarAlerta on, mails the supplier the acknowledgement with its PDF (built in
    ' strRutaArchivoAdjunto, removed after sending) and writes the document to the interface table.
    <Fact>
    Public Sub AcuseReciboAvisaAlProveedorYExporta()
        If EnOtroDominio() Then Return
        Dim DB As DBNew_Class = CreaRecepcion()
        Dim Asunto As String = "Documento C7DI1 Recibido. Received and Verified"
        BorraCorreo(Asunto)
        Try
            ' Sets the document, its line and the reception to state 3, and links the document and
            ' its received line to C7RT1, so that the dock-release page lists it.
            DB.EjecutaQuery("Update ConfiguracionIngreso Set EnviarAlerta = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 9300;" &
                " Update DocumentoIngreso Set IDEstadoIngreso = 3 Where IDDocumentoIngreso = 'C7DI1';" &
                " Update DetalleIngreso Set CantidadAduana = 10, IDEstadoIngreso = 3 Where IDDocumentoIngreso = 'C7DI1';" &
                " Update RecepcionTransporte Set IDEstadoRecepcion = 3 Where IDRecepcionTransporte = 'C7RT1';" &
                " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('C7RT1', 'C7DI1');" &
                " Insert Into RecepcionDetIngreso (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso, CantidadPedida, CantidadRecibida, CantidadAduana) Values ('C7RT1', 'C7DI1', 1, 10, 10, 10)")
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_AcuseRecibo.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAnden"), "9300").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("C7DI1", N.Texto)
            N.Llena(N.Nombre("txtLibera"), "SI").Clic(N.Nombre("cmdLiberaAnden"))
            Assert.Equal("", N.ErrorServidor)
            Dim Recibido As String = Correo(Asunto)
            Assert.Contains("To: proveedor.c7@prueba.local", Recibido)
            Assert.Contains("No. De recepción: <b>C7RT1</b>", Recibido)
            ' The attachment name is built from the document id, and Correo leaves MIME headers
            ' such as this one undecoded.
            Assert.Contains("name=AcuseRecibo_C7DI1_1.pdf", Recibido)
            ' The decoded attachment starts with the PDF header, which shows that the body was the
            ' base64 PDF.
            Assert.Contains("%PDF", Recibido)
            ' The absence of the file after sending shows that the page removed its working copy.
            Assert.False(File.Exists(ConfigurationSettings.AppSettings("strRutaArchivoAdjunto") & "AcuseRecibo_C7DI1_1.pdf"))
            ' Expects interface state 1, the document's origin and its reference number in the
            ' export row.
            Assert.Equal("1 C7PROV FAC-C7", DB.ObtienePrimerDato("Select Concat(IDEstadoInterfaz, ' ', IDOrigen, ' ', DocumentoReferencia) From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'C7DI1'"))
        Finally
            DB.EjecutaQuery(LimpiaRecepcion)
        End Try
    End Sub

    ' ent_IngresoUbicacionRecepcionPartida (H2, H12): entering 10 units of C7P1 straight into
    ' storage location 9301, with "interface" ticked, creates the receipt document, its pallet and
    ' its label, and writes the document to the interface table.
    <Fact>
    Public Sub IngresoUbicacionExportaYEtiqueta()
        If EnOtroDominio() Then Return
        Dim DB As DBNew_Class = CreaRecepcion()
        EtiquetaEnCola("C7ADMINIngreso93000.txt")
        Try
            DB.EjecutaQuery(Criterio &
                " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
                " Values (1, 9301, 9300, 1, 1, 'P1', 1, 1, 9300, 9300, 1, 2, 1, 2, 1, 100, 'RACK-C7');" &
                " Insert Into VariablesPC (IDUsuario, NombreVariable, Valor) Values ('C7ADMIN', 'IDProducto', 'C7P1')")
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            ' Every input comes in through the query string. IDDestino and the adjustment fields
            ' are sent empty.
            N.Abre("/LORSANIX/Entradas/ent_IngresoUbicacionRecepcionPartida.aspx?IDBodega=1&IDCompania=1&IDUbicacion=9301&IDTipoIngreso=9300&IDOrigen=C7PROV&Cantidad=10&IDDestino=&IDClaseMotivoAjuste=&IDMotivoAjuste=")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtCajaXConjunto"), "1").Llena(N.Nombre("txtUnidadXCaja"), "10").Llena(N.Nombre("ChkInterfazar"), "on").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            ' The new document is found as any line of C7P1 besides C7DI1. An empty result means
            ' the page created no document.
            Dim Documento As String = DB.ObtienePrimerDato("Select IDDocumentoIngreso From DetalleIngreso Where IDCompania = 1 And IDProducto = 'C7P1' And IDDocumentoIngreso <> 'C7DI1'")
            Assert.NotEqual("", Documento)
            Assert.Equal("1 C7PROV", DB.ObtienePrimerDato("Select Concat(IDEstadoInterfaz, ' ', IDOrigen) From DocumentoIngresoExportacion Where IDDocumentoIngreso = '" & Documento & "'"))
            Dim Pallet As String = DB.ObtienePrimerDato("Select IDConjunto From Conjunto Where IDDocumentoIngreso = '" & Documento & "' And IDUbicacion = 9301")
            ' The pallet is read from storage location 9301, which shows the stock was put
            ' straight into that location.
            Assert.Equal("^XA" & vbCrLf & "^FD" & Pallet & vbCrLf & "^FDC7P1" & vbCrLf & vbCrLf, EtiquetaEnCola("C7ADMINIngreso93000.txt"))
        Finally
            DB.EjecutaQuery(LimpiaRecepcion)
        End Try
    End Sub

    ' ent_RecepcionPartida (H12): receiving the 10 units of line 1 of the document at dock 9300
    ' makes its pallet and queues its label (pallet level) for automatic printing on the chosen printer.
    <Fact>
    Public Sub RecepcionPartidaEncolaLaEtiquetaDelPallet()
        If EnOtroDominio() Then Return
        Dim DB As DBNew_Class = CreaRecepcion()
        Try
            ' Resets the line's received quantity to 0 and removes pallet C7CJ1 so the full 10
            ' units can be received again. The link to C7RT1 is added because the page works
            ' inside a reception.
            DB.EjecutaQuery("Update DetalleIngreso Set CantidadRecibida = 0 Where IDDocumentoIngreso = 'C7DI1'; Delete From Conjunto Where IDConjunto = 'C7CJ1';" &
                " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('C7RT1', 'C7DI1')")
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_RecepcionPartida.aspx?IDDocto=C7DI1&IDDetalleIngreso=1&Pesar=NO")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtCantidad"), "10").Llena(N.Nombre("txtCajaXConjunto"), "1").Llena(N.Nombre("txtUnidadXCaja"), "10")
            N.Llena(N.Nombre("ddlIDImpresora"), "C7ZEBRA").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Ingreso de producto terminado con exito", N.Html)
            Dim Pallet As String = DB.ObtienePrimerDato("Select IDConjunto From Conjunto Where IDDocumentoIngreso = 'C7DI1' And IDDetalleIngreso = 1 And Cantidad = 10")
            ' Valor holds the pallet id behind a leading comma. The row must be a type-2 label in
            ' state 1, for printer C7ZEBRA and user C7ADMIN, with level 2 and quantity 10.
            Assert.Equal("," & Pallet & " C7ZEBRA C7ADMIN 2 10", DB.ObtienePrimerDato("Select Concat(Valor, ' ', Impresora, ' ', IDUsuario, ' ', IDNivelImpresionEtiqueta, ' ', Cantidad)" &
                " From ImpresionEtiquetas Where Referencia = 'C7DI1' And IDDetalleIngreso = 1 And IDTipoEtiqueta = 2 And IDEstadoImpresion = 1"))
        Finally
            DB.EjecutaQuery(LimpiaRecepcion)
        End Try
    End Sub

    ' ent_VerificacionProducto, ent_VerificaConjunto (H2): verifying the document's pallet waiting
    ' for verification, then releasing its dock, writes the document to the interface table.
    <Fact>
    Public Sub VerificacionLiberaAndenYExporta()
        If EnOtroDominio() Then Return
        Dim DB As DBNew_Class = CreaRecepcion()
        ' Saves the warehouse's current label and replenishment settings as an
        ' "IDEtiquetaCargaCamion = x, IDPrioridadReabasto = y" fragment that the Finally block
        ' puts back into an Update.
        Dim Bodega As String = DB.ObtienePrimerDato("Select Concat('IDEtiquetaCargaCamion = ', IDEtiquetaCargaCamion, ', IDPrioridadReabasto = ', IDPrioridadReabasto) From ConfiguracionBodega Where IDBodega = 1")
        Try
            ' The warehouse is pointed at a new type-3 template and replenishment priority 9350,
            ' and the pallet waiting for verification is added in the same batch.
            DB.EjecutaQuery(Criterio & " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9350, 'Carga C8', 3, '.txt');" &
                " Insert Into PrioridadReabasto (IDPrioridadReabasto, Nombre) Values (9350, 'Reabasto C8');" &
                " Update ConfiguracionBodega Set IDEtiquetaCargaCamion = 9350, IDPrioridadReabasto = 9350 Where IDBodega = 1;" &
                " " & DatosPrueba.PalletPorVerificar("C7", 9300))
            Dim N As Navegador = Navegador.Firmado("C7ADMIN")
            N.Abre("/LORSANIX/Entradas/ent_VerificacionProducto.aspx?Preverificacion=NO")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "C7DI1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("C7CJ1", N.Texto)
            N.Clic(N.Nombre("cmdVerifica"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Verificacion de producto terminado con exito", N.Html)
            N.Abre("/LORSANIX/Recepcion/ent_VerificaConjunto.aspx")
            ' The second page is under the Recepcion folder, not Entradas. Releasing the dock is
            ' what closes the document and writes the export row.
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtDocumentoIngreso"), "C7DI1").Clic(N.Nombre("cmdLiberaAnden"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Exito en el cierre del documento", N.Html)
            Assert.Equal("1 C7PROV FAC-C7", DB.ObtienePrimerDato("Select Concat(IDEstadoInterfaz, ' ', IDOrigen, ' ', DocumentoReferencia) From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'C7DI1'"))
        Finally
            ' The warehouse settings are restored before priority 9350 is deleted, so the row is
            ' removed only after the warehouse no longer points at it.
            DB.EjecutaQuery("Update ConfiguracionBodega Set " & Bodega & " Where IDBodega = 1; Delete From PrioridadReabasto Where IDPrioridadReabasto = 9350")
            DB.EjecutaQuery(LimpiaRecepcion)
        End Try
    End Sub
End Class
