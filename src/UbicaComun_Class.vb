''' <summary>
''' Shared placement logic for putting one stored set (_Conjunto) into a warehouse location
''' (_Ubicacion). It measures what the location already holds and what pending tasks will bring,
''' checks that the incoming set may be mixed with each set there under the storage-criterion rules,
''' and records the location as free or occupied. Callers must fill _Conjunto, _Ubicacion and
''' _CriterioAlmacenaProducto first, and every helper query reuses _Conjunto.Comando. Each step
''' copies a helper's Err and ErrorStr into the inherited _Err and _ErrorStr, so callers test _Err
''' after every call. _CapacidadUbicacion, which selects sets, pieces or volume as the measure, is
''' reloaded only by _CuentaConjuntoPorUbicacionEnDestino, so that count has to run before the task
''' count and _ComparaConjunto for all three to use the same measure.
''' </summary>
Public Class UbicaComun_Class
    Inherits ErrorGenerica_Class

#Region "Propiedades del Ubicador"

#Region "Datos Base"
    ''' <summary>
    ''' The set being placed. Its Comando is handed to every helper object created here, and
    ''' IDConjunto reads and writes straight through it, so it must be assigned before any accessor
    ''' or procedure is used.
    ''' </summary>
    Protected _Conjunto As Conjunto_Class
    Protected _ConfiguracionIngreso As Configuracion
    Protected _IDBodega As Int64
    Protected _IDCompania As Int64
    Protected _IDTipoIngreso As Int32
    Protected _IDUsuario As String
    Protected _IDTipoTransaccion As Int32
    Protected _IDRol As Int32
    Protected _IDNivelImpresionEtiqueta As Int32
#End Region

#Region "Datos de Ubicacion"
    ''' <summary>
    ''' Public view of the chosen location. _Coordenadas copies these from _Ubicacion, and
    ''' _ComparaConjunto may later reset _IDUbicacion to 0 when the location is over capacity.
    ''' </summary>
    Protected _IDUbicacion As Int64
    Protected _IDEstadoArmado As Integer
    Protected _IDOrigen As String
    Protected _IDNave As Integer
    Protected _IDArea As Integer
    Protected _IDSector As Integer
    Protected _IDPasillo As String
    Protected _IDLado As Integer
    Protected _PosX As Int32
    Protected _PosY As Int32
    Protected _NombreUbicacion As String
#End Region

#Region "Datos de Pallet"
    Protected _IDDocumentoIngreso As String
    Protected _IDDetalleIngreso As String
    Protected _IDContenedor As String
    Protected _Contenedor As Boolean
#End Region

#Region "Control de Transaccion"
    Protected _InicioTransaccion As String
    Protected _FinTransaccion As String

    Protected _TransaccionDB As Object
#End Region

