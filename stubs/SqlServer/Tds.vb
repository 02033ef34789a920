' Stand-in for Microsoft SQL Server: the TDS 7.4 side (what Mono's managed System.Data.SqlClient
' sends and reads). PRELOGIN without encryption, LOGIN7, SQL batches, RPC (sp_executesql and stored
' procedures), transaction-manager requests and attention; answers with tokens built by TdsWriter.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class TdsServer
    Private ReadOnly _port As Integer
    Private ReadOnly _backendFactory As Func(Of Backend)

    Public Sub New(port As Integer, backendFactory As Func(Of Backend))
        _port = port
        _backendFactory = backendFactory
    End Sub

    Public Sub Run()
        Dim listener As New TcpListener(IPAddress.Loopback, _port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & _port)
        Dim spid As Integer = 50
        Do
            Dim client = listener.AcceptTcpClient()
            spid += 1
            Dim s As New TdsSession(client, _backendFactory, spid)
            Dim t As New Thread(AddressOf s.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Sub
End Class

Public Class TdsParam
    Public Name As String
    Public IsOutput As Boolean
    Public TypeName As String      ' T-SQL type as declared, for sp_executesql typing
    Public Value As Object         ' DBNull.Value for NULL
    Public TdsType As Byte
    Public MaxLen As Integer
    Public Precision As Byte
    Public Scale As Byte
End Class

Public Class TdsSession
    Private ReadOnly _client As TcpClient
    Private ReadOnly _stream As NetworkStream
    Private ReadOnly _factory As Func(Of Backend)
    Private _backend As Backend
    Private ReadOnly _spid As Integer
    Private _packetSize As Integer = 4096
    Private _tranId As Long = 0
    Private _nextTran As Long = 1

    Public Sub New(client As TcpClient, factory As Func(Of Backend), spid As Integer)
        _client = client
        _client.NoDelay = True
        _stream = client.GetStream()
        _factory = factory
        _spid = spid
    End Sub

    ' A reader thread takes the client's messages off the socket, so that an attention (cancel,
    ' timeout) can stop the running MariaDB query; this thread answers them in order.
    Private ReadOnly _queue As New System.Collections.Concurrent.BlockingCollection(Of (Type As Byte, Status As Byte, Msg As Byte()))
    Private _busy As Boolean
    Private _attn As Boolean
    Private _attnAcked As Boolean

    Private Sub ReadLoop()
        Try
            Do
                Dim status As Byte
                Dim type As Byte
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                If type = 6 Then
                    _attn = True
                    If _busy AndAlso _backend IsNot Nothing Then _backend.Cancel()
                End If
                _queue.Add((type, status, msg))
            Loop
        Catch ex As Exception
        Finally
            _queue.CompleteAdding()
        End Try
    End Sub

    Public Sub Run()
        Dim reader As New Thread(AddressOf ReadLoop)
        reader.IsBackground = True
        reader.Start()
        Try
            For Each item In _queue.GetConsumingEnumerable()
                Dim type = item.Type, status = item.Status, msg = item.Msg
                If type = 6 Then
                    If _attnAcked Then
                        _attnAcked = False
                    Else
                        Dim a As New TdsWriter()
                        a.Done(&HFD, &H20, 0, 0)
                        Send(a)
                    End If
                    _attn = False
                    Continue For
                End If
                If (status And &H8) <> 0 AndAlso _backend IsNot Nothing Then _backend.ResetConnection()
                _busy = True
                Select Case type
                    Case 18 : HandlePrelogin(msg)
                    Case 16 : HandleLogin(msg)
                    Case 1 : HandleBatch(msg)
                    Case 3 : HandleRpc(msg)
                    Case 14 : HandleTransactionManager(msg)
                    Case Else
                        Dim w As New TdsWriter()
                        w.ErrorToken(4002, "Unsupported TDS packet type " & type, 20)
                        w.Done(&HFD, 2, 0, 0)
                        Send(w)
                End Select
                _busy = False
            Next
        Catch ex As IOException
        Catch ex As SocketException
        Catch ex As Exception
            Console.Error.WriteLine("session error: " & ex.ToString())
        Finally
            Try : _client.Close() : Catch : End Try
            If _backend IsNot Nothing Then _backend.Dispose()
        End Try
    End Sub

    Private Function ReadExact(n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim off = 0
        While off < n
            Dim r = _stream.Read(buf, off, n - off)
            If r <= 0 Then Return Nothing
            off += r
        End While
        Return buf
    End Function

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream()
        Dim first = True
        Do
            Dim hdr = ReadExact(8)
            If hdr Is Nothing Then Return Nothing
            If first Then type = hdr(0) : status = hdr(1) : first = False
            Dim len = (CInt(hdr(2)) << 8) Or hdr(3)
            Dim body = ReadExact(len - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (hdr(1) And 1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Sub Send(w As TdsWriter, Optional packetType As Byte = 4)
        If _attn AndAlso _busy Then
            ' the client gave up on this request: acknowledge the attention instead of answering
            w = New TdsWriter()
            w.Done(&HFD, &H20, 0, 0)
            _attnAcked = True
        End If
        Dim data = w.ToArray()
        Dim max = _packetSize - 8
        Dim off = 0
        Dim id As Byte = 1
        Do
            Dim n = Math.Min(max, data.Length - off)
            Dim last = (off + n >= data.Length)
            Dim pkt(n + 7) As Byte
            pkt(0) = packetType
            pkt(1) = If(last, CByte(1), CByte(0))
            pkt(2) = CByte(((n + 8) >> 8) And &HFF)
            pkt(3) = CByte((n + 8) And &HFF)
            pkt(4) = CByte((_spid >> 8) And &HFF)
            pkt(5) = CByte(_spid And &HFF)
            pkt(6) = id
            id = CByte((id + 1) Mod 256)
            Buffer.BlockCopy(data, off, pkt, 8, n)
            _stream.Write(pkt, 0, pkt.Length)
            off += n
            If last Then Exit Do
        Loop
    End Sub

    Private Sub HandlePrelogin(msg As Byte())
        ' Options: VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, terminator.
        Dim w As New TdsWriter()
        ' The client's PRELOGIN options are not read at all, and the reply always says encryption
        ' is not supported, whereas SQL Server negotiates encryption from what the client asks
        ' for.
        Dim opts = New Byte()() {
            New Byte() {0, 14, 0, 0, 0, 0},
            New Byte() {2},
            New Byte() {0},
            New Byte() {},
            New Byte() {0}}
        Dim headerLen = opts.Length * 5 + 1
        Dim off = headerLen
        For i = 0 To opts.Length - 1
            w.U8(CByte(i))
            w.U16BE(off)
            w.U16BE(opts(i).Length)
            off += opts(i).Length
        Next
        w.U8(&HFF)
        For Each o In opts : w.Bytes(o) : Next
        Send(w)
    End Sub

    Private Shared Function LoginString(msg As Byte(), pos As Integer) As String
        Dim off = BitConverter.ToUInt16(msg, pos)
        Dim len = BitConverter.ToUInt16(msg, pos + 2)
        If len = 0 Then Return ""
        Return Encoding.Unicode.GetString(msg, off, len * 2)
    End Function

    Private Sub HandleLogin(msg As Byte())
        ' Only the packet size, user name and database are taken from LOGIN7; the password is
        ' never checked, so any login succeeds unless opening the backend fails, whereas SQL
        ' Server authenticates it.
        Dim packetSize = BitConverter.ToInt32(msg, 8)
        Dim user = LoginString(msg, 40)
        Dim database = LoginString(msg, 68)
        Dim w As New TdsWriter()
        Try
            _backend = _factory()
            _backend.Open(database)
            database = _backend.CurrentDatabase
        Catch ex As Exception
            w.ErrorToken(18456, "Login failed for user '" & user & "'. " & ex.Message, 14)
            w.Done(&HFD, 2, 0, 0)
            Send(w)
            Return
        End Try
        If packetSize >= 512 AndAlso packetSize <= 32767 Then _packetSize = packetSize
        w.EnvChangeString(1, database, "master")
        w.EnvChangeBytes(7, TdsWriter.Collation, New Byte() {})
        w.EnvChangeString(2, "us_english", "")
        ' LOGINACK
        Dim prog = "Microsoft SQL Server"
        w.U8(&HAD)
        w.U16(1 + 4 + 1 + prog.Length * 2 + 4)
        w.U8(1)
        w.Bytes(New Byte() {&H74, 0, 0, 4})
        w.BVarChar(prog)
        w.Bytes(New Byte() {11, 0, 0, 0})
        w.EnvChangeString(4, _packetSize.ToString(), "4096")
        w.Done(&HFD, 0, 0, 0)
        Send(w)
    End Sub

    Private Shared Function SkipAllHeaders(msg As Byte()) As Integer
        If msg.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(msg, 0)
        If total >= 4 AndAlso total <= msg.Length Then Return total
        Return 0
    End Function

    Private Sub HandleBatch(msg As Byte())
        Dim off = SkipAllHeaders(msg)
        Dim sql = Encoding.Unicode.GetString(msg, off, msg.Length - off)
        Dim w As New TdsWriter()
        _backend.ExecuteBatch(sql, Nothing, w, False)
        Send(w)
    End Sub

    Private Sub HandleTransactionManager(msg As Byte())
        Dim off = SkipAllHeaders(msg)
        Dim req = BitConverter.ToUInt16(msg, off)
        Dim w As New TdsWriter()
        Try
            Select Case req
                ' The isolation level and transaction name carried in the begin request are
                ' ignored, whereas SQL Server applies them.
                Case 5 ' begin
                    _backend.BeginTransaction()
                    _tranId = _nextTran : _nextTran += 1
                    w.EnvChangeBytes(8, BitConverter.GetBytes(_tranId), New Byte() {})
                Case 7 ' commit
                    _backend.Commit()
                    w.EnvChangeBytes(9, New Byte() {}, BitConverter.GetBytes(_tranId))
                    _tranId = 0
                Case 8 ' rollback
                    _backend.Rollback()
                    w.EnvChangeBytes(10, New Byte() {}, BitConverter.GetBytes(_tranId))
                    _tranId = 0
                Case 9 ' save
                    Dim nameLen = msg(off + 2)
                    _backend.Exec("SAVEPOINT `" & Encoding.Unicode.GetString(msg, off + 3, nameLen * 2) & "`")
                ' Any other transaction-manager request, such as promote or a DTC request, gets a
                ' bare DONE and does nothing, whereas SQL Server acts on it or reports an error.
                Case Else
            End Select
            w.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            ' Every failure here is reported as error 3902 with severity 16, whatever the
            ' backend's error was, whereas SQL Server reports the number of the error that
            ' actually happened.
            w.ErrorToken(3902, ex.Message, 16)
            w.Done(&HFD, 2, 0, 0)
        End Try
        Send(w)
    End Sub

    ' ---------- RPC ----------
    Private Sub HandleRpc(msg As Byte())
        Dim r As New TdsReader(msg, SkipAllHeaders(msg))
        Dim w As New TdsWriter()
        Do While r.Pos < msg.Length
            Dim procName As String
            Dim nameLen = r.U16()
            If nameLen = &HFFFF Then
                Dim procId = r.U16()
                procName = If(procId = 10, "sp_executesql", If(procId = 12, "sp_prepexec", "proc#" & procId))
            Else
                procName = r.UnicodeChars(nameLen)
            End If
            r.U16() ' option flags
            Dim ps As New List(Of TdsParam)
            Do While r.Pos < msg.Length
                Dim b = msg(r.Pos)
                If b = &HFF OrElse b = &H80 OrElse b = &HFE Then r.Pos += 1 : Exit Do
                ps.Add(r.ReadParam())
            Loop
            Try
                If procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                    Dim stmt = CStr(ps(0).Value)
                    Dim decl = If(ps.Count > 1 AndAlso Not IsDBNull(ps(1).Value), CStr(ps(1).Value), "")
                    Dim values = ps.Skip(2).ToList()
                    AssignDeclaredTypes(decl, values)
                    _backend.ExecuteBatch(stmt, values, w, True)
                Else
                    _backend.ExecuteProcedure(procName, ps, w)
                End If
            Catch ex As Exception
                ' Any failure of an RPC call becomes error 50000 with severity 16 and only the
                ' message, so clients cannot tell errors apart by number as they can with SQL
                ' Server.
                w.ErrorToken(50000, ex.Message, 16)
                w.Done(&HFE, 2, 0, 0)
            End Try
        Loop
        Send(w)
    End Sub

    ' "@a int,@b nvarchar(10)" -> names/types of the values (the values may come unnamed).
    Private Shared Sub AssignDeclaredTypes(decl As String, values As List(Of TdsParam))
        Dim parts As New List(Of String)
        Dim depth = 0, start = 0
        For i = 0 To decl.Length - 1
            If decl(i) = "("c Then depth += 1
            If decl(i) = ")"c Then depth -= 1
            If decl(i) = ","c AndAlso depth = 0 Then parts.Add(decl.Substring(start, i - start)) : start = i + 1
        Next
        If decl.Trim() <> "" Then parts.Add(decl.Substring(start))
        For i = 0 To Math.Min(parts.Count, values.Count) - 1
            Dim p = parts(i).Trim()
            Dim sp = p.IndexOfAny(New Char() {" "c, ChrW(9)})
            If sp < 0 Then Continue For
            If String.IsNullOrEmpty(values(i).Name) Then values(i).Name = p.Substring(0, sp)
            values(i).TypeName = p.Substring(sp + 1).Trim()
        Next
    End Sub
End Class

Public Class TdsReader
    Private ReadOnly _b As Byte()
    Public Pos As Integer
    Public Sub New(b As Byte(), pos As Integer)
        _b = b : Me.Pos = pos
    End Sub
    Public Function U8() As Byte
        Pos += 1 : Return _b(Pos - 1)
    End Function
    Public Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(_b, Pos - 2)
    End Function
    Public Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(_b, Pos - 4)
    End Function
    Public Function U64() As ULong
        Pos += 8 : Return BitConverter.ToUInt64(_b, Pos - 8)
    End Function
    Public Function Take(n As Integer) As Byte()
        Dim a(n - 1) As Byte
        Buffer.BlockCopy(_b, Pos, a, 0, n)
        Pos += n
        Return a
    End Function
    Public Function UnicodeChars(n As Integer) As String
        Dim s = Encoding.Unicode.GetString(_b, Pos, n * 2)
        Pos += n * 2
        Return s
    End Function

    Private Function ReadPlp() As Byte()
        Dim total = U64()
        If total = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = I32()
            If n = 0 Then Exit Do
            ms.Write(_b, Pos, n) : Pos += n
        Loop
        Return ms.ToArray()
    End Function

    Public Function ReadParam() As TdsParam
        Dim p As New TdsParam()
        Dim nl = U8()
        p.Name = UnicodeChars(nl)
        Dim status = U8()
        p.IsOutput = (status And 1) <> 0
        Dim t = U8()
        p.TdsType = t
        Dim latin1 = Encoding.Latin1
        Select Case t
            Case &H30 : p.Value = CInt(U8()) ' INT1
            Case &H34 : p.Value = BitConverter.ToInt16(Take(2), 0)
            Case &H38 : p.Value = I32()
            Case &H7F : p.Value = BitConverter.ToInt64(Take(8), 0)
            Case &H32 : p.Value = (U8() <> 0)
            Case &H3E : p.Value = BitConverter.ToDouble(Take(8), 0)
            Case &H3B : p.Value = CDbl(BitConverter.ToSingle(Take(4), 0))
            Case &H3D : p.Value = ReadDateTime(8)
            Case &H3A : p.Value = ReadDateTime(4)
            Case &H3C : p.Value = ReadMoney(8)
            Case &H7A : p.Value = ReadMoney(4)
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24 ' INTN BITN FLTN DATETIMN MONEYN GUID
                p.MaxLen = U8()
                Dim n = U8()
                If n = 0 Then
                    p.Value = DBNull.Value
                Else
                    Dim d = Take(n)
                    Select Case t
                        Case &H26
                            p.Value = If(n = 1, CInt(d(0)), If(n = 2, CInt(BitConverter.ToInt16(d, 0)), If(n = 4, CObj(BitConverter.ToInt32(d, 0)), CObj(BitConverter.ToInt64(d, 0)))))
                        Case &H68 : p.Value = (d(0) <> 0)
                        Case &H6D : p.Value = If(n = 4, CDbl(BitConverter.ToSingle(d, 0)), BitConverter.ToDouble(d, 0))
                        Case &H6F : Pos -= n : p.Value = ReadDateTime(n)
                        Case &H6E : Pos -= n : p.Value = ReadMoney(n)
                        Case &H24 : p.Value = New Guid(d).ToString()
                    End Select
                End If
            Case &H6A, &H6C ' DECIMALN NUMERICN
                p.MaxLen = U8() : p.Precision = U8() : p.Scale = U8()
                Dim n = U8()
                If n = 0 Then
                    p.Value = DBNull.Value
                Else
                    Dim sign = U8()
                    Dim mag = Take(n - 1)
                    Dim big As New System.Numerics.BigInteger(mag.Concat(New Byte() {0}).ToArray())
                    Dim dec = Decimal.Parse(big.ToString(), Globalization.CultureInfo.InvariantCulture)
                    For i = 1 To p.Scale : dec /= 10D : Next
                    p.Value = If(sign = 0, -dec, dec)
                End If
            Case &H28 ' DATEN
                Dim n = U8()
                If n = 0 Then
                    p.Value = DBNull.Value
                Else
                    Dim d = Take(3)
                    p.Value = New DateTime(1, 1, 1).AddDays(d(0) Or (CInt(d(1)) << 8) Or (CInt(d(2)) << 16))
                End If
            Case &H29, &H2A, &H2B ' TIMEN DATETIME2N DATETIMEOFFSETN
                p.Scale = U8()
                Dim n = U8()
                If n = 0 Then
                    p.Value = DBNull.Value
                Else
                    Dim d = Take(n)
                    Dim tlen = If(p.Scale <= 2, 3, If(p.Scale <= 4, 4, 5))
                    Dim ticks As Long = 0
                    For i = tlen - 1 To 0 Step -1 : ticks = (ticks << 8) Or d(i) : Next
                    For i = p.Scale To 6 : ticks *= 10 : Next
                    ticks = ticks \ 10 ' 100ns units from 10^-7 scale
                    Dim ts = New TimeSpan(ticks)
                    If t = &H29 Then
                        p.Value = ts.ToString()
                    Else
                        ' The offset bytes stored after a DATETIMEOFFSET value are not read, so
                        ' only its UTC date and time are kept, whereas SQL Server keeps the
                        ' offset.
                        Dim days = d(tlen) Or (CInt(d(tlen + 1)) << 8) Or (CInt(d(tlen + 2)) << 16)
                        p.Value = New DateTime(1, 1, 1).AddDays(days).Add(ts)
                    End If
                End If
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' NVARCHAR NCHAR BIGVARCHAR BIGCHAR BIGVARBINARY BIGBINARY
                p.MaxLen = U16()
                ' The five collation bytes are skipped and all non-Unicode text is decoded as
                ' Latin-1, whereas SQL Server decodes by the code page of the collation that was
                ' sent.
                If t <> &HA5 AndAlso t <> &HAD Then Take(5)
                Dim data As Byte()
                If p.MaxLen = &HFFFF Then
                    data = ReadPlp()
                Else
                    Dim n = U16()
                    data = If(n = &HFFFF, Nothing, Take(n))
                End If
                If data Is Nothing Then
                    p.Value = DBNull.Value
                ElseIf t = &HE7 OrElse t = &HEF Then
                    p.Value = Encoding.Unicode.GetString(data)
                ElseIf t = &HA7 OrElse t = &HAF Then
                    p.Value = latin1.GetString(data)
                Else
                    p.Value = data
                End If
            Case &H23, &H63, &H22 ' TEXT NTEXT IMAGE
                I32()
                If t <> &H22 Then Take(5)
                Dim n = I32()
                If n = -1 Then
                    p.Value = DBNull.Value
                Else
                    Dim d = Take(n)
                    p.Value = If(t = &H63, CObj(Encoding.Unicode.GetString(d)), If(t = &H23, CObj(latin1.GetString(d)), CObj(d)))
                End If
            Case &HF1 ' XML
                Dim schemaPresent = U8()
                If schemaPresent <> 0 Then Take(U8() * 2) : Take(U8() * 2) : Take(U16() * 2)
                Dim d = ReadPlp()
                p.Value = If(d Is Nothing, CObj(DBNull.Value), CObj(Encoding.Unicode.GetString(d)))
            Case Else
                ' Types not decoded above, such as sql_variant, table-valued and CLR UDT
                ' parameters, raise an exception, whereas SQL Server accepts them.
                Throw New NotSupportedException("RPC parameter type 0x" & t.ToString("X2") & " not supported by the stand-in")
        End Select
        Return p
    End Function

    Private Function ReadDateTime(n As Integer) As Object
        If n = 4 Then
            Dim days = BitConverter.ToUInt16(Take(2), 0)
            Dim mins = BitConverter.ToUInt16(Take(2), 0)
            Return New DateTime(1900, 1, 1).AddDays(days).AddMinutes(mins)
        End If
        Dim d = BitConverter.ToInt32(Take(4), 0)
        Dim ticks = BitConverter.ToUInt32(Take(4), 0)
        Return New DateTime(1900, 1, 1).AddDays(d).AddMilliseconds(Math.Round(ticks * 10.0 / 3.0))
    End Function

    Private Function ReadMoney(n As Integer) As Object
        If n = 4 Then Return CDec(BitConverter.ToInt32(Take(4), 0)) / 10000D
        Dim hi = BitConverter.ToInt32(Take(4), 0)
        Dim lo = BitConverter.ToUInt32(Take(4), 0)
        Return CDec((CLng(hi) << 32) Or lo) / 10000D
    End Function
End Class

Public Class TdsWriter
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly _ms As New MemoryStream()

    Public Function ToArray() As Byte()
        Return _ms.ToArray()
    End Function
    Public ReadOnly Property Length As Long
        Get
            Return _ms.Length
        End Get
    End Property
    Public Sub U8(b As Byte)
        _ms.WriteByte(b)
    End Sub
    Public Sub U16(v As Integer)
        _ms.WriteByte(CByte(v And &HFF)) : _ms.WriteByte(CByte((v >> 8) And &HFF))
    End Sub
    Public Sub U16BE(v As Integer)
        _ms.WriteByte(CByte((v >> 8) And &HFF)) : _ms.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub I64(v As Long)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub Bytes(b As Byte())
        _ms.Write(b, 0, b.Length)
    End Sub
    Public Sub BVarChar(s As String)
        U8(CByte(s.Length)) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub USVarChar(s As String)
        U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChangeString(type As Byte, newV As String, oldV As String)
        U8(&HE3)
        U16(1 + 1 + newV.Length * 2 + 1 + oldV.Length * 2)
        U8(type) : BVarChar(newV) : BVarChar(oldV)
    End Sub
    Public Sub EnvChangeBytes(type As Byte, newV As Byte(), oldV As Byte())
        U8(&HE3)
        U16(1 + 1 + newV.Length + 1 + oldV.Length)
        U8(type) : U8(CByte(newV.Length)) : Bytes(newV) : U8(CByte(oldV.Length)) : Bytes(oldV)
    End Sub

    Public Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
        U8(token) : U16(status) : U16(curCmd) : I64(count)
    End Sub

    Public Sub ErrorToken(number As Integer, message As String, severity As Byte, Optional token As Byte = &HAA)
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        Dim server = "LORSANIX"
        U8(token)
        U16(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 0 + 4)
        I32(number) : U8(1) : U8(severity)
        ' The line number is always 1, the state 1 and the procedure name empty, whereas SQL
        ' Server reports where the error arose.
        USVarChar(message) : BVarChar(server) : BVarChar("") : I32(1)
    End Sub

    Public Sub ReturnStatus(v As Integer)
        U8(&H79) : I32(v)
    End Sub
End Class
