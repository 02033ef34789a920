' Wraps one ODBC connection and its open transaction, so callers run statements through the
' exposed command and then finish with commit or rollback. A constructor opens the connection,
' creates the command and ties it to a new transaction. Commit and rollback both close and release
' everything afterwards, so each object serves a single transaction. ODBC errors are handled by
' the helper object, and its error code and text are copied into the inherited error fields.
Imports System.Data.Odbc

Public Class DBOdbcTransaccion_Class
    Inherits ErrorGenerica_Class

    Private _db As New DBOdbc_Class
    Private _cn As OdbcConnection
    Private _dbTransaccion As OdbcTransaction 'esto se manda a llamar si hay problemas
    Private _cmd As OdbcCommand
    Private _TipoDB As String

    Public Property cmd() As OdbcCommand
        Get
            Return _cmd
        End Get
        Set(ByVal value As OdbcCommand)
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

    Public Sub Dispose()
        Try
            ' A failed close is ignored so the references below are still cleared.
            _cn.Close()
        Catch ex As Exception
        End Try
        _cn = Nothing
        _cmd = Nothing
        _dbTransaccion = Nothing
        _db = Nothing
    End Sub

    Public Sub commit()
        Try
            _dbTransaccion.Commit()
        Catch ex As OdbcException
            _db.ErrorDB(ex)
        Catch ex As Exception
            ' Not an ODBC error, so _db cannot translate it; it is recorded here instead.
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
            Dispose()
            Exit Sub
        End Try

        ' Reached both on success and after an ODBC failure, so the helper's error state becomes
        ' this object's.
        _Err = _db.Err
        _ErrorStr = _db.ErrorStr

        Dispose()
    End Sub

    Public Sub rollback()
        Try
            _dbTransaccion.Rollback()
        Catch ex As OdbcException
            _db.ErrorDB(ex)
        Catch ex As Exception
            ' Not an ODBC error, so _db cannot translate it; it is recorded here instead.
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
            Dispose()
            Exit Sub
        End Try

        _Err = _db.Err
        _ErrorStr = _db.ErrorStr

        Dispose()
    End Sub

    Sub New()
        _cn = _db.ConectaOdbcDB("strConnSQL")
        _cn.Open()
        _cmd = _cn.CreateCommand()
        _dbTransaccion = _cn.BeginTransaction()
        ' ODBC commands must carry the pending transaction of their connection, so statements run
        ' through cmd join it.
        _cmd.Transaction = _dbTransaccion
    End Sub

    Sub New(ByVal _Tipo As String)
        TipoDB = _Tipo
        ' The name given here takes the place of strConnSQL in the default constructor.
        _cn = _db.ConectaOdbcDB(TipoDB)
        _cn.Open()
        _cmd = _cn.CreateCommand()
        _dbTransaccion = _cn.BeginTransaction()
        _cmd.Transaction = _dbTransaccion
    End Sub
End Class
