' Exercises the site's label, packing-list, PDF, shipping-label and web-service jobs from outside,
' driving each page through a signed-in Navegador or posting raw SOAP envelopes, then checking
' what landed in the spool folder, the PDF folder, the web-service drop folder or the database.
' Every test follows one order: run its cleanup SQL and delete its expected output files, seed
' rows keyed on the 9600 numbers and F7 codes, drive the page or service, assert, and repeat the
' same cleanup in Finally. Running the cleanup first matters because a run that stopped midway
' leaves rows that would make the next seed inserts collide. Spool, BodegaF7, LimpiaBodegaF7,
' SigueLiga, LlamaServicio and ConfiguracionSurtidoF7 are the shared pieces the tests build on.
Imports System.Configuration
Imports System.IO
Imports System.Linq
Imports Xunit

' Label, packing, PDF and caller-side jobs with an outside side (HOSTS.md H5, H10, H12, H13): each
' test runs its page (or its service as the caller reaches it) with its own rows, and checks the
' label spool folder, the PDF folder, the EasyWMS folder or the rows the caller's request left.
Public Class EmpaqueExternosTests
    Inherits PruebaEnSitio

    ''' <summary>
    ''' Spool folder path, read once from the strRutaEtiqueta app setting. Tests join file names
    ''' onto it with plain concatenation, so the setting has to end with a path separator, or the
    ''' expected spool paths will not match what the site writes.
    ''' </summary>
    Private Shared ReadOnly Spool As String = ConfigurationSettings.AppSettings("strRutaEtiqueta")

    ' Warehouse 9600 with its configuration and its truck-load label 9600 (master label, warehouse name).
    Private Const BodegaF7 As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (9600, 'Bodega F7', 'Bodega F7');" &
        " Insert Into ConfiguracionBodega (IDBodega, IDEtiquetaCargaCamion, IDPrioridadReabasto, IDPrioridadSurtidoEmbarque, IDPrioridadSurtidoConsolidado, SurtirPorEstacion, ProcesadorEnArrastre, ProcesadorAsignaUbicacion, ReabastecerPorEstacion, UtilizarContenedorReabasto, ModoUbicarReabasto, SurtidoConsConEtiqMtra, ValidaVolumenEnEtiqMtra, ValidaPesoEnEtiqMtra)" &
        " Values (9600, 9600, 9600, 1, 1, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
        " Insert Into PrioridadReabasto (IDPrioridadReabasto, Nombre) Values (9600, 'Prioridad F7');" &
        " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9600, 'Carga F7', 4, '.txt');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9600, 1, 'IDConjunto', 'SI', '^FD');" &
        " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9600, 2, 'NombreBodega', 'SI', '^FB')"
    ''' <summary>
    ''' Undoes BodegaF7 table by table. Tests that also seed other warehouse-9600 rows append their
    ''' own deletes after it.
    ''' </summary>
    Private Const LimpiaBodegaF7 As String = "Delete From Bodega Where IDBodega = 9600; Delete From ConfiguracionBodega Where IDBodega = 9600;" &
        " Delete From PrioridadReabasto Where IDPrioridadReabasto = 9600; Delete From Etiqueta Where IDEtiqueta = 9600; Delete From DetalleEtiqueta Where IDEtiqueta = 9600"

    ' Follows the page's link whose address holds Destino, as the user clicks it.
    Private Shared Sub SigueLiga(ByVal N As Navegador, ByVal Destino As String)
        ' Takes the first href whose value contains Destino anywhere inside the quotes.
        ' Regex.Escape makes characters such as '?', '.' or '=' in Destino match literally. When
        ' several links contain the same text, the first one in the page wins.
        Dim Liga As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(N.Html, "href=""([^""]*" & Text.RegularExpressions.Regex.Escape(Destino) & "[^""]*)""")
        ' On failure, the page's text becomes the assert message, so a missing link shows what the
        ' page displayed instead.
        Assert.True(Liga.Success, N.Texto)
        ' Hrefs in HTML carry '&' as '&amp;'. Decoding them first makes the query string reach the
        ' server as the browser would send it.
        N.Abre(Web.HttpUtility.HtmlDecode(Liga.Groups(1).Value))
    End Sub

    ' Blank truck-load labels and blank packing labels for warehouse 9600, each batch one file
    ' in the spool holding every new number of the warehouse's sequences.
    <Fact>
    Public Sub EtiquetasEnBlancoCargaCamionYEmpaque()
        ' When EnOtroDominio() is true, the test returns at once and passes without touching the
        ' database or any folder. The same guard opens every test.
        If EnOtroDominio() Then Return
        ' The file names are the ones the two pages are expected to give their spool output. Both
        ' are deleted up front, so a leftover file from an earlier run can't satisfy the content
        ' asserts.
        Dim Carga As String = Spool & "ADMINCargaCamion96000.txt"
        Dim Empaque As String = Spool & "ADMINEmpaque96010.txt"
        Dim DB As New DBNew_Class
        ' The cleanup also removes the warehouse's company configuration, both label sequences,
        ' every generated master and packing label for 9600, and template 9601. The label numbers
        ' come from the sequences, so the test deletes them by warehouse because it can't know
        ' them in advance.
        Dim Limpia As String = LimpiaBodegaF7 & "; Delete From ConfiguracionBodegaCompania Where IDBodega = 9600; Delete From SecuenciaEtiquetaMaestra Where IDBodega = 9600;" &
            " Delete From SecuenciaEmpaque Where IDBodega = 9600; Delete From EtiquetaMaestra Where IDBodega = 9600;" &
            " Delete From EtiquetaEmpaque Where IDBodega = 9600; Delete From Etiqueta Where IDEtiqueta = 9601; Delete From DetalleEtiqueta Where IDEtiqueta = 9601"
        ' Runs before seeding so that rows left by an interrupted run don't break the inserts
        ' below with duplicate keys.
        DB.EjecutaQuery(Limpia)
        File.Delete(Carga) : File.Delete(Empaque)
        Try
            ' The setup counts as done only if EjecutaQuery answers with digits alone. The company
            ' configuration is copied from warehouse 1 / company 1 with an Insert … Select that
            ' lists no target columns. The values therefore land by position, with 9600 and 1
            ' first and 9601 in two slots, and the copy depends on the table's column order. The
            ' sequences start at 0 with prefixes F7M and F7E, and template 9601 (type 3) prints
            ' the master-label field after '^FE'.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery(BodegaF7 & ";" &
                " Insert Into ConfiguracionBodegaCompania Select 9600, 1, IDSurtidoSeleccion, 9601, ProductoConversionTipoIngreso, 9601, InventarioInicialAUnConteo, CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral, CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia, DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual, CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1;" &
                " Insert Into SecuenciaEtiquetaMaestra (IDBodega, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9600, 1, 0, '2024-01-01', 'F7M', 0);" &
                " Insert Into SecuenciaEmpaque (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9600, 1, 1, 0, '2024-01-01', 'F7E', 0);" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9601, 'Empaque F7', 3, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9601, 1, 'EtiquetaMaestra', 'SI', '^FE')"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Salidas/sld_EtiquetaCargaCamion.aspx")
            ' Asks for two blank truck-load labels of master-label type 1 for warehouse 9600. The
            ' template comes from ConfiguracionBodega.IDEtiquetaCargaCamion 9600, seeded by
            ' BodegaF7.
            N.Llena(N.Nombre("txtIDBodega"), "9600").Llena(N.Nombre("txtNumeroEtiquetas"), "2").Llena(N.Nombre("txtIDTipoEtiquetaMaestra"), "1")
            N.Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Generacion de etiqueta maestra completado con exito", N.Html)
            ' Sorting by label text puts the two generated numbers in a fixed order to compare
            ' against the file. The count of 2 shows that one row was made per requested label.
            Dim Maestras As DataTable = DB.ObtienConsulta("Select EtiquetaMaestra From EtiquetaMaestra Where IDBodega = 9600 And IDTipoEtiquetaMaestra = 1 Order By EtiquetaMaestra").Tables(0)
            Assert.Equal(2, Maestras.Rows.Count)
            ' Each label in the batch prints as its number after '^FD', then '^FBBodega F7'. Every
            ' template line ends in CRLF because SaltoLinea is 'SI'. For labels m0 and m1, the
            ' file holds '^FD'+m0, '^FBBodega F7', '^FD'+m1, one after another. Contains is used
            ' rather than Equal, so anything after the second number is not checked.
            Assert.Contains("^FD" & CStr(Maestras.Rows(0)(0)) & vbCrLf & "^FBBodega F7" & vbCrLf & "^FD" & CStr(Maestras.Rows(1)(0)) & vbCrLf, File.ReadAllText(Carga))
            N.Abre("/LORSANIX/Salidas/sld_EtiquetaEmpaque.aspx")
            ' One blank packing label for the same warehouse. No label type is filled here.
            N.Llena(N.Nombre("txtIDBodega"), "9600").Llena(N.Nombre("txtNumeroEtiquetas"), "1").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Generacion de etiqueta empaque completado con exito", N.Html)
            Dim Caja As String = DB.ObtienePrimerDato("Select EtiquetaEmpaque From EtiquetaEmpaque Where IDBodega = 9600")
            ' The single generated packing label must open the file, printed through template
            ' 9601's one '^FE' line.
            Assert.StartsWith("^FE" & Caja & vbCrLf, File.ReadAllText(Empaque))
        Finally
            ' Repeats the opening cleanup even when an assert failed, so the 9600 rows and spool
            ' files never outlive the test.
            DB.EjecutaQuery(Limpia)
            File.Delete(Carga) : File.Delete(Empaque)
        End Try
    End Sub
    ' The packed shipment listed by emp_ImpresionEmpXContenedor opens ImpresionEmpaquePDF, which
    ' writes its packing list PDF to strRutaPDF and sends the browser to it under /LORSANIX/PDF/
    ' (strRutaPDF is relative to the folder the site runs in, src/, as start.sh starts it).
    <Fact>
    Public Sub ListaDeEmpaqueEnPdf()
        If EnOtroDominio() Then Return
        ' The current directory is saved because the next line changes it for the whole process,
        ' and Finally puts it back.
        Dim Carpeta As String = Environment.CurrentDirectory
        ' strRutaPDF is relative. Pointing the process at the site's root before GetFullPath makes
        ' the test resolve the same PDF path the site does.
        Environment.CurrentDirectory = Web.HttpRuntime.AppDomainAppPath
        ' The PDF is expected to take its name from the shipment id, so shipment F7EMB1 becomes
        ' F7EMB1.pdf.
        Dim Pdf As String = Path.GetFullPath(ConfigurationSettings.AppSettings("strRutaPDF") & "F7EMB1.pdf")
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Embarque Where IDEmbarque = 'F7EMB1'; Delete From RegistroSurtido Where IDEmbarque = 'F7EMB1';" &
            " Delete From EtiquetaEmpaque Where EtiquetaEmpaque = 'F7EE1'; Delete From DocumentoSalida Where IDDocumentoSalida = 'F7DS1';" &
            " Delete From DetalleSalida Where IDDocumentoSalida = 'F7DS1'; Delete From ConfiguracionSurtido Where IDTipoSalida = 9600;" &
            " Delete From Destino Where IDDestino = 'F7D1'; Delete From Zona Where IDZona = 9600; Delete From Producto Where IDCompania = 1 And IDProducto = 'F7P1'"
        DB.EjecutaQuery(Limpia)
        ' An old copy is removed so the PdfReader below can only read a file written during this
        ' run.
        File.Delete(Pdf)
        Try
            ' Seeds one packed shipment. Box F7EE1 weighs 7.5 and holds 6 units of product F7P1
            ' for document F7DS1. The document goes to destination 'Tienda F7' and has the remark
            ' 'Fragil'. Outbound type 9600 has AgrupaEmpaque '1', and the product's EAN13, Especie
            ' and Variedad feed the list.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery("Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque, FechaSurtido) Values ('F7EMB1', 1, 1, 1, '2024-03-05');" &
                " Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, Peso, CantidadEmpaque) Values ('F7EE1', 1, 'F7EMB1', 7.5, 2);" &
                " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, EtiquetaEmpaque, IDTipoContenedor)" &
                " Values ('F7DS1', 1, 0, 1, 'F7P1', 'F7EMB1', 1, 6, 3, 'F7EE1', 'F7EE1', 1);" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, Observacion) Values ('F7DS1', 1, 1, 9600, 'F7D1', 'Fragil');" &
                " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida, CantidadSurtida, IDEmbarque) Values ('F7DS1', 1, 0, 1, 'F7P1', 6, 6, 'F7EMB1');" &
                " Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, AgrupaEmpaque) Values (1, 1, 9600, '1');" &
                " Insert Into Zona (IDZona, Nombre, Nmonico) Values (9600, 'Zona F7', 'F7');" &
                " Insert Into Destino (IDDestino, IDCompania, IDZona, Nombre) Values ('F7D1', 1, 9600, 'Tienda F7');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre, EAN13, Especie, Variedad) Values (1, 'F7P1', 'Libro F7', '7500000009601', 'Autor F7', 'Titulo F7')"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Empaque/emp_ImpresionEmpXContenedor.aspx")
            N.Llena(N.Nombre("txtFiltro"), "F7EMB").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            ' The filter above listed shipments whose id matches 'F7EMB'. The link carrying
            ' IDDoctoSalida=F7EMB1 opens the PDF page.
            SigueLiga(N, "IDDoctoSalida=F7EMB1")
            ' The browser must end up at the PDF's address relative to the site, which means the
            ' page wrote the file and redirected to it.
            Assert.Equal("PDF/F7EMB1.pdf", N.Pagina)
            Dim Lector As New iTextSharp.text.pdf.PdfReader(Pdf)
            ' GetPageContent returns the raw content stream of page 1. PDF text operators carry
            ' literal strings in parentheses, so the values below are searched with their
            ' brackets.
            Dim Pagina As String = Text.Encoding.Default.GetString(Lector.GetPageContent(1))
            Lector.Close()
            ' The expected pieces are upper-case forms of the seeded values. The title line puts
            ' Variedad before Especie ('TITULO F7 AUTOR F7'). The quantity is 6, the box weight is
            ' 7.5, and the remark is prefixed with 'OBSERVACION:'.
            For Each Dato As String In New String() {"(EMBARQUE: F7EMB1)", "(TIENDA F7)", "(F7EE1)", "(F7DS1)", "(7500000009601)", "(TITULO F7 AUTOR F7)", "(6)", "(7.5)", "(OBSERVACION: FRAGIL)"}
                Assert.Contains(Dato, Pagina)
            Next
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Pdf)
            ' Restored last, after the cleanup, so a failing assert can't leave later tests
            ' resolving paths from the site's folder.
            Environment.CurrentDirectory = Carpeta
        End Try
    End Sub

    ' The carrier's label PDF dropped under Etiquetas/EtiquetaFedex is where
    ' ImpresionEtiquetaEnvioPDF sends the browser for its tracking number.
    <Fact>
    Public Sub EtiquetaDeEnvioPorGuia()
        If EnOtroDominio() Then Return
        ' The folder is built from the site's root plus Etiquetas/EtiquetaFedex, with the tracking
        ' number as the file name.
        Dim Pdf As String = Path.Combine(Web.HttpRuntime.AppDomainAppPath, "Etiquetas", "EtiquetaFedex", "F7G9601.pdf")
        ' Directory.CreateDirectory does nothing when the folder already exists, so the test works
        ' on a fresh or an existing site.
        Directory.CreateDirectory(Path.GetDirectoryName(Pdf))
        ' The content is a marker string, not a real PDF. The test only checks that the redirect
        ' points at this exact file.
        File.WriteAllText(Pdf, "%PDF-1.4 guia F7G9601")
        Try
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Empaque/ImpresionEtiquetaEnvioPDF.aspx?Guia=F7G9601")
            ' The page answers with a redirect to the file's site-relative address, built from the
            ' Guia parameter.
            Assert.Equal("Etiquetas/EtiquetaFedex/F7G9601.pdf", N.Pagina)
            ' Reading the file back through the address the browser landed on shows that the
            ' redirect names the file the test dropped.
            Assert.Equal("%PDF-1.4 guia F7G9601", File.ReadAllText(Path.Combine(Web.HttpRuntime.AppDomainAppPath, N.Pagina)))
        Finally
            File.Delete(Pdf)
        End Try
    End Sub
    ' The SOAP request a caller sends to one of the site's services at /LORSANIX/WebServices/ (served
    ' by ServicioPrueba); gives back the response.
    Private Shared Function LlamaServicio(ByVal Servicio As String, ByVal Metodo As String, ByVal Espacio As String, ByVal Parametros As String) As String
        ' The services are reached on a fixed local port, and ServicioPrueba.Inicia is called with
        ' that prefix before every request.
        Dim Prefijo As String = "http://127.0.0.1:9696/LORSANIX/WebServices/"
        ServicioPrueba.Inicia(Prefijo)
        Dim Cliente As New Net.WebClient
        ' UTF-8 matches the charset declared in the Content-Type header and in the envelope's XML
        ' declaration.
        Cliente.Encoding = Text.Encoding.UTF8
        Cliente.Headers.Add("Content-Type", "text/xml; charset=utf-8")
        Cliente.Headers.Add("SOAPAction", """" & Espacio & Metodo & """")
        ' Parametros is placed inside the method element without escaping. Callers pass ready-made
        ' XML elements named after the service's parameters, for example <_file>…</_file>.
        Return Cliente.UploadString(Prefijo & Servicio, "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
            "<" & Metodo & " xmlns=""" & Espacio & """>" & Parametros & "</" & Metodo & "></soap:Body></soap:Envelope>")
    End Function

    ' The TMS posts its outbound orders to ImportaTMS.asmx AgregaEmbarque; a shipment with the
    ' warehouse's next folio and the TMS's remark is made and the orders' lines join it.
    <Fact>
    Public Sub TmsCreaEmbarqueConSusOrdenes()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' The new shipment's id comes from the warehouse sequence. That is why the cleanup removes
        ' Embarque and DetalleEmbarque by warehouse 9600 instead of by id.
        Dim Limpia As String = "Delete From Bodega Where IDBodega = 9600; Delete From Embarque Where IDBodega = 9600; Delete From DetalleEmbarque Where IDBodega = 9600;" &
            " Delete From SecuenciaEmbarque Where IDBodega = 9600; Delete From DocumentoSalida Where IDDocumentoSalida = 'F7DS3';" &
            " Delete From DetalleSalida Where IDDocumentoSalida = 'F7DS3'; Delete From ConfiguracionSurtido Where IDTipoSalida = 9600;" &
            " Delete From TipoSalida Where IDTipoSalida = 9600; Delete From Destino Where IDDestino = 'F7D3'; Delete From Zona Where IDZona = 9600;" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = 'F7P3'"
        DB.EjecutaQuery(Limpia)
        Try
            ' Shipment ids come from SecuenciaEmbarque with prefix 'F7E'. Outbound type 9600 is
            ' configured for shipment building (ArmadoEmbarque 'SI'). Document F7DS3 has two
            ' lines, 4 and 8 units of F7P3, with no shipment yet.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery("Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (9600, 'Bodega F7', 'Bodega F7');" &
                " Insert Into SecuenciaEmbarque (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (9600, 1, 1, 0, '2024-01-01', 'F7E', 0);" &
                " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9600, 'Venta F7');" &
                " Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, IDTipoSurtido, ArmadoEmbarque, SurtidoInterno, AsignaExistencias) Values (9600, 1, 9600, 2, 'SI', 'NO', 'NO');" &
                " Insert Into Zona (IDZona, Nombre, Nmonico) Values (9600, 'Zona F7', 'F7');" &
                " Insert Into Destino (IDDestino, IDCompania, IDZona, Nombre) Values ('F7D3', 1, 9600, 'Tienda F7');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'F7P3', 'Caja F7');" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('F7DS3', 9600, 1, 9600, 'F7D3');" &
                " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida) Values ('F7DS3', 1, 0, 1, 'F7P3', 4);" &
                " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida) Values ('F7DS3', 2, 0, 1, 'F7P3', 8)"))
            ' The orders go as a list of DocumentoSalida_Class elements, each naming document,
            ' warehouse and company. The remark is sent in _observacion.
            Dim Respuesta As String = LlamaServicio("ImportaTMS.asmx", "AgregaEmbarque", "http://tempuri.org/",
                "<_ListaDocumentoSalida><DocumentoSalida_Class><IDDocumentoSalida>F7DS3</IDDocumentoSalida><IDBodega>9600</IDBodega><IDCompania>1</IDCompania></DocumentoSalida_Class></_ListaDocumentoSalida>" &
                "<_observacion>Ruta TMS F7</_observacion>")
            ' A result of 1 is what the service returns when the shipment was made.
            Assert.Contains("<AgregaEmbarqueResult>1</AgregaEmbarqueResult>", Respuesta)
            ' The remark sent above is the only way the test can find the shipment, because its id
            ' is generated.
            Dim Embarque As String = DB.ObtienePrimerDato("Select IDEmbarque From Embarque Where IDBodega = 9600 And Observacion = 'Ruta TMS F7'")
            Assert.StartsWith("F7E", Embarque)
            ' Both lines of F7DS3 must now point at the new shipment and at its detail 1, so the
            ' count is 2.
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From DetalleSalida Where IDDocumentoSalida = 'F7DS3' And IDEmbarque = '" & Embarque & "' And IDDetalleEmbarque = 1"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The TMS's destination look-up MuestraDestino on ImportTMS.asmx answers with no
    ' destination (the method holds no code).
    <Fact>
    Public Sub TmsConsultaDestino()
        If EnOtroDominio() Then Return
        ' MuestraDestino is called on ImportTMS.asmx, a different service name from
        ' ImportaTMS.asmx above, with no parameters.
        Dim Respuesta As String = LlamaServicio("ImportTMS.asmx", "MuestraDestino", "http://tempuri.org/", "")
        ' A self-closing response element means the method returned no value.
        Assert.Contains("<MuestraDestinoResponse xmlns=""http://tempuri.org/"" />", Respuesta)
    End Sub
    ' The ticked weighed box of shipment F7EMB7 is reprinted as one ZPL job in the spool, under
    ' the printer chosen on the page, with its contents, weight and barcode.
    <Fact>
    Public Sub ReimprimeEtiquetaEmpaqueEnZpl()
        If EnOtroDominio() Then Return
        ' The spool file name starts with the printer's name, F7ZEBRA, chosen on the page below.
        Dim Archivo As String = Spool & "F7ZEBRAEmpaque00.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Impresora Where IDBodega = 1 And IDImpresora = 9600; Delete From RegistroSurtido Where IDEmbarque = 'F7EMB7';" &
            " Delete From DetalleEmbarque Where IDEmbarque = 'F7EMB7';" &
            " Delete From EtiquetaEmpaque Where EtiquetaEmpaque = 'F7EE7'; Delete From DocumentoSalida Where IDDocumentoSalida = 'F7DS7';" &
            " Delete From Destino Where IDDestino = 'F7D7'; Delete From Zona Where IDZona = 9600; Delete From Producto Where IDCompania = 1 And IDProducto = 'F7P7'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' Seeds printer 9600 named 'F7ZEBRA' in warehouse 1, and shipment F7EMB7 with one box,
            ' F7EE7, that weighs 3.2 and carries 5 units of F7P7. The product has its own EAN13 so
            ' it can be found in the output.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery("Insert Into Impresora (IDBodega, IDImpresora, Nombre) Values (1, 9600, 'F7ZEBRA');" &
                " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega) Values ('F7EMB7', 1, 6, 1);" &
                " Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, Peso, CantidadEmpaque) Values ('F7EE7', 1, 'F7EMB7', 3.2, 1);" &
                " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDTipoContenedor)" &
                " Values ('F7DS7', 1, 0, 1, 'F7P7', 'F7EMB7', 1, 5, 7, 'F7EE7', 1);" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('F7DS7', 1, 1, 1, 'F7D7');" &
                " Insert Into Zona (IDZona, Nombre, Nmonico) Values (9600, 'Zona F7', 'F7');" &
                " Insert Into Destino (IDDestino, IDCompania, IDZona, Nombre) Values ('F7D7', 1, 9600, 'Tienda F7');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre, EAN13, Especie, Variedad) Values (1, 'F7P7', 'Libro F7', '7500000009607', 'Autor F7', 'Titulo F7')"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Empaque/emp_ReimprimirEtiquetaEmpaqueXContenedor.aspx")
            ' Despite the field's name, the filter is given the shipment id. The box F7EE7 must
            ' then appear in the result.
            N.Llena(N.Nombre("txtEtiquetaEmpaque"), "F7EMB7").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("F7EE7", N.Texto)
            ' The printer is chosen by its display name, and the row's checkbox is sent as 'on',
            ' the value browsers post for a ticked box.
            N.Llena(N.Nombre("ddlIDImpresora"), "F7ZEBRA").Llena(N.Nombre("chkReimprime"), "on").Clic(N.Nombre("cmdReimprimeEtiquetas"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Exito en el proceso de Reimpresion de Etiqueta Empaque", N.Html)
            Dim Zpl As String = File.ReadAllText(Archivo)
            ' The assert texts are exact ZPL fragments. They check that the product's EAN13, the
            ' weight 3.2 and the box id F7EE7 appear in the job with the expected field commands.
            ' Any change to the layout's coordinates or fonts breaks them.
            Assert.Contains("^FT12,501^A0N,20,19^FH\^FD7500000009607  ^FS", Zpl)
            Assert.Contains("^FT466,298^A0N,39,40^FH\^FD3.2^FS", Zpl)
            Assert.Contains("^FD>:EV>F7EE7>69^FS", Zpl)
            ' The job must end with the print-quantity and end-of-format commands followed by
            ' CRLF, so a single label closes the file.
            Assert.EndsWith("^PQ1,0,1,Y^XZ" & vbCrLf, Zpl)
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
    ' For box F7EE5, emp_ImpresionEmpaque prints its packing label with the chosen reprint
    ' template and its packing list (products, units per box, boxes) to the spool.
    <Fact>
    Public Sub EtiquetaYListaDeEmpaque()
        If EnOtroDominio() Then Return
        ' Two outputs are expected. The label file is named after the box, and the list file has a
        ' name of its own. The list file name is the same one EmpaqueDeLoSurtidoConListaDeEmpaque
        ' uses.
        Dim Etiqueta As String = Spool & "ADMINEmpaqueF7EE5.txt"
        Dim Lista As String = Spool & "ADMINEmpaque01.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From RegistroSurtido Where IDEmbarque = 'F7EMB5'; Delete From DetalleEmbarque Where IDEmbarque = 'F7EMB5';" &
            " Delete From DetalleTareaSurtido Where IDEmbarque = 'F7EMB5'; Delete From EtiquetaEmpaque Where EtiquetaEmpaque = 'F7EE5';" &
            " Delete From DocumentoSalida Where IDDocumentoSalida = 'F7DS5'; Delete From DetalleSalida Where IDDocumentoSalida = 'F7DS5';" &
            " Delete From Conjunto Where IDConjunto = 'F7C5'; Delete From TipoSalida Where IDTipoSalida = 9600; Delete From Destino Where IDDestino = 'F7D5';" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = 'F7P5'; Delete From Etiqueta Where IDEtiqueta = 9602; Delete From DetalleEtiqueta Where IDEtiqueta = 9602"
        DB.EjecutaQuery(Limpia)
        File.Delete(Etiqueta) : File.Delete(Lista)
        Try
            ' Box F7EE5 weighs 9.5 and holds 24 units of F7P5 from document F7DS5, packed through
            ' set F7C5 at 6 units per box. Reprint template 9602 prints the box, the destination
            ' name and the scale weight, in that order.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery("Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, Peso) Values ('F7EE5', 1, 'F7EMB5', 9.5);" &
                " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, EtiquetaEmpaque, IDConjunto, FechaHoraSurtido)" &
                " Values ('F7DS5', 1, 0, 1, 'F7P5', 'F7EMB5', 1, 1, 24, 3, 'F7EE5', 'F7EE5', 'F7C5', '2024-03-05 10:00:00');" &
                " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega, IDAnden) Values ('F7EMB5', 1, 5, 1, 3);" &
                " Insert Into DetalleTareaSurtido (IDTarea, IDBodega, IDCompania, IDEstadoTarea, IDEmbarque, IDDetalleEmbarque) Values (9600, 1, 1, 8, 'F7EMB5', 1);" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('F7DS5', 1, 1, 9600, 'F7D5');" &
                " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida, Observacion) Values ('F7DS5', 1, 0, 1, 'F7P5', 24, 'Fragil');" &
                " Insert Into Conjunto (IDConjunto, IDBodega, IDCompania, IDProducto, UnidadXCaja) Values ('F7C5', 1, 1, 'F7P5', 6);" &
                " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9600, 'Venta F7');" &
                " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('F7D5', 1, 'Tienda F7');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre, EAN13, Peso) Values (1, 'F7P5', 'Libro F7', '7500000009605', 0.5);" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9602, 'Reimpresion F7', 3, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9602, 1, 'EtiquetaEmpaque', 'SI', '^FE');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9602, 2, 'NombreDestino', 'SI', '^FN');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9602, 3, 'PesoBascula', 'SI', '^FP')"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Empaque/emp_ImpresionEmpaque.aspx")
            N.Llena(N.Nombre("txtEtiquetaEmpaque"), "F7EE5").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Tienda F7", N.Texto)
            ' The reprint uses the template id typed into txtIDEtiquetaEmpaqueReimpresion, not the
            ' warehouse default.
            N.Llena(N.Nombre("txtGrid"), "1").Llena(N.Nombre("txtIDEtiquetaEmpaqueReimpresion"), "9602").Clic(N.Nombre("cmdImprimir"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Generacion de etiqueta empaque completado con exito", N.Html)
            ' Each field is printed as its prefix plus its value and a CRLF, and one more CRLF
            ' closes the label. For example '^FE'+'F7EE5', '^FN'+'Tienda F7', '^FP'+'9.5'.
            Assert.Equal("^FEF7EE5" & vbCrLf & "^FNTienda F7" & vbCrLf & "^FP9.5" & vbCrLf & vbCrLf, File.ReadAllText(Etiqueta))
            ' The page that printed the label is still open, so the list is printed from it.
            N.Llena(N.Nombre("txtGrid"), "1").Clic(N.Nombre("cmdImprimirListaEmpaque"))
            Assert.Equal("", N.ErrorServidor)
            ' The list is read with the machine's default encoding instead of UTF-8, so any
            ' accented text in it compares correctly.
            Dim Texto As String = File.ReadAllText(Lista, Text.Encoding.Default)
            Assert.Contains("Empaque:   F7EE5", Texto)
            Assert.Contains("Documento de Salida: F7DS5", Texto)
            ' Fixed-width columns: product, EAN13, name, units, units per box, boxes. The box
            ' count is 24 / 6 = 4. The assert depends on the exact padding of every column.
            Assert.Contains(vbCrLf & "F7P5        7500000009605   Libro F7                      24      6         4" & vbCrLf, Texto)
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Etiqueta) : File.Delete(Lista)
        End Try
    End Sub
    ' The picking configuration of company 1, warehouse 1 for outbound type 9600 with label IDEtiqueta
    ' (every flag the configuration reads set to NO).
    Private Shared Function ConfiguracionSurtidoF7(ByVal IDEtiqueta As Integer) As String
        ' The flag columns, joined into one string. Its comma count also sets how many values the
        ' insert gets.
        Dim Banderas As String = "AplicaModuloCitas, AplicaModuloPatios, CreaDocumentoAutomatico, AsignaExistencias, ArmadoEmbarque, LiberacionEmbarque, SurtidoInterno," &
            " SurtidoEmbarque, VerificacionUbicacion, VerificacionSurtido, SeleccionaPrioridad, CancelaSurtido, CierreEmbarque, AsignaExistenciaAutomatico, ArmaEmbarqueAutomatico," &
            " LiberaEmbarqueAutomatico, SurteEmbarqueAutomatico, CierraEmbarqueAutomatico, DistribucionSalida, ForzarReabastoEnSurtido, Empaque, VerificaEquipo," &
            " EmpaqueMultipleEtiqueta, EnviarAlerta, SolicitaDatosTransporteEmb"
        ' Splitting Banderas on commas gives 25 names, so 25 copies of ", 'NO'" follow the seven
        ' fixed values. For IDEtiqueta 9603 that gives (1, 1, 9600, 'A', 2, 9603, 2, 'NO', …
        ' 'NO'). Adding a flag name to the list adds its 'NO' on its own.
        Return "Insert Into ConfiguracionSurtido (IDBodega, IDCompania, IDTipoSalida, IDEstadoCalidad, IDTipoSurtido, IDEtiqueta, IDTipoEmbarque, " & Banderas & ")" &
            " Values (1, 1, 9600, 'A', 2, " & IDEtiqueta & ", 2" & String.Concat(Enumerable.Repeat(", 'NO'", Banderas.Split(","c).Length)) & ")"
    End Function

    ' From the closed outbound documents of warehouse 1, F7DS13's page prints its retail
    ' shipping label (purchase order, invoice, packages, destination) to the spool.
    <Fact>
    Public Sub EtiquetaDeSalidaDelDocumento()
        If EnOtroDominio() Then Return
        ' This spool file name is the one the outbound-label page is expected to write.
        Dim Archivo As String = Spool & "ADMINSalida96030.txt"
        Dim DB As New DBNew_Class
        ' VariablesPC rows stored for ADMIN under the page's path are cleared before and after.
        ' That way none left by an earlier run are already in place when the page opens.
        Dim Limpia As String = "Delete From DocumentoSalida Where IDDocumentoSalida = 'F7DS13'; Delete From DetalleSalida Where IDDocumentoSalida = 'F7DS13';" &
            " Delete From DetalleEmbarque Where IDEmbarque = 'F7EMB13'; Delete From ConfiguracionSurtido Where IDTipoSalida = 9600; Delete From TipoSalida Where IDTipoSalida = 9600;" &
            " Delete From Destino Where IDDestino = 'F7D13'; Delete From Producto Where IDCompania = 1 And IDProducto = 'F7P13';" &
            " Delete From Etiqueta Where IDEtiqueta = 9603; Delete From DetalleEtiqueta Where IDEtiqueta = 9603;" &
            " Delete From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable Like '/LORSANIX/Salidas/sld_EtiquetaSalida%'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' Template 9603 (type 9) prints purchase order, invoice, packages and destination.
            ' F7DS13 has one line on shipment F7EMB13 detail 1, seeded with shipment state 7.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery(ConfiguracionSurtidoF7(9603) & ";" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, FechaDocumento, FechaInicio, FechaFin) Values ('F7DS13', 1, 1, 9600, 'F7D13', 1, '2024-03-05', '2024-03-05', '2024-03-06');" &
                " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida, IDEmbarque, IDDetalleEmbarque) Values ('F7DS13', 1, 0, 1, 'F7P13', 10, 'F7EMB13', 1);" &
                " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega) Values ('F7EMB13', 1, 7, 1);" &
                " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9600, 'Venta F7');" &
                " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('F7D13', 1, 'Tienda F7');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'F7P13', 'Caja F7');" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9603, 'Salida F7', 9, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9603, 1, 'OrdenCompra1', 'SI', '^FO');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9603, 2, 'Factura', 'SI', '^FF');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9603, 3, 'Bultos', 'SI', '^FB');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9603, 4, 'Destino', 'SI', '^FD')"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Salidas/sld_EtiquetaSalida.aspx")
            N.Llena(N.Nombre("txtBodegaID"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            ' Opens document F7DS13's own page from the filtered list.
            SigueLiga(N, "IDDocumentoSalida=F7DS13")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("F7P13", N.Texto)
            N.Llena(N.Nombre("txtOrdenCompra1"), "OC-961").Llena(N.Nombre("txtFactura"), "FAC-961").Llena(N.Nombre("txtBultos"), "3")
            ' txtPallet and txtFecha are filled but have no field in template 9603, so they don't
            ' show up in the file.
            N.Llena(N.Nombre("txtPallet"), "1").Llena(N.Nombre("txtDestino"), "Sucursal Norte").Llena(N.Nombre("txtFecha"), "05/03/2024").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Impresión completada con exito", N.Html)
            ' Only the four template fields appear, each as prefix, typed value and CRLF, with a
            ' final CRLF.
            Assert.Equal("^FOOC-961" & vbCrLf & "^FFFAC-961" & vbCrLf & "^FB3" & vbCrLf & "^FDSucursal Norte" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
            ' Printing also stores the typed invoice as the document's DocumentoReferencia.
            Assert.Equal("FAC-961", DB.ObtienePrimerDato("Select DocumentoReferencia From DocumentoSalida Where IDDocumentoSalida = 'F7DS13'"))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
    ' The master labels of shipment F7EMB15 at dock 1 of warehouse 9600, ticked on its detail
    ' page, go to the spool as one truck-load label file; the second label ticked alone prints alone.
    <Fact>
    Public Sub EtiquetasMaestrasDelEmbarque()
        If EnOtroDominio() Then Return
        ' This spool file name differs from the blank-label batch file in
        ' EtiquetasEnBlancoCargaCamionYEmpaque.
        Dim Archivo As String = Spool & "ADMINCargaCamion00.txt"
        Dim DB As New DBNew_Class
        ' Besides the warehouse rows, the cleanup removes dock 1, shipment F7EMB15 and its tasks,
        ' and this page's stored VariablesPC values.
        Dim Limpia As String = LimpiaBodegaF7 & "; Delete From Anden Where IDBodega = 9600; Delete From Embarque Where IDEmbarque = 'F7EMB15';" &
            " Delete From DetalleEmbarque Where IDEmbarque = 'F7EMB15'; Delete From DetalleTareaSurtido Where IDEmbarque = 'F7EMB15';" &
            " Delete From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable Like '/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarque%'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' Two picking tasks of shipment F7EMB15 detail 1 carry master labels F7M151 and
            ' F7M152. The detail sits at dock 1 with AplicaSurtidoConsolidado 'SI'.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery(BodegaF7 & ";" &
                " Insert Into Anden (IDBodega, IDAnden, Nombre) Values (9600, 1, 'Anden F7');" &
                " Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDTipoEmbarque) Values ('F7EMB15', 9600, 1, 1);" &
                " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDTipoAgrupacion, IDBodega, IDAnden, AplicaSurtidoConsolidado) Values ('F7EMB15', 1, 4, 1, 9600, 1, 'SI');" &
                " Insert Into DetalleTareaSurtido (IDTarea, IDBodega, IDCompania, IDEmbarque, IDDetalleEmbarque, EtiquetaMaestra, SecuenciaCarga) Values (9601, 9600, 1, 'F7EMB15', 1, 'F7M151', 1);" &
                " Insert Into DetalleTareaSurtido (IDTarea, IDBodega, IDCompania, IDEmbarque, IDDetalleEmbarque, EtiquetaMaestra, SecuenciaCarga) Values (9602, 9600, 1, 'F7EMB15', 1, 'F7M152', 1)"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarque.aspx?IDBodega=9600")
            N.Llena(N.Nombre("txtIDAnden"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            SigueLiga(N, "IDEmbarque=F7EMB15")
            Assert.Equal("", N.ErrorServidor)
            ' Grid checkbox names are generated, so they are found by the 'chkImprime' ending.
            ' Index 1 is the second row, and only that box is ticked.
            N.Llena(Text.RegularExpressions.Regex.Matches(N.Html, "name=""([^""]*chkImprime)""")(1).Groups(1).Value, "on").Clic(N.Nombre("cmdImprimirEtiqueta"))
            ' Only F7M152 prints, as its '^FD' line plus the warehouse name, with a closing CRLF.
            Assert.Equal("^FDF7M152" & vbCrLf & "^FBBodega F7" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
            ' The file is deleted between the two prints, so the next assert sees only the second
            ' job's output.
            File.Delete(Archivo)
            ' The page after the first print still shows the grid, and every checkbox in it is
            ' ticked.
            For Each Casilla As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(N.Html, "name=""([^""]*chkImprime)""")
                N.Llena(Casilla.Groups(1).Value, "on")
            Next
            N.Clic(N.Nombre("cmdImprimirEtiqueta"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Exito en el proceso", N.Html)
            ' With both boxes ticked, both labels go into one file, each followed by the
            ' warehouse-name line, with one closing CRLF.
            Assert.Equal("^FDF7M151" & vbCrLf & "^FBBodega F7" & vbCrLf & "^FDF7M152" & vbCrLf & "^FBBodega F7" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
    ' Box F7EE2 is weighed on scale 9600 (its reading in table Bascula); the weight goes on the
    ' box and its picking rows, and the box's detail label with that weight goes to the spool.
    <Fact>
    Public Sub EmpaqueConPesoDeLaBascula()
        If EnOtroDominio() Then Return
        ' The detail label is expected in a spool file named after the box.
        Dim Archivo As String = Spool & "ADMINEmpaqueDetalleF7EE2.txt"
        Dim DB As New DBNew_Class
        ' Besides the seeded rows, the cleanup removes ADMIN's stored 'IDBascula' choice.
        Dim Limpia As String = "Delete From Bascula Where IDBodega = 1 And IDBascula = 9600; Delete From EtiquetaEmpaque Where EtiquetaEmpaque = 'F7EE2';" &
            " Delete From RegistroSurtido Where IDEmbarque = 'F7EMB2'; Delete From DetalleEmbarque Where IDEmbarque = 'F7EMB2';" &
            " Delete From DocumentoSalida Where IDDocumentoSalida = 'F7DS2'; Delete From TipoSalida Where IDTipoSalida = 9600; Delete From Destino Where IDDestino = 'F7D2';" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = 'F7P2'; Delete From Etiqueta Where IDEtiqueta = 9604; Delete From DetalleEtiqueta Where IDEtiqueta = 9604;" &
            " Delete From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable = 'IDBascula'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' Scale 9600 holds the reading 14.25. Box F7EE2 starts with no weight. Template 9604
            ' (type 12, LineasDetalle 5) prints the box, the weight and the scale name, plus
            ' product lines flagged as detail with no line break.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery("Insert Into Bascula (IDBodega, IDBascula, Nombre, Peso, RegistraPesoCero) Values (1, 9600, 'BASC F7', 14.25, 'NO');" &
                " Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque) Values ('F7EE2', 1, 'F7EMB2');" &
                " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, EtiquetaEmpaque)" &
                " Values ('F7DS2', 1, 0, 1, 'F7P2', 'F7EMB2', 1, 1, 6, 4, 'F7EE2', 'F7EE2');" &
                " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega, CargaCamion) Values ('F7EMB2', 1, 5, 1, 'NO');" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('F7DS2', 1, 1, 9600, 'F7D2');" &
                " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (9600, 'Venta F7');" &
                " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('F7D2', 1, 'Tienda F7');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'F7P2', 'Caja F7');" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension, LineasDetalle) Values (9604, 'Detalle F7', 12, '.txt', 5);" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9604, 1, 'EtiquetaMaestra', 'SI', '^FE');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9604, 2, 'PesoE', 'SI', '^FP');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9604, 3, 'NombreBascula', 'SI', '^FB');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor, Detalle, DetalleNum) Values (9604, 4, 'IDProducto', 'NO', '^FX', 'SI', 1)"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Empaque/emp_EmpaqueBascula.aspx")
            N.Clic(N.Nombre("cmdBasculas"))
            Assert.Equal("", N.ErrorServidor)
            ' The scale is chosen by id and the template type by its display text. Template 9604
            ' is chosen from the detail list.
            N.Llena(N.Nombre("ddlBascula"), "9600").Llena(N.Nombre("ddlTipoEtiqueta"), "Etiqueta Detalle").Llena(N.Nombre("ddlIDEtiquetaEmpaqueDetalle"), "9604")
            N.Llena(N.Nombre("txtEtiquetaEmpaque"), "F7EE2").Clic(N.Nombre("cmdEmpaque"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Impresión de etiqueta detalle realizado correctamente.", N.Html)
            ' The page shows the scale reading with a 'KG' suffix.
            Assert.Contains("value=""14.25KG""", N.Html)
            ' The reading is written onto the box.
            Assert.Equal("14.25", DB.ObtienePrimerDato("Select Peso From EtiquetaEmpaque Where EtiquetaEmpaque = 'F7EE2'"))
            ' The picking row of F7EE2 moves from state 4 to 7.
            Assert.Equal("7", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'F7EE2'"))
            ' The header fields end in CRLF. The detail line holds the product id F7P2 after
            ' '^FX', and the file ends with a single CRLF.
            Assert.Equal("^FEF7EE2" & vbCrLf & "^FP14.25" & vbCrLf & "^FBBASC F7" & vbCrLf & "^FXF7P2" & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
    ' The picked line of master label F7M3 is packed into box F7EE3 of its outbound document,
    ' and the box's packing list goes to the spool.
    <Fact>
    Public Sub EmpaqueDeLoSurtidoConListaDeEmpaque()
        If EnOtroDominio() Then Return
        ' This is the same list file name EtiquetaYListaDeEmpaque expects.
        Dim Lista As String = Spool & "ADMINEmpaque01.txt"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From EtiquetaEmpaque Where EtiquetaEmpaque = 'F7EE3'; Delete From RegistroSurtido Where IDEmbarque = 'F7EMB3';" &
            " Delete From Conjunto Where IDConjunto = 'F7C3'; Delete From DetalleEmbarque Where IDEmbarque = 'F7EMB3'; Delete From TransConjunto Where IDConjunto = 'F7M3';" &
            " Delete From DocumentoSalida Where IDDocumentoSalida = 'F7DS3B'; Delete From TipoSalida Where IDTipoSalida = 9600; Delete From Destino Where IDDestino = 'F7D3B'; Delete From Zona Where IDZona = 9600;" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = 'F7P3B'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Lista)
        Try
            ' Master label F7M3 holds 12 picked units of F7P3B in state 2, through set F7C3 at 6
            ' units per box. Box F7EE3 exists empty in warehouse 1.
            Assert.Matches("^[0-9]+$", DB.EjecutaQuery("Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega) Values ('F7EE3', 1);" &
                " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDConjunto)" &
                " Values ('F7DS3B', 1, 0, '2024-03-05 10:00:00', 1, 'F7P3B', 'F7EMB3', 1, 1, 12, 2, 'F7M3', 'F7C3');" &
                " Insert Into Conjunto (IDConjunto, IDBodega, IDCompania, IDProducto, UnidadXCaja) Values ('F7C3', 1, 1, 'F7P3B', 6);" &
                " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDEstadoEmbarque, IDBodega, CargaCamion) Values ('F7EMB3', 1, 5, 1, 'NO');" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino) Values ('F7DS3B', 1, 1, 9600, 'F7D3B');" &
                " Insert Into TipoSalida (IDTipoSalida, Nombre, Fraccionar) Values (9600, 'Venta F7', 'NO');" &
                " Insert Into Zona (IDZona, Nombre, Nmonico) Values (9600, 'Zona F7', 'F7');" &
                " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('F7D3B', 1, 1, 1, 9600, 'Tienda F7', 'Tienda F7');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre, EAN13) Values (1, 'F7P3B', 'Libro F7', '7500000009603')"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Empaque/emp_EmpaqueSurtido.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtEtiquetaMaestra"), "F7M3").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Libro F7", N.Texto)
            Assert.Contains("Tienda F7", N.Html)
            ' Checkbox2 ticks the picked line to pack into box F7EE3.
            N.Llena(N.Nombre("txtEtiquetaEmpaque"), "F7EE3").Llena(N.Nombre("Checkbox2"), "on").Clic(N.Nombre("cmdEmpaque"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Producto empacado con exito", N.Html)
            ' After packing, the picking row carries F7EE3 in EtiquetaMaestra and F7M3 in
            ' EtiquetaEmpaque, in state 7. That is why the test looks the row up by 'F7EE3' and
            ' expects 'F7M3/7'.
            Assert.Equal("F7M3/7", DB.ObtienePrimerDato("Select Concat(EtiquetaEmpaque, '/', IDEstadoRegistroSurtido) From RegistroSurtido Where EtiquetaMaestra = 'F7EE3'"))
            Dim Texto As String = File.ReadAllText(Lista, Text.Encoding.Default)
            Assert.Contains("Empaque:   F7EE3", Texto)
            Assert.Contains("Documento de Salida: F7DS3B", Texto)
            ' Same fixed-width line as the other packing list: 12 units at 6 per box gives 2
            ' boxes.
            Assert.Contains(vbCrLf & "F7P3B       7500000009603   Libro F7                      12      6         2" & vbCrLf, Texto)
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Lista)
        End Try
    End Sub
    ' EasyWMS drops an error file (EIM) and an order confirmation (SOR) in strRutaArchivosWebS
    ' and calls InterfazEasyWMS.asmx: LeeMensaje reads each one, ProcesaDocumento files the error
    ' under ConError and the confirmation under Procesados.
    <Fact>
    Public Sub EasyWmsConfirmaYReportaErrores()
        If EnOtroDominio() Then Return
        ' The service's drop folder, from strRutaArchivosWebS. File paths are joined onto it with
        ' '&' and '/', so the setting has to end with a separator.
        Dim Ruta As String = ConfigurationSettings.AppSettings("strRutaArchivosWebS")
        ' This service's namespace differs from the tempuri one used for the other services, and
        ' SOAPAction is built from it.
        Dim Espacio As String = "http://microsoft.com/webservices/"
        Dim Archivos As String() = {"EIMF79601.txt", "SORF79601.txt"}
        ' The Procesados folder is created so it exists before the confirmation is filed there.
        Directory.CreateDirectory(Ruta & "Procesados")
        For Each Archivo As String In Archivos
            ' Copies filed by an earlier run are removed from both subfolders, so the existence
            ' asserts below only see this run's moves.
            File.Delete(Ruta & "ConError/" & Archivo) : File.Delete(Ruta & "Procesados/" & Archivo)
        Next
        ' The error file is fixed-width. The document name is padded to 520 characters, the error
        ' code follows at offset 520, and a 255-character message comes after it.
        File.WriteAllText(Ruta & Archivos(0), "F7DS9601".PadRight(520) & "E00042" & "Producto sin existencia".PadRight(255))
        ' The confirmation file holds 1890 spaces and then a 50-character field beginning
        ' '00009601F7'.
        File.WriteAllText(Ruta & Archivos(1), New String(" "c, 1890) & "00009601F7".PadRight(50))
        Try
            ' LeeMensaje gets the file name and an empty _NombreDocumento. It answers with a
            ' readable message and sends the document name back in _NombreDocumento.
            Dim Respuesta As String = LlamaServicio("InterfazEasyWMS.asmx", "LeeMensaje", Espacio, "<_Mensaje>" & Archivos(0) & "</_Mensaje><_NombreDocumento />")
            Assert.Contains("<LeeMensajeResult>Error en documento F7DS9601 E00042 Producto sin existencia</LeeMensajeResult>", Respuesta)
            Assert.Contains("<_NombreDocumento>F7DS9601</_NombreDocumento>", Respuesta)
            ' A result of 1 means the file was filed. The error file must now be under ConError.
            Assert.Contains("<ProcesaDocumentoResult>1</ProcesaDocumentoResult>", LlamaServicio("InterfazEasyWMS.asmx", "ProcesaDocumento", Espacio, "<_file>" & Archivos(0) & "</_file>"))
            Assert.True(File.Exists(Ruta & "ConError/" & Archivos(0)))
            ' For the confirmation, the expected message is 'P9601F7'.
            Assert.Contains("<LeeMensajeResult>P9601F7</LeeMensajeResult>", LlamaServicio("InterfazEasyWMS.asmx", "LeeMensaje", Espacio, "<_Mensaje>" & Archivos(1) & "</_Mensaje><_NombreDocumento />"))
            Assert.Contains("<ProcesaDocumentoResult>1</ProcesaDocumentoResult>", LlamaServicio("InterfazEasyWMS.asmx", "ProcesaDocumento", Espacio, "<_file>" & Archivos(1) & "</_file>"))
            ' The confirmation moves to Procesados with its content unchanged, at least up to its
            ' last field.
            Assert.EndsWith("00009601F7".PadRight(50), File.ReadAllText(Ruta & "Procesados/" & Archivos(1)))
            ' Both originals must be gone from the drop folder, so each was moved and not copied.
            Assert.False(File.Exists(Ruta & Archivos(0)) OrElse File.Exists(Ruta & Archivos(1)))
        Finally
            For Each Archivo As String In Archivos
                ' Clears every possible location of both files, whichever step the test reached
                ' before stopping.
                File.Delete(Ruta & Archivo) : File.Delete(Ruta & "ConError/" & Archivo) : File.Delete(Ruta & "Procesados/" & Archivo)
            Next
        End Try
    End Sub
End Class
