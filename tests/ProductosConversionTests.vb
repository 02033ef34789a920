Imports Xunit

' PRD jobs of the product catalogues: outside product codes, product-to-product conversion,
' substitute products, product types, expiry rules and packaging types, each from its line in the
' catalogue menu, through its list and its _ABC page.
Public Class ProductosConversionTests
    Inherits PruebaEnSitio

    Private Const UsuarioR2 As String = "R2USR"

    ' Products R2P01 to R2P11 of company 1.
    Private Shared Function ProductosR2() As String
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R2P" & i.ToString("00") & "', 'Producto R2 " & i.ToString("00") & "');"
        Next
        Return Alta
    End Function
    Private Const LimpiaProductosR2 As String = "Delete From Producto Where IDCompania = 1 And IDProducto Like 'R2%'"

    ' Runs a test on its own rows and user R2USR: Limpia before and after, Alta before.
    Private Shared Sub ConDatos(ByVal Limpia As String, ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        Try
            DatosPrueba.CreaUsuario(UsuarioR2)
            If Alta <> "" Then DB.EjecutaQuery(Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario(UsuarioR2)
        End Try
    End Sub

    ' Outside codes R2C01 to R2C11 of company 1, code R2Cnn for product R2Pnn, brand "Marca R2 nn".
    Private Shared Function ConversionesR2() As String
        Dim Alta As String = ProductosR2()
        For i As Integer = 1 To 11
            Alta &= " Insert Into ConversionProducto (IDCompania, IDConversionProducto, IDProducto, Marca) Values (1, 'R2C" & i.ToString("00") & "', 'R2P" & i.ToString("00") & "', 'Marca R2 " & i.ToString("00") & "');"
        Next
        Return Alta
    End Function
    Private Const LimpiaConversionesR2 As String = "Delete From ConversionProducto Where IDCompania = 1 And IDConversionProducto Like 'R2%'; " & LimpiaProductosR2

    ' PRD-08: from the menu, the outside product codes list searches the codes R2C, sorts by brand
    ' both ways and pages by ten; a code is added, edited and deleted through ConversionProducto_ABC.
    <Fact>
    Public Sub ConversionProductoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConversionesR2, ConversionesR2(),
            Sub(DB)
                Dim N As Navegador = CatalogosBodegaTests.DesdeElMenu("Conversión de productos", "ConversionProducto", UsuarioR2)
                CatalogosBodegaTests.BuscaOrdenaYPagina(N, "IDConversionProducto", "R2C", "Marca", "Marca R2 ")

                CatalogosBodegaTests.AltaDesdeLista(N, "ConversionProducto_ABC.aspx?IDCompania=0&IDConversionProducto=0", "txtIDConversionProducto", "R2X-1",
                    "txtIDProducto", "R2P03", "txtMarca", "Marca R2 Nueva")
                Assert.Equal("R2P03|Marca R2 Nueva", DB.ObtienePrimerDato("Select Concat(IDProducto, '|', Marca) From ConversionProducto Where IDCompania = 1 And IDConversionProducto = 'R2X-1'"))

                CatalogosBodegaTests.CambiaYBorra(DB, N, "ConversionProducto", "IDConversionProducto", "R2X", "ConversionProducto_ABC.aspx?IDCompania=1&amp;IDConversionProducto=R2X-1", "Marca R2 Nueva",
                    "Select Concat(IDProducto, '|', Marca) From ConversionProducto Where IDCompania = 1 And IDConversionProducto = 'R2X-1'", "R2P04|Marca R2 Cambiada",
                    "txtIDProducto", "R2P04", "txtMarca", "Marca R2 Cambiada")
            End Sub)
    End Sub

    ' PRD-08: a code already given to the company is refused: the page shows the error and the
    ' code keeps its product.
    <Fact>
    Public Sub ConversionProductoRepetidaRechazada()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConversionesR2, ConversionesR2(),
            Sub(DB)
                Dim N As Navegador = CatalogosBodegaTests.DesdeElMenu("Conversión de productos", "ConversionProducto", UsuarioR2)
                CatalogosBodegaTests.SigueBoton(N, "cmdAlta")
                CatalogosBodegaTests.LlenaYAcepta(N, New String() {"txtIDConversionProducto", "R2C01", "txtIDProducto", "R2P05", "txtMarca", "Otra"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("showErrorScript('Error'", N.Html)
                Assert.Equal("R2P01", DB.ObtienePrimerDato("Select IDProducto From ConversionProducto Where IDCompania = 1 And IDConversionProducto = 'R2C01'"))
            End Sub)
    End Sub

    ' Conversions of warehouse 1 and company 1 from products R2P01 to R2P11 to product R2D01 (x 2, priority 1).
    Private Shared Function ProductoConversionesR2() As String
        Dim Alta As String = ProductosR2() & " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R2D01', 'Destino R2');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into ProductoConversion (IDCompania, IDBodega, IDProductoOrigen, IDProductoDestino, FactorConversion, Cantidad, Prioridad) Values (1, 1, 'R2P" & i.ToString("00") & "', 'R2D01', 'Multiplica', 2, 1);"
        Next
        Return Alta
    End Function
    Private Const LimpiaProductoConversionesR2 As String = "Delete From ProductoConversion Where IDCompania = 1 And IDProductoOrigen Like 'R2%'; " & LimpiaProductosR2
    Private Const ConsultaConversionR2 As String = "Select Concat(FactorConversion, '|', Cast(Cantidad As Int), '|', Prioridad) From ProductoConversion Where IDCompania = 1 And IDBodega = 1 And IDProductoOrigen = 'R2P02' And IDProductoDestino = 'R2P03'"

    ' PRD-09: from the menu, the product conversion list searches the origins R2P, sorts by origin
    ' name both ways and pages by ten; a conversion is added, edited and deleted through
    ' ProductoConversion_ABC.
    <Fact>
    Public Sub ProductoConversionListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaProductoConversionesR2, ProductoConversionesR2(),
            Sub(DB)
                Dim N As Navegador = CatalogosBodegaTests.DesdeElMenu("Productos de conversión", "ProductoConversion", UsuarioR2)
                CatalogosBodegaTests.BuscaOrdenaYPagina(N, "IDProductoOrigen", "R2P", "NombreProductoOrigen", "Producto R2 ")

                CatalogosBodegaTests.AltaDesdeLista(N, "ProductoConversion_ABC.aspx?IDBodega=0&IDCompania=0&IDProductoOrigen=0&IDProductoDestino=0",
                    "txtIDBodega", "1", "txtIDProductoOrigen", "R2P02", "txtIDProductoDestino", "R2P03", "ddlFactorConversion", "Divide", "txtCantidad", "6", "txtPrioridad", "2")
                Assert.Equal("Divide|6|2", DB.ObtienePrimerDato(ConsultaConversionR2))

                CatalogosBodegaTests.CambiaYBorra(DB, N, "ProductoConversion", "IDProductoDestino", "R2P03",
                    "ProductoConversion_ABC.aspx?IDBodega=1&amp;IDCompania=1&amp;IDProductoOrigen=R2P02&amp;IDProductoDestino=R2P03", "Producto R2 03",
                    ConsultaConversionR2, "Multiplica|12|3", "ddlFactorConversion", "Multiplica", "txtCantidad", "12", "txtPrioridad", "3")
            End Sub)
    End Sub

    ' PRD-09: a conversion already set for the warehouse, company and both products is refused: the
    ' page shows the error and the conversion keeps its quantity.
    <Fact>
    Public Sub ProductoConversionRepetidaRechazada()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaProductoConversionesR2, ProductoConversionesR2(),
            Sub(DB)
                Dim N As Navegador = CatalogosBodegaTests.DesdeElMenu("Productos de conversión", "ProductoConversion", UsuarioR2)
                CatalogosBodegaTests.SigueBoton(N, "cmdAlta")
                CatalogosBodegaTests.LlenaYAcepta(N, New String() {"txtIDBodega", "1", "txtIDProductoOrigen", "R2P01", "txtIDProductoDestino", "R2D01", "txtCantidad", "9", "txtPrioridad", "1"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("showErrorScript('Error'", N.Html)
                Assert.Equal("2", DB.ObtienePrimerDato("Select Cast(Cantidad As Int) From ProductoConversion Where IDCompania = 1 And IDBodega = 1 And IDProductoOrigen = 'R2P01' And IDProductoDestino = 'R2D01'"))
            End Sub)
    End Sub
End Class
