Imports System.Text.RegularExpressions
Imports Xunit

' Trabajos del kardex: genera el kardex de una bodega, consulta el kardex por fecha (kardex,
' ingresos, ajustes, salidas y resumen) y el kardex automático con su resumen; cada uno desde su
' línea del menú de manejo físico. Datos propios: claves "T3..." y números 5300-5399; usuario T3USR.
Public Class KardexTests
    Inherits PruebaEnSitio

    Private Const UsuarioT3 As String = "T3USR"
    Private Const MenuManejoFisico As String = "men_IndexManejoFisico"

    ' Una fecha y hora escrita como la lee la base de datos.
    Private Shared Function FechaSQL(ByVal Fecha As Date) As String
        Return "'" & Fecha.ToString("yyyyMMdd HH:mm:ss") & "'"
    End Function

    ' Un movimiento de T3P1 en la bodega 5300 y la compañía 1: en Tabla (TransConjunto o
    ' HistTransConjunto), del tipo de transacción Tipo, a la hora Fecha, por Cantidad piezas, con su
    ' documento de ingreso o de salida si lo tiene.
    Private Shared Function Movimiento(ByVal Tabla As String, ByVal Tipo As Integer, ByVal Fecha As Date, ByVal Cantidad As Integer,
                                       Optional ByVal Ingreso As String = "NULL", Optional ByVal Salida As String = "NULL") As String
        Return " Insert Into " & Tabla & " (IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega, IDCompania, IDProducto, Cantidad," &
            " IDDocumentoIngreso, IDDocumentoSalida) Values ('T3C1', " & FechaSQL(Fecha) & ", 'T3USR', " & Tipo & ", 5300, 1, 'T3P1', " &
            Cantidad & ", " & Ingreso & ", " & Salida & ");"
    End Function

    ' La bodega 5300 con su kardex por ingreso (tipo de ingreso 5300, transacción 5301, suma), por
    ' ajuste (transacción 5302, resta) y por salida (tipo de salida 5300, transacción 5303, resta); la
    ' bodega 5301 sin ellos; el producto T3P1 de la compañía 1 y sus movimientos en la 5300: entran 20
    ' (TransConjunto), se ajustan 3 y salen 5 (HistTransConjunto).
    Private Shared ReadOnly DatosT3 As String =
        " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (5300, 'T3 Bodega', 'T3 Bodega');" &
        " Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (5301, 'T3 Sin kardex', 'T3 Sin kardex');" &
        " Insert Into TipoProducto (IDTipoProducto, Nombre) Values (5300, 'T3 Tipo'); Insert Into LineaVenta (IDLineaVenta, Nombre) Values (5300, 'T3 Linea');" &
        " Insert Into UnidadProducto (IDUnidadProducto, IDUnidadMedidaIngreso, IDUnidadMedidaSalida, FactorIngresoAlmacen, FactorSalidaAlmacen) Values ('T3U', 'PZA', 'PZA', 1, 1);" &
        " Insert Into DefinicionAlmacenaje (IDDefinicionAlmacenaje, Nombre) Values (5300, 'T3 Definicion'); Insert Into Caducidad (IDCaducidad, DiasReanalisis, DiasCaducidad) Values (5300, 0, 0);" &
        " Insert Into Producto (IDCompania, IDProducto, Nombre, IDTipoProducto, IDLineaVenta, IDUnidadProducto, IDDefinicionAlmacenaje, IDCaducidad, IDUnidadCubicacion)" &
        " Values (1, 'T3P1', 'T3 Producto', 5300, 5300, 'T3U', 5300, 5300, 1);" &
        " Insert Into TipoIngreso (IDTipoIngreso, Nombre) Values (5300, 'T3 Ingreso');" &
        " Insert Into TipoSalida (IDTipoSalida, Nombre) Values (5300, 'T3 Salida');" &
        " Insert Into TipoTransaccion (IDTipoTransaccion, Nombre) Values (5301, 'T3 Entrada');" &
        " Insert Into TipoTransaccion (IDTipoTransaccion, Nombre) Values (5302, 'T3 Merma');" &
        " Insert Into TipoTransaccion (IDTipoTransaccion, Nombre) Values (5303, 'T3 Embarque');" &
        " Insert Into IngresoTransaccion (IDTipoIngreso, IDTipoTransaccion) Values (5300, 5301);" &
        " Insert Into SalidaTransaccion (IDTipoSalida, IDTipoTransaccion) Values (5300, 5303);" &
        " Insert Into CreaKardexIngreso (IDBodega, IDCompania, IDTipoIngreso, IDTipoTransaccion, Tipo) Values (5300, 1, 5300, 5301, '+');" &
        " Insert Into CreaKardexAjuste (IDBodega, IDCompania, IDTipoTransaccion, Tipo) Values (5300, 1, 5302, '-');" &
        " Insert Into CreaKardexSalida (IDBodega, IDCompania, IDTipoSalida, IDTipoTransaccion, Tipo) Values (5300, 1, 5300, 5303, '-');" &
        " Insert Into DocumentoIngreso (IDDocumentoIngreso, IDTipoIngreso) Values ('T3DI1', 5300);" &
        " Insert Into DocumentoSalida (IDDocumentoSalida, IDTipoSalida) Values ('T3DS1', 5300);"

    Private Shared Function MovimientosT3() As String
        Return Movimiento("TransConjunto", 5301, Now.AddHours(-1), 20, Ingreso:="'T3DI1'") &
            Movimiento("HistTransConjunto", 5302, Now.AddMinutes(-50), 3) &
            Movimiento("HistTransConjunto", 5303, Now.AddMinutes(-40), 5, Salida:="'T3DS1'")
    End Function

    Private Const LimpiaT3 As String =
        "Delete From Kardex Where IDBodega Between 5300 And 5399; Delete From KardexIngreso Where IDBodega Between 5300 And 5399;" &
        " Delete From KardexAjuste Where IDBodega Between 5300 And 5399; Delete From KardexSalida Where IDBodega Between 5300 And 5399;" &
        " Delete From FechaKardex Where IDBodega Between 5300 And 5399; Delete From AutoKardex Where IDBodega Between 5300 And 5399;" &
        " Delete From TransConjunto Where IDConjunto Like 'T3%'; Delete From HistTransConjunto Where IDConjunto Like 'T3%';" &
        " Delete From DocumentoIngreso Where IDDocumentoIngreso Like 'T3%'; Delete From DocumentoSalida Where IDDocumentoSalida Like 'T3%';" &
        " Delete From CreaKardexIngreso Where IDBodega Between 5300 And 5399; Delete From CreaKardexAjuste Where IDBodega Between 5300 And 5399;" &
        " Delete From CreaKardexSalida Where IDBodega Between 5300 And 5399;" &
        " Delete From IngresoTransaccion Where IDTipoIngreso = 5300; Delete From SalidaTransaccion Where IDTipoSalida = 5300;" &
        " Delete From TipoTransaccion Where IDTipoTransaccion Between 5300 And 5399; Delete From TipoIngreso Where IDTipoIngreso = 5300;" &
        " Delete From TipoSalida Where IDTipoSalida = 5300; Delete From Producto Where IDProducto Like 'T3%';" &
        " Delete From TipoProducto Where IDTipoProducto = 5300; Delete From LineaVenta Where IDLineaVenta = 5300; Delete From UnidadProducto Where IDUnidadProducto = 'T3U';" &
        " Delete From DefinicionAlmacenaje Where IDDefinicionAlmacenaje = 5300; Delete From Caducidad Where IDCaducidad = 5300;" &
        " Delete From Bodega Where IDBodega Between 5300 And 5399; Delete From VistaReporte Where IDUsuario = 'T3USR'"

    ' Desde el menú de manejo físico, la página que genera el kardex: la bodega Bodega, sus periodos
    ' (Periodos) y Aceptar; muestra el mensaje Esperado.
    Private Shared Function GeneraKardex(ByVal Bodega As String, Optional ByVal Esperado As String = "Kardex generado con exito") As Navegador
        Dim N As Navegador = DesdeElMenu(UsuarioT3, "Genera kardex", "Kardex/kar_GeneraKardex", MenuManejoFisico)
        N.Llena(N.Nombre("txtIDBodega"), Bodega).Clic(N.Nombre("cmdPeriodos"))
        N.Clic(N.Nombre("cmdAceptar"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal(Esperado, Mensaje(N))
        Return N
    End Function

    ' El mensaje que muestra la página (Common_Class.DisplayMsg o DisplayError), o "".
    Private Shared Function Mensaje(ByVal N As Navegador) As String
        Return Regex.Match(N.Html, "showErrorScript\('[^']*', '([^']*)'\)").Groups(1).Value
    End Function

    ' El saldo inicial y final de T3P1 en el kardex de la bodega 5300 que empieza en Inicio.
    Private Shared Function Saldo(ByVal DB As DBNew_Class, ByVal Inicio As String) As String
        Return DB.ObtienePrimerDato("Select Concat(InventarioInicial, '|', InventarioFinal) From Kardex Where IDBodega = 5300 And IDCompania = 1" &
            " And IDProducto = 'T3P1' And FechaInicial = '" & Inicio & "'")
    End Function

    ' Desde el menú, la bodega 5300 sin kardex propone el último año; Aceptar genera su kardex:
    ' T3P1 abre en 0 y cierra en 12 (entran 20, se ajustan 3, salen 5), con un renglón por ingreso,
    ' ajuste y salida, y el periodo queda en FechaKardex.
    <Fact>
    Public Sub GeneraKardexDeUnaBodega()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & MovimientosT3(),
            Sub(DB)
                Dim N As Navegador = GeneraKardex("5300")
                Assert.Equal(Now.AddYears(-1).ToString("dd/MM/yyyy"), N.Valor("txtFechaInicial"))
                Assert.Equal(Now.ToString("dd/MM/yyyy"), N.Valor("txtFechaFinal"))
                Assert.Equal("T3 Bodega", N.Valor("txtNombreBodega"))
                Assert.NotEqual("", N.Valor("txtHoraFin"))

                Dim Inicio As String = DB.ObtienePrimerDato("Select FechaInicial From FechaKardex Where IDBodega = 5300 And IDCompania = 1")
                Assert.Equal("0|12", Saldo(DB, CDate(Inicio).ToString("yyyy-MM-dd HH:mm:ss")))
                Assert.Equal("20", DB.ObtienePrimerDato("Select Cantidad From KardexIngreso Where IDBodega = 5300 And IDProducto = 'T3P1' And IDTipoIngreso = 5300 And IDTipoTransaccion = 5301"))
                Assert.Equal("3", DB.ObtienePrimerDato("Select Cantidad From KardexAjuste Where IDBodega = 5300 And IDProducto = 'T3P1' And IDTipoTransaccion = 5302"))
                Assert.Equal("5", DB.ObtienePrimerDato("Select Cantidad From KardexSalida Where IDBodega = 5300 And IDProducto = 'T3P1' And IDTipoSalida = 5300 And IDTipoTransaccion = 5303"))
            End Sub)
    End Sub

    ' Con un periodo ya generado, Periodos propone su fin como nuevo inicio; el siguiente
    ' kardex empieza donde acabó el anterior, abre T3P1 con su cierre (12), no vuelve a contar los
    ' movimientos ya cerrados y suma sólo la entrada nueva (4): cierra en 16; FechaKardex guarda sólo el
    ' periodo nuevo.
    <Fact>
    Public Sub KardexSiguienteEmpiezaDondeAcaboElAnterior()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & MovimientosT3(),
            Sub(DB)
                GeneraKardex("5300")
                Dim Fin As Date = CDate(DB.ObtienePrimerDato("Select FechaFinal From FechaKardex Where IDBodega = 5300 And IDCompania = 1"))
                DB.EjecutaQuery(Movimiento("TransConjunto", 5301, Fin, 4, Ingreso:="'T3DI1'"))

                Dim N As Navegador = GeneraKardex("5300")
                Assert.Equal(Fin.ToString("dd/MM/yyyy"), N.Valor("txtFechaInicial"))
                Assert.Equal(Fin.ToString("HH:mm:ss"), N.Valor("txtHoraInicial"))
                Dim Inicio As String = Fin.ToString("yyyy-MM-dd HH:mm:ss")

                Assert.Equal("12|16", Saldo(DB, Inicio))
                Assert.Equal("4", DB.ObtienePrimerDato("Select Cantidad From KardexIngreso Where IDBodega = 5300 And IDProducto = 'T3P1' And FechaInicial = '" & Inicio & "'"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From KardexAjuste Where IDBodega = 5300 And FechaInicial = '" & Inicio & "'"))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From FechaKardex Where IDBodega = 5300"))
                Assert.Equal(Inicio, CDate(DB.ObtienePrimerDato("Select FechaInicial From FechaKardex Where IDBodega = 5300")).ToString("yyyy-MM-dd HH:mm:ss"))
            End Sub)
    End Sub

    ' Sin bodega, Periodos y Aceptar piden la bodega en vez de fallar.
    <Fact>
    Public Sub GeneraKardexSinBodegaPideLaBodega()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, "", Sub(DB) GeneraKardex("", "Seleccione una bodega"))
    End Sub

    ' Una bodega sin kardex por ingreso configurado no se genera: la página muestra qué falta y
    ' no escribe ningún renglón de kardex ni periodo.
    <Fact>
    Public Sub BodegaSinConfiguracionNoGeneraKardex()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3,
            Sub(DB)
                GeneraKardex("5301", "Falta información en la entidad CreaKardexIngreso para el IDBodega 5301 IDCompania 1")
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Kardex Where IDBodega = 5301"))
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From FechaKardex Where IDBodega = 5301"))
            End Sub)
    End Sub
    ' Dos salidas del mismo tipo (5 y 3) se acumulan en un renglón de 8, y T3P1 cierra en 9
    ' (entran 20, se ajustan 3, salen 8).
    <Fact>
    Public Sub DosSalidasDelMismoTipoSeSuman()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & MovimientosT3() & Movimiento("HistTransConjunto", 5303, Now.AddMinutes(-30), 3, Salida:="'T3DS1'"),
            Sub(DB)
                GeneraKardex("5300")
                Dim Inicio As String = DB.ObtienePrimerDato("Select FechaInicial From FechaKardex Where IDBodega = 5300 And IDCompania = 1")
                Assert.Equal("0|9", Saldo(DB, CDate(Inicio).ToString("yyyy-MM-dd HH:mm:ss")))
                Assert.Equal("8", DB.ObtienePrimerDato("Select Cantidad From KardexSalida Where IDBodega = 5300 And IDProducto = 'T3P1' And IDTipoSalida = 5300 And IDTipoTransaccion = 5303"))
            End Sub)
    End Sub
    ' Un cierre anterior con fracción (12.5) abre el siguiente kardex sin redondear: con la
    ' entrada nueva de 4, T3P1 cierra en 16.5.
    <Fact>
    Public Sub KardexSiguienteAbreConElCierreFraccionario()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & MovimientosT3(),
            Sub(DB)
                GeneraKardex("5300")
                DB.EjecutaQuery("Update Kardex Set InventarioFinal = 12.5 Where IDBodega = 5300 And IDCompania = 1 And IDProducto = 'T3P1'")
                Dim Fin As Date = CDate(DB.ObtienePrimerDato("Select FechaFinal From FechaKardex Where IDBodega = 5300 And IDCompania = 1"))
                DB.EjecutaQuery(Movimiento("TransConjunto", 5301, Fin, 4, Ingreso:="'T3DI1'"))
                GeneraKardex("5300")
                Assert.Equal("12.5|16.5", Saldo(DB, Fin.ToString("yyyy-MM-dd HH:mm:ss")))
            End Sub)
    End Sub
    ' Un periodo de kardex automático de T3P1 en la bodega 5300 y la compañía 1, el 15/01/2026 de la
    ' hora Inicio a la hora Fin, con sus columnas Columnas y valores Valores (los demás sin dato).
    Private Shared Function AutoKardexT3(ByVal Inicio As Integer, ByVal Fin As Integer, ByVal Columnas As String, ByVal Valores As String) As String
        Return " Insert Into AutoKardex (IDCompania, IDBodega, FechaInicial, FechaFinal, IDProducto, " & Columnas & ") Values (1, 5300, '20260115 " &
            Inicio.ToString("00") & ":00:00', '20260115 " & Fin.ToString("00") & ":00:00', 'T3P1', " & Valores & ");"
    End Function

    ' Dos periodos del kardex automático de T3P1 el 15/01/2026: de 0 a 6 horas abre en 10, entran 5,
    ' salen 2 y cierra en 13; de 6 a 12 abre en 13, entran 4, se ajusta 1 de merma y cierra en 16.
    Private Shared ReadOnly AutoKardexDatosT3 As String =
        AutoKardexT3(0, 6, "InventarioInicial, Entrada, EntradaNac, Salidas, SalidasGral, AjusteMenosMerma, InventarioFinal, InventarioAsignado, InventarioDisponible", "10, 5, 5, 2, 2, 0, 13, 1, 12") &
        AutoKardexT3(6, 12, "InventarioInicial, Entrada, EntradaNac, Salidas, SalidasGral, AjusteMenosMerma, InventarioFinal, InventarioAsignado, InventarioDisponible", "13, 4, 4, 0, 0, 1, 16, 0, 16")

    ' Desde el menú de manejo físico, la página de fechas Texto (Pagina) con la bodega 5300 y la fecha
    ' Fecha: Aplica filtro.
    Private Shared Function FechasDeKardex(ByVal Texto As String, ByVal Pagina As String, ByVal Fecha As String) As Navegador
        Dim N As Navegador = DesdeElMenu(UsuarioT3, Texto, "Kardex/" & Pagina, MenuManejoFisico)
        N.Llena(N.Nombre("txtIDBodega"), "5300").Llena(N.Nombre("txtFechaKardex"), Fecha).Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal("T3 Bodega", N.Valor("txtNombreBodega"))
        Return N
    End Function

    ' Abre la dirección del botón Boton (su location.href o su window.open) y revisa que no falle.
    Private Shared Sub SigueA(ByVal N As Navegador, ByVal Url As String)
        N.Abre(Url)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' Desde el menú, la consulta de kardex de la bodega 5300 del día de hoy lista el periodo
    ' generado; su liga abre el kardex (T3P1 abre en 0 y cierra en 12, también buscando T3P), y de ahí
    ' sus ingresos (20 de T3 Entrada, +), ajustes (3 de T3 Merma, -) y salidas (5 de T3 Embarque, -);
    ' Resumen abre las fechas del kardex automático de la bodega.
    <Fact>
    Public Sub ConsultaKardexPorFecha()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & MovimientosT3() & AutoKardexDatosT3,
            Sub(DB)
                GeneraKardex("5300")
                Dim Inicio As Date = CDate(DB.ObtienePrimerDato("Select FechaInicial From FechaKardex Where IDBodega = 5300 And IDCompania = 1"))
                Dim N As Navegador = FechasDeKardex("Consulta kardex", "kar_FechaKardex", Now.ToString("dd/MM/yyyy"))
                Assert.Contains(Inicio.ToString("dd/MM/yyyy HH:mm:ss"), N.Texto)
                Dim Resumen As String = N.Ventana("Button3", "txtFechaKardex", "15/01/2026")

                N.Sigue("kar_Kardex.aspx?")
                Assert.Equal("Kardex/kar_Kardex.aspx", N.Pagina.Split("?"c)(0))
                Assert.Contains("T3P1 T3 Producto 0 12 0 0 0", N.Texto)
                Busca(N, "IDProducto", "T3P")
                Assert.Contains("T3P1 T3 Producto 0 12", N.Texto)
                Assert.Contains("Registros: 1", N.Texto)

                For Each Movimiento As String() In {New String() {"cmdIngreso", "T3P1 T3 Producto 5300 T3 Ingreso 5301 T3 Entrada 20 +"},
                                                    New String() {"cmdAjuste", "T3P1 T3 Producto 5302 T3 Merma 3 -"},
                                                    New String() {"cmdSalida", "T3P1 T3 Producto 5300 T3 Salida 5303 T3 Embarque 5 -"}}
                    Dim Kardex As String = N.Pagina
                    SigueA(N, N.Destino(Movimiento(0)))
                    Assert.True(N.Texto.Contains(Movimiento(1)), Mensaje(N) & N.Texto)
                    Assert.Equal("T3 Bodega", N.Valor("txtNombreBodega"))
                    SigueA(N, N.Destino("cmdRegresar"))
                    Assert.Equal(Kardex, N.Pagina)
                Next

                SigueA(N, Resumen)
                Assert.Equal("T3 Bodega", N.Valor("txtNombreBodega"))
                N.Clic(N.Nombre("cmdAplicaFechaFin"))
                Assert.Contains("<option value=""15/1/2026 0:0:0"">", N.Html)
                Assert.Contains("<option value=""15/1/2026 12:0:0"">", N.Html)
                Assert.DoesNotMatch("<input[^>]*id=""cmdAplicaFiltro""[^>]*disabled", N.Html)
            End Sub)
    End Sub

    ' Un día sin kardex generado no lista ningún periodo, y en el resumen un día sin kardex
    ' automático no ofrece fechas ni deja aplicar el filtro.
    <Fact>
    Public Sub DiaSinKardexNoListaPeriodos()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & MovimientosT3() & AutoKardexDatosT3,
            Sub(DB)
                GeneraKardex("5300")
                Dim N As Navegador = FechasDeKardex("Consulta kardex", "kar_FechaKardex", Now.AddDays(-2).ToString("dd/MM/yyyy"))
                Assert.DoesNotContain("kar_Kardex.aspx?", N.Html)

                SigueA(N, N.Ventana("Button3", "txtFechaKardex", "16/01/2026"))
                N.Clic(N.Nombre("cmdAplicaFechaFin"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.DoesNotContain("<option", N.Html)
                Assert.Matches("<input[^>]*id=""cmdAplicaFiltro""[^>]*disabled", N.Html)
            End Sub)
    End Sub
    ' Desde el menú, el kardex automático de la bodega 5300 del día Fecha.
    Private Shared Function KardexAutomatico(ByVal Fecha As String) As Navegador
        Return FechasDeKardex("Kardex automático", "kar_FechaAutoKardex", Fecha)
    End Function

    ' El resumen del kardex automático de la bodega 5300 del 15/01/2026 (la página de fechas Pagina de
    ' la que parte, su Resumen): Aplica fechas y Aplica filtro de la hora Inicio a la hora Fin.
    Private Shared Function ResumenAutoKardex(ByVal N As Navegador, ByVal Inicio As Integer, ByVal Fin As Integer) As Navegador
        SigueA(N, N.Ventana("Button3", "txtFechaKardex", "15/01/2026"))
        N.Clic(N.Nombre("cmdAplicaFechaFin"))
        SigueA(N, N.Ventana("cmdAplicaFiltro", "ddlFechaInicial", "15/1/2026 " & Inicio & ":0:0", "ddlFechaFinal", "15/1/2026 " & Fin & ":0:0"))
        Assert.Equal("Kardex/kar_SumAutoKardex.aspx", N.Pagina.Split("?"c)(0))
        Return N
    End Function

    ' Desde el menú, el kardex automático de la bodega 5300 del 15/01/2026 lista sus dos
    ' periodos, ordenados por fecha final en ambos sentidos; la liga del primero muestra T3P1 (abre en
    ' 10, entran 5, salen 2, cierra en 13); el resumen de 0 a 12 horas abre con el inicio del primero
    ' (10), suma entradas (9), salidas (2) y merma (1) y cierra con el final del segundo (16).
    <Fact>
    Public Sub KardexAutomaticoYResumen()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & AutoKardexDatosT3,
            Sub(DB)
                Dim N As Navegador = KardexAutomatico("15/01/2026")
                Assert.Contains("15/01/2026 00:00:00 15/01/2026 06:00:00 15/01/2026 06:00:00 15/01/2026 12:00:00", N.Texto)
                N.Ordena("FechaFinal", "00:00:00", "12:00:00")

                ResumenAutoKardex(N, 0, 12)
                Assert.Contains("T3P1 T3 Producto 10 9 9 2 2 1 16 0 16", N.Texto)
                Assert.Contains("Registros: 1", N.Texto)

                N = KardexAutomatico("15/01/2026")
                N.Sigue("FechaInicial=15%2f01%2f2026+00%3a00%3a00")
                Assert.Equal("Kardex/kar_AutoKardex.aspx", N.Pagina.Split("?"c)(0))
                Assert.Contains("T3P1 T3 Producto 10 5 2 0 13 1 12", N.Texto)
                Assert.Contains("Registros: 1", N.Texto)
            End Sub)
    End Sub

    ' El resumen deja ver sólo las columnas que el usuario marcó visibles y sólo los productos
    ' con algo en alguna de ellas: con SalidasGral visible y InventarioAsignado oculto, de 0 a 12 horas
    ' T3P1 sale (salieron 2) sin la columna oculta; de 6 a 12 horas, sin salidas, no sale.
    <Fact>
    Public Sub ResumenSoloConColumnasVisiblesDelUsuario()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & AutoKardexDatosT3 &
                 " Insert Into VistaReporte (IDUsuario, NombreReporte, Posicion, NombreColumna, Visible) Values" &
                 " ('T3USR', '/LORSANIX/Kardex/kar_SumAutoKardex.aspx', 20, 'SalidasGral', 'SI')," &
                 " ('T3USR', '/LORSANIX/Kardex/kar_SumAutoKardex.aspx', 57, 'InventarioAsignado', 'NO')",
            Sub(DB)
                Dim N As Navegador = ResumenAutoKardex(KardexAutomatico("15/01/2026"), 0, 12)
                Assert.Contains("T3P1 T3 Producto 10 9 9 2 2 1 16 16", N.Texto)
                Assert.DoesNotContain("InventarioAsignado", N.Texto)

                N = ResumenAutoKardex(KardexAutomatico("15/01/2026"), 6, 12)
                Assert.DoesNotContain("T3P1", N.Texto)
            End Sub)
    End Sub

    ' Un día sin kardex automático no lista ningún periodo.
    <Fact>
    Public Sub DiaSinKardexAutomaticoNoListaPeriodos()
        If EnOtroDominio() Then Return
        ConDatos(UsuarioT3, LimpiaT3, DatosT3 & AutoKardexDatosT3,
            Sub(DB)
                Assert.DoesNotContain("kar_AutoKardex.aspx?", KardexAutomatico("16/01/2026").Html)
            End Sub)
    End Sub
End Class