#Region "Bases Internas"
    ''' <summary>
    ''' Mixing rules of the incoming product, one side of every comparison in _RevisaMezclarConjunto
    ''' and _RevisaMezclarConjuntoTarea. It must be loaded before either of them runs.
    ''' </summary>
    Protected _CriterioAlmacenaProducto As Criterio
    ''' <summary>
    ''' Holds range bounds loaded by one of the Rango Asigna methods: initial and final X/Y
    ''' coordinates within a nave, area, sector, pasillo and lado.
    ''' </summary>
    Protected _RangoUbicacion As Rango
    ''' <summary>
    ''' Snapshot of the candidate location. It supplies the warehouse, ID, usage, type, capacity and
    ''' volume used by the count, mix and status methods.
    ''' </summary>
    Protected _Ubicacion As Localidad
    ''' <summary>
    ''' Selects how _ComparaConjunto measures fill. In CONJUNTO each set adds 1 against Capacidad,
    ''' in PIEZA the set's Cantidad against Capacidad, and in VOLUMEN its VolumenContenedor against
    ''' Volumen. It starts as CONJUNTO until the warehouse–company setting replaces it.
    ''' </summary>
    Protected _CapacidadUbicacion As String = "CONJUNTO"
#End Region

#End Region

#Region "Accesores"
    ''' <summary>
    ''' Goes through _Conjunto, so reading or writing it raises a null reference error while
    ''' _Conjunto is Nothing.
    ''' </summary>
    Protected Property IDConjunto() As String
        Get
            Return _Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            _Conjunto.IDConjunto = Value
        End Set
    End Property
    Protected Property IDBodega() As Int64
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Int64)
            _IDBodega = Value
        End Set
    End Property
    Protected Property IDCompania() As Int64
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Int64)
            _IDCompania = Value
        End Set
    End Property
    Protected Property IDTipoIngreso() As Int32
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Value As Int32)
            _IDTipoIngreso = Value
        End Set
    End Property
    Protected Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Protected Property IDRol() As Int32
        Get
            Return _IDRol
        End Get
        Set(ByVal Value As Int32)
            _IDRol = Value
        End Set
    End Property
    Protected Property IDNivelImpresionEtiqueta() As Int32
        Get
            Return _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Int32)
            _IDNivelImpresionEtiqueta = Value
        End Set
    End Property

    Protected Property IDTipoTransaccion() As Int32
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Int32)
            _IDTipoTransaccion = Value
        End Set
    End Property
    Protected Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property
    Protected Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property

    Protected Property IDContenedor() As String
        Get
            Return _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property
    Protected Property Contenedor() As Boolean
        Get
            Return _Contenedor
        End Get
        Set(ByVal Value As Boolean)
            _Contenedor = Value
        End Set
    End Property
    Protected Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property

    Protected Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property
    Protected Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only results, filled by _Coordenadas after a location's status has been written
    ''' successfully.
    ''' </summary>
    Public ReadOnly Property IDUbicacion() As Int64
        Get
            Return _IDUbicacion
        End Get
    End Property
    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property
    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property
    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property
    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property
    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property
    Public ReadOnly Property PosX() As Int32
        Get
            Return _PosX
        End Get
    End Property
    Public ReadOnly Property PosY() As Int32
        Get
            Return _PosY
        End Get
    End Property
    Public ReadOnly Property NombreUbicacion() As String
        Get
            Return _NombreUbicacion
        End Get
    End Property
#End Region

#Region "Procedimientos"

    ''' <summary>
    ''' Copies the _Ubicacion snapshot into the public read-only fields, so callers read the
    ''' location that was just updated.
    ''' </summary>
    Protected Sub _Coordenadas()

        _IDUbicacion = _Ubicacion.IDUbicacion
        _IDNave = _Ubicacion.IDNave
        _IDArea = _Ubicacion.IDArea
        _IDSector = _Ubicacion.IDSector
        _IDPasillo = _Ubicacion.IDPasillo
        _IDLado = _Ubicacion.IDLado
        _PosX = _Ubicacion.PosX
        _PosY = _Ubicacion.PosY
        _NombreUbicacion = _Ubicacion.NombreUbicacion

    End Sub

    ''' <summary>
    ''' Writes a new status for the current location through a fresh Ubicacion_Class that shares the
    ''' set's command. On success it clears the error and refreshes the public coordinates. On
    ''' failure it copies the helper's error and leaves the coordinates unchanged.
    ''' </summary>
    Protected Sub _ModificaEstadoUbicacion(ByVal iIDEstadoUbicacion As Integer)

        ' This local shadows the _Ubicacion field, so the next lines reach the field as
        ' Me._Ubicacion. _Coordenadas, called below, still reads the field.
        Dim _Ubicacion As New Ubicacion_Class

        _Ubicacion.Comando = _Conjunto.Comando
        _Ubicacion.IDBodega = Me._Ubicacion.IDBodega
        _Ubicacion.IDUbicacion = Me._Ubicacion.IDUbicacion
        _Ubicacion.IDEstadoUbicacion = iIDEstadoUbicacion
        ' Only the status is modified, as selected by TipoModificacion.EstadoUbicacion.
        _Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)
        If Not _Ubicacion.Err Then
            _Err = False
            _ErrorStr = Nothing
            Call _Coordenadas()
        Else
            _Err = _Ubicacion.Err
            _ErrorStr = _Ubicacion.ErrorStr
        End If
        _Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' Converts a quantity into whole boxes, rounding up. For an exact fit, 36 units at 12 per box
    ''' gives Fix(3) with remainder 0, so 3 boxes. A successful run leaves _Err as it was and does
    ''' not clear it.
    ''' </summary>
    Protected Function _CuentaCajas(ByVal dCantidad As Double, ByVal dUnidadXCaja As Double) As Integer

        Dim iNumeroCajas As Integer = 0
        Dim dNumeroCajas As Double

        Try
            dNumeroCajas = dCantidad / dUnidadXCaja
            dNumeroCajas = Fix(dNumeroCajas)
            ' The remainder is rounded up, so any fractional remainder adds a box: 24.4 units at
            ' 12 per box gives 3. A zero units-per-box makes the remainder NaN.
            ' The conversion then throws, and the method returns 0 with the error flag set.
            If CInt(Math.Ceiling(dCantidad Mod dUnidadXCaja)) > 0 Then
                dNumeroCajas += 1
            End If
            ' The Double is already whole after Fix and the increment, so the implicit conversion
            ' to Integer keeps it unchanged.
            iNumeroCajas = dNumeroCajas
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString
        End Try

        Return iNumeroCajas

    End Function

    ''' <summary>
    ''' Decides whether the incoming set fits by adding it and the pending-task amount to what the
    ''' location holds, then compares the total with the capacity. In CONJUNTO mode, 3 stored sets,
    ''' 1 pending and capacity 5 give 3+1+1=5, exactly full. Capacity 6 leaves it free, and capacity
    ''' 4 means the set does not fit.
    ''' </summary>
    Protected Sub _ComparaConjunto(ByVal iNumeroConjuntos As Double, ByVal iNumeroConjuntosTarea As Double)

        Dim dCapacidad As Double = 0R

        ' Any value other than the three cases leaves both the total and dCapacidad untouched, so
        ' the total is then compared with 0.
        Select Case _CapacidadUbicacion
            Case "CONJUNTO"
                iNumeroConjuntos += iNumeroConjuntosTarea + 1R
                dCapacidad = _Ubicacion.Capacidad
            Case "PIEZA"
                ' With 40 pieces stored, no pending amount and a set of 20, the total is 60 and is
                ' compared with Capacidad.
                iNumeroConjuntos += iNumeroConjuntosTarea + _Conjunto.Cantidad
                dCapacidad = _Ubicacion.Capacidad
            Case "VOLUMEN"
                iNumeroConjuntos += iNumeroConjuntosTarea + _Conjunto.VolumenContenedor
                dCapacidad = _Ubicacion.Volumen
        End Select

        ' Exactly full: the location is marked occupied but kept as the chosen location.
        If iNumeroConjuntos = dCapacidad Then
            Call _ModificaEstadoUbicacion(UbicaComun_Class.EstadoUbicacion.Ocupado)
            If Not _Err Then
                _IDUbicacion = _Ubicacion.IDUbicacion
            End If
        ElseIf iNumeroConjuntos < dCapacidad Then
            ' Still room after this set: the location stays free and is kept.
            Call _ModificaEstadoUbicacion(UbicaComun_Class.EstadoUbicacion.Libre)
            If Not _Err Then
                _IDUbicacion = _Ubicacion.IDUbicacion
            End If
        Else
            ' Over capacity: the location is marked occupied and _IDUbicacion is set to 0 so the
            ' caller sees the set does not fit here. _Coordenadas has already run, so the other
            ' public fields still describe this location.
            Call _ModificaEstadoUbicacion(UbicaComun_Class.EstadoUbicacion.Ocupado)
            If Not _Err Then
                _IDUbicacion = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Every _Mezclar function allows mixing when both the incoming rule and the destination rule
    ''' are exactly "SI". Otherwise the two compared values must be equal. With rules "SI" and "NO"
    ''' and container types 2 and 3 this returns False, and with types 2 and 2 it returns True.
    ''' </summary>
    Protected Function _MezclarTipoContenedor(ByVal MezclarTipoContenedor As String, ByVal MezclarTipoContenedorEnDestino As String, ByVal iTipoContenedor As Integer, ByVal iTipoContenedorEnDestino As Integer) As Boolean
        If MezclarTipoContenedor = "SI" And MezclarTipoContenedorEnDestino = "SI" Then
            Return True
        ElseIf iTipoContenedor = iTipoContenedorEnDestino Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Quality states are compared as strings, so they must match exactly whenever either side
    ''' forbids mixing.
    ''' </summary>
    Protected Function _MezclarEstadoCalidad(ByVal MezclarEstadoCalidad As String, ByVal MezclarEstadoCalidadEnDestino As String, ByVal sEstadoCalidad As String, ByVal sEstadoCalidadEnDestino As String) As Boolean
        If MezclarEstadoCalidad = "SI" And MezclarEstadoCalidadEnDestino = "SI" Then
            Return True
        ElseIf sEstadoCalidad = sEstadoCalidadEnDestino Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Dates are compared as whole Date values, so two dates on the same day with different time
    ''' parts do not match.
    ''' </summary>
    Protected Function _MezclarCaducidad(ByVal MezclarCaducidad As String, ByVal MezclarCaducidadEnDestino As String, ByVal dFechaCaducidad As Date, ByVal dFechaCaducidadEnDestino As Date) As Boolean
        If MezclarCaducidad = "SI" And MezclarCaducidadEnDestino = "SI" Then
            Return True
        ElseIf dFechaCaducidad = dFechaCaducidadEnDestino Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Without "SI" on both sides, both boxes per set and units per box must match. For example, 10
    ''' boxes of 12 against 10 boxes of 6 is refused.
    ''' </summary>
    Protected Function _MezclarArmado(ByVal MezclarArmado As String, ByVal MezclarArmadoEnDestino As String, ByVal iCajaXConjunto As Integer, ByVal iCajaXConjuntoEnDestino As Integer, ByVal dUnidadXCaja As Double, ByVal dUnidadXCajaEnDestino As Double) As Boolean
        If MezclarArmado = "SI" And MezclarArmadoEnDestino = "SI" Then
            Return True
        ElseIf iCajaXConjunto = iCajaXConjuntoEnDestino And dUnidadXCaja = dUnidadXCajaEnDestino Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Compares the internal lot strings when either side forbids mixing lots.
    ''' </summary>
    Protected Function _MezclarLote(ByVal MezclarLote As String, ByVal MezclarLoteEnDestino As String, ByVal sLoteInterno As String, ByVal sLoteInternoEnDestino As String) As Boolean
        If MezclarLote = "SI" And MezclarLoteEnDestino = "SI" Then
            Return True
        ElseIf sLoteInterno = sLoteInternoEnDestino Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Compares product IDs when either side forbids mixing products.
    ''' </summary>
    Protected Function _MezclarProducto(ByVal MezclarProducto As String, ByVal MezclarProductoEnDestino As String, ByVal sIDProducto As String, ByVal sIDProductoEnDestino As String) As Boolean
        If MezclarProducto = "SI" And MezclarProductoEnDestino = "SI" Then
            Return True
        ElseIf sIDProducto = sIDProductoEnDestino Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the storage criterion for the given warehouse, company, usage, location type and
    ''' product into the caller's object. It then mirrors that object's error state into _Err and
    ''' _ErrorStr, so callers only need to test _Err.
    ''' </summary>
    Protected Sub _DatosCriterioAlmacenajeEnDestino(ByRef CriterioAlmacenaje As CriterioAlmacenaje_Class, ByVal iIDBodega As Integer, ByVal iIDCompania As Integer, ByVal iIDUsoUbicacion As Integer, ByVal iIDTipoUbicacion As Integer, ByVal iIDProducto As String)

        CriterioAlmacenaje.IDBodega = iIDBodega
        CriterioAlmacenaje.IDCompania = iIDCompania
        CriterioAlmacenaje.IDUsoUbicacion = iIDUsoUbicacion
        CriterioAlmacenaje.IDTipoUbicacion = iIDTipoUbicacion
        CriterioAlmacenaje.IDProducto = iIDProducto
        CriterioAlmacenaje.SeleccionaProceso()
        If Not CriterioAlmacenaje.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = CriterioAlmacenaje.Err
            _ErrorStr = CriterioAlmacenaje.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Checks one set that a pending task is bringing to the location against the incoming set. The
    ''' order is product, lot, armado, caducidad, quality state, then container type. The first
    ''' refusal stops the chain and leaves a message naming that property.
    ''' </summary>
    Protected Function _RevisaMezclarConjuntoTarea(ByVal ConjuntoTareaEnDestino As Conjunto_Class) As Boolean

        Dim CriterioAlmacenaje As New CriterioAlmacenaje_Class
        Dim bRespuesta As Boolean

        ' Destination rules use the location's usage and type but the destination set's warehouse,
        ' company and product, so each set already bound for the location brings the rules of its
        ' own product.
        Call _DatosCriterioAlmacenajeEnDestino(CriterioAlmacenaje, ConjuntoTareaEnDestino.IDBodega, ConjuntoTareaEnDestino.IDCompania, _Ubicacion.IDUsoUbicacion, _Ubicacion.IDTipoUbicacion, ConjuntoTareaEnDestino.IDProducto)
        If Not _Err Then
            bRespuesta = _MezclarProducto(_CriterioAlmacenaProducto.MezclarProducto, CriterioAlmacenaje.MezclarProducto, _Conjunto.IDProducto, ConjuntoTareaEnDestino.IDProducto)
            ' From here on a refusal sets only _ErrorStr. _Err stays False after the successful
            ' lookup, so only the Boolean result tells a refusal apart from success.
            If bRespuesta Then
                bRespuesta = _MezclarLote(_CriterioAlmacenaProducto.MezclarLote, CriterioAlmacenaje.MezclarLote, _Conjunto.LoteInterno, ConjuntoTareaEnDestino.LoteInterno)
                If bRespuesta Then
                    bRespuesta = _MezclarArmado(_CriterioAlmacenaProducto.MezclarArmado, CriterioAlmacenaje.MezclarArmado, _Conjunto.CajaXConjunto, ConjuntoTareaEnDestino.CajaXConjunto, _Conjunto.UnidadXCaja, ConjuntoTareaEnDestino.UnidadXCaja)
                    If bRespuesta Then
                        bRespuesta = _MezclarCaducidad(_CriterioAlmacenaProducto.MezclarCaducidad, CriterioAlmacenaje.MezclarCaducidad, _Conjunto.FechaCaducidad, ConjuntoTareaEnDestino.FechaCaducidad)
                        If bRespuesta Then
                            bRespuesta = _MezclarEstadoCalidad(_CriterioAlmacenaProducto.MezclarEstadoCalidad, CriterioAlmacenaje.MezclarEstadoCalidad, _Conjunto.IDEstadoCalidad, ConjuntoTareaEnDestino.IDEstadoCalidad)
                            If bRespuesta Then
                                bRespuesta = _MezclarTipoContenedor(_CriterioAlmacenaProducto.MezclarTipoContenedor, CriterioAlmacenaje.MezclarTipoContenedor, _Conjunto.IDTipoContenedor, ConjuntoTareaEnDestino.IDTipoContenedor)
                                If bRespuesta Then
                                    _Err = False
                                    _ErrorStr = Nothing
                                Else
                                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar tipos de contenedor)"
                                End If
                            Else
                                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad)"
                            End If
                        Else
                            _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar caducidades)"
                        End If
                    Else
                        _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar armados)"
                    End If
                Else
                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes)"
                End If
            Else
                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos)"
            End If
        Else
            ' The criterion lookup failed, and _Err and _ErrorStr already hold its error.
            bRespuesta = False
        End If

        CriterioAlmacenaje = Nothing
        Return bRespuesta

    End Function

    ''' <summary>
    ''' Runs the same check chain as _RevisaMezclarConjuntoTarea, applied to a set already stored in
    ''' the location. The two chains must stay alike so that stored and pending sets are judged the
    ''' same way.
    ''' </summary>
    Protected Function _RevisaMezclarConjunto(ByVal ConjuntoEnDestino As Conjunto_Class) As Boolean

        Dim CriterioAlmacenaje As New CriterioAlmacenaje_Class
        Dim bRespuesta As Boolean

        Call _DatosCriterioAlmacenajeEnDestino(CriterioAlmacenaje, ConjuntoEnDestino.IDBodega, ConjuntoEnDestino.IDCompania, _Ubicacion.IDUsoUbicacion, _Ubicacion.IDTipoUbicacion, ConjuntoEnDestino.IDProducto)
        If Not _Err Then

            bRespuesta = _MezclarProducto(_CriterioAlmacenaProducto.MezclarProducto, CriterioAlmacenaje.MezclarProducto, _Conjunto.IDProducto, ConjuntoEnDestino.IDProducto)
            If bRespuesta Then
                bRespuesta = _MezclarLote(_CriterioAlmacenaProducto.MezclarLote, CriterioAlmacenaje.MezclarLote, _Conjunto.LoteInterno, ConjuntoEnDestino.LoteInterno)
                If bRespuesta Then
                    bRespuesta = _MezclarArmado(_CriterioAlmacenaProducto.MezclarArmado, CriterioAlmacenaje.MezclarArmado, _Conjunto.CajaXConjunto, ConjuntoEnDestino.CajaXConjunto, _Conjunto.UnidadXCaja, ConjuntoEnDestino.UnidadXCaja)
                    If bRespuesta Then
                        bRespuesta = _MezclarCaducidad(_CriterioAlmacenaProducto.MezclarCaducidad, CriterioAlmacenaje.MezclarCaducidad, _Conjunto.FechaCaducidad, ConjuntoEnDestino.FechaCaducidad)
                        If bRespuesta Then
                            bRespuesta = _MezclarEstadoCalidad(_CriterioAlmacenaProducto.MezclarEstadoCalidad, CriterioAlmacenaje.MezclarEstadoCalidad, _Conjunto.IDEstadoCalidad, ConjuntoEnDestino.IDEstadoCalidad)
                            If bRespuesta Then
                                bRespuesta = _MezclarTipoContenedor(_CriterioAlmacenaProducto.MezclarTipoContenedor, CriterioAlmacenaje.MezclarTipoContenedor, _Conjunto.IDTipoContenedor, ConjuntoEnDestino.IDTipoContenedor)
                                If bRespuesta Then
                                    _Err = False
                                    _ErrorStr = Nothing
                                Else
                                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar tipos de contenedor)"
                                End If
                            Else
                                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad)"
                            End If
                        Else
                            _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar caducidades)"
                        End If
                    Else
                        _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar armados)"
                    End If
                Else
                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes)"
                End If
            Else
                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos)"
            End If
        Else
            bRespuesta = False
        End If

        CriterioAlmacenaje = Nothing
        Return bRespuesta

    End Function

    ''' <summary>
    ''' Returns True when the incoming set may be mixed with every set that PorConfirmarUbicacion or
    ''' Traspaso tasks are bringing to the location. An empty result also returns True. A query or
    ''' load error returns False with _Err set.
    ''' </summary>
    Protected Function _MezclaConjuntoTareaEnDestino() As Boolean

        Dim ConjuntoTareaEnDestino As New ConjuntoTarea_Class
        Dim ConjuntoEnDestino As New Conjunto_Class
        Dim dsMezcla As DataSet
        Dim dtMezcla As DataTable
        Dim iFila As Integer = 0
        Dim MezclarConjunto As Boolean = False

        ConjuntoTareaEnDestino.Comando = _Conjunto.Comando
        ConjuntoTareaEnDestino.IDBodega = _Ubicacion.IDBodega
        ConjuntoTareaEnDestino.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ' Concatenating the enum members yields their numbers, so the list sent is "3,6".
        ConjuntoTareaEnDestino.ListaTipoTarea = UbicaComun_Class.TipoTarea.PorConfirmarUbicacion & "," & UbicaComun_Class.TipoTarea.Traspaso
        dsMezcla = ConjuntoTareaEnDestino.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacion)
        If Not ConjuntoTareaEnDestino.Err Then
            dtMezcla = dsMezcla.Tables(0)
            If dtMezcla.Rows.Count > 0 Then
                ' Rows are read through iFila rather than _Actual. iFila advances only after a row
                ' passes, and the loop exits on the first failure, so it always points at the
                ' current row.
                For Each _Actual As DataRow In dtMezcla.Rows
                    ConjuntoTareaEnDestino.IDConjunto = dtMezcla.Rows(iFila).Item("IDConjunto")
                    ' Clears what the previous row loaded before the next set is fetched by its
                    ' key.
                    ConjuntoEnDestino.Reinicia()
                    ConjuntoEnDestino.Comando = _Conjunto.Comando
                    ConjuntoEnDestino.IDConjunto = ConjuntoTareaEnDestino.IDConjunto
                    ConjuntoEnDestino.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If Not ConjuntoEnDestino.Err Then
                        MezclarConjunto = _RevisaMezclarConjuntoTarea(ConjuntoEnDestino)
                        ' Stops at the first lookup error or refusal, and both leave
                        ' MezclarConjunto False.
                        If _Err Or MezclarConjunto = False Then
                            Exit For
                        Else
                            iFila += 1
                        End If
                    Else
                        _Err = ConjuntoEnDestino.Err
                        _ErrorStr = ConjuntoEnDestino.ErrorStr
                        Exit For
                    End If
                Next
            Else
                MezclarConjunto = True
            End If
        Else
            _Err = ConjuntoTareaEnDestino.Err
            _ErrorStr = ConjuntoTareaEnDestino.ErrorStr
        End If

        ConjuntoTareaEnDestino = Nothing
        ConjuntoEnDestino = Nothing
        If Not dsMezcla Is Nothing Then
            dsMezcla.Dispose()
            dsMezcla = Nothing
        End If
        ' The table is assigned only when the query succeeds, hence the Nothing check before
        ' disposing it.
        If Not dtMezcla Is Nothing Then
            dtMezcla.Dispose()
            dtMezcla = Nothing
        End If

        Return MezclarConjunto

    End Function

    ''' <summary>
    ''' Runs the same pass as _MezclaConjuntoTareaEnDestino over the sets already stored at the
    ''' location, found with SeleccionaBuscaGeneral(False). An empty location returns True, and a
    ''' query error returns False with _Err set.
    ''' </summary>
    Protected Function _MezclaConjuntoEnDestino() As Boolean

        Dim ConjuntoEnDestino As New Conjunto_Class
        Dim dsMezcla As DataSet
        Dim dtMezcla As DataTable
        Dim iFila As Integer = 0
        Dim MezclarConjunto As Boolean = False

        ConjuntoEnDestino.Comando = _Conjunto.Comando
        ConjuntoEnDestino.IDBodega = _Ubicacion.IDBodega
        ConjuntoEnDestino.IDUbicacion = _Ubicacion.IDUbicacion
        dsMezcla = ConjuntoEnDestino.SeleccionaBuscaGeneral(False)
        If Not ConjuntoEnDestino.Err Then
            dtMezcla = dsMezcla.Tables(0)
            If dtMezcla.Rows.Count > 0 Then
                For Each _Actual As DataRow In dtMezcla.Rows
                    ' The compared fields are copied straight from each row instead of reloading
                    ' the set, so the query result must carry all nine columns named here.
                    ' IDBodega, used above as a filter, is overwritten by each row.
                    ConjuntoEnDestino.IDBodega = dtMezcla.Rows(iFila).Item("IDBodega")
                    ConjuntoEnDestino.IDCompania = dtMezcla.Rows(iFila).Item("IDCompania")
                    ConjuntoEnDestino.IDProducto = dtMezcla.Rows(iFila).Item("IDProducto")
                    ConjuntoEnDestino.LoteInterno = dtMezcla.Rows(iFila).Item("LoteInterno")
                    ConjuntoEnDestino.CajaXConjunto = dtMezcla.Rows(iFila).Item("CajaXConjunto")
                    ConjuntoEnDestino.UnidadXCaja = dtMezcla.Rows(iFila).Item("UnidadXCaja")
                    ConjuntoEnDestino.FechaCaducidad = dtMezcla.Rows(iFila).Item("FechaCaducidad")
                    ConjuntoEnDestino.IDEstadoCalidad = dtMezcla.Rows(iFila).Item("IDEstadoCalidad")
                    ConjuntoEnDestino.IDTipoContenedor = dtMezcla.Rows(iFila).Item("IDTipoContenedor")
                    MezclarConjunto = _RevisaMezclarConjunto(ConjuntoEnDestino)
                    If _Err Or MezclarConjunto = False Then
                        Exit For
                    Else
                        iFila += 1
                    End If
                Next
            Else
                MezclarConjunto = True
            End If
        Else
            _Err = ConjuntoEnDestino.Err
            _ErrorStr = ConjuntoEnDestino.ErrorStr
        End If

        If Not dsMezcla Is Nothing Then
            dsMezcla.Dispose()
            dsMezcla = Nothing
        End If
        If Not dtMezcla Is Nothing Then
            dtMezcla.Dispose()
            dtMezcla = Nothing
        End If
        ConjuntoEnDestino = Nothing

        Return MezclarConjunto

    End Function

    ''' <summary>
    ''' Counts pending PorConfirmarUbicacion and Traspaso tasks bound for the location with the same
    ''' company and product as the incoming set. It returns 0 when the count fails.
    ''' </summary>
    Protected Function _CuentaConjuntoTareaPorUbicacionProductoEnDestino() As Integer

        Dim iConjuntoTarea As Integer
        Dim ConjuntoTareaEnDestino As New ConjuntoTarea_Class
        Dim lConjuntoTarea As Long = 0

        ConjuntoTareaEnDestino.Comando = _Conjunto.Comando
        ConjuntoTareaEnDestino.IDBodega = _Ubicacion.IDBodega
        ConjuntoTareaEnDestino.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ConjuntoTareaEnDestino.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        ConjuntoTareaEnDestino.IDCompania = _Conjunto.IDCompania
        ConjuntoTareaEnDestino.IDProducto = _Conjunto.IDProducto
        lConjuntoTarea = ConjuntoTareaEnDestino.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionProductoTipoTarea)
        If Not ConjuntoTareaEnDestino.Err Then
            ' The Long count is narrowed to Integer here.
            iConjuntoTarea = lConjuntoTarea
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTareaEnDestino.Err
            _ErrorStr = ConjuntoTareaEnDestino.ErrorStr
        End If

        ConjuntoTareaEnDestino = Nothing
        Return iConjuntoTarea

    End Function

    ''' <summary>
    ''' Counts pending tasks bound for the location for any product. In CONJUNTO mode it adds the
    ''' plain count and the container count. In PIEZA and VOLUMEN it returns 0 without querying and
    ''' leaves _Err as it was.
    ''' </summary>
    Protected Function _CuentaConjuntoTareaPorUbicacionEnDestino() As Integer

        Dim iConjuntoTarea As Integer
        Dim ConjuntoTareaEnDestino As New ConjuntoTarea_Class
        Dim lConjuntoTarea1 As Long = 0
        Dim lConjuntoTarea2 As Long = 0

        ConjuntoTareaEnDestino.Comando = _Conjunto.Comando
        ConjuntoTareaEnDestino.IDBodega = _Ubicacion.IDBodega
        ConjuntoTareaEnDestino.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ConjuntoTareaEnDestino.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        ' Depends on _CapacidadUbicacion having been refreshed by
        ' _CuentaConjuntoPorUbicacionEnDestino, because before that it still holds the default
        ' "CONJUNTO".
        Select Case _CapacidadUbicacion
            Case "CONJUNTO"
                lConjuntoTarea1 = ConjuntoTareaEnDestino.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTarea)
                If Not ConjuntoTareaEnDestino.Err Then
                    lConjuntoTarea2 = ConjuntoTareaEnDestino.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTareaContenedor)
                    If Not ConjuntoTareaEnDestino.Err Then
                        iConjuntoTarea = lConjuntoTarea1 + lConjuntoTarea2
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = ConjuntoTareaEnDestino.Err
                        _ErrorStr = ConjuntoTareaEnDestino.ErrorStr
                    End If
                Else
                    _Err = ConjuntoTareaEnDestino.Err
                    _ErrorStr = ConjuntoTareaEnDestino.ErrorStr
                End If
            Case "PIEZA"
                iConjuntoTarea = 0
            Case "VOLUMEN"
                iConjuntoTarea = 0
        End Select

        ConjuntoTareaEnDestino = Nothing
        Return iConjuntoTarea

    End Function

    ''' <summary>
    ''' Counts pallets stored at the location for the incoming set's company and product, and
    ''' returns 0 on failure.
    ''' </summary>
    Protected Function _CuentaConjuntoPorUbicacionProductoEnDestino() As Integer

        Dim iConjunto As Integer
        Dim ConjuntoEnDestino As New Conjunto_Class
        Dim lConjunto As Long = 0

        ConjuntoEnDestino.Comando = _Conjunto.Comando
        ConjuntoEnDestino.IDBodega = _Ubicacion.IDBodega
        ConjuntoEnDestino.IDUbicacion = _Ubicacion.IDUbicacion
        ConjuntoEnDestino.IDCompania = _Conjunto.IDCompania
        ConjuntoEnDestino.IDProducto = _Conjunto.IDProducto
        lConjunto = ConjuntoEnDestino.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not ConjuntoEnDestino.Err Then
            iConjunto = lConjunto
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoEnDestino.Err
            _ErrorStr = ConjuntoEnDestino.ErrorStr
        End If

        ConjuntoEnDestino = Nothing
        Return iConjunto

    End Function

    ''' <summary>
    ''' Reads the warehouse–company configuration to set the capacity mode, then measures what the
    ''' location holds in that unit. CONJUNTO gives the sum of the plain and container pallet
    ''' counts, PIEZA the real quantity, and VOLUMEN the real volume. It returns a Double because
    ''' the last two can be fractional. If the configuration fails, the mode is kept and 0 is
    ''' returned.
    ''' </summary>
    Protected Function _CuentaConjuntoPorUbicacionEnDestino() As Double

        Dim dConjunto As Double
        Dim ConjuntoEnDestino As New Conjunto_Class
        Dim ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        Dim lConjunto1 As Long = 0
        Dim lConjunto2 As Long = 0

        ConfiguracionBodegaCompania.IDBodega = _Conjunto.IDBodega
        ConfiguracionBodegaCompania.IDCompania = _Conjunto.IDCompania
        ConfiguracionBodegaCompania.SeleccionaProceso()
        If Not ConfiguracionBodegaCompania.Err Then
            ' This is the only place the capacity mode is reloaded. The later task count and
            ' _ComparaConjunto depend on it.
            _CapacidadUbicacion = ConfiguracionBodegaCompania.CapacidadUbicacion
            ConjuntoEnDestino.Comando = _Conjunto.Comando
            ' Filters by the set's warehouse, while the other counts use the location's warehouse.
            ConjuntoEnDestino.IDBodega = _Conjunto.IDBodega
            ConjuntoEnDestino.IDUbicacion = _Ubicacion.IDUbicacion
            Select Case _CapacidadUbicacion
                Case "CONJUNTO"
                    lConjunto1 = ConjuntoEnDestino.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not ConjuntoEnDestino.Err Then
                        lConjunto2 = ConjuntoEnDestino.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
                        If Not ConjuntoEnDestino.Err Then
                            dConjunto = lConjunto1 + lConjunto2
                            _Err = False
                            _ErrorStr = Nothing
                        Else
                            _Err = ConjuntoEnDestino.Err
                            _ErrorStr = ConjuntoEnDestino.ErrorStr
                        End If
                    Else
                        _Err = ConjuntoEnDestino.Err
                        _ErrorStr = ConjuntoEnDestino.ErrorStr
                    End If
                Case "PIEZA"
                    dConjunto = ConjuntoEnDestino.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicCantidadReal, Conjunto_Class.TipoCuenta.CuentaPallet)
                    ' The helper's error state is copied as-is, so a successful count here also
                    ' clears any earlier error.
                    _Err = ConjuntoEnDestino.Err
                    _ErrorStr = ConjuntoEnDestino.ErrorStr
                Case "VOLUMEN"
                    dConjunto = ConjuntoEnDestino.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CadenaCuentaXUbicVolumenReal, Conjunto_Class.TipoCuenta.CuentaPallet)
                    _Err = ConjuntoEnDestino.Err
                    _ErrorStr = ConjuntoEnDestino.ErrorStr
            End Select
        Else
            _Err = ConfiguracionBodegaCompania.Err
            _ErrorStr = ConfiguracionBodegaCompania.ErrorStr
        End If

        ConfiguracionBodegaCompania = Nothing
        ConjuntoEnDestino = Nothing
        Return dConjunto

    End Function

    ''' <summary>
    ''' Returns, through the ByRef parameters, the quantity and units per box of the set on the
    ''' first pending task bound for the location with the same company and product. With no such
    ''' task both become 0. On an error both are left as the caller passed them.
    ''' </summary>
    Protected Sub _CantidadUnidadXCajaConjuntoTareaEnDestino(ByRef dCantidad As Double, ByRef dUnidadXCaja As Double)

        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim Conjunto As New Conjunto_Class
        Dim dsConjuntoTarea As DataSet
        Dim dtConjuntoTarea As DataTable

        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDBodega = _Ubicacion.IDBodega
        ConjuntoTarea.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        ConjuntoTarea.IDCompania = _Conjunto.IDCompania
        ConjuntoTarea.IDProducto = _Conjunto.IDProducto
        dsConjuntoTarea = ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacionProducto)
        If Not ConjuntoTarea.Err Then
            dtConjuntoTarea = dsConjuntoTarea.Tables(0)
            If dtConjuntoTarea.Rows.Count > 0 Then
                ' Only the first task row is used, and any others are ignored.
                ConjuntoTarea.IDConjunto = dtConjuntoTarea.Rows(0).Item("IDConjunto")
                Conjunto.Comando = _Conjunto.Comando
                Conjunto.IDConjunto = ConjuntoTarea.IDConjunto
                Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If Not Conjunto.Err Then
                    dCantidad = Conjunto.Cantidad
                    dUnidadXCaja = Conjunto.UnidadXCaja
                Else
                    _Err = Conjunto.Err
                    _ErrorStr = Conjunto.ErrorStr
                End If
            Else
                dCantidad = 0
                dUnidadXCaja = 0
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

        If Not dsConjuntoTarea Is Nothing Then
            dsConjuntoTarea.Dispose()
            dsConjuntoTarea = Nothing
        End If
        If Not dtConjuntoTarea Is Nothing Then
            dtConjuntoTarea.Dispose()
            dtConjuntoTarea = Nothing
        End If
        ConjuntoTarea = Nothing
        Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Returns, through the ByRef parameters, the quantity and units per box from the first stored
    ''' set at the location with the same company and product. With no match both become 0. On a
    ''' query error they are left as passed and _Err is set.
    ''' </summary>
    Protected Sub _CantidadUnidadXCajaConjuntoEnDestino(ByRef dCantidad As Double, ByRef dUnidadXCaja As Double)

        Dim ConjuntoEnDestino As New Conjunto_Class
        Dim dsConjunto As DataSet
        Dim dtConjunto As DataTable

        ConjuntoEnDestino.Comando = _Conjunto.Comando
        ConjuntoEnDestino.IDBodega = _Ubicacion.IDBodega
        ConjuntoEnDestino.IDUbicacion = _Ubicacion.IDUbicacion
        ConjuntoEnDestino.IDCompania = _Conjunto.IDCompania
        ConjuntoEnDestino.IDProducto = _Conjunto.IDProducto
        dsConjunto = ConjuntoEnDestino.SeleccionaBuscaGeneral(False)
        If Not ConjuntoEnDestino.Err Then
            dtConjunto = dsConjunto.Tables(0)
            If dtConjunto.Rows.Count > 0 Then
                ' Only the first matching row feeds the outputs.
                ConjuntoEnDestino.Cantidad = dtConjunto.Rows(0).Item("Cantidad")
                ConjuntoEnDestino.UnidadXCaja = dtConjunto.Rows(0).Item("UnidadXCaja")
                dCantidad = ConjuntoEnDestino.Cantidad
                dUnidadXCaja = ConjuntoEnDestino.UnidadXCaja
            Else
                dCantidad = 0
                dUnidadXCaja = 0
            End If
        Else
            _Err = ConjuntoEnDestino.Err
            _ErrorStr = ConjuntoEnDestino.ErrorStr
        End If

        If Not dsConjunto Is Nothing Then
            dsConjunto.Dispose()
            dsConjunto = Nothing
        End If
        If Not dtConjunto Is Nothing Then
            dtConjunto.Dispose()
            dtConjunto = Nothing
        End If
        ConjuntoEnDestino = Nothing

    End Sub

    ''' <summary>
    ''' Fills the ByRef array with one Criterio per storage-criterion row that matches the set's
    ''' warehouse, company and product and the given usage, one row per location type. No rows sets
    ''' an error naming the product and usage. On a query error the array is left as it was.
    ''' </summary>
    Protected Sub _DatosCriterioAlmacenaje(ByVal iIDUsoUbicacion As Integer, ByRef ArregloCriterioAlmacenaje As Criterio())

        Dim CriterioAlmacenaje As New CriterioAlmacenaje_Class
        Dim dsCriterioAlmacenaje As DataSet
        Dim dtCriterioAlmacenaje As DataTable
        Dim iFila As Integer = 0

        CriterioAlmacenaje.IDBodega = _Conjunto.IDBodega
        CriterioAlmacenaje.IDCompania = _Conjunto.IDCompania
        CriterioAlmacenaje.IDUsoUbicacion = iIDUsoUbicacion
        CriterioAlmacenaje.IDProducto = _Conjunto.IDProducto
        dsCriterioAlmacenaje = CriterioAlmacenaje.SeleccionaBuscaGeneral()
        If Not CriterioAlmacenaje.Err Then
            dtCriterioAlmacenaje = dsCriterioAlmacenaje.Tables(0)
            If dtCriterioAlmacenaje.Rows.Count > 0 Then
                ' The array is cut back to one element first so entries from an earlier call do
                ' not survive. ReDim Preserve then grows it by one slot per row, so 3 rows end
                ' with indices 0 to 2.
                ReDim ArregloCriterioAlmacenaje(0)
                For Each _Actual As DataRow In dtCriterioAlmacenaje.Rows
                    ' CriterioAlmacenaje is reused as a scratch object. Each row overwrites its
                    ' fields, and AsignaDeClase copies them into the array slot.
                    CriterioAlmacenaje.IDTipoUbicacion = dtCriterioAlmacenaje.Rows(iFila).Item("IDTipoUbicacion")
                    CriterioAlmacenaje.MezclarProducto = dtCriterioAlmacenaje.Rows(iFila).Item("MezclarProducto")
                    CriterioAlmacenaje.MezclarLote = dtCriterioAlmacenaje.Rows(iFila).Item("MezclarLote")
                    CriterioAlmacenaje.MezclarArmado = dtCriterioAlmacenaje.Rows(iFila).Item("MezclarArmado")
                    CriterioAlmacenaje.MezclarCaducidad = dtCriterioAlmacenaje.Rows(iFila).Item("MezclarCaducidad")
                    CriterioAlmacenaje.MezclarEstadoCalidad = dtCriterioAlmacenaje.Rows(iFila).Item("MezclarEstadoCalidad")
                    CriterioAlmacenaje.MezclarTipoContenedor = dtCriterioAlmacenaje.Rows(iFila).Item("MezclarTipoContenedor")
                    ReDim Preserve ArregloCriterioAlmacenaje(iFila)
                    ' Criterio is a structure, so calling methods on the array element changes
                    ' that slot in place.
                    Call ArregloCriterioAlmacenaje(iFila).Reinicia()
                    Call ArregloCriterioAlmacenaje(iFila).AsignaDeClase(CriterioAlmacenaje)
                    iFila += 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CriterioAlmacenaje para el IDProducto " & CriterioAlmacenaje.IDProducto & " IDUsoUbicacion " & CriterioAlmacenaje.IDUsoUbicacion
            End If
        Else
            _Err = CriterioAlmacenaje.Err
            _ErrorStr = CriterioAlmacenaje.ErrorStr
        End If

        If Not dsCriterioAlmacenaje Is Nothing Then
            dsCriterioAlmacenaje.Dispose()
            dsCriterioAlmacenaje = Nothing
        End If
        If Not dtCriterioAlmacenaje Is Nothing Then
            dtCriterioAlmacenaje.Dispose()
            dtCriterioAlmacenaje = Nothing
        End If
        CriterioAlmacenaje = Nothing

    End Sub

