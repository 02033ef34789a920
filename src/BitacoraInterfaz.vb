''' <summary>
''' Writes, deletes and reads log rows in the BitacoraInterfaz table over the strConnInterfaz
''' connection, one interface type at a time, keyed by IDTipoInterfaz. Each public method forwards
''' to a private one. That private method builds a SQL string, runs it through the object TipoDB
''' returns, and copies that object's Err and ErrorStr into _Err and _ErrorStr, so callers read the
''' error state after every call. Set IDTipoInterfaz before any call. Mensaje feeds only Agrega,
''' while FechaInicial, FechaFinal, CampoOrdena and TipoOrdena shape only Selecciona.
''' </summary>
Public Class BitacoraInterfaz_Class
    Inherits EntidadGenerica_Class
    Private _IDTipoInterfaz As Integer
    Private _FechaHora As DateTime
    Private _Mensaje As String
    Private _FechaInicial As DateTime
    Private _FechaFinal As DateTime
    Public Property IDTipoInterfaz() As Integer
        Get
            Return _IDTipoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDTipoInterfaz = Value
        End Set
    End Property
    Public Property Mensaje() As String
        Get
            Return _Mensaje
        End Get
        Set(ByVal Value As String)
            _Mensaje = Value
        End Set
    End Property
    Public Property FechaInicial() As DateTime
        Get
            Return _FechaInicial
        End Get
        Set(ByVal value As DateTime)
            _FechaInicial = value
        End Set
    End Property
    Public Property FechaFinal() As DateTime
        Get
            Return _FechaFinal
        End Get
        Set(ByVal value As DateTime)
            _FechaFinal = value
        End Set
    End Property
    Private Sub _Agrega()
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnInterfaz")

        strSQL = "INSERT INTO BitacoraInterfaz(IDTipoInterfaz, Fecha, Mensaje)"
        ' The row's timestamp comes from Date.Now at the moment of the call, not from any
        ' property. Single quotes in Mensaje are doubled so the text stays one SQL literal.
        strSQL &= " VALUES(" & Me.IDTipoInterfaz.ToString() & ","
        strSQL &= FormateaFechaHora(Date.Now) & ","
        strSQL &= "'" & Replace(Mensaje, "'", "''") & "')"

        DB.EjecutaDB(strSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    Private Sub _Elimina()
        Dim DB As Object
        Dim strSQL As String

        DB = TipoDB("strConnInterfaz")

        ' Removes every log row for the current IDTipoInterfaz; FechaInicial and FechaFinal do not
        ' limit it.
        strSQL = "DELETE FROM BitacoraInterfaz"
        strSQL &= " WHERE IDTipoInterfaz = " & Me.IDTipoInterfaz.ToString()

        DB.EjecutaDB(strSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
    Private Function _Selecciona() As DataSet
        Dim DB As Object
        Dim Ds As DataSet
        Dim strSQL As String

        DB = TipoDB("strConnInterfaz")

        strSQL = "SELECT IDTipoInterfaz, Fecha, Mensaje"
        strSQL &= " FROM BitacoraInterfaz"
        strSQL &= " WHERE IDTipoInterfaz = " & Me.IDTipoInterfaz.ToString()

        ' An unset DateTime equals Nothing (DateTime.MinValue), so leaving a bound unset drops
        ' that filter; both bounds are exclusive.
        If FechaInicial <> Nothing Then _
            strSQL &= " AND Fecha > " & FormateaFechaHora(FechaInicial)


        If FechaFinal <> Nothing Then _
            strSQL &= " AND Fecha < " & FormateaFechaHora(FechaFinal)
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing AndAlso _OrdenValido() Then
            strSQL &= " ORDER BY " & Trim(CampoOrdena) & " " & UCase(Trim(TipoOrdena))
        Else
            strSQL &= " ORDER BY Fecha"
        End If


        Ds = DB.SeleccionaDB(strSQL, "BitacoraInterfaz")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Ds
    End Function
    Private Function _OrdenValido() As Boolean
        Dim Campos As String() = {"IDTipoInterfaz", "Fecha", "Mensaje"}
        ' Example: CampoOrdena " fecha " with TipoOrdena "desc" gives DESC and matches Fecha
        ' ignoring case, so the query ends in ORDER BY fecha DESC. Any other direction or column
        ' falls back to ORDER BY Fecha.
        Dim strDireccion As String = UCase(Trim(TipoOrdena))
        If strDireccion <> "ASC" And strDireccion <> "DESC" Then Return False
        For Each strCampo As String In Campos
            If String.Compare(strCampo, Trim(CampoOrdena), True) = 0 Then Return True
        Next
        Return False
    End Function
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
End Class
