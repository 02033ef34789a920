Imports System.Data.SqlClient

''' <summary>
''' Opens a connection and starts one transaction on construction; commit or rollback ends it
''' and closes the connection. Errors are recorded in _Err and _ErrorStr instead of being
''' thrown.
''' </summary>
Public Class DBSQLTransaccion_Class : Inherits ErrorGenerica_Class
    Private _db As New DBSql_Class
    Private _cn As SqlConnection
    Private _dbTransaccion As SqlTransaction
    Private _cmd As SqlCommand
    Private _TipoDB As String
    Public Property cmd() As SqlCommand
        Get
            Return _cmd
        End Get
        Set(ByVal value As SqlCommand)
            _cmd = value
        End Set
    End Property

    Public Property TipoDB() As String
        Get
            Return _TipoDB
        End Get
        Set(ByVal value As String)
            _TipoDB = value
        End Set
    End Property
    ''' <summary>
    ''' Clears every field, including _db, so the object cannot start another transaction after
    ''' commit or rollback. If the constructor failed before the connection was created, the
    ''' null reference raised here is caught and recorded.
    ''' </summary>
    Public Sub Dispose()
        Try
            _cn.Close()
        Catch ex As SqlException
            ' Controla el error de SQL al ejecutar el método
            Error_Class.ErrorDB(ex, _Err, _ErrorStr)
        Catch ex As Exception
            ' Controla el error de VB al ejecutar el método
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            _cn = Nothing
            _cmd = Nothing
            _dbTransaccion = Nothing
            _db = Nothing
        End Try
    End Sub
    Public Sub commit()
        Try
            _dbTransaccion.Commit()
        Catch ex As SqlException
            ' Controla el error de SQL al ejecutar el método
            Error_Class.ErrorDB(ex, _Err, _ErrorStr)
        Catch ex As Exception
            ' Controla el error de VB al ejecutar el método
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            ' Runs even when the commit fails, so the connection is always closed.
            Dispose()
        End Try
    End Sub
    Public Sub rollback()
        Try
            _dbTransaccion.Rollback()
        Catch ex As SqlException
            ' Controla el error de SQL al ejecutar el método
            Error_Class.ErrorDB(ex, _Err, _ErrorStr)
        Catch ex As Exception
            ' Controla el error de VB al ejecutar el método
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
        Finally
            Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Uses the "strConnSQL" connection. If anything fails here, cmd may be Nothing, so check
    ''' the error flag before using it.
    ''' </summary>
    Public Sub New()
        ' Abre una conexion para registrar la transaccion en la BD 
        Try
            TipoDB = "strConnSQL"
            _cn = _db.ConectaSqlDB(TipoDB)
            _cn.Open()
            _cmd = _cn.CreateCommand
            _dbTransaccion = _cn.BeginTransaction
            ' SqlClient rejects commands on a connection with a pending transaction unless the
            ' command carries that transaction.
            _cmd.Transaction = _dbTransaccion
        Catch ex As Exception
            ' Controla el error de VB al ejecutar el método
            _Err = True
            _ErrorStr = "El sistema se encuentra ocupado. Intente nuevamente. " & ex.Message
        End Try

    End Sub
    Public Sub New(ByVal _Tipo As String)
        'Abre una conexion para registrar la transaccion en la BD
        Try
            TipoDB = _Tipo
            _cn = _db.ConectaSqlDB(TipoDB)
            _cn.Open()
            _cmd = _cn.CreateCommand
            _dbTransaccion = _cn.BeginTransaction
            _cmd.Transaction = _dbTransaccion
        Catch ex As Exception
            ' Controla el error de VB al ejecutar el método
            _Err = True
            _ErrorStr = "El sistema se encuentra ocupado. Intente nuevamente. " & ex.Message
        End Try
    End Sub

End Class
