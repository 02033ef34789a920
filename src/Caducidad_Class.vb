' Maps rows of the Caducidad table (an integer key plus two day counts) to and from this object's
' properties. It builds SQL text from the current property values and sends it through the object
' returned by TipoDB("strConnSQL"). Most methods copy that object's Err and ErrorStr into _Err and
' _ErrorStr, so callers check those after each call. Once Comando is assigned, inserts, updates,
' deletes and selects run with it. SeleccionaProceso and FechasCaducidad load the day counts for
' the current IDCaducidad, and FechasCaducidad also turns them into dates counted from today.
Option Strict Off
Option Explicit On

Public Class Caducidad_Class
	Inherits EntidadGenerica_Class
	
    'local variable(s) to hold Property value(s)
	Private _Comando As Object

	''' <summary>
	''' Becomes True only through the Comando setter and is never reset in this class, so once a
	''' command is given, every later statement that checks it uses that command.
	''' </summary>
	Private _EsTransaccion As Boolean = False


	' Definicion de propiedades desde aqui
	Private _IDCaducidad As Integer
	Private _DiasReanalisis As Integer
	Private _DiasCaducidad As Integer
	''' <summary>
	''' Set only by FechasCaducidad; until then both dates keep the default Date value.
	''' </summary>
	Private _FechaReanalisis As Date
	Private _FechaCaducidad As Date

	Public Property Comando() As Object
		Get
            Comando = _Comando
		End Get
		Set(ByVal value As Object)
            _Comando = value
			' Assigning any value, even Nothing, switches the object onto the Comando path.
			_EsTransaccion = True
		End Set
	End Property

	Public Property IDCaducidad() As Integer
		Get
			IDCaducidad = _IDCaducidad
		End Get
		Set(ByVal Value As Integer)
			_IDCaducidad = Value
		End Set
	End Property

	Public Property DiasReanalisis() As Integer
		Get
			DiasReanalisis = _DiasReanalisis
		End Get
		Set(ByVal Value As Integer)
			_DiasReanalisis = Value
		End Set
	End Property

	Public Property DiasCaducidad() As Integer
		Get
			DiasCaducidad = _DiasCaducidad
		End Get
		Set(ByVal Value As Integer)
			_DiasCaducidad = Value
		End Set
	End Property

	Public ReadOnly Property FechaReanalisis() As Date
		Get
			FechaReanalisis = _FechaReanalisis
		End Get		
	End Property

	Public ReadOnly Property FechaCaducidad() As Date
		Get
			FechaCaducidad = _FechaCaducidad
		End Get
	End Property


	Private Sub _Agrega()
		Dim BD As Object, strSQL As String
		BD = TipoDB("strConnSQL")
		strSQL = "INSERT INTO Caducidad(IDCaducidad, DiasReanalisis, DiasCaducidad)"
		' Values are written as plain integer text, e.g. IDCaducidad 3, DiasReanalisis 30,
		' DiasCaducidad 365 give VALUES (3,30,365); the caller supplies the key, and Maximo
		' reports the current highest one.
		strSQL = strSQL & " VALUES (" & IDCaducidad.ToString & "," & DiasReanalisis.ToString & "," & DiasCaducidad.ToString & ")"
		If _EsTransaccion Then
			BD.EjecutaDB(strSQL, Comando)
		Else
			BD.EjecutaDB(strSQL)
		End If
		_Err = BD.Err
        _ErrorStr = BD.ErrorStr
	End Sub

	Private Sub _Elimina()
		Dim BD As Object, strSQL As String
		BD = TipoDB("strConnSQL")
		strSQL = "DELETE FROM Caducidad"
        ' Targets only rows whose key equals the current IDCaducidad; if none match, nothing is
        ' removed.
        strSQL = strSQL & " WHERE IDCaducidad = " & IDCaducidad.ToString
		If _EsTransaccion Then
			BD.EjecutaDB(strSQL, Comando)
		Else
			BD.EjecutaDB(strSQL)
		End If
        _Err = BD.Err
        _ErrorStr = BD.ErrorStr
	End Sub

	Private Sub _Modifica()
		Dim BD As Object, strSQL As String
		BD = TipoDB("strConnSQL")
		strSQL = "UPDATE Caducidad"
        strSQL = strSQL & " SET DiasReanalisis = " & DiasReanalisis.ToString & ","
        strSQL = strSQL & " DiasCaducidad = " & DiasCaducidad.ToString
        ' The key is used only to find the row and is never changed here, so moving a row to
        ' another key takes Elimina then Agrega.
        strSQL = strSQL & " WHERE IDCaducidad = " & IDCaducidad.ToString
		If _EsTransaccion Then
			BD.EjecutaDB(strSQL, Comando)
		Else
			BD.EjecutaDB(strSQL)
		End If
        _Err = BD.Err
        _ErrorStr = BD.ErrorStr
	End Sub

	Private Function _Selecciona() As DataSet
		Dim BD As Object
		Dim strSQL As String
		Dim DSResultado As DataSet
		BD = TipoDB("strConnSQL")
        strSQL = "SELECT IDCaducidad, DiasReanalisis, DiasCaducidad"
        strSQL = strSQL & " FROM Caducidad"
		' The ORDER BY comes from _OrdenSQL, which only lets the three known column names through.
		strSQL = strSQL & _OrdenSQL()
		If _EsTransaccion Then
			DSResultado = BD.SeleccionaDB(strSQL, "Caducidad", Comando)
		Else
			DSResultado = BD.SeleccionaDB(strSQL, "Caducidad")
		End If
        _Err = BD.Err
        _ErrorStr = BD.ErrorStr
		_Selecciona = DSResultado
	End Function


	Private Function _SeleccionaLlave() As DataSet
		Dim BD As Object
		Dim strSQL As String
		Dim DSResultado As DataSet
		BD = TipoDB("strConnSQL")
        strSQL = "SELECT IDCaducidad, DiasReanalisis, DiasCaducidad FROM Caducidad"
		strSQL = strSQL & " WHERE IDCaducidad = " & IDCaducidad.ToString
		If _EsTransaccion Then
			DSResultado = BD.SeleccionaDB(strSQL, "Caducidad", Comando)
		Else
			DSResultado = BD.SeleccionaDB(strSQL, "Caducidad")
		End If
        _Err = BD.Err
        _ErrorStr = BD.ErrorStr
		_SeleccionaLlave = DSResultado
	End Function

	Private Function _SeleccionaBusca() As DataSet
		Dim BD As Object
		Dim strSQL As String
		Dim DSResultado As DataSet
		BD = TipoDB("strConnSQL")
        strSQL = "SELECT IDCaducidad, DiasReanalisis, DiasCaducidad"
		strSQL = strSQL & " FROM Caducidad "
		' IDCaducidad is searched by Val, so "12abc" becomes 12 and non-numeric text becomes 0;
		' the other two fields use a prefix LIKE with single quotes doubled, so "3" matches 3, 30
		' and 365. Any other CampoBusca adds no WHERE and returns every row.
		Select Case CampoBusca
			Case "IDCaducidad"
				strSQL = strSQL & " WHERE IDCaducidad = " & Val(ValorBusca).ToString
            Case "DiasReanalisis"
                strSQL = strSQL & " WHERE DiasReanalisis LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DiasCaducidad"
                strSQL = strSQL & " WHERE DiasCaducidad LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
		End Select
		strSQL = strSQL & _OrdenSQL()
		If _EsTransaccion Then
			DSResultado = BD.SeleccionaDB(strSQL, "Caducidad", Comando)
		Else
			DSResultado = BD.SeleccionaDB(strSQL, "Caducidad")
		End If
        _Err = BD.Err
        _ErrorStr = BD.ErrorStr
		_SeleccionaBusca = DSResultado
	End Function

	Private Sub _SeleccionaProceso()
		Dim DSCuenta As DataSet
		Dim DTCuenta As DataTable
		' Reads the row for the current IDCaducidad back into the properties; on a database error
		' the properties are left as they were.
		DSCuenta = _SeleccionaLlave()
		If _Err = False Then
			DTCuenta = DSCuenta.Tables(0)
			If DTCuenta.Rows.Count > 0 Then
                IDCaducidad = CInt(DTCuenta.Rows(0).Item("IDCaducidad"))
                DiasCaducidad = CInt(DTCuenta.Rows(0).Item("DiasCaducidad"))
                DiasReanalisis = CInt(DTCuenta.Rows(0).Item("DiasReanalisis"))
			Else
				' No matching row also counts as an error, and the properties keep their previous
				' values.
				_Err = True
                _ErrorStr = "Falta información en la entidad Caducidad para el id " & IDCaducidad
			End If
		End If
		If DSCuenta IsNot Nothing Then
			DSCuenta.Dispose()
			DSCuenta = Nothing
		End If
		If DTCuenta IsNot Nothing Then
			DTCuenta.Dispose()
			DTCuenta = Nothing
		End If
	End Sub


	Private Function _OrdenSQL() As String
		Dim Campo As String = "IDCaducidad"
		For Each Columna As String In New String() {"IDCaducidad", "DiasReanalisis", "DiasCaducidad"}
			' Trimmed and compared without case, so "diasreanalisis " selects DiasReanalisis; any
			' other value, empty included, leaves the default IDCaducidad.
			If String.Equals(Trim(CStr(CampoOrdena)), Columna, StringComparison.OrdinalIgnoreCase) Then Campo = Columna
		Next
		Dim Direccion As String = "ASC"
		' Only "DESC" in any case gives descending order, e.g. CampoOrdena "diascaducidad" and
		' TipoOrdena "desc" give " ORDER BY DiasCaducidad DESC"; anything else sorts ascending.
		If String.Equals(Trim(CStr(TipoOrdena)), "DESC", StringComparison.OrdinalIgnoreCase) Then Direccion = "DESC"
		Return " ORDER BY " & Campo & " " & Direccion
	End Function

	Private Function _Maximo() As Long
		Dim BD As Object, strSQL As String
		BD = TipoDB("strConnSQL")
        strSQL = "SELECT Max(IDCaducidad) FROM Caducidad"
		' Val converts the returned text to a number; text that doesn't start with digits gives 0.
		_Maximo = Val(CStr(BD.CampoDB(strSQL)))
        _Err = BD.Err
        _ErrorStr = BD.ErrorStr
	End Function


	Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
		' Indexes 0, 1 and 2 follow the column order passed to _ComboBusqueda in ComboBusqueda;
		' any other index returns Nothing.
		Select Case Seleccion
			Case 0
                _ComboSeleccion = "IDCaducidad"
			Case 1
                _ComboSeleccion = "DiasReanalisis"
            Case 2
                _ComboSeleccion = "DiasCaducidad"
		End Select
	End Function

    Private Sub _FechasCaducidad()
        Dim DSCuenta As DataSet
        Dim DTCuenta As DataTable
        ' Same lookup by key as SeleccionaProceso, but only the day counts are reloaded before the
        ' dates are derived from them.
        DSCuenta = _SeleccionaLlave()
        If Err = False Then
            DTCuenta = DSCuenta.Tables(0)
            If DTCuenta.Rows.Count > 0 Then
                DiasCaducidad = CInt(DTCuenta.Rows(0).Item("DiasCaducidad"))
                DiasReanalisis = CInt(DTCuenta.Rows(0).Item("DiasReanalisis"))
                ' Both dates count from today at midnight, e.g. DiasCaducidad 365 gives today plus
                ' 365 days and DiasReanalisis 30 gives today plus 30; a negative count gives a
                ' past date.
                _FechaCaducidad = DateAdd(DateInterval.Day, DiasCaducidad, Date.Today)
                _FechaReanalisis = DateAdd(DateInterval.Day, DiasReanalisis, Date.Today)
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Caducidad para el idcaducidad " & IDCaducidad
            End If
        End If
        If DSCuenta IsNot Nothing Then
            DSCuenta.Dispose()
            DSCuenta = Nothing
        End If
        If DTCuenta IsNot Nothing Then
            DTCuenta.Dispose()
            DTCuenta = Nothing
        End If
    End Sub

	''' <summary>
	''' Clears the key, the day counts and the error state, but leaves Comando, the transaction flag
	''' and both computed dates untouched.
	''' </summary>
	Private Sub _Reinicia()
		IDCaducidad = 0
		DiasCaducidad = 0
		DiasReanalisis = 0
		_Err = False
		_ErrorStr = Nothing
	End Sub

	Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
		Select Case OpcionCuenta
			Case OpcionCuenta.CuentaPorLlave
                ' Counts rows with the current key; any other option leaves the result as Nothing.
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " FROM Caducidad"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " WHERE IDCaducidad = " & IDCaducidad.ToString
		End Select
	End Function

	Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
		Dim nRegistros As Integer = 0
		Dim BD As Object
		Dim DSCuenta As DataSet
		Dim DTCuenta As DataTable
		Dim strSQL As String
		BD = TipoDB("strConnSQL")
		strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta)
        ' This query is sent without Comando, even when a command has been assigned.
        DSCuenta = BD.SeleccionaDB(strSQL, "Caducidad")
		If Not BD.err Then
			DTCuenta = DSCuenta.Tables(0)
			If DTCuenta.Rows.Count > 0 Then
				' A NULL count becomes Nothing, which converts to 0 for the Integer; the count is
				' returned as a Double.
				nRegistros = IIf(DTCuenta.Rows(0).IsNull("nRegistros"), Nothing, DTCuenta.Rows(0).Item("nRegistros"))
			End If
		Else
			_Err = BD.Err
            _ErrorStr = BD.ErrorStr
		End If
		If DSCuenta IsNot Nothing Then
			DSCuenta.Dispose()
			DSCuenta = Nothing
		End If
		If DTCuenta IsNot Nothing Then
			DTCuenta.Dispose()
			DTCuenta = Nothing
		End If
		_CuentaPorCondicion = nRegistros

	End Function

	Public Enum OpcionCuenta
		CuentaPorLlave
	End Enum

	Private Enum TipoBusqueda
		IDCaducidad
		DiasReanalisis
        DiasCaducidad
	End Enum
' Definicion de propiedades hasta aqui


    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function


    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

	Public Function SeleccionaBusca() As DataSet
		SeleccionaBusca = _SeleccionaBusca()
	End Function


	Public Sub SeleccionaProceso()
		_SeleccionaProceso()
	End Sub


    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The column list is in the same order as the indexes ComboSeleccion maps back to names.
        _ComboBusqueda("IDCaducidad, DiasReanalisis, DiasCaducidad", ddlBusqueda)
    End Sub

	Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
		ComboSeleccion = _ComboSeleccion(Seleccion)
	End Function

	Public Sub FechasCaducidad()
		' Must run after IDCaducidad is set; read FechaCaducidad and FechaReanalisis only when
		' _Err is False afterwards.
		_FechasCaducidad()
	End Sub	

	Public Sub Reinicia()
		' Useful before reusing one instance for another record, since earlier errors would
		' otherwise stay set.
		_Reinicia()
	End Sub

	Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
		CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
	End Function

End Class
