Imports System.Collections.Generic
Imports Xunit

' The monitoring inquiries, each opened from the visualization menu and followed
' through its drill-downs as a user clicks them. Rows of warehouse 4200 and 'T9...' (the pallet
' fixture of DatosMovimiento), signed in as T9USR; each test removes its rows after.
Public Class MonitoreoTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "T9USR"
    Private Const B As Integer = 4200

    ' Runs a test on the pallet fixture of warehouse 4200, with line 1 of its document T9DI1 (the
    ' pallet's), and the rows of Mas, signed in as T9USR.
    Private Shared Sub ConTarima(ByVal Mas As String, ByVal Quita As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        DatosMovimiento.ConTarima(B, "T9", Usuario,
            " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, CantidadRecibida, IDEstadoIngreso, IDEstadoCalidad, CajaXConjunto, UnidadXCaja)" &
            " Values ('T9DI1', 1, 1, 'T9P1', 6, 6, 3, 'A', 2, 5);" & Mas, Quita & " Delete From DetalleIngreso Where IDDocumentoIngreso = 'T9DI1';", Prueba)
    End Sub

    ' A transaction of pallet IDConjunto (product T9P1, lot T9L1, warehouse 4200, location 4200) in
    ' Tabla (TransConjunto or HistTransConjunto): its time, type, quantity, outbound document and
    ' container.
    Private Shared Function Transaccion(ByVal Tabla As String, ByVal IDConjunto As String, ByVal FechaHora As String, ByVal IDTipoTransaccion As Integer,
                                        ByVal Cantidad As Integer, Optional ByVal IDDocumentoSalida As String = Nothing, Optional ByVal IDContenedor As String = "") As String
        Return " Insert Into " & Tabla & " (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDDocumentoSalida, IDCompania, IDProducto, IDBodega, Cantidad, IDUbicacion, IDContenedor," &
            " IDDocumentoIngreso, IDDetalleIngreso, IDEstadoCalidad, IDUnidadMedida, IDTipoContenedor, CajaXConjunto, UnidadXCaja, LoteProveedor, LoteInterno, Posicion, FechaCaducidad)" &
            " Values ('" & IDConjunto & "', '" & FechaHora & "', '" & Usuario & "', " & IDTipoTransaccion & ", " & If(IDDocumentoSalida Is Nothing, "NULL", "'" & IDDocumentoSalida & "'") &
            ", 1, 'T9P1', " & B & ", " & Cantidad & ", " & B & ", '" & IDContenedor & "', 'T9DI1', 1, 'A', 'PZA', 1, 2, 5, 'LP1', 'T9L1', 1, '2030-01-01');"
    End Function

    ' Opens the monitor Liga from the visualization menu, fills warehouse 4200 and the fields Campos
    ' (id, value, ...) and applies the filter.
    Private Shared Sub Filtra(ByVal N As Navegador, ByVal Liga As String, ByVal ParamArray Campos As String())
        N.DesdeMenu("men_IndexVisualizacion", Liga)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDBodega"), B.ToString())
        For i As Integer = 0 To Campos.Length - 1 Step 2
            N.Llena(N.Nombre(Campos(i)), Campos(i + 1))
        Next
        N.Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' Follows the link to a pallet's transactions (Liga: page and pallet) and checks that it shows
    ' warehouse 4200 and Registros transactions, made by T9USR.
    Private Shared Sub SigueATransacciones(ByVal N As Navegador, ByVal Liga As String, ByVal Registros As Integer)
        N.Sigue(Liga)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
        Assert.Contains(Usuario, N.Texto)
        Assert.Contains("Registros: " & Registros, N.Texto)
    End Sub

    ' From the menu (no warehouse yet: no rows), warehouse 4200 lists product T9P1, which has
    ' no picking location there; once it has one it is no longer listed.
    <Fact>
    Public Sub ProductoSinUbicacionDeSurtido()
        If EnOtroDominio() Then Return
        ConTarima("", "Delete From PasilloSurtido Where IDBodega = " & B & ";", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Productos sin ubicación de surtido")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Monitoreo/mon_MonitoreoProductoSinPicking.aspx", N.Pagina)
            Assert.DoesNotContain("Registros:", N.Texto)
            N.Llena(N.Nombre("txtIDBodega"), B.ToString()).Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
            Assert.Contains("T9P1 Producto T9 " & B & " Tipo T9 " & B & " Linea T9 Almacenaje T9", N.Texto)
            DB.EjecutaQuery("Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, Minimo, Reordenar, Prioridad) Values (" & B & ", " & B & ", 1, 'T9P1', 1, 1, 1)")
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.DoesNotContain("T9P1", N.Texto)
        End Sub)
    End Sub

    ' A column sort keeps the warehouse: product T9P2, with its picking location in warehouse
    ' 4200, stays off the list of 4200 (which shows T9P1) when the list is sorted by name.
    <Fact>
    Public Sub ProductoSinUbicacionDeSurtidoOrdenadoSigueEnLaBodega()
        If EnOtroDominio() Then Return
        ConTarima(" Insert Into Producto (IDCompania, IDProducto, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion, Nombre, Peso, Volumen, SeEmpaca, Etiqueta)" &
                  " Values (1, 'T9P2', " & B & ", " & B & ", 'T9U', " & B & ", " & B & ", 2, 'Producto T9 dos', 1, 1, 'NO', 'NO');" &
                  " Insert Into PasilloSurtido (IDBodega, IDUbicacion, IDCompania, IDProducto, Minimo, Reordenar, Prioridad) Values (" & B & ", " & B & ", 1, 'T9P2', 1, 1, 1);",
                  "Delete From PasilloSurtido Where IDBodega = " & B & "; Delete From Producto Where IDCompania = 1 And IDProducto = 'T9P2';", Sub(DB, N)
            Filtra(N, "Productos sin ubicación de surtido")
            Assert.Contains("T9P1", N.Texto)
            Assert.DoesNotContain("T9P2", N.Texto)
            N.LigaDelGrid("Nombre")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("T9P1", N.Texto)
            Assert.DoesNotContain("T9P2", N.Texto)
        End Sub)
    End Sub

    ' From the menu, the current pallets of warehouse 4200 show pallet T9T1 with its
    ' quantity and total, and its transactions; the history of created pallets shows pallet T9T2
    ' (gone), the history of pallets shipped shows it with its outbound document, and its detail shows
    ' its transactions from the history.
    <Fact>
    Public Sub PalletsVigentesEHistoricosConSusTransacciones()
        If EnOtroDominio() Then Return
        ConTarima(Transaccion("TransConjunto", "T9T1", "2024-02-01 10:00:00", 1, 6) & Historia, "", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Monitoreo de pallets")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("1", N.Valor("txtIDBodega"))
            N.Llena(N.Nombre("txtIDBodega"), B.ToString()).Llena(N.Nombre("txtIDProducto"), "T9P1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Producto T9", N.Valor("txtNombreProducto"))
            Assert.Contains("T9T1 T9P1 Producto T9 A T9DI1 " & B & " P1 LP1 01/01/2030 6", N.Texto)
            Assert.Contains("Registros: 1", N.Texto)
            Assert.DoesNotContain("T9T2", N.Texto)
            SigueATransacciones(N, "mon_MonitoreoConjuntoDet.aspx?IDConjunto=T9T1", 1)

            N.DesdeMenu("men_IndexVisualizacion", "Monitoreo de pallets")
            N.Llena(N.Nombre("txtIDBodega"), B.ToString()).Llena(N.Nombre("ddlTipo"), "Histórico").Evento(N.Nombre("ddlTipo"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("T9T2 T9P1 Producto T9 A T9DI1 " & B & " P1 LP1 01/01/2030 4", N.Texto)
            Assert.DoesNotContain("T9DS1", N.Texto)
            N.Llena(N.Nombre("ddlTipoTransaccion"), "Salida Pallet").Evento(N.Nombre("ddlTipoTransaccion"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("T9T2 T9P1 Producto T9 A T9DS1", N.Texto)
            SigueATransacciones(N, "mon_MonitoreoConjuntoDet.aspx?IDConjunto=T9T2", 2)
        End Sub)
    End Sub

    ' In the history of created pallets of warehouse 6900, pallet K8T2, created again by a
    ' cyclic count after a first creation at the same time as pallet K8T4's, is listed once.
    <Fact>
    Public Sub HistoricoDePalletsCreadosMuestraCadaPalletUnaVez()
        If EnOtroDominio() Then Return
        Dim Historial As Func(Of String, String, Integer, String) = Function(IDConjunto, FechaHora, Tipo) Transaccion("HistTransConjunto", IDConjunto, FechaHora, Tipo, 4).Replace("T9", "K8").Replace(B.ToString(), "6900")
        DatosMovimiento.ConTarima(6900, "K8", "K8USR", Historial("K8T2", "2024-01-10 09:00:00", 1) & Historial("K8T2", "2024-01-11 09:00:00", 17) & Historial("K8T4", "2024-01-10 09:00:00", 1), "", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Monitoreo de pallets")
            N.Llena(N.Nombre("txtIDBodega"), "6900").Llena(N.Nombre("ddlTipo"), "Histórico").Evento(N.Nombre("ddlTipo"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("K8T4 K8P1", N.Texto)
            Assert.Contains("Registros: 2", N.Texto)
        End Sub)
    End Sub

    ' A product with no pallet shows none; in the history a period whose start is after its
    ' end, or a date not written as a date, is refused with its message.
    <Fact>
    Public Sub PalletsSinCoincidenciasOPeriodoInvalido()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB, N)
            Filtra(N, "Monitoreo de pallets", "txtIDProducto", "T9X")
            Assert.DoesNotContain("T9T1", N.Texto)
            N.Llena(N.Nombre("txtIDProducto"), "").Llena(N.Nombre("ddlTipo"), "Histórico").Evento(N.Nombre("ddlTipo"))
            N.Llena(N.Nombre("txtFechaInicial"), "31/12/2024").Llena(N.Nombre("txtFechaFinal"), "01/01/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("La fecha inicial debe ser menor o igual a la fecha final", N.Html)
            N.Llena(N.Nombre("txtFechaInicial"), "xx").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("El formato de la fecha inicial es incorrecto", N.Html)
        End Sub)
    End Sub

    ' In the history of warehouse 3900, a period given only by its start date lists the
    ' pallet created after it (J5T2).
    <Fact>
    Public Sub HistoricoConSoloFechaInicial()
        If EnOtroDominio() Then Return
        Dim Historial As String = Transaccion("HistTransConjunto", "J5T2", "2024-01-10 09:00:00", 1, 4).Replace("T9", "J5").Replace(B.ToString(), "3900")
        DatosMovimiento.ConTarima(3900, "J5", "J5USR", Historial, "", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Monitoreo de pallets")
            N.Llena(N.Nombre("txtIDBodega"), "3900").Llena(N.Nombre("ddlTipo"), "Histórico").Evento(N.Nombre("ddlTipo"))
            N.Llena(N.Nombre("txtFechaInicial"), "01/01/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("J5T2 J5P1", N.Texto)
        End Sub)
    End Sub

    ' For a user with no saved column view, applying the filter to the history of warehouse
    ' 3900 again leaves the column list that Configuración sends with each column once.
    <Fact>
    Public Sub FiltroRepetidoNoRepiteLasColumnas()
        If EnOtroDominio() Then Return
        Dim Historial As String = Transaccion("HistTransConjunto", "J5T2", "2024-01-10 09:00:00", 1, 4).Replace("T9", "J5").Replace(B.ToString(), "3900")
        DatosMovimiento.ConTarima(3900, "J5", "J5USR", Historial, "", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Monitoreo de pallets")
            N.Llena(N.Nombre("txtIDBodega"), "3900").Llena(N.Nombre("ddlTipo"), "Histórico").Evento(N.Nombre("ddlTipo"))
            Dim Posiciones As String = N.Valor("txtPosiciones")
            Assert.NotEqual("", Posiciones)
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal(Posiciones, N.Valor("txtPosiciones"))
        End Sub)
    End Sub

    ' Pallet T9T1's pending task of type IDTipoTarea (state 4, to be done by a user) in its location.
    Private Shared Function Tarea(ByVal IDTipoTarea As Integer) As String
        Return " Insert Into ConjuntoTarea (IDConjunto, IDTipoTarea, IDBodega, IDUbicacionActual, IDEstadoTarea, IDUsuario) Values ('T9T1', " & IDTipoTarea & ", " & B & ", " & B & ", 4, '" & Usuario & "');"
    End Function

    Private Const SinTareas As String = " Delete From ConjuntoTarea Where IDConjunto Like 'T9%';"

    ' From the menu, warehouse 4200 lists pallet T9T1 with its pending location task, and the
    ' pallet's transactions; the warehouse chosen is kept for the next visit.
    <Fact>
    Public Sub PalletConTareaPendienteYSusTransacciones()
        If EnOtroDominio() Then Return
        ConTarima(Tarea(2) & Transaccion("TransConjunto", "T9T1", "2024-02-01 10:00:00", 1, 6), SinTareas, Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Pallets con tareas pendientes")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.DoesNotContain("T9T1", N.Texto)
            N.Llena(N.Nombre("txtIDBodega"), B.ToString()).Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
            Assert.Contains("T9T1 T9P1 Producto T9 " & B & " T9-P1-01 2 Por Asignar Ubicacion Por Ejecutar Por Usuario 6", N.Texto)
            Assert.Contains("Registros: 1", N.Texto)
            SigueATransacciones(N, "mon_MonitoreoConjuntoTareaDet.aspx?IDConjunto=T9T1", 1)
            N.DesdeMenu("men_IndexVisualizacion", "Pallets con tareas pendientes")
            Assert.Equal(B.ToString(), N.Valor("txtIDBodega"))
            Assert.Contains("T9T1", N.Texto)
        End Sub)
    End Sub

    ' A pallet whose task is a picking reservation (type 5) is not pending; a pallet filter
    ' with no match shows none.
    <Fact>
    Public Sub PalletConTareaDeSurtidoOSinCoincidencias()
        If EnOtroDominio() Then Return
        ConTarima(Tarea(5), SinTareas, Sub(DB, N)
            Filtra(N, "Pallets con tareas pendientes")
            Assert.DoesNotContain("T9T1", N.Texto)
            DB.EjecutaQuery(SinTareas & Tarea(2))
            N.Llena(N.Nombre("txtIDConjunto"), "T9X").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.DoesNotContain("T9T1", N.Texto)
            N.Llena(N.Nombre("txtIDConjunto"), "T9T").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("T9T1", N.Texto)
        End Sub)
    End Sub

    ' Container T9C1 of warehouse 4200 holding pallet T9T1 and pallet T9T3 (4 pieces, same location).
    Private Const Contenedor As String = " Insert Into Contenedor (IDContenedor, IDBodega, IDCompania, IDTipoContenedor, Nombre) Values ('T9C1', 4200, 1, 1, 'Contenedor T9');" &
        " Update Conjunto Set IDContenedor = 'T9C1' Where IDConjunto = 'T9T1';" &
        " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja," &
        " IDDocumentoIngreso, IDDetalleIngreso, LoteInterno, LoteProveedor, FechaCaducidad, Posicion, IDContenedor)" &
        " Values ('T9T3', 1, 'T9P1', 4200, 4200, 'A', 1, 'PZA', 4, 2, 5, 'T9DI1', 1, 'T9L1', 'LP1', '2030-01-01', 1, 'T9C1');"

    Private Const SinContenedor As String = " Delete From Contenedor Where IDContenedor Like 'T9%';"

    ' From the menu, warehouse 4200 shows container T9C1 with the total of its two pallets;
    ' its detail lists both pallets, the pallets of the container list them again, and pallet T9T1
    ' leads to its transactions.
    <Fact>
    Public Sub ContenedorConSusPalletsYTransacciones()
        If EnOtroDominio() Then Return
        ConTarima(Contenedor & Transaccion("TransConjunto", "T9T1", "2024-02-01 10:00:00", 1, 6, Nothing, "T9C1"), SinContenedor, Sub(DB, N)
            Filtra(N, "Monitoreo de contenedores")
            Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
            Assert.Contains("T9C1 MultiProducto Consolidado " & B & " 10 P1 1", N.Texto)
            Assert.Contains("Registros: 1", N.Texto)
            N.Sigue("mon_MonitoreoContenedorDet.aspx?IDContenedor=T9C1")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
            Assert.Contains("T9T1 T9C1 T9P1 Producto T9 A T9DI1 " & B & " P1 LP1 6", N.Texto)
            Assert.Contains("T9T3 T9C1 T9P1 Producto T9 A T9DI1 " & B & " P1 LP1 4", N.Texto)
            Assert.Contains("Registros: 2 Total:", N.Texto)
            N.Sigue("mon_MonitoreoContenedorDetConjunto.aspx?IDContenedor=T9C1")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("T9T1 T9P1 Producto T9 A T9DI1 " & B & " 6 T9-P1-01 LP1 T9L1", N.Texto)
            Assert.Contains("T9T3 T9P1 Producto T9 A T9DI1 " & B & " 4 T9-P1-01 LP1 T9L1", N.Texto)
            Assert.Contains("Registros: 2 Total:", N.Texto)
            Assert.Contains(" 10 ", N.Texto)
            SigueATransacciones(N, "mon_MonitoreoConjuntoDet.aspx?IDConjunto=T9T1", 1)
        End Sub)
    End Sub

    ' Container T9C1 with a third pallet Y3T1 (5 pieces) at position 2 while its other two are
    ' at position 1: warehouse 4200 shows the container with the total of its three pallets, once.
    <Fact>
    Public Sub ContenedorConPalletsEnDistintasPosiciones()
        If EnOtroDominio() Then Return
        ConTarima(Contenedor & " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDUbicacion, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja," &
            " IDDocumentoIngreso, IDDetalleIngreso, LoteInterno, LoteProveedor, FechaCaducidad, Posicion, IDContenedor)" &
            " Values ('Y3T1', 1, 'T9P1', 4200, 4200, 'A', 1, 'PZA', 5, 2, 5, 'T9DI1', 1, 'T9L1', 'LP1', '2030-01-01', 2, 'T9C1');", SinContenedor, Sub(DB, N)
            Filtra(N, "Monitoreo de contenedores")
            Assert.Contains("T9C1 MultiProducto Consolidado " & B & " 15 ", N.Texto)
            Assert.Contains("Registros: 1", N.Texto)
        End Sub)
    End Sub

    ' A container filter with no match shows none; the detail of a key that is no container
    ' (pallet T9T1) goes to that pallet's transactions.
    <Fact>
    Public Sub ContenedorSinCoincidenciasOQueEsPallet()
        If EnOtroDominio() Then Return
        ConTarima(Contenedor & Transaccion("TransConjunto", "T9T1", "2024-02-01 10:00:00", 1, 6), SinContenedor, Sub(DB, N)
            Filtra(N, "Monitoreo de contenedores", "txtIDContenedor", "T9X")
            Assert.DoesNotContain("T9C1", N.Texto)
            N.Llena(N.Nombre("txtIDContenedor"), "").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("T9C1", N.Texto)
            N.Abre("/LORSANIX/Monitoreo/mon_MonitoreoContenedorDet.aspx?IDContenedor=T9T1")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.StartsWith("Monitoreo/mon_MonitoreoConjuntoDet.aspx?IDConjunto=T9T1", N.Pagina)
            Assert.Contains("Registros: 1", N.Texto)
        End Sub)
    End Sub

    ' From the menu, warehouse 4200 lists its location 4200 with its coordinates; the location
    ' shows pallet T9T1 at it, and the pallet its transactions.
    <Fact>
    Public Sub UbicacionConSuPalletYTransacciones()
        If EnOtroDominio() Then Return
        ConTarima(Transaccion("TransConjunto", "T9T1", "2024-02-01 10:00:00", 1, 6), "", Sub(DB, N)
            Filtra(N, "Monitoreo de ubicaciones")
            Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
            Assert.Contains(B & " T9-P1-01 " & B & " 1 1 P1 1 ", N.Texto)
            Assert.Contains("Registros: 1", N.Texto)
            N.Sigue("mon_MonitoreoUbicacionDet.aspx?IDBodega=" & B)
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
            Assert.Equal("10", N.Valor("txtCapacidad"))
            Assert.Contains("T9T1 T9P1 Producto T9 A 6 T9L1 T9DI1 01/01/2030", N.Texto)
            Assert.Contains("Registros: 1", N.Texto)
            SigueATransacciones(N, "mon_MonitoreoUbicacionDetConjunto.aspx?IDBodega=" & B, 1)
        End Sub)
    End Sub

    ' A warehouse the user has no permission for is refused with its message; an aisle with
    ' no location shows none.
    <Fact>
    Public Sub UbicacionSinPermisoOSinCoincidencias()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Monitoreo de ubicaciones")
            N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("El usuario no tiene permisos para la bodega indicada", N.Html)
            Assert.DoesNotContain("Registros:", N.Texto)
            N.Llena(N.Nombre("txtIDBodega"), B.ToString()).Llena(N.Nombre("txtIDPasillo"), "PX").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.DoesNotContain("T9-P1-01", N.Texto)
        End Sub)
    End Sub

    ' After warehouse 4200 lists its location, a warehouse the user has no permission for
    ' shows its message and no longer the rows of 4200.
    <Fact>
    Public Sub UbicacionSinPermisoDespuesDeOtraBodega()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB, N)
            Filtra(N, "Monitoreo de ubicaciones")
            Assert.Contains("T9-P1-01", N.Texto)
            N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("El usuario no tiene permisos para la bodega indicada", N.Html)
            Assert.DoesNotContain("T9-P1-01", N.Texto)
        End Sub)
    End Sub

    ' Pallet T9T2 of product T9P1, gone: created and shipped with document T9DS1.
    Private Shared ReadOnly Historia As String = Transaccion("HistTransConjunto", "T9T2", "2024-01-10 09:00:00", 1, 4) & Transaccion("HistTransConjunto", "T9T2", "2024-01-12 09:00:00", 7, 4, "T9DS1")

    ' From the menu, product T9P1 of warehouse 4200 shows its current pallet T9T1 and the
    ' pallet's transactions; in the history it shows pallet T9T2, created and gone, with its
    ' transactions from the history.
    <Fact>
    Public Sub ProductoConSusPalletsVigentesEHistoricos()
        If EnOtroDominio() Then Return
        ConTarima(Transaccion("TransConjunto", "T9T1", "2024-02-01 10:00:00", 1, 6) & Historia, "", Sub(DB, N)
            Filtra(N, "Monitoreo de productos", "txtIDProducto", "T9P1")
            Assert.Equal("Producto T9", N.Valor("txtNombreProducto"))
            Assert.Contains("T9P1 Producto T9 " & B & " Tipo T9 " & B & " Linea T9 Almacenaje T9 Registros: 1", N.Texto)
            N.Sigue("mon_MonitoreoProductoDet.aspx?IDBodega=" & B)
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Producto T9", N.Valor("txtNombreProducto"))
            Assert.Contains("T9T1 T9P1 A " & B & " 6 T9L1 T9DI1 01/01/2030", N.Texto)
            Assert.DoesNotContain("T9T2", N.Texto)
            SigueATransacciones(N, "mon_MonitoreoProductoDetConjunto.aspx?IDBodega=" & B, 1)

            N.DesdeMenu("men_IndexVisualizacion", "Monitoreo de productos")
            N.Llena(N.Nombre("ddlTipo"), "Histórico").Evento(N.Nombre("ddlTipo"))
            N.Llena(N.Nombre("txtIDBodega"), B.ToString()).Llena(N.Nombre("txtIDProducto"), "T9P1").Clic(N.Nombre("cmdAplicaFiltro"))
            N.Sigue("mon_MonitoreoProductoDet.aspx?IDBodega=" & B)
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("T9T2 T9P1 A " & B & " 4 T9L1 T9DI1 01/01/2030", N.Texto)
            Assert.DoesNotContain("T9T1", N.Texto)
            SigueATransacciones(N, "mon_MonitoreoProductoDetConjunto.aspx?IDBodega=" & B, 2)
        End Sub)
    End Sub

    ' A product filter with no match shows no product.
    <Fact>
    Public Sub ProductoSinCoincidencias()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB, N)
            Filtra(N, "Monitoreo de productos", "txtIDProducto", "T9X")
            Assert.DoesNotContain("T9P1", N.Texto)
            Assert.DoesNotContain("Registros:", N.Texto)
        End Sub)
    End Sub

    ' From the menu, the stock of product T9P1 in warehouse 4200 (6 approved pieces), by use
    ' and type of location, its pallet T9T1 there, and the pallet's transactions.
    <Fact>
    Public Sub InventarioDeProductoHastaTransaccionesDelPallet()
        If EnOtroDominio() Then Return
        ConTarima(Transaccion("TransConjunto", "T9T1", "2024-02-01 10:00:00", 1, 6), "", Sub(DB, N)
            Filtra(N, "Monitoreo de inventario por producto", "txtIDProducto", "T9P1")
            Assert.Equal("Producto T9", N.Valor("txtNombreProducto"))
            Assert.Contains(B & " Bodega T9 T9P1 Producto T9 A Aprobado 6 0 6 Registros: 1", N.Texto)
            N.Sigue("mon_MonitoreoInventarioProductoDet.aspx?IDBodega=" & B)
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Bodega T9", N.Valor("txtNombreBodega"))
            Assert.Matches("T9P1 Producto T9 1 [^0-9]+ 1 [^0-9]+ A Aprobado 6", N.Texto)
            N.Sigue("mon_MonitoreoInventarioProductoDetConjunto.aspx?IDBodega=" & B)
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("T9T1 " & B & " T9-P1-01 A 6 T9L1 T9DI1 01/01/2030", N.Texto)
            SigueATransacciones(N, "mon_MonitoreoInventarioProductoDetConjuntoDet.aspx?IDBodega=" & B, 1)
        End Sub)
    End Sub

    ' The stock detail of a product whose id has an apostrophe (the fixture's product as T9P'1), at
    ' the address its list links to, shows its 6 approved pieces.
    <Fact>
    Public Sub InventarioDeProductoConApostrofo()
        If EnOtroDominio() Then Return
        ConTarima(" Update Producto Set IDProducto = 'T9P''1' Where IDCompania = 1 And IDProducto = 'T9P1'; Update Conjunto Set IDProducto = 'T9P''1' Where IDConjunto = 'T9T1';",
                  " Delete From Producto Where IDCompania = 1 And IDProducto = 'T9P''1';", Sub(DB, N)
            N.Abre("/LORSANIX/Monitoreo/mon_MonitoreoInventarioProductoDet.aspx?IDBodega=" & B & "&IDCompania=1&IDProducto=T9P%271&IDEstadoCalidad=A&Tipo=1&IDProd=&IDEdoCalidad=")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Matches("T9P'1 Producto T9 1 [^0-9]+ 1 [^0-9]+ A Aprobado 6", N.Texto)
        End Sub)
    End Sub

    ' A warehouse the user has no permission for is refused with its message; a quality state
    ' with no stock of the product shows none.
    <Fact>
    Public Sub InventarioDeProductoSinPermisoOSinExistencia()
        If EnOtroDominio() Then Return
        ConTarima("", "", Sub(DB, N)
            Filtra(N, "Monitoreo de inventario por producto", "txtIDBodega", "1")
            Assert.Contains("El usuario no tiene permisos para la bodega indicada", N.Html)
            Assert.DoesNotContain("Registros:", N.Texto)
            N.Llena(N.Nombre("txtIDBodega"), B.ToString()).Llena(N.Nombre("txtIDProducto"), "T9P1").Llena(N.Nombre("txtIDEstadoCalidad"), "Q").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.DoesNotContain("T9P1 Producto T9", N.Texto)
        End Sub)
    End Sub

    ' Dock IDAnden of warehouse 4200 for company 1: its use (1 unloading, 2 loading) and state (1 free,
    ' 2 occupied).
    Private Shared Function Anden(ByVal IDAnden As Integer, ByVal IDUsoAnden As Integer, ByVal IDEstadoAnden As Integer) As String
        Return " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, CargaPiso) Values (" & B & ", " & IDAnden & ", 4, " & IDEstadoAnden & ", " & IDUsoAnden & ", 1, 'Anden T9-" & IDAnden & "', 'NO');" &
            " Insert Into BodegaCompaniaAnden (IDBodega, IDCompania, IDAnden, Prioridad) Values (" & B & ", 1, " & IDAnden & ", 1);"
    End Function

    Private Const SinAndenes As String = " Delete From Anden Where IDBodega = 4200; Delete From BodegaCompaniaAnden Where IDBodega = 4200;" &
        " Delete From DetalleEmbarque Where IDEmbarque = 'T9E1'; Delete From DocumentoSalida Where IDDocumentoSalida = 'T9DS1'; Delete From DetalleSalida Where IDDocumentoSalida = 'T9DS1';"

    ' Shipment T9E1 (created) at dock 3 of warehouse 4200 with outbound document T9DS1, its line of 5
    ' pieces of product T9P1.
    Private Const Embarque As String = " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, IDEstadoEmbarque, IDTipoAgrupacion, Placas) Values ('T9E1', 1, 4200, 3, 1, 1, 'T9-PLACA');" &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, DocumentoReferencia) Values ('T9DS1', 4200, 1, 1, 'REF-T9S');" &
        " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, CantidadRequerida, IDEmbarque, IDDetalleEmbarque) Values ('T9DS1', 1, 1, 1, 'T9P1', 5, 'T9E1', 1);"

    ' From the menu, warehouse 4200 counts its two unloading docks (one free, one occupied:
    ' 50% each) and its free loading dock (100% free, 0% occupied); the group of docks for both has
    ' none and shows no percentage. The occupied unloading docks open in the dock list, and the free
    ' loading dock, with no reception, shows its outbound activity: shipment T9E1, its document and
    ' the document's line.
    <Fact>
    Public Sub AndenesPorUsoYEstado()
        If EnOtroDominio() Then Return
        ConTarima(Anden(1, 1, 2) & Anden(2, 1, 1) & Anden(3, 2, 1) & Embarque, SinAndenes, Sub(DB, N)
            Filtra(N, "Monitoreo de andenes")
            Dim Cuentas(,) As String = {
                {"txtDescarga", "2"},
                {"txtPorcentajeDescarga", "100%"},
                {"txtDescargaLibre", "1"},
                {"txtPorcentajeDescargaLibre", "50%"},
                {"txtDescargaOcupado", "1"},
                {"txtPorcentajeDescargaOcupado", "50%"},
                {"txtCarga", "1"},
                {"txtPorcentajeCargaLibre", "100%"},
                {"txtCargaOcupado", "0"},
                {"txtPorcentajeCargaOcupado", "0%"},
                {"txtCargaDescarga", "0"},
                {"txtPorcentajeCargaDescarga", ""},
                {"txtPorcentajeCargaDescargaLibre", ""}}
            For i As Integer = 0 To Cuentas.GetUpperBound(0)
                Assert.True(Cuentas(i, 1) = N.Valor(Cuentas(i, 0)), Cuentas(i, 0) & ": " & N.Valor(Cuentas(i, 0)))
            Next

            N.Abre(N.Ventana("cmdDescargaOcupado"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal(New List(Of String) From {"1|Anden T9-1"}, N.Selecciones())

            N.Abre("/LORSANIX/Monitoreo/mon_MonitoreoAndenDetEntrada.aspx?IDBodega=" & B & "&IDAnden=3&IDUsoAnden=2&IDEstadoAnden=1")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.StartsWith("Monitoreo/mon_MonitoreoAndenDetSalida.aspx", N.Pagina)
            Assert.Equal("Anden T9-3", N.Valor("txtNombreAnden"))
            Assert.Equal("T9E1", N.Valor("txtIDEmbarque"))
            Assert.Contains("T9E1 Creado 1 T9-PLACA", N.Texto)
            Assert.Equal("T9DS1", N.Valor("txtIDDocumentoSalida"))
            Assert.Contains("T9DS1 General REF-T9S Seleccionar Registros: 1", N.Texto)
            Assert.Contains("T9DS1 1 1 1 Compania 1 T9P1 Producto T9 T9E1 1 5", N.Texto)
            N.LigaDelGrid("Seleccionar", "DGDatos1")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("T9DS1 1 1 1 Compania 1 T9P1 Producto T9 T9E1 1 5", N.Texto)
        End Sub)
    End Sub

    ' The inbound activity at the occupied dock of a reception (DatosPrueba.RecepcionEnAnden,
    ' warehouse 1, dock 4201): its document T9DI1, and the document's line received there, also when
    ' the document is chosen.
    <Fact>
    Public Sub ActividadDeEntradaDelAnden()
        If EnOtroDominio() Then Return
        Dim Limpia As String = DatosPrueba.LimpiaRecepcionEnAnden("T9", 4201)
        DatosPrueba.Corre(Usuario, Limpia, DatosPrueba.RecepcionEnAnden("T9", 4201) &
            " Insert Into RecepcionDoctoIngreso (IDRecepcionTransporte, IDDocumentoIngreso) Values ('T9RT1', 'T9DI1');" &
            " Insert Into RecepcionDetIngreso (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso, CantidadPedida, CantidadRecibida) Values ('T9RT1', 'T9DI1', 1, 10, 4);",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(Usuario)
                N.Abre("/LORSANIX/Monitoreo/mon_MonitoreoAndenDetEntrada.aspx?IDBodega=1&IDAnden=4201&IDUsoAnden=1&IDEstadoAnden=2")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Equal("Anden T9", N.Valor("txtNombreAnden"))
                Assert.Equal("T9RT1", N.Valor("txtIDRecepcion"))
                Assert.Equal("T9DI1", N.Valor("txtIDDocumentoIngreso"))
                Assert.Contains("T9DI1 FAC-T9 1", N.Texto)
                Assert.Contains("Proveedor T9 05/03/2024", N.Texto)
                Assert.Contains("T9DI1 1 T9P1 Caja T9 10 4", N.Texto)
                N.LigaDelGrid("Seleccionar")
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("T9DI1 1 T9P1 Caja T9 10 4", N.Texto)
            End Sub)
    End Sub


    ' The container monitor offers "Vigente" once in its Tipo list.
    <Fact>
    Public Sub ContenedorOfreceVigenteUnaVez()
        Dim N As Navegador = Navegador.Firmado().DesdeMenu("men_IndexVisualizacion", "Monitoreo de contenedores")
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Contains("Tipo Vigente Paginación", N.Texto)
    End Sub
End Class
