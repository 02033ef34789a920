' Wraps SQL Server access behind methods that read a connection string from the application
' settings, run queries into a DataSet, DataTable, DataRow or single string, and run one or more
' non-query statements or a stored procedure. Most methods open a private connection through
' ConectaSqlDB, using the settings key held in TipoDB, and close and dispose it in Finally. The
' overloads that take an SqlConnection or SqlCommand use the caller's object and leave it open.
' Errors are not rethrown: each catch passes the exception with _Err and _ErrorStr to
' Error_Class.ErrorDB or ErrorGral, and a Function that fails returns Nothing, so callers must
' check the error state after each call.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration

Public Class DBSql_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' Rows-affected count set only by the two single-statement EjecutaDB overloads; every other
    ''' method leaves the previous value in place, including after a failure.
    ''' </summary>
    Private _nRegistros As Integer
    ReadOnly Property nRegistros() As Integer
        Get
            Return _nRegistros
        End Get
    End Property
    ''' <summary>
    ''' Name of the appSettings key that every self-connecting method passes to ConectaSqlDB; the
    ''' parameterless constructor sets it to "strConnSQL".
    ''' </summary>
    Private _TipoDB As String
    Property TipoDB() As String
        Get
            Return _TipoDB
        End Get
        Set(ByVal value As String)
            _TipoDB = value
        End Set
    End Property
    ''' <summary>
    ''' Copies every remaining row of an open reader into a new DataTable named TableID1. Columns
    ''' are added by name only, so each column takes the library's default String type and values
    ''' are stored in text form, e.g. an integer 42 becomes "42". The reader is only consumed, not
    ''' closed; SeleccionaDB closes it. Two result columns with the same name make Columns.Add
    ''' throw, and the table comes back as Nothing.
    ''' </summary>
    Private Function ConvierteADataTable(ByRef sqldr As SqlDataReader, ByVal TableID1 As String) As DataTable
        Try
            Dim tabla As New DataTable(TableID1)
            Dim nuevoren As DataRow
            Dim conta As Integer

            For conta = 0 To sqldr.FieldCount - 1
                tabla.Columns.Add(sqldr.GetName(conta))
            Next
            ' Read advances the forward-only reader, so when this loop ends the reader is past its
            ' last row and cannot be read again.
            While sqldr.Read
                nuevoren = tabla.NewRow
                For conta = 0 To sqldr.FieldCount - 1
                    nuevoren(sqldr.GetName(conta)) = sqldr.GetValue(conta)
                Next
                tabla.Rows.Add(nuevoren)
            End While
            ' Only a successful copy clears the error flag; the catches below fall through and the
            ' function returns Nothing.
            _Err = False
            Return tabla
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        End Try
    End Function
    ''' <summary>
    ''' Builds but does not open a connection; callers either call Open themselves or let a data
    ''' adapter open it.
    ''' </summary>
    Function ConectaSqlDB(Optional ByVal _paramConfig As String = "strConnSQL") As SqlConnection
        ' Outside the Try: if the key is absent, GetValues returns Nothing and the resulting
        ' NullReferenceException reaches the caller instead of being recorded. Only the first
        ' value under the key is used.
        Dim cn_string As String = ConfigurationSettings.AppSettings.GetValues(_paramConfig).GetValue(0)
        Try
            ' A malformed connection string makes the constructor throw, which is recorded below,
            ' and the function then returns Nothing.
            Return New SqlConnection(cn_string)
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            ' Clearing the local runs after the Return value is taken, so it does not affect the
            ' connection handed back.
            cn_string = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs the query through the caller's command, whose connection must already be open and which
    ''' keeps any parameters and transaction the caller set. CommandText and the 1200-second
    ''' (20-minute) timeout are written onto that command and remain after the call. The single
    ''' result set is copied by ConvierteADataTable into a one-table DataSet.
    ''' </summary>
    Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal cmd As SqlCommand) As System.Data.DataSet
        Dim dataReader As SqlDataReader
        Dim dsReturn As New System.Data.DataSet
        Try
            cmd.CommandTimeout = 1200
            cmd.CommandText = QuerySql1
            dataReader = cmd.ExecuteReader()
            ' If the copy fails it returns Nothing, and Tables.Add then throws, so the general
            ' catch records a second error over the first.
            dsReturn.Tables.Add(ConvierteADataTable(dataReader, TableID1))
            _Err = False
            Return dsReturn
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            ' Closing the reader is guarded separately so that a failure while closing is recorded
            ' instead of escaping from Finally; the command and its connection stay open for the
            ' caller.
            Try
                If dataReader IsNot Nothing Then dataReader.Close()
            Catch deb As System.Data.SqlClient.SqlException
                Error_Class.ErrorDB(deb, _Err, _ErrorStr)
            Catch ex As Exception
                Error_Class.ErrorGral(ex, _Err, _ErrorStr)
            Finally
                dataReader = Nothing
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Obtener un dataset en querysql especifico
    ''' </summary>
    ''' <param name="QuerySql1">Consulta Sql</param>
    ''' <param name="TableID1">Nombre de la tabla que le pasa al DataSet </param>
    ''' <param name="cn">Conexion SqlConnection a la base de datos</param>
    ''' <returns>DataSet</returns>
    Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal cn As SqlConnection) As System.Data.DataSet
        ' Fill opens the connection if it is closed and closes it again afterwards, but leaves an
        ' already open connection open, so the caller keeps ownership either way. The timeout is
        ' 120 seconds. A success does not clear _Err, so an earlier error flag stays set.
        Dim sdaUsers As New System.Data.SqlClient.SqlDataAdapter(QuerySql1, cn)
        Dim dsReturn As New System.Data.DataSet

        Try
            sdaUsers.SelectCommand.CommandTimeout = 120
            sdaUsers.Fill(dsReturn, TableID1)
            Return dsReturn
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            ' Runs after the Return value is captured, so the DataSet still reaches the caller.
            dsReturn = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection from TipoDB; Fill handles open and close, and Finally disposes it.
    ''' A failure returns Nothing with the error recorded.
    ''' </summary>
    Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String) As System.Data.DataSet
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        Dim sdaUsers As New System.Data.SqlClient.SqlDataAdapter(QuerySql1, cn)
        Dim dsReturn As New System.Data.DataSet

        Try
            sdaUsers.SelectCommand.CommandTimeout = 120
            sdaUsers.Fill(dsReturn, TableID1)
            _Err = False
            Return dsReturn
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Fills two tables into one DataSet over one connection, in order. No CommandTimeout is set,
    ''' so the library default of 30 seconds applies, and a success does not clear _Err. If both
    ''' table names are equal, Fill merges the second result into the first table, e.g. TableID1 =
    ''' TableID2 = "T" gives one table "T" holding the rows of both queries.
    ''' </summary>
    Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal QuerySql2 As String, ByVal TableID2 As String) As System.Data.DataSet
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        Dim sdaUsers As New System.Data.SqlClient.SqlDataAdapter(QuerySql1, cn)
        Dim sdaGroups As New System.Data.SqlClient.SqlDataAdapter(QuerySql2, cn)
        Dim dsReturn As New System.Data.DataSet

        Try
            ' If the first Fill fails the second never runs and the whole DataSet is discarded;
            ' the function returns Nothing.
            sdaUsers.Fill(dsReturn, TableID1)
            sdaGroups.Fill(dsReturn, TableID2)
            Return dsReturn
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as the two-query version with a third adapter; tables are filled in argument
    ''' order and the first failure stops the rest.
    ''' </summary>
    Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal QuerySql2 As String, ByVal TableID2 As String, ByVal QuerySql3 As String, ByVal TableID3 As String) As System.Data.DataSet
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        Dim sdaUsers As New System.Data.SqlClient.SqlDataAdapter(QuerySql1, cn)
        Dim sdaGroups As New System.Data.SqlClient.SqlDataAdapter(QuerySql2, cn)
        Dim sdaGroupsb As New System.Data.SqlClient.SqlDataAdapter(QuerySql3, cn)
        Dim dsReturn As New System.Data.DataSet

        Try
            sdaUsers.Fill(dsReturn, TableID1)
            sdaGroups.Fill(dsReturn, TableID2)
            sdaGroupsb.Fill(dsReturn, TableID3)
            Return dsReturn
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Four-query variant; all four adapters share one connection, which Fill opens and closes for
    ''' each call in turn.
    ''' </summary>
    Function SeleccionaDB(ByVal QuerySql1 As String, ByVal TableID1 As String, ByVal QuerySql2 As String, ByVal TableID2 As String, ByVal QuerySql3 As String, ByVal TableID3 As String, ByVal QuerySql4 As String, ByVal TableID4 As String) As System.Data.DataSet
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        Dim sdaUsers As New System.Data.SqlClient.SqlDataAdapter(QuerySql1, cn)
        Dim sdaGroups As New System.Data.SqlClient.SqlDataAdapter(QuerySql2, cn)
        Dim sdaGroupsb As New System.Data.SqlClient.SqlDataAdapter(QuerySql3, cn)
        Dim sdaGroupsc As New System.Data.SqlClient.SqlDataAdapter(QuerySql4, cn)
        Dim dsReturn As New System.Data.DataSet

        Try
            sdaUsers.Fill(dsReturn, TableID1)
            sdaGroups.Fill(dsReturn, TableID2)
            sdaGroupsb.Fill(dsReturn, TableID3)
            sdaGroupsc.Fill(dsReturn, TableID4)
            Return dsReturn
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Returns the first table of the query's results. Without a table name Fill calls it "Table";
    ''' extra result sets are filled but only the first is returned.
    ''' </summary>
    Function TablaDB(ByVal QuerySql1 As String) As DataTable
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        Dim sdaUsers As New System.Data.SqlClient.SqlDataAdapter(QuerySql1, cn)
        Dim dsReturn As New System.Data.DataSet

        Try
            sdaUsers.Fill(dsReturn)
            _Err = False
            ' A statement that produces no result set leaves Tables empty, so Tables(0) throws,
            ' the error is recorded and Nothing is returned.
            Return dsReturn.Tables(0)
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()
            ' Dropping the DataSet reference does not detach the returned table, which still
            ' belongs to it.
            dsReturn = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row of the first table. A query that matches no rows makes Rows(0) throw,
    ''' so an empty result is reported as an error and yields Nothing, not an empty row.
    ''' </summary>
    Function RegistroDB(ByVal QuerySql1 As String) As System.Data.DataRow
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        Dim sdaUsers As New System.Data.SqlClient.SqlDataAdapter(QuerySql1, cn)
        Dim dsReturn As New System.Data.DataSet


        Try
            sdaUsers.Fill(dsReturn)
            _Err = False
            Return dsReturn.Tables(0).Rows(0)
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()
            dsReturn = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text. The connection is opened before the Try,
    ''' so a failure to connect escapes to the caller rather than being recorded.
    ''' </summary>
    Function CampoDB(ByVal QuerySql As String) As String
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim cmd As SqlCommand
        cmd = cn.CreateCommand()
        Dim rsReturn As String
        Try
            cmd.CommandText = QuerySql
            ' ExecuteScalar gives Nothing when the query returns no rows; calling ToString on it
            ' throws, so "no rows" ends in the general catch and returns Nothing.
            rsReturn = cmd.ExecuteScalar().ToString()
            _Err = False
            Return rsReturn
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
            Return Nothing
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
            Return Nothing
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Uses the caller's command, whose connection must already be open; CommandText is overwritten
    ''' and left set. Unlike the self-connecting overload, a success does not clear _Err.
    ''' </summary>
    Function CampoDB(ByVal QuerySql As String, ByVal cmd As SqlCommand) As String

        Dim rsReturn As String
        Try
            cmd.CommandText = QuerySql
            rsReturn = cmd.ExecuteScalar().ToString()
            Return rsReturn
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
            Return Nothing
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
            Return Nothing
        Finally

        End Try
    End Function

    Sub EjecutaSP(ByVal ComandoSql As String, ByRef ListaParametros As Collection)
        '***********************************************************************
        'PARAMETROS
        'ComandoSql     El comando sql que se va a ejecutar
        'ListaParametros  Collection con objetos de tipo sqlparameter
        '
        'DESCRIPCION
        'Ejecuta un stored procedure en la base de datos definida por la cadena de
        'conexion
        '
        'SE REQUIERE:
        'Una cadena de conexion
        'Nombre del  Stored Procedure
        '**********************************************************************
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        ' Each SqlParameter from the collection joins this command and stays attached to it. The
        ' library rejects adding a parameter that already belongs to another command, so each call
        ' needs its own parameter objects. Output values can be read from those same objects after
        ' the call.
        Dim cmd As New SqlCommand(ComandoSql, cn)
        Dim param As SqlParameter
        Try
            ' Opening inside the Try means a connection failure here is recorded, unlike the
            ' EjecutaDB overloads.
            cn.Open()
            cmd.CommandType = CommandType.StoredProcedure
            ' For Each casts every item to SqlParameter; an item of any other type throws
            ' InvalidCastException, which the general catch records before anything is executed.
            For Each param In ListaParametros
                cmd.Parameters.Add(param)
            Next
            cmd.ExecuteNonQuery()
            _Err = False
            _ErrorStr = Nothing
            ' Exit Sub still runs Finally, so the connection is closed on success too.
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs one statement on the caller's command, connection and transaction, none of which it
    ''' opens, commits or closes. The rows-affected count lands in nRegistros. A success does not
    ''' clear _Err, and a failure leaves nRegistros at its previous value.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql As String, ByVal cmd As SqlCommand)

        Try
            cmd.CommandText = QuerySql
            'EL VALOR D ERETORNO PONERLO EN UNA PROPIEDAD DE LA CLASE
            _nRegistros = cmd.ExecuteNonQuery()
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one statement inside its own transaction and stores the rows affected in nRegistros,
    ''' e.g. an UPDATE that changes 3 rows gives 3. Statements that report no count give -1.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        ' Open and BeginTransaction sit before the Try, so failures there reach the caller
        ' unrecorded and without a rollback.
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        ' The command must be tied to the transaction; SqlClient refuses to run a command on a
        ' connection with a pending transaction unless the command has it assigned.
        cmd.Transaction = tr
        Try
            cmd.CommandText = QuerySql
            'EL VALOR D ERETORNO PONERLO EN UNA PROPIEDAD DE LA CLASE
            _nRegistros = cmd.ExecuteNonQuery()
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            ' The server may already have ended the transaction after a SQL error, making Rollback
            ' throw; that secondary error is discarded so the original one is what gets recorded.
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            ' In this branch Rollback is not guarded, so if it throws, that exception leaves the
            ' method after Finally closes the connection.
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            ' Closing the connection also ends any transaction that was neither committed nor
            ' rolled back.
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Runs two statements in order in one transaction, so both commit or neither does. The rows
    ''' affected are not kept, and nRegistros is left unchanged.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        cmd.Transaction = tr
        Try

            cmd.CommandText = QuerySql1
            ' The same command object is reused for each statement; only CommandText changes, so
            ' the transaction assignment carries over.
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Three-statement variant of the all-or-nothing pattern: the first failing statement skips the
    ''' rest and rolls back those already run.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        cmd.Transaction = tr
        Try

            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Four-statement variant; statements run strictly in argument order within one transaction, so
    ''' a later one can depend on rows written by an earlier one.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, ByVal QuerySql4 As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        cmd.Transaction = tr
        Try

            cmd.CommandText = QuerySql1
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql2
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql3
            cmd.ExecuteNonQuery()
            cmd.CommandText = QuerySql4
            cmd.ExecuteNonQuery()
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Five-statement variant; Commit is reached only after all five have succeeded.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, ByVal QuerySql4 As String, ByVal QuerySql5 As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        cmd.Transaction = tr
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
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Six-statement variant with the same open, transaction, rollback and close sequence as the
    ''' others.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        cmd.Transaction = tr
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
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Seven-statement variant; a SQL error in any statement rolls back all earlier ones in this
    ''' call.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, ByVal QuerySql7 As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        cmd.Transaction = tr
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
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Eight-statement variant; none of the statements' rows-affected counts is recorded.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, ByVal QuerySql7 As String, ByVal QuerySql8 As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        cmd.Transaction = tr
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
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Nine-statement variant, the largest; longer batches need several calls, and each call
    ''' commits on its own.
    ''' </summary>
    Sub EjecutaDB(ByVal QuerySql1 As String, ByVal QuerySql2 As String, ByVal QuerySql3 As String, ByVal QuerySql4 As String, ByVal QuerySql5 As String, ByVal QuerySql6 As String, ByVal QuerySql7 As String, ByVal QuerySql8 As String, ByVal QuerySql9 As String)
        Dim cn As SqlConnection = ConectaSqlDB(TipoDB)
        cn.Open()
        Dim tr As SqlTransaction = cn.BeginTransaction
        Dim cmd As SqlCommand = cn.CreateCommand
        cmd.Transaction = tr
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
            ' The single Commit covers all nine statements; if it throws, the catches roll back
            ' and record the error.
            tr.Commit()
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
            'ErrorDB catch que solo pasa el error a la clase ErrorGral
        Catch deb As System.Data.SqlClient.SqlException
            Try
                tr.Rollback()
            Catch
            End Try
            Error_Class.ErrorDB(deb, _Err, _ErrorStr)
        Catch ex As Exception
            tr.Rollback()
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            cn.Close()
            cn.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Defaults the settings key so that the self-connecting methods read the "strConnSQL" entry.
    ''' </summary>
    Public Sub New()
        TipoDB = "strConnSQL"
    End Sub

    ''' <summary>
    ''' Lets the caller choose which appSettings entry supplies the connection string; the key is
    ''' read only when a method connects, so an unknown key fails then, not here.
    ''' </summary>
    Public Sub New(ByVal _tipo As String)
        TipoDB = _tipo
    End Sub

End Class
