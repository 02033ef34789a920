''' <summary>
''' Maintains the link table DefinicionAlmacenajeTipoContenedor, which pairs a storage definition ID
''' with a container type ID. It inserts and deletes rows keyed by both IDs, and reads them joined
''' to DefinicionAlmacenaje and TipoContenedor to pick up both names. Every data method gets a
''' connection object from TipoDB("strConnSQL"), builds SQL text from the current property values,
''' and runs it either on its own or through Comando. It then copies the connection's Err and
''' ErrorStr into _Err and _ErrorStr, so callers check those after each call. The public members are
''' one-line wrappers over the private ones, and callers set the IDs, or the search and sort fields,
''' before calling.
''' </summary>
Public Class DefinicionAlmacenajeTipoContenedor_Class
	Inherits EntidadGenerica_Class

	''' <summary>
	''' Command passed as the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion
	''' is True, so those statements run inside the caller's transaction.
	''' </summary>
	Private _Comando As Object
	''' <summary>
	''' Becomes True on any assignment to Comando, even Nothing. No member here sets it back, so
	''' once Comando is assigned, every later call on this instance uses the command path.
	''' </summary>
	Private _EsTransaccion As Boolean = False
	Private _IDDefinicionAlmacenaje As Integer
	Private _IDTipoContenedor As Integer
	Private _NombreDefinicionAlmacenaje As String
	Private _NombreTipoContenedor As String

	''' <summary>
	''' The ordinals 0 to 3 are what _ComboSeleccion matches, and the names equal the CampoBusca
	''' values tested in _SeleccionaBusca. The order must stay in step with the list ComboBusqueda
	''' passes.
	''' </summary>
	Private Enum TipoBusqueda
		IDDefinicionAlmacenaje
		DefinicionAlmacenaje
		IDTipoContenedor
		TipoContenedor
	End Enum
	Private Enum TipoBusquedaAlias
		IDTipoContenedor
	End Enum
	''' <summary>
	''' Chooses which WHERE clause _CreaCuentaCondicion builds: both IDs, only the definition ID, or
	''' only the container type ID.
	''' </summary>
	Public Enum OpcionCuenta
		CuentaPorLlave
		CuentaPorDefinicionAlmacenaje
		CuentaPorTipoContenedor
	End Enum
	''' <summary>
	''' Chooses which single ID _CreaCadenaConsulta filters on.
	''' </summary>
	Public Enum TipoConsulta
		PorDefinicionAlmacenaje
		PorTipoContenedor
	End Enum
