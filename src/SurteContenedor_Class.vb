''' <summary>
''' Moves a pallet (conjunto) out of a container by two routes. The first is a pick that generates
''' its own shipment and outbound document. The second is a transfer into the warehouse that zeroes
''' the pallet and books it in again through a new inbound document. Each public entry point opens
''' one database transaction and passes it to private steps in a fixed order; each step records
''' failures in the inherited _Err and _ErrorStr fields, and the next step runs only when no error
''' is set. The caller fills the properties first as shared input, and the entry point commits on
''' success or rolls back otherwise.
''' </summary>
Public Class SurteContenedor_Class
    Inherits ErrorGenerica_Class

#Region "ENUMERACIONES"
    'ENUMERACIONES---------------------------------------------------------------------------------
#Region "ENTIDAD CONJUNTO / INVENTARIO"

    ''' <summary>
    ''' Set on both the new inbound document and its single line, so a pallet moved from a container
    ''' into the warehouse starts as pending receipt.
    ''' </summary>
    Private Enum EstadoIngreso 'IDEstadoIngreso smallint
        PorRecibir = 1
    End Enum

    ''' <summary>
    ''' GeneracionPorSurtido tags the outbound line built during a pick; TraspasoContenedorAAlmacen
    ''' tags the inbound document built when a pallet enters the warehouse.
    ''' </summary>
    Private Enum Procedencia 'IDProcedencia int
        GeneracionPorSurtido = 6
        TraspasoContenedorAAlmacen = 7
    End Enum

    ''' <summary>
    ''' Passed together with ClaseMotivoAjuste.Ajuste to the zero adjustment that empties the pallet
    ''' before it is booked in again.
    ''' </summary>
    Private Enum MotivoAjuste 'IDMotivoAjuste int 
        SustitucionPorIngresoContenedorAAlmacen = -1
    End Enum

    Private Enum ClaseMotivoAjuste 'IDTipoMotivoAjuste smallint
        Ajuste = 1
    End Enum

    ''' <summary>
    ''' _ApartaAnden reserves a dock only from Libre, moving it to Ocupado; Ocupado, Bloqueado and
    ''' Reservado each stop the operation with their own message.
    ''' </summary>
    Private Enum EstadoAnden 'IDEstadoAnden smallint
        Libre = 1
        Ocupado = 2
        Bloqueado = 3
        Reservado = 4
    End Enum

#End Region

#Region "TABLAS AUXILIARES"

    ''' <summary>
    ''' Stamped as the equipment on the pallet transaction written during a pick.
    ''' </summary>
    Private Enum Equipo
        EquipoLORSANIX = -1
    End Enum

#End Region

#Region "CONSTANTES ADICIONALES USADAS EN TABLAS RECEPCION"
    ''' <summary>
    ''' Backorder type written on the header of the outbound document generated for a pick.
    ''' </summary>
    Private Enum TipoBackorder 'IDTipoBackorder int
        PedidosCompletos = 1
    End Enum

    ''' <summary>
    ''' SurtidoCompleto goes on the generated outbound line and Surtido on the generated shipment
    ''' line.
    ''' </summary>
    Private Enum EstadoSurtido
        SurtidoCompleto = 3
        Surtido = 6
    End Enum

    ''' <summary>
    ''' This enum and the next three fill the fixed type and state values of the reception record
    ''' created when a pallet enters the warehouse.
    ''' </summary>
    Private Enum EstadoOperacion
        Cargado = 1
    End Enum

    Private Enum TipoRecepcion
        Descarga = 1
    End Enum

    Private Enum SubTipoRecepcion
        Generica = -1
    End Enum

    Private Enum EstadoRecepcion
        ConfirmacionAnden = 2
    End Enum

    ''' <summary>
    ''' The pick record state is assigned as the literal 7 in _GuardaRegistroSurtido, the same
    ''' number as CargadoListoCierre; inside that method a local variable with this enum's name
    ''' hides it.
    ''' </summary>
    Private Enum RegistroSurtido
        CargadoListoCierre = 7
    End Enum
#End Region

#Region "TABLA AUXILIARES GRUPOS Y POSICIONES"
    ''' <summary>
    ''' Grouping type written on the single shipment line built for a pick.
    ''' </summary>
    Private Enum TipoAgrupacion 'Constante que se usa para el enum de la tabla MaestroGrupos
        Consolidado = 1
    End Enum
#End Region

    ''' <summary>
    ''' State written on the generated shipment line.
    ''' </summary>
    Private Enum EstadoEmbarque 'constante que se usa para la tabla Maestro Estados Embarque 
        SurtidoCargandoListoCierre = 6
    End Enum

    ''' <summary>
    ''' Surtido is the type of the pallet transaction recorded for a pick; RegistroEntrada is the
    ''' type of the reception transaction recorded when a pallet enters the warehouse.
    ''' </summary>
    Private Enum TipoTransaccion 'IDTipoTransaccion int
        CreaConjunto = 1
        Surtido = 5
        RegistroEntrada = 37
    End Enum

#End Region

#Region "DECLARACION DE VARIABLES"
    'DECLARACIONES---------------------------------------------------------------------------------
