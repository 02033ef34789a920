Imports System.Text.RegularExpressions
Imports Xunit

' SEC jobs: users, their roles, their warehouse/company access and their warehouse permissions,
' each from the security menu through its list and _ABC pages, on rows of their own (ids Q1...).
Public Class SeguridadTests
    Inherits PruebaEnSitio

    ' The site's culture (web.config globalization es-MX), which the test host does not set on the
    ' request's thread: the pages read dates as dd/mm/yyyy.
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-MX")
    End Sub

    ' Opens the security menu and follows its link whose text is Texto.
    Private Shared Sub DesdeMenu(ByVal N As Navegador, ByVal Texto As String)
        N.Abre("/LORSANIX/Menu/men_IndexSeguridadSistema.aspx")
        Dim Liga As Match = Regex.Match(N.Html, "href=""([^""]*)"">" & Texto & "</a>")
        Assert.True(Liga.Success, "El menu no tiene la liga " & Texto)
        N.Abre(Liga.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' The postback target of the grid's link (sort header or page number) whose text is Texto.
    Private Shared Function Enlace(ByVal N As Navegador, ByVal Texto As String) As String
        Dim Liga As Match = Regex.Match(Web.HttpUtility.HtmlDecode(N.Html), "__doPostBack\('([^']*)',''\)""[^>]*>" & Texto & "</a>")
        Assert.True(Liga.Success, "La pagina no tiene la liga " & Texto)
        Return Liga.Groups(1).Value
    End Function

    ' Opens the link of the list whose address holds Destino.
    Private Shared Sub SigueLiga(ByVal N As Navegador, ByVal Destino As String)
        Dim Liga As Match = Regex.Match(N.Html, "href=""([^""]*" & Regex.Escape(Destino) & "[^""]*)""")
        Assert.True(Liga.Success, "La lista no tiene la liga " & Destino)
        N.Abre(Web.HttpUtility.HtmlDecode(Liga.Groups(1).Value))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' A user of the tests, active (not connected) and operative unless told.
    Private Shared Sub UsuarioDePrueba(ByVal DB As DBNew_Class, ByVal IDUsuario As String, ByVal Nombre As String,
                                       Optional ByVal IDEstado As Integer = 1, Optional ByVal IDTipo As Integer = 2)
        DB.EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, Password, FechaCaducidad, Nombre, ApellidoPaterno)" &
                        " Values ('" & IDUsuario & "', " & IDEstado & ", " & IDTipo & ", '', '2099-12-31', '" & Nombre & "', 'Prueba')")
    End Sub

    ' Removes the rows of the tests' users and the search/paging the list pages kept for ADMIN.
    Private Shared Sub Limpia(ByVal DB As DBNew_Class)
        DB.EjecutaQuery("Delete From UsuarioImpresora Where IDUsuario Like 'Q1%' Or IDImpresora Between 7100 And 7199;" &
                        " Delete From Impresora Where IDImpresora Between 7100 And 7199;" &
                        " Delete From PermisoNave Where IDUsuario Like 'Q1%';" &
                        " Delete From PermisoBodega Where IDUsuario Like 'Q1%';" &
                        " Delete From UsuarioBodegaCompania Where IDUsuario Like 'Q1%';" &
                        " Delete From UsuarioRol Where IDUsuario Like 'Q1%' Or IDRol Between 7100 And 7199;" &
                        " Delete From Rol Where IDRol Between 7100 And 7199;" &
                        " Delete From Usuario Where IDUsuario Like 'Q1%';" &
                        " Delete From VariablesPC Where IDUsuario = 'ADMIN' And (NombreVariable Like '/LORSANIX/Catalogos/Usuario%' Or NombreVariable Like '/LORSANIX/Catalogos/PermisoBodega%')")
    End Sub

    ' SEC-01: from the security menu the user list searches, sorts and pages; a user opened from
    ' the list is changed and then deleted from its page.
    <Fact>
    Public Sub UsuariosSeBuscanOrdenanPaginanModificanYBorran()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            For i As Integer = 1 To 11
                UsuarioDePrueba(DB, "Q1U" & i.ToString("00"), "Usuario Q1 " & i.ToString("00"))
            Next
            Dim N As Navegador = Navegador.Firmado()
            DesdeMenu(N, "Usuarios")
            Assert.Contains("OPERADOR", N.Texto)
            N.Llena(N.Nombre("ddlBusqueda"), "IDUsuario").Llena(N.Nombre("txtBusqueda"), "Q1U").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.DoesNotContain("OPERADOR", N.Texto)
            Assert.Contains("Registros: 11", N.Texto)
            N.Evento(Enlace(N, "Nombre"))
            N.Evento(Enlace(N, "Nombre"))
            Assert.True(N.Texto.IndexOf("Q1U11") < N.Texto.IndexOf("Q1U01"), "Nombre descendente")
            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
            Assert.Contains("Registros: 10", N.Texto)
            N.Evento(Enlace(N, "2"))
            Assert.Contains("Registros: 1 ", N.Texto)
            SigueLiga(N, "Usuario_ABC.aspx?IDUsuario=Q1U11")
            Assert.Contains("value=""Usuario Q1 11""", N.Html)
            N.Llena(N.Nombre("txtNombre"), "Usuario Q1 cambiado").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("Catalogos/Usuario.aspx", N.Pagina)
            Assert.Equal("Usuario Q1 cambiado", DB.ObtienePrimerDato("Select Nombre From Usuario Where IDUsuario = 'Q1U11'"))
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=Q1U11").Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/Usuario.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Usuario Where IDUsuario = 'Q1U11'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' SEC-01: the list's search by expiry date reads the date as dd/mm/yyyy; another form is refused
    ' with its message and the list stays as it was.
    <Fact>
    Public Sub UsuariosSeBuscanPorFechaDeCaducidad()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            UsuarioDePrueba(DB, "Q1F01", "Usuario Q1 fecha")
            DB.EjecutaQuery("Update Usuario Set FechaCaducidad = '2098-06-15' Where IDUsuario = 'Q1F01'")
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Usuario.aspx")
            N.Llena(N.Nombre("ddlBusqueda"), "FechaCaducidad").Llena(N.Nombre("txtBusqueda"), "15/06/2098").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Q1F01", N.Texto)
            Assert.DoesNotContain("OPERADOR", N.Texto)
            N.Llena(N.Nombre("txtBusqueda"), "2098-06-15").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("El formato de la fecha de caducidad es incorrecta", N.Html)
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' SEC-01: a change keeps the expiry date today or later and in dd/mm/yyyy; otherwise the page
    ' says so and the user is left unchanged.
    <Fact>
    Public Sub UsuarioNoSeModificaConFechaDeCaducidadInvalida()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            UsuarioDePrueba(DB, "Q1F02", "Usuario Q1 fecha")
            Dim N As Navegador = Navegador.Firmado()
            For Each Caso As String() In {New String() {"01/01/2000", "La fecha de caducidad debe ser mayor o igual a la fecha de hoy"},
                                          New String() {"2099-12-31", "El formato de la fecha de caducidad es incorrecto"}}
                N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=Q1F02")
                N.Llena(N.Nombre("txtNombre"), "Usuario Q1 cambiado").Llena(N.Nombre("txtFechaCaducidad"), Caso(0)).Clic(N.Nombre("cmdAceptar"))
                Assert.Equal("", N.ErrorServidor)
                Assert.Contains(Caso(1), N.Html)
                Assert.Equal("Usuario Q1 fecha", DB.ObtienePrimerDato("Select Nombre From Usuario Where IDUsuario = 'Q1F02'"))
            Next
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' SEC-01: changing an inactive user asks the licence for its user count; with no licence
    ' installed the change stops there and the user is left unchanged.
    <Fact>
    Public Sub UsuarioInactivoSeDetieneEnLaLicenciaAlModificarse()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            UsuarioDePrueba(DB, "Q1I01", "Usuario Q1 inactivo", 4)
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=Q1I01")
            N.Llena(N.Nombre("txtNombre"), "Usuario Q1 cambiado").Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("Licencia_Class.licUsuarios", N.ErrorServidor)
            Assert.Equal("Usuario Q1 inactivo", DB.ObtienePrimerDato("Select Nombre From Usuario Where IDUsuario = 'Q1I01'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' SEC-01: on a new user, ticking "go on to warehouse/company" is kept for the user and shown
    ' ticked the next time the page opens (the add itself stops at the licence).
    <Fact>
    Public Sub UsuarioNuevoRecuerdaSeguirABodegaCompania()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            Dim N As Navegador = Navegador.Firmado()
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=0")
            N.Llena(N.Nombre("chkUsuarioBodegaCompania"), "on").Evento(N.Nombre("chkUsuarioBodegaCompania"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Equal("True", DB.ObtienePrimerDato("Select Valor From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable = '/LORSANIX/Catalogos/Usuario_ABC.aspx.URLDestino'"))
            N.Abre("/LORSANIX/Catalogos/Usuario_ABC.aspx?IDUsuario=0")
            Assert.Matches("<input[^>]*id=""chkUsuarioBodegaCompania""[^>]*checked", N.Html)
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' A role of the tests (ids 7100-7199).
    Private Shared Sub RolDePrueba(ByVal DB As DBNew_Class, ByVal IDRol As Integer)
        DB.EjecutaQuery("Insert Into Rol (IDRol, Nombre) Values (" & IDRol & ", 'Rol Q1 " & IDRol & "')")
    End Sub

    ' Adds the role IDRol to the user through UsuarioRol_ABC.
    Private Shared Sub AgregaRol(ByVal N As Navegador, ByVal IDUsuario As String, ByVal IDRol As Integer)
        N.Abre("/LORSANIX/Catalogos/UsuarioRol_ABC.aspx?IDUsuario=0&IDRol=0")
        N.Llena(N.Nombre("txtIDUsuario"), IDUsuario).Llena(N.Nombre("txtIDRol"), CStr(IDRol)).Clic(N.Nombre("cmdAceptar"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' SEC-02: from the security menu the user-role list searches (by user and by role), sorts and
    ' pages; a role added on its page shows in the list, opens from it and is deleted there.
    <Fact>
    Public Sub RolesDeUsuarioSeBuscanOrdenanPaginanAgreganYBorran()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            RolDePrueba(DB, 7100)
            For i As Integer = 1 To 11
                UsuarioDePrueba(DB, "Q1R" & i.ToString("00"), "Usuario Q1 " & i.ToString("00"))
                DB.EjecutaQuery("Insert Into UsuarioRol (IDUsuario, IDRol) Values ('Q1R" & i.ToString("00") & "', 7100)")
            Next
            UsuarioDePrueba(DB, "Q1R12", "Usuario Q1 12")
            Dim N As Navegador = Navegador.Firmado()
            AgregaRol(N, "Q1R12", 7100)
            Assert.Contains("Informaci", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R12' And IDRol = 7100"))
            DesdeMenu(N, "Roles de usuario")
            Assert.Contains("OPERADOR", N.Texto)
            N.Llena(N.Nombre("ddlBusqueda"), "IDRol").Llena(N.Nombre("txtBusqueda"), "7100").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.DoesNotContain("OPERADOR", N.Texto)
            Assert.Contains("Registros: 12", N.Texto)
            N.Llena(N.Nombre("ddlBusqueda"), "IDUsuario").Llena(N.Nombre("txtBusqueda"), "Q1R").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("Registros: 12", N.Texto)
            N.Evento(Enlace(N, "Nombre Usuario"))
            N.Evento(Enlace(N, "Nombre Usuario"))
            Assert.True(N.Texto.IndexOf("Q1R12") < N.Texto.IndexOf("Q1R01"), "Nombre descendente")
            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
            Assert.Contains("Registros: 10", N.Texto)
            N.Evento(Enlace(N, "2"))
            Assert.Contains("Registros: 2 ", N.Texto)
            SigueLiga(N, "UsuarioRol_ABC.aspx?IDUsuario=Q1R12&amp;IDRol=7100")
            Assert.Contains("value=""Rol Q1 7100""", N.Html)
            N.Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/UsuarioRol.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R12'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

    ' SEC-02: an operative user holds one role only; an administrative one takes a second role but
    ' not the same role twice (the duplicate key is refused and shown).
    <Fact>
    Public Sub RolDeUsuarioOperativoEsUnoYNoSeRepite()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Limpia(DB)
        Try
            RolDePrueba(DB, 7100)
            RolDePrueba(DB, 7101)
            UsuarioDePrueba(DB, "Q1R20", "Usuario Q1 operativo")
            UsuarioDePrueba(DB, "Q1R21", "Usuario Q1 administrativo", IDTipo:=1)
            DB.EjecutaQuery("Insert Into UsuarioRol (IDUsuario, IDRol) Values ('Q1R20', 7100), ('Q1R21', 7100)")
            Dim N As Navegador = Navegador.Firmado()
            AgregaRol(N, "Q1R20", 7101)
            Assert.Contains("El usuario es de tipo operativo no puede tener m", N.Html)
            Assert.Equal("1", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R20'"))
            AgregaRol(N, "Q1R21", 7101)
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R21'"))
            AgregaRol(N, "Q1R21", 7101)
            Assert.Contains("showErrorScript('Error'", N.Html)
            Assert.Equal("2", DB.ObtienePrimerDato("Select Count(*) From UsuarioRol Where IDUsuario = 'Q1R21'"))
        Finally
            Limpia(DB)
        End Try
    End Sub

End Class
