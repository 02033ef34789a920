Imports Xunit

' RF quality, pallet and inventory jobs, reached as the hand-held reaches them: the RF
' user V7RF (a copy of OPERADOR) signs in at ra_Index2 and picks the job by option numbers from
' ra_Index's menus. The pallet is the fixture's (DatosMovimiento: warehouse 3700, pallet V7T1 of 6
' pieces of product V7P1 at location 3700).
Public Class RadioInventarioTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "V7RF"
    Private Const Entrada As String = "/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx"

    ' V7RF made afresh (signed out: OPERADOR's state may say signed in) and signed in at ra_Index2 (with
    ' Bodega, its one warehouse is moved there; Cambio, SQL run on its rows before it signs in).
    Private Shared Function FirmaRF(Optional ByVal Bodega As Integer = 0, Optional ByVal Cambio As String = "") As Navegador
        DatosPrueba.CreaUsuario(Usuario, "OPERADOR")
        Call New Usuario_Class().LogOut(Usuario)
        If Bodega <> 0 Then
            Cambio = "Update UsuarioBodegaCompania Set IDBodega = " & Bodega & " Where IDUsuario = '" & Usuario & "';" &
                " Update PermisoBodega Set IDBodega = " & Bodega & " Where IDUsuario = '" & Usuario & "';" & Cambio
        End If
        If Cambio <> "" Then Call New DBNew_Class().EjecutaQuery(Cambio)
        Dim N As New Navegador("")
        N.Abre(Entrada)
        N.Llena(N.Nombre("txtIDUsuario"), LCase(Usuario)).Llena(N.Nombre("txtPassword"), "Lorsanix2024")
        N.Clic(N.Nombre("cmdAceptaDatos"))
        Assert.True(N.Pagina = "Radio/ra_Index.aspx", N.Texto)
        Return N
    End Function

    ' The pallet fixture with the rows of Mas (Quita removes them), V7RF signed in (FirmaRF with Bodega
    ' and Cambio), and V7RF removed however it ends.
    Private Shared Sub Corre(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of DBNew_Class, Navegador), Optional ByVal Bodega As Integer = 0, Optional ByVal Cambio As String = "")
        Try
            DatosMovimiento.ConTarima(3700, "V7", Nothing, Mas, Quita, Prueba, Function() FirmaRF(Bodega, Cambio))
        Finally
            DatosPrueba.BorraUsuario(Usuario)
        End Try
    End Sub

    ' From ra_Index's main menu, option Principal, then option Numero of its submenu Menu (the name of
    ' its text box and button: txtOpcionMenu<Menu>, cmdAceptaOpcion<Menu>).
    Private Shared Function Opcion(ByVal N As Navegador, ByVal Principal As String, ByVal Menu As String, ByVal Numero As String) As Navegador
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Principal).Clic(N.Nombre("cmdAceptaOpcionMain"))
        N.Llena(N.Nombre("txtOpcionMenu" & Menu), Numero).Clic(N.Nombre("cmdAceptaOpcion" & Menu))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Accepting the page's message (ra_ControlPallet, ra_ControlCalidad) asks for the next pallet.
    Private Shared Sub PideOtroPallet(ByVal N As Navegador)
        N.Clic("cmdAceptarMensaje")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("txtConjunto", N.Html)
        Assert.Equal("frmSolicitaConjunto", Variable("FormaActual"))
    End Sub

    Private Shared Function Variable(ByVal Nombre As String) As String
        Return New VariablesRF_Class().ObtieneValor(Usuario, Nombre)
    End Function

    ' Pallet control (movements menu 2, option 4): pallet V7T1 takes a new expiry date, and
    ' accepting the message asks for the next pallet.
    <Fact>
    Public Sub ControlPalletCambiaLaFechaDeCaducidad()
        If EnOtroDominio() Then Return
        Corre("", "", Sub(DB, N)
                          Opcion(N, "2", "MovInterno", "4")
                          Assert.Equal("Radio/MovimientoInterno/ra_ControlPallet.aspx", N.Pagina)
                          N.Llena("txtConjunto", "V7T1").Clic("cmdAceptarConjunto")
                          Assert.Equal("", N.ErrorServidor)
                          N.Llena("txtFechaCaducidad", "15/03/2031").Clic("btnAceptaDatosConjunto")
                          Assert.Contains("Modificación de pallet realizada con éxito", N.Texto)
                          Assert.Equal("2031-03-15", DB.ObtienePrimerDato("Select Date_Format(FechaCaducidad, '%Y-%m-%d') From Conjunto Where IDConjunto = 'V7T1'"))
                          PideOtroPallet(N)
                      End Sub)
    End Sub

    ' An unknown pallet and a date that is no date are shown as errors, and accepting them goes
    ' back to the form that asked; the pallet keeps its date; Cancelar leaves for the RF menu.
    <Fact>
    Public Sub ControlPalletRechazaPalletDesconocidoYFechaInvalida()
        If EnOtroDominio() Then Return
        Corre("", "", Sub(DB, N)
                          Opcion(N, "2", "MovInterno", "4")
                          N.Llena("txtConjunto", "V7X9").Clic("cmdAceptarConjunto")
                          Assert.Contains("Falta información en la entidad Conjunto para el IDConjunto V7X9", N.Texto)
                          N.Clic("cmdAceptarMensaje")
                          Assert.Contains("txtConjunto", N.Html)
                          N.Llena("txtConjunto", "V7T1").Clic("cmdAceptarConjunto")
                          N.Llena("txtFechaCaducidad", "31/02/2031").Clic("btnAceptaDatosConjunto")
                          Assert.Contains("Debe ingresar una fecha valida", N.Texto)
                          N.Clic("cmdAceptarMensaje")
                          Assert.Contains("txtFechaCaducidad", N.Html)
                          Assert.Equal("2030-01-01", DB.ObtienePrimerDato("Select Date_Format(FechaCaducidad, '%Y-%m-%d') From Conjunto Where IDConjunto = 'V7T1'"))
                          N.Clic("btnCancelaDatosConjunto").Clic("cmdCancelarConjunto")
                          Assert.Equal("", N.ErrorServidor)
                          Assert.Equal("Radio/ra_Index.aspx", N.Pagina)
                          Assert.Equal(Nothing, Variable("URL"))
                      End Sub)
    End Sub

    ' Pallet check (inventory menu 8, option 7): product V7P1, then pallet V7T1 is recorded as
    ' read for it, and the page asks for the next product.
    <Fact>
    Public Sub InventarioConjuntoRegistraElPalletLeido()
        If EnOtroDominio() Then Return
        Corre("", LimpiaLeidos, Sub(DB, N)
                                    Opcion(N, "8", "Inventario", "7")
                                    Assert.Equal("Radio/Inventarios/ra_InventarioConjunto.aspx", N.Pagina)
                                    N.Llena("txtProducto", "V7P1").Clic("cmdAceptarProducto")
                                    Assert.Equal("", N.ErrorServidor)
                                    Assert.Equal("Radio/Inventarios/ra_InventarioConjunto.aspx?IDProducto=V7P1", N.Pagina)
                                    N.Llena("txtIDConjunto", "V7T1").Clic("cmdAceptarConjunto")
                                    Assert.Equal("", N.ErrorServidor)
                                    Assert.Equal("Radio/Inventarios/ra_InventarioConjunto.aspx", N.Pagina)
                                    Assert.Contains("txtProducto", N.Html)
                                    Assert.Equal("V7P1", DB.ObtienePrimerDato("Select IDProducto From UbicacionConjuntoInventario Where IDConjunto = 'V7T1'"))
                                End Sub)
    End Sub

    Private Const LimpiaLeidos As String = "Delete From UbicacionConjuntoInventario Where IDConjunto Like 'V7%';"

    ' A product not given or unknown, a pallet not given, and a pallet read before are shown as
    ' messages, and the pallet is recorded once; Cancelar goes back to the RF menu.
    <Fact>
    Public Sub InventarioConjuntoRechazaProductoDesconocidoYPalletRepetido()
        If EnOtroDominio() Then Return
        Corre("Insert Into UbicacionConjuntoInventario (IDProducto, IDConjunto) Values ('V7P1', 'V7T1');", LimpiaLeidos,
              Sub(DB, N)
                  Opcion(N, "8", "Inventario", "7")
                  N.Llena("txtProducto", "").Clic("cmdAceptarProducto")
                  Assert.Contains("No se ha especificado el Producto", N.Texto)
                  N.Abre("/LORSANIX/Radio/Inventarios/ra_InventarioConjunto.aspx")
                  N.Llena("txtProducto", "V7X9").Clic("cmdAceptarProducto")
                  Assert.Contains("El Producto no existe", N.Texto)
                  N.Abre("/LORSANIX/Radio/Inventarios/ra_InventarioConjunto.aspx?IDProducto=V7P1")
                  N.Llena("txtIDConjunto", "").Clic("cmdAceptarConjunto")
                  Assert.Contains("No se ha especificado el Pallet.", N.Texto)
                  N.Abre("/LORSANIX/Radio/Inventarios/ra_InventarioConjunto.aspx?IDProducto=V7P1")
                  N.Llena("txtIDConjunto", "V7T1").Clic("cmdAceptarConjunto")
                  Assert.Contains("El Conjunto ya fue leido anteriormente.", N.Texto)
                  Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From UbicacionConjuntoInventario Where IDConjunto = 'V7T1'"))
                  N.Abre("/LORSANIX/Radio/Inventarios/ra_InventarioConjunto.aspx?IDProducto=V7P1").Abre(N.Destino("cmdCancelarConjunto"))
                  Assert.Equal("Radio/ra_index.aspx", N.Pagina)
                  Assert.Contains("9.- Salir del Sistema", N.Texto)
              End Sub)
    End Sub

    ' Quality control (transfers menu 6, option 7): 2 of pallet V7T1's 6 pieces go to quarantine
    ' with reason 3732 on a pallet of their own (V7C1); the message names the internal movement
    ' document, and accepting it asks for the next pallet.
    <Fact>
    Public Sub ControlCalidadPasaPiezasACuarentena()
        If EnOtroDominio() Then Return
        Corre(MotivoCalidad, LimpiaMotivo, Sub(DB, N)
                                               Opcion(N, "6", "Traspaso", "7")
                                               Assert.Equal("Radio/MovimientoInterno/ra_ControlCalidad.aspx", N.Pagina)
                                               N.Llena("txtConjunto", "V7T1").Clic("cmdAceptarConjunto")
                                               Assert.Contains("V7P1 Producto V7", N.Texto)
                                               N.Llena("txtCantidad", "2").Clic("cmdAceptarCantidad")
                                               Elige(N, "dlEstadoCalidad", "cmdEstadoCalidad", "Q ")
                                               Elige(N, "dlMotivoCalidad", "cmdMotivoCalidad", "Muestreo V7")
                                               Assert.Contains("la cantidad de 2 del pallet V7T1", N.Texto)
                                               N.Clic("cmdAceptarConfirma")
                                               Assert.Equal("", N.ErrorServidor)
                                               Assert.Contains("Control de calidad completado con exito con el (los) documento(s): V7M1", N.Texto)
                                               Assert.Equal("V7P1 2 Q 3700", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', Cantidad, ' ', IDEstadoCalidad, ' ', IDUbicacion) From Conjunto Where IDConjunto = 'V7C1'"))
                                               Assert.Equal("4 A", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDEstadoCalidad) From Conjunto Where IDConjunto = 'V7T1'"))
                                               PideOtroPallet(N)
                                           End Sub)
    End Sub

    ' An unknown pallet, and a quantity above the pallet's, of 0 or no number, are shown as errors;
    ' accepting one goes back to the form that asked. Cancelar on the quality states goes back to the
    ' quantity, and on the pallet form to the RF menu. The pallet is left as it was.
    <Fact>
    Public Sub ControlCalidadRechazaPalletDesconocidoYCantidadFueraDelPallet()
        If EnOtroDominio() Then Return
        Corre(MotivoCalidad, LimpiaMotivo, Sub(DB, N)
                                               Opcion(N, "6", "Traspaso", "7")
                                               N.Llena("txtConjunto", "V7X9").Clic("cmdAceptarConjunto")
                                               Assert.Contains("Falta información en la entidad Conjunto para el IDConjunto V7X9", N.Texto)
                                               N.Clic("cmdAceptarMensaje")
                                               Assert.Contains("txtConjunto", N.Html)
                                               N.Llena("txtConjunto", "V7T1").Clic("cmdAceptarConjunto")
                                               For Each Caso As String() In {New String() {"7", "Cantidad no puede ser mayor a la cantidad que contiene el pallet"},
                                                                             New String() {"0", "Cantidad no puede ser menor 0"}, New String() {"dos", "Cantidad no valida"}}
                                                   N.Llena("txtCantidad", Caso(0)).Clic("cmdAceptarCantidad")
                                                   Assert.Contains(Caso(1), N.Texto)
                                                   N.Clic("cmdAceptarMensaje")
                                                   Assert.Contains("V7P1 Producto V7", N.Texto)
                                               Next
                                               N.Llena("txtCantidad", "2").Clic("cmdAceptarCantidad")
                                               Assert.Contains("Muestreo V7", Elige(N, "dlEstadoCalidad", "cmdEstadoCalidad", "Q ").Texto)
                                               N.Clic("cmdCancelarMotivoCalidad").Clic("cmdCancelarEstadoCalidad")
                                               Assert.Contains("V7P1 Producto V7", N.Texto)
                                               N.Clic("cmdCancelarCantidad").Clic("cmdCancelarConjunto")
                                               Assert.Equal("", N.ErrorServidor)
                                               Assert.Equal("Radio/ra_Index.aspx", N.Pagina)
                                               Assert.Equal("6 A", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDEstadoCalidad) From Conjunto Where IDConjunto = 'V7T1'"))
                                           End Sub)
    End Sub

    ' Reason 3732 and the pallet sequence (prefix V7C) for the pallet the change splits off.
    Private Const MotivoCalidad As String = "Insert Into MotivoControlCalidad (IDMotivoControlCalidad, Nombre) Values (3732, 'Muestreo V7');" &
        " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (3700, 1, 3700, 0, '2024-01-01', 'V7C', 0);"
    Private Const LimpiaMotivo As String = "Delete From MotivoControlCalidad Where IDMotivoControlCalidad = 3732; Delete From SecuenciaConjunto Where IDBodega = 3700;"

    ' Raises the command Comando of the DataList Lista's item whose text starts with Texto.
    Private Shared Function Elige(ByVal N As Navegador, ByVal Lista As String, ByVal Comando As String, ByVal Texto As String) As Navegador
        N.Evento(System.Text.RegularExpressions.Regex.Match(N.Html, Lista & "\$\w+\$" & Comando & "(?=[^>]*>" & Texto & ")").Value)
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Product V7P1 converts into V7P2 (two of them for each) in warehouse 3700.
    Private Const Conversion As String = "Insert Into ProductoConversion (IDCompania, IDBodega, IDProductoOrigen, IDProductoDestino, FactorConversion, Cantidad, Prioridad) Values (1, 3700, 'V7P1', 'V7P2', '*', 2, 1);"
    Private Const LimpiaConversion As String = "Delete From ProductoConversion Where IDProductoOrigen Like 'V7%';"

    ' Product conversion (movements menu 2, option 5): a supervisor of role 1 gives the go-ahead,
    ' product V7P1 lists its conversion into V7P2, and choosing it keeps the destination product for
    ' the conversion.
    <Fact>
    Public Sub ConversionProductoEligeElProductoDestino()
        If EnOtroDominio() Then Return
        Corre(Conversion, LimpiaConversion, Sub(DB, N)
                                                Opcion(N, "2", "MovInterno", "5")
                                                Assert.Equal("Radio/MovimientoInterno/ra_ConversionProducto.aspx", N.Pagina)
                                                Assert.Equal("frmSelPermiso", Variable("FormaActual"))
                                                N.Llena(N.Nombre("txtUsuario"), LCase(Usuario)).Llena(N.Nombre("txtContrasena"), "Lorsanix2024").Clic(N.Nombre("cmdAceptaPermiso"))
                                                Assert.Equal("", N.ErrorServidor)
                                                Assert.Equal("frmSelProducto", Variable("FormaActual"))
                                                N.Llena(N.Nombre("txtIDProducto"), "V7P1").Clic(N.Nombre("cmdAceptaProducto"))
                                                Assert.Equal("", N.ErrorServidor)
                                                Assert.Contains("3700", N.Texto)
                                                N.Clic(N.Nombre("olTipoConversion"), "s0")
                                                Assert.Contains("V7P2", N.Texto)
                                                N.Clic(N.Nombre("olTipoConversion"), "c0:Seleccionar")
                                                Assert.Equal("", N.ErrorServidor)
                                                Assert.Equal("V7P2", Variable("IDProductoDestino"))
                                                Assert.Equal("frmSelTipoConversion", Variable("FormaActual"))
                                            End Sub)
    End Sub

    ' The go-ahead is refused for a wrong password and for a supervisor of another role (V7SUP,
    ' role 3799); an unknown product and a product with no conversion are refused; each error,
    ' accepted, goes back to the form that asked. Cancelar on the product goes back to the go-ahead,
    ' and there to the movements menu, with the user's RF variables cleared.
    <Fact>
    Public Sub ConversionProductoRechazaSupervisorYProductoSinConversion()
        If EnOtroDominio() Then Return
        Try
            DatosPrueba.CreaUsuario("V7SUP")
            Corre("Insert Into Rol (IDRol, Nombre) Values (3799, 'Rol V7'); Update UsuarioRol Set IDRol = 3799 Where IDUsuario = 'V7SUP';", "Delete From Rol Where IDRol = 3799;",
                  Sub(DB, N)
                      Opcion(N, "2", "MovInterno", "5")
                      For Each Caso As String() In {New String() {Usuario, "Otra2024", "Ocurrió un problema con su password, consulte a su administrador."},
                                                    New String() {"V7SUP", "Lorsanix2024", "No Cuenta con permiso para Conversion de Producto. Consulte a su supervisor"}}
                          N.Llena(N.Nombre("txtUsuario"), Caso(0)).Llena(N.Nombre("txtContrasena"), Caso(1)).Clic(N.Nombre("cmdAceptaPermiso"))
                          Assert.Contains(Caso(2), N.Texto)
                          N.Clic(N.Nombre("cmdErrorAceptar"))
                          Assert.Contains(N.Nombre("txtContrasena"), N.Html)
                      Next
                      N.Llena(N.Nombre("txtUsuario"), Usuario).Llena(N.Nombre("txtContrasena"), "Lorsanix2024").Clic(N.Nombre("cmdAceptaPermiso"))
                      For Each Caso As String() In {New String() {"V7X9", "El producto no existe"}, New String() {"V7P1", "No existen opciones de conversion producto"}}
                          N.Llena(N.Nombre("txtIDProducto"), Caso(0)).Clic(N.Nombre("cmdAceptaProducto"))
                          Assert.Contains(Caso(1), N.Texto)
                          N.Clic(N.Nombre("cmdErrorAceptar"))
                          Assert.Contains(N.Nombre("txtIDProducto"), N.Html)
                      Next
                      N.Clic(N.Nombre("cmdCancelaProducto"))
                      Assert.Contains(N.Nombre("txtContrasena"), N.Html)
                      N.Clic(N.Nombre("cmdCancelaPermiso"))
                      Assert.Equal("", N.ErrorServidor)
                      Assert.Equal("Radio/ra_Index.aspx?SubMenu=MovInterno", N.Pagina)
                      Assert.Contains("5.- Conversion de Producto", N.Texto)
                      Assert.Equal(Nothing, Variable("URL"))
                  End Sub)
        Finally
            DatosPrueba.BorraUsuario("V7SUP")
        End Try
    End Sub

    ' A user whose role may not run the conversion (role 3799) is stopped on entering it, and
    ' Aceptar goes back to the movements menu.
    <Fact>
    Public Sub ConversionProductoSinPermisoNoEntra()
        If EnOtroDominio() Then Return
        Corre("Insert Into Rol (IDRol, Nombre) Values (3799, 'Rol V7');", "Delete From Rol Where IDRol = 3799;",
              Sub(DB, N)
                  Opcion(N, "2", "MovInterno", "5")
                  Assert.Contains("No se tiene permiso para accesar a este modulo.", N.Texto)
                  Assert.Equal("NO", Variable("PermisoModulo"))
                  N.Clic(N.Nombre("cmdAceptaNoAcceso"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Radio/ra_Index.aspx?SubMenu=MovInterno", N.Pagina)
              End Sub, 0, "Update UsuarioRol Set IDRol = 3799 Where IDUsuario = '" & Usuario & "'")
    End Sub

    ' The initial inventory of warehouse 3700 set up (DatosMovimiento.InventarioInicial: one count, V7RF
    ' allowed in nave 3700, pallet labels with prefix V7) and started as the office page starts it.
    Private Shared ReadOnly InventarioInicial As String = DatosMovimiento.Inventario(3700, "V7") & DatosMovimiento.InventarioInicial(3700, "V7", Usuario)

    Private Shared Sub IniciaInventarioInicial()
        Dim Inventario As New Inventario_Class
        Inventario.IniciaInventarioInicial(3700)
        Assert.False(Inventario.Err, Inventario.ErrorStr)
    End Sub

    ' Initial count (inventory menu 8, option 1): first count (the only one the warehouse
    ' counts), location 3700 holds product, a new label from the pallet sequence, 6 pieces of V7P1 (the
    ' rest from its initial-count set-up): the pallet is counted and the location, one pallet a place,
    ' ends inventoried; the page asks for the next location.
    <Fact>
    Public Sub InventarioCuentaLaTarimaDeLaUbicacion()
        If EnOtroDominio() Then Return
        Corre(InventarioInicial, DatosMovimiento.BorraInventario(3700, "V7"),
              Sub(DB, N)
                  IniciaInventarioInicial()
                  Opcion(N, "8", "Inventario", "1")
                  Assert.Equal("Radio/Inventarios/ra_Inventario.aspx", N.Pagina)
                  Assert.DoesNotContain(N.Nombre("cmdSegundoConteo"), N.Html)
                  N.Clic(N.Nombre("cmdPrimerConteo"))
                  Assert.Contains("Primer Conteo", N.Texto)
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion"))
                  Assert.Contains("3700 S 1 P P1 L 1 PX 1 PY 1", N.Texto)
                  N.Clic(N.Nombre("cmdHayProductoSI"))
                  N.Llena(N.Nombre("txtEtiquetaID"), "").Clic(N.Nombre("cmdAceptaEtiqueta"))
                  Assert.Equal("", N.ErrorServidor)
                  Dim Etiqueta As String = Variable("EtiquetaConjunto")
                  Assert.Equal(15, Etiqueta.Length)
                  N.Llena(N.Nombre("txtProductoID"), "V7P1").Llena(N.Nombre("txtCantidad"), "6").Clic(N.Nombre("cmdAceptaProducto"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains(N.Nombre("txtUbicacionID"), N.Html)
                  Assert.Equal("10 V7RF", DB.ObtienePrimerDato("Select Concat(IDEstadoInventario, ' ', IDUsuario1) From ConjuntoInventario Where IDConjunto = '" & Etiqueta & "'"))
                  Assert.Equal("1 V7P1 3700 6 A LF7 LP7", DB.ObtienePrimerDato("Select Concat(NumeroConteo, ' ', IDProducto, ' ', IDUbicacion, ' ', Cantidad + 0, ' ', IDEstadoCalidad, ' ', LoteFabricante, ' ', LoteProveedor) From CuentaInventario Where IDConjunto = '" & Etiqueta & "'"))
                  Assert.Equal("10", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 3700 And IDUbicacion = 3700"))
              End Sub, 3700)
    End Sub

    ' The count page N (ra_Inventario, ra_InventarioCiclico) shows Errores on its error form; accepting
    ' it goes back to the form holding Campo.
    Private Shared Sub ErrorYRegresa(ByVal N As Navegador, ByVal Errores As String, ByVal Campo As String)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(Errores, N.Texto)
        N.Clic(N.Nombre("cmdErrorAceptar"))
        Assert.Contains(N.Nombre(Campo), N.Html)
    End Sub

    ' A location not given, not a number or unknown, a label that is not 15
    ' characters, an unknown product and a quantity of 0 or no number are each refused with their
    ' message, and accepting it goes back to the form that asked; Cancelar on the product gives the
    ' label back, and on the label frees the location: nothing is counted.
    <Fact>
    Public Sub InventarioRechazaUbicacionEtiquetaYProductoInvalidos()
        If EnOtroDominio() Then Return
        Corre(InventarioInicial, DatosMovimiento.BorraInventario(3700, "V7"),
              Sub(DB, N)
                  IniciaInventarioInicial()
                  Opcion(N, "8", "Inventario", "1").Clic(N.Nombre("cmdPrimerConteo"))
                  For Each Caso As String() In {New String() {"", "No indico la ubicación a inventariar"}, New String() {"V7", "La ubicación debe ser un valor númerico"},
                                                New String() {"3799", "Falta información en la entidad Ubicacion"}}
                      N.Llena(N.Nombre("txtUbicacionID"), Caso(0)).Clic(N.Nombre("cmdAceptaUbicacion"))
                      ErrorYRegresa(N, Caso(1), "txtUbicacionID")
                  Next
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion")).Clic(N.Nombre("cmdHayProductoSI"))
                  N.Llena(N.Nombre("txtEtiquetaID"), "V7CORTA").Clic(N.Nombre("cmdAceptaEtiqueta"))
                  ErrorYRegresa(N, "La longitud de la etiqueta excede el tamaño o es demasiado pequeña", "txtEtiquetaID")
                  N.Llena(N.Nombre("txtEtiquetaID"), "").Clic(N.Nombre("cmdAceptaEtiqueta"))
                  For Each Caso As String() In {New String() {"V7X9", "6", "El producto indicado no esta definido en el sistema"},
                                                New String() {"V7P1", "0", "La cantidad no puede ser cero"}, New String() {"V7P1", "seis", "La cantidad debe ser un valor numerico"}}
                      N.Llena(N.Nombre("txtProductoID"), Caso(0)).Llena(N.Nombre("txtCantidad"), Caso(1)).Clic(N.Nombre("cmdAceptaProducto"))
                      ErrorYRegresa(N, Caso(2), "txtProductoID")
                  Next
                  N.Clic(N.Nombre("cmdCancelaProducto"))
                  Assert.Contains(N.Nombre("txtEtiquetaID"), N.Html)
                  N.Clic(N.Nombre("cmdCancelaEtiqueta"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains(N.Nombre("txtUbicacionID"), N.Html)
                  Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From CuentaInventario Where IDBodega = 3700"))
                  Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 3700 And IDUbicacion = 3700"))
              End Sub, 3700)
    End Sub

    ' A label of 15 characters with the pallet prefix and a date but letters where the number
    ' goes (a misread scan) is refused as not a pallet label, instead of breaking the count.
    <Fact>
    Public Sub InventarioRechazaEtiquetaConConsecutivoNoNumerico()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Quita As String = DatosMovimiento.BorraInventario(2901, "J4") & DatosMovimiento.BorraBodega(2901, "J4", Nothing)
        DB.EjecutaQuery(Quita)
        Try
            DB.EjecutaQuery(DatosMovimiento.Bodega(2901, "J4", Nothing) & DatosMovimiento.SecuenciasInventario(2901, "J4", 2901, "J4"))
            Dim Inventario As New Inventario_Class
            Assert.False(Inventario.ValidaEtiqueta("J4RF", 2901, 1, "J420240101ABCDE", 1))
            Assert.Equal("El formato de la etiqueta no corresponde a una  secuencia de conjunto", Inventario.ErrorStr)
        Finally
            DB.EjecutaQuery(Quita)
        End Try
    End Sub

    ' With the warehouse counting more than once, all four counts are offered; a location ready
    ' for its first count is refused to the second (accepted: back to the location; Cancelar: back to
    ' the counts). Closing the location (Cerrar Ubicación, confirmed
    ' after a first Cancelar) with no pallet counted closes it empty (inventoried, no pallet); Cancelar then goes back to the
    ' counts, and from there to the inventory menu with the user's RF variables cleared.
    <Fact>
    Public Sub InventarioEligeConteoYCierraLaUbicacionVacia()
        If EnOtroDominio() Then Return
        Corre(InventarioInicial & "; Update ConfiguracionBodegaCompania Set InventarioInicialAUnConteo = 'NO' Where IDBodega = 3700", DatosMovimiento.BorraInventario(3700, "V7"),
              Sub(DB, N)
                  IniciaInventarioInicial()
                  Opcion(N, "8", "Inventario", "1")
                  Assert.Contains(N.Nombre("cmdCuartoConteo"), N.Html)
                  N.Clic(N.Nombre("cmdSegundoConteo"))
                  Assert.Contains("Segundo Conteo", N.Texto)
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion"))
                  ErrorYRegresa(N, "La ubicación no puede ser contada. La ubicacion indicada se encuentra lista para primer conteo", "txtUbicacionID")
                  N.Clic(N.Nombre("cmdCancelaUbicacion")).Clic(N.Nombre("cmdPrimerConteo"))
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion"))
                  N.Clic(N.Nombre("cmdHayProductoSI")).Clic(N.Nombre("cmdCerrarUbicacion"))
                  Assert.Contains("¿Desea dar por concluido el conteo de la ubicación?", N.Texto)
                  N.Clic(N.Nombre("cmdCancela_CCU"))
                  Assert.Contains(N.Nombre("txtEtiquetaID"), N.Html)
                  N.Clic(N.Nombre("cmdCerrarUbicacion")).Clic(N.Nombre("cmdAcepta_CCU"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains(N.Nombre("txtUbicacionID"), N.Html)
                  Assert.Equal("10", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 3700 And IDUbicacion = 3700"))
                  Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From CuentaInventario Where IDBodega = 3700"))
                  N.Clic(N.Nombre("cmdCancelaUbicacion")).Clic(N.Nombre("cmdCancelaInv"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Radio/ra_Index.aspx?SubMenu=Inventario", N.Pagina)
                  Assert.Contains("1.- Inventario Inicial", N.Texto)
                  Assert.Equal(Nothing, Variable("URL"))
              End Sub, 3700)
    End Sub

    ' A user with two warehouses who opens the initial or the cyclic count sees the warehouse error, not the menu.
    <Fact>
    Public Sub InventariosMuestranElErrorDeBodega()
        If EnOtroDominio() Then Return
        Corre("", "", Sub(DB, N)
                          N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "8").Clic(N.Nombre("cmdAceptaOpcionMain"))
                          For Each Numero As String In {"1", "2"}
                              N.Llena(N.Nombre("txtOpcionMenuInventario"), Numero).Clic(N.Nombre("cmdAceptaOpcionInventario"))
                              Assert.True(N.Texto.Contains("el usuario tiene permisos para mas de una bodega"), N.Pagina & ": " & N.Texto)
                              N.Clic(N.Nombre("cmdErrorAceptar"))
                          Next
                      End Sub, 3700, "Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('V7RF', 1, 1, 'NO')")
    End Sub

    ' A second company (3799) in warehouse 3700, for which V7RF also counts (CompaniaDelUsuario, a
    ' FirmaRF change).
    Private Const SegundaCompania As String = " Insert Into Compania (IDCompania, Nombre) Values (3799, 'Compania V7'); Insert Into BodegaCompania (IDBodega, IDCompania) Values (3700, 3799);"
    Private Const CompaniaDelUsuario As String = "Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('V7RF', 3700, 3799, 'NO')"
    Private Const QuitaSegundaCompania As String = "Delete From Compania Where IDCompania = 3799;"

    ' A user who counts for two companies in the warehouse is asked for the company: Cancelar
    ' leaves for the inventory menu; taken again, the company chosen (the list's Seleccionar) leads to
    ' the counts.
    <Fact>
    Public Sub InventarioEligeLaCompania()
        If EnOtroDominio() Then Return
        Corre(InventarioInicial & ";" & SegundaCompania,
              QuitaSegundaCompania & DatosMovimiento.BorraInventario(3700, "V7"),
              Sub(DB, N)
                  Opcion(N, "8", "Inventario", "1")
                  Assert.Contains("Compania V7", N.Texto)
                  N.Clic(N.Nombre("cmdCancelaInv2"))
                  Assert.Equal("Radio/ra_Index.aspx?SubMenu=Inventario", N.Pagina)
                  N.Llena(N.Nombre("txtOpcionMenuInventario"), "1").Clic(N.Nombre("cmdAceptaOpcionInventario"))
                  N.Clic(N.Nombre("olCias"), "s0").Clic(N.Nombre("olCias"), "c0:Seleccionar")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("1 Compania 1", N.Texto)
                  Assert.Contains(N.Nombre("cmdPrimerConteo"), N.Html)
                  Assert.Equal("1", Variable("IDCompania"))
              End Sub, 3700, CompaniaDelUsuario)
    End Sub

    ' Location 3700's cyclic count started as the office page starts it (two calls in one transaction).
    Private Shared Sub IniciaInventarioCiclico()
        Dim Inventario As New Inventario_Class
        Dim Transaccion As Object = Nothing
        Inventario.IniciaInventarioCiclico(3700, 3700, "SI", "NO", Transaccion)
        Assert.False(Inventario.Err, Inventario.ErrorStr)
        Inventario.IniciaInventarioCiclico(3700, 3700, "NO", "SI", Transaccion)
        Assert.False(Inventario.Err, Inventario.ErrorStr)
    End Sub

    ' Location 3700's cyclic count set up with the rows of Mas (Quita removes them), started (IniciaInventarioCiclico), and
    ' reached as V7RF (in warehouse 3700, its rows changed by Cambio) from the inventory menu (8,
    ' option 2) before Prueba.
    Private Shared Sub ConteoCiclico(ByVal Mas As String, ByVal Prueba As Action(Of DBNew_Class, Navegador), Optional ByVal Cambio As String = "", Optional ByVal Quita As String = "")
        Corre(DatosMovimiento.Inventario(3700, "V7") & Mas, Quita & DatosMovimiento.BorraInventario(3700, "V7"),
              Sub(DB, N)
                  IniciaInventarioCiclico()
                  Opcion(N, "8", "Inventario", "2")
                  Prueba(DB, N)
              End Sub, 3700, Cambio)
    End Sub

    ' Cyclic count (inventory menu 8, option 2) of location 3700, started from the office: the
    ' location holds product, 4 pieces of V7P1 are counted, and the location is closed (Cuenta).
    <Fact>
    Public Sub InventarioCiclicoCuentaYCierraLaUbicacion()
        If EnOtroDominio() Then Return
        ConteoCiclico("",
              Sub(DB, N)
                  Assert.Equal("Radio/Inventarios/ra_InventarioCiclico.aspx", N.Pagina)
                  Cuenta(DB, N)
              End Sub)
    End Sub

    ' The original version of the cyclic count page (opened by its address: nothing links it)
    ' counts and closes the location the same way.
    <Fact>
    Public Sub InventarioCiclicoOriginalCuentaYCierraLaUbicacion()
        If EnOtroDominio() Then Return
        Corre(DatosMovimiento.Inventario(3700, "V7"), DatosMovimiento.BorraInventario(3700, "V7"),
              Sub(DB, N)
                  IniciaInventarioCiclico()
                  N.Abre("/LORSANIX/Radio/Inventarios/ra_InventarioCiclico_Original.aspx")
                  Cuenta(DB, N)
              End Sub, 3700)
    End Sub

    ' On the cyclic count page N: location 3700 holds product, 4 pieces of V7P1 are counted and the
    ' location is closed: its count of V7P1 is ready for the adjustment, and the page asks for the
    ' next location.
    Private Shared Sub Cuenta(ByVal DB As DBNew_Class, ByVal N As Navegador)
        N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion"))
        Assert.Equal("", N.ErrorServidor)
        N.Clic(N.Nombre("cmdExisteProductoSI"))
        N.Llena(N.Nombre("txtProductoID"), "V7P1").Clic(N.Nombre("cmdAceptaProducto"))
        Assert.Contains("Producto V7", N.Texto)
        N.Llena(N.Nombre("txtCantidad"), "4").Clic(N.Nombre("cmdAceptaCantidad"))
        Assert.True(N.Html.Contains(N.Nombre("txtProductoID")), N.Texto)
        N.Clic(N.Nombre("cmdCierraUbicacion")).Clic(N.Nombre("cmdAcepta_CCU"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(N.Nombre("txtUbicacionID"), N.Html)
        Assert.Equal("V7P1 4 10", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', Cantidad + 0, ' ', IDEstadoInventario) From UbicacionProductoInventario Where IDBodega = 3700 And IDUbicacion = 3700"))
        Assert.Equal("10", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 3700 And IDUbicacion = 3700"))
    End Sub

    ' A location not given, not a number or not started for a count (adjusted before), and a
    ' location holding a product with no cyclic-count set-up are refused; on a started location, an unknown product and a
    ' quantity of 0, with a comma or no number are refused; each error, accepted, goes back to the form
    ' that asked, and nothing is counted.
    <Fact>
    Public Sub InventarioCiclicoRechazaUbicacionProductoYCantidadInvalidos()
        If EnOtroDominio() Then Return
        Corre(DatosMovimiento.Inventario(3700, "V7"), DatosMovimiento.BorraInventario(3700, "V7"),
              Sub(DB, N)
                  Opcion(N, "8", "Inventario", "2")
                  For Each Caso As String() In {New String() {"", "No ha indicado la ubicación a inventariar"}, New String() {"V7", "La ubicación tiene que ser un valor numérico"},
                                                New String() {"3700", "La ubicación ya fue inventariada y ajustada. Para volverse a inventariar"}}
                      N.Llena(N.Nombre("txtUbicacionID"), Caso(0)).Clic(N.Nombre("cmdAceptaUbicacion"))
                      ErrorYRegresa(N, Caso(1), "txtUbicacionID")
                  Next
                  IniciaInventarioCiclico()
                  DB.EjecutaQuery("Update ConfiguracionInventario Set IDTipoInventario = 9 Where IDProducto = 'V7P1'")
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion"))
                  ErrorYRegresa(N, "El producto V7P1 Producto V7 no cuenta con la configuracion para inventario ciclico.", "txtUbicacionID")
                  DB.EjecutaQuery("Update ConfiguracionInventario Set IDTipoInventario = 2 Where IDProducto = 'V7P1'")
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion")).Clic(N.Nombre("cmdExisteProductoSI"))
                  N.Llena(N.Nombre("txtProductoID"), "V7X9").Clic(N.Nombre("cmdAceptaProducto"))
                  ErrorYRegresa(N, "El producto indicado no esta definido en el sistema", "txtProductoID")
                  N.Llena(N.Nombre("txtProductoID"), "V7P1").Clic(N.Nombre("cmdAceptaProducto"))
                  For Each Caso As String() In {New String() {"0", "La cantidad del producto debe ser mayor a cero"}, New String() {"1,5", "Solo se permite numeros y punto"},
                                                New String() {"cuatro", "La cantidad debe ser un valor numerico"}}
                      N.Llena(N.Nombre("txtCantidad"), Caso(0)).Clic(N.Nombre("cmdAceptaCantidad"))
                      ErrorYRegresa(N, Caso(1), "txtCantidad")
                  Next
                  Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UbicacionProductoInventario Where IDBodega = 3700"))
              End Sub, 3700)
    End Sub

    ' A location said to hold no product asks to confirm (Sí hay producto goes back); a counted
    ' product listed under Productos Contados and deleted there is no longer counted; Cancelar on the
    ' product leaves the count (the location waits for a counter) for the inventory menu; taken again
    ' and confirmed empty (No hay producto), the location is closed with nothing counted.
    <Fact>
    Public Sub InventarioCiclicoEliminaElConteoYCierraLaUbicacionVacia()
        If EnOtroDominio() Then Return
        ConteoCiclico("",
              Sub(DB, N)
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion"))
                  N.Clic(N.Nombre("cmdExisteProductoNo")).Clic(N.Nombre("cmdConfirmaSiHayProducto")).Clic(N.Nombre("cmdExisteProductoSI"))
                  N.Llena(N.Nombre("txtProductoID"), "V7P1").Clic(N.Nombre("cmdAceptaProducto"))
                  N.Llena(N.Nombre("txtCantidad"), "4").Clic(N.Nombre("cmdAceptaCantidad"))
                  N.Clic(N.Nombre("cmdVistaProducto"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("V7P1", N.Texto)
                  N.Clic(N.Nombre("olProductos"), "s0")
                  N.Clic(N.Nombre("olProductos"), "c0:Eliminar")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Producto V7", N.Texto)
                  N.Clic(N.Nombre("cmdAceptaEliminaInventarioCiclico"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains(N.Nombre("txtProductoID"), N.Html)
                  Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UbicacionProductoInventario Where IDBodega = 3700"))
                  N.Clic(N.Nombre("cmdCancelaProducto"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Radio/ra_Index.aspx?SubMenu=Inventario", N.Pagina)
                  Assert.Contains("2.- Inventario Ciclico", N.Texto)
                  Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 3700 And IDUbicacion = 3700"))
                  N.Llena(N.Nombre("txtOpcionMenuInventario"), "2").Clic(N.Nombre("cmdAceptaOpcionInventario"))
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion"))
                  N.Clic(N.Nombre("cmdExisteProductoNo")).Clic(N.Nombre("cmdConfirmaNoHayProducto"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains(N.Nombre("txtUbicacionID"), N.Html)
                  Assert.Equal("10", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 3700 And IDUbicacion = 3700"))
              End Sub)
    End Sub

    ' An inactive product with stock in another warehouse only (warehouse 1) is refused in the count of warehouse 3700.
    <Fact>
    Public Sub InventarioCiclicoRechazaProductoInactivoSinInventarioEnLaBodega()
        If EnOtroDominio() Then Return
        ConteoCiclico(" Update Producto Set ProductoActivo = 'NO' Where IDCompania = 1 And IDProducto = 'V7P1'; Update InventarioBodega Set IDBodega = 1 Where IDBodega = 3700;",
              Sub(DB, N)
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion")).Clic(N.Nombre("cmdExisteProductoSI"))
                  N.Llena(N.Nombre("txtProductoID"), "V7P1").Clic(N.Nombre("cmdAceptaProducto"))
                  ErrorYRegresa(N, "El producto se encuentra inactivo, no se puede inventariar porque no hay inventario.", "txtProductoID")
              End Sub, Quita:=" Delete From InventarioBodega Where IDProducto = 'V7P1';")
    End Sub

    ' With the product's count asking for its build, boxes that match no build of the product are
    ' refused; Buscar Armado lists its builds, and the one chosen (2 boxes of 5) fills the boxes: the
    ' count is registered with that build.
    <Fact>
    Public Sub InventarioCiclicoCuentaConElArmadoElegido()
        If EnOtroDominio() Then Return
        ConteoCiclico(" Update ConfiguracionInventario Set SolicitaArmado = 'SI' Where IDProducto = 'V7P1' And IDTipoInventario = 2;",
              Sub(DB, N)
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion")).Clic(N.Nombre("cmdExisteProductoSI"))
                  N.Llena(N.Nombre("txtProductoID"), "V7P1").Clic(N.Nombre("cmdAceptaProducto"))
                  N.Llena(N.Nombre("txtCantidad"), "4").Llena(N.Nombre("txtUnidadCaja"), "3").Llena(N.Nombre("txtCajaXConjunto"), "2").Clic(N.Nombre("cmdAceptaCantidad"))
                  ErrorYRegresa(N, "No existe el armado en el sistema con las cantidades especificadas de Unidad X Caja y Cajas X Cojunto", "txtCantidad")
                  N.Clic(N.Nombre("cmdBusquedaArmado"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Armado", N.Texto)
                  N.Clic(N.Nombre("listaArmados"), "s0")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("5 2", N.Valor("txtUnidadCaja") & " " & N.Valor("txtCajaXConjunto"))
                  N.Llena(N.Nombre("txtCantidad"), "4").Clic(N.Nombre("cmdAceptaCantidad"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("4 2 5", DB.ObtienePrimerDato("Select Concat(Cantidad + 0, ' ', CajaXConjunto, ' ', UnidadXCaja) From UbicacionProductoInventario Where IDBodega = 3700 And IDProducto = 'V7P1'"))
              End Sub)
    End Sub

    ' Buscar Producto by a name no product has is refused and asks again; by the product's name
    ' it lists it, and the one chosen is counted; Cancelar on the close confirmation goes back to the
    ' product.
    <Fact>
    Public Sub InventarioCiclicoBuscaElProductoPorNombre()
        If EnOtroDominio() Then Return
        ConteoCiclico("",
              Sub(DB, N)
                  N.Llena(N.Nombre("txtUbicacionID"), "3700").Clic(N.Nombre("cmdAceptaUbicacion")).Clic(N.Nombre("cmdExisteProductoSI"))
                  N.Clic(N.Nombre("cmdBuscaProducto"))
                  N.Llena(N.Nombre("txtNombreProducto"), "Sin Nombre V7").Clic(N.Nombre("cmdAceptaBuscaProducto"))
                  ErrorYRegresa(N, "No existen productos con el nombre indicado", "txtNombreProducto")
                  N.Llena(N.Nombre("txtNombreProducto"), "Producto V7").Clic(N.Nombre("cmdAceptaBuscaProducto"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("V7P1 Producto V7", N.Texto)
                  N.Clic(N.Nombre("olProductosVista"), "s0")
                  N.Clic(N.Nombre("olProductosVista"), "c0:Seleccionar")
                  Assert.Equal("", N.ErrorServidor)
                  N.Llena(N.Nombre("txtCantidad"), "4").Clic(N.Nombre("cmdAceptaCantidad"))
                  Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad + 0 From UbicacionProductoInventario Where IDBodega = 3700 And IDProducto = 'V7P1'"))
                  N.Clic(N.Nombre("cmdCierraUbicacion")).Clic(N.Nombre("cmdCancela_CCU"))
                  Assert.Contains(N.Nombre("txtProductoID"), N.Html)
                  Assert.Equal("6", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 3700 And IDUbicacion = 3700"))
              End Sub)
    End Sub

    ' A user who counts for two companies in the warehouse chooses the company first (the
    ' list's Seleccionar), on the original version of the page (its choice undone to try it) as on
    ' the current one, then counts the location.
    <Fact>
    Public Sub InventarioCiclicoEligeLaCompania()
        If EnOtroDominio() Then Return
        ConteoCiclico(SegundaCompania,
                      Sub(DB, N)
                          For Each Pagina As String In {"ra_InventarioCiclico_Original.aspx", "ra_InventarioCiclico.aspx"}
                              Call New VariablesRF_Class().Escribe(Usuario, "FormaActual", "frmSeleccionCia")
                              N.Abre("/LORSANIX/Radio/Inventarios/" & Pagina)
                              Assert.Contains("Compania V7", N.Texto)
                              N.Clic(N.Nombre("olCias"), "s0")
                              Assert.Equal("", N.ErrorServidor)
                              N.Clic(N.Nombre("olCias"), "c0:Seleccionar")
                              Assert.Equal("", N.ErrorServidor)
                              Assert.Equal("1", Variable("IDCompania"))
                              Assert.Contains(N.Nombre("txtUbicacionID"), N.Html)
                          Next
                          Cuenta(DB, N)
                      End Sub, CompaniaDelUsuario, QuitaSegundaCompania)
    End Sub
End Class
