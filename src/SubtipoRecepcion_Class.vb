''' <summary>
''' Maps rows of the SubtipoRecepcion table, keyed by IDTipoRecepcion plus IDSubtipoRecepcion, onto
''' this object's properties. Private methods build SQL text from those properties and run it
''' through the object returned by TipoDB("strConnSQL"), and each public method simply delegates to
''' its private twin. Every database step copies db.Err and db.ErrorStr into _Err and _ErrorStr, so
''' callers check Err after each call. Callers set the key properties first, then call
''' SeleccionaProceso to load the row or Agrega, Modifica or Elimina to write it. readIndex wraps
''' the load into a single name lookup.
''' </summary>
Public Class SubtipoRecepcion_Class
	Inherits EntidadGenerica_Class

	''' <summary>
	''' Search fields in the order the combo lists them; their default values 0 to 3 are what
	''' _ComboSeleccion turns back into field names when no alias is used.
	''' </summary>
	Private Enum TipoBusqueda
		IDTipoRecepcion
		TipoRecepcion
		IDSubtipoRecepcion
		Nombre
	End Enum

	''' <summary>
	''' Aliased search offers only two fields: 0 is IDSubtipoRecepcion and 1 is Nombre.
	''' </summary>
	Private Enum TipoBusquedaAlias
		IDSubtipoRecepcion
		Nombre
	End Enum

	Private _IDTipoRecepcion As Integer
	Private _IDSubtipoRecepcion As Integer
	Private _Nombre As String
	''' <summary>
	''' Filled only by _SeleccionaProceso from the joined TipoRecepcion row, since the property has
	''' no setter.
	''' </summary>
	Private _NombreTipoRecepcion As String

#Region "Propiedades"

	Public Property IDTipoRecepcion() As Integer
		Get
			Return _IDTipoRecepcion
		End Get
		Set(ByVal IDTipoRecepcion As Integer)
			_IDTipoRecepcion = IDTipoRecepcion
		End Set
	End Property
	Public Property IDSubtipoRecepcion() As Integer
		Get
			Return _IDSubtipoRecepcion
		End Get
		Set(ByVal IDSubtipoRecepcion As Integer)
			_IDSubtipoRecepcion = IDSubtipoRecepcion
		End Set
	End Property
	Public Property Nombre() As String
		Get
			Return _Nombre
		End Get
		Set(ByVal Nombre As String)
			_Nombre = Nombre
		End Set
	End Property
	'Los de las DDL
	Public ReadOnly Property NombreTipoRecepcion() As String
		Get
			Return _NombreTipoRecepcion
		End Get
	End Property
#End Region

