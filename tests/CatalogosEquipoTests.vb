Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Xunit

' CAT-22 to CAT-28: warehouse layout, docks, yard and equipment catalogues (volumes, equipment,
' equipment types, places a type may not enter, stations and their locations), each reached from its
' area menu, listed, searched, sorted and paged, and kept through its _ABC page.
Public Class CatalogosEquipoTests
    Inherits PruebaEnSitio

    ' The tests' own user, a copy of ADMIN (same password and role), so that other runs signing in as
    ' ADMIN do not end its session (one open session a user); SinUsuario removes it and its traces.
    Private Const ConUsuario As String = "Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno)" &
        " Select 'Q8USR', IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, 'Usuario', 'Q8' From Usuario Where IDUsuario = 'ADMIN';" &
        " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('Q8USR', 1);" &
        " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('Q8USR', 1, 1, 'SI')"
    Private Const SinUsuario As String = "Delete From UsuarioBodegaCompania Where IDUsuario = 'Q8USR'; Delete From UsuarioRol Where IDUsuario = 'Q8USR';" &
        " Delete From Sesion Where IDUsuario = 'Q8USR'; Delete From VariablesPC Where IDUsuario = 'Q8USR'; Delete From Usuario Where IDUsuario = 'Q8USR'"

    Private Shared Function Firmado() As Navegador
        Return Navegador.Firmado("Q8USR")
    End Function

    ' The list page of Pagina as the user reaches it: the area menu's link to it, followed.
    Private Shared Function DesdeMenu(ByVal Menu As String, ByVal Pagina As String) As Navegador
        Dim N As Navegador = Firmado()
        N.Abre("/LORSANIX/Menu/" & Menu & ".aspx")
        Dim Enlace As Match = Regex.Match(N.Html, "href=""(/LORSANIX/Catalogos/" & Pagina & "\.aspx)""")
        Assert.True(Enlace.Success, Pagina & " no está en " & Menu)
        N.Abre(Enlace.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Catalogos/" & Pagina & ".aspx", N.Pagina)
        Return N
    End Function

    ' The postback target of the link whose text is Texto (a grid header or a pager number).
    Private Shared Function Enlace(ByVal N As Navegador, ByVal Texto As String) As String
        Dim M As Match = Regex.Match(N.Html, "__doPostBack\((?:'|&#39;)([^'&]+)(?:'|&#39;),(?:'|&#39;)(?:'|&#39;)\)""[^>]*>" & Regex.Escape(Texto) & "</a>")
        Assert.True(M.Success, "No hay enlace " & Texto)
        Return M.Groups(1).Value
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

        N.Llena(N.Nombre("ddlBusqueda"), CampoBusca).Llena(N.Nombre("txtBusqueda"), ValorBusca).Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains(" " & Filas(0) & " ", N.Texto)
        Assert.DoesNotContain(" " & Filas(1) & " ", N.Texto)
        N.Llena(N.Nombre("txtBusqueda"), "").Clic(N.Nombre("cmdAplicaFiltro"))

        N.Evento(Enlace(N, Columna))
        Assert.Equal("", N.ErrorServidor)
        Dim Primero As List(Of String) = Orden(N, Filas)
        N.Evento(Enlace(N, Columna))
        Dim Segundo As List(Of String) = Orden(N, Filas)
        Primero.Reverse()
        Assert.Equal(Primero, Segundo)
        Assert.True(Segundo(0) = Filas(0) OrElse Segundo(0) = Filas(Filas.Length - 1), "No ordena por " & Columna)

        N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Registros: 10", N.Texto)
        Dim Pagina1 As Integer = Filas.Count(Function(F) N.Texto.Contains(" " & F & " "))
        Assert.True(Pagina1 <= 10)
        N.Evento(Enlace(N, "&gt;"))
        Assert.Equal("", N.ErrorServidor)
        Dim Pagina2 As Integer = Filas.Count(Function(F) N.Texto.Contains(" " & F & " "))
        Assert.Equal(Filas.Length, Pagina1 + Pagina2)
    End Sub

    ' Twelve rows of the test's own (ids 7800 to 7811) made by Insercion, where {0} is the id and {1}
    ' its two-digit number; the ids, as the list shows them.
    Private Shared Function InsertaFilas(ByVal DB As LORSANIX.DBNew_Class, ByVal Insercion As String) As String()
        Dim Filas As New List(Of String)
        For I As Integer = 0 To 11
            DB.EjecutaQuery(String.Format(Insercion, 7800 + I, I.ToString("00")))
            Filas.Add(CStr(7800 + I))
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

    ' The value the page shows in its text box Id.
    Private Shared Function Campo(ByVal N As Navegador, ByVal Id As String) As String
        Return Regex.Match(N.Html, "<input\b[^>]*\bid=""([^""]*_)?" & Id & """[^>]*>").Value.Split({"value="""}, StringSplitOptions.None).Skip(1).DefaultIfEmpty("""").First().Split(""""c)(0)
    End Function

    ' The error shown by the page (Common_Class.DisplayError), or "".
    Private Shared Function MensajeError(ByVal N As Navegador) As String
        Return Regex.Match(N.Html, "showErrorScript\('Error', '([^']*)'\)").Groups(1).Value
    End Function

    ' CAT-22: volumes from the catalogue menu: listed, searched, sorted and paged; one added on
    ' Volumen_ABC, edited from its row's link and deleted there.
    <Fact>
    Public Sub VolumenSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From Volumen Where IDVolumen Between 7800 And 7899; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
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
            Assert.Equal("1.25", Campo(N, "txtLadoFrontal"))
            N.Llena(N.Nombre("txtAltura"), "4").Llena(N.Nombre("txtVolumen"), "15")
            Modifica(N, "Volumen")
            Assert.Equal("15", DB.ObtienePrimerDato("Select Volumen From Volumen Where IDVolumen = 7850"))
            Assert.Equal("4", DB.ObtienePrimerDato("Select Altura From Volumen Where IDVolumen = 7850"))

            Borra(N, "Volumen", "Volumen_ABC\.aspx\?IDVolumen=7850", "Select Count(*) From Volumen Where IDVolumen = 7850")
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' CAT-22: a measure left empty stops the save before anything is stored (CDbl of the empty box),
    ' and a volume whose key is taken is refused by the database, the stored one untouched.
    <Fact>
    Public Sub VolumenSinMedidaOConLlaveRepetidaNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From Volumen Where IDVolumen Between 7800 And 7899; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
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
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
    ' CAT-24: equipment types from the equipment menu: listed, searched by name, sorted and paged; one
    ' added on TipoEquipo_ABC with its capacity type picked from the list, edited and deleted.
    <Fact>
    Public Sub TipoEquipoSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899; Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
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
            Assert.Equal("Montacargas Q8", Campo(N, "txtNombre"))
            N.Llena(N.Nombre("txtNombre"), "Patín Q8").Llena(N.Nombre("txtMaximoTarimas"), "1")
            Modifica(N, "TipoEquipo")
            Assert.Equal("Patín Q8|1", DB.ObtienePrimerDato("Select Concat(Nombre, '|', MaximoTarimas) From TipoEquipo Where IDTipoEquipo = 7850"))

            Borra(N, "TipoEquipo", "TipoEquipo_ABC\.aspx\?IDTipoEquipo=7850", "Select Count(*) From TipoEquipo Where IDTipoEquipo = 7850")
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' CAT-24: a type whose key is taken is refused by the database and the stored one keeps its name.
    <Fact>
    Public Sub TipoEquipoConLlaveRepetidaNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899; Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
            DB.EjecutaQuery("Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7899, 'Capacidad Q8');" &
                " Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values (7851, 7899, 'Original Q8', 'NO')")
            Dim N As Navegador = Firmado()
            N.Abre("/LORSANIX/Catalogos/TipoEquipo_ABC.aspx?IDTipoEquipo=0")
            N.Llena(N.Nombre("txtID"), "7851").Llena(N.Nombre("ddlTipoCapacidadEquipo"), "7899").Llena(N.Nombre("txtNombre"), "Otro Q8").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.NotEqual("", MensajeError(N))
            Assert.Equal("Original Q8", DB.ObtienePrimerDato("Select Nombre From TipoEquipo Where IDTipoEquipo = 7851"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' CAT-23: equipment from the equipment menu: listed, searched by name, sorted and paged; a lift
    ' truck added on Equipo_ABC with its type, state and dates, edited from its row and deleted.
    <Fact>
    Public Sub EquipoSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From Equipo Where IDEquipo Between 7800 And 7899; Delete From TipoEquipo Where IDTipoEquipo = 7898; Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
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
            Assert.Equal("Montacargas Q8", Campo(N, "txtNombreTipoEquipo"))
            Assert.Equal("10/7/2025", Campo(N, "txtFechaServicioSiguiente"))
            N.Llena(N.Nombre("txtIDEstadoEquipo"), "2").Llena(N.Nombre("txtIDUsuario"), "OPERADOR")
            Modifica(N, "Equipo")
            Assert.Equal("2|OPERADOR", DB.ObtienePrimerDato("Select Concat(IDEstadoEquipo, '|', IDUsuario) From Equipo Where IDEquipo = 7850"))

            Borra(N, "Equipo", "Equipo_ABC\.aspx\?IDEquipo=7850", "Select Count(*) From Equipo Where IDEquipo = 7850")
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' CAT-23: a date not in day/month/year form, or a previous service after the next one, is refused
    ' with its message and nothing is stored.
    <Fact>
    Public Sub EquipoConFechasInvalidasNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From Equipo Where IDEquipo Between 7800 And 7899; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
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
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
    ' CAT-25: the places each equipment type may not enter, from the equipment menu: listed with the
    ' type's and the warehouse's names, searched by type name, sorted and paged (its add/edit page is
    ' not in the sources).
    <Fact>
    Public Sub NoAccesoTipoEquipoSeListaBuscaOrdenaYPagina()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From NoAccesoTipoEquipo Where IDTipoEquipo Between 7800 And 7899; Delete From TipoEquipo Where IDTipoEquipo Between 7800 And 7899;" &
            " Delete From TipoCapacidadEquipo Where IDTipoCapacidadEquipo = 7899; Delete From Pasillo Where IDBodega = 1 And IDNave = 7890;" &
            " Delete From Sector Where IDBodega = 1 And IDNave = 7890; Delete From Area Where IDBodega = 1 And IDNave = 7890; Delete From Nave Where IDBodega = 1 And IDNave = 7890; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
            DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, 7890, 'Nave Q8'); Insert Into Area (IDBodega, IDNave, IDArea, Nombre) Values (1, 7890, 7890, 'Area Q8');" &
                " Insert Into Sector (IDBodega, IDNave, IDArea, IDSector, Nombre) Values (1, 7890, 7890, 7890, 'Sector Q8');" &
                " Insert Into Pasillo (IDBodega, IDNave, IDArea, IDSector, IDPasillo, Nombre) Values (1, 7890, 7890, 7890, 'Q8P', 'Pasillo Q8');" &
                " Insert Into TipoCapacidadEquipo (IDTipoCapacidadEquipo, Nombre) Values (7899, 'Capacidad Q8')")
            RecorreLista("men_IndexEquipo", "NoAccesoTipoEquipo", "TipoEquipo", "Q8N00", "IDTipoEquipo", InsertaFilas(DB, "Insert Into TipoEquipo (IDTipoEquipo, IDTipoCapacidadEquipo, Nombre, SurtePaquetes) Values ({0}, 7899, 'Q8N{1}', 'NO');" &
                    " Insert Into NoAccesoTipoEquipo (IDTipoEquipo, IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF) Values ({0}, 1, 7890, 7890, 7890, 'Q8P', 1, 1, 4, 1, 3)"))
            Dim N As Navegador = DesdeMenu("men_IndexEquipo", "NoAccesoTipoEquipo")
            Assert.Contains(" 7805 Q8N05 1 Bodega 1 7890 7890 7890 Q8P 1 1 4 1 3 ", N.Texto)
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' CAT-27: work stations from the catalogue menu: listed, searched by name, sorted and paged; one
    ' added on Estacion_ABC in warehouse 1, renamed from its row's link and deleted.
    <Fact>
    Public Sub EstacionSeListaAgregaModificaYBorra()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From Estacion Where IDEstacion Between 7800 And 7899; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
            RecorreLista("men_IndexCatalogo", "Estacion", "Nombre", "Q8S00", "IDEstacion", InsertaFilas(DB, "Insert Into Estacion (IDBodega, IDEstacion, Nombre) Values (1, {0}, 'Q8S{1}')"))
            DB.EjecutaQuery("Delete From Estacion Where IDEstacion Between 7800 And 7899")

            Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Estacion")
            Sigue(N, "Estacion_ABC\.aspx\?IDBodega=0&IDEstacion=0")
            N.Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDEstacion"), "7850").Llena(N.Nombre("txtNombre"), "Empaque Q8")
            Agrega(N)
            Assert.Equal("Empaque Q8", DB.ObtienePrimerDato("Select Nombre From Estacion Where IDBodega = 1 And IDEstacion = 7850"))

            N = DesdeMenu("men_IndexCatalogo", "Estacion")
            Sigue(N, "Estacion_ABC\.aspx\?IDBodega=1&IDEstacion=7850")
            Assert.Equal("Bodega 1", Campo(N, "txtNombreBodega"))
            N.Llena(N.Nombre("txtNombre"), "Embarque Q8")
            Modifica(N, "Estacion")
            Assert.Equal("Embarque Q8", DB.ObtienePrimerDato("Select Nombre From Estacion Where IDBodega = 1 And IDEstacion = 7850"))
            Borra(N, "Estacion", "Estacion_ABC\.aspx\?IDBodega=1&IDEstacion=7850", "Select Count(*) From Estacion Where IDEstacion = 7850")
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' CAT-27: a station added with no number takes the one after the highest; one whose number is taken
    ' in the warehouse is refused by the database, the stored one untouched.
    <Fact>
    Public Sub EstacionSinNumeroTomaElSiguienteYRepetidaNoSeGuarda()
        If EnOtroDominio() Then Return
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From Estacion Where IDEstacion Between 7800 And 7899; " & SinUsuario
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery(ConUsuario)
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
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub
End Class
