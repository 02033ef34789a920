' Stand-in for Microsoft SQL Server: creates the databases from the T-SQL files of a db/ folder
' (batches separated by GO lines), run through the same translator, when they are empty.
Imports System.IO
Imports System.Text.RegularExpressions
Imports MySqlConnector

Public Module DbLoader
    Public Sub LoadIfEmpty(dir As String, schema As SchemaCache)
        Dim db = schema.MapDatabase(schema.DefaultDatabase)
        Using c As New MySqlConnection(schema.ConnString)
            c.Open()
            Using cmd As New MySqlCommand("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = @d", c)
                cmd.Parameters.AddWithValue("@d", db)
                If Convert.ToInt64(cmd.ExecuteScalar()) > 0 Then
                    Console.WriteLine("database " & db & " already has tables; db/ not loaded")
                    Return
                End If
            End Using
        End Using
        Dim files = Directory.GetFiles(dir, "*.sql").OrderBy(Function(f) f, StringComparer.Ordinal).ToList()
        Dim ok = 0, failed = 0
        Dim be As New Backend(schema.ConnString, schema)
        Using c As New MySqlConnection(schema.ConnString)
            c.Open()
            Using cmd As New MySqlCommand("CREATE DATABASE IF NOT EXISTS `" & db & "`", c) : cmd.ExecuteNonQuery() : End Using
        End Using
        be.Open(db)
        For Each f In files
            Dim text = File.ReadAllText(f)
            Dim batches = Regex.Split(text, "^\s*GO\s*;?\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            For Each b In batches
                If b.Trim() = "" Then Continue For
                Dim err = be.ExecuteForLoad(b)
                If err Is Nothing Then
                    ok += 1
                Else
                    failed += 1
                    Console.Error.WriteLine("db load " & Path.GetFileName(f) & ": " & err & " :: " & Left(b.Trim().Replace(vbLf, " "), 200))
                End If
            Next
        Next
        schema.Invalidate()
        be.Dispose()
        Console.WriteLine("db/ loaded into " & db & ": " & ok & " batches, " & failed & " failed")
    End Sub

    ' Database <db> (made by db/) sees each table and view of the default database that it does not
    ' hold itself through a view of the same name: on this install the interface database keeps only
    ' its own tables and shares the rest with the main database.
    Public Sub ShareTables(db As String, schema As SchemaCache)
        Dim main = schema.MapDatabase(schema.DefaultDatabase)
        Dim views As New List(Of String)
        Using c As New MySqlConnection(schema.ConnString)
            c.Open()
            Using cmd As New MySqlCommand("SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = @m AND TABLE_NAME NOT IN" &
                " (SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = @d AND TABLE_TYPE = 'BASE TABLE')", c)
                cmd.Parameters.AddWithValue("@m", main)
                cmd.Parameters.AddWithValue("@d", db)
                Using r = cmd.ExecuteReader()
                    While r.Read() : views.Add(r.GetString(0)) : End While
                End Using
            End Using
            For Each v In views
                Using cmd As New MySqlCommand("CREATE OR REPLACE VIEW `" & db & "`.`" & v & "` AS SELECT * FROM `" & main & "`.`" & v & "`", c) : cmd.ExecuteNonQuery() : End Using
            Next
        End Using
        schema.Invalidate()
        Console.WriteLine(db & " shares " & views.Count & " tables of " & main)
    End Sub
End Module
