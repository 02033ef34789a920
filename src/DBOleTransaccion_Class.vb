' Wraps one OLE DB connection and its transaction. A constructor opens the connection, starts a
' transaction and binds it to a single command, which callers run through cmd. Then commit or
' rollback ends the transaction and calls Dispose, so each instance serves one transaction. Errors
' end up in the inherited _Err and _ErrorStr.
Imports System.Data.Odbc
Imports System.Data.OleDb
Public Class DBOleTransaccion_Class
    Inherits ErrorGenerica_Class
    Private _db As DBOle_Class
    Private _cn As OleDbConnection
    Private _dbTransaccion As OleDbTransaction
    Private _cmd As OleDbCommand
    Private _TipoDB As String

    Public Property cmd() As OleDbCommand
        Get
            Return _cmd
        End Get
        Set(ByVal value As OleDbCommand)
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
        ' Failures while closing are ignored, so the fields below are always cleared.
        Try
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
        Catch ex As OleDbException
            _db.ErrorDB(ex)
        Catch ex As Exception
            ' Not an OLE DB error, so _db cannot translate it; it is recorded here instead.
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
            Dispose()
            Exit Sub
        End Try
        ' After an OleDbException, _db.ErrorDB has recorded it, so its Err and ErrorStr are copied
        ' here; on success they carry whatever _db holds.
        _Err = _db.Err
        _ErrorStr = _db.ErrorStr
        Dispose()
    End Sub
    Public Sub rollback()
        Try
            _dbTransaccion.Rollback()
        Catch ex As OleDbException
            _db.ErrorDB(ex)
        Catch ex As Exception
            ' Not an OLE DB error, so _db cannot translate it; it is recorded here instead.
            Error_Class.ErrorGral(ex, _Err, _ErrorStr)
            Dispose()
            Exit Sub
        End Try
        _Err = _db.Err
        _ErrorStr = _db.ErrorStr
        Dispose()
    End Sub
    Public Sub New()
        _db = New DBOle_Class
        ' With no argument, the fixed name "strConnSQL" is passed instead of TipoDB.
        _cn = _db.ConectaOleDB("strConnSQL")
        _cn.Open()
        _cmd = _cn.CreateCommand
        _dbTransaccion = _cn.BeginTransaction
        ' OLE DB refuses to execute a command on a connection with a pending transaction unless
        ' the command is enlisted in it.
        _cmd.Transaction = _dbTransaccion
    End Sub
    Public Sub New(ByVal _Tipo As String)
        _db = New DBOle_Class
        TipoDB = _Tipo
        _cn = _db.ConectaOleDB(TipoDB)
        _cn.Open()
        _cmd = _cn.CreateCommand
        _dbTransaccion = _cn.BeginTransaction
        _cmd.Transaction = _dbTransaccion
    End Sub
End Class
