' Maintains the DestinoImportacion table over the strConnInterfaz connection: it deletes rows,
' updates their interface state, and lists import destinations. Elimina and Modifica take an enum
' that picks which WHERE clause _CreaCadenaEliminacion or _CreaCadenaModificacion appends, so each
' enum value reads a different set of properties. The builders only return text; _Elimina and
' _Modifica run it and copy the database object's Err and ErrorStr into _Err and _ErrorStr. The
' Imports below is compiled only when the PocketPC symbol is not defined, and _Selecciona names
' ConfigurationSettings in full anyway.
#If Not PocketPC Then
Imports System.Configuration.ConfigurationSettings
#End If
Public Class DestinoImportacion_Class
    Inherits EmpresaGenerica_Class
    ''' <summary>
    ''' Each member chooses a delete filter: rows whose IDEstadoInterfaz equals
    ''' IDEstadoInterfazCondicion, or rows whose DateTime is earlier than FechaHora.
    ''' </summary>
    Public Enum TipoEliminacion
        CondicionEstadoInterfaz
        CondicionFecha
    End Enum
    Public Enum TipoModificacion
        CancelaDestinoAntiguo
        CondicionEstadoInterfaz
        CondicionDestinoEdoIntFecha
    End Enum

    Private _IDDestino As String
    Private _IDDestinoAux As Long
    Private _IDTipoDestino As Integer
    Private _IDPrioridad As Integer
    Private _IDZona As Integer
    Private _IDTipoAfectacion As String
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Value matched against the state column in filters. IDEstadoInterfaz, by contrast, is the
    ''' value that updates write.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    Private _FechaHora As DateTime ' Campo DateTime de la tabla
    Private _FechaHoraInicial As DateTime
    Private _FechaHoraFinal As DateTime

    Public Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property
    Public Property IDDestinoAux() As Long
        Get
            Return _IDDestinoAux
        End Get
        Set(ByVal Value As Long)
            _IDDestinoAux = Value
        End Set
    End Property
    Public Property IDTipoDestino() As Integer
        Get
            Return _IDTipoDestino
        End Get
        Set(ByVal Value As Integer)
            _IDTipoDestino = Value
        End Set
    End Property
    Public Property IDPrioridad() As Integer
        Get
            Return _IDPrioridad
        End Get
        Set(ByVal Value As Integer)
            _IDPrioridad = Value
        End Set
    End Property
    Public Property IDZona() As Integer
        Get
            Return _IDZona
        End Get
        Set(ByVal Value As Integer)
            _IDZona = Value
        End Set
    End Property
    Public Property IDTipoAfectacion() As String
        Get
            Return _IDTipoAfectacion
        End Get
        Set(ByVal Value As String)
            _IDTipoAfectacion = Value
        End Set
    End Property
    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property
    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
        End Set
    End Property
    Public Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As DateTime)
            _FechaHora = Value
        End Set
    End Property
    Public Property FechaHoraInicial() As DateTime
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal value As DateTime)
            _FechaHoraInicial = value
        End Set
    End Property
    Public Property FechaHoraFinal() As DateTime
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal value As DateTime)
            _FechaHoraFinal = value
        End Set
    End Property

#Region "Eliminación"
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim strSQL As String

        strSQL = "DELETE FROM DestinoImportacion"

        ' A TipoEliminacion outside the two cases leaves the statement with no WHERE clause, so it
        ' would delete every row.
        Select Case TipoEliminacion
            Case Me.TipoEliminacion.CondicionEstadoInterfaz
                strSQL &= " WHERE IDEstadoInterfaz = " _
                    & Me.IDEstadoInterfazCondicion.ToString

            Case Me.TipoEliminacion.CondicionFecha
                ' The cutoff is formatted with FormateaFecha, as in CancelaDestinoAntiguo. Only
                ' CondicionDestinoEdoIntFecha uses FormateaFechaHora.
                strSQL &= " WHERE DateTime < " & FormateaFecha(Me.FechaHora)
        End Select
        Return (strSQL)
    End Function
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim DB As Object
        Dim strSQL As String


        DB = TipoDB("strConnInterfaz")

        strSQL = _CreaCadenaEliminacion(TipoEliminacion)

        DB.EjecutaDB(strSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
#End Region

#Region "Modificación"
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim strSQL As String

        strSQL = "UPDATE DestinoImportacion SET "
        Select Case TipoModificacion
            ' Sets IDEstadoInterfaz on every row still in state 1 or 4 and dated before FechaHora;
            ' rows in any other state keep theirs.
            Case Me.TipoModificacion.CancelaDestinoAntiguo
                strSQL &= " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
                strSQL &= " WHERE IDEstadoInterfaz IN (1,4)"
                strSQL &= " AND DateTime < " & FormateaFecha(Me.FechaHora)

            Case Me.TipoModificacion.CondicionEstadoInterfaz
                strSQL &= " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
                strSQL &= " WHERE IDEstadoInterfaz = " _
                    & Me.IDEstadoInterfazCondicion.ToString

            ' Needs IDDestino, IDEstadoInterfazCondicion, FechaHoraInicial, FechaHoraFinal and the
            ' new FechaHora all set. An unset bound is not skipped but sent as DateTime.MinValue,
            ' and both ends of the range are inclusive. Each matched row's DateTime is overwritten
            ' with FechaHora, which can move it out of the range for a repeated call.
            Case Me.TipoModificacion.CondicionDestinoEdoIntFecha
                strSQL &= " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString & ","
                strSQL &= " DateTime = " & FormateaFechaHora(Me.FechaHora)
                strSQL &= " WHERE IDDestino = '" & Replace(Me.IDDestino, "'", "''") & "'"
                strSQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
                strSQL &= " AND (DateTime >= " & FormateaFechaHora(Me.FechaHoraInicial)
                strSQL &= " AND DateTime <= " & FormateaFechaHora(Me.FechaHoraFinal) & ")"
        End Select
        Return (strSQL)
    End Function
    Private Sub _Modifica(ByVal TipoModificacion As TipoModificacion)
        Dim DB As Object
        Dim strSQL As String


        DB = TipoDB("strConnInterfaz")

        strSQL = _CreaCadenaModificacion(TipoModificacion)

        DB.EjecutaDB(strSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub
#End Region

#Region "Selección"
    Private Function _Selecciona() As DataSet
        Dim DB As Object
        Dim strSQL As String
        Dim Ds As DataSet
        Dim strProyecto As String

        ' Reads the first value of the strProyecto application setting. If the key is absent,
        ' GetValues returns Nothing and this line throws.
        strProyecto = CType(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0), String)
        DB = TipoDB("strConnInterfaz")

        strSQL = "SELECT IDDestino, IDTipoDestino, IDPrioridad,"
        strSQL &= " IDZona, Nombre, RazonSocial,"
        strSQL &= " RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio,"
        strSQL &= " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax,"

        ' Only one configured project value drops Contacto from the column list; the first branch
        ' and the Else branch select the same columns.
        If strProyecto = "VELLERA" Then
            strSQL &= " CorreoElectronico, Contacto, Observacion, Nota1, Nota2,"
        ElseIf strProyecto = "SERVICIAL" Then
            strSQL &= " CorreoElectronico, Observacion, Nota1, Nota2,"
        Else
            strSQL &= " CorreoElectronico, Contacto, Observacion, Nota1, Nota2,"
        End If

        strSQL &= " IDTipoAfectacion, IDEstadoInterfaz, DateTime"
        strSQL &= " FROM DestinoImportacion"
        ' WHERE 1=1 lets the optional state filter start with AND whether or not it is added.
        strSQL &= " WHERE 1=1"


        ' The Integer converts to Boolean, so 0 means no state filter and any other value filters
        ' on it: 2 appends " AND IDEstadoInterfaz = 2".
        If Me.IDEstadoInterfazCondicion Then _
            strSQL &= " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString

        ' CampoOrdena and TipoOrdena are used only when _OrdenValido accepts them; otherwise rows
        ' are ordered by IDDestino, then DateTime.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing AndAlso _OrdenValido() Then
            strSQL &= " ORDER BY " & Trim(CampoOrdena) & " " & UCase(Trim(TipoOrdena))
        Else
            strSQL &= " ORDER BY IDDestino, DateTime"
        End If

        Ds = DB.SeleccionaDB(strSQL, "DestinoImportacion")
        _Err = DB.Err()
        _ErrorStr = DB.ErrorStr

        Return (Ds)
    End Function
    Private Function _OrdenValido() As Boolean
        ' The list includes Contacto even when the project branch leaves it out of the SELECT.
        ' Matching ignores case and surrounding spaces, and the direction must be ASC or DESC.
        Dim Campos As String() = {"IDDestino", "IDTipoDestino", "IDPrioridad", "IDZona", "Nombre", "RazonSocial", _
            "RFC", "CalleNumero", "ColoniaPoblacion", "DelegacionMunicipio", "EstadoFederativo", "Pais", _
            "CodigoPostal", "Lada", "Telefono1", "Telefono2", "Fax", "CorreoElectronico", "Contacto", _
            "Observacion", "Nota1", "Nota2", "IDTipoAfectacion", "IDEstadoInterfaz", "DateTime"}
        Dim strDireccion As String = UCase(Trim(TipoOrdena))
        If strDireccion <> "ASC" And strDireccion <> "DESC" Then Return False
        For Each strCampo As String In Campos
            If String.Compare(strCampo, Trim(CampoOrdena), True) = 0 Then Return True
        Next
        Return False
    End Function
#End Region

#Region "Interfaz pública"
    ''' <summary>
    ''' Overloads lets this Elimina sit beside any same-named member inherited from
    ''' EmpresaGenerica_Class.
    ''' </summary>
    Public Overloads Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub
    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub
    Public Function Selecciona() As DataSet
        Return (_Selecciona)
    End Function
#End Region
End Class
