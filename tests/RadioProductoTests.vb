Imports Xunit

' RF product utilities and inquiries: the RF user V8RF signs in at ra_Index2, reaches the
' job by option numbers of its submenu and runs it form by form on the pallet fixture of warehouse 3800
' (DatosMovimiento.Tarima, prefix V8: pallet V8T1 of 6 of V8P1 at location 3800).
Public Class RadioProductoTests
    Inherits PruebaEnSitio

    Private Const Entrada As String = "/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx"
    Private Const Usuario As String = "V8RF"

    ' Runs Prueba on the pallet fixture (and the rows of Mas) with the RF user V8RF (a copy of OPERADOR)
    ' working in warehouse 3800, all removed again (Quita, then the fixture) however it ends.
    Private Shared Sub ConTarima(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of LORSANIX.DBNew_Class))
        DatosPrueba.Corre(Usuario, Quita & DatosMovimiento.BorraTarima(3800, "V8", Nothing),
            DatosMovimiento.Tarima(3800, "V8", Nothing) & " Update UsuarioBodegaCompania Set IDBodega = 3800 Where IDUsuario = 'V8RF';" &
            " Update PermisoBodega Set IDBodega = 3800 Where IDUsuario = 'V8RF';" & Mas, Prueba, "OPERADOR")
    End Sub

    ' The RF user, signed out, signs in at ra_Index2 and follows the option numbers given, each into the
    ' menu form named (e.g. "8", "Inventario", "3": main option 8, then option 3 of frmMenuInventario).
    Private Shared Function DesdeMenu(ByVal Opcion As String, ByVal Menu As String, ByVal Subopcion As String) As Navegador
        Call New LORSANIX.Usuario_Class().LogOut(Usuario)
        Dim N As New Navegador("")
        N.Abre(Entrada)
        N.Llena(N.Nombre("txtIDUsuario"), Usuario).Llena(N.Nombre("txtPassword"), "Lorsanix2024").Clic(N.Nombre("cmdAceptaDatos"))
        Assert.Equal(Usuario, N.Usuario)
        N.Teclea("txtOpcionMenuPrincipal", Opcion, "cmdAceptaOpcionMain")
        Return N.Teclea("txtOpcionMenu" & Menu, Subopcion, "cmdAceptaOpcion" & Menu)
    End Function

    ' An inquiry of the Consultas menu (main menu 2, Movimientos Internos 1, then option Opcion).
    Private Shared Function Consulta(ByVal Opcion As String) As Navegador
        Return DesdeMenu("2", "MovInterno", "1").Teclea("txtOpcionMenuConsulta", Opcion, "cmdAceptaOpcionConsulta")
    End Function

    ' The page shows Texto (the whole page text in the failure).
    Private Shared Sub Muestra(ByVal N As Navegador, ByVal Texto As String)
        Assert.True(N.Texto.Contains(Texto), N.Pagina & ": " & N.Texto & N.ErrorServidor)
    End Sub

    ' Consulta de existencias (Consultas 1, ra_ConsultaProducto): the product's stock in the
    ' warehouse; Aceptar asks for another product.
    <Fact>
    Public Sub ConsultaProductoMuestraSuInventario()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB)
                              Dim N As Navegador = Consulta("1")
                              Assert.Equal("Radio/Consultas/ra_ConsultaProducto.aspx", N.Pagina)
                              N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                              Muestra(N, "Producto V8")
                              Muestra(N, "6")
                              N.Clic(N.Nombre("cmdAceptar"))
                              Sale(N, "cmdCancelaProducto")
                          End Sub)
    End Sub
    ' A user with two warehouses who opens Consulta de existencias sees the warehouse error, not the menu.
    <Fact>
    Public Sub ConsultaProductoMuestraElErrorDeBodega()
        If EnOtroDominio() Then Return
        ConTarima(" Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('V8RF', 1, 1, 'NO');", "",
                  Sub(DB) Muestra(Consulta("1"), "el usuario contiene más de una bodega"))
    End Sub
    ' Pallets de una ubicación (Consultas 3, ra_ConsultaUbicacionPallet): the location's pallets
    ' with their count and pieces; Aceptar asks for another location.
    <Fact>
    Public Sub ConsultaUbicacionPalletMuestraSusPallets()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB)
                              Dim N As Navegador = Consulta("3")
                              Assert.Equal("Radio/Consultas/ra_ConsultaUbicacionPallet.aspx", N.Pagina)
                              N.Teclea("txtUbicacionID", "3800", "cmdAceptaUbicacion")
                              Muestra(N, "V8T1")
                              Muestra(N, "Registros: 1")
                              Muestra(N, "Cant Total: 6")
                              N.Clic(N.Nombre("cmdAceptar"))
                              Assert.Contains(N.Nombre("txtUbicacionID"), N.Html)
                          End Sub)
    End Sub

    ' Datos del pallet (Consultas 4, ra_ConsultaPallet): product, quantity, document and location
    ' of the pallet; Aceptar asks for another pallet.
    <Fact>
    Public Sub ConsultaPalletMuestraSusDatos()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB)
                              Dim N As Navegador = Consulta("4")
                              Assert.Equal("Radio/Consultas/ra_ConsultaPallet.aspx", N.Pagina)
                              N.Teclea("txtIDConjunto", "V8T1", "cmdAceptaConjunto")
                              Muestra(N, "Producto V8")
                              Muestra(N, "V8DI1")
                              Muestra(N, "V8-P1-01")
                              N.Clic(N.Nombre("cmdAceptar"))
                              Assert.Contains(N.Nombre("txtIDConjunto"), N.Html)
                          End Sub)
    End Sub
    ' Ubicaciones del producto (Consultas 5, ra_ConsultaProductoUbicacion): the locations that hold
    ' the product; Aceptar asks for another product.
    <Fact>
    Public Sub ConsultaProductoUbicacionMuestraSusUbicaciones()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB)
                              Dim N As Navegador = Consulta("5")
                              Assert.Equal("Radio/Consultas/ra_ConsultaProductoUbicacion.aspx", N.Pagina)
                              N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                              Muestra(N, "3800")
                              N.Clic(N.Nombre("cmdAceptaUbicacion"))
                              Assert.Contains(N.Nombre("txtProductoID"), N.Html)
                          End Sub)
    End Sub

    ' Contenedores de una ubicación (Consultas 6, ra_ConsultaUbicacionContenedor): the location's
    ' containers; choosing one shows its pallets, Aceptar goes back to the containers, then to the location.
    <Fact>
    Public Sub ConsultaUbicacionContenedorMuestraSusPallets()
        If EnOtroDominio() Then Return
        ConTarima(" Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('V8K1', 3800, 1, 1, 'Contenedor V8');" &
                  " Update Conjunto Set IDContenedor = 'V8K1' Where IDConjunto = 'V8T1';", " Delete From Contenedor Where IDContenedor = 'V8K1';",
                  Sub(DB)
                      Dim N As Navegador = Consulta("6")
                      Assert.Equal("Radio/Consultas/ra_ConsultaUbicacionContenedor.aspx", N.Pagina)
                      N.Teclea("txtUbicacionID", "3800", "cmdAceptaUbicacion")
                      Muestra(N, "V8K1")
                      Muestra(N, "Contenedores : 1")
                      N.Clic(N.Nombre("olContenedores"), "c0:Seleccionar")
                      Assert.Equal("", N.ErrorServidor)
                      Muestra(N, "V8T1")
                      Muestra(N, "Conjuntos : 1")
                      N.Clic(N.Nombre("cmdAceptarConjunto"))
                      Muestra(N, "V8K1")
                      N.Clic(N.Nombre("cmdAceptar"))
                      Assert.Contains(N.Nombre("txtUbicacionID"), N.Html)
                  End Sub)
    End Sub
    ' Accepts the message shown (frmError) and checks that the form asks for field Campo again.
    Private Shared Sub AceptaYPide(ByVal N As Navegador, ByVal Campo As String)
        N.Clic(N.Nombre("cmdErrorAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(N.Nombre(Campo), N.Html)
    End Sub

    ' Leaves an inquiry with its command Cancelar, back to the Consultas menu with no process pending.
    Private Shared Sub Sale(ByVal N As Navegador, ByVal Cancelar As String)
        N.Clic(N.Nombre(Cancelar))
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Radio/ra_Index.aspx?SubMenu=Consulta", N.Pagina)
        Assert.Contains(N.Nombre("txtOpcionMenuConsulta"), N.Html)
    End Sub

    ' The inquiries refuse a missing or unknown product, a missing or non-numeric location,
    ' an unknown location and an unknown pallet, each with its message, and ask for it again; the
    ' location inquiries (Consultas 3 and 6) refuse a number too long for a location the same way.
    <Fact>
    Public Sub ConsultasRechazanDatosFaltantesODesconocidos()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB)
                              Dim N As Navegador = Consulta("1")
                              Muestra(N.Teclea("txtProductoID", "", "cmdAceptaProducto"), "Falta el producto")
                              AceptaYPide(N, "txtProductoID")
                              Muestra(N.Teclea("txtProductoID", "V8NO", "cmdAceptaProducto"), "El producto es incorrecto o no contiene inventario en la bodega")
                              AceptaYPide(N, "txtProductoID")
                              Sale(N, "cmdCancelaProducto")
                              N = Consulta("3")
                              Muestra(N.Teclea("txtUbicacionID", "", "cmdAceptaUbicacion"), "Falta la ubicación")
                              AceptaYPide(N, "txtUbicacionID")
                              Muestra(N.Teclea("txtUbicacionID", "V8", "cmdAceptaUbicacion"), "La ubicación debe ser un valor numérico")
                              AceptaYPide(N, "txtUbicacionID")
                              Muestra(N.Teclea("txtUbicacionID", "3899", "cmdAceptaUbicacion"), "Falta información en la entidad Ubicacion")
                              AceptaYPide(N, "txtUbicacionID")
                              Muestra(N.Teclea("txtUbicacionID", "38000000000000000000", "cmdAceptaUbicacion"), "La ubicación debe ser un valor numérico")
                              AceptaYPide(N, "txtUbicacionID")
                              Sale(N, "cmdCancelaUbicacion")
                              N = Consulta("4")
                              Muestra(N.Teclea("txtIDConjunto", "V8NO", "cmdAceptaConjunto"), "No existe ningún pallet o contenedor con la información indicada")
                              AceptaYPide(N, "txtIDConjunto")
                              Sale(N, "cmdCancelaConjunto")
                              N = Consulta("6")
                              Muestra(N.Teclea("txtUbicacionID", "38000000000000000000", "cmdAceptaUbicacion"), "La ubicación debe ser un valor numérico")
                              AceptaYPide(N, "txtUbicacionID")
                              Sale(N, "cmdCancelaUbicacion")
                          End Sub)
    End Sub
    ' The label template 3800 (product label, type 6) set for V8P1 in warehouse 3800.
    Private Const EtiquetaV8 As String = " Insert Into ConfiguracionProducto (IDBodega, IDCompania, IDProducto, IDEtiqueta) Values (3800, 1, 'V8P1', 3800);"
    Private Const BorraEtiquetaV8 As String = " Delete From ConfiguracionProducto Where IDBodega = 3800;"

    ' Etiquetas de producto (Inventario 6, ra_EtiquetaProducto): the product found by its name
    ' (BuscaProducto, list, Seleccionar) and 2 labels asked for leave the labels in the spool folder; the
    ' message's Aceptar asks for another product and Cancelar goes back to the Inventario menu.
    <Fact>
    Public Sub EtiquetaProductoBuscaElProductoEImprime()
        If EnOtroDominio() Then Return
        Dim Ruta As String = System.Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta")
        For Each Archivo As String In System.IO.Directory.GetFiles(Ruta, "V8RF*") : System.IO.File.Delete(Archivo) : Next
        ConTarima(DatosMovimiento.Plantilla(3800, 6, "IDProducto", "^FD", "NombreProducto", "^FN") & EtiquetaV8, BorraEtiquetaV8,
                  Sub(DB)
                      Dim N As Navegador = DesdeMenu("8", "Inventario", "6")
                      Assert.Equal("Radio/Utilerias/ra_EtiquetaProducto.aspx", N.Pagina)
                      N.Clic(N.Nombre("cmdBuscaProducto"))
                      N.Teclea("txtNombreProducto", "Producto V8", "cmdAceptaBuscaProducto")
                      N.Clic(N.Nombre("olProductosVista"), "c0:Seleccionar")
                      Muestra(N, "Producto V8")
                      N.Teclea("txtEtiquetas", "2", "cmdAceptaEtiquetas")
                      Muestra(N, "Impresion de etiqueta terminada con exito del producto V8P1")
                      Dim Archivos As String() = System.IO.Directory.GetFiles(Ruta, "V8RF*")
                      Assert.Equal(1, Archivos.Length)
                      Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(System.IO.File.ReadAllText(Archivos(0)), "\^FDV8P1\r\n\^FNProducto V8\r\n").Count)
                      N.Clic(N.Nombre("cmdErrorAceptar"))
                      N.Clic(N.Nombre("cmdCancelaProducto"))
                      Assert.Equal("Radio/ra_Index.aspx?SubMenu=Inventario", N.Pagina)
                      Assert.Contains(N.Nombre("txtOpcionMenuInventario"), N.Html)
                  End Sub)
        For Each Archivo As String In System.IO.Directory.GetFiles(Ruta, "V8RF*") : System.IO.File.Delete(Archivo) : Next
    End Sub

    ' A product name with no match (Cancelar there goes back to the product), an unknown product and a missing, non-numeric or zero number of
    ' labels are refused with their messages, and the form asks again.
    <Fact>
    Public Sub EtiquetaProductoRechazaProductoOCantidadErroneos()
        If EnOtroDominio() Then Return
        ConTarima(EtiquetaV8, BorraEtiquetaV8,
                  Sub(DB)
                      Dim N As Navegador = DesdeMenu("8", "Inventario", "6")
                      N.Clic(N.Nombre("cmdBuscaProducto"))
                      Muestra(N.Teclea("txtNombreProducto", "V8 Ninguno", "cmdAceptaBuscaProducto"), "No existen productos con el nombre indicado")
                      AceptaYPide(N, "txtNombreProducto")
                      N.Clic(N.Nombre("cmdCancelaBuscaProducto"))
                      Muestra(N.Teclea("txtProductoID", "V8NO", "cmdAceptaProducto"), "El producto indicado no esta definido en el sistema")
                      AceptaYPide(N, "txtProductoID")
                      N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      Muestra(N.Teclea("txtEtiquetas", "", "cmdAceptaEtiquetas"), "Falta numero etiquetas")
                      AceptaYPide(N, "txtEtiquetas")
                      Muestra(N.Teclea("txtEtiquetas", "dos", "cmdAceptaEtiquetas"), "Numero de etiquetas debe ser un valor numerico")
                      AceptaYPide(N, "txtEtiquetas")
                      Muestra(N.Teclea("txtEtiquetas", "0", "cmdAceptaEtiquetas"), "Numero de etiquetas del producto debe ser mayor a cero")
                      AceptaYPide(N, "txtEtiquetas")
                  End Sub)
    End Sub
    ' Códigos del producto (Inventario 4, ra_CodigoProducto): the bar codes captured for the product
    ' are saved on it, then VistaProducto shows them; Cancelar goes back to the Inventario menu.
    <Fact>
    Public Sub CodigoProductoGuardaSusCodigos()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB)
                              Dim N As Navegador = DesdeMenu("8", "Inventario", "4")
                              Assert.Equal("Radio/Utilerias/ra_CodigoProducto.aspx", N.Pagina)
                              N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                              Muestra(N, "Producto: V8P1")
                              N.Llena(N.Nombre("txtEAN13"), "7501000038001").Llena(N.Nombre("txtDUN14"), "17501000038008")
                              N.Teclea("txtUPC128", "V8UPC128", "cmdAceptaCodigoProducto")
                              Assert.Equal("7501000038001|17501000038008|V8UPC128", DB.ObtienePrimerDato("Select Concat(EAN13, '|', DUN14, '|', UPC128) From Producto Where IDCompania = 1 And IDProducto = 'V8P1'"))
                              N.Teclea("txtProductoID", "V8P1", "cmdVistaProducto")
                              Muestra(N, "7501000038001")
                              Muestra(N, "17501000038008")
                              Muestra(N, "V8UPC128")
                              N.Clic(N.Nombre("cmdAceptaConsultaProducto"))
                              N.Clic(N.Nombre("cmdCancelaProducto"))
                              Assert.Equal("Radio/ra_Index.aspx?SubMenu=Inventario", N.Pagina)
                          End Sub)
    End Sub

    ' The product found by its name; an unknown product and a non-numeric EAN13 or DUN14 are
    ' refused and leave the product's codes as they were.
    <Fact>
    Public Sub CodigoProductoRechazaCodigosNoNumericos()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB)
                              Dim N As Navegador = DesdeMenu("8", "Inventario", "4")
                              Muestra(N.Teclea("txtProductoID", "V8NO", "cmdAceptaProducto"), "El producto indicado no esta definido en el sistema")
                              AceptaYPide(N, "txtProductoID")
                              N.Clic(N.Nombre("cmdBuscaProducto"))
                              N.Teclea("txtNombreProducto", "Producto V8", "cmdAceptaBuscaProducto")
                              N.Clic(N.Nombre("olProductosVista"), "c0:Seleccionar")
                              Muestra(N, "Producto: V8P1")
                              Muestra(N.Teclea("txtEAN13", "75A", "cmdAceptaCodigoProducto"), "El EAN13 debe ser un valor numerico")
                              AceptaYPide(N, "txtEAN13")
                              Muestra(N.Teclea("txtDUN14", "17B", "cmdAceptaCodigoProducto"), "El DUN14 debe ser un valor numerico")
                              AceptaYPide(N, "txtDUN14")
                              Assert.Equal("", DB.ObtienePrimerDato("Select Concat(IfNull(EAN13, ''), IfNull(DUN14, '')) From Producto Where IDCompania = 1 And IDProducto = 'V8P1'"))
                          End Sub)
    End Sub
    ' The fixture's location 3800 made a fixed picking location (IDUsoUbicacion 2, SurtidoFijo).
    Private Const SurtidoFijo As String = " Update Ubicacion Set IDUsoUbicacion = 2 Where IDBodega = 3800;"
    Private Const BorraPasilloSurtido As String = " Delete From PasilloSurtido Where IDBodega = 3800;"

    ' Pasillo de surtido (Inventario 3, ra_PasilloSurtido): the product assigned to the fixed picking
    ' location with its minimum, reorder point and priority; VistaProducto lists it, Eliminar removes it
    ' again; Cancelar goes back to the location, then to the Inventario menu.
    <Fact>
    Public Sub PasilloSurtidoAsignaYEliminaElProducto()
        If EnOtroDominio() Then Return
        ConTarima(SurtidoFijo, BorraPasilloSurtido,
                  Sub(DB)
                      Dim N As Navegador = DesdeMenu("8", "Inventario", "3")
                      Assert.Equal("Radio/Utilerias/ra_PasilloSurtido.aspx", N.Pagina)
                      N.Teclea("txtUbicacionID", "3800", "cmdAceptaUbicacion")
                      N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      Muestra(N, "Producto: V8P1")
                      N.Llena(N.Nombre("txtMinimo"), "2").Llena(N.Nombre("txtReordenar"), "4")
                      N.Teclea("txtPrioridad", "1", "cmdAceptaPasilloSurtido")
                      Assert.Equal("1|V8P1|2|4|1", DB.ObtienePrimerDato("Select Concat(IDCompania, '|', IDProducto, '|', Minimo, '|', Reordenar, '|', Prioridad) From PasilloSurtido Where IDBodega = 3800 And IDUbicacion = 3800"))
                      Assert.Contains(N.Nombre("txtProductoID"), N.Html)
                      N.Clic(N.Nombre("cmdVistaProducto"))
                      Assert.Equal("", N.ErrorServidor)
                      Muestra(N, "V8P1")
                      N.Clic(N.Nombre("olProductos"), "c0:Eliminar")
                      Muestra(N, "Mínimo: 2")
                      N.Clic(N.Nombre("cmdAceptaEliminaPasilloSurtido"))
                      Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From PasilloSurtido Where IDBodega = 3800"))
                      N.Clic(N.Nombre("cmdCancelaProducto"))
                      N.Clic(N.Nombre("cmdCancelaUbicacion"))
                      Assert.Equal("Radio/ra_Index.aspx?SubMenu=Inventario", N.Pagina)
                  End Sub)
    End Sub
    ' A location not for fixed picking, a missing product and a minimum, reorder point or priority
    ' that is not a positive number are refused with their messages, and nothing is assigned.
    <Fact>
    Public Sub PasilloSurtidoRechazaUbicacionYValoresErroneos()
        If EnOtroDominio() Then Return
        ConTarima("", BorraPasilloSurtido,
                  Sub(DB)
                      Dim N As Navegador = DesdeMenu("8", "Inventario", "3")
                      Muestra(N.Teclea("txtUbicacionID", "3800", "cmdAceptaUbicacion"), "La ubicacion debe ser de pasillo de surtido")
                      AceptaYPide(N, "txtUbicacionID")
                      DB.EjecutaQuery(SurtidoFijo)
                      N.Teclea("txtUbicacionID", "3800", "cmdAceptaUbicacion")
                      Muestra(N.Teclea("txtProductoID", "", "cmdAceptaProducto"), "Falta el producto")
                      AceptaYPide(N, "txtProductoID")
                      N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      Muestra(N.Teclea("txtMinimo", "0", "cmdAceptaPasilloSurtido"), "El minimo del producto debe ser mayor a cero")
                      AceptaYPide(N, "txtMinimo")
                      N.Llena(N.Nombre("txtMinimo"), "2")
                      Muestra(N.Teclea("txtReordenar", "x", "cmdAceptaPasilloSurtido"), "El reorden debe ser un valor numerico")
                      AceptaYPide(N, "txtReordenar")
                      N.Llena(N.Nombre("txtMinimo"), "2").Llena(N.Nombre("txtReordenar"), "4")
                      Muestra(N.Teclea("txtPrioridad", "", "cmdAceptaPasilloSurtido"), "Falta la prioridad")
                      Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From PasilloSurtido Where IDBodega = 3800"))
                  End Sub)
    End Sub
    Private Const BorraArmado As String = " Delete From ArmadoOrigen Where IDArmado In (Select IDArmado From Armado Where IDProducto = 'V8P1'); Delete From Armado Where IDProducto = 'V8P1';"

    ' Armado del producto (Inventario 5, ra_Armado): the pallet build captured for the product (boxes
    ' a pallet, units a box, layers) is saved; the product again lists its builds, and Origen ties the
    ' build to the supplier.
    <Fact>
    Public Sub ArmadoGuardaElArmadoYSuOrigen()
        If EnOtroDominio() Then Return
        ConTarima(" Insert Into Zona (IDZona, Nombre) Values (3800, 'Zona V8'); Update Origen Set IDTipoOrigen = 1, IDPrioridad = 1, IDZona = 3800 Where IDOrigen = 'V8O';",
                  BorraArmado & " Delete From Zona Where IDZona = 3800;",
                  Sub(DB)
                      Dim N As Navegador = DesdeMenu("8", "Inventario", "5")
                      Assert.Equal("Radio/Utilerias/ra_Armado.aspx", N.Pagina)
                      N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      Muestra(N, "Producto V8")
                      Armado(N, "4", "5", "2")
                      Assert.Equal("4|5|2", DB.ObtienePrimerDato("Select Concat(CajaXConjunto, '|', UnidadXCaja, '|', CamaConjunto) From Armado Where IDCompania = 1 And IDProducto = 'V8P1'"))
                      N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      Muestra(N, "V8P1")
                      N.Clic(N.Nombre("olArmados"), "c0:Origen")
                      Assert.Equal("", N.ErrorServidor)
                      N.Teclea("txtOrigenID", "V8O", "cmdAceptaOrigen")
                      Muestra(N, "Proveedor V8")
                      N.Clic(N.Nombre("cmdAceptaArmadoOrigen"))
                      Assert.Equal("", N.ErrorServidor)
                      Assert.Equal("V8O", DB.ObtienePrimerDato("Select AO.IDOrigen From ArmadoOrigen AO Inner Join Armado A On A.IDArmado = AO.IDArmado Where A.IDProducto = 'V8P1'"))
                      Assert.Contains(N.Nombre("txtProductoID"), N.Html)
                  End Sub)
    End Sub
    ' Fills the pallet build form (boxes a pallet, units a box, layers) and accepts it.
    Private Shared Function Armado(ByVal N As Navegador, ByVal Cajas As String, ByVal Unidades As String, ByVal Camas As String) As Navegador
        N.Llena(N.Nombre("txtCajaxPallet"), Cajas).Llena(N.Nombre("txtUnidadxCaja"), Unidades)
        Return N.Teclea("txtCamaPallet", Camas, "cmdAceptaArmado")
    End Function

    ' An unknown product, a zero or non-numeric value and a build the product already has are
    ' refused with their messages; only the first good build is saved.
    <Fact>
    Public Sub ArmadoRechazaValoresErroneosYRepetidos()
        If EnOtroDominio() Then Return
        ConTarima("", BorraArmado,
                  Sub(DB)
                      Dim N As Navegador = DesdeMenu("8", "Inventario", "5")
                      Muestra(N.Teclea("txtProductoID", "V8NO", "cmdAceptaProducto"), "El producto indicado no esta definido en el sistema")
                      AceptaYPide(N, "txtProductoID")
                      N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      Muestra(Armado(N, "0", "5", "2"), "CajaxPallet del producto debe ser mayor a cero")
                      AceptaYPide(N, "txtCajaxPallet")
                      Muestra(Armado(N, "4", "x", "2"), "UnidadxCaja debe ser un valor numerico")
                      AceptaYPide(N, "txtUnidadxCaja")
                      Armado(N, "4", "5", "2")
                      N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      N.Clic(N.Nombre("olArmados"), "c0:Agregar")
                      Muestra(Armado(N, "4", "5", "2"), "No se puede agregar el armado porque ya existe para el producto V8P1")
                      Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From Armado Where IDProducto = 'V8P1'"))
                  End Sub)
    End Sub

    ' A build opened with Modificar and accepted unchanged is saved, not refused as repeated.
    <Fact>
    Public Sub ArmadoModificadoSinCambiosSeGuarda()
        If EnOtroDominio() Then Return
        ConTarima("", BorraArmado,
                  Sub(DB)
                      Dim N As Navegador = DesdeMenu("8", "Inventario", "5")
                      Armado(N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto"), "4", "5", "2")
                      N.Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      N.Clic(N.Nombre("olArmados"), "c0:Modificar")
                      Armado(N, "4", "5", "2")
                      Assert.DoesNotContain("No se puede agregar el armado", N.Html)
                      Assert.Contains(N.Nombre("txtProductoID"), N.Html)
                      Assert.Equal("4|5|2", DB.ObtienePrimerDato("Select Concat(CajaXConjunto, '|', UnidadXCaja, '|', CamaConjunto) From Armado Where IDCompania = 1 And IDProducto = 'V8P1'"))
                  End Sub)
    End Sub
    ' Of two builds that differ only in layers, Eliminar on the second deletes that one.
    <Fact>
    Public Sub ArmadoEliminaElDeLasCamasElegidas()
        If EnOtroDominio() Then Return
        ConTarima(" Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (3801, 1, 'V8P1', 4, 5, 2), (3802, 1, 'V8P1', 4, 5, 3);", BorraArmado,
                  Sub(DB)
                      Dim N As Navegador = DesdeMenu("8", "Inventario", "5").Teclea("txtProductoID", "V8P1", "cmdAceptaProducto")
                      N.Clic(N.Nombre("olArmados"), "c1:Eliminar")
                      N.Clic(N.Nombre("cmdAceptaEliminaArmado"))
                      Assert.Equal("3801|2", DB.ObtienePrimerDato("Select Concat(IDArmado, '|', CamaConjunto) From Armado Where IDProducto = 'V8P1'"))
                  End Sub)
    End Sub
    ' Consulta de etiqueta maestra (Carga 4, ra_ConsultaEtiquetaMtra): the master label V8EM1 picked
    ' for shipment V8EMB (DatosSalida.Embarque at dock 3850) shows its warehouse, company, dock and state;
    ' Regresar asks for another label; an unknown label is refused; the page opened again after a label
    ' was shown asks for a label; Cancelar goes back to the Carga menu.
    <Fact>
    Public Sub ConsultaEtiquetaMaestraMuestraSuEstado()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, DatosSalida.BorraEmbarque("V8", 3850, "V8SUP"),
            DatosSalida.Embarque("V8", 3850, "V8SUP") & ";" & DatosSalida.Surtida("V8", 3850, 1, "10:00", 10, "V8C1"),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("5", "CargaCamion", "4")
                Assert.Equal("Radio/Carga/ra_ConsultaEtiquetaMtra.aspx", N.Pagina)
                N.Teclea("txtEtiquetaM", "V8EM1", "cmdAceptaEtiquetaM")
                Muestra(N, "3850")
                Muestra(N, "Por cargarse")
                N.Clic(N.Nombre("cmdRegresar"))
                Muestra(N.Teclea("txtEtiquetaM", "V8EMNO", "cmdAceptaEtiquetaM"), "V8EMNO")
                AceptaYPide(N, "txtEtiquetaM")
                Muestra(N.Teclea("txtEtiquetaM", "V8EM1", "cmdAceptaEtiquetaM"), "Por cargarse")
                N.Abre("/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaMtra.aspx")
                Assert.Contains(N.Nombre("txtEtiquetaM"), N.Html)
                N.Clic(N.Nombre("cmdCancelaEtiquetaM"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Carga", N.Pagina)
            End Sub, "OPERADOR")
    End Sub
End Class
