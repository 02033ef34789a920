Imports System.Text.RegularExpressions
Imports Xunit

' The steps a catalogue test takes through a list page and its _ABC page, as a user takes them:
' from the menu to the list, search, sort and page, Alta, a row's link, Aceptar and Borrar.
Friend Module ListaYABC

    ' Runs a test with its own rows and user Usuario: Limpia before and after, Alta before.
    Public Sub ConDatos(ByVal Usuario As String, ByVal Limpia As String, ByVal Alta As String, ByVal Prueba As Action(Of DBNew_Class))
        Dim DB As New DBNew_Class
        DB.EjecutaQuery(Limpia)
        DatosPrueba.CreaUsuario(Usuario)
        Try
            If Alta <> "" Then DB.EjecutaQuery(Alta)
            Prueba(DB)
        Finally
            DB.EjecutaQuery(Limpia)
            DatosPrueba.BorraUsuario(Usuario)
        End Try
    End Sub

    ' Signed in as Usuario, opens the catalogue menu (or the area menu Menu) and follows the line whose
    ' text is Texto, as the user clicks it, to the list page Lista (Catalogos/Lista.aspx unless Lista
    ' names its folder).
    Public Function DesdeElMenu(ByVal Usuario As String, ByVal Texto As String, ByVal Lista As String, Optional ByVal Menu As String = "men_IndexCatalogo") As Navegador
        Dim N As Navegador = Navegador.Firmado(Usuario)
        N.Abre("/LORSANIX/Menu/" & Menu & ".aspx")
        Dim Liga As Match = Regex.Match(N.Html, "<a href=""([^""]*)"">" & Regex.Escape(Texto) & "</a>")
        Assert.True(Liga.Success, N.Texto)
        N.Abre(Liga.Groups(1).Value)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal(If(Lista.Contains("/"), Lista, "Catalogos/" & Lista) & ".aspx", N.Pagina)
        Return N
    End Function

    ' Follows the page's link whose address holds Destino (as the HTML writes it).
    Public Sub SigueLiga(ByVal N As Navegador, ByVal Destino As String)
        Dim Liga As Match = Regex.Match(N.Html, "href=""([^""]*" & Regex.Escape(Destino) & ")""")
        Assert.True(Liga.Success, N.Texto)
        N.Abre(Web.HttpUtility.HtmlDecode(Liga.Groups(1).Value))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' Clicks the button Boton whose onclick goes to another page.
    Public Sub SigueBoton(ByVal N As Navegador, ByVal Boton As String)
        Dim Etiqueta As String = Web.HttpUtility.HtmlDecode(Regex.Match(N.Html, "<input[^>]*id=""" & Boton & """[^>]*>").Value)
        Dim Destino As Match = Regex.Match(Etiqueta, "location.href='([^']*)'")
        Assert.True(Destino.Success, N.Texto)
        N.Abre(Destino.Groups(1).Value)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' Clicks the grid's postback link whose text is Texto (a column header or a page number).
    Public Sub ClicEnGrid(ByVal N As Navegador, ByVal Texto As String)
        Dim Liga As Match = Regex.Match(N.Html, "__doPostBack\((?:'|&#39;)([^'&]*)(?:'|&#39;)[^>]*>" & Regex.Escape(Texto) & "</a>")
        Assert.True(Liga.Success, N.Texto)
        N.Evento(Liga.Groups(1).Value)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' Searches the list by the field Campo of "Buscar por".
    Public Sub Busca(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String)
        N.Llena(N.Nombre("ddlBusqueda"), Campo).Llena(N.Nombre("txtBusqueda"), Valor).Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
    End Sub

    ' Searches the list so that it shows the rows named Prefijo & "01" to Filas (eleven unless told),
    ' turns on "Paginación" (Filas - 1 a page), sorts the rows by Columna twice (descending; once where
    ' the list is already sorted by it, Clics 1), goes to page 2, which keeps the sort, and turns paging
    ' off again.
    Public Sub BuscaOrdenaYPagina(ByVal N As Navegador, ByVal Campo As String, ByVal Valor As String, ByVal Columna As String, ByVal Prefijo As String,
                                          Optional ByVal Filas As Integer = 11, Optional ByVal Clics As Integer = 2)
        Dim Ultima As String = Prefijo & Filas.ToString("00"), Primera As String = Prefijo & "01"
        Busca(N, Campo, Valor)
        Assert.True(N.Texto.Contains("Registros: " & Filas), N.Texto & Regex.Match(N.Html, "showErrorScript[^<]*").Value)
        N.Llena(N.Nombre("chkPaginacion"), "on").Evento(N.Nombre("chkPaginacion"))
        For i As Integer = 1 To Clics
            ClicEnGrid(N, Columna)
        Next
        Assert.Contains(Ultima, N.Texto)
        Assert.DoesNotContain(Primera, N.Texto)
        ClicEnGrid(N, "2")
        Assert.Contains(Primera, N.Texto)
        Assert.DoesNotContain(Ultima, N.Texto)
        ' Paging off again (the page keeps the choice for the user's next visit).
        N.Llena(N.Nombre("chkPaginacion"), "").Evento(N.Nombre("chkPaginacion"))
    End Sub

    ' Fills the fields Campos (id, value, ...) and clicks Aceptar.
    Public Sub LlenaYAcepta(ByVal N As Navegador, ByVal Campos As String())
        For i As Integer = 0 To Campos.Length - 1 Step 2
            N.Llena(N.Nombre(Campos(i)), Campos(i + 1))
        Next
        N.Clic(N.Nombre("cmdAceptar"))
    End Sub

    ' From a list, Alta opens its _ABC page at Pagina (add mode), where the fields Campos are filled
    ' and added ("Información agregada").
    Public Sub AltaDesdeLista(ByVal N As Navegador, ByVal Pagina As String, ByVal ParamArray Campos As String())
        SigueBoton(N, "cmdAlta")
        Assert.Equal("Catalogos/" & Pagina, N.Pagina)
        LlenaYAcepta(N, Campos)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Contains("Información agregada", N.Html)
    End Sub

    ' From the list Lista searched by Campo = Valor, opens the row's link to Liga (its _ABC page,
    ' showing Muestra), saves Cambios (field id, value, ...) with Aceptar and is sent back to the list,
    ' where Consulta reads Guardado; then opens the link again and deletes the row with Borrar
    ' (Consulta then finds nothing).
    Public Sub CambiaYBorra(ByVal DB As DBNew_Class, ByVal N As Navegador, ByVal Lista As String, ByVal Campo As String, ByVal Valor As String,
                                    ByVal Liga As String, ByVal Muestra As String, ByVal Consulta As String, ByVal Guardado As String, ByVal ParamArray Cambios As String())
        N.Abre("/LORSANIX/Catalogos/" & Lista & ".aspx")
        Busca(N, Campo, Valor)
        SigueLiga(N, Liga)
        Assert.Contains(Muestra, N.Html)
        LlenaYAcepta(N, Cambios)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
        Assert.Equal(Guardado, DB.ObtienePrimerDato(Consulta))
        SigueLiga(N, Liga)
        N.Clic(N.Nombre("cmdBorrar"))
        Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
        Assert.Equal("", DB.ObtienePrimerDato(Consulta))
    End Sub

    ' Signed in as Usuario, adds on the _ABC page Pagina (in add mode) the fields Campos of a row
    ' whose key is taken: the database refuses it, the page shows the error and no "Información
    ' agregada", and Consulta still reads Guardado.
    Public Sub RepetidoNoSeAgrega(ByVal Usuario As String, ByVal DB As DBNew_Class, ByVal Pagina As String, ByVal Consulta As String, ByVal Guardado As String, ByVal ParamArray Campos As String())
        RepetidoNoSeAgrega(Navegador.Firmado(Usuario), DB, Pagina, Consulta, Guardado, Campos)
    End Sub

    ' The same, in the browser N of a signed-in user (also for a row the page refuses for another reason).
    Public Sub RepetidoNoSeAgrega(ByVal N As Navegador, ByVal DB As DBNew_Class, ByVal Pagina As String, ByVal Consulta As String, ByVal Guardado As String, ByVal ParamArray Campos As String())
        N.Abre("/LORSANIX/Catalogos/" & Pagina)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        LlenaYAcepta(N, Campos)
        Assert.True(N.ErrorServidor = "", N.ErrorServidor)
        Assert.Contains("showErrorScript('Error'", N.Html)
        Assert.DoesNotContain("Información agregada", N.Html)
        Assert.Equal(Guardado, DB.ObtienePrimerDato(Consulta))
    End Sub

    ' From the list Lista searched by Campo = Valor, opens the row's link to Liga (its _ABC page,
    ' showing Muestra, where the link's keys cannot be changed: Aceptar is disabled) and deletes the
    ' row with Borrar, back to the list; Consulta then finds nothing.
    Public Sub BorraLiga(ByVal DB As DBNew_Class, ByVal N As Navegador, ByVal Lista As String, ByVal Campo As String, ByVal Valor As String,
                                 ByVal Liga As String, ByVal Muestra As String, ByVal Consulta As String)
        N.Abre("/LORSANIX/Catalogos/" & Lista & ".aspx")
        Busca(N, Campo, Valor)
        SigueLiga(N, Liga)
        Assert.Contains(Muestra, N.Html)
        Assert.Matches("<input[^>]*id=""cmdAceptar""[^>]*disabled", N.Html)
        N.Clic(N.Nombre("cmdBorrar"))
        Assert.Equal("Catalogos/" & Lista & ".aspx", N.Pagina)
        Assert.Equal("", DB.ObtienePrimerDato(Consulta))
    End Sub

End Module
