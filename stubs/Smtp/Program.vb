' Stand-in for the SMTP server of HOSTS.md H9 (ConfiguracionSistema ServidorSMTP/PuertoSMTP, and the
' InterfazConfig SMTP keys): receives the program's messages on 127.0.0.1 and writes each one,
' with its envelope, to <folder>/<n>.eml.
' Usage: dotnet Smtp.dll [port=2525] [folder=/tmp/lorsanix/mail] [user] [password]
' With user/password given, MAIL needs AUTH (LOGIN or PLAIN) with them; without, any AUTH is accepted.
' STARTTLS (MandaNotificacion sets EnableSsl) uses a self-signed certificate for 127.0.0.1/localhost,
' made on first start in <folder>/../smtp/cert.pfx (+ cert.pem). Mono must trust it:
' cert-sync --user cert.pem (the user store only: cert-sync on the machine store drops every
' certificate not in the file). Mono's SmtpClient offers TLS 1.0 only, so run this program with
' OPENSSL_CONF=openssl.cnf (beside this file). start-outside.sh does both.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Module Program

    Private Carpeta As String
    Private Usuario As String
    Private Clave As String
    Private Certificado As X509Certificate2
    Private Cuenta As Integer

    Sub Main(args As String())
        Dim puerto As Integer = If(args.Length > 0, CInt(args(0)), 2525)
        Carpeta = Path.GetFullPath(If(args.Length > 1, args(1), "/tmp/lorsanix/mail"))
        If args.Length > 3 Then Usuario = args(2) : Clave = args(3)
        Directory.CreateDirectory(Carpeta)
        For Each f As String In Directory.GetFiles(Carpeta, "*.eml")
            Dim n As Integer
            If Integer.TryParse(Path.GetFileNameWithoutExtension(f), n) Then Cuenta = Math.Max(Cuenta, n)
        Next
        Certificado = CargaCertificado(Path.Combine(Path.GetDirectoryName(Carpeta), "smtp"))
        Dim escucha As New TcpListener(IPAddress.Loopback, puerto)
        escucha.Start()
        Console.WriteLine("SMTP stand-in on 127.0.0.1:" & puerto & ", messages to " & Carpeta)
        Do
            Dim cliente As TcpClient = escucha.AcceptTcpClient()
            Dim t As New Thread(Sub() Atiende(cliente)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ''' <summary>The certificate kept in dir, made (self-signed, 127.0.0.1 and localhost) when missing; its
    ''' subject differs each time, so that its trust-store file name (subject hash) is new.</summary>
    Private Function CargaCertificado(dir As String) As X509Certificate2
        Dim pfx As String = Path.Combine(dir, "cert.pfx")
        If Not File.Exists(pfx) Then
            Directory.CreateDirectory(dir)
            Using rsa As RSA = RSA.Create(2048)
                Dim req As New CertificateRequest("CN=127.0.0.1, O=LORSANIX SMTP stand-in " & Date.Now.ToString("yyyyMMddHHmmss"), rsa, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
                Dim san As New SubjectAlternativeNameBuilder()
                san.AddIpAddress(IPAddress.Loopback)
                san.AddDnsName("localhost")
                san.AddDnsName("127.0.0.1") ' Mono matches an IP host name only against DNS names
                req.CertificateExtensions.Add(san.Build())
                req.CertificateExtensions.Add(New X509BasicConstraintsExtension(True, False, 0, False))
                req.CertificateExtensions.Add(New X509EnhancedKeyUsageExtension(New OidCollection From {New Oid("1.3.6.1.5.5.7.3.1")}, False))
                Using c As X509Certificate2 = req.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(10))
                    File.WriteAllBytes(pfx, c.Export(X509ContentType.Pfx))
                    File.WriteAllText(Path.Combine(dir, "cert.pem"), c.ExportCertificatePem() & vbLf)
                End Using
            End Using
        End If
        Return X509CertificateLoader.LoadPkcs12FromFile(pfx, Nothing)
    End Function

    Private Sub Atiende(cliente As TcpClient)
        Try
            Using cliente
                Dim flujo As Stream = cliente.GetStream()
                Dim lee As New StreamReader(flujo, Encoding.Latin1)
                Dim escribe As New StreamWriter(flujo, Encoding.Latin1) With {.NewLine = vbCrLf, .AutoFlush = True}
                Dim tls As Boolean = False
                Dim autenticado As Boolean = (Usuario Is Nothing)
                Dim de As String = Nothing
                Dim para As New List(Of String)
                escribe.WriteLine("220 127.0.0.1 ESMTP LORSANIX stand-in")
                Do
                    Dim linea As String = lee.ReadLine()
                    If linea Is Nothing Then Exit Do
                    Dim partes As String() = linea.Split(" "c, 2)
                    Dim arg As String = If(partes.Length > 1, partes(1).Trim(), "")
                    Select Case partes(0).ToUpperInvariant()
                        Case "EHLO"
                            escribe.WriteLine("250-127.0.0.1")
                            If Not tls Then escribe.WriteLine("250-STARTTLS")
                            escribe.WriteLine("250-AUTH LOGIN PLAIN")
                            escribe.WriteLine("250 8BITMIME")
                        Case "HELO"
                            escribe.WriteLine("250 127.0.0.1")
                        Case "STARTTLS"
                            escribe.WriteLine("220 Ready to start TLS")
                            Dim ssl As New SslStream(flujo)
                            #Disable Warning SYSLIB0039
                            ssl.AuthenticateAsServer(Certificado, False, System.Security.Authentication.SslProtocols.Tls Or System.Security.Authentication.SslProtocols.Tls12, False)
#Enable Warning SYSLIB0039
                            flujo = ssl
                            lee = New StreamReader(flujo, Encoding.Latin1)
                            escribe = New StreamWriter(flujo, Encoding.Latin1) With {.NewLine = vbCrLf, .AutoFlush = True}
                            ' A successful AUTH stays in force across STARTTLS. RFC 3207 instead
                            ' makes the server discard everything it learned from the client
                            ' before TLS.
                            tls = True : de = Nothing : para.Clear()
                        Case "AUTH"
                            Dim a As String() = arg.Split(" "c)
                            Dim u As String = Nothing, p As String = Nothing
                            If a(0).ToUpperInvariant() = "LOGIN" Then
                                If a.Length > 1 Then
                                    u = B64(a(1))
                                Else
                                    escribe.WriteLine("334 VXNlcm5hbWU6")
                                    u = B64(lee.ReadLine())
                                End If
                                escribe.WriteLine("334 UGFzc3dvcmQ6")
                                p = B64(lee.ReadLine())
                            ElseIf a(0).ToUpperInvariant() = "PLAIN" Then
                                If a.Length = 1 Then escribe.WriteLine("334 ")
                                ' Text that is not valid base64 throws FormatException, and the
                                ' Catch below then ends the whole session. An SMTP server answers
                                ' 501 to bad base64 and keeps the connection open.
                                Dim v As String() = B64(If(a.Length > 1, a(1), lee.ReadLine())).Split(ChrW(0))
                                If v.Length = 3 Then u = v(1) : p = v(2)
                            Else
                                escribe.WriteLine("504 Unrecognized authentication type")
                                Continue Do
                            End If
                            If Usuario Is Nothing OrElse (u = Usuario AndAlso p = Clave) Then
                                autenticado = True
                                escribe.WriteLine("235 Authentication successful")
                            Else
                                escribe.WriteLine("535 Authentication failed")
                            End If
                        Case "MAIL"
                            If Not autenticado Then
                                escribe.WriteLine("530 Authentication required")
                            Else
                                de = Direccion(arg) : para.Clear()
                                escribe.WriteLine("250 OK")
                            End If
                        Case "RCPT"
                            If de Is Nothing Then
                                escribe.WriteLine("503 MAIL first")
                            Else
                                para.Add(Direccion(arg))
                                escribe.WriteLine("250 OK")
                            End If
                        Case "DATA"
                            If para.Count = 0 Then
                                escribe.WriteLine("503 RCPT first")
                                Continue Do
                            End If
                            escribe.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                            Dim msg As New StringBuilder()
                            msg.Append("X-Envelope-From: " & de & vbCrLf & "X-Envelope-To: " & String.Join(", ", para) & vbCrLf)
                            Do
                                Dim l As String = lee.ReadLine()
                                ' If the session ends before the lone dot arrives, the partial
                                ' text is still saved below as a message. An SMTP server would
                                ' drop it as never completed.
                                If l Is Nothing OrElse l = "." Then Exit Do
                                ' Only a line that starts with two dots loses its first dot. RFC
                                ' 5321 strips the leading dot of every line that begins with one.
                                msg.Append(If(l.StartsWith(".."), l.Substring(1), l) & vbCrLf)
                            Loop
                            Dim archivo As String = Path.Combine(Carpeta, Interlocked.Increment(Cuenta) & ".eml")
                            File.WriteAllText(archivo, msg.ToString(), Encoding.Latin1)
                            Console.WriteLine("SMTP: " & de & " -> " & String.Join(", ", para) & " saved in " & archivo)
                            escribe.WriteLine("250 OK " & Path.GetFileName(archivo))
                            de = Nothing : para.Clear()
                        Case "RSET"
                            de = Nothing : para.Clear()
                            escribe.WriteLine("250 OK")
                        Case "NOOP"
                            escribe.WriteLine("250 OK")
                        Case "QUIT"
                            escribe.WriteLine("221 Bye")
                            Exit Do
                        Case Else
                            escribe.WriteLine("502 Command not implemented")
                    End Select
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("SMTP: " & If(ex.GetBaseException().Message, ex.Message))
        End Try
    End Sub

    ''' <summary>The address of "FROM:&lt;a@b&gt; ..." / "TO:&lt;a@b&gt;".</summary>
    Private Function Direccion(arg As String) As String
        Dim v As String = arg.Substring(arg.IndexOf(":"c) + 1).Trim()
        If v.StartsWith("<") AndAlso v.Contains(">") Then v = v.Substring(1, v.IndexOf(">"c) - 1)
        Return v
    End Function

    Private Function B64(texto As String) As String
        Return Encoding.UTF8.GetString(Convert.FromBase64String(If(texto, "").Trim()))
    End Function

End Module
