Imports Xunit

' RF picking jobs as the hand-held reaches them: the RF user V3RF signs in at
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
    ' Removes what Datos, Equipo, Consolidado and PorSeleccion wrote and what the jobs made of them
    ' (master labels, documents, shipments and pallets of the product).
    Private Shared ReadOnly Limpia As String = "Delete From EtiquetaMaestra Where EtiquetaMaestra In (Select EtiquetaMaestra From RegistroSurtido Where IDEmbarque = 'V3EMB') Or EtiquetaMaestra Like 'V3%';" &
        " Delete From TipoEtiquetaMaestra Where IDTipoEtiquetaMaestra = 3300; Delete From Ubicacion Where IDBodega = 1 And IDUbicacion In (3302, 3303); Delete From EquipoUbicacion Where IDEquipo = 3300; Delete From Equipo Where IDEquipo = 3300; Delete From TipoEquipo Where IDTipoEquipo = 3300;" &
        " Delete From ConfiguracionEquipo Where IDEquipo = 3300; Delete From PermisoNave Where IDUsuario = 'V3RF'; Delete From Embarque Where IDEmbarque In (Select IDEmbarque From DetalleSalida Where IDProducto = 'V3P');" &
        " Delete From DetalleEmbarque Where IDEmbarque In (Select IDEmbarque From DetalleSalida Where IDProducto = 'V3P');" &
        DatosSalida.BorraEmbarque("V3", 3300, "V3ADM") & "; Delete From DetalleIngreso Where IDDocumentoIngreso = 'V3DI';" &
        " Delete From DocumentoSalida Where IDDestino = 'V3D'; Delete From DetalleSalida Where IDProducto = 'V3P'; Delete From Conjunto Where IDProducto = 'V3P';" &
        " Delete From TransConjunto Where IDProducto = 'V3P'; Delete From HistTransConjunto Where IDProducto = 'V3P'"

    ' ra_SalidaPalletXDestino (movimientos internos, opción 3): the pallet scanned, the document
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

    ' ra_SalidaPalletXDestino: closing with no container, a container that is not there, the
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

    ' ra_SurtidoAjuste (ra_MenuIndex: Surtido, Surtido General, 4): a location with no stock (the dock) is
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

    ' ra_SurtidoAjuste: a quantity of zero on the pallet of the location is refused with its
    ' message, and the pallet keeps its 10.
    <Fact>
    Public Sub SurtidoAjusteRechazaCantidadCero()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos,
            Sub(DB)
                Dim N As Navegador = FirmaRF()
                N.Abre("/LORSANIX/Radio/ra_MenuIndex.aspx")
                For Each Opcion As String In {"2", "1", "4"}
                    N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Opcion).Clic(N.Nombre("cmdAceptaOpcionMain"))
                Next
                N.Llena(N.Nombre("txtUbicacionID"), "3301").Clic(N.Nombre("cmdAceptaUbicacion"))
                Elige(N, "olProductos", "V3P", "Surtir")
                Elige(N, "olConjuntos", "V3C1", "Registrar")
                N.Llena(N.Nombre("txtCantidad"), "0").Clic(N.Nombre("cmdAceptaSurtido"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("La cantidad debe ser mayor a cero", N.Texto)
                Assert.Equal("10", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'V3C1'"))
            End Sub)
    End Sub

    ' ra_Surtido (tareas automáticas, opción 4: surtido de documento): a document left empty, or
    ' one whose shipment is not released for picking (V3DS), is refused with its message.
    <Fact>
    Public Sub SurtidoDeDocumentoRechazaDocumentoSinLiberar()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("1", "TareaAuto", "4")
                Assert.Equal("Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Doc", N.Pagina)
                N.Clic(N.Nombre("cmdAceptaDocumento"))
                Assert.Contains("No ha indicado el documento a surtir", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtIDDocumento"), "V3DS").Clic(N.Nombre("cmdAceptaDocumento"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("No esta en condiciones para ser surtido por este proceso", N.Texto)
            End Sub)
    End Sub

    ' The shipment V3EMB released for picking at its dock 3300 from its release page (sld_LiberacionSurtido),
    ' as its office user V3ADM does, and its tasks processed as the automatic processor does
    ' (ColaTarea_Class.ProcesaTareas): its picking task takes the 10 of pallet V3C1.
    Private Shared Sub LiberaEmbarque(ByVal DB As DBNew_Class)
        Dim N As Navegador = Navegador.Firmado("V3ADM")
        N.Abre("/LORSANIX/Salidas/sld_LiberacionSurtido.aspx?embarqueID=V3EMB&detalleEmbarqueID=1&tipoEmbarqueID=1&BodegaID=1")
        N.Clic(N.Nombre("cmdGenerarSurtido"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal("10", DB.ObtienePrimerDato("Select Round(Sum(CantidadRequerida), 0) From DetalleTareaSurtido Where IDEmbarque = 'V3EMB'"))
        Dim Procesador As New ColaTarea_Class
        Procesador.ProcesaTareas("V3EMB", 1)
        Assert.True(Not Procesador.Err, Procesador.ErrorStr)
    End Sub

    ' The picker's equipment 3300 (type 3300), available and set up for picking tasks (task type 5) of
    ' every movement type of the product's sales line 3300; the picker V3RF may work in nave 3300.
    Private Const Equipo As String = "Insert Into TipoEquipo (IDTipoEquipo, Nombre) Values (3300, 'Montacargas V3');" &
        " Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroContenedores) Values (3300, 3300, 1, 'Montacargas V3', 1);" &
        " Insert Into ConfiguracionEquipo (IDConfiguracionEquipo, IDEquipo, IDLineaVenta, IDTipoTarea, IDTipoMovimiento) Values (1, 3300, 3300, 5, 1), (2, 3300, 3300, 5, 2), (3, 3300, 3300, 5, 3);" &
        " Insert Into PermisoNave (IDUsuario, IDBodega, IDNave) Values ('V3RF', 1, 3300)"

    ' ra_Surtido (tareas automáticas, opción 5: surtido de embarque por andén): on the released
    ' shipment, the picker gives the dock and his equipment, confirms the start location, scans the
    ' pallet (the whole 10 asked) and confirms the dock: the task is picked, the pallet (master label
    ' V3C1) stands at the dock's location, the line is picked and the shipment is done picking.
    <Fact>
    Public Sub SurtidoDeEmbarquePorAnden()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos & ";" & Equipo,
            Sub(DB)
                LiberaEmbarque(DB)
                Dim N As Navegador = DesdeElMenu("1", "TareaAuto", "5")
                N.Llena(N.Nombre("txtAndenID"), "3300").Clic(N.Nombre("cmdAceptaAnden"))
                N.Llena(N.Nombre("txtEquipoID"), "3300").Clic(N.Nombre("cmdAceptaEquipo"))
                Assert.Contains("RACK-V3-01", N.Texto)
                N.Llena(N.Nombre("txtLocalidadConfirma"), "3301").Clic(N.Nombre("cmdAceptaUbicacion"))
                Assert.Contains("V3P Aceite", N.Texto)
                N.Llena(N.Nombre("txtPalletConf"), "V3C1").Clic(N.Nombre("cmdAceptaSurtido"))
                Assert.Contains("etiqueta maestra V3C1", N.Texto)
                N.Llena(N.Nombre("txtAndenConf"), "3300").Clic(N.Nombre("cmdConfirmaAnden"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("El embarque en el anden ya se termino de surtir", N.Texto)
                Assert.Equal("8", DB.ObtienePrimerDato("Select IDEstadoTarea From DetalleTareaSurtido Where IDEmbarque = 'V3EMB'"))
                Assert.Equal("7 3300 V3C1 10", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, ' ', IDAnden, ' ', EtiquetaMaestra, ' ', Round(CantidadSurtida, 0)) From RegistroSurtido Where IDEmbarque = 'V3EMB'"))
                Assert.Equal("3300 10", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', Round(Cantidad, 0)) From Conjunto Where IDConjunto = 'V3C1'"))
                Assert.Equal("6", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'V3EMB'"))
                Assert.Equal("10", DB.ObtienePrimerDato("Select Round(CantidadSurtida, 0) From DetalleSalida Where IDDocumentoSalida = 'V3DS'"))
                ' Accepted, the equipment is free again and the form asks for the next dock.
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Contains(N.Nombre("txtAndenID"), N.Html)
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoEquipo From Equipo Where IDEquipo = 3300"))
            End Sub)
    End Sub

    ' ra_Surtido (tareas automáticas, opción 4: surtido de documento): the document V3DS of the
    ' released shipment (by document, type 3) takes the picker to its task; a start location other than
    ' the task's and a pallet that does not exist are refused, and the form asks again; nothing is picked.
    <Fact>
    Public Sub SurtidoDeDocumentoRechazaUbicacionYPalletEquivocados()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos & ";" & Equipo & "; Update Embarque Set IDTipoEmbarque = 3 Where IDEmbarque = 'V3EMB'",
            Sub(DB)
                LiberaEmbarque(DB)
                Dim N As Navegador = DesdeElMenu("1", "TareaAuto", "4")
                N.Llena(N.Nombre("txtIDDocumento"), "V3DS").Clic(N.Nombre("cmdAceptaDocumento"))
                N.Llena(N.Nombre("txtEquipoID"), "3300").Clic(N.Nombre("cmdAceptaEquipo"))
                Assert.Contains("RACK-V3-01", N.Texto)
                N.Llena(N.Nombre("txtLocalidadConfirma"), "3300").Clic(N.Nombre("cmdAceptaUbicacion"))
                Assert.Contains("La ubicación confirmada no corresponde a la ubicación indicada", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtLocalidadConfirma"), "3301").Clic(N.Nombre("cmdAceptaUbicacion"))
                N.Llena(N.Nombre("txtPalletConf"), "V3NOHAY").Clic(N.Nombre("cmdAceptaSurtido"))
                Assert.Contains("El conjunto indicado no existe en el sistema", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Contains("V3P Aceite", N.Texto)
                Assert.Contains(N.Nombre("txtPalletConf"), N.Html)
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From RegistroSurtido Where IDEmbarque = 'V3EMB'"))
                Assert.Equal("3301", DB.ObtienePrimerDato("Select IDUbicacion From Conjunto Where IDConjunto = 'V3C1'"))
            End Sub)
    End Sub

    ' ra_Surtido from the interleaving menu (andén/patio 7, interleaving 2): it asks for the dock;
    ' cancelled, it goes back to the interleaving menu.
    <Fact>
    Public Sub SurtidoDesdeInterleavingRegresaASuMenu()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "", "",
            Sub(DB)
                Dim N As Navegador = DesdeElMenu("4", "AndenPatio", "7")
                N.Llena(N.Nombre("txtOpcionMenuInterleaving"), "2").Clic(N.Nombre("cmdAceptaOpcionInterleaving"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Emb&FormaSubMenu=Interleaving", N.Pagina)
                N.Clic(N.Nombre("cmdCancelaAnden"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Interleaving", N.Pagina)
                Assert.Contains("2.- Surtido de Embarque por Andén", N.Texto)
            End Sub)
    End Sub

    ' The shipment picked consolidated, and the staging location 3302 (use 6) of nave 3300.
    Private Const Consolidado As String = "Update DetalleEmbarque Set AplicaSurtidoConsolidado = 'SI' Where IDEmbarque = 'V3EMB';" &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (1, 3302, 3300, 1, 1, 'V3', 1, 1, 3300, 3300, 6, 1, 1, 5, 1, 10, 'STAGING-V3')"

    ' ra_SurtidoCons (tareas automáticas, opción 7) and ra_UbicaEnAnden (opción 8): the
    ' consolidated picker takes the pallet's 10 and leaves them at a staging location (not at a rack
    ' location, refused); at the staging location the 10 are taken (not 12, refused) to the dock under
    ' the master label the page gives: the picks stand at dock 3300 under it, the shipment picked.
    <Fact>
    Public Sub SurtidoConsolidadoYUbicacionEnAnden()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, Limpia, Datos & ";" & Equipo & ";" & Consolidado,
            Sub(DB)
                LiberaEmbarque(DB)
                Dim N As Navegador = DesdeElMenu("1", "TareaAuto", "7")
                N.Llena(N.Nombre("txtEquipoID"), "3300").Clic(N.Nombre("cmdAceptaEquipo"))
                N.Llena(N.Nombre("txtLocalidadConfirma"), "3301").Clic(N.Nombre("cmdAceptaUbicacion"))
                N.Llena(N.Nombre("txtPalletConf"), "V3C1").Clic(N.Nombre("cmdAceptaSurtido"))
                Assert.Contains("Por el momento no hay tareas listas para surtir", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Contains("Llevar el producto al area de staging", N.Texto)
                N.Llena(N.Nombre("txtUbicacionFinal"), "3301").Clic(N.Nombre("cmdAceptaUbicacionFinal"))
                Assert.Contains("La ubicacion indicada no es de staging", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtUbicacionFinal"), "3302").Clic(N.Nombre("cmdAceptaUbicacionFinal"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("8 3302 10", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, ' ', IDUbicacionActual, ' ', Round(CantidadSurtida, 0)) From RegistroSurtido Where IDEmbarque = 'V3EMB'"))
                ' Accepted, back to the automatic tasks menu; its option 8 drops the picks at the dock.
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=TareaAutomatica", N.Pagina)
                N.Llena(N.Nombre("txtOpcionMenuTareaAuto"), "8").Clic(N.Nombre("cmdAceptaOpcionTareaAuto"))
                Assert.Equal("Radio/TareaAutomatica/ra_UbicaEnAnden.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDUbicacion"), "3302").Clic(N.Nombre("cmdAceptaUbicacionEtiqueta"))
                N.Llena(N.Nombre("txtIDProducto"), "V3P").Clic(N.Nombre("cmdAceptaProducto"))
                Assert.Contains("V3DS", N.Texto)
                N.Llena(N.Nombre("txtCantidadConf"), "12").Clic(N.Nombre("cmdAceptaCantidad"))
                Assert.Contains("No puede tomar mas cantidad de la indicada", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtCantidadConf"), "10").Clic(N.Nombre("cmdAceptaCantidad"))
                N.Clic(N.Nombre("cmdCancelaProducto"))
                N.Clic(N.Nombre("cmdUbicarEnAnden"))
                Dim Etiqueta As String = System.Text.RegularExpressions.Regex.Match(N.Texto, "etiqueta Andén: 3300 Anden V3 Ubicación: 3300 Etiqueta: (\w+)").Groups(1).Value
                Assert.NotEqual("", Etiqueta)
                N.Llena(N.Nombre("txtEtiquetaSecuencia"), Etiqueta).Clic(N.Nombre("cmdAceptaEtiquetaSec"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=TareaAutomatica", N.Pagina)
                Assert.Equal("7 3300 " & Etiqueta & " 10", DB.ObtienePrimerDato("Select Concat(IDEstadoRegistroSurtido, ' ', IDAnden, ' ', EtiquetaMaestra, ' ', Round(CantidadSurtida, 0)) From RegistroSurtido Where IDEmbarque = 'V3EMB'"))
                Assert.Equal("6", DB.ObtienePrimerDato("Select IDEstadoEmbarque From DetalleEmbarque Where IDEmbarque = 'V3EMB'"))
            End Sub)
    End Sub

    ' ra_SurtidoCons (tareas automáticas, opción 7): a user with two warehouses sees the warehouse
    ' error, not the menu.
    <Fact>
    Public Sub SurtidoConsolidadoMuestraElErrorDeBodega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, "Delete From Bodega Where IDBodega = 3300", "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (3300, 'Bodega V3', 'Bodega V3')",
            Sub(DB)
                Dim N As Navegador = FirmaRF()
                DB.EjecutaQuery("Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('V3RF', 3300, 1, 'NO')")
                N.Llena(N.Nombre("txtOpcionMenuPrincipal"), "1").Clic(N.Nombre("cmdAceptaOpcionMain"))
                N.Llena(N.Nombre("txtOpcionMenuTareaAuto"), "7").Clic(N.Nombre("cmdAceptaOpcionTareaAuto"))
                Assert.True(N.Texto.Contains("el usuario contiene más de una bodega"), N.Pagina & ": " & N.Texto)
            End Sub)
    End Sub

    ' The selection picking of warehouse 1 set to output type 3300 (the seeded value is restored after),
    ' the pallet's stock free, master label V3EM15 (type 3300) and the equipment's location 3303.
    Private Const PorSeleccion As String = "Insert Into TipoEtiquetaMaestra (IDTipoEtiquetaMaestra, Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen) Values (3300, 'Tarima V3', 0, 1000, 1, 1, 1, 1000);" &
        " Insert Into EtiquetaMaestra (EtiquetaMaestra, IDTipoEtiquetaMaestra, IDBodega) Values ('V3EM15', 3300, 1);" &
        " Update ConfiguracionBodegaCompania Set IDSurtidoSeleccion = 3300 Where IDBodega = 1 And IDCompania = 1; Update InventarioBodega Set Asignado = 0 Where IDProducto = 'V3P';" &
        " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (1, 3303, 3300, 1, 1, 'V3', 1, 1, 3300, 3300, 1, 1, 1, 6, 1, 10, 'EQUIPO-V3'); Insert Into EquipoUbicacion (IDBodega, IDEquipo, IDUbicacion) Values (1, 3300, 3303)"

    ' ra_SurtidoSeleccion (tareas automáticas, opción 6): with the selection picking of warehouse
    ' 1 set to output type 3300, the picker with his equipment 3300 (its location 3303) chooses
    ' destination V3D, master label V3EM15 (one not in the system, refused), location 3301 and product
    ' V3P, and takes 4 of the pallet's 10 (not 12, refused): a new outbound document for V3D holds the
    ' 4 under the label, a pallet of 4 stands at the equipment's location; closed, the form asks for the
    ' next destination.
    <Fact>
    Public Sub SurtidoPorSeleccionDejaElProductoEnElEquipo()
        If EnOtroDominio() Then Return
        Dim Seleccion As String = New DBNew_Class().ObtienePrimerDato("Select IDSurtidoSeleccion From ConfiguracionBodegaCompania Where IDBodega = 1 And IDCompania = 1")
        Try
            DatosPrueba.Corre(Usuario, Limpia, Datos & ";" & Equipo & ";" & PorSeleccion,
                Sub(DB)
                    Dim N As Navegador = DesdeElMenu("1", "TareaAuto", "6")
                    N.Llena(N.Nombre("txtEquipoID"), "3300").Clic(N.Nombre("cmdAceptaEquipo"))
                    N.Llena(N.Nombre("txtDestinoID"), "V3D").Clic(N.Nombre("cmdAceptaDestino"))
                    N.Llena(N.Nombre("txtEtiquetaM"), "V3NOHAY").Clic(N.Nombre("cmdAceptaEtiquetaM"))
                    Assert.Contains("La etiqueta no es valida para el sistema", N.Texto)
                    N.Clic(N.Nombre("cmdErrorAceptar"))
                    N.Llena(N.Nombre("txtEtiquetaM"), "V3EM15").Clic(N.Nombre("cmdAceptaEtiquetaM"))
                    N.Llena(N.Nombre("txtUbicacionID"), "3301").Clic(N.Nombre("cmdAceptaUbicacion"))
                    N.Llena(N.Nombre("txtProductoID"), "V3P").Clic(N.Nombre("cmdAceptaProducto"))
                    Assert.Contains("Producto: V3P Aceite", N.Texto)
                    N.Llena(N.Nombre("txtCantidad"), "12").Clic(N.Nombre("cmdAceptaSurtidoSeleccion"))
                    Assert.Contains("La cantidad es mayor a la del total del producto seleccionado", N.Texto)
                    N.Clic(N.Nombre("cmdErrorAceptar"))
                    N.Llena(N.Nombre("txtCantidad"), "4").Clic(N.Nombre("cmdAceptaSurtidoSeleccion"))
                    Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                    Dim Documento As String = DB.ObtienePrimerDato("Select IDDocumentoSalida From DocumentoSalida Where IDDestino = 'V3D' And IDTipoSalida = 3300 And IDDocumentoSalida <> 'V3DS'")
                    Assert.Equal("V3P 4 V3EM15", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', Round(CantidadRequerida, 0), ' ', EtiquetaMaestra) From DetalleSalida Where IDDocumentoSalida = '" & Documento & "'"))
                    Assert.Equal("3303 4", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', Round(Cantidad, 0)) From Conjunto Where IDProducto = 'V3P' And IDConjunto <> 'V3C1'"))
                    Assert.Equal("6", DB.ObtienePrimerDato("Select Round(Cantidad, 0) From Conjunto Where IDConjunto = 'V3C1'"))
                    N.Clic(N.Nombre("cmdCancelaProducto"))
                    N.Clic(N.Nombre("cmdCierraDocumento"))
                    Assert.Contains("¿Desea cerrar el documento de salida?", N.Texto)
                    N.Clic(N.Nombre("cmdAceptaAvisoCierre"))
                    Assert.Contains("Se cerro el documento de salida de surtido " & Documento, N.Texto)
                    N.Clic(N.Nombre("cmdErrorAceptar"))
                    Assert.Contains(N.Nombre("txtDestinoID"), N.Html)
                End Sub)
        Finally
            Call New DBNew_Class().EjecutaQuery("Update ConfiguracionBodegaCompania Set IDSurtidoSeleccion = " & Seleccion & " Where IDBodega = 1 And IDCompania = 1")
        End Try
    End Sub

    ' ra_Surtido (Resurtido_Class.SolicitaResurtidoConPrioridad): raising the priority of one
    ' replenishment task moves that task's request time only; the other task K3RT2 keeps its own.
    <Fact>
    Public Sub PrioridadDeResurtidoCambiaSoloSuTarea()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Borra As String = "Delete From DetalleTareaResurtido Where IDTarea Like 'K3RT%'"
        DB.EjecutaQuery(Borra)
        DB.EjecutaQuery("Insert Into DetalleTareaResurtido (IDTarea, IDCompania, IDProducto, IDBodega, IDUbicacionDestino, IDTipoReposicion, FechaHoraSolicitud, IDEstadoTarea)" &
            " Values ('K3RT1', 1, 'K3P1', 5800, 5800, 1, '20240305 10:00:00', 1), ('K3RT2', 1, 'K3P2', 5800, 5801, 1, '20240305 10:00:00', 1)")
        Dim Transaccion As Object = TipoTransaccionDB("strConnSQL")
        Try
            Dim Tarea As New DetalleTareaResurtido_Class
            Tarea.Comando = Transaccion.Cmd
            Tarea.IDTarea = "K3RT1"
            Tarea.FechaHoraSolicitud = New DateTime(2024, 3, 1, 8, 0, 0)
            Tarea.Modifica(DetalleTareaResurtido_Class.TipoModicacion.ModificaPrioridad)
            Assert.False(Tarea.Err, Tarea.ErrorStr)
            Dim Otra As New DetalleTareaResurtido_Class
            Otra.Comando = Transaccion.Cmd
            Otra.IDTarea = "K3RT2"
            Otra.SeleccionaProceso()
            Assert.Equal(New DateTime(2024, 3, 5, 10, 0, 0), Otra.FechaHoraSolicitud)
        Finally
            Transaccion.RollBack()
            DB.EjecutaQuery(Borra)
        End Try
    End Sub
End Class
