Imports Xunit

' RF picking jobs (RF-13 to RF-17) as the hand-held reaches them: the RF user V3RF signs in at
' ra_Index2, opens the job by option numbers from ra_Index (or ra_MenuIndex) and walks its forms on
' the shipment of DatosSalida.Embarque (keys starting V3, numbers 3300-3399), removed after.
Public Class RadioSurtidoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "V3RF"
    Private Const Entrada As String = "/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx"

    ' The RF user V3RF (a copy of OPERADOR) signs in at ra_Index2.
    Private Shared Function FirmaRF() As Navegador
        DatosPrueba.CreaUsuario(Usuario, "OPERADOR")
        Dim N As New Navegador("")
        N.Abre(Entrada)
        Return N.Llena(N.Nombre("txtIDUsuario"), Usuario.ToLower()).Llena(N.Nombre("txtPassword"), "Lorsanix2024").Clic(N.Nombre("cmdAceptaDatos"))
    End Function

    ' Signed in (FirmaRF), types the options of ra_Index: the main menu's, then the submenu's (its
    ' option box and command named by Submenu).
    Private Shared Function DesdeElMenu(ByVal Principal As String, ByVal Submenu As String, ByVal Opcion As String) As Navegador
        Dim N As Navegador = FirmaRF()
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Principal).Clic(N.Nombre("cmdAceptaOpcionMain"))
        N.Llena(N.Nombre("txtOpcionMenu" & Submenu), Opcion).Clic(N.Nombre("cmdAceptaOpcion" & Submenu))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Return N
    End Function

    ' Chooses the item of ObjectList Lista whose text starts with the word Texto and raises its command Comando.
    Private Shared Sub Elige(ByVal N As Navegador, ByVal Lista As String, ByVal Texto As String, ByVal Comando As String)
        Dim Item As String = System.Text.RegularExpressions.Regex.Match(N.Html, "value=""s(\d+)"">" & Texto & "[ <]").Groups(1).Value
        Assert.NotEqual("", Item)
        N.Clic(N.Nombre(Lista), "s" & Item)
        N.Clic(N.Nombre(Lista), "c" & Item & ":" & Comando)
    End Sub

    ' The shipment of DatosSalida (user V3ADM, dock 3300, pallet V3C1 of 10 V3P at location 3301 of
    ' document V3DI) with the receipt line of its pallet, the pallet its own container for destination
    ' V3D, and output type 3300 set to make documents from pallets.
    Private Shared ReadOnly Datos As String = DatosSalida.Embarque("V3", 3300, "V3ADM") & ";" &
        " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida) Values ('V3DI', 1, 1, 'V3P', 10);" &
        " Update Conjunto Set IDContenedor = 'V3C1', IDDestino = 'V3D' Where IDConjunto = 'V3C1';" &
        " Update ConfiguracionSurtido Set CreaDocumentoAutomatico = 'SI', DistribucionSalida = 'SI', ArmadoEmbarque = 'SI' Where IDTipoSalida = 3300"
    Private Shared ReadOnly Limpia As String = "Delete From Embarque Where IDEmbarque In (Select IDEmbarque From DetalleSalida Where IDProducto = 'V3P');" &
        " Delete From DetalleEmbarque Where IDEmbarque In (Select IDEmbarque From DetalleSalida Where IDProducto = 'V3P');" &
        DatosSalida.BorraEmbarque("V3", 3300, "V3ADM") & "; Delete From DetalleIngreso Where IDDocumentoIngreso = 'V3DI';" &
        " Delete From DocumentoSalida Where IDDestino = 'V3D'; Delete From DetalleSalida Where IDProducto = 'V3P'"

    ' RF-17 ra_SalidaPalletXDestino (movimientos internos, opción 3): the pallet scanned, the document
    ' closed and output type 3300 chosen make an outbound document for the pallet's destination with
    ' a line of its product, lot and quantity; the form asks for the next container.
    <Fact>
    Public Sub SalidaPalletXDestinoCreaElDocumentoDeSalida()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("2", "MovInterno", "3")
                Assert.Equal("Radio/SalidaManual/ra_SalidaPalletXDestino.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDContenedor"), "V3C1").Clic(N.Nombre("cmdAceptaContenedor"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                N.Clic(N.Nombre("cmdCerrarDocumento"))
                Elige(N, "olTipoSalida", "3300", "Seleccionar")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("Exito en la liberacion del embarque", N.Texto)
                Assert.Equal("V3P V3L 10 1", DB.ObtienePrimerDato("Select Concat(D.IDProducto, ' ', D.Lote, ' ', D.CantidadRequerida, ' ', Count(E.IDEmbarque)) From DetalleSalida D Inner Join Embarque E On E.IDEmbarque = D.IDEmbarque Inner Join DocumentoSalida S On S.IDDocumentoSalida = D.IDDocumentoSalida Where S.IDDestino = 'V3D' And S.IDDocumentoSalida <> 'V3DS'"))
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Contains(N.Nombre("txtIDContenedor"), N.Html)
            End Sub)
    End Sub

    ' RF-17 ra_SalidaPalletXDestino: closing with no container, a container that is not there, the
    ' same container twice and a pallet whose lot is already on an outbound document are refused with
    ' their message; no document is made.
    <Fact>
    Public Sub SalidaPalletXDestinoRechazaContenedoresNoValidos()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos & "; Update DetalleSalida Set Lote = 'V3L' Where IDDocumentoSalida = 'V3DS'",
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("2", "MovInterno", "3")
                N.Clic(N.Nombre("cmdCerrarDocumento"))
                Assert.Contains("No se selecciono ningun Contenedor", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtIDContenedor"), "V3NOHAY").Clic(N.Nombre("cmdAceptaContenedor"))
                Assert.Contains("El contenedor no esta disponible", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtIDContenedor"), "V3C1").Clic(N.Nombre("cmdAceptaContenedor"))
                N.Llena(N.Nombre("txtIDContenedor"), "V3C1").Clic(N.Nombre("cmdAceptaContenedor"))
                Assert.Contains("El contenedor ya se encuentra seleccionado", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Clic(N.Nombre("cmdCerrarDocumento"))
                Elige(N, "olTipoSalida", "3300", "Seleccionar")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("El pallet V3C1 ya esta asociado al documento de salida V3DS", N.Texto)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoSalida Where IDDestino = 'V3D' And IDDocumentoSalida <> 'V3DS'"))
            End Sub)
    End Sub

    ' RF-16 ra_SurtidoAjuste (ra_MenuIndex: Surtido, Surtido General, 4): a location with no stock (the dock) is
    ' refused; on the pallet of the location, a quantity above the pallet's or not a number is
    ' refused and the pallet keeps its 10.
    <Fact>
    Public Sub SurtidoAjusteRechazaUbicacionSinInventarioYCantidadDeMas()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos,
            Sub(DB)
                Dim N As Navegador = FirmaRF()
                N.Abre("/LORSANIX/Radio/ra_MenuIndex.aspx")
                For Each Opcion As String In {"2", "1", "4"}
                    N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Opcion).Clic(N.Nombre("cmdAceptaOpcionMain"))
                Next
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("Radio/SalidaManual/ra_SurtidoAjuste.aspx", N.Pagina)
                N.Llena(N.Nombre("txtUbicacionID"), "3300").Clic(N.Nombre("cmdAceptaUbicacion"))
                Assert.Contains("La ubicación no contiene inventario en la bodega", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtUbicacionID"), "3301").Clic(N.Nombre("cmdAceptaUbicacion"))
                Elige(N, "olProductos", "V3P", "Surtir")
                Elige(N, "olConjuntos", "V3C1", "Registrar")
                N.Llena(N.Nombre("txtCantidad"), "12").Clic(N.Nombre("cmdAceptaSurtido"))
                Assert.Contains("La cantidad debe ser menor o igual a la cantidad del pallet", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtCantidad"), "dos").Clic(N.Nombre("cmdAceptaSurtido"))
                Assert.Contains("La cantidad debe ser numerica", N.Texto)
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("10", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'V3C1'"))
            End Sub)
    End Sub
End Class