#End Region

#Region "Estructuras"
    ''' <summary>
    ''' A copy of one storage-criterion row: the location type plus the six "SI"/other mixing rules
    ''' compared by the _Mezclar functions.
    ''' </summary>
    Protected Structure Criterio

        Public IDTipoUbicacion As Integer
        Public MezclarProducto As String
        Public MezclarLote As String
        Public MezclarArmado As String
        Public MezclarCaducidad As String
        Public MezclarEstadoCalidad As String
        Public MezclarTipoContenedor As String

        ''' <summary>
        ''' Assigning Nothing sets the Integer to 0 and the strings to Nothing, so a reset entry
        ''' never equals "SI" and allows no mixing by rule.
        ''' </summary>
        Public Sub Reinicia()
            IDTipoUbicacion = Nothing
            MezclarProducto = Nothing
            MezclarLote = Nothing
            MezclarArmado = Nothing
            MezclarCaducidad = Nothing
            MezclarEstadoCalidad = Nothing
            MezclarTipoContenedor = Nothing
        End Sub

        Public Sub AsignaDeClase(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)
            IDTipoUbicacion = CriterioAlmacenaje.IDTipoUbicacion
            MezclarProducto = CriterioAlmacenaje.MezclarProducto
            MezclarLote = CriterioAlmacenaje.MezclarLote
            MezclarArmado = CriterioAlmacenaje.MezclarArmado
            MezclarCaducidad = CriterioAlmacenaje.MezclarCaducidad
            MezclarEstadoCalidad = CriterioAlmacenaje.MezclarEstadoCalidad
            MezclarTipoContenedor = CriterioAlmacenaje.MezclarTipoContenedor
        End Sub

        ''' <summary>
        ''' Copies every field from another Criterio.
        ''' </summary>
        Public Sub AsignaDeArreglo(ByVal CriterioAlmacenaje As UbicaComun_Class.Criterio)
            IDTipoUbicacion = CriterioAlmacenaje.IDTipoUbicacion
            MezclarProducto = CriterioAlmacenaje.MezclarProducto
            MezclarLote = CriterioAlmacenaje.MezclarLote
            MezclarArmado = CriterioAlmacenaje.MezclarArmado
            MezclarCaducidad = CriterioAlmacenaje.MezclarCaducidad
            MezclarEstadoCalidad = CriterioAlmacenaje.MezclarEstadoCalidad
            MezclarTipoContenedor = CriterioAlmacenaje.MezclarTipoContenedor
        End Sub

    End Structure
    ''' <summary>
    ''' Range bounds given by a nave, area, sector, pasillo and lado, with initial (PosXI, PosYI)
    ''' and final (PosXF, PosYF) coordinates.
    ''' </summary>
    Protected Structure Rango
        Public IDNave As Integer
        Public IDArea As Integer
        Public IDSector As Integer
        Public IDPasillo As String
        Public IDLado As Integer
        Public PosXI As Integer
        Public PosYI As Integer
        Public PosXF As Integer
        Public PosYF As Integer

        Public Sub Reinicia()
            IDNave = Nothing
            IDArea = Nothing
            IDSector = Nothing
            IDPasillo = Nothing
            IDLado = Nothing
            PosXI = Nothing
            PosYI = Nothing
            PosXF = Nothing
            PosYF = Nothing
        End Sub

        ''' <summary>
        ''' This method and the next three load the same nine fields, each from a different range
        ''' source class or from another Rango.
        ''' </summary>
        Public Sub AsignaDefinicionAlmacenaje(ByVal RangoDefinicionAlmacenaje As RangoDefinicionAlmacenaje_Class)
            IDNave = RangoDefinicionAlmacenaje.IDNave
            IDArea = RangoDefinicionAlmacenaje.IDArea
            IDSector = RangoDefinicionAlmacenaje.IDSector
            IDPasillo = RangoDefinicionAlmacenaje.IDPasillo
            IDLado = RangoDefinicionAlmacenaje.IDLado
            PosXI = RangoDefinicionAlmacenaje.PosXI
            PosYI = RangoDefinicionAlmacenaje.PosYI
            PosXF = RangoDefinicionAlmacenaje.PosXF
            PosYF = RangoDefinicionAlmacenaje.PosYF
        End Sub

        Public Sub AsignaDestino(ByVal RangoDestino As RangoDestino_Class)
            IDNave = RangoDestino.IDNave
            IDArea = RangoDestino.IDArea
            IDSector = RangoDestino.IDSector
            IDPasillo = RangoDestino.IDPasillo
            IDLado = RangoDestino.IDLado
            PosXI = RangoDestino.PosXI
            PosYI = RangoDestino.PosYI
            PosXF = RangoDestino.PosXF
            PosYF = RangoDestino.PosYF
        End Sub
        Public Sub AsignaOrigen(ByVal RangoOrigen As RangoOrigen_Class)
            IDNave = RangoOrigen.IDNave
            IDArea = RangoOrigen.IDArea
            IDSector = RangoOrigen.IDSector
            IDPasillo = RangoOrigen.IDPasillo
            IDLado = RangoOrigen.IDLado
            PosXI = RangoOrigen.PosXI
            PosYI = RangoOrigen.PosYI
            PosXF = RangoOrigen.PosXF
            PosYF = RangoOrigen.PosYF
        End Sub

        Public Sub AsignaDeArreglo(ByVal Rango As UbicaComun_Class.Rango)
            IDNave = Rango.IDNave
            IDArea = Rango.IDArea
            IDSector = Rango.IDSector
            IDPasillo = Rango.IDPasillo
            IDLado = Rango.IDLado
            PosXI = Rango.PosXI
            PosYI = Rango.PosYI
            PosXF = Rango.PosXF
            PosYF = Rango.PosYF
        End Sub

    End Structure

    ''' <summary>
    ''' Snapshot of a Ubicacion_Class filled by Asigna. Capacidad is the limit used in CONJUNTO and
    ''' PIEZA modes, and Volumen the limit used in VOLUMEN mode.
    ''' </summary>
    Protected Structure Localidad

        Public IDBodega As Integer
        Public IDUbicacion As Integer
        Public IDNave As Integer
        Public IDArea As Integer
        Public IDSector As Integer
        Public IDPasillo As String
        Public IDLado As Integer
        Public IDBloqueo As Integer
        Public IDUsoUbicacion As Integer
        Public IDTipoUbicacion As Integer
        Public PosX As Integer
        Public PosY As Integer
        Public NombreUbicacion As String
        Public Capacidad As Integer
        Public Volumen As Double

        Public Sub Reinicia()
            IDBodega = Nothing
            IDUbicacion = Nothing
            IDNave = Nothing
            IDArea = Nothing
            IDSector = Nothing
            IDPasillo = Nothing
            IDLado = Nothing
            IDBloqueo = Nothing
            IDUsoUbicacion = Nothing
            IDTipoUbicacion = Nothing
            PosX = Nothing
            PosY = Nothing
            NombreUbicacion = Nothing
            Capacidad = Nothing
            Volumen = Nothing
        End Sub

        Public Sub Asigna(ByVal Ubicacion As Ubicacion_Class)
            IDBodega = Ubicacion.IDBodega
            IDUbicacion = Ubicacion.IDUbicacion
            IDNave = Ubicacion.IDNave
            IDArea = Ubicacion.IDArea
            IDSector = Ubicacion.IDSector
            IDPasillo = Ubicacion.IDPasillo
            IDLado = Ubicacion.IDLado
            IDBloqueo = Ubicacion.IDBloqueo
            IDUsoUbicacion = Ubicacion.IDUsoUbicacion
            IDTipoUbicacion = Ubicacion.IDTipoUbicacion
            PosX = Ubicacion.PosX
            PosY = Ubicacion.PosY
            NombreUbicacion = Ubicacion.NombreUbicacion
            Capacidad = Ubicacion.Capacidad
            Volumen = Ubicacion.Volumen
        End Sub
    End Structure

    ''' <summary>
    ''' Keeps only DistribucionIngreso from ConfiguracionIngreso_Class.
    ''' </summary>
    Protected Structure Configuracion
        Public DistribucionIngreso As String

        Public Sub Reinicia()
            DistribucionIngreso = Nothing
        End Sub

        Public Sub Asigna(ByVal ConfiguracionIngreso As ConfiguracionIngreso_Class)
            DistribucionIngreso = ConfiguracionIngreso.DistribucionIngreso
        End Sub
    End Structure


