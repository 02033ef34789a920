' Runs SQL over OLE DB for the rest of the program: the connection string is read from appSettings
' under the key held in TipoDB, SELECT results come back as a DataSet, DataTable, DataRow or
' scalar string, and non-query statements run inside a local transaction or as a stored procedure.
' Exceptions raised inside each method's Try are not rethrown; ErrorDB and ErrorGral record them
' in the inherited _Err and _ErrorStr, and functions then return Nothing, so callers must test the
' error state after every call. Overloads taking an OleDbCommand or OleDbConnection leave opening,
' closing and transactions to the caller, while the others create, open and dispose their own
' connection.
Imports System.Data.OleDb
Imports System.Web.HttpContext
Imports System.Web.Mail
Imports System.Configuration

Public Class DBOle_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Rows affected by the last single-statement EjecutaDB call. Only the two EjecutaDB overloads
    ''' that run one statement write it, so after any other call it still holds an older count, and
    ''' ExecuteNonQuery reports -1 for statements such as SELECT.
    ''' </summary>
    Private _nRegistros As Integer
    ''' <summary>
    ''' appSettings key handed to ConectaOleDB by every overload that builds its own connection. It
    ''' starts as Nothing, so set it before calling those overloads; the "strConnSQL" default
    ''' applies only when ConectaOleDB is called with no argument.
    ''' </summary>
    Private _TipoDB As String

    '--------------------------------------------------------------------------
    ' Propiedades del Objeto
    '--------------------------------------------------------------------------
    Public ReadOnly Property nRegistros() As Integer
        Get
            Return _nRegistros
        End Get
    End Property
    Public Property TipoDB() As String
        Get
            Return _TipoDB
        End Get
        Set(ByVal Value As String)
            _TipoDB = Value
        End Set
    End Property

    '--------------------------------------------------------------------------
    ' Convierte el OleDbDataReader a DataTable
    '--------------------------------------------------------------------------
    Private Function ConvierteADataTable(ByRef Oledr As OleDbDataReader, ByVal TableID1 As String) As DataTable

        ' Copies a forward-only reader into a detached DataTable named TableID1 and reads it to
        ' the end; closing the reader stays with the caller, which SeleccionaDB does in its
        ' Finally.
        Try
            Dim j As Integer                                   'Contador
            Dim new_Table As New DataTable(TableID1)            'Tabla para el Dataset
            Dim new_Row As DataRow                              'Fila para el Data table

            ' Columns are added by name only, so each one is a String column; for example an
            ' integer 5 from the reader is stored as "5", while DBNull stays DBNull. Two result
            ' columns with the same name make Columns.Add throw DuplicateNameException, which
            ' reaches ErrorGral, and the function returns Nothing.
            For j = 0 To Oledr.FieldCount - 1                   'Crea las columnas
                new_Table.Columns.Add(Oledr.GetName(j))
            Next

            ' Each Read advances one row; a result with no rows still yields a table with all its
            ' columns and zero rows.
            Do While Oledr.Read()
                new_Row = new_Table.NewRow                      'Crea una fila con las mismas columnas que la tabla
                For j = 0 To Oledr.FieldCount - 1               'Copia los valores del reader a la fila
                    ' Values are placed by column name, which always matches because the columns
                    ' were created from the same GetName calls in the same order.
                    new_Row(Oledr.GetName(j)) = Oledr.GetValue(j)
                Next
                new_Table.Rows.Add(new_Row)                     'Agrega la fila
            Loop

            _Err = False
            Return new_Table

        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        End Try
    End Function

    ''' <summary>
    ''' Handles every exception that is not an OleDbException: it raises the inherited error flag
    ''' and keeps only the message text, so callers never see the exception type or stack trace.
    ''' </summary>
    Private Sub ErrorGral(ByVal ex As Exception)
        _Err = True
        _ErrorStr = ex.Message.ToString
    End Sub

    '--------------------------------------------------------------------------
    ' Captura las propiedades del error
    '--------------------------------------------------------------------------
    Public Sub ErrorDB(ByVal ex As OleDbException)
        ' Only the first provider error is read. For three native codes a Spanish explanation goes
        ' before the provider's message; for example NativeError 2627 gives "El registro que
        ' intenta agregar ya existe en el sistema." followed by two spaces and the text of
        ' Errors(0), while any other code keeps the provider message alone.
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
    ''' Builds a connection from the appSettings value named by _paramConfig but does not open it;
    ''' callers open it themselves or let DataAdapter.Fill open and close it.
    ''' </summary>
    Public Function ConectaOleDB(Optional ByVal _paramConfig As String = "strConnSQL") As OleDbConnection
        ' Only the first value stored under the key is used. A missing key makes GetValues return
        ' Nothing, and indexing it throws here, before the Try, so that exception reaches the
        ' caller.
        Dim cnasp As String = ConfigurationSettings.AppSettings.GetValues(_paramConfig)(0)
        Try
            Return New OleDbConnection(cnasp)
        Catch ex As OleDbException
            ErrorDB(ex)
        End Try
    End Function

    '--------------------------------------------------------------------------
    ' Ejecuta una consulta Select (hace una consulta por Transaccion)
    ' cmd: Conexión previamente abierta (Y cerrada)
    '--------------------------------------------------------------------------
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal cmd As OleDbCommand) As DataSet
        ' Works on a command whose connection, and any transaction, the caller has already set up
        ' and will close later; this overload only sets the text, runs it and copies the rows.
        Dim OleDr As OleDbDataReader
        Dim Dset As New DataSet()
        Try
            ' The timeout is in seconds, so 1200 lets one query run for up to 20 minutes before
            ' the provider cancels it.
            cmd.CommandTimeout = 1200
            cmd.CommandText = QuerySql1
            OleDr = cmd.ExecuteReader()
            ' The new table is named TableID1, and the reader is read to its end before the
            ' Finally closes it.
            Dset.Tables.Add(ConvierteADataTable(OleDr, TableID1))
            _Err = False
            Return Dset
        Catch ex As System.Data.OleDb.OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        Finally
            ' Closing has its own Try so that a failure to close cannot replace the result or the
            ' error already recorded. This includes the case where ExecuteReader threw and no
            ' reader exists.
            Try
                OleDr.Close()
            Catch ex As Exception
            Finally
                OleDr = Nothing
            End Try
        End Try
    End Function

    '--------------------------------------------------------------------------
    ' Ejecuta una consulta Select (hace una consulta por Transaccion)
    '--------------------------------------------------------------------------
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal cn As OleDbConnection) As DataSet
        ' Uses a connection owned by the caller: Fill opens it if it is closed and closes it
        ' again, or leaves it open if it already was open, and this method never disposes it. On
        ' success _Err is left as it was.
        Dim adDB As New OleDbDataAdapter(QuerySql1, cn)
        Dim Dset As New DataSet()
        Try
            adDB.Fill(Dset, TableID1)
            Return Dset
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        End Try
    End Function

    '--------------------------------------------------------------------------
    ' Ejecuta una consulta Select (hace una consulta por Transaccion)
    '--------------------------------------------------------------------------
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String) As DataSet
        ' The connection comes from the TipoDB key; Fill opens and closes it, and the Finally
        ' disposes it whether the query succeeded or failed.
        Dim cn As OleDbConnection = ConectaOleDB(_TipoDB)
        Dim adDB As New OleDbDataAdapter(QuerySql1, cn)
        Dim Dset As New DataSet()
        Try
            adDB.Fill(Dset, TableID1)
            _Err = False
            Return Dset
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Two queries fill two tables of one DataSet. Each Fill opens and closes the closed connection
    ''' by itself, so the queries run one after another and share no transaction. If TableID1 and
    ''' TableID2 are equal, Fill appends the second result to the same table; "A" and "A" give one
    ''' table "A" holding both row sets. A failure in either query discards the DataSet and returns
    ''' Nothing.
    ''' </summary>
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, _
                       ByVal QuerySql2 As String, ByVal TableID2 As String) As DataSet
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        Dim adDB1 As New OleDbDataAdapter(QuerySql1, cn)
        Dim adDB2 As New OleDbDataAdapter(QuerySql2, cn)
        Dim Dset As New DataSet()
        Try
            adDB1.Fill(Dset, TableID1)
            adDB2.Fill(Dset, TableID2)
            Return Dset
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    '--------------------------------------------------------------------------
    ' Ejecuta 3 peticiones a la BD en una sóla transacion.
    '--------------------------------------------------------------------------
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, _
                               ByVal QuerySql2 As String, ByVal TableID2 As String, _
                               ByVal QuerySql3 As String, ByVal TableID3 As String) As DataSet
        ' Same pattern as the two-query overload with a third table. Queries run in argument
        ' order, and a failing query stops the rest and returns Nothing even when earlier tables
        ' were already filled.
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        Dim adDB1 As New OleDbDataAdapter(QuerySql1, cn)
        Dim adDB2 As New OleDbDataAdapter(QuerySql2, cn)
        Dim adDB3 As New OleDbDataAdapter(QuerySql3, cn)
        Dim Dset As New DataSet()
        Try
            adDB1.Fill(Dset, TableID1)
            adDB2.Fill(Dset, TableID2)
            adDB3.Fill(Dset, TableID3)
            Return Dset
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    '--------------------------------------------------------------------------
    ' Ejecuta 4 peticiones a la BD en una sóla transacion.
    '--------------------------------------------------------------------------
    Public Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, _
                              ByVal QuerySql2 As String, ByVal TableID2 As String, _
                              ByVal QuerySql3 As String, ByVal TableID3 As String, _
                              ByVal QuerySql4 As String, ByVal TableID4 As String) As DataSet
        ' Four-query form of the same pattern; tables appear in the DataSet in the order TableID1
        ' to TableID4 unless names repeat.
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        Dim adDB1 As New OleDbDataAdapter(QuerySql1, cn)
        Dim adDB2 As New OleDbDataAdapter(QuerySql2, cn)
        Dim adDB3 As New OleDbDataAdapter(QuerySql3, cn)
        Dim adDB4 As New OleDbDataAdapter(QuerySql4, cn)
        Dim Dset As New DataSet()
        Try
            adDB1.Fill(Dset, TableID1)
            adDB2.Fill(Dset, TableID2)
            adDB3.Fill(Dset, TableID3)
            adDB4.Fill(Dset, TableID4)
            Return Dset
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns only the first table. With no table name given, Fill names it "Table", and a batch
    ''' that yields several result sets still returns only the first of them.
    ''' </summary>
    Public Function TablaDB(ByVal QuerySql1 As String) As DataTable
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        Dim adDB1 As New OleDbDataAdapter(QuerySql1, cn)
        Dim Dset As New DataSet()
        Try
            adDB1.Fill(Dset)
            _Err = False
            Return Dset.Tables(0)
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row of the first result. An empty result makes Rows(0) throw, which
    ''' ErrorGral records, and the function returns Nothing.
    ''' </summary>
    Public Function RegistroDB(ByVal QuerySql1 As String) As DataRow
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        Dim adDB1 As New OleDbDataAdapter(QuerySql1, cn)
        Dim Dset As New DataSet()
        Try
            adDB1.Fill(Dset)
            _Err = False
            Return Dset.Tables(0).Rows(0)
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text. cn.Open runs before the Try, so a failure
    ''' to open reaches the caller instead of the error fields.
    ''' </summary>
    Public Function CampoDB(ByVal QuerySql As String) As String
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        Try
            CMD.CommandText = QuerySql
            _Err = False
            ' ExecuteScalar gives Nothing when the query returns no rows, so ToString throws and
            ' the general handler returns Nothing. A DBNull value instead becomes an empty string;
            ' for example SELECT MAX(x) over no matching rows returns "".
            Return CMD.ExecuteScalar.ToString
        Catch ex As OleDbException
            ErrorDB(ex)
            Return Nothing
        Catch ex As Exception
            ErrorGral(ex)
            Return Nothing
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same scalar read on a caller's command, which must already have an open connection and any
    ''' transaction. _Err is not cleared on success, so an error from an earlier call in the same
    ''' unit of work stays visible.
    ''' </summary>
    Public Function CampoDB(ByVal QuerySql As String, ByVal cmd As OleDbCommand) As String
        Try
            cmd.CommandText = QuerySql
            Return cmd.ExecuteScalar.ToString
        Catch ex As OleDbException
            ErrorDB(ex)
            Return Nothing
        Catch ex As Exception
            ErrorGral(ex)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Runs a stored procedure on its own connection with no transaction. Each item of
    ''' ListaParametros must be an OleDbParameter, or the loop's cast fails into ErrorGral. The
    ''' parameter objects are the caller's own, so Output and ReturnValue parameters hold their
    ''' values in that collection after the call.
    ''' </summary>
    Public Sub EjecutaSP(ByVal ComandoSql As String, ByRef ListaParametros As Collection)

        Dim new_cn As OleDbConnection = ConectaOleDB(TipoDB)
        Dim cmd As OleDbCommand = New OleDbCommand(ComandoSql, new_cn)

        Try
            new_cn.Open()
            cmd.CommandType = Data.CommandType.StoredProcedure
            Dim cPar As OleDbParameter
            ' OLE DB binds stored-procedure parameters by position rather than by name, so the
            ' collection order must match the procedure's parameter order.
            For Each cPar In ListaParametros
                cmd.Parameters.Add(cPar)
            Next
            cmd.ExecuteNonQuery()
            _Err = False
            ' Only this method also clears _ErrorStr on success; elsewhere an old message can
            ' remain after _Err goes back to False.
            _ErrorStr = Nothing
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        Finally
            new_cn.Close()
            new_cn.Dispose()
        End Try

    End Sub

    '--------------------------------------------------------------------------
    ' Ejecuta una consulta NO-Select (hace una consulta por Transaccion)
    '--------------------------------------------------------------------------
    Public Sub EjecutaDB(ByVal QuerySql As String, ByVal cmd As OleDbCommand)
        ' Runs one statement on a caller-supplied command and reuses its connection and
        ' transaction; committing or rolling back is left to the caller.
        Try
            cmd.CommandText = QuerySql
            ' Success leaves _Err as it was, so a caller that runs several statements on one
            ' transaction still sees an earlier failure when it checks Err at the end.
            _nRegistros = cmd.ExecuteNonQuery()
        Catch ex As OleDbException
            ErrorDB(ex)
        Catch ex As Exception
            ErrorGral(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one statement inside its own transaction and stores the affected row count in
    ''' _nRegistros. The connection is opened and the transaction begun before the Try, so a failure
    ''' there reaches the caller.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql
            _nRegistros = CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            ' Rolling back before recording the error undoes the statement, and the Finally then
            ' closes and disposes the connection on both paths.
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs both statements in order on one transaction. They are committed together, or a failure
    ''' in either rolls back both; if QuerySql2 fails, the changes made by QuerySql1 are undone.
    ''' _nRegistros is not updated here.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql1
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql2
            CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Three-statement form of the same all-or-nothing pattern; if QuerySql2 fails, QuerySql1 is
    ''' rolled back and QuerySql3 never runs.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql1
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql2
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql3
            CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Four-statement form. Statements run strictly in argument order, so later ones can rely on
    ''' rows written by earlier ones inside the same transaction.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                                ByVal QuerySql4 As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql1
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql2
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql3
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql4
            CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Five-statement form; a failing statement stops the sequence, rolls back all earlier ones and
    ''' leaves the reason in _ErrorStr.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                               ByVal QuerySql4 As String, ByVal QuerySql5 As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql1
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql2
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql3
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql4
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql5
            CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Six-statement form with the same rule: commit all statements or roll back all of them.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                               ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql1
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql2
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql3
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql4
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql5
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql6
            CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Seven-statement form; as in every multi-statement overload, the row count of each statement
    ''' is discarded.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                               ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, _
                               ByVal QuerySql7 As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql1
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql2
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql3
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql4
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql5
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql6
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql7
            CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Eight-statement form. One command object is reused and only its CommandText changes between
    ''' executions, so all statements share its transaction.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                               ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, _
                               ByVal QuerySql7 As String, ByVal QuerySql8 As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql1
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql2
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql3
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql4
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql5
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql6
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql7
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql8
            CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Nine-statement form, the longest sequence these overloads accept; longer sequences need the
    ''' EjecutaDB overload that takes a caller-owned command and transaction.
    ''' </summary>
    Public Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, _
                               ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, _
                               ByVal QuerySql7 As String, ByVal QuerySql8 As String, ByVal QuerySql9 As String)
        Dim cn As OleDbConnection = ConectaOleDB(TipoDB)
        cn.Open()
        Dim tran As OleDbTransaction = cn.BeginTransaction()
        Dim CMD As OleDbCommand = cn.CreateCommand()
        CMD.Transaction = tran
        Try
            CMD.CommandText = QuerySql1
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql2
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql3
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql4
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql5
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql6
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql7
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql8
            CMD.ExecuteNonQuery()
            CMD.CommandText = QuerySql9
            CMD.ExecuteNonQuery()
            tran.Commit()
            _Err = False
        Catch ex As OleDbException
            tran.Rollback()
            ErrorDB(ex)
        Catch ex As Exception
            tran.Rollback()
            ErrorGral(ex)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

End Class
