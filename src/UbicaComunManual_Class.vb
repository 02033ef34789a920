''' <summary>
''' Decides whether the Conjunto held in _Conjunto can go into the destination location held in
''' _Ubicacion, and records the resulting Libre or Ocupado state of that location. Helpers measure
''' the destination from two sources: Conjunto rows already stored there, and ConjuntoTarea rows of
''' task types PorConfirmarUbicacion and Traspaso whose final location is the destination. Each of
''' those is checked against the incoming Conjunto under the storage criteria, and _ComparaConjunto
''' weighs the totals against capacity. Failures go into the inherited _Err and _ErrorStr fields
''' rather than being thrown, so callers check _Err after each step.
''' _CuentaConjuntoPorUbicacionEnDestino loads _CapacidadUbicacion from configuration, and
''' _ComparaConjunto and _CuentaConjuntoTareaPorUbicacionEnDestino read that value, so it has to run
''' first.
''' </summary>
Public Class UbicaComunManual_Class

    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Holds the incoming Conjunto. The Ubicacion_Class, ConjuntoTarea_Class and Conjunto_Class
    ''' objects created below copy its Comando, so their queries run through this one command
    ''' object. The CriterioAlmacenaje_Class and ConfiguracionBodegaCompania_Class instances created
    ''' here are not given it.
    ''' </summary>
    Protected _Conjunto As Conjunto_Class = New Conjunto_Class

#Region " Propiedades Compuestas "

    ''' <summary>
    ''' Has no field of its own and reads and writes _Conjunto.IDConjunto directly, so setting it
    ''' changes the Conjunto that every comparison below reads.
    ''' </summary>
    Protected Property IDConjunto() As String
        Get
            IDConjunto = _Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            _Conjunto.IDConjunto = Value
        End Set
    End Property

#End Region

#Region " Propiedades (Parametros) "

    Protected _IDBodega As Long

    ''' <summary>
    ''' Parameter properties such as this one only store a value for derived classes; none of the
    ''' methods below read them.
    ''' </summary>
    Protected Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Protected _IDCompania As Long
    Protected Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Protected _IDTipoIngreso As Integer
    Protected Property IDTipoIngreso() As Integer
        Get
            IDTipoIngreso = _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property

    Protected _IDUsuario As String
    Protected Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Protected _IDRol As Integer
    Protected Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property

    ' IDNivelImpresionEtiqueta
    ' [ (1) Ninguna ]
    Protected _IDNivelImpresionEtiqueta As Integer
    Protected Property IDNivelImpresionEtiqueta() As Integer
        Get
            IDNivelImpresionEtiqueta = _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresionEtiqueta = Value
        End Set
    End Property

    Protected Enum TipoTransaccion
        AsignaUbicacion = 3
    End Enum

    Protected _IDTipoTransaccion As Integer
    Protected Property IDTipoTransaccion() As Integer
        Get
            IDTipoTransaccion = _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

    Protected _IDDocumentoIngreso As String
    Protected Property IDDocumentoIngreso() As String
        Get
            IDDocumentoIngreso = _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property

    Protected _IDDetalleIngreso As String
    Protected Property IDDetalleIngreso() As Integer
        Get
            IDDetalleIngreso = _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property

    Protected _IDContenedor As String
    Protected Property IDContenedor() As String
        Get
            IDContenedor = _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property
    Protected _Contenedor As Boolean
    Protected Property Contenedor() As Boolean
        Get
            Contenedor = _Contenedor
        End Get
        Set(ByVal Value As Boolean)
            _Contenedor = Value
        End Set
    End Property

    Protected _InicioTransaccion As String
    Protected Property InicioTransaccion() As String
        Get
            InicioTransaccion = _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property

    Protected _FinTransaccion As String
    Protected Property FinTransaccion() As String
        Get
            FinTransaccion = _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property

    Protected _TransaccionDB As Object
    Protected Property TransaccionDB() As Object
        Get
            TransaccionDB = _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Public result of a placement. _Coordenadas fills it, and _ComparaConjunto sets it again, in
    ''' both cases only after the location state update succeeds.
    ''' </summary>
    Protected _IDUbicacion As Long
    Public Property IDUbicacion() As Long
        Get
            IDUbicacion = _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Protected _IDNave As Integer
    ''' <summary>
    ''' This and the read-only coordinate properties below are filled only by _Coordenadas. Until a
    ''' state update succeeds they keep their defaults of 0 or Nothing.
    ''' </summary>
    Public ReadOnly Property IDNave() As Integer
        Get
            IDNave = _IDNave
        End Get
    End Property

    Protected _IDArea As Integer
    Public ReadOnly Property IDArea() As Integer
        Get
            IDArea = _IDArea
        End Get
    End Property

    Protected _IDSector As Integer
    Public ReadOnly Property IDSector() As Integer
        Get
            IDSector = _IDSector
        End Get
    End Property

    Protected _IDPasillo As String
    Public ReadOnly Property IDPasillo() As String
        Get
            IDPasillo = _IDPasillo
        End Get
    End Property

    Protected _IDLado As Integer
    Public ReadOnly Property IDLado() As Integer
        Get
            IDLado = _IDLado
        End Get
    End Property

    Protected _PosX As Integer
    Public ReadOnly Property PosX() As Integer
        Get
            PosX = _PosX
        End Get
    End Property

    Protected _PosY As Integer
    Public ReadOnly Property PosY() As Integer
        Get
            PosY = _PosY
        End Get
    End Property

    Protected _NombreUbicacion As String
    Public ReadOnly Property NombreUbicacion() As String
        Get
            NombreUbicacion = _NombreUbicacion
        End Get
    End Property

#End Region

#Region " Métodos Privados "

