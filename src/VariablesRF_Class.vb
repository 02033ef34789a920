' Maps rows of the VariablesRF table, keyed by IDUsuario plus NombreVariable with one Valor each,
' onto an entity whose three properties supply the key and values used in its SQL. The routines
' that run SQL build the statement text from the current property values and send it through the
' object returned by General_Module.TipoDB("strConnSQL"). They then copy that object's Err and
' ErrorStr into the inherited _Err and _ErrorStr; the count path does this only on failure. Public
' overloads that take arguments store them in the fields before delegating, so the values stay on
' the instance for later calls. Escribe and ObtieneValor combine a key lookup with an insert, an
' update or a value read.
Imports System.Text
Public Class VariablesRF_Class
	Inherits EntidadGenerica_Class
	Dim _IDUsuario As String
	Dim _NombreVariable As String
	Dim _Valor As String
	Public Enum TipoConsulta
	    PorUsuario = 0
		PorVariable = 1
		PorValor = 2
	End Enum
	Public Enum TipoEliminacion
	    PorUsuario = 0
		PorVariable = 1
	End Enum
	Public Enum OpcionCuenta
		CuentaPorLlave = 0
		CuentaPorVariableyValor = 1
	End Enum
	Public Property IDUsuario As String
		Get
			Return _IDUsuario
		End Get
		Set(Value As String)
			_IDUsuario = Value
		End Set
	End Property
	Public Property NombreVariable As String
		Get
			Return _NombreVariable
		End Get
		Set(Value As String)
			_NombreVariable = Value
		End Set
	End Property
	Public Property Valor As String
		Get
			Return _Valor
		End Get
		Set(Value As String)
			_Valor = Value
		End Set
	End Property
	' Inserta un registro en VariablesRF
	Private Sub _Agrega()
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		oDB = General_Module.TipoDB("strConnSQL")
		sSQL.Append("INSERT INTO VariablesRF" & "(" & "IDUsuario" & "," & "NombreVariable" & "," & "Valor" & ")")
		sSQL.Append(" VALUES ")
		' Each value is wrapped in single quotes with embedded quotes doubled, so a'b is sent as
		' 'a''b' and stays one literal.
		sSQL.Append("(" & "'" & Replace(IDUsuario, "'", "''") & "'" & "," & "'" & Replace(NombreVariable, "'", "''") & "'" & "," & "'" & Replace(Valor, "'", "''") & "'" & ")")
		oDB.EjecutaDB(sSQL.ToString)
		_Err = oDB.Err
		_ErrorStr = oDB.ErrorStr
		oDB = Nothing
		sSQL = Nothing
	End Sub
	' Borra un registro en VariablesRF
	Private Sub _Elimina()
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		oDB = General_Module.TipoDB("strConnSQL")
		sSQL.Append("DELETE FROM VariablesRF")
		' Matches the full key, so only the rows of one variable for one user are removed.
		sSQL.Append(" WHERE " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		sSQL.Append(" AND " & "NombreVariable" & " = " & "'" & Replace(NombreVariable, "'", "''") & "'")
		oDB.EjecutaDB(sSQL.ToString)
		_Err = oDB.Err
		_ErrorStr = oDB.ErrorStr
		oDB = Nothing
		sSQL = Nothing
	End Sub
	''' <summary>
	''' PorUsuario removes every variable of the current IDUsuario; PorVariable narrows to one
	''' NombreVariable, giving the same statement as the parameterless _Elimina.
	''' </summary>
	Private Function _CreaCadenaElimina(ByVal OpcionElimina As TipoEliminacion) As String
		Dim sSQL As New StringBuilder
		Select Case OpcionElimina
		Case TipoEliminacion.PorUsuario
			sSQL.Append("DELETE FROM VariablesRF")
			sSQL.Append(" WHERE " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		Case TipoEliminacion.PorVariable
			sSQL.Append("DELETE FROM VariablesRF")
			sSQL.Append(" WHERE nombrevariable = " & "'" & Replace(NombreVariable, "'", "''") & "'")
			sSQL.Append(" AND " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		End Select
		Return sSQL.ToString
	End Function

	Private Sub _Elimina(ByVal OpcionElimina As TipoEliminacion)
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		oDB = General_Module.TipoDB("strConnSQL")
		sSQL.Append(_CreaCadenaElimina(OpcionElimina))
		oDB.EjecutaDB(sSQL.ToString)
		_Err = oDB.Err
		_ErrorStr = oDB.ErrorStr
		oDB = Nothing
		sSQL = Nothing
	End Sub
	' Modifica un registro en VariablesRF
	Private Sub _Modifica()
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		oDB = General_Module.TipoDB("strConnSQL")
		sSQL.Append("UPDATE VariablesRF")
		' Only Valor is rewritten; the key columns just select the row, so IDUsuario and
		' NombreVariable cannot be changed through this routine.
		sSQL.Append(" SET " & "Valor" & " = " & "'" & Replace(Valor, "'", "''") & "'")
		sSQL.Append(" WHERE " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		sSQL.Append(" AND " & "NombreVariable" & " = " & "'" & Replace(NombreVariable, "'", "''") & "'")
		oDB.EjecutaDB(sSQL.ToString)
		_Err = oDB.Err
		_ErrorStr = oDB.ErrorStr
		oDB = Nothing
		sSQL = Nothing
	End Sub
	' Lee un conjunto de registros en VariablesRF
	Private Function _Selecciona() As DataSet
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		oDB = General_Module.TipoDB("strConnSQL")
		sSQL.Append("SELECT " & "IDUsuario,NombreVariable,Valor")
		sSQL.Append(" FROM VariablesRF")
		' This query has no WHERE clause, so it returns every user's variables, sorted by
		' _CadenaOrden.
		sSQL.Append(_CadenaOrden())
		_Selecciona = oDB.SeleccionaDB(sSQL.ToString, "VariablesRF")
		_Err = oDB.Err
		_ErrorStr = oDB.ErrorStr
		oDB = Nothing
		sSQL = Nothing
	End Function
	Private Function _CadenaOrden() As String
		' Falls back to ORDER BY IDUsuario when the sort field or direction is empty, when the
		' direction is not ASC or DESC, or when any listed field is not a known column.
		If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
			Return " ORDER BY " & "IDUsuario"
		End If
		Dim sTipo As String = Trim(CStr(TipoOrdena)).ToUpperInvariant()
		If sTipo <> "ASC" And sTipo <> "DESC" Then
			Return " ORDER BY " & "IDUsuario"
		End If
		Dim aCampos As New System.Collections.Generic.List(Of String)
		' Field names are matched case-insensitively against the three columns and rewritten in
		' their canonical spelling, so only known column names reach the SQL text.
		For Each sCampo As String In CStr(CampoOrdena).Split(","c)
			Select Case Trim(sCampo).ToUpperInvariant()
			Case "IDUSUARIO"
				aCampos.Add("IDUsuario")
			Case "NOMBREVARIABLE"
				aCampos.Add("NombreVariable")
			Case "VALOR"
				aCampos.Add("Valor")
			Case Else
				Return " ORDER BY " & "IDUsuario"
			End Select
		Next
		' Example: CampoOrdena "valor, nombrevariable" with TipoOrdena "desc" gives " ORDER BY
		' Valor, NombreVariable DESC"; in SQL the direction binds to the last column only.
		Return " ORDER BY " & String.Join(", ", aCampos) & " " & sTipo
	End Function
	Private Function _SeleccionaBusca() As DataSet
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		oDB = General_Module.TipoDB("strConnSQL")
		sSQL.Append("SELECT " & "IDUsuario,NombreVariable,Valor")
		sSQL.Append(" FROM VariablesRF")
		sSQL.Append(" WHERE " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		' Only CampoBusca = "NombreVariable" adds a prefix match, e.g. ValorBusca "Col" gives
		' NombreVariable like 'Col%'; any other value returns all of the user's variables.
		Select Case CampoBusca
        Case "NombreVariable"
          sSQL.Append(" AND " & "NombreVariable" & " like " & "'" & Replace(ValorBusca, "'", "''") & "%'")
		End Select
		sSQL.Append(_CadenaOrden())
		_SeleccionaBusca = oDB.SeleccionaDB(sSQL.ToString, "VariablesRF")
		_Err = oDB.Err
		_ErrorStr = oDB.ErrorStr
		oDB = Nothing
		sSQL = Nothing
	End Function
	Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
		Dim sSQL As New StringBuilder
		Select Case OpcionConsulta
		Case TipoConsulta.PorUsuario
			sSQL.Append("SELECT " & "IDUsuario" & ", " & "NombreVariable" & ", " & "Valor")
			sSQL.Append(" FROM VariablesRF")
			sSQL.Append(" WHERE " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
			' Only PorUsuario appends _CadenaOrden; PorVariable and PorValor have no ORDER BY.
			sSQL.Append(_CadenaOrden())
		Case TipoConsulta.PorVariable
			sSQL.Append("SELECT " & "IDUsuario" & ", " & "NombreVariable" & ", " & "Valor")
			sSQL.Append(" FROM VariablesRF")
			sSQL.Append(" WHERE " & "NombreVariable" & " = " & "'" & Replace(NombreVariable, "'", "''") & "'")
			sSQL.Append(" AND " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		Case TipoConsulta.PorValor
			sSQL.Append("SELECT " & "IDUsuario" & ", " & "NombreVariable" & ", " & "Valor")
			sSQL.Append(" FROM VariablesRF")
			sSQL.Append(" WHERE " & "Valor" & " = " & "'" & Replace(Valor, "'", "''") & "'")
			sSQL.Append(" AND " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		End Select
		Return sSQL.ToString
	End Function
	Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		oDB = General_Module.TipoDB("strConnSQL")
		sSQL.Append(_CreaCadenaConsulta(OpcionConsulta))
		_Selecciona = oDB.SeleccionaDB(sSQL.ToString, "VariablesRF")
		_Err = oDB.Err
		_ErrorStr = oDB.ErrorStr
		oDB = Nothing
		sSQL = Nothing
	End Function
	Private Function _SeleccionaLlave() As DataSet
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		oDB = General_Module.TipoDB("strConnSQL")
		sSQL.Append("SELECT " & "IDUsuario" & ", " & "NombreVariable" & ", " & "Valor")
		sSQL.Append(" FROM VariablesRF")
		sSQL.Append(" WHERE " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		sSQL.Append(" AND   " & "NombreVariable" & " = " & "'" & Replace(NombreVariable, "'", "''") & "'")
		_SeleccionaLlave = oDB.SeleccionaDB(sSQL.ToString, "VariablesRF")
		_Err = oDB.Err
		_ErrorStr = oDB.ErrorStr
		oDB = Nothing
		sSQL = Nothing
	End Function
	Private Sub _SeleccionaProceso()
		Dim oData As DataSet
		Dim oTable As DataTable
		' Clearing Valor first means a failed or empty lookup leaves it Nothing rather than a
		' value from an earlier call.
		Valor = Nothing
		oData = _SeleccionaLlave()
		' _Err was just set by _SeleccionaLlave, so a failed query skips the copy and keeps that
		' error.
		If Not _Err Then
			oTable = oData.Tables(0)
			If oTable.Rows.Count > 0 Then
				' On a hit the first row's three columns overwrite the properties.
				IDUsuario = CStr(oTable.Rows(0)("IDUsuario"))
				NombreVariable = CStr(oTable.Rows(0)("NombreVariable"))
				Valor = CStr(oTable.Rows(0)("Valor"))
			Else
				' An empty result is reported through the same error fields as a database failure.
				_Err = True
				_ErrorStr = "Falta información en la entidad " & "VariablesRF" & _
					" para el " & "IDUsuario" & "," & "NombreVariable" & " " & IDUsuario & ", " & NombreVariable
			End If
		End If
		If Not (oData Is Nothing) Then
			oData.Dispose()
			oData = Nothing
		End If
		If Not (oTable Is Nothing) Then
			oTable.Dispose()
			oTable = Nothing
		End If
	End Sub
	''' <summary>
	''' Counts rows of other users (IDUsuario differs) that hold the same NombreVariable with the
	''' same Valor.
	''' </summary>
	Private Function _CreaCadenaCuentaPorVariableyValor() As String
		Dim sSQL As New StringBuilder
		sSQL.Append("SELECT Count(*) AS nRegistros")
		sSQL.Append(" FROM VariablesRF ")
		sSQL.Append(" WHERE " & "NombreVariable" & " = " & "'" & Replace(NombreVariable, "'", "''") & "'")
		sSQL.Append(" AND Valor = " & "'" & Replace(Valor, "'", "''") & "'")
		sSQL.Append(" AND IDUsuario <> " & "'" & Replace(IDUsuario, "'", "''") & "'")
		Return sSQL.ToString
	End Function
	''' <summary>
	''' Counts rows matching all three properties.
	''' </summary>
	Private Function _CreaCadenaCuentaPorLlave() As String
		Dim sSQL As New StringBuilder
		sSQL.Append("SELECT Count(*) AS nRegistros")
		sSQL.Append(" FROM VariablesRF ")
		sSQL.Append(" WHERE " & "IDUsuario" & " = " & "'" & Replace(IDUsuario, "'", "''") & "'")
		sSQL.Append(" AND " & "NombreVariable" & " = " & "'" & Replace(NombreVariable, "'", "''") & "'")
		sSQL.Append(" AND Valor = " & "'" & Replace(Valor, "'", "''") & "'")
		Return sSQL.ToString
	End Function
	Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
		Dim sSQL As New StringBuilder
		Select Case OpcionCuenta
		Case OpcionCuenta.CuentaPorLlave
			sSQL.Append(_CreaCadenaCuentaPorLlave())
		Case OpcionCuenta.CuentaPorVariableyValor
			sSQL.Append(_CreaCadenaCuentaPorVariableyValor())
		End Select
		Return sSQL.ToString
	End Function
	Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
		Dim oData As DataSet
		Dim oTable As DataTable
		Dim sSQL As New StringBuilder
		Dim oDB As Object
		Dim cadOuter As String
		Dim nRegistros As Integer
		nRegistros = 0
		oDB = General_Module.TipoDB("strConnSQL")
		cadOuter = General_Module.CadenaOuter()
		sSQL.Append(_CreaCuentaCondicion(OpcionCuenta, cadOuter))
		oData = oDB.SeleccionaDB(sSQL.ToString, "VariablesRF")
		' Error fields are written only on failure; on success _Err and _ErrorStr keep whatever
		' they held before.
		If Not oDB.err Then
			oTable = oData.Tables(0)
			If oTable.Rows.Count > 0 Then
				' A NULL count maps to Nothing, which CInt turns into 0; a count of 3 comes back
				' as 3.
				nRegistros = CInt(IIf(oTable.Rows(0).IsNull("nRegistros"), Nothing, oTable.Rows(0)("nRegistros")))
			End If
		Else
			_Err = oDB.Err
			_ErrorStr = oDB.ErrorStr
		End If
		oDB = Nothing
		If Not (oData Is Nothing) Then
			oData.Dispose()
			oData = Nothing
		End If
		If Not (oTable Is Nothing) Then
			oTable.Dispose()
			oTable = Nothing
		End If
		' The Integer count is widened to the Double return type.
		Return nRegistros
	End Function

	''' <summary>
	''' Stores the arguments in the backing fields so the instance keeps them for later calls.
	''' </summary>
	Public Sub Agrega(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String, ByVal _sValor As String)
		_IDUsuario = _sIDUsuario
		_NombreVariable = _sNombreVariable
		_Valor = _sValor
		_Agrega()
	End Sub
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
		_IDUsuario = _sIDUsuario
		_NombreVariable = _sNombreVariable
		_Elimina()
	End Sub
	Public Sub Modifica()
		_Modifica()
	End Sub
	Public Sub Modifica(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String, ByVal _sValor As String)
		_IDUsuario = _sIDUsuario
		_NombreVariable = _sNombreVariable
		_Valor = _sValor
		_Modifica()
	End Sub
	Public Function Selecciona() As DataSet
		Selecciona = _Selecciona()
	End Function
	Public Function SeleccionaBusca() As DataSet
		SeleccionaBusca = _SeleccionaBusca()
	End Function
	Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
		Selecciona = _Selecciona(OpcionConsulta)
	End Function
	Public Function SeleccionaLlave() As DataSet
		SeleccionaLlave = _SeleccionaLlave()
	End Function
	Public Sub SeleccionaProceso()
		_SeleccionaProceso()
	End Sub
	Public Sub SeleccionaProceso(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String)
		_IDUsuario = _sIDUsuario
		_NombreVariable = _sNombreVariable
		_SeleccionaProceso()
	End Sub
    ''' <summary>
    ''' Looks the key up first: when Err() reports a problem after the lookup, the row is inserted,
    ''' otherwise it is updated with the new value.
    ''' </summary>
    Public Sub Escribe(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String, ByVal _sValor As String)
        SeleccionaProceso(_sIDUsuario, _sNombreVariable)
        If Err() Then
            Agrega(_sIDUsuario, _sNombreVariable, _sValor)
        Else
            Modifica(_sIDUsuario, _sNombreVariable, _sValor)
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing when no row has the key or the query fails, because _SeleccionaProceso
    ''' clears Valor before reading.
    ''' </summary>
    Public Function ObtieneValor(ByVal _sIDUsuario As String, ByVal _sNombreVariable As String) As String
        IDUsuario() = _sIDUsuario
        NombreVariable() = _sNombreVariable
        SeleccionaProceso()
        Return Valor()
    End Function
	''' <summary>
	''' Uses the current IDUsuario, NombreVariable and Valor as filters, so set them before calling.
	''' </summary>
	Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
		Return _CuentaPorCondicion(OpcionCuenta)
	End Function
End Class
