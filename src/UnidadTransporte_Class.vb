' Reads and writes rows of the UnidadTransporte table for the one transport unit held in this
' object's properties. It builds SQL text and passes it to the late-bound data object returned by
' the inherited TipoDB("strConnSQL"), which Option Strict Off allows. Writes take the key and
' columns from the properties. Reads return DataSets joined to the type, state, line and class
' tables, or, through SeleccionaProceso, copy one row back into the properties. Search and
' ordering read the inherited CampoBusca, ValorBusca, CampoOrdena and TipoOrdena, and the search
' names match the lists that ComboBusqueda and ComboSeleccion expose.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient

Public Class UnidadTransporte_Class
	Inherits EntidadGenerica_Class
	
	''' <summary>
	''' Opaque to this class: it is handed unchanged as the extra argument to every EjecutaDB,
	''' SeleccionaDB and CampoDB call while _EsTransaccion is True.
	''' </summary>
	Private _Comando As Object
	''' <summary>
	''' Chooses between the two call forms in every data method. Only the Comando setter changes it,
	''' and nothing sets it back, so after the first assignment, even of Nothing, every later call
	''' on this instance passes Comando.
	''' </summary>
	Private _EsTransaccion As Boolean = False
	
	Public Property Comando() As Object
		Get
			Return _Comando
		End Get
		Set(ByVal Value As Object)
			_Comando = Value
			_EsTransaccion = True
		End Set
	End Property
	
	''' <summary>
	''' Key of the row: Agrega inserts it as given, Elimina, Modifica and SeleccionaLlave match on
	''' it, and SeleccionaBuscaGeneral filters on it only when it is not zero.
	''' </summary>
	Public Property IDUnidadTransporte() As Integer
		Get
			Return _IDUnidadTransporte
		End Get
		Set(ByVal Value As Integer)
			_IDUnidadTransporte = Value
		End Set
	End Property
	Private _IDUnidadTransporte As Integer
	
	
	Public Property IDTipoTransporte() As Integer
		Get
			Return _IDTipoTransporte
		End Get
		Set(ByVal Value As Integer)
			_IDTipoTransporte = Value
		End Set
	End Property
	Private _IDTipoTransporte As Integer
	
	
	Public Property IDEstadoUnidadTransporte() As Integer
		Get
			Return _IDEstadoUnidadTransporte
		End Get
		Set(ByVal Value As Integer)
			_IDEstadoUnidadTransporte = Value
		End Set
	End Property
	Private _IDEstadoUnidadTransporte As Integer
	
	
	Public Property IDLineaTransporte() As Integer
		Get
			Return _IDLineaTransporte
		End Get
		Set(ByVal Value As Integer)
			_IDLineaTransporte = Value
		End Set
	End Property
	Private _IDLineaTransporte As Integer
	
	
	Public Property IDClaseUnidadTransporte() As Integer
		Get
			Return _IDClaseUnidadTransporte
		End Get
		Set(ByVal Value As Integer)
			_IDClaseUnidadTransporte = Value
		End Set
	End Property
	Private _IDClaseUnidadTransporte As Integer
	
	
	Public Property Nombre() As String
		Get
			Return _Nombre
		End Get
		Set(ByVal Value As String)
			_Nombre = Value
		End Set
	End Property
	Private _Nombre As String
	
	
	Public Property Placas() As String
		Get
			Return _Placas
		End Get
		Set(ByVal Value As String)
			_Placas = Value
		End Set
	End Property
	Private _Placas As String
	
	
	''' <summary>
	''' Agrega and Modifica write both Nothing and the empty string as SQL NULL, because VB compares
	''' Nothing equal to "". SeleccionaProceso reads NULL back as Nothing.
	''' </summary>
	Public Property NumeroEconomico() As String
		Get
			Return _NumeroEconomico
		End Get
		Set(ByVal Value As String)
			_NumeroEconomico = Value
		End Set
	End Property
	Private _NumeroEconomico As String
	
	
	''' <summary>
	''' Handled like NumeroEconomico: empty or Nothing is stored as NULL, and NULL reads back as
	''' Nothing.
	''' </summary>
	Public Property Propietario() As String
		Get
			Return _Propietario
		End Get
		Set(ByVal Value As String)
			_Propietario = Value
		End Set
	End Property
	Private _Propietario As String
	
	
	Public Property Refrigerador() As String
		Get
			Return _Refrigerador
		End Get
		Set(ByVal Value As String)
			_Refrigerador = Value
		End Set
	End Property
	Private _Refrigerador As String
	
	''' <summary>
	''' This and the next three read-only names come from the joined lookup tables and are filled
	''' only by SeleccionaProceso. Until then they are Nothing, and Agrega and Modifica never write
	''' them.
	''' </summary>
	Public ReadOnly Property NombreTipoTransporte() As String
		Get
			Return _NombreTipoTransporte
		End Get
	End Property
	Private _NombreTipoTransporte As String
	
	Public ReadOnly Property NombreEstadoUniTrans() As String
		Get
			Return _NombreEstadoUniTrans
		End Get
	End Property
	Private _NombreEstadoUniTrans As String
	
	Public ReadOnly Property NombreLineaTransporte() As String
		Get
			Return _NombreLineaTransporte
		End Get
	End Property
	Private _NombreLineaTransporte As String
	
	Public ReadOnly Property NombreClaseUniTrans() As String
		Get
			Return _NombreClaseUniTrans
		End Get
	End Property
	Private _NombreClaseUniTrans As String
	
	''' <summary>
	''' The single option Libres selects units of the current IDTipoTransporte whose
	''' IDEstadoUnidadTransporte is 1. Any other value makes the query builders return Nothing.
	''' </summary>
	Enum TipoConsulta
		Libres = 0
	End Enum
	
	
	''' <summary>
	''' Values 0 to 9 follow the order of the names that ComboBusqueda lists in its full mode.
	''' _ComboSeleccion turns each value back into the CampoBusca text that _SeleccionaBusca
	''' matches.
	''' </summary>
	Private Enum TipoBusqueda As Integer
		IDUnidadTransporte = 0
		Nombre = 1
		IDTipoTransporte = 2
		TipoTransporte = 3
		IDEstadoUnidadTransporte = 4
		EstadoUnidadTransporte = 5
		IDLineaTransporte = 6
		LineaTransporte = 7
		IDClaseUnidadTransporte = 8
		ClaseUnidadTransporte = 9
	End Enum
	
	''' <summary>
	''' Ordinals of the two-entry list that ComboBusqueda offers when bAlias is True. They match the
	''' fields that the SeleccionaBusca(OpcionConsulta) form filters on.
	''' </summary>
	Private Enum TipoBusquedaAlias As Integer
		IDUnidadTransporte = 0
		Nombre = 1
	End Enum
	
	''' <summary>
	''' Builds the ORDER BY text from CampoOrdena and TipoOrdena. Each dot-separated part is
	''' trimmed, stripped of one pair of surrounding brackets and requoted. For example, UT.[Nombre]
	''' with desc becomes [UT].[Nombre] DESC, and any direction other than DESC, in any letter case,
	''' gives ASC.
	''' </summary>
	Private Function _ExpresionOrden() As String
		Dim partes() As String = CStr(CampoOrdena).Trim().Split("."c)
		Using cmbConstructor As New SqlCommandBuilder()
			For i As Integer = 0 To partes.Length - 1
				Dim parte As String = partes(i).Trim()
				' Unquoting first keeps an already bracketed part from being wrapped twice, since
				' QuoteIdentifier would escape its brackets.
				If parte.Length > 1 AndAlso parte.StartsWith("[") AndAlso parte.EndsWith("]") Then
					parte = cmbConstructor.UnquoteIdentifier(parte)
				End If
				' QuoteIdentifier wraps the part in the builder's brackets and doubles any ']'
				' inside it.
				partes(i) = cmbConstructor.QuoteIdentifier(parte)
			Next
		End Using
		If String.Equals(CStr(TipoOrdena).Trim(), "DESC", StringComparison.OrdinalIgnoreCase) Then
			Return String.Join(".", partes) & " DESC"
		End If
		Return String.Join(".", partes) & " ASC"
	End Function
	
	''' <summary>
	''' Inserts one row with the caller's IDUnidadTransporte; no key is generated here. Numbers go
	''' in as literals, and text has its single quotes doubled, so A'B is written as 'A''B'.
	''' </summary>
	Private Sub _Agrega()
		' The returned object is used late-bound for EjecutaDB, Err and ErrorStr here and in the
		' other data methods.
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		strSQL = "INSERT INTO UnidadTransporte(IDUnidadTransporte, IDTipoTransporte,"
		strSQL = strSQL & " IDEstadoUnidadTransporte, IDLineaTransporte, IDClaseUnidadTransporte,"
		strSQL = strSQL & " Nombre, Placas, NumeroEconomico, Propietario, Refrigerador)"
		strSQL = strSQL & " VALUES(" & IDUnidadTransporte.ToString & "," & IDTipoTransporte.ToString & ","
		strSQL = strSQL & IDEstadoUnidadTransporte.ToString & "," & IDLineaTransporte.ToString & ","
		strSQL = strSQL & IDClaseUnidadTransporte.ToString & ",'" & Replace(Nombre, "'", "''") & "','"
		strSQL = strSQL & Replace(Placas, "'", "''") & "',"
		' The result is NULL when NumeroEconomico is Nothing or empty, and the quoted text
		' otherwise. IIf evaluates both branches before it chooses one.
		strSQL = strSQL & IIf(NumeroEconomico = Nothing, "NULL", "'" & Replace(NumeroEconomico, "'", "''") & "'") & ","
		strSQL = strSQL & IIf(Propietario = Nothing, "NULL", "'" & Replace(Propietario, "'", "''") & "'") & ",'"
		strSQL = strSQL & Replace(Refrigerador, "'", "''") & "')"
		' With Comando set, the statement goes through that command; otherwise the data object
		' runs it on its own.
		If _EsTransaccion Then
			cnnDB.EjecutaDB(strSQL, Comando)
		Else
			cnnDB.EjecutaDB(strSQL)
		End If
		' Copying the data object's error state overwrites the result of any earlier call, so
		' callers check Err after each operation.
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Sub
	
	''' <summary>
	''' Deletes the row matching IDUnidadTransporte; no other property is read.
	''' </summary>
	Private Sub _Elimina()
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		strSQL = "DELETE FROM UnidadTransporte"
		strSQL = strSQL & " WHERE IDUnidadTransporte = " & IDUnidadTransporte.ToString
		If _EsTransaccion Then
			cnnDB.EjecutaDB(strSQL, Comando)
		Else
			cnnDB.EjecutaDB(strSQL)
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Sub
	
	''' <summary>
	''' Rewrites every stored column of the row whose key equals IDUnidadTransporte. SET assigns the
	''' key its own value, so this never moves a row to a new key, and the four read-only names are
	''' not touched.
	''' </summary>
	Private Sub _Modifica()
		Dim cnnDB As Object
		Dim strSQL As String
		cnnDB = TipoDB("strConnSQL")
		strSQL = "UPDATE UnidadTransporte"
		strSQL = strSQL & " SET IDUnidadTransporte   = " & IDUnidadTransporte.ToString & ","
		strSQL = strSQL & " IDTipoTransporte         = " & IDTipoTransporte.ToString & ","
		strSQL = strSQL & " IDEstadoUnidadTransporte = " & IDEstadoUnidadTransporte.ToString & ","
		strSQL = strSQL & " IDLineaTransporte        = " & IDLineaTransporte.ToString & ","
		strSQL = strSQL & " IDClaseUnidadTransporte  = " & IDClaseUnidadTransporte.ToString & ","
		strSQL = strSQL & " Nombre                   = '" & Replace(Nombre, "'", "''") & "',"
		strSQL = strSQL & " Placas                   = '" & Replace(Placas, "'", "''") & "',"
		' Same NULL rule as _Agrega: Nothing or empty text stores NULL.
		strSQL = strSQL & " NumeroEconomico          = " & IIf(NumeroEconomico = Nothing, "NULL", "'" & Replace(NumeroEconomico, "'", "''") & "'") & ","
		strSQL = strSQL & " Propietario              = " & IIf(Propietario = Nothing, "NULL", "'" & Replace(Propietario, "'", "''") & "'") & ","
		strSQL = strSQL & " Refrigerador             = '" & Replace(Refrigerador, "'", "''") & "'"
		strSQL = strSQL & " WHERE IDUnidadTransporte = " & IDUnidadTransporte.ToString
		If _EsTransaccion Then
			cnnDB.EjecutaDB(strSQL, Comando)
		Else
			cnnDB.EjecutaDB(strSQL)
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Sub
	
	''' <summary>
	''' Returns every unit joined to its type, state, line and class names. Each query in this class
	''' uses INNER JOIN, so it drops any unit whose four foreign IDs lack a matching lookup row.
	''' </summary>
	Private Function _Selecciona() As DataSet
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		strSQL = "SELECT  UT.IDUnidadTransporte, UT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, UT.IDEstadoUnidadTransporte, EUT.Nombre AS NombreEstadoUniTrans, "
		strSQL = strSQL & " UT.IDLineaTransporte, LT.Nombre AS NombreLineaTransporte, UT.IDClaseUnidadTransporte, CUT.Nombre AS NombreClaseUniTrans, UT.Nombre, UT.Placas, "
		strSQL = strSQL & " UT.NumeroEconomico, UT.Propietario, UT.Refrigerador"
		strSQL = strSQL & " FROM UnidadTransporte AS UT INNER JOIN"
		strSQL = strSQL & " TipoTransporte AS TT ON UT.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
		strSQL = strSQL & " EstadoUnidadTransporte AS EUT ON UT.IDEstadoUnidadTransporte = EUT.IDEstadoUnidadTransporte INNER JOIN"
		strSQL = strSQL & " LineaTransporte AS LT ON UT.IDLineaTransporte = LT.IDLineaTransporte INNER JOIN"
		strSQL = strSQL & " ClaseUnidadTransporte AS CUT ON UT.IDClaseUnidadTransporte = CUT.IDClaseUnidadTransporte"
		' Or evaluates both sides. When either ordering setting equals Nothing, the default key
		' order is used and _ExpresionOrden is not called, so CampoOrdena has no effect without
		' TipoOrdena.
		If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
			strSQL = strSQL & " ORDER BY UT.IDUnidadTransporte"
		Else
			strSQL = strSQL & " ORDER BY " & _ExpresionOrden()
		End If
		If _EsTransaccion Then
			' Both call forms name the resulting table UnidadTransporte.
			_Selecciona = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte", Comando)
		Else
			_Selecciona = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte")
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Function
	
	''' <summary>
	''' Builds the full ordered query for an option. For Libres with IDTipoTransporte 3 and no
	''' ordering set, the text ends WHERE UT.IDTipoTransporte = 3 AND UT.IDEstadoUnidadTransporte =
	''' 1 ORDER BY UT.IDUnidadTransporte.
	''' </summary>
	Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
		Select Case OpcionConsulta
			Case TipoConsulta.Libres
				_CreaCadenaConsulta = "SELECT UT.IDUnidadTransporte, UT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, UT.IDEstadoUnidadTransporte, EUT.Nombre AS NombreEstadoUniTrans, "
				_CreaCadenaConsulta = _CreaCadenaConsulta & " UT.IDLineaTransporte, LT.Nombre AS NombreLineaTransporte, UT.IDClaseUnidadTransporte, CUT.Nombre AS NombreClaseUniTrans, UT.Nombre, UT.Placas, "
				_CreaCadenaConsulta = _CreaCadenaConsulta & " UT.NumeroEconomico, UT.Propietario, UT.Refrigerador"
				_CreaCadenaConsulta = _CreaCadenaConsulta & " FROM UnidadTransporte AS UT INNER JOIN"
				_CreaCadenaConsulta = _CreaCadenaConsulta & " TipoTransporte AS TT ON UT.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
				_CreaCadenaConsulta = _CreaCadenaConsulta & " EstadoUnidadTransporte AS EUT ON UT.IDEstadoUnidadTransporte = EUT.IDEstadoUnidadTransporte INNER JOIN"
				_CreaCadenaConsulta = _CreaCadenaConsulta & " LineaTransporte AS LT ON UT.IDLineaTransporte = LT.IDLineaTransporte INNER JOIN"
				_CreaCadenaConsulta = _CreaCadenaConsulta & " ClaseUnidadTransporte AS CUT ON UT.IDClaseUnidadTransporte = CUT.IDClaseUnidadTransporte"
				_CreaCadenaConsulta = _CreaCadenaConsulta & " WHERE UT.IDTipoTransporte = " & IDTipoTransporte.ToString
				_CreaCadenaConsulta = _CreaCadenaConsulta & " AND UT.IDEstadoUnidadTransporte = 1"
				If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
					_CreaCadenaConsulta = _CreaCadenaConsulta & " ORDER BY UT.IDUnidadTransporte"
				Else
					_CreaCadenaConsulta = _CreaCadenaConsulta & " ORDER BY " & _ExpresionOrden()
				End If
		End Select
	End Function
	
	''' <summary>
	''' Runs the text from _CreaCadenaConsulta, which reads IDTipoTransporte, so that property must
	''' be set before the call.
	''' </summary>
	Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		strSQL = _CreaCadenaConsulta(OpcionConsulta)
		If _EsTransaccion Then
			_Selecciona = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte", Comando)
		Else
			_Selecciona = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte")
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Function
	
	''' <summary>
	''' Selects the one row whose key is IDUnidadTransporte, with its joined names.
	''' SeleccionaProceso reads the first row of this result.
	''' </summary>
	Private Function _SeleccionaLlave() As DataSet
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		strSQL = "SELECT  UT.IDUnidadTransporte, UT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, UT.IDEstadoUnidadTransporte, EUT.Nombre AS NombreEstadoUniTrans, "
		strSQL = strSQL & " UT.IDLineaTransporte, LT.Nombre AS NombreLineaTransporte, UT.IDClaseUnidadTransporte, CUT.Nombre AS NombreClaseUniTrans, UT.Nombre, UT.Placas, "
		strSQL = strSQL & " UT.NumeroEconomico, UT.Propietario, UT.Refrigerador"
		strSQL = strSQL & " FROM UnidadTransporte AS UT INNER JOIN"
		strSQL = strSQL & " TipoTransporte AS TT ON UT.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
		strSQL = strSQL & " EstadoUnidadTransporte AS EUT ON UT.IDEstadoUnidadTransporte = EUT.IDEstadoUnidadTransporte INNER JOIN"
		strSQL = strSQL & " LineaTransporte AS LT ON UT.IDLineaTransporte = LT.IDLineaTransporte INNER JOIN"
		strSQL = strSQL & " ClaseUnidadTransporte AS CUT ON UT.IDClaseUnidadTransporte = CUT.IDClaseUnidadTransporte"
		strSQL = strSQL & " WHERE UT.IDUnidadTransporte = " & IDUnidadTransporte.ToString
		If _EsTransaccion Then
			_SeleccionaLlave = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte", Comando)
		Else
			_SeleccionaLlave = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte")
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Function
	
	
	''' <summary>
	''' Filters by CampoBusca and ValorBusca. ID fields go through Val, so 12abc matches 12, and abc
	''' or an empty value matches 0. Name fields use a prefix LIKE, so Ca matches names starting
	''' with Ca. A CampoBusca not listed adds no filter and returns all units.
	''' </summary>
	Private Function _SeleccionaBusca() As DataSet
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		strSQL = "SELECT UT.IDUnidadTransporte, UT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, UT.IDEstadoUnidadTransporte, EUT.Nombre AS NombreEstadoUniTrans, "
		strSQL = strSQL & " UT.IDLineaTransporte, LT.Nombre AS NombreLineaTransporte, UT.IDClaseUnidadTransporte, CUT.Nombre AS NombreClaseUniTrans, UT.Nombre, UT.Placas, "
		strSQL = strSQL & " UT.NumeroEconomico, UT.Propietario, UT.Refrigerador"
		strSQL = strSQL & " FROM UnidadTransporte AS UT INNER JOIN"
		strSQL = strSQL & " TipoTransporte AS TT ON UT.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
		strSQL = strSQL & " EstadoUnidadTransporte AS EUT ON UT.IDEstadoUnidadTransporte = EUT.IDEstadoUnidadTransporte INNER JOIN"
		strSQL = strSQL & " LineaTransporte AS LT ON UT.IDLineaTransporte = LT.IDLineaTransporte INNER JOIN"
		strSQL = strSQL & " ClaseUnidadTransporte AS CUT ON UT.IDClaseUnidadTransporte = CUT.IDClaseUnidadTransporte"
		' 1 = 1 lets each optional filter start with AND, whether or not another filter came
		' before it.
		strSQL = strSQL & " WHERE 1 = 1 "
		Select Case CampoBusca
			Case "IDUnidadTransporte"
				strSQL = strSQL & " AND UT.IDUnidadTransporte = " & Val(ValorBusca)
			Case "Nombre"
				' Quotes are doubled, but % or _ in ValorBusca still act as LIKE wildcards.
				strSQL = strSQL & " AND UT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
			Case "IDTipoTransporte"
				strSQL = strSQL & " AND UT.IDTipoTransporte = " & Val(ValorBusca)
			Case "TipoTransporte"
				strSQL = strSQL & " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
			Case "IDEstadoUnidadTransporte"
				strSQL = strSQL & " AND UT.IDEstadoUnidadTransporte = " & Val(ValorBusca)
			Case "EstadoUnidadTransporte"
				strSQL = strSQL & " AND EUT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
			Case "IDLineaTransporte"
				strSQL = strSQL & " AND UT.IDLineaTransporte = " & Val(ValorBusca)
			Case "LineaTransporte"
				strSQL = strSQL & " AND LT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
			Case "IDClaseUnidadTransporte"
				strSQL = strSQL & " AND UT.IDClaseUnidadTransporte = " & Val(ValorBusca)
			Case "ClaseUnidadTransporte"
				strSQL = strSQL & " AND CUT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
		End Select
		If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
			strSQL = strSQL & " ORDER BY UT.IDUnidadTransporte"
		Else
			strSQL = strSQL & " ORDER BY " & _ExpresionOrden()
		End If
		If _EsTransaccion Then
			_SeleccionaBusca = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte", Comando)
		Else
			_SeleccionaBusca = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte")
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Function
	
	''' <summary>
	''' Same text as _CreaCadenaConsulta but without ORDER BY, so _SeleccionaBusca can append its
	''' filters before the ordering.
	''' </summary>
	Private Function _CreaCadenaConsultaBusca(ByVal OpcionConsulta As TipoConsulta) As String
		Select Case OpcionConsulta
			Case TipoConsulta.Libres
				_CreaCadenaConsultaBusca = "SELECT  UT.IDUnidadTransporte, UT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, UT.IDEstadoUnidadTransporte, EUT.Nombre AS NombreEstadoUniTrans, "
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " UT.IDLineaTransporte, LT.Nombre AS NombreLineaTransporte, UT.IDClaseUnidadTransporte, CUT.Nombre AS NombreClaseUniTrans, UT.Nombre, UT.Placas, "
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " UT.NumeroEconomico, UT.Propietario, UT.Refrigerador"
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " FROM UnidadTransporte AS UT INNER JOIN"
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " TipoTransporte AS TT ON UT.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " EstadoUnidadTransporte AS EUT ON UT.IDEstadoUnidadTransporte = EUT.IDEstadoUnidadTransporte INNER JOIN"
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " LineaTransporte AS LT ON UT.IDLineaTransporte = LT.IDLineaTransporte INNER JOIN"
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " ClaseUnidadTransporte AS CUT ON UT.IDClaseUnidadTransporte = CUT.IDClaseUnidadTransporte"
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " WHERE UT.IDTipoTransporte = " & IDTipoTransporte.ToString
				_CreaCadenaConsultaBusca = _CreaCadenaConsultaBusca & " AND UT.IDEstadoUnidadTransporte = 1"
		End Select
	End Function
	''' <summary>
	''' Free-unit search: takes the type and state-1 filter from _CreaCadenaConsultaBusca, narrows
	''' it by key or name prefix, then orders the result.
	''' </summary>
	Private Function _SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		strSQL = _CreaCadenaConsultaBusca(OpcionConsulta)
		' Only IDUnidadTransporte, Nombre and UnidadTransporte add a filter here. Any other value
		' returns the full free-unit list for the type.
		Select Case CampoBusca
			Case "IDUnidadTransporte"
				strSQL = strSQL & " AND UT.IDUnidadTransporte = " & Val(ValorBusca)
			Case "UnidadTransporte", "Nombre"
				strSQL = strSQL & " AND UT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
		End Select
		If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
			strSQL = strSQL & " ORDER BY UT.IDUnidadTransporte"
		Else
			strSQL = strSQL & " ORDER BY " & _ExpresionOrden()
		End If
		If _EsTransaccion Then
			_SeleccionaBusca = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte", Comando)
		Else
			_SeleccionaBusca = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte")
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Function
	
	''' <summary>
	''' Loads the row for IDUnidadTransporte into the backing fields, including the read-only lookup
	''' names, so IDUnidadTransporte must be set first. If the query fails, the fields keep their
	''' values. If it returns no row, _Err is set with a message naming the ID.
	''' </summary>
	Private Sub _SeleccionaProceso()
		Dim dtsUnidadTransporte As DataSet
		dtsUnidadTransporte = _SeleccionaLlave()
		Dim dttUnidadTransporte As DataTable = Nothing
		' Tables(0) is read only when the query reported no error.
		If _Err = False Then
			dttUnidadTransporte = dtsUnidadTransporte.Tables(0)
			With dttUnidadTransporte
				If .Rows.Count > 0 Then
					_IDUnidadTransporte = CInt(.Rows(0).Item("IDUnidadTransporte"))
					_IDTipoTransporte = CInt(.Rows(0).Item("IDTipoTransporte"))
					_NombreTipoTransporte = CStr(.Rows(0).Item("NombreTipoTransporte"))
					_IDEstadoUnidadTransporte = CInt(.Rows(0).Item("IDEstadoUnidadTransporte"))
					_NombreEstadoUniTrans = CStr(.Rows(0).Item("NombreEstadoUniTrans"))
					_IDLineaTransporte = CInt(.Rows(0).Item("IDLineaTransporte"))
					_NombreLineaTransporte = CStr(.Rows(0).Item("NombreLineaTransporte"))
					_IDClaseUnidadTransporte = CInt(.Rows(0).Item("IDClaseUnidadTransporte"))
					_NombreClaseUniTrans = CStr(.Rows(0).Item("NombreClaseUniTrans"))
					_Nombre = CStr(.Rows(0).Item("Nombre"))
					_Placas = CStr(.Rows(0).Item("Placas"))
					' Only these two columns are checked for NULL. A NULL becomes Nothing,
					' matching how Agrega and Modifica write Nothing as NULL.
					_NumeroEconomico = CStr(IIf(.Rows(0).IsNull("NumeroEconomico"), Nothing, .Rows(0).Item("NumeroEconomico")))
					_Propietario = CStr(IIf(.Rows(0).IsNull("Propietario"), Nothing, .Rows(0).Item("Propietario")))
					_Refrigerador = CStr(.Rows(0).Item("Refrigerador"))
				Else
					_Err = True
					_ErrorStr = "Falta información en la entidad UnidadTransporte para el IDUnidadTransporte " & IDUnidadTransporte.ToString
				End If
			End With
		End If
		' Both objects are disposed on every path, including the failed-query and empty-row paths.
		If Not (dtsUnidadTransporte Is Nothing) Then
			dtsUnidadTransporte.Dispose()
			dtsUnidadTransporte = Nothing
		End If
		If Not (dttUnidadTransporte Is Nothing) Then
			dttUnidadTransporte.Dispose()
			dttUnidadTransporte = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Returns the highest stored IDUnidadTransporte. The scalar passes through CStr and then Val,
	''' so text that does not start with digits becomes 0.
	''' </summary>
	Private Function _Maximo() As Long
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		' Once Comando is set, this query runs inside the shared transaction through Comando.
		strSQL = "SELECT Max(IDUnidadTransporte) FROM UnidadTransporte"
		If _EsTransaccion Then
			_Maximo = Val(CStr(cnnDB.CampoDB(strSQL, Comando)))
		Else
			_Maximo = Val(CStr(cnnDB.CampoDB(strSQL)))
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Function
	
	''' <summary>
	''' Combines optional filters: IDUnidadTransporte, IDTipoTransporte and IDEstadoUnidadTransporte
	''' each add a condition only when not zero. With 0, 3 and 0 the WHERE is 1 = 1 AND
	''' UT.IDTipoTransporte = 3, and with all three zero every unit is returned. Line and class IDs
	''' are not used.
	''' </summary>
	Private Function _SeleccionaBuscaGeneral() As DataSet
		Dim cnnDB As Object = TipoDB("strConnSQL")
		Dim strSQL As String
		strSQL = "SELECT UT.IDUnidadTransporte, UT.IDTipoTransporte, TT.Nombre AS NombreTipoTransporte, UT.IDEstadoUnidadTransporte, EUT.Nombre AS NombreEstadoUniTrans, "
		strSQL = strSQL & " UT.IDLineaTransporte, LT.Nombre AS NombreLineaTransporte, UT.IDClaseUnidadTransporte, CUT.Nombre AS NombreClaseUniTrans, UT.Nombre, UT.Placas, "
		strSQL = strSQL & " UT.NumeroEconomico, UT.Propietario, UT.Refrigerador"
		strSQL = strSQL & " FROM UnidadTransporte AS UT INNER JOIN"
		strSQL = strSQL & " TipoTransporte AS TT ON UT.IDTipoTransporte = TT.IDTipoTransporte INNER JOIN"
		strSQL = strSQL & " EstadoUnidadTransporte AS EUT ON UT.IDEstadoUnidadTransporte = EUT.IDEstadoUnidadTransporte INNER JOIN"
		strSQL = strSQL & " LineaTransporte AS LT ON UT.IDLineaTransporte = LT.IDLineaTransporte INNER JOIN"
		strSQL = strSQL & " ClaseUnidadTransporte AS CUT ON UT.IDClaseUnidadTransporte = CUT.IDClaseUnidadTransporte"
		strSQL = strSQL & " WHERE 1 = 1"
		If IDUnidadTransporte <> 0 Then
			strSQL = strSQL & " AND UT.IDUnidadTransporte = " & IDUnidadTransporte.ToString
		End If
		If IDTipoTransporte <> 0 Then
			strSQL = strSQL & " AND UT.IDTipoTransporte = " & IDTipoTransporte.ToString
		End If
		If IDEstadoUnidadTransporte <> 0 Then
			strSQL = strSQL & " AND UT.IDEstadoUnidadTransporte = " & IDEstadoUnidadTransporte.ToString
		End If
		If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
			strSQL = strSQL & " ORDER BY UT.IDUnidadTransporte"
		Else
			strSQL = strSQL & " ORDER BY " & _ExpresionOrden()
		End If
		If _EsTransaccion Then
			_SeleccionaBuscaGeneral = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte", Comando)
		Else
			_SeleccionaBuscaGeneral = cnnDB.SeleccionaDB(strSQL, "UnidadTransporte")
		End If
		_Err = cnnDB.Err
		_ErrorStr = cnnDB.ErrorStr
	End Function
	
	''' <summary>
	''' Maps a combo index back to the CampoBusca text, using TipoBusqueda for the full list and
	''' TipoBusquedaAlias for the alias list. An index outside the chosen enum leaves the result
	''' Nothing, which matches no case in the search methods and so adds no filter.
	''' </summary>
	Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
		If bAlias = False Then
			Select Case Seleccion
				Case TipoBusqueda.IDUnidadTransporte
					_ComboSeleccion = "IDUnidadTransporte"
				Case TipoBusqueda.Nombre
					_ComboSeleccion = "Nombre"
				Case TipoBusqueda.IDTipoTransporte
					_ComboSeleccion = "IDTipoTransporte"
				Case TipoBusqueda.TipoTransporte
					_ComboSeleccion = "TipoTransporte"
				Case TipoBusqueda.IDEstadoUnidadTransporte
					_ComboSeleccion = "IDEstadoUnidadTransporte"
				Case TipoBusqueda.EstadoUnidadTransporte
					_ComboSeleccion = "EstadoUnidadTransporte"
				Case TipoBusqueda.IDLineaTransporte
					_ComboSeleccion = "IDLineaTransporte"
				Case TipoBusqueda.LineaTransporte
					_ComboSeleccion = "LineaTransporte"
				Case TipoBusqueda.IDClaseUnidadTransporte
					_ComboSeleccion = "IDClaseUnidadTransporte"
				Case TipoBusqueda.ClaseUnidadTransporte
					_ComboSeleccion = "ClaseUnidadTransporte"
			End Select
		Else
			Select Case Seleccion
				Case TipoBusquedaAlias.IDUnidadTransporte
					_ComboSeleccion = "IDUnidadTransporte"
				Case TipoBusquedaAlias.Nombre
					_ComboSeleccion = "Nombre"
			End Select
		End If
	End Function
	
	''' <summary>
	''' Each public member below forwards to one private method with the same arguments, and callers
	''' read the error state afterwards through Err.
	''' </summary>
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
	
	Public Function SeleccionaBusca(ByVal OpcionConsulta As TipoConsulta) As DataSet
		Return _SeleccionaBusca(OpcionConsulta)
	End Function
	
	Public Sub SeleccionaProceso()
		_SeleccionaProceso()
	End Sub
	
	Public Function Maximo() As Long
		Return _Maximo()
	End Function
	
	Public Function SeleccionaBuscaGeneral() As DataSet
		Return _SeleccionaBuscaGeneral()
	End Function
	
	''' <summary>
	''' Passes a comma-separated name list to the inherited _ComboBusqueda. The list order must stay
	''' in step with TipoBusqueda, or with TipoBusquedaAlias when bAlias is True, because
	''' ComboSeleccion uses those enums to turn the chosen index back into a name.
	''' </summary>
	Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
		If bAlias = False Then
			_ComboBusqueda("IDUnidadTransporte, Nombre, IDTipoTransporte, TipoTransporte, IDEstadoUnidadTransporte, EstadoUnidadTransporte, IDLineaTransporte, LineaTransporte, IDClaseUnidadTransporte, ClaseUnidadTransporte", ddlBusqueda)
		Else
			_ComboBusqueda("IDUnidadTransporte,Nombre", ddlBusqueda)
		End If
	End Sub
	
	Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
		Return _ComboSeleccion(Seleccion, bAlias)
	End Function
	
	''' <summary>
	''' Looks up a unit's Nombre by key on a fresh instance, outside any transaction because Comando
	''' is never set. The Long is narrowed to Integer on assignment, so a value beyond the Integer
	''' range raises an overflow. A failed query or a missing row returns Nothing.
	''' </summary>
	Public Shared Function readIndex(ByVal _ID As Long) As String
		Dim oclsClase As New UnidadTransporte_Class
		With oclsClase
			.IDUnidadTransporte = _ID
			.SeleccionaProceso()
			If .Err = False Then
				Return .Nombre
			Else
				Return Nothing
			End If
		End With
	End Function
	
End Class
