' Two plain data holders that carry picking values between callers, with no methods beyond
' property accessors and no state shared between instances or classes. DatosSurtido_Class holds
' one item's product, quality, lot, container, position, quantity and destination values.
' DatosSurtir_Class holds the surrounding context: user, warehouse, equipment, dock, shipment,
' task, package and the previous pick. Most Double properties pass through Math.Round with
' nDECIMALES on both write and read, while a few quantities are stored exactly as given. Callers
' simply assign properties and read them back; no call order is required.
Imports System.Web.Mobile
Imports System.Web.UI.MobileControls
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Math
Imports LORSANIX.utils

''' <summary>
''' Per-item pick record. Every value lives only in its own private field, so assigning one property
''' never changes another, even where two names look related.
''' </summary>
Public Class DatosSurtido_Class
    ''' <summary>
    ''' String fields start as Nothing, so an unset property reads back as Nothing rather than an
    ''' empty string. Flag-like values such as Pesar, SurtidoManual and SurtidoConCajas are kept as
    ''' free text, and the caller decides which values mean yes or no.
    ''' </summary>
    Private _IDProducto, _NombreProducto, _IDEstadoCalidad, _NombreEstadoCalidad, _NombreTipoContenedor, _IDTipoLote, _Lote, _IDConjunto, _Posicion, _Pesar, _SurtidoManual, _SurtidoConCajas, _UnidadCantidad, _IDDestino, _NombreDestino, _IDDocumentoSalida As String
    ''' <summary>
    ''' Most of these values are rounded by their properties. _CantidadTotal and _CantidadATomarPzas
    ''' are stored and returned without rounding.
    ''' </summary>
    Private _UnidadXCaja, _CajaXConjunto, _CantidadATomar, _CantidadTomada, _UnidadesXCaja, _CantidadTotalRequerida, _CantidadTotalSurtida, _FactorConversionCantidad, _CantidadATomarPzas, _CantidadTotal As Double
    ''' <summary>
    ''' These are Integer fields behind Double properties, so any fractional part left after
    ''' rounding is dropped when the value is stored.
    ''' </summary>
    Private _CantidadCajas, _CantidadPiezas As Integer
    Private _IDTipoContenedor As Long

    Public Property IDProducto() As String
        Set(ByVal value As String)
            _IDProducto = value
        End Set
        Get
            Return _IDProducto
        End Get
    End Property
    Public Property NombreProducto() As String
        Set(ByVal value As String)
            _NombreProducto = value
        End Set
        Get
            Return _NombreProducto
        End Get
    End Property
    Public Property IDEstadoCalidad() As String
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
        Get
            Return _IDEstadoCalidad
        End Get
    End Property
    Public Property NombreEstadoCalidad() As String
        Set(ByVal value As String)
            _NombreEstadoCalidad = value
        End Set
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property
    ''' <summary>
    ''' This is the only identifier here typed as Long, so a caller must supply a number rather than
    ''' text.
    ''' </summary>
    Public Property IDTipoContenedor() As Long
        Set(ByVal value As Long)
            _IDTipoContenedor = value
        End Set
        Get
            Return _IDTipoContenedor
        End Get
    End Property
    Public Property NombreTipoContenedor() As String
        Set(ByVal value As String)
            _NombreTipoContenedor = value
        End Set
        Get
            Return _NombreTipoContenedor
        End Get
    End Property
    Public Property IDTipoLote() As String
        Set(ByVal value As String)
            _IDTipoLote = value
        End Set
        Get
            Return _IDTipoLote
        End Get
    End Property
    Public Property Lote() As String
        Set(ByVal value As String)
            _Lote = value
        End Set
        Get
            Return _Lote
        End Get
    End Property
    ''' <summary>
    ''' The value is rounded before it is stored. For example, if nDECIMALES is 2, assigning 1.125
    ''' stores 1.12, because Math.Round by default rounds a midpoint to the even digit. A digit
    ''' count outside 0 to 15 makes Math.Round throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Property UnidadXCaja() As Double
        Set(ByVal value As Double)
            _UnidadXCaja = Math.Round(value, nDECIMALES)
        End Set
        Get
            ' The getter rounds again with the current nDECIMALES. If that value is lowered after
            ' a store, reads follow the smaller precision. Raising it cannot bring back digits
            ' already dropped on write.
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
    End Property
    Public Property CajaXConjunto() As Double
        Set(ByVal value As Double)
            _CajaXConjunto = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CajaXConjunto, nDECIMALES)
        End Get
    End Property
    Public Property IDConjunto() As String
        Set(ByVal value As String)
            _IDConjunto = value
        End Set
        Get
            Return _IDConjunto
        End Get
    End Property
    Public Property Posicion() As String
        Set(ByVal value As String)
            _Posicion = value
        End Set
        Get
            Return _Posicion
        End Get
    End Property
    Public Property CantidadATomar() As Double
        Set(ByVal value As Double)
            _CantidadATomar = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadATomar, nDECIMALES)
        End Get
    End Property
    Public Property CantidadTomada() As Double
        Set(ByVal value As Double)
            _CantidadTomada = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadTomada, nDECIMALES)
        End Get
    End Property
    ''' <summary>
    ''' The value is rounded to nDECIMALES and then narrowed into the Integer field. Visual Basic's
    ''' implicit conversion rounds half to even, so assigning 2.5 reads back as 2 and 3.5 reads back
    ''' as 4. A value beyond Integer range throws OverflowException on assignment.
    ''' </summary>
    Public Property CantidadCajas() As Double
        Set(ByVal value As Double)
            _CantidadCajas = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadCajas, nDECIMALES)
        End Get
    End Property
    ''' <summary>
    ''' This behaves the same as CantidadCajas. The Integer field keeps only whole pieces, and the
    ''' getter returns that whole number as a Double.
    ''' </summary>
    Public Property CantidadPiezas() As Double
        Set(ByVal value As Double)
            _CantidadPiezas = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadPiezas, nDECIMALES)
        End Get
    End Property
    ''' <summary>
    ''' This is independent of UnidadXCaja, even though the names are nearly identical. Each has its
    ''' own field, so a caller that sets one and reads the other gets 0 back.
    ''' </summary>
    Public Property UnidadesXCaja() As Double
        Set(ByVal value As Double)
            _UnidadesXCaja = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_UnidadesXCaja, nDECIMALES)
        End Get
    End Property
    Public Property Pesar() As String
        Set(ByVal value As String)
            _Pesar = value
        End Set
        Get
            Return _Pesar
        End Get
    End Property
    Public Property CantidadTotalRequerida() As Double
        Set(ByVal value As Double)
            _CantidadTotalRequerida = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadTotalRequerida, nDECIMALES)
        End Get
    End Property
    Public Property CantidadTotalSurtida() As Double
        Set(ByVal value As Double)
            _CantidadTotalSurtida = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadTotalSurtida, nDECIMALES)
        End Get
    End Property
    Public Property SurtidoManual() As String
        Set(ByVal value As String)
            _SurtidoManual = value
        End Set
        Get
            Return _SurtidoManual
        End Get
    End Property
    ''' <summary>
    ''' The total is stored unrounded, so it can carry more decimals than the rounded quantities it
    ''' may be compared with.
    ''' </summary>
    Public Property CantidadTotal() As Double
        Set(ByVal value As Double)
            _CantidadTotal = value
        End Set
        Get
            Return _CantidadTotal
        End Get
    End Property
    ''' <summary>
    ''' A small factor can vanish under rounding. For example, with nDECIMALES at 2, assigning 0.004
    ''' stores 0, and any multiplication by the factor then yields 0.
    ''' </summary>
    Public Property FactorConversionCantidad() As Double
        Set(ByVal value As Double)
            _FactorConversionCantidad = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_FactorConversionCantidad, nDECIMALES)
        End Get
    End Property
    ''' <summary>
    ''' Unlike CantidadATomar, this value is neither rounded on write nor on read.
    ''' </summary>
    Public Property CantidadATomarPzas() As Double
        Set(ByVal value As Double)
            _CantidadATomarPzas = value
        End Set
        Get
            Return _CantidadATomarPzas
        End Get
    End Property
    Public Property SurtidoConCajas() As String
        Set(ByVal value As String)
            _SurtidoConCajas = value
        End Set
        Get
            Return _SurtidoConCajas
        End Get
    End Property
    Public Property UnidadCantidad() As String
        Set(ByVal value As String)
            _UnidadCantidad = value
        End Set
        Get
            Return _UnidadCantidad
        End Get
    End Property
    Public Property IDDestino() As String
        Set(ByVal value As String)
            _IDDestino = value
        End Set
        Get
            Return _IDDestino
        End Get
    End Property
    Public Property NombreDestino() As String
        Set(ByVal value As String)
            _NombreDestino = value
        End Set
        Get
            Return _NombreDestino
        End Get
    End Property
    Public Property IDDocumentoSalida() As String
        Set(ByVal value As String)
            _IDDocumentoSalida = value
        End Set
        Get
            Return _IDDocumentoSalida
        End Get
    End Property
End Class
''' <summary>
''' Context record for a picking session. It holds identifiers for the user, warehouse, equipment,
''' dock, station, shipment, task and location, plus package numbering and the previous pick. Like
''' DatosSurtido_Class, it only stores values.
''' </summary>
Public Class DatosSurtir_Class
    ''' <summary>
    ''' String fields default to Nothing until they are assigned. Yes/no style values such as
    ''' YaSurtio, ConPeso, SurtidoInterno and AsignaExistencias are free text whose meaning is set
    ''' by the caller.
    ''' </summary>
    Private _IDUsuario, _IDProducto, _IDEstadoCalidad, _EtiquetaMaestra, _TipoDestino, _IDTareaAnterior, _SurtidoXEmbarque, _YaSurtio, _ConPeso, _CadenaPrioridadSurtido, _TipoPaquete, _IDTipoLote, _Lote, _IDProductoSurtidoAnterior, _IDEmbarque, _SurtidoInterno, _AsignaExistencias, _NombreAnden, _EtiquetaSecuencia, _IDConjunto, _IDTarea As String
    ''' <summary>
    ''' Required and picked totals are kept unrounded. Comparing them with the rounded
    ''' CantidadATomar or CantidadTomada can therefore show tiny differences.
    ''' </summary>
    Private _CantidadRequerida, _CantidadSurtida As Double
    ''' <summary>
    ''' Numeric identifiers and counters that default to 0 when unset, so a 0 read cannot be told
    ''' apart from a value that was never assigned.
    ''' </summary>
    Private _IDBodega, _NumeroPaquete, _NumeroSubPaquete, _IDCompaniaSurtidoAnterior, _IDCompania, _IDUbicacion, _IDUbicacionDestino, _IDTipoContenedor, _IDUbicacionSurtidoAnterior, _PrioridadPasilloSurtido As Long
    ''' <summary>
    ''' These are Integer properties, so assigning a Long or Double outside Integer range throws
    ''' OverflowException.
    ''' </summary>
    Private _IDEquipo, _IDAnden, _IDEstacion, _IDDetalleEmbarque, _IDTipoMovimiento, _SecuenciaCarga, _IDRol As Integer
    ''' <summary>
    ''' Each of these quantities is rounded to nDECIMALES on both write and read.
    ''' </summary>
    Private _CantidadATomar, _CantidadTomada, _UnidadXCaja, _CajaXConjunto, _CantidadTarima As Double
    Private _IDDocumentoSalida As String

    Public Property IDUsuario() As String
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
        Get
            Return _IDUsuario
        End Get
    End Property
    Public Property IDBodega() As Long
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
        Get
            Return _IDBodega
        End Get
    End Property
    Public Property IDEquipo() As Integer
        Set(ByVal value As Integer)
            _IDEquipo = value
        End Set
        Get
            Return _IDEquipo
        End Get
    End Property
    Public Property IDAnden() As Integer
        Set(ByVal value As Integer)
            _IDAnden = value
        End Set
        Get
            Return _IDAnden
        End Get
    End Property
    Public Property IDEstacion() As Integer
        Set(ByVal value As Integer)
            _IDEstacion = value
        End Set
        Get
            Return _IDEstacion
        End Get
    End Property
    Public Property IDEmbarque() As String
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
        Get
            Return _IDEmbarque
        End Get
    End Property
    Public Property IDDetalleEmbarque() As Integer
        Set(ByVal value As Integer)
            _IDDetalleEmbarque = value
        End Set
        Get
            Return _IDDetalleEmbarque
        End Get
    End Property
    Public Property IDTarea() As String
        Set(ByVal value As String)
            _IDTarea = value
        End Set
        Get
            Return _IDTarea
        End Get
    End Property
    Public Property IDUbicacion() As Long
        Set(ByVal value As Long)
            _IDUbicacion = value
        End Set
        Get
            Return _IDUbicacion
        End Get
    End Property
    Public Property IDTareaAnterior() As String
        Set(ByVal value As String)
            _IDTareaAnterior = value
        End Set
        Get
            Return _IDTareaAnterior
        End Get
    End Property
    Public Property SurtidoXEmbarque() As String
        Set(ByVal value As String)
            _SurtidoXEmbarque = value
        End Set
        Get
            Return _SurtidoXEmbarque
        End Get
    End Property
    Public Property YaSurtio() As String
        Set(ByVal value As String)
            _YaSurtio = value
        End Set
        Get
            Return _YaSurtio
        End Get
    End Property
    Public Property IDTipoMovimiento() As Integer
        Set(ByVal value As Integer)
            _IDTipoMovimiento = value
        End Set
        Get
            Return _IDTipoMovimiento
        End Get
    End Property
    Public Property IDProducto() As String
        Set(ByVal value As String)
            _IDProducto = value
        End Set
        Get
            Return _IDProducto
        End Get
    End Property
    Public Property IDCompania() As Long
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
        Get
            Return _IDCompania
        End Get
    End Property
    ''' <summary>
    ''' This rounds like the property of the same name in DatosSurtido_Class. The two objects do not
    ''' share the value, so a caller must copy it across if both should agree.
    ''' </summary>
    Public Property CantidadATomar() As Double
        Set(ByVal value As Double)
            _CantidadATomar = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadATomar, nDECIMALES)
        End Get
    End Property
    Public Property CantidadTomada() As Double
        Set(ByVal value As Double)
            _CantidadTomada = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadTomada, nDECIMALES)
        End Get
    End Property
    Public Property IDConjunto() As String
        Set(ByVal value As String)
            _IDConjunto = value
        End Set
        Get
            Return _IDConjunto
        End Get
    End Property
    Public Property IDRol() As Integer
        Set(ByVal value As Integer)
            _IDRol = value
        End Set
        Get
            Return _IDRol
        End Get
    End Property
    Public Property EtiquetaMaestra() As String
        Set(ByVal value As String)
            _EtiquetaMaestra = value
        End Set
        Get
            Return _EtiquetaMaestra
        End Get
    End Property
    Public Property IDUbicacionDestino() As Long
        Set(ByVal value As Long)
            _IDUbicacionDestino = value
        End Set
        Get
            Return _IDUbicacionDestino
        End Get
    End Property
    Public Property TipoDestino() As String
        Set(ByVal value As String)
            _TipoDestino = value
        End Set
        Get
            Return _TipoDestino
        End Get
    End Property
    ''' <summary>
    ''' The pallet quantity is rounded to nDECIMALES when stored and again when read.
    ''' </summary>
    Public Property CantidadTarima() As Double
        Set(ByVal value As Double)
            _CantidadTarima = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadTarima, nDECIMALES)
        End Get
    End Property
    Public Property ConPeso() As String
        Set(ByVal value As String)
            _ConPeso = value
        End Set
        Get
            Return _ConPeso
        End Get
    End Property
    Public Property SecuenciaCarga() As Integer
        Set(ByVal value As Integer)
            _SecuenciaCarga = value
        End Set
        Get
            Return _SecuenciaCarga
        End Get
    End Property
    ''' <summary>
    ''' The previous location, product and company are three unrelated fields with no coupling
    ''' between them. Updating one leaves the other two holding whatever values they had before.
    ''' </summary>
    Public Property IDUbicacionSurtidoAnterior() As Long
        Set(ByVal value As Long)
            _IDUbicacionSurtidoAnterior = value
        End Set
        Get
            Return _IDUbicacionSurtidoAnterior
        End Get
    End Property
    Public Property IDProductoSurtidoAnterior() As String
        Set(ByVal value As String)
            _IDProductoSurtidoAnterior = value
        End Set
        Get
            Return _IDProductoSurtidoAnterior
        End Get
    End Property
    Public Property IDCompaniaSurtidoAnterior() As Long
        Set(ByVal value As Long)
            _IDCompaniaSurtidoAnterior = value
        End Set
        Get
            Return _IDCompaniaSurtidoAnterior
        End Get
    End Property
    ''' <summary>
    ''' The priority text is stored verbatim, and no parsing or validation happens here.
    ''' </summary>
    Public Property CadenaPrioridadSurtido() As String
        Set(ByVal value As String)
            _CadenaPrioridadSurtido = value
        End Set
        Get
            Return _CadenaPrioridadSurtido
        End Get
    End Property
    ''' <summary>
    ''' NumeroPaquete and NumeroSubPaquete are independent Long values. Nothing here enforces any
    ''' relation between them.
    ''' </summary>
    Public Property NumeroPaquete() As Long
        Set(ByVal value As Long)
            _NumeroPaquete = value
        End Set
        Get
            Return _NumeroPaquete
        End Get
    End Property
    Public Property NumeroSubPaquete() As Long
        Set(ByVal value As Long)
            _NumeroSubPaquete = value
        End Set
        Get
            Return _NumeroSubPaquete
        End Get
    End Property
    Public Property TipoPaquete() As String
        Set(ByVal value As String)
            _TipoPaquete = value
        End Set
        Get
            Return _TipoPaquete
        End Get
    End Property
    Public Property IDEstadoCalidad() As String
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
        Get
            Return _IDEstadoCalidad
        End Get
    End Property
    Public Property IDTipoContenedor() As Long
        Set(ByVal value As Long)
            _IDTipoContenedor = value
        End Set
        Get
            Return _IDTipoContenedor
        End Get
    End Property
    Public Property IDTipoLote() As String
        Set(ByVal value As String)
            _IDTipoLote = value
        End Set
        Get
            Return _IDTipoLote
        End Get
    End Property
    Public Property Lote() As String
        Set(ByVal value As String)
            _Lote = value
        End Set
        Get
            Return _Lote
        End Get
    End Property
    Public Property UnidadXCaja() As Double
        Set(ByVal value As Double)
            _UnidadXCaja = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
    End Property
    Public Property CajaXConjunto() As Double
        Set(ByVal value As Double)
            _CajaXConjunto = Math.Round(value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CajaXConjunto, nDECIMALES)
        End Get
    End Property
    Public Property SurtidoInterno() As String
        Set(ByVal value As String)
            _SurtidoInterno = value
        End Set
        Get
            Return _SurtidoInterno
        End Get
    End Property
    Public Property AsignaExistencias() As String
        Set(ByVal value As String)
            _AsignaExistencias = value
        End Set
        Get
            Return _AsignaExistencias
        End Get
    End Property
    ''' <summary>
    ''' The required quantity is stored exactly as assigned, without the nDECIMALES rounding applied
    ''' to CantidadATomar.
    ''' </summary>
    Public Property CantidadRequerida() As Double
        Set(ByVal value As Double)
            _CantidadRequerida = value
        End Set
        Get
            Return _CantidadRequerida
        End Get
    End Property
    ''' <summary>
    ''' The picked quantity is also unrounded, so a check such as CantidadSurtida &gt;=
    ''' CantidadRequerida compares full Double values.
    ''' </summary>
    Public Property CantidadSurtida() As Double
        Set(ByVal value As Double)
            _CantidadSurtida = value
        End Set
        Get
            Return _CantidadSurtida
        End Get
    End Property
    Public Property NombreAnden() As String
        Set(ByVal value As String)
            _NombreAnden = value
        End Set
        Get
            Return _NombreAnden
        End Get
    End Property
    Public Property EtiquetaSecuencia() As String
        Set(ByVal value As String)
            _EtiquetaSecuencia = value
        End Set
        Get
            Return _EtiquetaSecuencia
        End Get
    End Property
    ''' <summary>
    ''' The aisle priority is a Long that defaults to 0 when it is never set.
    ''' </summary>
    Public Property PrioridadPasilloSurtido() As Long
        Set(ByVal value As Long)
            _PrioridadPasilloSurtido = value
        End Set
        Get
            Return _PrioridadPasilloSurtido
        End Get
    End Property
    ''' <summary>
    ''' This is a separate string from IDDocumentoSalida in DatosSurtido_Class, and the two are not
    ''' kept in sync.
    ''' </summary>
    Public Property IDDocumentoSalida() As String
        Set(ByVal value As String)
            _IDDocumentoSalida = value
        End Set
        Get
            Return _IDDocumentoSalida
        End Get
    End Property

End Class
