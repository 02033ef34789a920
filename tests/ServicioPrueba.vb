Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

' Test host for the site's web services over HTTP (the outside systems' stand-ins served by the
' site, e.g. the TMS at /LORSANIX/stubs/ActualizaBitacora.asmx): inside the site's domain, listens
' where the settings point (as nginx does for the running site) and hands each SOAP request to the
' site (HttpRuntime), as the running site's host does. When the port is taken (the site is running), that one serves.
Public Class ServicioPrueba

    Private Shared Escucha As HttpListener

    Public Shared Sub Inicia(ByVal Prefijo As String)
        If Escucha IsNot Nothing Then Return
        Dim L As New HttpListener
        L.Prefixes.Add(Prefijo)
        Try
            L.Start()
        Catch ex As Exception
            Return
        End Try
        Escucha = L
        Dim Hilo As New Thread(AddressOf Atiende)
        Hilo.IsBackground = True
        Hilo.Start()
    End Sub

    Private Shared Sub Atiende()
        Do
            Dim Ctx As HttpListenerContext = Escucha.GetContext()
            Try
                Dim Cuerpo As Byte()
                Using M As New MemoryStream
                    Ctx.Request.InputStream.CopyTo(M)
                    Cuerpo = M.ToArray()
                End Using
                Dim Pagina As String = Ctx.Request.Url.AbsolutePath.Substring(HttpRuntime.AppDomainAppVirtualPath.Length).TrimStart("/"c)
                Dim Salida As New StringWriter
                Dim Peticion As New PeticionSoap(Pagina, Salida, Cuerpo, Ctx.Request.ContentType, Ctx.Request.Headers("SOAPAction"))
                HttpRuntime.ProcessRequest(Peticion)
                Peticion.Fin.WaitOne(60000)
                Ctx.Response.StatusCode = Peticion.Estado
                Ctx.Response.ContentType = Peticion.Tipo
                Dim Bytes As Byte() = Text.Encoding.UTF8.GetBytes(Salida.ToString())
                Ctx.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Catch ex As Exception
                Ctx.Response.StatusCode = 500
            Finally
                Ctx.Response.Close()
            End Try
        Loop
    End Sub

    Friend Class PeticionSoap
        Inherits SitioPrueba.Peticion

        Private ReadOnly Accion As String
        Public ReadOnly Fin As New ManualResetEvent(False)
        Public Estado As Integer = 200
        Public Tipo As String = "text/xml; charset=utf-8"

        Public Sub New(ByVal Pagina As String, ByVal Salida As TextWriter, ByVal Cuerpo As Byte(), ByVal Tipo As String, ByVal Accion As String)
            MyBase.New(Pagina, "", Salida, "POST", Cuerpo, Tipo)
            Me.Accion = Accion
        End Sub

        Public Overrides Function GetFilePath() As String
            Return GetUriPath()
        End Function

        Public Overrides Function GetPathInfo() As String
            Return ""
        End Function

        Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
            If String.Equals(name, "SOAPAction", StringComparison.OrdinalIgnoreCase) Then Return Accion
            Return MyBase.GetUnknownRequestHeader(name)
        End Function

        Public Overrides Function GetUnknownRequestHeaders() As String()()
            Return New String()() {New String() {"SOAPAction", Accion}}
        End Function

        Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
            Estado = statusCode
        End Sub

        Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
            If index = HttpWorkerRequest.HeaderContentType Then Tipo = value
        End Sub

        Public Overrides Sub EndOfRequest()
            Fin.Set()
        End Sub
    End Class
End Class
