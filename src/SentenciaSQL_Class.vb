' Runs the raw SQL held in SentenciaSql against the database object returned by
' TipoDB("strConnSQL"), either as a command (AgregaEliminaModifica) or as a query returning a
' DataSet (Selecciona). Once Comando is set, both paths pass it to the database object as an extra
' argument. After each call, that object's Err and ErrorStr are copied into this object's fields.
Imports LORSANIX.General_Module
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class SentenciaSQL_Class
    Inherits LORSANIX.EntidadGenerica_Class

    Private _Comando As Object
    Private _EsTransaccion As Boolean = False
    Private _SentenciaSql As String

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment, even Nothing, switches calls to the Comando overloads, and no member
            ' switches back.
            _EsTransaccion = True
        End Set
    End Property

    Public Property SentenciaSql() As String
        Get
            SentenciaSql = _SentenciaSql
        End Get
        Set(ByVal Value As String)
            _SentenciaSql = Value
        End Set
    End Property

    Private Sub _AgregaEliminaModifica()
        Dim DB As Object
        Dim sSentencia As String

        DB = TipoDB("strConnSQL")
        sSentencia = SentenciaSql

        If (_EsTransaccion) Then
            DB.EjecutaDB(sSentencia, Comando)
        Else
            DB.EjecutaDB(sSentencia)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim DB As Object
        Dim sSentencia As String
        Dim Datos As DataSet

        DB = TipoDB("strConnSQL")
        sSentencia = SentenciaSql

        ' ORDER BY is appended only when both CampoOrdena and TipoOrdena are set, and both values
        ' are inserted into the SQL text as given.
        If Not CampoOrdena = Nothing And Not TipoOrdena = Nothing Then
            sSentencia &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If (_EsTransaccion) Then
            Datos = DB.SeleccionaDB(sSentencia, "SentenciaSQL", Comando)
        Else
            Datos = DB.SeleccionaDB(sSentencia, "SentenciaSQL")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Datos
    End Function

    Public Sub AgregaEliminaModifica()
        _AgregaEliminaModifica()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

End Class