#Region " Componentes Generales "

    ''' <summary>
    ''' Copies the destination's coordinates from the _Ubicacion structure into the fields behind
    ''' the public read-only properties. It is called only after the state change succeeds, so the
    ''' properties describe the location that was actually updated. Localidad holds Integer IDs,
    ''' which widen into the Long _IDUbicacion.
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
    ''' Writes a new state for the destination location through Ubicacion_Class.Modifica with the
    ''' EstadoUbicacion option. On success it clears the error fields and republishes the
    ''' coordinates; on failure it copies the child's error.
    ''' </summary>
    Protected Sub _ModificaEstadoUbicacion(ByVal iIDEstadoUbicacion As Integer)


        ' ======================== MODIFICA EL ESTADO DE LA UBICACION
        '  Utilería
        ' ========================================================================

        Dim Ubicacion As Ubicacion_Class

        ' A new object is built on each call, so only the four fields set below reach Modifica and
        ' no values are left over from an earlier call.
        Ubicacion = New Ubicacion_Class

        Ubicacion.Comando = _Conjunto.Comando
        Ubicacion.IDBodega = _Ubicacion.IDBodega
        Ubicacion.IDUbicacion = _Ubicacion.IDUbicacion
        Ubicacion.IDEstadoUbicacion = iIDEstadoUbicacion
        Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)
        If Not Ubicacion.Err Then

            ' A successful update overwrites _Err with False, which discards any error set earlier
            ' in the same flow.
            _Err = False
            _ErrorStr = Nothing
            _Coordenadas()

        Else

            ' _Coordenadas is skipped on failure, so the public coordinate properties keep
            ' whatever they held before.
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr

        End If

        Ubicacion = Nothing

    End Sub

    Protected Enum Equipo
        LORSANIX = -1
    End Enum

    Protected _IDEstadoArmado As Integer
    Protected Enum EstadoArmado
        Completo = 1
        Incompleto = 2
    End Enum

    Protected _IDOrigen As String
    ''' <summary>
    ''' Task types are sent to ConjuntoTarea queries as a comma-separated list. Concatenating these
    ''' enum members gives their numbers, so PorConfirmarUbicacion &amp; "," &amp; Traspaso becomes
    ''' "3,6".
    ''' </summary>
    Protected Enum TipoTarea
        PorVerificarConjunto = 1
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
        Traspaso = 6
    End Enum
    Protected Enum TipoReposicion
        Conjunto = 1
        Caja = 2
        Unidad = 3
    End Enum
    Protected Enum EstadoTarea
        PorProcesarPorColaDePeticiones = 1
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5
    End Enum
    ''' <summary>
    ''' _ComparaConjunto passes these values to _ModificaEstadoUbicacion: Ocupado when the
    ''' destination is exactly full or over capacity, Libre when room remains.
    ''' </summary>
    Protected Enum EstadoUbicacion
        Libre = 1
        Ocupado = 2
    End Enum
    Protected Enum TipoUbicacion
        Simple = 1
        Multiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5
    End Enum
    Protected Enum Bloqueo
        SinBloqueo = 1
    End Enum
    Protected Enum UsoUbicacion
        AlmacenGeneral = 1
        SurtidoFijo = 2
    End Enum
    Protected Enum TipoRangoUbicacion
        CriterioAlmacenaje = 1
        Destino = 2
        Origen = 3
    End Enum

#End Region

    ''' <summary>
    ''' Returns how many boxes hold dCantidad units at dUnidadXCaja units per box, counting a
    ''' partial box as a whole one. Example: 25 and 10 gives 25/10 = 2.5, truncated to 2, and the
    ''' remainder of 5 adds one, so the result is 3. With 20 and 10 the remainder is 0 and the
    ''' result is 2. A dUnidadXCaja of 0 makes the Mod give NaN, the CInt of NaN throws, and the
    ''' catch sets _Err and leaves the result at 0.
    ''' </summary>
    Protected Function _CuentaCajas(ByVal dCantidad As Double, ByVal dUnidadXCaja As Double) As Integer

        'Calcula el número de cajas de la cantidad
        ' ========================================================================
        Dim iNumCajas As Double


        ' Set first so that any exception caught below returns 0 rather than a partial value.
        _CuentaCajas = 0


        Try
            iNumCajas = dCantidad / dUnidadXCaja
            ' Fix truncates toward zero and leaves only whole boxes; the remainder test below adds
            ' the partial box.
            iNumCajas = Fix(iNumCajas)
            ' The remainder is rounded up, so a fractional remainder such as 0.4 of a unit adds an
            ' extra box.
            If CInt(Math.Ceiling(dCantidad Mod dUnidadXCaja)) > 0 Then
                iNumCajas = iNumCajas + 1
            End If
            ' iNumCajas is a whole number by now, so converting it to the Integer result does not
            ' round.
            _CuentaCajas = iNumCajas


        Catch ex As Exception

            ' Only the failure path touches the error fields. A successful call keeps whatever
            ' _Err already held.
            _Err = True
            _ErrorStr = ex.Message.ToString

        End Try

        _CuentaCajas = _CuentaCajas

    End Function

#Region " Calculo de contenedores "

    Protected Enum NivelImpresionEtiqueta
        Ninguna = 1
    End Enum

    ''' <summary>
    ''' Adds the incoming Conjunto to what the destination already holds (iNumeroConjuntos) and what
    ''' is pending for it (iNumeroConjuntosTarea), measured in the unit named by
    ''' _CapacidadUbicacion. It then sets the location state from how that total compares with
    ''' capacity. Both parameters are ByVal, so the additions stay local.
    ''' </summary>
    Protected Overloads Sub _ComparaConjunto(ByVal iNumeroConjuntos As Double, _
                                 ByVal iNumeroConjuntosTarea As Double)

        ' ======================== COMPARA EL NUMERO DE CONJUNTOS QUE SE VAN A ALMACENAR
        ' CON EL NUMERO MAXIMO DE CONJUNTOS QUE SE PEUDEN ALMACENAR EN LA UBICACION
        ' ========================================================================
        Dim iNumeroConjuntosAlmacena As Double
        Dim sCapacidadUbicacion As String


        iNumeroConjuntosAlmacena = 0
        ' _CapacidadUbicacion is "CONJUNTO" by default and is replaced from configuration by
        ' _CuentaConjuntoPorUbicacionEnDestino. For any value other than the three cases below,
        ' the total is not increased and the capacity stays 0. A zero total then counts as full
        ' and marks the location Ocupado, and a positive total raises the capacity error.
        sCapacidadUbicacion = _CapacidadUbicacion

        Select Case sCapacidadUbicacion

            Case "CONJUNTO"

                ' CONJUNTO counts the incoming Conjunto as one. Example: 3 stored + 1 pending + 1
                ' = 5 against Capacidad 5 is exactly full, so the location becomes Ocupado.
                iNumeroConjuntos = iNumeroConjuntos + iNumeroConjuntosTarea + 1 'Un conjunto
                iNumeroConjuntosAlmacena = _Ubicacion.Capacidad

            Case "PIEZA"

                ' PIEZA adds the incoming quantity. Example: 40 stored + 0 pending + 15 = 55
                ' against Capacidad 50 is over capacity.
                iNumeroConjuntos = iNumeroConjuntos + iNumeroConjuntosTarea + _Conjunto.Cantidad 'La cantidad de piezas del conjunto
                iNumeroConjuntosAlmacena = _Ubicacion.Capacidad

            Case "VOLUMEN"

                ' VOLUMEN adds the incoming container volume and compares against the location's
                ' Volumen field instead of Capacidad.
                iNumeroConjuntos = iNumeroConjuntos + iNumeroConjuntosTarea + _Conjunto.VolumenContenedor
                iNumeroConjuntosAlmacena = _Ubicacion.Volumen

        End Select


        ' An exact fill is accepted but closes the location. Example: a total of 5 against a
        ' capacity of 5 marks it Ocupado and publishes its ID.
        If iNumeroConjuntos = iNumeroConjuntosAlmacena Then
            _ModificaEstadoUbicacion(EstadoUbicacion.Ocupado)
            If Not _Err Then
                _IDUbicacion = _Ubicacion.IDUbicacion
            End If
        ElseIf iNumeroConjuntos < iNumeroConjuntosAlmacena Then
            ' Room remains after this Conjunto, so the location stays Libre and can be offered
            ' again.
            _ModificaEstadoUbicacion(EstadoUbicacion.Libre)
            If Not _Err Then
                _IDUbicacion = _Ubicacion.IDUbicacion
            End If
        Else
            ' Over capacity still marks the location Ocupado before the error is raised. If that
            ' update itself fails, its error is kept instead of the capacity message.
            _ModificaEstadoUbicacion(EstadoUbicacion.Ocupado)
            If Not _Err Then
                _Err = True
                _ErrorStr = "La ubicación destino no tiene capacidad"
            End If
        End If

    End Sub

#End Region

#Region " Mezcla de conjuntos "

#Region " Validacion por criterio de almacenaje resultado en ejecucion "

    ''' <summary>
    ''' Mixing flags for one side of a comparison. The _Mezclar functions treat only the exact text
    ''' "SI" as permission, so Nothing or any other value means mixing is not allowed on that
    ''' dimension.
    ''' </summary>
    Protected Structure Criterio

        Public MezclarProducto As String
        Public MezclarLote As String
        Public MezclarArmado As String
        Public MezclarCaducidad As String
        Public MezclarEstadoCalidad As String
        Public MezclarTipoContenedor As String

        ''' <summary>
        ''' Clearing every flag to Nothing makes each dimension require an exact match until new
        ''' criteria are assigned.
        ''' </summary>
        Public Sub Reinicia()

            MezclarProducto = Nothing
            MezclarLote = Nothing
            MezclarArmado = Nothing
            MezclarCaducidad = Nothing
            MezclarEstadoCalidad = Nothing
            MezclarTipoContenedor = Nothing

        End Sub

        ''' <summary>
        ''' Copies the six flags from a CriterioAlmacenaje_Class that has already been loaded
        ''' through SeleccionaProceso.
        ''' </summary>
        Public Sub AsignaDeClase(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)

            MezclarProducto = CriterioAlmacenaje.MezclarProducto
            MezclarLote = CriterioAlmacenaje.MezclarLote
            MezclarArmado = CriterioAlmacenaje.MezclarArmado
            MezclarCaducidad = CriterioAlmacenaje.MezclarCaducidad
            MezclarEstadoCalidad = CriterioAlmacenaje.MezclarEstadoCalidad
            MezclarTipoContenedor = CriterioAlmacenaje.MezclarTipoContenedor

        End Sub

        ''' <summary>
        ''' Copies another Criterio into this one field by field.
        ''' </summary>
        Public Sub AsignaDeArreglo(ByVal CriterioAlmacenaje As Criterio)

            MezclarProducto = CriterioAlmacenaje.MezclarProducto
            MezclarLote = CriterioAlmacenaje.MezclarLote
            MezclarArmado = CriterioAlmacenaje.MezclarArmado
            MezclarCaducidad = CriterioAlmacenaje.MezclarCaducidad
            MezclarEstadoCalidad = CriterioAlmacenaje.MezclarEstadoCalidad
            MezclarTipoContenedor = CriterioAlmacenaje.MezclarTipoContenedor

        End Sub

    End Structure

    ''' <summary>
    ''' Snapshot of the destination location. IDBodega and IDUbicacion key every destination query;
    ''' IDUsoUbicacion and IDTipoUbicacion select the storage criteria; Capacidad and Volumen are
    ''' the limits read by _ComparaConjunto.
    ''' </summary>
    Protected Structure Localidad

