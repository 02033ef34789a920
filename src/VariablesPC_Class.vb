' Stores per-user named string values in the VariablesPC table, one row per IDUsuario and
' NombreVariable pair. The three properties hold the current key and value. Public overloads
' either set them from arguments or use what is already set, then call a private routine that
' builds SQL text with single quotes doubled by _SinComillas. Each routine runs that text through
' the handler from TipoDB("strConnSQL") and copies its Err and ErrorStr into _Err and _ErrorStr,
' so callers read the result from the inherited error state. Escribe adds an insert-or-update on
' top of the keyed lookup in _SeleccionaProceso, and ObtieneValor reads one value through the same
' lookup.
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Imports System.Text

Public Class VariablesPC_Class
    Inherits EntidadGenerica_Class
    'http://msdn.microsoft.com/es-es/library/5f3s8xsd(VS.80).aspx

    'Propiedades
    Private _IDUsuario As String
    Public Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get

        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set

    End Property

    Private _NombreVariable As String
    Public Property NombreVariable() As String
        Get
            NombreVariable = _NombreVariable
        End Get

        Set(ByVal Value As String)
            _NombreVariable = Value
        End Set

    End Property

    Private _Valor As String
    Public Property Valor() As String
        Get
            Valor = _Valor
        End Get

        Set(ByVal Value As String)
            _Valor = Value
        End Set

    End Property

    'Métodos
    Private Function _SinComillas(ByVal sValor As String) As String
        ' Doubles each single quote so the value stays inside its '...' literal: it's becomes
        ' it''s. Nothing passes through and appends as nothing, so a missing property is written
        ' as the empty literal ''.
        If sValor Is Nothing Then Return Nothing
        Return sValor.Replace("'", "''")
    End Function

    Private Function _ClausulaOrden() As String
        ' Falls back to IDUsuario order when either the field or the direction is unset. Otherwise
        ' the field is bracketed as an identifier, and the direction is added only if it reads ASC
        ' or DESC after trimming and upper-casing. Example: CampoOrdena "[Valor]" with TipoOrdena
        ' " desc" gives " ORDER BY [Valor] DESC", while TipoOrdena "abajo" gives " ORDER BY
        ' [Valor]".
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then Return " ORDER BY IDUsuario"
        Dim sCampo As String = CStr(Me.CampoOrdena).Trim()
        ' Removes one pair of enclosing brackets, so a name that already arrives bracketed is not
        ' wrapped twice.
        If sCampo.Length > 1 AndAlso sCampo.StartsWith("[") AndAlso sCampo.EndsWith("]") Then
            sCampo = sCampo.Substring(1, sCampo.Length - 2)
        End If
        Dim sTipo As String = CStr(Me.TipoOrdena).Trim().ToUpperInvariant()
        Dim sbOrden As StringBuilder = New StringBuilder
        sbOrden.Append(" ORDER BY [")
        ' Doubling ] is how a closing bracket is written inside a bracketed SQL Server name, so a
        ' field a]b becomes [a]]b].
        sbOrden.Append(sCampo.Replace("]", "]]"))
        sbOrden.Append("]")
        If sTipo = "ASC" Or sTipo = "DESC" Then
            sbOrden.Append(" ")
            sbOrden.Append(sTipo)
        End If
        Return sbOrden.ToString
    End Function

    Private Sub _Agrega()

        Dim sbSQL As StringBuilder = New StringBuilder
        Dim dbManejador = TipoDB("strConnSQL")

        ' Inserts without looking for an existing row; Escribe is the call that looks first.
        sbSQL.Append("INSERT INTO VariablesPC(IDUsuario,NombreVariable,Valor)")
        sbSQL.Append(" VALUES ('")
        sbSQL.Append(_SinComillas(Me.IDUsuario))
        sbSQL.Append("','")
        sbSQL.Append(_SinComillas(Me.NombreVariable))
        sbSQL.Append("','")
        sbSQL.Append(_SinComillas(Me.Valor))
        sbSQL.Append("')")

        dbManejador.EjecutaDB(sbSQL.ToString)

        _Err = dbManejador.Err
        _ErrorStr = dbManejador.ErrorStr
        dbManejador = Nothing
        sbSQL = Nothing

    End Sub

    Private Sub _Elimina()

        Dim sbSQL As StringBuilder = New StringBuilder
        Dim dbManejador = TipoDB("strConnSQL")

        ' Deletes only the row whose IDUsuario and NombreVariable both match the current
        ' properties.
        sbSQL.Append("DELETE FROM VariablesPC")
        sbSQL.Append(" WHERE IDUsuario = '")
        sbSQL.Append(_SinComillas(Me.IDUsuario))
        sbSQL.Append("'")
        sbSQL.Append(" AND NombreVariable = '")
        sbSQL.Append(_SinComillas(Me.NombreVariable))
        sbSQL.Append("'")

        dbManejador.EjecutaDB(sbSQL.ToString)

        _Err = dbManejador.Err
        _ErrorStr = dbManejador.ErrorStr
        dbManejador = Nothing
        sbSQL = Nothing

    End Sub

    ''' <summary>
    ''' Chooses which rows _CreaCadenaElimina targets; PorValor ignores the user and removes
    ''' matching Valor rows for every user.
    ''' </summary>
    Public Enum TipoEliminacion
        PorUsuario
        PorValor
        PorUsuarioNombreVariable
    End Enum

