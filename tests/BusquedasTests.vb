Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

' Jobs COM: the shared look-up pop-ups, opened as their calling page opens them (the window.open of
' its button, with the values of its fields), searched, sorted and paged, and the row they hand back
' to the opener (the Selecciona call of the chosen row).
Public Class BusquedasTests
    Inherits PruebaEnSitio

    ' COM-01: from the location labels page, the warehouse look-up finds the test warehouse by name;
    ' handed back to the caller it names it; the building look-up of that warehouse pages and sorts
    ' its buildings and hands back the chosen one.
    <Fact>
    Public Sub EntidadIDNomBuscaPaginaOrdenaYDevuelveLaBodega()
        If EnOtroDominio() Then Return
        Dim DB As New DBNew_Class
        Dim Limpia As String = "Delete From Nave Where IDBodega = 7301; Delete From Bodega Where IDBodega = 7301"
        DB.EjecutaQuery(Limpia)
        Try
            DB.EjecutaQuery("Insert Into Bodega (IDBodega, Nombre, NMonico, RazonSocial, CalleNumero, DelegacionMunicipio, CodigoPostal, Telefono1, Fax, ColoniaPoblacion, EstadoFederativo, Pais, Lada, Contacto, CorreoElectronico, RFC, Telefono2, Observacion, Nota1, Nota2)" &
                " Values (7301, 'Q3 Bodega Emergente', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '')")
            For I As Integer = 1 To 12
                DB.EjecutaQuery("Insert Into Nave (IDBodega, IDNave, Nombre) Values (7301, " & I & ", 'Q3 Nave " & I.ToString("00") & "')")
            Next
            Dim Llamador As String = "/LORSANIX/Catalogos/ubi_EtiquetaUbicacion.aspx"
            Dim N As Navegador = Navegador.Firmado()
            N.Abre(Llamador)
            N.Abre(UrlDelBoton(N, "cmdBodega"))
            Assert.Contains("Selección de bodegas", N.Texto)
            N.Llena(N.Nombre("ddlBusqueda"), "Nombre").Llena(N.Nombre("txtBusqueda"), "Q3 Bodega").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Equal({"7301|Q3 Bodega Emergente"}, Filas(N))

            ' What the row hands back in txtIDBodega is what the caller names on applying its filter.
            N.Abre(Llamador)
            N.Llena(N.Nombre("txtIDBodega"), "7301").Clic(N.Nombre("cmdAplicaFiltro"))
            Assert.Contains("value=""Q3 Bodega Emergente""", N.Html)
            Dim Url As String = UrlDelBoton(N, "cmdNave")
            Assert.Contains("Entidad=Nave&IDBodega=7301", Url)
            N.Abre(Url)
            Assert.Contains("Selección de naves", N.Texto)
            Assert.Equal(10, Filas(N).Count)
            Assert.Equal("1|Q3 Nave 01", Filas(N)(0))
            Enlace(N, ">")
            Assert.Equal({"11|Q3 Nave 11", "12|Q3 Nave 12"}, Filas(N))
            ' Sorting keeps the page: the second click on Nombre sorts descending, page 2 ends with 02 and 01.
            Enlace(N, "Nombre")
            Enlace(N, "Nombre")
            Assert.Equal({"2|Q3 Nave 02", "1|Q3 Nave 01"}, Filas(N))
        Finally
            DB.EjecutaQuery(Limpia)
        End Try
    End Sub

    ' COM-01: a catalogue name the page does not know, and a building look-up opened without its
    ' warehouse, stop with the error page; a search that matches nothing leaves the grid empty.
    <Fact>
    Public Sub EntidadIDNomSinEntidadSinBodegaOSinCoincidencias()
        Dim N As Navegador = Navegador.Firmado()
        N.Abre("/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Q3Desconocida")
        Assert.Contains("NullReferenceException", N.ErrorServidor)
        N.Abre("/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave")
        Assert.Contains("InvalidCastException", N.ErrorServidor)
        N.Abre("/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega")
        Assert.NotEmpty(Filas(N))
        N.Llena(N.Nombre("ddlBusqueda"), "Nombre").Llena(N.Nombre("txtBusqueda"), "Q3 Ninguna").Clic(N.Nombre("cmdAplicaFiltro"))
        Assert.Equal("", N.ErrorServidor)
        Assert.Empty(Filas(N))
    End Sub

    ' The address a caller's button opens: the first argument of its window.open, with the values
    ' its fields hold in the page shown (document.Form1.<campo>.value).
    Private Shared Function UrlDelBoton(ByVal N As Navegador, ByVal Boton As String) As String
        Dim Etiqueta As Match = Regex.Match(N.Html, "<input\b[^>]*\bid=""" & Boton & """[^>]*>")
        Assert.True(Etiqueta.Success, Boton & " no está en la página")
        Dim Clic As String = HttpUtility.HtmlDecode(Regex.Match(Etiqueta.Value, "onclick=""([^""]*)""").Groups(1).Value)
        Dim Argumento As String = Regex.Match(Clic, "window\.open\((.*?),\s*'[^']*',\s*'[^']*'\)").Groups(1).Value
        Dim Url As String = ""
        For Each Parte As Match In Regex.Matches(Argumento, "'([^']*)'|document\.Form1\.(\w+)\.value")
            If Parte.Groups(1).Success Then
                Url &= Parte.Groups(1).Value
            Else
                Dim Campo As Match = Regex.Match(N.Html, "<input\b[^>]*\bname=""" & Parte.Groups(2).Value & """[^>]*>")
                Url &= HttpUtility.HtmlDecode(Regex.Match(Campo.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        Return Url
    End Function

    ' The rows the pop-up offers, as "<id>|<nombre>" from each row's Selecciona call.
    Private Shared Function Filas(ByVal N As Navegador) As List(Of String)
        Dim Lista As New List(Of String)
        For Each M As Match In Regex.Matches(HttpUtility.HtmlDecode(N.Html), "return Selecciona\(((?:""(?:[^""\\]|\\.)*""(?:,\s*)?)+)\)")
            Dim Valores As New List(Of String)
            For Each V As Match In Regex.Matches(M.Groups(1).Value, """((?:[^""\\]|\\.)*)""")
                Valores.Add(Regex.Unescape(V.Groups(1).Value))
            Next
            Lista.Add(String.Join("|", Valores))
        Next
        Return Lista
    End Function

    ' Follows a grid link that posts back (a header to sort by, a page number).
    Private Shared Sub Enlace(ByVal N As Navegador, ByVal Texto As String)
        Dim M As Match = Regex.Match(HttpUtility.HtmlDecode(N.Html), "__doPostBack\('([^']*)','([^']*)'\)""[^>]*>" & Regex.Escape(Texto) & "</a>")
        Assert.True(M.Success, "No hay enlace " & Texto)
        N.Evento(M.Groups(1).Value, M.Groups(2).Value)
    End Sub
End Class
