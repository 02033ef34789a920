Imports System.IO
Imports System.Collections.Generic
Imports System.Security.Principal
Imports System.Threading
Imports System.Web
Imports System.Web.Compilation
Imports System.Web.Hosting
Imports System.Web.SessionState
Imports System.Web.UI

' Test host: runs the real site from src/ in an ASP.NET application domain at /LORSANIX and
' serves one request at a time to a page, as the signed-in user, with that user's session.
Public Class SitioPrueba
    Inherits MarshalByRefObject

    Private ReadOnly Sesiones As New Dictionary(Of String, SessionStateItemCollection)

    ' The host of this domain, for tests that run inside the site's domain.
    Public Shared Actual As SitioPrueba

    Public Sub New()
        Actual = Me
    End Sub

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Shared Function Crea(ByVal RutaSitio As String) As SitioPrueba
        Dim Bin As String = Path.Combine(RutaSitio, "bin")
        Dim Propia As String = Path.GetDirectoryName(GetType(SitioPrueba).Assembly.Location)
        For Each Archivo As String In Directory.GetFiles(Propia, "*.dll")
            Dim Nombre As String = Path.GetFileName(Archivo)
            If Nombre.StartsWith("LORSANIX.Tests") OrElse Nombre.StartsWith("xunit") Then
                Try
                    File.Copy(Archivo, Path.Combine(Bin, Nombre), True)
                Catch ex As IOException
                End Try
            End If
        Next
        Return CType(ApplicationHost.CreateApplicationHost(GetType(SitioPrueba), "/LORSANIX", RutaSitio), SitioPrueba)
    End Function

    ' Sets a session value of client IDCliente before its requests (as the sign-in leaves them).
    Public Sub PonSesion(ByVal IDCliente As String, ByVal Llave As String, ByVal Valor As Object)
        ObtenSesion(IDCliente)(Llave) = Valor
    End Sub

    Public Function LeeSesion(ByVal IDCliente As String, ByVal Llave As String) As Object
        Return ObtenSesion(IDCliente)(Llave)
    End Function

    Private Function ObtenSesion(ByVal IDCliente As String) As SessionStateItemCollection
        If Not Sesiones.ContainsKey(IDCliente) Then Sesiones(IDCliente) = New SessionStateItemCollection
        Return Sesiones(IDCliente)
    End Function

    ' Leaves the session of client IDCliente as prs_LogIn leaves it after a licence that passed:
    ' password checked by Usuario_Class.LogIn, company and role of the user, a new Sesion row.
    Public Function Firma(ByVal IDCliente As String, ByVal Usuario As String, ByVal Password As String) As String
        Dim oUsuario As New LORSANIX.Usuario_Class
        ' As prs_LogIn's Page_Load does for the identity of the request: ends an earlier session.
        oUsuario.LogOut(Usuario)
        oUsuario.IDUsuario = Usuario
        oUsuario.Password = Password
        If oUsuario.LogIn(oUsuario) <> 1 Then Return "LogIn: " & oUsuario.ErrorStr
        Dim Sesion As SessionStateItemCollection = ObtenSesion(IDCliente)
        Dim oUsuarioCia As New LORSANIX.UsuarioBodegaCompania_Class
        oUsuarioCia.IDUsuario = Usuario
        Dim ds As DataSet = oUsuarioCia.Selecciona(LORSANIX.UsuarioBodegaCompania_Class.TipoConsulta.Companias)
        Sesion("Cia") = CType(ds.Tables(0).Rows(0).Item(0), Long)
        Sesion("CiaDesc") = ds.Tables(0).Rows(0).Item(1)
        Dim UsuRol As New LORSANIX.UsuarioRol_Class
        UsuRol.CampoBusca = "IDUsuario"
        UsuRol.ValorBusca = Usuario
        UsuRol.CampoOrdena = "R.Nombre"
        UsuRol.TipoOrdena = "ASC"
        Dim dsRol As DataSet = UsuRol.SeleccionaBusca
        Sesion("Rol") = dsRol.Tables(0).Rows(0).Item("IDRol")
        Sesion("RolDesc") = dsRol.Tables(0).Rows(0).Item("NombreRol")
        Dim oSesion As New LORSANIX.Sesion_Class
        oSesion.IDUsuario = Usuario
        oSesion.IP = "127.0.0.1"
        oSesion.IDRol = oSesion.RegresaIDRol(Usuario)
        oSesion.IniciaSesion()
        Sesion("IDSesion") = oSesion.RegresaIDSesion
        Sesion("IDUsuario") = Usuario
        Return ""
    End Function

    ' Runs a test method inside the site's domain (its web.config, its HttpRuntime); "" when it passes.
    Public Function Corre(ByVal Clase As String, ByVal Metodo As String) As String
        Try
            Dim Tipo As Type = GetType(SitioPrueba).Assembly.GetType(Clase)
            Tipo.GetMethod(Metodo).Invoke(Activator.CreateInstance(Tipo), Nothing)
            Return ""
        Catch ex As Reflection.TargetInvocationException
            Return ex.InnerException.ToString()
        End Try
    End Function

    ' Serves one request; returns status, location and the HTML written.
    Public Function Procesa(ByVal IDCliente As String, ByVal Usuario As String, ByVal Verbo As String,
                            ByVal Pagina As String, ByVal Consulta As String, ByVal Cuerpo As String,
                            Optional ByVal TipoContenido As String = "application/x-www-form-urlencoded") As String()
        Dim Salida As New StringWriter
        Dim Peticion As New Peticion(Pagina.TrimStart("/"c), Consulta, Salida, Verbo, Text.Encoding.UTF8.GetBytes(If(Cuerpo, "")), TipoContenido)
        Dim Contexto As New HttpContext(Peticion)
        ' An application instance, as the site's pipeline gives each request (the build of a folder
        ' that also holds .asmx services reads it).
        Contexto.ApplicationInstance = New HttpApplication()
        ' A visitor not signed in is the anonymous user, as the site's pipeline makes it.
        Contexto.User = New GenericPrincipal(New GenericIdentity(Usuario, If(Usuario <> "", "Forms", "")), New String() {})
        Dim Contenedor As New HttpSessionStateContainer(IDCliente, ObtenSesion(IDCliente), New HttpStaticObjectsCollection(),
                                                         20, False, HttpCookieMode.UseCookies, SessionStateMode.InProc, False)
        SessionStateUtility.AddHttpSessionStateToContext(Contexto, Contenedor)
        HttpContext.Current = Contexto
        ' Response.End (and Redirect) ends the page's code with a thread abort, as the site's pipeline
        ' lets it do for the request it runs.
        GetType(HttpContext).GetMethod("BeginTimeoutPossible", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Contexto, Nothing)
        ' The culture of the site's globalization section, as the site's pipeline sets it per request.
        Dim Cultura As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim Globalizacion = CType(Configuration.WebConfigurationManager.GetSection("system.web/globalization"), Configuration.GlobalizationSection)
        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(Globalizacion.Culture)
        Dim Error_ As String = ""
        Try
            Dim Objeto As IHttpHandler = CType(BuildManager.CreateInstanceFromVirtualPath("~/" & Pagina.TrimStart("/"c), GetType(Page)), IHttpHandler)
            Objeto.ProcessRequest(Contexto)
        Catch ex As ThreadAbortException
            Thread.ResetAbort()
        Catch ex As Exception
            Error_ = ex.ToString()
        End Try
        Try
            Contexto.Response.Flush()
        Catch
        End Try
        Dim UsuarioFirmado As String = UsuarioDeCookie(Contexto)
        HttpContext.Current = Nothing
        Thread.CurrentThread.CurrentCulture = Cultura
        Return New String() {CStr(Contexto.Response.StatusCode), If(Contexto.Response.RedirectLocation, ""), Salida.ToString(), Error_, UsuarioFirmado}
    End Function

    ' (Read while the request is current.) The user named by the forms-authentication cookie the response sets ("" when it clears it), Nothing when it sets none.
    Private Shared Function UsuarioDeCookie(ByVal Contexto As HttpContext) As String
        For Each Nombre As String In Contexto.Response.Cookies.AllKeys
            If Nombre <> System.Web.Security.FormsAuthentication.FormsCookieName Then Continue For
            Dim Cookie As HttpCookie = Contexto.Response.Cookies(Nombre)
            If Cookie.Value = "" OrElse (Cookie.Expires <> DateTime.MinValue AndAlso Cookie.Expires < DateTime.Now) Then Return ""
            Return System.Web.Security.FormsAuthentication.Decrypt(Cookie.Value).Name
        Next
        Return Nothing
    End Function

    ' A request with its verb and body (a form post, or the SOAP request of ServicioPrueba).
    Friend Class Peticion
        Inherits SimpleWorkerRequest

        Private ReadOnly Pagina As String
        Private ReadOnly Verbo As String
        Private ReadOnly Cuerpo As Byte()
        Private ReadOnly TipoContenido As String

        Public Sub New(ByVal Pagina As String, ByVal Consulta As String, ByVal Salida As TextWriter, ByVal Verbo As String, ByVal Cuerpo As Byte(), ByVal TipoContenido As String)
            MyBase.New(Pagina, Consulta, Salida)
            Me.Pagina = Pagina
            Me.Verbo = Verbo
            Me.Cuerpo = Cuerpo
            Me.TipoContenido = TipoContenido
        End Sub

        ' Mono's SimpleWorkerRequest takes what follows the page's first folder as path info; the page's
        ' path is all of it (relative links and redirects resolve against its folder).
        Public Overrides Function GetFilePath() As String
            Return GetAppPath().TrimEnd("/"c) & "/" & Pagina
        End Function

        Public Overrides Function GetUriPath() As String
            Return GetAppPath().TrimEnd("/"c) & "/" & Pagina
        End Function

        Public Overrides Function GetPathInfo() As String
            Return ""
        End Function

        Public Overrides Function GetHttpVerbName() As String
            Return Verbo
        End Function

        Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
            If Verbo = "POST" Then
                If index = HttpWorkerRequest.HeaderContentType Then Return TipoContenido
                If index = HttpWorkerRequest.HeaderContentLength Then Return CStr(Cuerpo.Length)
            End If
            Return MyBase.GetKnownRequestHeader(index)
        End Function

        Public Overrides Function GetPreloadedEntityBody() As Byte()
            Return Cuerpo
        End Function

        Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
            Return True
        End Function

        Public Overrides Function GetTotalEntityBodyLength() As Integer
            Return Cuerpo.Length
        End Function
    End Class
End Class
