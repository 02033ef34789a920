' Stand-in for Microsoft SQL Server: entry point. Listens for TDS on 127.0.0.1:<port> and runs the
' T-SQL it receives, translated, on MariaDB; creates the databases from db/ when they are empty;
' --share-tables <db> lets database <db> see the default database's tables it lacks;
' --check-corpus translates (and with --run runs) every statement of sql_corpus.jsonl.
Module Program
    Function Main(args As String()) As Integer
        Dim port = 1433
        Dim dbDir As String = Nothing
        Dim mysql = "Server=127.0.0.1;Port=3306;User ID=root;Password="
        Dim corpus As String = Nothing
        Dim runCorpus = False
        Dim schema As New SchemaCache()
        Dim sharedDbs As New List(Of String)
        Dim i = 0
        While i < args.Length
            Select Case args(i)
                Case "--port" : i += 1 : port = CInt(args(i))
                Case "--db-dir" : i += 1 : dbDir = args(i)
                Case "--mysql" : i += 1 : mysql = args(i)
                Case "--database" : i += 1 : schema.DefaultDatabase = args(i)
                Case "--db-alias"
                    i += 1
                    Dim kv = args(i).Split("="c)
                    schema.Aliases(kv(0)) = kv(1)
                Case "--refuse-login" : i += 1 : schema.RefusedLogins.Add(args(i))
                Case "--share-tables" : i += 1 : sharedDbs.Add(args(i))
                Case "--check-corpus" : i += 1 : corpus = args(i)
                Case "--run" : runCorpus = True
                Case "--translate"
                    i += 1
                    For Each u In New Translator(schema, schema.DefaultDatabase).TranslateBatch(args(i))
                        Console.WriteLine(u.Kind.ToString() & ": " & u.Sql)
                    Next
                    Return 0
                Case Else
                    Console.Error.WriteLine("unknown argument " & args(i))
                    Return 2
            End Select
            i += 1
        End While
        If corpus IsNot Nothing AndAlso Not runCorpus Then
            Return CorpusCheck.Run(corpus, schema, Nothing)
        End If
        schema.ConnString = mysql
        Using c As New MySqlConnector.MySqlConnection(mysql)
            c.Open()
            Using cmd As New MySqlConnector.MySqlCommand("CREATE DATABASE IF NOT EXISTS `" & schema.DefaultDatabase & "`", c) : cmd.ExecuteNonQuery() : End Using
        End Using
        If dbDir IsNot Nothing Then DbLoader.LoadIfEmpty(dbDir, schema)
        For Each db In sharedDbs
            DbLoader.ShareTables(db, schema)
        Next
        If corpus IsNot Nothing Then Return CorpusCheck.Run(corpus, schema, mysql)
        Dim server As New TdsServer(port, Function() New Backend(mysql, schema))
        server.Run()
        Return 0
    End Function
End Module
