Imports System.Data
Imports Xunit

' Inventory count jobs run through their pages as a user clicks them, on warehouse
' 6600 of the pallet fixture (DatosMovimiento: location 6600 holding pallet S9T1 of product S9P1, 6 pieces)
' and user S9USR; counts recorded with the classes the RF count page uses. Each test removes its rows.
Public Class InventariosTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "S9USR"

    Private Shared ReadOnly Limpia As String = DatosMovimiento.BorraInventario(6600, "S9") & DatosMovimiento.BorraTarima(6600, "S9", Usuario)

    ' The pallet fixture with location 6600 counted and adjusted before (DatosMovimiento.Inventario).
    Private Shared ReadOnly Datos As String = DatosMovimiento.Tarima(6600, "S9", Usuario) & DatosMovimiento.Inventario(6600, "S9")

    ' The initial inventory's set-up (DatosMovimiento.InventarioInicial): pallet labels with prefix S9,
    ' lots LF9/LP9.
    Private Shared ReadOnly DatosInicial As String = DatosMovimiento.InventarioInicial(6600, "S9", Usuario)

    Private Shared Sub Corre(ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(Datos)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Menu → inv_InicioInventarioCiclico: the locations of warehouse 6600 whose last count was adjusted.
    Private Shared Function Inicio() As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Inicio de inventario cíclico")
        Assert.Equal("Inventario/inv_InicioInventarioCiclico.aspx", N.Pagina)
        N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' Ticks the first row of the page's grid and accepts: the page ends with Mensaje.
    Private Shared Sub MarcaYAcepta(ByVal N As Navegador, ByVal Mensaje As String)
        N.Llena(N.Nombre("chkAsig"), "on").Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(Mensaje, N.Html)
    End Sub

    ' Location 6600 started, counted with Cantidad pieces of S9P1 as the RF count page records
    ' it (Cuenta), and closed from the menu.
    Private Shared Function CuentaYCierra(ByVal DB As DBNew_Class, ByVal Cantidad As Double) As Navegador
        Dim N As Navegador = Contada(DB, Cantidad)
        MarcaYAcepta(N, "Cierre de inventario ciclico completado con exito")
        Return N
    End Function

    ' Location 6600 started and counted with Cantidad pieces of S9P1, and the close page shown (Cierre).
    Private Shared Function Contada(ByVal DB As DBNew_Class, ByVal Cantidad As Double, Optional ByVal Pagina As String = Nothing) As Navegador
        DB.EjecutaQuery(DatosPrueba.ConfiguracionIngreso(1, 1, 1, 1, "NO", 6600))
        MarcaYAcepta(Inicio(), Iniciado)
        Cuenta(Cantidad)
        Dim N As Navegador = Cierre(Pagina)
        Assert.Contains("Bodega S9", N.Texto)
        Return N
    End Function

    ' The close page reached from the menu (or its second version, Pagina, which nothing links)
    ' filtered on warehouse 6600, receipt type 1 and supplier S9O.
    Private Shared Function Cierre(Optional ByVal Pagina As String = Nothing) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Cierre de inventario cíclico")
        If Pagina IsNot Nothing Then N.Abre("/LORSANIX/Inventario/" & Pagina)
        N.Llena(N.Nombre("txtIDBodega"), "6600").Llena(N.Nombre("txtIDTipoIngreso"), "1").Llena(N.Nombre("txtIDOrigen"), "S9O").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    Private Const Iniciado As String = "Inicio de inventario ciclico completado con exito"

    ' Starting the cyclic count of location 6600 (held by a process) clears its last count
    ' (kept in the history) and sets its lock to 1, ready to be counted.
    <Fact>
    Public Sub InicioInventarioCiclicoBloqueaLaUbicacion()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery("Update Ubicacion Set IDBloqueo = 2 Where IDBodega = 6600 And IDUbicacion = 6600")
                  Dim N As Navegador = Inicio()
                  Assert.Contains("Bodega S9", N.Texto)
                  MarcaYAcepta(N, Iniciado)
                  Assert.Equal("1", DB.ObtienePrimerDato("Select IDBloqueo From Ubicacion Where IDBodega = 6600 And IDUbicacion = 6600"))
                  Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UbicacionInventario Where IDBodega = 6600"))
              End Sub)
    End Sub

    ' Location 6600 counted with 4 pieces of S9P1 and closed from the menu (CuentaYCierra):
    ' pallet S9T1 goes from 6 to 4 pieces and the location's count ends adjusted (state 12).
    <Fact>
    Public Sub CierreInventarioCiclicoAjustaLaTarimaAlConteo()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  CuentaYCierra(DB, 4)
                  Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S9T1'"))
                  Assert.Equal("12", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
              End Sub)
    End Sub

    ' The close's look-up of the location's pallets of the product with the lots counted, as the
    ' inventory class asks for them, for lots with an apostrophe: pallet S9T1 with supplier lot
    ' LP'1 and manufacturer lot LF'1 is found.
    <Fact>
    Public Sub CierreInventarioCiclicoEncuentraLotesConApostrofo()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery("Update Conjunto Set LoteProveedor = 'LP''1', LoteFabricante = 'LF''1' Where IDConjunto = 'S9T1'")
                  Dim Conjunto As New LORSANIX.Conjunto_Class
                  Conjunto.IDBodega = 6600
                  Conjunto.IDUbicacion = 6600
                  Conjunto.IDCompania = 1
                  Conjunto.IDProducto = "S9P1"
                  Conjunto.LoteFabricante = "LF'1"
                  Conjunto.LoteProveedor = "LP'1"
                  Dim Pallets As DataSet = Conjunto.Selecciona(LORSANIX.Conjunto_Class.OpcionConsulta.SeleccionaProductoUbicacionSinMovimientoPendiente)
                  Assert.False(Conjunto.Err, Conjunto.ErrorStr)
                  Assert.Equal("S9T1", Pallets.Tables(0).Rows(0)("IDConjunto"))
              End Sub)
    End Sub

    ' The count of location 6600 as the RF count page records it: the user takes the location,
    ' registers Cantidad pieces of S9P1 (no lot, expiry or build: its count set-up asks none), and
    ' CantidadS9P2 pieces of S9P2 when given, and closes it.
    Private Shared Sub Cuenta(ByVal Cantidad As Double, Optional ByVal CantidadS9P2 As Double = 0)
        Dim Conteo As New InventarioCiclico_Class
        Conteo.PreparaInventarioUbicacion(6600, 6600, Usuario)
        Assert.Equal(Nothing, Conteo.ErrorStr)
        Conteo.RegistraProducto(6600, 6600, 1, "S9P1", Cantidad, Nothing, "0", "0")
        Assert.Equal(Nothing, Conteo.ErrorStr)
        If CantidadS9P2 > 0 Then
            Conteo.RegistraProducto(6600, 6600, 1, "S9P2", CantidadS9P2, Nothing, "0", "0")
            Assert.Equal(Nothing, Conteo.ErrorStr)
        End If
        Conteo.CierraConteoUbicacion(6600, 6600, Usuario)
        Assert.Equal(Nothing, Conteo.ErrorStr)
    End Sub

    ' After a count of 4 against 6 is closed and the location started again (its count goes
    ' to the history), both versions of the history page (the menu's and inv_InventarioCiclicoH) show
    ' the location's 6 initial, 4 final and a difference of 2.
    <Fact>
    Public Sub HistoricoInventarioCiclicoMuestraLaDiferencia()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  Dim N As Navegador = Historico(DB)
                  For Each Pagina As String In {"inv_InventarioCiclicoHist.aspx", "inv_InventarioCiclicoH.aspx"}
                      N.Abre("/LORSANIX/Inventario/" & Pagina).Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
                      Assert.Equal("", N.ErrorServidor)
                      Assert.Contains("S9P1 Producto S9", N.Texto)
                      Assert.Contains("Total: 6 4 2", N.Texto)
                  Next
              End Sub)
    End Sub

    ' Location 6600 counted with 4 pieces against 6, closed and started again (its count goes to the
    ' history), and the history page opened from the menu.
    Private Shared Function Historico(ByVal DB As DBNew_Class) As Navegador
        CuentaYCierra(DB, 4)
        MarcaYAcepta(Inicio(), Iniciado)
        Return Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Histórico de inventario cíclico")
    End Function

    ' The history's date range takes whole days: a range ending today lists the count closed
    ' and restarted today, a range ending yesterday does not.
    <Fact>
    Public Sub HistoricoInventarioCiclicoFiltraPorDiasCompletos()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  Dim N As Navegador = Historico(DB)
                  For Each Caso As KeyValuePair(Of Date, String) In {New KeyValuePair(Of Date, String)(Today, "Registros: 1 Total: 6 4 2"), New KeyValuePair(Of Date, String)(Today.AddDays(-1), "Registros: 0 Total: 0 0 0")}
                      Dim Dia As String = Caso.Key.ToString("dd/MM/yyyy")
                      N.Llena(N.Nombre("txtIDBodega"), "6600").Llena(N.Nombre("txtFechaInicial"), Dia).Llena(N.Nombre("txtFechaFinal"), Dia).Clic(N.Nombre("cmdAplicaFiltro"))
                      Assert.Equal("", N.ErrorServidor)
                      Assert.Contains(Caso.Value, N.Texto)
                  Next
              End Sub)
    End Sub

    ' Starting the initial inventory of warehouse 6600 from the menu (one storage location)
    ' leaves location 6600 ready for its first count; the close page then lists no counted pallet and
    ' refuses to close.
    <Fact>
    Public Sub InicioInventarioInicialDejaLasUbicacionesParaElPrimerConteo()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Inventario inicial")
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("1", N.Valor("txtTotalUbicaciones"))
                  N.Clic(N.Nombre("cmdAceptar"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Inicialización de inventario inicial completado con exito", N.Html)
                  Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
                  N = CierreInicial()
                  Assert.Contains("Registros: 0", N.Texto)
                  N.Clic(N.Nombre("cmdAceptar"))
                  Assert.Contains("No puede cerrarse el inventario inicial porque no hay pallets existentes", N.Html)
                  Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoIngreso Where IDBodega = 6600 And IDDocumentoIngreso <> 'S9DI1'"))
              End Sub)
    End Sub
    ' Location 6600 started and counted with 4 pieces (inventoried): the monitor from the menu
    ' counts it among the inventoried locations; its button lists the location, whose link shows
    ' S9P1 counted 4 against 6 in the system (adjust down); the list's report shows the location.
    <Fact>
    Public Sub MonitoreoInventarioDesglosaUbicacionesProductosYPallets()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  MarcaYAcepta(Inicio(), Iniciado)
                  Cuenta(4)
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Monitoreo de inventario")
                  Assert.Equal("Inventario/inv_MonitoreoInventario.aspx", N.Pagina)
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("Bodega S9", N.Valor("txtNombreBodega"))
                  Assert.Equal("1", N.Valor("txtTotalUbicaciones5"))
                  Assert.Equal("0", N.Valor("txtTotalUbicaciones1"))
                  Assert.Equal("100%", N.Valor("txtPorcentajeUbicaciones5"))
                  N.Abre("/LORSANIX/Inventario/" & N.Destino("cmdInventariada"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Registros: 1", N.Texto)
                  Dim Reporte As String = N.Ventana("cmdReporte")
                  N.Sigue("inv_DetalleProducto.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("S9P1 Producto S9 4 6 2 Ajuste a menos", N.Texto)
                  N.Abre("/LORSANIX/Inventario/" & Reporte)
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("6600 6600 Nave S9 1 Area S9 1 Sector S9 P1 1", N.Texto)
                  Assert.Contains("S9USR", N.Texto)
              End Sub)
    End Sub

    ' Location 6600 counted in the initial inventory (a pallet of 6 under a new label, not
    ' closed): the monitor's inventoried button lists it, its pallet link shows the counted pallet and
    ' the pallet report opened there shows it too.
    <Fact>
    Public Sub MonitoreoInventarioMuestraLosPalletsContados()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery(DatosInicial)
                  Dim Inventario As New Inventario_Class
                  Inventario.IniciaInventarioInicial(6600)
                  Dim Etiqueta As String = CuentaInicial(6)
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Monitoreo de inventario")
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
                  N.Abre("/LORSANIX/Inventario/" & N.Destino("cmdInventariada")).Sigue("inv_DetalleConjunto.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Dim Pallet As String = Etiqueta & " 1 S9P1 Producto S9 Tarima Aprobado LF9 LP9 Inventariada Lista Para Ajuste 6 S9USR 01/01/2031"
                  Assert.Contains(Pallet & " Registros: 1", N.Texto)
                  N.Abre("/LORSANIX/Inventario/" & N.Ventana("cmdReporte"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains(Pallet, N.Texto)
              End Sub)
    End Sub
    ' Location 6600 counted twice by S9USR (pallet Y3T1 of 6 pieces in each count) and
    ' inventoried: the pallet link of the monitor's inventoried button lists the pallet once per count.
    <Fact>
    Public Sub MonitoreoInventarioMuestraCadaConteoUnaVez()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  Dim Cuenta As String = " Insert Into CuentaInventario (IDConjunto, NumeroConteo, IDCompania, IDProducto, IDTipoContenedor, IDContenedor, IDEstadoCalidad, IDBodega, IDUbicacion," &
                      " CajaXConjunto, UnidadXCaja, Cantidad, FechaCaducidad) Values ('Y3T1', {0}, 1, 'S9P1', 1, 'Y3T1', 'A', 6600, 6600, 2, 5, 6, '2031-01-01');"
                  DB.EjecutaQuery(DatosInicial & ";" & String.Format(Cuenta, 1) & String.Format(Cuenta, 2) &
                      " Update UbicacionInventario Set IDEstadoInventario = 10, IDUsuario1 = '" & Usuario & "', IDUsuario2 = '" & Usuario & "' Where IDBodega = 6600 And IDUbicacion = 6600")
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Monitoreo de inventario")
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
                  N.Abre("/LORSANIX/Inventario/" & N.Destino("cmdInventariada")).Sigue("inv_DetalleConjunto.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Y3T1 1 S9P1", N.Texto)
                  Assert.Contains("Y3T1 2 S9P1", N.Texto)
                  Assert.Contains("Registros: 2", N.Texto)
              End Sub)
    End Sub
    ' Location 6600, adjusted, with pallet Y4T1 counted once: the pallet link of the monitor's
    ' adjusted button lists the pallet, and so does that list's report.
    <Fact>
    Public Sub MonitoreoInventarioMuestraLosPalletsDeLaUbicacionAjustada()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery("Insert Into CuentaInventario (IDConjunto, NumeroConteo, IDCompania, IDProducto, IDTipoContenedor, IDContenedor, IDEstadoCalidad, IDBodega, IDUbicacion," &
                      " CajaXConjunto, UnidadXCaja, Cantidad, FechaCaducidad) Values ('Y4T1', 1, 1, 'S9P1', 1, 'Y4T1', 'A', 6600, 6600, 2, 5, 6, '2031-01-01')")
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Monitoreo de inventario")
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
                  N.Abre("/LORSANIX/Inventario/" & N.Destino("cmdAjustada")).Sigue("inv_DetalleConjunto.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Y4T1 1 S9P1", N.Texto)
                  N.Abre("/LORSANIX/Inventario/inv_ReporteConjunto.aspx?IDBodega=6600&IDEstadoInventario=12&IDUbicacion=6600")
                  Assert.Contains("Y4T1 1 S9P1", N.Texto)
              End Sub)
    End Sub
    ' The monitor's Aplicar filtro with the warehouse box empty shows the page again; after
    ' warehouse 6600 (its adjusted location, 100%), a filter that matches no location (nave 99) shows
    ' 0 locations and no percentages.
    <Fact>
    Public Sub MonitoreoInventarioSinUbicacionesNoDejaPorcentajes()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Monitoreo de inventario")
                  N.Llena(N.Nombre("txtIDBodega"), "").Clic(N.Nombre("cmdAplicaFiltro"))
                  Assert.Equal("", N.ErrorServidor)
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
                  Assert.Equal("100%", N.Valor("txtPorcentajeUbicaciones"))
                  N.Llena(N.Nombre("txtIDNave"), "99").Clic(N.Nombre("cmdAplicaFiltro"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("0", N.Valor("txtTotalUbicaciones"))
                  Assert.Equal("", N.Valor("txtPorcentajeUbicaciones"))
              End Sub)
    End Sub
    ' With pallet S9T1 moved out of location 6600 before its count, 2 pieces of S9P1 are counted
    ' there: the close page's differences link shows them to be made into a pallet; its adjust link
    ' (a pop-up, accepted) creates pallet S9C1 of 2 pieces in 6600 with an inbound document of its own,
    ' and the location's count ends adjusted.
    <Fact>
    Public Sub CierreInventarioCiclicoCreaLaTarimaFaltante()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery("Update Conjunto Set IDUbicacion = 6601 Where IDConjunto = 'S9T1';" & DatosMovimiento.SecuenciasInventario(6600, "S9", 6600, "S9C"))
                  Dim N As Navegador = Ajuste(DB, 2, "2 0 -2 4 Creación pallet")
                  N.Clic(N.Nombre("cmdAceptar"))
                  Ajustada(DB, N)
                  Assert.Equal("2 6600 S9D1", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDUbicacion, ' ', IDDocumentoIngreso) From Conjunto Where IDConjunto = 'S9C1'"))
              End Sub)
    End Sub

    ' Location 6600 counted with 4 pieces against 6: its differences page shows S9P1 to adjust
    ' down by 2, and opening the product's adjust pop-up adjusts pallet S9T1 to the 4 counted and ends
    ' the location's count (adjusted).
    <Fact>
    Public Sub CierreInventarioCiclicoPorProductoAjustaAMenos()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  Ajustada(DB, Ajuste(DB, 4, "4 6 2 1 Ajuste a menos"))
                  Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S9T1'"))
              End Sub)
    End Sub

    ' Location 6600 counted with Cantidad pieces: the close page's link opens its differences page,
    ' whose S9P1 row ends with Diferencia (counted, system, difference, action), and that row's link
    ' opens the product's adjust pop-up.
    Private Shared Function Ajuste(ByVal DB As DBNew_Class, ByVal Cantidad As Double, ByVal Diferencia As String) As Navegador
        Dim N As Navegador = Contada(DB, Cantidad).Sigue("inv_CierreInventarioCiclicoDet.aspx")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("S9P1 Producto S9 1 10 Inventariada Lista Para Ajuste " & Diferencia, N.Texto)
        N.Sigue("inv_CierreInventarioCiclicoDetRecepcionPartida.aspx")
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The pop-up N closed the product's count, and with it the location's (adjusted).
    Private Shared Sub Ajustada(ByVal DB As DBNew_Class, ByVal N As Navegador)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Cierre de inventario ciclico del producto en la ubicacion completado con exito", N.Html)
        Assert.Equal("12", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
    End Sub

    ' Location 6600 counted with the 6 pieces the system holds: opening its differences page
    ' closes S9P1 with no adjustment (shown as finished) and with it the location's count.
    <Fact>
    Public Sub CierreInventarioCiclicoSinDiferenciaSeCierraAlRevisarla()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  Dim N As Navegador = Contada(DB, 6).Sigue("inv_CierreInventarioCiclicoDet.aspx")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("S9P1 Producto S9 1 12 Ajuste inventario terminado 6 6 0 0 Ninguna acción", N.Texto)
                  Assert.Equal("12", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
                  Assert.Equal("6", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S9T1'"))
              End Sub)
    End Sub

    ' Aceptar on the close page with no receipt type asks for it instead of failing.
    <Fact>
    Public Sub CierreInventarioCiclicoSinTipoDeIngresoLoPide()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Cierre de inventario cíclico")
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro")).Clic(N.Nombre("cmdAceptar"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Capturar el tipo de ingreso", N.Html)
              End Sub)
    End Sub

    ' Location 6600 counted with 4 pieces of S9P1 (6 in the system) and 3 of S9P2 (none): the
    ' pallet of S9P2 is not created from its adjust pop-up while S9P1 still awaits its adjustment down;
    ' once S9P1 is adjusted (the location still in adjustment), it is: pallet S9C1 of 3 pieces, and the
    ' location's count ends.
    <Fact>
    Public Sub CierreInventarioCiclicoCreaTarimasDespuesDeAjustarAMenos()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery(DatosPrueba.ConfiguracionIngreso(1, 1, 1, 1, "NO", 6600) & DatosMovimiento.SecuenciasInventario(6600, "S9", 6600, "S9C") & ";" &
                      " Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
                      " Values (1, 'S9P2', 6600, 6600, '6600', 6600, 6600, 2, 'Producto S9 2', 1, 1, 'NO', 'NO');" &
                      " Insert Into CriterioSurtido (IDCompania, IDProducto, AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, IDTipoLote, AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, " &
                      " GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion, PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga)" &
                      " Select IDCompania, 'S9P2', AplicaTipoContenedor, TipoContenedorObligatorio, AplicaEstadoCalidad, EstadoCalidadObligatorio, AplicaLote, LoteObligatorio, IDTipoLote, AplicaArmado, ArmadoObligatorio, AplicaCaducidad, CaducidadObligatoria, DiasCaducidad, " &
                      " GeneraMovPiezas, VerificaProductoSurtido, VerificaProductoCarga, Pesar, PorcentajeCancelacion, PorcentajeSurtidoAdicional, SurtidoConCajas, SeparaLoteSurtido, SolicitaLoteSurtido, SeparaDoctoSurtido, SolicitaLoteEmpaque, NumeroSerieEmpaque, CapturaSeriesCarga From CriterioSurtido Where IDCompania = 1 And IDProducto = 'S9P1';" &
                      " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (6601, 1, 'S9P2', 1, 3, 1); Insert Into ArmadoOrigen (IDArmado, IDOrigen) Values (6601, 'S9O')")
                  MarcaYAcepta(Inicio(), Iniciado)
                  Cuenta(4, 3)
                  Dim N As Navegador = Cierre().Sigue("inv_CierreInventarioCiclicoDet.aspx")
                  Assert.Contains("S9P2 Producto S9 2 1 10 Inventariada Lista Para Ajuste 3 0 -3 4 Creación pallet", N.Texto)
                  Assert.Contains("S9P1 Producto S9 1 10 Inventariada Lista Para Ajuste 4 6 2 1 Ajuste a menos", N.Texto)
                  Dim Diferencias As String = N.Pagina
                  N.Sigue("IDProducto=S9P2")
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Debe realizar primero los ajustes a menos o cero.", N.Html)
                  Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Conjunto Where IDProducto = 'S9P2'"))
                  N.Abre("/LORSANIX/" & Diferencias).Sigue("IDProducto=S9P1")
                  Assert.Contains("Cierre de inventario ciclico del producto en la ubicacion completado con exito", N.Html)
                  Assert.Equal("10", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
                  N.Abre("/LORSANIX/" & Diferencias).Sigue("IDProducto=S9P2")
                  N.Clic(N.Nombre("cmdAceptar"))
                  Ajustada(DB, N)
                  Assert.Equal("S9P2 3 6600", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', Cantidad, ' ', IDUbicacion) From Conjunto Where IDConjunto = 'S9C1'"))
                  Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S9T1'"))
              End Sub)
    End Sub

    ' Location 2900 (its pallet of 6 moved out) counted with 10 pieces of J4P1, whose build is
    ' 3 boxes of 2.5: closing the product as the adjust pop-up closes it (pallet creation) makes pallets
    ' of 2.5 and 7.5, and the warehouse stock of J4P1 goes from 6 to 16: no piece lost to a full pallet
    ' rounded down.
    <Fact>
    Public Sub CierreInventarioCiclicoCreaTarimasConCajasFraccionadas()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Quita As String = DatosMovimiento.BorraInventario(2900, "J4") & DatosMovimiento.BorraTarima(2900, "J4", "J4USR")
        DB.EjecutaQuery(Quita)
        Try
            DB.EjecutaQuery(DatosMovimiento.Tarima(2900, "J4", "J4USR") & DatosMovimiento.Inventario(2900, "J4") & DatosMovimiento.SecuenciasInventario(2900, "J4", 2900, "J4C") & ";" &
                DatosPrueba.ConfiguracionIngreso(1, 1, 1, 1, "NO", 2900) & "; Update Armado Set CajaXConjunto = 3, UnidadXCaja = 2.5 Where IDArmado = 2900;" &
                " Update Conjunto Set IDUbicacion = 2901 Where IDConjunto = 'J4T1'")
            Dim Transaccion As Object = Nothing
            Dim Inventario As New Inventario_Class
            Inventario.IniciaInventarioCiclico(2900, 2900, "SI", "NO", Transaccion)
            Assert.False(Inventario.Err, Inventario.ErrorStr)
            Inventario.IniciaInventarioCiclico(2900, 2900, "NO", "SI", Transaccion)
            Assert.False(Inventario.Err, Inventario.ErrorStr)
            Dim Conteo As New InventarioCiclico_Class
            Conteo.PreparaInventarioUbicacion(2900, 2900, "J4USR")
            Conteo.RegistraProducto(2900, 2900, 1, "J4P1", 10, Nothing, "0", "0")
            Conteo.CierraConteoUbicacion(2900, 2900, "J4USR")
            Assert.Equal(Nothing, Conteo.ErrorStr)
            Inventario = New Inventario_Class
            Inventario.CierraInventarioCiclicoPorUbicacionProducto(2900, 1, "J4USR", 1, 1, "J4O", 2900, "J4P1", 1, "A", 2900, "", "", "", 0, Nothing, Nothing, 10, "", 1, 4, "", "", Nothing)
            Assert.False(Inventario.Err, Inventario.ErrorStr)
            Assert.Equal("16", DB.ObtienePrimerDato("Select Inventario From InventarioBodega Where IDBodega = 2900 And IDProducto = 'J4P1'"))
        Finally
            DB.EjecutaQuery(Quita)
        End Try
    End Sub

    ' The second version of the close page (opened by its address: nothing links it) closes
    ' location 6600 counted with 4 pieces: pallet S9T1 goes from 6 to 4 pieces.
    <Fact>
    Public Sub CierreInventarioCiclico2AjustaLaTarimaAlConteo()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  MarcaYAcepta(Contada(DB, 4, "inv_CierreInventarioCiclico2.aspx"), "Cierre de inventario ciclico completado con exito")
                  Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S9T1'"))
                  Assert.Equal("12", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
              End Sub)
    End Sub
    ' The initial inventory of warehouse 6600 (one count, by the warehouse's set-up) started from
    ' the menu, location 6600 counted as the RF page records it (a pallet of 6 pieces under a new
    ' label), and closed from the menu's close page: the counted pallet is listed, and the close makes
    ' it a pallet of 6 pieces of S9P1 in location 6600 received with an inbound document of its own.
    <Fact>
    Public Sub InventarioInicialContadoYCerradoCreaLaTarima()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery(DatosInicial)
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Inventario inicial")
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro")).Clic(N.Nombre("cmdAceptar"))
                  Assert.Contains("Inicialización de inventario inicial completado con exito", N.Html)
                  Dim Etiqueta As String = CuentaInicial(6)
                  N = CierreInicial()
                  Assert.Contains(Etiqueta & " S9P1 Producto S9 6600 Tarima Aprobado LF9 LP9 6 Registros: 1", N.Texto)
                  N.Clic(N.Nombre("cmdAceptar"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Cierre de inventario inicial completado con exito", N.Html)
                  Assert.Equal("6 6600 S9P1 S9D1", DB.ObtienePrimerDato("Select Concat(Cantidad, ' ', IDUbicacion, ' ', IDProducto, ' ', IDDocumentoIngreso) From Conjunto Where IDConjunto = '" & Etiqueta & "'"))
                  Assert.Equal("12", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
              End Sub)
    End Sub

    ' Menu → inv_CierreInventarioInicial filtered on warehouse 6600, receipt type 1 and supplier S9O.
    Private Shared Function CierreInicial() As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Cierre de inventario inicial")
        N.Llena(N.Nombre("txtIDBodega"), "6600").Llena(N.Nombre("txtIDTipoIngreso"), "1").Llena(N.Nombre("txtIDOrigen"), "S9O").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The first count of location 6600 in the initial inventory as the RF count page records it: the
    ' user takes the location, gives a new pallet label (numbered by the warehouse's pallet sequence, as
    ' the page does when none is typed), records Cantidad pieces of S9P1 with the rest from the product's
    ' initial-count set-up, and the location's count ends (one count for the warehouse: inventoried).
    ' Returns the label.
    Private Shared Function CuentaInicial(ByVal Cantidad As Double) As String
        Dim Conteo As New Inventario_Class
        Assert.True(Conteo.ValidaUbicacion(Usuario, 6600, 6600, 1), Conteo.ErrorStr)
        Conteo.ApartaUbicacion(Usuario, 6600, 6600, 1)
        Assert.False(Conteo.Err, Conteo.ErrorStr)
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto) With {.IDBodega = 6600, .IDCompania = 1}
        Dim Etiqueta As String = Secuencia.GeneraSecuencia()
        Assert.Equal(15, Etiqueta.Length)
        Assert.True(Conteo.ValidaEtiqueta(Usuario, 6600, 1, Etiqueta, 1), Conteo.ErrorStr)
        Dim Configuracion As New ConfiguracionInventario_Class With {.IDCompania = 1, .IDProducto = "S9P1", .IDTipoInventario = 1}
        Configuracion.SeleccionaProceso()
        Conteo.CierraConteoConjunto(New DatosInventario_Class With {.IDUsuario = Usuario, .IDBodega = 6600, .IDCompania = 1, .IDUbicacion = 6600, .NumeroConteo = 1,
            .EtiquetaConjunto = Etiqueta, .IDProducto = "S9P1", .Cantidad = Cantidad, .IDEstadoCalidad = Configuracion.IDEstadoCalidad, .IDTipoContenedor = Configuracion.IDTipoContenedor,
            .LoteFabricante = Configuracion.LoteFabricante, .LoteProveedor = Configuracion.LoteProveedor, .UnidadXCaja = Configuracion.UnidadXCaja, .CajaXConjunto = Configuracion.CajaXConjunto,
            .FechaCaducidad = Configuracion.FechaCaducidad, .FechaReanalisis = Configuracion.FechaReanalisis})
        Assert.False(Conteo.Err, Conteo.ErrorStr)
        Dim Ubicacion As New UbicacionInventario_Class With {.IDBodega = 6600, .IDUbicacion = 6600, .IDEstadoInventario = 10}
        Ubicacion.Modifica(UbicacionInventario_Class.TipoModificacion.EstadoInventario)
        Assert.False(Ubicacion.Err, Ubicacion.ErrorStr)
        Return Etiqueta
    End Function
    ' Neither the start nor the close of a cyclic count acts without a ticked location;
    ' a location in count (started, not yet counted) is not offered again for a start, nor for a close.
    <Fact>
    Public Sub InventarioCiclicoSinUbicacionMarcadaOEnConteoNoSeIniciaNiSeCierra()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery(DatosPrueba.ConfiguracionIngreso(1, 1, 1, 1, "NO", 6600))
                  Dim N As Navegador = Inicio()
                  N.Clic(N.Nombre("cmdAceptar"))
                  Assert.Contains("Seleccionar al menos una ubicacion", N.Html)
                  Assert.Equal("12", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
                  MarcaYAcepta(Inicio(), Iniciado)
                  Assert.Contains("Registros: 0", Inicio().Texto)
                  N = Cierre()
                  Assert.Contains("Registros: 0", N.Texto)
                  Cuenta(4)
                  N = Cierre()
                  N.Clic(N.Nombre("cmdAceptar"))
                  Assert.Contains("Seleccionar al menos una ubicacion", N.Html)
                  Assert.Equal("6", DB.ObtienePrimerDato("Select Cantidad From Conjunto Where IDConjunto = 'S9T1'"))
                  Assert.Equal("10", DB.ObtienePrimerDato("Select IDEstadoInventario From UbicacionInventario Where IDBodega = 6600 And IDUbicacion = 6600"))
              End Sub)
    End Sub

    ' With two locations (6601, 6602) never counted next to the adjusted 6600, the monitor
    ' counts one adjusted location and two uncounted of three (66.67%; 33.33% in inventory), and the
    ' uncounted button lists 6601 and 6602 alone, sorted either way by location.
    <Fact>
    Public Sub MonitoreoInventarioSeparaLasUbicacionesSinContar()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery("Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
                      " Values (6600, 6601, 6600, 1, 1, 'P1', 1, 1, 6600, 6600, 1, 1, 2, 2, 1, 10, 'S9-P1-02'), (6600, 6602, 6600, 1, 1, 'P1', 1, 1, 6600, 6600, 1, 1, 2, 3, 1, 10, 'S9-P1-03')")
                  Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu("men_IndexManejoFisico", "Monitoreo de inventario")
                  N.Llena(N.Nombre("txtIDBodega"), "6600").Clic(N.Nombre("cmdAplicaFiltro"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Equal("1 1 2 3 66.67% 33.33%", String.Join(" ", N.Valor("txtTotalUbicaciones6"), N.Valor("txtTotalUbicaciones"), N.Valor("txtTotalUbicacionesSC"), N.Valor("txtTotalUbicacionesB"), N.Valor("txtPorcentajeUbicacionesSC"), N.Valor("txtPorcentajeIC")))
                  N.Abre("/LORSANIX/Inventario/" & N.Destino("cmdTodasSC"))
                  Assert.Equal("", N.ErrorServidor)
                  Assert.Contains("Registros: 2", N.Texto)
                  Assert.Contains("inv_DetalleProducto.aspx?IDEstadoInventario=-1&amp;IDUbicacion=6601", N.Html)
                  N.Ordena("IDUbicacion", "IDUbicacion=6601", "IDUbicacion=6602")
              End Sub)
    End Sub

    ' The RF initial count refuses a location not started for the inventory, a location outside
    ' the naves the user may count, and a pallet label already counted.
    <Fact>
    Public Sub ConteoInicialRechazaUbicacionNoPreparadaFueraDeNaveYEtiquetaRepetida()
        If EnOtroDominio() Then Return
        Corre(Sub(DB)
                  DB.EjecutaQuery(DatosInicial & "; Delete From UbicacionInventario Where IDBodega = 6600")
                  Dim Conteo As New Inventario_Class
                  Assert.False(Conteo.ValidaUbicacion(Usuario, 6600, 6600, 1))
                  Assert.Equal("La ubicación indicada no se encuentra preparada para inventario.  ", Conteo.ErrorStr)
                  Dim Inventario As New Inventario_Class
                  Inventario.IniciaInventarioInicial(6600)
                  Assert.False(Inventario.Err, Inventario.ErrorStr)
                  Dim Etiqueta As String = CuentaInicial(6)
                  Assert.False(Conteo.ValidaEtiqueta(Usuario, 6600, 1, Etiqueta, 1))
                  Assert.Equal("La etiqueta ya existe asociada a un conjunto", Conteo.ErrorStr)
                  DB.EjecutaQuery("Delete From PermisoNave Where IDBodega = 6600")
                  Assert.False(Conteo.ValidaUbicacion(Usuario, 6600, 6600, 1))
                  Assert.Equal("La ubicación indicada se encuentra fuera de la nave en donde se esta trabajando", Conteo.ErrorStr)
              End Sub)
    End Sub
End Class