#Region "PROPIEDADES"
    ''' <summary>
    ''' Warehouse and company that key the sequences for the generated shipment and outbound
    ''' document (the pick label uses the warehouse alone); the inbound steps take these values from
    ''' the pallet or the original document instead.
    ''' </summary>
    Private _IDBodega As Integer
    Private _IDCompania As Integer

    ''' <summary>
    ''' Product written on the generated outbound line; it comes from this property, not from the
    ''' pallet being picked.
    ''' </summary>
    Private _IDProducto As String

    Private _IDTipoSalida As Integer
    Private _IDDestino As String
    ''' <summary>
    ''' Pallet the operation works on; both entry points read it first and fail with a "no longer
    ''' exists" message when that lookup reports an error.
    ''' </summary>
    Private _IDConjunto As String
    ''' <summary>
    ''' Container text placed first in the observation of the generated shipment and its line.
    ''' </summary>
    Private _IDContenedor As String

    ''' <summary>
    ''' Quantity to pick; rounded to nDECIMALES on every set and get, and compared with the pallet
    ''' quantity to choose a full or a partial pick.
    ''' </summary>
    Private _CantidadSurtir As Double
    ''' <summary>
    ''' Plates are appended to the shipment observations only when not empty.
    ''' </summary>
    Private _Placas As String

    Private _DocumentoReferencia As String
    Private _IDUsuario As String
    Private _IDRol As Integer
    ''' <summary>
    ''' Target location for the picked pallet; 0 means the pallet keeps the location it already has,
    ''' in the task, the pallet move and the pick record.
    ''' </summary>
    Private _IDUbicacionDestino As Int64
    ''' <summary>
    ''' Dock to reserve. The pick skips the reservation when this is 0, while the warehouse entry
    ''' attempts it without that check.
    ''' </summary>
    Private _IDAnden As Integer
    Private _IDTipoEmbarque As Integer
    ''' <summary>
    ''' Handed unchanged to Ingreso.CreaIngresoDetalle when the pallet is booked into the warehouse,
    ''' as is IDTipoContenedor.
    ''' </summary>
    Private _IDArmado As Integer
    ''' <summary>
    ''' Selects the ingress configuration and the label generation when entering the warehouse; the
    ''' new inbound document itself copies its ingress type from the original document.
    ''' </summary>
    Private _IDTipoIngreso As Integer
    Private _IDTipoContenedor As Integer

#End Region
#Region "PARAMETROS SALIDA"
    ''' <summary>
    ''' Output of _CreaRecepcionSP, stored by _ControlaAsignaDocto and read by
    ''' _CreaRecepcionDoctoIngreso, so the reception must exist before the link is written.
    ''' </summary>
    Private _IDRecepcionTransporte As String
#End Region
#End Region

#Region "PROPIEDADES"
    'PROPIEDADES-------------------------------------------------------------------------------------
    Public Property IDBodega() As Integer
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            IDProducto = _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDTipoSalida() As Integer
        Get
            IDTipoSalida = _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            IDDestino = _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property

    Public Property IDConjunto() As String
        Get
            IDConjunto = _IDConjunto
        End Get
        Set(ByVal Value As String)
            _IDConjunto = Value
        End Set
    End Property

    Public Property IDContenedor() As String
        Get
            IDContenedor = _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property

    Public Property CantidadSurtir() As Double
        Get
            ' Math.Round defaults to round-half-to-even and is applied on both set and get; if
            ' nDECIMALES were 2, setting 3.456 would store and return 3.46.
            CantidadSurtir = System.Math.Round(_CantidadSurtir, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadSurtir = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Placas() As String
        Get
            Placas = _Placas
        End Get
        Set(ByVal Value As String)
            _Placas = Value
        End Set
    End Property

    Public Property DocumentoReferencia() As String
        Get
            DocumentoReferencia = _DocumentoReferencia
        End Get
        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Public Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    ''' <summary>
    ''' Int64 unlike the other IDs; 0 is the "no destination" value the pick steps test for.
    ''' </summary>
    Public Property IDUbicacionDestino() As Int64
        Get
            IDUbicacionDestino = _IDUbicacionDestino
        End Get
        Set(ByVal Value As Int64)
            _IDUbicacionDestino = Value
        End Set
    End Property

    Public Property IDAnden() As Integer
        Get
            IDAnden = _IDAnden
        End Get
        Set(ByVal Value As Integer)
            _IDAnden = Value
        End Set
    End Property

    Public Property IDTipoEmbarque() As Integer
        Get
            IDTipoEmbarque = _IDTipoEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDTipoEmbarque = Value
        End Set
    End Property
    Public Property IDArmado() As Integer
        Get
            IDArmado = _IDArmado
        End Get
        Set(ByVal Value As Integer)
            _IDArmado = Value
        End Set
    End Property
    Public Property IDTipoIngreso() As Integer
        Get
            IDTipoIngreso = _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property
    Public Property IDTipoContenedor() As Integer
        Get
            IDTipoContenedor = _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property

#End Region

