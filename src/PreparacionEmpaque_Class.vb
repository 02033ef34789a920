' Plans how the picked lines of one shipment detail are spread over packages of a single package
' type, writing package and package-detail rows through a transaction command supplied by the
' caller. PreparaEmpaque checks its arguments and runs _PreparaEmpaque. That method loads the
' shipment, its detail, the company settings and the package type, then walks each load sequence
' and its picking tasks, first for stock-assigned documents and then for unassigned ones. Each
' packable task gets a unit weight, a unit volume and mixing criteria. It is fitted first into
' packages already recorded for the shipment and then into new packages, by weight or by volume as
' the company setting chooses. Every step reports through the shared _Err and _ErrorStr fields,
' and the next step runs only while no error is set.
Option Explicit On
Public Class PreparacionEmpaque_Class
	Inherits ErrorGenerica_Class

	''' <summary>
	''' _Embarque and _DetalleEmbarque exist from construction because the private ID properties
	''' write straight into them; _PreparaEmpaque sets them and the other two entity objects to
	''' Nothing when it finishes.
	''' </summary>
	Private _Embarque As Embarque_Class = New Embarque_Class
	Private _DetalleEmbarque As DetalleEmbarque_Class = New DetalleEmbarque_Class
	''' <summary>
	''' _Empaque and _DetalleTareaEmpaque are created by _PreparaEmpaque and reused, after Reinicia,
	''' for every package and package-detail row written during a run.
	''' </summary>
	Private _Empaque As Empaque_Class
	Private _DetalleTareaEmpaque As DetalleTareaEmpaque_Class

	Private _IDTipoEmpaque As Integer
	''' <summary>
	''' Current load sequence, set by _Prepara for each of its rows before
	''' _ObtieneDetalleTareaSurtido filters tasks by it.
	''' </summary>
	Private _SecuenciaCarga As Long
	Private _GeneraMovPiezas As String
	Private _InicioTransaccion As String
	Private _FinTransaccion As String

	''' <summary>
	''' Declared without a type, so it is Object and its cmd, commit, rollback, Err and ErrorStr
	''' members are resolved at run time.
	''' </summary>
	Private _TransaccionDB
	''' <summary>
	''' Company settings and package-type limits, loaded once per run by _ConfiguracionCompania and
	''' _TipoEmpaque and read by every cubication step.
	''' </summary>
	Private _DatosConfiguracionCompania As EConfiguracionCompania
	Private _DatosTipoEmpaque As ETipoEmpaque
#Region "Propiedades"
	''' <summary>
	''' The shipment ID is stored on _Embarque itself, so this property works only while _Embarque
	''' refers to an object.
	''' </summary>
	Private Property IDEmbarque() As String
		Get
			Return _Embarque.IDEmbarque
		End Get
		Set(ByVal Value As String)
			_Embarque.IDEmbarque = Value
		End Set
	End Property

	''' <summary>
	''' The detail ID is stored on _DetalleEmbarque, which _DatosDetalleEmbarque later loads using
	''' it.
	''' </summary>
	Private Property IDDetalleEmbarque() As Integer
		Get
			Return _DetalleEmbarque.IDDetalleEmbarque
		End Get
		Set(ByVal Value As Integer)
			_DetalleEmbarque.IDDetalleEmbarque = Value
		End Set
	End Property

	Private Property IDTipoEmpaque() As Integer
		Get
			Return _IDTipoEmpaque
		End Get
		Set(ByVal Value As Integer)
			_IDTipoEmpaque = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Package status; new packages are created as EnProceso by _AgregaEmpaque.
	''' </summary>
	Private Enum EstadoEmpaque
		SinEmpacar = 1
		EnProceso = 2
		Empacado = 3
	End Enum

	''' <summary>
	''' Values of the company setting IDTipoCubicacionEmpaque; only Peso and Volumen have a
	''' cubication routine in the Select blocks.
	''' </summary>
	Private Enum TipoCubicacion
		Peso = 1
		Volumen = 2
		PesoVolumen = 3
	End Enum

	''' <summary>
	''' Values of IDTipoMovimiento on task rows; they choose which company flag enables packing and
	''' how unit weight, volume and the remaining quantity are computed.
	''' </summary>
	Private Enum TipoMovimiento
		TarimaCompleta = 1
		CajaCompleta = 2
		Pieza = 3
	End Enum

	''' <summary>
	''' Incoming picked line being packed. Peso and Volumen hold the weight and volume of one moved
	''' unit (a full pallet, a box, or one piece). Inicializa does not clear them; _Producto
	''' overwrites both for each of the three movement types before they are read.
	''' </summary>
	Private Structure EProducto
		Dim IDTarea As String
		Dim IDBodega As Long
		Dim IDCompania As Long
		Dim IDTipoMovimiento As Integer
		Dim IDProducto As String
		Dim Lote As String
		Dim IDEstadoCalidad As String
		Dim UnidadXCaja As Double
		Dim CajaXConjunto As Integer
		Dim Cantidad As Double
		Dim Peso As Double
		Dim Volumen As Double

		Sub Inicializa()
			IDTarea = Nothing
			IDBodega = 0
			IDTipoMovimiento = 0
			IDCompania = 0
			Lote = Nothing
			IDProducto = Nothing
			IDEstadoCalidad = Nothing
			UnidadXCaja = 0
			CajaXConjunto = 0
			Cantidad = 0
		End Sub
	End Structure

	''' <summary>
	''' Mixing flags ("SI" or "NO") of the incoming product for the current package type, filled by
	''' _CriterioXEmpacar.
	''' </summary>
	Private Structure ECriterioXEmpacar
		Dim MezclarProducto As String
		Dim MezclarLote As String
		Dim MezclarEstadoCalidad As String

		Sub Reinicia()
			MezclarProducto = Nothing
			MezclarLote = Nothing
			MezclarEstadoCalidad = Nothing
		End Sub

		Sub AsignaDeClase(ByVal CriterioEmpaque As CriterioEmpaque_Class)
			MezclarProducto = CriterioEmpaque.MezclarProducto
			MezclarLote = CriterioEmpaque.MezclarLote
			MezclarEstadoCalidad = CriterioEmpaque.MezclarEstadoCalidad
		End Sub
	End Structure

	''' <summary>
	''' Working copy of one package: its identifiers, the product, lot and quality state it already
	''' holds, and the accumulated weight, volume and quantity that the cubication routines update
	''' before they are written back.
	''' </summary>
	Private Structure EEmpaque
		Dim IDTarea As String
		Dim IDEmpaque As String
		Dim IDCompania As Long
		Dim IDProducto As String
		Dim Lote As String
		Dim IDEstadoCalidad As String
		Dim Peso As Double
		Dim Volumen As Double
		Dim CantidadXEmpacar As Double

		Sub Inicializa()
			IDTarea = Nothing
			IDEmpaque = Nothing
			IDCompania = 0
			IDProducto = Nothing
			Lote = Nothing
			IDEstadoCalidad = Nothing
			Peso = 0
			Volumen = 0
			CantidadXEmpacar = 0
		End Sub
	End Structure

	''' <summary>
	''' Same flags as ECriterioXEmpacar, but looked up by _CriterioEnEmpaque for the product already
	''' inside a package.
	''' </summary>
	Private Structure ECriterioEmpaque
		Dim MezclarProducto As String
		Dim MezclarLote As String
		Dim MezclarEstadoCalidad As String

		Sub Reinicia()
			MezclarProducto = Nothing
			MezclarLote = Nothing
			MezclarEstadoCalidad = Nothing
		End Sub

		Sub AsignaDeClase(ByVal CriterioEmpaque As CriterioEmpaque_Class)
			MezclarProducto = CriterioEmpaque.MezclarProducto
			MezclarLote = CriterioEmpaque.MezclarLote
			MezclarEstadoCalidad = CriterioEmpaque.MezclarEstadoCalidad
		End Sub
	End Structure

	''' <summary>
	''' Each Empaca flag must be "SI" for tasks of the matching movement type to be packed at all.
	''' </summary>
	Private Structure EConfiguracionCompania
		Dim IDTipoCubicacionEmpaque As Integer
		Dim EmpacaConjunto As String
		Dim EmpacaCaja As String
		Dim EmpacaPieza As String
	End Structure

	''' <summary>
	''' PesoTolerancia and VolumenTolerancia are absolute limits, already scaled by the tolerance
	''' percentage in _TipoEmpaque.
	''' </summary>
	Private Structure ETipoEmpaque
		Dim IDTipoEmpaque As Integer
		Dim Nombre As String
		Dim PesoTolerancia As Double
		Dim VolumenTolerancia As Double
	End Structure
#Region "Funciones"
	Private Property TransaccionDB() As Object
		Get
			Return _TransaccionDB
		End Get
		Set(ByVal Value As Object)
			_TransaccionDB = Value
		End Set
	End Property

	''' <summary>
	''' Rolls back the caller's transaction and replaces the current error only if the rollback
	''' itself fails.
	''' </summary>
	Protected Sub _Rollback()
		_TransaccionDB.rollback()
		If _TransaccionDB.Err = True Then
			_Err = _TransaccionDB.Err
			_ErrorStr = _TransaccionDB.ErrorStr
		End If
	End Sub

	''' <summary>
	''' Commits when no error is set. A failed commit records the commit error and then rolls back,
	''' and a failed rollback replaces that error with its own, so the final _ErrorStr comes from
	''' the last call that failed.
	''' </summary>
	Protected Sub _Procesa()
		If Not _Err Then
			_TransaccionDB.commit()
			If _TransaccionDB.Err = False Then
				_Err = False
				_ErrorStr = Nothing
			Else
				_Err = _TransaccionDB.Err
				_ErrorStr = _TransaccionDB.ErrorStr
				_TransaccionDB.rollback()
				If _TransaccionDB.Err = True Then
					_Err = _TransaccionDB.Err
					_ErrorStr = _TransaccionDB.ErrorStr
				End If
			End If
		Else
			_TransaccionDB.rollback()
			If _TransaccionDB.Err = True Then
				_Err = _TransaccionDB.Err
				_ErrorStr = _TransaccionDB.ErrorStr
			End If
		End If
	End Sub

	''' <summary>
	''' Allows two quality states in one package when both the incoming and the package criteria are
	''' "SI", or when both are "NO" and the states are equal. Any other pair of flags, such as "SI"
	''' with "NO" or an unset flag, rejects; for example "NO", "NO", "A", "B" gives False.
	''' </summary>
	Private Function _MezclarEstadoCalidad(ByVal MezclarEstadoCalidad As String, ByVal MezclarEstadoCalidadEnEmpaque As String, ByVal sEstadoCalidad As String, ByVal sEstadoCalidadEnEmpaque As String) As Boolean
		If MezclarEstadoCalidad = "SI" And MezclarEstadoCalidadEnEmpaque = "SI" Then
			_MezclarEstadoCalidad = True
		ElseIf MezclarEstadoCalidad = "NO" And MezclarEstadoCalidadEnEmpaque = "NO" Then
			If sEstadoCalidad = sEstadoCalidadEnEmpaque Then
				_MezclarEstadoCalidad = True
			Else
				_MezclarEstadoCalidad = False
			End If
		Else
			_MezclarEstadoCalidad = False
		End If
	End Function

	''' <summary>
	''' Same rule applied to lots; with both flags "NO", two lots that are both Nothing compare
	''' equal and are allowed together.
	''' </summary>
	Private Function _MezclarLote(ByVal MezclarLote As String, ByVal MezclarLoteEnEmpaque As String, ByVal sLoteInterno As String, ByVal sLoteInternoEnEmpaque As String) As Boolean
		If MezclarLote = "SI" And MezclarLoteEnEmpaque = "SI" Then
			_MezclarLote = True
		ElseIf MezclarLote = "NO" And MezclarLoteEnEmpaque = "NO" Then
			If sLoteInterno = sLoteInternoEnEmpaque Then
				_MezclarLote = True
			Else
				_MezclarLote = False
			End If
		Else
			_MezclarLote = False
		End If
	End Function

	''' <summary>
	''' Same rule for product IDs; with both flags "NO", only the same product may share a package.
	''' </summary>
	Private Function _MezclarProducto(ByVal MezclarProducto As String, ByVal MezclarProductoEnEmpaque As String, ByVal sIDProducto As String, ByVal sIDProductoEnEmpaque As String) As Boolean
		If MezclarProducto = "SI" And MezclarProductoEnEmpaque = "SI" Then
			_MezclarProducto = True
		ElseIf MezclarProducto = "NO" And MezclarProductoEnEmpaque = "NO" Then
			If sIDProducto = sIDProductoEnEmpaque Then
				_MezclarProducto = True
			Else
				_MezclarProducto = False
			End If
		Else
			_MezclarProducto = False
		End If
	End Function

	''' <summary>
	''' Checks product, then lot, then quality state, stops at the first rejection and names it in
	''' _ErrorStr. A rejection leaves _Err as it was, so callers treat it as "this package does not
	''' fit" and move on instead of aborting. _Err and _ErrorStr are cleared only when all three
	''' checks pass.
	''' </summary>
	Private Function _RevisaMezclarEmpaque(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByVal DatosEmpaque As EEmpaque, ByVal DatosCriterioEmpaque As ECriterioEmpaque) As Boolean
		_RevisaMezclarEmpaque = _MezclarProducto(DatosCriterioXEmpacar.MezclarProducto, DatosCriterioEmpaque.MezclarProducto, DatosProducto.IDProducto, DatosEmpaque.IDProducto)
		If _RevisaMezclarEmpaque Then
			_RevisaMezclarEmpaque = _MezclarLote(DatosCriterioXEmpacar.MezclarLote, DatosCriterioEmpaque.MezclarLote, DatosProducto.Lote, DatosEmpaque.Lote)
			If _RevisaMezclarEmpaque Then
				_RevisaMezclarEmpaque = _MezclarEstadoCalidad(DatosCriterioXEmpacar.MezclarEstadoCalidad, DatosCriterioEmpaque.MezclarEstadoCalidad, DatosProducto.IDEstadoCalidad, DatosEmpaque.IDEstadoCalidad)
				If _RevisaMezclarEmpaque Then
					_Err = False
					_ErrorStr = Nothing
				Else
					_ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad)"
				End If
			Else
				_ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes)"
			End If
		Else
			_ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos)"
		End If
	End Function

	''' <summary>
	''' Looks up the mixing criteria of the product already held by the package, for the current
	''' package type and the package's company. If the lookup fails, the criteria struct is left as
	''' it was and the lookup error is copied.
	''' </summary>
	Private Sub _CriterioEnEmpaque(ByVal DatosEmpaque As EEmpaque, ByRef DatosCriterioEmpaque As ECriterioEmpaque)
		Dim CriterioEmpaque As CriterioEmpaque_Class = New CriterioEmpaque_Class
		CriterioEmpaque.IDTipoEmpaque = _DatosTipoEmpaque.IDTipoEmpaque
		CriterioEmpaque.IDCompania = DatosEmpaque.IDCompania
		CriterioEmpaque.IDProducto = DatosEmpaque.IDProducto
		CriterioEmpaque.SeleccionaProceso()
		If Not CriterioEmpaque.Err Then
			DatosCriterioEmpaque.Reinicia()
			DatosCriterioEmpaque.AsignaDeClase(CriterioEmpaque)

			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = CriterioEmpaque.Err
			_ErrorStr = CriterioEmpaque.ErrorStr
		End If
		CriterioEmpaque = Nothing
	End Sub

	''' <summary>
	''' Used when only part of the quantity fits. After the mixing check passes, it stores the new
	''' volume and the partial CantidadXEmpacar on the package and subtracts that part from
	''' CantidadXCubicar; for example, with 20 left and 12 fitting, CantidadXCubicar becomes 8.
	''' </summary>
	Private Function _ValidaVolumenCubicacionConDescuento(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByVal VolumenTotal As Double, ByRef CantidadXEmpacar As Double, ByRef DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double) As Boolean
		Dim DatosCriterioEmpaque As ECriterioEmpaque

		_ValidaVolumenCubicacionConDescuento = False
		_CriterioEnEmpaque(DatosEmpaque, DatosCriterioEmpaque)
		If Not _Err Then
			_ValidaVolumenCubicacionConDescuento = _RevisaMezclarEmpaque(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, DatosCriterioEmpaque)
			If _ValidaVolumenCubicacionConDescuento Then
				DatosEmpaque.Volumen = VolumenTotal
				DatosEmpaque.CantidadXEmpacar = CantidadXEmpacar
				_ValidaVolumenCubicacionConDescuento = True
				CantidadXCubicar = CantidadXCubicar - CantidadXEmpacar
				_Err = False
				_ErrorStr = Nothing
			End If
		End If
	End Function

	''' <summary>
	''' Used when the whole moved unit fits. After the mixing check, the package takes the line's
	''' full Cantidad and the remainder is derived from the movement type.
	''' </summary>
	Private Function _ValidaVolumenCubicacion(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByVal VolumenTotal As Double, ByRef DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double) As Boolean
		Dim DatosCriterioEmpaque As ECriterioEmpaque

		_ValidaVolumenCubicacion = False
		_CriterioEnEmpaque(DatosEmpaque, DatosCriterioEmpaque)
		If Not _Err Then
			_ValidaVolumenCubicacion = _RevisaMezclarEmpaque(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, DatosCriterioEmpaque)
			If _ValidaVolumenCubicacion Then
				DatosEmpaque.Volumen = VolumenTotal
				DatosEmpaque.CantidadXEmpacar = DatosProducto.Cantidad
				_ValidaVolumenCubicacion = True
				' Remainder by movement type: Cantidad minus CajaXConjunto for a pallet, Cantidad
				' minus UnidadXCaja for a box, and nothing for pieces.
				Select Case DatosProducto.IDTipoMovimiento
					Case TipoMovimiento.TarimaCompleta
						CantidadXCubicar = DatosProducto.Cantidad - DatosProducto.CajaXConjunto
					Case TipoMovimiento.CajaCompleta
						CantidadXCubicar = DatosProducto.Cantidad - DatosProducto.UnidadXCaja
					Case TipoMovimiento.Pieza
						CantidadXCubicar = 0
				End Select
				_Err = False
				_ErrorStr = Nothing
			End If
		End If
	End Function

	''' <summary>
	''' Tries to add the incoming line to one existing package by volume. It first tests the whole
	''' unit; if that exceeds the limit, it counts down from CantidadXCubicar one unit at a time
	''' until the partial volume fits, then runs the mixing check once. It returns False with _Err
	''' unchanged when mixing is rejected, and True with CantidadXCubicar reduced when something
	''' fits.
	''' </summary>
	Private Function _CubicaVolumenEmpaqueExistente(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByRef DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double) As Boolean
		Dim VolumenPieza, VolumenActual, VolumenTolerancia, VolumenTotal, CantidadXEmpacar As Double

		_CubicaVolumenEmpaqueExistente = False
		' El calculo del volumen pieza depende del tipo de movimiento
		Select Case DatosProducto.IDTipoMovimiento
			Case TipoMovimiento.TarimaCompleta
				VolumenPieza = DatosProducto.Volumen
			Case TipoMovimiento.CajaCompleta
				VolumenPieza = DatosProducto.Volumen
			Case TipoMovimiento.Pieza
				VolumenPieza = DatosProducto.Cantidad * DatosProducto.Volumen
		End Select

		VolumenActual = DatosEmpaque.Volumen
		VolumenTolerancia = _DatosTipoEmpaque.VolumenTolerancia
		VolumenTotal = VolumenActual + VolumenPieza

		' The limit is inclusive: a total exactly equal to it still fits.
		If VolumenTolerancia >= VolumenTotal Then
			_CubicaVolumenEmpaqueExistente = _ValidaVolumenCubicacion(DatosProducto, DatosCriterioXEmpacar, VolumenTotal, DatosEmpaque, CantidadXCubicar)
		Else
			CantidadXEmpacar = CantidadXCubicar
			Do While Not _CubicaVolumenEmpaqueExistente And Not _Err
				' Example: limit 10, package at 6, unit volume 0.5, 20 units left. 20 units give
				' 16, 19 give 15.5, and so on down to 8, which gives exactly 10 and fits; 8 are
				' packed and 12 remain.
				VolumenPieza = CantidadXEmpacar * DatosProducto.Volumen
				VolumenTotal = VolumenActual + VolumenPieza
				If VolumenTolerancia >= VolumenTotal Then
					_CubicaVolumenEmpaqueExistente = _ValidaVolumenCubicacionConDescuento(DatosProducto, DatosCriterioXEmpacar, VolumenTotal, CantidadXEmpacar, DatosEmpaque, CantidadXCubicar)
					' A mixing rejection ends the search at once, since a smaller quantity would
					' face the same product, lot and quality checks.
					If Not _CubicaVolumenEmpaqueExistente Then Exit Do
				ElseIf CantidadXEmpacar > 1 Then
					CantidadXEmpacar = CantidadXEmpacar - 1
					_CubicaVolumenEmpaqueExistente = False
				Else
					' Reached when not even one unit fits in the space left in this package; it
					' sets a hard error that stops the whole run rather than moving on to the next
					' package.
					_Err = True
					_ErrorStr = "No hay empaque que pueda contener una pieza de la compania y producto " & DatosProducto.IDCompania.ToString() & "," & DatosProducto.IDProducto
				End If
			Loop
			' Success clears any message left by the criteria or mixing steps. When _Err is set,
			' any earlier message, including one from the criteria lookup, is replaced by the
			' generic one below.
			If _CubicaVolumenEmpaqueExistente Then
				_Err = False
				_ErrorStr = Nothing
			ElseIf _Err Then
				_ErrorStr = "No hay empaque que pueda contener la pieza de la compania y producto " & DatosProducto.IDCompania.ToString() & "," & DatosProducto.IDProducto
			End If
		End If
	End Function

	''' <summary>
	''' Weight counterpart of _ValidaVolumenCubicacionConDescuento; CantidadXEmpacar is passed by
	''' value here, which has the same effect because it is only read.
	''' </summary>
	Private Function _ValidaPesoCubicacionConDescuento(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByVal PesoTotal As Double, ByVal CantidadXEmpacar As Double, ByRef DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double) As Boolean
		Dim DatosCriterioEmpaque As ECriterioEmpaque

		_ValidaPesoCubicacionConDescuento = False
		_CriterioEnEmpaque(DatosEmpaque, DatosCriterioEmpaque)
		If Not _Err Then
			_ValidaPesoCubicacionConDescuento = _RevisaMezclarEmpaque(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, DatosCriterioEmpaque)
			If _ValidaPesoCubicacionConDescuento Then
				DatosEmpaque.Peso = PesoTotal
				DatosEmpaque.CantidadXEmpacar = CantidadXEmpacar
				_ValidaPesoCubicacionConDescuento = True
				CantidadXCubicar = CantidadXCubicar - CantidadXEmpacar
				_Err = False
				_ErrorStr = Nothing
			End If
		End If
	End Function

	''' <summary>
	''' Weight counterpart of _ValidaVolumenCubicacion, storing the new total in Peso instead of
	''' Volumen.
	''' </summary>
	Private Function _ValidaPesoCubicacion(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByVal PesoTotal As Double, ByRef DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double) As Boolean
		Dim DatosCriterioEmpaque As ECriterioEmpaque

		_ValidaPesoCubicacion = False
		_CriterioEnEmpaque(DatosEmpaque, DatosCriterioEmpaque)
		If Not _Err Then
			_ValidaPesoCubicacion = _RevisaMezclarEmpaque(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, DatosCriterioEmpaque)
			If _ValidaPesoCubicacion Then
				DatosEmpaque.Peso = PesoTotal
				DatosEmpaque.CantidadXEmpacar = DatosProducto.Cantidad
				_ValidaPesoCubicacion = True
				Select Case DatosProducto.IDTipoMovimiento
					Case TipoMovimiento.TarimaCompleta
						CantidadXCubicar = DatosProducto.Cantidad - DatosProducto.CajaXConjunto
					Case TipoMovimiento.CajaCompleta
						CantidadXCubicar = DatosProducto.Cantidad - DatosProducto.UnidadXCaja
					Case TipoMovimiento.Pieza
						CantidadXCubicar = 0
				End Select
				_Err = False
				_ErrorStr = Nothing
			End If
		End If
	End Function

	''' <summary>
	''' Weight counterpart of _CubicaVolumenEmpaqueExistente, with the same whole-unit test and
	''' countdown. Example: limit 45, package at 40, piece weight 0.5, 20 pieces. The 20 pieces
	''' weigh 10, so the total of 50 is over; the countdown stops at 10 pieces for exactly 45,
	''' leaving 10. Unlike the volume version, it does not rewrite _ErrorStr after the loop.
	''' </summary>
	Private Function _CubicaPesoEmpaqueExistente(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByRef DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double) As Boolean
		Dim PesoPieza, PesoActual, PesoTolerancia, PesoTotal, CantidadXEmpacar As Double

		_CubicaPesoEmpaqueExistente = False
		' El calculo del peso pieza depende del tipo de movimiento
		Select Case DatosProducto.IDTipoMovimiento
			Case TipoMovimiento.TarimaCompleta
				PesoPieza = DatosProducto.Peso
			Case TipoMovimiento.CajaCompleta
				PesoPieza = DatosProducto.Peso
			Case TipoMovimiento.Pieza
				' Pieces are tested with the whole line quantity at once, while pallets and boxes
				' are tested as one unit.
				PesoPieza = DatosProducto.Cantidad * DatosProducto.Peso
		End Select

		PesoActual = DatosEmpaque.Peso
		PesoTolerancia = _DatosTipoEmpaque.PesoTolerancia
		PesoTotal = PesoActual + PesoPieza

		If PesoTolerancia >= PesoTotal Then
			_CubicaPesoEmpaqueExistente = _ValidaPesoCubicacion(DatosProducto, DatosCriterioXEmpacar, PesoTotal, DatosEmpaque, CantidadXCubicar)
		Else
			CantidadXEmpacar = CantidadXCubicar

			Do While Not _CubicaPesoEmpaqueExistente And Not _Err
				PesoPieza = CantidadXEmpacar * DatosProducto.Peso
				PesoTotal = PesoActual + PesoPieza
				If PesoTolerancia >= PesoTotal Then
					_CubicaPesoEmpaqueExistente = _ValidaPesoCubicacionConDescuento(DatosProducto, DatosCriterioXEmpacar, PesoTotal, CantidadXEmpacar, DatosEmpaque, CantidadXCubicar)
					If Not _CubicaPesoEmpaqueExistente Then Exit Do
				ElseIf CantidadXEmpacar > 1 Then
					CantidadXEmpacar = CantidadXEmpacar - 1
					_CubicaPesoEmpaqueExistente = False
				Else
					_Err = True
					_ErrorStr = "No hay empaque que pueda contener una pieza de la compania y producto " & DatosProducto.IDCompania.ToString() & "," & DatosProducto.IDProducto
				End If
			Loop
		End If
	End Function

	''' <summary>
	''' Fills a newly created, empty package by volume. It works like _CubicaVolumenEmpaqueExistente
	''' but skips the mixing check, and in the whole-unit branch it subtracts from the current
	''' CantidadXCubicar rather than from Cantidad.
	''' </summary>
	Private Function _CubicaVolumenEmpaqueNuevo(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByRef DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double) As Boolean
		Dim VolumenPieza, VolumenActual, VolumenTolerancia, VolumenTotal, CantidadXEmpacar As Double

		_CubicaVolumenEmpaqueNuevo = False
		' El calculo del volumen pieza depende del tipo de movimiento
		Select Case DatosProducto.IDTipoMovimiento
			Case TipoMovimiento.TarimaCompleta
				VolumenPieza = DatosProducto.Volumen
			Case TipoMovimiento.CajaCompleta
				VolumenPieza = DatosProducto.Volumen
			Case TipoMovimiento.Pieza
				VolumenPieza = DatosProducto.Cantidad * DatosProducto.Volumen
		End Select

		VolumenActual = DatosEmpaque.Volumen
		VolumenTolerancia = _DatosTipoEmpaque.VolumenTolerancia
		VolumenTotal = VolumenActual + VolumenPieza

		If VolumenTolerancia >= VolumenTotal Then
			DatosEmpaque.Volumen = VolumenTotal
			DatosEmpaque.CantidadXEmpacar = DatosProducto.Cantidad
			_CubicaVolumenEmpaqueNuevo = True
			Select Case DatosProducto.IDTipoMovimiento
				Case TipoMovimiento.TarimaCompleta
					CantidadXCubicar = CantidadXCubicar - DatosProducto.CajaXConjunto
				Case TipoMovimiento.CajaCompleta
					CantidadXCubicar = CantidadXCubicar - DatosProducto.UnidadXCaja
				Case TipoMovimiento.Pieza
					CantidadXCubicar = 0
			End Select
			_Err = False
			_ErrorStr = Nothing
		Else
			' The countdown starts from the quantity still left, so each call from _NuevoEmpaque
			' fills one package with as much of the remainder as fits.
			CantidadXEmpacar = CantidadXCubicar

			Do While Not _CubicaVolumenEmpaqueNuevo And Not _Err
				VolumenPieza = CantidadXEmpacar * DatosProducto.Volumen
				VolumenTotal = VolumenActual + VolumenPieza
				If VolumenTolerancia >= VolumenTotal Then
					DatosEmpaque.Volumen = VolumenTotal
					DatosEmpaque.CantidadXEmpacar = CantidadXEmpacar
					_CubicaVolumenEmpaqueNuevo = True
					CantidadXCubicar = CantidadXCubicar - CantidadXEmpacar
					_Err = False
					_ErrorStr = Nothing
				ElseIf CantidadXEmpacar > 1 Then
					CantidadXEmpacar = CantidadXEmpacar - 1
					_CubicaVolumenEmpaqueNuevo = False
				Else
					_Err = True
					_ErrorStr = "No hay empaque que pueda contener una pieza de la compania y producto " & DatosProducto.IDCompania.ToString() & "," & DatosProducto.IDProducto
				End If
			Loop
		End If
	End Function

	''' <summary>
	''' Weight counterpart of _CubicaVolumenEmpaqueNuevo. Example: limit 45, empty package, piece
	''' weight 0.5, 100 pieces. The whole line weighs 50 and is over, so the countdown stops at 90
	''' pieces (45). On the next new package the whole-line test again uses all 100 pieces and
	''' fails, and the countdown from the 10 left fits all 10.
	''' </summary>
	Private Function _CubicaPesoEmpaqueNuevo(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByRef DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double) As Boolean
		Dim PesoPieza, PesoActual, PesoTolerancia, PesoTotal, CantidadXEmpacar As Double

		_CubicaPesoEmpaqueNuevo = False
		' El calculo del peso pieza depende del tipo de movimiento
		Select Case DatosProducto.IDTipoMovimiento
			Case TipoMovimiento.TarimaCompleta
				PesoPieza = DatosProducto.Peso
			Case TipoMovimiento.CajaCompleta
				PesoPieza = DatosProducto.Peso
			Case TipoMovimiento.Pieza
				' Uses the line's full Cantidad, not the remaining CantidadXCubicar, so this test
				' keeps failing for later packages once the whole line has been too heavy.
				PesoPieza = DatosProducto.Cantidad * DatosProducto.Peso
		End Select

		PesoActual = DatosEmpaque.Peso
		PesoTolerancia = _DatosTipoEmpaque.PesoTolerancia
		PesoTotal = PesoActual + PesoPieza

		If PesoTolerancia >= PesoTotal Then
			DatosEmpaque.Peso = PesoTotal
			DatosEmpaque.CantidadXEmpacar = DatosProducto.Cantidad
			_CubicaPesoEmpaqueNuevo = True
			Select Case DatosProducto.IDTipoMovimiento
				Case TipoMovimiento.TarimaCompleta
					CantidadXCubicar = CantidadXCubicar - DatosProducto.CajaXConjunto
				Case TipoMovimiento.CajaCompleta
					CantidadXCubicar = CantidadXCubicar - DatosProducto.UnidadXCaja
				Case TipoMovimiento.Pieza
					CantidadXCubicar = 0
			End Select
			_Err = False
			_ErrorStr = Nothing
		Else
			CantidadXEmpacar = CantidadXCubicar

			Do While Not _CubicaPesoEmpaqueNuevo And Not _Err
				PesoPieza = CantidadXEmpacar * DatosProducto.Peso
				PesoTotal = PesoActual + PesoPieza
				If PesoTolerancia >= PesoTotal Then
					DatosEmpaque.Peso = PesoTotal
					DatosEmpaque.CantidadXEmpacar = CantidadXEmpacar
					_CubicaPesoEmpaqueNuevo = True
					CantidadXCubicar = CantidadXCubicar - CantidadXEmpacar
					_Err = False
					_ErrorStr = Nothing
				ElseIf CantidadXEmpacar > 1 Then
					CantidadXEmpacar = CantidadXEmpacar - 1
					_CubicaPesoEmpaqueNuevo = False
				Else
					_Err = True
					_ErrorStr = "No hay empaque que pueda contener una pieza de la compania y producto " & DatosProducto.IDCompania.ToString() & "," & DatosProducto.IDProducto
				End If
			Loop
		End If
	End Function

	''' <summary>
	''' Reloads the package by ID before writing, so only Peso and Volumen change and its other
	''' columns keep their stored values.
	''' </summary>
	Private Sub _ModificaEmpaque(ByVal DatosEmpaque As EEmpaque)
		_Empaque.Reinicia()
		_Empaque.IDEmpaque = DatosEmpaque.IDEmpaque
		_Empaque.SeleccionaProceso()
		If Not _Empaque.Err Then
			_Empaque.Peso = DatosEmpaque.Peso
			_Empaque.Volumen = DatosEmpaque.Volumen
			_Empaque.Modifica()
			If Not _Empaque.Err Then
				_Err = False
				_ErrorStr = Nothing
			Else
				_Err = _Empaque.Err
				_ErrorStr = _Empaque.ErrorStr
			End If
		Else
			_Err = _Empaque.Err
			_ErrorStr = _Empaque.ErrorStr
		End If
	End Sub

	''' <summary>
	''' Updates the quantity on the package-detail row identified by task and package. The row must
	''' already exist, which is why _AgregaDetalleTareaEmpaque runs first for new packages and for
	''' packages reached from another task.
	''' </summary>
	Private Sub _ModificaDetalleTareaEmpaque(ByVal DatosEmpaque As EEmpaque)
		_DetalleTareaEmpaque.Reinicia()
		_DetalleTareaEmpaque.IDTarea = DatosEmpaque.IDTarea
		_DetalleTareaEmpaque.IDEmpaque = DatosEmpaque.IDEmpaque
		_DetalleTareaEmpaque.SeleccionaProceso()
		If Not _DetalleTareaEmpaque.Err Then
			_DetalleTareaEmpaque.CantidadXEmpacar = DatosEmpaque.CantidadXEmpacar
			_DetalleTareaEmpaque.Modifica()
			If Not _DetalleTareaEmpaque.Err Then
				_Err = False
				_ErrorStr = Nothing
			Else
				_Err = _DetalleTareaEmpaque.Err
				_ErrorStr = _DetalleTareaEmpaque.ErrorStr
			End If
		Else
			_Err = _DetalleTareaEmpaque.Err
			_ErrorStr = _DetalleTareaEmpaque.ErrorStr
		End If
	End Sub

	''' <summary>
	''' Adds the row linking the current task to the package held in _Empaque, with quantity 0.
	''' Callers must set _Empaque.IDEmpaque first, and _ModificaDetalleTareaEmpaque writes the real
	''' quantity afterwards.
	''' </summary>
	Private Sub _AgregaDetalleTareaEmpaque(ByVal DatosProducto As EProducto)
		_DetalleTareaEmpaque.Reinicia()
		_DetalleTareaEmpaque.IDTarea = DatosProducto.IDTarea
		_DetalleTareaEmpaque.IDEmpaque = _Empaque.IDEmpaque
		_DetalleTareaEmpaque.IDBodega = DatosProducto.IDBodega
		_DetalleTareaEmpaque.IDCompania = DatosProducto.IDCompania
		_DetalleTareaEmpaque.IDEmbarque = _DetalleEmbarque.IDEmbarque
		_DetalleTareaEmpaque.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
		_DetalleTareaEmpaque.CantidadXEmpacar = 0
		_DetalleTareaEmpaque.Agrega()
		If Not _DetalleTareaEmpaque.Err Then
			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = _DetalleTareaEmpaque.Err
			_ErrorStr = _DetalleTareaEmpaque.ErrorStr
		End If
	End Sub

	''' <summary>
	''' Draws the next package ID from the package sequence scoped to the line's warehouse and
	''' company.
	''' </summary>
	Private Function _SecuenciaEmpaque(ByVal DatosProducto As EProducto) As String
		Dim Secuencia As Secuencia_Class = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmpaque)
		Secuencia.IDBodega = DatosProducto.IDBodega
		Secuencia.IDCompania = DatosProducto.IDCompania
		_SecuenciaEmpaque = Secuencia.GeneraSecuencia()
		If Not Secuencia.Err Then
			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = Secuencia.Err
			_ErrorStr = Secuencia.ErrorStr
		End If
		Secuencia = Nothing
	End Function

	''' <summary>
	''' Creates an empty package of the current type in status EnProceso, with zero weight and
	''' volume. If no ID could be drawn, nothing is inserted and the sequence error is kept.
	''' </summary>
	Private Sub _AgregaEmpaque(ByVal DatosProducto As EProducto)
		_Empaque.Reinicia()
		_Empaque.IDEmpaque = _SecuenciaEmpaque(DatosProducto)
		If Not _Err Then
			_Empaque.IDTipoEmpaque = _DatosTipoEmpaque.IDTipoEmpaque
			_Empaque.IDEstadoEmpaque = EstadoEmpaque.EnProceso
			_Empaque.Nombre = _DatosTipoEmpaque.Nombre
			_Empaque.Peso = 0
			_Empaque.Volumen = 0
			_Empaque.Agrega()
			If Not _Empaque.Err Then
				_Err = False
				_ErrorStr = Nothing
			Else
				_Err = _Empaque.Err
				_ErrorStr = _Empaque.ErrorStr
			End If
		End If
	End Sub

	''' <summary>
	''' Creates packages one after another until the remaining quantity reaches zero or an error is
	''' set. DatosEmpaque is passed by value and is reset for each new package, while
	''' CantidadXCubicar is passed by reference so the caller sees what remains.
	''' </summary>
	Private Sub _NuevoEmpaque(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar, ByVal DatosEmpaque As EEmpaque, ByRef CantidadXCubicar As Double)
		Dim bRc As Boolean = True
		Do While CantidadXCubicar > 0 And Not _Err
			_AgregaEmpaque(DatosProducto)
			If Not _Err Then
				_AgregaDetalleTareaEmpaque(DatosProducto)
				If Not _Err Then
					DatosEmpaque.Inicializa()
					' The new package carries no product, lot or quality state, and the routines
					' for new packages do not run the mixing check.
					_AsignaEmpaque(DatosProducto.IDTarea, _Empaque.IDEmpaque, 0, 0, 0, Nothing, Nothing, Nothing, DatosEmpaque)
					' With TipoCubicacion.PesoVolumen no routine runs and bRc keeps its previous
					' value.
					Select Case _DatosConfiguracionCompania.IDTipoCubicacionEmpaque
						Case TipoCubicacion.Peso
							bRc = _CubicaPesoEmpaqueNuevo(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, CantidadXCubicar)
						Case TipoCubicacion.Volumen
							bRc = _CubicaVolumenEmpaqueNuevo(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, CantidadXCubicar)
						Case TipoCubicacion.PesoVolumen
					End Select
					' The package-detail quantity is written before the package's weight and
					' volume; a failure in either stops the loop through _Err.
					If bRc Then
						_ModificaDetalleTareaEmpaque(DatosEmpaque)
						If Not _Err Then
							_ModificaEmpaque(DatosEmpaque)
						End If
					End If
				End If
			End If
		Loop
	End Sub

	''' <summary>
	''' Loads DatosEmpaque from separate values. The company always comes from the loaded shipment,
	''' not from the caller.
	''' </summary>
	Private Sub _AsignaEmpaque(ByVal sIDTarea As String, ByVal sIDEmpaque As String, ByVal dPeso As Double, ByVal dVolumen As Double, ByVal dCantidadXEmpacar As Double, ByVal sIDProducto As String, ByVal sLote As String, ByVal sIDEstadoCalidad As String, ByRef DatosEmpaque As EEmpaque)
		DatosEmpaque.Inicializa()
		DatosEmpaque.IDTarea = sIDTarea
		DatosEmpaque.IDEmpaque = sIDEmpaque
		DatosEmpaque.IDCompania = _Embarque.IDCompania
		DatosEmpaque.IDProducto = sIDProducto
		DatosEmpaque.Lote = sLote
		DatosEmpaque.IDEstadoCalidad = sIDEstadoCalidad
		DatosEmpaque.Peso = dPeso
		DatosEmpaque.Volumen = dVolumen
		DatosEmpaque.CantidadXEmpacar = dCantidadXEmpacar
	End Sub

	''' <summary>
	''' Walks the package-detail rows already recorded for this shipment detail and tries to fit the
	''' incoming line into each package in turn; whatever is still unplaced afterwards goes into new
	''' packages.
	''' </summary>
	Private Function _BuscaGeneraEmpaque(ByVal DatosProducto As EProducto, ByVal DatosCriterioXEmpacar As ECriterioXEmpacar) As Boolean
		Dim DetalleTareaEmpaque As DetalleTareaEmpaque_Class = New DetalleTareaEmpaque_Class
		Dim Ds As DataSet
		Dim Dt As DataTable
		Dim Dr As DataRow
		Dim I As Integer = 0
		Dim DatosEmpaque As EEmpaque
		Dim CantidadXCubicar As Double
		Dim bRc As Boolean = True

		DetalleTareaEmpaque.IDEmbarque = _DetalleEmbarque.IDEmbarque
		DetalleTareaEmpaque.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
		Ds = DetalleTareaEmpaque.Selecciona(DetalleTareaEmpaque_Class.TipoConsulta.SeleccionaEmbarque)
		If Not DetalleTareaEmpaque.Err Then
			Dt = Ds.Tables(0)
			If Dt.Rows.Count > 0 Then
				For Each Dr In Dt.Rows
					Dr = Dt.Rows(I)
					_AsignaEmpaque(Dr("IDTarea"), Dr("IDEmpaque"), Dr("Peso"), Dr("Volumen"), Dr("CantidadXEmpacar"), Dr("IDProducto"), Dr("Lote"), Dr("IDEstadoCalidad"), DatosEmpaque)
					' Each package is tried with the line's full quantity. Only a package that
					' takes everything, bringing CantidadXCubicar to zero, ends the search, and
					' the value left by the last package tried decides whether new packages are
					' needed.
					CantidadXCubicar = DatosProducto.Cantidad
					Select Case _DatosConfiguracionCompania.IDTipoCubicacionEmpaque
						Case TipoCubicacion.Peso
							bRc = _CubicaPesoEmpaqueExistente(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, CantidadXCubicar)
						Case TipoCubicacion.Volumen
							bRc = _CubicaVolumenEmpaqueExistente(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, CantidadXCubicar)
						Case TipoCubicacion.PesoVolumen
					End Select
					If bRc Then
						' The package was opened under another task, so this task gets its own
						' link row. _AgregaDetalleTareaEmpaque reads the package ID from _Empaque,
						' hence the assignment just before.
						If DatosEmpaque.IDTarea <> DatosProducto.IDTarea Then
							DatosEmpaque.IDTarea = DatosProducto.IDTarea
							_Empaque.IDEmpaque = DatosEmpaque.IDEmpaque
							_AgregaDetalleTareaEmpaque(DatosProducto)
						End If
						If Not _Err Then
							_ModificaDetalleTareaEmpaque(DatosEmpaque)
						End If
						If Not _Err Then
							_ModificaEmpaque(DatosEmpaque)
						End If
						If CantidadXCubicar = 0 Then
							Exit For
						End If
					End If
					' Any hard error stops the scan, skipping the remaining packages and the
					' creation of new ones.
					If _Err Then Exit For
					I += 1
				Next
				' The remainder after all existing packages goes into new packages; DatosEmpaque
				' is reset inside _NuevoEmpaque, so its last contents here do not matter.
				If CantidadXCubicar > 0 And Not _Err Then
					_NuevoEmpaque(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, CantidadXCubicar)
				End If
			Else
				' With no recorded packages at all, the full quantity goes straight to new
				' packages.
				CantidadXCubicar = DatosProducto.Cantidad
				_NuevoEmpaque(DatosProducto, DatosCriterioXEmpacar, DatosEmpaque, CantidadXCubicar)
			End If
		Else
			_Err = DetalleTareaEmpaque.Err
			_ErrorStr = DetalleTareaEmpaque.ErrorStr
		End If
		DetalleTareaEmpaque = Nothing
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
		If Not Dt Is Nothing Then
			Dt.Dispose()
			Dt = Nothing
		End If
	End Function

	''' <summary>
	''' Looks up the mixing criteria of the incoming product for the current package type.
	''' </summary>
	Private Sub _CriterioXEmpacar(ByVal DatosProducto As EProducto, ByRef DatosCriterioXEmpacar As ECriterioXEmpacar)
		Dim CriterioEmpaque As CriterioEmpaque_Class = New CriterioEmpaque_Class
		CriterioEmpaque.IDTipoEmpaque = _DatosTipoEmpaque.IDTipoEmpaque
		CriterioEmpaque.IDCompania = DatosProducto.IDCompania
		CriterioEmpaque.IDProducto = DatosProducto.IDProducto
		CriterioEmpaque.SeleccionaProceso()
		If Not CriterioEmpaque.Err Then
			DatosCriterioXEmpacar.Reinicia()
			DatosCriterioXEmpacar.AsignaDeClase(CriterioEmpaque)

			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = CriterioEmpaque.Err
			_ErrorStr = CriterioEmpaque.ErrorStr
		End If
		CriterioEmpaque = Nothing
	End Sub

	''' <summary>
	''' Turns the product's master data into weight and volume per moved unit. Pallets multiply by
	''' CajaXConjunto (2.5 and 40 give 100), and boxes take the product values as they are. Pieces
	''' use PesoPieza and VolumenPieza when these are non-zero; otherwise they divide by UnidadXCaja
	''' (12 over 24 gives 0.5), or use 0 when UnidadXCaja is not positive.
	''' </summary>
	Private Sub _Producto(ByRef DatosProducto As EProducto)
		Dim Producto As Producto_Class = New Producto_Class
		Producto.IDCompania = DatosProducto.IDCompania
		Producto.IDProducto = DatosProducto.IDProducto
		Producto.SeleccionaProceso()
		If Not Producto.Err Then
			Select Case DatosProducto.IDTipoMovimiento
				Case TipoMovimiento.TarimaCompleta
					DatosProducto.Peso = Producto.Peso * DatosProducto.CajaXConjunto
					DatosProducto.Volumen = Producto.Volumen * DatosProducto.CajaXConjunto
				Case TipoMovimiento.CajaCompleta
					DatosProducto.Peso = Producto.Peso
					DatosProducto.Volumen = Producto.Volumen
				Case TipoMovimiento.Pieza
					If Producto.PesoPieza <> 0 Then
						DatosProducto.Peso = Producto.PesoPieza
					Else
						If DatosProducto.UnidadXCaja > 0 Then
							DatosProducto.Peso = Producto.Peso / DatosProducto.UnidadXCaja
						Else
							DatosProducto.Peso = 0
						End If
					End If
					If Producto.VolumenPieza <> 0 Then
						DatosProducto.Volumen = Producto.VolumenPieza
					Else
						If DatosProducto.UnidadXCaja > 0 Then
							DatosProducto.Volumen = Producto.Volumen / DatosProducto.UnidadXCaja
						Else
							DatosProducto.Volumen = 0
						End If
					End If
			End Select
			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = Producto.Err
			_ErrorStr = Producto.ErrorStr
		End If
		Producto = Nothing
	End Sub

	''' <summary>
	''' Fills CajaXConjunto and UnidadXCaja from the first row of the MaxPresentacion query,
	''' overwriting both even when only one was missing. No rows is an error that stops this line
	''' and the run.
	''' </summary>
	Private Sub _Armado(ByRef DatosProducto As EProducto)
		Dim Armado As Armado_Class = New Armado_Class
		Dim Ds As DataSet
		Dim Dt As DataTable

		Armado.IDCompania = DatosProducto.IDCompania
		Armado.IDProducto = DatosProducto.IDProducto
		Ds = Armado.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
		If Not Armado.Err Then
			Dt = Ds.Tables(0)
			If Dt.Rows.Count > 0 Then
				DatosProducto.CajaXConjunto = Dt.Rows(0)("CajaXConjunto")
				DatosProducto.UnidadXCaja = Dt.Rows(0)("UnidadXCaja")
			Else
				_Err = True
				_ErrorStr = "No existen armados para la compania y producto " & DatosProducto.IDCompania.ToString() & "," & DatosProducto.IDProducto
			End If
		Else
			_Err = Armado.Err
			_ErrorStr = Armado.ErrorStr
		End If
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
		If Not Dt Is Nothing Then
			Dt.Dispose()
			Dt = Nothing
		End If
		Armado = Nothing
	End Sub

	''' <summary>
	''' Runs the packing chain for one task line. The company flag for its movement type decides
	''' whether it is packed at all, and an unknown movement type is not packed. It then fills in
	''' missing pack sizes, computes the unit weight and volume, loads the mixing criteria and
	''' places the line in packages.
	''' </summary>
	Private Sub _RecorreDetalleTareaSurtido(ByVal DatosProducto As EProducto)
		Dim DatosCriterioXEmpacar As ECriterioXEmpacar
		Dim bEmpaca As Boolean

		Select Case DatosProducto.IDTipoMovimiento
			Case TipoMovimiento.TarimaCompleta
				If _DatosConfiguracionCompania.EmpacaConjunto = "SI" Then
					bEmpaca = True
				Else
					bEmpaca = False
				End If
			Case TipoMovimiento.CajaCompleta
				If _DatosConfiguracionCompania.EmpacaCaja = "SI" Then
					bEmpaca = True
				Else
					bEmpaca = False
				End If
			Case TipoMovimiento.Pieza
				If _DatosConfiguracionCompania.EmpacaPieza = "SI" Then
					bEmpaca = True
				Else
					bEmpaca = False
				End If
		End Select

		If bEmpaca Then
			' UnidadXCaja and CajaXConjunto arrive as 0 when the task row held nulls, because
			' Nothing assigned to a numeric field becomes 0.
			If DatosProducto.UnidadXCaja = 0 Or DatosProducto.CajaXConjunto = 0 Then
				_Armado(DatosProducto)
			End If
			If Not Err Then
				_Producto(DatosProducto)
				If Not Err Then
					_CriterioXEmpacar(DatosProducto, DatosCriterioXEmpacar)
					If Not Err Then
						_BuscaGeneraEmpaque(DatosProducto, DatosCriterioXEmpacar)
					End If
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Reads the picking tasks of the current load sequence, filtered by TipoDocumentos:
	''' "Asignados" requests tasks with assigned stock, and any other value requests those without.
	''' Only rows with SeEmpaca set to "SI" are processed, and a result with no rows is not an
	''' error.
	''' </summary>
	Private Sub _ObtieneDetalleTareaSurtido(ByVal TipoDocumentos As String)
		Dim DetalleTareaSurtido As DetalleTareaSurtido_Class = New DetalleTareaSurtido_Class
		Dim Ds As DataSet
		Dim Dt As DataTable
		Dim Dr As DataRow
		Dim I As Integer = 0
		Dim DatosProducto As EProducto

		DetalleTareaSurtido.Comando = _TransaccionDB.cmd
		DetalleTareaSurtido.IDEmbarque = _DetalleEmbarque.IDEmbarque
		DetalleTareaSurtido.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
		DetalleTareaSurtido.SecuenciaCarga = _SecuenciaCarga
		If TipoDocumentos = "Asignados" Then
			DetalleTareaSurtido.AsignaExistencias = "SI"
		Else
			DetalleTareaSurtido.AsignaExistencias = "NO"
		End If
		Ds = DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasParaEmpaque)
		If Not DetalleTareaSurtido.Err Then
			Dt = Ds.Tables(0)
			If Dt.Rows.Count > 0 Then
				For Each Dr In Dt.Rows
					Dr = Dt.Rows(I)
					If CStr(Dr("SeEmpaca")) = "SI" Then
						DatosProducto.Inicializa()
						DatosProducto.IDTarea = Dr("IDTarea")
						DatosProducto.IDBodega = Dr("IDBodega")
						DatosProducto.IDCompania = Dr("IDCompania")
						DatosProducto.IDTipoMovimiento = Dr("IDTipoMovimiento")
						DatosProducto.IDProducto = Dr("IDProducto")
						DatosProducto.Lote = IIf(Dr.IsNull("Lote"), Nothing, Dr("Lote"))
						DatosProducto.IDEstadoCalidad = Dr("IDEstadoCalidad")
						DatosProducto.UnidadXCaja = IIf(Dr.IsNull("UnidadXCaja"), Nothing, Dr("UnidadXCaja"))
						DatosProducto.CajaXConjunto = IIf(Dr.IsNull("CajaXConjunto"), Nothing, Dr("CajaXConjunto"))
						' CantidadRequerida is the quantity that the cubication routines
						' distribute across packages.
						DatosProducto.Cantidad = Dr("CantidadRequerida")
						_RecorreDetalleTareaSurtido(DatosProducto)
					End If
					If _Err Then Exit For
					I += 1
				Next
			Else
				_Err = False
				_ErrorStr = Nothing
			End If
		Else
			_Err = DetalleTareaSurtido.Err
			_ErrorStr = DetalleTareaSurtido.ErrorStr
		End If
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
		If Not Dt Is Nothing Then
			Dt.Dispose()
			Dt = Nothing
		End If
		DetalleTareaSurtido = Nothing
	End Sub

	''' <summary>
	''' Runs the task scan once for each load sequence linked to the shipment detail, keeping the
	''' current sequence in _SecuenciaCarga. A shipment detail with no linked output lines is an
	''' error.
	''' </summary>
	Private Sub _Prepara(ByVal TipoDocumentos As String)
		Dim DetalleSalida As DetalleSalida_Class = New DetalleSalida_Class
		Dim Ds As DataSet
		Dim Dt As DataTable
		Dim Dr As DataRow
		Dim I As Integer = 0
		DetalleSalida.Comando = _TransaccionDB.cmd
		DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
		DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
		Ds = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.SecuenciasDeCargaEmbarque)
		If Not DetalleSalida.Err Then
			Dt = Ds.Tables(0)
			If Dt.Rows.Count > 0 Then
				For Each Dr In Dt.Rows
					Dr = Dt.Rows(I)
					_SecuenciaCarga = Dr("SecuenciaCarga")
					_ObtieneDetalleTareaSurtido(TipoDocumentos)
					If _Err Then Exit For
					I += 1
				Next
			Else
				_Err = True
				_ErrorStr = "El detalle de embarque no esta asociado a ningun detalle de salida"
			End If
		Else
			_Err = DetalleSalida.Err
			_ErrorStr = DetalleSalida.ErrorStr
		End If
		If Not Ds Is Nothing Then
			Ds.Dispose()
			Ds = Nothing
		End If
		If Not Dt Is Nothing Then
			Dt.Dispose()
			Dt = Nothing
		End If
		DetalleSalida = Nothing
	End Sub

	''' <summary>
	''' Loads the package type and turns its capacity into limits. For example, Peso 50 with
	''' Tolerancia 90 gives a PesoTolerancia of 45, and Volumen is scaled the same way.
	''' </summary>
	Private Sub _TipoEmpaque()
		Dim TipoEmpaque As TipoEmpaque_Class = New TipoEmpaque_Class
		TipoEmpaque.IDTipoEmpaque = IDTipoEmpaque
		TipoEmpaque.SeleccionaProceso()
		If Not TipoEmpaque.Err Then
			_DatosTipoEmpaque.IDTipoEmpaque = TipoEmpaque.IDTipoEmpaque
			_DatosTipoEmpaque.Nombre = TipoEmpaque.Nombre
			_DatosTipoEmpaque.PesoTolerancia = TipoEmpaque.Peso * TipoEmpaque.Tolerancia / 100
			_DatosTipoEmpaque.VolumenTolerancia = TipoEmpaque.Volumen * TipoEmpaque.Tolerancia / 100
			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = TipoEmpaque.Err
			_ErrorStr = TipoEmpaque.ErrorStr
		End If
		TipoEmpaque = Nothing
	End Sub

	''' <summary>
	''' Copies the cubication mode and the per-movement packing flags of the shipment's company;
	''' this needs _Embarque to be loaded first.
	''' </summary>
	Private Sub _ConfiguracionCompania()
		Dim ConfiguracionCompania As ConfiguracionCompania_Class = New ConfiguracionCompania_Class
		ConfiguracionCompania.IDCompania = _Embarque.IDCompania
		ConfiguracionCompania.SeleccionaProceso()
		If Not ConfiguracionCompania.Err Then
			_DatosConfiguracionCompania.IDTipoCubicacionEmpaque = ConfiguracionCompania.IDTipoCubicacionEmpaque
			_DatosConfiguracionCompania.EmpacaConjunto = ConfiguracionCompania.EmpacaConjunto
			_DatosConfiguracionCompania.EmpacaCaja = ConfiguracionCompania.EmpacaCaja
			_DatosConfiguracionCompania.EmpacaPieza = ConfiguracionCompania.EmpacaPieza
			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = ConfiguracionCompania.Err
			_ErrorStr = ConfiguracionCompania.ErrorStr
		End If
		ConfiguracionCompania = Nothing
	End Sub

	''' <summary>
	''' IDDetalleEmbarque was already placed on _DetalleEmbarque by the public method through its
	''' property, so only the shipment ID is added before loading.
	''' </summary>
	Private Sub _DatosDetalleEmbarque()
		_DetalleEmbarque.IDEmbarque = IDEmbarque
		_DetalleEmbarque.SeleccionaProceso()
		If Not _DetalleEmbarque.Err Then
			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = _DetalleEmbarque.Err
			_ErrorStr = _DetalleEmbarque.ErrorStr
		End If
	End Sub

	Private Sub _DatosEmbarque()
		_Embarque.IDEmbarque = IDEmbarque
		_Embarque.SeleccionaProceso()
		If Not _Embarque.Err Then
			_Err = False
			_ErrorStr = Nothing
		Else
			_Err = _Embarque.Err
			_ErrorStr = _Embarque.ErrorStr
		End If
	End Sub

	''' <summary>
	''' Gives all four entity objects the caller's transaction command, so every read and write in
	''' the run shares it. It then runs the load steps in order, each using data from the one
	''' before: shipment (company), shipment detail, company settings (cubication mode), package
	''' type (limits), and finally the two document passes.
	''' </summary>
	Private Sub _PreparaEmpaque()
		_Empaque = New Empaque_Class
		_DetalleTareaEmpaque = New DetalleTareaEmpaque_Class

		_Embarque.Comando = _TransaccionDB.cmd
		_DetalleEmbarque.Comando = _TransaccionDB.cmd

		_Empaque.Comando = _TransaccionDB.cmd
		_DetalleTareaEmpaque.Comando = _TransaccionDB.cmd

		_DatosEmbarque()
		If Not Err Then
			_DatosDetalleEmbarque()
			If Not Err Then
				_ConfiguracionCompania()
				If Not Err Then
					_TipoEmpaque()
					If Not _Err Then
						' Stock-assigned documents are placed first, so they get the first space
						' in existing packages.
						_Prepara("Asignados")
						If Not _Err Then
							_Prepara("NoAsignados")
						End If
					End If
				End If
			End If
		End If

		' All four entity references are released whatever the outcome, including the two created
		' at construction.
		_Embarque = Nothing
		_DetalleEmbarque = Nothing
		_Empaque = Nothing
		_DetalleTareaEmpaque = Nothing
	End Sub

	''' <summary>
	''' Counts the shipment detail's package-detail rows and deletes them all only when there is at
	''' least one; zero rows counts as success.
	''' </summary>
	Private Sub _EliminaProgramacion()
		Dim DetalleTareaEmpaque As DetalleTareaEmpaque_Class = New DetalleTareaEmpaque_Class
		Dim TotalRegistros As Double

		DetalleTareaEmpaque.Comando = _TransaccionDB.cmd
		DetalleTareaEmpaque.IDEmbarque = IDEmbarque
		DetalleTareaEmpaque.IDDetalleEmbarque = IDDetalleEmbarque
		TotalRegistros = DetalleTareaEmpaque.CuentaPorCondicion(DetalleTareaEmpaque_Class.OpcionCuenta.CuentaPorEmbarque)
		If Not DetalleTareaEmpaque.Err Then
			If TotalRegistros > 0 Then
				DetalleTareaEmpaque.Elimina(DetalleTareaEmpaque_Class.TipoElimina.TodoEmbarque)
				If Not DetalleTareaEmpaque.Err Then
					_Err = False
					_ErrorStr = Nothing
				Else
					_Err = DetalleTareaEmpaque.Err
					_ErrorStr = DetalleTareaEmpaque.ErrorStr
				End If
			Else
				_Err = False
				_ErrorStr = Nothing
			End If
		Else
			_Err = DetalleTareaEmpaque.Err
			_ErrorStr = DetalleTareaEmpaque.ErrorStr
		End If
		DetalleTareaEmpaque = Nothing
	End Sub
#End Region

#Region "Metodos"
	''' <summary>
	''' Entry point. Every argument check runs, and each failure overwrites _ErrorStr, so only the
	''' last failing check is reported. No commit or rollback happens here; all writes go through
	''' the caller's transaction command, and the result is read from the error fields.
	''' </summary>
	Public Sub PreparaEmpaque(ByVal sIDEmbarque As String, ByVal iIDDetalleEmbarque As String, ByVal iIDTipoEmpaque As Integer, ByRef oTransaccionDB As Object)
		_Err = False
		_ErrorStr = Nothing

		If sIDEmbarque = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDEmbarque"
		End If

		If iIDDetalleEmbarque = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDDetalleEmbarque"
		End If

		' A package type of 0 counts as missing, because Nothing compares as 0 for an Integer.
		If iIDTipoEmpaque = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDTipoEmpaque"
		End If

		If oTransaccionDB Is Nothing Then
			_Err = True
			_ErrorStr = "Falta el valor de TransaccionDB"
		End If

		' Fields are assigned only after every check passes, so a rejected call leaves them as
		' they were.
		If Not _Err Then
			IDEmbarque = sIDEmbarque
			' iIDDetalleEmbarque is a String and is converted to Integer by the property
			' assignment.
			IDDetalleEmbarque = iIDDetalleEmbarque
			IDTipoEmpaque = iIDTipoEmpaque
			TransaccionDB = oTransaccionDB

			_PreparaEmpaque()
		End If
	End Sub

	''' <summary>
	''' Same argument checks as PreparaEmpaque, without a package type; the deletion runs on the
	''' caller's transaction command.
	''' </summary>
	Public Sub EliminaProgramacion(ByVal sIDEmbarque As String, ByVal iIDDetalleEmbarque As String, ByRef oTransaccionDB As Object)
		_Err = False
		_ErrorStr = Nothing

		If sIDEmbarque = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDEmbarque"
		End If

		If iIDDetalleEmbarque = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDDetalleEmbarque"
		End If

		If oTransaccionDB Is Nothing Then
			_Err = True
			_ErrorStr = "Falta el valor de TransaccionDB"
		End If

		If Not _Err Then
			IDEmbarque = sIDEmbarque
			IDDetalleEmbarque = iIDDetalleEmbarque
			TransaccionDB = oTransaccionDB

			_EliminaProgramacion()
		End If
	End Sub
#End Region
End Class
