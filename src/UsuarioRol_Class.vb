' Manages rows of the UsuarioRol table, each linking a user ID to a numeric role ID: it adds or
' deletes a link, lists and searches links joined to the Usuario and Rol tables for user and role
' names, and counts links. Each query is built as SQL text from the instance's key properties and
' the settings CampoBusca, ValorBusca, CampoOrdena and TipoOrdena, then run through the connection
' object returned by TipoDB("strConnSQL"). After every database call _Err and _ErrorStr are copied
' from that connection, so callers set IDUsuario and IDRol (or the search fields) first and check
' the error state afterwards. Public methods only forward to private ones, and string values are
' embedded with single quotes doubled.
Option Explicit On


Public Class UsuarioRol_Class
    Inherits EntidadGenerica_Class

#Region " Propiedades "
    ''' <summary>
    ''' IDUsuario and IDRol together identify one row; every insert, delete, key lookup and key
    ''' count reads both.
    ''' </summary>
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Private _IDUsuario As String

    ''' <summary>
    ''' Not written by Agrega; filled from the joined Usuario row by SeleccionaProceso.
    ''' </summary>
    Public Property NombreUsuario() As String
        Get
            Return _NombreUsuario
        End Get
        Set(ByVal Value As String)
            _NombreUsuario = Value
        End Set
    End Property
    Private _NombreUsuario As String

    ''' <summary>
    ''' In SeleccionaBuscaGeneral the value 0 means no role filter, because an Integer compared with
    ''' Nothing is compared with 0.
    ''' </summary>
    Public Property IDRol() As Integer
        Get
            Return _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    Private _IDRol As Integer

    ''' <summary>
    ''' Filled from the joined Rol row by SeleccionaProceso.
    ''' </summary>
    Public Property NombreRol() As String
        Get
            Return _NombreRol
        End Get
        Set(ByVal Value As String)
            _NombreRol = Value
        End Set
    End Property
    Private _NombreRol As String
