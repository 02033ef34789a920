' Wraps ODBC database access: reads come back as a DataSet, DataTable, DataRow or a single string,
' and write statements run either on a command the caller supplies or inside a transaction on a
' connection the method opens itself. Methods that open their own connection get its string from
' ConectaOdbcDB, using TipoDB as the appSettings key, so TipoDB must name a valid key before those
' calls. Errors caught in the Try blocks are not rethrown. ErrorDB or ErrorGral records them in
' the inherited _Err flag and _ErrorStr text, and the functions then return Nothing, so callers
' check _Err after each call.
Imports System
Imports System.Configuration
Imports System.Data
Imports System.Data.Common
Imports System.Data.Odbc

Public Class DBOdbc_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Rows affected by the last single-statement EjecutaDB; ExecuteNonQuery gives -1 for
    ''' statements other than INSERT, UPDATE or DELETE. No other method changes it.
    ''' </summary>
    Private _nRegistros As Integer
    ''' <summary>
    ''' Holds the name of an appSettings key, not a connection string; every overload that opens its
    ''' own connection passes it to ConectaOdbcDB.
    ''' </summary>
    Private _TipoDB As String

    ReadOnly Property nRegistros() As Integer
        Get
            Return _nRegistros
        End Get
    End Property

    Property TipoDB() As String
        Get
            Return _TipoDB
        End Get
        Set(ByVal Value As String)
            _TipoDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies an open reader into a new DataTable named TableID1. Columns added by name alone are
    ''' typed String, so every value is stored as text, unlike the typed columns Fill produces. A
    ''' reader with two columns of the same name makes Columns.Add throw, and the function then
    ''' returns Nothing with _Err set.
    ''' </summary>
    Private Function ConvierteADataTable(ByRef odbcdr As OdbcDataReader, ByVal TableID1 As String) As DataTable
        Try
            Dim datademo As DataTable = New DataTable(TableID1)
            Dim dr As DataRow
            Dim i As Integer
            'creo tantas columnas como columnas tenga el OdbcDataReader
            For i = 0 To odbcdr.FieldCount - 1
                'en la posición i esta el nombre de la columna
                datademo.Columns.Add(odbcdr.GetName(i))
            Next
            ' Each Read advances one row until the reader is exhausted; an empty result yields a
            ' table with columns but no rows.
            While odbcdr.Read
                dr = datademo.NewRow
                ' Values are assigned by column name, matching the names just used to build the
                ' columns.
                For i = 0 To (odbcdr.FieldCount - 1)
                    'ubicado en la columna que corresponda, se carga el valor
                    dr(odbcdr.GetName(i)) = odbcdr.GetValue(i)
                Next
                'añade la fila creada a la tabla
                datademo.Rows.Add(dr)
            End While
            ' Clears any error left by an earlier call, since the flag is shared across all
            ' methods of the instance.
            _Err = False
            Return datademo
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        End Try
    End Function

    ''' <summary>
    ''' Records any non-ODBC exception, keeping only its message.
    ''' </summary>
    Private Sub ErrorGral(ByVal ex As Exception)
        _Err = True
        _ErrorStr = ex.Message.ToString()
    End Sub

    ''' <summary>
    ''' Turns an ODBC failure into _ErrorStr, using the first entry of ex.Errors only.
    ''' </summary>
    Public Sub ErrorDB(ByVal ex As OdbcException)
        ' Three native codes get a Spanish explanation prefixed to the driver's message; any other
        ' code keeps the driver's message alone.
        Select Case ex.Errors(0).NativeError
            Case 245
                _ErrorStr = "Error de sintaxis al convertir el valor de tipo cadena a un valor de tipo entero.  " & ex.Errors(0).Message
            Case 547
                _ErrorStr = "No se puede agregar, eliminar o modificar el registro por un conflicto de integridad referencial.  " & ex.Errors(0).Message
            Case 2627
                _ErrorStr = "El registro que intenta agregar ya existe en el sistema.  " & ex.Errors(0).Message
            Case Else
                _ErrorStr = ex.Errors(0).Message
        End Select
        _Err = True
    End Sub

    ''' <summary>
    ''' Builds, but does not open, a connection from the first value stored under the given
    ''' appSettings key. Fill opens it on demand, while CampoDB, EjecutaSP and the transactional
    ''' EjecutaDB overloads open it themselves.
    ''' </summary>
    Public Function ConectaOdbcDB(Optional ByVal _paramConfig As String = "strConnSQL") As OdbcConnection
        ' This lookup is outside the Try, so a missing key raises an exception that reaches the
        ' caller instead of setting _Err.
        Dim strConnSQL As String = ConfigurationSettings.AppSettings.GetValues(_paramConfig).GetValue(0)
        Dim cn As OdbcConnection
        Try
            cn = New OdbcConnection(strConnSQL)
        Catch ex As OdbcException
            ErrorDB(ex)
        End Try
        Return cn
    End Function

    ''' <summary>
    ''' Reads through a caller-owned command, so it runs on that command's connection and any
    ''' transaction attached to it; the reader is closed here but the command and connection are
    ''' left to the caller.
    ''' </summary>
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal cmd As OdbcCommand) As DataSet
        Dim dr As OdbcDataReader
        Dim ds = New DataSet
        Try
            ' 1200 seconds, twenty minutes, before the driver gives up on the query.
            cmd.CommandTimeout = 1200
            cmd.CommandText = QuerySql1
            dr = cmd.ExecuteReader()
            ' When ConvierteADataTable fails it returns Nothing, and adding Nothing to Tables
            ' throws. The general handler below then records that exception, replacing the text
            ' the conversion had stored.
            ds.Tables.Add(ConvierteADataTable(dr, TableID1))
            _Err = False
            Return ds
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        Finally
            ' The inner Try keeps a failed Close, or a reader that was never created, from masking
            ' the outcome; dr is cleared either way.
            Try
                dr.Close()
            Catch
            Finally
                dr = Nothing
            End Try
        End Try
    End Function


    ''' <summary>
    ''' Fill opens the caller's connection if it is closed and restores it to closed afterwards; an
    ''' already open connection stays open. Success does not reset _Err.
    ''' </summary>
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal cn As OdbcConnection) As DataSet
        Dim da As New OdbcDataAdapter(QuerySql1, cn)
        Dim ds As New DataSet
        Try
            da.Fill(ds, TableID1)
            Return ds
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        End Try
    End Function

    ''' <summary>
    ''' Single query into a one-table DataSet on a connection opened and disposed within this call.
    ''' </summary>
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String) As DataSet
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        Dim da As New OdbcDataAdapter(QuerySql1, cn)
        Dim ds As New DataSet
        Try
            da.Fill(ds, TableID1)
            _Err = False
            Return ds
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        Finally
            ' Runs on success and failure alike; Exit via Return still passes through Finally, so
            ' the connection never outlives the call.
            cn.Close()
            cn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Fills two tables in one DataSet from separate queries on the same connection. Success leaves
    ''' _Err as it was.
    ''' </summary>
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal QuerySql2 As String, ByVal TableID2 As String) As DataSet
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        Dim da1 As New OdbcDataAdapter(QuerySql1, cn)
        Dim da2 As New OdbcDataAdapter(QuerySql2, cn)
        Dim ds As New DataSet
        Try
            ' If TableID2 equals TableID1, Fill appends the second query's rows to the first table
            ' instead of creating another. A failure in the second query discards the whole
            ' DataSet, because the function then returns Nothing.
            da1.Fill(ds, TableID1)
            da2.Fill(ds, TableID2)
            Return ds
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same pattern with three queries; each Fill opens and closes the connection again on its own.
    ''' </summary>
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal QuerySql2 As String, ByVal TableID2 As String, _
                                 ByVal QuerySql3 As String, ByVal TableID3 As String) As DataSet
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        Dim da1 As New OdbcDataAdapter(QuerySql1, cn)
        Dim da2 As New OdbcDataAdapter(QuerySql2, cn)
        Dim da3 As New OdbcDataAdapter(QuerySql3, cn)
        Dim ds As New DataSet
        Try
            da1.Fill(ds, TableID1)
            da2.Fill(ds, TableID2)
            da3.Fill(ds, TableID3)
            Return ds
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same pattern with four queries, each into its own named table unless names repeat.
    ''' </summary>
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal QuerySql2 As String, ByVal TableID2 As String, _
                                 ByVal QuerySql3 As String, ByVal TableID3 As String, ByVal QuerySql4 As String, ByVal TableID4 As String) As DataSet
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        Dim da1 As New OdbcDataAdapter(QuerySql1, cn)
        Dim da2 As New OdbcDataAdapter(QuerySql2, cn)
        Dim da3 As New OdbcDataAdapter(QuerySql3, cn)
        Dim da4 As New OdbcDataAdapter(QuerySql4, cn)
        Dim ds As New DataSet
        Try
            da1.Fill(ds, TableID1)
            da2.Fill(ds, TableID2)
            da3.Fill(ds, TableID3)
            da4.Fill(ds, TableID4)
            Return ds
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns only the first table of the result; Fill names it "Table" since no name is passed.
    ''' </summary>
    Public Function TablaDB(ByVal QuerySql1 As String) As DataTable
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        Dim da As New OdbcDataAdapter(QuerySql1, cn)
        Dim ds As New DataSet
        Try
            da.Fill(ds)
            _Err = False
            Return ds.Tables(0)
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row of the result. For example, a query matching no rows makes Rows(0)
    ''' throw IndexOutOfRangeException, so the function returns Nothing with _Err True and the
    ''' exception's message in _ErrorStr.
    ''' </summary>
    Public Function RegistroDB(ByVal QuerySql1 As String) As DataRow
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        Dim da As New OdbcDataAdapter(QuerySql1, cn)
        Dim ds As New DataSet
        Try
            da.Fill(ds)
            _Err = False
            Return ds.Tables(0).Rows(0)
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    Public Function CampoDB(ByVal QuerySql As String) As String
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        ' Opening happens before the Try, so a connection failure here propagates to the caller
        ' rather than setting _Err.
        cn.Open()
        Dim com As OdbcCommand = cn.CreateCommand()
        Try
            com.CommandText = QuerySql
            _Err = False
            ' ExecuteScalar reads the first column of the first row. With no rows it returns
            ' Nothing, and calling ToString on that throws, which the general handler turns into a
            ' Nothing result with _Err set.
            Return com.ExecuteScalar.ToString()
        Catch ex As OdbcException
            ErrorDB(ex)
            Return Nothing
        Catch e As Exception
            ErrorGral(e)
            Return Nothing
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Scalar read on a caller-owned command and its connection; nothing is closed here and success
    ''' does not reset _Err.
    ''' </summary>
    Public Function CampoDB(ByVal QuerySql As String, ByVal cmd As OdbcCommand) As String
        Try
            cmd.CommandText = QuerySql
            Return cmd.ExecuteScalar.ToString()
        Catch ex As OdbcException
            ErrorDB(ex)
            Return Nothing
        Catch e As Exception
            ErrorGral(e)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Calls a stored procedure on its own connection, with parameters taken from the collection in
    ''' enumeration order.
    ''' </summary>
    Public Sub EjecutaSP(ByVal ComandoSql As String, ByRef ListaParametros As Collection)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        Dim cmd As New OdbcCommand(ComandoSql, cn)
        Dim p As OdbcParameter
        Try
            cn.Open()
            cmd.CommandType = CommandType.StoredProcedure
            ' Each item must be an OdbcParameter, or the loop's cast throws into the general
            ' handler. ODBC binds parameters by position, so the collection's order must match the
            ' procedure's parameter order.
            For Each p In ListaParametros
                cmd.Parameters.Add(p)
            Next
            cmd.ExecuteNonQuery()
            _Err = False
            _ErrorStr = Nothing
            ' Exit Sub still runs the Finally block that closes the connection; _ErrorStr is also
            ' cleared only on this path.
            Exit Sub
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs one statement on a caller-owned command, inside whatever transaction the caller
    ''' attached, and stores its affected-row count. Success does not reset _Err.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql As String, ByVal cmd As OdbcCommand)
        Try
            cmd.CommandText = QuerySql
            _nRegistros = cmd.ExecuteNonQuery()
            Exit Sub
        Catch ex As OdbcException
            ErrorDB(ex)
        Catch e As Exception
            ErrorGral(e)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one statement inside a transaction on a new connection and keeps its affected-row count
    ''' in _nRegistros.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        ' Open and BeginTransaction come before the Try, so failures there reach the caller
        ' without setting _Err, and the Finally cleanup is not reached.
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        ' The command must be enlisted in the transaction before executing, or ODBC rejects the
        ' command on a connection with a pending transaction.
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql
            _nRegistros = cmd.ExecuteNonQuery()
            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            ' Rolls back before recording the error, so a failed statement leaves no partial
            ' change.
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs two statements in order in one transaction; both commit together or neither does.
    ''' Affected counts are discarded and _nRegistros is not updated.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Three statements in one transaction. For example, if the second fails, rollback undoes the
    ''' first and the third never runs.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()

            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Four statements, executed in order and committed only after all succeed.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, ByVal QuerySql4 As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql4
            cmd.ExecuteNonQuery()

            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Five statements under the same all-or-nothing transaction; the first failure stops the
    ''' sequence and rolls back.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                         ByVal QuerySql4 As String, ByVal QuerySql5 As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql4
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql5
            cmd.ExecuteNonQuery()

            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Six statements in one transaction; each reuses the same command with new CommandText.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                         ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql4
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql5
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql6
            cmd.ExecuteNonQuery()

            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Seven statements, committed together after the last one succeeds.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                         ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, ByVal QuerySql7 As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql4
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql5
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql6
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql7
            cmd.ExecuteNonQuery()
            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Eight statements on one connection and transaction, rolled back as a whole on any failure.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                         ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, ByVal QuerySql7 As String, _
                         ByVal QuerySql8 As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql4
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql5
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql6
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql7
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql8
            cmd.ExecuteNonQuery()
            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Nine statements, the largest fixed overload; longer sequences need separate calls, each with
    ''' its own transaction.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                         ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, ByVal QuerySql7 As String, _
                         ByVal QuerySql8 As String, ByVal QuerySql9 As String)
        Dim cn As OdbcConnection = ConectaOdbcDB(TipoDB)
        cn.Open()
        Dim com As OdbcTransaction = cn.BeginTransaction()
        Dim cmd As OdbcCommand = cn.CreateCommand()
        cmd.Transaction = com
        Try
            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql4
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql5
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql6
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql7
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql8
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql9
            cmd.ExecuteNonQuery()
            com.Commit()
            _Err = False
            Exit Sub
        Catch ex As OdbcException
            com.Rollback()
            ErrorDB(ex)
        Catch e As Exception
            com.Rollback()
            ErrorGral(e)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

End Class
