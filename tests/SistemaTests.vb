' Each test drives the site through a Navegador, usually one from Navegador.Firmado(), and opens
' or clicks pages on it. It then checks the server error text (expected ""), the status code, the
' page reached and the HTML or visible text. Tests that also read the session or the Sesion and
' Usuario tables return early when EnOtroDominio() is true. The last test uses a second signed-in
' Navegador, so one user can act on another user's session.
Imports Xunit

' SYS jobs: start page, menus, sign-out, access checks, error pages.
Public Class SistemaTests
    Inherits PruebaEnSitio

    <Fact>
    Public Sub InicioLlevaAlIndiceConSusMenus()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/default.aspx")
        Assert.Equal("", N.ErrorServidor)
        ' Pagina is the path under /LORSANIX, so opening default.aspx must end on Index.aspx.
        Assert.Equal("Index.aspx", N.Pagina)
        Assert.Contains("/LORSANIX/Menu/men_IndexCatalogo.aspx", N.Html)
    End Sub

    <Fact>
    Public Sub IndiceSinCompaniaCierraLaSesion()
        ' This navigator is built with only a user name and has not gone through Firmado, so its
        ' session lacks what the sign-in stores; Index answers with a 302 redirect instead of the
        ' page.
        Dim N As New Navegador("ADMIN")
        N.Abre("/LORSANIX/Index.aspx")
        Assert.Equal(302, N.Estado)
    End Sub

    ''' <summary>
    ''' Each row pairs a menu page with a link its HTML must contain; a folder-only value such as
    ''' "/LORSANIX/Catalogos/" is met by any link into that folder.
    ''' </summary>
    <Theory>
    <InlineData("men_IndexCatalogo", "/LORSANIX/Catalogos/Anden.aspx")>
    <InlineData("men_IndexEquipo", "/LORSANIX/Catalogos/")>
    <InlineData("men_IndexManejoFisico", "/LORSANIX/Salidas/")>
    <InlineData("men_IndexSeguridadSistema", "/LORSANIX/Catalogos/Usuario.aspx")>
    <InlineData("men_IndexSistema", "/LORSANIX/Catalogos/")>
    <InlineData("men_IndexVisualizacion", "/LORSANIX/Monitoreo/")>
    <InlineData("men_IndexTransporte", "/LORSANIX/Cita/")>
    Public Sub MenuDeAreaMuestraSusEnlaces(ByVal Menu As String, ByVal Enlace As String)
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Menu/" & Menu & ".aspx")
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal(200, N.Estado)
        Assert.Contains("ADMIN", N.Texto)
        Assert.Contains(Enlace, N.Html)
    End Sub

    ' SYS: from the start page by the menus' Spanish texts: Catálogos, then Andenes.
    <Fact>
    Public Sub IndiceLlevaPorSusTextosAlMenuYASuPagina()
        Dim N As Navegador = Navegador.Firmado()
        ' Abre returns the navigator, so Liga can follow the link by its visible text from the
        ' page just opened.
        N.Abre("/LORSANIX/Index.aspx").Liga("Catálogos")
        Assert.Equal("Menu/men_IndexCatalogo.aspx", N.Pagina)
        N.Liga("Andenes")
        Assert.Equal("", N.ErrorServidor)
        Assert.Equal("Catalogos/Anden.aspx", N.Pagina)
    End Sub

    <Fact>
    Public Sub MenuDeTransporteLlevaAEmbarques()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Menu/Transporte/men_trans_Embarque.aspx")
        N.ClicImagen("ImgArmadoEmbarque")
        Assert.Contains("sld_Embarques.aspx", N.Pagina)
    End Sub

    <Fact>
    Public Sub MenuGraficoMuestraModulosYSubmodulos()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Menu/IndexAyuda.aspx")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Seguridad del sistema ...", N.Texto)
        ' The second request opens the help menu for one node chosen by fixed query ids; its text
        ' must list that node's submodule.
        N.Abre("/LORSANIX/Menu/men_IndexAyuda.aspx?IDSistema=1&IDModulo=6&IDSubmodulo=0&NodoRaiz=1")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("Roles de usuario", N.Texto)
    End Sub

    <Fact>
    Public Sub FirmaDeOficinaSeDetieneEnLaLicencia()
        ' The install has no licence: the sign-in page stops in Licencia_Class before its form.
        Dim N As New Navegador("")
        N.Abre("/LORSANIX/Personal/prs_LogIn.aspx")
        Assert.Contains("Licencia_Class", N.ErrorServidor)
        Assert.DoesNotContain("txtUser", N.Html)
    End Sub

    <Fact>
    Public Sub SalirCierraLaSesion()
        If EnOtroDominio() Then Return
        Dim N As Navegador = Navegador.Firmado()
        ' The session id is read before the sign-out, because FechaHoraFin of that Sesion row is
        ' what proves the session ended.
        Dim IDSesion As String = CStr(N.LeeSesion("IDSesion"))
        N.Abre("/LORSANIX/Personal/prs_LogOut.aspx")
        N.Clic("cmdAceptar")
        Assert.Equal("", N.ErrorServidor)
        Assert.NotEqual("", New LORSANIX.DBNew_Class().ObtienePrimerDato("Select FechaHoraFin From Sesion Where IDSesion = " & IDSesion))
    End Sub

    <Fact>
    Public Sub PaginaSinPermisoLlevaAAccesoInvalido()
        If EnOtroDominio() Then Return
        ' A signed-in user (its session open) whose role has no permission for the page.
        DatosPrueba.CreaUsuario("Z9SIN")
        ' The Finally block deletes the user whether or not the assertion passes.
        Try
            Dim N As Navegador = Navegador.Firmado("Z9SIN")
            ' This overwrites the Rol that the sign-in stored, so the page's permission check sees
            ' role 999.
            N.PonSesion("Rol", 999L)
            N.Abre("/LORSANIX/Personal/prs_DesfirmarUsuario.aspx")
            Assert.Equal("Personal/prs_InvalidAccess.aspx", N.Pagina)
        Finally
            DatosPrueba.BorraUsuario("Z9SIN")
        End Try
    End Sub

    <Fact>
    Public Sub DesconectaUnUsuarioFirmado()
        If EnOtroDominio() Then Return
        ' OPERADOR signs in on a separate navigator, so an open session exists for ADMIN to
        ' disconnect.
        Dim Otro As Navegador = Navegador.Firmado("OPERADOR", "Lorsanix2024")
        Dim IDSesion As String = CStr(Otro.LeeSesion("IDSesion"))
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Personal/prs_DesfirmarUsuario.aspx")
        Assert.Equal("", N.ErrorServidor)
        Assert.Contains("OPERADOR", N.Texto)
        ' The lazy, Singleline match runs from the OPERADOR cell to the first input named ending
        ' in chkBorrar, which gives the generated name of that row's checkbox.
        Dim Casilla As String = Text.RegularExpressions.Regex.Match(N.Html, ">OPERADOR</td>.*?name=""([^""]*chkBorrar)""", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
        ' "on" is the value a browser posts for a ticked checkbox.
        N.Llena(Casilla, "on").Clic("cmdDesconectar")
        Assert.Equal("", N.ErrorServidor)
        Dim DB As New LORSANIX.DBNew_Class
        Assert.NotEqual("", DB.ObtienePrimerDato("Select FechaHoraFin From Sesion Where IDSesion = " & IDSesion))
        Assert.Equal("1", DB.ObtienePrimerDato("Select IDEstadoUsuario From Usuario Where IDUsuario = 'OPERADOR'"))
    End Sub
End Class
