Imports System.Text.RegularExpressions
Imports Xunit

' CAT jobs of the warehouse layout and the yard: zones, storage locations (one and by block), the
' location finder, location labels, yard areas, bays and aisles; each reached from the catalogue
' menu and run through its pages. Test rows: keys 7700-7799 and names starting "Q7".
Public Class CatalogosUbicacionTests
    Inherits PruebaEnSitio

    Private Const LimpiaUsuario As String = "Delete From Usuario Where IDUsuario = 'Q7ADMIN'; Delete From UsuarioRol Where IDUsuario = 'Q7ADMIN';" &
        " Delete From PermisoBodega Where IDUsuario = 'Q7ADMIN'; Delete From UsuarioBodegaCompania Where IDUsuario = 'Q7ADMIN';" &
        " Delete From Sesion Where IDUsuario = 'Q7ADMIN'; Delete From VariablesPC Where IDUsuario = 'Q7ADMIN'"

    ' A browser signed in as the tests' own user Q7ADMIN (role 1, warehouse 1), so that no other
    ' sign-in of ADMIN closes its session halfway.
    Private Shared Function Firmado() As Navegador
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(LimpiaUsuario)
        DB.EjecutaQuery("Insert Into Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno)" &
            " Values ('Q7ADMIN', 1, 1, '20991231', '0B1E70FD850E54B20F79877B2361F7BF', 'Ubicaciones', 'Q7');" &
            " Insert Into UsuarioRol (IDUsuario, IDRol) Values ('Q7ADMIN', 1); Insert Into PermisoBodega (IDUsuario, IDBodega) Values ('Q7ADMIN', 1);" &
            " Insert Into UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) Values ('Q7ADMIN', 1, 1, 'SI')")
        Return Navegador.Firmado("Q7ADMIN")
    End Function

    ' Deletes the test's rows (Sql) and the user Q7ADMIN with its session and stored page values.
    Private Shared Sub Limpia(ByVal Sql As String)
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Sql & "; " & LimpiaUsuario)
    End Sub

    ' A signed-in browser that opens the catalogue menu and follows the link whose text is Texto.
    Private Shared Function DesdeMenu(ByVal Texto As String) As Navegador
        Dim N As Navegador = Firmado()
        N.Abre("/LORSANIX/Menu/men_IndexCatalogo.aspx")
        Dim M As Match = Regex.Match(N.Html, "<a href=""([^""]+)"">" & Regex.Escape(Texto) & "</a>")
        Assert.True(M.Success, "El menú no tiene el enlace " & Texto)
        N.Abre(M.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
        Return N
    End Function

    ' The postback target of the grid link (a sort header or a page number) whose text is Texto.
    Private Shared Function Enlace(ByVal N As Navegador, ByVal Texto As String) As String
        Dim M As Match = Regex.Match(N.Html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">" & Regex.Escape(Texto) & "</a>")
        If Not M.Success Then M = Regex.Match(N.Html, "__doPostBack\('([^']+)',''\)"">" & Regex.Escape(Texto) & "</a>")
        Assert.True(M.Success, "La página no tiene el enlace " & Texto)
        Return M.Groups(1).Value
    End Function

    ' The value the page shows in its text field Id.
    Private Shared Function Valor(ByVal N As Navegador, ByVal Id As String) As String
        Dim Campo As String = Regex.Match(N.Html, "<input\b[^>]*\bname=""" & Regex.Escape(N.Nombre(Id)) & """[^>]*>").Value
        Return System.Web.HttpUtility.HtmlDecode(Regex.Match(Campo, "\bvalue=""([^""]*)""").Groups(1).Value)
    End Function

    ' CAT-15: zones from the menu: add two through Zona_ABC, find them by name on the list, sort by
    ' name both ways, page them, edit one from its link and delete it.
    <Fact>
    Public Sub ZonasAltaBusquedaOrdenCambioYBaja()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Const Zonas As String = "Delete From Zona Where IDZona Between 7700 And 7799"
        Limpia(Zonas)
        Try
            Dim N As Navegador = DesdeMenu("Zonas")
            Assert.Equal("Catalogos/Zona.aspx", N.Pagina)
            Assert.Contains("Zona_ABC.aspx?IDZona=0", N.Html)
            For Each Zona As String() In {New String() {"7701", "Q7 Zona Norte"}, New String() {"7702", "Q7 Zona Sur"}}
                N.Abre("/LORSANIX/Catalogos/Zona_ABC.aspx?IDZona=0")
                N.Llena(N.Nombre("txtID"), Zona(0)).Llena(N.Nombre("txtNombre"), Zona(1)).Llena(N.Nombre("txtNmonico"), "Q7").Clic(N.Nombre("cmdAceptar"))
                Assert.Contains("Información agregada", N.Html)
            Next
            Assert.Equal("Q7 Zona Sur", DB.ObtienePrimerDato("Select Nombre From Zona Where IDZona = 7702"))

            N.Abre("/LORSANIX/Catalogos/Zona.aspx")
            N.Llena(N.Nombre("ddlBusqueda"), "Nombre").Llena(N.Nombre("txtBusqueda"), "Q7 Zona").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Matches("Q7 Zona Norte.*Q7 Zona Sur.*Registros: 2", N.Texto)
            N.Evento(Enlace(N, "Nombre"))
            Assert.Matches("Q7 Zona Norte.*Q7 Zona Sur", N.Texto)
            N.Evento(Enlace(N, "Nombre"))
            Assert.Matches("Q7 Zona Sur.*Q7 Zona Norte", N.Texto)

            Dim Editar As String = Regex.Match(N.Html, "href=""(Zona_ABC.aspx\?IDZona=7702)""").Groups(1).Value
            For IDZona As Integer = 7710 To 7719
                DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre, Nmonico) Values (" & IDZona & ", 'Q7 Zona " & IDZona & "', 'Q7')")
            Next
            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
            Assert.Contains("Registros: 10", N.Texto)
            N.Llena(N.Nombre("chkPaginacion"), "on").Evento(Enlace(N, "&gt;"))
            Assert.Matches("Q7 Zona 7718.*Q7 Zona 7719.*Registros: 2", N.Texto)
            Assert.DoesNotContain("Q7 Zona Norte", N.Texto)

            N.Abre(Editar)
            Assert.Equal("Q7 Zona Sur", Valor(N, "txtNombre"))
            N.Llena(N.Nombre("txtNombre"), "Q7 Zona Poniente").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("Catalogos/Zona.aspx", N.Pagina)
            Assert.Equal("Q7 Zona Poniente", DB.ObtienePrimerDato("Select Nombre From Zona Where IDZona = 7702"))

            N.Abre("/LORSANIX/Catalogos/Zona_ABC.aspx?IDZona=7702").Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/Zona.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Zona Where IDZona = 7702"))
        Finally
            Limpia(Zonas)
        End Try
    End Sub

    ' CAT-15: a zone key already used is refused by the database; the page shows the error and
    ' the first zone keeps its name.
    <Fact>
    Public Sub ZonaConLlaveRepetidaMuestraElError()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Const Zonas As String = "Delete From Zona Where IDZona Between 7700 And 7799"
        Limpia(Zonas)
        Try
            DB.EjecutaQuery("Insert Into Zona (IDZona, Nombre, Nmonico) Values (7703, 'Q7 Zona Centro', 'Q7')")
            Dim N As Navegador = Firmado()
            N.Abre("/LORSANIX/Catalogos/Zona_ABC.aspx?IDZona=0")
            N.Llena(N.Nombre("txtID"), "7703").Llena(N.Nombre("txtNombre"), "Q7 Otra").Llena(N.Nombre("txtNmonico"), "Q7").Clic(N.Nombre("cmdAceptar"))
            Assert.Contains("Cannot insert duplicate key", N.Html)
            Assert.DoesNotContain("Información agregada", N.Html)
            Assert.Equal("Q7 Zona Centro", DB.ObtienePrimerDato("Select Nombre From Zona Where IDZona = 7703"))
        Finally
            Limpia(Zonas)
        End Try
    End Sub
End Class
