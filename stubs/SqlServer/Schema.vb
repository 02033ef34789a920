' Stand-in for Microsoft SQL Server: what the translator knows of the MariaDB side - column types
' (to tell string + from numeric +), inline table-valued function definitions (MariaDB has none;
' they are kept in the table __standin_tvf of each database) and database name aliases.
Imports System.Collections.Concurrent
Imports MySqlConnector
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>
''' Holds a lazily loaded MariaDB catalog. EnsureLoaded reads the database names and each column's
''' type into two maps: one keyed by table, and one keyed by column name alone, where a name seen
''' with two kinds becomes '?'. Invalidate drops all of it along with the cached table-valued
''' functions, so the next lookup reloads. GetTvf caches a parsed definition only when one was
''' found.
''' </summary>
Public Class TvfDef
    Public Name As String
    Public ParamNames As New List(Of String)
    Public ParamTypes As New List(Of DataTypeReference)
    Public Body As QueryExpression
End Class

Public Class SchemaCache
    Public ConnString As String
    Public DefaultDatabase As String = "LORSANIX"
    Public ReadOnly Aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ' Databases whose logins are refused (--refuse-login): the outside licensing database (HOSTS.md H4).
    Public ReadOnly RefusedLogins As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ' db.table -> column -> kind (S string, N number, D date, B binary)
    Private _cols As Dictionary(Of String, Dictionary(Of String, Char))
    Private _anyCol As Dictionary(Of String, Char)
    Private ReadOnly _tvfs As New ConcurrentDictionary(Of String, TvfDef)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _lock As New Object()

    Private _databases As HashSet(Of String)

    ' A database name of the code: its alias, itself when MariaDB has it, else the default database
    ' (on this install the interface database and the fixed names in the code are LORSANIX itself).
    Public Function MapDatabase(db As String, Optional mustExist As Boolean = True) As String
        If db Is Nothing Then Return Nothing
        Dim m As String = Nothing
        If Aliases.TryGetValue(db.Trim(), m) Then Return m
        If Not mustExist OrElse ConnString Is Nothing Then Return db.Trim()
        EnsureLoaded()
        If _databases.Contains(db.Trim()) Then Return db.Trim()
        ' An unknown database name falls back to the default database here, whereas SQL Server
        ' rejects a database it does not have.
        Return DefaultDatabase
    End Function

    Public Sub Invalidate()
        SyncLock _lock
            _cols = Nothing
            _anyCol = Nothing
            _databases = Nothing
        End SyncLock
        _tvfs.Clear()
    End Sub

    Private Sub EnsureLoaded()
        SyncLock _lock
            If _cols IsNot Nothing Then Return
            Dim cols As New Dictionary(Of String, Dictionary(Of String, Char))(StringComparer.OrdinalIgnoreCase)
            Dim anyc As New Dictionary(Of String, Char)(StringComparer.OrdinalIgnoreCase)
            Dim dbs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If ConnString IsNot Nothing Then
                Try
                    Using c As New MySqlConnection(ConnString)
                        c.Open()
                        Using cmd As New MySqlCommand("SHOW DATABASES", c)
                            Using r = cmd.ExecuteReader()
                                While r.Read() : dbs.Add(r.GetString(0)) : End While
                            End Using
                        End Using
                        Using cmd As New MySqlCommand("SELECT TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME, DATA_TYPE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA NOT IN ('mysql','information_schema','performance_schema','sys')", c)
                            Using r = cmd.ExecuteReader()
                                While r.Read()
                                    Dim key = r.GetString(0) & "." & r.GetString(1)
                                    Dim k = KindOfType(r.GetString(3))
                                    Dim d As Dictionary(Of String, Char) = Nothing
                                    If Not cols.TryGetValue(key, d) Then d = New Dictionary(Of String, Char)(StringComparer.OrdinalIgnoreCase) : cols(key) = d
                                    d(r.GetString(2)) = k
                                    Dim prev As Char
                                    If anyc.TryGetValue(r.GetString(2), prev) Then
                                        If prev <> k Then anyc(r.GetString(2)) = "?"c
                                    Else
                                        anyc(r.GetString(2)) = k
                                    End If
                                End While
                            End Using
                        End Using
                    End Using
                Catch ex As Exception
                    Console.Error.WriteLine("schema load: " & ex.Message)
                End Try
            End If
            _cols = cols
            _anyCol = anyc
            _databases = dbs
        End SyncLock
    End Sub

    Public Shared Function KindOfType(t As String) As Char
        t = t.ToLowerInvariant()
        If t.Contains("char") OrElse t.Contains("text") OrElse t = "enum" OrElse t = "set" Then Return "S"c
        If t.Contains("date") OrElse t.Contains("time") Then Return "D"c
        If t.Contains("blob") OrElse t.Contains("binary") Then Return "B"c
        Return "N"c
    End Function

    Public Function ColumnKind(db As String, table As String, column As String) As Char
        EnsureLoaded()
        Dim d As Dictionary(Of String, Char) = Nothing
        If table IsNot Nothing AndAlso _cols.TryGetValue(db & "." & table, d) Then
            Dim k As Char
            If d.TryGetValue(column, k) Then Return k
            Return ChrW(0)
        End If
        Return "?"c
    End Function

    Public Function AnyColumnKind(column As String) As Char
        EnsureLoaded()
        Dim k As Char
        If _anyCol.TryGetValue(column, k) Then Return k
        Return "?"c
    End Function

    Public Function HasTable(db As String, table As String) As Boolean
        EnsureLoaded()
        Return _cols.ContainsKey(db & "." & table)
    End Function

    Public Function GetTvf(db As String, name As String) As TvfDef
        Dim key = db & "." & name
        Dim def As TvfDef = Nothing
        If _tvfs.TryGetValue(key, def) Then Return def
        def = Nothing
        If ConnString IsNot Nothing Then
            Try
                Using c As New MySqlConnection(ConnString)
                    c.Open()
                    Using cmd As New MySqlCommand("SELECT body FROM `" & db & "`.`__standin_tvf` WHERE name = @n", c)
                        cmd.Parameters.AddWithValue("@n", name)
                        Dim body = cmd.ExecuteScalar()
                        If body IsNot Nothing AndAlso Not IsDBNull(body) Then def = ParseTvf(CStr(body))
                    End Using
                End Using
            Catch ex As MySqlException
            End Try
        End If
        If def IsNot Nothing Then _tvfs(key) = def
        Return def
    End Function

    ' The stored text is the CREATE FUNCTION statement itself.
    Public Shared Function ParseTvf(createText As String) As TvfDef
        Dim p As New TSql160Parser(True)
        Dim errs As IList(Of ParseError) = Nothing
        Dim script = CType(p.Parse(New IO.StringReader(createText), errs), TSqlScript)
        If errs.Count > 0 Then Return Nothing
        For Each b In script.Batches
            For Each s In b.Statements
                Dim cf = TryCast(s, FunctionStatementBody)
                If cf Is Nothing Then Continue For
                Dim rt = TryCast(cf.ReturnType, SelectFunctionReturnType)
                ' A function whose return type is not a single SELECT yields Nothing here,
                ' including a multi-statement table-valued function that SQL Server accepts.
                If rt Is Nothing Then Return Nothing
                Dim def As New TvfDef() With {.Name = cf.Name.BaseIdentifier.Value, .Body = rt.SelectStatement.QueryExpression}
                For Each prm In cf.Parameters
                    def.ParamNames.Add(prm.VariableName.Value.ToLowerInvariant())
                    def.ParamTypes.Add(prm.DataType)
                Next
                Return def
            Next
        Next
        Return Nothing
    End Function
End Class
