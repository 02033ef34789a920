' Drives the web pages through a signed-in Navegador and checks what each page shows and what ends
' up in the database, in files or at outside services. DBNew_Class seeds the rows a test needs and
' then reads back the result. Each test returns at once when EnOtroDominio is true. It deletes its
' fixed-key rows (A7... or 9100) before it starts and again in Finally, and restores any shared
' setting it changes: the ProductoConfig entry of the InterfazConfig file, or VinculadoTMS of
' company 1. Outside effects are read where they land: the strRutaTemp, strRutaEtiqueta and
' strRutaArchivoAdjunto folders, the .eml files under /tmp/lorsanix/mail and tms.xml under
' /tmp/lorsanix/tms.
Imports System.Configuration
Imports System.IO
Imports Xunit

' Catalogue and set-up jobs with an outside need (HOSTS.md), each through its page: the
' licence checks (no licence installed: the page's own check stops the action), the interface
' settings file (InterfazConfig), the upload, label and transport-type files, the TMS and SMTP.
Public Class CatalogosExternosTests
    Inherits PruebaEnSitio

    ' Adding a user asks the licence for its user count (Licencia_Class.licUsuarios); with
    ' no licence installed the add stops there and no user is stored.
    <Fact>
    Public Sub UsuarioNuevoSeDetieneEnLaLicencia()
        ' When EnOtroDominio is true the test ends here without any assertion, so it counts as
        ' passed.
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        ' A row left by an earlier failed run would make the final count 1 and fail the test, so
        ' the key is cleared first.
        DB.EjecutaQuery("Delete From Usuario Where IDUsuario = 'A7USR'")
        Try
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=0")
            ' An empty error here confirms the blank form loaded. Any error seen after the click
            ' then comes from the submit itself.
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDUsuario"), "A7USR").Llena(N.Nombre("txtIDEstadoUsuario"), "1").Llena(N.Nombre("txtIDTipoUsuario"), "1")
            N.Llena(N.Nombre("txtNombre"), "Usuario A7").Llena(N.Nombre("txtFechaCaducidad"), "31/12/2099").Clic(N.Nombre("cmdAceptar"))
            ' The server error text must name the licence member. This proves the add stopped in
            ' the licence check and not in some other failure.
            Assert.Contains("Licencia_Class.licUsuarios", N.ErrorServidor)
            ' ObtienePrimerDato returns the count as text, so it is compared with the string "0".
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Usuario Where IDUsuario = 'A7USR'"))
        Finally
            ' This runs even when an assertion fails, so a user row that was stored by mistake
            ' does not outlive the test.
            DB.EjecutaQuery("Delete From Usuario Where IDUsuario = 'A7USR'")
        End Try
    End Sub

    ' Adding a warehouse asks the licence how many it allows; with no licence installed the
    ' add stops in Licencia_Class and no warehouse is stored.
    <Fact>
    Public Sub BodegaNuevaSeDetieneEnLaLicencia()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        DB.EjecutaQuery("Delete From Bodega Where IDBodega = 9100")
        Try
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Bodega_ABC.aspx?IDBodega=0")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDBodega"), "9100").Llena(N.Nombre("txtNombre"), "Bodega A7").Clic(N.Nombre("cmdAceptar"))
            ' The warehouse add is expected to fail on the same licUsuarios member as the user
            ' add.
            Assert.Contains("Licencia_Class.licUsuarios", N.ErrorServidor)
            ' No warehouse 9100 may have been stored. This only holds because the pre-delete above
            ' cleared any leftover row.
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Bodega Where IDBodega = 9100"))
        Finally
            DB.EjecutaQuery("Delete From Bodega Where IDBodega = 9100")
        End Try
    End Sub

    ' The inventory settings form shows the licence contract (appSettings LicContrato) when
    ' it opens; with no licence installed it stops there and offers no form.
    <Fact>
    Public Sub ConfiguracionInventarioSeDetieneEnLaLicencia()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Catalogos/ConfiguracionInventario_ABC.aspx?IDCompania=0&IDProducto=0&IDTipoInventario=0")
        ' The error must come from the page's own Page_Load, which shows the stop happens while
        ' the page opens.
        Assert.Contains("ConfiguracionInventario_ABC.Page_Load", N.ErrorServidor)
        ' The Aceptar button is absent, which shows the page never rendered the form.
        Assert.DoesNotContain("cmdAceptar", N.Html)
    End Sub

    ' Closing picking by transfer (which writes the interface rows) starts from a list that
    ' shows the licence contract; with no licence installed it stops there, nothing is listed.
    <Fact>
    Public Sub CierrePorTraspasoSeDetieneEnLaLicencia()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Salidas/sld_CierreSurtidoPorTraspaso.aspx")
        ' The stop must be raised in this page's Page_Load.
        Assert.Contains("sld_CierreSurtidoPorTraspaso.Page_Load", N.ErrorServidor)
        ' Without the filter button, no list could have been requested.
        Assert.DoesNotContain("cmdAplicaFiltro", N.Html)
    End Sub

    ' After adding a product with "storage criteria" ticked, ProductoConfig = NO in the
    ' interface settings file sends the user on to the storage criteria of the new product.
    <Fact>
    Public Sub ProductoNuevoSigueSegunLaInterfaz()
        If EnOtroDominio() Then Return
        ' The settings file path comes from appSettings. The current ProductoConfig value is kept
        ' so Finally can restore it; otherwise NO would stay in the shared file for everything
        ' that reads it later.
        Dim Config As String = ConfigurationSettings.AppSettings("InterfazConfig")
        Dim Antes As String = Persistencia_Class._LeerConfiguracion(Config, "ProductoConfig")
        Dim DB As New DBNew_Class
        ' Besides the product, this clears ADMIN's VariablesPC rows named after this page.
        ' Whatever one run leaves under that page then cannot carry into the next. It runs before
        ' and after the test.
        Dim Limpia As String = "Delete From Producto Where IDCompania = 1 And IDProducto = 'A7P1';" &
            " Delete From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable Like '/LORSANIX/Catalogos/Producto_ABC.aspx%'"
        DB.EjecutaQuery(Limpia)
        Try
            Persistencia_Class._ModificarConfiguracion(Config, "ProductoConfig", "NO")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=0&IDProducto=0")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDCompania"), "1").Llena(N.Nombre("txtIDProducto"), "A7P1").Llena(N.Nombre("txtNombre"), "Producto A7")
            ' Each of these six fields is set to 1.
            For Each Campo As String In New String() {"txtIDTipoProducto", "txtIDLineaVenta", "txtIDUnidadProducto", "txtIDDefinicionAlmacenaje", "txtIDCaducidad", "txtIDUnidadCubicacion"}
                N.Llena(N.Nombre(Campo), "1")
            Next
            ' Ticking the storage-criteria box and accepting both stores the product and picks the
            ' page that follows.
            N.Llena(N.Nombre("chkCriterioAlmacenaje"), "on").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("Producto A7", DB.ObtienePrimerDato("Select Nombre From Producto Where IDCompania = 1 And IDProducto = 'A7P1'"))
            ' Pagina has no leading slash. Only its start and its &_IDProducto ending are pinned,
            ' so the other query parameters may vary.
            Assert.StartsWith("Catalogos/CriterioAlmacenaje_ABC.aspx?", N.Pagina)
            Assert.EndsWith("&_IDProducto=A7P1", N.Pagina)
        Finally
            ' The setting is restored before the rows are deleted, so a delete failure cannot
            ' leave NO in place.
            Persistencia_Class._ModificarConfiguracion(Config, "ProductoConfig", Antes)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' After adding a product's configuration with "picking criteria" ticked,
    ' ProductoConfig = NO in the interface settings file sends the user on to its picking criteria.
    <Fact>
    Public Sub ConfiguracionProductoSigueSegunLaInterfaz()
        If EnOtroDominio() Then Return
        Dim Config As String = ConfigurationSettings.AppSettings("InterfazConfig")
        Dim Antes As String = Persistencia_Class._LeerConfiguracion(Config, "ProductoConfig")
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From ConfiguracionProducto Where IDCompania = 1 And IDProducto = 'A7P3';" &
            " Delete From Producto Where IDCompania = 1 And IDProducto = 'A7P3';" &
            " Delete From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable Like '/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx%'"
        DB.EjecutaQuery(Limpia)
        Try
            ' The product is inserted directly, so the configuration form has an existing product
            ' to refer to.
            DB.EjecutaQuery("Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'A7P3', 'Producto A7')")
            ' The setting is changed only after the pre-delete and insert, so both are inside Try
            ' and restored by Finally.
            Persistencia_Class._ModificarConfiguracion(Config, "ProductoConfig", "NO")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDCompania"), "1").Llena(N.Nombre("txtIDProducto"), "A7P3")
            ' Label 9100 is only written into the configuration row and read back by IDEtiqueta;
            ' no Etiqueta row is seeded.
            N.Llena(N.Nombre("txtIDEtiqueta"), "9100").Llena(N.Nombre("chkCriterioSurtido"), "on").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("9100", DB.ObtienePrimerDato("Select IDEtiqueta From ConfiguracionProducto Where IDBodega = 1 And IDCompania = 1 And IDProducto = 'A7P3'"))
            Assert.StartsWith("Catalogos/CriterioSurtido_ABC.aspx?", N.Pagina)
            Assert.EndsWith("&_IDProducto=A7P3", N.Pagina)
        Finally
            Persistencia_Class._ModificarConfiguracion(Config, "ProductoConfig", Antes)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The uploaded CSV is kept in strRutaTemp and applied: the old product's stock moves to
    ' the new code, divided by the row's factor, and the old product is gone.
    <Fact>
    Public Sub CambioDeIDProductoAplicaElCsvSubido()
        If EnOtroDominio() Then Return
        ' The setting is joined straight to the file name, so strRutaTemp must already end with a
        ' path separator.
        Dim Subido As String = ConfigurationSettings.AppSettings("strRutaTemp") & "A7Cambio.csv"
        ' This is the single CSV row sent. Its first three fields are the company and the old and
        ' new product codes, and the fourth is the new name.
        Dim Linea As String = "1,A7VIEJO,A7NUEVO,Caja de seis,,,6,10,2,,2"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Producto Where IDCompania = 1 And IDProducto In ('A7VIEJO', 'A7NUEVO');" &
            " Delete From UbicacionProductoInventario Where IDCompania = 1 And IDProducto In ('A7VIEJO', 'A7NUEVO')"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'A7VIEJO', 'Pieza');" &
                " Insert Into UbicacionProductoInventario (IDBodega, IDUbicacion, IDCompania, IDProducto, IDEstadoInventario, Cantidad) Values (1, 9100, 1, 'A7VIEJO', 1, 12)")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/CambiarIDProducto.aspx")
            ' Sube uploads Linea as the contents of A7Cambio.csv through the File1 field and
            ' submits it with cmdEjecuta.
            N.Sube(N.Nombre("cmdEjecuta"), N.Nombre("File1"), "A7Cambio.csv", Linea)
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("EXITO, 1 productos modificados.", N.Html)
            ' The uploaded file stays on disk with exactly the posted text.
            Assert.Equal(Linea, File.ReadAllText(Subido))
            Assert.Equal("Caja de seis", DB.ObtienePrimerDato("Select Nombre From Producto Where IDCompania = 1 And IDProducto = 'A7NUEVO'"))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Producto Where IDCompania = 1 And IDProducto = 'A7VIEJO'"))
            Assert.Equal("6", DB.ObtienePrimerDato("Select Cantidad From UbicacionProductoInventario Where IDCompania = 1 And IDProducto = 'A7NUEVO'"))
        Finally
            DB.EjecutaQuery(Limpia)
            ' File.Delete does not throw when the file is already gone, so cleanup also works if
            ' the upload never happened.
            File.Delete(Subido)
        End Try
    End Sub

    ' The ticked product's label, built from the label its warehouse configuration names,
    ' is written as a text file to strRutaEtiqueta for the outside spooler.
    <Fact>
    Public Sub EtiquetaProductoDejaElArchivoEnLaCola()
        If EnOtroDominio() Then Return
        Dim Carpeta As String = ConfigurationSettings.AppSettings("strRutaEtiqueta")
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Producto Where IDCompania = 1 And IDProducto = 'A7P18';" &
            " Delete From ConfiguracionProducto Where IDCompania = 1 And IDProducto = 'A7P18';" &
            " Delete From TipoProducto Where IDTipoProducto = 9100; Delete From LineaVenta Where IDLineaVenta = 9100;" &
            " Delete From UnidadProducto Where IDUnidadProducto = 9100; Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 9100;" &
            " Delete From Caducidad Where IDCaducidad = 9100; Delete From Etiqueta Where IDEtiqueta = 9100; Delete From DetalleEtiqueta Where IDEtiqueta = 9100"
        DB.EjecutaQuery(Limpia)
        ' Earlier ADMINProducto* files are removed so that Assert.Single below counts only this
        ' print.
        For Each Viejo As String In Directory.GetFiles(Carpeta, "ADMINProducto*")
            File.Delete(Viejo)
        Next
        Try
            ' Each catalogue row 9100 referenced by product A7P18 is seeded, along with label 9100
            ' (extension .txt) and its three detail rows.
            DB.EjecutaQuery("Insert Into TipoProducto (IDTipoProducto, Nombre) Values (9100, 'Tipo A7');" &
                " Insert Into LineaVenta (IDLineaVenta, Nombre) Values (9100, 'Linea A7');" &
                " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida) Values (9100, 1, 1);" &
                " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, Nombre) Values (9100, 'Definicion A7');" &
                " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (9100, 0, 0);" &
                " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, EAN13, SeEmpaca, Etiqueta)" &
                " Values (1, 'A7P18', 9100, 9100, 9100, 9100, 9100, 1, 'Galleta A7', '7501234567890', 'NO', 'SI');" &
                " Insert Into ConfiguracionProducto (IDBodega, IDCompania, IDProducto, IDEtiqueta) Values (1, 1, 'A7P18', 9100);" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (9100, 'Producto A7', 6, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9100, 1, NULL, 'SI', '^XA');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9100, 2, 'NombreProducto', 'SI', '^FD');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (9100, 3, 'EAN13', 'SI', '^BE')")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Productividad/prod_EtiquetaProducto.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDProducto"), "A7P18").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("Galleta A7", N.Texto)
            ' Grid row 1 is selected and its print box ticked before printing.
            N.Llena(N.Nombre("txtGrid"), "1").Llena(N.Nombre("chkImprime"), "on").Clic(N.Nombre("cmdImprimir"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Impresión completada con exito", N.Html)
            Dim Archivos As String() = Directory.GetFiles(Carpeta, "ADMINProducto*")
            Assert.Single(Archivos)
            ' Traced output: detail 1 has no field, so only ^XA is written. Detail 2 adds the
            ' product name: ^FDGalleta A7. Detail 3 adds the EAN13: ^BE7501234567890. Each row's
            ' SaltoLinea = SI ends it with CRLF, and one more CRLF closes the file.
            Assert.Equal("^XA" & vbCrLf & "^FDGalleta A7" & vbCrLf & "^BE7501234567890" & vbCrLf & vbCrLf, File.ReadAllText(Archivos(0)))
        Finally
            DB.EjecutaQuery(Limpia)
            ' The printed file is removed even when an assertion fails.
            For Each Viejo As String In Directory.GetFiles(Carpeta, "ADMINProducto*")
                File.Delete(Viejo)
            Next
        End Try
    End Sub

    ' "send mail" on an appointment builds its PDF in strRutaArchivoAdjunto and mails it to
    ' the supplier through the SMTP server of ConfiguracionSistema; the PDF is deleted after.
    <Fact>
    Public Sub CitaSeMandaAlProveedorConSuPdf()
        If EnOtroDominio() Then Return
        Dim Adjunto As String = ConfigurationSettings.AppSettings("strRutaArchivoAdjunto") & "A7CITA.pdf"
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From CitaTransporte Where IDCitaTransporte = 'A7CITA'; Delete From CitaDoctoIngreso Where IDCitaTransporte = 'A7CITA';" &
            " Delete From Origen Where IDOrigen = 'A7ORI'; Delete From Producto Where IDCompania = 1 And IDProducto = 'A7PC';" &
            " Delete From DocumentoIngreso Where IDDocumentoIngreso = 'A7DI1'; Delete From DetalleIngreso Where IDDocumentoIngreso = 'A7DI1';" &
            " Delete From TipoRecepcion Where IDTipoRecepcion = 9100; Delete From ConfiguracionCita Where IDTipoRecepcion = 9100; Delete From Zona Where IDZona = 9100"
        DB.EjecutaQuery(Limpia)
        ' This makes sure the attachment folder exists before the page writes the PDF. It does
        ' nothing if the folder is already there.
        Directory.CreateDirectory(Path.GetDirectoryName(Adjunto))
        Try
            ' Seeds a zone, a supplier origin with an e-mail address, and the appointment of
            ' reception type 9100. The appointment's configuration sets AsociaDoctoIngreso to SI
            ' and links income document A7DI1, which has one detail line of 24 units.
            DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre) Values (9100, 'Zona A7');" &
                " Insert Into Origen (IDOrigen, IDTipoOrigen, IDPrioridad, IDZona, IDCompania, Nombre, RazonSocial, CorreoElectronico) Values ('A7ORI', 1, 1, 9100, 1, 'Proveedor A7', 'Proveedor A7 SA', 'a7proveedor@localhost');" &
                " Insert Into CitaTransporte (IDCitaTransporte, IDBodega, IDCompania, IDTipoRecepcion, IDEstadoCita, IDOrigen, FechaHoraInicio, FechaHoraFin)" &
                " Values ('A7CITA', 1, 1, 9100, 1, 'A7ORI', '2030-03-05 09:00:00', '2030-03-05 10:00:00');" &
                " Insert Into TipoRecepcion (IDTipoRecepcion, Nombre) Values (9100, 'Recepcion A7');" &
                " Insert Into ConfiguracionCita (IDBodega, IDCompania, IDTipoRecepcion, AsignaAnden, AsociaDoctoIngreso, AsociaDoctoSalida, AsociaEmbarque, ModificaIncumplida, EliminaIncumplida)" &
                " Values (1, 1, 9100, 'NO', 'SI', 'NO', 'NO', 'NO', 'NO');" &
                " Insert Into CitaDoctoIngreso (IDCitaTransporte, IDDocumentoIngreso) Values ('A7CITA', 'A7DI1');" &
                " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'A7PC', 'Caja A7');" &
                " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDOrigen) Values ('A7DI1', 1, 1, 1, 'A7ORI');" &
                " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida) Values ('A7DI1', 1, 1, 'A7PC', 24)")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx?IDCitaTransporte=A7CITA&IDBodega=1&IDCompania=1&IDTipoRecepcion=9100")
            Assert.Equal("", N.ErrorServidor)
            ' The form must show the seeded supplier before the mail is sent.
            Assert.Contains("A7ORI", N.Html)
            N.Clic(N.Nombre("cmdMandaMail"))
            Dim Recibido As String = ""
            ' Every .eml in the pickup folder is scanned, and the last one quoting this
            ' appointment's folio wins. If none matches, Recibido stays empty and the Contains
            ' checks below fail.
            For Each Archivo As String In Directory.GetFiles("/tmp/lorsanix/mail", "*.eml")
                If File.ReadAllText(Archivo).Contains("Copia Folio Cita: A7CITA") Then Recibido = File.ReadAllText(Archivo)
            Next
            ' The envelope must list the supplier's address first, then a second fixed recipient.
            Assert.Contains("X-Envelope-To: a7proveedor@localhost, wms@localhost", Recibido)
            Assert.Contains("filename=A7CITA.pdf", Recibido)
            Assert.Contains("JVBERi0", Recibido)
            ' The PDF no longer exists once the mail has gone.
            Assert.False(File.Exists(Adjunto))
        Finally
            DB.EjecutaQuery(Limpia)
            File.Delete(Adjunto)
            ' Any A7DI1.pdf, named after the linked income document, is also removed from the same
            ' folder.
            File.Delete(Path.GetDirectoryName(Adjunto) & "/A7DI1.pdf")
        End Try
    End Sub

    ' With the company linked to the TMS, a destination added on Destino_ABC is sent to the
    ' TMS (ActualizaBitacora) with its business name and postcode.
    <Fact>
    Public Sub DestinoNuevoSeExportaAlTms()
        If EnOtroDominio() Then Return
        ' Only the scheme, host and port of the proxy's configured Url are kept. ServicioPrueba is
        ' started there under /LORSANIX/stubs/.
        Dim Url As New Uri(New TMS.ActualizaBitacora().Url)
        ServicioPrueba.Inicia(Url.GetLeftPart(UriPartial.Authority) & "/LORSANIX/stubs/")
        Dim DB As New DBNew_Class
        ' The current link flag is saved so Finally can put it back.
        Dim Vinculado As String = DB.ObtienePrimerDato("Select VinculadoTMS From ConfiguracionCompania Where IDCompania = 1")
        DB.EjecutaQuery("Delete From Destino Where IDDestino = 'A7DES'")
        Try
            ' The company is set as linked only for this test.
            DB.EjecutaQuery("Update ConfiguracionCompania Set VinculadoTMS = 'SI' Where IDCompania = 1")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Destino_ABC.aspx?IDDestino=0")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDDestino"), "A7DES").Llena(N.Nombre("txtIDTipoDestino"), "1").Llena(N.Nombre("txtIDPrioridad"), "1").Llena(N.Nombre("txtIDZona"), "9100")
            N.Llena(N.Nombre("txtNombre"), "Tienda Norte").Llena(N.Nombre("txtRazonSocial"), "Tienda Norte SA").Llena(N.Nombre("txtCodigoPostal"), "64000")
            N.Llena(N.Nombre("txtIDCompania"), "1").Llena(N.Nombre("txtDiasCaducidad"), "0").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
            Dim Tms As New DataSet
            ' tms.xml is loaded as a DataSet, with each repeated element becoming a table.
            Tms.ReadXml("/tmp/lorsanix/tms/tms.xml")
            ' Exactly one Destinatarios row must match the key, the business name and the
            ' postcode. A second matching row fails the count.
            Assert.Equal(1, Tms.Tables("Destinatarios").Select("IDDestinatario = 'A7DES' And RazonSocial = 'Tienda Norte SA' And CP = '64000'").Length)
        Finally
            ' The saved flag is written back as a quoted literal.
            DB.EjecutaQuery("Update ConfiguracionCompania Set VinculadoTMS = '" & Vinculado & "' Where IDCompania = 1")
            DB.EjecutaQuery("Delete From Destino Where IDDestino = 'A7DES'")
        End Try
    End Sub
End Class
