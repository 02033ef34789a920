' Finds a free slot. It queries Cajon_Class for free slots filtered by warehouse, company and
' transport type, then stores the first positive IDCajon in IDCajon. Subclasses set the filter
' properties, call _AsignacionCajon, and then read IDCajon and the inherited _Err/_ErrorStr.
Imports System.Data.SqlClient

Public Class AsignaCajonComun_Class
	Inherits LORSANIX.ErrorGenerica_Class

#Region " Variables de la clases"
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

	Protected _IDAreaCajon As Integer
	Protected Property IDAreaCajon() As Integer
		Get
			Return _IDAreaCajon
		End Get
		Set(ByVal Value As Integer)
			_IDAreaCajon = Value
		End Set
	End Property

	Protected _IDPasilloCajon As String
	Protected Property IDPasilloCajon() As String
		Get
			Return _IDPasilloCajon
		End Get
		Set(ByVal Value As String)
			_IDPasilloCajon = Value
		End Set
	End Property

	Protected _IDLadoCajon As Integer
	Protected Property IDLadoCajon() As Integer
		Get
			Return _IDLadoCajon
		End Get
		Set(ByVal Value As Integer)
			_IDLadoCajon = Value
		End Set
	End Property

	''' <summary>
	''' Output of _AsignacionCajon. It is 0 when no free slot rows come back.
	''' </summary>
	Protected _IDCajon As Long
	Protected Property IDCajon() As Long
		Get
			Return _IDCajon
		End Get
		Set(ByVal Value As Long)
			_IDCajon = Value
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

#End Region

#Region " Metodos de la Clase"

	''' <summary>
	''' Each row's area, aisle, side and slot ids are loaded into Cajon_Class, but only IDCajon is
	''' written back here. IDAreaCajon, IDPasilloCajon and IDLadoCajon on this object stay as they
	''' were.
	''' </summary>
	Protected Sub _AsignacionCajon()

		Dim oCajonData As New Cajon_Class
		Dim oDataSet As DataSet
		Dim oDataTable As DataTable
		Dim oDataRow As DataRow
		Dim i As Integer = 0

		oCajonData.IDBodega = Me.IDBodega
		oCajonData.IDCompania = Me.IDCompania
		oCajonData.IDTipoTransporte = Me.IDTipoTransporte
		' IDAreaCajon, IDPasilloCajon and IDLadoCajon are not passed in, so the free-slot query is
		' filtered only by the three ids set above.
		oDataSet = oCajonData.Selecciona(Cajon_Class.TipoConsulta.SeleccionaLibres)
		If oCajonData.Err = False Then
			'obtiene datos generales
			oDataTable = oDataSet.Tables(0)
			If oDataTable.Rows.Count > 0 Then
				' i moves with the For Each, so Rows(i) is the current row. The loop stops at the
				' first row whose IDCajon is above 0.
				For Each oDataRow In oDataTable.Rows
					oCajonData.IDAreaCajon = oDataTable.Rows(i)("IDAreaCajon")
					oCajonData.IDPasilloCajon = oDataTable.Rows(i)("IDPasilloCajon")
					oCajonData.IDLadoCajon = oDataTable.Rows(i)("IDLadoCajon")
					oCajonData.IDCajon = oDataTable.Rows(i)("IDCajon")
					If oCajonData.IDCajon > 0 Then
						Me.IDCajon = oCajonData.IDCajon
						Exit For
					End If
					i += 1
				Next
			Else
				' No rows is treated as success: the error state is cleared and the caller must
				' test IDCajon = 0.
				Me.IDCajon = 0
				'No hay datos
				Me._Err = False
				Me._ErrorStr = Nothing
			End If
		Else
			' On a failed query the error flag and message from Cajon_Class are passed up to this
			' object's caller.
			Me._Err = oCajonData.Err
			Me._ErrorStr = oCajonData.ErrorStr
		End If
		' The result set and table are disposed here, so they must not be used after this point.
		If oDataSet Is Nothing = False Then
			oDataSet.Dispose()
			oDataSet = Nothing
		End If
		If oDataTable Is Nothing = False Then
			oDataTable.Dispose()
			oDataTable = Nothing
		End If
		oCajonData = Nothing

	End Sub

#End Region

End Class
