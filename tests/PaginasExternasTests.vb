' Drives outside-facing jobs through their pages with a signed-in browser and checks the results
' in the database, in files and in what the external service received. Each test follows the same
' order: capture any shared setting it will change, delete its fixed-id rows and files, seed its
' own rows, then act on the page inside Try. Finally puts back company 1's configuration, the
' interface settings or the TMS store, and deletes the seeded rows. Cleanup runs both before and
' after, so rows left by an interrupted run cannot clash with the inserts.
Imports System.Configuration
Imports System.IO
Imports Xunit

' Jobs with an outside need that run through their page (HOSTS.md): each test turns the switch on
' with its own rows or settings, restores them after, and checks what the stand-in received.
Public Class PaginasExternasTests
    Inherits PruebaEnSitio

    ' ifz_ExportacionArchivoXML (H11): the chosen document's XML, written to rutaXML and, with
    ' enviaXML-FTP=1, uploaded to serverFTP; the interface row is marked exported.
    <Fact>
    Public Sub ExportacionXMLSubeElArchivoPorFtp()
        If EnOtroDominio() Then Return
        Dim Config As String = ConfigurationSettings.AppSettings("InterfazConfig")
        ' The switch's value before the test, written back in Finally so the run leaves the
        ' setting as it found it.
        Dim Envia As String = Persistencia_Class._LeerConfiguracion(Config, "enviaXML-FTP")
        ' Where the uploaded file is expected to land; deleting it first means the later read can
        ' only see this run's upload.
        Dim Subido As String = "/tmp/lorsanix/ftp/xml/Prueba_XML_XML9001.xml"
        Dim DB As New DBNew_Class
        ' One Delete per table the seed writes, each keyed by 9001 or XML9001, so the same string
        ' clears leftovers before the insert and cleans up in Finally.
        Dim Limpia As String = "Delete From ConfiguracionImportacionXML Where IDConfiguracionImportacionXML = 9001;" &
            " Delete From DetalleImportacionXML Where IDConfiguracionImportacionXML = 9001;" &
            " Delete From CamposImportacionXML Where IDDetalleImportacionXML = 9001;" &
            " Delete From DetalleCamposImportacionXML Where IDCampoImportacionXML = 9001;" &
            " Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'XML9001'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Subido)
        Try
            ' Chains configuration 9001 to detail 9001, to fields 9001, to field
            ' DocumentoReferencia. QueryListado selects documents in interface state 1, which puts
            ' XML9001 in the page's list.
            DB.EjecutaQuery("Insert Into ConfiguracionImportacionXML (IDConfiguracionImportacionXML, Nombre, QueryListado, CampoFiltro3, CampoLlave, HeaderText, FooterText, Tabla)" &
                " Values (9001, 'Prueba XML', 'SELECT IDDocumentoIngreso AS ID FROM DocumentoIngresoExportacion WHERE IDEstadoInterfaz = 1', 'FechaDocumento', 'IDDocumentoIngreso', '<Documentos>', '</Documentos>', 'DocumentoIngresoExportacion');" &
                " Insert Into DetalleImportacionXML (IDConfiguracionImportacionXML, IDDetalleImportacionXML, Orden, TagAbre, TagCierra) Values (9001, 9001, '1', '<Documento>', '</Documento>');" &
                " Insert Into CamposImportacionXML (IDCamposImportacionXMLTabla, IDDetalleImportacionXML, Tabla, CampoLlave, AbreTag, CierraTag, Base)" &
                " Values (9001, 9001, 'DocumentoIngresoExportacion', 'IDDocumentoIngreso', '<Encabezado>', '</Encabezado>', 'Interfaz');" &
                " Insert Into DetalleCamposImportacionXML (IDCampoImportacionXML, Campo, AbreTag, CierraTag, Orden) Values (9001, 'DocumentoReferencia', '<Referencia>', '</Referencia>', '1');" &
                " Insert Into DocumentoIngresoExportacion (IDDocumentoIngreso, IDEstadoInterfaz, DocumentoReferencia) Values ('XML9001', 1, 'FAC-77')")
            ' Turned on only after the seed succeeds and inside Try, so Finally always restores
            ' it.
            Persistencia_Class._ModificarConfiguracion(Config, "enviaXML-FTP", "1")
            ' The local folder from rutaXML must exist before the page writes the file into it.
            Directory.CreateDirectory(Persistencia_Class._LeerConfiguracion(Config, "rutaXML"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/WebServices/ifz_ExportacionArchivoXML.aspx")
            ' Choosing configuration 9001 and applying lists the documents its QueryListado
            ' returns.
            N.Llena(N.Nombre("DDLTipoDocumento"), "9001").Clic(N.Nombre("cmdAplicar"))
            Assert.Contains("XML9001", N.Texto)
            ' Ticking the listed row and executing writes the file, uploads it and marks the row.
            N.Llena(N.Nombre("chkExporta"), "on").Clic(N.Nombre("cmdEjecuta"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Se generaron los XML con exito", N.Html)
            ' Referencia sits inside Documentos, Documento and Encabezado, and the assertion
            ' expects one tab for each of those levels.
            Assert.Contains(vbTab & vbTab & vbTab & "<Referencia>FAC-77</Referencia>", File.ReadAllText(Subido))
            ' Moving from state 1 to 2 also drops the document from QueryListado, which only
            ' selects state 1.
            Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoInterfaz From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'XML9001'"))
        Finally
            ' The FTP switch is restored first, so a failing Delete cannot leave it on.
            Persistencia_Class._ModificarConfiguracion(Config, "enviaXML-FTP", Envia)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
    ' ifz_ExportacionArchivoXML (H11): a value holding "&" and "<" is written escaped, so the file
    ' stays well-formed XML.
    <Fact>
    Public Sub ExportacionXMLEscapaLosValores()
        If EnOtroDominio() Then Return
        ' Only the local file under rutaXML is read here; this test does not touch the FTP switch.
        Dim Archivo As String = Persistencia_Class._LeerConfiguracion(ConfigurationSettings.AppSettings("InterfazConfig"), "rutaXML") & "Prueba_XML_XML9002.xml"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From ConfiguracionImportacionXML Where IDConfiguracionImportacionXML = 9002;" &
            " Delete From DetalleImportacionXML Where IDConfiguracionImportacionXML = 9002;" &
            " Delete From CamposImportacionXML Where IDDetalleImportacionXML = 9002;" &
            " Delete From DetalleCamposImportacionXML Where IDCampoImportacionXML = 9002;" &
            " Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'XML9002'"
        DB.EjecutaQuery(Limpia)
        Directory.CreateDirectory(Path.GetDirectoryName(Archivo))
        Try
            ' QueryListado selects XML9002 by its id, with the quotes doubled inside the SQL
            ' literal, so no other document in state 1 shows up. The reference 'FAC&77<A>' holds
            ' the three characters that need escaping.
            DB.EjecutaQuery("Insert Into ConfiguracionImportacionXML (IDConfiguracionImportacionXML, Nombre, QueryListado, CampoFiltro3, CampoLlave, HeaderText, FooterText, Tabla)" &
                " Values (9002, 'Prueba XML', 'SELECT IDDocumentoIngreso AS ID FROM DocumentoIngresoExportacion WHERE IDDocumentoIngreso = ''XML9002''', 'FechaDocumento', 'IDDocumentoIngreso', '<Documentos>', '</Documentos>', 'DocumentoIngresoExportacion');" &
                " Insert Into DetalleImportacionXML (IDConfiguracionImportacionXML, IDDetalleImportacionXML, Orden, TagAbre, TagCierra) Values (9002, 9002, '1', '<Documento>', '</Documento>');" &
                " Insert Into CamposImportacionXML (IDCamposImportacionXMLTabla, IDDetalleImportacionXML, Tabla, CampoLlave, AbreTag, CierraTag, Base)" &
                " Values (9002, 9002, 'DocumentoIngresoExportacion', 'IDDocumentoIngreso', '<Encabezado>', '</Encabezado>', 'Interfaz');" &
                " Insert Into DetalleCamposImportacionXML (IDCampoImportacionXML, Campo, AbreTag, CierraTag, Orden) Values (9002, 'DocumentoReferencia', '<Referencia>', '</Referencia>', '1');" &
                " Insert Into DocumentoIngresoExportacion (IDDocumentoIngreso, IDEstadoInterfaz, DocumentoReferencia) Values ('XML9002', 1, 'FAC&77<A>')")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/WebServices/ifz_ExportacionArchivoXML.aspx")
            N.Llena(N.Nombre("DDLTipoDocumento"), "9002").Clic(N.Nombre("cmdAplicar"))
            N.Llena(N.Nombre("chkExporta"), "on").Clic(N.Nombre("cmdEjecuta"))
            Assert.Equal("", N.ErrorServidor)
            ' Each special character is replaced by its entity: & becomes &amp;, < becomes &lt;
            ' and > becomes &gt;.
            Assert.Contains("<Referencia>FAC&amp;77&lt;A&gt;</Referencia>", File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub
    ' emp_EmpaqueXcontenedor2 (H13): closing a box of a DalnoDex company reads the weight from the
    ' user's scale file in <strRutaFTP>Pendientes, stores it on the box label and moves the file to
    ' Procesados.
    <Fact>
    Public Sub EmpaqueTomaElPesoDelArchivoDeLaBascula()
        If EnOtroDominio() Then Return
        ' Pendientes and Procesados are appended straight to this value, so it must end with a
        ' path separator.
        Dim Ruta As String = ConfigurationSettings.AppSettings("strRutaFTP")
        ' The trailing dot matters because page variables are named as the page path plus the
        ' variable, for example "...emp_EmpaqueXcontenedor2.aspx.IDEmbarque".
        Dim Pagina As String = "/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx."
        Dim DB As New DBNew_Class
        ' Company 1's current subproject, put back in Finally after being switched to DalnoDex.
        Dim SubProyecto As String = Common_Class.ObtieneSubProyecto("1")
        ' The Like pattern removes every saved variable of this page for ADMIN, not only the three
        ' the seed inserts.
        Dim Limpia As String = "Delete From Bascula Where IDBascula = 97; Delete From UsuarioBodegaBascula Where IDBascula = 97;" &
            " Delete From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable Like '" & Pagina & "%';" &
            " Delete From RegistroSurtido Where IDEmbarque = 'EMB9001'; Delete From EtiquetaEmpaque Where EtiquetaEmpaque = 'EE9001'"
        DB.EjecutaQuery(Limpia)
        Directory.CreateDirectory(Ruta & "Pendientes")
        Directory.CreateDirectory(Ruta & "Procesados")
        ' Earlier processed files of scale 97 are removed so that Assert.Single counts only the
        ' file this run moves.
        For Each Viejo As String In Directory.GetFiles(Ruta & "Procesados", "BA97*")
            File.Delete(Viejo)
        Next
        ' Two readings are written. The page stores 12.5, the value on the last line, not 3.1, as
        ' the check on Peso shows.
        File.WriteAllText(Ruta & "Pendientes/BA97_1.txt", "BASC97,ADMIN,20240101,3.1" & vbCrLf & "BASC97,ADMIN,20240101,12.5" & vbCrLf)
        Try
            ' The page's saved variables point it at shipment EMB9001, master label EM9001 and box
            ' EE9001, so the page opens with that box in progress.
            DB.EjecutaQuery("Update ConfiguracionCompania Set IDSubProyecto = 'DalnoDex' Where IDCompania = 1;" &
                " Insert Into Bascula (IDBodega, IDBascula, Nombre, RegistraPesoCero) Values (1, 97, 'BASC97', 'NO');" &
                " Insert Into UsuarioBodegaBascula (IDBascula, IDUsuario) Values (97, 'ADMIN');" &
                " Insert Into VariablesPC (IDUsuario, NombreVariable, Valor) Values ('ADMIN', '" & Pagina & "IDEmbarque', 'EMB9001');" &
                " Insert Into VariablesPC (IDUsuario, NombreVariable, Valor) Values ('ADMIN', '" & Pagina & "EtiquetaMaestraLista', 'EM9001');" &
                " Insert Into VariablesPC (IDUsuario, NombreVariable, Valor) Values ('ADMIN', '" & Pagina & "EtiquetaEmpaque', 'EE9001');" &
                " Insert Into RegistroSurtido (IDEmbarque, IDEstadoRegistroSurtido, EtiquetaMaestra, IDBodega, IDCompania) Values ('EMB9001', 2, 'EM9001', 1, 1);" &
                " Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque) Values ('EE9001', 1, 'EMB9001')")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx")
            Assert.Contains("EE9001", N.Html)
            N.Clic(N.Nombre("cmdEmpaque"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("12.5", DB.ObtienePrimerDato("Select Peso From EtiquetaEmpaque Where EtiquetaEmpaque = 'EE9001'"))
            ' No BA97 file may remain in Pendientes, so the file was moved rather than copied.
            Assert.Empty(Directory.GetFiles(Ruta & "Pendientes", "*BA97*"))
            Dim Procesados As String() = Directory.GetFiles(Ruta & "Procesados", "BA97*.txt")
            Assert.Single(Procesados)
            ' The moved file keeps its content, ending with the reading that was used.
            Assert.EndsWith("BASC97,ADMIN,20240101,12.5" & vbCrLf, File.ReadAllText(Procesados(0)))
            ' Deleted here because Finally only removes the pending copy.
            File.Delete(Procesados(0))
        Finally
            DB.EjecutaQuery("Update ConfiguracionCompania Set IDSubProyecto = '" & SubProyecto & "' Where IDCompania = 1")
            DB.EjecutaQuery(Limpia)
            ' Only matters when the page did not move the file.
            File.Delete(Ruta & "Pendientes/BA97_1.txt")
        End Try
    End Sub
    ' ubi_EtiquetaUbicacion (H12): the ticked location's label, built from its use and type's
    ' template, is written as a text file to strRutaEtiqueta for the outside spooler.
    <Fact>
    Public Sub EtiquetaUbicacionDejaElArchivoEnLaCola()
        If EnOtroDominio() Then Return
        ' Deleting this file before the run means the read at the end can only see this run's
        ' label.
        Dim Archivo As String = ConfigurationSettings.AppSettings("strRutaEtiqueta") & "ADMINUbicacion00.txt"
        Dim DB As New DBNew_Class
        ' The ConfiguracionUbicacionEtiq delete clears any template link for warehouse 1, use 1
        ' and type 1, not only this test's, because the seed inserts that same key.
        Dim Limpia As String = "Delete From Nave Where IDBodega = 1 And IDNave = 9001; Delete From Area Where IDBodega = 1 And IDNave = 9001;" &
            " Delete From Sector Where IDBodega = 1 And IDNave = 9001; Delete From Pasillo Where IDBodega = 1 And IDNave = 9001;" &
            " Delete From Lado Where IDBodega = 1 And IDNave = 9001; Delete From Ubicacion Where IDBodega = 1 And IDUbicacion = 9001;" &
            " Delete From Volumen Where IDVolumen = 9001; Delete From GrupoUbicacion Where IDGrupoUbicacion = 9001;" &
            " Delete From ConfiguracionUbicacionEtiq Where IDBodega = 1 And IDUsoUbicacion = 1 And IDTipoUbicacion = 1;" &
            " Delete From Etiqueta Where IDEtiqueta = 9001; Delete From DetalleEtiqueta Where IDEtiqueta = 9001"
        DB.EjecutaQuery(Limpia)
        File.Delete(Archivo)
        Try
            ' Builds location 9001 through its nave, area, sector, aisle and side rows. Template
            ' 9001 has three detail lines; each writes its Valor followed by the location's field
            ' named in Campo (none for the first), then a line break.
            DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 9001, 'Nave Prueba');" &
                " Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 9001, 1, 'Area Prueba');" &
                " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 9001, 1, 1, 'Sector Prueba');" &
                " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 9001, 1, 1, 'P1', 'Pasillo Prueba');" &
                " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 9001, 1, 1, 'P1', 1);" &
                " Insert Into Volumen (IDVolumen, Volumen) Values (9001, 1);" &
                " Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (9001, 'Grupo Prueba');" &
                " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
                " Values (1, 9001, 9001, 1, 1, 'P1', 1, 1, 9001, 9001, 1, 1, 1, 3, 4, 10, 'RACK-P1-03');" &
                " Insert Into ConfiguracionUbicacionEtiq (IDBodega, IDUsoUbicacion, IDTipoUbicacion, IDEtiqueta) Values (1, 1, 1, 9001);" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9001, 'Ubicacion Prueba', 5, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9001, 1, NULL, 'SI', '^XA');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9001, 2, 'NombreUbicacion', 'SI', '^FD');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9001, 3, 'IDUbicacion', 'SI', '^BC')")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/ubi_EtiquetaUbicacion.aspx")
            ' Filtering by warehouse 1 and location 9001 lists only the seeded location.
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDUbicacion"), "9001").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("RACK-P1-03", N.Texto)
            N.Llena(N.Nombre("chkImprime"), "on").Clic(N.Nombre("cmdImprimir"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Impresión completada con exito", N.Html)
            ' Traced from the template: "^FD" plus NombreUbicacion gives "^FDRACK-P1-03", and
            ' "^BC" plus IDUbicacion gives "^BC9001". The file ends with one extra line break
            ' after the third line.
            Assert.Equal("^XA" & vbCrLf & "^FDRACK-P1-03" & vbCrLf & "^BC9001" & vbCrLf & vbCrLf, File.ReadAllText(Archivo))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Archivo)
        End Try
    End Sub

    ' doc_DoctosSalida (H5): with the company linked to the TMS, the chosen outbound document goes to
    ' the TMS with AgregaDocumentos, its amount from the company's billing scheme (12 x tarifa 10),
    ' and is marked exported.
    <Fact>
    Public Sub DocumentoSalidaSeExportaAlTms()
        If EnOtroDominio() Then Return
        ' The test service is started at the same scheme, host and port as the TMS client's URL,
        ' under /LORSANIX/stubs/.
        Dim Url As New Uri(New TMS.ActualizaBitacora().Url)
        ServicioPrueba.Inicia(Url.GetLeftPart(UriPartial.Authority) & "/LORSANIX/stubs/")
        Dim Almacen As String = "/tmp/lorsanix/tms/tms.xml"
        ' Nothing means the store did not exist, so Finally deletes it instead of rewriting it.
        Dim Antes As String = If(File.Exists(Almacen), File.ReadAllText(Almacen), Nothing)
        Dim DB As New DBNew_Class
        ' Company 1's link flag, written back in Finally.
        Dim Vinculado As String = DB.ObtienePrimerDato("Select VinculadoTMS From ConfiguracionCompania Where IDCompania = 1")
        Dim Limpia As String = "Delete From DetalleSalida Where IDDocumentoSalida = 'DS9002'; Delete From DocumentoSalida Where IDDocumentoSalida = 'DS9002';" &
            " Delete From Destino Where IDDestino = 'TMS9002'; Delete From Producto Where IDCompania = 1 And IDProducto = 'P9002'"
        DB.EjecutaQuery(Limpia)
        Try
            ' Called inside Try, so Finally restores the store even if this call fails.
            DatosPrueba.EsquemaTms(Almacen, Antes)
            DB.EjecutaQuery("Update ConfiguracionCompania Set VinculadoTMS = 'SI' Where IDCompania = 1;" &
                " Insert Into Destino (IDDestino, IDCompania, Nombre) Values ('TMS9002', 1, 'Tienda Sur');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre, Volumen) Values (1, 'P9002', 'Caja', 0.5);" &
                " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, DocumentoReferencia, FechaDocumento, FechaInicio, FechaFin)" &
                " Values ('DS9002', 1, 1, 1, 'TMS9002', 1, 'REF9002', '2024-03-05', '2024-03-05', '2024-03-06');" &
                " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida) Values ('DS9002', 1, 0, 1, 'P9002', 12)")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Documentos/doc_DoctosSalida.aspx")
            Assert.Contains("DS9002", N.Texto)
            ' Ticking the row and exporting sends DS9002 to the service.
            N.Llena(N.Nombre("Ckb"), "on").Clic(N.Nombre("cmdExportaTMS"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Exito en la exportaci", N.Html)
            Dim Recibido As New DataSet
            ' Reads back what the service stored to check the fields it received.
            Recibido.ReadXml(Almacen)
            ' IDClienteRemitente '1' ties the document to company 1, the sender.
            Dim Documentos As DataRow() = Recibido.Tables("Documentos").Select("Documento = 'DS9002' And IDClienteRemitente = '1'")
            Assert.Single(Documentos)
            ' 12 units required times 10 gives 120.
            Assert.Equal("120", Documentos(0)("totalFacturar"))
            Assert.Equal("3", Documentos(0)("EsquemaFacturacion"))
            Assert.Equal("TMS9002", Documentos(0)("IDDestinatario"))
            Assert.Equal("REF9002", Documentos(0)("Delivery"))
            ' The volume is 12 units times the product's 0.5, which gives 6.
            Assert.Equal(1, Recibido.Tables("Detalles").Select("Documento = 'DS9002' And CantidadReal = '12' And VolumenM3 = '6'").Length)
            ' The note the page writes once the export succeeds.
            Assert.Equal("Exportado a TMS", DB.ObtienePrimerDato("Select Nota2 From DocumentoSalida Where IDDocumentoSalida = 'DS9002'"))
        Finally
            DB.EjecutaQuery("Update ConfiguracionCompania Set VinculadoTMS = '" & Vinculado & "' Where IDCompania = 1")
            DB.EjecutaQuery(Limpia)
            ' Puts back the store exactly as it was before the test.
            If Antes Is Nothing Then File.Delete(Almacen) Else File.WriteAllText(Almacen, Antes)
        End Try
    End Sub

    ' A GALVAREL company's shipment monitor (H14) offers the sorter's state; the sorter's rows
    ' of the shipment, in the interface database's own Embarque table, are shown and cancelled there
    ' (state 5); the shipment of the same id in the main database keeps its state.
    <Fact>
    Public Sub MonitorDelSorterCancelaElEmbarqueEnLaInterfaz()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Interfaz As New DBNew_Class
        ' TipoDB points this instance at the interface database, which has its own Embarque table
        ' holding the same shipment id.
        Interfaz.TipoDB = "strConnInterfaz"
        Dim SubProyecto As String = Common_Class.ObtieneSubProyecto("1")
        ' The same Delete runs against both databases, since both hold EMB9003.
        Dim Limpia As String = "Delete From Embarque Where IDEmbarque = 'EMB9003'"
        DB.EjecutaQuery(Limpia)
        Interfaz.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Update ConfiguracionCompania Set IDSubProyecto = 'GALVAREL' Where IDCompania = 1")
            ' The main database's row starts in state 1, the value checked unchanged at the end.
            DB.EjecutaQuery("Insert Into Embarque (IDEmbarque, IDBodega, IDCompania, IDEstadoInterfaz) Values ('EMB9003', 1, 1, 1)")
            ' Two sorter rows in different states, 3 and 1, with different barcodes, so the check
            ' at the end shows that cancelling reaches both.
            Interfaz.EjecutaQuery("Insert Into Embarque (FechaHora, IDEmbarque, PrioridadEmbarque, IDAnden, CodigoDeBarras, CantidadRequerida, IDEstadoInterfaz, CantidadSurtida, CantidadSorter, CantidadConfirmada)" &
                " Values (GETDATE(), 'EMB9003', 1, 2, '17501234567893', 12, 3, 8, 0, 0);" &
                " Insert Into Embarque (FechaHora, IDEmbarque, PrioridadEmbarque, IDAnden, CodigoDeBarras, CantidadRequerida, IDEstadoInterfaz, CantidadSurtida, CantidadSorter, CantidadConfirmada)" &
                " Values (GETDATE(), 'EMB9003', 1, 2, '17501234567894', 4, 1, 0, 0, 0)")
            Dim N As Navegador = Navegador.Firmado()
            ' The detail monitor offers the link to the sorter monitor only because company 1 is
            ' now GALVAREL.
            N.Abre("/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDetDocumento.aspx?IDBodega=1&IDEmbarque=EMB9003&IDDetalleEmbarque=1&IDEstadoEmbarque=1&IDEstadoSurtido=4")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("mon_MonitoreoSorterGalvarel.aspx?IDEmbarque=", N.Html)
            N.Abre("mon_MonitoreoSorterGalvarel.aspx?IDEmbarque=EMB9003")
            Assert.Contains("17501234567893", N.Texto)
            Assert.Contains("17501234567894", N.Texto)
            N.Clic(N.Nombre("cmdCerrarEmbarque"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Sorter cancelado con exito", N.Html)
            ' A count of 2 means both rows, whichever state each had, are now in state 5.
            Assert.Equal("2", Interfaz.ObtienePrimerDato("Select Count(*) From Embarque Where IDEmbarque = 'EMB9003' And IDEstadoInterfaz = 5"))
            ' The main database's shipment with the same id still has state 1.
            Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoInterfaz From Embarque Where IDEmbarque = 'EMB9003'"))
        Finally
            ' Restored before the deletes, so a failing Delete cannot leave company 1 as GALVAREL.
            DB.EjecutaQuery("Update ConfiguracionCompania Set IDSubProyecto = '" & SubProyecto & "' Where IDCompania = 1")
            DB.EjecutaQuery(Limpia)
            Interfaz.EjecutaQuery(Limpia)
        End Try
    End Sub
End Class
