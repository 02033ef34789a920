' Stand-in for the FTP servers of HOSTS.md H10 (EasyWMS: appSettings serverFTP/userFTP/passFTP) and
' H11 (XML export: InterfazConfig serverFTP/userFTP/passFTP): receives the program's uploads
' (FtpWebRequest STOR) on 127.0.0.1 and writes them under <folder>, e.g. <folder>/easywms/<file>.
' Usage: dotnet Ftp.dll [port=2121] [folder=/tmp/lorsanix/ftp] [user] [password]
' With user/password given only they may log in; without, any login is accepted.
' Commands: USER PASS SYST FEAT OPTS TYPE MODE STRU NOOP PWD CWD CDUP MKD PASV EPSV STOR LIST NLST SIZE QUIT.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Private Raiz As String
    Private Usuario As String
    Private Clave As String

    Sub Main(args As String())
        Dim puerto As Integer = If(args.Length > 0, CInt(args(0)), 2121)
        Raiz = Path.GetFullPath(If(args.Length > 1, args(1), "/tmp/lorsanix/ftp"))
        If args.Length > 3 Then Usuario = args(2) : Clave = args(3)
        Directory.CreateDirectory(Raiz)
        Dim escucha As New TcpListener(IPAddress.Loopback, puerto)
        escucha.Start()
        Console.WriteLine("FTP stand-in on 127.0.0.1:" & puerto & ", files to " & Raiz)
        Do
            Dim cliente As TcpClient = escucha.AcceptTcpClient()
            Dim t As New Thread(Sub() Atiende(cliente)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Atiende(cliente As TcpClient)
        Dim pasivo As TcpListener = Nothing
        Try
            Using cliente
                Dim lee As New StreamReader(cliente.GetStream(), Encoding.UTF8)
                Dim escribe As New StreamWriter(cliente.GetStream(), New UTF8Encoding(False)) With {.NewLine = vbCrLf, .AutoFlush = True}
                Dim nombre As String = Nothing
                Dim dentro As Boolean = False
                Dim actual As String = "/"
                escribe.WriteLine("220 LORSANIX FTP stand-in")
                Do
                    Dim linea As String = lee.ReadLine()
                    If linea Is Nothing Then Exit Do
                    Dim partes As String() = linea.Split(" "c, 2)
                    Dim verbo As String = partes(0).ToUpperInvariant()
                    Dim arg As String = If(partes.Length > 1, partes(1).Trim(), "")
                    If Not dentro AndAlso verbo <> "USER" AndAlso verbo <> "PASS" AndAlso verbo <> "QUIT" AndAlso verbo <> "FEAT" AndAlso verbo <> "SYST" Then
                        escribe.WriteLine("530 Please login with USER and PASS")
                        Continue Do
                    End If
                    Select Case verbo
                        Case "USER"
                            nombre = arg : dentro = False
                            escribe.WriteLine("331 Password required for " & arg)
                        Case "PASS"
                            If nombre IsNot Nothing AndAlso (Usuario Is Nothing OrElse (nombre = Usuario AndAlso arg = Clave)) Then
                                dentro = True
                                escribe.WriteLine("230 User " & nombre & " logged in")
                            Else
                                escribe.WriteLine("530 Login incorrect")
                            End If
                        Case "SYST"
                            escribe.WriteLine("215 UNIX Type: L8")
                        Case "FEAT"
                            escribe.WriteLine("211-Features:")
                            escribe.WriteLine(" EPSV")
                            escribe.WriteLine(" PASV")
                            escribe.WriteLine(" SIZE")
                            escribe.WriteLine(" UTF8")
                            escribe.WriteLine("211 End")
                        ' MODE and STRU get 200 whatever their argument, though only stream mode
                        ' and file structure are actually used; a standard server answers 504 to
                        ' modes or structures it does not support.
                        Case "OPTS", "NOOP", "MODE", "STRU"
                            escribe.WriteLine("200 OK")
                        ' Every TYPE is acknowledged but changes nothing: STOR and LIST move bytes
                        ' as they are, where a server honouring TYPE A would convert line endings
                        ' to and from CRLF.
                        Case "TYPE"
                            escribe.WriteLine("200 Type set to " & arg)
                        Case "PWD", "XPWD"
                            escribe.WriteLine("257 """ & actual & """ is the current directory")
                        Case "CWD", "CDUP"
                            Dim nuevo As String = Virtual(actual, If(verbo = "CDUP", "..", arg))
                            If nuevo IsNot Nothing AndAlso Directory.Exists(Fisica(nuevo)) Then
                                actual = nuevo
                                escribe.WriteLine("250 Directory changed to " & actual)
                            Else
                                escribe.WriteLine("550 " & arg & ": No such directory")
                            End If
                        Case "MKD", "XMKD"
                            Dim nuevo As String = Virtual(actual, arg)
                            If nuevo Is Nothing OrElse Directory.Exists(Fisica(nuevo)) Then
                                escribe.WriteLine("550 " & arg & ": Cannot create directory")
                            Else
                                Directory.CreateDirectory(Fisica(nuevo))
                                escribe.WriteLine("257 """ & nuevo & """ created")
                            End If
                        Case "SIZE"
                            Dim v As String = Virtual(actual, arg)
                            If v IsNot Nothing AndAlso File.Exists(Fisica(v)) Then
                                escribe.WriteLine("213 " & New FileInfo(Fisica(v)).Length)
                            Else
                                escribe.WriteLine("550 " & arg & ": No such file")
                            End If
                        Case "PASV", "EPSV"
                            If pasivo IsNot Nothing Then pasivo.Stop()
                            pasivo = New TcpListener(IPAddress.Loopback, 0)
                            pasivo.Start()
                            Dim p As Integer = CType(pasivo.LocalEndpoint, IPEndPoint).Port
                            If verbo = "PASV" Then
                                escribe.WriteLine("227 Entering Passive Mode (127,0,0,1," & (p \ 256) & "," & (p Mod 256) & ")")
                            Else
                                escribe.WriteLine("229 Entering Extended Passive Mode (|||" & p & "|)")
                            End If
                        Case "STOR", "LIST", "NLST"
                            Dim v As String = If(verbo <> "STOR" AndAlso (arg = "" OrElse arg.StartsWith("-")), actual, Virtual(actual, arg))
                            If pasivo Is Nothing Then
                                escribe.WriteLine("425 Use PASV or EPSV first")
                            ElseIf v Is Nothing OrElse (verbo = "STOR" AndAlso Not Directory.Exists(Path.GetDirectoryName(Fisica(v)))) Then
                                escribe.WriteLine("553 " & arg & ": Cannot store file there")
                            ElseIf verbo <> "STOR" AndAlso Not Directory.Exists(Fisica(v)) Then
                                escribe.WriteLine("550 " & arg & ": No such directory")
                            Else
                                escribe.WriteLine("150 Opening data connection")
                                Using datos As TcpClient = pasivo.AcceptTcpClient()
                                    Dim flujo As NetworkStream = datos.GetStream()
                                    If verbo = "STOR" Then
                                        Using archivo As FileStream = File.Create(Fisica(v))
                                            flujo.CopyTo(archivo)
                                        End Using
                                        Console.WriteLine("FTP: " & nombre & " stored " & Fisica(v))
                                    Else
                                        Dim lista As New StringBuilder()
                                        For Each e As String In Directory.GetFileSystemEntries(Fisica(v))
                                            If verbo = "NLST" Then
                                                lista.Append(Path.GetFileName(e) & vbCrLf)
                                            ElseIf Directory.Exists(e) Then
                                                ' Owner, group and link count are fixed and
                                                ' directories report size 0, so only names, file
                                                ' sizes and times in these lines reflect the disk.
                                                lista.Append("drwxr-xr-x 1 ftp ftp 0 " & Directory.GetLastWriteTime(e).ToString("MMM dd HH:mm", Globalization.CultureInfo.InvariantCulture) & " " & Path.GetFileName(e) & vbCrLf)
                                            Else
                                                lista.Append("-rw-r--r-- 1 ftp ftp " & New FileInfo(e).Length & " " & File.GetLastWriteTime(e).ToString("MMM dd HH:mm", Globalization.CultureInfo.InvariantCulture) & " " & Path.GetFileName(e) & vbCrLf)
                                            End If
                                        Next
                                        Dim b As Byte() = Encoding.UTF8.GetBytes(lista.ToString())
                                        flujo.Write(b, 0, b.Length)
                                    End If
                                End Using
                                pasivo.Stop() : pasivo = Nothing
                                escribe.WriteLine("226 Transfer complete")
                            End If
                        Case "QUIT"
                            escribe.WriteLine("221 Goodbye")
                            Exit Do
                        Case Else
                            ' Anything else, RETR, DELE, RNFR and REST included, gets 502, so
                            ' files can be uploaded and listed here but not downloaded, deleted,
                            ' renamed or resumed as on a full FTP server.
                            escribe.WriteLine("502 Command not implemented")
                    End Select
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("FTP: " & ex.Message)
        Finally
            If pasivo IsNot Nothing Then pasivo.Stop()
        End Try
    End Sub

    ''' <summary>The absolute path (from the FTP root) of arg seen from actual; Nothing if it leaves the root.</summary>
    Private Function Virtual(actual As String, arg As String) As String
        Dim partes As New List(Of String)
        If Not arg.StartsWith("/") Then partes.AddRange(actual.Split("/"c, StringSplitOptions.RemoveEmptyEntries))
        For Each p As String In arg.Split("/"c, StringSplitOptions.RemoveEmptyEntries)
            If p = ".." Then
                If partes.Count = 0 Then Return Nothing
                partes.RemoveAt(partes.Count - 1)
            ElseIf p <> "." Then
                partes.Add(p)
            End If
        Next
        Return "/" & String.Join("/", partes)
    End Function

    Private Function Fisica(virtual_ As String) As String
        Return Path.Combine(Raiz, virtual_.TrimStart("/"c))
    End Function

End Module