#End Region
#Region "Metodos Usuario"
    ''' <summary>
    ''' Inserts the current IDUsuario/IDRol pair, and the outcome is read from _Err and _ErrorStr;
    ''' for example, IDUsuario "O'Neil" with IDRol 4 gives VALUES ('O''Neil',4).
    ''' </summary>
    Private Function _Agrega() As Boolean
        Dim strSQL As String
        Dim ConexDB As Object

        ConexDB = TipoDB("strConnSQL")

        strSQL = "INSERT INTO UsuarioRol(IDUsuario, IDRol) "
        strSQL += "VALUES ('" & Replace(IDUsuario, "'", "''") & "'," & IDRol.ToString & ")"

        ConexDB.EjecutaDB(strSQL)

        _Err = ConexDB.Err
        _ErrorStr = ConexDB.ErrorStr

    End Function


    ''' <summary>
    ''' Removes only the link matching both IDUsuario and IDRol, so other roles of the same user are
    ''' kept.
    ''' </summary>
    Private Function _Elimina() As Boolean
        Dim strSQL As String
        Dim ConexDB As Object

        ConexDB = TipoDB("strConnSQL")

        strSQL = "DELETE FROM UsuarioRol"
        strSQL += " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL += " AND IDRol = " & IDRol.ToString

        ConexDB.EjecutaDB(strSQL)

        _Err = ConexDB.Err
        _ErrorStr = ConexDB.ErrorStr

    End Function

    ''' <summary>
    ''' Lists all links; the INNER JOINs drop any UsuarioRol row whose user or role has no row in
    ''' Usuario or Rol, and the sort comes from _CadenaOrdena.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim strSQL As String
        Dim rsDatos As DataSet
        Dim ConexDB As Object

        ConexDB = TipoDB("strConnSQL")

        strSQL = "SELECT  UR.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, U.ApellidoMaterno, UR.IDRol, R.Nombre AS NombreRol"
        strSQL += " FROM UsuarioRol AS UR INNER JOIN"
        strSQL += " Usuario AS U ON UR.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL += " Rol AS R ON UR.IDRol = R.IDRol"
        strSQL += " ORDER BY " & _CadenaOrdena()

        rsDatos = ConexDB.SeleccionaDB(strSQL, "UsuarioRol")

        _Err = ConexDB.Err
        _ErrorStr = ConexDB.ErrorStr

        Return rsDatos

    End Function

    ''' <summary>
    ''' Same joined columns as Selecciona, restricted to the current key; SeleccionaProceso reads
    ''' the names from this result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim strSQL As System.Text.StringBuilder
        Dim rsDatos As DataSet
        Dim ConexDB As Object

        strSQL = New System.Text.StringBuilder

        ConexDB = TipoDB("strConnSQL")

        strSQL.Append("SELECT  UR.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, U.ApellidoMaterno, UR.IDRol, R.Nombre AS NombreRol")
        strSQL.Append(" FROM UsuarioRol AS UR INNER JOIN")
        strSQL.Append(" Usuario AS U ON UR.IDUsuario = U.IDUsuario INNER JOIN")
        strSQL.Append(" Rol AS R ON UR.IDRol = R.IDRol")
        strSQL.Append(" WHERE UR.IDUsuario = '")
        strSQL.Append(Replace(IDUsuario, "'", "''") & "'")
        strSQL.Append(" AND UR.IDRol = ")
        strSQL.Append(IDRol.ToString)

        rsDatos = ConexDB.SeleccionaDB(strSQL.ToString, "UsuarioRol")

        _Err = ConexDB.Err
        _ErrorStr = ConexDB.ErrorStr

        ConexDB = Nothing
        strSQL = Nothing

        Return rsDatos

    End Function

    ''' <summary>
    ''' Prefix search on the field named by CampoBusca; for example, CampoBusca "ApellidoPaterno"
    ''' with ValorBusca "Gar" adds AND U.ApellidoPaterno LIKE 'Gar%'. A "%" or "_" inside ValorBusca
    ''' still acts as a LIKE wildcard.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim strSQL As String
        Dim rsDatos As DataSet
        Dim ConexDB As Object

        ConexDB = TipoDB("strConnSQL")

        strSQL = "SELECT UR.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, U.ApellidoMaterno, UR.IDRol, R.Nombre AS NombreRol"
        strSQL += " FROM UsuarioRol AS UR INNER JOIN"
        strSQL += " Usuario AS U ON UR.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL += " Rol AS R ON UR.IDRol = R.IDRol"
        ' WHERE 1 = 1 lets each optional filter start with AND; when CampoBusca matches no case it
        ' stays the only condition and every link is returned.
        strSQL += " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDUsuario"
                strSQL += " AND UR.IDUsuario LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "NombreUsuario"
                strSQL += " AND U.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ApellidoPaterno"
                strSQL += " AND U.ApellidoPaterno LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ApellidoMaterno"
                strSQL += " AND U.ApellidoMaterno LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            ' A numeric ValorBusca is inserted as typed; otherwise the condition becomes UR.IDRol
            ' = NULL, which under SQL NULL comparison matches no row.
            Case "IDRol"
                strSQL += " AND UR.IDRol = " & If(IsNumeric(ValorBusca), ValorBusca, "NULL")
            Case "NombreRol"
                strSQL += " AND R.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        strSQL += " ORDER BY " & _CadenaOrdena()

        rsDatos = ConexDB.SeleccionaDB(strSQL, "UsuarioRol")

        _Err = ConexDB.Err
        _ErrorStr = ConexDB.ErrorStr

        Return rsDatos

    End Function

    ''' <summary>
    ''' Exact filter on whichever of IDUsuario and IDRol is set; with neither set, every link is
    ''' returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim strSQL As String
        Dim rsDatos As DataSet
        Dim ConexDB As Object

        ConexDB = TipoDB("strConnSQL")

        strSQL = "SELECT UR.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, U.ApellidoMaterno, UR.IDRol, R.Nombre AS NombreRol"
        strSQL += " FROM UsuarioRol AS UR INNER JOIN"
        strSQL += " Usuario AS U ON UR.IDUsuario = U.IDUsuario INNER JOIN"
        strSQL += " Rol AS R ON UR.IDRol = R.IDRol"
        strSQL += " WHERE 1 = 1"

        ' VB compares a String with Nothing as with the empty string, so "" also skips this
        ' filter.
        If IDUsuario <> Nothing Then
            strSQL += " AND UR.IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End If

        If IDRol <> Nothing Then
            strSQL += " AND UR.IDRol = " & IDRol.ToString
        End If

        ' Falls back to user and role order when either sort setting is empty, even if CampoOrdena
        ' alone is set.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL += " ORDER BY UR.IDUsuario, UR.IDRol"
        Else
            strSQL += " ORDER BY " & _CadenaOrdena()
        End If

        rsDatos = ConexDB.SeleccionaDB(strSQL, "UsuarioRol")

        _Err = ConexDB.Err
        _ErrorStr = ConexDB.ErrorStr

        Return rsDatos

    End Function

    ''' <summary>
    ''' Builds the ORDER BY list from CampoOrdena and TipoOrdena. Each comma-separated field and
    ''' each dot-separated part is bracket-quoted, so "UR.IDUsuario" becomes "[UR].[IDUsuario]".
    ''' Without CampoOrdena the order is by user and role.
    ''' </summary>
    Private Function _CadenaOrdena() As String
        If CampoOrdena = Nothing Then Return "UR.IDUsuario, UR.IDRol"
        Dim aCampos() As String = Convert.ToString(CampoOrdena).Split(","c)
        Dim strTipo As String = UCase(Trim(Convert.ToString(TipoOrdena)))

        For i As Integer = 0 To aCampos.Length - 1
            Dim aPartes() As String = aCampos(i).Trim().Split("."c)
            For j As Integer = 0 To aPartes.Length - 1
                Dim strParte As String = aPartes(j).Trim()
                ' An already bracketed part is unwrapped first, with "]]" turned back into "]", so
                ' "[R].[Nombre]" is not wrapped twice.
                If strParte.Length > 1 AndAlso strParte.StartsWith("[") AndAlso strParte.EndsWith("]") Then
                    strParte = strParte.Substring(1, strParte.Length - 2).Replace("]]", "]")
                End If
                ' Any remaining "]" is doubled inside the new brackets, e.g. "a]b" becomes
                ' "[a]]b]", keeping the whole part one bracketed identifier.
                aPartes(j) = "[" & strParte.Replace("]", "]]") & "]"
            Next
            aCampos(i) = String.Join(".", aPartes)
        Next

        ' Only ASC or DESC survive, in any case and with surrounding spaces trimmed; anything else
        ' becomes empty. The direction is appended once, so CampoOrdena "U.Nombre, R.Nombre" with
        ' TipoOrdena " desc" gives "[U].[Nombre], [R].[Nombre] DESC", which orders only the last
        ' field descending.
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
            strTipo = ""
        End If

        Return String.Join(", ", aCampos) & " " & strTipo
    End Function

    ''' <summary>
    ''' Maps a dropdown position to the CampoBusca name that _SeleccionaBusca recognizes; a position
    ''' outside 0 to 5 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strCampoSeleccion As String

        Select Case Seleccion
            Case TipoBusqueda.IDUsuario
                strCampoSeleccion = "IDUsuario"
            Case TipoBusqueda.NombreUsuario
                strCampoSeleccion = "NombreUsuario"
            Case TipoBusqueda.ApellidoPaterno
                strCampoSeleccion = "ApellidoPaterno"
            Case TipoBusqueda.ApellidoMaterno
                strCampoSeleccion = "ApellidoMaterno"
            Case TipoBusqueda.IDRol
                strCampoSeleccion = "IDRol"
            Case TipoBusqueda.NombreRol
                strCampoSeleccion = "NombreRol"
        End Select

        Return strCampoSeleccion

    End Function

    ''' <summary>
    ''' Loads NombreUsuario and NombreRol for the current key. If the lookup succeeds but finds no
    ''' row, it sets _Err itself and appends the IDs with no separator, so IDRol 3 and IDUsuario
    ''' "jlopez" end the message with "3jlopez".
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim rsDatos As DataSet
        Dim tblTabla As DataTable

        rsDatos = _SeleccionaLlave()
        If Not _Err Then
            tblTabla = rsDatos.Tables(0)
            If tblTabla.Rows.Count > 0 Then
                NombreUsuario = CStr(tblTabla.Rows(0).Item("NombreUsuario"))
                NombreRol = CStr(tblTabla.Rows(0).Item("NombreRol"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad UsuarioRol para el IDRol,IDUsuario "
                _ErrorStr += IDRol.ToString & IDUsuario
            End If
        End If

        If Not rsDatos Is Nothing Then
            rsDatos.Dispose()
            rsDatos = Nothing
        End If
        ' tblTabla is assigned only when the lookup succeeded, hence the Nothing check.
        If Not tblTabla Is Nothing Then
            tblTabla.Dispose()
            tblTabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' CuentaPorLlave counts rows for the exact pair, and CuentaPorUsuario counts every role linked
    ''' to IDUsuario.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String

        Select Case OpcionCuenta
            Case UsuarioRol_Class.OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL += " FROM UsuarioRol"
                strSQL += " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
                strSQL += " AND IDRol = " & IDRol.ToString
            Case UsuarioRol_Class.OpcionCuenta.CuentaPorUsuario
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL += " FROM UsuarioRol"
                strSQL += " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        End Select

        Return strSQL

    End Function

    ''' <summary>
    ''' Runs the query from _CreaCuentaCondicion and returns nRegistros from the first row; the
    ''' result is 0 when the query fails, returns no row or yields a NULL count.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegistros As Integer = 0
        Dim strSQL As String
        Dim rsDatos As DataSet
        Dim tblTabla As DataTable
        Dim ConexDB As Object
        Dim cadOuter As String

        ConexDB = TipoDB("strConnSQL")

        cadOuter = CadenaOuter()

        strSQL += _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        rsDatos = ConexDB.SeleccionaDB(strSQL, "UsuarioRol")

        ' _Err and _ErrorStr are copied from the connection after both a successful and a
        ' failed count.
        _Err = CBool(ConexDB.Err)
        _ErrorStr = CStr(ConexDB.ErrorStr)
        If Not ConexDB.err Then
            tblTabla = rsDatos.Tables(0)
            If tblTabla.Rows.Count > 0 Then
                ' IIf turns a NULL count into Nothing, and CInt(Nothing) gives 0.
                nRegistros = CInt(IIf(tblTabla.Rows(0).IsNull("nRegistros"), Nothing, tblTabla.Rows(0).Item("nRegistros")))
            End If
        End If

        If Not rsDatos Is Nothing Then
            rsDatos.Dispose()
            rsDatos = Nothing
        End If
        If Not tblTabla Is Nothing Then
            tblTabla.Dispose()
            tblTabla = Nothing
        End If

        ' The Integer count is widened to the Double return type.
        Return nRegistros

    End Function
#End Region
#Region "Metodos Publicos"
    Public Function Agrega() As Boolean
        Return _Agrega()
    End Function

    Public Function Elimina() As Boolean
        Return _Elimina()
    End Function

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' In the order of TipoBusqueda: the page maps the chosen position through ComboSeleccion.
        _ComboBusqueda("IDUsuario, NombreUsuario, ApellidoPaterno, ApellidoMaterno, IDRol, NombreRol", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region
#Region "Enumeraciones"
    ''' <summary>
    ''' Selects which count query _CreaCuentaCondicion builds.
    ''' </summary>
    Public Enum OpcionCuenta As Integer
        CuentaPorLlave = 0
        CuentaPorUsuario = 1
    End Enum

    ''' <summary>
    ''' Values match the positions in the ComboBusqueda list and, through _ComboSeleccion, the names
    ''' tested in _SeleccionaBusca.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDUsuario = 0
        NombreUsuario = 1
        ApellidoPaterno = 2
        ApellidoMaterno = 3
        IDRol = 4
        NombreRol = 5
    End Enum
#End Region
End Class
