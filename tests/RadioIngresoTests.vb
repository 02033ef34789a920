Imports System.Text.RegularExpressions
Imports Xunit

' RF receiving jobs on the hand-held: the RF user V1RF signs in at ra_Index2 and reaches
' each job by option numbers from ra_Index, on a reception at a dock of its own (DatosPrueba.RecepcionEnAnden,
' tag V1, numbers from 3100).
Public Class RadioIngresoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "V1RF"
    Private Const Tag As String = "V1"
    Private Const Numero As Integer = 3100
    Private Const Entrada As String = "/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx"

    ' The RF user, new and with no task pending, signs in at ra_Index2 and lands on ra_Index.
    Private Shared Function FirmaRF() As Navegador
        DatosPrueba.CreaUsuario(Usuario, "OPERADOR")
        Dim N As New Navegador("")
        N.Abre(Entrada)
        N.Llena(N.Nombre("txtIDUsuario"), Usuario.ToLower()).Llena(N.Nombre("txtPassword"), "Lorsanix2024")
        N.Clic(N.Nombre("cmdAceptaDatos"))
        If N.Usuario = "" Then Throw New Exception(N.Texto)
        Return N
    End Function

    ' From ra_Index: the main menu's option Principal, then option Opcion of its submenu (whose text
    ' box and command end in Submenu, e.g. "AndenPatio" for txtOpcionMenuAndenPatio/cmdAceptaOpcionAndenPatio).
    Private Shared Function DesdeMenuRF(ByVal N As Navegador, ByVal Principal As String, ByVal Submenu As String, ByVal Opcion As String) As Navegador
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Principal).Clic(N.Nombre("cmdAceptaOpcionMain"))
        Return N.Llena(N.Nombre("txtOpcionMenu" & Submenu), Opcion).Clic(N.Nombre("cmdAceptaOpcion" & Submenu))
    End Function

    ' Chooses, in the RF object list Lista, the row shown as Texto (its blanks as many as the row has) and
    ' raises its command Comando.
    Private Shared Function Elige(ByVal N As Navegador, ByVal Lista As String, ByVal Texto As String, ByVal Comando As String) As Navegador
        Dim Fila As String = Regex.Match(N.Html, "name=""" & Regex.Escape(N.Nombre(Lista)) & """ value=""s(\d+)"">\s*" & Regex.Escape(Texto).Replace("\ ", "\s+") & "\s*<").Groups(1).Value
        If Fila = "" Then Throw New Exception("La lista " & Lista & " no tiene la fila " & Texto & ": " & N.Texto)
        N.Clic(N.Nombre(Lista), "s" & Fila)
        Return N.Clic(N.Nombre(Lista), "c" & Fila & ":" & Comando)
    End Function

    ' Fills Campo with Valor and clicks Boton: the error form shows Mensaje, and its Aceptar brings back
    ' the form with Campo.
    Private Shared Sub Rechaza(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Boton As String, ByVal Mensaje As String)
        N.Llena(N.Nombre(Campo), Valor).Clic(N.Nombre(Boton))
        Assert.Equal("", N.ErrorServidor)
        Assert.True(N.Texto.Contains(Mensaje), N.Texto)
        N.Clic(N.Nombre("cmdErrorAceptar"))
        Assert.Contains(N.Nombre(Campo), N.Html)
    End Sub

    ' Runs Prueba signed in as the RF user on the reception's rows (and those of Mas), removing them
    ' (and those Quita deletes) before and after.
    Private Shared Sub ConRecepcion(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of LORSANIX.DBNew_Class, Navegador))
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = Quita & " Delete From ConjuntoAduana Where IDConjunto In (Select IDConjunto From Conjunto Where IDDocumentoIngreso Like '" & Tag & "%');" &
            DatosPrueba.LimpiaRecepcionEnAnden(Tag, Numero) &
            "; Delete From TransRecepcionTransporte Where IDRecepcionTransporte Like '" & Tag & "%'"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(DatosPrueba.RecepcionEnAnden(Tag, Numero) & Mas)
            Prueba(DB, FirmaRF())
        Finally
            DatosPrueba.BorraUsuario(Usuario)
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' The truck of the reception V1RT1 (a trailer, transport type 3100), with plates V1PL1, assigned to
    ' the reception's dock; a second dock 3101.
    Private Const Camion As String = " Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (3100, 2, 'Caja V1');" &
        " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, CargaPiso) Values (1, 3101, 4, 1, 1, 1, 'Anden V1 2', 'NO');" &
        " Update RecepcionTransporte Set PlacaTractor = 'V1PL1', IDTipoTransporte = 3100 Where IDRecepcionTransporte = 'V1RT1';"
    Private Const QuitaCamion As String = " Delete From TipoTransporte Where IDTipoTransporte = 3100; Delete From Anden Where IDBodega = 1 And IDAnden = 3101;"

    ' ra_AndenPatio: the truck assigned to the dock is confirmed there by its plates (Anden y
    ' patio, 1), and once unloaded the dock is released (Anden y patio, 2): the dock is free again and
    ' the truck waits in the yard.
    <Fact>
    Public Sub AndenPatioConfirmaYLiberaElAnden()
        If EnOtroDominio() Then Return
        ConRecepcion(Camion, QuitaCamion,
            Sub(DB, N)
                DesdeMenuRF(N, "4", "AndenPatio", "1")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Radio/AndenPatio/ra_AndenPatio.aspx?TipoAccion=Confirmacion", N.Pagina)
                Assert.Contains("Confirmación de Andén", N.Texto)
                N.Llena(N.Nombre("txtAndenID"), Numero.ToString()).Llena(N.Nombre("txtPlacas"), "V1PL1").Clic(N.Nombre("cmdAceptaAndenConfirma"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Confirmación concluida", N.Texto)
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDEstadoRecepcion From RecepcionTransporte Where IDRecepcionTransporte = 'V1RT1'"))
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Clic(N.Nombre("cmdCancelaAndenConfirma"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=AndenPatio", N.Pagina)
                ' The unloading starts and ends (the yard's own steps).
                Dim Descarga As New LORSANIX.AndenPatio_Class(LORSANIX.AndenPatioComun_Class.TipoConstructor.Recepcion)
                Descarga.ComienzaDescargaPorPlaca(1, "V1PL1", Usuario)
                Assert.False(Descarga.Err, Descarga.ErrorStr)
                Dim Termina As New LORSANIX.AndenPatio_Class(LORSANIX.AndenPatioComun_Class.TipoConstructor.Recepcion)
                Termina.PendLiberarAndenDescargaPorPlaca(1, "V1PL1", Usuario)
                Assert.False(Termina.Err, Termina.ErrorStr)
                N.Llena(N.Nombre("txtOpcionMenuAndenPatio"), "2").Clic(N.Nombre("cmdAceptaOpcionAndenPatio"))
                Assert.Contains("Liberación de Andén", N.Texto)
                N.Llena(N.Nombre("txtAndenID"), Numero.ToString()).Llena(N.Nombre("txtPlacas"), "V1PL1").Clic(N.Nombre("cmdAceptaAndenLibera"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Liberación concluida", N.Texto)
                Assert.Equal("6|0", DB.ObtienePrimerDato("Select Concat(IDEstadoRecepcion, '|', Coalesce(IDAnden, 0)) From RecepcionTransporte Where IDRecepcionTransporte = 'V1RT1'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoAnden From Anden Where IDBodega = 1 And IDAnden = " & Numero))
            End Sub)
    End Sub

    ' The dock must be a number, the plates must be of a truck in the yard and assigned to that
    ' dock, and a dock is released only when its truck has finished (pending release); each error
    ' shows its message and Aceptar goes back to the dock form.
    <Fact>
    Public Sub AndenPatioRechazaPlacasAndenYEstadoAjenos()
        If EnOtroDominio() Then Return
        ConRecepcion(Camion, QuitaCamion,
            Sub(DB, N)
                DesdeMenuRF(N, "4", "AndenPatio", "1")
                For Each Caso As String() In {New String() {"A1", "V1PL1", "El anden debe ser un valor numérico"},
                                              New String() {Numero.ToString(), "V1PL9", "Las placas V1PL9 no se encuentran registradas en el patio"},
                                              New String() {"3199", "V1PL1", "El anden 3199 no existe en de la bodega 1"},
                                              New String() {(Numero + 1).ToString(), "V1PL1", "Las placas V1PL1 no se encuentran asignadas al anden " & (Numero + 1) & " de la bodega 1"}}
                    N.Llena(N.Nombre("txtAndenID"), Caso(0)).Llena(N.Nombre("txtPlacas"), Caso(1)).Clic(N.Nombre("cmdAceptaAndenConfirma"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Caso(2), N.Texto)
                    N.Clic(N.Nombre("cmdErrorAceptar"))
                    Assert.Contains("Confirmación de Andén", N.Texto)
                Next
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoRecepcion From RecepcionTransporte Where IDRecepcionTransporte = 'V1RT1'"))
                N.Clic(N.Nombre("cmdCancelaAndenConfirma"))
                N.Llena(N.Nombre("txtOpcionMenuAndenPatio"), "2").Clic(N.Nombre("cmdAceptaOpcionAndenPatio"))
                N.Llena(N.Nombre("txtAndenID"), Numero.ToString()).Llena(N.Nombre("txtPlacas"), "V1PL1").Clic(N.Nombre("cmdAceptaAndenLibera"))
                Assert.Contains("No se puede liberar el anden " & Numero & ", la recepcion V1RT1 con placas V1PL1 se encuentra en estado", N.Texto)
                Assert.Equal(Numero.ToString(), DB.ObtienePrimerDato("Select IDAnden From RecepcionTransporte Where IDRecepcionTransporte = 'V1RT1'"))
            End Sub)
    End Sub

    ' Container V1CT1 of type 3100 (Caja: the warehouse's container configuration for the type: origins,
    ' destinations and quality not mixed, full pallets allowed) and the pallet's product, whose picking
    ' criteria let its container type change; the reception's pallet V1CJ1 at the dock's location.
    Private Const Contenedor As String = Caja & Criterio & " Update Conjunto Set IDUbicacion = 3100 Where IDConjunto = 'V1CJ1';"
    Private Const Caja As String = " Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (3100, 'Caja V1');" &
        " Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('V1CT1', 1, 1, 3100, 'Contenedor V1');" &
        " Insert Into ConfiguracionContenedor (IDBodega, IDCompania, IDTipoContenedor, IDEtiqueta, MezclarOrigen, MezclarDestino, MezclarEstadoCalidad, AsociaArmadoCompleto) Values (1, 1, 3100, 3100, 'NO', 'NO', 'NO', 'SI');"
    ' The product's picking criteria (container type not applied).
    Private Const Criterio As String = " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, AplicaArmado, ArmadoObligatorio," &
        " AplicaCaducidad, CaducidadObligatoria, GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido)" &
        " Values (1, 'V1P1', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');"
    Private Const QuitaContenedor As String = " Delete From Contenedor Where IDContenedor Like 'V1%'; Delete From ConfiguracionContenedor Where IDTipoContenedor = 3100;" &
        " Delete From TipoContenedor Where IDTipoContenedor = 3100;"

    ' ra_AsociaContenedor, ra_DesAsociaContenedor (Recibo, 4 and 5): the pallet is put in the
    ' container, the container's detail lists it, and back at the menu it is taken out again (a pallet
    ' on its own is its own container).
    <Fact>
    Public Sub ContenedorAsociaYDesasociaElPallet()
        If EnOtroDominio() Then Return
        ConRecepcion(Contenedor, QuitaContenedor,
            Sub(DB, N)
                DesdeMenuRF(N, "3", "RecepcionVer", "4")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Radio/Contenedor/ra_AsociaContenedor.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDContenedor"), "V1CT1").Clic(N.Nombre("cmdAceptaContenedor"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("V1CT1", N.Texto)
                N.Llena(N.Nombre("txtIDConjunto"), "V1CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains(N.Nombre("txtIDConjunto"), N.Html)
                Assert.Equal("V1CT1", DB.ObtienePrimerDato("Select IDContenedor From Conjunto Where IDConjunto = 'V1CJ1'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From TransConjunto Where IDConjunto = 'V1CJ1' And IDUsuario = 'V1RF' And IDTipoTransaccion = 18 And IDContenedor = 'V1CT1'"))
                N.Clic(N.Nombre("cmdVerDetalle"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("V1CJ1", N.Texto)
                N.Clic(N.Nombre("cmdContinuar"))
                N.Clic(N.Nombre("cmdCancelaConjunto"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Recepcion", N.Pagina)
                N.Llena(N.Nombre("txtOpcionMenuRecepcionVer"), "5").Clic(N.Nombre("cmdAceptaOpcionRecepcionVer"))
                Assert.Equal("Radio/Contenedor/ra_DesAsociaContenedor.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDConjunto"), "V1CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("V1CJ1", DB.ObtienePrimerDato("Select IDContenedor From Conjunto Where IDConjunto = 'V1CJ1'"))
                N.Clic(N.Nombre("cmdCancelaConjunto"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Recepcion", N.Pagina)
            End Sub)
    End Sub

    ' ra_AsociaContenedor (Recibo, 4) for a user with no single warehouse shows the error screen
    ' and stays on the page.
    <Fact>
    Public Sub ContenedorMuestraElErrorDeBodegaDelUsuario()
        If EnOtroDominio() Then Return
        ConRecepcion("", "",
            Sub(DB, N)
                DB.EjecutaQuery("Delete From UsuarioBodegaCompania Where IDUsuario = '" & Usuario & "'")
                DesdeMenuRF(N, "3", "RecepcionVer", "4")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Radio/Contenedor/ra_AsociaContenedor.aspx", N.Pagina)
                Assert.Contains("el usuario contiene más de una bodega", N.Texto)
            End Sub)
    End Sub

    ' ra_CambiaTipoContenedor, ra_AsociaContenedorUbicacion (Recibo, 6 and 7): the pallet's
    ' container type is changed, then the pallets at the dock's location go into the container.
    <Fact>
    Public Sub ContenedorCambiaTipoYAsociaLaUbicacion()
        If EnOtroDominio() Then Return
        ConRecepcion(Contenedor, QuitaContenedor,
            Sub(DB, N)
                DesdeMenuRF(N, "3", "RecepcionVer", "6")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Radio/Contenedor/ra_CambiaTipoContenedor.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDConjunto"), "V1CJ1").Clic(N.Nombre("cmdAceptarConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Caja V1", N.Texto)
                N.Llena(N.Nombre("DDLIDTipoContenedor"), "3100").Clic(N.Nombre("cmdAceptarTipoContenedor"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Radio/Contenedor/ra_CambiaTipoContenedor.aspx", N.Pagina)
                Assert.Equal("3100", DB.ObtienePrimerDato("Select IDTipoContenedor From Conjunto Where IDConjunto = 'V1CJ1'"))
                N.Abre(N.Destino("cmdCancelarConjunto"))
                DesdeMenuRF(N, "3", "RecepcionVer", "7")
                Assert.Equal("Radio/Contenedor/ra_AsociaContenedorUbicacion.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDUbicacion"), Numero.ToString()).Clic(N.Nombre("cmdAceptarUbicacion"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDContenedor"), "V1CT1").Clic(N.Nombre("cmdAceptarContenedor"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Contenedor asociado con exito", N.Texto)
                Assert.Equal("V1CT1", DB.ObtienePrimerDato("Select IDContenedor From Conjunto Where IDConjunto = 'V1CJ1'"))
            End Sub)
    End Sub

    ' ra_AsociaContenedorUbicacion (Recibo, 7): at the dock's location a pallet of another quality
    ' (V1CJ2) does not go into the container with V1CJ1 (the type does not mix them), so the page does
    ' not say the container was associated.
    <Fact>
    Public Sub ContenedorAsociaLaUbicacionNoDaExitoSiUnPalletNoEntra()
        If EnOtroDominio() Then Return
        ConRecepcion(Contenedor & " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDDocumentoIngreso, IDDetalleIngreso, CajaXConjunto, UnidadXCaja, IDUnidadMedida, LoteInterno)" &
                     " Values ('V1CJ2', 1, 'V1P1', 1, 3100, 'Q', 5, 1, 'V1DI1', 1, 1, 10, 'PZA', 'V1L1');", QuitaContenedor,
            Sub(DB, N)
                DesdeMenuRF(N, "3", "RecepcionVer", "7")
                N.Llena(N.Nombre("txtIDUbicacion"), Numero.ToString()).Clic(N.Nombre("cmdAceptarUbicacion"))
                N.Llena(N.Nombre("txtIDContenedor"), "V1CT1").Clic(N.Nombre("cmdAceptarContenedor"))
                Assert.Equal("", N.ErrorServidor)
                Assert.DoesNotContain("Contenedor asociado con exito", N.Texto)
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDConjunto In ('V1CJ1', 'V1CJ2') And IDContenedor = 'V1CT1'"))
            End Sub)
    End Sub

    ' A container that does not exist is refused; into the container goes neither the pallet it
    ' already holds nor a pallet of another quality (the type's configuration does not mix them); each
    ' error shows its message and Aceptar goes back to the form it came from.
    <Fact>
    Public Sub ContenedorRechazaContenedorInexistenteYPalletsQueNoCaben()
        If EnOtroDominio() Then Return
        ConRecepcion(Contenedor & " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDDocumentoIngreso, IDDetalleIngreso, CajaXConjunto, UnidadXCaja, IDUnidadMedida, LoteInterno)" &
                     " Values ('V1CJ2', 1, 'V1P1', 1, 3100, 'Q', 5, 1, 'V1DI1', 1, 1, 10, 'PZA', 'V1L1');", QuitaContenedor,
            Sub(DB, N)
                DesdeMenuRF(N, "3", "RecepcionVer", "4")
                Rechaza(N, "txtIDContenedor", "V1CT9", "cmdAceptaContenedor", "V1CT9")
                N.Llena(N.Nombre("txtIDContenedor"), "V1CT1").Clic(N.Nombre("cmdAceptaContenedor"))
                N.Llena(N.Nombre("txtIDConjunto"), "V1CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Rechaza(N, "txtIDConjunto", "V1CJ1", "cmdAceptaConjunto", "El pallet V1CJ1 ya esta asociado al contenedor V1CT1")
                Rechaza(N, "txtIDConjunto", "V1CJ2", "cmdAceptaConjunto", "El pallet que se quiere asociar tiene el estado calidad Q que es diferente al estado calidad de un pallet del contenedor que es A")
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDContenedor = 'V1CT1'"))
            End Sub)
    End Sub

    ' The container type of a pallet whose picking criteria apply container types is not
    ' changed, and a location with no pallets has nothing to put in a container.
    <Fact>
    Public Sub ContenedorNoCambiaTipoConCriterioNiAsociaUbicacionVacia()
        If EnOtroDominio() Then Return
        ConRecepcion(Contenedor & " Update CriterioSurtido Set AplicaTipoContenedor = 'SI' Where IDCompania = 1 And IDProducto = 'V1P1';", QuitaContenedor,
            Sub(DB, N)
                DesdeMenuRF(N, "3", "RecepcionVer", "6")
                N.Llena(N.Nombre("txtIDConjunto"), "V1CJ1").Clic(N.Nombre("cmdAceptarConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Falta configuracion en CriterioSurtido, AplicaTipoContenedor=NO", N.Texto)
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDTipoContenedor From Conjunto Where IDConjunto = 'V1CJ1'"))
                N.Abre("/LORSANIX/Radio/ra_index.aspx")
                DesdeMenuRF(N, "3", "RecepcionVer", "7")
                N.Llena(N.Nombre("txtIDUbicacion"), "3199").Clic(N.Nombre("cmdAceptarUbicacion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("No hay conjuntos en la ubicacion.", N.Texto)
                Assert.DoesNotContain(N.Nombre("txtIDContenedor"), N.Html)
            End Sub)
    End Sub

    ' Pallet V1CJ9, 8 pieces of the product with supplier lot LP9, shipped (history) with the output
    ' document V1DS5 to the reception's supplier.
    Private Const Devolucion As String = " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDDestino) Values ('V1DS5', 1, 1, 'V1PROV');" &
        " Insert Into HistTransConjunto (FechaHora, IDUsuario, IDTipoTransaccion, IDConjunto, IDDocumentoSalida, IDCompania, IDProducto, IDBodega, Cantidad, LoteProveedor, LoteFabricante)" &
        " Values (Now(), 'V1RF', 5, 'V1CJ9', 'V1DS5', 1, 'V1P1', 1, 8, 'LP9', 'LF9');"
    Private Const QuitaDevolucion As String = " Delete From DocumentoSalida Where IDDocumentoSalida = 'V1DS5';"

    ' ra_DocumentoIngreso (Recibo, 1): an inbound document of the reception's type is captured on
    ' the hand-held: its reference (no number typed: the warehouse's document sequence gives it), its
    ' origin, then a pallet the origin got back, with the quantity; accepting the line writes the
    ' document and its line, and closing goes back to the menu.
    <Fact>
    Public Sub DocumentoIngresoCapturaDocumentoYPartida()
        If EnOtroDominio() Then Return
        ConRecepcion(Devolucion, QuitaDevolucion,
            Sub(DB, N)
                DesdeMenuRF(N, "3", "RecepcionVer", "1")
                Assert.Equal("Radio/Ingreso/ra_DocumentoIngreso.aspx", N.Pagina)
                Elige(N, "olTipoIngreso", "Ingreso V1", "Seleccionar")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtDocumentoReferencia"), "REF-V1").Clic(N.Nombre("cmdAceptaDocumentoIngreso"))
                Assert.Equal("", N.ErrorServidor)
                Dim Documento As String = New LORSANIX.VariablesRF_Class().ObtieneValor(Usuario, "IDDocumentoIngreso")
                Assert.Matches("^I\d+$", Documento)
                Assert.Contains(Documento, N.Texto)
                N.Llena(N.Nombre("txtIDOrigen"), "V1PROV").Clic(N.Nombre("cmdAceptaOrigen"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDConjunto"), "V1CJ9").Clic(N.Nombre("cmdAceptaConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("8", N.Valor("txtCantidadRequerida"))
                N.Llena(N.Nombre("txtCantidadRequerida"), "6").Clic(N.Nombre("cmdAceptaCantidad"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Caja V1", N.Texto)
                N.Clic(N.Nombre("cmdAceptaPartida"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains(N.Nombre("txtIDConjunto"), N.Html)
                Assert.Equal("3100|V1PROV|REF-V1|1", DB.ObtienePrimerDato("Select Concat(IDTipoIngreso, '|', IDOrigen, '|', DocumentoReferencia, '|', IDEstadoIngreso) From DocumentoIngreso Where IDDocumentoIngreso = '" & Documento & "'"))
                Assert.Equal("1|V1P1|6|LP9|V1CJ9", DB.ObtienePrimerDato("Select Concat(IDDetalleIngreso, '|', IDProducto, '|', CantidadPedida, '|', LoteProveedor, '|', Nota2) From DetalleIngreso Where IDDocumentoIngreso = '" & Documento & "'"))
                N.Clic(N.Nombre("cmdCerrarDocumentoIngreso"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Recepcion", N.Pagina)
            End Sub)
    End Sub

    ' The document's number must be new and its origin known; the pallet must be one the origin
    ' got back and not already in stock, and its quantity a number no more than was shipped; each
    ' error shows its message and Aceptar goes back to the form that asked for it.
    <Fact>
    Public Sub DocumentoIngresoRechazaDocumentoOrigenPalletYCantidad()
        If EnOtroDominio() Then Return
        ConRecepcion(Devolucion, QuitaDevolucion,
            Sub(DB, N)
                DesdeMenuRF(N, "3", "RecepcionVer", "1")
                Elige(N, "olTipoIngreso", "Ingreso V1", "Seleccionar")
                Rechaza(N, "txtIDDocumentoIngreso", "V1DI1", "cmdAceptaDocumentoIngreso", "El documento: V1DI1 ya se encuentra dado de alta en el sistema.")
                N.Llena(N.Nombre("txtIDDocumentoIngreso"), "V1DI5").Clic(N.Nombre("cmdAceptaDocumentoIngreso"))
                Rechaza(N, "txtIDOrigen", "V1PRX", "cmdAceptaOrigen", "V1PRX")
                N.Llena(N.Nombre("txtIDOrigen"), "V1PROV").Clic(N.Nombre("cmdAceptaOrigen"))
                Rechaza(N, "txtIDConjunto", "V1CJ1", "cmdAceptaConjunto", "El Pallet V1CJ1 ya se encuetra en dentro del inventario de una bodega.")
                Rechaza(N, "txtIDConjunto", "V1CJ8", "cmdAceptaConjunto", "El Pallet V1CJ8 no esta disponible para ser ingresado con la configuración actual.")
                N.Llena(N.Nombre("txtIDConjunto"), "V1CJ9").Clic(N.Nombre("cmdAceptaConjunto"))
                Rechaza(N, "txtCantidadRequerida", "9", "cmdAceptaCantidad", "La cantidad ingresada debe ser menor o igual a la Cantidad Máxima.")
                Rechaza(N, "txtCantidadRequerida", "seis", "cmdAceptaCantidad", "La Cantidad Requerida debe de ser numerica.")
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoIngreso Where IDDocumentoIngreso = 'V1DI5'"))
            End Sub)
    End Sub

    ' A second document V1DI6 of the reception's supplier, line 1 of 10 pieces of the product to be
    ' received at the reception's dock (truck unloading, its transport type a trailer), the product's
    ' build (10 boxes of 1) for that supplier and its picking criteria.
    Private Const PorRecibir As String = Camion & Criterio &
        " Update RecepcionTransporte Set IDEstadoRecepcion = 3, IDEstadoOperacion = 2 Where IDRecepcionTransporte = 'V1RT1';" &
        " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('V1RT1', 'V1DI6');" &
        " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, IDTipoIngreso, IDEstadoIngreso, IDProcedencia, IDOrigen, IDCondicionIngreso) Values ('V1DI6', 1, 1, 3100, 1, 2, 'V1PROV', 3);" &
        " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDProducto, IDCompania, CantidadPedida, CantidadRecibida, IDEstadoIngreso) Values ('V1DI6', 1, 'V1P1', 1, 10, 0, 1);" &
        " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja) Values (3100, 1, 'V1P1', 10, 1); Insert Into ArmadoOrigen (IDArmado, IDOrigen) Values (3100, 'V1PROV');"
    ' A second product V1P2 of the catalogue, on no document.
    Private Const OtroProducto As String = " Insert Into Producto (IDCompania, IDProducto, Nombre, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, SeEmpaca, Etiqueta)" &
        " Select 1, 'V1P2', 'Otra V1', IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, SeEmpaca, Etiqueta From Producto Where IDCompania = 1 And IDProducto = 'V1P1';"
    Private Const QuitaPorRecibir As String = QuitaCamion & " Delete From Armado Where IDArmado = 3100; Delete From ArmadoOrigen Where IDArmado = 3100;"

    ' ra_IngresoDoctoIngreso (Anden y patio, 3): at the dock, the document's line is received in
    ' two pallets, the first by choosing the line, the second by the product's code; with the line
    ' complete the page lists the dock's documents still pending (none), and Cancelar twice goes back
    ' to the menu.
    <Fact>
    Public Sub IngresoDoctoIngresoRecibeLaPartidaPorLineaYPorCodigo()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir, QuitaPorRecibir,
            Sub(DB, N)
                DesdeMenuRF(N, "4", "AndenPatio", "3")
                Assert.Equal("Radio/Ingreso/ra_IngresoDoctoIngreso.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDAnden"), Numero.ToString()).Clic(N.Nombre("cmdAceptaAnden"))
                Assert.Equal("", N.ErrorServidor)
                Elige(N, "olDocumentoIngreso", "V1DI6", "Seleccionar")
                Assert.Equal("", N.ErrorServidor)
                Elige(N, "olDetalleIngreso", "V1P1 Caja V1", "Seleccionar")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtCantidad"), "6").Llena(N.Nombre("txtIDEstadoCalidad"), "A").Clic(N.Nombre("cmdAceptaDatos"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("6", DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'V1DI6'"))
                Assert.Equal("6", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDDocumentoIngreso = 'V1DI6'"))
                N.Clic(N.Nombre("cmdRecepcionPorCodigo"))
                N.Llena(N.Nombre("txtIDProducto"), "V1P1").Llena(N.Nombre("txtCantidad"), "4").Clic(N.Nombre("cmdAceptaRecepcionPorCodigo"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDEstadoCalidad"), "A").Clic(N.Nombre("cmdAceptaDatos"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("10", DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'V1DI6'"))
                Assert.Equal("2|10", DB.ObtienePrimerDato("Select Concat(Count(*), '|', Sum(Cantidad)) From Conjunto Where IDDocumentoIngreso = 'V1DI6'"))
                Assert.Contains(N.Nombre("cmdCancelaDocumentoIngreso"), N.Html)
                Assert.DoesNotContain("V1DI6", N.Texto)
                N.Clic(N.Nombre("cmdCancelaDocumentoIngreso"))
                N.Clic(N.Nombre("cmdCancelaAnden"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=AndenPatio", N.Pagina)
            End Sub)
    End Sub

    ' A user with no warehouse who opens ra_IngresoDoctoIngreso sees the warehouse error, not the menu.
    <Fact>
    Public Sub IngresoDoctoIngresoMuestraElErrorDeBodega()
        If EnOtroDominio() Then Return
        ConRecepcion("", "",
            Sub(DB, N)
                DB.EjecutaQuery("Delete From UsuarioBodegaCompania Where IDUsuario = '" & Usuario & "'")
                DesdeMenuRF(N, "4", "AndenPatio", "3")
                Assert.True(N.Texto.Contains("el usuario contiene más de una bodega"), N.Pagina & ": " & N.Texto)
            End Sub)
    End Sub

    ' ra_IngresoXProducto (Anden y patio, 4): at the dock the product is scanned and its pending
    ' line received as one pallet; the page asks for the next product, and Cancelar twice goes back to
    ' the menu.
    <Fact>
    Public Sub IngresoXProductoRecibeElProductoDelAnden()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir, QuitaPorRecibir,
            Sub(DB, N)
                DesdeMenuRF(N, "4", "AndenPatio", "4")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Radio/Ingreso/ra_IngresoXProducto.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDAnden"), Numero.ToString()).Clic(N.Nombre("cmdAceptaAnden"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDProducto"), "V1P1").Clic(N.Nombre("cmdAceptaProducto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Texto.Contains("V1DI6"), N.Texto)
                N.Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdAceptaDatos"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True("10" = DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'V1DI6'"), N.Texto)
                Assert.Equal("1|10", DB.ObtienePrimerDato("Select Concat(Count(*), '|', Sum(Cantidad)) From Conjunto Where IDDocumentoIngreso = 'V1DI6'"))
                Assert.Contains(N.Nombre("cmdAceptaProducto"), N.Html)
                N.Clic(N.Nombre("cmdCancelaProducto"))
                N.Clic(N.Nombre("cmdCancelaAnden"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=AndenPatio", N.Pagina)
            End Sub)
    End Sub

    ' ra_IngresoXProducto, Preingreso: folio 3190 is numbered for company 2 (its document V1DI5) and
    ' for company 1; the user of company 1 gets the line of its own folio, V1DI6.
    <Fact>
    Public Sub IngresoXProductoPreingresoTomaElFolioDeLaCompania()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir & " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDProducto, IDCompania, CantidadPedida, CantidadRecibida, IDEstadoIngreso) Values ('V1DI5', 1, 'V1P1', 2, 10, 0, 1);" &
                     " Insert Into Preingreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, Folio) Values ('V1DI5', 1, 2, 3190), ('V1DI6', 1, 1, 3190);", QuitaPorRecibir,
            Sub(DB, N)
                DesdeMenuRF(N, "4", "AndenPatio", "4")
                N.Llena(N.Nombre("txtIDAnden"), "3190").Clic(N.Nombre("cmdAceptaPreingreso"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Texto.Contains("V1DI6"), N.Texto)
                Assert.Contains(N.Nombre("txtCantidad"), N.Html)
            End Sub)
    End Sub

    ' ra_IngresoXCodigo (Anden y patio, 6): at the dock each scan of the product's code counts one
    ' piece; Recibir receives the pieces counted against the document's pending line and starts over at
    ' the dock, whose Cancelar goes back to the menu (receipt type
    ' printing no labels: this page prints them within its open transaction, where the label's own
    ' query does not see the new pallets).
    <Fact>
    Public Sub IngresoXCodigoRecibeLasPiezasLeidas()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir & " Update ConfiguracionIngreso Set IDNivelImpresion = 1 Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 3100;", QuitaPorRecibir,
            Sub(DB, N)
                DesdeMenuRF(N, "4", "AndenPatio", "6")
                Assert.Equal("Radio/Ingreso/ra_IngresoXCodigo.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDAnden"), Numero.ToString()).Clic(N.Nombre("cmdAceptaAnden"))
                Assert.Equal("", N.ErrorServidor)
                For Lectura As Integer = 1 To 3
                    N.Llena(N.Nombre("txtIDProducto"), "V1P1").Clic(N.Nombre("cmdAceptaProducto"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(N.Nombre("cmdRecibirProducto"), N.Html)
                Next
                N.Clic(N.Nombre("cmdRecibirProducto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True("3" = DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'V1DI6'"), N.Texto)
                Assert.Equal("3", DB.ObtienePrimerDato("Select Sum(Cantidad) From Conjunto Where IDDocumentoIngreso = 'V1DI6'"))
                Assert.Contains(N.Nombre("cmdAceptaAnden"), N.Html)
                N.Clic(N.Nombre("cmdCancelaAnden"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=AndenPatio", N.Pagina)
            End Sub)
    End Sub

    ' A dock with no documents has nothing to receive; a line takes no more than was ordered,
    ' and receiving by code takes only a product of the document; each error shows its message and
    ' nothing is received.
    <Fact>
    Public Sub IngresoDoctoIngresoRechazaAndenCantidadYProductoAjenos()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir & OtroProducto, QuitaPorRecibir,
            Sub(DB, N)
                DesdeMenuRF(N, "4", "AndenPatio", "3")
                Rechaza(N, "txtIDAnden", "3101", "cmdAceptaAnden", "No hay documento(s) asociado(s) al anden seleccionado")
                N.Llena(N.Nombre("txtIDAnden"), Numero.ToString()).Clic(N.Nombre("cmdAceptaAnden"))
                Elige(N, "olDocumentoIngreso", "V1DI6", "Seleccionar")
                Elige(N, "olDetalleIngreso", "V1P1 Caja V1", "Seleccionar")
                N.Llena(N.Nombre("txtCantidad"), "11").Llena(N.Nombre("txtIDEstadoCalidad"), "A").Clic(N.Nombre("cmdAceptaDatos"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("La cantidad no puede ser mayor a la cantidad pedida..", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Clic(N.Nombre("cmdCancelaDatos"))
                N.Clic(N.Nombre("cmdRecepcionPorCodigo"))
                N.Llena(N.Nombre("txtIDProducto"), "V1P2").Llena(N.Nombre("txtCantidad"), "1").Clic(N.Nombre("cmdAceptaRecepcionPorCodigo"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("El producto no corresponde al Documento de ingreso", N.Texto)
                Assert.Equal("0", DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'V1DI6'"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDDocumentoIngreso = 'V1DI6'"))
            End Sub)
    End Sub

    ' The pallet of 10 pieces of document V1DI6's line received at the dock (Ingreso_Class, receipt
    ' type printing no labels), waiting for its verification; its id.
    Private Shared Function Recibido(ByVal DB As LORSANIX.DBNew_Class) As String
        DB.EjecutaQuery("Update ConfiguracionIngreso Set IDNivelImpresion = 1 Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 3100")
        Dim Ingreso As New LORSANIX.Ingreso_Class
        Ingreso.CreaIngresoDetalle("V1DI6", 1, 1, Usuario, 1, "A", -1, Numero, Nothing, Nothing, Nothing, 0, Nothing, Nothing, Nothing, Nothing, Nothing, 10, 1, 1, Nothing, Nothing, 1, 10)
        Assert.False(Ingreso.Err, Ingreso.ErrorStr)
        Return DB.ObtienePrimerDato("Select IDConjunto From Conjunto Where IDDocumentoIngreso = 'V1DI6'")
    End Function

    ' ra_ChkAduanaB (Recibo, 3): the received pallet is verified with its quantity; it leaves the
    ' verification for its put-away and the page asks for the next pallet.
    <Fact>
    Public Sub VerificacionVerificaElPalletRecibido()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir, QuitaPorRecibir,
            Sub(DB, N)
                Dim Pallet As String = Recibido(DB)
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"))
                DesdeMenuRF(N, "3", "RecepcionVer", "3")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=Verificacion", N.Pagina)
                N.Llena(N.Nombre("txtIDConjunto"), Pallet).Clic(N.Nombre("cmdAceptaConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Html.Contains(N.Nombre("txtCantidad")), N.Texto)
                N.Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdAceptaVerificacion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"))
                Assert.Contains(N.Nombre("txtIDConjunto"), N.Html)
                N.Clic(N.Nombre("cmdCancelaConjunto"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Recepcion", N.Pagina)
            End Sub)
    End Sub

    ' ra_ChkAduanaB (Recibo, 2 and 3), with pre-verification: the pallet's quantity is
    ' pre-verified, then its verification shows the pre-verified data and takes the security key the
    ' form shows; the pallet leaves the verification.
    <Fact>
    Public Sub VerificacionConfirmaLaPreverificacionConLaClave()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir, QuitaPorRecibir,
            Sub(DB, N)
                Dim Pallet As String = Recibido(DB)
                DB.EjecutaQuery("Update ConfiguracionIngreso Set AplicaPreVerificacion = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 3100")
                DesdeMenuRF(N, "3", "RecepcionVer", "2")
                Assert.Equal("Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=PreVerificacion", N.Pagina)
                N.Llena(N.Nombre("txtIDConjunto"), Pallet).Clic(N.Nombre("cmdAceptaConjunto"))
                N.Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdAceptaVerificacion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Html.Contains(N.Nombre("txtIDConjunto")), N.Texto)
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"))
                Assert.Equal("10", DB.ObtienePrimerDato("Select Cantidad From ConjuntoAduana Where IDConjunto = '" & Pallet & "'"))
                N.Clic(N.Nombre("cmdCancelaConjunto"))
                N.Llena(N.Nombre("txtOpcionMenuRecepcionVer"), "3").Clic(N.Nombre("cmdAceptaOpcionRecepcionVer"))
                N.Llena(N.Nombre("txtIDConjunto"), Pallet).Clic(N.Nombre("cmdAceptaConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Dim Clave As String = New LORSANIX.VariablesRF_Class().ObtieneValor(Usuario, "IDSeguridad")
                Assert.True(N.Texto.Contains(Clave), N.Texto)
                N.Llena(N.Nombre("txtIDSeguridadCPV"), Clave).Clic(N.Nombre("cmdAceptaCPV"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True("2" = DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"), N.Texto)
                Assert.Contains(N.Nombre("txtIDConjunto"), N.Html)
            End Sub)
    End Sub

    ' Only a pallet waiting for verification is verified, with no more than its quantity; with
    ' pre-verification, a pallet must be pre-verified first and its key typed as shown.
    <Fact>
    Public Sub VerificacionRechazaPalletCantidadYClave()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir, QuitaPorRecibir,
            Sub(DB, N)
                Dim Pallet As String = Recibido(DB)
                DesdeMenuRF(N, "3", "RecepcionVer", "3")
                Rechaza(N, "txtIDConjunto", "V1CJ1", "cmdAceptaConjunto", "El pallet no esta pendiente de este proceso")
                N.Llena(N.Nombre("txtIDConjunto"), Pallet).Clic(N.Nombre("cmdAceptaConjunto"))
                Rechaza(N, "txtCantidad", "11", "cmdAceptaVerificacion", "La cantidad no debe ser mayor a la del conjunto.")
                N.Clic(N.Nombre("cmdCancelaVerificacion"))
                DB.EjecutaQuery("Update ConfiguracionIngreso Set AplicaPreVerificacion = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 3100")
                Rechaza(N, "txtIDConjunto", Pallet, "cmdAceptaConjunto", "El pallet no ha sido preverificado.")
                N.Clic(N.Nombre("cmdCancelaConjunto"))
                N.Llena(N.Nombre("txtOpcionMenuRecepcionVer"), "2").Clic(N.Nombre("cmdAceptaOpcionRecepcionVer"))
                N.Llena(N.Nombre("txtIDConjunto"), Pallet).Clic(N.Nombre("cmdAceptaConjunto"))
                N.Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdAceptaVerificacion"))
                N.Clic(N.Nombre("cmdCancelaConjunto"))
                N.Llena(N.Nombre("txtOpcionMenuRecepcionVer"), "3").Clic(N.Nombre("cmdAceptaOpcionRecepcionVer"))
                N.Llena(N.Nombre("txtIDConjunto"), Pallet).Clic(N.Nombre("cmdAceptaConjunto"))
                Rechaza(N, "txtIDSeguridadCPV", "x", "cmdAceptaCPV", "La clave digitada no corresponde a la indicada. Intente nuevamente")
                Assert.NotEqual("2", DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"))
            End Sub)
    End Sub

    ' ra_ChkAduanaB for a user of two warehouses shows why it can't start, and stays on it.
    <Fact>
    Public Sub VerificacionMuestraElErrorDeUsuarioConDosBodegas()
        If EnOtroDominio() Then Return
        ConRecepcion(" Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (3100, 'Bodega V1', 'Bodega V1');", " Delete From Bodega Where IDBodega = 3100;",
            Sub(DB, N)
                DB.EjecutaQuery("Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('" & Usuario & "', 3100, 1, 'NO')")
                DesdeMenuRF(N, "3", "RecepcionVer", "3")
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Texto.Contains("el usuario contiene más de una bodega"), N.Pagina & ": " & N.Texto)
            End Sub)
    End Sub

    ' ra_ChkAduanaBConContenedor (Recibo, 8): the container is given first, then the received
    ' pallet is verified into it (the receipt type verifies the quantity); the container's detail lists
    ' the pallet.
    <Fact>
    Public Sub VerificacionConContenedorVerificaElPalletEnElContenedor()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir & Caja & " Update ConfiguracionIngreso Set VerificaCantidad = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 3100;", QuitaPorRecibir & QuitaContenedor,
            Sub(DB, N)
                Dim Pallet As String = Recibido(DB)
                DesdeMenuRF(N, "3", "RecepcionVer", "8")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Radio/Aduana/ra_ChkAduanaBConContenedor.aspx?TipoProceso=Verificacion", N.Pagina)
                N.Llena(N.Nombre("txtIDContenedor"), "V1CT1").Clic(N.Nombre("cmdAceptaContenedor"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDConjunto"), Pallet).Clic(N.Nombre("cmdAceptaConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Html.Contains(N.Nombre("txtCantidad")), N.Texto)
                N.Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdAceptaVerificacion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True("2" = DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"), N.Texto)
                Assert.Equal("V1CT1", DB.ObtienePrimerDato("Select IDContenedor From Conjunto Where IDConjunto = '" & Pallet & "'"))
                N.Clic(N.Nombre("cmdVerDetalle"))
                Assert.Contains(Pallet, N.Texto)
                N.Clic(N.Nombre("cmdContinuar"))
                N.Clic(N.Nombre("cmdCancelaConjunto"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Recepcion", N.Pagina)
            End Sub)
    End Sub

    ' ra_ChkAduanaBConContenedor with the expiry verified: an expiry other than the pallet's asks for
    ' it again, and a second one unlike the first is refused; the pallet stays unverified.
    <Fact>
    Public Sub VerificacionConContenedorRechazaCaducidadConfirmadaDistinta()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir & Caja & " Update ConfiguracionIngreso Set VerificaCantidad = 'SI', VerificaFechaCaducidad = 'SI' Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 3100;", QuitaPorRecibir & QuitaContenedor,
            Sub(DB, N)
                Dim Pallet As String = Recibido(DB)
                DesdeMenuRF(N, "3", "RecepcionVer", "8")
                N.Llena(N.Nombre("txtIDContenedor"), "V1CT1").Clic(N.Nombre("cmdAceptaContenedor"))
                N.Llena(N.Nombre("txtIDConjunto"), Pallet).Clic(N.Nombre("cmdAceptaConjunto"))
                For Each Fecha As String In {"31/12/2031", "30/11/2031"}
                    N.Llena(N.Nombre("txtCantidad"), "10").Llena(N.Nombre("txtFechaCaducidad"), Fecha).Clic(N.Nombre("cmdAceptaVerificacion"))
                Next
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Texto.Contains("La fecha de caducidad confirmada no coincide con la indicada inicialmente"), N.Texto)
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"))
            End Sub)
    End Sub

    ' ra_ChkAduana (the older receiving-and-verification page, linked from no menu): at the dock
    ' the document is received whole, then its pallet is verified with its quantity; the page asks for
    ' the next pallet, and its Menú goes back to the receiving menu.
    <Fact>
    Public Sub ChkAduanaRecibeElDocumentoYVerificaSuPallet()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir & " Update ConfiguracionIngreso Set IDNivelImpresion = 1 Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 3100;", QuitaPorRecibir,
            Sub(DB, N)
                N.Abre("/LORSANIX/Radio/Aduana/ra_ChkAduana.aspx")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtNumAnden"), Numero.ToString()).Clic(N.Nombre("cmdAndenAceptar"))
                Assert.Equal("", N.ErrorServidor)
Elige(N, "olDoctosIngreso", "V1DI6", "Recibir")
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Texto.Contains("Ingreso de producto terminado con exito, prosiga con la verificacion"), N.Texto)
                Dim Pallet As String = DB.ObtienePrimerDato("Select IDConjunto From Conjunto Where IDDocumentoIngreso = 'V1DI6'")
                Assert.Equal("10", DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'V1DI6'"))
                N.Clic(N.Nombre("cmdErrorAceptar"))
                N.Llena(N.Nombre("txtPalletID"), Pallet).Clic(N.Nombre("cmdAceptaPallet"))
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdConfirmaAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True("2" = DB.ObtienePrimerDato("Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & Pallet & "'"), N.Texto)
                Assert.Contains(N.Nombre("txtPalletID"), N.Html)
                N.Clic(N.Nombre("cmdRecibeAduana"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Recepcion", N.Pagina)
            End Sub)
    End Sub

    ' ra_ingreso (the older receiving page, linked from no menu): the document's line is received
    ' straight into a yard storage location, as a new container; with nothing left to receive the page
    ' asks for a document again, and Cancelar goes back to the menu.
    <Fact>
    Public Sub IngresoRecibeLaPartidaEnUnaUbicacion()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir & " Update ConfiguracionIngreso Set IDNivelImpresion = 1 Where IDBodega = 1 And IDCompania = 1 And IDTipoIngreso = 3100;" &
                     " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
                     " Values (1, 3102, 3100, 1, 1, 'P1', 1, 1, 3100, 3100, 5, 2, 1, 2, 1, 100, 'PATIO-V1');", QuitaPorRecibir,
            Sub(DB, N)
                N.Abre("/LORSANIX/Radio/Ingreso/ra_ingreso.aspx")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDDocumentoIngreso"), "V1DI6").Clic(N.Nombre("cmdAceptaDocumentoIngreso"))
                Assert.Equal("", N.ErrorServidor)
                Elige(N, "olDetalleIngreso", "V1P1 Caja V1", "Seleccionar")
                Assert.Equal("", N.ErrorServidor)
                N.Llena(N.Nombre("txtIDUbicacion"), "3102").Llena(N.Nombre("txtIDContenedor"), "V1CT5").Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdAceptaDatos"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Texto.Contains("Ingreso realizado con exito"), N.Texto)
                Assert.Equal("10", DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'V1DI6'"))
                Assert.Equal("1|10|3102", DB.ObtienePrimerDato("Select Concat(Count(*), '|', Sum(Cantidad), '|', Max(IDUbicacion)) From Conjunto Where IDDocumentoIngreso = 'V1DI6' And IDContenedor = 'V1CT5'"))
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Contains("No existen productos por recibirse para el documento", N.Texto)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Contains(N.Nombre("txtIDDocumentoIngreso"), N.Html)
                N.Clic(N.Nombre("cmdCancelaDocumentoIngreso"))
                Assert.Equal("Radio/ra_Index.aspx?SubMenu=Recepcion", N.Pagina)
            End Sub)
    End Sub

    ' Receiving by scanned code takes only a known product, and no more pieces than the line
    ' still lacks.
    <Fact>
    Public Sub IngresoXCodigoRechazaProductoAjenoYPiezasDeMas()
        If EnOtroDominio() Then Return
        ConRecepcion(PorRecibir & " Update DetalleIngreso Set CantidadPedida = 2 Where IDDocumentoIngreso = 'V1DI6';", QuitaPorRecibir,
            Sub(DB, N)
                DesdeMenuRF(N, "4", "AndenPatio", "6")
                N.Llena(N.Nombre("txtIDAnden"), Numero.ToString()).Clic(N.Nombre("cmdAceptaAnden"))
                Rechaza(N, "txtIDProducto", "V1P9", "cmdAceptaProducto", "El producto es incorrecto o no existe")
                For Lectura As Integer = 1 To 2
                    N.Llena(N.Nombre("txtIDProducto"), "V1P1").Clic(N.Nombre("cmdAceptaProducto"))
                Next
                Rechaza(N, "txtIDProducto", "V1P1", "cmdAceptaProducto", "La cantidad es mayor a la requerida del producto: V1P1")
                Assert.Equal("0", DB.ObtienePrimerDato("Select CantidadRecibida From DetalleIngreso Where IDDocumentoIngreso = 'V1DI6'"))
            End Sub)
    End Sub

    ' ra_AsociaContenedor, Agrupar: the container's pallets of the same product, lot, expiry,
    ' location and quality become one pallet, the largest, holding their pieces.
    <Fact>
    Public Sub ContenedorAgrupaSusPalletsIguales()
        If EnOtroDominio() Then Return
        Dim Pallets As String = ""
        For Each Pallet As String() In {New String() {"V1CJ2", "6"}, New String() {"V1CJ3", "4"}}
            Pallets &= " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDContenedor, IDDocumentoIngreso, IDDetalleIngreso, CajaXConjunto, UnidadXCaja, IDUnidadMedida, LoteInterno, LoteProveedor, FechaCaducidad)" &
                " Values ('" & Pallet(0) & "', 1, 'V1P1', 1, 3100, 'A', " & Pallet(1) & ", 3100, 'V1CT1', 'V1DI1', 1, " & Pallet(1) & ", 1, 'PZA', 'V1L1', 'LP1', '2030-01-01');" &
                " Insert Into TransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania, IDProducto, IDContenedor, Cantidad) Values ('" & Pallet(0) & "', Now(), 'V1RF', 18, 1, 1, 'V1P1', 'V1CT1', " & Pallet(1) & ");"
        Next
        ConRecepcion(Caja & Criterio & Pallets, QuitaContenedor,
            Sub(DB, N)
                DesdeMenuRF(N, "3", "RecepcionVer", "4")
                N.Llena(N.Nombre("txtIDContenedor"), "V1CT1").Clic(N.Nombre("cmdAceptaContenedor"))
                N.Clic(N.Nombre("cmdAgrupaConjunto"))
                Assert.Equal("", N.ErrorServidor)
                Assert.True(N.Html.Contains(N.Nombre("txtIDConjunto")), N.Texto)
                Assert.Equal("V1CJ2|10", DB.ObtienePrimerDato("Select Concat(Min(IDConjunto), '|', Sum(Cantidad)) From Conjunto Where IDContenedor = 'V1CT1'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDContenedor = 'V1CT1'"))
            End Sub)
    End Sub
End Class
