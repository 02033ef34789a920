Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of the product set-up: products, storage and picking criteria, product configuration,
' pallet builds (and by origin) and product units, each from its line in the catalogue menu, through
' its list and its _ABC page. Rows of their own under company 1: ids 8100-8199 and "R1...".
Public Class ProductosTests
    Inherits PruebaEnSitio

    Private Const UsuarioR1 As String = "R1USR"

    ' The catalogue rows a product of company 1 joins (type, sales line, unit, storage definition,
    ' shelf life 8100, unit "8100"), the products "R1..." and every set-up row of them.
    Private Const BaseR1 As String = "Insert Into TipoProducto (IDTipoProducto, Nombre) Values (8100, 'Tipo R1');" &
        " Insert Into LineaVenta (IDLineaVenta, Nombre) Values (8100, 'Linea R1');" &
        " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('8100', 'PZA', 'PZA', 1, 1);" &
        " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, Nombre) Values (8100, 'Definicion R1');" &
        " Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (8100, 10, 30);"
    Private Const LimpiaR1 As String = "Delete From TipoProducto Where IDTipoProducto = 8100; Delete From LineaVenta Where IDLineaVenta = 8100;" &
        " Delete From UnidadProducto Where IDUnidadProducto Between '8100' And '8199'; Delete From UnidadMedida Where IDUnidadMedida Like 'R1%'; Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 8100;" &
        " Delete From Caducidad Where IDCaducidad = 8100; Delete From Producto Where IDProducto Like 'R1%';" &
        " Delete From CriterioAlmacenaje Where IDProducto Like 'R1%'; Delete From ConfiguracionProducto Where IDProducto Like 'R1%';" &
        " Delete From CriterioSurtido Where IDProducto Like 'R1%'; Delete From PasilloSurtido Where IDProducto Like 'R1%';" &
        " Delete From Armado Where IDArmado Between 8100 And 8199; Delete From ArmadoOrigen Where IDArmado Between 8100 And 8199;" &
        " Delete From Origen Where IDOrigen Like 'R1%'"

    ' A product of company 1 on the catalogue rows of BaseR1.
    Private Shared Function ProductoR1(ByVal IDProducto As String, ByVal Nombre As String) As String
        Return " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, SeEmpaca, Etiqueta, ProductoActivo)" &
            " Values (1, '" & IDProducto & "', 8100, 8100, '8100', 8100, 8100, 1, '" & Nombre & "', 'NO', 'NO', 'SI');"
    End Function

    ' The rows Fila(1) to Fila(11), one after the other.
    Private Shared Function Once(ByVal Fila As Func(Of Integer, String)) As String
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= Fila(i)
        Next
        Return Alta
    End Function

    ' Product "R1P01" to "R1P11" (i = 1 to 11) of the rows Once writes.
    Private Shared Function R1P(ByVal i As Integer) As String
        Return "R1P" & i.ToString("00")
    End Function

    ' Eleven products "R1P01" to "R1P11", named "Producto R1 01" to "11".
    Private Shared Function OnceProductosR1() As String
        Return Once(Function(i) ProductoR1(R1P(i), "Producto R1 " & i.ToString("00")))
    End Function

    ' Opens from the menu line Texto the list Lista, whose eleven rows are of the products "R1P01" to
    ' "R1P11": searches them, sorts them by product name both ways and pages them by ten.
    Private Shared Function ListaDeOnceProductos(ByVal Texto As String, ByVal Lista As String) As Navegador
        Dim N As Navegador = DesdeElMenu(UsuarioR1, Texto, Lista)
        BuscaOrdenaYPagina(N, "IDProducto", "R1P", "NombreProducto", "Producto R1 ")
        Return N
    End Function

    ' Runs a test on the rows of BaseR1 plus Alta, signed in as R1USR; all of them go afterwards.
    Private Shared Sub ConDatos(ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(LimpiaR1)
        DatosPrueba.CreaUsuario(UsuarioR1)
        Try
            DB.EjecutaQuery(BaseR1 & Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(LimpiaR1)
            DatosPrueba.BorraUsuario(UsuarioR1)
        End Try
    End Sub

    ' The fields of a new product "IDProducto" of company 1 on the rows of BaseR1.
    Private Shared Function CamposProducto(ByVal IDProducto As String, ByVal Nombre As String) As String()
        Return {"txtIDCompania", "1", "txtIDProducto", IDProducto, "txtNombre", Nombre, "txtIDTipoProducto", "8100", "txtIDLineaVenta", "8100",
                "txtIDUnidadProducto", "8100", "txtIDDefinicionAlmacenaje", "8100", "txtIDCaducidad", "8100", "txtIDUnidadCubicacion", "1"}
    End Function

    ' From the menu, the product list searches "R1P", sorts by name both ways and pages by
    ' ten; a product is added, viewed (read only), edited and deleted through Producto_ABC.
    <Fact>
    Public Sub ProductosListaAltaConsultaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(OnceProductosR1(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR1, "Productos", "Producto")
                BuscaOrdenaYPagina(N, "IDProducto", "R1P", "Nombre", "Producto R1 ")

                AltaDesdeLista(N, "Producto_ABC.aspx?IDCompania=0&IDProducto=0", CamposProducto("R1N20", "Producto R1 Nuevo"))
                Assert.Equal("Producto R1 Nuevo|8100|8100|NO", DB.ObtienePrimerDato("Select Concat(Nombre, '|', IDTipoProducto, '|', IDUnidadProducto, '|', SeEmpaca) From Producto Where IDCompania = 1 And IDProducto = 'R1N20'"))

                N.Abre("/LORSANIX/Catalogos/Producto.aspx")
                Busca(N, "IDProducto", "R1N20")
                SigueLiga(N, "Producto_ABC.aspx?IDCompania=1&amp;IDProducto=R1N20&amp;Detalle=SI")
                Assert.Contains("Producto R1 Nuevo", N.Html)
                Assert.Contains("Tipo R1", N.Html)
                Assert.DoesNotContain("id=""cmdAceptar""", N.Html)
                Assert.Contains("readonly", Regex.Match(N.Html, "<input[^>]*id=""txtNombre""[^>]*>").Value)

                CambiaYBorra(DB, N, "Producto", "IDProducto", "R1N20", "Producto_ABC.aspx?IDCompania=1&amp;IDProducto=R1N20", "Producto R1 Nuevo",
                    "Select Concat(Nombre, '|', Cast(Peso As Decimal(9,2))) From Producto Where IDCompania = 1 And IDProducto = 'R1N20'", "Producto R1 Cambiado|2.50",
                    "txtNombre", "Producto R1 Cambiado", "txtPeso", "2.5")
            End Sub)
    End Sub

    ' A product code already in the company is refused by the database and shown; the stored
    ' product keeps its name.
    <Fact>
    Public Sub ProductoRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01"),
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioR1, DB, "Producto_ABC.aspx?IDCompania=0&IDProducto=0", "Select Nombre From Producto Where IDCompania = 1 And IDProducto = 'R1P01'", "Producto R1 01",
                    CamposProducto("R1P01", "Producto R1 Otro"))
            End Sub)
    End Sub

    ' A storage criterion of warehouse 1, company 1, location use Uso and type 1 for the product.
    Private Shared Function CriterioAlmacenajeR1(ByVal IDProducto As String, Optional ByVal IDUsoUbicacion As Integer = 1) As String
        Return " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
            " Values (1, 1, " & IDUsoUbicacion & ", 1, '" & IDProducto & "', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');"
    End Function

    ' From the menu, the storage-criteria list searches the products "R1P", sorts by product
    ' name both ways and pages by ten; a criterion is added, edited and deleted through its _ABC page.
    <Fact>
    Public Sub CriteriosAlmacenajeListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(OnceProductosR1() & Once(Function(i) CriterioAlmacenajeR1(R1P(i))),
            Sub(DB)
                Dim N As Navegador = ListaDeOnceProductos("Criterios de almacenaje", "CriterioAlmacenaje")

                AltaDesdeLista(N, "CriterioAlmacenaje_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoUbicacion=0&IDProducto=0&Url=/LORSANIX/Catalogos/CriterioAlmacenaje.aspx",
                    "txtIDBodega", "1", "txtIDUsoUbicacion", "2", "txtIDTipoUbicacion", "1", "txtIDProducto", "R1P01", "ddlMezclarLote", "NO")
                Assert.Equal("SI|NO", DB.ObtienePrimerDato("Select Concat(MezclarProducto, '|', MezclarLote) From CriterioAlmacenaje Where IDBodega = 1 And IDCompania = 1 And IDUsoUbicacion = 2 And IDTipoUbicacion = 1 And IDProducto = 'R1P01'"))

                CambiaYBorra(DB, N, "CriterioAlmacenaje", "IDUsoUbicacion", "2",
                    "CriterioAlmacenaje_ABC.aspx?IDBodega=1&amp;IDCompania=1&amp;IDUsoUbicacion=2&amp;IDTipoUbicacion=1&amp;IDProducto=R1P01&amp;Url=/LORSANIX/Catalogos/CriterioAlmacenaje.aspx", "Producto R1 01",
                    "Select Concat(MezclarLote, '|', MezclarArmado) From CriterioAlmacenaje Where IDBodega = 1 And IDCompania = 1 And IDUsoUbicacion = 2 And IDTipoUbicacion = 1 And IDProducto = 'R1P01'", "NO|NO",
                    "ddlMezclarArmado", "NO")
            End Sub)
    End Sub

    ' A criterion already given for the warehouse, use, type and product is refused and shown.
    <Fact>
    Public Sub CriterioAlmacenajeRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01") & CriterioAlmacenajeR1("R1P01"),
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioR1, DB, "CriterioAlmacenaje_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoUbicacion=0&IDProducto=0&Url=/LORSANIX/Catalogos/CriterioAlmacenaje.aspx",
                    "Select MezclarLote From CriterioAlmacenaje Where IDBodega = 1 And IDCompania = 1 And IDUsoUbicacion = 1 And IDTipoUbicacion = 1 And IDProducto = 'R1P01'", "SI",
                    "txtIDBodega", "1", "txtIDUsoUbicacion", "1", "txtIDTipoUbicacion", "1", "txtIDProducto", "R1P01", "ddlMezclarLote", "NO")
            End Sub)
    End Sub

    ' Reached from the product's set-up chain (not from its list), a criterion added with
    ' "Configuración de producto" ticked sends the user on to the product's configuration.
    <Fact>
    Public Sub CriterioAlmacenajeSigueAConfiguracionDelProducto()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR1)
                N.Abre("/LORSANIX/Catalogos/CriterioAlmacenaje_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoUbicacion=0&IDProducto=0&_IDProducto=R1P01")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("R1P01", Regex.Match(Regex.Match(N.Html, "<input[^>]*id=""txtIDProducto""[^>]*>").Value, "value=""([^""]*)""").Groups(1).Value)
                LlenaYAcepta(N, {"txtIDBodega", "1", "txtIDUsoUbicacion", "1", "txtIDTipoUbicacion", "1", "chkConfiguracionProducto", "on"})
                Assert.Equal("SI", DB.ObtienePrimerDato("Select MezclarLote From CriterioAlmacenaje Where IDBodega = 1 And IDCompania = 1 And IDProducto = 'R1P01'"))
                Assert.Equal("Catalogos/ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0&_IDProducto=R1P01", N.Pagina)
            End Sub)
    End Sub

    ' The configuration of the product in warehouse 1 and company 1, with label 1.
    Private Shared Function ConfiguracionR1(ByVal IDProducto As String) As String
        Return " Insert Into ConfiguracionProducto (IDBodega, IDCompania, IDProducto, IDEtiqueta, DiasInventarioSeguro, DiasEntregaProveedor) Values (1, 1, '" & IDProducto & "', 1, 5, 3);"
    End Function

    ' From the menu, the product-configuration list searches the products "R1P", sorts by
    ' product name both ways and pages by ten; a configuration is added, edited and deleted through
    ' its _ABC page.
    <Fact>
    Public Sub ConfiguracionesDeProductoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(OnceProductosR1() & Once(Function(i) ConfiguracionR1(R1P(i))) & ProductoR1("R1N20", "Producto R1 Nuevo"),
            Sub(DB)
                Dim N As Navegador = ListaDeOnceProductos("Configuración de productos", "ConfiguracionProducto")

                AltaDesdeLista(N, "ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0&Url=/LORSANIX/Catalogos/ConfiguracionProducto.aspx",
                    "txtIDBodega", "1", "txtIDProducto", "R1N20", "txtIDEtiqueta", "1", "txtDiasInventarioSeguro", "7", "txtDiasEntregaProveedor", "2")
                Assert.Equal("1|7|2", DB.ObtienePrimerDato("Select Concat(IDEtiqueta, '|', DiasInventarioSeguro, '|', DiasEntregaProveedor) From ConfiguracionProducto Where IDBodega = 1 And IDCompania = 1 And IDProducto = 'R1N20'"))

                CambiaYBorra(DB, N, "ConfiguracionProducto", "IDProducto", "R1N20",
                    "ConfiguracionProducto_ABC.aspx?IDBodega=1&amp;IDCompania=1&amp;IDProducto=R1N20&amp;Url=/LORSANIX/Catalogos/ConfiguracionProducto.aspx", "Producto R1 Nuevo",
                    "Select DiasInventarioSeguro From ConfiguracionProducto Where IDBodega = 1 And IDCompania = 1 And IDProducto = 'R1N20'", "9",
                    "txtDiasInventarioSeguro", "9")
            End Sub)
    End Sub

    ' A product already configured in the warehouse is refused and shown.
    <Fact>
    Public Sub ConfiguracionDeProductoRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01") & ConfiguracionR1("R1P01"),
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioR1, DB, "ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0&Url=/LORSANIX/Catalogos/ConfiguracionProducto.aspx",
                    "Select DiasInventarioSeguro From ConfiguracionProducto Where IDBodega = 1 And IDCompania = 1 And IDProducto = 'R1P01'", "5",
                    "txtIDBodega", "1", "txtIDProducto", "R1P01", "txtIDEtiqueta", "1", "txtDiasInventarioSeguro", "8")
            End Sub)
    End Sub

    ' The picking criterion of the product in company 1, every option NO.
    Private Shared Function CriterioSurtidoR1(ByVal IDProducto As String) As String
        Return " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio," &
            " AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion," &
            " PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, NumeroSerieEmpaque, SolicitaLoteEmpaque, CapturaSeriesCarga)" &
            " Values (1, '" & IDProducto & "', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 0, 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');"
    End Function

    ' From the menu, the picking-criteria list searches the products "R1P", sorts by product
    ' name both ways and pages by ten; a criterion is added, edited and deleted through its _ABC page.
    <Fact>
    Public Sub CriteriosSurtidoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(OnceProductosR1() & Once(Function(i) CriterioSurtidoR1(R1P(i))) & ProductoR1("R1N20", "Producto R1 Nuevo"),
            Sub(DB)
                Dim N As Navegador = ListaDeOnceProductos("Criterios de surtido", "CriterioSurtido")

                AltaDesdeLista(N, "CriterioSurtido_ABC.aspx?IDCompania=0&IDProducto=0&Url=/LORSANIX/Catalogos/CriterioSurtido.aspx",
                    "txtIDProducto", "R1N20", "ddlAplicaLote", "SI", "txtDiasCaducidad", "15", "txtPorcentajeCancelacion", "0", "txtPorcentajeSurtidoAdicional", "0")
                Assert.Equal("SI|15", DB.ObtienePrimerDato("Select Concat(AplicaLote, '|', DiasCaducidad) From CriterioSurtido Where IDCompania = 1 And IDProducto = 'R1N20'"))

                CambiaYBorra(DB, N, "CriterioSurtido", "IDProducto", "R1N20",
                    "CriterioSurtido_ABC.aspx?IDCompania=1&amp;IDProducto=R1N20&amp;Url=/LORSANIX/Catalogos/CriterioSurtido.aspx", "Producto R1 Nuevo",
                    "Select Concat(AplicaLote, '|', DiasCaducidad) From CriterioSurtido Where IDCompania = 1 And IDProducto = 'R1N20'", "NO|20",
                    "ddlAplicaLote", "NO", "txtDiasCaducidad", "20")
            End Sub)
    End Sub

    ' A product that already has picking criteria in the company is refused and shown.
    <Fact>
    Public Sub CriterioSurtidoRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01") & CriterioSurtidoR1("R1P01"),
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioR1, DB, "CriterioSurtido_ABC.aspx?IDCompania=0&IDProducto=0&Url=/LORSANIX/Catalogos/CriterioSurtido.aspx",
                    "Select AplicaLote From CriterioSurtido Where IDCompania = 1 And IDProducto = 'R1P01'", "NO",
                    "txtIDProducto", "R1P01", "ddlAplicaLote", "SI", "txtPorcentajeCancelacion", "0", "txtPorcentajeSurtidoAdicional", "0")
            End Sub)
    End Sub

    ' Piece movements (GeneraMovPiezas) need a picking-aisle location of the product with
    ' piece replenishment: an add without one saves NO, an edit to SI without one is refused with its
    ' message, and once the product has such a location the edit is saved.
    <Fact>
    Public Sub CriterioSurtidoGeneraPiezasSoloConPasilloDeSurtido()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01"),
            Sub(DB)
                Dim Consulta As String = "Select GeneraMovPiezas From CriterioSurtido Where IDCompania = 1 And IDProducto = 'R1P01'"
                Dim N As Navegador = Navegador.Firmado(UsuarioR1)
                N.Abre("/LORSANIX/Catalogos/CriterioSurtido_ABC.aspx?IDCompania=0&IDProducto=0&Url=/LORSANIX/Catalogos/CriterioSurtido.aspx")
                LlenaYAcepta(N, {"txtIDProducto", "R1P01", "ddlGeneraMovPiezas", "SI", "txtPorcentajeCancelacion", "0", "txtPorcentajeSurtidoAdicional", "0"})
                Assert.Contains("Información agregada", N.Html)
                Assert.Equal("NO", DB.ObtienePrimerDato(Consulta))

                Dim Cambio As String = "/LORSANIX/Catalogos/CriterioSurtido_ABC.aspx?IDCompania=1&IDProducto=R1P01&Url=/LORSANIX/Catalogos/CriterioSurtido.aspx"
                N.Abre(Cambio)
                N.Llena(N.Nombre("ddlGeneraMovPiezas"), "SI").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("No se puede modificar el valor de genera movimiento de piezas a SI", N.Html)
                Assert.Equal("NO", DB.ObtienePrimerDato(Consulta))

                DB.EjecutaQuery("Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, IDTipoReposicion, Minimo, Reordenar, Prioridad) Values (1, 8100, 1, 'R1P01', 3, 1, 1, 1)")
                N.Abre(Cambio)
                N.Llena(N.Nombre("ddlGeneraMovPiezas"), "SI").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("Catalogos/CriterioSurtido.aspx", N.Pagina)
                Assert.Equal("SI", DB.ObtienePrimerDato(Consulta))
            End Sub)
    End Sub

    ' Pallet build IDArmado of the product in company 1: 40 boxes of 6 units, 5 layers.
    Private Shared Function ArmadoR1(ByVal IDArmado As Integer, ByVal IDProducto As String) As String
        Return " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (" & IDArmado & ", 1, '" & IDProducto & "', 40, 6, 5);"
    End Function

    ' From the menu, the pallet-build list searches the products "R1P", sorts by product name
    ' both ways and pages by ten; a build is added, edited and deleted through Armado_ABC.
    <Fact>
    Public Sub ArmadosListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(OnceProductosR1() & Once(Function(i) ArmadoR1(8100 + i, R1P(i))) & ProductoR1("R1N20", "Producto R1 Nuevo"),
            Sub(DB)
                Dim N As Navegador = ListaDeOnceProductos("Armados", "Armado")

                AltaDesdeLista(N, "Armado_ABC.aspx?IDArmado=0&Url=/LORSANIX/Catalogos/Armado.aspx",
                    "txtIDArmado", "8120", "txtIDProducto", "R1N20", "txtCajaXConjunto", "30", "txtUnidadXCaja", "12", "txtCamaConjunto", "6")
                Assert.Equal("R1N20|30|12|6", DB.ObtienePrimerDato("Select Concat(IDProducto, '|', CajaXConjunto, '|', UnidadXCaja, '|', CamaConjunto) From Armado Where IDArmado = 8120"))

                CambiaYBorra(DB, N, "Armado", "IDArmado", "8120", "Armado_ABC.aspx?IDArmado=8120&amp;Url=/LORSANIX/Catalogos/Armado.aspx", "Producto R1 Nuevo",
                    "Select CamaConjunto From Armado Where IDArmado = 8120", "8", "txtCamaConjunto", "8")
            End Sub)
    End Sub

    ' A second build of the product with the same boxes, units and layers is refused with its
    ' message and not stored.
    <Fact>
    Public Sub ArmadoRepetidoDelProductoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01") & ArmadoR1(8101, "R1P01"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR1)
                N.Abre("/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=0&Url=/LORSANIX/Catalogos/Armado.aspx")
                LlenaYAcepta(N, {"txtIDArmado", "8102", "txtIDProducto", "R1P01", "txtCajaXConjunto", "40", "txtUnidadXCaja", "6", "txtCamaConjunto", "5"})
                Assert.Contains("No se puede agregar el armado porque ya existe para el producto R1P01", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDArmado From Armado Where IDArmado = 8102"))
            End Sub)
    End Sub

    ' Origin (supplier) "R1O01".
    Private Const OrigenR1 As String = " Insert Into Origen (IDOrigen, IDCompania, Nombre) Values ('R1O01', 1, 'Origen R1');"

    ' From the menu, the list of pallet builds by origin searches the products "R1P", sorts
    ' by product name both ways and pages by ten; a build is given an origin through its _ABC page,
    ' shown there with Aceptar disabled, and deleted.
    <Fact>
    Public Sub ArmadosPorOrigenListaAltaYBaja()
        If EnOtroDominio() Then Return
        ConDatos(OnceProductosR1() & OrigenR1 & ProductoR1("R1N20", "Producto R1 Nuevo") & ArmadoR1(8120, "R1N20") &
                 Once(Function(i) ArmadoR1(8100 + i, R1P(i)) & " Insert Into ArmadoOrigen (IDArmado, IDOrigen) Values (" & (8100 + i) & ", 'R1O01');"),
            Sub(DB)
                Dim N As Navegador = ListaDeOnceProductos("Armados por origen", "ArmadoOrigen")

                AltaDesdeLista(N, "ArmadoOrigen_ABC.aspx?IDArmado=0&IDOrigen=0&Url=/LORSANIX/Catalogos/ArmadoOrigen.aspx", "txtIDArmado", "8120", "txtIDOrigen", "R1O01")
                Assert.Equal("R1O01", DB.ObtienePrimerDato("Select IDOrigen From ArmadoOrigen Where IDArmado = 8120"))

                N.Abre("/LORSANIX/Catalogos/ArmadoOrigen.aspx")
                Busca(N, "IDArmado", "8120")
                SigueLiga(N, "ArmadoOrigen_ABC.aspx?IDArmado=8120&amp;IDOrigen=R1O01&amp;Url=/LORSANIX/Catalogos/ArmadoOrigen.aspx")
                Assert.Contains("Producto R1 Nuevo", N.Html)
                Assert.Contains("disabled", Regex.Match(N.Html, "<input[^>]*id=""cmdAceptar""[^>]*>").Value)
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("Catalogos/ArmadoOrigen.aspx", N.Pagina)
                Assert.Equal("", DB.ObtienePrimerDato("Select IDOrigen From ArmadoOrigen Where IDArmado = 8120"))
            End Sub)
    End Sub

    ' A build added with "Armado por origen" ticked goes on to its origin with the
    ' build filled in; the origin added there with "Regresa Armado" ticked goes back to a new build.
    <Fact>
    Public Sub ArmadoSigueASuOrigenYRegresa()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01") & OrigenR1,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR1)
                N.Abre("/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=0")
                LlenaYAcepta(N, {"txtIDArmado", "8120", "txtIDProducto", "R1P01", "txtCajaXConjunto", "20", "txtUnidadXCaja", "4", "txtCamaConjunto", "3", "chkArmadoOrigen", "on"})
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("Catalogos/ArmadoOrigen_ABC.aspx?IDArmado=0&IDOrigen=0&_IDArmado=8120&_CajaXConjunto=20&_UnidadXCaja=4&_IDProducto=R1P01", N.Pagina)
                Assert.Contains("Regresa Armado", N.Html)
                Assert.Matches("<input[^>]*id=""txtIDArmado""[^>]*value=""8120""|<input[^>]*value=""8120""[^>]*id=""txtIDArmado""", N.Html)

                LlenaYAcepta(N, {"txtIDOrigen", "R1O01", "chkArmado", "on"})
                Assert.Equal("R1O01", DB.ObtienePrimerDato("Select IDOrigen From ArmadoOrigen Where IDArmado = 8120"))
                Assert.Equal("Catalogos/Armado_ABC.aspx?IDArmado=0", N.Pagina)
            End Sub)
    End Sub

    ' An origin the build already has is refused by the database and shown.
    <Fact>
    Public Sub ArmadoOrigenRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(ProductoR1("R1P01", "Producto R1 01") & OrigenR1 & ArmadoR1(8101, "R1P01") & " Insert Into ArmadoOrigen (IDArmado, IDOrigen) Values (8101, 'R1O01');",
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioR1, DB, "ArmadoOrigen_ABC.aspx?IDArmado=0&IDOrigen=0&Url=/LORSANIX/Catalogos/ArmadoOrigen.aspx",
                    "Select Count(*) From ArmadoOrigen Where IDArmado = 8101", "1", "txtIDArmado", "8101", "txtIDOrigen", "R1O01")
            End Sub)
    End Sub

    ' From the menu, the product-unit list searches the units entered in "R1M", sorts by the
    ' entry factor both ways and pages by ten; a unit is added, edited and deleted through its _ABC
    ' page.
    <Fact>
    Public Sub UnidadesDeProductoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(" Insert Into UnidadMedida (IDUnidadMedida, Nombre, Unidad) Values ('R1M', 'Medida R1', 'R1M');" &
                 Once(Function(i) " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('" & (8100 + i) & "', 'R1M', 'R1M', " & i & ", 1);"),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR1, "Unidades de producto", "UnidadProducto")
                BuscaOrdenaYPagina(N, "IDUnidadMedidaIngreso", "R1M", "FactorIngresoAlmacen", "81")

                AltaDesdeLista(N, "UnidadProducto_ABC.aspx?IDUnidadProducto=0",
                    "txtID", "8120", "ddlUnidadMedidaIngreso", "R1M", "ddlUnidadMedidaSalida", "PZA", "txtFactorIngresoAlmacen", "12", "txtFactorSalidaAlmacen", "1")
                Assert.Equal("R1M|PZA|12", DB.ObtienePrimerDato("Select Concat(IDUnidadMedidaIngreso, '|', IDUnidadMedidaSalida, '|', Cast(FactorIngresoAlmacen As Int)) From UnidadProducto Where IDUnidadProducto = '8120'"))

                CambiaYBorra(DB, N, "UnidadProducto", "IDUnidadProducto", "8120", "UnidadProducto_ABC.aspx?IDUnidadProducto=8120", "Medida R1",
                    "Select Cast(FactorIngresoAlmacen As Int) From UnidadProducto Where IDUnidadProducto = '8120'", "24", "txtFactorIngresoAlmacen", "24")
            End Sub)
    End Sub

    ' A unit number already taken is refused by the database and shown.
    <Fact>
    Public Sub UnidadDeProductoRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos("",
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioR1, DB, "UnidadProducto_ABC.aspx?IDUnidadProducto=0", "Select IDUnidadMedidaIngreso From UnidadProducto Where IDUnidadProducto = '8100'", "PZA",
                    "txtID", "8100", "ddlUnidadMedidaIngreso", "PZA", "ddlUnidadMedidaSalida", "PZA", "txtFactorIngresoAlmacen", "6", "txtFactorSalidaAlmacen", "1")
            End Sub)
    End Sub

End Class
