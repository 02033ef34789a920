Imports Xunit

' RF put-away jobs: containerising by destination, task-driven put-away and manual
' put-away, each reached from the hand-held's menus by option number as its RF user V2RF and
' carried through on a reception of its own (DatosPrueba.RecepcionEnAnden "V2", numbers from 3200).
Public Class RadioUbicacionTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "V2RF"

    ' The reception's rows, and where its pallets may be stored: rack positions 1 to 3 of the dock's
    ' aisle for the product's storage definition, by its storage criterion (location rule of the
    ' receipt type for general storage and fixed picking, for complete and incomplete builds).
    Private Const Recepcion As String = " Insert Into ConfiguracionUbicacion (IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad)" &
        " Values (1, 1, 3200, 1, 1, 'A', 1, 1, 1), (1, 1, 3200, 1, 2, 'A', 1, 1, 1), (1, 1, 3200, 1, 1, 'A', 2, 1, 1), (1, 1, 3200, 1, 2, 'A', 2, 1, 1);" &
        " Insert Into RangoDefinicionAlmacenaje (IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF, Prioridad)" &
        " Values (1, 1, 3200, 'A', 3200, 1, 1, 'P1', 1, 1, 3, 1, 1, 1);" &
        " Insert Into CriterioAlmacenaje (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto, MezclarProducto, MezclarLote, MezclarArmado, MezclarCaducidad, MezclarEstadoCalidad, MezclarTipoContenedor)" &
        " Values (1, 1, 1, 2, 'V2P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI'), (1, 1, 2, 2, 'V2P1', 'SI', 'SI', 'SI', 'SI', 'SI', 'SI');"
    Private Const LimpiaRecepcion As String = " Delete From PasilloSurtido Where IDProducto Like 'V2%'; Delete From ConfiguracionUbicacion Where IDTipoIngreso = 3200; Delete From RangoDefinicionAlmacenaje Where IDDefinicionAlmacenaje = 3200;" &
        " Delete From CriterioAlmacenaje Where IDProducto Like 'V2%';"

    ' Rack 3201 (general storage, room for 2 pallets), free, in the dock's nave.
    Private Const Rack As String = " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (1, 3201, 3200, 1, 1, 'P1', 1, 1, 3200, 3200, 1, 2, 1, 2, 1, 2, 'RACK-V2');"

    ' Rack 3202, free, also in the product's storage range.
    Private Const OtroRack As String = " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
        " Values (1, 3202, 3200, 1, 1, 'P1', 1, 1, 3200, 3200, 1, 2, 1, 3, 1, 2, 'RACK-V2-B');"

    ' The received pallet V2CJ1 (10 pieces) at dock 3200 waiting for a location (task 2), and the rack.
    Private Const PorUbicar As String = " Update Conjunto Set IDUbicacion = 3200, IDRecepcionTransporte = 'V2RT1', FechaCaducidad = '2099-12-31' Where IDConjunto = 'V2CJ1';" &
        " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, CantidadTransito) Values ('V2CJ1', 2, 1, 3200, 4, 0);" &
        Rack

    ' Runs Prueba signed in at the hand-held as V2RF on the reception's rows and those of Datos.
    Private Shared Sub ConRecepcion(ByVal Datos As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        DatosPrueba.Corre(Usuario, LimpiaRecepcion & LimpiaPorDestino & LimpiaMontacargas & DatosPrueba.LimpiaRecepcionEnAnden("V2", 3200), DatosPrueba.RecepcionEnAnden("V2", 3200) & ";" & RecepcionPrueba.Criterio("V2") & Recepcion & Datos,
            Sub(DB)
                DatosPrueba.CreaUsuario(Usuario, "OPERADOR")
                Prueba(DB, Navegador.FirmadoRF(Usuario))
            End Sub)
    End Sub

    ' Takes option Opcion of the main RF menu and option Subopcion of its submenu (its text box and
    ' command end in Submenu).
    Private Shared Sub Menu(ByVal N As Navegador, ByVal Opcion As String, ByVal Submenu As String, ByVal Subopcion As String)
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Opcion).Clic(N.Nombre("cmdAceptaOpcionMain"))
        N.Llena(N.Nombre("txtOpcionMenu" & Submenu), Subopcion).Clic(N.Nombre("cmdAceptaOpcion" & Submenu))
    End Sub

    ' The page ran without a server error and shows Texto (it and the whole page text in the failure).
    Private Shared Sub Muestra(ByVal N As Navegador, ByVal Texto As String)
        Assert.True(N.ErrorServidor = "" AndAlso N.Texto.Contains(Texto), Texto & " / " & N.Pagina & ": " & N.Texto & N.ErrorServidor)
    End Sub

    ' Typing Valor in Campo and pressing Boton shows the error Mensaje, which the operator accepts.
    Private Shared Sub Rechazado(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Boton As String, ByVal Mensaje As String)
        N.Llena(N.Nombre(Campo), Valor).Clic(N.Nombre(Boton))
        Muestra(N, Mensaje)
        N.Clic(N.Nombre("cmdErrorAceptar"))
    End Sub

    ' From the automatic tasks menu (1, Opcion), V2CJ1 is added to the run (its form, titled Titulo,
    ' asks for the next pallet) and V2CJ2 scanned with Aceptar (its command Boton): V2CJ2 comes first.
    Private Shared Sub DosPallets(ByVal N As Navegador, ByVal Opcion As String, ByVal Titulo As String, ByVal Boton As String)
        Menu(N, "1", "TareaAuto", Opcion)
        N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAgregarPallet"))
        Muestra(N, Titulo)
        N.Llena(N.Nombre("txtIDConjunto"), "V2CJ2").Clic(N.Nombre(Boton))
        Muestra(N, "Pallet: V2CJ2")
    End Sub

    ' Pallets ubicados lists the pallet placed (IDConjunto); choosing it goes back to the location form.
    Private Shared Sub PalletUbicado(ByVal N As Navegador, ByVal IDConjunto As String)
        N.Clic(N.Nombre("cmdVista"))
        Muestra(N, IDConjunto)
        N.Clic(N.Nombre("olConjuntos"), "s0").Clic(N.Nombre("olConjuntos"), "c0:Seleccionar")
    End Sub

    ' The pallet is at the location with no task left, and the history has its move there by V2RF.
    Private Shared Sub Ubicado(ByVal DB As DBNew_Class, ByVal IDConjunto As String, ByVal IDUbicacion As Integer)
        Assert.Equal(IDUbicacion & " 0", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', (Select Count(*) From ConjuntoTarea Where IDConjunto = '" & IDConjunto & "')) From Conjunto Where IDConjunto = '" & IDConjunto & "'"))
        Assert.Equal(Usuario, DB.ObtienePrimerDato("Select IDUsuario From TransConjunto Where IDConjunto = '" & IDConjunto & "' And IDUbicacion = " & IDUbicacion))
    End Sub

    ' The pallet is still at the dock waiting for a location (task 2).
    Private Shared Sub EsperaEnAnden(ByVal DB As DBNew_Class, ByVal IDConjunto As String)
        Assert.Equal("3200 2", DB.ObtienePrimerDato("Select Concat(IDUbicacion, ' ', (Select IDTipoTarea From ConjuntoTarea Where IDConjunto = '" & IDConjunto & "')) From Conjunto Where IDConjunto = '" & IDConjunto & "'"))
    End Sub

    ' ra_ArrastreManualPS: from the automatic tasks menu (1, 2), the pallet scanned at the dock
    ' goes to the rack typed: it is placed there, its task is gone, the move is in the history, and
    ' the page shows the rack's room left before asking for the next pallet.
    <Fact>
    Public Sub ArrastreManualUbicaElPallet()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar,
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "2")
                Assert.Equal("Radio/TareaAutomatica/ra_ArrastreManualPS.aspx", N.Pagina)
                Muestra(N, "Pallet o contenedor")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "V2CJ1")
                N.Llena(N.Nombre("txtIDUbicacion"), "3201").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "Capacidad disponible de la ubicación: 1")
                Ubicado(DB, "V2CJ1", 3201)
                N.Clic(N.Nombre("cmdAceptarCapacidadUbicacion"))
                Muestra(N, "Pallet o contenedor")
            End Sub)
    End Sub

    ' ra_ArrastreManualPS: a code that is no pallet or container is refused and scanning starts
    ' again; a location typed as text, or a rack that is not free, is refused and
    ' the pallet stays at the dock with its task, asking for the location again.
    <Fact>
    Public Sub ArrastreManualRechazaPalletOUbicacionErroneos()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 3202, 3200, 1, 1, 'P1', 1, 1, 3200, 3200, 1, 2, 2, 3, 1, 2, 'RACK-V2-OCUPADO');",
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "2")
                Rechazado(N, "txtIDConjunto", "V2NOEXISTE", "cmdAceptaConjunto", "No existe ningún pallet o contenedor con la información indicada")
                Muestra(N, "Pallet o contenedor")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Rechazado(N, "txtIDUbicacion", "RACK", "cmdAceptaUbicacion", "La ubicación debe ser un valor numérico")
                Muestra(N, "V2CJ1")
                N.Llena(N.Nombre("txtIDUbicacion"), "3202").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "La ubicacion no se encuentra libre")
                EsperaEnAnden(DB, "V2CJ1")
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Muestra(N, "V2CJ1")
            End Sub)
    End Sub

    ' ra_ArrastreManualPS: two pallets scanned in a row (Agregar pallet, then Aceptar) are put
    ' away one after the other, the last scanned first, each to the rack typed for it; between them
    ' the placed one is listed under Pallets ubicados; after the second the page asks for a pallet.
    <Fact>
    Public Sub ArrastreManualDeVariosPallets()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & OtroPorUbicar & OtroRack,
            Sub(DB, N)
                DosPallets(N, "2", "Pallet o contenedor", "cmdAceptaConjunto")
                N.Llena(N.Nombre("txtIDUbicacion"), "3201").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "Capacidad disponible de la ubicación")
                N.Clic(N.Nombre("cmdAceptarCapacidadUbicacion"))
                Muestra(N, "Pallet: V2CJ1")
                PalletUbicado(N, "V2CJ2")
                N.Llena(N.Nombre("txtIDUbicacion"), "3202").Clic(N.Nombre("cmdAceptaUbicacion"))
                N.Clic(N.Nombre("cmdAceptarCapacidadUbicacion"))
                Muestra(N, "Pallet o contenedor")
                Ubicado(DB, "V2CJ2", 3201)
                Ubicado(DB, "V2CJ1", 3202)
            End Sub)
    End Sub

    ' ra_ArrastreManualPS: a code that is no pallet or container, scanned after V2CJ1 was added
    ' to the run, is refused without taking V2CJ1 out of the run: after V2CJ2 is put away, V2CJ1 is next.
    <Fact>
    Public Sub ArrastreManualCodigoErroneoNoSacaElPalletAgregado()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & OtroPorUbicar,
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "2")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAgregarPallet"))
                Rechazado(N, "txtIDConjunto", "V2NOEXISTE", "cmdAgregarPallet", "No existe ningún pallet o contenedor con la información indicada")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ2").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "Pallet: V2CJ2")
                N.Llena(N.Nombre("txtIDUbicacion"), "3201").Clic(N.Nombre("cmdAceptaUbicacion"))
                N.Clic(N.Nombre("cmdAceptarCapacidadUbicacion"))
                Muestra(N, "Pallet: V2CJ1")
            End Sub)
    End Sub

    ' ra_ArrastreManualPS: the product has an empty fixed picking location 3203 (box
    ' replenishment, minimum 5), so the pallet scanned is sent there: another location confirmed is
    ' refused and the picking location shown again; confirming 3203 places the pallet there and the
    ' page asks for the next pallet.
    <Fact>
    Public Sub ArrastreManualAlPasilloDeSurtido()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 3203, 3200, 1, 1, 'P1', 1, 1, 3200, 3200, 2, 2, 1, 3, 1, 2, 'PICKING-V2');" &
            " Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, IDTipoReposicion, Minimo, Reordenar, Prioridad, DisponibleSurtido) Values (1, 3203, 1, 'V2P1', 2, 5, 10, 1, 'SI');",
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "2")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "PICKING-V2")
                Rechazado(N, "txtIDUbicacionPS", "3201", "cmdAceptaUbicacionPS", "La ubicación confirmada no corresponde con la ubicación indicada")
                Muestra(N, "PICKING-V2")
                N.Llena(N.Nombre("txtIDUbicacionPS"), "3203").Clic(N.Nombre("cmdAceptaUbicacionPS"))
                Muestra(N, "Pallet o contenedor")
                Ubicado(DB, "V2CJ1", 3203)
            End Sub)
    End Sub

    ' ra_ArrastreManualPS: cancelling the picking location 3203 offered for V2CJ1 goes back to
    ' scanning, and V2CJ1 scanned again is offered that location again.
    <Fact>
    Public Sub ArrastreManualCancelaElPasilloDeSurtidoYVuelveAlPallet()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 3203, 3200, 1, 1, 'P1', 1, 1, 3200, 3200, 2, 2, 1, 3, 1, 2, 'PICKING-V2');" &
            " Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, IDTipoReposicion, Minimo, Reordenar, Prioridad, DisponibleSurtido) Values (1, 3203, 1, 'V2P1', 2, 5, 10, 1, 'SI');",
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "2")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "PICKING-V2")
                N.Clic(N.Nombre("cmdCancelaUbicacionPS"))
                Muestra(N, "Pallet o contenedor")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "PICKING-V2")
            End Sub)
    End Sub

    ' ra_ArrastreManual (no RF menu offers it: opened at its address): the pallet scanned at the
    ' dock and the rack typed show the rack for confirmation; accepting places the pallet there and
    ' the page asks for the next pallet.
    <Fact>
    Public Sub ArrastreManualDeUnPalletConConfirmacion()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar,
            Sub(DB, N)
                N.Abre("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManual.aspx")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                N.Llena(N.Nombre("txtIDUbicacion"), "3201").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "Ubicación: 3201 Área: 1 Sector: 1 Pasillo: P1 Lado: 1 Posición X, Y: 2, 1")
                N.Clic(N.Nombre("cmdAceptaConfirmaUbicacion"))
                Muestra(N, "Arrastre manual de pallet")
                Ubicado(DB, "V2CJ1", 3201)
            End Sub)
    End Sub

    ' ra_ArrastreManualMultiple (no RF menu offers it: opened at its address): the rack typed
    ' first shows its room (2 pallets); the pallet scanned is placed there at once, the rack becoming
    ' the product's fixed picking location, and the page asks for the next pallet for the same rack,
    ' whose room now shows 1; a second pallet does not fit the rack the first one
    ' filled (warehouse 1 counts a location's capacity by none of pallets, pieces or volume).
    <Fact>
    Public Sub ArrastreManualDeVariosPalletsAUnaUbicacion()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & OtroPorUbicar,
            Sub(DB, N)
                N.Abre("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualMultiple.aspx")
                N.Llena(N.Nombre("txtIDUbicacion"), "3201").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "Capacidad disponible de la ubicación: 2")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "Capacidad disponible de la ubicación: 1")
                Ubicado(DB, "V2CJ1", 3201)
                Assert.Equal("2", DB.ObtienePrimerDato("Select IDUsoUbicacion From Ubicacion Where IDBodega = 1 And IDUbicacion = 3201"))
                Rechazado(N, "txtIDConjunto", "V2CJ2", "cmdAceptaConjunto", "La ubicacion no se encuentra libre")
                Muestra(N, "Capacidad disponible de la ubicación: 1")
                EsperaEnAnden(DB, "V2CJ2")
            End Sub)
    End Sub

    ' ra_ArrastreManualMultiple: a pallet scanned for a rack that is not free is refused and no
    ' longer held by V2RF: its task waits at the dock for any user again.
    <Fact>
    Public Sub ArrastreManualMultipleLiberaElPalletRechazado()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
            " Values (1, 3202, 3200, 1, 1, 'P1', 1, 1, 3200, 3200, 1, 2, 2, 3, 1, 2, 'RACK-V2-OCUPADO');",
            Sub(DB, N)
                N.Abre("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualMultiple.aspx")
                N.Llena(N.Nombre("txtIDUbicacion"), "3202").Clic(N.Nombre("cmdAceptaUbicacion"))
                Rechazado(N, "txtIDConjunto", "V2CJ1", "cmdAceptaConjunto", "La ubicacion no se encuentra libre")
                Assert.Equal("2 1 -", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDEstadoTarea, ' ', IsNull(IDUsuario, '-')) From ConjuntoTarea Where IDConjunto = 'V2CJ1'"))
            End Sub)
    End Sub

    ' ra_Arrastre: from the automatic tasks menu (1, 1), the pallet scanned at the dock gets
    ' the free rack of its storage range; confirming that rack places the pallet there, its task is
    ' gone, the move is in the history, and the page asks for the next pallet.
    <Fact>
    Public Sub ArrastreAutomaticoUbicaElPalletEnLaUbicacionAsignada()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar,
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "1")
                Assert.Equal("Radio/TareaAutomatica/ra_Arrastre.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaInicio"))
                Muestra(N, "Ubicación: RACK-V2")
                Assert.Equal("3 3201", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDUbicacionFinal) From ConjuntoTarea Where IDConjunto = 'V2CJ1'"))
                N.Clic(N.Nombre("cmdAceptaUbicacionIni"))
                Muestra(N, "Confirme la ubicación")
                N.Llena(N.Nombre("txtLocalidadConfirma"), "3201").Clic(N.Nombre("cmdAceptaConfirmacionFin"))
                Muestra(N, "Arrastre automático de pallet")
                Ubicado(DB, "V2CJ1", 3201)
            End Sub)
    End Sub

    ' ra_Arrastre: two pallets scanned in a row (Agregar pallet, then Aceptar) each get a free
    ' rack of the range (3201, 3202), the last scanned shown first; after confirming it the other is
    ' shown, and the placed one is listed under Pallets ubicados; confirming the second ends the run.
    <Fact>
    Public Sub ArrastreAutomaticoDeVariosPallets()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & OtroPorUbicar & OtroRack,
            Sub(DB, N)
                DosPallets(N, "1", "Arrastre automático de pallet", "cmdAceptaInicio")
                Dim Primero As String = DB.ObtienePrimerDato("Select IDUbicacionFinal From ConjuntoTarea Where IDConjunto = 'V2CJ2'")
                Dim Segundo As String = DB.ObtienePrimerDato("Select IDUbicacionFinal From ConjuntoTarea Where IDConjunto = 'V2CJ1'")
                Assert.Equal("3201 3202", String.Join(" ", New String() {Primero, Segundo}.OrderBy(Function(U) U)))
                N.Clic(N.Nombre("cmdAceptaUbicacionIni"))
                N.Llena(N.Nombre("txtLocalidadConfirma"), Primero).Clic(N.Nombre("cmdAceptaConfirmacionFin"))
                Muestra(N, "Pallet: V2CJ1")
                PalletUbicado(N, "V2CJ2")
                Muestra(N, "Pallet: V2CJ1")
                N.Clic(N.Nombre("cmdAceptaUbicacionIni"))
                N.Llena(N.Nombre("txtLocalidadConfirma"), Segundo).Clic(N.Nombre("cmdAceptaConfirmacionFin"))
                Muestra(N, "Arrastre automático de pallet")
                Ubicado(DB, "V2CJ2", CInt(Primero))
                Ubicado(DB, "V2CJ1", CInt(Segundo))
            End Sub)
    End Sub

    ' ra_Arrastre: a code that is no pallet is refused; confirming another rack than the
    ' one assigned is refused and the assigned rack is shown again, the task still waiting for its
    ' confirmation at the dock.
    <Fact>
    Public Sub ArrastreAutomaticoRechazaPalletSinTareaOUbicacionDistinta()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar,
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "1")
                Rechazado(N, "txtIDConjunto", "V2NOEXISTE", "cmdAceptaInicio", "Falta información en la entidad Conjunto para el IDConjunto V2NOEXISTE")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaInicio"))
                N.Clic(N.Nombre("cmdAceptaUbicacionIni"))
                Rechazado(N, "txtLocalidadConfirma", "3200", "cmdAceptaConfirmacionFin", "Ubicacion erronea")
                Muestra(N, "Ubicación: RACK-V2")
                Assert.Equal("3 3200 3201", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDUbicacionActual, ' ', IDUbicacionFinal) From ConjuntoTarea Where IDConjunto = 'V2CJ1'"))
            End Sub)
    End Sub

    ' The pallet V2CJ1 (10 pieces) received at dock 3200 for destination V2DEST (which takes
    ' containers of type 3200, set up to hold one destination), rack 3201 free, and the empty
    ' container V2CONT1 of that type.
    Private Const PorDestino As String = " Insert Into Destino (IDDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre, RazonSocial) Values ('V2DEST', 1, 1, 1, 3200, 'Destino V2', 'Destino V2 SA');" &
        " Insert Into TipoContenedor (IDTipoContenedor, Nombre) Values (3200, 'Caja V2'); Insert Into DestinoTipoContenedor (IDDestino, IDTipoContenedor) Values ('V2DEST', 3200);" &
        " Insert Into ConfiguracionContenedor (IDBodega, IDCompania, IDTipoContenedor, IDEtiqueta, MezclarOrigen, MezclarDestino, MezclarEstadoCalidad, AsociaArmadoCompleto) Values (1, 1, 3200, 3200, 'SI', 'NO', 'SI', 'NO');" &
        " Update Conjunto Set IDUbicacion = 3200, IDDestino = 'V2DEST', FechaCaducidad = '2099-12-31' Where IDConjunto = 'V2CJ1';" &
        Rack &
        " Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('V2CONT1', 1, 1, 3200, 'Contenedor V2');"
    Private Const LimpiaPorDestino As String = " Delete From Destino Where IDDestino = 'V2DEST'; Delete From DestinoTipoContenedor Where IDDestino = 'V2DEST';" &
        " Delete From TipoContenedor Where IDTipoContenedor = 3200; Delete From ConfiguracionContenedor Where IDTipoContenedor = 3200; Delete From Contenedor Where IDContenedor Like 'V2%';"

    ' ra_AsociaContenedorXDestino: from the dock/yard menu (4, 5), 4 of the 10 pieces the dock
    ' holds of the product for destination V2DEST go to rack 3201 in container V2CONT1: the pallet is
    ' split, the new pallet of 4 is in the rack in the container, 6 stay at the dock, and the page
    ' asks for the next product.
    <Fact>
    Public Sub ContenerizaPorDestinoLlevaLaCantidadAlContenedor()
        If EnOtroDominio() Then Return
        ConRecepcion(PorDestino,
            Sub(DB, N)
                Contenerizar(N, "4")
                Assert.Equal("6 3200", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDUbicacion) From Conjunto Where IDConjunto = 'V2CJ1'"))
                Assert.Equal("4 3201 V2DEST", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDUbicacion, ' ', IDDestino) From Conjunto Where IDContenedor = 'V2CONT1'"))
            End Sub)
    End Sub

    ' ra_AsociaContenedorXDestino: asking for more than the dock holds for the destination (12
    ' of 10) takes the whole pallet, unsplit; a complete build may not go into a container of this
    ' type (its setting), so the container is refused, the pallet having already moved to the rack
    ' on its own.
    <Fact>
    Public Sub ContenerizaPorDestinoMasQueElPalletNoAsociaUnPalletCompleto()
        If EnOtroDominio() Then Return
        ConRecepcion(PorDestino,
            Sub(DB, N)
                Contenerizar(N, "12", "El pallet V2CJ1 con el armado que se ingreso es un pallet completo por lo cual no se puede asociar a un contenedor")
                Assert.Equal("10 3201 V2CJ1", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDUbicacion, ' ', IDContenedor) From Conjunto Where IDConjunto = 'V2CJ1'"))
                Assert.Equal("1 0", DB.ObtienePrimerDato("Select Concat((Select Count(*) From Conjunto Where IDProducto = 'V2P1'), ' ', (Select Count(*) From Conjunto Where IDContenedor = 'V2CONT1'))"))
            End Sub)
    End Sub

    ' From the dock/yard menu (4, 5), Cantidad of the 10 pieces the dock 3200 holds of V2P1 for
    ' destination V2DEST go to rack 3201 in container V2CONT1; the page asks for the next product (or
    ' shows the error Mensaje).
    Private Shared Sub Contenerizar(ByVal N As Navegador, ByVal Cantidad As String, Optional ByVal Mensaje As String = Nothing)
        Menu(N, "4", "AndenPatio", "5")
        Assert.Equal("Radio/Contenedor/ra_AsociaContenedorXDestino.aspx", N.Pagina)
        N.Llena(N.Nombre("txtIDUbicacionOrigen"), "3200").Clic(N.Nombre("cmdAceptaUbicacionOrigen"))
        N.Llena(N.Nombre("txtIDProducto"), "V2P1").Clic(N.Nombre("cmdAceptaProducto"))
        Muestra(N, "Destino V2")
        N.Clic(N.Nombre("olDestinos"), "s0").Clic(N.Nombre("olDestinos"), "c0:Seleccionar")
        Assert.Equal("10", N.Valor("txtCantidad"))
        N.Llena(N.Nombre("txtCantidad"), Cantidad).Clic(N.Nombre("cmdAceptaCantidad"))
        N.Llena(N.Nombre("txtIDUbicacionDestino"), "3201").Clic(N.Nombre("cmdAceptaUbicacionDestino"))
        N.Llena(N.Nombre("txtIDContenedor"), "V2CONT1").Clic(N.Nombre("cmdAceptaContenedor"))
        If Mensaje IsNot Nothing Then
            Muestra(N, Mensaje)
            Return
        End If
        Muestra(N, "Producto:")
        Assert.Contains(N.Nombre("txtIDProducto"), N.Html)
    End Sub

    ' ra_AsociaContenedorXDestino: a location without stock for a destination, a quantity that is
    ' not a number, a destination location equal to the origin and a container holding another
    ' destination's goods are each refused, the form asked again; nothing moves.
    <Fact>
    Public Sub ContenerizaPorDestinoRechazaDatosErroneos()
        If EnOtroDominio() Then Return
        ConRecepcion(PorDestino & " Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('V2CONT2', 1, 1, 3200, 'Contenedor V2 otro');" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDContenedor, IDDestino, IDUnidadMedida)" &
            " Values ('V2CJ9', 1, 'V2P1', 1, 3201, 'A', 1, 3200, 'V2CONT2', 'V2OTRO', 'PZA');",
            Sub(DB, N)
                Menu(N, "4", "AndenPatio", "5")
                Rechazado(N, "txtIDUbicacionOrigen", "3201", "cmdAceptaUbicacionOrigen", "La ubicación no contiene inventario en la bodega")
                N.Llena(N.Nombre("txtIDUbicacionOrigen"), "3200").Clic(N.Nombre("cmdAceptaUbicacionOrigen"))
                N.Llena(N.Nombre("txtIDProducto"), "V2P1").Clic(N.Nombre("cmdAceptaProducto"))
                N.Clic(N.Nombre("olDestinos"), "c0:Seleccionar")
                Rechazado(N, "txtCantidad", "cuatro", "cmdAceptaCantidad", "La cantidad debe ser numerica")
                N.Llena(N.Nombre("txtCantidad"), "4").Clic(N.Nombre("cmdAceptaCantidad"))
                Rechazado(N, "txtIDUbicacionDestino", "3200", "cmdAceptaUbicacionDestino", "Debe ser diferente a la ubicacion origen a la destino")
                N.Llena(N.Nombre("txtIDUbicacionDestino"), "3201").Clic(N.Nombre("cmdAceptaUbicacionDestino"))
                Rechazado(N, "txtIDContenedor", "V2CONT2", "cmdAceptaContenedor", "El contenedor esta en uso para el IDDestino V2OTRO")
                Muestra(N, "Contenedor:")
                Assert.Equal("10 3200", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDUbicacion) From Conjunto Where IDConjunto = 'V2CJ1'"))
            End Sub)
    End Sub

    ' A second pallet V2CJ2 (8 pieces) of the product received at the dock, also waiting for a location.
    Private Const OtroPorUbicar As String = " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDDocumentoIngreso, IDDetalleIngreso, CajaXConjunto, UnidadXCaja, IDUnidadMedida, LoteInterno, IDRecepcionTransporte, FechaCaducidad)" &
        " Values ('V2CJ2', 1, 'V2P1', 1, 3200, 'A', 8, 1, 'V2DI1', 1, 1, 10, 'PZA', 'V2L1', 'V2RT1', '2099-12-31');" &
        " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, CantidadTransito) Values ('V2CJ2', 2, 1, 3200, 4, 0);"

    ' ra_ArrastreMultipleXProducto: from the automatic tasks menu (1, 3), one of the product's two
    ' pallets waiting at the dock (the lowest id) goes to the rack typed, which becomes the product's
    ' fixed picking location (box replenishment); the other keeps waiting, and the page asks for the
    ' next location.
    <Fact>
    Public Sub ArrastreMultipleXProductoUbicaLosPallets()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & OtroPorUbicar,
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "3")
                Assert.Equal("Radio/TareaAutomatica/ra_ArrastreMultipleXProducto.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDUbicacion"), "3201").Clic(N.Nombre("cmdAceptaUbicacion"))
                N.Llena(N.Nombre("txtProductoID"), "V2P1").Clic(N.Nombre("cmdAceptaProducto"))
                N.Llena(N.Nombre("txtCantidad"), "1").Clic(N.Nombre("cmdAceptaCantidad"))
                Muestra(N, "Arrastre múltiple por producto")
                Ubicado(DB, "V2CJ1", 3201)
                EsperaEnAnden(DB, "V2CJ2")
                Assert.Equal("2 2", DB.ObtienePrimerDato("Select Concat(U.IDUsoUbicacion, ' ', P.IDTipoReposicion) From Ubicacion U, PasilloSurtido P Where U.IDBodega = 1 And U.IDUbicacion = 3201 And P.IDBodega = 1 And P.IDUbicacion = 3201 And P.IDProducto = 'V2P1'"))
            End Sub)
    End Sub

    ' ra_ArrastreMultipleXProducto: more pallets than the product has waiting, or none, are
    ' refused; asking for both into a rack that takes one pallet (warehouse 1 counts a location's
    ' capacity by none of pallets, pieces or volume, so one pallet fills it) places the first and
    ' refuses the second, which keeps waiting at the dock.
    <Fact>
    Public Sub ArrastreMultipleXProductoRechazaCantidadesYUbicacionLlena()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & OtroPorUbicar,
            Sub(DB, N)
                Menu(N, "1", "TareaAuto", "3")
                N.Llena(N.Nombre("txtIDUbicacion"), "3201").Clic(N.Nombre("cmdAceptaUbicacion"))
                N.Llena(N.Nombre("txtProductoID"), "V2P1").Clic(N.Nombre("cmdAceptaProducto"))
                Rechazado(N, "txtCantidad", "3", "cmdAceptaCantidad", "La cantidad seleccionada es mayor a la cantidad disponible pendiente de arrastrar")
                Rechazado(N, "txtCantidad", "0", "cmdAceptaCantidad", "El valor debe ser mayor a cero")
                N.Llena(N.Nombre("txtCantidad"), "2").Clic(N.Nombre("cmdAceptaCantidad"))
                Muestra(N, "La ubicacion no se encuentra libre")
                Ubicado(DB, "V2CJ1", 3201)
                EsperaEnAnden(DB, "V2CJ2")
            End Sub)
    End Sub

    ' ra_ArrastreMultipleXProducto's count of the product's pallets waiting for a location (task 2),
    ' as its quantity check asks the class, and the sum of their pieces, for a product id with an
    ' apostrophe: the reception's product as V2P'1, its pallet V2CJ1 of 10 pieces waiting.
    <Fact>
    Public Sub ArrastreMultipleXProductoCuentaProductoConApostrofo()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & " Update Producto Set IDProducto = 'V2P''1' Where IDCompania = 1 And IDProducto = 'V2P1';" &
            " Update CriterioSurtido Set IDProducto = 'V2P''1' Where IDCompania = 1 And IDProducto = 'V2P1'; Update Conjunto Set IDProducto = 'V2P''1' Where IDConjunto = 'V2CJ1';",
            Sub(DB, N)
                Dim Conjunto As New LORSANIX.Conjunto_Class
                Conjunto.IDBodega = 1
                Conjunto.IDCompania = 1
                Conjunto.IDProducto = "V2P'1"
                Conjunto.IDTipoTarea = 2
                Assert.Equal(1.0, Conjunto.CuentaPorCondicion(LORSANIX.Conjunto_Class.OpcionCuenta.SumaDistintosConjuntoPorTipoTarea, LORSANIX.Conjunto_Class.TipoCuenta.CuentaPallet))
                Assert.Equal(10.0, Conjunto.CuentaPorCondicion(LORSANIX.Conjunto_Class.OpcionCuenta.SumaCantidadPorTipoTarea, LORSANIX.Conjunto_Class.TipoCuenta.CuentaPallet))
                Assert.False(Conjunto.Err, Conjunto.ErrorStr)
            End Sub)
    End Sub

    ' Forklift 3200 (equipment type 3200), free.
    Private Const Montacargas As String = " Insert Into TipoEquipo (IDTipoEquipo, Nombre) Values (3200, 'Montacargas V2');" &
        " Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroContenedores) Values (3200, 3200, 1, 'Montacargas V2', 1);"
    Private Const LimpiaMontacargas As String = " Delete From TipoEquipo Where IDTipoEquipo = 3200; Delete From Equipo Where IDEquipo = 3200;" &
        " Delete From NoAccesoTipoEquipo Where IDTipoEquipo = 3200;"

    ' ra_ArrastreDirigido (no RF menu offers it: opened at its address): at dock 3200 with
    ' forklift 3200, the pallet waiting there is offered; scanning it assigns the free rack of its
    ' storage range, and confirming that rack places the pallet there; with no pallet left to move
    ' the page says so and asks for the equipment again.
    <Fact>
    Public Sub ArrastreDirigidoDesdeElAndenConEquipo()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & Montacargas,
            Sub(DB, N)
                N.Abre("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreDirigido.aspx")
                N.Llena(N.Nombre("txtAndenID"), "3200").Clic(N.Nombre("cmdAceptaAnden"))
                N.Llena(N.Nombre("txtEquipoID"), "3200").Clic(N.Nombre("cmdAceptaEquipo"))
                Muestra(N, "Pallet a arrastrar: V2CJ1")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "Ubicación: RACK-V2")
                N.Llena(N.Nombre("txtIDUbicacion"), "3201").Clic(N.Nombre("cmdAceptaUbicacion"))
                Muestra(N, "No existe arrastre de pallet por el momento")
                Ubicado(DB, "V2CJ1", 3201)
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Contains(N.Nombre("txtEquipoID"), N.Html)
            End Sub)
    End Sub

    ' ra_ArrastreDirigido: an unknown dock or equipment is refused; a rack other than the one
    ' assigned is refused, the pallet still waiting at the dock for its rack; and when the
    ' forklift's equipment type may not reach the rack assigned, the operator is told so and the
    ' pallet is handed back, waiting at the dock for another equipment to take it there: the page
    ' offers this forklift nothing more and asks for the equipment again.
    <Fact>
    Public Sub ArrastreDirigidoRechazaAndenEquipoUbicacionYZonaRestringida()
        If EnOtroDominio() Then Return
        ConRecepcion(PorUbicar & Montacargas,
            Sub(DB, N)
                N.Abre("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreDirigido.aspx")
                Rechazado(N, "txtAndenID", "3299", "cmdAceptaAnden", "No existe ningún andén con la información indicada")
                N.Llena(N.Nombre("txtAndenID"), "3200").Clic(N.Nombre("cmdAceptaAnden"))
                Rechazado(N, "txtEquipoID", "3299", "cmdAceptaEquipo", "No existe ningún equipo con la información indicada")
                N.Llena(N.Nombre("txtEquipoID"), "3200").Clic(N.Nombre("cmdAceptaEquipo"))
                Muestra(N, "Pallet a arrastrar: V2CJ1")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "Ubicación: RACK-V2")
                Rechazado(N, "txtIDUbicacion", "3200", "cmdAceptaUbicacion", "La ubicación no coincide con la asignada al pallet")
                Muestra(N, "Ubicación: RACK-V2")
                Assert.Equal("3 3200 3201", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDUbicacionActual, ' ', IDUbicacionFinal) From ConjuntoTarea Where IDConjunto = 'V2CJ1'"))
            End Sub)
        ConRecepcion(PorUbicar & Montacargas & " Insert Into NoAccesoTipoEquipo (IDTipoEquipo, IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF) Values (3200, 1, 3200, 1, 1, 'P1', 1, 1, 3, 1, 1);",
            Sub(DB, N)
                N.Abre("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreDirigido.aspx")
                N.Llena(N.Nombre("txtAndenID"), "3200").Clic(N.Nombre("cmdAceptaAnden"))
                N.Llena(N.Nombre("txtEquipoID"), "3200").Clic(N.Nombre("cmdAceptaEquipo"))
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                Muestra(N, "El tipo de equipo firmado no puede acceder a las coordenadas Sector: 1 Pasillo: P1 Lado: 1 X,Y: 2,1")
                Assert.Equal("3 3200 3201 4 -", DB.ObtienePrimerDato("Select Concat(IDTipoTarea, ' ', IDUbicacionActual, ' ', IDUbicacionFinal, ' ', IDEstadoTarea, ' ', IsNull(IDUsuario, '-')) From ConjuntoTarea Where IDConjunto = 'V2CJ1'"))
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Muestra(N, "Existen pallets en proceso de arrastre. Pero la ubicacion de los mismos no accede el equipo con el cual esta firmado")
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Assert.Contains(N.Nombre("txtEquipoID"), N.Html)
            End Sub)
    End Sub

    ' ra_ArrastreContenedor: from the dock/yard menu (4, 8), the received pallet V2CJ1 (no location
    ' yet) goes into the empty container V2CONT1; with no location holding the product, the rack typed
    ' takes it: the pallet is placed there, the page says the container's pallets are placed and
    ' returns to the menu.
    <Fact>
    Public Sub ArrastreContenedorUbicaLosPalletsDelContenedor()
        If EnOtroDominio() Then Return
        ConRecepcion(Rack & " Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('V2CONT1', 1, 1, 1, 'Contenedor V2');",
            Sub(DB, N)
                Menu(N, "4", "AndenPatio", "8")
                Assert.Equal("Radio/TareaAutomatica/ra_ArrastreContenedor.aspx", N.Pagina)
                N.Llena(N.Nombre("txtIDContendor"), "V2CONT1").Clic(N.Nombre("cmdAceptaContendedor"))
                Muestra(N, "Pallets del contenedor")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                N.Clic(N.Nombre("cmdUbicarPallets"))
                Muestra(N, "Pallet a ubicar: V2CJ1 Producto: V2P1 Descripción: Caja V2 Cantidad: 10")
                N.Llena(N.Nombre("txtIDConjuntoUbica"), "V2CJ1").Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdUbicaProducto"))
                Muestra(N, "No hay ubicación sugerida para el pallet.")
                N.Llena(N.Nombre("txtIDUbicacionManual"), "3201").Clic(N.Nombre("cmdAceptaUbicacionManual"))
                Muestra(N, "Los pallets del contenedor quedaron ubicados.")
                Ubicado(DB, "V2CJ1", 3201)
                N.Clic(N.Nombre("cmdAceptaFin"))
                Assert.Contains("9.- Salir del Sistema", N.Texto)
            End Sub)
    End Sub

    ' ra_ArrastreContenedor: an unknown container and one already holding a pallet are refused;
    ' putting away an empty container is refused; a pallet already in a location is not taken; on the
    ' pallet form another pallet or another quantity than shown is refused; and a location that is
    ' not general storage (the dock) is refused, the pallet still without a location.
    <Fact>
    Public Sub ArrastreContenedorRechazaContenedorPalletCantidadYUbicacion()
        If EnOtroDominio() Then Return
        ConRecepcion(Rack & OtroPorUbicar & " Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('V2CONT1', 1, 1, 1, 'Contenedor V2'), ('V2CONT2', 1, 1, 1, 'Contenedor V2 lleno');" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, Cantidad, IDTipoContenedor, IDContenedor, IDUnidadMedida)" &
            " Values ('V2CJ9', 1, 'V2P1', 1, 3201, 'A', 1, 1, 'V2CONT2', 'PZA');",
            Sub(DB, N)
                Menu(N, "4", "AndenPatio", "8")
                Rechazado(N, "txtIDContendor", "V2NOEXISTE", "cmdAceptaContendedor", "El Contenedor no existe.")
                Rechazado(N, "txtIDContendor", "V2CONT2", "cmdAceptaContendedor", "El Contenedor no está vacío.")
                N.Llena(N.Nombre("txtIDContendor"), "V2CONT1").Clic(N.Nombre("cmdAceptaContendedor"))
                N.Clic(N.Nombre("cmdUbicarPallets"))
                Muestra(N, "No ha seleccionado Pallets.")
                N.Clic(N.Nombre("cmdErrorAceptar"))
                Rechazado(N, "txtIDConjunto", "V2CJ2", "cmdAceptaConjunto", "El Pallet no existe.")
                N.Llena(N.Nombre("txtIDConjunto"), "V2CJ1").Clic(N.Nombre("cmdAceptaConjunto"))
                N.Clic(N.Nombre("cmdUbicarPallets"))
                N.Llena(N.Nombre("txtCantidad"), "10")
                Rechazado(N, "txtIDConjuntoUbica", "V2CJ2", "cmdUbicaProducto", "El Pallet no es el correcto.")
                N.Llena(N.Nombre("txtIDConjuntoUbica"), "V2CJ1")
                Rechazado(N, "txtCantidad", "9", "cmdUbicaProducto", "Cantidad confirmada incorrecta.")
                N.Llena(N.Nombre("txtIDConjuntoUbica"), "V2CJ1").Llena(N.Nombre("txtCantidad"), "10").Clic(N.Nombre("cmdUbicaProducto"))
                Rechazado(N, "txtIDUbicacionManual", "3200", "cmdAceptaUbicacionManual", "La Ubicacion no existe o no es para Alamacen General.")
                Muestra(N, "No hay ubicación sugerida para el pallet.")
                Assert.Equal("", DB.ObtienePrimerDato("Select IsNull(Convert(varchar(20), IDUbicacion), '') From Conjunto Where IDConjunto = 'V2CJ1'"))
            End Sub)
    End Sub

    ' Forklifts 6770 and 6771 (type 6770, with serial and economic numbers), free, for the equipment
    ' sign-in of the task-driven put-away (Equipo_Class, as ra_ArrastreDirigido signs it in and the RF pages release it).
    Private Const Montacargas6770 As String = "Insert Into TipoEquipo (IDTipoEquipo, Nombre) Values (6770, 'Montacargas K6');" &
        " Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroSerie, NumeroEconomico, NumeroContenedores) Values (6770, 6770, 1, 'Montacargas K6', 'K6S0', 'K6E0', 1), (6771, 6770, 1, 'Otro K6', 'K6S1', 'K6E1', 1)"
    Private Const LimpiaMontacargas6770 As String = "Delete From TipoEquipo Where IDTipoEquipo = 6770; Delete From Equipo Where IDEquipo In (6770, 6771)"

    ' A user who has signed in forklift 6770 is refused a second one, which stays free.
    <Fact>
    Public Sub EquipoFirmadoNoFirmaUnSegundoEquipo()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("K6RF", LimpiaMontacargas6770, Montacargas6770,
            Sub(DB)
                Dim Equipo As New LORSANIX.Equipo_Class
                Equipo.Aparta("6770", "K6RF")
                Assert.False(Equipo.Err, Equipo.ErrorStr)
                Equipo = New LORSANIX.Equipo_Class
                Equipo.Aparta("6771", "K6RF")
                Assert.Equal("El usuario K6RF esta firmado en el equipo 6770", Equipo.ErrorStr)
                Assert.Equal("1 -", DB.ObtienePrimerDato("Select Concat(IDEstadoEquipo, ' ', IsNull(IDUsuario, '-')) From Equipo Where IDEquipo = 6771"))
            End Sub)
    End Sub

    ' Releasing a forklift that another user has signed in leaves it signed in to that user.
    <Fact>
    Public Sub EquipoDeOtroUsuarioNoSeLibera()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("K6RF", LimpiaMontacargas6770, Montacargas6770 & "; Update Equipo Set IDEstadoEquipo = 2, IDUsuario = 'K6OTRO' Where IDEquipo = 6770",
            Sub(DB)
                Dim Equipo As New LORSANIX.Equipo_Class
                Equipo.Libera("6770", "K6RF")
                Assert.True(Equipo.Err)
                Assert.Equal("2 K6OTRO", DB.ObtienePrimerDato("Select Concat(IDEstadoEquipo, ' ', IsNull(IDUsuario, '-')) From Equipo Where IDEquipo = 6770"))
            End Sub)
    End Sub
End Class
