Imports System.Text.RegularExpressions
Imports Xunit

' What a user does on a list page and its links, as the list tests do it.
Friend Module ListasPrueba

    ' Follows the page's link whose address holds Destino.
    Public Sub SigueLiga(ByVal N As Navegador, ByVal Destino As String)
        Dim Liga As Match = Regex.Match(N.Html, "href=""([^""]*" & Regex.Escape(Destino) & ")""")
        Assert.True(Liga.Success, N.Texto)
        N.Abre(Web.HttpUtility.HtmlDecode(Liga.Groups(1).Value))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' Clicks the button whose onclick goes to another page (cmdAlta: the _ABC page in add mode).
    Public Sub SigueBoton(ByVal N As Navegador, ByVal Boton As String)
        Dim Etiqueta As String = Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "<input[^>]*id=""" & Boton & """[^>]*>").Value)
        Dim Destino As Match = Regex.Match(Etiqueta, "location.href='([^']*)'")
        Assert.True(Destino.Success, N.Texto)
        N.Abre(Destino.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' Clicks the grid's postback link whose text is Texto (a column header or a page number).
    Public Sub ClicEnGrid(ByVal N As Navegador, ByVal Texto As String)
        Dim Liga As Match = Regex.Match(N.Html, "__doPostBack\((?:'|&#39;)([^'&]*)(?:'|&#39;)[^>]*>" & Regex.Escape(Texto) & "</a>")
        Assert.True(Liga.Success, N.Texto)
        N.Evento(Liga.Groups(1).Value)
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' Searches the list by the field Campo of "Buscar por".
    Public Sub Busca(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String)
        N.Llena(N.Nombre("ddlBusqueda"), Campo).Llena(N.Nombre("txtBusqueda"), Valor).Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
    End Sub

    ' Searches the list so that it shows the rows named Prefijo & "01" to Filas (eleven unless told),
    ' sorts them by Columna twice (descending), then turns on "Paginación" (Filas - 1 a page) and
    ' goes to page 2.
    Public Sub BuscaOrdenaYPagina(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Columna As String, ByVal Prefijo As String,
                                          Optional ByVal Filas As Integer = 11)
        Dim Ultima As String = Prefijo & Filas.ToString("00"), Penultima As String = Prefijo & (Filas - 1).ToString("00")
        Busca(N, Campo, Valor)
        Assert.True(N.Texto.Contains("Registros: " & Filas), N.Texto & Regex.Match(N.Html, "showErrorScript[^<]*").Value)
        ClicEnGrid(N, Columna)
        ClicEnGrid(N, Columna)
        Assert.True(N.Texto.IndexOf(Ultima) < N.Texto.IndexOf(Prefijo & "01"), N.Texto)
        N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
        Assert.Contains(Penultima, N.Texto)
        Assert.DoesNotContain(Ultima, N.Texto)
        ClicEnGrid(N, "2")
        Assert.Contains(Ultima, N.Texto)
        Assert.DoesNotContain(Penultima, N.Texto)
    End Sub

End Module