#Region "METODOS PARA SS#"

    ''' <summary>
    ''' Subtracts a picked quantity from the source pallet by sending it negated through the Ajusta
    ''' modification; picking 4 sends -4. The result is Not Err, the inherited error state, not only
    ''' the outcome of this update, and the caller checks the error state rather than the result.
    ''' </summary>
    Private Function _AjustaConjunto(ByVal _IDConjunto As String, _
                                     ByVal _CantidadDocumento As Double, _
                                    ByRef _TransaccionDB As Object) As Boolean


        ' A fresh pallet object keyed only by ID is enough for this adjustment.
        Dim Conjunto As New Conjunto_Class
        Conjunto.Comando = _TransaccionDB.Cmd
        Conjunto.IDConjunto = _IDConjunto
        Conjunto.Cantidad = _CantidadDocumento * -1
        Conjunto.Modifica(Conjunto_Class.TipoModificacion.Ajusta)

        If Conjunto.Err Then
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing

        Return Not (Err)
    End Function

    ''' <summary>
    ''' Builds the split-off pallet for a partial pick inside _ConjuntoAux, which the caller passes
    ''' in and reads afterwards, so the new IDConjunto reaches the caller through that object. It
    ''' copies the source pallet, then overrides location, quantity, label and origin before taking
    ''' a new ID from the pallet sequence of the source's warehouse and company.
    ''' </summary>
    Private Sub _CreaNuevoConjunto(ByVal _Conjunto As Conjunto_Class, _
                                   ByVal _EtiquetaSurtido As String, _
                                   ByVal _ConjuntoAux As Conjunto_Class, _
                                   ByVal _CantidadSurtida As Double, _
                                   ByVal _TransaccionDB As Object)

        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        Dim Conjunto As Conjunto_Class = _ConjuntoAux


        Conjunto.Copia(_Conjunto)
        ' The new pallet starts with no location; with IDUbicacionDestino 0, _EliminarConjunto
        ' then writes this 0 into the pallet's location and, when it inserts a new task, into the
        ' task as well.
        Conjunto.IDUbicacion = 0
        Conjunto.Cantidad = _CantidadSurtida
        Conjunto.EtiquetaMaestra = _EtiquetaSurtido
        ' Links the split pallet back to the pallet it was taken from.
        Conjunto.ConjuntoOrigen = _Conjunto.IDConjunto
        Conjunto.Observacion = "Creacion de conjunto por division en surtido"

        oSecuencia.IDBodega = _Conjunto.IDBodega
        oSecuencia.IDCompania = _Conjunto.IDCompania

        Conjunto.IDConjunto = oSecuencia.GeneraSecuencia()

        ' Inserts only with a valid new ID; on a sequence error the copy is not saved and the
        ' sequence error is passed to the caller.
        If oSecuencia.Err = False Then
            Conjunto.Comando = _TransaccionDB.Cmd
            Conjunto.Agrega()
            If Conjunto.Err Then
                _Err = Conjunto.Err
                _ErrorStr = Conjunto.ErrorStr
            End If
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If

        oSecuencia = Nothing

    End Sub
    ''' <summary>
    ''' Marks a picked pallet with a task, then moves and labels it; no row is removed here. The
    ''' existing task is looked up first; any lookup error is treated as "no task yet" and a new
    ''' task is inserted, otherwise the found task is updated. Task type 8 and task state 9 are the
    ''' same in both branches.
    ''' </summary>
    Private Sub _EliminarConjunto(ByVal _EtiquetaSurtido As String, _
                                  ByVal _Conjunto As Conjunto_Class, _
                                  ByRef _TransaccionDB As Object)
        ' ConjuntoTarea holds the pallet's task; Conjunto is a separate object keyed by ID for the
        ' location and label updates, so the _Conjunto argument itself is not changed.
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim Conjunto As New Conjunto_Class

        ConjuntoTarea.Comando = _TransaccionDB.cmd
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto

        ConjuntoTarea.SeleccionaProceso()

        If ConjuntoTarea.Err Then

            ConjuntoTarea.IDTipoTarea = 8
            ConjuntoTarea.IDBodega = _Conjunto.IDBodega
            ' A new task starts at the destination when one is given, otherwise at the pallet's
            ' current location.
            If (IDUbicacionDestino = 0) Then
                ConjuntoTarea.IDUbicacionActual = _Conjunto.IDUbicacion
            Else
                ConjuntoTarea.IDUbicacionActual = IDUbicacionDestino
            End If
            ConjuntoTarea.IDEstadoTarea = 9
            ConjuntoTarea.Agrega()
        Else

            ConjuntoTarea.IDTipoTarea = 8
            ConjuntoTarea.IDEstadoTarea = 9
            ' In the update branch only the type and state are assigned before Modifica; the
            ' location stays as the lookup loaded it.
            ConjuntoTarea.Modifica()
        End If

        ' Whether the task row was inserted or updated, the pallet then takes its location and the
        ' pick label.
        If Not ConjuntoTarea.Err Then

            Conjunto.Comando = _TransaccionDB.cmd
            Conjunto.IDConjunto = _Conjunto.IDConjunto
            ' Same destination rule as the task: a nonzero IDUbicacionDestino wins, otherwise the
            ' pallet's own location is written back.
            If (IDUbicacionDestino <> 0) Then
                Conjunto.IDUbicacion = IDUbicacionDestino
            Else
                Conjunto.IDUbicacion = _Conjunto.IDUbicacion
            End If

            ' The label is written only after the location update succeeds, so a failed move
            ' leaves the label unchanged.
            Conjunto.Modifica(Conjunto_Class.TipoModificacion.Ubicacion)

            If Not Conjunto.Err Then
                Conjunto.EtiquetaMaestra = _EtiquetaSurtido
                Conjunto.Modifica(Conjunto_Class.TipoModificacion.EtiquetaMaestra)

                If Conjunto.Err Then
                    _Err = Conjunto.Err
                    _ErrorStr = Conjunto.ErrorStr
                End If
            Else
                _Err = Conjunto.Err
                _ErrorStr = Conjunto.ErrorStr
            End If

        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

        ConjuntoTarea = Nothing
        Conjunto = Nothing

    End Sub
    ''' <summary>
    ''' Applies a pick to stock. A full pick moves and labels the whole pallet. A partial pick
    ''' creates a new pallet with the picked quantity, moves and labels that one, then lowers the
    ''' source. Example: source 10, pick 4: a new pallet of 4 gets the label and the source receives
    ''' an Ajusta of -4. Each stage runs only if the previous one left no error.
    ''' </summary>
    Private Sub _AfectaConjunto(ByVal _Conjunto As Conjunto_Class, _
                                ByVal _CantidadSurtida As Double, _
                                ByVal _EtiquetaSurtido As String, _
                                ByVal _DetalleSalida As DetalleSalida_Class, _
                                ByVal _TipoSurtido As String, _
                                ByRef _TransaccionDB As Object)


        ' Filled by _CreaNuevoConjunto and then handed to _EliminarConjunto, so the new pallet's
        ' ID carries over between the two calls.
        Dim ConjuntoAux As New Conjunto_Class


        ' Compares with the exact text "Completo" set by _RegistraSurtido; any other value,
        ' including "Parcial", takes the split path.
        If (_TipoSurtido = "Completo") Then

            _EliminarConjunto(_EtiquetaSurtido, _Conjunto, _TransaccionDB)

        Else

            Call _CreaNuevoConjunto(_Conjunto, _EtiquetaSurtido, ConjuntoAux, _CantidadSurtida, _TransaccionDB)

            If Not Err Then

                Call _EliminarConjunto(_EtiquetaSurtido, ConjuntoAux, _TransaccionDB)
                If Not Err Then
                    Call _AjustaConjunto(_Conjunto.IDConjunto, _CantidadSurtida, _TransaccionDB)
                End If
            End If

        End If
        ConjuntoAux = Nothing


    End Sub
    ''' <summary>
    ''' Writes the pick record that ties the pallet's product and location to the generated outbound
    ''' line and shipment line, with the picked quantity and the pick label. Weight, volume,
    ''' container type, lot and packing fields are left blank or 0, and stock assignment and
    ''' internal pick are both "NO".
    ''' </summary>
    Private Function _GuardaRegistroSurtido(ByVal _Conjunto As Conjunto_Class, _
                                            ByVal _EtiquetaSurtido As String, _
                                            ByVal _DetalleSalida As DetalleSalida_Class, _
                                            ByVal _CantidadDocumento As Double, _
                                            ByRef _TransaccionDB As Object) As Boolean
        Dim RegistroSurtido As New RegistroSurtido_Class
        RegistroSurtido.IDDocumentoSalida = _DetalleSalida.IDDocumentoSalida
        RegistroSurtido.IDDetalleSalida = _DetalleSalida.IDDetalleSalida
        RegistroSurtido.IDSubDetalleSalida = _DetalleSalida.IDSubDetalleSalida
        RegistroSurtido.FechaHoraSurtido = Now()


        RegistroSurtido.IDCompania = _Conjunto.IDCompania
        RegistroSurtido.IDProducto = _Conjunto.IDProducto
        RegistroSurtido.IDBodega = _Conjunto.IDBodega
        ' Same location rule as _EliminarConjunto: a nonzero IDUbicacionDestino, otherwise the
        ' pallet's location as it was read before the pick.
        If (IDUbicacionDestino <> 0) Then
            RegistroSurtido.IDUbicacionActual = IDUbicacionDestino
        Else
            RegistroSurtido.IDUbicacionActual = _Conjunto.IDUbicacion
        End If
        ' 7 is the same number as RegistroSurtido.CargadoListoCierre.
        RegistroSurtido.IDEstadoRegistroSurtido = 7
        RegistroSurtido.IDUsuario = Nothing
        RegistroSurtido.IDEquipo = 0
        RegistroSurtido.IDEmbarque = _DetalleSalida.IDEmbarque
        RegistroSurtido.IDDetalleEmbarque = _DetalleSalida.IDDetalleEmbarque
        RegistroSurtido.CantidadSurtida = _CantidadDocumento
        RegistroSurtido.EtiquetaMaestra = _EtiquetaSurtido
        RegistroSurtido.EtiquetaEmpaque = Nothing
        RegistroSurtido.Peso = 0
        RegistroSurtido.Volumen = 0
        RegistroSurtido.IDEstadoCalidad = _DetalleSalida.IDEstadoCalidad
        RegistroSurtido.IDTipoContenedor = 0
        RegistroSurtido.IDTipoLote = Nothing
        RegistroSurtido.Lote = Nothing
        RegistroSurtido.UnidadXCaja = 0
        RegistroSurtido.CajaXConjunto = 0
        RegistroSurtido.AsignaExistencias = "NO"
        RegistroSurtido.SurtidoInterno = "NO"
        ' The raw destination is also stored, so a 0 here records that no destination was given.
        RegistroSurtido.IDUbicacionDestino = IDUbicacionDestino
        RegistroSurtido.IDAnden = IDAnden
        RegistroSurtido.Comando = _TransaccionDB.Cmd
        RegistroSurtido.Agrega()

        If RegistroSurtido.Err Then
            _Err = RegistroSurtido.Err
            _ErrorStr = RegistroSurtido.ErrorStr
        End If

        RegistroSurtido = Nothing

        ' Returns Not _Err directly, while _AjustaConjunto reads Err.
        Return Not (_Err)
    End Function
    ''' <summary>
    ''' Logs a pallet transaction of the given type linked to the outbound line. Pallet fields are
    ''' copied from the object as the caller holds it, then Cantidad is overridden with the document
    ''' quantity; during a pick this runs before any stock change.
    ''' </summary>
    Private Function _RegistraTransaccionConjunto(ByVal _Conjunto As Conjunto_Class, _
                                                  ByVal _DetalleSalida As DetalleSalida_Class, _
                                                  ByVal _CantidadDocumento As Double, _
                                                  ByVal _IDTipoTransaccion As Integer, _
                                                  ByRef _TransaccionDB As Object) As Boolean

        Dim TransConjunto As New TransConjunto_Class
        TransConjunto.CopiaConjunto(_Conjunto)
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.FechaHora = Now()
        TransConjunto.IDTipoTransaccion = _IDTipoTransaccion
        TransConjunto.IDDocumentoSalida = _DetalleSalida.IDDocumentoSalida
        TransConjunto.IDDetalleSalida = _DetalleSalida.IDDetalleSalida
        TransConjunto.IDSubdetalleSalida = _DetalleSalida.IDSubDetalleSalida
        TransConjunto.Cantidad = _CantidadDocumento
        TransConjunto.IDRol = IDRol
        TransConjunto.IDEquipo = Equipo.EquipoLORSANIX
        TransConjunto.Comando = _TransaccionDB.Cmd
        TransConjunto.Agrega()

        If TransConjunto.Err Then
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If

        TransConjunto = Nothing

        Return Not (_Err)

    End Function

    ''' <summary>
    ''' Decides how much of the pallet to pick and runs the pick in order: transaction log, pick
    ''' record, then the stock change. Nothing runs when the pallet object carries an error.
    ''' _CantidadADescontar is ByRef but only read here.
    ''' </summary>
    Private Sub _RegistraSurtido(ByVal _Conjunto As Conjunto_Class, _
                                 ByVal _EtiquetaSurtido As String, _
                                 ByVal _DocumentoSalida As DocumentoSalida_Class, _
                                 ByVal _DetalleSalida As DetalleSalida_Class, _
                                 ByVal _Embarque As Embarque_Class, _
                                 ByVal _DetalleEmbarque As DetalleEmbarque_Class, _
                                 ByRef _CantidadADescontar As Double, _
                                 ByRef _TransaccionDB As Object)


        If Not (_Conjunto.Err) Then

            Dim _CantidadConjunto As Double
            Dim _CantidadSurtida As Double
            Dim _TipoSurtido As String

            _CantidadConjunto = _Conjunto.Cantidad


            ' Equal counts as full. Pallet 10 with 12 requested: full, 10 picked. Pallet 10 with
            ' 10 requested: full, 10 picked. Pallet 10 with 4 requested: partial, 4 picked.
            If (_CantidadConjunto <= _CantidadADescontar) Then
                _CantidadSurtida = _CantidadConjunto
                _TipoSurtido = "Completo"
            Else
                _CantidadSurtida = _CantidadADescontar
                _TipoSurtido = "Parcial"
            End If

            Dim _CantidadDocumento As Double


            _CantidadDocumento = _CantidadSurtida

            ' The pick record is written only when the transaction was logged; the stock change
            ' below checks Err, which also covers a failed pick record.
            If _RegistraTransaccionConjunto(_Conjunto, _DetalleSalida, _CantidadDocumento, TipoTransaccion.Surtido, _TransaccionDB) Then

                Call _GuardaRegistroSurtido(_Conjunto, _EtiquetaSurtido, _DetalleSalida, _CantidadDocumento, _TransaccionDB)
            End If

            If Not Err Then
                Call _AfectaConjunto(_Conjunto, _CantidadDocumento, _EtiquetaSurtido, _DetalleSalida, _TipoSurtido, _TransaccionDB)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes a new master label number from the label sequence keyed by IDBodega only and registers
    ''' it with label type -1. The number is returned through the ByRef argument even when the
    ''' sequence reports an error, so callers test Err rather than the string.
    ''' </summary>
    Private Sub _CreaEtiquetaSurtido(ByRef EtiquetaSurtido As String)

        Dim SecuenciaEtiquetaMaestra As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra)
        Dim EtiquetaMaestra As New EtiquetaMaestra_Class

        SecuenciaEtiquetaMaestra.IDBodega = IDBodega
        EtiquetaSurtido = SecuenciaEtiquetaMaestra.GeneraSecuencia

        If Not SecuenciaEtiquetaMaestra.Err Then

            EtiquetaMaestra.EtiquetaMaestra = EtiquetaSurtido
            EtiquetaMaestra.IDBodega = IDBodega
            EtiquetaMaestra.IDTipoEtiquetaMaestra = -1
            EtiquetaMaestra.Agrega()

            If EtiquetaMaestra.Err Then
                _Err = EtiquetaMaestra.Err
                _ErrorStr = EtiquetaMaestra.ErrorStr
            End If
        Else
            _Err = SecuenciaEtiquetaMaestra.Err
            _ErrorStr = SecuenciaEtiquetaMaestra.ErrorStr
        End If

        EtiquetaMaestra = Nothing
        SecuenciaEtiquetaMaestra = Nothing
    End Sub
    ''' <summary>
    ''' Builds the outbound document header from the properties, then its single line linked to the
    ''' shipment line that _CreaEmbarque filled, so that method must run first. All three dates are
    ''' Today. The line is written only when the header insert succeeds.
    ''' </summary>
    Private Sub _CreaDocumentoSalida(ByVal _DetalleEmbarque As DetalleEmbarque_Class, _
                                     ByVal _DocumentoSalida As DocumentoSalida_Class, _
                                     ByVal _DetalleSalida As DetalleSalida_Class, _
                                     ByVal _TransaccionDB As Object)

        ' The document number comes from the outbound sequence of IDBodega and IDCompania.
        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoSalida)

        oSecuencia.IDBodega = IDBodega
        oSecuencia.IDCompania = IDCompania

        _DocumentoSalida.IDDocumentoSalida = oSecuencia.GeneraSecuencia()

        If Not (oSecuencia.Err) Then
            _DocumentoSalida.Comando = _TransaccionDB.Cmd
            _DocumentoSalida.IDBodega = IDBodega
            _DocumentoSalida.IDCompania = IDCompania
            _DocumentoSalida.IDTipoSalida = IDTipoSalida
            _DocumentoSalida.IDDestino = IDDestino
            _DocumentoSalida.IDTipoBackOrder = TipoBackorder.PedidosCompletos 'constante que se usa para el tipo de backorder en la tabla de TipoDocumentoSalida
            _DocumentoSalida.DocumentoReferencia = DocumentoReferencia
            _DocumentoSalida.FechaDocumento = Today
            _DocumentoSalida.FechaInicio = Today
            _DocumentoSalida.FechaFin = Today

            _DocumentoSalida.Agrega()

            If Not (_DocumentoSalida.Err) Then

                _DetalleSalida.Comando = _TransaccionDB.Cmd
                _DetalleSalida.IDDocumentoSalida = _DocumentoSalida.IDDocumentoSalida
                ' The generated document always has a single line, 1/1. It is recorded as required
                ' for the full CantidadSurtir and as picked for no more than the pallet holds.
                _DetalleSalida.IDDetalleSalida = 1
                _DetalleSalida.IDSubDetalleSalida = 1
                _DetalleSalida.IDCompania = IDCompania
                _DetalleSalida.IDProducto = IDProducto
                _DetalleSalida.IDEstadoCalidad = "A"
                _DetalleSalida.IDEstadoSurtido = EstadoSurtido.SurtidoCompleto 'constante que se usa para el estado surtido en la tabla de DetalleSalida
                _DetalleSalida.IDProcedencia = Procedencia.GeneracionPorSurtido 'constante que se usa para la Procedencia en la tabla de DetalleSalida
                _DetalleSalida.IDEmbarque = _DetalleEmbarque.IDEmbarque
                _DetalleSalida.IDDetalleEmbarque = _DetalleEmbarque.IDDetalleEmbarque
                _DetalleSalida.SecuenciaCarga = 1
                Dim ConjuntoSurtir As New Conjunto_Class
                ConjuntoSurtir.Comando = _TransaccionDB.Cmd
                ConjuntoSurtir.IDConjunto = IDConjunto
                ' Re-reads the pallet by key through the transaction command to get its current
                ' quantity.
                ConjuntoSurtir.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                _DetalleSalida.CantidadRequerida = CantidadSurtir
                ' Requested 12 from a pallet of 10 records 10 picked; requested 4 from a pallet of
                ' 10 records 4 picked.
                _DetalleSalida.CantidadSurtida = System.Math.Min(CantidadSurtir, ConjuntoSurtir.Cantidad)
                ConjuntoSurtir = Nothing
                _DetalleSalida.Agrega()

                If (_DetalleSalida.Err) Then
                    _Err = _DetalleSalida.Err
                    _ErrorStr = _DetalleSalida.ErrorStr
                End If

            Else
                _Err = _DocumentoSalida.Err
                _ErrorStr = _DocumentoSalida.ErrorStr
            End If
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If

        oSecuencia = Nothing
    End Sub

    ''' <summary>
    ''' Builds a shipment with one line (ID 1) for the pick, both keyed by a new number from the
    ''' shipment sequence of IDBodega and IDCompania. The line takes the dock, the plates and fixed
    ''' states, with truck and floor loading set to "NO". Header and line carry the same observation
    ''' text.
    ''' </summary>
    Private Sub _CreaEmbarque(ByVal _IDContenedor As String, _
                              ByVal _Embarque As Embarque_Class, _
                              ByVal _DetalleEmbarque As DetalleEmbarque_Class, _
                              ByVal _TransaccionDB As Object)

        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmbarque)

        oSecuencia.IDBodega = IDBodega
        oSecuencia.IDCompania = IDCompania

        _Embarque.IDEmbarque = oSecuencia.GeneraSecuencia()

        If Not (oSecuencia.Err) Then
            _Embarque.Comando = _TransaccionDB.Cmd
            _Embarque.IDBodega = IDBodega
            _Embarque.IDCompania = IDCompania
            _Embarque.IDTipoEmbarque = IDTipoEmbarque
            _Embarque.FechaSurtido = Today
            ' The observation joins container, reference document and, when present, plates with
            ' commas, e.g. "C1,R9,ABC" with plates or "C1,R9" without.
            _Embarque.Observacion = IDContenedor & "," & DocumentoReferencia
            ' In Visual Basic, a string compared with = Nothing is also equal to "", so empty
            ' plates are skipped as well.
            If Not (Placas = Nothing) Then
                _Embarque.Observacion &= "," & Placas
            End If

            _Embarque.Agrega()

            If Not (_Embarque.Err) Then

                _DetalleEmbarque.Comando = _TransaccionDB.Cmd
                _DetalleEmbarque.IDEmbarque = _Embarque.IDEmbarque
                _DetalleEmbarque.IDDetalleEmbarque = 1
                _DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre 'Constante que se usa para el estado del embarque en la tabla Detalle Embarque
                _DetalleEmbarque.IDTipoAgrupacion = TipoAgrupacion.Consolidado
                _DetalleEmbarque.IDEstadoSurtido = EstadoSurtido.Surtido 'constante que se usa para el estado en la tabla de Detalle Embarque
                _DetalleEmbarque.Placas = Placas
                _DetalleEmbarque.CargaCamion = "NO"
                _DetalleEmbarque.CargaPiso = "NO"
                _DetalleEmbarque.IDBodega = IDBodega
                _DetalleEmbarque.IDAnden = IDAnden
                _DetalleEmbarque.Observacion = IDContenedor & "," & DocumentoReferencia
                _DetalleEmbarque.Nota1 = "SIN_ETIQUETA_MAESTRA"
                If Not (Placas = Nothing) Then
                    _DetalleEmbarque.Observacion &= "," & Placas
                End If
                _DetalleEmbarque.Agrega()

                If (_DetalleEmbarque.Err) Then
                    _Err = _DetalleEmbarque.Err
                    _ErrorStr = _DetalleEmbarque.ErrorStr
                End If

            Else
                _Err = _Embarque.Err
                _ErrorStr = _Embarque.ErrorStr
            End If
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If

        oSecuencia = Nothing

    End Sub
    ''' <summary>
    ''' Reads the dock for IDBodega and IDAnden and marks it Ocupado only when it is Libre. The
    ''' other listed states set _Err with a message naming the state, so the surrounding operation
    ''' is rolled back. The update goes through the transaction's command together with the other
    ''' writes.
    ''' </summary>
    Private Sub _ApartaAnden(ByVal _TransaccionDB As Object)

        Dim Anden As New Anden_Class

        Anden.IDBodega = IDBodega
        Anden.IDAnden = IDAnden
        Anden.Comando = _TransaccionDB.Cmd
        Anden.SeleccionaProceso()

        If Not (Anden.Err) Then
            If Anden.IDEstadoAnden = EstadoAnden.Libre Then
                Anden.IDEstadoAnden = EstadoAnden.Ocupado
                Anden.Modifica(Anden_Class.TipoModificacion.EstadoAnden)
                If (Anden.Err) Then
                    _Err = Anden.Err
                    _ErrorStr = Anden.ErrorStr
                End If
            Else
                _Err = True
                Select Case Anden.IDEstadoAnden
                    Case EstadoAnden.Ocupado
                        _ErrorStr = "El anden indicado se encuentra ocupado"
                    Case EstadoAnden.Bloqueado
                        _ErrorStr = "El anden indicado se encuentra bloqueado"
                    Case EstadoAnden.Reservado
                        _ErrorStr = "El anden indicado se encuentra reservado"
                End Select
            End If
        Else
            _Err = Anden.Err
            _ErrorStr = Anden.ErrorStr
        End If

        Anden = Nothing

    End Sub

    ''' <summary>
    ''' Runs a pick in one transaction: reserve the dock when IDAnden is set, read the pallet,
    ''' create the shipment, then the outbound document linked to it, then the pick label, then
    ''' record the pick and change stock. Any error stops the remaining steps and leads to a
    ''' rollback; otherwise the transaction commits.
    ''' </summary>
    Private Sub _SurteContenedor()

        ' The step methods fill these objects and pass them along; DetalleEmbarque is written by
        ' _CreaEmbarque and read by _CreaDocumentoSalida.
        Dim Conjunto As New Conjunto_Class
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim DetalleSalida As New DetalleSalida_Class
        Dim Embarque As New Embarque_Class
        Dim DetalleEmbarque As New DetalleEmbarque_Class
        Dim _TransaccionDB As Object

        ' One transaction object is passed to every step; its Cmd is the command each entity uses
        ' for its reads and writes.
        _TransaccionDB = TipoTransaccionDB("strConnSQL")

        If (IDAnden <> 0) Then
            Call _ApartaAnden(_TransaccionDB)
        End If

        ' Nothing in this method clears the inherited error state first, so an error already set
        ' on this instance goes straight to rollback.
        If Not (Err) Then

            Conjunto.Comando = _TransaccionDB.cmd
            Conjunto.IDConjunto = IDConjunto
            Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

            If (Conjunto.Err = False) Then

                ' The shipment comes before the outbound document because the document line stores
                ' the shipment line's keys.
                Call _CreaEmbarque(Conjunto.IDContenedor, Embarque, DetalleEmbarque, _TransaccionDB)

                If Not (Err) Then

                    Call _CreaDocumentoSalida(DetalleEmbarque, DocumentoSalida, DetalleSalida, _TransaccionDB)

                    If (Err = False) Then

                        Dim EtiquetaSurtido As String

                        Call _CreaEtiquetaSurtido(EtiquetaSurtido)

                        If Not (Err) Then

                            Call _RegistraSurtido(Conjunto, EtiquetaSurtido, DocumentoSalida, DetalleSalida, Embarque, DetalleEmbarque, CantidadSurtir, _TransaccionDB)
                        End If

                    End If

                End If

                ' Reached after the inner steps whether they succeeded or not, so this one check
                ' decides commit or rollback for the shipment, document, label and pick together.
                If (Err = False) Then
                    _TransaccionDB.Commit()
                Else
                    _TransaccionDB.rollback()
                End If

            Else
                _TransaccionDB.rollback()
                _Err = True
                ' Any error from the pallet lookup is reported with this message.
                _ErrorStr = "El pallet " & IDConjunto.ToString() & " indicado ya no existe"
            End If
        Else
            _TransaccionDB.rollback()
        End If

        Conjunto = Nothing
        DocumentoSalida = Nothing
        DetalleSalida = Nothing
        Embarque = Nothing
        DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Loads the ingress configuration for the pallet's warehouse and company and for
    ''' IDTipoIngreso; its IDNivelImpresion is used later for both booking in and label printing.
    ''' </summary>
    Private Sub _Configuracioningreso(ByVal _Conjunto As Conjunto_Class, ByVal _ConfiguracionIngreso As ConfiguracionIngreso_Class)
        _ConfiguracionIngreso.IDBodega = _Conjunto.IDBodega
        _ConfiguracionIngreso.IDCompania = _Conjunto.IDCompania
        _ConfiguracionIngreso.IDTipoIngreso = IDTipoIngreso
        _ConfiguracionIngreso.SeleccionaProceso()
        If _ConfiguracionIngreso.Err Then
            _Err = _ConfiguracionIngreso.Err
            _ErrorStr = _ConfiguracionIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Links the reception stored in _IDRecepcionTransporte to an inbound document. On success it
    ''' sets _Err to False and clears _ErrorStr, resetting any earlier error state.
    ''' </summary>
    Protected Sub _CreaRecepcionDoctoIngreso(ByVal _IDDocumentoIngreso As String, _
                                       ByVal _TransaccionDB As Object)
        Dim RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class

        RecepcionDoctoIngreso.Comando = _TransaccionDB.Cmd
        RecepcionDoctoIngreso.IDRecepcionTransporte = _IDRecepcionTransporte
        RecepcionDoctoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        RecepcionDoctoIngreso.Agrega()

        If Not RecepcionDoctoIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = RecepcionDoctoIngreso.Err
            _ErrorStr = RecepcionDoctoIngreso.ErrorStr
        End If
        RecepcionDoctoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Logs the new reception as a RegistroEntrada transaction by the current user, copying its
    ''' fields from the reception object; like _CreaRecepcionDoctoIngreso, it resets _Err and
    ''' _ErrorStr on success.
    ''' </summary>
    Private Sub _AgregaTransRecepcionTransporte(ByVal Recepcion As RecepcionTransporte_Class, _
                                                ByVal _TransaccionDB As Object)

        Dim TransRecepcionTransporte As New TransRecepcionTransporte_Class

        TransRecepcionTransporte.Comando = _TransaccionDB.Cmd
        TransRecepcionTransporte.CopiaRecepcion(Recepcion)
        TransRecepcionTransporte.FechaHora = Date.Now
        TransRecepcionTransporte.IDUsuario = IDUsuario
        TransRecepcionTransporte.IDTipoTransaccion = TipoTransaccion.RegistroEntrada
        TransRecepcionTransporte.Agrega()

        If Not TransRecepcionTransporte.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransRecepcionTransporte.Err
            _ErrorStr = TransRecepcionTransporte.ErrorStr
        End If
        TransRecepcionTransporte = Nothing
    End Sub
    ''' <summary>
    ''' Creates an unloading reception at the IDAnden dock with fixed type and state values and
    ''' blank transport data, logs it, and returns its ID. The ID is returned only when both the
    ''' insert and the log succeed; otherwise the result is Nothing and the error is left in _Err.
    ''' </summary>
    Private Function _CreaRecepcionSP(ByVal _DocumentoIngreso As DocumentoIngreso_Class, _
                                     ByVal _TransaccionDB As Object) As String

        Dim SeleccionaDato As String
        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaRecepcionTransporte)
        Dim oRecepcion As New RecepcionTransporte_Class

        oSecuencia.IDBodega = _DocumentoIngreso.IDBodega
        oSecuencia.IDCompania = _DocumentoIngreso.IDCompania
        ' The reception number comes from the reception sequence of the inbound document's
        ' warehouse and company.
        oRecepcion.IDRecepcionTransporte = oSecuencia.GeneraSecuencia
        If Not oSecuencia.Err Then
            oRecepcion.Comando = _TransaccionDB.Cmd
            oRecepcion.IDBodega = _DocumentoIngreso.IDBodega
            oRecepcion.IDCompania = _DocumentoIngreso.IDCompania
            oRecepcion.IDTipoRecepcion = TipoRecepcion.Descarga
            oRecepcion.IDSubTipoRecepcion = SubTipoRecepcion.Generica
            oRecepcion.IDEstadoRecepcion = EstadoRecepcion.ConfirmacionAnden
            oRecepcion.IDEstadoOperacion = EstadoOperacion.Cargado
            oRecepcion.IDTipoTransporte = 0
            oRecepcion.IDCitaTransporte = Nothing
            oRecepcion.IDAnden = IDAnden
            oRecepcion.IDAreaCajon = 0
            oRecepcion.IDPasilloCajon = Nothing
            oRecepcion.IDLadoCajon = 0
            oRecepcion.IDCajon = 0
            oRecepcion.NombreOperador = Nothing
            oRecepcion.Peso = 0
            oRecepcion.PlacaTractor = Nothing
            oRecepcion.PlacaRemolque1 = Nothing
            oRecepcion.PlacaRemolque2 = Nothing
            oRecepcion.NoEcoTractor = Nothing
            oRecepcion.NoEcoRemolque1 = Nothing
            oRecepcion.NoEcoRemolque2 = Nothing
            oRecepcion.Observacion = Nothing
            oRecepcion.Nota1 = Nothing
            oRecepcion.Nota2 = Nothing
            oRecepcion.IDUnidadTransporte = 0
            oRecepcion.Agrega()
            If Not oRecepcion.Err Then
                Call _AgregaTransRecepcionTransporte(oRecepcion, _TransaccionDB)
                ' Checks _Err because _AgregaTransRecepcionTransporte reports only through the
                ' shared fields.
                If Not _Err Then
                    SeleccionaDato = oRecepcion.IDRecepcionTransporte
                End If
            Else
                _Err = oRecepcion.Err
                _ErrorStr = oRecepcion.ErrorStr
            End If
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If
        oSecuencia = Nothing
        oRecepcion = Nothing
        Return SeleccionaDato
    End Function
    ''' <summary>
    ''' Order matters: the reception ID must be stored in _IDRecepcionTransporte before the link is
    ''' written, and the dock is reserved last. Unlike the pick, nothing tests IDAnden for 0 before
    ''' _ApartaAnden is called here.
    ''' </summary>
    Private Sub _ControlaAsignaDocto(ByVal _DocumentoIngreso As DocumentoIngreso_Class, _
                                        ByVal _TransaccionDB As Object)

        _IDRecepcionTransporte = _CreaRecepcionSP(_DocumentoIngreso, _TransaccionDB)
        If Not _Err Then
            Call _CreaRecepcionDoctoIngreso(_DocumentoIngreso.IDDocumentoIngreso, _TransaccionDB)
            If Not _Err Then
                Call _ApartaAnden(_TransaccionDB)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes the single line (ID 1) of the new inbound document for the pallet's product, ordering
    ''' the pallet's whole quantity with nothing yet received. Lot, invoice, item number, dates,
    ''' cost and notes are copied from the original inbound line. Example: a pallet of 25 gives
    ''' CantidadPedida 25 and CantidadRecibida 0.
    ''' </summary>
    Private Sub _CreaDetalleIngreso(ByVal _DetalleIngresoOriginal As DetalleIngreso_Class, _
                                    ByVal _DetalleIngresoNuevo As DetalleIngreso_Class, _
                                    ByVal _DocumentoIngresoNuevo As DocumentoIngreso_Class, _
                                    ByVal _Conjunto As Conjunto_Class, _
                                    ByVal _TransaccionDB As Object)


        _DetalleIngresoNuevo.IDDocumentoIngreso = _DocumentoIngresoNuevo.IDDocumentoIngreso
        _DetalleIngresoNuevo.IDDetalleIngreso = 1
        _DetalleIngresoNuevo.IDCompania = _Conjunto.IDCompania
        _DetalleIngresoNuevo.IDProducto = _Conjunto.IDProducto
        _DetalleIngresoNuevo.IDEstadoIngreso = EstadoIngreso.PorRecibir
        _DetalleIngresoNuevo.LoteFabricante = _DetalleIngresoOriginal.LoteFabricante
        _DetalleIngresoNuevo.LoteProveedor = _DetalleIngresoOriginal.LoteProveedor
        _DetalleIngresoNuevo.FacturaOriginal = _DetalleIngresoOriginal.FacturaOriginal
        _DetalleIngresoNuevo.NumeroPartidaOriginal = _DetalleIngresoOriginal.NumeroPartidaOriginal
        _DetalleIngresoNuevo.FechaFactura = _DetalleIngresoOriginal.FechaFactura
        _DetalleIngresoNuevo.FechaCaducidad = _DetalleIngresoOriginal.FechaCaducidad
        _DetalleIngresoNuevo.CantidadImportada = 0
        _DetalleIngresoNuevo.CantidadPedida = _Conjunto.Cantidad
        _DetalleIngresoNuevo.CantidadRecibida = 0
        _DetalleIngresoNuevo.CantidadAduana = 0
        _DetalleIngresoNuevo.Costo = _DetalleIngresoOriginal.Costo
        _DetalleIngresoNuevo.Observacion = _DetalleIngresoOriginal.Observacion
        _DetalleIngresoNuevo.Nota1 = _DetalleIngresoOriginal.Nota1
        _DetalleIngresoNuevo.Nota2 = _DetalleIngresoOriginal.Nota2
        _DetalleIngresoNuevo.Comando = _TransaccionDB.cmd
        _DetalleIngresoNuevo.Agrega()

        If _DetalleIngresoNuevo.Err Then
            _Err = _DetalleIngresoNuevo.Err
            _ErrorStr = _DetalleIngresoNuevo.ErrorStr
        End If


    End Sub
    ''' <summary>
    ''' Creates the replacement inbound document with a new number from the inbound sequence of the
    ''' original's warehouse and company. Type, origin, condition, destination and notes are copied,
    ''' state and provenance are fixed, and all three dates are Now.
    ''' </summary>
    Private Sub _CreaDocumentoIngreso(ByVal _DocumentoIngresoOriginal As DocumentoIngreso_Class, _
                                      ByVal _DocumentoIngresoNuevo As DocumentoIngreso_Class, _
                                      ByVal _TransaccionDB As Object)

        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)

        oSecuencia.IDBodega = _DocumentoIngresoOriginal.IDBodega
        oSecuencia.IDCompania = _DocumentoIngresoOriginal.IDCompania
        _DocumentoIngresoNuevo.IDDocumentoIngreso = oSecuencia.GeneraSecuencia()

        If Not oSecuencia.Err Then

            _DocumentoIngresoNuevo.IDBodega = _DocumentoIngresoOriginal.IDBodega
            _DocumentoIngresoNuevo.IDCompania = _DocumentoIngresoOriginal.IDCompania
            _DocumentoIngresoNuevo.IDTipoIngreso = _DocumentoIngresoOriginal.IDTipoIngreso
            _DocumentoIngresoNuevo.IDEstadoIngreso = EstadoIngreso.PorRecibir 'Constante que se usa para el Estado del Ingreso  en la tabla de DocumentoIngreso
            _DocumentoIngresoNuevo.IDProcedencia = Procedencia.TraspasoContenedorAAlmacen 'Constante que se usa para la procedencia en la tabla de DocumentoIngreso
            _DocumentoIngresoNuevo.IDOrigen = _DocumentoIngresoOriginal.IDOrigen
            _DocumentoIngresoNuevo.IDCondicionIngreso = _DocumentoIngresoOriginal.IDCondicionIngreso
            _DocumentoIngresoNuevo.IDDestino = _DocumentoIngresoOriginal.IDDestino
            ' The reference field holds the original document ID, which links the new document
            ' back to the document the pallet came in on.
            _DocumentoIngresoNuevo.DocumentoReferencia = _DocumentoIngresoOriginal.IDDocumentoIngreso
            _DocumentoIngresoNuevo.FechaDocumento = Now()
            _DocumentoIngresoNuevo.FechaFin = Now()
            _DocumentoIngresoNuevo.FechaInicio = Now()
            _DocumentoIngresoNuevo.Observacion = _DocumentoIngresoOriginal.Observacion
            _DocumentoIngresoNuevo.Nota1 = _DocumentoIngresoOriginal.Nota1
            _DocumentoIngresoNuevo.Nota2 = _DocumentoIngresoOriginal.Nota2
            _DocumentoIngresoNuevo.Comando = _TransaccionDB.Cmd
            _DocumentoIngresoNuevo.Agrega()

            If _DocumentoIngresoNuevo.Err Then
                _Err = _DocumentoIngresoNuevo.Err
                _ErrorStr = _DocumentoIngresoNuevo.ErrorStr
            End If
        Else
            _Err = oSecuencia.Err
            _ErrorStr = oSecuencia.ErrorStr
        End If

        oSecuencia = Nothing

    End Sub
    ''' <summary>
    ''' Loads the inbound document and line the pallet was received with, using the pallet's own
    ''' IDDocumentoIngreso and IDDetalleIngreso; the line is read only when the header read
    ''' succeeds.
    ''' </summary>
    Private Sub _ObtieneDocumentoOriginal(ByVal _DocumentoIngreso As DocumentoIngreso_Class, _
                                          ByVal _DetalleIngreso As DetalleIngreso_Class, _
                                          ByVal _Conjunto As Conjunto_Class, _
                                          ByVal _TransaccionDB As Object)

        _DocumentoIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
        _DocumentoIngreso.Comando = _TransaccionDB.Cmd
        _DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If Not _DocumentoIngreso.Err Then

            _DetalleIngreso.IDDocumentoIngreso = _Conjunto.IDDocumentoIngreso
            _DetalleIngreso.IDDetalleIngreso = _Conjunto.IDDetalleIngreso
            _DetalleIngreso.Comando = _TransaccionDB.Cmd
            _DetalleIngreso.SeleccionaProceso()

            If _DetalleIngreso.Err Then
                _Err = _DetalleIngreso.Err
                _ErrorStr = _DetalleIngreso.ErrorStr
            End If
        Else
            _Err = _DocumentoIngreso.Err
            _ErrorStr = _DocumentoIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Moves a pallet from its container into warehouse stock in one transaction. The steps are:
    ''' read the pallet and its original inbound document and line, create a new inbound document
    ''' and line, create and link a reception and reserve the dock, adjust the pallet to zero, then
    ''' book the same quantity in through Ingreso. Each failure rolls back and stops the remaining
    ''' steps.
    ''' </summary>
    Private Sub _IngresaAlmacen()
        Dim _TransaccionDB As Object
        Dim Conjunto As New Conjunto_Class
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim DocumentoIngresoNuevo As New DocumentoIngreso_Class
        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim DetalleIngresoNuevo As New DetalleIngreso_Class
        Dim Ajuste As New Ajuste_Class
        Dim Ingreso As New Ingreso_Class
        Dim ConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim GeneraEtiqueta As New GeneraEtiqueta_Class

        _TransaccionDB = TipoTransaccionDB("strConnSQL")

        Conjunto.Comando = _TransaccionDB.cmd
        Conjunto.IDConjunto = IDConjunto
        ' The quantity read here drives the new line, the zero adjustment and the booking in, so
        ' all three use the same number.
        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If (Conjunto.Err = False) Then
            Call _ObtieneDocumentoOriginal(DocumentoIngreso, DetalleIngreso, Conjunto, _TransaccionDB)
            If Not Err Then
                Call _CreaDocumentoIngreso(DocumentoIngreso, DocumentoIngresoNuevo, _TransaccionDB)
                If Not Err Then
                    Call _CreaDetalleIngreso(DetalleIngreso, DetalleIngresoNuevo, DocumentoIngresoNuevo, Conjunto, _TransaccionDB)
                    If Not Err Then
                        Call _ControlaAsignaDocto(DocumentoIngresoNuevo, _TransaccionDB)
                        If Not Err Then
                            ''Llama al Ajuste del Conjunto
                            Ajuste.AjustaConjunto(Conjunto.IDConjunto, IDUsuario, MotivoAjuste.SustitucionPorIngresoContenedorAAlmacen, ClaseMotivoAjuste.Ajuste, Ajuste_Class.TipoDeAjuste.AjusteACero, Conjunto.Cantidad, IDRol, vbNullString, "NO", "NO", _TransaccionDB, Nothing, Nothing)
                            ''Manda llamar al Ingreso de Conjunto
                            If Not Ajuste.Err Then
                                ' Reached only after the zero adjustment succeeds, so the pallet's
                                ' stock has been emptied before the configuration is read and the
                                ' quantity is booked in again.
                                Call _Configuracioningreso(Conjunto, ConfiguracionIngreso)
                                If Not Err Then
                                    ' Books in the pallet's full quantity, passed as text through
                                    ' CStr (which formats with the current culture), against the
                                    ' new document line, keeping the pallet's quality state,
                                    ' location, lots and container.
                                    Ingreso.CreaIngresoDetalle(DocumentoIngresoNuevo.IDDocumentoIngreso, DetalleIngresoNuevo.IDDetalleIngreso, DocumentoIngresoNuevo.IDBodega, IDUsuario, IDTipoContenedor, Conjunto.IDEstadoCalidad, IDArmado, Conjunto.IDUbicacion, Conjunto.LoteFabricante, Conjunto.LoteProveedor, DetalleIngresoNuevo.FacturaOriginal, DetalleIngresoNuevo.NumeroPartidaOriginal, DetalleIngresoNuevo.FechaFactura, Nothing, Nothing, CStr(Conjunto.Cantidad), IDRol, ConfiguracionIngreso.IDNivelImpresion, _TransaccionDB, Conjunto.IDContenedor, Nothing, Nothing, 0, 0, Nothing)

                                    If Not Ingreso.Err Then
                                        ' The commit happens before label generation, so a label
                                        ' failure sets _Err while the stock changes stay
                                        ' committed.
                                        _TransaccionDB.Commit()
                                        'Genera Etiqueta 
                                        GeneraEtiqueta.DetalleIngreso(DocumentoIngresoNuevo.IDBodega, DocumentoIngresoNuevo.IDCompania, IDTipoIngreso, DocumentoIngresoNuevo.IDDocumentoIngreso, DetalleIngresoNuevo.IDDetalleIngreso, IDUsuario, 1, ConfiguracionIngreso.IDNivelImpresion, vbNullString)
                                        If GeneraEtiqueta.Err Then
                                            _Err = GeneraEtiqueta.Err
                                            _ErrorStr = GeneraEtiqueta.ErrorStr
                                        End If
                                    Else
                                        _Err = Ingreso.Err
                                        _ErrorStr = Ingreso.ErrorStr
                                        _TransaccionDB.rollback()
                                    End If
                                Else
                                    ' _Configuracioningreso has already set the error fields, so
                                    ' only the rollback is needed here.
                                    _TransaccionDB.rollback()
                                End If
                            Else
                                _Err = Ajuste.Err
                                _ErrorStr = Ajuste.ErrorStr
                                _TransaccionDB.rollback()
                            End If
                        Else
                            _TransaccionDB.rollback()
                        End If
                    Else
                        _TransaccionDB.rollback()
                    End If
                Else
                    _TransaccionDB.rollback()
                End If
            Else
                _TransaccionDB.rollback()
            End If
        Else
            _TransaccionDB.rollback()
            _Err = True
            ' Any error from the pallet lookup is reported with this message.
            _ErrorStr = "El pallet " & IDConjunto.ToString() & " indicado ya no existe"
        End If
        Conjunto = Nothing
        DocumentoIngreso = Nothing
        DocumentoIngresoNuevo = Nothing
        DetalleIngreso = Nothing
        DetalleIngresoNuevo = Nothing
        Ajuste = Nothing
        Ingreso = Nothing
        ConfiguracionIngreso = Nothing
        GeneraEtiqueta = Nothing
    End Sub
#End Region
#Region "METODOS PARA CS#"
    ''' <summary>
    ''' Entry point for the pick. It reads IDBodega, IDCompania, IDConjunto, CantidadSurtir,
    ''' IDProducto, IDTipoSalida, IDDestino, DocumentoReferencia, IDTipoEmbarque, IDUsuario and
    ''' IDRol; IDAnden, Placas and IDUbicacionDestino may be left 0 or empty. The outcome is left in
    ''' the inherited error state.
    ''' </summary>
    Public Sub SurteContenedor()
        Call _SurteContenedor()
    End Sub
    ''' <summary>
    ''' Entry point for the warehouse transfer. It reads IDConjunto, IDUsuario, IDRol,
    ''' IDTipoIngreso, IDTipoContenedor, IDArmado and IDAnden, and leaves the outcome in the
    ''' inherited error state.
    ''' </summary>
    Public Sub IngresaAlmacen()
        Call _IngresaAlmacen()
    End Sub
#End Region

End Class
