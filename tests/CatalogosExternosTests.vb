Imports System.Configuration
Imports System.IO
Imports Xunit

' Catalogue and set-up jobs with an outside need (HOSTS.md, JOBS.md), each through its page: the
' licence checks (no licence installed: the page's own check stops the action), the interface
' settings file (InterfazConfig), the upload, label and transport-type files, the TMS and SMTP.
Public Class CatalogosExternosTests
    Inherits PruebaEnSitio

    ' SEC-01: adding a user asks the licence for its user count (Licencia_Class.licUsuarios); with
    ' no licence installed the add stops there and no user is stored.
    <Fact>
    Public Sub UsuarioNuevoSeDetieneEnLaLicencia()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        DB.EjecutaQuery("Delete From Usuario Where IDUsuario = 'A7USR'")
        Try
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=0")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDUsuario"), "A7USR").Llena(N.Nombre("txtIDEstadoUsuario"), "1").Llena(N.Nombre("txtIDTipoUsuario"), "1")
            N.Llena(N.Nombre("txtNombre"), "Usuario A7").Llena(N.Nombre("txtFechaCaducidad"), "31/12/2099").Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("Licencia_Class.licUsuarios", N.ErrorServidor)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Usuario Where IDUsuario = 'A7USR'"))
        Finally
            DB.EjecutaQuery("Delete From Usuario Where IDUsuario = 'A7USR'")
        End Try
    End Sub

    ' CAT-04: adding a warehouse asks the licence how many it allows; with no licence installed the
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
            Assert.Contains("Licencia_Class.licUsuarios", N.ErrorServidor)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Bodega Where IDBodega = 9100"))
        Finally
            DB.EjecutaQuery("Delete From Bodega Where IDBodega = 9100")
        End Try
    End Sub

    ' CFG-07: the inventory settings form shows the licence contract (appSettings LicContrato) when
    ' it opens; with no licence installed it stops there and offers no form.
    <Fact>
    Public Sub ConfiguracionInventarioSeDetieneEnLaLicencia()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Catalogos/ConfiguracionInventario_ABC.aspx?IDCompania=0&IDProducto=0&IDTipoInventario=0")
        Assert.Contains("ConfiguracionInventario_ABC.Page_Load", N.ErrorServidor)
        Assert.DoesNotContain("cmdAceptar", N.Html)
    End Sub

    ' SAL-10: closing picking by transfer (which writes the interface rows) starts from a list that
    ' shows the licence contract; with no licence installed it stops there, nothing is listed.
    <Fact>
    Public Sub CierrePorTraspasoSeDetieneEnLaLicencia()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Salidas/sld_CierreSurtidoPorTraspaso.aspx")
        Assert.Contains("sld_CierreSurtidoPorTraspaso.Page_Load", N.ErrorServidor)
        Assert.DoesNotContain("cmdAplicaFiltro", N.Html)
    End Sub

    ' PRD-01: after adding a product with "storage criteria" ticked, ProductoConfig = NO in the
    ' interface settings file sends the user on to the storage criteria of the new product.
    <Fact>
    Public Sub ProductoNuevoSigueSegunLaInterfaz()
        If EnOtroDominio() Then Return
        Dim Config As String = ConfigurationSettings.AppSettings("InterfazConfig")
        Dim Antes As String = Persistencia_Class._LeerConfiguracion(Config, "ProductoConfig")
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Producto Where IDCompania = 1 And IDProducto = 'A7P1';" &
            " Delete From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable Like '/LORSANIX/Catalogos/Producto_ABC.aspx%'"
        DB.EjecutaQuery(Limpia)
        Try
            Persistencia_Class._ModificarConfiguracion(Config, "ProductoConfig", "NO")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=0&IDProducto=0")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDCompania"), "1").Llena(N.Nombre("txtIDProducto"), "A7P1").Llena(N.Nombre("txtNombre"), "Producto A7")
            For Each Campo As String In New String() {"txtIDTipoProducto", "txtIDLineaVenta", "txtIDUnidadProducto", "txtIDDefinicionAlmacenaje", "txtIDCaducidad", "txtIDUnidadCubicacion"}
                N.Llena(N.Nombre(Campo), "1")
            Next
            N.Llena(N.Nombre("chkCriterioAlmacenaje"), "on").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("Producto A7", DB.ObtienePrimerDato("Select Nombre From Producto Where IDCompania = 1 And IDProducto = 'A7P1'"))
            Assert.StartsWith("Catalogos/CriterioAlmacenaje_ABC.aspx?", N.Pagina)
            Assert.EndsWith("&_IDProducto=A7P1", N.Pagina)
        Finally
            Persistencia_Class._ModificarConfiguracion(Config, "ProductoConfig", Antes)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' PRD-03: after adding a product's configuration with "picking criteria" ticked,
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
            DB.EjecutaQuery("Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'A7P3', 'Producto A7')")
            Persistencia_Class._ModificarConfiguracion(Config, "ProductoConfig", "NO")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDCompania"), "1").Llena(N.Nombre("txtIDProducto"), "A7P3")
            N.Llena(N.Nombre("txtIDEtiqueta"), "9100").Llena(N.Nombre("chkCriterioSurtido"), "on").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("9100", DB.ObtienePrimerDato("Select IDEtiqueta From ConfiguracionProducto Where IDBodega = 1 And IDCompania = 1 And IDProducto = 'A7P3'"))
            Assert.StartsWith("Catalogos/CriterioSurtido_ABC.aspx?", N.Pagina)
            Assert.EndsWith("&_IDProducto=A7P3", N.Pagina)
        Finally
            Persistencia_Class._ModificarConfiguracion(Config, "ProductoConfig", Antes)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
End Class
