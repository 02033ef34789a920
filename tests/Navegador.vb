Imports System.IO
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Web

' A browser for the test host: GETs a page, fills its fields, clicks a button or link (postback with
' view state and event validation), follows redirects, and gives back the HTML and the text shown.
Public Class Navegador

    Private Shared _Sitio As SitioPrueba
    Private Shared Cuenta As Integer

    Public Shared ReadOnly Property Sitio As SitioPrueba
        Get
            If SitioPrueba.Actual IsNot Nothing Then Return SitioPrueba.Actual
            SyncLock GetType(Navegador)
                If _Sitio Is Nothing Then
                Dim Src As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Navegador).Assembly.Location), "..", "..", "src"))
                _Sitio = SitioPrueba.Crea(Src)
                End If
            End SyncLock
            Return _Sitio
        End Get
    End Property

    Public ReadOnly IDCliente As String
    Public Usuario As String
    Public Pagina As String = ""
    Public Html As String = ""
    Public Estado As Integer
    Public ErrorServidor As String = ""
    Private Campos As New Dictionary(Of String, String)

    ' Usuario "" is a visitor who has not signed in.
    Public Sub New(ByVal Usuario As String)
        Cuenta += 1
        Me.IDCliente = "cliente" & Cuenta & Guid.NewGuid().ToString("N").Substring(0, 8)
        Me.Usuario = Usuario
    End Sub

    ' A browser whose user signed in at prs_LogIn (seeded user of db/).
    Public Shared Function Firmado(Optional ByVal Usuario As String = "ADMIN", Optional ByVal Password As String = "Lorsanix2024") As Navegador
        Dim N As New Navegador(Usuario)
        Dim Resultado As String = Sitio.Firma(N.IDCliente, Usuario, Password)
        If Resultado <> "" Then Throw New Exception(Resultado)
        Return N
    End Function

    ' A hand-held browser whose RF user, signed out and with no task pending, signed in at ra_Index2
    ' (user id typed in lower case, as the hand-held sends it); it stands on the answer to that sign-in.
    Public Shared Function FirmadoRF(ByVal Usuario As String, Optional ByVal Password As String = "Lorsanix2024") As Navegador
        Call New LORSANIX.Usuario_Class().LogOut(Usuario)
        Dim Variables As New LORSANIX.VariablesRF_Class
        Variables.IDUsuario = Usuario
        Variables.Elimina(LORSANIX.VariablesRF_Class.TipoEliminacion.PorUsuario)
        Dim N As New Navegador("")
        N.Abre("/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx")
        N.Llena(N.Nombre("txtIDUsuario"), Usuario.ToLower()).Llena(N.Nombre("txtPassword"), Password)
        Return N.Clic(N.Nombre("cmdAceptaDatos"))
    End Function

    Public Sub PonSesion(ByVal Llave As String, ByVal Valor As Object)
        Sitio.PonSesion(IDCliente, Llave, Valor)
    End Sub

    Public Function LeeSesion(ByVal Llave As String) As Object
        Return Sitio.LeeSesion(IDCliente, Llave)
    End Function

    Public ReadOnly Property Texto As String
        Get
            Dim T As String = Regex.Replace(Html, "<(script|style)[^>]*>.*?</\1>", " ", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            T = Regex.Replace(T, "<[^>]+>", " ")
            Return Regex.Replace(HttpUtility.HtmlDecode(T), "\s+", " ").Trim()
        End Get
    End Property

    Public Function Abre(ByVal Url As String) As Navegador
        Return Pide("GET", Url, "")
    End Function

    ' The posted name of the check box of the grid row that shows Texto in one of its cells.
    Public Function Casilla(ByVal Texto As String) As String
        Dim Fila As Match = Regex.Match(Html, "<tr[^>]*>(?:(?!</tr>).)*>" & Texto & "<(?:(?!</tr>).)*</tr>", RegexOptions.Singleline)
        If Not Fila.Success Then Throw New Exception("El grid no tiene la fila " & Texto)
        Dim M As Match = Regex.Match(Fila.Value, "type=""checkbox""[^>]*name=""([^""]*)""|name=""([^""]*)""[^>]*type=""checkbox""")
        Return If(M.Groups(1).Success, M.Groups(1).Value, M.Groups(2).Value)
    End Function

    ' The posted name of the field or button whose id is Id (inside templates the name has its containers' ids before it).
    Public Function Nombre(ByVal Id As String) As String
        Dim M As Match = Regex.Match(Html, "\bname=""([^""]*\$)?" & Id & """")
        If Not M.Success Then Return Id
        Return M.Groups(1).Value & Id
    End Function

    ' Opens the area menu Menu (e.g. "men_IndexCatalogo") and follows its link whose text is Texto.
    Public Function DesdeMenu(ByVal Menu As String, ByVal Texto As String) As Navegador
        Abre("/LORSANIX/Menu/" & Menu & ".aspx")
        Return Liga(Texto)
    End Function

    ' Follows the page's link whose text is Texto.
    Public Function Liga(ByVal Texto As String) As Navegador
        Dim M As Match = Regex.Match(Html, "<a href=""([^""]+)"">" & Regex.Escape(Texto) & "</a>")
        If Not M.Success Then Throw New Exception("La página " & Pagina & " no tiene la liga " & Texto)
        Return Abre(HttpUtility.HtmlDecode(M.Groups(1).Value))
    End Function

    ' Where a button without a server handler goes: its onclick's location.href, with location.search
    ' the query of this page.
    Public Function Destino(ByVal Id As String) As String
        Dim Boton As String = HttpUtility.HtmlDecode(Regex.Match(Html, "<input\b[^>]*\bid=""" & Id & """[^>]*>").Value)
        Dim M As Match = Regex.Match(Boton, "location\.href='([^""]*)'")
        If Not M.Success Then Throw New Exception("El botón " & Id & " no lleva a otra página")
        Return M.Groups(1).Value.Replace("' + location.search + '", If(Pagina.Contains("?"), Pagina.Substring(Pagina.IndexOf("?"c)), ""))
    End Function

    ' The value the text field Id shows.
    Public Function Valor(ByVal Id As String) As String
        Dim Campo As String = Regex.Match(Html, "<input\b[^>]*\bname=""" & Regex.Escape(Nombre(Id)) & """[^>]*>").Value
        Return HttpUtility.HtmlDecode(Regex.Match(Campo, "\bvalue=""([^""]*)""").Groups(1).Value)
    End Function

    ' Raises the link of grid Grid (a sortable header or the pager) whose text is Texto.
    Public Function LigaDelGrid(ByVal Texto As String, Optional ByVal Grid As String = "DGDatos") As Navegador
        For Each M As Match In Regex.Matches(Html, "<a\b[^>]*href=""javascript:__doPostBack\(([^)]*)\)""[^>]*>([^<]*)</a>")
            Dim Control As String = Regex.Match(HttpUtility.HtmlDecode(M.Groups(1).Value), "'([^']*)'").Groups(1).Value
            If HttpUtility.HtmlDecode(M.Groups(2).Value).Trim() = Texto AndAlso Control.StartsWith(Grid & "$") Then Return Evento(Control)
        Next
        Throw New Exception("El grid " & Grid & " no tiene la liga " & Texto)
    End Function

    ' Searches a list page: its "Buscar por" field Campo, the text Valor, Aplicar filtro.
    Public Function Busca(ByVal Campo As String, ByVal Valor As String) As Navegador
        Return Llena(Nombre("ddlBusqueda"), Campo).Llena(Nombre("txtBusqueda"), Valor).Clic(Nombre("cmdAplicaFiltro"))
    End Function

    ' Sorts grid Grid by the column headed Columna twice: the first time Primero stands before Ultimo
    ' in the page's HTML, the second time after it.
    Public Function Ordena(ByVal Columna As String, ByVal Primero As String, ByVal Ultimo As String, Optional ByVal Grid As String = "DGDatos") As Navegador
        For Each Orden As String() In {New String() {Primero, Ultimo, " ASC"}, New String() {Ultimo, Primero, " DESC"}}
            LigaDelGrid(Columna, Grid)
            If ErrorServidor <> "" Then Throw New Exception(ErrorServidor)
            If Not Html.IndexOf(Orden(0)) < Html.IndexOf(Orden(1)) Then Throw New Exception(Columna & Orden(2))
        Next
        Return Me
    End Function

    ' Follows the page's link whose address (as the HTML writes it, "&amp;" between keys) holds Parte.
    Public Function Sigue(ByVal Parte As String) As Navegador
        Dim M As Match = Regex.Match(Html, "href=""([^""]*" & Regex.Escape(Parte) & "[^""]*)""")
        If Not M.Success Then Throw New Exception("La página " & Pagina & " no tiene liga a " & Parte)
        Return Abre(HttpUtility.HtmlDecode(M.Groups(1).Value))
    End Function

    ' The address a caller's button opens in its pop-up: the first argument of its window.open, with
    ' the values its fields hold (document.Form1.<campo>.value): those typed (Tecleado: campo, valor,
    ' ...) or else those of the page shown.
    Public Function Ventana(ByVal Boton As String, ByVal ParamArray Tecleado As String()) As String
        Dim Etiqueta As Match = Regex.Match(Html, "<input\b[^>]*\bid=""" & Boton & """[^>]*>")
        If Not Etiqueta.Success Then Throw New Exception(Boton & " no está en la página " & Estado & " " & Left(ErrorServidor & Html, 3000))
        Dim Clic As String = HttpUtility.HtmlDecode(Regex.Match(Etiqueta.Value, "onclick=""([^""]*)""").Groups(1).Value)
        Dim Argumento As String = Regex.Match(Clic, "window\.open\((.*?),\s*'[^']*',\s*'[^']*'\)").Groups(1).Value
        Dim Url As String = ""
        For Each Parte As Match In Regex.Matches(Argumento, "'([^']*)'|(?:encodeURIComponent\()?document\.Form1\.(\w+)\.value\)?")
            If Parte.Groups(1).Success Then
                Url &= Parte.Groups(1).Value
            ElseIf Array.IndexOf(Tecleado, Parte.Groups(2).Value) >= 0 Then
                Url &= HttpUtility.UrlEncode(Tecleado(Array.IndexOf(Tecleado, Parte.Groups(2).Value) + 1))
            Else
                Dim Campo As Match = Regex.Match(Html, "<input\b[^>]*\bname=""" & Parte.Groups(2).Value & """[^>]*>")
                Url &= HttpUtility.UrlEncode(HttpUtility.HtmlDecode(Regex.Match(Campo.Value, "value=""([^""]*)""").Groups(1).Value))
            End If
        Next
        Return Url
    End Function

    ' The rows a pop-up offers, as "<valor>|<valor>..." from each row's Selecciona call.
    Public Function Selecciones() As List(Of String)
        Dim Lista As New List(Of String)
        For Each M As Match In Regex.Matches(HttpUtility.HtmlDecode(Html), "return Selecciona\(((?:""(?:[^""\\]|\\.)*""(?:,\s*)?)+)\)")
            Dim Valores As New List(Of String)
            For Each V As Match In Regex.Matches(M.Groups(1).Value, """((?:[^""\\]|\\.)*)""")
                Valores.Add(Regex.Unescape(V.Groups(1).Value))
            Next
            Lista.Add(String.Join("|", Valores))
        Next
        Return Lista
    End Function

    ' Fills the fields Campos (id, value, id, value, ...) and clicks Aceptar (cmdAceptar).
    Public Function Acepta(ByVal ParamArray Campos As String()) As Navegador
        For i As Integer = 0 To Campos.Length - 1 Step 2
            Llena(Nombre(Campos(i)), Campos(i + 1))
        Next
        Return Clic(Nombre("cmdAceptar"))
    End Function

    ' Fills the field Campo of the hand-held form shown with Valor and clicks its command Comando, with
    ' no server error.
    Public Function Teclea(ByVal Campo As String, ByVal Valor As String, ByVal Comando As String) As Navegador
        Llena(Nombre(Campo), Valor).Clic(Nombre(Comando))
        Xunit.Assert.Equal("", ErrorServidor)
        Return Me
    End Function

    Public Function Llena(ByVal Nombre As String, ByVal Valor As String) As Navegador
        Campos(Nombre) = Valor
        Return Me
    End Function

    ' Clicks a submit button (its name goes with the fields).
    Public Function Clic(ByVal Boton As String, Optional ByVal Valor As String = "x") As Navegador
        Dim Datos As New Dictionary(Of String, String)(Campos)
        Datos(Boton) = Valor
        Return Envia(Datos)
    End Function

    ' Clicks an image button (the browser posts the click's coordinates).
    Public Function ClicImagen(ByVal Boton As String) As Navegador
        Dim Datos As New Dictionary(Of String, String)(Campos)
        Datos(Boton & ".x") = "1"
        Datos(Boton & ".y") = "1"
        Return Envia(Datos)
    End Function

    ' Raises a postback event as __doPostBack(Control, Argumento) does.
    Public Function Evento(ByVal Control As String, Optional ByVal Argumento As String = "") As Navegador
        Dim Datos As New Dictionary(Of String, String)(Campos)
        Datos("__EVENTTARGET") = Control
        Datos("__EVENTARGUMENT") = Argumento
        Return Envia(Datos)
    End Function

    ' Clicks a submit button of a form with a file field: the fields and the chosen file go as
    ' multipart/form-data, as the browser sends a form with that enctype.
    Public Function Sube(ByVal Boton As String, ByVal Campo As String, ByVal Archivo As String, ByVal Contenido As String) As Navegador
        Dim Limite As String = "----Navegador" & Guid.NewGuid().ToString("N")
        Dim Datos As New Dictionary(Of String, String)(Campos)
        Datos(Boton) = "x"
        Dim Cuerpo As New Text.StringBuilder
        For Each Par In Datos
            Cuerpo.Append("--" & Limite & vbCrLf & "Content-Disposition: form-data; name=""" & Par.Key & """" & vbCrLf & vbCrLf & Par.Value & vbCrLf)
        Next
        Cuerpo.Append("--" & Limite & vbCrLf & "Content-Disposition: form-data; name=""" & Campo & """; filename=""" & Archivo & """" & vbCrLf &
                      "Content-Type: text/xml" & vbCrLf & vbCrLf & Contenido & vbCrLf & "--" & Limite & "--" & vbCrLf)
        Return Pide("POST", "/LORSANIX/" & Pagina, Cuerpo.ToString(), "multipart/form-data; boundary=" & Limite)
    End Function

    Private Function Envia(ByVal Datos As Dictionary(Of String, String)) As Navegador
        Dim Partes As New List(Of String)
        For Each Par In Datos
            Partes.Add(HttpUtility.UrlEncode(Par.Key) & "=" & HttpUtility.UrlEncode(If(Par.Value, "")))
        Next
        Return Pide("POST", "/LORSANIX/" & Pagina, String.Join("&", Partes))
    End Function

    Private Function Pide(ByVal Verbo As String, ByVal Url As String, ByVal Cuerpo As String, Optional ByVal TipoContenido As String = "application/x-www-form-urlencoded") As Navegador
        For Saltos As Integer = 1 To 10
            If Not Url.StartsWith("~") Then
                Url = New Uri(New Uri("http://127.0.0.1/LORSANIX/" & Pagina), Url).PathAndQuery
            End If
            Url = Regex.Replace(Url, "^(https?://[^/]+)?/LORSANIX/", "", RegexOptions.IgnoreCase).TrimStart("~"c, "/"c)
            Dim Consulta As String = ""
            If Url.Contains("?") Then
                Consulta = Url.Substring(Url.IndexOf("?"c) + 1)
                Url = Url.Substring(0, Url.IndexOf("?"c))
            End If
            Dim R As String() = Sitio.Procesa(IDCliente, Usuario, Verbo, Url, Consulta, Cuerpo, TipoContenido)
            Pagina = Url & If(Consulta <> "", "?" & Consulta, "")
            Estado = CInt(R(0))
            Html = R(2)
            ErrorServidor = R(3)
            ' A forms-authentication cookie set or cleared by the page signs the browser in or out.
            If R(4) IsNot Nothing Then Usuario = R(4)
            If (Estado = 301 OrElse Estado = 302) AndAlso R(1) <> "" Then
                Url = R(1) : Verbo = "GET" : Cuerpo = "" : TipoContenido = "application/x-www-form-urlencoded"
            Else
                Exit For
            End If
        Next
        LeeCampos()
        Return Me
    End Function

    Private Sub LeeCampos()
        Campos = New Dictionary(Of String, String)
        For Each M As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim Nombre As String = Atributo(M.Value, "name")
            Dim Tipo As String = Atributo(M.Value, "type").ToLower()
            If Nombre = "" OrElse Tipo = "submit" OrElse Tipo = "button" OrElse Tipo = "image" Then Continue For
            If (Tipo = "checkbox" OrElse Tipo = "radio") AndAlso Not Regex.IsMatch(M.Value, "\bchecked\b", RegexOptions.IgnoreCase) Then Continue For
            Campos(Nombre) = HttpUtility.HtmlDecode(Atributo(M.Value, "value"))
            ' A ticked box with no value of its own posts "on", as the browser sends it.
            If (Tipo = "checkbox" OrElse Tipo = "radio") AndAlso Campos(Nombre) = "" Then Campos(Nombre) = "on"
        Next
        For Each M As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim Nombre As String = Atributo(M.Groups(1).Value, "name")
            Dim Opciones = Regex.Matches(M.Groups(2).Value, "<option\b[^>]*>", RegexOptions.IgnoreCase)
            For Each O As Match In Opciones
                If Not Campos.ContainsKey(Nombre) OrElse Regex.IsMatch(O.Value, "\bselected\b", RegexOptions.IgnoreCase) Then
                    Campos(Nombre) = HttpUtility.HtmlDecode(Atributo(O.Value, "value"))
                End If
            Next
        Next
        For Each M As Match In Regex.Matches(Html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Campos(Atributo(M.Groups(1).Value, "name")) = HttpUtility.HtmlDecode(M.Groups(2).Value)
        Next
    End Sub

    Private Shared Function Atributo(ByVal Etiqueta As String, ByVal Nombre As String) As String
        Dim M As Match = Regex.Match(Etiqueta, "\b" & Nombre & "\s*=\s*(""([^""]*)""|'([^']*)'|([^\s>]+))", RegexOptions.IgnoreCase)
        If Not M.Success Then Return ""
        Return M.Groups(2).Value & M.Groups(3).Value & M.Groups(4).Value
    End Function
End Class