#Region " Propiedades "
	Public Property Comando() As Object
		Get
			Return _Comando
		End Get
		Set(ByVal value As Object)
			_Comando = value
			' Assigning the command is what switches the instance into transaction mode; there is
			' no separate flag to set.
			_EsTransaccion = True
		End Set
	End Property
	Public Property IDTipoContenedor() As Integer
		Get
			Return _IDTipoContenedor
		End Get
		Set(ByVal value As Integer)
			_IDTipoContenedor = value
		End Set
	End Property
	Public Property IDDefinicionAlmacenaje() As Integer
		Get
			Return _IDDefinicionAlmacenaje
		End Get
		Set(ByVal value As Integer)
			_IDDefinicionAlmacenaje = value
		End Set
	End Property
	''' <summary>
	''' Filled only by SeleccionaProceso from the joined row; it stays empty until then.
	''' </summary>
	Public ReadOnly Property NombreDefinicionAlmacenaje() As String
		Get
			Return _NombreDefinicionAlmacenaje
		End Get
	End Property
	Public ReadOnly Property NombreTipoContenedor() As String
		Get
			Return _NombreTipoContenedor
		End Get
	End Property
#End Region
#Region " Métodos "
	''' <summary>
	''' The IDs are Integers, so they go into the statement unquoted; for example, 3 and 7 give
	''' VALUES (3,7).
	''' </summary>
	Private Sub _Agrega()
		Dim strConnSQL As New Object
		Dim strSQL As String

  strConnSQL = TipoDB("strConnSQL")
  strSQL = "INSERT INTO DefinicionAlmacenajeTipoContenedor(IDDefinicionAlmacenaje, IDTipoContenedor)"
  strSQL += " VALUES (" & IDDefinicionAlmacenaje.ToString & "," & IDTipoContenedor.ToString & ")"
  If _EsTransaccion Then
   Call strConnSQL.EjecutaDB(strSQL, Comando)
  Else
   Call strConnSQL.EjecutaDB(strSQL)
  End If
		' Overwritten after every call, so the error from an earlier operation is lost once
		' another method runs.
		_Err = strConnSQL.Err
		_ErrorStr = strConnSQL.ErrorStr

	End Sub
	''' <summary>
	''' Removes only the row matching both current IDs; the definition and container type rows
	''' themselves are untouched.
	''' </summary>
	Private Sub _Elimina()
		Dim strConnSQL As New Object
		Dim strSQL As String

  strConnSQL = TipoDB("strConnSQL")
  strSQL = "DELETE FROM DefinicionAlmacenajeTipoContenedor"
  strSQL += " WHERE IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString & _
  " AND IDTipoContenedor = " & IDTipoContenedor.ToString
  If _EsTransaccion Then
   Call strConnSQL.EjecutaDB(strSQL, Comando)
  Else
   Call strConnSQL.EjecutaDB(strSQL)
  End If
		_Err = strConnSQL.Err
		_ErrorStr = strConnSQL.ErrorStr

	End Sub
	''' <summary>
	''' The join is written in the WHERE clause, so it behaves as an inner join. A link whose
	''' definition or container type row does not exist is left out of the result.
	''' </summary>
	Private Function _Selecciona() As DataSet
		Dim strConnSQL As New Object
		Dim strSQL As String
		Dim objResultado As DataSet

  strConnSQL = TipoDB("strConnSQL")
  strSQL = "SELECT DT.IDDefinicionAlmacenaje, D.Nombre NombreDefinicionAlmacenaje, DT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
  strSQL += " FROM DefinicionAlmacenajeTipoContenedor DT, DefinicionAlmacenaje D, TipoContenedor T"
  strSQL += " WHERE DT.IDDefinicionAlmacenaje = D.IDDefinicionAlmacenaje"
  strSQL += " AND DT.IDTipoContenedor = T.IDTipoContenedor"
  ' The order comes from _ClausulaOrdena, which falls back to DT.IDDefinicionAlmacenaje when
  ' CampoOrdena is not a plain column list.
  strSQL += " ORDER BY " & _ClausulaOrdena()
  If _EsTransaccion Then
   objResultado = strConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor", Comando)
  Else
   objResultado = strConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor")
  End If
		_Err = strConnSQL.Err
		_ErrorStr = strConnSQL.ErrorStr

		Return objResultado		
	End Function
	''' <summary>
	''' Uses the same join as _Selecciona, but filters on one ID and adds no ORDER BY. For a value
	''' outside the two enum members, strSQL is returned without being assigned.
	''' </summary>
	Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
		Dim strSQL As String

  Select Case OpcionConsulta
  Case TipoConsulta.PorDefinicionAlmacenaje
   strSQL = "SELECT DT.IDDefinicionAlmacenaje, D.Nombre NombreDefinicionAlmacenaje, DT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
   strSQL += " FROM DefinicionAlmacenajeTipoContenedor DT, DefinicionAlmacenaje D, TipoContenedor T"
   strSQL += " WHERE DT.IDDefinicionAlmacenaje = D.IDDefinicionAlmacenaje"
   strSQL += " AND DT.IDTipoContenedor = T.IDTipoContenedor"
   strSQL += " AND DT.IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
  Case TipoConsulta.PorTipoContenedor
   strSQL = "SELECT DT.IDDefinicionAlmacenaje, D.Nombre NombreDefinicionAlmacenaje, DT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
   strSQL += " FROM DefinicionAlmacenajeTipoContenedor DT, DefinicionAlmacenaje D, TipoContenedor T"
   strSQL += " WHERE DT.IDDefinicionAlmacenaje = D.IDDefinicionAlmacenaje"
   strSQL += " AND DT.IDTipoContenedor = T.IDTipoContenedor"
   strSQL += " AND DT.IDTipoContenedor = " & IDTipoContenedor.ToString
	End Select
		
		Return strSQL
	End Function
	''' <summary>
	''' Overload that takes its SQL from _CreaCadenaConsulta instead of building it inline; the
	''' error copying matches the other selects.
	''' </summary>
	Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
		Dim strConnSQL As New Object
		Dim strSQL As String
		Dim objResultado As DataSet

  strConnSQL = TipoDB("strConnSQL")
  strSQL = _CreaCadenaConsulta(OpcionConsulta)
  If _EsTransaccion Then
   objResultado = strConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor", Comando)
  Else
   objResultado = strConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor")
  End If
		_Err = strConnSQL.Err
		_ErrorStr = strConnSQL.ErrorStr

		Return objResultado		
	End Function
	''' <summary>
	''' Filters on both IDs, so the result holds only the row or rows for the current pair.
	''' SeleccionaProceso relies on this to load one entity.
	''' </summary>
	Private Function _SeleccionaLlave() As DataSet
		Dim strConnSQL As New Object
		Dim strSQL As String
		Dim objResultado As DataSet

  strConnSQL = TipoDB("strConnSQL")
  strSQL = "SELECT DT.IDDefinicionAlmacenaje, D.Nombre NombreDefinicionAlmacenaje, DT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
  strSQL += " FROM DefinicionAlmacenajeTipoContenedor DT, DefinicionAlmacenaje D, TipoContenedor T"
  strSQL += " WHERE DT.IDDefinicionAlmacenaje = D.IDDefinicionAlmacenaje"
  strSQL += " AND DT.IDTipoContenedor = T.IDTipoContenedor"
  strSQL += " AND DT.IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
  strSQL += " AND DT.IDTipoContenedor = " & IDTipoContenedor.ToString
  If _EsTransaccion Then
   objResultado = strConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor", Comando)
  Else
   objResultado = strConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor")
  End If
		_Err = strConnSQL.Err
		_ErrorStr = strConnSQL.ErrorStr

		Return objResultado		
	End Function
	''' <summary>
	''' CampoBusca picks the column and ValorBusca the value. A CampoBusca not listed adds no filter
	''' and returns every joined link, sorted as usual.
	''' </summary>
	Private Function _SeleccionaBusca() As DataSet
		Dim strConnSQL As New Object
		Dim strSQL As String
		Dim objResultado As DataSet

  strConnSQL = TipoDB("strConnSQL")
  strSQL = "SELECT DT.IDDefinicionAlmacenaje, D.Nombre NombreDefinicionAlmacenaje, DT.IDTipoContenedor, T.Nombre NombreTipoContenedor"
  strSQL += " FROM DefinicionAlmacenajeTipoContenedor DT, DefinicionAlmacenaje D, TipoContenedor T"
  strSQL += " WHERE DT.IDDefinicionAlmacenaje = D.IDDefinicionAlmacenaje"
  strSQL += " AND DT.IDTipoContenedor = T.IDTipoContenedor"
  Select Case CampoBusca
   Case "IDDefinicionAlmacenaje"
    ' Val reads the leading number and CLng makes it whole; for example, "12abc" gives 12 and
    ' "abc" gives 0. Only digits ever reach the SQL.
    strSQL += " AND DT.IDDefinicionAlmacenaje = " & CLng(Val(ValorBusca)).ToString
   Case "DefinicionAlmacenaje"
    ' A prefix match with single quotes doubled; for example, O'Neil becomes LIKE 'O''Neil%'.
    strSQL += " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
   Case "IDTipoContenedor"
    strSQL += " AND DT.IDTipoContenedor = " & CLng(Val(ValorBusca)).ToString
   Case "TipoContenedor"
    strSQL += " AND T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
  End Select
  strSQL += " ORDER BY " & _ClausulaOrdena()
  If _EsTransaccion Then
   objResultado = strConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor", Comando)
  Else
   objResultado = strConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor")
  End If
		_Err = strConnSQL.Err
		_ErrorStr = strConnSQL.ErrorStr

		Return objResultado		
	End Function
	''' <summary>
	''' Loads the first matching row into the IDs and both names, so the IDs are replaced by the
	''' values read back from the database. If nothing matches, it sets _Err and builds a message
	''' naming both IDs.
	''' </summary>
	Private Sub _SeleccionaProceso()
		Dim objDatos As DataSet
		Dim objTabla As DataTable

		objDatos = _SeleccionaLlave()
		' Rows are read only when the query succeeded; on failure, _Err and _ErrorStr already hold
		' the connection's error.
		If Not _Err Then
			objTabla = objDatos.Tables(0)
			If objTabla.Rows.Count > 0 Then
				IDDefinicionAlmacenaje = objTabla.Rows(0).Item("IDDefinicionAlmacenaje")
				_NombreDefinicionAlmacenaje = objTabla.Rows(0).Item("NombreDefinicionAlmacenaje")
				IDTipoContenedor = objTabla.Rows(0).Item("IDTipoContenedor")
				_NombreTipoContenedor = objTabla.Rows(0).Item("NombreTipoContenedor")
			Else
				_Err = True
				_ErrorStr = "Falta información en la entidad DefinicionAlmacenajeTipoContenedor para el IDDefinicionAlmacenaje " & _
				IDDefinicionAlmacenaje.ToString & " " & "IDTipoContenedor " & IDTipoContenedor.ToString
			End If
		End If
		If Not objDatos Is Nothing Then
			objDatos.Dispose()
			objDatos = Nothing
		End If
		If Not objTabla Is Nothing Then
			objTabla.Dispose()
			objTabla = Nothing
		End If
	End Sub
	''' <summary>
	''' Each comma-separated part must be an identifier, optionally prefixed by a table alias and a
	''' dot. Any part that fails replaces the whole list with DT.IDDefinicionAlmacenaje. For
	''' example, "D.Nombre, DT.IDTipoContenedor" is kept, while "Nombre desc" fails because of the
	''' space. An empty CampoOrdena splits to one empty part, fails, and uses the default.
	''' </summary>
	Private Function _ClausulaOrdena() As String
		Dim strCampo As String = Trim(CStr(CampoOrdena))
		Dim strTipo As String = UCase(Trim(CStr(TipoOrdena)))
		Dim strParte As String

		For Each strParte In strCampo.Split(","c)
			If Not System.Text.RegularExpressions.Regex.IsMatch(Trim(strParte), "^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$") Then
				strCampo = "DT.IDDefinicionAlmacenaje"
				Exit For
			End If
		Next
		' The direction is uppercased first, so "desc" becomes DESC. Anything else becomes empty,
		' leaving the database's default order.
		If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
			strTipo = ""
		End If
		Return strCampo & " " & strTipo
	End Function
	''' <summary>
	''' Maps a TipoBusqueda ordinal to its field name; an ordinal outside 0 to 3 returns Nothing.
	''' </summary>
	Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
		Dim Resultado As String

		Select Case Seleccion
			Case TipoBusqueda.IDDefinicionAlmacenaje
				Resultado = "IDDefinicionAlmacenaje"
			Case TipoBusqueda.DefinicionAlmacenaje
				Resultado = "DefinicionAlmacenaje"
			Case TipoBusqueda.IDTipoContenedor
				Resultado = "IDTipoContenedor"
			Case TipoBusqueda.TipoContenedor
				Resultado = "TipoContenedor"
		End Select
		Return Resultado
	End Function

	''' <summary>
	''' Clears both IDs and the error state so the instance can be reused. Comando, the transaction
	''' flag and the two names are left as they are.
	''' </summary>
	Private Sub _Reinicia()
		IDDefinicionAlmacenaje = vbNullString
		IDTipoContenedor = vbNullString

		_Err = vbNullString
		_ErrorStr = vbNullString
	End Sub
	''' <summary>
	''' Counts on the link table alone, without the joins, so links whose definition or container
	''' type row is missing are still counted.
	''' </summary>
	Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
		Dim strSQL As String

		Select Case OpcionCuenta
			Case OpcionCuenta.CuentaPorLlave
				strSQL = "SELECT Count(*) AS nRegistros"
				strSQL &= " FROM DefinicionAlmacenajeTipoContenedor"
				strSQL &= " WHERE IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
				strSQL &= " AND IDTipoContenedor = " & IDTipoContenedor.ToString
			Case OpcionCuenta.CuentaPorDefinicionAlmacenaje
				strSQL = "SELECT Count(*) AS nRegistros"
				strSQL &= " FROM DefinicionAlmacenajeTipoContenedor"
				strSQL &= " WHERE IDDefinicionAlmacenaje = " & IDDefinicionAlmacenaje.ToString
			Case OpcionCuenta.CuentaPorTipoContenedor
				strSQL = "SELECT Count(*) AS nRegistros"
				strSQL &= " FROM DefinicionAlmacenajeTipoContenedor"
				strSQL &= " WHERE IDTipoContenedor = " & IDTipoContenedor.ToString
		End Select
		Return strSQL
	End Function
	''' <summary>
	''' Returns the count from the single nRegistros row, or 0 when no row comes back or the query
	''' fails. CadenaOuter is called before the SQL is built.
	''' </summary>
	Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
		Dim objResultado As DataSet
		Dim objTabla As DataTable
		Dim dTotal As Integer = 0
		Dim objConnSQL As New Object
		Dim strSQL As String

		objConnSQL = TipoDB("strConnSQL")
		Call CadenaOuter()
		strSQL = _CreaCuentaCondicion(OpcionCuenta)
		If _EsTransaccion Then
			objResultado = objConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor", Comando)
		Else
			objResultado = objConnSQL.SeleccionaDB(strSQL, "DefinicionAlmacenajeTipoContenedor")
		End If
		' Error state is copied only on failure, so after a successful count, _Err keeps whatever
		' value it had before.
		If Not objConnSQL.err Then
			objTabla = objResultado.Tables(0)
			If objTabla.Rows.Count > 0 Then
				dTotal = IIf(objTabla.Rows(0).IsNull("nRegistros"), vbNullString, objTabla.Rows(0).Item("nRegistros"))
			End If
		Else
			_Err = objConnSQL.Err
			_ErrorStr = objConnSQL.ErrorStr
		End If
		If Not objResultado Is Nothing Then
			objResultado.Dispose()
			objResultado = Nothing
		End If
		If Not objTabla Is Nothing Then
			objTabla.Dispose()
			objTabla = Nothing
		End If
		Return dTotal
	End Function
#End Region

#Region " Metodos Comunes "
	Public Sub Agrega()
		_Agrega()
	End Sub
	Public Sub Elimina()
		_Elimina()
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
	Public Function SeleccionaBusca() As DataSet
		Return _SeleccionaBusca()
	End Function
	Public Sub SeleccionaProceso()
		_SeleccionaProceso()
	End Sub
	''' <summary>
	''' The comma-separated list is in the same order as TipoBusqueda, so an entry's position
	''' matches the ordinal that ComboSeleccion maps back to a field name.
	''' </summary>
	Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
		Call _ComboBusqueda("IDDefinicionAlmacenaje, DefinicionAlmacenaje, IDTipoContenedor, TipoContenedor", ddlBusqueda)
	End Sub
	''' <summary>
	''' Delegates to _ComboSeleccion, which decides the name from Seleccion alone.
	''' </summary>
	Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
		Return _ComboSeleccion(Seleccion)
	End Function
	Public Sub Reinicia()
		Call _Reinicia()
	End Sub
	''' <summary>
	''' The count comes back as a Double even though it is accumulated in an Integer inside
	''' _CuentaPorCondicion.
	''' </summary>
	Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
		Return _CuentaPorCondicion(OpcionCuenta)
	End Function
#End Region
End Class
