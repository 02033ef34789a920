Imports Xunit

' RF jobs of packing, replenishment and extraction to production: the RF user V5RF
' signs in at ra_Index2, reaches the page by the menus' option numbers and walks its forms on rows of
' its own (ids V5..., numbers 3500-3599).
Public Class RadioEmpaqueTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "V5RF"
    Private Const Modelo As String = "OPERADOR"
    Private Const Entrada As String = "/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx"

    ' The RF user (made by Corre, a copy of OPERADOR), new and with no task pending, signs in at ra_Index2.
    Private Shared Function FirmaRF() As Navegador
        Dim N As New Navegador("")
        N.Abre(Entrada)
        Return N.Llena(N.Nombre("txtIDUsuario"), Usuario.ToLower()).Llena(N.Nombre("txtPassword"), "Lorsanix2024").Clic(N.Nombre("cmdAceptaDatos"))
    End Function

    ' Signed in, the RF user picks option Principal of the main menu, then option Opcion of that
    ' submenu (its field txtOpcionMenu<Submenu>, its command cmdAceptaOpcion<Comando>).
    Private Shared Function DesdeMenu(ByVal Principal As String, ByVal Submenu As String, ByVal Comando As String, ByVal Opcion As String) As Navegador
        Dim N As Navegador = FirmaRF()
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Principal).Clic(N.Nombre("cmdAceptaOpcionMain"))
        N.Llena(N.Nombre("txtOpcionMenu" & Submenu), Opcion).Clic(N.Nombre("cmdAceptaOpcion" & Comando))
        SinError(N)
        Return N
    End Function

    ' Raises the postback of the first link of the page whose control name ends in Id (a template's
    ' LinkButton or a list's item).
    Private Shared Function Liga(ByVal N As Navegador, ByVal Id As String) As Navegador
        Return N.Evento(System.Text.RegularExpressions.Regex.Match(N.Html, "__doPostBack\(&#39;([^&]*" & Id & ")&#39;|__doPostBack\('([^']*" & Id & ")'").Groups.Cast(Of System.Text.RegularExpressions.Group).Skip(1).First(Function(G) G.Success).Value)
    End Function

    ' The packing list a closed packing label of the RF user leaves in the label spool folder (its
    ' text, the file removed; Nothing removes a list left by an earlier run).
    Private Shared Function ListaDeEmpaque() As String
        Dim Archivo As String = System.Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta") & Usuario & "Empaque01.txt"
        Dim Texto As String = If(System.IO.File.Exists(Archivo), System.IO.File.ReadAllText(Archivo), Nothing)
        System.IO.File.Delete(Archivo)
        Return Texto
    End Function

    ' Master label V5EE3501 picked (state 2) with 6 of V5P3501 for document V5DS3501 of output type 3501
    ' (its picking configuration asks no product confirmation), and the empty packing label V5EP3501.
    Private Shared ReadOnly Empaque As String = DatosSalida.CajaEmpacada("V5", 3501, 2, "NULL") & ";" &
        " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (3501, 'Salida V5'); Update DocumentoSalida Set IDTipoSalida = 3501 Where IDDocumentoSalida = 'V5DS3501';" &
        DatosPrueba.ConfiguracionSurtido(3501, 3501) & ";" &
        " Insert Into EtiquetaEmpaque (EtiquetaEmpaque, IDBodega, IDEmbarque, CantidadEmpaque) Values ('V5EP3501', 1, 'V5EMB3501', 0)"
    Private Shared ReadOnly LimpiaEmpaque As String = DatosSalida.BorraCajaEmpacada("V5", 3501) & ";" &
        " Delete From TipoSalida Where IDTipoSalida = 3501; Delete From ConfiguracionSurtido Where IDTipoSalida = 3501;" &
        " Delete From EtiquetaEmpaque Where EtiquetaEmpaque = 'V5EP3501'; Delete From DetalleTareaSurtido Where IDEmbarque = 'V5EMB3501'; Delete From TransConjunto Where IDConjunto = 'V5C3501'; Delete From CargaEmbarque Where EtiquetaMaestra Like 'V5%'"

    ' ra_EmpaqueSurtido: from Carga/Empaque, the master label's document is chosen, the packing
    ' label scanned and one piece of the product packed (a part: the page asks to confirm); closing the
    ' packing label leaves that piece in it, packed (state 7, user freed) and queued for loading, the rest
    ' in the master label, and its packing list in the label spool folder.
    <Fact>
    Public Sub EmpaqueSurtidoEmpacaUnaPiezaYCierraLaEtiqueta()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaque, Empaque,
            Sub(DB)
                ListaDeEmpaque()
                Dim N As Navegador = DesdeMenu("5", "CargaCamion", "CargaCamion", "5")
                Assert.Equal("Radio/Empaque/ra_EmpaqueSurtido.aspx", N.Pagina)
                N.Llena(N.Nombre("txtEtiquetaMaestra"), "V5EE3501").Clic(N.Nombre("cmdAceptarEtiqMaestra"))
                Muestra(N, "V5DS3501")
                N.Sigue("IDDocumentoSalida=V5DS3501")
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EP3501").Clic(N.Nombre("cmdAceptarEtiqEmpaque"))
                SinError(N)
                N.Llena(N.Nombre("txtCantidadProducto"), "V5P3501").Clic(N.Nombre("cmdAceptarCantProducto"))
                Muestra(N, "Está empacando una parcialidad para el producto: Libro V5")
                N.Clic(N.Nombre("cmdAceptarCantidadMenor"))
                SinError(N)
                Muestra(N, "V5EP3501")
                N.Clic(N.Nombre("cmdCerrarEtiqueta"))
                SinError(N)
                Assert.Equal("1|7|V5EE3501|", DB.ObtienePrimerDato("Select Concat(CantidadSurtida, '|', IDEstadoRegistroSurtido, '|', EtiquetaEmpaque, '|', IfNull(IDUsuario, '')) From RegistroSurtido Where EtiquetaMaestra = 'V5EP3501'"))
                Assert.Equal("V5D3501|1", DB.ObtienePrimerDato("Select Concat(IDDestino, '|', IDEstadoCarga) From CargaEmbarque Where EtiquetaMaestra = 'V5EP3501'"))
                Assert.Equal("5|2", DB.ObtienePrimerDato("Select Concat(CantidadSurtida, '|', IDEstadoRegistroSurtido) From RegistroSurtido Where EtiquetaMaestra = 'V5EE3501'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Cantidad From TransConjunto Where IDConjunto = 'V5C3501' And IDTipoTransaccion = 66 And IDContenedor = 'V5EP3501'"))
                Dim Lista As String = ListaDeEmpaque()
                Assert.Contains("Destino:   Tienda V5" & vbCrLf & "Empaque:   V5EP3501" & vbCrLf & "Usuario:   V5RF", Lista)
                Assert.Contains("Documento de Salida: V5DS3501", Lista)
                Muestra(N, "V5DS3501")
            End Sub, Modelo)
    End Sub

    ' ra_EmpaqueSurtido: what the page refuses: a master label with nothing picked to pack, a
    ' packing label the warehouse lacks, several pieces at once when the company packs one by one, and
    ' closing a packing label with nothing in it.
    <Fact>
    Public Sub EmpaqueSurtidoRechazaEtiquetasYCantidadesInvalidas()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaque, Empaque,
            Sub(DB)
                Dim N As Navegador = DesdeMenu("5", "CargaCamion", "CargaCamion", "5")
                N.Llena(N.Nombre("txtEtiquetaMaestra"), "V5EE3599").Clic(N.Nombre("cmdAceptarEtiqMaestra"))
                Muestra(N, "No tiene productos para empacar la etiqueta maestra.")
                N.Abre("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido.aspx?EtiquetaMaestra=V5EE3501&IDDocumentoSalida=V5DS3501")
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EP3599").Clic(N.Nombre("cmdAceptarEtiqEmpaque"))
                Muestra(N, "La etiqueta de empaque V5EP3599 no existe para la bodega 1")
                N.Abre("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido.aspx?EtiquetaMaestra=V5EE3501&IDDocumentoSalida=V5DS3501&EtiquetaEmpaque=V5EP3501")
                N.Llena(N.Nombre("txtCantidadProducto"), "2*V5P3501").Clic(N.Nombre("cmdAceptarCantProducto"))
                Muestra(N, "La compania no tiene permiso para Multiple Empaque")
                N.Abre("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido.aspx?EtiquetaMaestra=V5EE3501&IDDocumentoSalida=V5DS3501&EtiquetaEmpaque=V5EP3501")
                N.Clic(N.Nombre("cmdCerrarEtiqueta"))
                Muestra(N, "La etiqueta de empaque esta vacia")
                Assert.Equal("6|2", DB.ObtienePrimerDato("Select Concat(Sum(CantidadSurtida), '|', Max(IDEstadoRegistroSurtido)) From RegistroSurtido Where IDEmbarque = 'V5EMB3501'"))
            End Sub, Modelo)
    End Sub

    ' ra_EmpaqueSurtido: with the output type set to pack several master labels at once, the
    ' master label added (AgregaEtiqMaestra) lists its document to choose.
    <Fact>
    Public Sub EmpaqueSurtidoAgregaEtiquetaMaestraYListaSuDocumento()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaque & "; Delete From Etiqueta Where IDEtiqueta = 3501",
            Empaque & "; Update ConfiguracionSurtido Set EmpaqueMultipleEtiqueta = 'SI' Where IDTipoSalida = 3501; Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (3501, 'Surtido V5', 3, '.txt')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("5", "CargaCamion", "CargaCamion", "5")
                N.Llena(N.Nombre("txtEtiquetaMaestra"), "V5EE3501").Clic(N.Nombre("cmdAgregaEtiqMaestra"))
                SinError(N)
                Muestra(N, "V5DS3501")
            End Sub, Modelo)
    End Sub

    ' ra_EmpaqueSurtido2 (the page's second version, not on the menu): the master label's
    ' document chosen from its list, the packing label scanned and the master label's one piece packed
    ' without asking (all of it); closing leaves it packed and, the shipment's picking task finished, the
    ' shipment ready to close (state 6); back at the master label the page finds nothing left to pack.
    <Fact>
    Public Sub EmpaqueSurtido2EmpacaLaEtiquetaMaestraCompleta()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaque, Empaque & "; Update RegistroSurtido Set CantidadSurtida = 1 Where EtiquetaMaestra = 'V5EE3501';" &
            " Insert Into DetalleTareaSurtido (IDTarea, IDBodega, IDCompania, IDEstadoTarea, IDProducto, IDEmbarque, IDDetalleEmbarque, IDDocumentoSalida, CantidadRequerida, CantidadSurtida) Values (3501, 1, 1, 7, 'V5P3501', 'V5EMB3501', 1, 'V5DS3501', 1, 1);" &
            " Update DetalleEmbarque Set IDTipoAgrupacion = 1 Where IDEmbarque = 'V5EMB3501'",
            Sub(DB)
                Dim N As Navegador = FirmaRF()
                N.Abre("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido2.aspx")
                SinError(N)
                N.Llena(N.Nombre("txtEtiquetaMaestra"), "V5EE3501").Clic(N.Nombre("cmdAceptarEtiqMaestra"))
                Muestra(N, "V5DS3501")
                Liga(N, "cmdIDDocumentoSalida")
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EP3501").Clic(N.Nombre("cmdAceptarEtiqEmpaque"))
                SinError(N)
                N.Llena(N.Nombre("txtCantidadProducto"), "V5P3501").Clic(N.Nombre("cmdAceptarCantProducto"))
                SinError(N)
                Assert.Equal("V5EP3501|1|3|V5EE3501", DB.ObtienePrimerDato("Select Concat(EtiquetaMaestra, '|', CantidadSurtida, '|', IDEstadoRegistroSurtido, '|', EtiquetaEmpaque) From RegistroSurtido Where IDEmbarque = 'V5EMB3501'"))
                Muestra(N, "V5EP3501")
                N.Clic(N.Nombre("cmdCerrarEtiqueta"))
                SinError(N)
                Assert.Equal("7", DB.ObtienePrimerDato("Select IDEstadoRegistroSurtido From RegistroSurtido Where EtiquetaMaestra = 'V5EP3501'"))
                Assert.Equal("6", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'V5EMB3501'"))
                Muestra(N, "No tiene productos para empacar la etiqueta maestra.")
            End Sub, Modelo)
    End Sub

    ' ra_EmpaqueSurtido21 (the hand-held version of the second page): the master label scanned,
    ' Continuar lists its documents, one is selected and the packing label scanned: the data form shows
    ' the master labels chosen and asks for the product, the user's packing label recorded for it.
    <Fact>
    Public Sub EmpaqueSurtido21LlevaDeLaEtiquetaMaestraALosDatosDelEmpaque()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaque, Empaque,
            Sub(DB)
                Dim N As Navegador = FirmaRF()
                N.Abre("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido21.aspx")
                SinError(N)
                N.Llena(N.Nombre("txtEtiquetaMaestra"), "V5EE3501").Clic(N.Nombre("cmdAceptaEtiquetaMaestra"))
                SinError(N)
                N.Clic(N.Nombre("cmdContinuar"))
                Assert.Contains(">V5DS3501</button>", N.Html)
                N.Clic(N.Nombre("olDoctoSalida"), "s0")
                N.Clic(N.Nombre("olDoctoSalida"), "c0:Seleccionar")
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EP3501").Clic(N.Nombre("cmdAceptaEtiquetaEmpaque"))
                SinError(N)
                Muestra(N, "V5EE3501,")
                Assert.Contains("txtProducto", N.Html)
                Assert.Equal("V5DS3501|V5EP3501|frmSelDatos", DB.ObtienePrimerDato("Select Concat(Max(Case NombreVariable When 'IDDocumentoSalida' Then Valor End), '|', Max(Case NombreVariable When 'EtiquetaEmpaque' Then Valor End), '|'," &
                    " Max(Case NombreVariable When 'FormaActual' Then Valor End)) From VariablesRF Where IDUsuario = 'V5RF'"))
            End Sub, Modelo)
    End Sub

    ' ra_EmpaqueSurtido21: on the data form one piece of the master label's product is packed (a
    ' part: the page asks to confirm, and packs nothing before); confirmed, that piece goes to the
    ' packing label, in packing, and the rest stays in the master label.
    <Fact>
    Public Sub EmpaqueSurtido21EmpacaUnaPiezaAlConfirmar()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpaque, Empaque,
            Sub(DB)
                Dim N As Navegador = FirmaRF()
                N.Abre("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido21.aspx")
                N.Llena(N.Nombre("txtEtiquetaMaestra"), "V5EE3501").Clic(N.Nombre("cmdAceptaEtiquetaMaestra"))
                N.Clic(N.Nombre("cmdContinuar"))
                N.Clic(N.Nombre("olDoctoSalida"), "s0")
                N.Clic(N.Nombre("olDoctoSalida"), "c0:Seleccionar")
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EP3501").Clic(N.Nombre("cmdAceptaEtiquetaEmpaque"))
                N.Llena(N.Nombre("txtProducto"), "V5P3501").Clic(N.Nombre("cmdAceptaDatos"))
                SinError(N)
                Muestra(N, "Está empacando una parcialidad para el producto: Libro V5")
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RegistroSurtido Where EtiquetaMaestra = 'V5EP3501'"))
                N.Clic(N.Nombre("cmdAceptarConfirmaCantidadMenor"))
                SinError(N)
                Assert.Equal("1|3|V5EE3501", DB.ObtienePrimerDato("Select Concat(Sum(CantidadSurtida), '|', Max(IDEstadoRegistroSurtido), '|', Max(EtiquetaEmpaque)) From RegistroSurtido Where EtiquetaMaestra = 'V5EP3501'"))
                Assert.Equal("5|2", DB.ObtienePrimerDato("Select Concat(CantidadSurtida, '|', IDEstadoRegistroSurtido) From RegistroSurtido Where EtiquetaMaestra = 'V5EE3501'"))
            End Sub, Modelo)
    End Sub
    ' Packing label V5EE3502 closed (state 7) with 6 of V5P3502 for line 1 of document V5DS3502, shipment
    ' V5EMB3502, weighed 2.5 on the scale.
    Private Shared ReadOnly Empacada As String = DatosSalida.CajaEmpacada("V5", 3502, 7, "2.5") & ";" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEmbarque, IDDetalleEmbarque, CantidadRequerida, CantidadSurtida, Observacion)" &
        " Values ('V5DS3502', 1, 0, 1, 'V5P3502', 'V5EMB3502', 1, 6, 6, 'Fragil V5')"
    Private Shared ReadOnly LimpiaEmpacada As String = DatosSalida.BorraCajaEmpacada("V5", 3502) & "; Delete From DetalleSalida Where IDDocumentoSalida = 'V5DS3502'"

    ' ra_ReimpresionEtiquetaEmpaque: from Carga/Empaque, the closed packing label, weighed on
    ' scale 3502, is reprinted: its label, from the warehouse's reprint template (3502 for the test),
    ' with its document, destination and weight, goes to the label spool folder.
    <Fact>
    Public Sub ReimpresionEtiquetaEmpaqueDejaLaEtiquetaEnLaCola()
        If EnOtroDominio() Then Return
        Dim Archivo As String = System.Configuration.ConfigurationSettings.AppSettings("strRutaEtiqueta") & "V5RFEmpaqueV5EE3502.txt"
        Dim Plantilla As String = New DBNew_Class().ObtienePrimerDato("Select IfNull(IDEtiquetaEmpaqueReimpresion, 'Null') From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1")
        System.IO.File.Delete(Archivo)
        Try
            DatosPrueba.Corre(Usuario, LimpiaEmpacada & "; Delete From Bascula Where IDBascula = 3502; Delete From Etiqueta Where IDEtiqueta = 3502; Delete From DetalleEtiqueta Where IDEtiqueta = 3502",
                Empacada & "; Insert Into Bascula (IDBodega, IDBascula, Nombre) Values (1, 3502, 'Bascula V5'); Update EtiquetaEmpaque Set IDBascula = 3502 Where EtiquetaEmpaque = 'V5EE3502';" &
                " Insert Into Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) Values (3502, 'Empaque V5', 3, '.txt');" &
                " Insert Into DetalleEtiqueta (IDEtiqueta, IDDetalleEtiqueta, Campo, SaltoLinea, Valor) Values (3502, 1, 'EtiquetaMaestra', 'SI', '^FD'), (3502, 2, 'IDDocumentoSalida', 'SI', '^FO')," &
                " (3502, 3, 'NombreDestino', 'SI', '^FN'), (3502, 4, 'PesoBascula', 'SI', '^FP');" &
                " Update ConfiguracionBodegaCompania Set IDEtiquetaEmpaqueReimpresion = 3502 Where IDBodega = 1 And IDCompania = 1",
                Sub(DB)
                    Dim N As Navegador = DesdeMenu("5", "CargaCamion", "CargaCamion", "6")
                    Assert.Equal("Radio/Empaque/ra_ReimpresionEtiquetaEmpaque.aspx", N.Pagina)
                    N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EE3502").Clic(N.Nombre("cmdAceptarEtiqEmpaque"))
                    SinError(N)
                    Assert.Equal("^FDV5EE3502" & vbCrLf & "^FOV5DS3502" & vbCrLf & "^FNTienda V5" & vbCrLf & "^FP2.5" & vbCrLf & vbCrLf, System.IO.File.ReadAllText(Archivo))
                    Assert.Contains("txtEtiquetaEmpaque", N.Html)
                End Sub, Modelo)
        Finally
            Call New DBNew_Class().EjecutaQuery("Update ConfiguracionBodegaCompania Set IDEtiquetaEmpaqueReimpresion = " & Plantilla & " Where IDBodega = 1 And IDCompania = 1")
            System.IO.File.Delete(Archivo)
        End Try
    End Sub

    ' ra_ReimpresionEtiquetaEmpaque: a label with no packed goods is not reprinted.
    <Fact>
    Public Sub ReimpresionEtiquetaEmpaqueSinEmpaqueNoSeReimprime()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("5", "CargaCamion", "CargaCamion", "6")
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EE3599").Clic(N.Nombre("cmdAceptarEtiqEmpaque"))
                Muestra(N, "La Etiqueta de empaque no se puede reimprimir.")
            End Sub, Modelo)
    End Sub

    ' ra_ConsultaEtiquetaEmpaque: from Movimientos Internos, Consultas: a shipment without
    ' packing labels is not found; of a shipment's labels, one of another shipment is refused and one
    ' scanned twice is refused the second time; after Cancelar, a shipment not found asks for a
    ' shipment again.
    <Fact>
    Public Sub ConsultaEtiquetaEmpaqueRechazaEmbarqueYEtiquetasAjenasORepetidas()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEmpacada & ";" & LimpiaEmpaque, Empacada & ";" & Empaque,
            Sub(DB)
                Dim N As Navegador = DesdeMenu("2", "MovInterno", "MovInterno", "1")
                N.Llena(N.Nombre("txtOpcionMenuConsulta"), "7").Clic(N.Nombre("cmdAceptaOpcionConsulta"))
                Assert.Equal("Radio/Carga/ra_ConsultaEtiquetaEmpaque.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDEmbarque"), "V5EMB3599").Clic(N.Nombre("cmdAceptaEmbarque"))
                Muestra(N, "No se encuentra el embarque")
                N.Clic(N.Nombre("cmdAceptarMensaje"))
                N.Llena(N.Nombre("txtIDEmbarque"), "V5EMB3502").Clic(N.Nombre("cmdAceptaEmbarque"))
                Muestra(N, "V5EE3502")
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EE3501").Clic(N.Nombre("cmdAceptarEtiquetaEmpaque"))
                Muestra(N, "La etiqueta de empaque no corresponde al Embarque")
                N.Clic(N.Nombre("cmdAceptarMensaje"))
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EE3502").Clic(N.Nombre("cmdAceptarEtiquetaEmpaque"))
                SinError(N)
                Assert.Equal("V5EE3502", DB.ObtienePrimerDato("Select Valor From VariablesRF Where IDUsuario = 'V5RF' And NombreVariable = 'Empaque1'"))
                N.Llena(N.Nombre("txtEtiquetaEmpaque"), "V5EE3502").Clic(N.Nombre("cmdAceptarEtiquetaEmpaque"))
                Muestra(N, "La etiqueta ya ha sido registrada para este embarque")
                N.Clic(N.Nombre("cmdAceptarMensaje"))
                N.Clic(N.Nombre("cmdCancelarEtiquetaEmpaque"))
                N.Llena(N.Nombre("txtIDEmbarque"), "V5EMB3599").Clic(N.Nombre("cmdAceptaEmbarque"))
                Muestra(N, "No se encuentra el embarque")
                N.Clic(N.Nombre("cmdAceptarMensaje"))
                Assert.Contains(N.Nombre("txtIDEmbarque"), N.Html)
            End Sub, Modelo)
    End Sub
    ' Warehouse 3510 of the pallet fixture (pallet V5T1: 6 of V5P1 at storage location 3510) with the
    ' picking-aisle location 3511 beside it for V5P1 (refilled by boxes, minimum 1, reorder 1), its
    ' storage criteria, its configuration (replenishment priority 3510, no stations or containers), its task and pallet numbering (V5R + n, V5C + n), its unit 3510 (the page reads units as numbers), and the RF user working in that warehouse with
    ' permission on its nave.
    Private Shared ReadOnly Resurtido As String = DatosMovimiento.Tarima(3510, "V5", Nothing) &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (3510, 3511, 3510, 1, 1, 'P1', 1, 1, 3510, 3510, 2, 1, 1, 2, 1, 10, 'V5-PS-01');" &
        " Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, IDTipoReposicion, Minimo, Reordenar, Prioridad, DisponibleSurtido) Values (3510, 3511, 1, 'V5P1', 2, 1, 1, 1, 'SI');" &
        " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
        " Values (3510, 1, 2, 1, 'V5P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI'), (3510, 1, 1, 1, 'V5P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');" &
        " Insert Into PermisoNave (IDUsuario, IDBodega, IDNave) Values ('V5RF', 3510, 3510);" &
        " Insert Into ConfiguracionBodega (IDBodega, IDEtiquetaCargaCamion, IDPrioridadReabasto, IDPrioridadSurtidoEmbarque, IDPrioridadSurtidoConsolidado, SurtirPorEstacion, ProcesadorEnArrastre, ProcesadorAsignaUbicacion," &
        " ReabastecerPorEstacion, UtilizarContenedorReabasto, ModoUbicarReabasto, SurtidoConsConEtiqMtra, ValidaVolumenEnEtiqMtra, ValidaPesoEnEtiqMtra, ConfirmaEnAndenConUbicacion)" &
        " Values (3510, 1, 3510, 1, 1, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');" &
        " Insert Into PrioridadReabasto (IDPrioridadReabasto, Nombre, CadenaPrioridad) Values (3510, 'Prioridad V5', 'Prioridad');" &
        " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('3510', 'PZA', 'PZA', 1, 1);" &
        " Update Producto Set IDUnidadProducto = '3510' Where IDCompania = 1 And IDProducto = 'V5P1';" &
        " Insert Into SecuenciaTarea (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (3510, 1, 3510, 0, '2024-01-01', 'V5R', 0);" &
        " Insert Into SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (3510, 1, 3510, 0, '2024-01-01', 'V5C', 0);" &
        " Update UsuarioBodegaCompania Set IDBodega = 3510 Where IDUsuario = 'V5RF'; Update PermisoBodega Set IDBodega = 3510 Where IDUsuario = 'V5RF'"
    Private Shared ReadOnly LimpiaResurtido As String = " Delete From PasilloSurtido Where IDBodega = 3510; Delete From CriterioAlmacenaje Where IDBodega = 3510; Delete From PermisoNave Where IDBodega = 3510; Delete From ConfiguracionBodega Where IDBodega = 3510; Delete From PrioridadReabasto Where IDPrioridadReabasto = 3510;" &
        " Delete From DetalleTareaResurtido Where IDBodega = 3510; Delete From Tarea Where IDBodega = 3510; Delete From SecuenciaTarea Where IDBodega = 3510; Delete From SecuenciaConjunto Where IDBodega = 3510; Delete From UnidadProducto Where IDUnidadProducto = '3510'; Delete From ConjuntoTarea Where IDBodega = 3510;" & DatosMovimiento.BorraTarima(3510, "V5", Nothing)

    ' The replenishment task's first forms, from the origin location the page shows (3510): the user
    ' confirms it and takes a box of pallet V5T1.
    Private Shared Sub TomaLaCaja(ByVal N As Navegador)
        Muestra(N, "V5-P1-01")
        N.Llena(N.Nombre("txtLocalidadConfirma"), "3510").Clic(N.Nombre("cmdAceptaUbicacionOrigen"))
        Muestra(N, "1 PZA de 5 unidades")
        N.Llena(N.Nombre("txtCantidadConf"), "1").Llena(N.Nombre("txtPalletConf"), "V5T1").Clic(N.Nombre("cmdAceptaResurtido"))
    End Sub

    ' The task's last forms: the user confirms the picking aisle 3511 the page shows, then the
    ' replenishment (its box of 5).
    Private Shared Sub DejaLaCaja(ByVal N As Navegador)
        Muestra(N, "V5-PS-01")
        N.Llena(N.Nombre("txtLocalidadConfirma"), "3511").Clic(N.Nombre("cmdAceptaUbicacionDestino"))
        Muestra(N, "( 5 unidades por caja)")
        N.Clic(N.Nombre("cmdConfirmaResurtido"))
        SinError(N)
    End Sub

    ' After DejaLaCaja: the new pallet V5C1 with the box stands in the aisle, V5T1 keeps the rest
    ' and no task is left open.
    Private Shared Sub CajaEnElPasillo(ByVal DB As DBNew_Class)
        Assert.Equal("3511/5", DB.ObtienePrimerDato("Select Concat(IDUbicacion, '/', Cantidad) From Conjunto Where IDConjunto = 'V5C1'"))
        Assert.Equal("3510/1", DB.ObtienePrimerDato("Select Concat(IDUbicacion, '/', Cantidad) From Conjunto Where IDConjunto = 'V5T1'"))
        Assert.Equal("", DB.ObtienePrimerDato("Select Group_Concat(IDEstadoTarea) From Tarea Where IDBodega = 3510 And IDEstadoTarea < 8"))
    End Sub

    ' The picking aisle's replenishment task queued by the program (Resurtido_Class, no user), then the
    ' automatic replenishment's option Opcion of the Resurtido menu (its TipoProceso).
    Private Shared Function TareaEncolada(ByVal Opcion As String, ByVal TipoProceso As String) As Navegador
        Dim Tarea As String = Nothing
        Assert.True(New Resurtido_Class().SolicitaResurtido(Nothing, 3510, 3511, 1, "V5P1", Tarea))
        Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", Opcion)
        Assert.Equal("Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=" & TipoProceso, N.Pagina)
        Return N
    End Function

    ' ra_Surtido (Resurtido_Class.SolicitaResurtidoConPrioridad): the picking aisle 3511 below its
    ' minimum, with stock in the warehouse and no task yet, gets a new replenishment task.
    <Fact>
    Public Sub ResurtidoConPrioridadCreaLaTarea()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaResurtido, Resurtido,
            Sub(DB)
                Dim Tarea As String = Nothing
                Dim Reabasto As New Resurtido_Class
                Assert.True(Reabasto.SolicitaResurtidoConPrioridad(Nothing, 3510, 3511, 1, "V5P1", Tarea), Reabasto.ErrorStr)
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From DetalleTareaResurtido Where IDBodega = 3510 And IDUbicacionDestino = 3511 And IDTarea = '" & Tarea & "'"))
            End Sub, Modelo)
    End Sub

    ' ra_ResurtidoManual: from Resurtido, the picking-aisle location is given: its product needs
    ' refilling, so a replenishment task takes a box of the storage pallet; the user confirms the origin
    ' location, takes the box from the pallet, confirms the destination and the replenishment: a new
    ' pallet with the box stands in the picking aisle, the storage pallet keeps the rest, the task is
    ' done and the page asks for the next location.
    <Fact>
    Public Sub ResurtidoManualLlevaUnaCajaAlPasilloDeSurtido()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaResurtido, Resurtido,
            Sub(DB)
                Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", "1")
                Assert.Equal("Radio/Traspasos/ra_ResurtidoManual.aspx", N.Pagina)
                N.Llena(N.Nombre("txtUbicacionID"), "3511").Clic(N.Nombre("cmdAceptaUbicacion"))
                TomaLaCaja(N)
                DejaLaCaja(N)
                CajaEnElPasillo(DB)
                Assert.Contains("txtUbicacionID", N.Html)
            End Sub, Modelo)
    End Sub

    ' ra_ResurtidoManual: the location is asked again when none is given, when it is not a number
    ' and when the picking aisle holds more than its minimum (a pallet of 2 boxes).
    <Fact>
    Public Sub ResurtidoManualRechazaUbicacionesSinResurtido()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaResurtido, Resurtido & "; Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja, LoteInterno)" &
            " Values ('V5T2', 1, 'V5P1', 3510, 3511, 'A', 1, 'PZA', 10, 2, 5, 'V5L1')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", "1")
                N.Llena(N.Nombre("txtUbicacionID"), "").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "No ha indicado la ubicación a resurtir")
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtUbicacionID"), "PS").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "La ubicación debe ser un valor númerico")
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtUbicacionID"), "3511").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "El producto no requiere resurtido en este momento")
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleTareaResurtido Where IDBodega = 3510"))
            End Sub, Modelo)
    End Sub
    ' A user with two warehouses who opens the manual, the automatic or the substitute replenishment
    ' sees the warehouse error, not the menu.
    <Fact>
    Public Sub ResurtidosMuestranElErrorDeBodega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaResurtido, Resurtido & "; Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('V5RF', 1, 1, 'NO')",
            Sub(DB)
                Dim N As Navegador = FirmaRF()
                N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "7").Clic(N.Nombre("cmdAceptaOpcionMain"))
                For Each Opcion As String In {"1", "2", "7"}
                    N.Llena(N.Nombre("txtOpcionMenuResurtido"), Opcion).Clic(N.Nombre("cmdAceptaOpcionResurtido"))
                    Muestra(N, "el usuario contiene más de una bodega")
                    N.Clic(N.Nombre("cmdErrorAceptar"))
                Next
            End Sub, Modelo)
    End Sub
    ' ra_ResurtidoAutomatico (Resurtido automático): the picking aisle's replenishment task, queued by
    ' the program, is handed to the user, who takes the box from the storage pallet; no other task being
    ' queued, the page has the user place what was taken in the aisle, and has nothing left to place.
    <Fact>
    Public Sub ResurtidoAutomaticoAtiendeLaTareaEncolada()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaResurtido, Resurtido,
            Sub(DB)
                Dim N As Navegador = TareaEncolada("2", "Reabastecer")
                TomaLaCaja(N)
                Muestra(N, "No existen tareas de resurtido por el momento")
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Muestra(N, "Ubicar")
                DejaLaCaja(N)
                CajaEnElPasillo(DB)
                Muestra(N, "Ya no hay producto por distribuir")
            End Sub, Modelo)
    End Sub
    ' ra_ResurtidoAutomatico (Resurtido automático simple): the queued task's box, once taken, is
    ' placed in the picking aisle at once, and the page looks for the next task (there is none).
    <Fact>
    Public Sub ResurtidoAutomaticoSimpleUbicaLaCajaAlTomarla()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaResurtido, Resurtido,
            Sub(DB)
                Dim N As Navegador = TareaEncolada("3", "ReabastecerSimple")
                TomaLaCaja(N)
                DejaLaCaja(N)
                CajaEnElPasillo(DB)
                Muestra(N, "No existen tareas de resurtido por el momento")
            End Sub, Modelo)
    End Sub
    ' ra_ResurtidoAutomatico (Ubicar resurtido): placing asks for the container the replenished
    ' goods travel in; a container that does not exist, and one with no pallets in it, are refused.
    <Fact>
    Public Sub UbicarResurtidoRechazaContenedoresSinReabasto()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaResurtido & "; Delete From Contenedor Where IDContenedor = 'V5K1'",
            Resurtido & "; Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('V5K1', 3510, 1, 1, 'Jaula V5')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", "4")
                Assert.Equal("Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=UbicarReabasto", N.Pagina)
                Muestra(N, "Ubicar")
                N.Llena(N.Nombre("txtIDContenedor"), "V5K9").Clic(N.Nombre("cmdAceptaContenedorUbicar"))
                Muestra(N, "No existe el contenedor indicado")
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtIDContenedor"), "V5K1").Clic(N.Nombre("cmdAceptaContenedorUbicar"))
                Muestra(N, "No hay pallets asociados al contenedor indicado para ubicar en pasillo de surtido")
            End Sub, Modelo)
    End Sub
    ' The replenishment rows with the picking aisle 3511 holding product V5P2 instead (build of 20), of
    ' which V5P1 is a substitute (2 of V5P2 a piece), in station 3510 with the storage location.
    Private Shared ReadOnly Sustituto As String = Resurtido &
        "; Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
        " Values (1, 'V5P2', 3510, 3510, '3510', 3510, 3510, 2, 'Sustituido V5', 1, 1, 'NO', 'NO');" &
        " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (3510, 1, 'V5P2', 20, 1, 1);" &
        " Update PasilloSurtido Set IDProducto = 'V5P2' Where IDBodega = 3510 And IDUbicacion = 3511;" &
        " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
        " Values (3510, 1, 2, 1, 'V5P2', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');" &
        " Insert Into ProductoConversion (IDCompania, IDBodega, IDProductoOrigen, IDProductoDestino, FactorConversion, Cantidad) Values (1, 3510, 'V5P1', 'V5P2', '*', 2);" &
        " Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (3510, 3510, 'Estacion V5'); Insert Into EstacionUbicacion (IDBodega, IDEstacion, IDUbicacion) Values (3510, 3510, 3510), (3510, 3510, 3511)"
    Private Shared ReadOnly LimpiaSustituto As String = LimpiaResurtido & "; Delete From Producto Where IDCompania = 1 And IDProducto = 'V5P2'; Delete From ProductoConversion Where IDBodega = 3510; Delete From Armado Where IDArmado = 3510;" &
        " Delete From Estacion Where IDBodega = 3510; Delete From EstacionUbicacion Where IDBodega = 3510"

    ' ra_ResurtidoSustituto: from Resurtido, the station and its picking-aisle location are given:
    ' V5P2 needs refilling and is listed; Siguiente leads to the substitute's pallet V5T1 at its storage
    ' location, and taking all of it puts the pallet on the user's way to the aisle, whose confirmation
    ' the page asks for (the rest of the process: RadioMovimientosExternosTests).
    <Fact>
    Public Sub ResurtidoSustitutoTomaElPalletDelSustituto()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaSustituto, Sustituto,
            Sub(DB)
                Dim N As Navegador = HastaElPalletSustituto()
                N.Llena(N.Nombre("txtCantidadConf"), "6").Llena(N.Nombre("txtPalletConf"), "V5T1").Clic(N.Nombre("cmdAceptaResurtido"))
                SinError(N)
                Muestra(N, "V5-PS-01")
                Assert.Contains("txtLocalidadConfirma2", N.Html)
                Assert.Equal("3510|3511|4|V5RF", DB.ObtienePrimerDato("Select Concat(IDUbicacionActual, '|', IDUbicacionFinal, '|', IDEstadoTarea, '|', IDUsuario) From ConjuntoTarea Where IDConjunto = 'V5T1' And IDTipoTarea = 6"))
            End Sub, Modelo)
    End Sub

    ' ra_ResurtidoSustituto: a station that does not exist, a location outside the station, a pallet
    ' other than the one shown and more pieces than it holds are refused.
    <Fact>
    Public Sub ResurtidoSustitutoRechazaEstacionUbicacionYPalletAjenos()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaSustituto, Sustituto,
            Sub(DB)
                Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", "7")
                N.Llena(N.Nombre("txtIDEstacion"), "3599").Clic(N.Nombre("cmdAceptaEstacion"))
                Muestra(N, "La Estación no existe.")
                N = HastaElPalletSustituto(False)
                N.Llena(N.Nombre("txtUbicacionID"), "3599").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "La Ubicación no pertenece a la Estación.")
                N = HastaElPalletSustituto()
                N.Llena(N.Nombre("txtCantidadConf"), "6").Llena(N.Nombre("txtPalletConf"), "V5T2").Clic(N.Nombre("cmdAceptaResurtido"))
                Muestra(N, "El pallet seleccionado no coincide.")
                N = HastaElPalletSustituto()
                N.Llena(N.Nombre("txtCantidadConf"), "7").Llena(N.Nombre("txtPalletConf"), "V5T1").Clic(N.Nombre("cmdAceptaResurtido"))
                Muestra(N, "El cantidad no puede ser mayor a 6")
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From ConjuntoTarea Where IDConjunto = 'V5T1'"))
            End Sub, Modelo)
    End Sub

    ' ra_ResurtidoSustituto: taking 0 pieces of the substitute's pallet splits no empty pallet
    ' from it.
    <Fact>
    Public Sub ResurtidoSustitutoSinPiezasNoDivideElPallet()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaSustituto, Sustituto,
            Sub(DB)
                Dim N As Navegador = HastaElPalletSustituto()
                N.Llena(N.Nombre("txtCantidadConf"), "0").Llena(N.Nombre("txtPalletConf"), "V5T1").Clic(N.Nombre("cmdAceptaResurtido"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where ConjuntoOrigen = 'V5T1'"))
            End Sub, Modelo)
    End Sub

    ' The substitute replenishment from the menu, its variables cleared first: station 3510, then (unless
    ' told) its aisle location 3511 and Siguiente, up to the substitute's pallet at the storage location.
    Private Shared Function HastaElPalletSustituto(Optional ByVal HastaElPallet As Boolean = True) As Navegador
        Dim Variables As New VariablesRF_Class
        Variables.IDUsuario = Usuario
        Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Call New Usuario_Class().LogOut(Usuario)
        Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", "7")
        Assert.Equal("Radio/Traspasos/ra_ResurtidoSustituto.aspx", N.Pagina)
        N.Llena(N.Nombre("txtIDEstacion"), "3510").Clic(N.Nombre("cmdAceptaEstacion"))
        SinError(N)
        If Not HastaElPallet Then Return N
        N.Llena(N.Nombre("txtUbicacionID"), "3511").Clic(N.Nombre("cmdAceptaUbicacion"))
        SinError(N)
        Assert.Equal("0,3511,V5P2|", Variables.ObtieneValor(Usuario, "ArregloProductoSustituto"))
        N.Clic(N.Nombre("cmdSiguiente"))
        Muestra(N, "V5-P1-01")
        N.Llena(N.Nombre("txtLocalidadConfirma"), "3510").Clic(N.Nombre("cmdAceptaUbicacionOrigen"))
        Muestra(N, "V5T1")
        Return N
    End Function
    ' The replenishment warehouse with pallet V5T1 (a box of 5 of V5P1) its own container, of supplier
    ' lot V5LP, and the production container type 3527 for lots of one product (1 a box, 10 boxes a
    ' container), taken from production location 3512 to 3512, labelled with template 3527; the
    ' warehouse's placing configuration and storage range for the pallets split off, and its company
    ' configuration, as warehouse 1's.
    Private Shared ReadOnly Extraccion As String = Resurtido &
        "; Update Conjunto Set IDContenedor = 'V5T1', LoteProveedor = 'V5LP', Cantidad = 5 Where IDConjunto = 'V5T1';" &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (3510, 3512, 3510, 1, 1, 'P1', 1, 1, 3510, 3510, 1, 1, 1, 3, 1, 10, 'V5-PR-01');" &
        " Insert Into TipoContenedor (IDTipoContenedor, Nombre, UnidadPorCaja, CajaXContenedor, IDUbicacionInicial, IDUbicacionFinal, IDMotivoAjuste, IDClaseMotivoAjuste, IDTipoIngreso, IDOrigen, IDProducto, IDEstadoCalidad)" &
        " Values (3527, 'Caja V5', 1, 10, 3512, 3512, 1, 1, 1, 'V5O', 'V5P1', 'A');" &
        " Insert Into ConfiguracionUbicacion (IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad)" &
        " Values (3510, 1, 1, 1, 1, 'A', 1, 1, 1), (3510, 1, 1, 1, 2, 'A', 1, 1, 1);" &
        " Insert Into RangoDefinicionAlmacenaje (IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
        " Values (3510, 1, 3510, 'A', 3510, 1, 1, 'P1', 1, 1, 3, 1, 1, 1);" &
        " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (3527, 1, 'V5P1', 10, 1, 1); Insert Into ArmadoOrigen (IDArmado, IDOrigen) Values (3527, 'V5O');" &
        " Insert Into SecuenciaDocumentoIngreso (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (3510, 1, 3510, 0, '2024-01-01', 'V5I', 0);" &
        " Insert Into SecuenciaLote (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (3510, 1, 3510, 0, '2024-01-01', 'V5L', 0);" &
        " Insert Into ConfiguracionBodegaCompania (IDBodega, IDCompania, IDSurtidoSeleccion, IDEtiquetaEmpaque, ProductoConversionTipoIngreso, IDEtiquetaEmpaqueReimpresion, InventarioInicialAUnConteo, CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral, CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia, DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual, CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion)" &
        " Select 3510, IDCompania, IDSurtidoSeleccion, IDEtiquetaEmpaque, ProductoConversionTipoIngreso, IDEtiquetaEmpaqueReimpresion, InventarioInicialAUnConteo, CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral, CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia, DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual, CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1;" &
        " Insert Into ConfiguracionContenedor (IDBodega, IDCompania, IDTipoContenedor, IDEtiqueta, MezclarOrigen, MezclarDestino, MezclarEstadoCalidad, AsociaArmadoCompleto) Values (3510, 1, 3527, 3527, 'SI', 'SI', 'SI', 'SI');" &
        DatosMovimiento.Plantilla(3527, 7, "IDContenedor", "^FD", "NombreTipoContenedor", "^FT")
    Private Shared ReadOnly LimpiaExtraccion As String = LimpiaResurtido & "; Delete From ConfiguracionUbicacion Where IDBodega = 3510; Delete From ConfiguracionBodegaCompania Where IDBodega = 3510; Delete From SecuenciaDocumentoIngreso Where IDBodega = 3510; Delete From SecuenciaLote Where IDBodega = 3510; Delete From Lote Where IDProducto = 'V5P1'; Delete From Armado Where IDArmado = 3527; Delete From ArmadoOrigen Where IDArmado = 3527;" &
        " Delete From DocumentoIngreso Where IDBodega = 3510; Delete From DetalleIngreso Where IDProducto = 'V5P1'; Delete From RangoDefinicionAlmacenaje Where IDBodega = 3510; Delete From TipoContenedor Where IDTipoContenedor = 3527; Delete From ConfiguracionContenedor Where IDTipoContenedor = 3527;" &
        " Delete From Contenedor Where IDTipoContenedor = 3527; Delete From Etiqueta Where IDEtiqueta = 3527; Delete From DetalleEtiqueta Where IDEtiqueta = 3527"

    ' Asks the extraction for a box of supplier lot Lote, approved.
    Private Shared Sub PideLote(ByVal N As Navegador, ByVal Lote As String)
        N.Llena(N.Nombre("txtLote"), Lote).Llena(N.Nombre("txtCajasXModelo"), "1").Llena(N.Nombre("txtEstadoCalidad"), "A").Clic(N.Nombre("cmdAceptarLote"))
    End Sub

    ' ra_ExtraccionProduccion: from Resurtido, the supplier lot, boxes and quality are given: its
    ' pallet is shown at its location; the user confirms the location and the pallet, which goes to the
    ' production location, then distributes: the pallet is adjusted to zero and its pieces received
    ' there as a pallet of the production container type, and the page asks for the next lot.
    <Fact>
    Public Sub ExtraccionProduccionLlevaElLoteAProduccion()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaExtraccion, Extraccion,
            Sub(DB)
                Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", "5")
                Assert.Equal("Radio/Traspasos/ra_ExtraccionProduccion.aspx", N.Pagina)
                PideLote(N, "V5LP")
                Muestra(N, "3510 Sector: Sector V5 Pasillo: Pasillo V5")
                N.Llena(N.Nombre("txtIDUbicacion"), "3510").Clic(N.Nombre("cmdAceptarUbicacion"))
                Muestra(N, "1 cajas de 5 piezas c/u = 5 piezas")
                N.Llena(N.Nombre("TxtPallet"), "V5T1").Clic(N.Nombre("cmdAceptarPallet"))
                Muestra(N, "No hay mas Poductos por recolectar")
                Assert.Equal("3512", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'V5T1'"))
                N.Clic(N.Nombre("cmdAceptarMensaje"))
                N.Clic(N.Nombre("cmdDistribuir"))
                SinError(N)
                Muestra(N, "Impresión completada con exito")
                N.Clic(N.Nombre("cmdAceptarMensaje"))
                Assert.Contains("txtLote", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDConjunto = 'V5T1'"))
                Assert.Equal("3512|5|3527|V5LP|A", DB.ObtienePrimerDato("Select Concat(IDUbicacion, '|', Cantidad, '|', IDTipoContenedor, '|', LoteProveedor, '|', IDEstadoCalidad) From Conjunto Where IDBodega = 3510 And IDProducto = 'V5P1'"))
            End Sub, Modelo)
    End Sub
    ' ra_ExtraccionProduccion: a pallet of the lot already at the production location (first in the
    ' lot's list) is passed over: the user is sent to the location of the lot's next pallet, and that
    ' pallet is the one asked for.
    <Fact>
    Public Sub ExtraccionProduccionPasaPorAltoElPalletYaEnProduccion()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaExtraccion, Extraccion & "; Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDContenedor, Cantidad, UnidadXCaja, LoteProveedor)" &
            " Values ('V5T0', 1, 'V5P1', 3510, 3512, 'A', 1, 'V5T0', 5, 5, 'V5LP')",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", "5")
                PideLote(N, "V5LP")
                Muestra(N, "3510 Sector: Sector V5 Pasillo: Pasillo V5")
                N.Llena(N.Nombre("txtIDUbicacion"), "3510").Clic(N.Nombre("cmdAceptarUbicacion"))
                Muestra(N, "V5T1")
            End Sub, Modelo)
    End Sub
    ' ra_ExtraccionProduccion: a supplier lot without pallets, a location other than the pallet's and
    ' a pallet other than the one shown are refused.
    <Fact>
    Public Sub ExtraccionProduccionRechazaLoteUbicacionYPalletAjenos()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaExtraccion, Extraccion,
            Sub(DB)
                Dim N As Navegador = DesdeMenu("7", "Resurtido", "Resurtido", "5")
                PideLote(N, "V5LP9")
                Muestra(N, "El Lote proveedor no cuenta con productos disponibles")
                N.Clic(N.Nombre("cmdAceptarMensaje"))
                PideLote(N, "V5LP")
                N.Llena(N.Nombre("txtIDUbicacion"), "3511").Clic(N.Nombre("cmdAceptarUbicacion"))
                Muestra(N, "La ubicacion no corresponde, favor de dirigirse a la ubicacion 3510")
                N.Clic(N.Nombre("cmdAceptarMensaje"))
                N.Llena(N.Nombre("txtIDUbicacion"), "3510").Clic(N.Nombre("cmdAceptarUbicacion"))
                N.Llena(N.Nombre("TxtPallet"), "V5T2").Clic(N.Nombre("cmdAceptarPallet"))
                Muestra(N, "El Pallet no corresponde, favor de digitar el pallet V5T1")
                Assert.Equal("3510", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'V5T1'"))
            End Sub, Modelo)
    End Sub
End Class