#End Region

#Region "Constantes WMS"

    Protected Enum Equipo As Integer
        LORSANIX = -1
    End Enum
    Protected Enum Bloqueo As Integer
        SinBloqueo = 1
    End Enum
    Protected Enum EstadoArmado As Integer
        Completo = 1
        Incompleto = 2
    End Enum
    Protected Enum EstadoTarea As Integer
        PorProcesarPorColaDePeticiones = 1
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5
    End Enum
    ''' <summary>
    ''' The status values written by _ComparaConjunto through _ModificaEstadoUbicacion.
    ''' </summary>
    Protected Enum EstadoUbicacion As Integer
        Libre = 1
        Ocupado = 2
    End Enum
    Protected Enum NivelImpresionEtiqueta As Integer
        Ninguna = 1
    End Enum
    Protected Enum TipoRangoUbicacion As Integer
        CriterioAlmacenaje = 1
        Destino = 2
        Origen = 3
    End Enum
    Protected Enum TipoReposicion As Integer
        Conjunto = 1
        Caja = 2
        Unidad = 3
    End Enum
    ''' <summary>
    ''' PorConfirmarUbicacion (3) and Traspaso (6) together form the task list used by every
    ''' pending-task query in this class.
    ''' </summary>
    Protected Enum TipoTarea As Integer
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
        Traspaso = 6
    End Enum
    Protected Enum TipoTransaccion As Integer
        AsignaUbicacion = 3
    End Enum
    Protected Enum TipoUbicacion As Integer
        Simple = 1
        Multiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5
    End Enum
    Protected Enum UsoUbicacion As Integer
        AlmacenGeneral = 1
        SurtidoFijo = 2
    End Enum
#End Region

#Region "Constantes"
    ''' <summary>
    ''' Declared without a type, so the type is taken from the literal.
    ''' </summary>
    Protected Const ENFILA = 0
    Protected Const NOENFILA = 1
#End Region

End Class
