Imports System.Text.RegularExpressions
Imports Xunit

' Trabajos de transporte y calendarios: tipos de transporte por andén y por cajón, rutas, sus
' costos y destinos, periodos de cita, fechas no laborables y calendario de compra; cada lista desde
' su línea del menú de catálogos, con búsqueda, orden y paginación, y sus altas, cambios y bajas por
' su página _ABC. Datos propios: claves "R5..." y números 8500-8599; usuario R5USR.
Public Class RutasCalendariosTests
    Inherits PruebaEnSitio

    Private Const UsuarioR5 As String = "R5USR"

    ' Corre una prueba con sus propios datos y usuario: Limpia antes y después, Alta antes.
    Private Shared Sub ConDatos(ByVal Limpia As String, ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(UsuarioR5)
        Try
            If Alta <> "" Then DB.EjecutaQuery(Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario(UsuarioR5)
        End Try
    End Sub

    ' Bodega 8500 con su andén 8500 y los tipos de transporte 8501 a 8511 ("R5 TT 01" a "11").
    Private Const TransportesR5 As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8500, 'Bodega R5', 'Bodega R5');" &
        " Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, CargaPiso) Values (8500, 8500, 1, 1, 1, 1, 'Anden R5', 'SI');"
    Private Const LimpiaTransportesR5 As String = "Delete From Bodega Where IDBodega = 8500; Delete From Anden Where IDBodega = 8500;" &
        " Delete From TipoTransporte Where IDTipoTransporte Between 8500 And 8599; Delete From TipoTransporteAnden Where IDBodega = 8500;" &
        " Delete From TipoTransporteCajon Where IDBodega = 8500"

    Private Shared Function TiposTransporteR5() As String
        Dim Alta As String = TransportesR5
        For i As Integer = 1 To 11
            Alta &= " Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (" & (8500 + i) & ", 1, 'R5 TT " & i.ToString("00") & "');"
        Next
        Return Alta
    End Function

    ' Desde el menú, la lista de tipos de transporte por andén busca la bodega 8500, ordena
    ' por tipo en ambos sentidos y pagina de diez; un tipo se liga al andén por la página _ABC, que
    ' lo muestra después con Aceptar deshabilitado, y se desliga con Borrar.
    <Fact>
    Public Sub TiposTransporteAndenListaAltaYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = TiposTransporteR5()
        For i As Integer = 1 To 11
            Alta &= " Insert Into TipoTransporteAnden (IDTipoTransporte, IDBodega, IDAnden) Values (" & (8500 + i) & ", 8500, 8500);"
        Next
        ConDatos(LimpiaTransportesR5, Alta & " Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (8520, 1, 'R5 TT Nuevo')",
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR5, "Tipos de transporte por andén", "TipoTransporteAnden")
                BuscaOrdenaYPagina(N, "IDBodega", "8500", "IDTipoTransporte", "R5 TT ")

                AltaDesdeLista(N, "IDTipoTransporteAnden_ABC.aspx?IDTipoTransporte=0&IDBodega=0&IDAnden=0",
                    "txtIDTipoTransporte", "8520", "txtIDBodega", "8500", "txtIDAnden", "8500")
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From TipoTransporteAnden Where IDTipoTransporte = 8520 And IDBodega = 8500 And IDAnden = 8500"))

                BorraLiga(DB, N, "TipoTransporteAnden", "IDTipoTransporte", "8520", "IDTipoTransporteAnden_ABC.aspx?IDTipoTransporte=8520&amp;IDBodega=8500&amp;IDAnden=8500",
                    "R5 TT Nuevo", "Select IDAnden From TipoTransporteAnden Where IDTipoTransporte = 8520")
            End Sub)
    End Sub

    ' Un tipo de transporte ya ligado al andén lo rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub TipoTransporteAndenRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaTransportesR5, TiposTransporteR5() & " Insert Into TipoTransporteAnden (IDTipoTransporte, IDBodega, IDAnden) Values (8501, 8500, 8500)",
            Sub(DB)
                RepetidoNoSeAgrega(Navegador.Firmado(UsuarioR5), DB, "IDTipoTransporteAnden_ABC.aspx?IDTipoTransporte=0&IDBodega=0&IDAnden=0",
                    "Select Count(*) From TipoTransporteAnden Where IDBodega = 8500", "1", "txtIDTipoTransporte", "8501", "txtIDBodega", "8500", "txtIDAnden", "8500")
            End Sub)
    End Sub

    ' Desde el menú, la lista de tipos de transporte por cajón busca la bodega 8500, ordena por
    ' tipo en ambos sentidos y pagina de diez (su página de alta y cambio no está en las fuentes).
    <Fact>
    Public Sub TiposTransporteCajonListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        Dim Alta As String = TiposTransporteR5() & " Insert Into AreaCajon (IDBodega, IDAreaCajon, Nombre) Values (8500, 1, 'Area R5');" &
            " Insert Into PasilloCajon (IDBodega, IDAreaCajon, IDPasilloCajon, Nombre) Values (8500, 1, 'R5', 'Pasillo R5');" &
            " Insert Into LadoCajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon) Values (8500, 1, 'R5', 1);" &
            " Insert Into Cajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon, IDEstadoCajon, IDBloqueo) Values (8500, 1, 'R5', 1, 1, 1, 1);"
        For i As Integer = 1 To 11
            Alta &= " Insert Into TipoTransporteCajon (IDTipoTransporte, IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon) Values (" & (8500 + i) & ", 8500, 1, 'R5', 1, 1);"
        Next
        ConDatos(LimpiaTransportesR5 & "; Delete From AreaCajon Where IDBodega = 8500; Delete From PasilloCajon Where IDBodega = 8500;" &
                 " Delete From LadoCajon Where IDBodega = 8500; Delete From Cajon Where IDBodega = 8500", Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR5, "Tipos de transporte por cajón", "TipoTransporteCajon")
                BuscaOrdenaYPagina(N, "IDBodega", "8500", "IDTipoTransporte", "R5 TT ")
                Assert.Contains("Pasillo R5", N.Texto)
            End Sub)
    End Sub

    ' Tipo de ruta 8500 y las rutas 8501 a 8511 ("R5 Ruta 01" a "11").
    Private Shared Function RutasR5() As String
        Dim Alta As String = "Insert Into TipoRuta (IDTipoRuta, Nombre) Values (8500, 'Tipo R5'); Insert Into TipoRuta (IDTipoRuta, Nombre) Values (8501, 'Tipo R5 B');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into Ruta (IDRuta, IDTipoRuta, Nombre) Values (" & (8500 + i) & ", 8500, 'R5 Ruta " & i.ToString("00") & "');"
        Next
        Return Alta
    End Function
    Private Const LimpiaRutasR5 As String = "Delete From TipoRuta Where IDTipoRuta Between 8500 And 8599; Delete From Ruta Where IDRuta Between 8500 And 8599;" &
        " Delete From CostoRuta Where IDCostoRuta Between 8500 And 8599 Or IDRuta Between 8500 And 8599; Delete From RutaDestino Where IDRuta Between 8500 And 8599;" &
        " Delete From Destino Where IDDestino Like 'R5%'"

    ' Desde el menú, la lista de rutas busca por nombre, ordena por nombre en ambos sentidos y
    ' pagina de diez; una ruta se agrega con "Costo de ruta" marcado, que lleva a la alta de su costo
    ' con la ruta ya puesta; luego se cambia y se borra por Ruta_ABC.
    <Fact>
    Public Sub RutasListaAltaConCostoCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaRutasR5, RutasR5(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR5, "Rutas", "Ruta")
                BuscaOrdenaYPagina(N, "Nombre", "R5 Ruta", "Nombre", "R5 Ruta ")

                SigueBoton(N, "cmdAlta")
                Assert.Equal("Catalogos/Ruta_ABC.aspx?IDRuta=0", N.Pagina)
                N.Llena(N.Nombre("chkCostoRuta"), "on").Evento(N.Nombre("chkCostoRuta"))
                LlenaYAcepta(N, New String() {"txtID", "8520", "ddlTipo", "8500", "txtNombre", "R5 Ruta Nueva"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Catalogos/CostoRuta_ABC.aspx?IDCostoRuta=0&_IDRuta=8520", N.Pagina)
                Assert.Equal("R5 Ruta Nueva|8500", DB.ObtienePrimerDato("Select Concat(Nombre, '|', IDTipoRuta) From Ruta Where IDRuta = 8520"))
                Assert.Equal("8520", N.Valor("txtIDRuta"))
                Assert.Equal("R5 Ruta Nueva", N.Valor("txtNombreRuta"))
                LlenaYAcepta(N, New String() {"txtIDCostoRuta", "8520", "txtCosto", "350"})
                Assert.Contains("Información agregada", N.Html)
                Assert.Equal("8520|350", DB.ObtienePrimerDato("Select Concat(IDRuta, '|', Cast(Costo As Int)) From CostoRuta Where IDCostoRuta = 8520"))

                CambiaYBorra(DB, N, "Ruta", "IDRuta", "8520", "Ruta_ABC.aspx?IDRuta=8520", "R5 Ruta Nueva",
                    "Select Concat(Nombre, '|', IDTipoRuta) From Ruta Where IDRuta = 8520", "R5 Ruta Cambiada|8501",
                    "txtNombre", "R5 Ruta Cambiada", "ddlTipo", "8501")
            End Sub)
    End Sub

    ' Una ruta con un número que ya existe la rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub RutaRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaRutasR5, RutasR5(),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR5)
                N.Abre("/LORSANIX/Catalogos/Ruta_ABC.aspx?IDRuta=0")
                Assert.Equal("8512", N.Valor("txtID"))
                RepetidoNoSeAgrega(N, DB, "Ruta_ABC.aspx?IDRuta=0", "Select Nombre From Ruta Where IDRuta = 8501", "R5 Ruta 01",
                    "txtID", "8501", "ddlTipo", "8500", "txtNombre", "R5 Ruta Otra")
            End Sub)
    End Sub

    ' Desde el menú, la lista de costos de ruta busca la ruta 8501, ordena por costo en ambos
    ' sentidos y pagina de diez; un costo se agrega desde Alta, se cambia y se borra por CostoRuta_ABC.
    <Fact>
    Public Sub CostosRutaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = RutasR5()
        For i As Integer = 1 To 11
            Alta &= " Insert Into CostoRuta (IDCostoRuta, IDRuta, Costo, Peso) Values (" & (8500 + i) & ", 8501, " & (100 + i) & ", 99" & i.ToString("00") & ");"
        Next
        ConDatos(LimpiaRutasR5, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR5, "Costos de ruta", "CostoRuta")
                BuscaOrdenaYPagina(N, "IDRuta", "8501", "Peso", "99")

                AltaDesdeLista(N, "CostoRuta_ABC.aspx?IDCostoRuta=0&Url=/LORSANIX/Catalogos/CostoRuta.aspx",
                    "txtIDCostoRuta", "8520", "txtIDRuta", "8502", "txtCosto", "450", "txtPesoInicial", "10", "txtPesoFinal", "20")
                Assert.Equal("8502|450|10|20", DB.ObtienePrimerDato("Select Concat(IDRuta, '|', Cast(Costo As Int), '|', Cast(PesoInicial As Int), '|', Cast(PesoFinal As Int)) From CostoRuta Where IDCostoRuta = 8520"))

                CambiaYBorra(DB, N, "CostoRuta", "IDCostoRuta", "8520", "CostoRuta_ABC.aspx?IDCostoRuta=8520&amp;Url=/LORSANIX/Catalogos/CostoRuta.aspx", "R5 Ruta 02",
                    "Select Concat(Cast(Costo As Int), '|', IDRuta) From CostoRuta Where IDCostoRuta = 8520", "475|8502",
                    "txtCosto", "475")
            End Sub)
    End Sub
    ' Desde el menú, la lista de destinos por ruta busca la ruta 8501, ordena por destino en
    ' ambos sentidos y pagina de diez; un destino se liga a la ruta, se cambia y se borra por
    ' RutaDestino_ABC.
    <Fact>
    Public Sub DestinosPorRutaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = RutasR5()
        For i As Integer = 1 To 12
            Alta &= " Insert Into Destino (IDDestino, Nombre) Values ('R5D" & i.ToString("00") & "', 'Destino R5 " & i.ToString("00") & "');"
            If i <= 11 Then Alta &= " Insert Into RutaDestino (IDRuta, IDDestino, Secuencia) Values (8501, 'R5D" & i.ToString("00") & "', " & i & ");"
        Next
        ConDatos(LimpiaRutasR5, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR5, "Destinos por ruta", "RutaDestino")
                BuscaOrdenaYPagina(N, "IDRuta", "8501", "IDDestino", "R5D")

                AltaDesdeLista(N, "RutaDestino_ABC.aspx?IDRuta=0&IDDestino=0",
                    "txtIDRuta", "8502", "txtIDDestino", "R5D12", "txtSecuencia", "3", "txtKilometros", "120")
                Assert.Equal("3|120", DB.ObtienePrimerDato("Select Concat(Secuencia, '|', Cast(Kilometros As Int)) From RutaDestino Where IDRuta = 8502 And IDDestino = 'R5D12'"))

                CambiaYBorra(DB, N, "RutaDestino", "IDRuta", "8502", "RutaDestino_ABC.aspx?IDRuta=8502&amp;IDDestino=R5D12", "Destino R5 12",
                    "Select Concat(Secuencia, '|', Cast(Kilometros As Int), '|', Cast(ValorComparativo As Int)) From RutaDestino Where IDRuta = 8502 And IDDestino = 'R5D12'", "4|120|7",
                    "txtSecuencia", "4", "txtValorComparativo", "7")
            End Sub)
    End Sub

    ' Un destino ya ligado a la ruta lo rechaza la base de datos y la página lo muestra.
    <Fact>
    Public Sub DestinoPorRutaRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaRutasR5, RutasR5() & " Insert Into Destino (IDDestino, Nombre) Values ('R5D01', 'Destino R5 01');" &
                 " Insert Into RutaDestino (IDRuta, IDDestino, Secuencia) Values (8501, 'R5D01', 1)",
            Sub(DB)
                RepetidoNoSeAgrega(Navegador.Firmado(UsuarioR5), DB, "RutaDestino_ABC.aspx?IDRuta=0&IDDestino=0",
                    "Select Secuencia From RutaDestino Where IDRuta = 8501", "1", "txtIDRuta", "8501", "txtIDDestino", "R5D01", "txtSecuencia", "5")
            End Sub)
    End Sub
    ' Desde el menú, la lista de periodos de cita busca por nombre, ordena por nombre en ambos
    ' sentidos y pagina de diez; un periodo se agrega (su hora de hora, minuto y segundo), se cambia y
    ' se borra por PeriodoCita_ABC.
    <Fact>
    Public Sub PeriodosCitaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= " Insert Into PeriodoCita (IDPeriodoCita, Nombre, Dia, Hora) Values (" & (8500 + i) & ", 'R5 Periodo " & i.ToString("00") & "', 'Lunes', '08:00:00');"
        Next
        ConDatos("Delete From PeriodoCita Where IDPeriodoCita Between 8500 And 8599", Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR5, "Periodos de cita", "PeriodoCita")
                BuscaOrdenaYPagina(N, "Nombre", "R5 Periodo", "Nombre", "R5 Periodo ")

                AltaDesdeLista(N, "PeriodoCita_ABC.aspx?IDPeriodoCita=0",
                    "txtID", "8520", "txtNombre", "R5 Periodo Nuevo", "ddlDia", "Martes", "txtHora", "09", "txtMinuto", "30", "txtSegundo", "00")
                Assert.Equal("R5 Periodo Nuevo|Martes|09:30:00", DB.ObtienePrimerDato("Select Concat(Nombre, '|', Dia, '|', Hora) From PeriodoCita Where IDPeriodoCita = 8520"))

                CambiaYBorra(DB, N, "PeriodoCita", "IDPeriodoCita", "8520", "PeriodoCita_ABC.aspx?IDPeriodoCita=8520", "R5 Periodo Nuevo",
                    "Select Concat(Nombre, '|', Dia, '|', Hora) From PeriodoCita Where IDPeriodoCita = 8520", "R5 Periodo Cambiado|Viernes|10:30:00",
                    "txtNombre", "R5 Periodo Cambiado", "ddlDia", "Viernes", "txtHora", "10")
            End Sub)
    End Sub
    Private Const LimpiaFechasR5 As String = "Delete From FechaNoLaborable Where IDFechaNoLaborable Between 8500 And 8599"

    ' Desde el menú, la lista de fechas no laborables (solo las de la prueba, del 1 al 11 de
    ' enero de 2091) busca por fecha y por número, ordena por fecha en ambos sentidos y pagina de
    ' diez; una fecha se agrega, se cambia y se borra por FechaNoLaborable_ABC.
    <Fact>
    Public Sub FechasNoLaborablesListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = ""
        For i As Integer = 1 To 11
            Alta &= " Insert Into FechaNoLaborable (IDFechaNoLaborable, FechaNoLaborable) Values (" & (8500 + i) & ", '2091-01-" & i.ToString("00") & "');"
        Next
        ConDatos(LimpiaFechasR5, Alta,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR5, "Fechas no laborables", "FechaNoLaborable")
                Busca(N, "FechaNoLaborable", "05/01/2091")
                Assert.Contains("Registros: 1", N.Texto)
                Assert.Contains("8505", N.Texto)
                BuscaOrdenaYPagina(N, "IDFechaNoLaborable", "", "FechaNoLaborable", "85")

                AltaDesdeLista(N, "FechaNoLaborable_ABC.aspx?IDFechaNoLaborable=0",
                    "txtID", "8520", "txtFechaNoLaborable", "25/12/2091")
                Assert.Equal("2091-12-25", DB.ObtienePrimerDato("Select Date_Format(FechaNoLaborable, '%Y-%m-%d') From FechaNoLaborable Where IDFechaNoLaborable = 8520"))

                CambiaYBorra(DB, N, "FechaNoLaborable", "IDFechaNoLaborable", "8520", "FechaNoLaborable_ABC.aspx?IDFechaNoLaborable=8520", "25/12/2091",
                    "Select Date_Format(FechaNoLaborable, '%d/%m/%Y') From FechaNoLaborable Where IDFechaNoLaborable = 8520", "24/12/2091",
                    "txtFechaNoLaborable", "24/12/2091")
            End Sub)
    End Sub

    ' Una fecha mal escrita no se guarda: la página dice que el formato es incorrecto.
    <Fact>
    Public Sub FechaNoLaborableMalEscritaNoSeGuarda()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaFechasR5, "",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR5)
                RepetidoNoSeAgrega(N, DB, "FechaNoLaborable_ABC.aspx?IDFechaNoLaborable=0",
                    "Select Count(*) From FechaNoLaborable Where IDFechaNoLaborable = 8520", "0", "txtID", "8520", "txtFechaNoLaborable", "31/02/2091")
                Assert.Contains("El formato de la fecha no laborable es incorrecto", N.Html)
            End Sub)
    End Sub
    ' Bodega 8500 y divisiones de producto 8501 a 8512 ("R5 Division 01" a "12"); las 11 primeras con
    ' su día de compra (lunes) para la compañía 1.
    Private Shared Function CalendarioR5() As String
        Dim Alta As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (8500, 'Bodega R5', 'Bodega R5');"
        For i As Integer = 1 To 12
            Alta &= " Insert Into DivisionProducto (IDDivisionProducto, Nombre) Values (" & (8500 + i) & ", 'R5 Division " & i.ToString("00") & "');"
            If i <= 11 Then Alta &= " Insert Into CalendarioCompra (IDBodega, IDCompania, IDDivisionProducto, Dia, DiasCalculo, FechaInicio, FechaFin, TipoPromedio, TipoCalculo)" &
                " Values (8500, 1, " & (8500 + i) & ", 'Lunes', 30, '2026-01-01', '2026-01-31', 'Diario', 'Requerido');"
        Next
        Return Alta
    End Function
    Private Const LimpiaCalendarioR5 As String = "Delete From Bodega Where IDBodega = 8500; Delete From CalendarioCompra Where IDBodega = 8500;" &
        " Delete From DivisionProducto Where IDDivisionProducto Between 8500 And 8599"

    ' Desde el menú, el calendario de compras de la compañía busca la bodega 8500, ordena por
    ' división en ambos sentidos y pagina de diez; un día de compra se agrega (la compañía es la de la
    ' sesión), se cambia y se borra por CalendarioCompra_ABC.
    <Fact>
    Public Sub CalendarioCompraListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaCalendarioR5, CalendarioR5(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioR5, "Calendario de compras", "CalendarioCompra")
                BuscaOrdenaYPagina(N, "IDBodega", "8500", "IDDivisionProducto", "R5 Division ")

                AltaDesdeLista(N, "CalendarioCompra_ABC.aspx?IDBodega=0&IDCompania=0&IDDivisionProducto=0&Dia=0",
                    "txtIDBodega", "8500", "txtIDDivisionProducto", "8512", "ddlDia", "Martes", "txtDiasCalculo", "15", "ddlTipoPromedio", "Semanal", "ddlTipoCalculo", "Consumido")
                Assert.Equal("1|15|Semanal|Consumido", DB.ObtienePrimerDato("Select Concat(IDCompania, '|', DiasCalculo, '|', TipoPromedio, '|', TipoCalculo) From CalendarioCompra Where IDBodega = 8500 And IDDivisionProducto = 8512 And Dia = 'Martes'"))

                CambiaYBorra(DB, N, "CalendarioCompra", "IDDivisionProducto", "8512", "CalendarioCompra_ABC.aspx?IDBodega=8500&amp;IDCompania=1&amp;IDDivisionProducto=8512&amp;Dia=Martes", "R5 Division 12",
                    "Select Concat(DiasCalculo, '|', TipoPromedio) From CalendarioCompra Where IDBodega = 8500 And IDDivisionProducto = 8512", "20|Mensual",
                    "txtDiasCalculo", "20", "ddlTipoPromedio", "Mensual")
            End Sub)
    End Sub
    ' El mismo día de compra de la bodega, compañía y división lo rechaza la base de datos y
    ' la página lo muestra.
    <Fact>
    Public Sub CalendarioCompraRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos(LimpiaCalendarioR5, CalendarioR5(),
            Sub(DB)
                RepetidoNoSeAgrega(Navegador.Firmado(UsuarioR5), DB, "CalendarioCompra_ABC.aspx?IDBodega=0&IDCompania=0&IDDivisionProducto=0&Dia=0",
                    "Select Concat(Count(*), '|', Max(DiasCalculo)) From CalendarioCompra Where IDBodega = 8500 And IDDivisionProducto = 8501", "1|30",
                    "txtIDBodega", "8500", "txtIDDivisionProducto", "8501", "ddlDia", "Lunes", "txtDiasCalculo", "10")
            End Sub)
    End Sub
End Class
