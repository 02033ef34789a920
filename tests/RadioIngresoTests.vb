Imports Xunit

' RF receiving jobs on the hand-held (RF-05 to RF-09): the RF user V1RF signs in at ra_Index2 and reaches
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
        Return N.Clic(N.Nombre("cmdAceptaDatos"))
    End Function

    ' From ra_Index: the main menu's option Principal, then option Opcion of its submenu (whose text
    ' box and command end in Submenu, e.g. "AndenPatio" for txtOpcionMenuAndenPatio/cmdAceptaOpcionAndenPatio).
    Private Shared Function DesdeMenuRF(ByVal N As Navegador, ByVal Principal As String, ByVal Submenu As String, ByVal Opcion As String) As Navegador
        N.Llena(N.Nombre("txtOpcionMenuPrincipal"), Principal).Clic(N.Nombre("cmdAceptaOpcionMain"))
        Return N.Llena(N.Nombre("txtOpcionMenu" & Submenu), Opcion).Clic(N.Nombre("cmdAceptaOpcion" & Submenu))
    End Function

    ' Runs Prueba signed in as the RF user on the reception's rows (and those of Mas), removing them
    ' (and those Quita deletes) before and after.
    Private Shared Sub ConRecepcion(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of LORSANIX.DBNew_Class, Navegador))
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = Quita & DatosPrueba.LimpiaRecepcionEnAnden(Tag, Numero) &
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

    ' RF-08 ra_AndenPatio: the truck assigned to the dock is confirmed there by its plates (Anden y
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

    ' RF-08: the dock must be a number, the plates must be of a truck in the yard and assigned to that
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
End Class