#Region "EliminaPorValor"
    Private Function _CreaCadenaElimina(ByVal OpcionElimina As TipoEliminacion) As String

        Dim sSQL As String = Nothing

        Select Case OpcionElimina
            Case TipoEliminacion.PorUsuario
                sSQL = "DELETE FROM VariablesPC" + vbCrLf + _
                        " WHERE IDUsuario = '" + _SinComillas(Me.IDUsuario) + "'"
            Case TipoEliminacion.PorValor
                sSQL = "DELETE FROM VariablesPC" + vbCrLf + _
                        " WHERE Valor = '" + _SinComillas(Me.Valor) + "'"
            ' Prefix match: NombreVariable "Ventana" also deletes "VentanaAlto" and "VentanaAncho"
            ' for that user. Only quotes are escaped, so % or _ in the name act as LIKE wildcards.
            Case TipoEliminacion.PorUsuarioNombreVariable
                sSQL = "DELETE FROM VariablesPC" + vbCrLf + _
                " WHERE IDUsuario = '" + _SinComillas(Me.IDUsuario) + "'" + vbCrLf + _
                " AND NombreVariable LIKE '" + _SinComillas(Me.NombreVariable) + "%'"
        End Select

        ' For a value outside the three cases sSQL stays Nothing, so _Elimina appends nothing and
        ' passes an empty command to EjecutaDB.
        Return sSQL

    End Function

    Private Sub _Elimina(ByVal OpcionElimina As TipoEliminacion)

        Dim sbSQL As StringBuilder = New StringBuilder
        Dim dbManejador = TipoDB("strConnSQL")

        sbSQL.Append(_CreaCadenaElimina(OpcionElimina))

        dbManejador.EjecutaDB(sbSQL.ToString)

        _Err = dbManejador.Err
        _ErrorStr = dbManejador.ErrorStr
        dbManejador = Nothing
        sbSQL = Nothing

    End Sub
