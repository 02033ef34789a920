Imports System.Text.RegularExpressions
Imports Xunit

' Jobs of the warehouse layout (buildings, areas, sectors, aisles and their sides) and of the
' yard bays and equipment per warehouse-company: each list reached from its area menu, listed,
' searched, sorted and paged, and its rows added, changed and deleted through the _ABC page.
' Rows of their own under warehouse 1 and company 1: ids 7600-7699 and "Q6...".
Public Class CatalogosNaveTests
    Inherits PruebaEnSitio

    ' The tests sign in as their own user (DatosPrueba.CreaUsuario), whose session no sign-in of ADMIN
    ' closes; DatosPrueba.Corre writes it with a test's rows and removes both.
    Private Const Usuario As String = "Q6ADMIN"

    ' The list page reached from the area menu Menu by its link Texto, as its users reach it.
    Private Shared Function DesdeMenu(ByVal Menu As String, ByVal Texto As String) As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario).DesdeMenu(Menu, Texto)
        Assert.True(N.ErrorServidor = "" AndAlso N.Texto.Contains("Registros:"), Texto & " " & N.ErrorServidor)
        Return N
    End Function

    ' Search, sort and page of a list page that shows more than ten rows of the test: the search on
    ' Campo = Valor leaves Quedan rows; sorting twice on Columna puts Ultimo before Primero; with
    ' paging on, the first page shows ten and the pager leads to the rest.
    Private Shared Sub ListaPaginaBuscaYOrdena(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Quedan As Integer,
                                               ByVal Columna As String, ByVal Primero As String, ByVal Ultimo As String)
        N.Busca(Campo, Valor)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Registros: " & Quedan, N.Texto)
        N.Ordena(Columna, Primero, Ultimo)
        N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Registros: 10", N.Texto)
        Assert.Equal("", N.LigaDelGrid(">").ErrorServidor)
        Assert.DoesNotContain("Registros: 10", N.Texto)
        ' Paging off again (the page keeps the choice for the user's next visit).
        N.Llena(N.Nombre("chkPaginacion"), "").Evento(N.Nombre("chkPaginacion"))
    End Sub

    ' The list Lista shows the Modificar link to Edita; the link is followed.
    Private Shared Sub SigueModificar(ByVal N As Navegador, ByVal Lista As String, ByVal Edita As String)
        N.Abre("/LORSANIX/Catalogos/" & Lista & ".aspx")
        Assert.Contains(Edita.Replace("&", "&amp;"), N.Html)
        N.Abre(Edita)
        Assert.Equal("", N.ErrorServidor)
    End Sub

    Private Shared Function Cuenta(ByVal Sql As String) As String
        Return New DBNew_Class().ObtienePrimerDato("Select Count(*) " & Sql)
    End Function

    ' The yard chain of the test: area 7600, aisle Q6P, side 1 and bays 1 to 12.
    Private Const PatioQ6 As String = "Insert Into AreaCajon (IDBodega, IDAreaCajon, Nombre) Values (1, 7600, 'Area Q6');" &
        " Insert Into PasilloCajon (IDBodega, IDAreaCajon, IDPasilloCajon, Nombre) Values (1, 7600, 'Q6P', 'Pasillo Q6');" &
        " Insert Into LadoCajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon) Values (1, 7600, 'Q6P', 1)"
    Private Const LimpiaPatioQ6 As String = "Delete From BodegaCompaniaCajon Where IDAreaCajon = 7600; Delete From Cajon Where IDAreaCajon = 7600;" &
        " Delete From LadoCajon Where IDAreaCajon = 7600; Delete From PasilloCajon Where IDAreaCajon = 7600; Delete From AreaCajon Where IDAreaCajon = 7600"

    ' Yard bays of warehouse 1 for company 1, from the catalogue menu: listed, paged,
    ' searched and sorted; bay 12 added through Alta, its priority changed and then deleted.
    <Fact>
    Public Sub CajonesPorBodegaCompaniaSeListanAgreganModificanYBorran()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaPatioQ6, PatioQ6,
            Sub(DB)
                For Cajon As Integer = 1 To 12
                    DB.EjecutaQuery("Insert Into Cajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon) Values (1, 7600, 'Q6P', 1, " & Cajon & ")")
                    If Cajon < 12 Then DB.EjecutaQuery("Insert Into BodegaCompaniaCajon (IDBodega, IDCompania, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon, Prioridad) Values (1, 1, 7600, 'Q6P', 1, " & Cajon & ", " & Cajon & ")")
                Next
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Cajones por bodega y compañía")
                ListaPaginaBuscaYOrdena(N, "IDAreaCajon", "7600", 11, "IDCajon", "IDCajon=1""", "IDCajon=11""")

                N.Abre(N.Destino("cmdAlta"))
                Assert.Equal("Compania 1", N.Valor("txtNombreCompania"))
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAreaCajon"), "7600").Llena(N.Nombre("txtIDPasilloCajon"), "Q6P")
                N.Llena(N.Nombre("txtIDLadoCajon"), "1").Llena(N.Nombre("txtIDCajon"), "12").Llena(N.Nombre("txtPrioridad"), "5").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Información agregada", N.Html)
                Assert.Equal("5", DB.ObtienePrimerDato("Select Prioridad From BodegaCompaniaCajon Where IDCompania = 1 And IDAreaCajon = 7600 And IDCajon = 12"))

                Dim Edita As String = "BodegaCompaniaCajon_ABC.aspx?IDBodega=1&IDCompania=1&IDAreaCajon=7600&IDPasilloCajon=Q6P&IDLadoCajon=1&IDCajon=12"
                SigueModificar(N, "BodegaCompaniaCajon", Edita)
                Assert.Equal("5", N.Valor("txtPrioridad"))
                N.Llena(N.Nombre("txtPrioridad"), "7").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Catalogos/BodegaCompaniaCajon.aspx", N.Pagina)
                Assert.Equal("7", DB.ObtienePrimerDato("Select Prioridad From BodegaCompaniaCajon Where IDCompania = 1 And IDAreaCajon = 7600 And IDCajon = 12"))

                N.Abre(Edita).Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("Catalogos/BodegaCompaniaCajon.aspx", N.Pagina)
                Assert.Equal("0", Cuenta("From BodegaCompaniaCajon Where IDAreaCajon = 7600 And IDCajon = 12"))
            End Sub)
    End Sub

    ' A bay already given to the company is not given twice (the key's error is shown and
    ' the row stays alone); a bay left empty is not a number and stops the add.
    <Fact>
    Public Sub CajonPorBodegaCompaniaRepetidoOVacioNoSeAgrega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaPatioQ6, PatioQ6 & "; Insert Into Cajon (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon) Values (1, 7600, 'Q6P', 1, 1);" &
                " Insert Into BodegaCompaniaCajon (IDBodega, IDCompania, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon, Prioridad) Values (1, 1, 7600, 'Q6P', 1, 1, 1)",
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Cajones por bodega y compañía")
                Dim Alta As String = N.Destino("cmdAlta")
                N.Abre(Alta)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAreaCajon"), "7600").Llena(N.Nombre("txtIDPasilloCajon"), "Q6P")
                N.Llena(N.Nombre("txtIDLadoCajon"), "1").Llena(N.Nombre("txtIDCajon"), "1").Llena(N.Nombre("txtPrioridad"), "9").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("El registro que intenta agregar ya existe en el sistema.", N.Html)
                Assert.DoesNotContain("Información agregada", N.Html)
                Assert.Equal("1", Cuenta("From BodegaCompaniaCajon Where IDAreaCajon = 7600 And Prioridad = 1"))

                N.Abre(Alta)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDAreaCajon"), "7600").Llena(N.Nombre("txtIDPasilloCajon"), "Q6P")
                N.Llena(N.Nombre("txtIDLadoCajon"), "1").Llena(N.Nombre("txtPrioridad"), "9").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("Conversion from string """" to type 'Integer' is not valid", N.ErrorServidor)
                Assert.Equal("1", Cuenta("From BodegaCompaniaCajon Where IDAreaCajon = 7600"))
            End Sub)
    End Sub

    ' Equipment 7600 to 7611 of the test, all but the last given to warehouse 1 and company 1.
    Private Shared Function EquiposQ6() As String
        Dim Sql As String = ""
        For Equipo As Integer = 7600 To 7611
            Sql &= "Insert Into Equipo (IDEquipo, Nombre) Values (" & Equipo & ", 'Equipo Q6 " & Equipo & "');"
            If Equipo < 7611 Then Sql &= " Insert Into BodegaCompaniaEquipo (IDBodega, IDCompania, IDEquipo) Values (1, 1, " & Equipo & ");"
        Next
        Return Sql
    End Function
    Private Const LimpiaEquiposQ6 As String = "Delete From BodegaCompaniaEquipo Where IDEquipo Between 7600 And 7699; Delete From Equipo Where IDEquipo Between 7600 And 7699"

    ' Equipment of warehouse 1 for company 1, from the equipment menu: listed, paged,
    ' searched by name and sorted; equipment 7611 added through Alta and then deleted; equipment
    ' already given is not given twice.
    <Fact>
    Public Sub EquiposPorBodegaCompaniaSeListanAgreganYBorran()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEquiposQ6, EquiposQ6(),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexEquipo", "Equipos por bodega y compañía")
                ListaPaginaBuscaYOrdena(N, "Equipo", "Equipo Q6", 11, "IDEquipo", "IDEquipo=7600""", "IDEquipo=7610""")

                Dim Alta As String = N.Destino("cmdAlta")
                N.Abre(Alta)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEquipo"), "7611").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Información agregada", N.Html)
                Assert.Equal("1", Cuenta("From BodegaCompaniaEquipo Where IDBodega = 1 And IDCompania = 1 And IDEquipo = 7611"))

                N.Abre(Alta)
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEquipo"), "7611").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("El registro que intenta agregar ya existe en el sistema.", N.Html)
                Assert.Equal("1", Cuenta("From BodegaCompaniaEquipo Where IDEquipo = 7611"))

                SigueModificar(N, "BodegaCompaniaEquipo", "BodegaCompaniaEquipo_ABC.aspx?IDBodega=1&IDCompania=1&IDEquipo=7611")
                Assert.Equal("Equipo Q6 7611", N.Valor("txtNombreEquipo"))
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("Catalogos/BodegaCompaniaEquipo.aspx", N.Pagina)
                Assert.Equal("0", Cuenta("From BodegaCompaniaEquipo Where IDEquipo = 7611"))
            End Sub)
    End Sub

    ' Equipment left empty on Alta is not a number: the page asks for the warehouse and the
    ' equipment and adds nothing.
    <Fact>
    Public Sub EquipoPorBodegaCompaniaVacioNoSeAgrega()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEquiposQ6, EquiposQ6(),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexEquipo", "Equipos por bodega y compañía")
                N.Abre(N.Destino("cmdAlta"))
                N.Llena(N.Nombre("txtIDBodega"), "1").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains("Capture la bodega y el equipo", N.Html)
                Assert.Equal("11", Cuenta("From BodegaCompaniaEquipo Where IDEquipo Between 7600 And 7699"))
            End Sub)
    End Sub

    ' The equipment list, on its first visit, offers each field of "Buscar por" once.
    <Fact>
    Public Sub EquiposPorBodegaCompaniaBuscanPorCadaCampoUnaVez()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, LimpiaEquiposQ6, EquiposQ6(),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexEquipo", "Equipos por bodega y compañía")
                Dim Lista As String = Regex.Match(N.Html, "<select[^>]*ddlBusqueda[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
                Assert.Equal("IDBodega,Bodega,IDEquipo,Equipo", String.Join(",", Regex.Matches(Lista, ">([^<]*)</option>").Cast(Of Match)().Select(Function(M) M.Groups(1).Value)))
            End Sub)
    End Sub

    ' Warehouse 1's building 7600 and, under it, rows 7600 to 7610 (aisles Q6P00 to Q6P10) at the
    ' level Nivel (0 buildings, 1 areas, 2 sectors, 3 aisles, 4 sides), each level above holding one.
    Private Shared Function NaveQ6(ByVal Nivel As Integer) As String
        Dim Sql As String = ""
        For n As Integer = 7600 To If(Nivel = 0, 7610, 7600)
            Sql &= "Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, " & n & ", 'Nave Q6 " & n & "');"
        Next
        For n As Integer = 7600 To If(Nivel = 1, 7610, 7600)
            If Nivel >= 1 Then Sql &= "Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 7600, " & n & ", 'Area Q6 " & n & "');"
        Next
        For n As Integer = 7600 To If(Nivel = 2, 7610, 7600)
            If Nivel >= 2 Then Sql &= "Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 7600, 7600, " & n & ", 'Sector Q6 " & n & "');"
        Next
        For n As Integer = 0 To If(Nivel = 3, 10, 0)
            If Nivel >= 3 Then Sql &= "Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 7600, 7600, 7600, 'Q6P" & n.ToString("00") & "', 'Pasillo Q6 " & n & "');"
        Next
        For n As Integer = 7600 To If(Nivel = 4, 7610, 7600)
            If Nivel >= 4 Then Sql &= "Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 7600, 7600, 7600, 'Q6P00', " & n & ");"
        Next
        Return Sql
    End Function
    Private Const LimpiaNaveQ6 As String = "Delete From Lado Where IDBodega = 1 And IDNave Between 7600 And 7699; Delete From Pasillo Where IDBodega = 1 And IDNave Between 7600 And 7699;" &
        " Delete From Sector Where IDBodega = 1 And IDNave Between 7600 And 7699; Delete From Area Where IDBodega = 1 And IDNave Between 7600 And 7699;" &
        " Delete From Nave Where IDBodega = 1 And IDNave Between 7600 And 7699"

    ' A layout catalogue (Lista, the menu's Texto) on the rows of NaveQ6(Nivel): listed, paged,
    ' searched on Campo = Valor (11 rows) and sorted on Orden (Primero ... Ultimo); the row of
    ' Campos (pairs of field and value) added through Alta, and not a second time (its key's error
    ' shown); renamed to NombreNuevo through its Modificar link (stored without the apostrophe) when
    ' one is given, and deleted. Fila: the From ... Where of the added row.
    Private Shared Sub RecorreCatalogoQ6(ByVal Nivel As Integer, ByVal Texto As String, ByVal Lista As String, ByVal Campo As String, ByVal Valor As String,
                                         ByVal Orden As String, ByVal Primero As String, ByVal Ultimo As String, ByVal Campos As String(),
                                         ByVal Edita As String, ByVal Fila As String, ByVal NombreNuevo As String)
        DatosPrueba.Corre(Usuario, LimpiaNaveQ6, NaveQ6(Nivel),
            Sub(DB)
                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", Texto)
                ListaPaginaBuscaYOrdena(N, Campo, Valor, 11, Orden, Primero, Ultimo)
                Dim Alta As String = N.Destino("cmdAlta")
                For Vez As Integer = 1 To 2
                    N.Abre(Alta)
                    Assert.Equal("", N.ErrorServidor)
                    N.Acepta(Campos)
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Contains(If(Vez = 1, "Información agregada", "El registro que intenta agregar ya existe en el sistema."), N.Html)
                    Assert.Equal("1", Cuenta(Fila))
                Next
                If NombreNuevo IsNot Nothing Then
                    SigueModificar(N, Lista, Edita)
                    N.Llena(N.Nombre("txtNombre"), NombreNuevo).Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
                    Assert.Equal(NombreNuevo.Replace("'", "").Trim(), New DBNew_Class().ObtienePrimerDato("Select Nombre " & Fila))
                End If
                SigueModificar(N, Lista, Edita)
                N.Clic(N.Nombre("cmdBorrar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
                Assert.Equal("0", Cuenta(Fila))
            End Sub)
    End Sub

    ' Buildings of warehouse 1 from the catalogue menu; building 7611 added, not added
    ' twice, renamed and deleted.
    <Fact>
    Public Sub NavesSeListanAgreganModificanYBorran()
        If EnOtroDominio() Then Return
        RecorreCatalogoQ6(0, "Naves", "Nave", "Nombre", "Nave Q6", "IDNave", "IDNave=7600""", "IDNave=7610""",
                          {"txtIDBodega", "1", "txtIDNave", "7611", "txtNombre", "Nave Q6 nueva"},
                          "Nave_ABC.aspx?IDBodega=1&IDNave=7611", "From Nave Where IDBodega = 1 And IDNave = 7611", " Nave Q6 d'Sur ")
    End Sub

    ' Areas of building 7600 from the catalogue menu; area 7611 added, not added twice,
    ' renamed and deleted.
    <Fact>
    Public Sub AreasSeListanAgreganModificanYBorran()
        If EnOtroDominio() Then Return
        RecorreCatalogoQ6(1, "Áreas", "Area", "Nombre", "Area Q6", "IDArea", "IDArea=7600""", "IDArea=7610""",
                          {"txtIDBodega", "1", "txtIDNave", "7600", "txtIDArea", "7611", "txtNombre", "Area Q6 nueva"},
                          "Area_ABC.aspx?IDBodega=1&IDNave=7600&IDArea=7611", "From Area Where IDBodega = 1 And IDNave = 7600 And IDArea = 7611", "Area Q6 d'Sur")
    End Sub

    ' Sectors of area 7600 from the catalogue menu; sector 7611 added, not added twice,
    ' renamed and deleted.
    <Fact>
    Public Sub SectoresSeListanAgreganModificanYBorran()
        If EnOtroDominio() Then Return
        RecorreCatalogoQ6(2, "Sectores", "Sector", "Nombre", "Sector Q6", "IDSector", "IDSector=7600""", "IDSector=7610""",
                          {"txtIDBodega", "1", "txtIDNave", "7600", "txtIDArea", "7600", "txtIDSector", "7611", "txtNombre", "Sector Q6 nuevo"},
                          "Sector_ABC.aspx?IDBodega=1&IDNave=7600&IDArea=7600&IDSector=7611",
                          "From Sector Where IDBodega = 1 And IDNave = 7600 And IDArea = 7600 And IDSector = 7611", "Sector Q6 d'Sur")
    End Sub

    ' Aisles of sector 7600 from the catalogue menu; aisle Q6P11 added, not added twice,
    ' renamed and deleted.
    <Fact>
    Public Sub PasillosSeListanAgreganModificanYBorran()
        If EnOtroDominio() Then Return
        RecorreCatalogoQ6(3, "Pasillos", "Pasillo", "Nombre", "Pasillo Q6", "IDPasillo", "IDPasillo=Q6P00""", "IDPasillo=Q6P10""",
                          {"txtIDBodega", "1", "txtIDNave", "7600", "txtIDArea", "7600", "txtIDSector", "7600", "txtIDPasillo", "Q6P11", "txtNombre", "Pasillo Q6 nuevo"},
                          "Pasillo_ABC.aspx?IDBodega=1&IDNave=7600&IDArea=7600&IDSector=7600&IDPasillo=Q6P11",
                          "From Pasillo Where IDBodega = 1 And IDNave = 7600 And IDSector = 7600 And IDPasillo = 'Q6P11'", "Pasillo Q6 d'Sur")
    End Sub

    ' Sides of aisle Q6P00 from the catalogue menu (searched by aisle); side 7611 added,
    ' not added twice and deleted (a side has no field to change).
    <Fact>
    Public Sub LadosSeListanAgreganYBorran()
        If EnOtroDominio() Then Return
        RecorreCatalogoQ6(4, "Lados de pasillo", "Lado", "IDPasillo", "Q6P00", "IDLado", "IDLado=7600""", "IDLado=7610""",
                          {"txtIDBodega", "1", "txtIDNave", "7600", "txtIDArea", "7600", "txtIDSector", "7600", "txtIDPasillo", "Q6P00", "txtIDLado", "7611"},
                          "Lado_ABC.aspx?IDBodega=1&IDNave=7600&IDArea=7600&IDSector=7600&IDPasillo=Q6P00&IDLado=7611",
                          "From Lado Where IDBodega = 1 And IDNave = 7600 And IDPasillo = 'Q6P00' And IDLado = 7611", Nothing)
    End Sub
End Class
