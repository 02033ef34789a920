Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of the product catalogues: outside product codes, product-to-product conversion,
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

    ' From the menu line Texto, Alta on the list Lista opens its _ABC page, where the fields Campos (id,
    ' value, ...) of a row whose key is taken are added: the page shows the error and Consulta still
    ' reads Guardado.
    Private Shared Sub RepetidoRechazado(ByVal DB As DBNew_Class, ByVal Texto As String, ByVal Lista As String, ByVal Consulta As String, ByVal Guardado As String, ByVal ParamArray Campos As String())
        Dim N As Navegador = DesdeElMenu(UsuarioR2, Texto, Lista)
        SigueBoton(N, "cmdAlta")
        LlenaYAcepta(N, Campos)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("showErrorScript('Error'", N.Html)
        Assert.Equal(Guardado, DB.ObtienePrimerDato(Consulta))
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

    ' From the menu, the outside product codes list searches the codes R2C, sorts by brand
    ' both ways and pages by ten; a code is added, edited and deleted through ConversionProducto_ABC.
    <Fact>
    Public Sub ConversionProductoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConversionesR2, ConversionesR2(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR2, "Conversión de productos", "ConversionProducto")
                BuscaOrdenaYPagina(N, "IDConversionProducto", "R2C", "Marca", "Marca R2 ")

                AltaDesdeLista(N, "ConversionProducto_ABC.aspx?IDCompania=0&IDConversionProducto=0", "txtIDConversionProducto", "R2X-1",
                    "txtIDProducto", "R2P03", "txtMarca", "Marca R2 Nueva")
                Assert.Equal("R2P03|Marca R2 Nueva", DB.ObtienePrimerDato("Select Concat(IDProducto, '|', Marca) From ConversionProducto Where IDCompania = 1 And IDConversionProducto = 'R2X-1'"))

                CambiaYBorra(DB, N, "ConversionProducto", "IDConversionProducto", "R2X", "ConversionProducto_ABC.aspx?IDCompania=1&amp;IDConversionProducto=R2X-1", "Marca R2 Nueva",
                    "Select Concat(IDProducto, '|', Marca) From ConversionProducto Where IDCompania = 1 And IDConversionProducto = 'R2X-1'", "R2P04|Marca R2 Cambiada",
                    "txtIDProducto", "R2P04", "txtMarca", "Marca R2 Cambiada")
            End Sub)
    End Sub

    ' A code already given to the company is refused: the page shows the error and the
    ' code keeps its product.
    <Fact>
    Public Sub ConversionProductoRepetidaRechazada()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaConversionesR2, ConversionesR2(),
            Sub(DB)
                RepetidoRechazado(DB, "Conversión de productos", "ConversionProducto", "Select IDProducto From ConversionProducto Where IDCompania = 1 And IDConversionProducto = 'R2C01'", "R2P01",
                    "txtIDConversionProducto", "R2C01", "txtIDProducto", "R2P05", "txtMarca", "Otra")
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

    ' From the menu, the product conversion list searches the origins R2P, sorts by origin
    ' name both ways and pages by ten; a conversion is added, edited and deleted through
    ' ProductoConversion_ABC.
    <Fact>
    Public Sub ProductoConversionListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaProductoConversionesR2, ProductoConversionesR2(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR2, "Productos de conversión", "ProductoConversion")
                BuscaOrdenaYPagina(N, "IDProductoOrigen", "R2P", "NombreProductoOrigen", "Producto R2 ")

                AltaDesdeLista(N, "ProductoConversion_ABC.aspx?IDBodega=0&IDCompania=0&IDProductoOrigen=0&IDProductoDestino=0",
                    "txtIDBodega", "1", "txtIDProductoOrigen", "R2P02", "txtIDProductoDestino", "R2P03", "ddlFactorConversion", "Divide", "txtCantidad", "6", "txtPrioridad", "2")
                Assert.Equal("Divide|6|2", DB.ObtienePrimerDato(ConsultaConversionR2))

                CambiaYBorra(DB, N, "ProductoConversion", "IDProductoDestino", "R2P03",
                    "ProductoConversion_ABC.aspx?IDBodega=1&amp;IDCompania=1&amp;IDProductoOrigen=R2P02&amp;IDProductoDestino=R2P03", "Producto R2 03",
                    ConsultaConversionR2, "Multiplica|12|3", "ddlFactorConversion", "Multiplica", "txtCantidad", "12", "txtPrioridad", "3")
            End Sub)
    End Sub

    ' A conversion already set for the warehouse, company and both products is refused: the
    ' page shows the error and the conversion keeps its quantity.
    <Fact>
    Public Sub ProductoConversionRepetidaRechazada()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaProductoConversionesR2, ProductoConversionesR2(),
            Sub(DB)
                RepetidoRechazado(DB, "Productos de conversión", "ProductoConversion", "Select Cast(Cantidad As Int) From ProductoConversion Where IDCompania = 1 And IDBodega = 1 And IDProductoOrigen = 'R2P01' And IDProductoDestino = 'R2D01'", "2",
                    "txtIDBodega", "1", "txtIDProductoOrigen", "R2P01", "txtIDProductoDestino", "R2D01", "txtCantidad", "9", "txtPrioridad", "1")
            End Sub)
    End Sub

    ' Destinations R2DS1 and R2DS2 (zone 8200) and the substitutes for destination R2DS1 of products
    ' R2P01 to R2P11 by product R2D01 (priority 1, 1 for 1, this year).
    Private Shared Function SustitutosR2() As String
        Dim Alta As String = ProductosR2() & " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'R2D01', 'Sustituto R2');" &
            " Insert Into Zona (IDZona, Nombre) Values (8200, 'Zona R2');" &
            " Insert Into Destino (IDDestino, IDTipoDestino, IDPrioridad, IDZona, Nombre) Values ('R2DS1', 1, 1, 8200, 'Destino R2 1'), ('R2DS2', 1, 1, 8200, 'Destino R2 2');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into ProductoSustituto (IDDestino, IDCompania, IDProductoBase, IDProductoSustituto, Prioridad, FactorSustitucionA, FactorSustitucionB, FechaInicio, FechaFin)" &
                " Values ('R2DS1', 1, 'R2P" & i.ToString("00") & "', 'R2D01', 1, 1, 1, '2026-01-01', '2026-12-31');"
        Next
        Return Alta
    End Function
    Private Const LimpiaSustitutosR2 As String = "Delete From ProductoSustituto Where IDDestino Like 'R2%'; Delete From Destino Where IDDestino Like 'R2%'; Delete From Zona Where IDZona = 8200; " & LimpiaProductosR2
    Private Const ConsultaSustitutoR2 As String = "Select Concat(Prioridad, '|', FactorSustitucionA, '|', FactorSustitucionB, '|', Convert(varchar(10), FechaFin, 120)) From ProductoSustituto" &
        " Where IDDestino = 'R2DS2' And IDCompania = 1 And IDProductoBase = 'R2P01' And IDProductoSustituto = 'R2P02'"

    ' From the menu, the substitute list searches the base products R2P, sorts by base product
    ' name both ways and pages by ten; a substitute is added, edited and deleted through
    ' ProductoSustituto_ABC.
    <Fact>
    Public Sub ProductoSustitutoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaSustitutosR2, SustitutosR2(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR2, "Productos sustitutos", "ProductoSustituto")
                BuscaOrdenaYPagina(N, "IDProductoBase", "R2P", "NombreProductoBase", "Producto R2 ")

                AltaDesdeLista(N, "ProductoSustituto_ABC.aspx?IDDestino=0&IDCompania=0&IDProductoBase=0&IDProductoSustituto=0",
                    "txtIDDestino", "R2DS2", "txtIDProductoBase", "R2P01", "txtIDProductoSustituto", "R2P02", "txtPrioridad", "2",
                    "txtFactorSustitucionA", "1", "txtFactorSustitucionB", "2", "txtFechaInicio", "01/02/2026", "txtFechaFin", "30/06/2026")
                Assert.Equal("2|1|2|2026-06-30", DB.ObtienePrimerDato(ConsultaSustitutoR2))

                CambiaYBorra(DB, N, "ProductoSustituto", "IDDestino", "R2DS2",
                    "ProductoSustituto_ABC.aspx?IDDestino=R2DS2&amp;IDCompania=1&amp;IDProductoBase=R2P01&amp;IDProductoSustituto=R2P02", "Producto R2 02",
                    ConsultaSustitutoR2, "3|2|3|2026-07-31", "txtPrioridad", "3", "txtFactorSustitucionA", "2", "txtFactorSustitucionB", "3", "txtFechaFin", "31/07/2026")
            End Sub)
    End Sub

    ' Alta en bloque adds the substitute for each destination ticked in the grid, in one
    ' transaction; with none ticked it asks for one and adds nothing.
    <Fact>
    Public Sub ProductoSustitutoAltaEnBloque()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaSustitutosR2, SustitutosR2(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR2, "Productos sustitutos", "ProductoSustituto")
                SigueBoton(N, "cmdAltaBloque")
                Assert.Equal("Catalogos/ProductoSustituto_ABCBloque.aspx?IDDestino=0&IDCompania=0&IDProductoBase=0&IDProductoSustituto=0", N.Pagina)
                Dim Campos As String() = {"txtIDProductoBase", "R2P05", "txtIDProductoSustituto", "R2P06", "txtPrioridad", "1",
                    "txtFactorSustitucionA", "1", "txtFactorSustitucionB", "1", "txtFechaInicio", "01/01/2026", "txtFechaFin", "31/12/2026"}
                LlenaYAcepta(N, Campos)
                Assert.Contains("Seleccionar al menos un destino", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From ProductoSustituto Where IDProductoBase = 'R2P05' And IDProductoSustituto = 'R2P06'"))

                N.Llena(N.Casilla("R2DS1"), "on").Llena(N.Casilla("R2DS2"), "on")
                LlenaYAcepta(N, Campos)
                Assert.Contains("Información agregada", N.Html)
                Assert.Equal("R2DS1,R2DS2,2", DB.ObtienePrimerDato("Select Concat(Min(IDDestino), ',', Max(IDDestino), ',', Count(*)) From ProductoSustituto Where IDCompania = 1 And IDProductoBase = 'R2P05' And IDProductoSustituto = 'R2P06'"))
            End Sub)
    End Sub

    ' The start date may not come after the end date: nothing is added.
    <Fact>
    Public Sub ProductoSustitutoFechasInvertidasRechazadas()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaSustitutosR2, SustitutosR2(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR2, "Productos sustitutos", "ProductoSustituto")
                SigueBoton(N, "cmdAlta")
                LlenaYAcepta(N, New String() {"txtIDDestino", "R2DS2", "txtIDProductoBase", "R2P01", "txtIDProductoSustituto", "R2P02", "txtPrioridad", "1",
                    "txtFactorSustitucionA", "1", "txtFactorSustitucionB", "1", "txtFechaInicio", "01/07/2026", "txtFechaFin", "30/06/2026"})
                Assert.Contains("La fecha de inicio debe ser menor o igual a la fecha fin", N.Html)
                Assert.Equal("", DB.ObtienePrimerDato(ConsultaSustitutoR2))
            End Sub)
    End Sub

    ' Rows 8201 to 8211 of a one-key catalogue: Tabla (Columnas) with the values Valores(i) gives.
    Private Shared Function FilasR2(ByVal Tabla As String, ByVal Columnas As String, ByVal Valores As Func(Of Integer, String)) As String
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= " Insert Into " & Tabla & " (" & Columnas & ") Values (" & (8200 + i) & ", " & Valores(i) & ");"
        Next
        Return Alta
    End Function

    ' Product types 8201 to 8211 "Tipo R2 nn" of class 1.
    Private Shared Function TiposR2() As String
        Return FilasR2("TipoProducto", "IDTipoProducto, IDClaseTipoProducto, Nombre", Function(i) "1, 'Tipo R2 " & i.ToString("00") & "'")
    End Function
    Private Const LimpiaTiposR2 As String = "Delete From TipoProducto Where IDTipoProducto Between 8200 And 8299"

    ' Expiry rules 8201 to 8211: re-analysis after 8201 to 8211 days, expiry after 9001 to 9011.
    Private Shared Function CaducidadesR2() As String
        Return FilasR2("Caducidad", "IDCaducidad, DiasReanalisis, DiasCaducidad", Function(i) (8200 + i) & ", " & (9000 + i))
    End Function
    Private Const LimpiaCaducidadesR2 As String = "Delete From Caducidad Where IDCaducidad Between 8200 And 8299"

    ' Packaging types 8201 to 8211 "Empaque R2 nn".
    Private Shared Function EmpaquesR2() As String
        Return FilasR2("TipoEmpaque", "IDTipoEmpaque, Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen", Function(i) "'Empaque R2 " & i.ToString("00") & "', 1, 10, 2, 2, 2, 8")
    End Function
    Private Const LimpiaEmpaquesR2 As String = "Delete From TipoEmpaque Where IDTipoEmpaque Between 8200 And 8299"

    ' From the menu, the product type list searches the types "Tipo R2", sorts by name both
    ' ways and pages by ten; a type is added, edited and deleted through TipoProducto_ABC.
    <Fact>
    Public Sub TipoProductoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaTiposR2, TiposR2(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR2, "Tipos de producto", "TipoProducto")
                BuscaOrdenaYPagina(N, "Nombre", "Tipo R2", "Nombre", "Tipo R2 ")

                AltaDesdeLista(N, "TipoProducto_ABC.aspx?IDTipoProducto=0", "txtID", "8220", "ddlClase", "1", "txtNombre", "Tipo R2 Nuevo")
                Assert.Equal("1|Tipo R2 Nuevo", DB.ObtienePrimerDato("Select Concat(IDClaseTipoProducto, '|', Nombre) From TipoProducto Where IDTipoProducto = 8220"))

                CambiaYBorra(DB, N, "TipoProducto", "IDTipoProducto", "8220", "TipoProducto_ABC.aspx?IDTipoProducto=8220", "Tipo R2 Nuevo",
                    "Select Nombre From TipoProducto Where IDTipoProducto = 8220", "Tipo R2 Cambiado", "txtNombre", "Tipo R2 Cambiado")
            End Sub)
    End Sub

    ' A type number already taken is refused: the page shows the error and the type keeps its name.
    <Fact>
    Public Sub TipoProductoRepetidoRechazado()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaTiposR2, TiposR2(),
            Sub(DB)
                RepetidoRechazado(DB, "Tipos de producto", "TipoProducto", "Select Nombre From TipoProducto Where IDTipoProducto = 8201", "Tipo R2 01",
                    "txtID", "8201", "ddlClase", "1", "txtNombre", "Otro")
            End Sub)
    End Sub

    ' From the menu, the expiry rule list searches the re-analysis days 82.., sorts by expiry
    ' days both ways and pages by ten; a rule is added, edited and deleted through Caducidad_ABC.
    <Fact>
    Public Sub CaducidadListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaCaducidadesR2, CaducidadesR2(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR2, "Caducidades", "Caducidad")
                BuscaOrdenaYPagina(N, "DiasReanalisis", "82", "DiasCaducidad", "90")

                AltaDesdeLista(N, "Caducidad_ABC.aspx?IDCaducidad=0", "txtID", "8220", "txtDiasReanalisis", "30", "txtDiasCaducidad", "365")
                Assert.Equal("30|365", DB.ObtienePrimerDato("Select Concat(DiasReanalisis, '|', DiasCaducidad) From Caducidad Where IDCaducidad = 8220"))

                CambiaYBorra(DB, N, "Caducidad", "IDCaducidad", "8220", "Caducidad_ABC.aspx?IDCaducidad=8220", "365",
                    "Select Concat(DiasReanalisis, '|', DiasCaducidad) From Caducidad Where IDCaducidad = 8220", "45|400", "txtDiasReanalisis", "45", "txtDiasCaducidad", "400")
            End Sub)
    End Sub

    ' A rule number already taken is refused: the page shows the error and the rule keeps its days.
    <Fact>
    Public Sub CaducidadRepetidaRechazada()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaCaducidadesR2, CaducidadesR2(),
            Sub(DB)
                RepetidoRechazado(DB, "Caducidades", "Caducidad", "Select DiasCaducidad From Caducidad Where IDCaducidad = 8201", "9001",
                    "txtID", "8201", "txtDiasReanalisis", "1", "txtDiasCaducidad", "2")
            End Sub)
    End Sub

    ' From the menu, the packaging type list searches the types "Empaque R2", sorts by name
    ' both ways and pages by ten; a type is added, edited and deleted through TipoEmpaque_ABC.
    <Fact>
    Public Sub TipoEmpaqueListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaEmpaquesR2, EmpaquesR2(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR2, "Tipos de empaque", "TipoEmpaque")
                BuscaOrdenaYPagina(N, "Nombre", "Empaque R2", "Nombre", "Empaque R2 ")

                AltaDesdeLista(N, "TipoEmpaque_ABC.aspx?IDTipoEmpaque=0", "txtID", "8220", "txtNombre", "Empaque R2 Nuevo", "txtTolerancia", "0.5",
                    "txtPeso", "12", "txtLargo", "3", "txtAncho", "2", "txtAlto", "1", "txtVolumen", "6")
                Dim Consulta As String = "Select Concat(Nombre, '|', Tolerancia, '|', Peso, '|', Largo, '|', Ancho, '|', Alto, '|', Volumen) From TipoEmpaque Where IDTipoEmpaque = 8220"
                Assert.Equal("Empaque R2 Nuevo|0.5|12|3|2|1|6", DB.ObtienePrimerDato(Consulta))

                CambiaYBorra(DB, N, "TipoEmpaque", "IDTipoEmpaque", "8220", "TipoEmpaque_ABC.aspx?IDTipoEmpaque=8220", "Empaque R2 Nuevo",
                    Consulta, "Empaque R2 Cambiado|0.5|15|3|2|1|6", "txtNombre", "Empaque R2 Cambiado", "txtPeso", "15")
            End Sub)
    End Sub

    ' A packaging type number already taken is refused: the page shows the error and the type keeps its name.
    <Fact>
    Public Sub TipoEmpaqueRepetidoRechazado()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaEmpaquesR2, EmpaquesR2(),
            Sub(DB)
                RepetidoRechazado(DB, "Tipos de empaque", "TipoEmpaque", "Select Nombre From TipoEmpaque Where IDTipoEmpaque = 8201", "Empaque R2 01",
                    "txtID", "8201", "txtNombre", "Otro", "txtTolerancia", "1", "txtPeso", "1", "txtLargo", "1", "txtAncho", "1", "txtAlto", "1", "txtVolumen", "1")
            End Sub)
    End Sub
End Class
