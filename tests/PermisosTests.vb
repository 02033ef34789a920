Imports System.Text.RegularExpressions
Imports Xunit

' SEC-05 to SEC-07: building permissions per user, role permissions and the menu/permission
' structure browser, each reached from the security menu (men_IndexSeguridadSistema).
Public Class PermisosTests
    Inherits PruebaEnSitio

    Private Const Menu As String = "/LORSANIX/Menu/men_IndexSeguridadSistema.aspx"

    ' Every row the tests write: ids starting Q2, numbers 7200-7299.
    Private Const Limpia As String =
        "Delete From PermisoNave Where IDUsuario Like 'Q2%';" &
        " Delete From Nave Where IDBodega = 1 And IDNave Between 7200 And 7299;" &
        " Delete From UsuarioBodegaCompania Where IDUsuario Like 'Q2%';" &
        " Delete From UsuarioRol Where IDUsuario Like 'Q2%';" &
        " Delete From Sesion Where IDUsuario Like 'Q2%';" &
        " Delete From VariablesPC Where IDUsuario Like 'Q2%';" &
        " Delete From Usuario Where IDUsuario Like 'Q2%'"

    ' Signs in as a role-1 user of the tests' own (Q2USR, ADMIN's password), so that no other
    ' test's sign-in as ADMIN closes this session.
    Private Shared Function Firmado(ByVal DB As DBNew_Class) As Navegador
        DB.EjecutaQuery(Limpia)
        DB.EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, Nombre, ApellidoPaterno, FechaCaducidad)" &
                        " Select 'Q2USR', 1, 1, Password, 'Usuario Q2', 'Paterno', FechaCaducidad From Usuario Where IDUsuario = 'ADMIN'")
        DB.EjecutaQuery("Insert Into UsuarioRol (IDUsuario, IDRol) Values ('Q2USR', 1)")
        DB.EjecutaQuery("Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('Q2USR', 1, 1, 'SI')")
        Return Navegador.Firmado("Q2USR", "Lorsanix2024")
    End Function

    ' Opens the security menu and follows its link to Pagina.
    Private Shared Function DesdeElMenu(ByVal N As Navegador, ByVal Pagina As String) As Navegador
        N.Abre(Menu)
        Dim Liga As String = Regex.Match(N.Html, "href=""([^""]*/" & Pagina & ")""").Groups(1).Value
        Assert.NotEqual("", Liga)
        N.Abre(Liga)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal("Catalogos/" & Pagina, N.Pagina)
        Return N
    End Function

    ' Where a button's onclick goes (location.href='...').
    Private Shared Function Destino(ByVal N As Navegador, ByVal Boton As String) As String
        Dim Etiqueta As String = Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "<input\b[^>]*\bid=""" & Boton & """[^>]*>").Value)
        Return Regex.Match(Etiqueta, "location\.href='([^']*)'").Groups(1).Value
    End Function

    ' The postback target of the grid link (header or pager) whose text is Texto.
    Private Shared Function Liga(ByVal N As Navegador, ByVal Texto As String) As String
        For Each M As Match In Regex.Matches(N.Html, "<a\b[^>]*href=""javascript:__doPostBack\(([^)]*)\)""[^>]*>([^<]*)</a>")
            If Web.HttpUtility.HtmlDecode(M.Groups(2).Value).Trim() = Texto Then
                Return Regex.Match(Web.HttpUtility.HtmlDecode(M.Groups(1).Value), "'([^']*)'").Groups(1).Value
            End If
        Next
        Throw New Xunit.Sdk.XunitException("Sin liga " & Texto & " en " & N.Pagina)
    End Function

    ' Text of the grid rows in order, as shown.
    Private Shared Function Posicion(ByVal N As Navegador, ByVal Texto As String) As Integer
        Return N.Texto.IndexOf(Texto)
    End Function

#Region "SEC-05"
    ' Two users of the test's own (Q2ADM administrative, Q2OPE operational) and buildings
    ' 7200-7211 of warehouse 1.
    Private Shared Function PreparaNaves(ByVal DB As DBNew_Class) As Navegador
        Dim N As Navegador = Firmado(DB)
        DB.EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, Nombre, ApellidoPaterno, ApellidoMaterno, FechaCaducidad) Values" &
                        " ('Q2ADM', 1, 1, 'x', 'Admin Q2', 'Paterno', 'Materno', '2099-12-31'), ('Q2OPE', 1, 2, 'x', 'Operador Q2', 'Paterno', 'Materno', '2099-12-31')")
        For IDNave As Integer = 7200 To 7211
            DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (1, " & IDNave & ", 'Nave Q2 " & IDNave & "')")
        Next
        Return N
    End Function

    ' Adds a building permission through PermisoNave_ABC opened for a new row.
    Private Shared Sub AgregaPermisoNave(ByVal N As Navegador, ByVal Alta As String, ByVal IDUsuario As String, ByVal IDNave As Integer)
        N.Abre(Alta)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        N.Llena(N.Nombre("txtIDUsuario"), IDUsuario).Llena(N.Nombre("txtIDBodega"), "1").Llena(N.Nombre("txtIDNave"), CStr(IDNave))
        N.Clic(N.Nombre("cmdAceptar"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    Private Shared Function CuentaNaves(ByVal DB As DBNew_Class, ByVal IDUsuario As String) As String
        Return DB.ObtienePrimerDato("Select Count(*) From PermisoNave Where IDUsuario = '" & IDUsuario & "'")
    End Function

    ' SEC-05: from the menu, an administrative user gets two buildings through the add page; the
    ' list finds them by user, sorts by building both ways and pages; the edit page shows one and
    ' deletes it.
    <Fact>
    Public Sub PermisoNaveSeAgregaBuscaOrdenaPaginaYBorra()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaNaves(DB)
        Try
            DesdeElMenu(N, "PermisoNave.aspx")
            Assert.Contains("Buscar por", N.Texto)
            Dim Alta As String = Destino(N, "cmdAlta")
            AgregaPermisoNave(N, Alta, "Q2ADM", 7200)
            AgregaPermisoNave(N, Alta, "Q2ADM", 7201)
            Assert.Equal("2", CuentaNaves(DB, "Q2ADM"))
            For IDNave As Integer = 7202 To 7211
                DB.EjecutaQuery("Insert Into PermisoNave (IDUsuario, IDBodega, IDNave) Values ('Q2ADM', 1, " & IDNave & ")")
            Next

            N.Abre("/LORSANIX/Catalogos/PermisoNave.aspx")
            N.Llena(N.Nombre("ddlBusqueda"), "IDUsuario").Llena(N.Nombre("txtBusqueda"), "Q2ADM").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("Nave Q2 7200", N.Texto)
            Assert.Contains("Registros: 12", N.Texto)

            N.Evento(Liga(N, "IDNave"))
            Assert.True(Posicion(N, "Nave Q2 7200") < Posicion(N, "Nave Q2 7201"))
            N.Evento(Liga(N, "IDNave"))
            Assert.True(Posicion(N, "Nave Q2 7211") < Posicion(N, "Nave Q2 7210"))

            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
            Assert.Contains("Registros: 10", N.Texto)
            ' A browser posts a ticked box without a value attribute as "on".
            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(Liga(N, ">"))
            Assert.Contains("Registros: 2", N.Texto)

            N.Abre(Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "href=""([^""]*PermisoNave_ABC\.aspx\?IDUsuario=Q2ADM&amp;IDBodega=1&amp;IDNave=7211)""").Groups(1).Value))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Contains("value=""Nave Q2 7211""", N.Html)
            Assert.Contains("value=""Modificar""", N.Html)
            N.Clic(N.Nombre("cmdBorrar"))
            Assert.True(N.ErrorServidor = "", N.ErrorServidor)
            Assert.Equal("Catalogos/PermisoNave.aspx", N.Pagina)
            Assert.Equal("11", CuentaNaves(DB, "Q2ADM"))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' Adds IDUsuario's first building, then SegundaNave: the second add shows Mensaje and only the
    ' first permission is stored.
    Private Shared Sub SegundoPermisoNaveSeRechaza(ByVal IDUsuario As String, ByVal SegundaNave As Integer, ByVal Mensaje As String)
        Dim DB As New DBNew_Class
        Dim N As Navegador = PreparaNaves(DB)
        Try
            Dim Alta As String = "/LORSANIX/Catalogos/PermisoNave_ABC.aspx?IDUsuario=0&IDBodega=0&IDNave=0"
            AgregaPermisoNave(N, Alta, IDUsuario, 7200)
            Assert.Contains("showErrorScript('Agrega'", N.Html)
            AgregaPermisoNave(N, Alta, IDUsuario, SegundaNave)
            Assert.Contains(Mensaje, N.Html)
            Assert.Equal("1", CuentaNaves(DB, IDUsuario))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' SEC-05: an operational user may hold one building only; a second one is refused with the
    ' page's message.
    <Fact>
    Public Sub UsuarioOperativoSoloTieneUnaNave()
        If EnOtroDominio() Then Return
        SegundoPermisoNaveSeRechaza("Q2OPE", 7201, "no puede tener permiso a más de una nave")
    End Sub

    ' SEC-05: the same user, warehouse and building twice is refused by the key.
    <Fact>
    Public Sub PermisoNaveDuplicadoSeRechaza()
        If EnOtroDominio() Then Return
        SegundoPermisoNaveSeRechaza("Q2ADM", 7200, "showErrorScript('Error'")
    End Sub
#End Region
End Class
