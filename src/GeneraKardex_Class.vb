' Computes a stock ledger (kardex) for one warehouse and company inside one database transaction.
' The period runs from the last recorded cut-off to now. CalculaKardex checks the IDs and calls
' _CalculaKardex, which reads the previous period, the previous balances, the three movement-type
' tables and the product list. For each product it inserts a kardex header, groups the period's
' movements by type into sorted arrays, writes one detail row per group while adding up the final
' inventory, and then updates the header. Each step copies a failing helper's Err and ErrorStr
' into _Err/_ErrorStr, later steps run only while _Err is False, and _Procesa then commits or
' rolls back all the work at once.
Imports Microsoft.VisualBasic
Imports System
Imports System.String
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class GeneraKardex_Class
    Inherits ErrorGenerica_Class

#Region "Declaracion de Variables"

	''' <summary>
	''' Shared kardex data object. Its Comando carries the transaction's command to every helper
	''' class that writes, and its IDProducto and InventarioFinal properties also serve as a
	''' transfer slot while rows are loaded in _DatosKardex.
	''' </summary>
	Private _Kardex As New Kardex_Class

	''' <summary>
	''' Product IDs to process. _DatosProducto fills it in ascending IDProducto order and
	''' _RecorreProducto walks it one entry at a time.
	''' </summary>
	Private _ArregloProducto() As String

	''' <summary>
	''' One product's final inventory from the previous period. An array of these is binary-searched
	''' by IDProducto to seed each product's initial inventory.
	''' </summary>
	Protected Structure Kardex
		Public IDProducto As String
		Public InventarioFinal As Double

		''' <summary>
		''' Assigning Nothing to the Double field sets it to 0.
		''' </summary>
		Public Sub Reinicia()
			IDProducto = Nothing
			InventarioFinal = Nothing
		End Sub
		Public Sub AsignaDeClase(ByVal Kardex As Kardex_Class)
			IDProducto = Kardex.IDProducto
			InventarioFinal = Kardex.InventarioFinal
		End Sub

	End Structure
	''' <summary>
	''' Previous-period balances, loaded by _DatosKardex or, on a first run, by
	''' _DatosProductoInicial with every balance at 0.
	''' </summary>
	Private _ArregloKardex() As Kardex

	''' <summary>
	''' Type tables, loaded once per run, that map a movement type to a Tipo string; that string
	''' later becomes the sign of the quantity. They are looked up by binary search on their key, so
	''' a lookup succeeds only if the query returns the rows in String.Compare order of that key.
	''' </summary>
	Private _ArregloCreaKardexIngreso() As CreaKardexIngreso
	Private _ArregloCreaKardexAjuste() As CreaKardexAjuste
	Private _ArregloCreaKardexSalida() As CreaKardexSalida
	Protected Structure CreaKardexIngreso
		Public IDTipoIngreso As Integer
		Public IDTipoTransaccion As Integer
		Public IDTipoIngresoTipoTransaccion As String
		Public Tipo As String

		Public Sub Reinicia()
			IDTipoIngreso = Nothing
			IDTipoTransaccion = Nothing
			IDTipoIngresoTipoTransaccion = Nothing
			Tipo = Nothing
		End Sub
		Public Sub AsignaDeClase(ByVal CreaKardexIngreso As CreaKardexIngreso_Class)
			IDTipoIngreso = CreaKardexIngreso.IDTipoIngreso
			IDTipoTransaccion = CreaKardexIngreso.IDTipoTransaccion
			' The key is the two IDs joined as text. For example, IDTipoIngreso 1 and
			' IDTipoTransaccion 23 give "123", and _BuscaEnCreaKardexIngreso builds its search key
			' the same way.
			IDTipoIngresoTipoTransaccion = CreaKardexIngreso.IDTipoIngreso & CreaKardexIngreso.IDTipoTransaccion
			Tipo = CreaKardexIngreso.Tipo
		End Sub

	End Structure
	''' <summary>
	''' Adjustment types have no second ID, so this array is searched directly on IDTipoTransaccion
	''' converted to text.
	''' </summary>
	Protected Structure CreaKardexAjuste
		Public IDTipoTransaccion As Integer
		Public Tipo As String

		Public Sub Reinicia()
			IDTipoTransaccion = Nothing
			Tipo = Nothing
		End Sub
		Public Sub AsignaDeClase(ByVal CreaKardexAjuste As CreaKardexAjuste_Class)
			IDTipoTransaccion = CreaKardexAjuste.IDTipoTransaccion
			Tipo = CreaKardexAjuste.Tipo
		End Sub

	End Structure
	''' <summary>
	''' Same layout as CreaKardexIngreso, with IDTipoSalida in place of IDTipoIngreso and a key
	''' built the same way.
	''' </summary>
	Protected Structure CreaKardexSalida
		Public IDTipoSalida As Integer
		Public IDTipoTransaccion As Integer
		Public IDTipoSalidaTipoTransaccion As String
		Public Tipo As String

		Public Sub Reinicia()
			IDTipoSalida = Nothing
			IDTipoTransaccion = Nothing
			IDTipoSalidaTipoTransaccion = Nothing
			Tipo = Nothing
		End Sub
		Public Sub AsignaDeClase(ByVal CreaKardexSalida As CreaKardexSalida_Class)
			IDTipoSalida = CreaKardexSalida.IDTipoSalida
			IDTipoTransaccion = CreaKardexSalida.IDTipoTransaccion
			IDTipoSalidaTipoTransaccion = CreaKardexSalida.IDTipoSalida & CreaKardexSalida.IDTipoTransaccion
			Tipo = CreaKardexSalida.Tipo
		End Sub

	End Structure

	''' <summary>
	''' Per-product accumulators, reset to a single empty slot at the start of each product. Entries
	''' with the same key have their Cantidad summed, and the arrays are kept sorted by key so the
	''' _BuscaEnKardex functions can binary-search them.
	''' </summary>
	Private _ArregloKardexIngreso() As KardexIngreso
	Private _ArregloKardexAjuste() As KardexAjuste
	Private _ArregloKardexSalida() As KardexSalida

	''' <summary>
	''' One aggregated group of a product's incoming movements. Asigna sets every field and builds
	''' the lookup key from the product and both type IDs.
	''' </summary>
	Protected Structure KardexIngreso
		Public IDProducto As String
		Public IDTipoIngreso As Integer
		Public IDTipoTransaccion As Integer
		Public IDProductoTipoIngresoTipoTransaccion As String
		Public Cantidad As Double
		Public Tipo As String

		Public Sub Reinicia()
			IDProducto = Nothing
			IDTipoIngreso = Nothing
			IDTipoTransaccion = Nothing
			IDProductoTipoIngresoTipoTransaccion = Nothing
			Cantidad = Nothing
			Tipo = Nothing
		End Sub
		Public Sub Asigna(ByVal sIDProducto As String, ByVal iIDTipoIngreso As Integer, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double, ByVal sTipo As String)
			IDProducto = sIDProducto
			IDTipoIngreso = iIDTipoIngreso
			IDTipoTransaccion = iIDTipoTransaccion
			' For example, product "A7" with IDTipoIngreso 2 and IDTipoTransaccion 5 gives the key
			' "A725".
			IDProductoTipoIngresoTipoTransaccion = sIDProducto & iIDTipoIngreso & iIDTipoTransaccion
			Cantidad = dCantidad
			Tipo = sTipo

		End Sub

	End Structure
	''' <summary>
	''' Aggregated adjustment group, keyed by product plus IDTipoTransaccion.
	''' </summary>
	Protected Structure KardexAjuste
		Public IDProducto As String
		Public IDTipoTransaccion As Integer
		Public IDProductoTipoTransaccion As String
		Public Cantidad As Double
		Public Tipo As String

		Public Sub Reinicia()
			IDProducto = Nothing
			IDTipoTransaccion = Nothing
			IDProductoTipoTransaccion = Nothing
			Cantidad = Nothing
			Tipo = Nothing
		End Sub
		Public Sub Asigna(ByVal sIDProducto As String, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double, ByVal sTipo As String)
			IDProducto = sIDProducto
			IDTipoTransaccion = iIDTipoTransaccion
			IDProductoTipoTransaccion = sIDProducto & iIDTipoTransaccion
			Cantidad = dCantidad
			Tipo = sTipo

		End Sub

	End Structure
	''' <summary>
	''' Aggregated outgoing group, keyed by product, IDTipoSalida and IDTipoTransaccion.
	''' </summary>
	Protected Structure KardexSalida
		Public IDProducto As String
		Public IDTipoSalida As Integer
		Public IDTipoTransaccion As Integer
		Public IDProductoTipoSalidaTipoTransaccion As String
		Public Cantidad As Double
		Public Tipo As String

		Public Sub Reinicia()
			IDProducto = Nothing
			IDTipoSalida = Nothing
			IDTipoTransaccion = Nothing
			IDProductoTipoSalidaTipoTransaccion = Nothing
			Cantidad = Nothing
			Tipo = Nothing
		End Sub
		Public Sub Asigna(ByVal sIDProducto As String, ByVal iIDTipoSalida As Integer, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double, ByVal sTipo As String)
			IDProducto = sIDProducto
			IDTipoSalida = iIDTipoSalida
			IDTipoTransaccion = iIDTipoTransaccion
			IDProductoTipoSalidaTipoTransaccion = sIDProducto & iIDTipoSalida & iIDTipoTransaccion
			Cantidad = dCantidad
			Tipo = sTipo

		End Sub

	End Structure

	Private _IDBodega As Long
	Private _IDCompania As Long

	''' <summary>
	''' The previous period comes from the stored FechaKardex row, or from one year back on a first
	''' run. The new period runs from the previous FechaFinal to the moment of the run.
	''' </summary>
	Private _FechaInicialAnterior As Date
	Private _FechaFinalAnterior As Date
	Private _FechaInicialNueva As Date
	Private _FechaFinalNueva As Date

	''' <summary>
	''' Working balances for the product being processed. _IniciaVariables resets them before each
	''' product so that no value carries over from one product to the next.
	''' </summary>
	Private _InventarioInicial As Double
	Private _InventarioFinal As Double
	Private _InventarioAsignado As Double
	Private _InventarioDisponible As Double
	Private _InventarioPendienteAsignar As Double

	Private Property IDBodega() As Long
		Get
			Return _IDBodega
		End Get
		Set(ByVal Value As Long)
			_IDBodega = Value
		End Set
	End Property
	Private Property IDCompania() As Long
		Get
			Return _IDCompania
		End Get
		Set(ByVal Value As Long)
			_IDCompania = Value
		End Set
	End Property
	''' <summary>
	''' CalculaKardex sets this to "SI", and _CalculaKardex opens a transaction only when it holds
	''' that value.
	''' </summary>
	Private _InicioTransaccion As String
	Private Property InicioTransaccion() As String
		Get
			Return _InicioTransaccion
		End Get
		Set(ByVal Value As String)
			_InicioTransaccion = Value
		End Set
	End Property
	Private _FinTransaccion As String
	Private Property FinTransaccion() As String
		Get
			Return _FinTransaccion
		End Get
		Set(ByVal Value As String)
			_FinTransaccion = Value
		End Set
	End Property

	''' <summary>
	''' Late-bound transaction wrapper, so its cmd, commit, rollback, Err and ErrorStr members are
	''' resolved at run time.
	''' </summary>
	Private _TransaccionDB As Object
	Private Property TransaccionDB() As Object
		Get
			Return _TransaccionDB
		End Get
		Set(ByVal Value As Object)
			_TransaccionDB = Value
		End Set
	End Property

