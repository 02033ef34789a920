Imports System.IO
Imports System.Collections.Generic
Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

' Test host for the site's web services over HTTP (the outside systems' stand-ins served by the
' site, e.g. the TMS at /LORSANIX/stubs/ActualizaBitacora.asmx): inside the site's domain, listens
' where the settings point (as nginx does for the running site) and hands each SOAP request to the
' site (HttpRuntime), as the running site's host does. When the port is taken (the site is running), that one serves.
' One listener per prefix asked for (the TMS stand-in's, the site's own services' for their callers).
Public Class ServicioPrueba

    Private Shared ReadOnly Prefijos As New List(Of String)

    Public Shared Sub Inicia(ByVal Prefijo As String)
        SyncLock Prefijos
            If Prefijos.Contains(Prefijo) Then Return
            Prefijos.Add(Prefijo)
        End SyncLock
        Dim L As New HttpListener
        L.Prefixes.Add(Prefijo)
        Try
            L.Start()
        Catch ex As Exception
            Return
        End Try
        Dim Hilo As New Thread(Sub() Atiende(L))
        Hilo.IsBackground = True
        Hilo.Start()
    End Sub

    ' The service's description (WSDL) as a caller reads it: GET <Servicio>?WSDL.
    Public Shared Function Descripcion(ByVal Servicio As String) As String
        Return Responde(Function(Salida) New ServicioPrueba.PeticionSoap(Servicio, Salida, New Byte() {}, "", "", "WSDL", "GET"))
    End Function

    ' Hands the request Peticion makes (writing to its writer) to the site and returns what the site wrote.
    Private Shared Function Responde(ByVal Peticion As Func(Of TextWriter, PeticionSoap)) As String
        Dim Salida As New StringWriter
        Dim P As PeticionSoap = Peticion(Salida)
        HttpRuntime.ProcessRequest(P)
        P.Fin.WaitOne(60000)
        Return Salida.ToString()
    End Function

    ' Posts a SOAP request to one of the site's services (its namespace Espacio), as the host system
    ' does, and returns the response envelope.
    Public Shared Function Llama(ByVal Servicio As String, ByVal Metodo As String, ByVal Cuerpo As String, Optional ByVal Espacio As String = "http://tempuri.org/") As String
        Dim Sobre As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" &
            "<" & Metodo & " xmlns=""" & Espacio & """>" & Cuerpo & "</" & Metodo & "></soap:Body></soap:Envelope>"
        Return Responde(Function(Salida) New ServicioPrueba.PeticionSoap(Servicio, Salida, Text.Encoding.UTF8.GetBytes(Sobre), "text/xml; charset=utf-8", """" & Espacio & Metodo & """"))
    End Function

    Private Shared Sub Atiende(ByVal Escucha As HttpListener)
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

        Public Sub New(ByVal Pagina As String, ByVal Salida As TextWriter, ByVal Cuerpo As Byte(), ByVal Tipo As String, ByVal Accion As String,
                       Optional ByVal Consulta As String = "", Optional ByVal Verbo As String = "POST")
            MyBase.New(Pagina, Consulta, Salida, Verbo, Cuerpo, Tipo)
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
