' Integration tests that drive the running site and its web services against the shared database.
' Each test follows the same order: delete its own fixture rows, insert fresh ones, then act
' through a signed-in Navegador or through ServicioPrueba. It then asserts on the page or response
' and on the rows or files the job left behind. Cleanup sits in Finally, so a failed assertion
' still removes the rows. Interface tables are reached through a DBNew_Class whose TipoDB is set
' to strConnInterfaz, while the default setting is used for the program's own tables.
Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Web
Imports Xunit

' Document, diagnostic and web-service jobs that reach the interface database (H2, strConnInterfaz,
' the same LORSANIX database here), the TMS (H5) or the label spool (H12): each test makes its own
' rows (numeric ids 9200-9299, keys starting B7), runs the job and checks what the outside side holds.
Public Class DocumentosExternosTests
    Inherits PruebaEnSitio

    ' Receipt type 9207 of warehouse 1 / company 1 with the set-up the interface reads (ConfiguracionIngreso);
    ' its rows are removed by LimpiaIngreso.
    Private Const LimpiaIngreso As String = "Delete From ConfiguracionIngreso Where IDTipoIngreso = 9207; Delete From TipoIngreso Where IDTipoIngreso = 9207;" &
        " Delete From TipoContenedor Where IDTipoContenedor = 9207; Delete From Etiqueta Where IDEtiqueta = 9207;" &
        " Delete From NivelImpresionEtiqueta Where IDNivelImpresion = 9207"

    ''' <summary>
    ''' Inserts the four catalogue rows under id 9207 before appending the ConfiguracionIngreso rows
    ''' from DatosPrueba, so those set-up rows name ids that already exist. Callers run
    ''' LimpiaIngreso first, so each insert starts with no 9207 rows in place.
    ''' </summary>
    Private Shared Sub AgregaTipoIngreso(ByVal DB As DBNew_Class)
        DB.EjecutaQuery("Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (9207, 'Ingreso B7');" &
            " Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (9207, 'Tarima B7');" &
            " Insert Into Etiqueta (IDEtiqueta, Nombre) Values (9207, 'Etiqueta B7');" &
            " Insert Into NivelImpresionEtiqueta (IDNivelImpresion, Nombre) Values (9207, 'Pallet B7');" &
            DatosPrueba.ConfiguracionIngreso(9207, 9207, 9207, 9207))
    End Sub

    ' bit_BitacoraWebService: the web-service call log is read from the interface database,
    ' the day's filter keeps the call of that day and leaves out the one before.
    <Fact>
    Public Sub BitacoraWebServiceMuestraLasLlamadasDelDia()
        ' When EnOtroDominio is true the test returns before touching the database, so neither the
        ' inserts nor the Finally cleanup run.
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Points this connection at the interface database before any query, because
        ' BitacoraWebService is read from there. The cleanup, the inserts and the final cleanup
        ' all go through this same setting.
        DB.TipoDB = "strConnInterfaz"
        ' Matches every log row whose message starts with B7, covering both inserted rows and any
        ' left by an earlier interrupted run.
        Dim Limpia As String = "Delete From BitacoraWebService Where Mensaje Like 'B7%'"
        DB.EjecutaQuery(Limpia)
        Try
            ' Two rows of interface type 4, one day apart. Only the first falls on the day typed
            ' into the filter, so together they show the filter both keeping and excluding.
            DB.EjecutaQuery("Insert Into BitacoraWebService (IDTipoInterfaz, FechaHora, Mensaje) Values (4, '2024-03-05 10:15:00', 'B7 orden 9201 recibida');" &
                " Insert Into BitacoraWebService (IDTipoInterfaz, FechaHora, Mensaje) Values (4, '2024-03-04 09:00:00', 'B7 orden 9202 recibida')")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Diagnostico/bit_BitacoraWebService.aspx")
            ' ErrorServidor is compared with an empty string after each request, so a server
            ' exception fails right here instead of showing up later as missing text.
            Assert.Equal("", N.ErrorServidor)
            ' Both filter boxes get the same day, written day first, so the range covers a single
            ' day.
            N.Llena(N.Nombre("txtFechaInicial"), "05/03/2024").Llena(N.Nombre("txtFechaFinal"), "05/03/2024").Clic(N.Nombre("BtnAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("B7 orden 9201 recibida", N.Texto)
            ' Only the document number of the other row is searched, so the check fails whatever
            ' text follows it in the message.
            Assert.DoesNotContain("B7 orden 9202", N.Texto)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' ifz_BitacoraInterfazDocto: re-running the export of one inbound document writes it and
    ' its received line to the interface tables (DocumentoIngresoExportacion, DetalleIngresoExportacion).
    <Fact>
    Public Sub InterfazDeUnDocumentoDeIngresoLoExporta()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Besides the document and its ordered and received lines, both export tables are cleared
        ' because the job under test writes to them. LimpiaIngreso is appended last to drop the
        ' receipt type.
        Dim Limpia As String = "Delete From DocumentoIngreso Where IDDocumentoIngreso = 'B7DI07'; Delete From DetalleIngreso Where IDDocumentoIngreso = 'B7DI07';" &
            " Delete From DetalleIngresoRecibido Where IDDocumentoIngreso = 'B7DI07'; Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'B7DI07';" &
            " Delete From DetalleIngresoExportacion Where IDDocumentoIngreso = 'B7DI07'; " & LimpiaIngreso
        DB.EjecutaQuery(Limpia)
        Try
            ' The receipt type is created first because the document row inserted next refers to
            ' type 9207.
            AgregaTipoIngreso(DB)
            ' The line is ordered and imported as 20 but received as 18 in quality state A. The
            ' export check below expects 18, so the exported quantity must be the received one.
            DB.EjecutaQuery("Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento)" &
                " Values ('B7DI07', 1, 1, 9207, 'B7ORI', 1, 'FAC-B707', '2024-03-05');" &
                " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, CantidadImportada, LoteProveedor, LoteFabricante)" &
                " Values ('B7DI07', 1, 1, 'B7P07', 20, 20, 'LP7', 'LF7');" &
                " Insert Into DetalleIngresoRecibido (IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDEstadoCalidad, CantidadRecibida, CantidadAduana) Values ('B7DI07', 1, 1, 'A', 18, 18)")
            Dim N As Navegador = Navegador.Firmado()
            ' The page is opened with IDTipoInterfaz=0; the test relies on that form offering
            ' txtDocumento and cmdAceptar.
            N.Abre("/LORSANIX/WebServices/ifz_BitacoraInterfazDocto.aspx?IDTipoInterfaz=0")
            N.Llena(N.Nombre("txtDocumento"), "B7DI07").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Interfaz ejecutada con exito", N.Html)
            ' The read uses the default connection, so the export tables are expected in the same
            ' database as the document. The IDEstadoInterfaz = 1 filter makes the check fail if
            ' the row is written with any other state.
            Assert.Equal("FAC-B707", DB.ObtienePrimerDato("Select DocumentoReferencia From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'B7DI07' And IDEstadoInterfaz = 1"))
            ' Concat joins product, received quantity and quality state with spaces, giving B7P07
            ' 18 A from the received row inserted above.
            Assert.Equal("B7P07 18 A", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRecibida, ' ', IDEstadoCalidad) From DetalleIngresoExportacion Where IDDocumentoIngreso = 'B7DI07'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' doc_CancelaDoctosEntrada: cancelling a pending inbound document closes its lines and queues
    ' it to the interface tables marked CANCELADO.
    <Fact>
    Public Sub CancelaDocumentoDeEntradaLoMandaALaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' TransDetalleIngreso is cleared for B7DI03 although the test never inserts there, so rows
        ' the cancellation writes there are removed too. The origin and product made for this test
        ' are also removed.
        Dim Limpia As String = "Delete From DocumentoIngreso Where IDDocumentoIngreso = 'B7DI03'; Delete From DetalleIngreso Where IDDocumentoIngreso = 'B7DI03';" &
            " Delete From TransDetalleIngreso Where IDDocumentoIngreso = 'B7DI03'; Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'B7DI03';" &
            " Delete From DetalleIngresoExportacion Where IDDocumentoIngreso = 'B7DI03'; Delete From Origen Where IDOrigen = 'B7ORI';" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = 'B7P03'; " & LimpiaIngreso
        DB.EjecutaQuery(Limpia)
        Try
            AgregaTipoIngreso(DB)
            ' The document and its line start in state 1, with 30 ordered and 0 in customs; the
            ' cancel page is expected to list this document for warehouse 1.
            DB.EjecutaQuery("Insert Into Origen (IDOrigen, IDCompania, Nombre) Values ('B7ORI', 1, 'Proveedor B7');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'B7P03', 'Caja B7');" &
                " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso, DocumentoReferencia, FechaDocumento)" &
                " Values ('B7DI03', 1, 1, 9207, 1, 1, 'B7ORI', 1, 'FAC-B703', '2024-03-05');" &
                " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, IDEstadoIngreso, CantidadPedida, CantidadImportada, CantidadAduana, LoteProveedor, LoteFabricante)" &
                " Values ('B7DI03', 1, 1, 'B7P03', 1, 30, 30, 0, 'LP3', 'LF3')")
            Dim N As Navegador = Navegador.Firmado()
            ' The query string passes empty FechaInicio and FechaFin with Opcion=1, and the
            ' listing must include B7DI03 for the regex below to match.
            N.Abre("/LORSANIX/Documentos/doc_CancelaDoctosEntrada.aspx?BodegaID=1&FechaInicio=&FechaFin=&Opcion=1")
            Assert.Equal("", N.ErrorServidor)
            ' Finds the checkbox in B7DI03's row without knowing the grid's generated name.
            ' Singleline lets .*? cross line breaks, and because it is lazy it stops at the first
            ' input name ending in chkCancela after the document id. For example, with a box named
            ' row3$chkCancela, group 1 holds that full name.
            Dim Fila As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(N.Html, "B7DI03.*?name=""([^""]*chkCancela)""", Text.RegularExpressions.RegexOptions.Singleline)
            ' The page text is passed as the failure message so a failing run shows what was
            ' listed.
            Assert.True(Fila.Success, N.Texto)
            ' Ticking is done by posting the value on under that captured name before pressing
            ' accept.
            N.Llena(Fila.Groups(1).Value, "on").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Cancelacion de documentos de entrada completado con exito", N.Html)
            ' After cancelling, the document's state is expected to be 3, having been inserted as
            ' 1.
            Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoIngreso From DocumentoIngreso Where IDDocumentoIngreso = 'B7DI03'"))
            Assert.Equal("CANCELADO", DB.ObtienePrimerDato("Select Observacion From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'B7DI03' And IDEstadoInterfaz = 1"))
            ' The detail export carries the ordered 30 and the same CANCELADO note as the header
            ' row.
            Assert.Equal("B7P03 30 CANCELADO", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadPedida, ' ', Observacion) From DetalleIngresoExportacion Where IDDocumentoIngreso = 'B7DI03'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Interfaz.asmx AgregaDocumentoIngresoImportacion: the host's SOAP request adds the inbound
    ' document with its line and the call is logged in the interface database's web-service log.
    <Fact>
    Public Sub InterfazImportaDocumentoDeIngresoPorSoap()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' Only the document, its lines and log messages starting with B7WS01 are cleared. The
        ' origin B7ORI and product B7P01 named in the request are not created by this test.
        Dim Limpia As String = "Delete From DocumentoIngreso Where IDDocumentoIngreso = 'B7WS01'; Delete From DetalleIngreso Where IDDocumentoIngreso = 'B7WS01';" &
            " Delete From BitacoraWebService Where Mensaje Like 'B7WS01%'"
        DB.EjecutaQuery(Limpia)
        Try
            ' ServicioPrueba.Llama takes the service path, operation name and parameter XML, and
            ' returns the response as a string. That string is checked by substring rather than
            ' parsed.
            Dim Respuesta As String = ServicioPrueba.Llama("WebServices/Interfaz.asmx", "AgregaDocumentoIngresoImportacion",
                "<miListaDocumentoIngreso><DocumentoIngresoImport_Class><IDDocumentoIngreso>B7WS01</IDDocumentoIngreso><IDBodega>1</IDBodega>" &
                "<IDCompania>1</IDCompania><IDTipoIngreso>1</IDTipoIngreso><IDEstadoIngreso>1</IDEstadoIngreso><IDProcedencia>1</IDProcedencia><IDOrigen>B7ORI</IDOrigen><IDCondicionIngreso>1</IDCondicionIngreso><DocumentoReferencia>OC-9201</DocumentoReferencia>" &
                "<DetalleIngresoImportacion><DetalleIngresoImport_Class><IDDocumentoIngreso>B7WS01</IDDocumentoIngreso><IDDetalleIngreso>1</IDDetalleIngreso>" &
                "<IDProducto>B7P01</IDProducto><IDEstadoIngreso>1</IDEstadoIngreso><CantidadImportada>40</CantidadImportada><CantidadPedida>40</CantidadPedida>" &
                "<IDEstadoCalidad>A</IDEstadoCalidad></DetalleIngresoImport_Class></DetalleIngresoImportacion></DocumentoIngresoImport_Class></miListaDocumentoIngreso>")
            ' The operation's result element must hold 1; any other value fails here before the
            ' database is read.
            Assert.Contains("<AgregaDocumentoIngresoImportacionResult>1</AgregaDocumentoIngresoImportacionResult>", Respuesta)
            ' The reference and state 1 sent in the request must reach the stored header
            ' unchanged.
            Assert.Equal("OC-9201 1", DB.ObtienePrimerDato("Select Concat(DocumentoReferencia, ' ', IDEstadoIngreso) From DocumentoIngreso Where IDDocumentoIngreso = 'B7WS01' And IDCompania = 1"))
            Assert.Equal("B7P01 40", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadPedida) From DetalleIngreso Where IDDocumentoIngreso = 'B7WS01' And IDDetalleIngreso = 1"))
            DB.TipoDB = "strConnInterfaz"
            ' Exactly one message starting with B7WS01 Importado is expected, so a duplicated log
            ' entry for the same import fails the count.
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From BitacoraWebService Where Mensaje Like 'B7WS01 Importado%'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Interfaz.asmx AgregaDocumentoIngresoImportacion: a line's distribution sent without lots
    ' stores both lots as NULL, not as the text NULL.
    <Fact>
    Public Sub InterfazImportaDistribucionSinLotesComoNulos()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' K3 keys keep this test's rows apart from the B7 tests, and the distribution table is
        ' cleared along with the document and its line.
        Dim Limpia As String = "Delete From DocumentoIngreso Where IDDocumentoIngreso = 'K3WS01'; Delete From DetalleIngreso Where IDDocumentoIngreso = 'K3WS01';" &
            " Delete From DistribucionIngreso Where IDDocumentoIngreso = 'K3WS01'; Delete From BitacoraWebService Where Mensaje Like 'K3WS01%'"
        DB.EjecutaQuery(Limpia)
        Try
            ' The distribution element has destination and quantity but no LoteFabricante or
            ' LoteProveedor element, which is the case under test.
            Dim Respuesta As String = ServicioPrueba.Llama("WebServices/Interfaz.asmx", "AgregaDocumentoIngresoImportacion",
                "<miListaDocumentoIngreso><DocumentoIngresoImport_Class><IDDocumentoIngreso>K3WS01</IDDocumentoIngreso><IDBodega>1</IDBodega>" &
                "<IDCompania>1</IDCompania><IDTipoIngreso>1</IDTipoIngreso><IDEstadoIngreso>1</IDEstadoIngreso><IDProcedencia>1</IDProcedencia><IDOrigen>B7ORI</IDOrigen><IDCondicionIngreso>1</IDCondicionIngreso>" &
                "<DetalleIngresoImportacion><DetalleIngresoImport_Class><IDDocumentoIngreso>K3WS01</IDDocumentoIngreso><IDDetalleIngreso>1</IDDetalleIngreso>" &
                "<IDProducto>B7P01</IDProducto><IDEstadoIngreso>1</IDEstadoIngreso><CantidadImportada>40</CantidadImportada><CantidadPedida>40</CantidadPedida><IDEstadoCalidad>A</IDEstadoCalidad>" &
                "<DistribucionIngresoImportacion><DistribucionIngresoImport_Class><IDDocumentoIngreso>K3WS01</IDDocumentoIngreso><IDDetalleIngreso>1</IDDetalleIngreso>" &
                "<IDDestino>K3D1</IDDestino><CantidadPedida>40</CantidadPedida></DistribucionIngresoImport_Class></DistribucionIngresoImportacion>" &
                "</DetalleIngresoImport_Class></DetalleIngresoImportacion></DocumentoIngresoImport_Class></miListaDocumentoIngreso>")
            Assert.Contains("<AgregaDocumentoIngresoImportacionResult>1</AgregaDocumentoIngresoImportacionResult>", Respuesta)
            ' IsNull turns a real NULL into a dash, so K3D1 - - appears only when both lots are
            ' NULL. A stored text NULL would come back as K3D1 NULL NULL.
            Assert.Equal("K3D1 - -", DB.ObtienePrimerDato("Select Concat(IDDestino, ' ', IsNull(LoteFabricante, '-'), ' ', IsNull(LoteProveedor, '-')) From DistribucionIngreso Where IDDocumentoIngreso = 'K3WS01'"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' In a list of two inbound documents sent with the host's company and warehouse codes,
    ' both documents are stored with the program's codes, not only the first.
    <Fact>
    Public Sub InterfazImportaVariosDocumentosConLosCodigosDelHost()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' A second connection holds the interface database, so the code map and log are handled
        ' there while DB stays on the program's tables.
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        Dim Limpia As String = "Delete From DocumentoIngreso Where IDDocumentoIngreso In ('J2WS01', 'J2WS02'); Delete From DetalleIngreso Where IDDocumentoIngreso In ('J2WS01', 'J2WS02')"
        ' Both host codes are removed from VALORREFERENCIA by value, along with log rows for
        ' either document.
        Dim LimpiaInterfaz As String = "Delete From VALORREFERENCIA Where VALORINTERFAZ In ('J2EMP', 'J2BOD'); Delete From BitacoraWebService Where Mensaje Like 'J2WS0%'"
        ' Builds one document with a single line for a given key. Bodega and compania are given as
        ' the host codes J2BOD and J2EMP, so storing them relies on the VALORREFERENCIA rows
        ' inserted below.
        Dim Documento As Func(Of String, String) = Function(Clave) "<DocumentoIngresoImport_Class><IDDocumentoIngreso>" & Clave & "</IDDocumentoIngreso><IDBodega>J2BOD</IDBodega>" &
            "<IDCompania>J2EMP</IDCompania><IDTipoIngreso>1</IDTipoIngreso><IDEstadoIngreso>1</IDEstadoIngreso><IDProcedencia>1</IDProcedencia><IDOrigen>B7ORI</IDOrigen><IDCondicionIngreso>1</IDCondicionIngreso>" &
            "<DetalleIngresoImportacion><DetalleIngresoImport_Class><IDDocumentoIngreso>" & Clave & "</IDDocumentoIngreso><IDDetalleIngreso>1</IDDetalleIngreso>" &
            "<IDProducto>J2P01</IDProducto><IDEstadoIngreso>1</IDEstadoIngreso><CantidadImportada>10</CantidadImportada><CantidadPedida>10</CantidadPedida>" &
            "<IDEstadoCalidad>A</IDEstadoCalidad></DetalleIngresoImport_Class></DetalleIngresoImportacion></DocumentoIngresoImport_Class>"
        DB.EjecutaQuery(Limpia)
        Interfaz.EjecutaQuery(LimpiaInterfaz)
        Try
            ' Maps J2EMP to company 1 and J2BOD to warehouse 1; CAMPO names the field each mapping
            ' applies to.
            Interfaz.EjecutaQuery("Insert Into VALORREFERENCIA (VALORINTERFAZ, VALORWMS, IDCompania, CAMPO) Values ('J2EMP', '1', 1, 'IDCompania'), ('J2BOD', '1', 1, 'IDBodega')")
            Dim Respuesta As String = ServicioPrueba.Llama("WebServices/Interfaz.asmx", "AgregaDocumentoIngresoImportacion",
                "<miListaDocumentoIngreso>" & Documento("J2WS01") & Documento("J2WS02") & "</miListaDocumentoIngreso>")
            Assert.Contains("<AgregaDocumentoIngresoImportacionResult>1</AgregaDocumentoIngresoImportacionResult>", Respuesta)
            Assert.Equal("1 1", DB.ObtienePrimerDato("Select Concat(IDBodega, ' ', IDCompania) From DocumentoIngreso Where IDDocumentoIngreso = 'J2WS01'"))
            ' The second document gets the same check, so finding 1 1 here shows the translation
            ' reached each entry in the list, not only the first.
            Assert.Equal("1 1", DB.ObtienePrimerDato("Select Concat(IDBodega, ' ', IDCompania) From DocumentoIngreso Where IDDocumentoIngreso = 'J2WS02'"))
        Finally
            DB.EjecutaQuery(Limpia)
            Interfaz.EjecutaQuery(LimpiaInterfaz)
        End Try
    End Sub

    ' Interfaz.asmx AgregaOrigenImportacion: the host's company code is translated through the
    ' interface database's VALORREFERENCIA and the supplier is added to that company's catalogue.
    <Fact>
    Public Sub InterfazImportaOrigenConLaCompaniaDelHost()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        ' Only the single mapping row for B7EMP under CAMPO IDCompania is removed.
        Dim Limpia As String = "Delete From VALORREFERENCIA Where CAMPO = 'IDCompania' And VALORINTERFAZ = 'B7EMP'"
        ' The supplier is deleted with its own statement on the program connection, while Limpia
        ' runs on the interface connection.
        DB.EjecutaQuery("Delete From Origen Where IDOrigen = 'B7PRV02'")
        Interfaz.EjecutaQuery(Limpia)
        Try
            Interfaz.EjecutaQuery("Insert Into VALORREFERENCIA (VALORINTERFAZ, VALORWMS, IDCompania, CAMPO) Values ('B7EMP', '1', 1, 'IDCompania')")
            Dim Respuesta As String = ServicioPrueba.Llama("WebServices/Interfaz.asmx", "AgregaOrigenImportacion",
                "<miListaOrigen><OrigenImportacion_ClassWS><IDCompania>B7EMP</IDCompania><IDOrigen>B7PRV02</IDOrigen><IDTipoOrigen>1</IDTipoOrigen>" &
                "<Nombre>Proveedor Norte</Nombre><RazonSocial>Proveedor Norte SA</RazonSocial><RFC>PNO920101AB1</RFC><IDTipoAfectacion>A</IDTipoAfectacion>" &
                "</OrigenImportacion_ClassWS></miListaOrigen>")
            Assert.Contains("<AgregaOrigenImportacionResult>1</AgregaOrigenImportacionResult>", Respuesta)
            ' Company 1 in the stored row comes from the mapping's VALORWMS, which shows that
            ' B7EMP was not stored as sent.
            Assert.Equal("1 Proveedor Norte PNO920101AB1", DB.ObtienePrimerDato("Select Concat(IDCompania, ' ', Nombre, ' ', RFC) From Origen Where IDOrigen = 'B7PRV02'"))
        Finally
            DB.EjecutaQuery("Delete From Origen Where IDOrigen = 'B7PRV02'")
            Interfaz.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' ifz_InterfazArchivoXML: an outbound order uploaded as an XML file is read with the
    ' company's XML layout (ConfiguracionInterfazXML) and written to the interface database's
    ' DocumentoSalidaImportacion and DetalleSalidaImportacion, pending import.
    <Fact>
    Public Sub ArchivoXMLDejaElDocumentoDeSalidaEnLaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Interfaz As New DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        ' Output type 9209 and its picking set-up for warehouse 1 and company 1 live in the
        ' program database. The XML layout and imported rows are cleared separately on the
        ' interface connection.
        Dim Limpia As String = "Delete From TipoSalida Where IDTipoSalida = 9209; Delete From ConfiguracionSurtido Where IDBodega = 1 And IDCompania = 1 And IDTipoSalida = 9209"
        ' Layout rows are matched by interface id and by this test's node names, so other layouts
        ' under ids 3 or 4 survive the cleanup.
        Dim LimpiaInterfaz As String = "Delete From ConfiguracionInterfazXML Where IDInterfaz In (3, 4) And Valor In ('B7Encabezado', '//B7Partida');" &
            " Delete From DocumentoSalidaImportacion Where IDDocumentoSalida = 'B7XML09'; Delete From DetalleSalidaImportacion Where IDDocumentoSalida = 'B7XML09'"
        DB.EjecutaQuery(Limpia)
        Interfaz.EjecutaQuery(LimpiaInterfaz)
        Try
            DB.EjecutaQuery("Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9209, 'Pedido XML B7');" &
                " Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, IDTipoSalidaImportacion) Values (1, 1, 9209, 1)")
            ' Interface 3 describes header fields and 4 describes line fields. The checks expect
            ' Folio and Tienda in IDDocumentoSalida and IDDestino, and Linea, Producto and
            ' Cantidad in IDDetalleSalida, IDProducto and CantidadRequerida. IDTipoSalida is
            ' expected as 9209, the type chosen on the page, not the file's Tipo value.
            Interfaz.EjecutaQuery("Insert Into ConfiguracionInterfazXML (IDInterfaz, IDBodega, IDCompania, Tabla, Posicion, Entidad, Nodo, Valor) Values" &
                " (3, 1, 1, 'DocumentoSalidaImportacion', 0, 'IDDocumentoSalida', 'SI', 'B7Encabezado')," &
                " (3, 1, 1, 'DocumentoSalidaImportacion', 1, 'IDDestino', 'SI', 'B7Encabezado')," &
                " (3, 1, 1, 'DocumentoSalidaImportacion', 2, 'IDTipoSalida', 'SI', 'B7Encabezado')," &
                " (4, 1, 1, 'DetalleSalidaImportacion', 0, 'IDDetalleSalida', 'SI', '//B7Partida')," &
                " (4, 1, 1, 'DetalleSalidaImportacion', 1, 'IDProducto', 'SI', '//B7Partida')," &
                " (4, 1, 1, 'DetalleSalidaImportacion', 2, 'CantidadRequerida', 'SI', '//B7Partida')")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/WebServices/ifz_InterfazArchivoXML.aspx")
            ' Warehouse 1 and document type 2 are entered, then Evento is raised on txtIDBodega.
            ' The next assertion expects the new output type's name on the page afterwards.
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("DDLTipoDocumento"), "2").Evento(N.Nombre("txtIDBodega"))
            Assert.Contains("Pedido XML B7", N.Texto)
            ' Type 9209 is chosen, and the XML is uploaded through File1 under the name
            ' B7XML09.xml and submitted with cmdEjecuta.
            N.Llena(N.Nombre("DDLTipoIngreso"), "9209").Sube(N.Nombre("cmdEjecuta"), N.Nombre("File1"), "B7XML09.xml",
                "<?xml version=""1.0""?><B7Pedido><B7Encabezado><Folio>B7XML09</Folio><Tienda>B7DES09</Tienda><Tipo>1</Tipo></B7Encabezado>" &
                "<B7Partidas><B7Partida><Linea>1</Linea><Producto>B7P09</Producto><Cantidad>24</Cantidad></B7Partida></B7Partidas></B7Pedido>")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("DOCUMENTO B7XML09 IMPORTADO CON EXITO.", N.Html)
            ' Expected values are destination B7DES09 from Tienda, type 9209 from the page's
            ' choice, and interface state 1.
            Assert.Equal("B7DES09 9209 1", Interfaz.ObtienePrimerDato("Select Concat(IDDestino, ' ', IDTipoSalida, ' ', IDEstadoInterfaz) From DocumentoSalidaImportacion Where IDDocumentoSalida = 'B7XML09' And IDBodega = 1 And IDCompania = 1"))
            Assert.Equal("1 B7P09 24", Interfaz.ObtienePrimerDato("Select Concat(IDDetalleSalida, ' ', IDProducto, ' ', CantidadRequerida) From DetalleSalidaImportacion Where IDDocumentoSalida = 'B7XML09'"))
        Finally
            DB.EjecutaQuery(Limpia)
            Interfaz.EjecutaQuery(LimpiaInterfaz)
            ' The path is built by appending the file name straight to strRutaTemp, so that
            ' setting has to end with a path separator for the upload to be found.
            File.Delete(ConfigurationSettings.AppSettings("strRutaTemp") & "B7XML09.xml")
        End Try
    End Sub

    ' doc_SalidaPalletXDestino: with the company linked to the TMS, the outbound document made
    ' from the ticked container (and its shipment) goes to the TMS with AgregaDocumentos, then to its
    ' log with GenerarBitacora; the document is marked exported.
    <Fact>
    Public Sub SalidaDePalletPorDestinoSeExportaAlTms()
        If EnOtroDominio() Then Return
        ' The TMS proxy's configured Url is used only for its scheme, host and port, and
        ' ServicioPrueba.Inicia receives that authority followed by /LORSANIX/stubs/.
        Dim Url As New Uri(New TMS.ActualizaBitacora().Url)
        ServicioPrueba.Inicia(Url.GetLeftPart(UriPartial.Authority) & "/LORSANIX/stubs/")
        ' The stub's store file, read back later as a DataSet with Documentos, Detalles and
        ' Bitacora tables.
        Dim Almacen As String = "/tmp/lorsanix/tms/tms.xml"
        ' Keeps the store's earlier content, or Nothing when the file is absent, so Finally can
        ' restore or delete it.
        Dim Antes As String = If(File.Exists(Almacen), File.ReadAllText(Almacen), Nothing)
        Dim DB As New DBNew_Class
        ' Saves the company's current VinculadoTMS value before the test sets it to SI, so Finally
        ' can write it back.
        Dim Vinculado As String = DB.ObtienePrimerDato("Select VinculadoTMS From ConfiguracionCompania Where IDCompania = 1")
        Dim Limpia As String = "Delete From Producto Where IDCompania = 1 And IDProducto = 'B7P08'; Delete From Ubicacion Where IDBodega = 1 And IDUbicacion = 9208;" &
            " Delete From DocumentoIngreso Where IDDocumentoIngreso = 'B7DI08'; Delete From DetalleIngreso Where IDDocumentoIngreso = 'B7DI08';" &
            " Delete From Conjunto Where IDConjunto = 'B7C08'; Delete From Destino Where IDDestino = 'B7DES08'; Delete From ClienteDestino Where IDClienteDestino = 'B7CD08';" &
            " Delete From TipoSalida Where IDTipoSalida = 9208; Delete From Etiqueta Where IDEtiqueta = 9208; Delete From TipoContenedor Where IDTipoContenedor = 9208; Delete From ConfiguracionSurtido Where IDBodega = 1 And IDCompania = 1 And IDTipoSalida = 9208;" &
            " Delete From DocumentoSalida Where IDDocumentoSalida = 'B7DS08'; Delete From DetalleSalida Where IDDocumentoSalida = 'B7DS08'"
        DB.EjecutaQuery(Limpia)
        Try
            ' EsquemaTms gets the store path and its earlier content before any rows are inserted.
            DatosPrueba.EsquemaTms(Almacen, Antes)
            DB.EjecutaQuery("Update ConfiguracionCompania Set VinculadoTMS = 'SI' Where IDCompania = 1;" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre, Volumen) Values (1, 'B7P08', 'Caja B7', 0.5);" &
                " Insert Into Ubicacion (IDBodega, IDUbicacion, IDSector, IDPasillo, IDLado, PosX, PosY, IDUsoUbicacion, NombreUbicacion) Values (1, 9208, 1, 'P8', 1, 1, 1, 1, 'B7-UB-08');" &
                " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDOrigen, IDCondicionIngreso) Values ('B7DI08', 1, 1, 1, 3, 'B7ORI', 1);" &
                " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida) Values ('B7DI08', 1, 1, 'B7P08', 12);" &
                " Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (9208, 'Tarima B7');" &
                " Insert Into Conjunto (IDConjunto, IDContenedor, IDBodega, IDCompania, IDProducto, IDDocumentoIngreso, IDDetalleIngreso, IDUbicacion, Cantidad, IDEstadoCalidad, LoteInterno, IDTipoContenedor, IDUnidadMedida)" &
                " Values ('B7C08', 'B7C08', 1, 1, 'B7P08', 'B7DI08', 1, 9208, 12, 'A', 'B7L08', 9208, 'PZA');" &
                " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('B7DES08', 1, 'Tienda B7');" &
                " Insert Into ClienteDestino (IDClienteDestino, IDCompania, Nombre) Values ('B7CD08', 1, 'Cliente B7');" &
                " Insert Into TipoSalida (IDTipoSalida, Nombre, Fraccionar) Values (9208, 'Salida Pallet B7', 'NO');" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9208, 'Salida B7', 5, '.txt');" &
                DatosPrueba.ConfiguracionSurtido(9208, 9208, CreaDocumentoAutomatico:="SI", ArmadoEmbarque:="SI", DistribucionSalida:="SI"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Documentos/doc_SalidaPalletXDestino.aspx")
            ' Searching by warehouse and container should list B7C08, which the next assertion
            ' checks.
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDContenedor"), "B7C08").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("B7C08", N.Texto)
            ' Checkbox2 ticks the listed container. The type, destination, customer and document
            ' id entered here are the values the TMS checks look for.
            N.Llena(N.Nombre("Checkbox2"), "on").Llena(N.Nombre("txtIDTipoSalida"), "9208").Llena(N.Nombre("txtIDDestinoSalida"), "B7DES08")
            N.Llena(N.Nombre("txtClienteDestinoID"), "B7CD08").Llena(N.Nombre("txtIDDocumentoSalida"), "B7DS08").Clic(N.Nombre("cmdGeneraSalida"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Exito en la exportaci", N.Html)
            Dim Recibido As New DataSet
            ' ReadXml loads the stub's store; the table and column names used below come from that
            ' file.
            Recibido.ReadXml(Almacen)
            Dim Documentos As DataRow() = Recibido.Tables("Documentos").Select("Documento = 'B7DS08' And IDClienteDestino = 'B7CD08'")
            Assert.Single(Documentos)
            Assert.Equal("B7DES08", Documentos(0)("IDDestinatario"))
            ' The detail must show quantity 12 and VolumenM3 6, which is 12 units times the
            ' product's Volumen of 0.5; values are compared as text.
            Assert.Equal(1, Recibido.Tables("Detalles").Select("Documento = 'B7DS08' And CantidadReal = '12' And VolumenM3 = '6'").Length)
            ' The log row must reuse the IDDocumento read from the Documentos row and carry
            ' IDClienteRemitente 1, which ties the GenerarBitacora call to the AgregaDocumentos
            ' one.
            Assert.Single(Recibido.Tables("Bitacora").Select("Documento = 'B7DS08' And IDDocumento = '" & CStr(Documentos(0)("IDDocumento")) & "' And IDClienteRemitente = '1'"))
            ' Nota2 set to Exportado a TMS is the mark checked for an exported document.
            Assert.Equal("Exportado a TMS", DB.ObtienePrimerDato("Select Nota2 From DocumentoSalida Where IDDocumentoSalida = 'B7DS08'"))
        Finally
            ' Restoring the TMS link runs first in cleanup, so it happens before any of the
            ' deletes below can throw.
            DB.EjecutaQuery("Update ConfiguracionCompania Set VinculadoTMS = '" & Vinculado & "' Where IDCompania = 1")
            ' The shipment takes its id from the warehouse's sequence; it is found through the document's line.
            Dim Embarque As String = DB.ObtienePrimerDato("Select IDEmbarque From DetalleSalida Where IDDocumentoSalida = 'B7DS08'")
            ' An empty result means no shipment exists, and nothing is deleted. Otherwise the
            ' shipment's detail rows go before its header.
            If Embarque <> "" Then DB.EjecutaQuery("Delete From DetalleEmbarque Where IDEmbarque = '" & Embarque & "'; Delete From Embarque Where IDEmbarque = '" & Embarque & "'")
            ' Limpia runs after the shipment lookup because it deletes the DetalleSalida row that
            ' the lookup reads.
            DB.EjecutaQuery(Limpia)
            ' Puts the store back as it was found: deleted if it did not exist before, otherwise
            ' rewritten with its earlier text.
            If Antes Is Nothing Then File.Delete(Almacen) Else File.WriteAllText(Almacen, Antes)
        End Try
    End Sub
End Class
