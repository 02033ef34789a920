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
        Dim Envia As String = Persistencia_Class._LeerConfiguracion(Config, "enviaXML-FTP")
        Dim Subido As String = "/tmp/lorsanix/ftp/xml/Prueba_XML_XML9001.xml"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From ConfiguracionImportacionXML Where IDConfiguracionImportacionXML = 9001;" &
            " Delete From DetalleImportacionXML Where IDConfiguracionImportacionXML = 9001;" &
            " Delete From CamposImportacionXML Where IDDetalleImportacionXML = 9001;" &
            " Delete From DetalleCamposImportacionXML Where IDCampoImportacionXML = 9001;" &
            " Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'XML9001'"
        DB.EjecutaQuery(Limpia)
        File.Delete(Subido)
        Try
            DB.EjecutaQuery("Insert Into ConfiguracionImportacionXML (IDConfiguracionImportacionXML, Nombre, QueryListado, CampoFiltro3, CampoLlave, HeaderText, FooterText, Tabla)" &
                " Values (9001, 'Prueba XML', 'SELECT IDDocumentoIngreso AS ID FROM DocumentoIngresoExportacion WHERE IDEstadoInterfaz = 1', 'FechaDocumento', 'IDDocumentoIngreso', '<Documentos>', '</Documentos>', 'DocumentoIngresoExportacion');" &
                " Insert Into DetalleImportacionXML (IDConfiguracionImportacionXML, IDDetalleImportacionXML, Orden, TagAbre, TagCierra) Values (9001, 9001, '1', '<Documento>', '</Documento>');" &
                " Insert Into CamposImportacionXML (IDCamposImportacionXMLTabla, IDDetalleImportacionXML, Tabla, CampoLlave, AbreTag, CierraTag, Base)" &
                " Values (9001, 9001, 'DocumentoIngresoExportacion', 'IDDocumentoIngreso', '<Encabezado>', '</Encabezado>', 'Interfaz');" &
                " Insert Into DetalleCamposImportacionXML (IDCampoImportacionXML, Campo, AbreTag, CierraTag, Orden) Values (9001, 'DocumentoReferencia', '<Referencia>', '</Referencia>', '1');" &
                " Insert Into DocumentoIngresoExportacion (IDDocumentoIngreso, IDEstadoInterfaz, DocumentoReferencia) Values ('XML9001', 1, 'FAC-77')")
            Persistencia_Class._ModificarConfiguracion(Config, "enviaXML-FTP", "1")
            Directory.CreateDirectory(Persistencia_Class._LeerConfiguracion(Config, "rutaXML"))
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/WebServices/ifz_ExportacionArchivoXML.aspx")
            N.Llena(N.Nombre("DDLTipoDocumento"), "9001").Clic(N.Nombre("cmdAplicar"))
            Assert.Contains("XML9001", N.Texto)
            N.Llena(N.Nombre("chkExporta"), "on").Clic(N.Nombre("cmdEjecuta"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Se generaron los XML con exito", N.Html)
            Assert.Contains(vbTab & vbTab & vbTab & "<Referencia>FAC-77</Referencia>", File.ReadAllText(Subido))
            Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoInterfaz From DocumentoIngresoExportacion Where IDDocumentoIngreso = 'XML9001'"))
        Finally
            Persistencia_Class._ModificarConfiguracion(Config, "enviaXML-FTP", Envia)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
End Class