#Region "Metodos Privados"
	''' <summary>
	''' Both key parts come from the caller and nothing is generated here; single quotes in Nombre
	''' are doubled, so a'b is written as 'a''b'.
	''' </summary>
	Private Sub _Agrega()

		Dim db As Object = TipoDB("strConnSQL")
		Dim strSQL As String 'TIPADOFUERTE

		strSQL = "INSERT INTO SubtipoRecepcion(IDTipoRecepcion, IDSubtipoRecepcion, Nombre)"
		strSQL = strSQL & " VALUES (" & IDTipoRecepcion.ToString & "," & IDSubtipoRecepcion.ToString _
			   & ",'" & Replace(Nombre, "'", "''") & "')"

		db.EjecutaDB(strSQL)

		_Err = db.Err
		_ErrorStr = db.ErrorStr
	End Sub

	''' <summary>
	''' Removes only the row that matches both key parts.
	''' </summary>
	Private Sub _Elimina()

		Dim db As Object = TipoDB("strConnSQL")
		Dim strSQL As String 'TIPADOFUERTE

		strSQL = "DELETE FROM SubtipoRecepcion"
		strSQL = strSQL & " WHERE IDTipoRecepcion = " & IDTipoRecepcion.ToString
		strSQL = strSQL & " AND IDSubtipoRecepcion = " & IDSubtipoRecepcion.ToString

		db.EjecutaDB(strSQL)

		_Err = db.Err
		_ErrorStr = db.ErrorStr
	End Sub

	''' <summary>
	''' Only Nombre changes; the two key fields locate the row and are never updated.
	''' </summary>
	Private Sub _Modifica()

		Dim db As Object = TipoDB("strConnSQL")
		Dim strSQL As String 'TIPADOFUERTE

		strSQL = "UPDATE SubtipoRecepcion"
		strSQL = strSQL & " SET Nombre = '" & Replace(Nombre, "'", "''") & "'"
		strSQL = strSQL & " WHERE IDTipoRecepcion = " & IDTipoRecepcion.ToString
		strSQL = strSQL & " AND IDSubtipoRecepcion = " & IDSubtipoRecepcion.ToString
		db.EjecutaDB(strSQL)

		_Err = db.Err
		_ErrorStr = db.ErrorStr
	End Sub

	''' <summary>
	''' Lists subtypes joined to their type name; with bAlias the subtype ID column is returned as
	''' Identificador.
	''' </summary>
	Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet

		Dim db As Object = TipoDB("strConnSQL")
		Dim strSQL As String 'TIPADOFUERTE
		Dim ds As System.Data.DataSet

		strSQL = "SELECT STR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, IDSubtipoRecepcion"
		If bAlias Then strSQL = strSQL & " AS Identificador"
		strSQL = strSQL & " ,STR.Nombre"
		strSQL = strSQL & " FROM SubtipoRecepcion AS STR INNER JOIN TipoRecepcion AS TR ON STR.IDTipoRecepcion = TR.IDTipoRecepcion"
		strSQL = strSQL & " WHERE 1 = 1"
		' For an Integer, comparing with Nothing compares with 0, so 0 lists every type, while 3
		' adds "AND STR.IDTipoRecepcion = 3".
		If IDTipoRecepcion <> Nothing Then
			strSQL = strSQL & " AND STR.IDTipoRecepcion = " & IDTipoRecepcion.ToString
		End If
		' CampoOrdena and TipoOrdena are pasted in as written, so both must hold a column and a
		' direction before the call.
		strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
		ds = db.SeleccionaDB(strSQL, "SubtipoRecepcion")

		_Err = db.Err
		_ErrorStr = db.ErrorStr

		Return ds
	End Function

	''' <summary>
	''' Reads one row by the full key; the DataSet can come back with zero rows, which
	''' _SeleccionaProceso treats as an error.
	''' </summary>
	Private Function _SeleccionaLlave() As DataSet

		Dim db As Object = TipoDB("strConnSQL")
		Dim strSQL As String 'TIPADOFUERTE
		Dim ds As System.Data.DataSet

		strSQL = "SELECT STR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, STR.IDSubtipoRecepcion, STR.Nombre"
		strSQL = strSQL & " FROM SubtipoRecepcion AS STR INNER JOIN TipoRecepcion AS TR ON STR.IDTipoRecepcion = TR.IDTipoRecepcion"
		strSQL = strSQL & " WHERE STR.IDTipoRecepcion = " & IDTipoRecepcion.ToString
		strSQL = strSQL & " AND IDSubtipoRecepcion = " & IDSubtipoRecepcion.ToString
		ds = db.SeleccionaDB(strSQL, "SubtipoRecepcion")

		_Err = db.Err
		_ErrorStr = db.ErrorStr

		Return ds
	End Function

	''' <summary>
	''' Same listing as _Selecciona plus one filter chosen by CampoBusca, whose expected values are
	''' the names _ComboSeleccion returns; any other value adds no filter.
	''' </summary>
	Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet

		Dim db As Object = TipoDB("strConnSQL")
		Dim strSQL As String 'TIPADOFUERTE
		Dim ds As System.Data.DataSet

		strSQL = "SELECT STR.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, IDSubtipoRecepcion"
		If bAlias Then strSQL = strSQL & " AS Identificador"
		strSQL = strSQL & " ,STR.Nombre"
		strSQL = strSQL & " FROM SubtipoRecepcion AS STR INNER JOIN TipoRecepcion AS TR ON STR.IDTipoRecepcion = TR.IDTipoRecepcion"
		strSQL = strSQL & " WHERE 1 = 1"
		If IDTipoRecepcion <> Nothing Then
			strSQL = strSQL & " AND STR.IDTipoRecepcion = " & IDTipoRecepcion.ToString
		End If
		Select Case CampoBusca
			Case "IDTipoRecepcion"
				' Val keeps the clause numeric: "12abc" becomes 12 and text with no leading digits
				' becomes 0.
				strSQL = strSQL & " AND STR.IDTipoRecepcion = " & Val(ValorBusca)
			Case "TipoRecepcion"
				' Prefix match, so "Ent" finds every type name starting with Ent.
				strSQL = strSQL & " AND TR.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
			Case "IDSubtipoRecepcion"
				strSQL = strSQL & " AND IDSubtipoRecepcion = " & Val(ValorBusca)
			Case "Nombre"
				strSQL = strSQL & " AND STR.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
		End Select
		strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
		ds = db.SeleccionaDB(strSQL, "SubtipoRecepcion")

		_Err = db.Err
		_ErrorStr = db.ErrorStr

		Return ds
	End Function

	''' <summary>
	''' Loads the row for the current key into the properties; when no row exists it sets _Err with
	''' a message naming both key values.
	''' </summary>
	Private Sub _SeleccionaProceso()

		Dim ds As System.Data.DataSet
		Dim dt As System.Data.DataTable

		ds = _SeleccionaLlave()

		If Not _Err Then
			dt = ds.Tables(0)
			If dt.Rows.Count > 0 Then
				' Key fields are written back from the row as well, together with the type name
				' only this method can set.
				IDTipoRecepcion = dt.Rows(0)("IDTipoRecepcion")
				_NombreTipoRecepcion = dt.Rows(0)("NombreTipoRecepcion")
				IDSubtipoRecepcion = dt.Rows(0)("IDSubtipoRecepcion")
				Nombre = dt.Rows(0)("Nombre")
			Else
				_Err = True
				_ErrorStr = "Falta información en la entidad SubtipoRecepcion" _
						  & " para el IDTipoRecepcion " & IDTipoRecepcion.ToString _
						  & " y para el IDSubtipoRecepcion " & IDSubtipoRecepcion.ToString
			End If
		End If
		' Cleanup runs whether or not the query or lookup failed.
		If Not ds Is Nothing Then
			ds.Dispose()
			ds = Nothing
		End If
		If Not dt Is Nothing Then
			dt.Dispose()
			dt = Nothing
		End If
	End Sub

	''' <summary>
	''' Highest IDSubtipoRecepcion within the current IDTipoRecepcion; CStr then Val turn the scalar
	''' into a number.
	''' </summary>
	Private Function _Maximo() As Long

		Dim db As Object = TipoDB("strConnSQL")
		Dim strSQL As String 'TIPADOFUERTE
		Dim Maximo As Long

		strSQL = "SELECT Max(IDSubtipoRecepcion) FROM SubtipoRecepcion"
		strSQL = strSQL & " WHERE IDTipoRecepcion = " & IDTipoRecepcion.ToString
		Maximo = Val(CStr(db.CampoDB(strSQL)))

		_Err = db.Err
		_ErrorStr = db.ErrorStr

		Return Maximo
	End Function

	''' <summary>
	''' Turns the index chosen in the search combo back into the field name _SeleccionaBusca
	''' expects: without alias 1 gives "TipoRecepcion", with alias 1 gives "Nombre", and an unknown
	''' index gives Nothing.
	''' </summary>
	Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

		_ComboSeleccion = Nothing

		If Not bAlias Then
			Select Case Seleccion
				Case TipoBusqueda.IDTipoRecepcion
					_ComboSeleccion = "IDTipoRecepcion"
				Case TipoBusqueda.TipoRecepcion
					_ComboSeleccion = "TipoRecepcion"
				Case TipoBusqueda.IDSubtipoRecepcion
					_ComboSeleccion = "IDSubtipoRecepcion"
				Case TipoBusqueda.Nombre
					_ComboSeleccion = "Nombre"
			End Select
		Else
			Select Case Seleccion
				Case TipoBusquedaAlias.IDSubtipoRecepcion
					_ComboSeleccion = "IDSubtipoRecepcion"
				Case TipoBusquedaAlias.Nombre
					_ComboSeleccion = "Nombre"
			End Select
		End If

	End Function

	''' <summary>
	''' Lists the subtypes of the current IDTipoRecepcion with Nombre as the text and
	''' IDSubtipoRecepcion as the value.
	''' </summary>
	Private Sub _CargaComboDB(ByRef ComboBox As Web.UI.WebControls.DropDownList)

		Dim db As Object = TipoDB("strConnSQL")
		Dim strSQL As String 'TIPADOFUERTE
		Dim ds As System.Data.DataSet
		Dim dt As System.Data.DataTable
		Dim dr As System.Data.DataRow

		strSQL = "SELECT IDTipoRecepcion, IDSubtipoRecepcion, Nombre FROM SubtipoRecepcion"
		strSQL = strSQL & " WHERE IDTipoRecepcion = " & IDTipoRecepcion.ToString
		strSQL = strSQL & " ORDER BY IDTipoRecepcion, IDSubtipoRecepcion"
		ds = db.SeleccionaDB(strSQL, "SubtipoRecepcion")

		_Err = db.Err
		_ErrorStr = db.ErrorStr

		If Not _Err Then
			dt = ds.Tables(0)
			' Items are cleared only after a successful query, so on error the list keeps its
			' previous contents.
			ComboBox.Items.Clear()
			If dt.Rows.Count > 0 Then
				For Each dr In dt.Rows
					ComboBox.Items.Add(dr("Nombre"))
					' The value goes onto the item just added, which is always the last one.
					ComboBox.Items(ComboBox.Items.Count - 1).Value = dr("IDSubtipoRecepcion")
				Next
			End If
		End If

		'Limpia
		If Not ds Is Nothing Then
			ds.Dispose()
			ds = Nothing
		End If
		If Not dt Is Nothing Then
			dt.Dispose()
			dt = Nothing
		End If

	End Sub

#End Region

#Region "Metodos Publicos"

	Public Sub Agrega()
		_Agrega()
	End Sub

	Public Sub Elimina()
		_Elimina()
	End Sub

	Public Sub Modifica()
		_Modifica()
	End Sub

	Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
		Return _Selecciona(bAlias)
	End Function

	Public Function SeleccionaLlave() As DataSet
		Return _SeleccionaLlave()
	End Function

	Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
		Return _SeleccionaBusca(bAlias)
	End Function

	Public Sub SeleccionaProceso()
		_SeleccionaProceso()
	End Sub

	Public Function Maximo() As Long
		Return _Maximo()
	End Function

	''' <summary>
	''' The field order in each list matches TipoBusqueda or TipoBusquedaAlias, so a selected index
	''' maps back through ComboSeleccion.
	''' </summary>
	Public Sub ComboBusqueda(ByRef ddlBusqueda As Object,
							 Optional ByVal bAlias As Boolean = False)
		If Not bAlias Then
			_ComboBusqueda("IDTipoRecepcion, TipoRecepcion, IDSubtipoRecepcion, Nombre", ddlBusqueda)
		Else
			_ComboBusqueda("IDSubtipoRecepcion,Nombre", ddlBusqueda)
		End If
	End Sub

	Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
		Return _ComboSeleccion(Seleccion, bAlias)
	End Function

	Public Sub CargaComboDB(ByRef ComboBox As Web.UI.WebControls.DropDownList)
		_CargaComboDB(ComboBox)
	End Sub

    ''' <summary>
    ''' Builds a fresh instance, loads it by key and returns Nombre, or Nothing when the load fails,
    ''' including when no row is found; Int64 arguments are assigned to Integer properties, so
    ''' values outside the Integer range overflow.
    ''' </summary>
    Public Shared Function readIndex(_IDTipoRecepcion As Int64, _IDSubtipoRecepcion As Int64) As String
	    Dim mSubTipoRecepcion As New SubtipoRecepcion_Class

	    mSubTipoRecepcion.IDTipoRecepcion = _IDTipoRecepcion
	    mSubTipoRecepcion.IDSubtipoRecepcion = _IDSubtipoRecepcion
	    mSubTipoRecepcion.SeleccionaProceso()

	    If Not mSubTipoRecepcion.Err Then
	        Return mSubTipoRecepcion.Nombre
	    Else
	        Return Nothing
	    End If
	End Function

#End Region

End Class
