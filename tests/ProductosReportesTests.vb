Imports Xunit

' Informes de análisis de producto, cada uno por su página como lo usa el usuario,
' desde el menú de visualización. Filas de la bodega 4500 y 'U3...' (el fixture de pallet de
' DatosMovimiento), firmado como U3USR; cada prueba borra sus filas al terminar.
Public Class ProductosReportesTests
    Inherits PruebaEnSitio

    Private Const Usuario As String = "U3USR"

    ' Las filas que las pruebas agregan al fixture de pallet (datos de compra, líneas de documento,
    ' destino U3D).
    Private Const Quita As String = " Delete From DetalleIngreso Where IDDocumentoIngreso = 'U3DI1'; Delete From TransDetalleIngreso Where IDDocumentoIngreso = 'U3DI1';" &
        " Delete From Destino Where IDDestino = 'U3D'; Delete From DocumentoSalida Where IDDocumentoSalida = 'U3DS'; Delete From DetalleSalida Where IDDocumentoSalida = 'U3DS';" &
        " Delete From CalendarioCompra Where IDBodega = 4500; Delete From ConfiguracionProducto Where IDBodega = 4500;" &
        " Delete From RequerimientoProducto Where IDCompania = 1 And IDProducto = 'U3P1'; Delete From DivisionProducto Where IDDivisionProducto = 4500;" &
        " Delete From ProductoSustituto Where IDCompania = 1 And IDProductoSustituto = 'U3P1'; Delete From Producto Where IDCompania = 1 And IDProducto = 'U3P0';"

    ' Corre Prueba sobre el pallet de la bodega 4500 (y las filas de Mas), firmado como U3USR: las
    ' filas del fixture y las de Quita se borran antes y después.
    Private Shared Sub ConTarima(ByVal Mas As String, ByVal Prueba As Action(Of DBNew_Class, Navegador))
        DatosMovimiento.ConTarima(4500, "U3", Usuario, Mas, Quita, Prueba)
    End Sub

    ' La fecha de hoy más n días, como texto SQL.
    Private Shared Function Dia(ByVal n As Integer) As String
        Return "'" & Date.Today.AddDays(n).ToString("yyyy-MM-dd") & "'"
    End Function

    ' Los datos de compra de U3P1 (división 4500): su calendario de hoy (9 días atrás, promedio
    ' diario de lo requerido), 3 días de inventario seguro y 2 de entrega del proveedor, 20
    ' requeridas ayer por U3DS, 4 por recibir en U3DI1 y un pallet U3T2 de Disponible piezas sin
    ' ubicar.
    Private Shared Function Compra(ByVal Disponible As Integer) As String
        Return " Insert Into DivisionProducto (IDDivisionProducto, Nombre) Values (4500, 'Division U3');" &
            " Update Producto Set IDDivisionProducto = 4500 Where IDCompania = 1 And IDProducto = 'U3P1';" &
            " Insert Into CalendarioCompra (IDBodega, IDCompania, IDDivisionProducto, Dia, DiasCalculo, TipoPromedio, TipoCalculo)" &
            " Values (4500, 1, 4500, '" & Hoy() & "', 9, 'Diario', 'Requerido');" &
            " Insert Into ConfiguracionProducto (IDBodega, IDCompania, IDProducto, DiasInventarioSeguro, DiasEntregaProveedor) Values (4500, 1, 'U3P1', 3, 2);" &
            " Insert Into DocumentoSalida (IDDocumentoSalida, IDBodega, IDCompania, FechaDocumento) Values ('U3DS', 4500, 1, " & Dia(-1) & ");" &
            " Insert Into DetalleSalida (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDEstadoCalidad, CantidadRequerida, CantidadAsignada)" &
            " Values ('U3DS', 1, 0, 1, 'U3P1', 'A', 20, 0);" &
            " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, CantidadRecibida) Values ('U3DI1', 1, 1, 'U3P1', 10, 6);" &
            " Insert Into Conjunto (IDConjunto, IDCompania, IDProducto, IDBodega, IDEstadoCalidad, IDTipoContenedor, IDUnidadMedida, Cantidad, CajaXConjunto, UnidadXCaja, IDDocumentoIngreso, IDDetalleIngreso, LoteInterno)" &
            " Values ('U3T2', 1, 'U3P1', 4500, 'A', 1, 'PZA', " & Disponible & ", 1, " & Disponible & ", 'U3DI1', 1, 'U3L2');"
    End Function

    ' El día de hoy como lo nombra el calendario de compra.
    Private Shared Function Hoy() As String
        Return Common_Class.DiaDeSemana(Weekday(Date.Now, FirstDayOfWeek.Sunday))
    End Function

    ' prod_CompraProducto: desde el menú, el cálculo de hoy en la bodega 4500 registra la
    ' compra de U3P1 (promedio 2 al día, mínimo 10, máximo 20, 8 disponibles y 4 por recibir: 8 por
    ' ordenar), lleva las fechas del calendario a los 9 días que tomó y muestra la fila, que se ordena;
    ' la bodega queda para la siguiente visita.
    <Fact>
    Public Sub SugerenciaDeCompra()
        If EnOtroDominio() Then Return
        ConTarima(Compra(8), Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Sugerencia de compra")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Productividad/prod_CompraProducto.aspx", N.Pagina)
            Assert.Equal(Hoy(), N.Valor("txtDia"))
            N.Llena(N.Nombre("txtIDBodega"), "4500").Clic(N.Nombre("cmdCalcular"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("U3P1 Producto U3 Diario Requerido " & Date.Today.AddDays(-9).ToString("dd/MM/yyyy") & " " & Date.Today.ToString("dd/MM/yyyy") &
                            " 3 2 2 10 10 20 8 4 8 NO", N.Texto)
            Assert.Contains("Registros: 1", N.Texto)
            Assert.Equal("8", DB.ObtienePrimerDato("Select CantidadPorOrdenar From RequerimientoProducto Where IDCompania = 1 And IDProducto = 'U3P1'"))
            N.LigaDelGrid("IDProducto")
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("U3P1 Producto U3", N.Texto)
            N.DesdeMenu("men_IndexVisualizacion", "Sugerencia de compra")
            Assert.Equal("4500", N.Valor("txtIDBodega"))
            Assert.Equal("Bodega U3", N.Valor("txtNombreBodega"))
            Assert.Contains("U3P1 Producto U3", N.Texto)
        End Sub)
    End Sub

    ' prod_CompraProducto: con 1 pieza disponible lo que hay que ordenar (15) pasa del mínimo y
    ' también se registra; sin calendario para el día el cálculo se rechaza con su mensaje y los
    ' requerimientos registrados antes se quedan; sin bodega el cálculo no corre.
    <Fact>
    Public Sub CompraSinRequerimientoOSinCalendario()
        If EnOtroDominio() Then Return
        ConTarima(Compra(1), Sub(DB, N)
            N.Abre("/LORSANIX/Productividad/prod_CompraProducto.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "4500").Clic(N.Nombre("cmdCalcular"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("20 1 4 15 NO", N.Texto)
            Assert.Equal("15", DB.ObtienePrimerDato("Select CantidadPorOrdenar From RequerimientoProducto Where IDCompania = 1 And IDProducto = 'U3P1'"))
            DB.EjecutaQuery("Update RequerimientoProducto Set CantidadPorOrdenar = 5 Where IDCompania = 1 And IDProducto = 'U3P1';" &
                            " Delete From CalendarioCompra Where IDBodega = 4500")
            N.Clic(N.Nombre("cmdCalcular"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Falta información en la entidad CalendarioCompra para el IDBodega 4500 IDCompania 1 Dia " & Hoy(), N.Html)
            Assert.Equal("5", DB.ObtienePrimerDato("Select CantidadPorOrdenar From RequerimientoProducto Where IDCompania = 1 And IDProducto = 'U3P1'"))
            N.Llena(N.Nombre("txtIDBodega"), "").Clic(N.Nombre("cmdCalcular"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("5", DB.ObtienePrimerDato("Select CantidadPorOrdenar From RequerimientoProducto Where IDCompania = 1 And IDProducto = 'U3P1'"))
        End Sub)
    End Sub

    ' prod_CompraProducto: un producto sustituto de otro (U3P0, para el destino U3D) se
    ' registra con su producto base; sin el destino de la sustitución el cálculo se rechaza con su
    ' mensaje.
    <Fact>
    Public Sub CompraDeProductoSustituto()
        If EnOtroDominio() Then Return
        ConTarima(Compra(8) & " Insert Into Producto (IDCompania, IDProducto, Nombre) Values (1, 'U3P0', 'Base U3');" &
                  " Insert Into Destino (IDDestino, IDCompania, Nombre, RazonSocial) Values ('U3D', 1, 'Tienda U3', 'Tienda U3');" &
                  " Insert Into ProductoSustituto (IDDestino, IDCompania, IDProductoBase, IDProductoSustituto) Values ('U3D', 1, 'U3P0', 'U3P1');", Sub(DB, N)
            N.Abre("/LORSANIX/Productividad/prod_CompraProducto.aspx")
            N.Llena(N.Nombre("txtIDBodega"), "4500").Clic(N.Nombre("cmdCalcular"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("20 8 4 8 SI U3P0 Base U3", N.Texto)
            DB.EjecutaQuery("Delete From Destino Where IDDestino = 'U3D'")
            N.Clic(N.Nombre("cmdCalcular"))
            Assert.Contains("Falta información en la entidad ProductoSustituto para el IDCompania 1 IDProductoSustituto U3P1", N.Html)
        End Sub)
    End Sub

    ' prod_CompraProducto: en la página cargada un sábado, un día anterior de la semana se
    ' rechaza con su mensaje y el día vuelve a sábado; uno posterior pone la fecha esos días adelante.
    <Fact>
    Public Sub CompraDiaAnteriorSeRechaza()
        If EnOtroDominio() Then Return
        ConTarima("", Sub(DB, N)
            N.Abre("/LORSANIX/Productividad/prod_CompraProducto.aspx")
            Dim Antes As String = If(Hoy() = "Lunes", "Martes", "Lunes")
            N.Llena(N.Nombre("txtDiaHoy"), "Sabado").Llena(N.Nombre("ddlDia"), Antes).Evento(N.Nombre("ddlDia"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("No se puede seleccionar el " & Antes, N.Html)
            Assert.Equal("Sabado", N.Valor("txtDia"))
            Assert.Contains("<option selected=""selected"" value=""Sabado"">", N.Html)
            N.Llena(N.Nombre("ddlDia"), "Domingo").Evento(N.Nombre("ddlDia"))
            Assert.Equal("Domingo", N.Valor("txtDia"))
            Assert.Equal(Date.Today.AddDays(1).ToString("dd/MM/yyyy"), N.Valor("txtFecha"))
        End Sub)
    End Sub

    ' prod_ProductoSinMovimiento: desde el menú, U3P1 (6 piezas en la bodega 4500) sale sin
    ' movimiento desde 2024, por producto y por fecha de caducidad; con una salida (transacción 7) en
    ' el periodo ya no sale.
    <Fact>
    Public Sub ProductosSinMovimiento()
        If EnOtroDominio() Then Return
        ConTarima("", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Productos sin movimiento")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Productividad/prod_ProductoSinMovimiento.aspx", N.Pagina)
            N.Llena(N.Nombre("txtIDBodega"), "4500").Llena(N.Nombre("txtFechaInicial"), "01/01/2024").Llena(N.Nombre("txtFechaFinal"), Date.Today.ToString("dd/MM/yyyy"))
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Bodega U3", N.Valor("txtNombreBodega"))
            Assert.Contains("U3P1 Producto U3 6 Registros: 1", N.Texto)
            N.Llena(N.Nombre("rblTipoReporte"), "1").Evento(N.Nombre("rblTipoReporte"))
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("U3P1 Producto U3 6 01/01/2030", N.Texto)
            DB.EjecutaQuery("Insert Into TransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDCompania, IDProducto, IDBodega, Cantidad, IDEstadoCalidad, IDUnidadMedida)" &
                            " Values ('U3T1', " & Dia(-1) & ", 'U3USR', 7, 1, 'U3P1', 4500, 1, 'A', 'PZA')")
            N.Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.DoesNotContain("U3P1", N.Texto)
        End Sub)
    End Sub

    ' Abre Pagina y pide la bodega 4500 con solo la fecha Puesta (01/01/2024): sale Falta; luego con la
    ' fecha Otra del día siguiente si Otra es la inicial, del anterior si es la final: sale Desorden.
    ' Ninguna vez muestra filas.
    Private Shared Sub PeriodoRechazado(ByVal N As Navegador, ByVal Pagina As String, ByVal Puesta As String, ByVal Otra As String,
                                        ByVal Falta As String, ByVal Desorden As String)
        N.Abre("/LORSANIX/Productividad/" & Pagina)
        N.Llena(N.Nombre("txtIDBodega"), "4500").Llena(N.Nombre(Puesta), "01/01/2024").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(Falta, N.Html)
        Assert.DoesNotContain("U3P1", N.Texto)
        N.Llena(N.Nombre(Otra), If(Otra = "txtFechaInicial", "02/01/2024", "31/12/2023")).Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Contains(Desorden, N.Html)
        Assert.DoesNotContain("U3P1", N.Texto)
    End Sub

    ' prod_ProductoSinMovimiento: el periodo es obligatorio y no puede terminar antes de
    ' empezar; cada caso se rechaza con su mensaje y sin filas.
    <Fact>
    Public Sub ProductosSinMovimientoSinPeriodo()
        If EnOtroDominio() Then Return
        ConTarima("", Sub(DB, N) PeriodoRechazado(N, "prod_ProductoSinMovimiento.aspx", "txtFechaFinal", "txtFechaInicial",
                                                  "No se ha indicado la fecha inicial", "La fecha de final debe ser mayor o igual a la fecha inicial"))
    End Sub

    ' prod_ProductoSinMovimiento: una fecha inicial mal tecleada (una O en lugar del cero) se
    ' rechaza con su mensaje, sin error del servidor, al filtrar y al cambiar la paginación.
    <Fact>
    Public Sub ProductosSinMovimientoFechaMalTecleada()
        If EnOtroDominio() Then Return
        ConTarima("", Sub(DB, N)
                          N.Abre("/LORSANIX/Productividad/prod_ProductoSinMovimiento.aspx")
                          N.Llena(N.Nombre("txtIDBodega"), "4500").Llena(N.Nombre("txtFechaInicial"), "O1/01/2024").Llena(N.Nombre("txtFechaFinal"), "02/01/2024")
                          N.Clic(N.Nombre("cmdAplicaFiltro"))
                          Assert.Equal("", N.ErrorServidor)
                          Assert.Contains("El formato de la fecha inicial o la fecha son incorrectos", N.Html)
                          ' Lo mismo al cambiar la paginación con la fecha aún mal tecleada.
                          N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
                          Assert.Equal("", N.ErrorServidor)
                          Assert.Contains("El formato de la fecha inicial o la fecha son incorrectos", N.Html)
                      End Sub)
    End Sub

    ' Movimientos del pallet U3T1 por U3USR: ubicado hoy (actual) y creado en 2024 (histórico).
    Private Const Movimientos As String =
        " Insert Into TransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDCompania, IDProducto, IDBodega, Cantidad, IDEstadoCalidad, IDUnidadMedida, CajaXConjunto, UnidadXCaja)" &
        " Values ('U3T1', CURRENT_TIMESTAMP, 'U3USR', 3, 1, 'U3P1', 4500, 6, 'A', 'PZA', 2, 5);" &
        " Insert Into HistTransConjunto (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDCompania, IDProducto, IDBodega, Cantidad, IDEstadoCalidad, IDUnidadMedida, CajaXConjunto, UnidadXCaja)" &
        " Values ('U3T1', '2024-01-01 10:00:00', 'U3USR', 1, 1, 'U3P1', 4500, 6, 'A', 'PZA', 2, 5);"

    ' prod_MovimientoProducto: desde el menú, los movimientos de U3P1 en la bodega 4500: el
    ' actual (ubicación), el histórico (creación), ambos, y el histórico de un día.
    <Fact>
    Public Sub MovimientosDeProducto()
        If EnOtroDominio() Then Return
        ConTarima(Movimientos, Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Movimientos de producto")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Productividad/prod_MovimientoProducto.aspx", N.Pagina)
            N.Llena(N.Nombre("txtIDBodega"), "4500").Llena(N.Nombre("txtIDProducto"), "U3P1").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Producto U3", N.Valor("txtNombreProducto"))
            Assert.Contains("3 Asigna Ubicacion 4500 Bodega U3 U3P1 Producto U3 A Aprobado 2 5 PZA Pieza 6 Registros: 1", N.Texto)
            N.Llena(N.Nombre("ddlTipo"), "Histórico").Evento(N.Nombre("ddlTipo"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("1 Crea Conjunto 4500 Bodega U3 U3P1 Producto U3 A Aprobado 2 5 PZA Pieza 6 Registros: 1", N.Texto)
            N.Llena(N.Nombre("ddlTipo"), "Transacción/Histórico").Evento(N.Nombre("ddlTipo"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Asigna Ubicacion", N.Texto)
            Assert.Contains("Crea Conjunto", N.Texto)
            Assert.Contains("Registros: 2", N.Texto)
            N.Llena(N.Nombre("ddlTipo"), "Histórico").Llena(N.Nombre("txtFecha"), "01/01/2024").Evento(N.Nombre("ddlTipo"))
            Assert.Contains("Crea Conjunto", N.Texto)
            N.Llena(N.Nombre("txtFecha"), "02/01/2024").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.DoesNotContain("Crea Conjunto", N.Texto)
        End Sub)
    End Sub

    ' prod_Conjunto: desde el menú, los pallets de la bodega 4500 muestran U3T1 con su
    ' producto, ubicación, documento, lote y cantidad; filtrados por producto, estado y lote.
    <Fact>
    Public Sub ConjuntosPorProducto()
        If EnOtroDominio() Then Return
        ConTarima("", Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Conjuntos por producto")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Productividad/prod_Conjunto.aspx", N.Pagina)
            N.Llena(N.Nombre("txtIDBodega"), "4500").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Bodega U3", N.Valor("txtNombreBodega"))
            Assert.Contains("U3T1 4500 Bodega U3 U3P1 Producto U3 A 4500 U3-P1-01 U3DI1 1 U3L1 LP1 LF1 2 5 6 PZA 01/01/2030 Registros: 1", N.Texto)
            N.Llena(N.Nombre("txtIDProducto"), "U3P1").Llena(N.Nombre("txtIDEstadoCalidad"), "a").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("Producto U3", N.Valor("txtNombreProducto"))
            Assert.Equal("Aprobado", N.Valor("txtNombreEstadoCalidad"))
            Assert.Contains("U3T1", N.Texto)
            N.Llena(N.Nombre("txtLoteInterno"), "U3X").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.DoesNotContain("U3T1", N.Texto)
            Assert.Contains("Registros: 0", N.Texto)
        End Sub)
    End Sub

    ' La línea 1 de U3DI1 (10 pedidas, 6 recibidas) recibida ayer, con destino U3D.
    Private Shared ReadOnly Recibido As String =
        " Insert Into Destino (IDDestino, IDCompania, Nombre, RazonSocial) Values ('U3D', 1, 'Tienda U3', 'Tienda U3');" &
        " Update DocumentoIngreso Set IDDestino = 'U3D' Where IDDocumentoIngreso = 'U3DI1';" &
        " Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, IDProducto, CantidadPedida, CantidadRecibida) Values ('U3DI1', 1, 1, 'U3P1', 10, 6);" &
        " Insert Into TransDetalleIngreso (FechaHora, IDUsuario, IDTipoTransaccion, IDDetalleIngreso, IDDocumentoIngreso, IDProducto, IDCompania, CantidadPedida, CantidadRecibida)" &
        " Values (" & Dia(-1) & ", 'U3USR', 1, 1, 'U3DI1', 'U3P1', 1, 10, 6);"

    ' Una bodega sin permiso del usuario se rechaza con su mensaje y sin filas.
    <Fact>
    Public Sub ReportesDeBodegaSinPermiso()
        If EnOtroDominio() Then Return
        ConTarima(Movimientos & Recibido, Sub(DB, N)
            For Each Pagina As String In {"prod_MovimientoProducto.aspx", "prod_Conjunto.aspx", "prod_CantidadConjuntoAgrupado.aspx"}
                N.Abre("/LORSANIX/Productividad/" & Pagina)
                N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAplicaFiltro"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("El usuario no tiene permisos para la bodega indicada", N.Html)
                Assert.DoesNotContain("U3P1", N.Texto)
            Next
        End Sub)
    End Sub

    ' prod_CantidadConjuntoAgrupado: desde el menú, el pallet recibido U3T1 (6 piezas, peso y
    ' volumen 1 cada una) agrupado por cada opción muestra su documento, línea, origen, destino o
    ' producto con los totales; recibido fuera del periodo no sale.
    <Fact>
    Public Sub CantidadDeConjuntosAgrupada()
        If EnOtroDominio() Then Return
        ConTarima(Recibido, Sub(DB, N)
            N.DesdeMenu("men_IndexVisualizacion", "Cantidad de conjuntos agrupada")
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Productividad/prod_CantidadConjuntoAgrupado.aspx", N.Pagina)
            N.Llena(N.Nombre("txtIDBodega"), "4500").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("U3DI1 REF-U3 U3O Proveedor U3 U3D Tienda U3 6 6 6 Registros: 1 Total: 6 6 6", N.Texto)
            For Each Opcion As String() In {New String() {"2", "U3DI1 REF-U3 1 U3O Proveedor U3 U3D Tienda U3 U3P1 Producto U3 6 6 6"},
                                            New String() {"3", "U3O Proveedor U3 6 6 6"}, New String() {"4", "U3D Tienda U3 6 6 6"},
                                            New String() {"5", "U3P1 Producto U3 6 6 6"}, New String() {"6", "U3O Proveedor U3 U3P1 Producto U3 6 6 6"},
                                            New String() {"7", "U3D Tienda U3 U3P1 Producto U3 6 6 6"}}
                N.Llena(N.Nombre("rblOpcion"), Opcion(0)).Evento(N.Nombre("rblOpcion"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains(Opcion(1), N.Texto)
            Next
            N.Llena(N.Nombre("txtFechaInicial"), Date.Today.ToString("dd/MM/yyyy")).Llena(N.Nombre("txtFechaFinal"), Date.Today.ToString("dd/MM/yyyy")).Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.DoesNotContain("U3P1", N.Texto)
        End Sub)
    End Sub

    ' prod_CantidadConjuntoAgrupado: un periodo lleva ambas fechas, en orden; cada caso se
    ' rechaza con su mensaje.
    <Fact>
    Public Sub CantidadAgrupadaConPeriodoIncompleto()
        If EnOtroDominio() Then Return
        ConTarima(Recibido, Sub(DB, N) PeriodoRechazado(N, "prod_CantidadConjuntoAgrupado.aspx", "txtFechaInicial", "txtFechaFinal",
                                                        "Falta la fecha final", "La fecha inicial debe ser menor o igual a la fecha final"))
    End Sub
End Class
