' Stores and queries the distance between an origin and a destination location group in the
' GrupoDistancia table, one row per pair of group IDs. Callers set the properties and then call a
' public method, which passes to a private routine that builds SQL text from those properties.
' That routine runs the SQL through the strConnSQL database object and copies its error code and
' text into _Err and _ErrorStr for the caller to check. Searching and ordering read the inherited
' CampoBusca, ValorBusca, CampoOrdena and TipoOrdena values, and _ComboSeleccion maps a search
' index to a field name that _SeleccionaBusca accepts.
Imports Microsoft.VisualBasic
Public Class GrupoDistancia_Class 
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Values 0, 1 and 2 are the indexes that _ComboSeleccion turns into search field names.
    ''' </summary>
    Private Enum TipoBusqueda
        IDGrupoUbicacionO = 0
        IDGrupoUbicacionD
        Distancia
    End Enum

    Private _IDGrupoUbicacionO As Integer
    Private _IDGrupoUbicacionD As Integer
    Private _Distancia As Decimal
    Public Sub New()

    End Sub

    Public Property IDGrupoUbicacionO() As Integer
        Get
            Return _IDGrupoUbicacionO
        End Get
        Set(ByVal pIDGrupoUbicacionO As Integer)
            _IDGrupoUbicacionO = pIDGrupoUbicacionO
        End Set 			
    End Property

    Public Property IDGrupoUbicacionD() As Integer
        Get
            Return _IDGrupoUbicacionD
        End Get
        Set(ByVal pIDGrupoUbicacionD As Integer)
            _IDGrupoUbicacionD = pIDGrupoUbicacionD
        End Set 			
    End Property

    ''' <summary>
    ''' The value is rounded to nDECIMALES both when stored and when read, so the database gets the
    ''' same figure the caller reads back.
    ''' </summary>
    Public Property Distancia() As Decimal
        Get
            Return Math.Round(_Distancia, nDECIMALES)
        End Get
        Set(ByVal pDistancia As Decimal)
            _Distancia = Math.Round(pDistancia, nDECIMALES)
        End Set 			
    End Property

    Private Sub _Agrega()
        Dim objDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO GrupoDistancia(IDGrupoUbicacionO, IDGrupoUbicacionD, Distancia)"
        ' Invariant culture keeps the decimal separator a dot, so a value such as 12.5 is written
        ' as 12.5 and not as 12,5, which would split it into an extra SQL value.
        strSQL = strSQL & " VALUES (" & IDGrupoUbicacionO.ToString & "," & IDGrupoUbicacionD.ToString & "," & System.Convert.ToDouble(Distancia).ToString(Globalization.CultureInfo.InvariantCulture) & ")"

		objDB.EjecutaDB(strSQL)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
        
    ''' <summary>
    ''' The origin and destination IDs together pick the row, so both must be set before deleting,
    ''' modifying or selecting by key.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM GrupoDistancia"
        strSQL = strSQL & " WHERE IDGrupoUbicacionO = " & IDGrupoUbicacionO.ToString
        strSQL = strSQL & " AND IDGrupoUbicacionD = " & IDGrupoUbicacionD.ToString

		objDB.EjecutaDB(strSQL)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
        
    Private Sub _Modifica()
        Dim objDB = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE GrupoDistancia"
        strSQL = strSQL & " SET Distancia = '" & System.Convert.ToDouble(Distancia).ToString(Globalization.CultureInfo.InvariantCulture) & "'"
        strSQL = strSQL & " WHERE IDGrupoUbicacionO = " & IDGrupoUbicacionO.ToString
        strSQL = strSQL & " AND IDGrupoUbicacionD = " & IDGrupoUbicacionD.ToString

		objDB.EjecutaDB(strSQL)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
        
    Private Function _Selecciona() As DataSet 
        Dim objDB = TipoDB("strConnSQL")
        Dim objRs As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDGrupoUbicacionO, IDGrupoUbicacionD, Distancia"
        strSQL = strSQL & " FROM GrupoDistancia"
		strSQL = strSQL & _ClausulaOrden()
        objRs = objDB.SeleccionaDB(strSQL, "GrupoDistancia")
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objRs
    End Function

    Private Function _SeleccionaLlave() As DataSet 
        Dim objDB = TipoDB("strConnSQL")
        Dim objRs As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDGrupoUbicacionO, IDGrupoUbicacionD, Distancia FROM GrupoDistancia"
        strSQL = strSQL & " WHERE IDGrupoUbicacionO = " & IDGrupoUbicacionO.ToString
        strSQL = strSQL & " AND IDGrupoUbicacionD = " & IDGrupoUbicacionD.ToString

        objRs = objDB.SeleccionaDB(strSQL, "GrupoDistancia")
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return objRs
    End Function
        
	Private Function _SeleccionaBusca() As DataSet
		Dim objDB = TipoDB("strConnSQL")
		Dim objRs As DataSet
		Dim strSQL As String

		strSQL = "SELECT IDGrupoUbicacionO, IDGrupoUbicacionD, Distancia"
		strSQL = strSQL & " FROM GrupoDistancia "

		' A CampoBusca value that matches no case adds no WHERE clause, so every row is returned.
		' Each field accepts two spellings, and the Grupo ones are the names _ComboSeleccion
		' returns.
		Select Case CampoBusca
			Case "UbicacionOrigen", "GrupoUbicacionOrigen"
				strSQL = strSQL & " WHERE IDGrupoUbicacionO = " & _ValorNumerico(ValorBusca)
			Case "UbicacionDestino", "GrupoUbicacionDestino"
				strSQL = strSQL & " WHERE IDGrupoUbicacionD = " & _ValorNumerico(ValorBusca)
			Case "Distancia"
				strSQL = strSQL & " WHERE Distancia = " & _ValorNumerico(ValorBusca)
		End Select
		strSQL = strSQL & _ClausulaOrden()
		objRs = objDB.SeleccionaDB(strSQL, "GrupoDistancia")
		_Err = objDB.Err
		_ErrorStr = objDB.ErrorStr
		Return objRs
	End Function

	''' <summary>
	''' Only a known column name can reach ORDER BY. For example, CampoOrdena "distancia" with
	''' TipoOrdena "desc" gives " ORDER BY Distancia DESC". An empty or unknown field falls back to
	''' IDGrupoUbicacionO, and any type other than DESC becomes ASC.
	''' </summary>
	Private Function _ClausulaOrden() As String
		Dim strCampo As String = "IDGrupoUbicacionO"
		Dim strValor As String = Convert.ToString(CObj(CampoOrdena)).Trim()
		For Each strColumna As String In New String() {"IDGrupoUbicacionO", "IDGrupoUbicacionD", "Distancia"}
			If String.Equals(strValor, strColumna, StringComparison.OrdinalIgnoreCase) Then strCampo = strColumna
		Next
		Dim strTipo As String = Convert.ToString(CObj(TipoOrdena)).Trim().ToUpperInvariant()
		If strTipo <> "DESC" Then strTipo = "ASC"
		Return " ORDER BY " & strCampo & " " & strTipo
	End Function

	''' <summary>
	''' Parses with invariant culture and Float style, which allows no thousands separator. So
	''' "12.5" gives "12.5", but "1,5" or "abc" gives NULL. Under standard SQL, comparing a column
	''' with NULL using = matches no rows.
	''' </summary>
	Private Function _ValorNumerico(ByVal pValor As Object) As String
		Dim dValor As Decimal
		If Decimal.TryParse(Convert.ToString(pValor), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValor) Then
			Return dValor.ToString(Globalization.CultureInfo.InvariantCulture)
		End If
		Return "NULL"
	End Function

	Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

		' Any index outside 0 to 2 falls through and returns Nothing.
		Select Case Seleccion
			Case TipoBusqueda.IDGrupoUbicacionO
				Return "GrupoUbicacionOrigen"
			Case TipoBusqueda.IDGrupoUbicacionD
				Return "GrupoUbicacionDestino"
			Case TipoBusqueda.Distancia
				Return "Distancia"
		End Select
		Return Nothing
	End Function

	Public Sub Agrega()
		_Agrega
	End Sub
        
    Public Sub Elimina()
        _Elimina
    End Sub
        
    Public Sub Modifica()
        _Modifica
    End Sub
        
    Public Function Selecciona() As DataSet 
		Return _Selecciona
	End Function

    Public Function SeleccionaLlave() As DataSet
		Return _SeleccionaLlave
	End Function
        
	Public Function SeleccionaBusca() As DataSet
		Return  _SeleccionaBusca
	End Function
	''' <summary>
	''' The field list is passed as it stands to the inherited _ComboBusqueda, which fills the given
	''' list control.
	''' </summary>
	Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
		_ComboBusqueda("DGrupoUbicacionO, IDGrupoUbicacionD, Distancia", ddlBusqueda)
	End Sub
	Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
		Return _ComboSeleccion(Seleccion)
	End Function

End Class
