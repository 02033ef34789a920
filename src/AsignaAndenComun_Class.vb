' Finds a free dock for loading or unloading. It passes the warehouse, company, transport type and
' an optional dock type to Anden_Class, then keeps the first positive IDAnden it returns.
' _AsignacionAndenCarga and _AsignacionAndenDescarga read the strProyecto app setting to choose a
' query variant, then hand it to the matching worker method. Subclasses set the input properties
' first, then read IDAnden and the inherited _Err/_ErrorStr once the call returns.
Imports System.Data.SqlClient
Imports System.Configuration

Public Class AsignaAndenComun_Class
	Inherits LORSANIX.ErrorGenerica_Class

#Region " Variables de la clases"
	''' <summary>
	''' IDBodega, IDCompania and IDTipoTransporte are copied unchanged into Anden_Class as the
	''' filters for every dock query.
	''' </summary>
	Protected _IDBodega As Long
	Protected Property IDBodega() As Long
		Get
			Return _IDBodega
		End Get
		Set(ByVal Value As Long)
			_IDBodega = Value
		End Set
	End Property

	Protected _IDCompania As Long
	Protected Property IDCompania() As Long
		Get
			Return _IDCompania
		End Get
		Set(ByVal Value As Long)
			_IDCompania = Value
		End Set
	End Property

	Protected _IDTipoTransporte As Integer
	Protected Property IDTipoTransporte() As Integer
		Get
			Return _IDTipoTransporte
		End Get
		Set(ByVal Value As Integer)
			_IDTipoTransporte = Value
		End Set
	End Property

	''' <summary>
	''' Output of both workers. It is set to 0 when the query returns no rows. It is left at its
	''' previous value when the rows have no positive IDAnden.
	''' </summary>
	Protected _IDAnden As Integer
	Protected Property IDAnden() As Integer
		Get
			Return _IDAnden
		End Get
		Set(ByVal Value As Integer)
			_IDAnden = Value
		End Set
	End Property

	Protected _InicioTransaccion As String
	Protected Property InicioTransaccion() As String
		Get
			Return _InicioTransaccion
		End Get
		Set(ByVal Value As String)
			_InicioTransaccion = Value
		End Set
	End Property

	Protected _FinTransaccion As String
	Protected Property FinTransaccion() As String
		Get
			Return _FinTransaccion
		End Get
		Set(ByVal Value As String)
			_FinTransaccion = Value
		End Set
	End Property

	Protected _TransaccionDB As Object
	Protected Property TransaccionDB() As Object
		Get
			Return _TransaccionDB
		End Get
		Set(ByVal Value As Object)
			_TransaccionDB = Value
		End Set
	End Property

	''' <summary>
	''' 0 means no dock-type filter. Any other value is copied to Anden_Class before the query runs.
	''' </summary>
	Protected _IDTipoAnden As Integer
	Protected Property IDTipoAnden() As Integer
		Get
			Return _IDTipoAnden
		End Get
		Set(ByVal Value As Integer)
			_IDTipoAnden = Value
		End Set
	End Property

#End Region

#Region " Metodos de la Clase"

	''' <summary>
	''' The loading worker acts only on values 1 and 3, and the unloading worker only on 0 and 2.
	''' Each value is mapped to the Anden_Class query of the same name.
	''' </summary>
	Public Enum TipoConsulta
		LibresParaDescarga = 0
		LibresParaCarga = 1
		LibresParaDescargaTipoAnden = 2
		LibresParaCargaTipoAnden = 3
	End Enum

#Region " Generales "

	''' <summary>
	''' Runs the chosen free-for-loading query and takes the first row whose IDAnden is above 0.
	''' Errors from Anden_Class are copied into this object's error state.
	''' </summary>
	Protected Sub _AsignaAndenCarga(ByVal TipoConsulta As TipoConsulta)
		Dim oAndenData As New Anden_Class
		Dim oDataSet As DataSet
		Dim oDataTable As DataTable
		Dim oDataRow As DataRow
		Dim i As Integer = 0

		oAndenData.IDBodega = Me.IDBodega
		oAndenData.IDCompania = Me.IDCompania
		oAndenData.IDTipoTransporte = Me.IDTipoTransporte
		' A dock type of 0 is skipped, so Anden_Class keeps whatever default it has for that
		' filter.
		If Not Me.IDTipoAnden = 0 Then
			oAndenData.IDTipoAnden = Me.IDTipoAnden
		End If
		Select Case TipoConsulta
			Case TipoConsulta.LibresParaCarga
				oDataSet = oAndenData.Selecciona(Anden_Class.TipoConsulta.LibresParaCarga)
			Case TipoConsulta.LibresParaCargaTipoAnden
				oDataSet = oAndenData.Selecciona(Anden_Class.TipoConsulta.LibresParaCargaTipoAnden)
		End Select
		' The error flag is read from Anden_Class, not from the DataSet, so the table is only
		' touched after a successful query.
		If oAndenData.Err = False Then
			'obtiene datos generales
			oDataTable = oDataSet.Tables(0)
			If oDataTable.Rows.Count > 0 Then
				' i follows the For Each position, so Rows(i) is the current row. For example,
				' with IDAnden values 0, 7, 9 the loop skips 0 and stores 7.
				For Each oDataRow In oDataTable.Rows
					oAndenData.IDAnden = oDataTable.Rows(i)("IDAnden")
					If oAndenData.IDAnden > 0 Then
						Me.IDAnden = oAndenData.IDAnden
						Exit For
					End If
					i += 1
				Next
			Else
				' An empty result is not an error, so _Err and _ErrorStr are cleared. Callers must
				' check IDAnden = 0 to detect that no dock is free.
				Me.IDAnden = 0
				'No hay datos
				Me._Err = False
				Me._ErrorStr = Nothing
			End If
		Else
			Me._Err = oAndenData.Err
			Me._ErrorStr = oAndenData.ErrorStr
		End If
		' Both the DataSet and its first table are disposed before the query object is released.
		If oDataSet Is Nothing = False Then
			oDataSet.Dispose()
			oDataSet = Nothing
		End If
		If oDataTable Is Nothing = False Then
			oDataTable.Dispose()
			oDataTable = Nothing
		End If
		oAndenData = Nothing

	End Sub

	Protected Sub _AsignacionAndenCarga()
		' Only the first value stored under strProyecto is used. "TMCa" picks the query filtered
		' by dock type.
		Select Case CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0))
			Case "4UL"
				Me._AsignaAndenCarga(AsignaAndenComun_Class.TipoConsulta.LibresParaCarga)
			Case "TMCa"
				Me._AsignaAndenCarga(AsignaAndenComun_Class.TipoConsulta.LibresParaCargaTipoAnden)
			' Any other project name, "4UL" included, uses the plain free-for-loading query.
			Case Else
				Me._AsignaAndenCarga(AsignaAndenComun_Class.TipoConsulta.LibresParaCarga)
		End Select
	End Sub

	''' <summary>
	''' Unloading counterpart. Like loading, it also passes IDTipoAnden when one is set.
	''' </summary>
	Protected Sub _AsignaAndenDescarga(ByVal TipoConsulta As AsignaAndenComun_Class.TipoConsulta)
		Dim oAndenData As New Anden_Class
		Dim oDataSet As DataSet
		Dim oDataTable As DataTable
		Dim oDataRow As DataRow
		Dim i As Integer = 0

		oAndenData.IDBodega = Me.IDBodega
		oAndenData.IDCompania = Me.IDCompania
		oAndenData.IDTipoTransporte = Me.IDTipoTransporte
		If Not Me.IDTipoAnden = 0 Then
			oAndenData.IDTipoAnden = Me.IDTipoAnden
		End If
		Select Case TipoConsulta
			Case TipoConsulta.LibresParaDescarga
				oDataSet = oAndenData.Selecciona(Anden_Class.TipoConsulta.LibresParaDescarga)
			Case TipoConsulta.LibresParaDescargaTipoAnden
				oDataSet = oAndenData.Selecciona(Anden_Class.TipoConsulta.LibresParaDescargaTipoAnden)
		End Select
		' Same error, empty-result and first-positive-row rules as the loading worker.
		If oAndenData.Err = False Then
			'obtiene datos generales
			oDataTable = oDataSet.Tables(0)
			If oDataTable.Rows.Count > 0 Then
				For Each oDataRow In oDataTable.Rows
					oAndenData.IDAnden = oDataTable.Rows(i)("IDAnden")
					If oAndenData.IDAnden > 0 Then
						Me.IDAnden = oAndenData.IDAnden
						Exit For
					End If
					i += 1
				Next
			Else
				Me.IDAnden = 0
				'No hay datos
				Me._Err = False
				Me._ErrorStr = Nothing
			End If
		Else
			Me._Err = oAndenData.Err
			Me._ErrorStr = oAndenData.ErrorStr
		End If
		If oDataSet Is Nothing = False Then
			oDataSet.Dispose()
			oDataSet = Nothing
		End If
		If oDataTable Is Nothing = False Then
			oDataTable.Dispose()
			oDataTable = Nothing
		End If
		oAndenData = Nothing

	End Sub

	''' <summary>
	''' Mirrors _AsignacionAndenCarga: "TMCa" picks the dock-type variant, and every other
	''' strProyecto value picks the plain unloading query.
	''' </summary>
	Protected Sub _AsignacionAndenDescarga()
		Select Case CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0))
			Case "4UL"
				Me._AsignaAndenDescarga(AsignaAndenComun_Class.TipoConsulta.LibresParaDescarga)
			Case "TMCa"
				Me._AsignaAndenDescarga(AsignaAndenComun_Class.TipoConsulta.LibresParaDescargaTipoAnden)
			Case Else
				Me._AsignaAndenDescarga(AsignaAndenComun_Class.TipoConsulta.LibresParaDescarga)
		End Select
	End Sub


#End Region

#End Region

End Class
