' Stand-in for Microsoft SQL Server: runs the translated batches on MariaDB (MySqlConnector) and
' turns each result set, row count and error into TDS tokens as SQL Server would send them.
Imports System.Globalization
Imports System.Numerics
Imports System.Text
Imports MySqlConnector

Public Class Backend
    Implements IDisposable

    Private ReadOnly _connString As String
    Private ReadOnly _schema As SchemaCache
    Private _conn As MySqlConnection
    Public CurrentDatabase As String = ""
    Private _inTran As Boolean

    Public Sub New(connString As String, schema As SchemaCache)
        _connString = connString
        _schema = schema
    End Sub

    Public Sub Open(database As String)
        If database IsNot Nothing AndAlso _schema.RefusedLogins.Contains(database) Then Throw New InvalidOperationException("Cannot open database """ & database & """ requested by the login. The login failed.")
        Dim b As New MySqlConnectionStringBuilder(_connString)
        b.AllowUserVariables = True
        b.ConvertZeroDateTime = True
        b.DefaultCommandTimeout = 0
        b.Pooling = False
        b.Database = ""
        _conn = New MySqlConnection(b.ConnectionString)
        _conn.Open()
        ' A login that names master, or no database, opens the configured default database. SQL
        ' Server would open master itself.
        If String.IsNullOrEmpty(database) OrElse database.Equals("master", StringComparison.OrdinalIgnoreCase) Then database = _schema.DefaultDatabase
        database = _schema.MapDatabase(database)
        Exec("USE `" & database & "`")
        CurrentDatabase = database
    End Sub

    Public Sub Exec(sql As String)
        Using cmd As New MySqlCommand(sql, _conn)
            cmd.CommandTimeout = 0
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(sql As String) As Object
        Using cmd As New MySqlCommand(sql, _conn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub BeginTransaction()
        Exec("START TRANSACTION")
        _inTran = True
    End Sub
    Public Sub Commit()
        Exec("COMMIT")
        _inTran = False
    End Sub
    Public Sub Rollback()
        Exec("ROLLBACK")
        _inTran = False
    End Sub
    Private ReadOnly _tempTables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ' sp_reset_connection (pooled connection handed out again): no open transaction, no #tables.
    Public Sub ResetConnection()
        ' This does less than SQL Server's sp_reset_connection, which also restores the login's
        ' database and the session SET options. Here the current database and session settings
        ' stay as the previous user left them.
        Try
            If _inTran Then Rollback()
            DropTempTables()
        Catch
        End Try
    End Sub

    Public Sub DropTempTables()
        If _tempTables.Count = 0 Then Return
        Exec("DROP TEMPORARY TABLE IF EXISTS " & String.Join(", ", _tempTables.Select(Function(t) "`" & t & "`")))
        _tempTables.Clear()
    End Sub

    Public Shared Function Literal(v As Object) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return "NULL"
        Select Case True
            Case TypeOf v Is String : Return "'" & CStr(v).Replace("'", "''") & "'"
            Case TypeOf v Is Boolean : Return If(CBool(v), "1", "0")
            Case TypeOf v Is DateTime : Return "'" & CDate(v).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) & "'"
            Case TypeOf v Is Byte() : Return "X'" & Convert.ToHexString(CType(v, Byte())) & "'"
            Case TypeOf v Is IFormattable : Return CType(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
        End Select
        Return "'" & v.ToString().Replace("'", "''") & "'"
    End Function

    ' Runs one batch (or the statement of sp_executesql) and writes every result to w.
    Public Function ExecuteForLoad(sql As String) As String
        Return ExecuteBatch(sql, Nothing, New TdsWriter(), False)
    End Function

    ' Returns the first error's message (Nothing when the batch ran without one).
    Public Function ExecuteBatch(sql As String, params As List(Of TdsParam), w As TdsWriter, isRpc As Boolean) As String
        Dim doneTok As Byte = If(isRpc, CByte(&HFF), CByte(&HFD))
        Dim finalTok As Byte = If(isRpc, CByte(&HFE), CByte(&HFD))
        Dim tr As New Translator(_schema, CurrentDatabase)
        If params IsNot Nothing Then
            For Each p In params
                If Not String.IsNullOrEmpty(p.Name) Then tr.AddParameter(p.Name, Literal(p.Value), p.TypeName)
            Next
        End If
        Dim units As List(Of SqlUnit)
        Try
            units = tr.TranslateBatch(sql)
        Catch ex As TranslateException
            w.ErrorToken(ex.Number, ex.Message, 15)
            w.Done(finalTok, 2, 0, 0)
            Return "parse: " & ex.Message
        Catch ex As Exception
            w.ErrorToken(50000, "Stand-in translation failed: " & ex.Message, 16)
            w.Done(finalTok, 2, 0, 0)
            Return "translate: " & ex.Message
        End Try
        ' A table read WITH (NOLOCK) sees rows that other transactions have not committed yet, as on
        ' SQL Server: such a batch runs at READ UNCOMMITTED (unless it is inside a transaction).
        Dim readUncommitted As Boolean = Not _inTran AndAlso RegularExpressions.Regex.IsMatch(sql, "\(\s*NOLOCK\s*\)", RegularExpressions.RegexOptions.IgnoreCase)
        ' The level covers every table the batch reads, not only the tables carrying the NOLOCK
        ' hint as on SQL Server.
        If readUncommitted Then Exec("SET SESSION TRANSACTION ISOLATION LEVEL READ UNCOMMITTED")
        Try
            For Each u In units
                Try
                    RunUnit(u, w, doneTok)
                Catch ex As MySqlException
                    w.ErrorToken(MapError(ex), MapMessage(ex), 16)
                    w.Done(finalTok, 2, 0, 0)
                    Return "mariadb " & ex.Number & ": " & ex.Message
                Catch ex As Exception
                    w.ErrorToken(50000, ex.Message, 16)
                    w.Done(finalTok, 2, 0, 0)
                    Return "run: " & ex.Message
                End Try
            Next
        Finally
            ' Sets MariaDB's default REPEATABLE READ, not whatever level the session had before.
            ' It is also not SQL Server's default, READ COMMITTED.
            If readUncommitted Then Exec("SET SESSION TRANSACTION ISOLATION LEVEL REPEATABLE READ")
        End Try
        w.Done(finalTok, 0, 0, 0)
        Return Nothing
    End Function

    Private _current As MySqlCommand

    Public Sub Cancel()
        Try
            Dim c = _current
            If c IsNot Nothing Then c.Cancel()
        Catch
        End Try
    End Sub

    Private Sub RunUnit(u As SqlUnit, w As TdsWriter, doneTok As Byte)
        If u.Kind = UnitKind.Use Then
            Dim db = _schema.MapDatabase(u.Sql)
            Exec("USE `" & db & "`")
            Dim old = CurrentDatabase
            CurrentDatabase = db
            w.EnvChangeString(1, db, old)
            Return
        End If
        If u.Kind = UnitKind.Nothing Then Return
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(u.Sql, "CREATE TEMPORARY TABLE `([^`]+)`")
            _tempTables.Add(m.Groups(1).Value)
        Next
        Using cmd As New MySqlCommand(u.Sql, _conn)
            cmd.CommandTimeout = 0
            _current = cmd
            Using rdr = cmd.ExecuteReader()
                Do
                    If rdr.FieldCount > 0 Then
                        If rdr.GetName(0) = "__assign" Then
                            While rdr.Read() : End While
                        Else
                            Dim n = WriteResultSet(rdr, w)
                            w.Done(doneTok, &H11, &HC1, n)
                        End If
                    End If
                Loop While rdr.NextResult()
                Dim affected = rdr.RecordsAffected
                If u.Kind = UnitKind.Dml Then w.Done(doneTok, &H11, u.CurCmd, Math.Max(0, affected))
            End Using
            _current = Nothing
        End Using
        If u.Kind = UnitKind.Ddl Then _schema.Invalidate()
        If u.AfterSql IsNot Nothing Then
            For Each s In u.AfterSql : Exec(s) : Next
        End If
    End Sub

    ' SQL Server's wording for the errors the application shows most.
    Public Shared Function MapMessage(ex As MySqlException) As String
        Dim m = ex.Message
        Dim g As System.Text.RegularExpressions.Match
        Select Case ex.Number
            Case 1146
                g = System.Text.RegularExpressions.Regex.Match(m, "Table '(?:[^.']*\.)?([^']*)'")
                If g.Success Then Return "Invalid object name '" & g.Groups(1).Value & "'."
            Case 1054
                g = System.Text.RegularExpressions.Regex.Match(m, "Unknown column '([^']*)'")
                If g.Success Then Return "Invalid column name '" & g.Groups(1).Value.Split("."c).Last() & "'."
            Case 1062
                g = System.Text.RegularExpressions.Regex.Match(m, "Duplicate entry '(.*)' for key")
                ' SQL Server's message also names the constraint and the table, and this text
                ' leaves both out.
                If g.Success Then Return "Violation of PRIMARY KEY constraint. Cannot insert duplicate key. The duplicate key value is (" & g.Groups(1).Value.Replace("-", ", ") & ")."
            Case 1064
                g = System.Text.RegularExpressions.Regex.Match(m, "near '(\S*)")
                If g.Success Then Return "Incorrect syntax near '" & g.Groups(1).Value & "'."
        End Select
        Return m
    End Function

    Public Shared Function MapError(ex As MySqlException) As Integer
        Select Case ex.Number
            ' Every duplicate key becomes 2627, including unique-index violations, for which SQL
            ' Server raises 2601.
            Case 1062 : Return 2627
            Case 1146 : Return 208
            Case 1054 : Return 207
            Case 1451, 1452 : Return 547
            Case 1064 : Return 102
            Case 1366, 1292 : Return 245
            Case 1205, 1213 : Return 1205
        End Select
        ' Errors without a mapping come out as 50000 plus the MariaDB number, so 1364 becomes
        ' 51364, not the number SQL Server would raise for the same failure.
        Return 50000 + ex.Number
    End Function

    ' ---------- result sets ----------
    Private Class ColInfo
        Public Name As String
        Public Tds As Byte
        Public Len As Integer
        Public Prec As Byte
        Public Scale As Byte
        Public Plp As Boolean
    End Class

    Private Function WriteResultSet(rdr As MySqlDataReader, w As TdsWriter) As Long
        Dim schema = rdr.GetColumnSchema()
        Dim cols As New List(Of ColInfo)
        For i = 0 To rdr.FieldCount - 1
            Dim c As New ColInfo()
            Dim name = rdr.GetName(i)
            If name.StartsWith("__e") Then name = ""
            c.Name = If(name.Length > 128, name.Substring(0, 128), name)
            Dim t = rdr.GetFieldType(i)
            Dim cs = schema(i)
            Select Case True
                Case t Is GetType(Integer), t Is GetType(UShort), t Is GetType(SByte), t Is GetType(Short)
                    c.Tds = &H26 : c.Len = If(t Is GetType(Integer) OrElse t Is GetType(UShort), 4, 2)
                Case t Is GetType(Byte) : c.Tds = &H26 : c.Len = 1
                Case t Is GetType(Long), t Is GetType(UInteger) : c.Tds = &H26 : c.Len = 8
                Case t Is GetType(ULong) : c.Tds = &H6A : c.Len = 17 : c.Prec = 20 : c.Scale = 0
                Case t Is GetType(Boolean) : c.Tds = &H68 : c.Len = 1
                Case t Is GetType(Double) : c.Tds = &H6D : c.Len = 8
                Case t Is GetType(Single) : c.Tds = &H6D : c.Len = 4
                Case t Is GetType(Decimal)
                    c.Tds = &H6A : c.Len = 17
                    c.Scale = CByte(Math.Min(38, If(cs.NumericScale, 0)))
                    c.Prec = CByte(Math.Max(c.Scale + 1, Math.Min(38, If(cs.NumericPrecision, 38))))
                ' DATE columns also go out as datetime, where SQL Server would send its date type,
                ' so clients receive a DateTime at midnight.
                Case t Is GetType(DateTime), t Is GetType(DateOnly) : c.Tds = &H6F : c.Len = 8
                Case t Is GetType(Byte())
                    c.Tds = &HA5
                    c.Plp = Not (cs.ColumnSize.HasValue AndAlso cs.ColumnSize.Value <= 8000)
                    c.Len = If(c.Plp, &HFFFF, 8000)
                Case Else
                    c.Tds = &HE7
                    c.Plp = Not (cs.ColumnSize.HasValue AndAlso cs.ColumnSize.Value <= 4000)
                    c.Len = If(c.Plp, &HFFFF, 8000)
            End Select
            cols.Add(c)
        Next
        ' COLMETADATA
        w.U8(&H81)
        w.U16(cols.Count)
        For Each c In cols
            w.I32(0)
            w.U16(&H1)
            w.U8(c.Tds)
            Select Case c.Tds
                Case &H26, &H68, &H6D, &H6F : w.U8(CByte(c.Len))
                Case &H6A : w.U8(17) : w.U8(c.Prec) : w.U8(c.Scale)
                Case &HA5 : w.U16(c.Len)
                Case &HE7 : w.U16(c.Len) : w.Bytes(TdsWriter.Collation)
            End Select
            w.BVarChar(c.Name)
        Next
        Dim rows As Long = 0
        While rdr.Read()
            rows += 1
            w.U8(&HD1)
            For i = 0 To cols.Count - 1
                Dim v As Object
                ' A value the reader cannot convert is sent as NULL, where SQL Server would return
                ' the stored value.
                Try
                    v = rdr.GetValue(i)
                Catch ex As InvalidCastException
                    v = DBNull.Value
                Catch ex As MySqlConversionException
                    v = DBNull.Value
                End Try
                WriteValue(w, cols(i), v)
            Next
        End While
        Return rows
    End Function

    Private Shared Sub WriteValue(w As TdsWriter, c As ColInfo, v As Object)
        Dim isNull = v Is Nothing OrElse IsDBNull(v)
        Select Case c.Tds
            Case &H26
                If isNull Then w.U8(0) : Return
                w.U8(CByte(c.Len))
                Select Case c.Len
                    Case 1 : w.U8(Convert.ToByte(v))
                    Case 2 : w.U16(Convert.ToInt16(v))
                    Case 4 : w.I32(Convert.ToInt32(v))
                    Case Else : w.I64(Convert.ToInt64(v))
                End Select
            Case &H68
                If isNull Then w.U8(0) : Return
                w.U8(1) : w.U8(If(Convert.ToBoolean(v), CByte(1), CByte(0)))
            Case &H6D
                If isNull Then w.U8(0) : Return
                If c.Len = 4 Then
                    w.U8(4) : w.Bytes(BitConverter.GetBytes(Convert.ToSingle(v)))
                Else
                    w.U8(8) : w.Bytes(BitConverter.GetBytes(Convert.ToDouble(v)))
                End If
            Case &H6A
                If isNull Then w.U8(0) : Return
                WriteDecimal(w, Convert.ToDecimal(v), c.Scale)
            Case &H6F
                Dim d As DateTime
                If Not isNull Then
                    If TypeOf v Is DateOnly Then d = CType(v, DateOnly).ToDateTime(TimeOnly.MinValue) Else d = Convert.ToDateTime(v)
                End If
                ' Dates before 1753 lie outside SQL Server's datetime range and are sent as NULL.
                ' This includes the DateTime.MinValue that ConvertZeroDateTime gives for MariaDB's
                ' zero dates.
                If isNull OrElse d.Year < 1753 Then w.U8(0) : Return
                w.U8(8)
                WriteDateTime(w, d)
            Case &HA5
                Dim b As Byte() = If(isNull, Nothing, If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(v.ToString())))
                WriteVar(w, b, c.Plp)
            Case Else
                Dim s As String = Nothing
                If Not isNull Then s = ToText(v)
                WriteVar(w, If(s Is Nothing, Nothing, Encoding.Unicode.GetBytes(s)), c.Plp)
        End Select
    End Sub

    Private Shared Function ToText(v As Object) As String
        If TypeOf v Is String Then Return CStr(v)
        If TypeOf v Is TimeSpan Then Return CType(v, TimeSpan).ToString("hh\:mm\:ss")
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        If TypeOf v Is IFormattable Then Return CType(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
        Return v.ToString()
    End Function

    Private Shared Sub WriteVar(w As TdsWriter, b As Byte(), plp As Boolean)
        If plp Then
            If b Is Nothing Then w.I64(-1) : Return
            w.I64(b.Length)
            If b.Length > 0 Then w.I32(b.Length) : w.Bytes(b)
            w.I32(0)
        Else
            If b Is Nothing Then w.U16(&HFFFF) : Return
            If b.Length > 8000 Then ReDim Preserve b(7999)
            w.U16(b.Length) : w.Bytes(b)
        End If
    End Sub

    Public Shared Sub WriteDateTime(w As TdsWriter, d As DateTime)
        Dim days = CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)
        Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
        If ticks >= 25920000 Then days += 1 : ticks = 0
        w.I32(days) : w.I32(CInt(ticks))
    End Sub

    Public Shared Sub WriteDecimal(w As TdsWriter, v As Decimal, scale As Integer)
        Dim bits = Decimal.GetBits(v)
        Dim mant As BigInteger = New BigInteger(CUInt(bits(0))) + (New BigInteger(CUInt(bits(1))) << 32) + (New BigInteger(CUInt(bits(2))) << 64)
        Dim vs = (bits(3) >> 16) And &HFF
        Dim neg = (bits(3) And &H80000000) <> 0
        While vs < scale : mant *= 10 : vs += 1 : End While
        While vs > scale
            Dim last = vs = scale + 1
            mant = If(last, BigInteger.Divide(mant + 5, 10), mant / 10)
            vs -= 1
        End While
        Dim mag = mant.ToByteArray()
        Dim buf(15) As Byte
        Array.Copy(mag, buf, Math.Min(16, mag.Length))
        w.U8(17) : w.U8(If(neg, CByte(0), CByte(1))) : w.Bytes(buf)
    End Sub

    ' ---------- stored procedures (RPC by name) ----------
    ' <db>.dbo.<proc> runs CALL `db`.`proc`(...): MariaDB parameters are matched by name with the
    ' RPC parameters (without @); an OUT parameter named RETURN_VALUE gives the return status.
    Public Sub ExecuteProcedure(name As String, ps As List(Of TdsParam), w As TdsWriter)
        Dim parts = name.Replace("[", "").Replace("]", "").Split("."c).Where(Function(x) x <> "").ToList()
        Dim proc = parts.Last()
        ' A two-part name whose first part is not dbo is read as database.procedure. SQL Server
        ' reads a two-part name as schema.procedure.
        Dim db = If(parts.Count >= 2 AndAlso parts.Count >= 3, parts(parts.Count - 3), If(parts.Count = 2 AndAlso Not parts(0).Equals("dbo", StringComparison.OrdinalIgnoreCase), parts(0), CurrentDatabase))
        db = _schema.MapDatabase(db)
        Dim defs As New List(Of (Name As String, Mode As String))
        Using cmd As New MySqlCommand("SELECT PARAMETER_NAME, PARAMETER_MODE FROM information_schema.PARAMETERS WHERE SPECIFIC_SCHEMA=@d AND SPECIFIC_NAME=@p AND ROUTINE_TYPE='PROCEDURE' AND ORDINAL_POSITION>0 ORDER BY ORDINAL_POSITION", _conn)
            cmd.Parameters.AddWithValue("@d", db)
            cmd.Parameters.AddWithValue("@p", proc)
            Using r = cmd.ExecuteReader()
                While r.Read() : defs.Add((r.GetString(0), r.GetString(1))) : End While
            End Using
        End Using
        Dim args As New List(Of String)
        Dim outs As New List(Of String)
        Dim pre As New StringBuilder()
        For Each d In defs
            Dim rp = ps.FirstOrDefault(Function(p) p.Name.TrimStart("@"c).Equals(d.Name, StringComparison.OrdinalIgnoreCase))
            If d.Mode = "IN" Then
                ' A missing IN parameter is passed as NULL. SQL Server would use the parameter's
                ' default, or fail with error 201 when it has none.
                args.Add(If(rp Is Nothing, "NULL", Literal(rp.Value)))
            Else
                Dim uv = "@__o_" & d.Name
                pre.Append("SET " & uv & " = " & If(rp Is Nothing OrElse d.Mode = "OUT", "NULL", Literal(rp.Value)) & "; ")
                args.Add(uv)
                outs.Add(d.Name)
            End If
        Next
        Dim doneCount As Long = 0
        Try
            If pre.Length > 0 Then Exec(pre.ToString())
            Using cmd As New MySqlCommand("CALL `" & db & "`.`" & proc & "`(" & String.Join(", ", args) & ")", _conn)
                cmd.CommandTimeout = 0
                Using rdr = cmd.ExecuteReader()
                    Do
                        If rdr.FieldCount > 0 Then
                            Dim n = WriteResultSet(rdr, w)
                            w.Done(&HFF, &H11, &HC1, n)
                        End If
                    Loop While rdr.NextResult()
                End Using
            End Using
            Dim outVals As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            If outs.Count > 0 Then
                Using cmd As New MySqlCommand("SELECT " & String.Join(", ", outs.Select(Function(o) "@__o_" & o)), _conn)
                    Using r = cmd.ExecuteReader()
                        r.Read()
                        For i = 0 To outs.Count - 1 : outVals(outs(i)) = r.GetValue(i) : Next
                    End Using
                End Using
            End If
            Dim ret = 0
            If outVals.ContainsKey("RETURN_VALUE") AndAlso Not IsDBNull(outVals("RETURN_VALUE")) Then ret = Convert.ToInt32(outVals("RETURN_VALUE"))
            w.ReturnStatus(ret)
            Dim ordinal = 0
            For Each p In ps
                ordinal += 1
                If Not p.IsOutput Then Continue For
                Dim key = p.Name.TrimStart("@"c)
                Dim v As Object = If(outVals.ContainsKey(key), outVals(key), DBNull.Value)
                WriteReturnValue(w, ordinal - 1, p, v)
            Next
            w.Done(&HFE, &H10, &HE0, doneCount)
        Catch ex As MySqlException
            ' Apart from an unknown procedure, errors keep MariaDB's own message text rather than
            ' SQL Server's wording.
            w.ErrorToken(If(ex.Number = 1305, 2812, MapError(ex)), If(ex.Number = 1305, "Could not find stored procedure '" & name & "'.", ex.Message), 16)
            w.Done(&HFE, 2, 0, 0)
        End Try
    End Sub

    Private Shared Sub WriteReturnValue(w As TdsWriter, ordinal As Integer, p As TdsParam, v As Object)
        w.U8(&HAC)
        w.U16(ordinal)
        w.BVarChar(p.Name)
        w.U8(1)
        w.I32(0)
        w.U16(1)
        Dim c As New ColInfo()
        Select Case p.TdsType
            Case &H26, &H30, &H34, &H38, &H7F
                c.Tds = &H26 : c.Len = If(p.MaxLen > 0, p.MaxLen, 4)
            Case &H68, &H32 : c.Tds = &H68 : c.Len = 1
            Case &H6D, &H3E, &H3B : c.Tds = &H6D : c.Len = 8
            Case &H6A, &H6C : c.Tds = &H6A : c.Len = 17 : c.Prec = If(p.Precision = 0, CByte(38), p.Precision) : c.Scale = p.Scale
            Case &H6F, &H3D : c.Tds = &H6F : c.Len = 8
            ' Output parameters of any other type go back as nvarchar(4000), whatever type the
            ' client declared.
            Case Else : c.Tds = &HE7 : c.Len = 8000
        End Select
        w.U8(c.Tds)
        Select Case c.Tds
            Case &H26, &H68, &H6D, &H6F : w.U8(CByte(c.Len))
            Case &H6A : w.U8(17) : w.U8(c.Prec) : w.U8(c.Scale)
            Case &HE7 : w.U16(c.Len) : w.Bytes(TdsWriter.Collation)
        End Select
        WriteValue(w, c, v)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If _conn IsNot Nothing Then _conn.Dispose()
        Catch
        End Try
    End Sub
End Class
