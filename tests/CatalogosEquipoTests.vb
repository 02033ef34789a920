Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Xunit

' CAT-22 to CAT-28: warehouse layout, docks, yard and equipment catalogues (volumes, equipment,
' equipment types, places a type may not enter, stations and their locations), each reached from its
' area menu, listed, searched, sorted and paged, and kept through its _ABC page.
Public Class CatalogosEquipoTests
    Inherits PruebaEnSitio

    ' The list page of Pagina as the user reaches it: the area menu's link to it, followed.
    Private Shared Function DesdeMenu(ByVal Menu As String, ByVal Pagina As String) As Navegador
        Dim N As Navegador = Navegador.Firmado()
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
    ' the rest on page 2. The user's saved search and paging are cleared afterwards.
    Private Shared Sub RecorreLista(ByVal Menu As String, ByVal Pagina As String, ByVal CampoBusca As String, ByVal ValorBusca As String,
                                    ByVal Columna As String, ByVal Filas As String())
        Dim DB As New LORSANIX.DBNew_Class
        Dim Limpia As String = "Delete From VariablesPC Where IDUsuario = 'ADMIN' And NombreVariable Like '/LORSANIX/Catalogos/" & Pagina & ".aspx.%'"
        DB.EjecutaQuery(Limpia)
        Try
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
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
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
        Dim Limpia As String = "Delete From Volumen Where IDVolumen Between 7800 And 7899"
        DB.EjecutaQuery(Limpia)
        Try
            Dim Filas As New List(Of String)
            For I As Integer = 0 To 11
                DB.EjecutaQuery("Insert Into Volumen (IDVolumen, LadoFrontal, Altura, Profundidad, Volumen) Values (" & (7800 + I) & ", 1.5, 2, 3, 9)")
                Filas.Add(CStr(7800 + I))
            Next
            RecorreLista("men_IndexCatalogo", "Volumen", "IDVolumen", "7800", "IDVolumen", Filas.ToArray())
            DB.EjecutaQuery(Limpia)

            Dim N As Navegador = DesdeMenu("men_IndexCatalogo", "Volumen")
            Sigue(N, "Volumen_ABC\.aspx\?IDVolumen=0")
            N.Llena(N.Nombre("txtID"), "7850").Llena(N.Nombre("txtLadoFrontal"), "1.25").Llena(N.Nombre("txtAltura"), "2")
            N.Llena(N.Nombre("txtProfundidad"), "3").Llena(N.Nombre("txtVolumen"), "7.5").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("", N.ErrorServidor)
            Assert.Contains("Información agregada", N.Html)
            Assert.Equal("7.5", DB.ObtienePrimerDato("Select Volumen From Volumen Where IDVolumen = 7850"))

            N = DesdeMenu("men_IndexCatalogo", "Volumen")
            Sigue(N, "Volumen_ABC\.aspx\?IDVolumen=7850")
            Assert.Equal("1.25", Campo(N, "txtLadoFrontal"))
            N.Llena(N.Nombre("txtAltura"), "4").Llena(N.Nombre("txtVolumen"), "15").Clic(N.Nombre("cmdAceptar"))
            Assert.Equal("Catalogos/Volumen.aspx", N.Pagina)
            Assert.Equal("15", DB.ObtienePrimerDato("Select Volumen From Volumen Where IDVolumen = 7850"))
            Assert.Equal("4", DB.ObtienePrimerDato("Select Altura From Volumen Where IDVolumen = 7850"))

            Sigue(N, "Volumen_ABC\.aspx\?IDVolumen=7850")
            N.Clic(N.Nombre("cmdBorrar"))
            Assert.Equal("Catalogos/Volumen.aspx", N.Pagina)
            Assert.Equal("0", DB.ObtienePrimerDato("Select Count(*) From Volumen Where IDVolumen = 7850"))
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
        Dim Limpia As String = "Delete From Volumen Where IDVolumen Between 7800 And 7899"
        DB.EjecutaQuery(Limpia)
        Try
            Dim N As Navegador = Navegador.Firmado()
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
End Class