#Region " Coordenadas "

        Public IDBodega As Integer
        Public IDUbicacion As Integer
        Public IDNave As Integer
        Public IDArea As Integer
        Public IDSector As Integer
        Public IDPasillo As String
        Public IDLado As Integer

#End Region

#Region " Propiedades "

        Public IDBloqueo As Integer 'REQ-099
        Public IDUsoUbicacion As Integer
        Public IDTipoUbicacion As Integer
        Public PosX As Integer
        Public PosY As Integer
        Public Capacidad As Integer
        Public NombreUbicacion As String
        Public Volumen As Double    'REQ-073

#End Region

        ''' <summary>
        ''' Resets every field to 0 or Nothing, which leaves no location selected.
        ''' </summary>
        Public Sub Reinicia()

            Me.IDBodega = 0
            Me.IDUbicacion = 0
            Me.IDNave = 0
            Me.IDArea = 0
            Me.IDSector = 0
            Me.IDPasillo = Nothing
            Me.IDLado = 0
            Me.IDBloqueo = 0
            Me.IDUsoUbicacion = 0
            Me.IDTipoUbicacion = 0
            Me.PosX = 0
            Me.PosY = 0
            Me.Capacidad = 0
            Me.NombreUbicacion = Nothing
            Me.Volumen = 0

        End Sub

        ''' <summary>
        ''' Fills every field from a loaded Ubicacion_Class, including the capacity and volume used
        ''' in the fit check.
        ''' </summary>
        Public Sub Asigna(ByVal Ubicacion As Ubicacion_Class)

            Me.IDBodega = Ubicacion.IDBodega
            Me.IDUbicacion = Ubicacion.IDUbicacion
            Me.IDNave = Ubicacion.IDNave
            Me.IDArea = Ubicacion.IDArea
            Me.IDSector = Ubicacion.IDSector
            Me.IDPasillo = Ubicacion.IDPasillo
            Me.IDLado = Ubicacion.IDLado

            Me.IDBloqueo = Ubicacion.IDBloqueo
            Me.IDUsoUbicacion = Ubicacion.IDUsoUbicacion
            Me.IDTipoUbicacion = Ubicacion.IDTipoUbicacion
            Me.PosX = Ubicacion.PosX
            Me.PosY = Ubicacion.PosY
            Me.Capacidad = Ubicacion.Capacidad
            Me.NombreUbicacion = Ubicacion.NombreUbicacion
            Me.Volumen = Ubicacion.Volumen

        End Sub

    End Structure

    ''' <summary>
    ''' A block of positions bounded by PosXI/PosYI and PosXF/PosYF within one nave, area, sector,
    ''' pasillo and lado.
    ''' </summary>
    Protected Structure Rango

#Region " Propiedades "

        Public IDNave As Integer
        Public IDArea As Integer
        Public IDSector As Integer
        Public IDPasillo As String
        Public IDLado As Integer
        Public PosXI As Integer
        Public PosYI As Integer
        Public PosXF As Integer
        Public PosYF As Integer

#End Region

        Public Sub Reinicia()

            Me.IDNave = 0
            Me.IDArea = 0
            Me.IDSector = 0
            Me.IDPasillo = Nothing
            Me.IDLado = 0
            Me.PosXI = 0
            Me.PosYI = 0
            Me.PosXF = 0
            Me.PosYF = 0

        End Sub

        ''' <summary>
        ''' This method and the two after it copy the same nine fields, so one Rango can hold a
        ''' range taken from any of the three range classes.
        ''' </summary>
        Public Sub AsignaDefinicionAlmacenaje(ByVal RangoDefinicionAlmacenaje As RangoDefinicionAlmacenaje_Class)

            Me.IDNave = RangoDefinicionAlmacenaje.IDNave
            Me.IDArea = RangoDefinicionAlmacenaje.IDArea
            Me.IDSector = RangoDefinicionAlmacenaje.IDSector
            Me.IDPasillo = RangoDefinicionAlmacenaje.IDPasillo
            Me.IDLado = RangoDefinicionAlmacenaje.IDLado
            Me.PosXI = RangoDefinicionAlmacenaje.PosXI
            Me.PosYI = RangoDefinicionAlmacenaje.PosYI
            Me.PosXF = RangoDefinicionAlmacenaje.PosXF
            Me.PosYF = RangoDefinicionAlmacenaje.PosYF

        End Sub

        Public Sub AsignaDestino(ByVal RangoDestino As RangoDestino_Class)

            Me.IDNave = RangoDestino.IDNave
            Me.IDArea = RangoDestino.IDArea
            Me.IDSector = RangoDestino.IDSector
            Me.IDPasillo = RangoDestino.IDPasillo
            Me.IDLado = RangoDestino.IDLado
            Me.PosXI = RangoDestino.PosXI
            Me.PosYI = RangoDestino.PosYI
            Me.PosXF = RangoDestino.PosXF
            Me.PosYF = RangoDestino.PosYF

        End Sub

        Public Sub AsignaOrigen(ByVal RangoOrigen As RangoOrigen_Class)

            Me.IDNave = RangoOrigen.IDNave
            Me.IDArea = RangoOrigen.IDArea
            Me.IDSector = RangoOrigen.IDSector
            Me.IDPasillo = RangoOrigen.IDPasillo
            Me.IDLado = RangoOrigen.IDLado
            Me.PosXI = RangoOrigen.PosXI
            Me.PosYI = RangoOrigen.PosYI
            Me.PosXF = RangoOrigen.PosXF
            Me.PosYF = RangoOrigen.PosYF

        End Sub

        Public Sub AsignaDeArreglo(ByVal Rango As Rango)

            Me.IDNave = Rango.IDNave
            Me.IDArea = Rango.IDArea
            Me.IDSector = Rango.IDSector
            Me.IDPasillo = Rango.IDPasillo
            Me.IDLado = Rango.IDLado
            Me.PosXI = Rango.PosXI
            Me.PosYI = Rango.PosYI
            Me.PosXF = Rango.PosXF
            Me.PosYF = Rango.PosYF

        End Sub

    End Structure

    ''' <summary>
    ''' The incoming product's own mixing flags. They must be loaded before the _RevisaMezclar
    ''' functions run; otherwise every flag is Nothing and only exact matches pass.
    ''' </summary>
    Protected _CriterioAlmacenaProducto As Criterio
    Protected _RangoUbicacion As Rango
    ''' <summary>
    ''' The destination location. Every count and mixing query in this class is keyed on its
    ''' IDBodega and IDUbicacion.
    ''' </summary>
    Protected _Ubicacion As Localidad

    ''' <summary>
    ''' The unit in which destination capacity is measured. _ComparaConjunto and
    ''' _CuentaConjuntoTareaPorUbicacionEnDestino branch on its exact text: "CONJUNTO", "PIEZA" or
    ''' "VOLUMEN".
    ''' </summary>
    Protected _CapacidadUbicacion As String = "CONJUNTO"

    ''' <summary>
    ''' Mixing rule shared by all six checks: mixing is allowed when both sides' flags are "SI", and
    ''' otherwise only when the two values are equal. Example: incoming "SI", destination "NO",
    ''' container types 2 and 3 gives False; the same flags with types 2 and 2 gives True.
    ''' </summary>
    Protected Function _MezclarTipoContenedor(ByVal MezclarTipoContenedor As String, ByVal MezclarTipoContenedorEnDestino As String, _
                                    ByVal iTipoContenedor As Integer, ByVal iTipoContenedorEnDestino As Integer) As Boolean

        ' ======================== VALIDA SI HAY MEZCLA DE TIPO DE CONTENEDOR
        ' ========================================================================


        _MezclarTipoContenedor = False
        If MezclarTipoContenedor = "SI" And MezclarTipoContenedorEnDestino = "SI" Then
            _MezclarTipoContenedor = True
        ElseIf iTipoContenedor = iTipoContenedorEnDestino Then
            _MezclarTipoContenedor = True
        End If

    End Function

    ''' <summary>
    ''' Same rule as _MezclarTipoContenedor. Without two "SI" flags, the two quality-state strings
    ''' must be equal.
    ''' </summary>
    Protected Function _MezclarEstadoCalidad(ByVal MezclarEstadoCalidad As String, ByVal MezclarEstadoCalidadEnDestino As String, _
                                    ByVal sEstadoCalidad As String, ByVal sEstadoCalidadEnDestino As String) As Boolean

        ' ======================== VALIDA SI HAY MEZCLA DE ESTADO DE CALIDAD
        ' ========================================================================


        _MezclarEstadoCalidad = False
        If MezclarEstadoCalidad = "SI" And MezclarEstadoCalidadEnDestino = "SI" Then
            _MezclarEstadoCalidad = True
        ElseIf sEstadoCalidad = sEstadoCalidadEnDestino Then
            _MezclarEstadoCalidad = True
        End If

    End Function

    ''' <summary>
    ''' Same rule. Without two "SI" flags, the two expiry Date values must be equal, time of day
    ''' included.
    ''' </summary>
    Protected Function _MezclarCaducidad(ByVal MezclarCaducidad As String, ByVal MezclarCaducidadEnDestino As String, _
                                        ByVal dFechaCaducidad As Date, ByVal dFechaCaducidadEnDestino As Date) As Boolean

        _MezclarCaducidad = False
        If MezclarCaducidad = "SI" And MezclarCaducidadEnDestino = "SI" Then
            _MezclarCaducidad = True
        ElseIf dFechaCaducidad = dFechaCaducidadEnDestino Then
            _MezclarCaducidad = True
        End If

    End Function

    ''' <summary>
    ''' Same rule, but the equality branch needs both packing figures to match. Example: 4 and 4
    ''' boxes per Conjunto with 12 and 10 units per box gives False.
    ''' </summary>
    Protected Function _MezclarArmado(ByVal MezclarArmado As String, ByVal MezclarArmadoEnDestino As String, _
                                        ByVal iCajaXConjunto As Integer, ByVal iCajaXConjuntoEnDestino As Integer, _
                                        ByVal dUnidadXCaja As Double, ByVal dUnidadXCajaEnDestino As Double) As Boolean

        ' ======================== VALIDA SI HAY MEZCLA DE ARMADO
        ' ========================================================================


        _MezclarArmado = False
        If MezclarArmado = "SI" And MezclarArmadoEnDestino = "SI" Then
            _MezclarArmado = True
        ElseIf iCajaXConjunto = iCajaXConjuntoEnDestino And _
               dUnidadXCaja = dUnidadXCajaEnDestino Then
            _MezclarArmado = True
        End If


    End Function

    ''' <summary>
    ''' Same rule. Without two "SI" flags, the two internal lot strings must be equal.
    ''' </summary>
    Protected Function _MezclarLote(ByVal MezclarLote As String, ByVal MezclarLoteEnDestino As String, _
                                    ByVal sLoteInterno As String, ByVal sLoteInternoEnDestino As String) As Boolean

        ' ======================== VALIDA SI HAY MEZCLA DE LOTE
        ' ========================================================================


        _MezclarLote = False
        If MezclarLote = "SI" And MezclarLoteEnDestino = "SI" Then
            _MezclarLote = True
        ElseIf sLoteInterno = sLoteInternoEnDestino Then
            _MezclarLote = True
        End If


    End Function

    ''' <summary>
    ''' Same rule. Without two "SI" flags, the two product IDs must be equal.
    ''' </summary>
    Protected Function _MezclarProducto(ByVal MezclarProducto As String, ByVal MezclarProductoEnDestino As String, _
                                        ByVal sIDProducto As String, ByVal sIDProductoEnDestino As String) As Boolean

        ' ======================== VALIDA SI HAY MEZCLA DE PRODUCTO
        ' ========================================================================


        _MezclarProducto = False
        If MezclarProducto = "SI" And MezclarProductoEnDestino = "SI" Then
            _MezclarProducto = True
        ElseIf sIDProducto = sIDProductoEnDestino Then
            _MezclarProducto = True
        End If


    End Function

    ''' <summary>
    ''' Sets the key fields on the caller's CriterioAlmacenaje_Class and loads it, so the caller can
    ''' read the loaded flags from that same object. On success it clears _Err, which discards any
    ''' earlier error.
    ''' </summary>
    Protected Sub _DatosCriterioAlmacenajeEnDestino(ByRef CriterioAlmacenaje As CriterioAlmacenaje_Class, ByVal iIDBodega As Integer, ByVal iIDCompania As Integer, ByVal iIDUsoUbicacion As Integer, ByVal iIDTipoUbicacion As Integer, ByVal iIDProducto As String)

        ' ======================== OBTIENE EL CRITERIO DE ALMACENAJE EN DESTINO
        ' ========================================================================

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
    ''' Checks one pending-task Conjunto at the destination against the incoming one. It loads the
    ''' destination side's criteria from that Conjunto's bodega, compañía and product plus the
    ''' destination's uso and tipo. It then runs six checks in a fixed order: product, lote, armado,
    ''' caducidad, estado de calidad, tipo de contenedor. The first failure sets _Err with a message
    ''' naming that dimension and skips the rest. The body matches _RevisaMezclarConjunto, so a
    ''' change to one belongs in both.
    ''' </summary>
    Protected Function _RevisaMezclarConjuntoTarea(ByVal ConjuntoTareaEnDestino As Conjunto_Class) As Boolean

        ' ======================== COMPARA EL CONJUNTO EN TAREA CONTRA UNA UBICACION DESTINO
        ' ========================================================================

        Dim CriterioAlmacenaje As CriterioAlmacenaje_Class
        Dim Mezcla As Boolean

        CriterioAlmacenaje = New CriterioAlmacenaje_Class
        _DatosCriterioAlmacenajeEnDestino(CriterioAlmacenaje, ConjuntoTareaEnDestino.IDBodega, ConjuntoTareaEnDestino.IDCompania, _Ubicacion.IDUsoUbicacion, _Ubicacion.IDTipoUbicacion, ConjuntoTareaEnDestino.IDProducto)

        ' A failed criteria lookup has already set _Err, so the checks are skipped and the
        ' function returns False.
        If Not _Err Then

            ' In each check the first flag comes from the incoming product's criteria and the
            ' second from the criteria just loaded for the destination Conjunto's product.
            Mezcla = _MezclarProducto(_CriterioAlmacenaProducto.MezclarProducto, CriterioAlmacenaje.MezclarProducto, _
                                    _Conjunto.IDProducto, ConjuntoTareaEnDestino.IDProducto)

            If Mezcla Then

                Mezcla = _MezclarLote(_CriterioAlmacenaProducto.MezclarLote, CriterioAlmacenaje.MezclarLote, _
                                     _Conjunto.LoteInterno, ConjuntoTareaEnDestino.LoteInterno)

                If Mezcla Then

                    Mezcla = _MezclarArmado(_CriterioAlmacenaProducto.MezclarArmado, CriterioAlmacenaje.MezclarArmado, _
                                            _Conjunto.CajaXConjunto, ConjuntoTareaEnDestino.CajaXConjunto, _
                                            _Conjunto.UnidadXCaja, ConjuntoTareaEnDestino.UnidadXCaja)

                    If Mezcla Then

                        Mezcla = _MezclarCaducidad(_CriterioAlmacenaProducto.MezclarCaducidad, CriterioAlmacenaje.MezclarCaducidad, _
                                   _Conjunto.FechaCaducidad, ConjuntoTareaEnDestino.FechaCaducidad)

                        If Mezcla Then

                            Mezcla = _MezclarEstadoCalidad(_CriterioAlmacenaProducto.MezclarEstadoCalidad, CriterioAlmacenaje.MezclarEstadoCalidad, _
                                        _Conjunto.IDEstadoCalidad, ConjuntoTareaEnDestino.IDEstadoCalidad)

                            If Mezcla Then

                                Mezcla = _MezclarTipoContenedor(_CriterioAlmacenaProducto.MezclarTipoContenedor, CriterioAlmacenaje.MezclarTipoContenedor, _
                                            _Conjunto.IDTipoContenedor, ConjuntoTareaEnDestino.IDTipoContenedor)

                                If Mezcla Then

                                    ' Reached only when all six checks pass; this is the only path
                                    ' that returns True.
                                    _Err = False
                                    _ErrorStr = Nothing

                                Else

                                    _Err = True
                                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar tipos de contenedor)"

                                End If

                            Else

                                _Err = True
                                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad)"

                            End If

                        Else

                            _Err = True
                            _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar caducidades)"

                        End If

                    Else

                        _Err = True
                        _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar armados)"

                    End If

                Else

                    _Err = True
                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes)"

                End If

            Else
                _Err = True
                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos)"
            End If

        Else

            Mezcla = False

        End If

        CriterioAlmacenaje = Nothing

        _RevisaMezclarConjuntoTarea = Mezcla

    End Function

    ''' <summary>
    ''' Same six ordered checks as _RevisaMezclarConjuntoTarea, applied to a Conjunto already stored
    ''' at the destination. Its argument is filled from query columns rather than loaded by key.
    ''' </summary>
    Protected Function _RevisaMezclarConjunto(ByVal ConjuntoEnDestino As Conjunto_Class) As Boolean

        ' ======================== COMPARA EL CONJUNTO CONTRA UNA UBICACION DESTINO
        ' ========================================================================

        Dim CriterioAlmacenaje As CriterioAlmacenaje_Class
        Dim Mezcla As Boolean

        CriterioAlmacenaje = New CriterioAlmacenaje_Class
        _DatosCriterioAlmacenajeEnDestino(CriterioAlmacenaje, ConjuntoEnDestino.IDBodega, ConjuntoEnDestino.IDCompania, _Ubicacion.IDUsoUbicacion, _Ubicacion.IDTipoUbicacion, ConjuntoEnDestino.IDProducto)

        If Not _Err Then

            Mezcla = _MezclarProducto(_CriterioAlmacenaProducto.MezclarProducto, CriterioAlmacenaje.MezclarProducto, _
                                    _Conjunto.IDProducto, ConjuntoEnDestino.IDProducto)

            If Mezcla Then

                Mezcla = _MezclarLote(_CriterioAlmacenaProducto.MezclarLote, CriterioAlmacenaje.MezclarLote, _
                                     _Conjunto.LoteInterno, ConjuntoEnDestino.LoteInterno)

                If Mezcla Then

                    Mezcla = _MezclarArmado(_CriterioAlmacenaProducto.MezclarArmado, CriterioAlmacenaje.MezclarArmado, _
                                            _Conjunto.CajaXConjunto, ConjuntoEnDestino.CajaXConjunto, _
                                            _Conjunto.UnidadXCaja, ConjuntoEnDestino.UnidadXCaja)

                    If Mezcla Then

                        Mezcla = _MezclarCaducidad(_CriterioAlmacenaProducto.MezclarCaducidad, CriterioAlmacenaje.MezclarCaducidad, _
                                   _Conjunto.FechaCaducidad, ConjuntoEnDestino.FechaCaducidad)

                        If Mezcla Then

                            Mezcla = _MezclarEstadoCalidad(_CriterioAlmacenaProducto.MezclarEstadoCalidad, CriterioAlmacenaje.MezclarEstadoCalidad, _
                                        _Conjunto.IDEstadoCalidad, ConjuntoEnDestino.IDEstadoCalidad)

                            If Mezcla Then

                                Mezcla = _MezclarTipoContenedor(_CriterioAlmacenaProducto.MezclarTipoContenedor, CriterioAlmacenaje.MezclarTipoContenedor, _
                                            _Conjunto.IDTipoContenedor, ConjuntoEnDestino.IDTipoContenedor)

                                If Mezcla Then

                                    _Err = False
                                    _ErrorStr = Nothing

                                Else

                                    _Err = True
                                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar tipos de contenedor)"

                                End If

                            Else

                                _Err = True
                                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad)"

                            End If

                        Else

                            _Err = True
                            _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar caducidades)"

                        End If

                    Else

                        _Err = True
                        _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar armados)"

                    End If

                Else

                    _Err = True
                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes)"

                End If

            Else
                _Err = True
                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos)"
            End If

        Else

            Mezcla = False

        End If

        CriterioAlmacenaje = Nothing

        _RevisaMezclarConjunto = Mezcla


    End Function

    ''' <summary>
    ''' Checks every pending task Conjunto bound for the destination. It lists ConjuntoTarea rows of
    ''' types 3 and 6 by final location, loads each Conjunto by key and passes it through
    ''' _RevisaMezclarConjuntoTarea, stopping at the first load failure or rejection. It returns
    ''' True when the list is empty or every row passes, and False after a query failure.
    ''' </summary>
    Protected Function _MezclaConjuntoTareaEnDestino() As Boolean

        ' ======================== OBTIENE LOS CONJUNTOS EN TAREA CON UBICACION FINAL
        ' EN EL DESTINO
        ' ========================================================================


        Dim ConjuntoTarea As ConjuntoTarea_Class
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim dsConjuntoTarea As DataSet
        Dim dtConjuntoTarea As DataTable
        Dim ID As Integer = 0
        Dim Mezcla As Boolean = False


        ConjuntoTarea = New ConjuntoTarea_Class

        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDBodega = _Ubicacion.IDBodega
        ConjuntoTarea.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        ' The PorUbicacion option narrows rows by the bodega, final location and task-type list
        ' set above.
        dsConjuntoTarea = ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacion)
        If Not ConjuntoTarea.Err Then

            dtConjuntoTarea = dsConjuntoTarea.Tables(0)

            If dtConjuntoTarea.Rows.Count > 0 Then

                ' Rows are read through the ID counter, which advances in step with the For Each,
                ' so Rows(ID) is always the current row.
                For Each RowConjunto As DataRow In dtConjuntoTarea.Rows

                    ConjuntoTarea.IDConjunto = dtConjuntoTarea.Rows(ID)("IDConjunto")

                    ' A single Conjunto object is reused, so it is reset before each load to keep
                    ' values from the previous row out of the comparison.
                    Conjunto.Reinicia()
                    Conjunto.Comando = _Conjunto.Comando
                    Conjunto.IDConjunto = ConjuntoTarea.IDConjunto
                    Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

                    If Not Conjunto.Err Then

                        Mezcla = _RevisaMezclarConjuntoTarea(Conjunto)
                        ' A rejection also sets _Err, so the loop ends at the first Conjunto that
                        ' cannot be mixed, as well as on a criteria lookup failure.
                        If Not _Err Then

                            If Not Mezcla Then

                                Exit For

                            End If

                        Else

                            Exit For

                        End If

                    Else

                        _Err = Conjunto.Err
                        _ErrorStr = Conjunto.ErrorStr

                        Exit For

                    End If

                    ID = ID + 1

                Next

            Else

                ' No pending tasks at the destination means nothing can conflict, so mixing is
                ' allowed.
                Mezcla = True

            End If

        Else

            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr

        End If

        ' Either reference may still be Nothing if the query failed, hence the checks before
        ' disposing.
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

        _MezclaConjuntoTareaEnDestino = Mezcla

    End Function

    ''' <summary>
    ''' Checks every Conjunto already stored at the destination. Instead of reloading each by key,
    ''' it copies the nine compared columns of each row into the same Conjunto object that ran the
    ''' query, then calls _RevisaMezclarConjunto. It stops at the first rejection or error, and
    ''' returns True when the location is empty.
    ''' </summary>
    Protected Function _MezclaConjuntoEnDestino() As Boolean

        ' ======================== OBTIENE LOS CONJUNTOS EN UNA UBICACION DESTINO
        ' ========================================================================

        Dim Conjunto As Conjunto_Class
        Dim dsConjunto As DataSet
        Dim dtConjunto As DataTable
        Dim ID As Integer = 0
        Dim Mezcla As Boolean = False


        Conjunto = New Conjunto_Class

        Conjunto.Comando = _Conjunto.Comando
        Conjunto.IDBodega = _Ubicacion.IDBodega
        Conjunto.IDUbicacion = _Ubicacion.IDUbicacion
        ' The query is keyed only by the bodega and location set above, so it returns every
        ' product at the destination.
        dsConjunto = Conjunto.SeleccionaBuscaGeneral(False)

        If Not Conjunto.Err Then

            dtConjunto = dsConjunto.Tables(0)

            If dtConjunto.Rows.Count > 0 Then

                For Each RowConjunto As DataRow In dtConjunto.Rows

                    ' Only the fields read by _RevisaMezclarConjunto are copied; other fields of
                    ' the reused object keep their query-time values.
                    Conjunto.IDBodega = dtConjunto.Rows(ID)("IDBodega")
                    Conjunto.IDCompania = dtConjunto.Rows(ID)("IDCompania")
                    Conjunto.IDProducto = dtConjunto.Rows(ID)("IDProducto")
                    Conjunto.LoteInterno = dtConjunto.Rows(ID)("LoteInterno")
                    Conjunto.CajaXConjunto = dtConjunto.Rows(ID)("CajaXConjunto")
                    Conjunto.UnidadXCaja = dtConjunto.Rows(ID)("UnidadXCaja")
                    Conjunto.FechaCaducidad = dtConjunto.Rows(ID)("FechaCaducidad")
                    Conjunto.IDEstadoCalidad = dtConjunto.Rows(ID)("IDEstadoCalidad")
                    Conjunto.IDTipoContenedor = dtConjunto.Rows(ID)("IDTipoContenedor")

                    Mezcla = _RevisaMezclarConjunto(Conjunto)
                    If Not _Err Then

                        If Not Mezcla Then

                            Exit For

                        End If

                    Else

                        Exit For

                    End If

                    ID = ID + 1

                Next

            Else

                Mezcla = True

            End If

        Else

            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr

        End If

        If Not dsConjunto Is Nothing Then

            dsConjunto.Dispose()
            dsConjunto = Nothing

        End If

        If Not dtConjunto Is Nothing Then

            dtConjunto.Dispose()
            dtConjunto = Nothing

        End If

        Conjunto = Nothing

        _MezclaConjuntoEnDestino = Mezcla

    End Function

    ''' <summary>
    ''' Counts pending task Conjuntos of types 3 and 6 bound for the destination for the same
    ''' compañía and product as the incoming one. On failure the result stays at the default 0 while
    ''' _Err is set, so callers must check _Err before trusting the count.
    ''' </summary>
    Protected Function _CuentaConjuntoTareaPorUbicacionProductoEnDestino() As Integer

        ' ======================== OBTIENE EL NUMERO DE CONJUNTOS EN TAREA CON UBICACION FINAL
        ' EN EL DESTINO + PRODUCTO
        ' ========================================================================

        Dim ConjuntoTarea As ConjuntoTarea_Class
        Dim iConjuntoTarea As Long = 0


        ConjuntoTarea = New ConjuntoTarea_Class

        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDBodega = _Ubicacion.IDBodega
        ConjuntoTarea.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        ConjuntoTarea.IDCompania = _Conjunto.IDCompania
        ConjuntoTarea.IDProducto = _Conjunto.IDProducto
        iConjuntoTarea = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionProductoTipoTarea)
        If Not ConjuntoTarea.Err Then

            _CuentaConjuntoTareaPorUbicacionProductoEnDestino = iConjuntoTarea

            _Err = False
            _ErrorStr = Nothing

        Else

            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr

        End If

        ConjuntoTarea = Nothing

    End Function

    ''' <summary>
    ''' Counts pending task Conjuntos bound for the destination, but only when capacity is measured
    ''' in CONJUNTO. In that case it adds the count of all task rows to the count returned by the
    ''' container option. Example: 2 + 1 = 3. For PIEZA and VOLUMEN it returns 0 without querying
    ''' and leaves _Err untouched. _CapacidadUbicacion must already hold the configured unit.
    ''' </summary>
    Protected Function _CuentaConjuntoTareaPorUbicacionEnDestino() As Integer

        ' ======================== OBTIENE EL NUMERO DE CONJUNTOS EN TAREA CON UBICACION FINAL
        ' EN EL DESTINO
        ' ========================================================================

        Dim ConjuntoTarea As ConjuntoTarea_Class
        Dim iConjuntoTareaEnTotalidad As Long = 0
        Dim iConjuntoTareaContenedor As Long = 0

        ConjuntoTarea = New ConjuntoTarea_Class

        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDBodega = _Ubicacion.IDBodega
        ConjuntoTarea.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        If _CapacidadUbicacion = "CONJUNTO" Then
            iConjuntoTareaEnTotalidad = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTarea)
            If Not ConjuntoTarea.Err Then
                ' The second count runs only if the first succeeded, so a failure in either leaves
                ' the result at 0 with the child's error.
                iConjuntoTareaContenedor = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTareaContenedor)
                If Not ConjuntoTarea.Err Then

                    _CuentaConjuntoTareaPorUbicacionEnDestino = iConjuntoTareaEnTotalidad + iConjuntoTareaContenedor

                    _Err = False
                    _ErrorStr = Nothing

                Else

                    _Err = ConjuntoTarea.Err
                    _ErrorStr = ConjuntoTarea.ErrorStr

                End If
            Else

                _Err = ConjuntoTarea.Err
                _ErrorStr = ConjuntoTarea.ErrorStr

            End If

        ElseIf _CapacidadUbicacion = "PIEZA" Then

            _CuentaConjuntoTareaPorUbicacionEnDestino = 0

        ElseIf _CapacidadUbicacion = "VOLUMEN" Then

            _CuentaConjuntoTareaPorUbicacionEnDestino = 0

        End If

        ConjuntoTarea = Nothing

    End Function

    ''' <summary>
    ''' Counts pallets stored at the destination for the same compañía and product as the incoming
    ''' Conjunto. On failure it returns 0 with _Err set.
    ''' </summary>
    Protected Function _CuentaConjuntoPorUbicacionProductoEnDestino() As Integer

        ' ======================== OBTIENE EL NUMERO DE CONJUNTOS EN UN DESTINO
        ' ========================================================================

        Dim Conjunto As Conjunto_Class
        Dim iConjunto As Long = 0


        Conjunto = New Conjunto_Class

        Conjunto.Comando = _Conjunto.Comando
        Conjunto.IDBodega = _Ubicacion.IDBodega
        Conjunto.IDUbicacion = _Ubicacion.IDUbicacion
        Conjunto.IDCompania = _Conjunto.IDCompania
        Conjunto.IDProducto = _Conjunto.IDProducto
        iConjunto = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not Conjunto.Err Then

            _CuentaConjuntoPorUbicacionProductoEnDestino = iConjunto

            _Err = False
            _ErrorStr = Nothing

        Else

            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr

        End If

        Conjunto = Nothing


    End Function

    ''' <summary>
    ''' Loads the bodega-compañía configuration and stores its capacity unit in _CapacidadUbicacion,
    ''' a side effect the other capacity methods depend on. It then measures current occupancy in
    ''' that unit: a pallet count for CONJUNTO, the real quantity for PIEZA, the real volume for
    ''' VOLUMEN. The Double result lets the PIEZA and VOLUMEN branches pass non-whole figures to
    ''' _ComparaConjunto.
    ''' </summary>
    Protected Function _CuentaConjuntoPorUbicacionEnDestino() As Double

        ' ======================== OBTIENE EL NUMERO DE CONJUNTOS EN UN DESTINO
        ' ========================================================================

        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim iConjunto As Long = 0
        Dim IConjuntoEnContenedor As Long = 0


        Dim ConfiguracionBodegaCompania As ConfiguracionBodegaCompania_Class

        ConfiguracionBodegaCompania = New ConfiguracionBodegaCompania_Class

        ' The configuration is keyed by the incoming Conjunto's bodega and compañía, not by
        ' _Ubicacion.
        ConfiguracionBodegaCompania.IDBodega = _Conjunto.IDBodega
        ConfiguracionBodegaCompania.IDCompania = _Conjunto.IDCompania
        ConfiguracionBodegaCompania.SeleccionaProceso()
        If Not ConfiguracionBodegaCompania.Err Then

            _CapacidadUbicacion = ConfiguracionBodegaCompania.CapacidadUbicacion


            Conjunto.Comando = _Conjunto.Comando
            ' The bodega here comes from _Conjunto, while the other destination queries take it
            ' from _Ubicacion, so the counts agree only when both hold the same bodega.
            Conjunto.IDBodega = _Conjunto.IDBodega
            Conjunto.IDUbicacion = _Ubicacion.IDUbicacion

            If _CapacidadUbicacion = "CONJUNTO" Then
                iConjunto = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
                If Not Conjunto.Err Then
                    IConjuntoEnContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then

                        ' Total pallets at the destination for CONJUNTO: all pallets plus those
                        ' counted by the container option. Example: 4 + 2 = 6.
                        _CuentaConjuntoPorUbicacionEnDestino = iConjunto + IConjuntoEnContenedor

                        _Err = False
                        _ErrorStr = Nothing

                    Else

                        _Err = Conjunto.Err
                        _ErrorStr = Conjunto.ErrorStr

                    End If
                Else

                    _Err = Conjunto.Err
                    _ErrorStr = Conjunto.ErrorStr

                End If
            ElseIf _CapacidadUbicacion = "PIEZA" Then
                ' Unlike the CONJUNTO branch, the PIEZA and VOLUMEN branches do not reset _Err on
                ' success; they only copy an error.
                _CuentaConjuntoPorUbicacionEnDestino = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicCantidadReal, Conjunto_Class.TipoCuenta.CuentaPallet)
                If Conjunto.Err Then
                    _Err = Conjunto.Err
                    _ErrorStr = Conjunto.ErrorStr
                End If
            ElseIf _CapacidadUbicacion = "VOLUMEN" Then

                'REQ-073.
                _CuentaConjuntoPorUbicacionEnDestino = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CadenaCuentaXUbicVolumenReal, Conjunto_Class.TipoCuenta.CuentaPallet)
                If Conjunto.Err Then
                    _Err = Conjunto.Err
                    _ErrorStr = Conjunto.ErrorStr
                End If

            End If

        Else

            ' If the configuration cannot be loaded, _CapacidadUbicacion keeps its previous value
            ' and the result stays 0.
            _Err = ConfiguracionBodegaCompania.Err
            _ErrorStr = ConfiguracionBodegaCompania.ErrorStr

        End If

        ConfiguracionBodegaCompania = Nothing

        Conjunto = Nothing

    End Function

    ''' <summary>
    ''' Returns through the ByRef arguments the Cantidad and UnidadXCaja of the first pending task
    ''' Conjunto bound for the destination with the same compañía and product. Both are set to 0
    ''' when there is none. On any failure the arguments are left as the caller passed them and _Err
    ''' is set.
    ''' </summary>
    Protected Sub _CantidadUnidadXCajaConjuntoTareaEnDestino(ByRef dCantidad As Double, ByRef dUnidadXCaja As Double)

        ' ======================== OBTIENE LA CANTIDAD DE UNA UBICACION DESTINO
        ' ========================================================================

        Dim ConjuntoTarea As ConjuntoTarea_Class
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim dsConjuntoTarea As DataSet
        Dim dtConjuntoTarea As DataTable


        ConjuntoTarea = New ConjuntoTarea_Class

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

                ' Only the first row is read; any further matching task rows are not looked at.
                ConjuntoTarea.IDConjunto = dtConjuntoTarea.Rows(0)("IDConjunto")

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

        ' The object references are released before the DataSet and DataTable are disposed; both
        ' data objects may still be Nothing after a failed query.
        ConjuntoTarea = Nothing
        Conjunto = Nothing

        If Not dsConjuntoTarea Is Nothing Then

            dsConjuntoTarea.Dispose()
            dsConjuntoTarea = Nothing

        End If

        If Not dtConjuntoTarea Is Nothing Then

            dtConjuntoTarea.Dispose()
            dtConjuntoTarea = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Stored-stock counterpart of the method above. It reads Cantidad and UnidadXCaja from the
    ''' first Conjunto row at the destination for the same compañía and product, returns 0 and 0
    ''' when there is none, and leaves the arguments unchanged on a query failure.
    ''' </summary>
    Protected Sub _CantidadUnidadXCajaConjuntoEnDestino(ByRef dCantidad As Double, ByRef dUnidadXCaja As Double)

        ' ======================== OBTIENE LA CANTIDAD DE UNA UBICACION DESTINO
        ' ========================================================================

        Dim Conjunto As Conjunto_Class
        Dim dsConjunto As DataSet
        Dim dtConjunto As DataTable


        Conjunto = New Conjunto_Class

        Conjunto.Comando = _Conjunto.Comando
        Conjunto.IDBodega = _Ubicacion.IDBodega
        Conjunto.IDUbicacion = _Ubicacion.IDUbicacion
        Conjunto.IDCompania = _Conjunto.IDCompania
        Conjunto.IDProducto = _Conjunto.IDProducto
        dsConjunto = Conjunto.SeleccionaBuscaGeneral(False)
        If Not Conjunto.Err Then

            dtConjunto = dsConjunto.Tables(0)

            If dtConjunto.Rows.Count > 0 Then

                ' The values pass through the Conjunto object's properties before reaching the
                ' ByRef arguments, so they take that object's property types.
                Conjunto.Cantidad = dtConjunto.Rows(0)("Cantidad")
                Conjunto.UnidadXCaja = dtConjunto.Rows(0)("UnidadXCaja")

                dCantidad = Conjunto.Cantidad
                dUnidadXCaja = Conjunto.UnidadXCaja

            Else

                dCantidad = 0
                dUnidadXCaja = 0

            End If

        Else

            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr

        End If

        Conjunto = Nothing

        If Not dsConjunto Is Nothing Then

            dsConjunto.Dispose()
            dsConjunto = Nothing

        End If

        If Not dtConjunto Is Nothing Then

            dtConjunto.Dispose()
            dtConjunto = Nothing

        End If

    End Sub


    ''' <summary>
    ''' Loads the incoming product's criteria for the destination's uso and tipo and writes them
    ''' into element 0 of the caller's array. The array must have at least one element. A successful
    ''' call does not clear _Err; a failure leaves element 0 as it was.
    ''' </summary>
    Protected Sub _DatosCriterioAlmacenaje(ByRef ArregloCriterioAlmacenaje() As Criterio)

        ' ======================== OBTIENE EL CRITERIO DE ALMACENAJE EN DESTINO
        ' ========================================================================


        Dim CriterioAlmacenaje As CriterioAlmacenaje_Class


        CriterioAlmacenaje = New CriterioAlmacenaje_Class

        CriterioAlmacenaje.IDBodega = _Conjunto.IDBodega
        CriterioAlmacenaje.IDCompania = _Conjunto.IDCompania
        CriterioAlmacenaje.IDUsoUbicacion = _Ubicacion.IDUsoUbicacion
        CriterioAlmacenaje.IDTipoUbicacion = _Ubicacion.IDTipoUbicacion
        CriterioAlmacenaje.IDProducto = _Conjunto.IDProducto
        CriterioAlmacenaje.SeleccionaProceso()
        If Not CriterioAlmacenaje.Err Then

            ' Element 0 is updated in place through the array, so the change is visible to the
            ' caller.
            ArregloCriterioAlmacenaje(0).Reinicia()
            ArregloCriterioAlmacenaje(0).AsignaDeClase(CriterioAlmacenaje)

        Else

            _Err = CriterioAlmacenaje.Err
            _ErrorStr = CriterioAlmacenaje.ErrorStr

        End If

        CriterioAlmacenaje = Nothing

    End Sub

#End Region

#End Region

#End Region

End Class
