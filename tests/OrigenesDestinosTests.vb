Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of origins, destinations and transport: each from its line in the catalogue menu,
' through its list and its _ABC page, on rows of the tests' own (ids R4..., numbers 8400-8499).
Public Class OrigenesDestinosTests
    Inherits PruebaEnSitio

    Private Const UsuarioR4 As String = "R4USR"

    ' Zone 8400 and the destinations (company 1) that the destination pages join: R4D01 to R4D11,
    ' R4E12 to R4E21 (Destino R4 nn) and R4X (Libre R4) with nothing hanging from it.
    Private Shared Function DestinosR4() As String
        Return "Insert Into Zona (IDZona, Nombre) Values (8400, 'Zona R4');" &
            " Insert Into Destino (IDDestino, IDTipoDestino, IDPrioridad, IDZona, IDCompania, DiasCaducidad, Nombre) Values ('R4X', 4, 1, 8400, 1, 0, 'Libre R4');" &
            Filas(Function(i) "Insert Into Destino (IDDestino, IDTipoDestino, IDPrioridad, IDZona, IDCompania, DiasCaducidad, Nombre, RazonSocial)" &
                " Values ('R4" & If(i > 11, "E", "D") & i.ToString("00") & "', 4, 1, 8400, 1, 0, 'Destino R4 " & i.ToString("00") & "', 'Destino R4 SA')", 21)
    End Function
    Private Const LimpiaR4 As String = "Delete From Zona Where IDZona = 8400; Delete From Destino Where IDDestino Like 'R4%';" &
        " Delete From Origen Where IDOrigen Like 'R4%'; Delete From ClienteDestino Where IDClienteDestino Like 'R4%';" &
        " Delete From CadenaDireccionFiscal Where IDDestino Like 'R4%'; Delete From DestinoTipoContenedor Where IDDestino Like 'R4%';" &
        " Delete From ConfiguracionDiasCaducidadDestino Where IDDestino Like 'R4%';" &
        " Delete From UnidadTransporte Where IDUnidadTransporte Between 8400 And 8499; Delete From LineaTransporte Where IDLineaTransporte Between 8400 And 8499;" &
        " Delete From TipoTransporte Where IDTipoTransporte Between 8400 And 8499; Delete From ClaseTipoTransporte Where IDClaseTipoTransporte = 8400;" &
        " Delete From ClaseUnidadTransporte Where IDClaseUnidadTransporte = 8400"

    ' The rows made by Fila(i), i = 1 to Cuantas (eleven unless told).
    Private Shared Function Filas(ByVal Fila As Func(Of Integer, String), Optional ByVal Cuantas As Integer = 11) As String
        Dim Alta As String = ""
        For i As Integer = 1 To Cuantas
            Alta &= Fila(i) & ";"
        Next
        Return Alta
    End Function

    ' Runs a test on its own rows and user: the rows of LimpiaR4 cleaned before and after, Alta before.
    Private Shared Sub ConDatos(ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(LimpiaR4)
        DatosPrueba.CreaUsuario(UsuarioR4)
        Try
            DB.EjecutaQuery(DestinosR4() & Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(LimpiaR4)
            DatosPrueba.BorraUsuario(UsuarioR4)
        End Try
    End Sub


    ' The error message the page shows (its script alert), or "".
    Private Shared Function Aviso(ByVal N As Navegador) As String
        Return Regex.Match(N.Html, "showErrorScript[^<]*").Value
    End Function

    ' From the menu line Texto to the list Lista, searched, sorted both ways and paged by PorPagina
    ' (see ListaYABC.BuscaOrdenaYPagina).
    Private Shared Function ListaBuscaOrdenaYPagina(ByVal Texto As String, ByVal Lista As String, ByVal Campo As String, ByVal Valor As String,
                                                    ByVal Columna As String, ByVal Prefijo As String, Optional ByVal PorPagina As Integer = 10) As Navegador
        Dim N As Navegador = DesdeElMenu(UsuarioR4, Texto, Lista)
        BuscaOrdenaYPagina(N, Campo, Valor, Columna, Prefijo, PorPagina + 1)
        Return N
    End Function




    ' From the menu, the origin list searches R4O, sorts by name both ways and pages by ten;
    ' an origin is added, edited and deleted through Origen_ABC.
    <Fact>
    Public Sub OrigenesListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(Filas(Function(i) "Insert Into Origen (IDOrigen, IDTipoOrigen, IDPrioridad, IDZona, IDCompania, Nombre) Values ('R4O" & i.ToString("00") & "', 1, 1, 8400, 1, 'Origen R4 " & i.ToString("00") & "')"),
            Sub(DB)
                Dim N As Navegador = ListaBuscaOrdenaYPagina("Orígenes", "Origen", "IDOrigen", "R4O", "Nombre", "Origen R4 ")
                AltaDesdeLista(N, "Origen_ABC.aspx?IDOrigen=0", "txtIDOrigen", "R4ONEW", "txtIDTipoOrigen", "1", "txtIDPrioridad", "2", "txtIDZona", "8400",
                    "txtIDCompania", "1", "txtNombre", "Origen R4 Nuevo", "txtRazonSocial", "Origen R4 SA")
                Assert.Equal("Origen R4 Nuevo|2|8400", DB.ObtienePrimerDato("Select Concat(Nombre, '|', IDPrioridad, '|', IDZona) From Origen Where IDOrigen = 'R4ONEW'"))
                CambiaYBorra(DB, N, "Origen", "IDOrigen", "R4ONEW", "Origen_ABC.aspx?IDOrigen=R4ONEW", "Origen R4 Nuevo",
                    "Select Concat(Nombre, '|', IDPrioridad) From Origen Where IDOrigen = 'R4ONEW'", "Origen R4 Cambiado|3", "txtNombre", "Origen R4 Cambiado", "txtIDPrioridad", "3")
            End Sub)
    End Sub

    ' From the menu, the destination list searches R4D, sorts by name and pages; with the
    ' company linked to the TMS (its stand-in listening), a destination is added, edited and deleted
    ' through Destino_ABC.
    <Fact>
    Public Sub DestinosListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Url As New Uri(New TMS.ActualizaBitacora().Url)
        ServicioPrueba.Inicia(Url.GetLeftPart(UriPartial.Authority) & "/LORSANIX/stubs/")
        ConDatos("",
            Sub(DB)
                Dim N As Navegador = ListaBuscaOrdenaYPagina("Destinos", "Destino", "IDDestino", "R4D", "Nombre", "Destino R4 ")
                AltaDesdeLista(N, "Destino_ABC.aspx?IDDestino=0", "txtIDDestino", "R4DNEW", "txtIDTipoDestino", "4", "txtIDPrioridad", "2", "txtIDZona", "8400",
                    "txtIDCompania", "1", "txtNombre", "Destino R4 Nuevo", "txtRazonSocial", "Destino R4 Nuevo SA", "txtDiasCaducidad", "10")
                Assert.Equal("Destino R4 Nuevo|2|10", DB.ObtienePrimerDato("Select Concat(Nombre, '|', IDPrioridad, '|', DiasCaducidad) From Destino Where IDDestino = 'R4DNEW'"))
                CambiaYBorra(DB, N, "Destino", "IDDestino", "R4DNEW", "Destino_ABC.aspx?IDDestino=R4DNEW", "Destino R4 Nuevo",
                    "Select Concat(Nombre, '|', DiasCaducidad) From Destino Where IDDestino = 'R4DNEW'", "Destino R4 Cambiado|20", "txtNombre", "Destino R4 Cambiado", "txtDiasCaducidad", "20")
            End Sub)
    End Sub

    ' A destination added through Destino_ABC with its customer destination and the expiry
    ' days left blank is saved, with the customer destination and no expiry days.
    <Fact>
    Public Sub DestinoConClienteYSinDiasCaducidad()
        If EnOtroDominio() Then Return
        Dim Url As New Uri(New TMS.ActualizaBitacora().Url)
        ServicioPrueba.Inicia(Url.GetLeftPart(UriPartial.Authority) & "/LORSANIX/stubs/")
        Dim DB As New DBNew_Class
        Const Limpia As String = "Delete From Destino Where IDDestino = 'Y4D2701'; Delete From Zona Where IDZona = 2700"
        DB.EjecutaQuery(Limpia & "; Insert Into Zona (IDZona, Nombre) Values (2700, 'Zona Y4')")
        DatosPrueba.CreaUsuario("Y4USR")
        Try
            Dim N As Navegador = Navegador.Firmado("Y4USR")
            N.Abre("/LORSANIX/Catalogos/Destino_ABC.aspx?IDDestino=0")
            N.Acepta("txtIDDestino", "Y4D2701", "txtIDTipoDestino", "4", "txtIDPrioridad", "2", "txtIDZona", "2700", "txtIDCompania", "1",
                "txtNombre", "Destino Y4", "txtRazonSocial", "Destino Y4 SA", "txtClienteDestinoID", "Y4C2701", "txtDiasCaducidad", "")
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
            Assert.Equal("Y4C2701|", DB.ObtienePrimerDato("Select Concat(IDCLienteDestino, '|', Coalesce(DiasCaducidad, '')) From Destino Where IDDestino = 'Y4D2701'"))
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario("Y4USR")
        End Try
    End Sub

    ' From the menu, the customer-destination list searches R4C, sorts by name and pages; a
    ' customer destination is added, edited and deleted through ClienteDestino_ABC.
    <Fact>
    Public Sub ClientesDestinoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(Filas(Function(i) "Insert Into ClienteDestino (IDClienteDestino, IDCompania, IDTipoDestino, IDPrioridad, IDZona, Nombre) Values ('R4C" & i.ToString("00") & "', 1, 4, 1, 8400, 'Cliente R4 " & i.ToString("00") & "')"),
            Sub(DB)
                Dim N As Navegador = ListaBuscaOrdenaYPagina("Clientes destino", "ClienteDestino", "IDClienteDestino", "R4C", "Nombre", "Cliente R4 ")
                AltaDesdeLista(N, "ClienteDestino_ABC.aspx?IDClienteDestino=0", "txtIDClienteDestino", "R4CNEW", "txtIDTipoDestino", "4", "txtIDPrioridad", "2", "txtIDZona", "8400",
                    "txtNombre", "Cliente R4 Nuevo", "txtRazonSocial", "Cliente R4 SA")
                Assert.Equal("Cliente R4 Nuevo|2", DB.ObtienePrimerDato("Select Concat(Nombre, '|', IDPrioridad) From ClienteDestino Where IDClienteDestino = 'R4CNEW'"))
                CambiaYBorra(DB, N, "ClienteDestino", "IDClienteDestino", "R4CNEW", "ClienteDestino_ABC.aspx?IDClienteDestino=R4CNEW", "Cliente R4 Nuevo",
                    "Select Concat(Nombre, '|', IDPrioridad) From ClienteDestino Where IDClienteDestino = 'R4CNEW'", "Cliente R4 Cambiado|3", "txtNombre", "Cliente R4 Cambiado", "txtIDPrioridad", "3")
            End Sub)
    End Sub

    ' From the menu, the chain and tax-address list searches "Destino R4", sorts by
    ' destination and pages (twenty a page); the chain and tax address of destination R4X are added, edited and deleted through
    ' CadenaDireccionFiscal_ABC.
    <Fact>
    Public Sub CadenaDireccionFiscalListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(Filas(Function(i) "Insert Into CadenaDireccionFiscal (IDDestino, IDCadena, IDDireccionFiscal) Values ('R4" & If(i > 11, "E", "D") & i.ToString("00") & "', 'R4X', 'R4X')", 21),
            Sub(DB)
                Dim N As Navegador = ListaBuscaOrdenaYPagina("Cadena y dirección fiscal", "CadenaDireccionFiscal", "NombreDestino", "Destino R4", "IDDestino", "Destino R4 ", 20)
                AltaDesdeLista(N, "CadenaDireccionFiscal_ABC.aspx?IDDestino=0", "txtIDDestino", "R4X", "txtIDCadena", "R4D01", "txtIDDireccionFiscal", "R4D02")
                Assert.Equal("R4D01|R4D02", DB.ObtienePrimerDato("Select Concat(IDCadena, '|', IDDireccionFiscal) From CadenaDireccionFiscal Where IDDestino = 'R4X'"))
                CambiaYBorra(DB, N, "CadenaDireccionFiscal", "IDDestino", "R4X", "CadenaDireccionFiscal_ABC.aspx?IDDestino=R4X", "Libre R4",
                    "Select Concat(IDCadena, '|', IDDireccionFiscal) From CadenaDireccionFiscal Where IDDestino = 'R4X'", "R4D03|R4D02", "txtIDCadena", "R4D03")
            End Sub)
    End Sub

    ' From the menu, the list of container types per destination searches R4D, sorts by
    ' destination and pages; container type 1 of destination R4X is added through
    ' DestinoTipoContenedor_ABC, shown there with its keys fixed (Aceptar disabled) and deleted.
    <Fact>
    Public Sub TiposContenedorPorDestinoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(Filas(Function(i) "Insert Into DestinoTipoContenedor (IDDestino, IDTipoContenedor) Values ('R4D" & i.ToString("00") & "', 1)"),
            Sub(DB)
                Dim N As Navegador = ListaBuscaOrdenaYPagina("Tipos de contenedor por destino", "DestinoTipoContenedor", "IDDestino", "R4D", "IDDestino", "R4D")
                AltaDesdeLista(N, "DestinoTipoContenedor_ABC.aspx?IDDestino=0&IDTipoContenedor=0", "txtIDDestino", "R4X", "txtIDTipoContenedor", "1")
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDTipoContenedor From DestinoTipoContenedor Where IDDestino = 'R4X'"))
                BorraLiga(DB, N, "DestinoTipoContenedor", "IDDestino", "R4X", "DestinoTipoContenedor_ABC.aspx?IDDestino=R4X&amp;IDTipoContenedor=1", "Libre R4",
                    "Select IDTipoContenedor From DestinoTipoContenedor Where IDDestino = 'R4X'")
            End Sub)
    End Sub

    ' From the menu, the list of shelf-life days per destination (DiasCaducidadDestino.aspx)
    ' searches "Destino R4", sorts by days and pages; the days of R4X for exit type 2 are added,
    ' edited and deleted through DiasCaducidadDestino_ABC.
    <Fact>
    Public Sub DiasCaducidadDestinoListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(Filas(Function(i) "Insert Into ConfiguracionDiasCaducidadDestino (IDTipoSalida, IDDestino, DiasCaducidad) Values (1, 'R4D" & i.ToString("00") & "', " & (8400 + i) & ")"),
            Sub(DB)
                Dim N As Navegador = ListaBuscaOrdenaYPagina("Días de caducidad por destino", "DiasCaducidadDestino", "NombreDestino", "Destino R4", "DiasCaducidad", "R4D")
                AltaDesdeLista(N, "DiasCaducidadDestino_ABC.aspx?IDDestino=0&IDTipoSalida=0", "txtIDDestino", "R4X", "txtIDTipoSalida", "2", "txtDiasCaducidad", "30")
                Assert.Equal("30", DB.ObtienePrimerDato("Select DiasCaducidad From ConfiguracionDiasCaducidadDestino Where IDDestino = 'R4X' And IDTipoSalida = 2"))
                CambiaYBorra(DB, N, "DiasCaducidadDestino", "IDDestino", "R4X", "DiasCaducidadDestino_ABC.aspx?IDDestino=R4X&amp;IDTipoSalida=2", "Libre R4",
                    "Select DiasCaducidad From ConfiguracionDiasCaducidadDestino Where IDDestino = 'R4X' And IDTipoSalida = 2", "45", "txtDiasCaducidad", "45")
            End Sub)
    End Sub

    ' From the menu, the carrier list searches "Linea R4", sorts by name and pages; a carrier
    ' is added, edited and deleted through LineaTransporte_ABC.
    <Fact>
    Public Sub LineasTransporteListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos(Filas(Function(i) "Insert Into LineaTransporte (IDLineaTransporte, Nombre) Values (" & (8400 + i) & ", 'Linea R4 " & i.ToString("00") & "')"),
            Sub(DB)
                Dim N As Navegador = ListaBuscaOrdenaYPagina("Líneas de transporte", "LineaTransporte", "Nombre", "Linea R4", "Nombre", "Linea R4 ")
                AltaDesdeLista(N, "LineaTransporte_ABC.aspx?IDLineaTransporte=0", "txtIDLineaTransporte", "8420", "txtNombre", "Linea R4 Nueva", "txtRazonSocial", "Linea R4 SA", "txtRFC", "LRC840101AAA")
                Assert.Equal("Linea R4 Nueva|LRC840101AAA", DB.ObtienePrimerDato("Select Concat(Nombre, '|', RFC) From LineaTransporte Where IDLineaTransporte = 8420"))
                CambiaYBorra(DB, N, "LineaTransporte", "IDLineaTransporte", "8420", "LineaTransporte_ABC.aspx?IDLineaTransporte=8420", "Linea R4 Nueva",
                    "Select Nombre From LineaTransporte Where IDLineaTransporte = 8420", "Linea R4 Cambiada", "txtNombre", "Linea R4 Cambiada")
            End Sub)
    End Sub

    ' From the menu, the transport-type list searches "Tipo R4", sorts by name and pages.
    <Fact>
    Public Sub TiposTransporteLista()
        If EnOtroDominio() Then Return
        ConDatos("Insert Into ClaseTipoTransporte (IDClaseTipoTransporte, Nombre) Values (8400, 'Clase R4');" &
                 Filas(Function(i) "Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre, Peso) Values (" & (8400 + i) & ", 8400, 'Tipo R4 " & i.ToString("00") & "', 1000)"),
            Sub(DB) ListaBuscaOrdenaYPagina("Tipos de transporte", "TipoTransporte", "Nombre", "Tipo R4", "Nombre", "Tipo R4 "))
    End Sub

    ' From the menu, the transport-unit list searches "Unidad R4", sorts by name and pages
    ' (twenty a page);
    ' a unit is added, viewed (Detalle: nothing to save), edited and deleted through UnidadTransporte_ABC.
    <Fact>
    Public Sub UnidadesTransporteListaAltaConsultaCambioYBaja()
        If EnOtroDominio() Then Return
        ConDatos("Insert Into ClaseTipoTransporte (IDClaseTipoTransporte, Nombre) Values (8400, 'Clase R4');" &
                 " Insert Into TipoTransporte (IDTipoTransporte, IDClaseTipoTransporte, Nombre) Values (8400, 8400, 'Tipo R4');" &
                 " Insert Into LineaTransporte (IDLineaTransporte, Nombre) Values (8400, 'Linea R4');" &
                 " Insert Into ClaseUnidadTransporte (IDClaseUnidadTransporte, Nombre) Values (8400, 'Clase unidad R4');" &
                 Filas(Function(i) "Insert Into UnidadTransporte (IDUnidadTransporte, IDTipoTransporte, IDEstadoUnidadTransporte, IDLineaTransporte, IDClaseUnidadTransporte, Nombre, Placas, Refrigerador)" &
                    " Values (" & (8400 + i) & ", 8400, 1, 8400, 8400, 'Unidad R4 " & i.ToString("00") & "', 'R4-" & i & "', 'NO')", 21),
            Sub(DB)
                Dim N As Navegador = ListaBuscaOrdenaYPagina("Unidades de transporte", "UnidadTransporte", "Nombre", "Unidad R4", "Nombre", "Unidad R4 ", 20)
                AltaDesdeLista(N, "UnidadTransporte_ABC.aspx?IDUnidadTransporte=0", "txtIDUnidadTransporte", "8430", "txtNombre", "Unidad R4 Nueva", "txtIDTipoTransporte", "8400",
                    "txtIDEstadoUnidadTransporte", "1", "txtIDLineaTransporte", "8400", "txtIDClaseUnidadTransporte", "8400", "txtPlacas", "R4-20", "ddlRefrigerador", "SI")
                Assert.Equal("Unidad R4 Nueva|R4-20|SI", DB.ObtienePrimerDato("Select Concat(Nombre, '|', Placas, '|', Refrigerador) From UnidadTransporte Where IDUnidadTransporte = 8430"))
                N.Abre("/LORSANIX/Catalogos/UnidadTransporte.aspx")
                Busca(N, "IDUnidadTransporte", "8430")
                SigueLiga(N, "UnidadTransporte_ABC.aspx?IDUnidadTransporte=8430&amp;Detalle=SI")
                Assert.Contains("Unidad R4 Nueva", N.Html)
                Assert.DoesNotMatch("<input[^>]*id=""cmdAceptar""", N.Html)
                CambiaYBorra(DB, N, "UnidadTransporte", "IDUnidadTransporte", "8430", "UnidadTransporte_ABC.aspx?IDUnidadTransporte=8430", "Unidad R4 Nueva",
                    "Select Concat(Nombre, '|', Placas) From UnidadTransporte Where IDUnidadTransporte = 8430", "Unidad R4 Cambiada|R4-21", "txtNombre", "Unidad R4 Cambiada", "txtPlacas", "R4-21")
            End Sub)
    End Sub

    ' Saving a new transport unit with its type, state, line and class boxes empty (as the
    ' page leaves them after an add) asks for them; no unit is added.
    <Fact>
    Public Sub UnidadTransporteSinClavesLasPide()
        If EnOtroDominio() Then Return
        ConDatos("",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR4)
                N.Abre("/LORSANIX/Catalogos/UnidadTransporte_ABC.aspx?IDUnidadTransporte=0")
                N.Llena(N.Nombre("txtIDUnidadTransporte"), "8431").Llena(N.Nombre("txtNombre"), "Unidad R4 Vacia").Clic(N.Nombre("cmdAceptar"))
                Assert.True(N.ErrorServidor = "", N.ErrorServidor)
                Assert.Contains("Capture claves num", N.Html)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UnidadTransporte Where IDUnidadTransporte = 8431"))
            End Sub)
    End Sub

    ' An origin added through Origen_ABC with company 0 (saved without a company) opens again
    ' in its edit page with its data.
    <Fact>
    Public Sub OrigenSinCompaniaSeAbre()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre("J6USR", "Delete From Origen Where IDOrigen = 'J6O01'; Delete From Zona Where IDZona = 4000",
            "Insert Into Zona (IDZona, Nombre) Values (4000, 'Zona J6')",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado("J6USR").Abre("/LORSANIX/Catalogos/Origen_ABC.aspx?IDOrigen=0")
                LlenaYAcepta(N, New String() {"txtIDOrigen", "J6O01", "txtIDTipoOrigen", "1", "txtIDPrioridad", "1", "txtIDZona", "4000", "txtIDCompania", "0", "txtNombre", "Origen J6", "txtRazonSocial", "Origen J6 SA"})
                Assert.Contains("Información agregada", N.Html)
                N.Abre("/LORSANIX/Catalogos/Origen_ABC.aspx?IDOrigen=J6O01")
                Assert.Equal("", Aviso(N))
                Assert.Equal("Origen J6|4000", N.Valor("txtNombre") & "|" & N.Valor("txtIDZona"))
            End Sub)
    End Sub

    ' An origin added with the key of one that exists is refused with the program's message
    ' (the page stays open) and the existing origin keeps its data.
    <Fact>
    Public Sub OrigenConClaveExistenteNoSeAgrega()
        If EnOtroDominio() Then Return
        ConDatos("Insert Into Origen (IDOrigen, IDTipoOrigen, IDPrioridad, IDZona, IDCompania, Nombre) Values ('R4O01', 1, 1, 8400, 1, 'Origen R4 01')",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR4)
                N.Abre("/LORSANIX/Catalogos/Origen_ABC.aspx?IDOrigen=0")
                LlenaYAcepta(N, New String() {"txtIDOrigen", "R4O01", "txtIDTipoOrigen", "2", "txtIDPrioridad", "2", "txtIDZona", "8400", "txtIDCompania", "1", "txtNombre", "Otro origen R4"})
                Assert.Contains("El registro que intenta agregar ya existe en el sistema", Aviso(N))
                Assert.Equal("Catalogos/Origen_ABC.aspx?IDOrigen=0", N.Pagina)
                Assert.Equal("Origen R4 01|1", DB.ObtienePrimerDato("Select Concat(Nombre, '|', IDTipoOrigen) From Origen Where IDOrigen = 'R4O01'"))
            End Sub)
    End Sub

    ' The edit page of a carrier that no longer exists (deleted since the list was shown)
    ' says what is missing, and Aceptar then saves nothing.
    <Fact>
    Public Sub LineaTransporteInexistenteAvisaYNoGuarda()
        If EnOtroDominio() Then Return
        ConDatos("",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioR4)
                N.Abre("/LORSANIX/Catalogos/LineaTransporte_ABC.aspx?IDLineaTransporte=8499")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Falta información en la entidad LineaTransporte para el IDLineaTransporte 8499", Aviso(N))
                LlenaYAcepta(N, New String() {"txtNombre", "Linea R4 Fantasma"})
                Assert.Equal("", DB.ObtienePrimerDato("Select Nombre From LineaTransporte Where IDLineaTransporte = 8499"))
            End Sub)
    End Sub
End Class
