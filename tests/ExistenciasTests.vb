Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Stock inquiries and the automated warehouse's stock, each run through its page
' as a user clicks it, from the physical-handling menu. Rows of warehouse 5200 and 'T2...' (the pallet
' fixture of DatosMovimiento), signed in as T2USR; each test removes its rows after.
Public Class ExistenciasTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T2USR"

    ' Runs a test on the pallet fixture of warehouse 5200 (and the rows of Mas), signed in as T2USR.
    Private Shared Sub ConTarima(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        DatosMovimiento.ConTarima(5200, "T2", Usuario, Mas, Quita, Prueba)
    End Sub

    ' A stock row of product T2P1 in warehouse 5200: quality state, assigned and inventory.
    Private Shared Function Existencia(ByVal IDEstadoCalidad As String, ByVal Asignado As Integer, ByVal Inventario As Integer) As String
        Return " Insert Into InventarioBodega (IDBodega, IDCompania, IDProducto, IDTipoContenedor, IDEstadoCalidad, LoteInterno, CajaXConjunto, UnidadXCaja, Asignado, Inventario)" &
            " Values (5200, 1, 'T2P1', -1, '" & IDEstadoCalidad & "', 'GENERICO', -1, -1, " & Asignado & ", " & Inventario & ");"
    End Function

    ' inv_InventarioBodega: from the menu, the stock of warehouse 5200 shows product T2P1 per
    ' quality state with its inventory, assigned and available quantities; an assignment above the
    ' inventory shows its available quantity as 0.
    <Fact>
    Public Sub ExistenciasPorBodegaYProducto()
        If EnOtroDominio() Then Return
        ConTarima(Existencia("Q", 8, 4), "", Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Existencias por bodega y producto")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Inventario/inv_InventarioBodega.aspx", N.Pagina)
            N.Llena(N.Nombre("txtIDBodega"), "5200").Llena(N.Nombre("txtIDProducto"), "T2P").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Bodega T2", N.Valor("txtNombreBodega"))
            Assert.Contains("5200 Bodega T2 T2P1 Producto T2 -1 Generico A Aprobado GENERICO -1 -1 6 0 6", N.Texto)
            Assert.Contains("5200 Bodega T2 T2P1 Producto T2 -1 Generico Q Cuarentena GENERICO -1 -1 4 8 0", N.Texto)
            Assert.Contains("Registros: 2", N.Texto)
            N.Llena(N.Nombre("txtIDEstadoCalidad"), "q").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("Cuarentena", N.Valor("txtNombreEstadoCalidad"))
            Assert.Contains("Registros: 1", N.Texto)
            Assert.DoesNotContain("Aprobado", N.Texto)
        End Sub)
    End Sub

    ' inv_InventarioBodega: a warehouse the user has no permission for is refused with its
    ' message and the rows shown before are cleared; a product with no stock shows no row.
    <Fact>
    Public Sub ExistenciasDeBodegaSinPermisoOSinCoincidencias()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB, N)
            N.Abre("/LORSANIX/Inventario/inv_InventarioBodega.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "5200").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("T2P1", N.Texto)
            N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("El usuario no tiene permisos para la bodega indicada", N.Html)
            Assert.DoesNotContain("T2P1", N.Texto)
            N.Llena(N.Nombre("txtIDBodega"), "5200").Llena(N.Nombre("txtIDProducto"), "T2X").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.DoesNotContain("T2P1", N.Texto)
            Assert.Contains("Registros: 0", N.Texto)
        End Sub)
    End Sub

    ' inv_ExistenciaProdEdoCal: from the menu, the approved stock (the state it starts with) of
    ' warehouse 5200 shows product T2P1 with its inventory, assigned and available quantities and their
    ' totals; the view of all products shows it too, and the supplier-lot option shows pallet T2T1's lot.
    <Fact>
    Public Sub ExistenciasPorProductoYEstadoDeCalidad()
        If EnOtroDominio() Then Return
        ConTarima(Existencia("Q", 8, 4), "", Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Existencias por producto y estado de calidad")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Aprobado", N.Valor("txtNombreEstadoCalidad"))
            N.Llena(N.Nombre("txtBodegaID"), "5200").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Bodega T2", N.Valor("txtBodegaDesc"))
            Assert.Contains("5200 Bodega T2 T2P1 Producto T2 A Aprobado 6 0 6 Registros: 1 Total: 6 0 6", N.Texto)
            N.Llena(N.Nombre("rblOpcionVista"), "2").Evento(N.Nombre("rblOpcionVista") & "$1")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("5200 Bodega T2 T2P1 Producto T2 A Aprobado 6 0 6", N.Texto)
            N.Llena(N.Nombre("rblOpcionVista"), "1").Llena(N.Nombre("rblOpcion"), "4").Evento(N.Nombre("rblOpcion") & "$3")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("5200 T2P1 Producto T2 A Aprobado LP1 6", N.Texto)
        End Sub)
    End Sub

    ' inv_ExistenciaProdEdoCal: with no quality state, every state of the product shows (an
    ' assignment above the inventory shows 0 available, and counts 0 in the total); "with available"
    ' leaves that state out; sorting by state puts Q before A the second time; a product with no stock
    ' shows no row.
    <Fact>
    Public Sub ExistenciasPorEstadoFiltraDisponibleYOrdena()
        If EnOtroDominio() Then Return
        ConTarima(Existencia("Q", 8, 4), "", Sub(DB, N)
            N.Abre("/LORSANIX/Inventario/inv_ExistenciaProdEdoCal.aspx")
            N.Llena(N.Nombre("txtBodegaID"), "5200").Llena(N.Nombre("txtIDEstadoCalidad"), "").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("T2P1 Producto T2 A Aprobado 6 0 6 5200 Bodega T2 T2P1 Producto T2 Q Cuarentena 4 8 0 Registros: 2 Total: 10 8 6", N.Texto)
            N.Ordena("IDEstadoCalidad", "Aprobado", "Cuarentena")
            N.Llena(N.Nombre("rblOpcionDisponible"), "2").Evento(N.Nombre("rblOpcionDisponible") & "$1")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Registros: 1", N.Texto)
            Assert.DoesNotContain("Cuarentena", N.Texto)
            N.Llena(N.Nombre("txtIDProducto"), "T2X").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.DoesNotContain("T2P1", N.Texto)
        End Sub)
    End Sub

    ' inv_ExistenciaProdEdoCal: with "with available" chosen first, sorting by state still leaves
    ' the Q state (nothing available) out.
    <Fact>
    Public Sub ExistenciasConDisponibleSeOrdenaSinPerderElFiltro()
        If EnOtroDominio() Then Return
        ConTarima(Existencia("Q", 8, 4), "", Sub(DB, N)
            N.Abre("/LORSANIX/Inventario/inv_ExistenciaProdEdoCal.aspx")
            N.Llena(N.Nombre("txtBodegaID"), "5200").Llena(N.Nombre("txtIDEstadoCalidad"), "").Clic(N.Nombre("cmdAplicaFiltro"))
            N.Llena(N.Nombre("rblOpcionDisponible"), "2").Evento(N.Nombre("rblOpcionDisponible") & "$1")
            N.LigaDelGrid("IDEstadoCalidad")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Registros: 1", N.Texto)
            Assert.DoesNotContain("Cuarentena", N.Texto)
        End Sub)
    End Sub

    ' Pallet IDConjunto of Cantidad pieces of product IDProducto in warehouse 5200, received with line
    ' IDDetalleIngreso of document T2DI1 Dias days ago (Recibo).
    Private Shared Function Recibida(ByVal IDConjunto As String, ByVal IDProducto As String, ByVal Cantidad As Integer, ByVal IDDetalleIngreso As Integer, ByVal Dias As Integer) As String
        Return " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, IDDocumentoIngreso, IDDetalleIngreso, LoteInterno)" &
            " Values ('" & IDConjunto & "', 1, '" & IDProducto & "', 5200, 5200, 'A', 1, 'PZA', " & Cantidad & ", 'T2DI1', " & IDDetalleIngreso & ", 'T2L1');" &
            Recibo(IDProducto, Cantidad, IDDetalleIngreso, Dias)
    End Function

    ' The receipt transaction of line IDDetalleIngreso of document T2DI1 (Cantidad of IDProducto), Dias days ago.
    Private Shared Function Recibo(ByVal IDProducto As String, ByVal Cantidad As Integer, ByVal IDDetalleIngreso As Integer, ByVal Dias As Integer) As String
        Return " Insert Into TransDetalleIngreso (FechaHora, IDUsuario, IDTipoTransaccion, IDDetalleIngreso, IDDocumentoIngreso, IDProducto, IDCompania, IDEstadoIngreso, CantidadPedida, CantidadRecibida, CantidadAduana)" &
            " Values ('" & Now.AddDays(-Dias).ToString("yyyy-MM-dd") & " 10:00:00', 'T2USR', 1, " & IDDetalleIngreso & ", 'T2DI1', '" & IDProducto & "', 1, 3, " & Cantidad & ", " & Cantidad & ", " & Cantidad & ");"
    End Function

    ' inv_PorFechaIngreso: from the menu, the stock of warehouse 5200 by receipt date: pallet
    ' T2T1 (6 pieces) received 20 days ago falls in the 15-30 day column, and T2T2 (4 pieces of the
    ' same product) received 200 days ago in the 180-360 day column, on one row of the product.
    <Fact>
    Public Sub ExistenciasPorFechaDeIngreso()
        If EnOtroDominio() Then Return
        ConTarima(Recibida("T2T2", "T2P1", 4, 2, 200) & Recibo("T2P1", 6, 1, 20),
                  " Delete From TransDetalleIngreso Where IDDocumentoIngreso = 'T2DI1';", Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Existencias por fecha de ingreso")
            Assert.Equal("", N.ErrorServidor)
            N.Llena(N.Nombre("txtIDBodega"), "5200").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Bodega T2", N.Valor("txtNombreBodega"))
            Assert.Contains("5200 Bodega T2 T2P1 Producto T2 0 6 0 0 4 0 Registros: 1", N.Texto)
        End Sub)
    End Sub

    ' inv_PorFechaIngreso: a warehouse the user has no permission for is refused with its
    ' message; eleven received products page by ten; a product with no stock shows no row.
    <Fact>
    Public Sub ExistenciasPorFechaDeIngresoPaginaYValidaBodega()
        If EnOtroDominio() Then Return
        Dim Productos As String = DatosPrueba.Filas("Producto", "IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta",
            1, 11, Function(n) "1, 'T2Q" & n.ToString("00") & "', 5200, 5200, 'T2U', 5200, 5200, 2, 'Producto T2 " & n & "', 1, 1, 'NO', 'NO'")
        For n As Integer = 1 To 11
            Productos &= Recibida("T2C" & n.ToString("00"), "T2Q" & n.ToString("00"), n, 10 + n, 5)
        Next
        ConTarima(Productos, " Delete From TransDetalleIngreso Where IDDocumentoIngreso = 'T2DI1'; Delete From Producto Where IDCompania = 1 And IDProducto Like 'T2Q%';", Sub(DB, N)
            N.Abre("/LORSANIX/Inventario/inv_PorFechaIngreso.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("El usuario no tiene permisos para la bodega indicada", N.Html)
            N.Llena(N.Nombre("txtIDBodega"), "5200").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("T2Q11 Producto T2 11 11 0 0 0 0 0 Registros: 11", N.Texto)
            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("T2Q10", N.Texto)
            Assert.DoesNotContain("T2Q11", N.Texto)
            N.LigaDelGrid("2")
            Assert.Contains("T2Q11 Producto T2 11 11 0 0 0 0 0 Registros: 1", N.Texto)
            N.LigaDelGrid("1")
            N.Llena(N.Nombre("txtIDProducto"), "T2X").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.DoesNotContain("T2Q", N.Texto)
        End Sub)
    End Sub

    ' Pallet T2T1 in shrinkage (ME) with its stock row (Asignado of its 6 pieces assigned), received
    ' once, while an open outbound line asks for 5 pieces of its product: the fixture of the interface
    ' test of Rep_InventarioMecalux, on warehouse 5200.
    Private Shared Function EnMerma(ByVal Asignado As Integer) As String
        Return " Update Conjunto Set IDEstadoCalidad = 'ME' Where IDConjunto = 'T2T1';" & Existencia("ME", Asignado, 6) &
            " Insert Into TransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDCompania, IDProducto, IDBodega, Cantidad, IDEstadoCalidad) Values ('T2T1', '2024-01-02', 'T2USR', 1, 1, 'T2P1', 5200, 6, 'A');" &
            " Insert Into Armado (IDArmado, IDCompania, IDProducto, CajaXConjunto, UnidadXCaja, CamaConjunto) Values (5201, 1, 'T2P1', 2, 5, 1);" &
            " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadImportada, CantidadRequerida) Values ('T2DS1', 1, 0, 1, 'T2P1', 5, 5);"
    End Function

    Private Const SinMerma As String = " Delete From DetalleSalida Where IDDocumentoSalida = 'T2DS1'; Delete From Armado Where IDArmado = 5201; Delete From InvTotalLormetix Where IDBodega = 5200;"

    ' Rep_InventarioMecalux: from the menu, the user's warehouse is filled in and the pallet in
    ' shrinkage that the open demand needs is listed; accepting it with an observation returns it to
    ' approved stock with internal movement document T2M1, which keeps the observation.
    <Fact>
    Public Sub InventarioMecaluxDesdeElMenu()
        If EnOtroDominio() Then Return
        ConTarima(EnMerma(0), SinMerma, Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Inventario Mecalux")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("5200", N.Valor("txtIDBodega"))
            Assert.Equal("Bodega T2", N.Valor("txtNombreBodega"))
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("T2T1 T2P1 5200 6 ME", N.Texto)
            N.Llena(Regex.Match(N.Html, "T2T1.*?name=""(DGDatos\$[^""]+\$chkAsig)""", RegexOptions.Singleline).Groups(1).Value, "on")
            N.Llena(N.Nombre("txtObservacion"), "Regreso T2").Clic(N.Nombre("btnAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Traspaso Interno Estado de Calidad completado con éxito con el (los) documento(s): T2M1", N.Html)
            Assert.Equal("A", DB.ObtienePrimerDato("Select IDEstadoCalidad From Conjunto Where IDConjunto = 'T2T1'"))
            Assert.Equal("Regreso T2", DB.ObtienePrimerDato("Select Observacion From DocumentoMovimientoInterno Where IDDocumentoMovimientoInterno = 'T2M1'"))
            Assert.DoesNotContain("T2T1", N.Texto)
        End Sub)
    End Sub

    ' Rep_InventarioMecalux: accepting with no pallet ticked asks for one; a pallet whose
    ' shrinkage stock is assigned asks for confirmation and stays as it was; once approved stock
    ' covers the demand, the pallet is no longer listed.
    <Fact>
    Public Sub InventarioMecaluxSinSeleccionAsignadoOCubierto()
        If EnOtroDominio() Then Return
        ConTarima(EnMerma(3), SinMerma, Sub(DB, N)
            N.Abre("/LORSANIX/Reportes/Rep_InventarioMecalux.aspx")
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("T2T1", N.Texto)
            N.Clic(N.Nombre("btnAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Seleccionar al menos un pallet", N.Html)
            N.Llena(Regex.Match(N.Html, "T2T1.*?name=""(DGDatos\$[^""]+\$chkAsig)""", RegexOptions.Singleline).Groups(1).Value, "on").Clic(N.Nombre("btnAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.DoesNotContain("completado", N.Html)
            Assert.Equal("ME", DB.ObtienePrimerDato("Select IDEstadoCalidad From Conjunto Where IDConjunto = 'T2T1'"))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DocumentoMovimientoInterno Where IDBodega = 5200"))
            DB.EjecutaQuery("Insert Into InvTotalLormetix (Cantidad, IDBodega, IDEstadoCalidad, IDProducto) Values (10, 5200, 'A', 'T2P1')")
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.DoesNotContain("T2T1", N.Texto)
        End Sub)
    End Sub

    ' Outbound document T2DS2 of warehouse 5200, dated Dias days ago, whose line shipped 20 pieces of
    ' T2P1; pallet T2T3 (8 pieces) in the automated warehouse's location 100000; outbound documents of
    ' warehouse 5200 numbered 'T2S' + n.
    Private Shared Function Desplazamiento(ByVal Dias As Integer) As String
        Return " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDDestino, IDTipoBackOrder, FechaDocumento, FechaInicio, FechaFin)" &
            " Values ('T2DS2', 5200, 1, 1, 'T2D', 2, '" & Now.AddDays(-Dias).ToString("yyyy-MM-dd") & "', '" & Now.AddDays(-Dias).ToString("yyyy-MM-dd") & "', '" & Now.AddDays(-Dias).ToString("yyyy-MM-dd") & "');" &
            " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadImportada, CantidadRequerida, CantidadSurtida, IDEstadoSurtido)" &
            " Values ('T2DS2', 1, 0, 1, 'T2P1', 20, 20, 20, 3);" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, LoteInterno)" &
            " Values ('T2T3', 1, 'T2P1', 5200, 100000, 'A', 1, 'PZA', 8, 'T2L1');" &
            " Insert Into SecuenciaDocumentoSalida (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) Values (5200, 1, 5200, 0, '2024-01-01', 'T2S', 0);"
    End Function

    Private Const SinDesplazamiento As String = " Delete From DetalleSalida Where IDDocumentoSalida Like 'T2%'; Delete From DocumentoSalida Where IDBodega = 5200; Delete From SecuenciaDocumentoSalida Where IDBodega = 5200;"

    ' Rep_InventarioSugerido: from the menu, product T2P1, which shipped 20 pieces this month
    ' with 6 in general stock and 8 in the automated warehouse, is suggested 14; generating the
    ' outbound document with it adds document T2S1 with a line of 14 pieces and uploads its order to
    ' the automated warehouse.
    <Fact>
    Public Sub InventarioSugeridoGeneraSalida()
        If EnOtroDominio() Then Return
        Dim Ftp As String = "/tmp/lorsanix/ftp/easywms/"
        ConTarima(Desplazamiento(3), SinDesplazamiento, Sub(DB, N)
            N.DesdeMenu("men_IndexManejoFisico", "Inventario sugerido")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("5200", N.Valor("txtIDBodega"))
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("T2P1 Producto T2 20 6 8 14", N.Texto)
            Dim Fila As String = Regex.Match(N.Html, "T2P1</td>.*?name=""(DGDatos\$[^""]+\$)txtCantidad""", RegexOptions.Singleline).Groups(1).Value
            Assert.Equal("14", N.Valor(Fila & "txtCantidad"))
            Dim Antes As New List(Of String)(Directory.GetFiles(Ftp, "SOR09*"))
            N.Llena(Fila & "chkAsig", "on").Clic(N.Nombre("cmdGenerarSalida"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Documento creado satisfactoriamente T2S1", N.Html)
            Assert.Equal("T2P1 14 A", DB.ObtienePrimerDato("Select Concat(IDProducto, ' ', CantidadRequerida, ' ', IDEstadoCalidad) From DetalleSalida Where IDDocumentoSalida = 'T2S1'"))
            Dim Pedido As String = Directory.GetFiles(Ftp, "SOR09*").Except(Antes).Single()
            Assert.Contains("T2S1", File.ReadAllText(Pedido))
            File.Delete(Pedido)
        End Sub)
    End Sub

    ' Rep_InventarioSugerido: the list sorts by the suggested quantity; generating with no
    ' product ticked is refused with its message and adds no line; an outbound document older than
    ' the chosen period (a week) leaves its product out.
    <Fact>
    Public Sub InventarioSugeridoSinSeleccionOFueraDelPeriodo()
        If EnOtroDominio() Then Return
        ConTarima(Desplazamiento(20), SinDesplazamiento, Sub(DB, N)
            N.Abre("/LORSANIX/WebServices/Proyectos/Rep_InventarioSugerido.aspx")
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("T2P1 Producto T2 20 6 8 14", N.Texto)
            N.LigaDelGrid("Sugerido")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("T2P1 Producto T2 20 6 8 14", N.Texto)
            N.Clic(N.Nombre("cmdGenerarSalida"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("No hay productos seleccionados..", N.Html)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From DetalleSalida Where IDDocumentoSalida Like 'T2S%'"))
            N.Llena(N.Nombre("cmbTipoPromedio"), "7").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.DoesNotContain("T2P1", N.Texto)
        End Sub)
    End Sub

    ' Rep_InventarioSugerido: a second pallet in general stock (T2T4, 4 pieces) adds to the
    ' stock without counting the shipped pieces once per pallet: 20 shipped, 10 on hand, suggested 10.
    <Fact>
    Public Sub InventarioSugeridoConDosTarimas()
        If EnOtroDominio() Then Return
        ConTarima(Desplazamiento(3) & " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, LoteInterno)" &
            " Values ('T2T4', 1, 'T2P1', 5200, 5200, 'A', 1, 'PZA', 4, 'T2L1');", SinDesplazamiento, Sub(DB, N)
            N.Abre("/LORSANIX/WebServices/Proyectos/Rep_InventarioSugerido.aspx")
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("T2P1 Producto T2 20 10 8 10", N.Texto)
        End Sub)
    End Sub
End Class
