Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Xunit

' Warehouse layout, docks, yard and equipment catalogues (volumes, equipment,
' equipment types, places a type may not enter, stations and their locations), each reached from its
' area menu, listed, searched, sorted and paged, and kept through its _ABC page.
Public Class CatalogosEquipoTests
    Inherits PruebaEnSitio

    ' The tests' own user (DatosPrueba.CreaUsuario), so that other runs signing in as ADMIN do not end
    ' its session (one open session a user).
    Private Const Usuario As String = "Q8USR"

    Private Shared Function Firmado() As Navegador
        Return Navegador.Firmado(Usuario)
    End Function

    ' The line of the area menus that leads to each list page of these tests.
    Private Shared ReadOnly LineaDelMenu As New Dictionary(Of String, String) From {
        {"Volumen", "Volúmenes"}, {"TipoEquipo", "Tipos de equipo"}, {"Equipo", "Equipos"}, {"NoAccesoTipoEquipo", "No acceso por tipo de equipo"},
        {"Estacion", "Estaciones"}, {"EquipoUbicacion", "Ubicaciones de equipo"}, {"EstacionUbicacion", "Ubicaciones de estación"}}

    ' The list page of Pagina as the user reaches it: the area menu's line to it, followed.
    Private Shared Function DesdeMenu(ByVal Menu As String, ByVal Pagina As String) As Navegador
        Dim N As Navegador = Firmado().DesdeMenu(Menu, LineaDelMenu(Pagina))
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Catalogos/" & Pagina & ".aspx", N.Pagina)
        Return N
    End Function

    ' Follows the page's first link (or onclick) whose address matches Patron.
    Private Shared Sub Sigue(ByVal N As Navegador, ByVal Patron As String)
        Dim M As Match = Regex.Match(Web.HttpUtility.HtmlDecode(N.Html), "(/LORSANIX/Catalogos/" & Patron & ")['""]")
        Assert.True(M.Success, "No hay enlace a " & Patron)
        N.Abre(M.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' The order in which the given texts appear on the page.
    Private Shared Function Orden(ByVal N As Navegador, ByVal Textos As String()) As List(Of String)
        Dim Posiciones As New SortedList(Of Integer, String)
        For Each T As String In Textos
            Dim P As Integer = N.Texto.IndexOf(" " & T & " ")
            Assert.True(P >= 0, T & " no se muestra")
            Posiciones.Add(P, T)
        Next
        Return New List(Of String)(Posiciones.Values)
    End Function

    ' The list run as a user runs it, on the test's own rows (Filas, 11 or more, in ascending order of
    ' the column Columna, each shown as its own word): a search by CampoBusca for Filas(0) shows it
    ' alone; the column header sorts one way and, clicked again, the other; paging shows ten rows and
    ' the rest on page 2.
    Private Shared Sub RecorreLista(ByVal Menu As String, ByVal Pagina As String, ByVal CampoBusca As String, ByVal ValorBusca As String,
                                    ByVal Columna As String, ByVal Filas As String())
        Dim N As Navegador = DesdeMenu(Menu, Pagina)
        Assert.Equal(Filas.Length, Orden(N, Filas).Count)

        N.Busca(CampoBusca, ValorBusca)
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(" " & Filas(0) & " ", N.Texto)
        Assert.DoesNotContain(" " & Filas(1) & " ", N.Texto)
        N.Llena(N.Nombre("txtBusqueda"), "").Clic(N.Nombre("cmdAplicaFiltro"))

        N.LigaDelGrid(Columna)
        Assert.Equal("", N.ErrorServidor)
        Dim Primero As List(Of String) = Orden(N, Filas)
        N.LigaDelGrid(Columna)
        Dim Segundo As List(Of String) = Orden(N, Filas)
        Primero.Reverse()
        Assert.Equal(Primero, Segundo)
        Assert.True(Segundo(0) = Filas(0) OrElse Segundo(0) = Filas(Filas.Length - 1), "No ordena por " & Columna)

        N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Registros: 10", N.Texto)
        Dim Pagina1 As Integer = Filas.Count(Function(F) N.Texto.Contains(" " & F & " "))
        Assert.True(Pagina1 <= 10)
        N.LigaDelGrid(">")
        Assert.Equal("", N.ErrorServidor)
        Dim Pagina2 As Integer = Filas.Count(Function(F) N.Texto.Contains(" " & F & " "))
        Assert.Equal(Filas.Length, Pagina1 + Pagina2)
    End Sub

    ' Twelve rows of the test's own (ids Desde to Desde + 11) made by Insercion, where {0} is the id and
    ' {1} its two-digit number; the ids, as the list shows them.
    Private Shared Function InsertaFilas(ByVal DB As LORSANIX.DBNew_Class, ByVal Insercion As String, Optional ByVal Desde As Integer = 7800) As String()
        Dim Filas As New List(Of String)
        For I As Integer = 0 To 11
            DB.EjecutaQuery(String.Format(Insercion, Desde + I, I.ToString("00")))
            Filas.Add(CStr(Desde + I))
        Next
        Return Filas.ToArray()
    End Function

    ' Saves the new row the _ABC form N shows: the page stays, with its message.
    Private Shared Sub Agrega(ByVal N As Navegador)
        N.Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Información agregada", N.Html)
    End Sub

    ' Saves the edit the _ABC form N shows: back on the list page Pagina.
    Private Shared Sub Modifica(ByVal N As Navegador, ByVal Pagina As String)
        N.Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Catalogos/" & Pagina & ".aspx", N.Pagina)
    End Sub

    ' From the list page Pagina that N shows, the row's _ABC page (Patron) and its delete: back on the
    ' list, and Cuenta counts no row.
    Private Shared Sub Borra(ByVal N As Navegador, ByVal Pagina As String, ByVal Patron As String, ByVal Cuenta As String)
        Sigue(N, Patron)
        N.Clic(N.Nombre("cmdBorrar"))
        Assert.Equal("Catalogos/" & Pagina & ".aspx", N.Pagina)
        Assert.Equal("0", New LORSANIX.DBNew_Class().ObtienePrimerDato(Cuenta))
    End Sub

    ' The error shown by the page (Common_Class.DisplayError), or "".
    Private Shared Function MensajeError(ByVal N As Navegador) As String
        Return Regex.Match(N.Html, "showErrorScript\('Error', '([^']*)'\)").Groups(1).Value
    End Function

    ' Volumes from the catalogue menu: listed, searched, sorted and paged; one added on
    ' Volumen_ABC, edited from its row's link and deleted there.
    <Fact>
    Public Sub VolumenSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From Volumen Where IDVolumen Between 7800 And 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                RecorreLista("men_IndexCatalogo", "Volumen", "IDVolumen", "7800", "IDVolumen", InsertaFilas(DB, "Insert Into Volumen (IDVolumen, LadoFrontal, Altura, Profundidad, Volumen) Values ({0}, 1.5, 2, 3, 9)"))
                DB.EjecutaQuery("Delete From Volumen Where IDVolumen Between 7800 And 7899")

                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Volumen")
                Sigue(N, "Volumen_ABC\.aspx\?IDVolumen=0")
                N.Llena(N.Nombre("txtID"), "7850").Llena(N.Nombre("txtLadoFrontal"), "1.25").Llena(N.Nombre("txtAltura"), "2")
                N.Llena(N.Nombre("txtProfundidad"), "3").Llena(N.Nombre("txtVolumen"), "7.5")
                Agrega(N)
                Assert.Equal("7.5", DB.ObtienePrimerDato("Select Volumen From Volumen Where IDVolumen = 7850"))

                N = DesdeMenu("men_IndexCatalogo", "Volumen")
                Sigue(N, "Volumen_ABC\.aspx\?IDVolumen=7850")
                Assert.Equal("1.25", N.Valor("txtLadoFrontal"))
                N.Llena(N.Nombre("txtAltura"), "4").Llena(N.Nombre("txtVolumen"), "15")
                Modifica(N, "Volumen")
                Assert.Equal("15", DB.ObtienePrimerDato("Select Volumen From Volumen Where IDVolumen = 7850"))
                Assert.Equal("4", DB.ObtienePrimerDato("Select Altura From Volumen Where IDVolumen = 7850"))

                Borra(N, "Volumen", "Volumen_ABC\.aspx\?IDVolumen=7850", "Select Count(*) From Volumen Where IDVolumen = 7850")
            End Sub)
    End Sub

    ' A measure left empty stops the save before anything is stored (CDbl of the empty box),
    ' and a volume whose key is taken is refused by the database, the stored one untouched.
    <Fact>
    Public Sub VolumenSinMedidaOConLlaveRepetidaNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From Volumen Where IDVolumen Between 7800 And 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                Dim N As Navegador = Firmado()
                N.Abre("/LORSANIX/Catalogos/Volumen_ABC.aspx?IDVolumen=0")
                N.Llena(N.Nombre("txtID"), "7851").Llena(N.Nombre("txtAltura"), "2").Llena(N.Nombre("txtProfundidad"), "3")
                N.Llena(N.Nombre("txtVolumen"), "6").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("InvalidCast", N.ErrorServidor)
                Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Volumen Where IDVolumen = 7851"))

                DB.EjecutaQuery("Insert Into Volumen (IDVolumen, LadoFrontal, Altura, Profundidad, Volumen) Values (7852, 1, 1, 1, 1)")
                N.Abre("/LORSANIX/Catalogos/Volumen_ABC.aspx?IDVolumen=0")
                N.Llena(N.Nombre("txtID"), "7852").Llena(N.Nombre("txtLadoFrontal"), "5").Llena(N.Nombre("txtAltura"), "5")
                N.Llena(N.Nombre("txtProfundidad"), "5").Llena(N.Nombre("txtVolumen"), "125").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.NotEqual("", MensajeError(N))
                Assert.Equal("1", DB.ObtienePrimerDato("Select Volumen From Volumen Where IDVolumen = 7852"))
            End Sub)
    End Sub
    ' Equipment types from the equipment menu: listed, searched by name, sorted and paged; one
    ' added on TipoEquipo_ABC with its capacity type picked from the list, edited and deleted.
    <Fact>
    Public Sub TipoEquipoSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899; Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                DB.EjecutaQuery("Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7899, 'Capacidad Q8')")
                RecorreLista("men_IndexEquipo", "TipoEquipo", "Nombre", "Q8T00", "IDTipoEquipo", InsertaFilas(DB, "Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values ({0}, 7899, 'Q8T{1}', 'NO')"))
                DB.EjecutaQuery("Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899")

                Dim N As Navegador = DesdeMenu("men_IndexEquipo", "TipoEquipo")
                Sigue(N, "TipoEquipo_ABC\.aspx\?IDTipoEquipo=0")
                Assert.Contains(">Capacidad Q8</option>", N.Html)
                N.Llena(N.Nombre("txtID"), "7850").Llena(N.Nombre("ddlTipoCapacidadEquipo"), "7899").Llena(N.Nombre("txtNombre"), "Montacargas Q8")
                N.Llena(N.Nombre("txtMaximoTarimas"), "2").Llena(N.Nombre("ddlSurtePaquetes"), "SI").Llena(N.Nombre("txtPaquetesPorViaje"), "8")
                Agrega(N)
                Assert.Equal("Montacargas Q8|SI|8|7899", DB.ObtienePrimerDato("Select Concat(Nombre, '|', SurtePaquetes, '|', PaquetesPorViaje, '|', IDTipoCapacidadEquipo) From TipoEquipo Where IDTipoEquipo = 7850"))

                N = DesdeMenu("men_IndexEquipo", "TipoEquipo")
                Sigue(N, "TipoEquipo_ABC\.aspx\?IDTipoEquipo=7850")
                Assert.Equal("Montacargas Q8", N.Valor("txtNombre"))
                N.Llena(N.Nombre("txtNombre"), "Patín Q8").Llena(N.Nombre("txtMaximoTarimas"), "1")
                Modifica(N, "TipoEquipo")
                Assert.Equal("Patín Q8|1", DB.ObtienePrimerDato("Select Concat(Nombre, '|', MaximoTarimas) From TipoEquipo Where IDTipoEquipo = 7850"))

                Borra(N, "TipoEquipo", "TipoEquipo_ABC\.aspx\?IDTipoEquipo=7850", "Select Count(*) From TipoEquipo Where IDTipoEquipo = 7850")
            End Sub)
    End Sub

    ' A type whose key is taken is refused by the database and the stored one keeps its name.
    <Fact>
    Public Sub TipoEquipoConLlaveRepetidaNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899; Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                DB.EjecutaQuery("Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7899, 'Capacidad Q8');" &
                    " Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values (7851, 7899, 'Original Q8', 'NO')")
                Dim N As Navegador = Firmado()
                N.Abre("/LORSANIX/Catalogos/TipoEquipo_ABC.aspx?IDTipoEquipo=0")
                N.Llena(N.Nombre("txtID"), "7851").Llena(N.Nombre("ddlTipoCapacidadEquipo"), "7899").Llena(N.Nombre("txtNombre"), "Otro Q8").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.NotEqual("", MensajeError(N))
                Assert.Equal("Original Q8", DB.ObtienePrimerDato("Select Nombre From TipoEquipo Where IDTipoEquipo = 7851"))
            End Sub)
    End Sub

    ' The list searched by capacity type shows only the types of that capacity.
    <Fact>
    Public Sub TipoEquipoSeBuscaPorCapacidad()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899; Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo In (7898, 7899)"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                DB.EjecutaQuery("Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7899, 'Capacidad Q8');" &
                    " Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7898, 'Otra Q8');" &
                    " Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values (7850, 7899, 'Q8Uno', 'NO');" &
                    " Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values (7851, 7898, 'Q8Dos', 'NO')")
                Dim N As Navegador = DesdeMenu("men_IndexEquipo", "TipoEquipo")
                N.Busca("TipoCapacidadEquipo", "Capacidad Q8")
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains(" Q8Uno ", N.Texto)
                Assert.DoesNotContain(" Q8Dos ", N.Texto)
            End Sub)
    End Sub

    ' A type saved with its name left empty opens again on TipoEquipo_ABC.
    <Fact>
    Public Sub TipoEquipoSinNombreSeAbre()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899; Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                DB.EjecutaQuery("Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7899, 'Capacidad Q8')")
                Dim N As Navegador = Firmado()
                N.Abre("/LORSANIX/Catalogos/TipoEquipo_ABC.aspx?IDTipoEquipo=0")
                N.Llena(N.Nombre("txtID"), "7852").Llena(N.Nombre("ddlTipoCapacidadEquipo"), "7899")
                Agrega(N)
                Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From TipoEquipo Where IDTipoEquipo = 7852 And Nombre Is Null"))

                N.Abre("/LORSANIX/Catalogos/TipoEquipo_ABC.aspx?IDTipoEquipo=7852")
                Assert.Equal("", N.ErrorServidor)
                Assert.Equal("7852", N.Valor("txtID"))
            End Sub)
    End Sub

    ' Equipment from the equipment menu: listed, searched by name, sorted and paged; a lift
    ' truck added on Equipo_ABC with its type, state and dates, edited from its row and deleted.
    <Fact>
    Public Sub EquipoSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From Equipo Where IDEquipo Between 7800 And 7899; Delete From TipoEquipo Where IDTipoEquipo = 7898; Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                DB.EjecutaQuery("Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7899, 'Capacidad Q8');" &
                    " Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values (7898, 7899, 'Montacargas Q8', 'NO')")
                RecorreLista("men_IndexEquipo", "Equipo", "Nombre", "Q8E00", "IDEquipo", InsertaFilas(DB, "Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroContenedores) Values ({0}, 7898, 1, 'Q8E{1}', 1)"))
                DB.EjecutaQuery("Delete From Equipo Where IDEquipo Between 7800 And 7899")

                Dim N As Navegador = DesdeMenu("men_IndexEquipo", "Equipo")
                Sigue(N, "Equipo_ABC\.aspx\?IDEquipo=0")
                N.Llena(N.Nombre("txtIDEquipo"), "7850").Llena(N.Nombre("txtIDTipoEquipo"), "7898").Llena(N.Nombre("txtIDEstadoEquipo"), "1")
                N.Llena(N.Nombre("txtNombre"), "Montacargas Q8 uno").Llena(N.Nombre("txtFechaServicioAnterior"), "10/01/2025")
                N.Llena(N.Nombre("txtFechaServicioSiguiente"), "10/07/2025").Llena(N.Nombre("txtNumeroSerie"), "SQ8").Llena(N.Nombre("txtNumeroContenedores"), "2")
                Agrega(N)
                Assert.Equal("Montacargas Q8 uno|2025-07-10|2", DB.ObtienePrimerDato("Select Concat(Nombre, '|', Date(FechaServicioSiguiente), '|', NumeroContenedores) From Equipo Where IDEquipo = 7850"))

                N = DesdeMenu("men_IndexEquipo", "Equipo")
                Sigue(N, "Equipo_ABC\.aspx\?IDEquipo=7850")
                Assert.Equal("Montacargas Q8", N.Valor("txtNombreTipoEquipo"))
                Assert.Equal("10/7/2025", N.Valor("txtFechaServicioSiguiente"))
                N.Llena(N.Nombre("txtIDEstadoEquipo"), "2").Llena(N.Nombre("txtIDUsuario"), "OPERADOR")
                Modifica(N, "Equipo")
                Assert.Equal("2|OPERADOR", DB.ObtienePrimerDato("Select Concat(IDEstadoEquipo, '|', IDUsuario) From Equipo Where IDEquipo = 7850"))

                Borra(N, "Equipo", "Equipo_ABC\.aspx\?IDEquipo=7850", "Select Count(*) From Equipo Where IDEquipo = 7850")
            End Sub)
    End Sub

    ' A date not in day/month/year form, or a previous service after the next one, is refused
    ' with its message and nothing is stored.
    <Fact>
    Public Sub EquipoConFechasInvalidasNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From Equipo Where IDEquipo Between 7800 And 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                For Each Caso As String() In New String()() {
                        New String() {"31-01-2025", "10/07/2025", "El formato de la fecha de servicio anterior es incorrecto"},
                        New String() {"10/07/2025", "10/01/2025", "La fecha de servicio anterior debe ser menor o igual a la fecha de servicio siguiente"}}
                    Dim N As Navegador = Firmado()
                    N.Abre("/LORSANIX/Catalogos/Equipo_ABC.aspx?IDEquipo=0")
                    N.Llena(N.Nombre("txtIDEquipo"), "7851").Llena(N.Nombre("txtIDTipoEquipo"), "1").Llena(N.Nombre("txtIDEstadoEquipo"), "1")
                    N.Llena(N.Nombre("txtFechaServicioAnterior"), Caso(0)).Llena(N.Nombre("txtFechaServicioSiguiente"), Caso(1))
                    N.Llena(N.Nombre("txtNumeroContenedores"), "1").Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.Equal(Caso(2), MensajeError(N))
                    Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Equipo Where IDEquipo = 7851"))
                Next
            End Sub)
    End Sub
    ' The places each equipment type may not enter, from the equipment menu: listed with the
    ' type's and the warehouse's names, searched by type name, sorted and paged (its add/edit page is
    ' not in the sources).
    <Fact>
    Public Sub NoAccesoTipoEquipoSeListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From NoAccesoTipoEquipo Where IDTipoEquipo Between 7800 And 7899; Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899;" &
            " Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899; Delete From Pasillo Where IDBodega = 1 And IDNave = 7890;" &
            " Delete From Sector Where IDBodega = 1 And IDNave = 7890; Delete From Area Where IDBodega = 1 And IDNave = 7890; Delete From Nave Where IDBodega = 1 And IDNave = 7890"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 7890, 'Nave Q8'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 7890, 7890, 'Area Q8');" &
                    " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 7890, 7890, 7890, 'Sector Q8');" &
                    " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 7890, 7890, 7890, 'Q8P', 'Pasillo Q8');" &
                    " Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7899, 'Capacidad Q8')")
                RecorreLista("men_IndexEquipo", "NoAccesoTipoEquipo", "TipoEquipo", "Q8N00", "IDTipoEquipo", InsertaFilas(DB, "Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values ({0}, 7899, 'Q8N{1}', 'NO');" &
                        " Insert Into NoAccesoTipoEquipo (IDTipoEquipo, IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF) Values ({0}, 1, 7890, 7890, 7890, 'Q8P', 1, 1, 4, 1, 3)"))
                Dim N As Navegador = DesdeMenu("men_IndexEquipo", "NoAccesoTipoEquipo")
                Assert.Contains(" 7805 Q8N05 1 Bodega 1 7890 7890 7890 Q8P 1 1 4 1 3 ", N.Texto)
            End Sub)
    End Sub

    ' Work stations from the catalogue menu: listed, searched by name, sorted and paged; one
    ' added on Estacion_ABC in warehouse 1, renamed from its row's link and deleted.
    <Fact>
    Public Sub EstacionSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From Estacion Where IDEstacion Between 7800 And 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                RecorreLista("men_IndexCatalogo", "Estacion", "Nombre", "Q8S00", "IDEstacion", InsertaFilas(DB, "Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (1, {0}, 'Q8S{1}')"))
                DB.EjecutaQuery("Delete From Estacion Where IDEstacion Between 7800 And 7899")

                Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Estacion")
                Sigue(N, "Estacion_ABC\.aspx\?IDBodega=0&IDEstacion=0")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEstacion"), "7850").Llena(N.Nombre("txtNombre"), "Empaque Q8")
                Agrega(N)
                Assert.Equal("Empaque Q8", DB.ObtienePrimerDato("Select Nombre From Estacion Where IDBodega = 1 And IDEstacion = 7850"))

                N = DesdeMenu("men_IndexCatalogo", "Estacion")
                Sigue(N, "Estacion_ABC\.aspx\?IDBodega=1&IDEstacion=7850")
                Assert.Equal("Bodega 1", N.Valor("txtNombreBodega"))
                N.Llena(N.Nombre("txtNombre"), "Embarque Q8")
                Modifica(N, "Estacion")
                Assert.Equal("Embarque Q8", DB.ObtienePrimerDato("Select Nombre From Estacion Where IDBodega = 1 And IDEstacion = 7850"))
                Borra(N, "Estacion", "Estacion_ABC\.aspx\?IDBodega=1&IDEstacion=7850", "Select Count(*) From Estacion Where IDEstacion = 7850")
            End Sub)
    End Sub

    ' A station added with no number takes the one after the highest; one whose number is taken
    ' in the warehouse is refused by the database, the stored one untouched.
    <Fact>
    Public Sub EstacionSinNumeroTomaElSiguienteYRepetidaNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From Estacion Where IDEstacion Between 7800 And 7899"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                DB.EjecutaQuery("Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (1, 7860, 'Original Q8')")
                Dim N As Navegador = Firmado()
                N.Abre("/LORSANIX/Catalogos/Estacion_ABC.aspx?IDBodega=0&IDEstacion=0")
                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEstacion"), "").Llena(N.Nombre("txtNombre"), "Siguiente Q8")
                Agrega(N)
                Assert.Equal("Siguiente Q8", DB.ObtienePrimerDato("Select Nombre From Estacion Where IDBodega = 1 And IDEstacion = 7861"))

                N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEstacion"), "7860").Llena(N.Nombre("txtNombre"), "Otra Q8").Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.NotEqual("", MensajeError(N))
                Assert.Equal("Original Q8", DB.ObtienePrimerDato("Select Nombre From Estacion Where IDBodega = 1 And IDEstacion = 7860"))
            End Sub)
    End Sub

    ' The layout of warehouse 1 the location tests stand on: building, area, sector 7880, aisle Q8U,
    ' side 1, volume and location group 7880; SinTrazo removes it with the locations 7850 to 7899.
    Private Const ConTrazo As String = "Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 7880, 'Nave Q8U'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 7880, 7880, 'Area Q8U');" &
        " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 7880, 7880, 7880, 'Sector Q8U');" &
        " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 7880, 7880, 7880, 'Q8U', 'Pasillo Q8U');" &
        " Insert Into Lado (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado) Values (1, 7880, 7880, 7880, 'Q8U', 1);" &
        " Insert Into Volumen (IDVolumen, LadoFrontal, Altura, Profundidad, Volumen) Values (7880, 1, 1, 1, 1); Insert Into GrupoUbicacion (IDGrupoUbicacion, Nombre) Values (7880, 'Grupo Q8U')"
    Private Const SinTrazo As String = "Delete From Ubicacion Where IDBodega = 1 And IDUbicacion Between 7850 And 7899; Delete From Lado Where IDBodega = 1 And IDNave = 7880;" &
        " Delete From Pasillo Where IDBodega = 1 And IDNave = 7880; Delete From Sector Where IDBodega = 1 And IDNave = 7880; Delete From Area Where IDBodega = 1 And IDNave = 7880;" &
        " Delete From Nave Where IDBodega = 1 And IDNave = 7880; Delete From Volumen Where IDVolumen = 7880; Delete From GrupoUbicacion Where IDGrupoUbicacion = 7880"
    ' A general-storage location {0} of that layout, at position X {1}.
    Private Const UbicacionQ8 As String = "Insert Into Ubicacion (IDBodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDBloqueo, IDVolumen, IDGrupoUbicacion," &
        " IDUsoUbicacion, IDTipoUbicacion, IDEstadoUbicacion, PosX, PosY, Capacidad) Values (1, {0}, 7880, 7880, 7880, 'Q8U', 1, 1, 7880, 7880, 1, 1, 1, {1}, 2, 10)"

    ' The assignments of Tabla (EquipoUbicacion, EstacionUbicacion, also its pages'
    ' name), keyed by Llave, of the holder ID named Nombre (Entidad in the look-up), in warehouse 1:
    ' the locations 7850 to 7861, all the holder's, listed, searched, sorted and paged; location 7850
    ' assigned on the _ABC page (its look-ups list the holder and, its building picked, the
    ' location), shown from its row's link with its layout and the holder's name, keys locked and
    ' saving off, and, back on the list, deleted from its row.
    Private Shared Sub RecorreAsignacion(ByVal DB As LORSANIX.DBNew_Class, ByVal Menu As String, ByVal Tabla As String, ByVal Llave As String,
                                         ByVal ID As String, ByVal Nombre As String, ByVal Entidad As String)
        RecorreLista(Menu, Tabla, "IDUbicacion", "7850", "IDUbicacion", InsertaFilas(DB, UbicacionQ8 & "; Insert Into " & Tabla & " (IDBodega, " & Llave & ", IDUbicacion) Values (1, " & ID & ", {0})", 7850))
        DB.EjecutaQuery("Delete From " & Tabla & " Where IDBodega = 1 And IDUbicacion Between 7850 And 7899")

        Dim N As Navegador = DesdeMenu(Menu, Tabla)
        Dim Alta As String = Tabla & "_ABC.aspx?IDBodega=0&" & Llave & "=0&IDUbicacion=0"
        Sigue(N, Regex.Escape(Alta))
        Dim Html As String = Web.HttpUtility.HtmlDecode(N.Html)
        Dim Emergente As Match = Regex.Match(Html, "window\.open\('(/LORSANIX/Catalogos/comm_EntidadIDNom\.aspx\?Entidad=" & Entidad & "[^']*)'")
        Assert.True(Emergente.Success, "No abre la selección de " & Entidad)
        Assert.Contains("window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.getElementById('txtIDBodega').value)", Html)
        N.Abre(Emergente.Groups(1).Value & If(Emergente.Groups(1).Value.EndsWith("IDBodega="), "1", ""))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(" " & Nombre & " ", N.Texto)
        N.Abre("/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=1").Llena(N.Nombre("ddlNave"), "7880").Evento(N.Nombre("ddlNave"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(" 7850 ", N.Texto)

        N.Abre("/LORSANIX/Catalogos/" & Alta)
        N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre(Llave.Replace("ID", "txtID")), ID).Llena(N.Nombre("txtIDUbicacion"), "7850")
        Agrega(N)
        Dim Cuenta As String = "Select Count(*) From " & Tabla & " Where IDBodega = 1 And " & Llave & " = " & ID & " And IDUbicacion = 7850"
        Assert.Equal("1", DB.ObtienePrimerDato(Cuenta))

        N = DesdeMenu(Menu, Tabla)
        Dim Fila As String = Tabla & "_ABC\.aspx\?IDBodega=1&" & Llave & "=" & ID & "&IDUbicacion=7850"
        Sigue(N, Fila)
        Assert.Equal(Nombre, N.Valor("txtNombre" & Entidad))
        Assert.Equal("Q8U|7880|10", N.Valor("txtIDPasillo") & "|" & N.Valor("txtIDSector") & "|" & N.Valor("txtCapacidad"))
        Assert.Matches("<input\b[^>]*\bvalue=""Modificar""[^>]*\bdisabled", Regex.Match(N.Html, "<input\b[^>]*\bid=""cmdAceptar""[^>]*>").Value)
        Sigue(N, Tabla & "\.aspx")
        Borra(N, Tabla, Fila, Cuenta)
    End Sub

    ' The assignment rules: on Tabla's _ABC page, warehouse 1's location 7850 (held by the holder
    ' Otro) is refused to the holder ID with MensajeOcupada, 7851 because docks use it, and 7889
    ' because it is not in the layout; nothing is stored.
    Private Shared Sub RechazaUbicaciones(ByVal DB As LORSANIX.DBNew_Class, ByVal Tabla As String, ByVal Llave As String, ByVal ID As String, ByVal Otro As String, ByVal MensajeOcupada As String)
        DB.EjecutaQuery(String.Format(UbicacionQ8, 7850, 1) & "; " & String.Format(UbicacionQ8, 7851, 2) & "; Update Ubicacion Set IDUsoUbicacion = 3 Where IDBodega = 1 And IDUbicacion = 7851;" &
            " Insert Into " & Tabla & " (IDBodega, " & Llave & ", IDUbicacion) Values (1, " & Otro & ", 7850)")
        For Each Caso As String() In New String()() {
                New String() {"7850", MensajeOcupada},
                New String() {"7851", "No se puede agregar la ubicacion al anden porque es de uso anden"},
                New String() {"7889", "Falta información en la entidad Ubicacion para el IDBodega 1 IDUbicacion 7889"}}
            Dim N As Navegador = Firmado()
            N.Abre("/LORSANIX/Catalogos/" & Tabla & "_ABC.aspx?IDBodega=0&" & Llave & "=0&IDUbicacion=0")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre(Llave.Replace("ID", "txtID")), ID).Llena(N.Nombre("txtIDUbicacion"), Caso(0)).Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal(Caso(1), MensajeError(N))
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From " & Tabla & " Where IDBodega = 1 And " & Llave & " = " & ID))
        Next
    End Sub

    ' The holders of the equipment-location and station-location tests, equipment 7870 and 7871 (and their type) or stations
    ' 7870 and 7871 of warehouse 1, and what those tests leave: their assignments, holders, the
    ' layout and the user.
    Private Const Equipos As String = "Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values (7880, 7880, 'Tipo Q8U', 'NO');" &
        " Insert Into Equipo (IDEquipo, IDTipoEquipo, IDEstadoEquipo, Nombre, NumeroContenedores) Values (7870, 7880, 1, 'MontacargasQ8U', 1), (7871, 7880, 1, 'OtroQ8U', 1)"
    Private Const SinEquipoUbicacion As String = "Delete From EquipoUbicacion Where IDBodega = 1 And IDUbicacion Between 7850 And 7899;" &
        " Delete From Equipo Where IDEquipo Between 7870 And 7879; Delete From TipoEquipo Where IDTipoEquipo = 7880; " & SinTrazo & ""
    Private Const Estaciones As String = "Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (1, 7870, 'EmpaqueQ8U'), (1, 7871, 'OtraQ8U')"
    Private Const SinEstacionUbicacion As String = "Delete From EstacionUbicacion Where IDBodega = 1 And IDUbicacion Between 7850 And 7899;" &
        " Delete From Estacion Where IDEstacion Between 7870 And 7879; " & SinTrazo & ""

    ' Equipment locations from the equipment menu: listed, searched, sorted and paged; one
    ' assigned on EquipoUbicacion_ABC, shown from its row and deleted there.
    <Fact>
    Public Sub EquipoUbicacionSeListaAgregaMuestraYBorra()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, SinEquipoUbicacion, ConTrazo & "; " & Equipos, Sub(DB) RecorreAsignacion(DB, "men_IndexEquipo", "EquipoUbicacion", "IDEquipo", "7870", "MontacargasQ8U", "Equipo"))
    End Sub

    ' A location another equipment holds, one docks use, or one not in the layout is refused.
    <Fact>
    Public Sub EquipoUbicacionOcupadaDeAndenOInexistenteNoSeGuarda()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, SinEquipoUbicacion, ConTrazo & "; " & Equipos, Sub(DB) RechazaUbicaciones(DB, "EquipoUbicacion", "IDEquipo", "7870", "7871",
                                                                         "No se puede agregar o modificar porque la ubicacion ya pertenece a otra Equipo"))
    End Sub

    ' Station locations from the catalogue menu: listed, searched, sorted and paged; one
    ' assigned on EstacionUbicacion_ABC, shown from its row and deleted there.
    <Fact>
    Public Sub EstacionUbicacionSeListaAgregaMuestraYBorra()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, SinEstacionUbicacion, ConTrazo & "; " & Estaciones, Sub(DB) RecorreAsignacion(DB, "men_IndexCatalogo", "EstacionUbicacion", "IDEstacion", "7870", "EmpaqueQ8U", "Estacion"))
    End Sub

    ' A location another station holds, one docks use, or one not in the layout is refused.
    <Fact>
    Public Sub EstacionUbicacionOcupadaDeAndenOInexistenteNoSeGuarda()
        If EnOtroDominio() Then Return
        DatosPrueba.Corre(Usuario, SinEstacionUbicacion, ConTrazo & "; " & Estaciones, Sub(DB) RechazaUbicaciones(DB, "EstacionUbicacion", "IDEstacion", "7870", "7871",
                                                                              "No se puede agregar o modificar porque la ubicacion ya pertenece a otra estacion"))
    End Sub

    ' Saving an assignment with the location left blank shows a message, not a
    ' server error, and stores nothing.
    <Fact>
    Public Sub UbicacionEnBlancoNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim Limpia As String = "Delete From EquipoUbicacion Where IDEquipo = 6770; Delete From EstacionUbicacion Where IDEstacion = 6770"
        DatosPrueba.Corre(Usuario, Limpia, "",
            Sub(DB)
                For Each Llave As String() In New String()() {New String() {"EquipoUbicacion", "IDEquipo"}, New String() {"EstacionUbicacion", "IDEstacion"}}
                    Dim N As Navegador = Firmado()
                    N.Abre("/LORSANIX/Catalogos/" & Llave(0) & "_ABC.aspx?IDBodega=0&" & Llave(1) & "=0&IDUbicacion=0")
                    N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre(Llave(1).Replace("ID", "txtID")), "6770").Llena(N.Nombre("txtIDUbicacion"), "").Clic(N.Nombre("cmdAceptar"))
                    Assert.Equal("", N.ErrorServidor)
                    Assert.NotEqual("", MensajeError(N))
                    Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From " & Llave(0) & " Where " & Llave(1) & " = 6770"))
                Next
            End Sub)
    End Sub
End Class
