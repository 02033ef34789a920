' Builds SQL statements for the OrigenImportacion table and runs them through the connection
' object that TipoDB("strConnInterfaz") returns. Callers set the properties first and then call
' Elimina, Modifica or Selecciona. Each public method hands off to a private counterpart, which
' builds the statement text from the current property values and then copies the connection's Err
' and ErrorStr into the inherited _Err and _ErrorStr. The column list that Selecciona reads
' depends on the strProyecto app setting. The caller's sort order is used only if it passes a
' pattern check.
Imports System.Text.RegularExpressions

Public Class OrigenImportacion_Class
    Inherits EmpresaGenerica_Class

    Private _IDOrigen As String
    Private _IDOrigenAux As Long
    Private _IDTipoOrigen As Integer
    Private _IDPrioridad As Integer
    Private _IDZona As Integer
    Private _IDTipoAfectacion As String
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Value matched in WHERE clauses. It is kept apart from _IDEstadoInterfaz, which is the value
    ''' written by SET, so a single update can move rows from one state to another.
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    ''' <summary>
    ''' Cut-off for deletion and cancellation. It is also the new DateTime value that
    ''' CondicionOrigenEdoIntFecha writes.
    ''' </summary>
    Private _FechaHora As Date
    ''' <summary>
    ''' FechaHoraInicial and FechaHoraFinal bound an inclusive DateTime range. Only the
    ''' CondicionOrigenEdoIntFecha update reads them.
    ''' </summary>
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date

    Public Sub New()
    End Sub

    Public Enum TipoEliminacion
        CondicionEstadoInterfaz
        CondicionFecha
    End Enum

    Public Enum TipoModificacion
        CancelaOrigenAntiguo
        CondicionEstadoInterfaz
        CondicionOrigenEdoIntFecha
    End Enum

    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property

    Public Property IDOrigenAux() As Long
        Get
            Return _IDOrigenAux
        End Get
        Set(ByVal Value As Long)
            _IDOrigenAux = Value
        End Set
    End Property

    Public Property IDTipoOrigen() As Integer
        Get
            Return _IDTipoOrigen
        End Get
        Set(ByVal Value As Integer)
            _IDTipoOrigen = Value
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

    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Public Property FechaHoraInicial() As Date
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Value As Date)
            _FechaHoraInicial = Value
        End Set
    End Property

    Public Property FechaHoraFinal() As Date
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Value As Date)
            _FechaHoraFinal = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts from a bare DELETE, and each defined enum value appends one WHERE condition taken
    ''' from the current properties.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String

        Dim strCadena As String

        strCadena = "DELETE FROM OrigenImportacion"
        Select Case TipoEliminacion

            Case TipoEliminacion.CondicionEstadoInterfaz
                strCadena = strCadena & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

            Case TipoEliminacion.CondicionFecha
                ' Strict less-than: a row whose DateTime equals the formatted FechaHora is kept.
                ' This uses FormateaFecha, while the statement that stamps a new timestamp uses
                ' FormateaFechaHora.
                strCadena = strCadena & " WHERE DateTime < " & FormateaFecha(FechaHora)

        End Select

        Return strCadena
    End Function

    ''' <summary>
    ''' Opens a connection for each call. The result is known only through _Err and _ErrorStr, so
    ''' callers read the error state after Elimina returns.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)

        Dim objConn As Object
        Dim strCadena As String

        objConn = TipoDB("strConnInterfaz")
        strCadena = _CreaCadenaEliminacion(TipoEliminacion)
        objConn.EjecutaDB(strCadena)
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr

    End Sub

    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String

        Dim strCadena As String

        strCadena = "UPDATE OrigenImportacion SET "
        Select Case TipoModificacion

            ' Writes IDEstadoInterfaz to every row in state 1 or 4 that is older than FechaHora.
            ' IDEstadoInterfazCondicion plays no part in this case.
            Case TipoModificacion.CancelaOrigenAntiguo
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strCadena = strCadena & " WHERE IDEstadoInterfaz IN (1,4)"
                strCadena = strCadena & " AND DateTime < " & FormateaFecha(FechaHora)

            ' Bulk state change. For example, with IDEstadoInterfazCondicion = 1 and
            ' IDEstadoInterfaz = 2 the text becomes "UPDATE OrigenImportacion SET
            ' IDEstadoInterfaz = 2 WHERE IDEstadoInterfaz = 1".
            Case TipoModificacion.CondicionEstadoInterfaz
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strCadena = strCadena & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

            ' Changes one origin only if it is in the condition state and its DateTime falls
            ' within FechaHoraInicial..FechaHoraFinal, both ends included. It sets the new state
            ' and restamps DateTime with FechaHora.
            Case TipoModificacion.CondicionOrigenEdoIntFecha
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString & ","
                strCadena = strCadena & " DateTime = " & FormateaFechaHora(FechaHora)
                ' Doubling single quotes keeps the ID as one string literal, so O'X becomes
                ' 'O''X'.
                strCadena = strCadena & " WHERE IDOrigen = '" & Replace(IDOrigen, "'", "''") & "'"
                strCadena = strCadena & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                strCadena = strCadena & " AND (DateTime >= " & FormateaFechaHora(FechaHoraInicial)
                strCadena = strCadena & " AND DateTime <= " & FormateaFechaHora(FechaHoraFinal) & ")"

        End Select

        Return strCadena

    End Function

    Private Sub _Modifica(ByVal TipoModificacion As TipoModificacion)

        Dim objConn As Object
        Dim strCadena As String

        objConn = TipoDB("strConnInterfaz")
        strCadena = _CreaCadenaModificacion(TipoModificacion)
        objConn.EjecutaDB(strCadena)
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
    End Sub

    ''' <summary>
    ''' Reads the first strProyecto value from the app settings. That value chooses which optional
    ''' columns the query returns.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim objConn As Object
        Dim strProyecto As String
        Dim dtsTabla As DataSet
        Dim strCadena As String

        strProyecto = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)


        objConn = TipoDB("strConnInterfaz")
        strCadena = "SELECT IDOrigen, IDTipoOrigen, IDPrioridad,"
        strCadena = strCadena & " IDZona, Nombre, RazonSocial,"
        strCadena = strCadena & " RFC, CalleNumero, ColoniaPoblacion, DelegacionMunicipio,"
        strCadena = strCadena & " EstadoFederativo, Pais, CodigoPostal, Lada, Telefono1, Telefono2, Fax,"
        Select Case strProyecto

            Case "VELLERA"
                strCadena = strCadena & " CorreoElectronico, Contacto, Observacion, Nota1, Nota2,"

            ' The SERVICIAL list leaves out Contacto, so the resulting table has no such column.
            ' VELLERA and every other project name get the same list.
            Case "SERVICIAL"
                strCadena = strCadena & " CorreoElectronico, Observacion, Nota1, Nota2,"

            Case Else
                strCadena = strCadena & " CorreoElectronico, Contacto, Observacion, Nota1, Nota2,"
        End Select
        strCadena = strCadena & " IDTipoAfectacion, IDEstadoInterfaz, DateTime"
        strCadena = strCadena & " FROM OrigenImportacion"
        ' With "1=1" in place, each optional filter can be appended with AND whether or not an
        ' earlier filter was added.
        strCadena = strCadena & " WHERE 1=1"
        ' For an Integer, Nothing compares as 0, so a condition of 0 means "no state filter" and
        ' state 0 cannot be selected.
        If IDEstadoInterfazCondicion <> Nothing Then strCadena = strCadena & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        ' Falls back to the default order if either sort value is Nothing or empty, or if the pair
        ' fails _OrdenValido.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _OrdenValido(CampoOrdena, TipoOrdena) Then
            strCadena = strCadena & " ORDER BY IDOrigen, DateTime"
        Else
            ' For example, CampoOrdena "IDZona" with TipoOrdena "DESC" appends " ORDER BY IDZona
            ' DESC".
            strCadena = strCadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        dtsTabla = objConn.SeleccionaDB(strCadena, "OrigenImportacion")
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
        Return dtsTabla

    End Function

    ''' <summary>
    ''' Campo must be one or more comma-separated word identifiers, each optionally in brackets and
    ''' followed by ASC or DESC. Tipo must be exactly ASC or DESC, ignoring case and surrounding
    ''' spaces. "IDZona, [Nombre] ASC" passes, but "IDZona;x" fails because of the semicolon.
    ''' </summary>
    Private Shared Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
        Return Regex.IsMatch(Campo, "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) _
            AndAlso Regex.IsMatch(Tipo, "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
    End Function

    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

End Class
