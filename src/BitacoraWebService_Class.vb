' Keeps a log of web-service messages for each interface type in the BitacoraWebService table,
' reached through the "strConnInterfaz" connection. Agrega inserts Mensaje stamped with the
' current time, Elimina deletes entries and Selecciona returns them as a DataSet. Each public
' method only calls its private counterpart. Set IDTipoInterfaz first; Selecciona can also use the
' date bounds and sort settings.
Option Strict Off
Option Explicit On

Public Class BitacoraWebService_Class
    Inherits EntidadGenerica_Class

    Private _IDTipoInterfaz As Integer
    Private _FechaHora As Date
    Private _Mensaje As String
    Private _FechaInicial As Date
    Private _FechaFinal As Date

    Public Property IDTipoInterfaz() As Integer
        Get
            IDTipoInterfaz = _IDTipoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDTipoInterfaz = Value
        End Set
    End Property

    Public Property Mensaje() As String
        Get
            Mensaje = _Mensaje
        End Get
        Set(ByVal Value As String)
            _Mensaje = Value
        End Set
    End Property

    Public Property FechaInicial() As Date
        Get
            FechaInicial = _FechaInicial
        End Get
        Set(ByVal Value As Date)
            _FechaInicial = Value
        End Set
    End Property

    Public Property FechaFinal() As Date
        Get
            FechaFinal = _FechaFinal
        End Get
        Set(ByVal Value As Date)
            _FechaFinal = Value
        End Set
    End Property

    Private Sub _Agrega()

        Dim db
        Dim sql As String

        db = TipoDB("strConnInterfaz")

        sql = "INSERT INTO BitacoraWebService(IDTipoInterfaz, FechaHora, Mensaje)"

        sql = sql & " VALUES(" & IDTipoInterfaz.ToString & ","
        sql = sql & FormateaFechaHora(Date.Now) & ","
        ' Single quotes are doubled so the message stays one SQL literal; O'Brien becomes
        ' 'O''Brien'.
        sql = sql & "'" & Replace(Mensaje, "'", "''") & "')"

        db.EjecutaDB(sql)

        ' Each operation copies the database error state into _Err and _ErrorStr, so check them
        ' after every call.
        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub

    Private Sub _Elimina()

        Dim db
        Dim sql As String

        db = TipoDB("strConnInterfaz")

        sql = "DELETE FROM BitacoraWebService"

        ' Removes every log row for the interface type, not a single entry.
        sql = sql & " WHERE IDTipoInterfaz = " & IDTipoInterfaz.ToString

        db.EjecutaDB(sql)

        _Err = db.Err
        _ErrorStr = db.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet

        Dim db
        Dim sql As String
        Dim dsTMP As DataSet

        db = TipoDB("strConnInterfaz")

        sql = "SELECT IDTipoInterfaz, FechaHora, Mensaje"

        sql = sql & " FROM BitacoraWebService"

        sql = sql & " WHERE IDTipoInterfaz = " & IDTipoInterfaz.ToString

        ' An unset Date equals Nothing (DateTime.MinValue), so that bound adds no condition; both
        ' bounds exclude their own instant.
        If Not FechaInicial = Nothing Then
            sql = sql & " AND FechaHora > " & FormateaFechaHora(FechaInicial)
        End If
        If Not FechaFinal = Nothing Then
            sql = sql & " AND FechaHora < " & FormateaFechaHora(FechaFinal)
        End If

        Dim campo As String = Nothing
        Dim tipo As String = Nothing
        ' Custom ordering applies only when both CampoOrdena and TipoOrdena are set.
        If Not CampoOrdena = Nothing And Not TipoOrdena = Nothing Then
            ' Only listed columns and directions reach the SQL: " fechahora " with "desc" gives
            ' ORDER BY FechaHora DESC, while any unmatched value falls back to ORDER BY FechaHora.
            campo = _ValorPermitido(CStr(CampoOrdena), "IDTipoInterfaz", "FechaHora", "Mensaje")
            tipo = _ValorPermitido(CStr(TipoOrdena), "ASC", "DESC")
        End If

        If campo IsNot Nothing AndAlso tipo IsNot Nothing Then
            sql = sql & " ORDER BY " & campo & " " & tipo
        Else
            sql = sql & " ORDER BY FechaHora"
        End If

        dsTMP = db.SeleccionaDB(sql, "BitacoraWebService")

        _Err = db.Err
        _ErrorStr = db.ErrorStr

        _Selecciona = dsTMP

    End Function

    ''' <summary>
    ''' Trims valor and compares it without regard to case, returning the listed spelling of the
    ''' first match, or Nothing when valor is Nothing or nothing matches.
    ''' </summary>
    Private Shared Function _ValorPermitido(ByVal valor As String, ByVal ParamArray permitidos() As String) As String
        If valor Is Nothing Then Return Nothing
        For Each permitido As String In permitidos
            If String.Equals(valor.Trim(), permitido, StringComparison.OrdinalIgnoreCase) Then Return permitido
        Next
        Return Nothing
    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

End Class