#End Region

    Private Sub _Modifica()

        Dim sbSQL As StringBuilder = New StringBuilder
        Dim dbManejador = TipoDB("strConnSQL")

        ' Changes only Valor and filters on the key columns, so an absent pair matches no row and
        ' no row is created.
        sbSQL.Append("UPDATE VariablesPC")
        sbSQL.Append(" SET Valor = '")
        sbSQL.Append(_SinComillas(Me.Valor))
        sbSQL.Append("'")

        sbSQL.Append(" WHERE IDUsuario = '")
        sbSQL.Append(_SinComillas(Me.IDUsuario))
        sbSQL.Append("'")
        sbSQL.Append(" AND NombreVariable = '")
        sbSQL.Append(_SinComillas(Me.NombreVariable))
        sbSQL.Append("'")

        dbManejador.EjecutaDB(sbSQL.ToString)

        _Err = dbManejador.Err
        _ErrorStr = dbManejador.ErrorStr
        dbManejador = Nothing
        sbSQL = Nothing

    End Sub


    ''' <summary>
    ''' Returns every row in the table, for all users, in the order given by _ClausulaOrden.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim sbSQL As StringBuilder = New StringBuilder
        Dim dbManejador = TipoDB("strConnSQL")
        Dim dsDataSet As DataSet

        sbSQL.Append("SELECT IDUsuario,NombreVariable,Valor")
        sbSQL.Append(" FROM VariablesPC")

        sbSQL.Append(_ClausulaOrden())

        dsDataSet = dbManejador.SeleccionaDB(sbSQL.ToString, "VariablesPC")

        _Err = dbManejador.Err
        _ErrorStr = dbManejador.ErrorStr
        dbManejador = Nothing
        sbSQL = Nothing

        Return (dsDataSet)

    End Function

    Public Enum TipoConsulta
        PorUsuario
        PorUsuarioNombreVariable
    End Enum

    ''' <summary>
    ''' Same query shape as _Selecciona, narrowed to one user and optionally to a LIKE prefix on
    ''' NombreVariable. A value outside the enum yields an empty string.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim sbSQL As StringBuilder = New StringBuilder

        Select Case OpcionConsulta
            Case TipoConsulta.PorUsuario
                sbSQL.Append("SELECT IDUsuario, NombreVariable, Valor")
                sbSQL.Append(" FROM VariablesPC")
                sbSQL.Append(" WHERE IDUsuario = '")
                sbSQL.Append(_SinComillas(Me.IDUsuario))
                sbSQL.Append("'")

                sbSQL.Append(_ClausulaOrden())
            Case TipoConsulta.PorUsuarioNombreVariable
                sbSQL.Append("SELECT IDUsuario, NombreVariable, Valor")
                sbSQL.Append(" FROM VariablesPC")
                sbSQL.Append(" WHERE IDUsuario = '")
                sbSQL.Append(_SinComillas(Me.IDUsuario))
                sbSQL.Append("'")
                sbSQL.Append(" AND NombreVariable LIKE '")
                sbSQL.Append(_SinComillas(Me.NombreVariable))
                sbSQL.Append("%'")

                sbSQL.Append(_ClausulaOrden())
        End Select

        Return sbSQL.ToString

    End Function

    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet

        Dim sbSQL As StringBuilder = New StringBuilder
        Dim dbManejador = TipoDB("strConnSQL")
        Dim dsDataSet As DataSet

        sbSQL.Append(_CreaCadenaConsulta(OpcionConsulta))

        dsDataSet = dbManejador.SeleccionaDB(sbSQL.ToString, "VariablesPC")

        _Err = dbManejador.Err
        _ErrorStr = dbManejador.ErrorStr
        dbManejador = Nothing
        sbSQL = Nothing

        Return (dsDataSet)

    End Function


    ''' <summary>
    ''' Exact match on the full key, unlike the LIKE prefix used by the consulta and eliminación
    ''' options.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim sbSQL As StringBuilder = New StringBuilder
        Dim dbManejador = TipoDB("strConnSQL")
        Dim dsDataSet As DataSet

        sbSQL.Append("SELECT IDUsuario, NombreVariable, Valor")
        sbSQL.Append(" FROM VariablesPC")

        sbSQL.Append(" WHERE IDUsuario = '")
        sbSQL.Append(_SinComillas(Me.IDUsuario))
        sbSQL.Append("'")
        sbSQL.Append(" AND   NombreVariable = '")
        sbSQL.Append(_SinComillas(Me.NombreVariable))
        sbSQL.Append("'")

        dsDataSet = dbManejador.SeleccionaDB(sbSQL.ToString, "VariablesPC")

        _Err = dbManejador.Err
        _ErrorStr = dbManejador.ErrorStr

        Return (dsDataSet)

    End Function

    Private Sub _SeleccionaProceso()

        ' Cleared first, so a missing row or a database error leaves Valor as Nothing, which
        ' ObtieneValor then returns.
        Me.Valor = Nothing

        Dim dsDataSet As DataSet = _SeleccionaLlave()
        Dim dtTable As DataTable

        If Not _Err Then

            dtTable = dsDataSet.Tables(0)
            ' Only the first row is read; its columns are copied back into the properties.
            If dtTable.Rows.Count > 0 Then
                Me.IDUsuario = dtTable.Rows(0).Item("IDUsuario")
                Me.NombreVariable = dtTable.Rows(0).Item("NombreVariable")
                Me.Valor = dtTable.Rows(0).Item("Valor")
            Else
                ' Zero rows is reported as an error, and Escribe reads that error as the signal to
                ' insert.
                _Err = True
                _ErrorStr = "Falta información en la entidad VariablesPC para el IDUsuario,NombreVariable " + _
                                Me.IDUsuario + ", " + Me.NombreVariable
            End If
        End If

        If Not dsDataSet Is Nothing Then
            dsDataSet.Dispose()
            dsDataSet = Nothing
        End If
        ' dtTable is never assigned when the query fails; a local declared without a value starts
        ' as Nothing, so this check skips it.
        If Not dtTable Is Nothing Then
            dtTable.Dispose()
            dtTable = Nothing
        End If

    End Sub

    'Metodos Publicos
    Public Sub Agrega(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String, ByVal _sValor As String)
        Me.IDUsuario = _sIDUsuario
        Me.NombreVariable = _sNombreVariable
        Me.Valor = _sValor
        _Agrega()
    End Sub
    ''' <summary>
    ''' Overloads without arguments act on whatever IDUsuario, NombreVariable and Valor are already
    ''' set.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub Elimina(ByVal OpcionElimina As TipoEliminacion)
        _Elimina(OpcionElimina)
    End Sub
    Public Sub Elimina(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String)
        Me.IDUsuario = _sIDUsuario
        Me.NombreVariable = _sNombreVariable
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Sub Modifica(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String, ByVal _sValor As String)
        Me.IDUsuario = _sIDUsuario
        Me.NombreVariable = _sNombreVariable
        Me.Valor = _sValor
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Sub SeleccionaProceso(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String)
        Me.IDUsuario = _sIDUsuario
        Me.NombreVariable = _sNombreVariable
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Looks the pair up, then inserts on error and updates otherwise. A first
    ''' Escribe("u1","Tema","Oscuro") finds no row and inserts; a later Escribe("u1","Tema","Claro")
    ''' finds it and updates Valor. A lookup that fails for a database reason also takes the insert
    ''' branch. The error state left afterwards is that of the insert or update.
    ''' </summary>
    Public Sub Escribe(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String, _
                                        ByVal _sValor As String)

        SeleccionaProceso(_sIDUsuario, _sNombreVariable)
        If Err Then
            Agrega(_sIDUsuario, _sNombreVariable, _sValor)
        Else
            Modifica(_sIDUsuario, _sNombreVariable, _sValor)
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing when the pair is absent or the query fails, and the error state is set in
    ''' both cases.
    ''' </summary>
    Public Function ObtieneValor(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String) As String

        Me.IDUsuario = _sIDUsuario
        Me.NombreVariable = _sNombreVariable

        _SeleccionaProceso()

        Return Me.Valor

    End Function

End Class
