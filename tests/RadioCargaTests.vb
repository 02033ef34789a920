Imports Xunit

' RF truck loading: the RF user V4RF signs in at ra_Index2, reaches the job by option
' numbers of the Carga/Empaque menu, and loads the master label of a picked shipment (DatosSalida.Embarque
' "V4" at dock 3400) form by form.
Public Class RadioCargaTests
    Inherits PruebaEnSitio

    Private Const Entrada As String = "/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx"
    Private Const Usuario As String = "V4RF"
    Private Const Supervisor As String = "V4SUP"

    ' The shipment V4EMB picked: its detail (truck loading, picking ended) and master label V4EM1 with the
    ' 10 of V4P from pallet V4C1 placed at dock 3400, pending load; supervisor V4SUP (a copy of ADMIN).
    Private Shared ReadOnly Surtido As String = DatosSalida.Embarque("V4", 3400, Supervisor) & ";" &
        " Update DetalleEmbarque Set IDEstadoEmbarque = 6, IDEstadoSurtido = 6, IDEstadoCarga = 1, CargaCamion = 'SI' Where IDEmbarque = 'V4EMB';" &
        " Update DetalleSalida Set CantidadSurtida = 10 Where IDDocumentoSalida = 'V4DS';" &
        DatosSalida.Surtida("V4", 3400, 1, "10:00", 10, "V4C1")
    Private Shared ReadOnly Limpia As String = DatosSalida.BorraEmbarque("V4", 3400, Supervisor)

    ' Runs Prueba on the picked shipment (Surtido and Mas) with the RF user V4RF (a copy of OPERADOR),
    ' all removed again (Quita, then Limpia) however it ends.
    Private Shared Sub ConSurtido(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of LORSANIX.DBNew_Class))
        DatosPrueba.Corre(Usuario, Quita & Limpia, Surtido & Mas, Prueba, "OPERADOR")
    End Sub

    ' The RF user, signed out and with no task pending, signs in at ra_Index2 and opens option Opcion of
    ' the Carga/Empaque menu (main menu option 5).
    Private Shared Function CargaDesdeMenu(ByVal Opcion As String) As Navegador
        Call New LORSANIX.Usuario_Class().LogOut(Usuario)
        Dim N As New Navegador("")
        N.Abre(Entrada)
        N.Llena(N.Nombre("txtIDUsuario"), Usuario).Llena(N.Nombre("txtPassword"), "Lorsanix2024").Clic(N.Nombre("cmdAceptaDatos"))
        Assert.Equal(Usuario, N.Usuario)
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "5").Clic(N.Nombre("cmdAceptaOpcionMain"))
        N.Llena(N.Nombre("txtOpcionMenuCargaCamion"), Opcion).Clic(N.Nombre("cmdAceptaOpcionCargaCamion"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Accepts the message shown (frmError).
    Private Shared Function Acepta(ByVal N As Navegador) As Navegador
        N.Clic(N.Nombre("cmdErrorAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The supervisor IDUsuario gives Password at the supervisor form.
    Private Shared Function Autoriza(ByVal N As Navegador, ByVal IDUsuario As String, ByVal Password As String) As Navegador
        N.Llena(N.Nombre("txtIDUsuarioSup"), IDUsuario)
        Return N.Teclea("txtPasswordSup", Password, "cmdAceptarPsw")
    End Function

    ' The label V4EM1 loaded by V4RF with Cantidad: its picking row loaded (state 7), the order line's
    ' and the pallet's load (transaction 6) of Cantidad.
    Private Shared Sub EtiquetaCargada(ByVal DB As LORSANIX.DBNew_Class, ByVal Cantidad As String)
        Assert.Equal("7|" & Cantidad, DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', CantidadCargada) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1' And IDUsuario = 'V4RF'"))
        Assert.Equal(Cantidad, DB.ObtienePrimerDato("Select CantidadCargada From DetalleSalida Where IDDocumentoSalida = 'V4DS'"))
        Assert.Equal(Cantidad, DB.ObtienePrimerDato("Select Cantidad From TransConjunto Where IDConjunto = 'V4C1' And IDTipoTransaccion = 6 And IDDocumentoSalida = 'V4DS'"))
    End Sub

    ' Carga dirigida (ra_Carga): dock, master label and the quantity picked load the label and
    ' leave the shipment detail loaded (state 3); the page then says so and asks for the dock again.
    <Fact>
    Public Sub CargaDirigidaCargaLaEtiquetaMaestra()
        If EnOtroDominio() Then Return
        ConSurtido("", "",
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("1")
                Assert.Equal("Radio/Carga/ra_Carga.aspx", N.Pagina)
                N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
                N.Teclea("txtEtiquetaM", "V4EM1", "cmdAceptaEtiquetaM")
                Assert.Contains("V4P", N.Texto)
                Assert.Contains("Aceite", N.Texto)
                N.Teclea("txtCantidad", "10", "cmdAceptaCantidadProducto")
                Assert.Contains("Producto validado", N.Texto)
                Acepta(N)
                Assert.Contains("La etiqueta ya se termino de validar", N.Texto)
                Acepta(N)
                Assert.Contains("El embarque en el andén ya se termino de cargar", N.Texto)
                Acepta(N)
                Assert.Contains(N.Nombre("txtAndenID"), N.Html)
                EtiquetaCargada(DB, "10")
                Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoCarga From DetalleEmbarque Where IDEmbarque = 'V4EMB'"))
            End Sub)
    End Sub

    ' Segunda versión (ra_Carga2, in no menu: opened by its address): 8 of the 10 picked, typed
    ' twice, need the supervisor; the user V4RF is no supervisor, a wrong password is refused, V4SUP
    ' approves, and the 8 typed again load: the pallet gives 8 to the truck (transaction 6) and the 2
    ' missing are adjusted out of it (transaction 13).
    <Fact>
    Public Sub Carga2ConFaltanteRequiereAlSupervisor()
        If EnOtroDominio() Then Return
        ConSurtido("", "",
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("9")
                N.Abre("/LORSANIX/Radio/Carga/ra_Carga2.aspx")
                Assert.Equal("", N.ErrorServidor)
                N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
                N.Teclea("txtEtiquetaM", "V4EM1", "cmdAceptaEtiquetaM")
                N.Teclea("txtCantidad", "8", "cmdAceptaCantidadProducto")
                N.Teclea("txtConfirmaCantidad", "8", "cmdAceptaConfirmaCantidad")
                Assert.Contains("Se requiere la presencia del supervisor", N.Texto)
                Acepta(N)
                Autoriza(N, Usuario, "Lorsanix2024")
                Assert.Contains("no es supervisor", N.Texto)
                Acepta(N)
                Autoriza(N, Supervisor, "Otra2024")
                Assert.Contains("El password es incorrecto", N.Texto)
                Acepta(N)
                Autoriza(N, Supervisor, "Lorsanix2024")
                N.Teclea("txtCantidad", "8", "cmdAceptaCantidadProducto")
                N.Teclea("txtConfirmaCantidad", "8", "cmdAceptaConfirmaCantidad")
                Assert.Contains("Faltan 2 unidades para el producto V4P", N.Texto)
                N.Clic(N.Nombre("cmdAceptaAjuste"))
                Assert.Contains("Producto validado", N.Texto)
                EtiquetaCargada(DB, "8")
                Assert.Equal("2", DB.ObtienePrimerDato("Select Cantidad From TransConjunto Where IDConjunto = 'V4C1' And IDTipoTransaccion = 13"))
                Assert.Equal("8", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'V4C1'"))
            End Sub)
    End Sub

    ' A label line already loaded in part (3 of its 10 picked) takes the 7 pending in full:
    ' the line ends loaded with 10 and nothing is adjusted out of its pallet (no transaction 13).
    <Fact>
    Public Sub CargaDelPendienteNoAjustaLoYaCargado()
        If EnOtroDominio() Then Return
        Dim Datos As String = DatosSalida.Embarque("W6", 1900, "W6SUP") & ";" &
            " Update DetalleEmbarque Set IDEstadoEmbarque = 6, IDEstadoSurtido = 6, IDEstadoCarga = 1, CargaCamion = 'SI' Where IDEmbarque = 'W6EMB';" &
            " Update DetalleSalida Set CantidadSurtida = 10, CantidadCargada = 3 Where IDDocumentoSalida = 'W6DS';" &
            DatosSalida.Surtida("W6", 1900, 1, "10:00", 10, "W6C1") & ";" &
            " Update RegistroSurtido Set CantidadCargada = 3 Where IDEmbarque = 'W6EMB'"
        DatosPrueba.Corre("W6RF", DatosSalida.BorraEmbarque("W6", 1900, "W6SUP"), Datos,
            Sub(DB)
                Dim Carga As New LORSANIX.CargaCamion_Class
                Carga.ApartaEtiqueta("W6EM1", "W6RF")
                Assert.False(Carga.Err, Carga.ErrorStr)
                Carga.RegistraCarga("W6EM1", "W6RF", 1, 1, "W6P", 1, 7)
                Assert.False(Carga.Err, Carga.ErrorStr)
                Assert.Equal("10", DB.ObtienePrimerDato("Select CantidadCargada From RegistroSurtido Where EtiquetaMaestra = 'W6EM1'"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From TransConjunto Where IDConjunto = 'W6C1' And IDTipoTransaccion = 13"))
            End Sub, "OPERADOR")
    End Sub

    ' The product weighed (Pesar), and the label holding 14 of V4P on two lines of V4DS (10 from V4C1,
    ' 4 from V4C2).
    Private Shared ReadOnly ConPeso As String = "; Update CriterioSurtido Set Pesar = 'SI' Where IDCompania = 1 And IDProducto = 'V4P';" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEstadoCalidad, IDEstadoAsignacion, UnidadXCaja, CajaXConjunto, IDEmbarque, IDDetalleEmbarque, SecuenciaCarga, CantidadRequerida, CantidadAsignada, CantidadSurtida)" &
        " Values ('V4DS', 2, 0, 1, 'V4P', 'A', 2, 5, 2, 'V4EMB', 1, 1, 4, 4, 4);" &
        " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, UnidadXCaja, CajaXConjunto, IDDocumentoIngreso, IDDetalleIngreso)" &
        " Values ('V4C2', 1, 'V4P', 1, 3400, 'A', 1, 'PZA', 4, 5, 2, 'V4DI', 1);" & DatosSalida.Surtida("V4", 3400, 2, "10:05", 4, "V4C2")
    Private Const QuitaConPeso As String = "Delete From Conjunto Where IDConjunto = 'V4C2'; Delete From TransConjunto Where IDConjunto = 'V4C2'; Delete From HistTransConjunto Where IDConjunto = 'V4C2';"

    ' ra_Carga with the weighed label of ConPeso: 6 and 5 weighed and closed short need the supervisor,
    ' and the 3 missing are charged to the line chosen from the list (line 2), so 10 load on line 1 and 1
    ' on line 2.
    <Fact>
    Public Sub CargaConPesoCargaElFaltanteALaLineaElegida()
        If EnOtroDominio() Then Return
        ConSurtido(ConPeso, QuitaConPeso,
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("1")
                N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
                N.Teclea("txtEtiquetaM", "V4EM1", "cmdAceptaEtiquetaM")
                N.Teclea("txtCantidad", "6", "cmdAceptaCantidadConPeso")
                N.Teclea("txtCantidad", "5", "cmdAceptaCantidadConPeso")
                Assert.Contains("11", N.Texto)
                N.Clic(N.Nombre("cmdCierraCargaProducto"))
                Assert.Contains("Se requiere la presencia del supervisor", N.Texto)
                Acepta(N)
                Autoriza(N, Supervisor, "Lorsanix2024")
                Assert.Contains("Faltan 3 unidades para el producto", N.Texto)
                N.Clic(N.Nombre("cmdAceptaAjuste"))
                N.Clic(N.Nombre("olDoctos"), "s1")
                Assert.Contains("IDDetalleSalida 2", N.Texto)
                N.Clic(N.Nombre("olDoctos"), "c1:Seleccionar")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Producto validado", N.Texto)
                Assert.Equal("7|10|", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', CantidadCargada, '|', IfNull(CantidadFaltante, '')) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1' And IDDetalleSalida = 1"))
                Assert.Equal("7|1|3", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', CantidadCargada, '|', IfNull(CantidadFaltante, '')) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1' And IDDetalleSalida = 2"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select CantidadCargada From DetalleSalida Where IDDocumentoSalida = 'V4DS' And IDDetalleSalida = 2"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Cantidad From TransConjunto Where IDConjunto = 'V4C2' And IDTipoTransaccion = 6"))
            End Sub)
    End Sub

    ' At the dock and label of ConPeso (ra_Carga or ra_Carga2), Peso weighed is closed short, the
    ' supervisor approves and the loss is accepted: the lines are listed.
    Private Shared Function PesaCorto(ByVal N As Navegador, ByVal Peso As String) As Navegador
        N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
        N.Teclea("txtEtiquetaM", "V4EM1", "cmdAceptaEtiquetaM")
        N.Teclea("txtCantidad", Peso, "cmdAceptaCantidadConPeso")
        Acepta(N.Clic(N.Nombre("cmdCierraCargaProducto")))
        Return Autoriza(N, Supervisor, "Lorsanix2024").Clic(N.Nombre("cmdAceptaAjuste"))
    End Function

    ' ra_Carga: 8 of the 14 weighed leave 6 missing; line 2 takes its 4, and line 1, chosen next, the
    ' 2 left.
    <Fact>
    Public Sub CargaConPesoRepartePorLineasSoloElFaltante()
        If EnOtroDominio() Then Return
        ConSurtido(ConPeso, QuitaConPeso,
            Sub(DB)
                Dim N As Navegador = PesaCorto(CargaDesdeMenu("1"), "8")
                N.Clic(N.Nombre("olDoctos"), "c1:Seleccionar")
                N.Clic(N.Nombre("olDoctos"), "c0:Seleccionar")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("4|2", DB.ObtienePrimerDato("Select Concat(Max(CantidadFaltante), '|', Min(CantidadFaltante)) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1'"))
            End Sub)
    End Sub

    ' ra_Carga2: the same 6 missing spread over the two lines.
    <Fact>
    Public Sub Carga2ConPesoRepartePorLineasSoloElFaltante()
        If EnOtroDominio() Then Return
        ConSurtido(ConPeso, QuitaConPeso,
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("9")
                PesaCorto(N.Abre("/LORSANIX/Radio/Carga/ra_Carga2.aspx"), "8")
                N.Clic(N.Nombre("olDoctos"), "c1:Seleccionar")
                N.Clic(N.Nombre("olDoctos"), "c0:Seleccionar")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("4|2", DB.ObtienePrimerDato("Select Concat(Max(CantidadFaltante), '|', Min(CantidadFaltante)) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1'"))
            End Sub)
    End Sub

    ' ra_Carga and ra_Carga2, opened by a user with no single warehouse, show the error screen and
    ' stay on the page.
    <Fact>
    Public Sub CargaMuestraElErrorDeBodegaDelUsuario()
        If EnOtroDominio() Then Return
        ConSurtido("", "",
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("9")
                DB.EjecutaQuery("Delete From UsuarioBodegaCompania Where IDUsuario = 'V4RF'")
                For Each Pagina As String In {"Radio/Carga/ra_Carga.aspx", "Radio/Carga/ra_Carga2.aspx"}
                    DB.EjecutaQuery("Delete From VariablesRF Where IDUsuario = 'V4RF'")
                    Assert.Equal(Pagina, N.Abre("/LORSANIX/" & Pagina).Pagina)
                    Assert.Contains("el usuario contiene más de una bodega", N.Texto)
                Next
            End Sub)
    End Sub

    ' ra_Carga refuses a dock whose shipment is not loading by truck, a label of another
    ' shipment and a label already loaded, each time back at the form that asked for it; a product
    ' checked at loading (VerificaProductoCarga) must be scanned, an unknown code is refused, and
    ' cancelling there releases the label and goes back to the menu.
    <Fact>
    Public Sub CargaDirigidaRechazaAndenEtiquetaYProducto()
        If EnOtroDominio() Then Return
        ConSurtido(";" &
            " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDAnden)" &
            " Values ('V4DS', 1, 0, '2024-03-05 11:00:00', 1, 'V4P', 'V4EMB2', 1, 1, 3, 5, 'V4EM2', 3401);" &
            " Update RegistroSurtido Set IDEstadoRegistroSurtido = 7 Where EtiquetaMaestra = 'V4EM1';" &
            " Insert Into RegistroSurtido (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, IDBodega, CantidadSurtida, IDEstadoRegistroSurtido, EtiquetaMaestra, IDAnden)" &
            " Values ('V4DS', 1, 0, '2024-03-05 12:00:00', 1, 'V4P', 'V4EMB', 1, 1, 1, 5, 'V4EM3', 3400);" &
            " Update DetalleEmbarque Set CargaCamion = 'NO' Where IDEmbarque = 'V4EMB';" &
            " Update CriterioSurtido Set VerificaProductoCarga = 'SI' Where IDCompania = 1 And IDProducto = 'V4P'",
            "Delete From RegistroSurtido Where IDEmbarque = 'V4EMB2';",
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("1")
                N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
                Assert.Contains("no esta configurado para carga de camión", N.Texto)
                Acepta(N)
                DB.EjecutaQuery("Update DetalleEmbarque Set CargaCamion = 'SI' Where IDEmbarque = 'V4EMB'")
                N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
                N.Teclea("txtEtiquetaM", "V4EM2", "cmdAceptaEtiquetaM")
                Assert.Contains("La etiqueta no pertenece al surtido del anden indicado", N.Texto)
                Acepta(N)
                N.Teclea("txtEtiquetaM", "V4EM1", "cmdAceptaEtiquetaM")
                Assert.Contains("La etiqueta ya fue validada para carga", N.Texto)
                Acepta(N)
                N.Teclea("txtEtiquetaM", "V4EM3", "cmdAceptaEtiquetaM")
                Assert.Equal("6|V4RF", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', IDUsuario) From RegistroSurtido Where EtiquetaMaestra = 'V4EM3'"))
                N.Teclea("txtValProducto", "V4X", "cmdAceptaValProducto")
                Assert.Contains("El producto indicado no existe en el sistema", N.Texto)
                Acepta(N)
                N.Clic(N.Nombre("cmdCancelaValProducto"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Carga", N.Pagina)
                Assert.Equal("5|", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', IfNull(IDUsuario, '')) From RegistroSurtido Where EtiquetaMaestra = 'V4EM3'"))
                Assert.Equal("5|", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', IfNull(IDUsuario, '')) From RegistroSurtido Where EtiquetaMaestra = 'V4EM2'"))
            End Sub)
    End Sub

    ' Carga por producto (ra_CargaProducto, menu Carga 2): at the label the product is scanned
    ' (an unknown code is refused); "Cantidad" loads 6, a plain scan loads one unit (the code is no
    ' box's DUN14) and 3 more close the label's row; more than is left is refused.
    <Fact>
    Public Sub CargaPorProductoCargaLoEscaneado()
        If EnOtroDominio() Then Return
        ConSurtido("", "",
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("2")
                Assert.Equal("Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Producto", N.Pagina)
                N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
                N.Teclea("txtEtiquetaM", "V4EM1", "cmdAceptaEtiquetaM")
                N.Teclea("txtIDProducto", "V4X", "cmdCantidadProducto")
                Assert.Contains("El producto indicado no existe en el sistema", N.Texto)
                Acepta(N)
                N.Teclea("txtIDProducto", "V4P", "cmdCantidadProducto")
                Assert.Contains("Aceite", N.Texto)
                N.Teclea("txtCantidad", "6", "cmdAceptaCantidadProducto")
                N.Teclea("txtIDProducto", "V4P", "cmdAceptaProducto")
                Assert.Equal("5|7", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', CantidadCargada) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1'"))
                N.Teclea("txtIDProducto", "V4P", "cmdCantidadProducto")
                N.Teclea("txtCantidad", "4", "cmdAceptaCantidadProducto")
                Assert.Contains("es menor a la cantidad indicada para cargar", N.Texto)
                Acepta(N)
                N.Teclea("txtCantidad", "3", "cmdAceptaCantidadProducto")
                Assert.Contains(N.Nombre("txtIDProducto"), N.Html)
                Assert.Equal("7|10", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', CantidadCargada) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1'"))
                Assert.Equal("10", DB.ObtienePrimerDato("Select CantidadCargada From DetalleSalida Where IDDocumentoSalida = 'V4DS'"))
                Assert.Equal("3", DB.ObtienePrimerDato("Select IDEstadoCarga From DetalleEmbarque Where IDEmbarque = 'V4EMB'"))
            End Sub)
    End Sub

    ' Carga por etiqueta (ra_CargaProducto, menu Carga 3): the master label alone loads all it
    ' holds, and the page asks for the next label.
    <Fact>
    Public Sub CargaPorEtiquetaCargaLaEtiquetaCompleta()
        If EnOtroDominio() Then Return
        ConSurtido("", "",
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("3")
                Assert.Equal("Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Etiqueta", N.Pagina)
                N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
                N.Teclea("txtEtiquetaM", "V4EM1", "cmdAceptaEtiquetaM")
                Assert.Contains("Registro de carga de etiqueta con éxito", N.Texto)
                Acepta(N)
                Assert.Contains(N.Nombre("txtEtiquetaM"), N.Html)
                Assert.Equal("7|10", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, '|', CantidadCargada) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1'"))
                Assert.Equal("10", DB.ObtienePrimerDato("Select Cantidad From TransConjunto Where IDConjunto = 'V4C1' And IDTipoTransaccion = 6"))
            End Sub)
    End Sub

    ' Destinations V4D20 (labels V4EM20A and V4EM20B to load) and V4D21 (V4EM21 loaded, V4EM22 to load)
    ' of zone 3420; the loads they send to the interface DB are removed with them.
    Private Const Destinos As String = "Insert Into Zona (IDZona, Nombre) Values (3420, 'Zona V4');" &
        " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('V4D20', 1, 4, 3, 3420, 'Tienda V4', 'Tienda V4'), ('V4D21', 1, 4, 3, 3420, 'Bodega V4', 'Bodega V4');" &
        " Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, IDBodega, IDDestino, Prioridad) Values ('V4EM20A', 1, 1, 'V4D20', 1), ('V4EM20B', 1, 1, 'V4D20', 2), ('V4EM22', 1, 1, 'V4D21', 1);" &
        " Insert Into CargaEmbarque (EtiquetaMaestra, IDEstadoCarga, IDBodega, IDDestino, IDEmbarque) Values ('V4EM21', 2, 1, 'V4D21', 'V4CAR21')"
    Private Const QuitaDestinos As String = "Delete From CargaEmbarque Where IDDestino In ('V4D20', 'V4D21'); Delete From Destino Where IDDestino In ('V4D20', 'V4D21'); Delete From Zona Where IDZona = 3420"

    ' Runs Prueba on Destinos with the RF user, removing them and their exported loads however it ends.
    Private Shared Sub ConDestinos(ByVal Prueba As Action(Of LORSANIX.DBNew_Class))
        Dim Interfaz As New LORSANIX.DBNew_Class
        Interfaz.TipoDB = "strConnInterfaz"
        Try
            DatosPrueba.Corre(Usuario, QuitaDestinos, Destinos, Prueba, "OPERADOR")
        Finally
            Interfaz.EjecutaQuery("Delete From DetalleCargaExportacion Where EtiquetaMaestra Like 'V4EM2%'")
        End Try
    End Sub

    ' Carga por destino (ra_CargaEmbarque, menu Carga 8): the destination shows its next label by
    ' priority; both labels load under one new load number, and with none left the page asks for the
    ' destination again.
    <Fact>
    Public Sub CargaEmbarqueCargaLasEtiquetasDelDestino()
        If EnOtroDominio() Then Return
        ConDestinos(
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("8")
                Assert.Equal("Radio/Carga/ra_CargaEmbarque.aspx", N.Pagina)
                N.Teclea("txtIDDestino", "V4D20", "cmdAceptaDestino")
                Assert.Contains("Tienda V4", N.Texto)
                Assert.Contains("V4EM20A", N.Texto)
                N.Teclea("txtEtiquetaMaestra", "V4EM20A", "cmdAceptaEtiqueta")
                Assert.Contains("V4EM20B", N.Texto)
                N.Teclea("txtEtiquetaMaestra", "V4EM20B", "cmdAceptaEtiqueta")
                Assert.Contains("No existen Etiquetas para el destino por cargar", N.Texto)
                Acepta(N)
                Assert.Contains(N.Nombre("txtIDDestino"), N.Html)
                Dim Carga As String = DB.ObtienePrimerDato("Select IDEmbarque From CargaEmbarque Where EtiquetaMaestra = 'V4EM20A' And IDEstadoCarga = 2 And IDUsuario = 'V4RF'")
                Assert.NotNull(Carga)
                Assert.Equal(Carga, DB.ObtienePrimerDato("Select IDEmbarque From CargaEmbarque Where EtiquetaMaestra = 'V4EM20B' And IDEstadoCarga = 2 And IDUsuario = 'V4RF'"))
            End Sub)
    End Sub

    ' ra_CargaEmbarque refuses an unknown destination, a destination with nothing to load, a
    ' label already loaded, one of another destination and one that does not exist, each time back
    ' at the form that asked for it.
    <Fact>
    Public Sub CargaEmbarqueRechazaDestinoYEtiquetaAjenos()
        If EnOtroDominio() Then Return
        ConDestinos(
            Sub(DB)
                DB.EjecutaQuery("Update CargaEmbarque Set IDEstadoCarga = 2 Where EtiquetaMaestra = 'V4EM22'")
                Dim N As Navegador = CargaDesdeMenu("8")
                N.Teclea("txtIDDestino", "V4D99", "cmdAceptaDestino")
                Assert.Contains("Falta información en la entidad Destino", N.Texto)
                Acepta(N)
                N.Teclea("txtIDDestino", "V4D21", "cmdAceptaDestino")
                Assert.Contains("No existen etiquetas por cargar", N.Texto)
                Acepta(N)
                DB.EjecutaQuery("Update CargaEmbarque Set IDEstadoCarga = 1 Where EtiquetaMaestra = 'V4EM22'")
                N.Teclea("txtIDDestino", "V4D20", "cmdAceptaDestino")
                N.Teclea("txtEtiquetaMaestra", "V4EM21", "cmdAceptaEtiqueta")
                Assert.Contains("La etiqueta ya fue cargada", N.Texto)
                Acepta(N)
                N.Teclea("txtEtiquetaMaestra", "V4EM22", "cmdAceptaEtiqueta")
                Assert.Contains("La etiqueta maestra no corresponde al destino seleccionado", N.Texto)
                Acepta(N)
                N.Teclea("txtEtiquetaMaestra", "V4EM99", "cmdAceptaEtiqueta")
                Assert.Contains("La etiqueta maestra no existe", N.Texto)
                Acepta(N)
                Assert.Contains(N.Nombre("txtEtiquetaMaestra"), N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From CargaEmbarque Where IDDestino In ('V4D20', 'V4D21') And IDEstadoCarga = 2 And IDUsuario = 'V4RF'"))
            End Sub)
    End Sub

    ' The remission truck at dock 3402 (free of shipments) for the label V4EM1 picked at dock 3400 for
    ' destination 3403 (remission keys destinations by number); what the remission makes is removed
    ' with it: the new exit document (its reference V4DS), the dock's documents and the logical
    ' container V4EM1.
    Private Const Remision As String = "; Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('3403', 1, 4, 3, 3400, 'Tienda 3403', 'Tienda 3403');" &
        " Update DocumentoSalida Set IDDestino = '3403' Where IDDocumentoSalida = 'V4DS';" &
        " Update RegistroSurtido Set IDUbicacionDestino = 3400 Where EtiquetaMaestra = 'V4EM1';" &
        " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, PesoMaximo, VolumenMaximo, CargaPiso) Values (1, 3402, 4, 1, 2, 1, 'Camion V4', 1000, 1000, 'NO')"
    Private Const QuitaRemision As String = "Delete From DetalleSalida Where IDDocumentoSalida In (Select IDDocumentoSalida From DocumentoSalida Where DocumentoReferencia = 'V4DS');" &
        " Delete From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno In (Select IDDocumentoMovimientoInterno From TransConjunto Where IDConjunto = 'V4C1');" &
        " Delete From DetalleConjuntoTraspaso Where IDConjunto = 'V4C1'; Delete From AndenDoctoSalida Where IDAnden = 3402;" &
        " Delete From DocumentoSalida Where DocumentoReferencia = 'V4DS'; Delete From Anden Where IDBodega = 1 And IDAnden = 3402;" &
        " Delete From Contenedor Where IDContenedor = 'V4EM1'; Delete From Destino Where IDDestino = '3403';"

    ' Carga de camión de remisión (ra_CamionRemision, in no menu: opened by its address): the
    ' truck's dock and a master label picked at another dock move the label's pallet to a new exit
    ' document of the truck's dock; back at the dock, Remisionar closes the truck: the document's line
    ' is picked from the pallet and the dock's document is loaded.
    <Fact>
    Public Sub CamionRemisionCargaYCierraElCamion()
        If EnOtroDominio() Then Return
        ConSurtido(Remision, QuitaRemision,
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("9")
                N.Abre("/LORSANIX/Radio/Carga/ra_CamionRemision.aspx")
                Assert.Equal("", N.ErrorServidor)
                N.Teclea("txtAndenID", "3402", "cmdAceptaAnden")
                N.Teclea("txtEtiquetaM", "V4EM1", "cmdAceptaEtiquetaM")
                Assert.Contains("Se registro la Carga del Contenedor al Camión", N.Texto)
                Dim Documento As String = DB.ObtienePrimerDato("Select IDDocumentoSalida From DocumentoSalida Where DocumentoReferencia = 'V4DS'")
                Assert.NotNull(Documento)
                Assert.Equal("V4P|10|V4C1", DB.ObtienePrimerDato("Select Concat(IDProducto, '|', CantidadRequerida, '|', EtiquetaMaestra) From DetalleSalida Where IDDocumentoSalida = '" & Documento & "'"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RegistroSurtido Where EtiquetaMaestra = 'V4EM1'"))
                N.Clic(N.Nombre("cmdRegresar"))
                N.Teclea("txtAndenID", "3402", "cmdAceptaAnden")
                N.Clic(N.Nombre("cmdRemisiona"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Se Cerró la Carga del Camión", N.Texto)
                Assert.Equal("10|3", DB.ObtienePrimerDato("Select Concat(CantidadSurtida, '|', IDEstadoSurtido) From DetalleSalida Where IDDocumentoSalida = '" & Documento & "'"))
                Assert.Equal("3402|SI", DB.ObtienePrimerDato("Select Concat(IDAnden, '|', CargaCamion) From AndenDoctoSalida Where IDDocumentoSalida = '" & Documento & "'"))
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoAnden From Anden Where IDBodega = 1 And IDAnden = 3402"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleConjuntoTraspaso Where IDConjunto = 'V4C1' And IDDocumentoSalida = '" & Documento & "'"))
                N.Clic(N.Nombre("cmdRegresar"))
                N.Teclea("txtAndenID", "3402", "cmdAceptaAnden")
                Assert.Contains("El anden ya se encuentra cerrado, proceda al remisionado", N.Texto)
            End Sub)
    End Sub

    ' ra_CamionRemision refuses a dock a shipment is using, a label not waiting at a dock and
    ' closing a truck with nothing loaded, each time back at the form that asked for it.
    <Fact>
    Public Sub CamionRemisionRechazaAndenEnUsoYEtiquetaAjena()
        If EnOtroDominio() Then Return
        ConSurtido(Remision, QuitaRemision,
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("9")
                N.Abre("/LORSANIX/Radio/Carga/ra_CamionRemision.aspx")
                N.Teclea("txtAndenID", "3400", "cmdAceptaAnden")
                Assert.Contains("El Anden seleccionado esta en uso por otro proceso", N.Texto)
                Acepta(N)
                N.Teclea("txtAndenID", "3402", "cmdAceptaAnden")
                N.Teclea("txtEtiquetaM", "V4EM9", "cmdAceptaEtiquetaM")
                Assert.Contains("La etiqueta proporcionada no es valida o no se encuentra en el anden es espera de ser cargada", N.Texto)
                Acepta(N)
                N.Clic(N.Nombre("cmdRemisiona"))
                Assert.Contains("El andén no puede remisionarse por que no contiene tarimas cargadas", N.Texto)
                Acepta(N)
                Assert.Contains(N.Nombre("txtEtiquetaM"), N.Html)
                Assert.Equal("5", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'V4EM1'"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From AndenDoctoSalida Where IDAnden = 3402"))
            End Sub)
    End Sub

    ' The staging location 3410 (use 7, for master labels) and the storage location 3411 (use 1) of
    ' nave 3410.
    Private Const Ubicaciones As String = "; Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (1, 3410, 3410, 1, 1, 'V4', 1, 1, 1, 1, 7, 1, 1, 2, 5, 10, 'PREEMB-V4'), (1, 3411, 3410, 1, 1, 'V4', 2, 1, 1, 1, 1, 1, 1, 3, 1, 10, 'RACK-V4')"
    Private Const QuitaUbicaciones As String = "; Delete From Ubicacion Where IDBodega = 1 And IDUbicacion In (3410, 3411)"

    ' Traspaso de etiqueta maestra (ra_UbicaEtiquetaMaestra, menu Carga 7): a label to load shows
    ' its destination and is staged at a location for master labels; the page asks for the next label,
    ' and the destination's loading (ra_CargaEmbarque) then shows the label's aisle and position.
    <Fact>
    Public Sub UbicaEtiquetaMaestraLaDejaEnLaUbicacion()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, QuitaDestinos & QuitaUbicaciones, Destinos & Ubicaciones,
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("7")
                Assert.Equal("Radio/Carga/ra_UbicaEtiquetaMaestra.aspx", N.Pagina)
                N.Teclea("txtEtiquetaMaestra", "V4EM20A", "cmdAceptaEtiqueta")
                Assert.Contains("Tienda V4", N.Texto)
                N.Teclea("txtIDUbicacion", "3410", "cmdAceptaUbicacion")
                Assert.Contains(N.Nombre("txtEtiquetaMaestra"), N.Html)
                Assert.Equal("3410|1", DB.ObtienePrimerDato("Select Concat(IDUbicacion, '|', IDEstadoCarga) From CargaEmbarque Where EtiquetaMaestra = 'V4EM20A'"))
                N.Clic(N.Nombre("cmdCancelaEtiqueta"))
                N.Llena(N.Nombre("txtOpcionMenuCargaCamion"), "8").Clic(N.Nombre("cmdAceptaOpcionCargaCamion"))
                N.Teclea("txtIDDestino", "V4D20", "cmdAceptaDestino")
                Assert.Contains("Etiqueta maestra: V4EM20A Pasillo: V4 Lado: 1 Posición X, Y: 2, 5", N.Texto)
            End Sub, "OPERADOR")
    End Sub

    ' ra_UbicaEtiquetaMaestra refuses a label already loaded, one that does not exist, and a
    ' location that is not a number, does not exist or is not for master labels.
    <Fact>
    Public Sub UbicaEtiquetaMaestraRechazaEtiquetaYUbicacion()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, QuitaDestinos & QuitaUbicaciones, Destinos & Ubicaciones,
            Sub(DB)
                Dim N As Navegador = CargaDesdeMenu("7")
                N.Teclea("txtEtiquetaMaestra", "V4EM21", "cmdAceptaEtiqueta")
                Assert.Contains("La etiqueta ya fue cargada", N.Texto)
                Acepta(N)
                N.Teclea("txtEtiquetaMaestra", "V4EM99", "cmdAceptaEtiqueta")
                Assert.Contains("La etiqueta maestra no existe", N.Texto)
                Acepta(N)
                N.Teclea("txtEtiquetaMaestra", "V4EM20B", "cmdAceptaEtiqueta")
                N.Teclea("txtIDUbicacion", "A1", "cmdAceptaUbicacion")
                Assert.Contains("La ubicacion debe ser numerica", N.Texto)
                Acepta(N)
                N.Teclea("txtIDUbicacion", "3499", "cmdAceptaUbicacion")
                Assert.Contains("La ubicacion no existe", N.Texto)
                Acepta(N)
                N.Teclea("txtIDUbicacion", "3411", "cmdAceptaUbicacion")
                Assert.Contains("no corresponde para este modulo", N.Texto)
                Acepta(N)
                Assert.Contains(N.Nombre("txtIDUbicacion"), N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From CargaEmbarque Where IDDestino In ('V4D20', 'V4D21') And IDUbicacion Is Not Null"))
            End Sub, "OPERADOR")
    End Sub
End Class
