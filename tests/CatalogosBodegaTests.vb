Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of the warehouse layout: docks, dock types, dock locations, warehouses, companies and
' their links, each from its line in the catalogue menu, through its list and its _ABC page.
Public Class CatalogosBodegaTests
    Inherits PruebaEnSitio

    ' The tests sign in as their own user Q5USR (ADMIN's role, password and warehouse-company), so
    ' that a sign-in as ADMIN elsewhere does not close their session; its saved searches go with it.
    Private Const UsuarioQ5 As String = "Q5USR"

    ' Warehouse 7500 and its dock type, the rows the dock pages join.
    Private Const BodegaQ5 As String = "Insert Into Bodega (IDBodega, Nombre, RazonSocial) Values (7500, 'Bodega Q5', 'Bodega Q5');" &
        " Insert Into ClaseTipoAnden (IDClaseTipoAnden, Nombre) Values (7500, 'Clase Q5');" &
        " Insert Into TipoAnden (IDTipoAnden, IDClaseTipoAnden, Nombre) Values (7500, 7500, 'Tipo Q5')"
    Private Const LimpiaBodegaQ5 As String = "Delete From Bodega Where IDBodega = 7500; Delete From Anden Where IDBodega = 7500;" &
        " Delete From Nave Where IDBodega = 7500; Delete From Area Where IDBodega = 7500; Delete From Sector Where IDBodega = 7500;" &
        " Delete From Pasillo Where IDBodega = 7500; Delete From Lado Where IDBodega = 7500; Delete From Ubicacion Where IDBodega = 7500;" &
        " Delete From Volumen Where IDVolumen = 7500; Delete From GrupoUbicacion Where IDGrupoUbicacion = 7500; Delete From UbicacionAnden Where IDBodega = 7500;" &
        " Delete From BodegaCompaniaAnden Where IDBodega = 7500;" &
        " Delete From ClaseTipoAnden Where IDClaseTipoAnden = 7500; Delete From TipoAnden Where IDTipoAnden = 7500"

    ' A dock of warehouse 7500 (type 7500, free, no block) with the given use.
    Private Shared Function AndenQ5(ByVal IDAnden As Integer, ByVal Nombre As String, Optional ByVal IDUsoAnden As Integer = 1) As String
        Return "Insert Into Anden (IDBodega, IDAnden, IDTipoAnden, IDEstadoAnden, IDUsoAnden, IDBloqueo, Nombre, CargaPiso)" &
            " Values (7500, " & IDAnden & ", 7500, 1, " & IDUsoAnden & ", 1, '" & Nombre & "', 'SI');"
    End Function

    ' Locations 7501 to 7512 of warehouse 7500 (one aisle side of building 7500), all of dock use
    ' (3) but 7512, of general storage (1).
    Private Shared Function UbicacionesQ5() As String
        Dim Alta As String = " Insert Into Nave (IDBodega, IDNave, Nombre) Values (7500, 7500, 'Nave Q5'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (7500, 7500, 1, 'Area Q5');" &
            " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (7500, 7500, 1, 1, 'Sector Q5');" &
            " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (7500, 7500, 1, 1, 'P1', 'Pasillo Q5');" &
            " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (7500, 7500, 1, 1, 'P1', 1);" &
            " Insert Into Volumen (IDVolumen, Volumen) Values (7500, 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (7500, 'Grupo Q5');"
        For IDUbicacion As Integer = 7501 To 7512
            Alta &= " Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion, IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad, NombreUbicacion)" &
                " Values (7500, " & IDUbicacion & ", 7500, 1, 1, 'P1', 1, 1, 7500, 7500, " & If(IDUbicacion = 7512, 1, 3) & ", 1, 1, 1, " & (IDUbicacion - 7500) & ", 100, 'Q5-" & IDUbicacion & "');"
        Next
        Return Alta
    End Function

    ' From the menu, the dock list searches warehouse 7500, sorts by name both ways and pages
    ' by ten; a dock is added, edited and deleted through Anden_ABC.
    <Fact>
    Public Sub AndenesListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Docks As String = BodegaQ5 & ";"
        For i As Integer = 1 To 11
            Docks &= AndenQ5(i, "Anden Q5 " & i.ToString("00"))
        Next
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5, Docks,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioQ5, "Andenes", "Anden")
                BuscaOrdenaYPagina(N, "IDBodega", "7500", "Nombre", "Anden Q5 ")

                AltaDesdeLista(N, "Anden_ABC.aspx?IDBodega=0&IDAnden=0", "txtIDBodega", "7500", "txtIDAnden", "20", "txtNombre", "Anden Q5 Nuevo",
                    "txtIDTipoAnden", "7500", "txtIDUsoAnden", "2", "txtPesoMaximo", "1500")
                Assert.Equal("Anden Q5 Nuevo|2|1|1|1500", DB.ObtienePrimerDato("Select Concat(Nombre, '|', IDUsoAnden, '|', IDEstadoAnden, '|', IDBloqueo, '|', Cast(PesoMaximo As Int)) From Anden Where IDBodega = 7500 And IDAnden = 20"))

                CambiaYBorra(DB, N, "Anden", "IDAnden", "20", "Anden_ABC.aspx?IDBodega=7500&amp;IDAnden=20", "Anden Q5 Nuevo",
                    "Select Concat(Nombre, '|', IDEstadoAnden) From Anden Where IDBodega = 7500 And IDAnden = 20", "Anden Q5 Cambiado|3",
                    "txtNombre", "Anden Q5 Cambiado", "txtIDEstadoAnden", "3")
            End Sub)
    End Sub

    ' A dock added with no number takes the next one of its warehouse (Maximo + 1).
    <Fact>
    Public Sub AndenSinNumeroTomaElSiguiente()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5, BodegaQ5 & ";" & AndenQ5(7, "Anden Q5 07"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioQ5)
                N.Abre("/LORSANIX/Catalogos/Anden_ABC.aspx?IDBodega=0&IDAnden=0")
                N.Acepta({"txtIDBodega", "7500", "txtNombre", "Anden Q5 Sin Numero", "txtIDTipoAnden", "7500", "txtIDUsoAnden", "1"})
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Anden Q5 Sin Numero", DB.ObtienePrimerDato("Select Nombre From Anden Where IDBodega = 7500 And IDAnden = 8"))
            End Sub)
    End Sub

    ' A dock number already in the warehouse is refused by the database and shown; the
    ' stored dock keeps its name.
    <Fact>
    Public Sub AndenRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5, BodegaQ5 & ";" & AndenQ5(3, "Anden Q5 03"),
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioQ5, DB, "Anden_ABC.aspx?IDBodega=0&IDAnden=0", "Select Nombre From Anden Where IDBodega = 7500 And IDAnden = 3", "Anden Q5 03",
                    "txtIDBodega", "7500", "txtIDAnden", "3", "txtNombre", "Anden Q5 Otro", "txtIDTipoAnden", "7500", "txtIDUsoAnden", "1")
            End Sub)
    End Sub

    ' A dock's state may change to free or blocked, never to occupied.
    <Fact>
    Public Sub AndenNoPasaAOcupado()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5, BodegaQ5 & ";" & AndenQ5(4, "Anden Q5 04"),
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioQ5)
                N.Abre("/LORSANIX/Catalogos/Anden_ABC.aspx?IDBodega=7500&IDAnden=4")
                N.Llena(N.Nombre("txtIDEstadoAnden"), "2").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("No se puede modificar el estado a ocupado", N.Html)
                Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoAnden From Anden Where IDBodega = 7500 And IDAnden = 4"))
            End Sub)
    End Sub

    ' A receiving dock a truck reception still names is neither deleted nor changed in use.
    <Fact>
    Public Sub AndenEnUsoDeReciboNoSeBorraNiCambiaDeUso()
        If EnOtroDominio() Then Return
        AndenEnUsoNoSeBorraNiCambiaDeUso(1, "Insert Into RecepcionTransporte (IDRecepcionTransporte, IDBodega, IDAnden) Values ('Q5RT', 7500, 5)", "usandose en recibo")
    End Sub

    ' A shipping dock that a shipment in picking (state 3 to 6) still names is neither
    ' deleted nor changed in use.
    <Fact>
    Public Sub AndenEnUsoDeSurtidoNoSeBorraNiCambiaDeUso()
        If EnOtroDominio() Then Return
        AndenEnUsoNoSeBorraNiCambiaDeUso(2, "Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, IDEstadoEmbarque) Values ('Q5EMB', 1, 7500, 5, 4)", "usandose en surtido")
    End Sub

    Private Shared Sub AndenEnUsoNoSeBorraNiCambiaDeUso(ByVal IDUsoAnden As Integer, ByVal Uso As String, ByVal Mensaje As String)
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5 & "; Delete From RecepcionTransporte Where IDRecepcionTransporte = 'Q5RT'; Delete From DetalleEmbarque Where IDEmbarque = 'Q5EMB'",
            BodegaQ5 & ";" & AndenQ5(5, "Anden Q5 05", IDUsoAnden) & Uso,
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioQ5)
                N.Abre("/LORSANIX/Catalogos/Anden_ABC.aspx?IDBodega=7500&IDAnden=5")
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Contains(Mensaje, N.Html)
                N.Abre("/LORSANIX/Catalogos/Anden_ABC.aspx?IDBodega=7500&IDAnden=5")
                N.Llena(N.Nombre("txtIDUsoAnden"), "3").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains(Mensaje, N.Html)
                Assert.Equal(IDUsoAnden.ToString() & "|1", DB.ObtienePrimerDato("Select Concat(IDUsoAnden, '|', Count(*)) From Anden Where IDBodega = 7500 And IDAnden = 5 Group By IDUsoAnden"))
            End Sub)
    End Sub
    ' An entry-and-exit dock that a shipment in picking still names keeps its use when it is
    ' changed to entry only.
    <Fact>
    Public Sub AndenEntradaSalidaEnSurtidoNoPasaAEntrada()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5 & "; Delete From DetalleEmbarque Where IDEmbarque = 'Q5EMB'",
            BodegaQ5 & ";" & AndenQ5(6, "Anden Q5 06", 3) &
            " Insert Into DetalleEmbarque (IDEmbarque, IDDetalleEmbarque, IDBodega, IDAnden, IDEstadoEmbarque) Values ('Q5EMB', 1, 7500, 6, 4)",
            Sub(DB)
                Dim N As Navegador = Navegador.Firmado(UsuarioQ5)
                N.Abre("/LORSANIX/Catalogos/Anden_ABC.aspx?IDBodega=7500&IDAnden=6")
                N.Llena(N.Nombre("txtIDUsoAnden"), "1").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("usandose en surtido", N.Html)
                Assert.Equal("3", DB.ObtienePrimerDato("Select IDUsoAnden From Anden Where IDBodega = 7500 And IDAnden = 6"))
            End Sub)
    End Sub

    ' From the menu, the dock-type list searches its class, sorts by name both ways and pages
    ' by ten. Its add page (TipoAnden_ABC) is not in the sources: the add button goes nowhere.
    <Fact>
    Public Sub TiposDeAndenListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        Dim Tipos As String = "Insert Into ClaseTipoAnden (IDClaseTipoAnden, Nombre) Values (7500, 'Clase Q5');" &
            DatosPrueba.Filas("TipoAnden", "IDTipoAnden, IDClaseTipoAnden, Nombre", 7501, 7511, Function(n) n & ", 7500, 'Tipo Q5 " & (n - 7500).ToString("00") & "'")
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5 & "; Delete From TipoAnden Where IDTipoAnden Between 7500 And 7599", Tipos,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioQ5, "Tipos de andén", "TipoAnden")
                BuscaOrdenaYPagina(N, "IDClaseTipoAnden", "7500", "Nombre", "Tipo Q5 ")
                Assert.Contains("Clase Q5", N.Texto)
                Assert.DoesNotContain("TipoAnden_ABC", N.Html)
            End Sub)
    End Sub
    ' From the menu, the dock-location list searches warehouse 7500, sorts by dock both ways
    ' and pages by ten; a dock-use location is tied to a dock through UbicacionAnden_ABC, opened from
    ' the list (where the link cannot be changed) and deleted.
    <Fact>
    Public Sub UbicacionesDeAndenListaAltaYBaja()
        If EnOtroDominio() Then Return
        Dim Alta As String = BodegaQ5 & ";" & UbicacionesQ5()
        For i As Integer = 1 To 12
            Alta &= AndenQ5(i, "Anden Q5 " & i.ToString("00"))
            If i <= 11 Then Alta &= " Insert Into UbicacionAnden (IDBodega, IDUbicacion, IDAnden) Values (7500, " & (7500 + i) & ", " & i & ");"
        Next
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5, Alta,
            Sub(DB)
                DB.EjecutaQuery("Update Ubicacion Set IDUsoUbicacion = 3 Where IDBodega = 7500 And IDUbicacion = 7512")
                Dim N As Navegador = DesdeElMenu(UsuarioQ5, "Ubicaciones de andén", "UbicacionAnden")
                BuscaOrdenaYPagina(N, "IDBodega", "7500", "IDAnden", "Anden Q5 ")

                AltaDesdeLista(N, "UbicacionAnden_ABC.aspx?IDBodega=0&IDUbicacion=0&IDAnden=0", "txtIDBodega", "7500", "txtIDUbicacion", "7512", "txtIDAnden", "12")
                Dim Liga As String = "Select IDAnden From UbicacionAnden Where IDBodega = 7500 And IDUbicacion = 7512"
                Assert.Equal("12", DB.ObtienePrimerDato(Liga))
                BorraLiga(DB, N, "UbicacionAnden", "IDUbicacion", "7512", "UbicacionAnden_ABC.aspx?IDBodega=7500&amp;IDUbicacion=7512&amp;IDAnden=12", "Anden Q5 12", Liga)
            End Sub)
    End Sub

    ' Only a location of dock use is tied to a dock, and only to one: a storage location and
    ' a location another dock holds are refused.
    <Fact>
    Public Sub UbicacionAjenaOYaTomadaNoSeLigaAlAnden()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5, BodegaQ5 & ";" & UbicacionesQ5() & AndenQ5(1, "Anden Q5 01") & AndenQ5(2, "Anden Q5 02") &
            " Insert Into UbicacionAnden (IDBodega, IDUbicacion, IDAnden) Values (7500, 7501, 1)",
            Sub(DB)
                For Each Caso As String() In {New String() {"7512", "no es de uso anden"}, New String() {"7501", "ya pertenece a otro anden"}}
                    Dim N As Navegador = Navegador.Firmado(UsuarioQ5)
                    N.Abre("/LORSANIX/Catalogos/UbicacionAnden_ABC.aspx?IDBodega=0&IDUbicacion=0&IDAnden=0")
                    N.Llena(N.Nombre("txtIDBodega"), "7500").Llena(N.Nombre("txtIDUbicacion"), Caso(0)).Llena(N.Nombre("txtIDAnden"), "2").Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(Caso(1), N.Html)
                Next
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UbicacionAnden Where IDBodega = 7500 And IDAnden = 2"))
            End Sub)
    End Sub
    ' From the menu, the warehouse list searches by name, sorts by name both ways and pages
    ' by ten; its add button opens Bodega_ABC with the next number (adding stops at the licence:
    ' CatalogosExternosTests.BodegaNuevaSeDetieneEnLaLicencia); a warehouse is edited and deleted.
    <Fact>
    Public Sub BodegasListaCambioYBaja()
        If EnOtroDominio() Then Return
        Dim Bodegas As String = DatosPrueba.Filas("Bodega", "IDBodega, Nombre, RazonSocial", 7501, 7511, Function(n) n & ", 'Bodega Q5 " & (n - 7500).ToString("00") & "', 'Razon Q5'")
        DatosPrueba.Corre(UsuarioQ5, "Delete From Bodega Where IDBodega Between 7500 And 7599", Bodegas,
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioQ5, "Bodegas", "Bodega")
                BuscaOrdenaYPagina(N, "Nombre", "Bodega Q5", "Nombre", "Bodega Q5 ")

                Assert.Equal("", N.Abre(N.Destino("cmdAlta")).ErrorServidor)
                Assert.Equal("Catalogos/Bodega_ABC.aspx?IDBodega=0", N.Pagina)
                Assert.Equal(DB.ObtienePrimerDato("Select Max(IDBodega) + 1 From Bodega"), N.Valor("txtIDBodega"))

                CambiaYBorra(DB, N, "Bodega", "IDBodega", "7505", "Bodega_ABC.aspx?IDBodega=7505", "Bodega Q5 05",
                    "Select Concat(Nombre, '|', RazonSocial, '|', RFC) From Bodega Where IDBodega = 7505", "Bodega Q5 05|Razon Q5 Cambiada|QCI750101AAA",
                    "txtRazonSocial", "Razon Q5 Cambiada", "txtRFC", "QCI750101AAA")
                Assert.Equal("Bodega 1", DB.ObtienePrimerDato("Select Nombre From Bodega Where IDBodega = 1"))
            End Sub)
    End Sub
    ' Companies 7501 to 7511, named Compania Q5 01 to 11.
    Private Shared Function CompaniasQ5() As String
        Return DatosPrueba.Filas("Compania", "IDCompania, Nombre, RazonSocial", 7501, 7511, Function(n) n & ", 'Compania Q5 " & (n - 7500).ToString("00") & "', 'Razon Q5'")
    End Function

    Private Const LimpiaCompaniasQ5 As String = "Delete From Compania Where IDCompania Between 7500 And 7599"

    ' From the menu, the company list searches by name, sorts by name both ways and pages by
    ' ten; a company is added through Compania_ABC (which then proposes the next number), edited and deleted.
    <Fact>
    Public Sub CompaniasListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaCompaniasQ5, CompaniasQ5(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioQ5, "Compañías", "Compania")
                BuscaOrdenaYPagina(N, "Nombre", "Compania Q5", "Nombre", "Compania Q5 ")

                AltaDesdeLista(N, "Compania_ABC.aspx?IDCompania=0", "txtIDCompania", "7520", "txtNombre", "Compania Q5 Nueva", "txtRazonSocial", "Razon Q5 Nueva",
                    "txtDestinatarioWMS", "wms.q5@prueba.local")
                Assert.Equal(DB.ObtienePrimerDato("Select Max(IDCompania) + 1 From Compania"), N.Valor("txtIDCompania"))
                Assert.Equal("Razon Q5 Nueva|wms.q5@prueba.local", DB.ObtienePrimerDato("Select Concat(RazonSocial, '|', DestinatarioWMS) From Compania Where IDCompania = 7520"))

                CambiaYBorra(DB, N, "Compania", "IDCompania", "7520", "Compania_ABC.aspx?IDCompania=7520", "Compania Q5 Nueva",
                    "Select Concat(Nombre, '|', RFC) From Compania Where IDCompania = 7520", "Compania Q5 Cambiada|QCO750101AAA",
                    "txtNombre", "Compania Q5 Cambiada", "txtRFC", "QCO750101AAA")
                Assert.Equal("Compania 1", DB.ObtienePrimerDato("Select Nombre From Compania Where IDCompania = 1"))
            End Sub)
    End Sub

    ' A company number already taken is refused by the database and shown; the stored
    ' company keeps its name.
    <Fact>
    Public Sub CompaniaRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaCompaniasQ5, CompaniasQ5(),
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioQ5, DB, "Compania_ABC.aspx?IDCompania=0", "Select Nombre From Compania Where IDCompania = 7503", "Compania Q5 03",
                    "txtIDCompania", "7503", "txtNombre", "Compania Q5 Otra")
            End Sub)
    End Sub
    ' Warehouse 7500 tied to companies 7501 to 7511; company 7512 is not tied yet.
    Private Shared Function BodegaCompaniasQ5() As String
        Dim Alta As String = BodegaQ5 & ";" & CompaniasQ5() & " Insert Into Compania (IDCompania, Nombre, RazonSocial) Values (7512, 'Compania Q5 12', 'Razon Q5');"
        For i As Integer = 1 To 11
            Alta &= " Insert Into BodegaCompania (IDBodega, IDCompania) Values (7500, " & (7500 + i) & ");"
        Next
        Return Alta
    End Function

    Private Const LimpiaBodegaCompaniasQ5 As String = LimpiaBodegaQ5 & "; " & LimpiaCompaniasQ5 & "; Delete From BodegaCompania Where IDBodega = 7500"

    ' From the menu, the warehouse-company list searches warehouse 7500, sorts by company both
    ' ways and pages by ten; company 7512 is tied to it through BodegaCompania_ABC, then opened from
    ' the list (where the link cannot be changed) and untied.
    <Fact>
    Public Sub BodegasPorCompaniaListaAltaYBaja()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaCompaniasQ5, BodegaCompaniasQ5(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioQ5, "Bodegas por compañía", "BodegaCompania")
                BuscaOrdenaYPagina(N, "IDBodega", "7500", "IDCompania", "Compania Q5 ")

                AltaDesdeLista(N, "BodegaCompania_ABC.aspx?IDBodega=0&IDCompania=0", "txtIDBodega", "7500", "txtIDCompania", "7512")
                Dim Liga As String = "Select IDCompania From BodegaCompania Where IDBodega = 7500 And IDCompania = 7512"
                Assert.Equal("7512", DB.ObtienePrimerDato(Liga))
                BorraLiga(DB, N, "BodegaCompania", "IDCompania", "7512", "BodegaCompania_ABC.aspx?IDBodega=7500&amp;IDCompania=7512", "Compania Q5 12", Liga)
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From BodegaCompania Where IDBodega = 1 And IDCompania = 1"))
            End Sub)
    End Sub

    ' A warehouse already tied to the company is refused by the database and shown.
    <Fact>
    Public Sub BodegaCompaniaRepetidaNoSeAgrega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaCompaniasQ5, BodegaCompaniasQ5(),
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioQ5, DB, "BodegaCompania_ABC.aspx?IDBodega=0&IDCompania=0", "Select Count(*) From BodegaCompania Where IDBodega = 7500 And IDCompania = 7503", "1",
                    "txtIDBodega", "7500", "txtIDCompania", "7503")
            End Sub)
    End Sub
    ' Docks 1 to 12 of warehouse 7500; 1 to 11 given to company 1 (the user's) with their number as
    ' priority.
    Private Shared Function AndenesDeCompaniaQ5() As String
        Dim Alta As String = BodegaQ5 & ";"
        For i As Integer = 1 To 12
            Alta &= AndenQ5(i, "Anden Q5 " & i.ToString("00"))
            If i <= 11 Then Alta &= " Insert Into BodegaCompaniaAnden (IDBodega, IDCompania, IDAnden, Prioridad) Values (7500, 1, " & i & ", " & i & ");"
        Next
        Return Alta
    End Function

    ' From the menu, the list of the docks of the user's company searches warehouse 7500, sorts
    ' by dock both ways and pages by ten; dock 12 is given to the company through
    ' BodegaCompaniaAnden_ABC, its priority changed and the dock taken back.
    <Fact>
    Public Sub AndenesPorBodegaCompaniaListaAltaCambioYBaja()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5, AndenesDeCompaniaQ5(),
            Sub(DB)
                Dim N As Navegador = DesdeElMenu(UsuarioQ5, "Andenes por bodega compañía", "BodegaCompaniaAnden")
                BuscaOrdenaYPagina(N, "IDBodega", "7500", "IDAnden", "Anden Q5 ")

                AltaDesdeLista(N, "BodegaCompaniaAnden_ABC.aspx?IDBodega=0&IDCompania=0&IDAnden=0", "txtIDBodega", "7500", "txtIDAnden", "12", "txtPrioridad", "5")
                Assert.Equal("1", N.Valor("txtIDCompania"))
                Dim Prioridad As String = "Select Prioridad From BodegaCompaniaAnden Where IDBodega = 7500 And IDCompania = 1 And IDAnden = 12"
                Assert.Equal("5", DB.ObtienePrimerDato(Prioridad))

                CambiaYBorra(DB, N, "BodegaCompaniaAnden", "IDAnden", "12", "BodegaCompaniaAnden_ABC.aspx?IDBodega=7500&amp;IDCompania=1&amp;IDAnden=12", "Anden Q5 12",
                    Prioridad, "9", "txtPrioridad", "9")
            End Sub)
    End Sub

    ' A dock the company already has is refused by the database and shown; its priority stays.
    <Fact>
    Public Sub AndenDeCompaniaRepetidoNoSeAgrega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(UsuarioQ5, LimpiaBodegaQ5, AndenesDeCompaniaQ5(),
            Sub(DB)
                RepetidoNoSeAgrega(UsuarioQ5, DB, "BodegaCompaniaAnden_ABC.aspx?IDBodega=0&IDCompania=0&IDAnden=0",
                    "Select Prioridad From BodegaCompaniaAnden Where IDBodega = 7500 And IDCompania = 1 And IDAnden = 3", "3",
                    "txtIDBodega", "7500", "txtIDAnden", "3", "txtPrioridad", "8")
            End Sub)
    End Sub
End Class