#End Region


#Region "Metodos Propios"


    ''' <summary>
    ''' Rolls back the shared transaction and, if the rollback itself fails, reports that failure
    ''' through _Err/_ErrorStr.
    ''' </summary>
    Private Sub _Rollback()

		TransaccionDB.rollback
		If TransaccionDB.Err = True Then
			_Err = TransaccionDB.Err
			_ErrorStr = TransaccionDB.ErrorStr
		End If

	End Sub

    ''' <summary>
    ''' Ends the transaction: it commits when every step succeeded and rolls back otherwise. As a
    ''' result, either all kardex headers, detail rows and the new period are written, or none of
    ''' them are.
    ''' </summary>
    Private Sub _Procesa()

		If _Err = False Then
			TransaccionDB.commit
			If TransaccionDB.Err = False Then
				_Err = False
				_ErrorStr = Nothing

			Else
				' A failed commit keeps its own error message unless the follow-up rollback also
				' fails, in which case the rollback's message replaces it.
				_Err = TransaccionDB.Err
				_ErrorStr = TransaccionDB.ErrorStr
				TransaccionDB.rollback
				If TransaccionDB.Err = True Then
					_Err = TransaccionDB.Err
					_ErrorStr = TransaccionDB.ErrorStr
				End if
			End if
		Else
			TransaccionDB.rollback
			If TransaccionDB.Err = True Then
				_Err = TransaccionDB.Err
				_ErrorStr = TransaccionDB.ErrorStr
			End if
		End if

	End Sub

    ''' <summary>
    ''' Replaces the stored period for this warehouse and company by deleting the existing
    ''' FechaKardex rows and then adding one row with the new start and end. The next run's
    ''' _DatosFechaKardex therefore reads this row. It runs last, only after every product
    ''' succeeded.
    ''' </summary>
    Private Sub _ModificaFechaKardex()

        Dim FechaKardex As New FechaKardex_Class

        ' Shares the transaction command so that the delete and the insert commit or roll back
        ' together with the kardex rows.
        FechaKardex.Comando = _Kardex.Comando
        FechaKardex.IDBodega = IDBodega
		FechaKardex.IDCompania = IDCompania
		FechaKardex.EliminaXBodegaCia()
        If FechaKardex.Err = False Then
            FechaKardex.IDBodega = IDBodega
            FechaKardex.IDCompania = IDCompania
            FechaKardex.FechaInicial = _FechaInicialNueva
            FechaKardex.FechaFinal = _FechaFinalNueva
            FechaKardex.Agrega()
            If FechaKardex.Err = False then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = FechaKardex.Err
                _ErrorStr = FechaKardex.ErrorStr
            End If
        Else
            _Err = FechaKardex.Err
            _ErrorStr = FechaKardex.ErrorStr
        End If

        FechaKardex = Nothing

    End Sub

    ''' <summary>
    ''' Reloads the header that _AgregaKardex added for this product and period, using the same
    ''' bodega, company, dates and product, and writes the accumulated final inventory into it. It
    ''' must run after the three _RecorreArregloKardex passes, because they build _InventarioFinal.
    ''' </summary>
    Private Sub _ModificaKardex(ByVal sIDProducto As String)

		_Kardex.IDBodega = IDBodega
		_Kardex.IDCompania = IDCompania
		_Kardex.FechaInicial = _FechaInicialNueva
		_Kardex.FechaFinal = _FechaFinalNueva
		_Kardex.IDProducto = sIDProducto
		_Kardex.SeleccionaProceso()
		If _Kardex.Err = False Then
			_Kardex.InventarioFinal = _InventarioFinal
			_Kardex.InventarioPendienteAsignar = _InventarioPendienteAsignar
			_Kardex.Modifica()
			If _Kardex.Err = False Then
				_Err = False
				_ErrorStr = Nothing
			Else
				_Err = _Kardex.Err
				_ErrorStr = _Kardex.ErrorStr
			End If
		Else
			_Err = _Kardex.Err
			_ErrorStr = _Kardex.ErrorStr
		End If

	End Sub


    ''' <summary>
    ''' Inserts one outgoing detail row for the current product and the new period through the
    ''' shared command. The adjustment and incoming helpers below follow the same pattern.
    ''' </summary>
    Private Sub _AgregaKardexSalida(ByVal sIDProducto As String, ByVal iIDTipoSalida As Integer, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double)

        Dim KardexSalida As New KardexSalida_Class

        KardexSalida.Comando = _Kardex.Comando
        KardexSalida.IDBodega = IDBodega
        KardexSalida.IDCompania = IDCompania
        KardexSalida.FechaInicial = _FechaInicialNueva
        KardexSalida.FechaFinal = _FechaFinalNueva
        KardexSalida.IDProducto = sIDProducto
        KardexSalida.IDTipoSalida = iIDTipoSalida
        KardexSalida.IDTipoTransaccion = iIDTipoTransaccion
        KardexSalida.Cantidad = dCantidad
        KardexSalida.Agrega()
        If KardexSalida.Err = False then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = KardexSalida.Err
            _ErrorStr = KardexSalida.ErrorStr
        End If

        KardexSalida = Nothing

    End Sub

    Private Sub _AgregaKardexAjuste(ByVal sIDProducto As String, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double)

        Dim KardexAjuste As New KardexAjuste_Class

        KardexAjuste.Comando = _Kardex.Comando
        KardexAjuste.IDBodega = IDBodega
        KardexAjuste.IDCompania = IDCompania
        KardexAjuste.FechaInicial = _FechaInicialNueva
        KardexAjuste.FechaFinal = _FechaFinalNueva
        KardexAjuste.IDProducto = sIDProducto
        KardexAjuste.IDTipoTransaccion = iIDTipoTransaccion
        KardexAjuste.Cantidad = dCantidad
        KardexAjuste.Agrega()
        If KardexAjuste.Err = False then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = KardexAjuste.Err
            _ErrorStr = KardexAjuste.ErrorStr
        End If

        KardexAjuste = Nothing

    End Sub

    Private Sub _AgregaKardexIngreso(ByVal sIDProducto As String, ByVal iIDTipoIngreso As Integer, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double)

        Dim KardexIngreso As New KardexIngreso_Class

        KardexIngreso.Comando = _Kardex.Comando
        KardexIngreso.IDBodega = IDBodega
        KardexIngreso.IDCompania = IDCompania
        KardexIngreso.FechaInicial = _FechaInicialNueva
        KardexIngreso.FechaFinal = _FechaFinalNueva
        KardexIngreso.IDProducto = sIDProducto
        KardexIngreso.IDTipoIngreso = iIDTipoIngreso
        KardexIngreso.IDTipoTransaccion = iIDTipoTransaccion
        KardexIngreso.Cantidad = dCantidad
        KardexIngreso.Agrega()
        If KardexIngreso.Err = False then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = KardexIngreso.Err
            _ErrorStr = KardexIngreso.ErrorStr
        End If

        KardexIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Writes one detail row per grouped outgoing movement and adds its signed quantity to
    ''' _InventarioFinal. The loop stops at the first failed insert, and a failed insert adds
    ''' nothing to the total.
    ''' </summary>
    Private Sub _RecorreArregloKardexSalida(ByVal sIDProducto As String)

        Dim i As Integer = 0
        Do While i <= _ArregloKardexSalida.GetUpperBound(0) And Not _Err
			' Skips slots whose type IDs are 0. This includes the empty placeholder slot left by
			' ReDim when the product had no outgoing movements.
			If _ArregloKardexSalida(i).IDTipoSalida <> Nothing And _ArregloKardexSalida(i).IDTipoTransaccion <> Nothing Then
				_AgregaKardexSalida(sIDProducto, _ArregloKardexSalida(i).IDTipoSalida, _ArregloKardexSalida(i).IDTipoTransaccion, _ArregloKardexSalida(i).Cantidad)
				If Not _Err Then
					' The sign comes from appending 1 to Tipo and converting the result. A Tipo of
					' "-" gives -1 and an empty Tipo gives 1, so a running total of 100 with a
					' group of 12 under "-" becomes 88.
					_InventarioFinal = _InventarioFinal + (CDbl(_ArregloKardexSalida(i).Tipo & 1) * _ArregloKardexSalida(i).Cantidad)
				End If
			End If
			i = i + 1
		Loop

	End Sub

    Private Sub _RecorreArregloKardexAjuste(ByVal sIDProducto As String)

        Dim i As Integer = 0
        Do While i <= _ArregloKardexAjuste.GetUpperBound(0) And Not _Err
			' Adjustments carry only IDTipoTransaccion, so only that field is tested to skip the
			' placeholder slot. The sign rule is the same as for outgoing rows.
			If _ArregloKardexAjuste(i).IDTipoTransaccion <> Nothing Then
				_AgregaKardexAjuste(sIDProducto, _ArregloKardexAjuste(i).IDTipoTransaccion, _ArregloKardexAjuste(i).Cantidad)
				If Not _Err Then
					_InventarioFinal = _InventarioFinal + (CDbl(_ArregloKardexAjuste(i).Tipo & 1) * _ArregloKardexAjuste(i).Cantidad)
				End If
			End If
			i = i + 1
		Loop

	End Sub

    ''' <summary>
    ''' This pass runs first of the three, starting from _InventarioFinal already set to the initial
    ''' inventory.
    ''' </summary>
    Private Sub _RecorreArregloKardexIngreso(ByVal sIDProducto As String)

        Dim i As Integer = 0
        Do While i <= _ArregloKardexIngreso.GetUpperBound(0) And Not _Err
			If _ArregloKardexIngreso(i).IDTipoIngreso <> Nothing And _ArregloKardexIngreso(i).IDTipoTransaccion <> Nothing Then
				_AgregaKardexIngreso(sIDProducto, _ArregloKardexIngreso(i).IDTipoIngreso, _ArregloKardexIngreso(i).IDTipoTransaccion, _ArregloKardexIngreso(i).Cantidad)
				If Not _Err Then
					_InventarioFinal = _InventarioFinal + (CDbl(_ArregloKardexIngreso(i).Tipo & 1) * _ArregloKardexIngreso(i).Cantidad)
				End If
			End If
			i = i + 1
		Loop

	End Sub

    ''' <summary>
    ''' Binary search of _ArregloKardexSalida on the product-plus-type key. When the key is found,
    ''' it adds dCantidad to that group and returns True; otherwise it returns False and leaves the
    ''' array unchanged so the caller can insert a new group.
    ''' </summary>
    Private Function _BuscaEnKardexSalida(ByVal sIDProducto As String, ByVal iIDTipoSalida As Integer, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double, ByVal sTipo As String) As Boolean

        Dim iLimpieza As Integer
        Dim iMedio As Integer
        Dim iPos As Integer

        Dim bEncontro As Boolean

        Dim sIDProductoIDTipoSalidaIDTipoTransaccion As String

		sIDProductoIDTipoSalidaIDTipoTransaccion = sIDProducto & iIDTipoSalida & iIDTipoTransaccion
		bEncontro = False
		iLimpieza = 0
		iMedio = _ArregloKardexSalida.GetUpperBound(0)

		' When only the placeholder slot exists, the key compares greater than the slot's Nothing
		' key, the range empties, and the search reports not found.
		Do While iLimpieza <= iMedio And Not bEncontro
			iPos = (iLimpieza + iMedio) \ 2
			If String.Compare(sIDProductoIDTipoSalidaIDTipoTransaccion, _ArregloKardexSalida(iPos).IDProductoTipoSalidaTipoTransaccion) = 0 Then
				bEncontro = True
			Else
				If String.Compare(sIDProductoIDTipoSalidaIDTipoTransaccion, _ArregloKardexSalida(iPos).IDProductoTipoSalidaTipoTransaccion) > 0 Then
					iLimpieza = iPos + 1
				Else
					iMedio = iPos - 1
				End If
			End If
		Loop

		If bEncontro = True Then
			Dim dCantidadEntrada As Double

			' Repeated movements of the same type accumulate: for example, 5 and then 7 for the
			' same key leave Cantidad at 12.
			dCantidadEntrada = _ArregloKardexSalida(iPos).Cantidad + dCantidad

			_ArregloKardexSalida(iPos).Cantidad = dCantidadEntrada

			_BuscaEnKardexSalida = True
		Else
			_BuscaEnKardexSalida = False

		End If

	End Function

	' Moves the entry just appended at iUltimo back until Arreglo is in the order of Llave again,
	' which the binary searches of the _BuscaEnKardex functions rely on.
	Private Shared Sub _MueveAOrden(Of T)(ByVal Arreglo As T(), ByVal iUltimo As Integer, ByVal Llave As Func(Of T, String))
		Do While iUltimo > 0 AndAlso String.Compare(Llave(Arreglo(iUltimo - 1)), Llave(Arreglo(iUltimo))) > 0
			Dim Temporal As T = Arreglo(iUltimo - 1)
			Arreglo(iUltimo - 1) = Arreglo(iUltimo)
			Arreglo(iUltimo) = Temporal
			iUltimo = iUltimo - 1
		Loop
	End Sub

    ''' <summary>
    ''' Looks up the movement's type in the outgoing type table. An unknown type returns False and
    ''' the movement is left out of the kardex. A known type takes its Tipo from the table and
    ''' either adds to an existing group or starts a new group in sorted position.
    ''' </summary>
    Private Function _BuscaEnCreaKardexSalida(ByVal sIDProducto As String, ByVal iIDTipoSalida As Integer, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double) As Boolean

        Dim iLimpieza As Integer
        Dim iMedio As Integer
        Dim iPos As Integer

        Dim bEncontro As Boolean

		Dim sIDTipoSalidaTipoTransaccion As String

		Dim sTipo As String

		sIDTipoSalidaTipoTransaccion = iIDTipoSalida & iIDTipoTransaccion

		bEncontro = False

		iLimpieza = 0
		iMedio = _ArregloCreaKardexSalida.GetUpperBound(0)

		Do While iLimpieza <= iMedio And Not bEncontro
			iPos = (iLimpieza + iMedio) \ 2
			If String.Compare(sIDTipoSalidaTipoTransaccion, _ArregloCreaKardexSalida(iPos).IDTipoSalidaTipoTransaccion) = 0 Then
				bEncontro = True
			Else
				If String.Compare(sIDTipoSalidaTipoTransaccion, _ArregloCreaKardexSalida(iPos).IDTipoSalidaTipoTransaccion) > 0 Then
					iLimpieza = iPos + 1
				Else
					iMedio = iPos - 1
				End If
			End If
		Loop

		If bEncontro = True Then

			iIDTipoSalida = _ArregloCreaKardexSalida(iPos).IDTipoSalida
			iIDTipoTransaccion = _ArregloCreaKardexSalida(iPos).IDTipoTransaccion
			sTipo = _ArregloCreaKardexSalida(iPos).Tipo

			' bEncontro is reused for the group search, where True means the quantity was merged
			' into an existing group.
			bEncontro = _BuscaEnKardexSalida(sIDProducto, iIDTipoSalida, iIDTipoTransaccion, dCantidad, sTipo)

			If bEncontro = False Then

				Dim iUBound As Double

				iUBound = (CDbl(_ArregloKardexSalida.GetUpperBound(0)))
				' A slot with no IDProducto is the placeholder from ReDim (0). The first entry for
				' a product reuses it instead of growing the array, and later entries are appended
				' and moved back into key order.
				If _ArregloKardexSalida(iUBound).IDProducto <> Nothing Then
					iUBound = iUBound + 1
					ReDim Preserve _ArregloKardexSalida(iUBound)
				End If
				_ArregloKardexSalida(iUBound).Reinicia()

				_ArregloKardexSalida(iUBound).Asigna(sIDProducto, iIDTipoSalida, iIDTipoTransaccion, dCantidad, sTipo)

				' Only the new last slot can be out of order, so moving it back keeps the array
				' sorted for the next binary search.
				_MueveAOrden(_ArregloKardexSalida, CInt(iUBound), Function(K) K.IDProductoTipoSalidaTipoTransaccion)

				_BuscaEnCreaKardexSalida = True
			End If
		Else
			_BuscaEnCreaKardexSalida = False
		End If

	End Function

    ''' <summary>
    ''' Same merge-by-key search as _BuscaEnKardexSalida, here on product plus IDTipoTransaccion.
    ''' </summary>
    Private Function _BuscaEnKardexAjuste(ByVal sIDProducto As String, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double, ByVal sTipo As String) As Boolean

        Dim iLimpieza As Integer
        Dim iMedio As Integer
        Dim iPos As Integer

        Dim bEncontro As Boolean

        Dim sIDProductoIDTipoTransaccion As String

        sIDProductoIDTipoTransaccion = sIDProducto & iIDTipoTransaccion
        bEncontro = False
        iLimpieza = 0
        iMedio = _ArregloKardexAjuste.GetUpperBound(0)

        Do While iLimpieza <= iMedio And Not bEncontro
			iPos = (iLimpieza + iMedio) \ 2
			If String.Compare(sIDProductoIDTipoTransaccion, _ArregloKardexAjuste(iPos).IDProductoTipoTransaccion) = 0 Then
				bEncontro = True
			Else
				If String.Compare(sIDProductoIDTipoTransaccion, _ArregloKardexAjuste(iPos).IDProductoTipoTransaccion) > 0 Then
					iLimpieza = iPos + 1
				Else
					iMedio = iPos - 1
				End If
			End If
		Loop

		If bEncontro = True Then
			Dim dCantidadEntrada As Double

			dCantidadEntrada = _ArregloKardexAjuste(iPos).Cantidad + dCantidad

			_ArregloKardexAjuste(iPos).Cantidad = dCantidadEntrada

			_BuscaEnKardexAjuste = True
		Else
			_BuscaEnKardexAjuste = False

		End If

	End Function

    Private Function _BuscaEnCreaKardexAjuste(ByVal sIDProducto As String, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double) As Boolean

        Dim iLimpieza As Integer
        Dim iMedio As Integer
		Dim iPos As Integer

		Dim bEncontro As Boolean

		Dim sTipo As String

		bEncontro = False
		iLimpieza = 0
		iMedio = _ArregloCreaKardexAjuste.GetUpperBound(0)

		Do While iLimpieza <= iMedio And Not bEncontro
			iPos = (iLimpieza + iMedio) \ 2
			' The IDs are compared as text, so the table must be in text order; for example, 10
			' comes before 9.
			If String.Compare(CStr(iIDTipoTransaccion), CStr(_ArregloCreaKardexAjuste(iPos).IDTipoTransaccion)) = 0 Then
				bEncontro = True
			Else
				If String.Compare(CStr(iIDTipoTransaccion), CStr(_ArregloCreaKardexAjuste(iPos).IDTipoTransaccion)) > 0 Then
					iLimpieza = iPos + 1
				Else
					iMedio = iPos - 1
				End If
			End If
		Loop

		If bEncontro = True Then

			iIDTipoTransaccion = _ArregloCreaKardexAjuste(iPos).IDTipoTransaccion
			sTipo = _ArregloCreaKardexAjuste(iPos).Tipo

			bEncontro = _BuscaEnKardexAjuste(sIDProducto, iIDTipoTransaccion, dCantidad, sTipo)
			If bEncontro = False Then

				Dim iUBound As Double

				iUBound = (CDbl(_ArregloKardexAjuste.GetUpperBound(0)))
				' Same placeholder reuse as in the outgoing case: the first group fills slot 0 and
				' later groups extend the array.
				If _ArregloKardexAjuste(iUBound).IDProducto <> Nothing Then
					iUBound = iUBound + 1
					ReDim Preserve _ArregloKardexAjuste(iUBound)
				End If
				_ArregloKardexAjuste(iUBound).Reinicia()

				_ArregloKardexAjuste(iUBound).Asigna(sIDProducto, iIDTipoTransaccion, dCantidad, sTipo)

				_MueveAOrden(_ArregloKardexAjuste, CInt(iUBound), Function(K) K.IDProductoTipoTransaccion)

				_BuscaEnCreaKardexAjuste = True

			End If
		Else
			_BuscaEnCreaKardexAjuste = False

		End If

	End Function

    ''' <summary>
    ''' Same merge-by-key search as _BuscaEnKardexSalida, here on product, IDTipoIngreso and
    ''' IDTipoTransaccion.
    ''' </summary>
    Private Function _BuscaEnKardexIngreso(ByVal sIDProducto As String, ByVal iIDTipoIngreso As Integer, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double, ByVal sTipo As String) As Boolean

        Dim iLimpieza As Integer
        Dim iMedio As Integer
        Dim iPos As Integer

        Dim bEncontro As Boolean

		Dim sIDProductoIDTipoIngresoIDTipoTransaccion As String

        sIDProductoIDTipoIngresoIDTipoTransaccion = sIDProducto & iIDTipoIngreso & iIDTipoTransaccion
        bEncontro = False
        iLimpieza = 0
        iMedio = _ArregloKardexIngreso.GetUpperBound(0)

        Do While iLimpieza <= iMedio And Not bEncontro
			iPos = (iLimpieza + iMedio) \ 2
			If String.Compare(sIDProductoIDTipoIngresoIDTipoTransaccion, _ArregloKardexIngreso(iPos).IDProductoTipoIngresoTipoTransaccion) = 0 Then
				bEncontro = True
			Else
				If String.Compare(sIDProductoIDTipoIngresoIDTipoTransaccion, _ArregloKardexIngreso(iPos).IDProductoTipoIngresoTipoTransaccion) > 0 Then
					iLimpieza = iPos + 1
				Else
					iMedio = iPos - 1
				End If
			End If
		Loop

		If bEncontro = True Then
			Dim dCantidadEntrada As Double

			dCantidadEntrada = _ArregloKardexIngreso(iPos).Cantidad + dCantidad

			_ArregloKardexIngreso(iPos).Cantidad = dCantidadEntrada

			_BuscaEnKardexIngreso = True
		Else
			_BuscaEnKardexIngreso = False

		End If

	End Function

    ''' <summary>
    ''' Incoming counterpart of _BuscaEnCreaKardexSalida. Types missing from the incoming table are
    ''' dropped, and known types are merged or inserted in key order.
    ''' </summary>
    Private Function _BuscaEnCreaKardexIngreso(ByVal sIDProducto As String, ByVal iIDTipoIngreso As Integer, ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double) As Boolean

        Dim iLimpieza As Integer
        Dim iMedio As Integer
		Dim iPos As Integer

		Dim bEncontro As Boolean

		Dim sIDTipoIngresoTipoTransaccion As String
		Dim sTipo As String

		sIDTipoIngresoTipoTransaccion = iIDTipoIngreso & iIDTipoTransaccion
		bEncontro = False
		iLimpieza = 0
		iMedio = _ArregloCreaKardexIngreso.GetUpperBound(0)

		Do While iLimpieza <= iMedio And Not bEncontro
			iPos = (iLimpieza + iMedio) \ 2
			If String.Compare(sIDTipoIngresoTipoTransaccion, _ArregloCreaKardexIngreso(iPos).IDTipoIngresoTipoTransaccion) = 0 Then
					bEncontro = True

			Else
				If String.Compare(sIDTipoIngresoTipoTransaccion, _ArregloCreaKardexIngreso(iPos).IDTipoIngresoTipoTransaccion) > 0 Then
					iLimpieza = iPos + 1
				Else
					iMedio = iPos - 1
				End If
			End If
		Loop

		If bEncontro = True Then

			iIDTipoIngreso = _ArregloCreaKardexIngreso(iPos).IDTipoIngreso
			iIDTipoTransaccion = _ArregloCreaKardexIngreso(iPos).IDTipoTransaccion
			sTipo = _ArregloCreaKardexIngreso(iPos).Tipo

			bEncontro = _BuscaEnKardexIngreso(sIDProducto, iIDTipoIngreso, iIDTipoTransaccion, dCantidad, sTipo)

			If bEncontro = False Then

				Dim iUBound As Double

				iUBound = (CDbl(_ArregloKardexIngreso.GetUpperBound(0)))
				If _ArregloKardexIngreso(iUBound).IDProducto <> Nothing Then
					iUBound = iUBound + 1
					ReDim Preserve _ArregloKardexIngreso(iUBound)
				End If
				_ArregloKardexIngreso(iUBound).Reinicia()

				_ArregloKardexIngreso(iUBound).Asigna(sIDProducto, iIDTipoIngreso, iIDTipoTransaccion, dCantidad, sTipo)

				_MueveAOrden(_ArregloKardexIngreso, CInt(iUBound), Function(K) K.IDProductoTipoIngresoTipoTransaccion)

				_BuscaEnCreaKardexIngreso = True
			End If

		Else
			_BuscaEnCreaKardexIngreso = False
		End If

	End Function

    ''' <summary>
    ''' Reads the product's movements between the new period's start and end and routes each row by
    ''' its TipoKardex letter to the incoming, adjustment or outgoing grouping. Rows with any other
    ''' letter are ignored, as are movements whose type is not in the loaded type tables. An empty
    ''' result is not an error.
    ''' </summary>
    Private Sub _DatosTransConjuntoIngreso(ByVal sIDProducto As String)

        Dim TransConjunto As New TransConjunto_Class
        Dim dsTransConjunto As DataSet
        Dim dtTransConjunto As DataTable
        Dim iIndice As Integer = 0

        TransConjunto.IDBodega = IDBodega
        TransConjunto.IDCompania = IDCompania
        TransConjunto.IDProducto = sIDProducto
        TransConjunto.FechaHoraInicial = _FechaInicialNueva
        TransConjunto.FechaHoraFinal = _FechaFinalNueva
        dsTransConjunto = TransConjunto.Selecciona(TransConjunto_Class.OpcionConsulta.Kardex)
        If TransConjunto.Err = False then
            dtTransConjunto = dsTransConjunto.Tables(0)
            If dtTransConjunto.Rows.Count > 0 Then

                Dim drTransConjunto As DataRow

                For Each drTransConjunto In dtTransConjunto.Rows
                    ' iIndice advances in step with the For Each, so Rows(iIndice) is always the
                    ' current row.
                    Select Case CStr(dtTransConjunto.Rows(iIndice).Item("TipoKardex"))
						Case "I"
							TransConjunto.IDTipoIngreso = dtTransConjunto.Rows(iIndice).Item("IDTipoIngreso")
							TransConjunto.IDTipoTransaccion = dtTransConjunto.Rows(iIndice).Item("IDTipoTransaccion")
							TransConjunto.Cantidad = dtTransConjunto.Rows(iIndice).Item("Cantidad")
							_BuscaEnCreaKardexIngreso(TransConjunto.IDProducto, TransConjunto.IDTipoIngreso, TransConjunto.IDTipoTransaccion, TransConjunto.Cantidad)
						Case "A"
							TransConjunto.IDTipoTransaccion = dtTransConjunto.Rows(iIndice).Item("IDTipoTransaccion")
							TransConjunto.Cantidad = dtTransConjunto.Rows(iIndice).Item("Cantidad")
							_BuscaEnCreaKardexAjuste(TransConjunto.IDProducto, TransConjunto.IDTipoTransaccion, TransConjunto.Cantidad)
						Case "S"
							' A null IDTipoSalida becomes 0, and groups with an IDTipoSalida of 0
							' are never written by _RecorreArregloKardexSalida.
							TransConjunto.IDTipoSalida = IIf(dtTransConjunto.Rows(iIndice).IsNull("IDTipoSalida"), Nothing, dtTransConjunto.Rows(iIndice).Item("IDTipoSalida"))
							TransConjunto.IDTipoTransaccion = dtTransConjunto.Rows(iIndice).Item("IDTipoTransaccion")
							TransConjunto.Cantidad = dtTransConjunto.Rows(iIndice).Item("Cantidad")
							_BuscaEnCreaKardexSalida(TransConjunto.IDProducto, TransConjunto.IDTipoSalida, TransConjunto.IDTipoTransaccion, TransConjunto.Cantidad)
                    End Select
                    If Err = True then Exit For
                    iindice = iindice + 1
                Next
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If

        TransConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Inserts the product's kardex header for the new period with its opening values.
    ''' InventarioFinal is still 0 at this point because _IniciaVariables cleared it;
    ''' _ModificaKardex writes the real figure once the movements are posted.
    ''' </summary>
    Private Sub _AgregaKardex(ByVal sIDProducto As String)

        _Kardex.IDBodega = IDBodega
        _Kardex.IDCompania = IDCompania
        _Kardex.FechaInicial = _FechaInicialNueva
        _Kardex.FechaFinal = _FechaFinalNueva
        _Kardex.IDProducto = sIDProducto
		_kardex.InventarioInicial = _InventarioInicial
        _Kardex.InventarioFinal = _InventarioFinal
        _kardex.InventarioAsignado = _InventarioAsignado
		_kardex.InventarioDisponible = _InventarioDisponible
        _kardex.InventarioPendienteAsignar = _InventarioPendienteAsignar
        _Kardex.Agrega()
		If _Kardex.Err = False Then
			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = _Kardex.Err
			_ErrorStr = _Kardex.ErrorStr
		End If

	End Sub

    ''' <summary>
    ''' Fills _InventarioDisponible and _InventarioAsignado from the warehouse stock. A product with
    ''' no InventarioBodega rows gets 0 for both, and no totals are read for it.
    ''' </summary>
    Private Sub _DatosInventarioBodega(ByVal sIDProducto As String)

        Dim InventarioBodega As New InventarioBodega_Class
        Dim dCantidadProductoInventario As Decimal

		InventarioBodega.IDBodega = IDBodega
		InventarioBodega.IDCompania = IDCompania
		InventarioBodega.IDProducto = sIDProducto
        ' Counts the product's stock rows first, so DisponibleGeneral and AsignadoGeneral are read
        ' only when at least one row exists.
        dCantidadProductoInventario = InventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorProducto)
        If InventarioBodega.Err = False Then
            If dCantidadProductoInventario > 0 Then
                _InventarioDisponible = InventarioBodega.DisponibleGeneral
                If InventarioBodega.Err = False Then
                    _InventarioAsignado = InventarioBodega.AsignadoGeneral()
                    If InventarioBodega.Err = False Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = InventarioBodega.Err
                        _ErrorStr = InventarioBodega.ErrorStr
                    End If
                Else
                    _Err = InventarioBodega.Err
                    _ErrorStr = InventarioBodega.ErrorStr
                End If
            Else
                _InventarioDisponible = 0
                _InventarioAsignado = 0
            End If
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If

        InventarioBodega = Nothing

    End Sub

    ''' <summary>
    ''' Returns the product's InventarioFinal from the previous period by binary search on
    ''' IDProducto in _ArregloKardex. It returns 0 when the product had no previous row, so new
    ''' products start from zero.
    ''' </summary>
    Private Function _IniciaInventarioInicial(ByVal sIDProducto As String) As Double

        Dim iLimpieza As Integer
        Dim iMedio As Integer
        Dim iPos As Integer

        Dim bEncontro As Boolean
        bEncontro = False
        iLimpieza = 0
        iMedio = _arregloKardex.GetUpperBound(0)

        Do While iLimpieza <= iMedio And Not bEncontro
			' The halved sum is rounded when stored in the Integer; for example, (0 + 3) / 2 = 1.5
			' becomes 2. The midpoint still lies between the bounds, so the range shrinks on every
			' pass.
			iPos = Fix(iLimpieza + iMedio) / 2
			If String.Compare(sIDProducto, _arregloKardex(iPos).IDProducto) = 0 Then
				bEncontro = True
			Else
				If String.Compare(sIDProducto, _arregloKardex(iPos).IDProducto) > 0 Then
					iLimpieza = iPos + 1
				Else
					iMedio = iPos - 1
				End If
			End If
		Loop

		If bEncontro = True Then
			_IniciaInventarioInicial = _arregloKardex(ipos).InventarioFinal
		Else
			_IniciaInventarioInicial = 0

		End If

	End Function

    ''' <summary>
    ''' Clears every per-product balance. It then sets the initial inventory from the previous
    ''' period, and the available and assigned stock from the warehouse.
    ''' </summary>
    Private Sub _IniciaVariables(ByVal sIDProducto As String)

        _InventarioInicial = 0
        _InventarioFinal = 0
        _InventarioAsignado = 0
        _InventarioDisponible = 0
        _InventarioPendienteAsignar = 0

        _InventarioInicial = _IniciaInventarioInicial(sIDProducto)
        If Not Err Then
            _DatosInventarioBodega(sIDProducto)
        End If

    End Sub

    ''' <summary>
    ''' Main per-product pass. Each product goes through its opening values, the header insert,
    ''' movement grouping, detail inserts in the order incoming, adjustment, outgoing, and finally
    ''' the header update. The first error stops both the chain for that product and the loop, and
    ''' _Procesa then rolls everything back.
    ''' </summary>
    Private Sub _RecorreProducto()

        Dim i As Integer = 0
        Do While i <= _ArregloProducto.GetUpperBound(0) And Not _Err

            ' Resetting each array to a single default slot on every pass keeps one product's
            ' groups out of the next product. That slot is the one the _BuscaEnCrea functions
            ' reuse for the first group.
            ReDim _ArregloKardexIngreso(0)
            ReDim _ArregloKardexAjuste(0)
            ReDim _ArregloKardexSalida(0)

            Dim sIDProducto As String

            sIDProducto = _ArregloProducto(i)

            _IniciaVariables(sIDProducto)
            If Not _Err Then
                _AgregaKardex(sIDProducto)
                If Not _Err Then
                    _DatosTransConjuntoIngreso(sIDProducto)
                    If Not _Err Then
                        ' The detail passes add to this starting figure. For example, an initial
                        ' 100, an incoming group of 30 with Tipo "+" and an outgoing group of 12
                        ' with Tipo "-" end at 118.
                        _InventarioFinal = _InventarioInicial
                        _RecorreArregloKardexIngreso(sIDProducto)
                        If Not _Err Then
                            _RecorreArregloKardexAjuste(sIDProducto)
                            If Not _Err Then
                                _RecorreArregloKardexSalida(sIDProducto)
                                If Not _Err Then
                                    _ModificaKardex(sIDProducto)
                                End if
                            End if
                        End If
                    End If
                End if
            End If
            i = i + 1
        Loop

    End Sub

    ''' <summary>
    ''' Loads every product ID of the company, sorted ascending, into _ArregloProducto. A company
    ''' with no products is reported as an error, and no product is processed.
    ''' </summary>
    Private Sub _DatosProducto()

        Dim Producto As New Producto_Class
        Dim dsProducto As DataSet
        Dim dtProducto As DataTable
        Dim iIndice As Integer = 0

        Producto.IDCompania = IDCompania
        Producto.CampoOrdena = "IDProducto"
        Producto.TipoOrdena = "ASC"
        dsProducto = Producto.SeleccionaBusca(False)
            If Producto.Err = False then
                dtProducto = dsProducto.Tables(0)
                If dtProducto.Rows.Count > 0 Then

                    Dim drProducto As DataRow

					ReDim _ArregloProducto(0)
					For Each drProducto In dtProducto.Rows
						Producto.IDProducto = dtProducto.Rows(iIndice).Item("IDProducto")
						' The array grows by one per row, and ReDim Preserve keeps the IDs already
						' copied.
						ReDim Preserve _ArregloProducto(iIndice)
						_ArregloProducto(iIndice) = Producto.IDProducto

						iindice = iindice + 1

					Next
                Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Producto para el IDCompania " & IDCompania
                End If
        Else
            _Err = Producto.Err
            _ErrorStr = Producto.ErrorStr
        End If

        Producto = Nothing

    End Sub

    ''' <summary>
    ''' Loads the outgoing type table for this warehouse and company into _ArregloCreaKardexSalida,
    ''' in the order the query returns. An empty table stops the run with an error.
    ''' </summary>
    Private Sub _DatosCreaKardexSalida()

        Dim CreaKardexSalida As New CreaKardexSalida_Class
        Dim dsCreaKardexSalida As DataSet
        Dim dtCreaKardexSalida As DataTable
        Dim iIndice As Integer = 0

        CreaKardexSalida.IDBodega = IDBodega
        CreaKardexSalida.IDCompania = IDCompania
        dsCreaKardexSalida = CreaKardexSalida.SeleccionaBuscaGeneral()
        If CreaKardexSalida.Err = False then
            dtCreaKardexSalida = dsCreaKardexSalida.Tables(0)
            If dtCreaKardexSalida.Rows.Count > 0 Then

                Dim drCreaKardexSalida As DataRow

                ReDim _ArregloCreaKardexSalida(0)
                For Each drCreaKardexSalida In dtCreaKardexSalida.Rows
                    CreaKardexSalida.IDTipoSalida = dtCreaKardexSalida.Rows(iIndice).Item("IDTipoSalida")
                    CreaKardexSalida.IDTipoTransaccion = dtCreaKardexSalida.Rows(iIndice).Item("IDTipoTransaccion")
                    CreaKardexSalida.Tipo = dtCreaKardexSalida.Rows(iIndice).Item("Tipo")
                    ReDim Preserve _ArregloCreaKardexSalida(iIndice)
                    _ArregloCreaKardexSalida(iIndice).Reinicia()
                    _ArregloCreaKardexSalida(iIndice).AsignaDeClase(CreaKardexSalida)

                    iIndice = iIndice + 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CreaKardexSalida para el IDBodega " & IDBodega.ToString() & " IDCompania " & IDCompania.ToString()
            End If
        Else
            _Err = CreaKardexSalida.Err
            _ErrorStr = CreaKardexSalida.ErrorStr
        End If

        CreaKardexSalida = Nothing

    End Sub

    ''' <summary>
    ''' Adjustment counterpart of _DatosCreaKardexSalida, keeping only IDTipoTransaccion and Tipo
    ''' for each row.
    ''' </summary>
    Private Sub _DatosCreaKardexAjuste()

        Dim CreaKardexAjuste As New CreaKardexAjuste_Class
        Dim dsCreaKardexAjuste As DataSet
        Dim dtCreaKardexAjuste As DataTable
        Dim iIndice As Integer = 0

        CreaKardexAjuste.IDBodega = IDBodega
        CreaKardexAjuste.IDCompania = IDCompania
        dsCreaKardexAjuste = CreaKardexAjuste.SeleccionaBuscaGeneral()
        If CreaKardexAjuste.Err = False then
            dtCreaKardexAjuste = dsCreaKardexAjuste.Tables(0)
            If dtCreaKardexAjuste.Rows.Count > 0  Then

                Dim drCreaKardexAjuste As DataRow

                ReDim _ArregloCreaKardexAjuste(0)
                For Each drCreaKardexAjuste In dtCreaKardexAjuste.Rows
                    CreaKardexAjuste.IDTipoTransaccion = dtCreaKardexAjuste.Rows(iIndice).Item("IDTipoTransaccion")
                    CreaKardexAjuste.Tipo = dtCreaKardexAjuste.Rows(iIndice).Item("Tipo")
                    ReDim Preserve _ArregloCreaKardexAjuste(iIndice)
                    _ArregloCreaKardexAjuste(iIndice).Reinicia()
                    _ArregloCreaKardexAjuste(iIndice).AsignaDeClase(CreaKardexAjuste)

                    iIndice = iIndice + 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CreaKardexAjuste para el IDBodega " & IDBodega.ToString() & " IDCompania " & IDCompania.ToString()
            End If
        Else
            _Err = CreaKardexAjuste.Err
            _ErrorStr = CreaKardexAjuste.ErrorStr
        End If

        CreaKardexAjuste = Nothing

    End Sub

    ''' <summary>
    ''' Incoming counterpart of _DatosCreaKardexSalida. As with the other two, an empty table stops
    ''' the run.
    ''' </summary>
    Private Sub _DatosCreaKardexIngreso()

        Dim CreaKardexIngreso As New CreaKardexIngreso_Class
        Dim dsCreaKardexIngreso As DataSet
        Dim dtCreaKardexIngreso As DataTable
        Dim iIndice As Integer = 0

        CreaKardexIngreso.IDBodega = IDBodega
        CreaKardexIngreso.IDCompania = IDCompania
        dsCreaKardexIngreso = CreaKardexIngreso.SeleccionaBuscaGeneral()
        If CreaKardexIngreso.Err = False then
            dtCreaKardexIngreso = dsCreaKardexIngreso.Tables(0)
            If dtCreaKardexingreso.Rows.Count > 0 Then

                Dim drCreaKardexIngreso As DataRow

                ReDim _ArregloCreaKardexIngreso(0)
                For Each drCreaKardexIngreso In dtCreaKardexIngreso.Rows
                    CreaKardexIngreso.IDTipoIngreso = dtCreaKardexIngreso.Rows(iIndice).Item("IDTipoIngreso")
                    CreaKardexIngreso.IDTipoTransaccion = dtCreaKardexIngreso.Rows(iIndice).Item("IDTipoTransaccion")
                    CreaKardexIngreso.Tipo = dtCreaKardexIngreso.Rows(iIndice).Item("Tipo")
                    ReDim Preserve _ArregloCreaKardexIngreso(iIndice)
                    _ArregloCreaKardexIngreso(iIndice).Reinicia()
                    _ArregloCreaKardexIngreso(iIndice).AsignaDeClase(CreaKardexIngreso)

                    iIndice = iIndice + 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CreaKardexIngreso para el IDBodega " & IDBodega.ToString() & " IDCompania " & IDCompania.ToString()
            End If
        Else
            _Err = CreaKardexIngreso.Err
            _ErrorStr = CreaKardexIngreso.ErrorStr
        End If

        CreaKardexIngreso = Nothing

    End Sub

    ''' <summary>
    ''' First-run fallback that lists all of the company's products in ascending IDProducto order
    ''' with a previous InventarioFinal of 0. _IniciaInventarioInicial then finds every product and
    ''' starts it at zero.
    ''' </summary>
    Private Sub _DatosProductoInicial()

        Dim Producto As New Producto_Class
        Dim dsProducto As DataSet
        Dim dtProducto As DataTable
        Dim iIndice As Integer = 0

        Producto.IDCompania = IDCompania
        Producto.CampoOrdena = "IDProducto"
        Producto.TipoOrdena = "ASC"
        dsProducto = Producto.SeleccionaBusca(False)
        If Producto.Err = False then
            dtProducto = dsProducto.Tables(0)
            If dtProducto.Rows.Count > 0 Then

                Dim drProducto As DataRow
                ReDim _ArregloKardex(0)
                For Each drProducto In dtProducto.Rows
                    Producto.IDProducto = dtProducto.Rows(iIndice).Item("IDProducto")
                    ReDim Preserve _ArregloKardex(iIndice)
                    _ArregloKardex(iIndice).Reinicia()
                    _ArregloKardex(iIndice).IDProducto = Producto.IDProducto
                    _ArregloKardex(iIndice).InventarioFinal = 0
                    iIndice = iIndice + 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Producto para el IDCompania " & IDCompania
            End If
        Else
            _Err = Producto.Err
            _ErrorStr = Producto.ErrorStr
        End If

        Producto = Nothing

    End Sub

    ''' <summary>
    ''' Loads the previous period's kardex rows (IDProducto and InventarioFinal) into
    ''' _ArregloKardex. If there are none and the previous start and end dates are equal, as
    ''' _DatosFechaKardex sets them when no period is stored, the run is treated as a first run and
    ''' products are loaded at 0. Otherwise the missing rows are an error.
    ''' </summary>
    Private Sub _DatosKardex()

        Dim dsKardex As DataSet
        Dim dtKardex As DataTable
        Dim iIndice As Integer = 0

        _Kardex.IDBodega = IDBodega
        _Kardex.IDCompania = IDCompania
        _Kardex.FechaInicial = _FechaInicialAnterior
        _Kardex.FechaFinal = _FechaFinalAnterior
        dsKardex = _Kardex.SeleccionaBuscaGeneral()
		If _Kardex.Err = False Then
			dtKardex = dsKardex.Tables(0)
			If dtKardex.Rows.Count > 0 Then

				Dim drKardex As DataRow

				ReDim _ArregloKardex(0)
				For Each drKardex In dtKardex.Rows
					' The _Kardex properties act as a transfer slot so that AsignaDeClase can copy
					' the row; they are overwritten later for each product.
					_Kardex.IDProducto = dtKardex.Rows(iIndice).Item("IDProducto")
					_Kardex.InventarioFinal = dtKardex.Rows(iIndice).Item("InventarioFinal")
					ReDim Preserve _ArregloKardex(iIndice)
					_ArregloKardex(iIndice).Reinicia()
					_ArregloKardex(iIndice).AsignaDeClase(_Kardex)

					iIndice = iIndice + 1
				Next
			Else
				If _FechaInicialAnterior = _FechaFinalAnterior Then
					' Carga los productos para el caso que no tenga saldo en el kardex
					_DatosProductoInicial()
				Else
					_Err = True
					_ErrorStr = "Falta información en la entidad Kardex para el IDBodega " & IDBodega.ToString() & " IDCompania " & IDCompania.ToString() & " FechaInicial " & _FechaInicialAnterior & "FechaFinal " & _FechaFinalAnterior
				End If
			End If
		Else
			_Err = _Kardex.Err
			_ErrorStr = _Kardex.ErrorStr
		End If

	End Sub

    ''' <summary>
    ''' Defines the new period as running from the previous FechaFinal to now, and rejects a clock
    ''' that is earlier than that start. It then loads the previous balances and the three type
    ''' tables, in that order.
    ''' </summary>
    Private Sub _CalculaFechaKardex()

        _FechaInicialNueva = _FechaFinalAnterior
        _FechaFinalNueva = Now()

        ' An equal start and end is accepted, for example a run at the same instant as the
        ' previous cut-off.
        If _FechaFinalNueva >= _FechaInicialNueva Then
            _DatosKardex()
            If Not _Err Then
                _DatosCreaKardexIngreso()
                If Not _Err Then
                    _DatosCreaKardexAjuste()
                    If Not _Err Then
                        _DatosCreaKardexSalida()
                    End If
                End If
            End if
        Else
            _Err = True
            _ErrorStr = "La fecha/hora de la maquina " & _FechaFinalNueva & " es menor a la fecha/hora inicial " & _FechaInicialNueva & " del cálculo del kardex"
        End If

    End Sub

    ''' <summary>
    ''' Reads the stored period for the warehouse and company, taking the first row in ascending
    ''' FechaInicial, FechaFinal order. With no stored period, both dates are set to one year before
    ''' now, and _DatosKardex treats that equality as a first run.
    ''' </summary>
    Private Sub _DatosFechaKardex()

        Dim FechaKardex As New FechaKardex_Class
        Dim dsFechaKardex As DataSet
        Dim dtFechaKardex As DataTable

        FechaKardex.IDBodega = IDBodega
        FechaKardex.IDCompania = IDCompania
        FechaKardex.CampoOrdena = "FechaInicial,FechaFinal"
        FechaKardex.TipoOrdena = "ASC"
        dsFechaKardex = FechaKardex.SeleccionaBuscaGeneral()
        If FechaKardex.Err = False then
            dtFechaKardex = dsFechaKardex.Tables(0)
            If dtFechaKardex.Rows.Count > 0 Then
				_FechaInicialAnterior = dtFechaKardex.Rows(0).Item("FechaInicial")
				_FechaFinalAnterior = dtFechaKardex.Rows(0).Item("FechaFinal")
				_Err = False
				_ErrorStr = Nothing
            Else
                _FechaInicialAnterior = DateAdd(DateInterval.Year, -1, Now())
                _FechaFinalAnterior = _FechaInicialAnterior
				_Err = False
				_ErrorStr = Nothing
            End If
        Else
            _Err = FechaKardex.Err
            _ErrorStr = FechaKardex.ErrorStr
        End If

        FechaKardex = Nothing

    End Sub

    ''' <summary>
    ''' Drives the whole calculation inside one transaction. It gets the command, then runs the
    ''' period, balances, products and period update in sequence while no error is set, and finally
    ''' always calls _Procesa to commit or roll back.
    ''' </summary>
    Private Sub _CalculaKardex()

        If InicioTransaccion = "SI" Then
		TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        ' Each writing helper copies this command, which ties every insert and update to the same
        ' transaction.
        _Kardex.Comando = TransaccionDB.cmd

        _DatosFechaKardex()
        If Not _Err Then
            _CalculaFechaKardex()
            If Not _Err Then
                _DatosProducto()
                If Not _Err Then
                    _RecorreProducto()
                    If Not _Err Then
                        _ModificaFechaKardex()
                    End If
                End If
            End If
        End If

        ' Called on both success and failure, so an error at any step undoes everything written
        ' earlier.
        _Procesa()
        _Kardex = Nothing

    End Sub
#End Region

#Region "Subs Publicos"

    ''' <summary>
    ''' Entry point that recalculates the kardex for one warehouse and company. If either ID is 0
    ''' (Nothing for a Long), an error is set and nothing runs. When both are 0, the company message
    ''' is the one kept because it is assigned last. Results are reported through _Err and
    ''' _ErrorStr.
    ''' </summary>
    Public Sub CalculaKardex(ByVal lIDBodega As Long, ByVal lIDCompania As Long)

        _Err = False
        _ErrorStr = Nothing
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If Not _Err Then
            IDBodega = lIDBodega
            IDCompania = lIDCompania
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _CalculaKardex()
        End if

    End Sub

#End Region

End Class
