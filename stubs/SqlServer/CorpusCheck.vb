' Stand-in for Microsoft SQL Server: checks the translator against sql_corpus.jsonl. Without a
' database it reports parse and translation failures; with one (--run) it also runs each statement
' inside a transaction that is rolled back, and counts MariaDB's errors by kind.
Imports System.IO
Imports System.Text.Json
Imports System.Text.RegularExpressions

''' <summary>
''' Reads one JSON record per line and places each statement in exactly one outcome: known broken
''' and skipped, a parse failure (TranslateException number 102, also counted when the corpus marks
''' it ScriptDom-ok), another translation failure, or, with a backend, a run that is rolled back and
''' judged ok, placeholder artefact or failure. Failure kinds are grouped by masking quoted text,
''' the tail after "near" and digits, then printed most frequent first.
''' </summary>
Public Module CorpusCheck
    ' SQL.md 4.5: statements already broken on SQL Server.
    Private Function KnownBroken(file As String, line As Integer, sample As String) As Boolean
        If Regex.IsMatch(sample, "NULL\s+AS\s+\w+\.\w+", RegexOptions.IgnoreCase) Then Return True
        If file = "DetalleAsignaExistencia_Class.vb" AndAlso (line = 488 OrElse line = 507) Then Return True
        If file = "CriterioEmpaque_Class.vb" AndAlso line >= 125 AndAlso line <= 140 Then Return True
        Return False
    End Function

    Public Function Run(path As String, schema As SchemaCache, mysql As String) As Integer
        Dim artefact = 0, total = 0, excepted = 0, parseFail = 0, parseFailOrig = 0, transFail = 0, runFail = 0, ok = 0
        Dim kinds As New Dictionary(Of String, Integer)
        Dim report As New List(Of String)
        Dim be As Backend = Nothing
        If mysql IsNot Nothing Then
            be = New Backend(mysql, schema)
            be.Open(schema.DefaultDatabase)
        End If
        For Each line In File.ReadLines(path)
            If line.Trim() = "" Then Continue For
            Dim doc = JsonDocument.Parse(line).RootElement
            Dim sample = doc.GetProperty("sample").GetString()
            Dim file = doc.GetProperty("file").GetString()
            Dim ln = doc.GetProperty("line").GetInt32()
            Dim id = doc.GetProperty("id").GetInt32()
            Dim sdOk = doc.GetProperty("scriptdom_ok").GetBoolean()
            total += 1
            If KnownBroken(file, ln, sample) Then excepted += 1 : Continue For
            Dim tr As New Translator(schema, schema.DefaultDatabase)
            Dim units As List(Of SqlUnit) = Nothing
            Try
                units = tr.TranslateBatch(sample)
            Catch ex As TranslateException When ex.Number = 102
                parseFail += 1
                If sdOk Then parseFailOrig += 1
                report.Add(id & " PARSE " & file & ":" & ln & " " & ex.Message)
                Continue For
            Catch ex As Exception
                transFail += 1
                Dim k = "translate: " & Regex.Replace(ex.Message, "'[^']*'", "'..'")
                kinds(k) = If(kinds.ContainsKey(k), kinds(k), 0) + 1
                report.Add(id & " TRANSLATE " & file & ":" & ln & " " & ex.Message)
                Continue For
            End Try
            If be Is Nothing Then ok += 1 : Continue For
            Dim err As String
            Try
                be.Exec("SET @__errmsg = NULL")
                be.DropTempTables()
                be.Exec("START TRANSACTION")
                ' ORDER BY {CampoOrdena} comes as col_x in the corpus: order by the first column instead
                err = be.ExecuteForLoad(Regex.Replace(sample, "\b(?:[A-Za-z]+\.)?col_x\b", "1", RegexOptions.IgnoreCase))
                If err Is Nothing Then
                    Dim caught = be.Scalar("SELECT @__errmsg")
                    If caught IsNot Nothing AndAlso Not IsDBNull(caught) Then err = "caught in TRY/CATCH: " & CStr(caught)
                End If
            Finally
                Try : be.Exec("ROLLBACK") : Catch : End Try
            End Try
            If err Is Nothing Then
                ok += 1
            ElseIf Regex.IsMatch(sample, "\b(tbl_x|DateTime)\b", RegexOptions.IgnoreCase) OrElse (err.Contains("Unknown table") AndAlso Not Regex.IsMatch(sample, "\bFROM\b", RegexOptions.IgnoreCase)) Then
                artefact += 1
                report.Add(id & " ARTEFACT " & file & ":" & ln & " " & err)
            Else
                runFail += 1
                Dim k = Regex.Replace(err, "'[^']*'", "'..'")
                k = Regex.Replace(k, "near .*", "near ..")
                k = Regex.Replace(k, "\d+", "N")
                kinds(k) = If(kinds.ContainsKey(k), kinds(k), 0) + 1
                report.Add(id & " RUN " & file & ":" & ln & " " & err & vbLf & "    T-SQL: " & sample & vbLf & "    MariaDB: " & String.Join(" ;; ", units.Select(Function(u) u.Sql)))
            End If
        Next
        File.WriteAllLines("corpus-report.txt", report)
        Console.WriteLine("statements: " & total & ", excepted (broken on SQL Server too): " & excepted)
        Console.WriteLine("parse failures: " & parseFail & " (of which ScriptDom-ok in the corpus: " & parseFailOrig & ")")
        Console.WriteLine("translate failures: " & transFail)
        If be IsNot Nothing Then Console.WriteLine("run failures: " & runFail & " (plus " & artefact & " that fail on rebuild placeholders tbl_x/DateTime or are fragments without FROM)")
        Console.WriteLine("ok: " & ok)
        For Each kv In kinds.OrderByDescending(Function(x) x.Value)
            Console.WriteLine(kv.Value.ToString().PadLeft(6) & "  " & kv.Key)
        Next
        Console.WriteLine("details: corpus-report.txt")
        Return 0
    End Function
End Module
