' Holds a large set of warehouse, location, product, lot, shipment and address values for a label,
' each behind a property, plus private helpers that produce and print labels. _GeneraEtiqueta
' writes a prepared label string to a file, repeated once per copy. _UsuarioImpresora looks up the
' user's printer name, and _TipoEtiqueta looks up a label type name. _Rollback and _Procesa end a
' late-bound database transaction. Failures are recorded in the inherited _Err and _ErrorStr
' fields rather than thrown, so callers check _Err after each helper. IDUsuario and TransaccionDB
' must be set before the helpers that read them run.
Imports System.IO
Imports System.Web
Partial Public Class GeneraEtiqueta_Class
    Inherits ErrorGenerica_Class

#Region " Variables "
    Dim con1 As Integer = 0
    Private _contadorArchivos As Integer
    Private _FolioEmpaque As String

    ''' <summary>
    ''' The location fields from _IDNave down to _NombreUbicacion are exposed only through ReadOnly
    ''' properties, so they can be assigned only from code inside this class.
    ''' </summary>
    Private _IDNave As Integer
    Private _NombreNave As String

    Private _IDArea As Integer
    Private _NombreArea As String

    Private _IDSector As Integer
    Private _NombreSector As String

    Private _IDPasillo As String
    Private _NombrePasillo As String

    Private _IDLado As Integer

    Private _IDUsoUbicacion As Integer
    Private _NombreUso As String

    Private _IDTipoUbicacion As Integer
    Private _NombreTipo As String

    Private _PosX As Integer

    Private _PosY As Integer

    Private _NombreUbicacion As String

    Private _Capacidad As Integer

    Private _Detalle As Integer

    ''' <summary>
    ''' _PesoP through _VolumenP are stored as Double but read through private Decimal properties,
    ''' so every read converts Double to Decimal.
    ''' </summary>
    Private _PesoP As Double

    Private _LargoP As Double

    Private _AnchoP As Double

    Private _AltoP As Double

    Private _VolumenP As Double

    Private _EAN13 As String

    Private _Destinatario As String
    ''' <summary>
    ''' _PesoE and _VolumenE are Double, while their public properties take and return Decimal, so a
    ''' value goes through two conversions on the way in and out.
    ''' </summary>
    Private _PesoE As Double

    Private _VolumenE As Double

    Private _Total As Integer

    Private _UPC128 As String

    Private _DUN14 As String

    Private _lstConjuntos As String

    Private _Especie As String

    Private _Variedad As String

    Private _Calibre As String

    Private _Categoria As String

    Private _Origen As String

    Private _Nota1 As String

    Private _Nota2 As String

    Private _Observacion As String

    Private _IDEmbarque As String

    Private _UsuarioSurtio As String

    Private _NombreDivisionProducto As String

    Private _NombreGrupoProducto As String

    Private _NombreFamiliaProducto As String

    Private _IDConjunto As String
    ''' <summary>
    ''' _IDBodega and _IDCompania are Long, unlike the Integer IDs above, so code copying them into
    ''' Integer variables can overflow on large keys.
    ''' </summary>
    Private _IDBodega As Long


    Private _NombreBodega As String

    Private _IDCompania As Long

    Private _NombreCompania As String

    Private _IDTipoContenedor As Integer

    Private _NombreTipoContenedor As String

    Private _IDTipoIngreso As Integer

    Private _IDDocumentoIngreso As String

    Private _IDDetalleIngreso As Integer

    Private _IDEstadoCalidad As String

    Private _NombreEstadoCalidad As String

    Private _IDProducto As String

    Private _NombreProducto As String

    Private _IDUnidadMedida As String

    Private _NombreUnidadMedida As String

    Private _IDUbicacion As Long

    Private _LoteInterno As String

    Private _LoteFabricante As String

    Private _LoteProveedor As String

    Private _CajaXConjunto As Integer

    ''' <summary>
    ''' _UnidadXCaja, _Cantidad and _Cajas keep full Double precision; their properties round on
    ''' each read, so callers always see rounded figures while the stored value is never altered.
    ''' </summary>
    Private _UnidadXCaja As Double

    Private _Cantidad As Double

    Private _Cajas As Double

    ''' <summary>
    ''' DateTime fields that are never assigned hold DateTime.MinValue, not Nothing, so an unset
    ''' date cannot be told apart from that value by a Nothing check.
    ''' </summary>
    Private _FechaReanalisis As DateTime
    Private _FechaCaducidad As DateTime

    Private _IDOrigen As String

    Private _NombreOrigen As String

    Private _IDDestino As String

    Private _NombreDestino As String
    ''' <summary>
    ''' _NumeroDeEtiquetas is the minimum number of copies _GeneraEtiqueta writes. _NumeroDeEtiqueta
    ''' and _NumeroDeEtiquetas are Integer but surface through String properties.
    ''' </summary>
    Private _IDTipoEtiquetaMaestra As Integer
    Private _NumeroDeEtiqueta As Integer
    Private _NumeroDeEtiquetas As Integer
    Private _EtiquetaMaestra As String
    Private _IDDocumentoSalida As String

    Private _sEtiquetaEmpaque As String

    Private _IDAnden As String

    Private _CalleNumero As String

    Private _ColoniaPoblacion As String

    Private _DelegacionMunicipio As String

    Private _EstadoFederativo As String

    Private _CodigoPostal As String

    Private _PesoTeorico As String

    Private _PesoBascula As String

    ''' <summary>
    ''' Boolean defaults to False, so Preingreso reads False until code in this class sets the
    ''' field.
    ''' </summary>
    Private _Preingreso As Boolean

    Private _IDDetalleSalida As Integer
    Private _IDSubDetalleSalida As Integer

    Private _Contador As Integer

    Private _Peso As Double
    Private _FechaDocumento As DateTime
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _FechaFabricacion As DateTime
    Private _IDContenedor As String
    Private _NombreContenedor As String

    ''' <summary>
    ''' These dimension fields are Decimal, so their properties return them without the
    ''' Double-to-Decimal conversion that the _LargoP group needs.
    ''' </summary>
    Private _Tolerancia As Decimal
    Private _Largo As Decimal
    Private _Ancho As Decimal
    Private _Alto As Decimal
    Private _Volumen As Decimal

    Private _IDTipoSalida As Integer

    ''' <summary>
    ''' The NombreTipoSalida property does not read or write this field; it uses _NombreSalida,
    ''' declared further down.
    ''' </summary>
    Private _NombreTipoSalida As String
    Private _OrdenCompra1 As String
    Private _OrdenCompra2 As String
    Private _OrdenCompra3 As String
    Private _Fecha As DateTime
    Private _Bultos As String
    Private _Factura As String

    Private _Pallet As String

    Private _Proveedor As String
    Private _Destino As String

    ''' <summary>
    ''' _IDUsuario is the key _GeneraEtiqueta passes to VariablesRF_Class for the copy count and the
    ''' key _UsuarioImpresora passes to UsuarioImpresora_Class for the printer. Set it before
    ''' calling either.
    ''' </summary>
    Private _IDUsuario As String
    Private _IDNivelImpresionEtiqueta As Integer
    Private _IDEtiqueta As Integer
    Private _Extension As String
    Private _NombreEtiqueta As String
    ''' <summary>
    ''' _NumeroEtiquetas is a Long count exposed by NumeroEtiquetas. _GeneraEtiqueta does not read
    ''' it; its copy count uses _NumeroDeEtiquetas.
    ''' </summary>
    Private _NumeroEtiquetas As Long 'Versión 1.0.2221
    Private _IDTipoInventario As Integer
    Private _NombreTipoInventario As String
    Private _TipoDatos As Integer
    Private _IDTipoTransaccion As Integer
    ''' <summary>
    ''' _TransaccionDB is typed Object, so rollback, commit, Err and ErrorStr are resolved by late
    ''' binding at run time. A member the object lacks fails only when called, and a Nothing value
    ''' throws NullReferenceException inside _Rollback and _Procesa.
    ''' </summary>
    Private _TransaccionDB As Object
    Private _IDImpresora As String
    Private _NumeroArchivo As Integer
    Private _FechaHora As DateTime
    Private _Telefono As String
    Private _RFC As String
    Private _NombreBascula As String
    ''' <summary>
    ''' _NombreImpresora is filled by _UsuarioImpresora from the first printer row found for
    ''' IDUsuario.
    ''' </summary>
    Private _NombreImpresora As String
    Private _IDUsuarioEmpaque As String

    Private _IDProductoDet As String
    Private _CantidadSurtida As Integer
    Private _IDEstadoCalidadDet As String
    Private _TipoLoteDet As String
    Private _LoteDet As String

    Private _FechaHoraEmpaque As DateTime
    Private _callecia As String
    Private _colcia As String
    Private _delegacioncia As String
    Private _edocia As String
    Private _paiscia As String
    Private _cpcia As String

    Private _RazonBodega As String

    Private _CalleBodega As String
    Private _ColBodega As String

    Private _DelBodega As String

    Private _EdoBodega As String

    Private _CPBodega As String

    ''' <summary>
    ''' _NombreSalida is the storage behind the NombreTipoSalida property.
    ''' </summary>
    Private _NombreSalida As String
    Private _TotalPzs As String
    Private _Leyenda As String

    Private _IDTipoLote As String
    Private _Lote As String

#End Region

#Region " Propiedades "
    ' <add> ID 110 Genera Etiqueta Empaque
    Public Property FolioEmpaque() As String
        Get
            Return _FolioEmpaque
        End Get
        Set(ByVal Value As String)
            _FolioEmpaque = Value
        End Set
    End Property

    Public Property contadorArchivos() As Integer
        Get
            Return _contadorArchivos
        End Get
        Set(ByVal Value As Integer)
            _contadorArchivos = Value
        End Set
    End Property

    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property
    Public ReadOnly Property NombreNave() As String
        Get
            Return _NombreNave
        End Get
    End Property

    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property
    Public ReadOnly Property NombreArea() As String
        Get
            Return _NombreArea
        End Get
    End Property

    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property
    Public ReadOnly Property NombreSector() As String
        Get
            Return _NombreSector
        End Get
    End Property
    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property
    Public ReadOnly Property NombrePasillo() As String
        Get
            Return _NombrePasillo
        End Get
    End Property
    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property
    Public ReadOnly Property IDUsoUbicacion() As Integer
        Get
            Return _IDUsoUbicacion
        End Get
    End Property
    Public ReadOnly Property NombreUso() As String
        Get
            Return _NombreUso
        End Get
    End Property
    Public ReadOnly Property IDTipoUbicacion() As Integer
        Get
            Return _IDTipoUbicacion
        End Get
    End Property
    Public ReadOnly Property NombreTipo() As String
        Get
            Return _NombreTipo
        End Get
    End Property
    Public ReadOnly Property PosX() As Integer
        Get
            Return _PosX
        End Get
    End Property
    Public ReadOnly Property PosY() As Integer
        Get
            Return _PosY
        End Get
    End Property
    Public ReadOnly Property Capacidad() As Integer
        Get
            Return _Capacidad
        End Get
    End Property
    Public ReadOnly Property NombreUbicacion() As String
        Get
            Return _NombreUbicacion
        End Get
    End Property
    ''' <summary>
    ''' A Property with no access modifier inside a class is Public, so EAN13 and Destinatario are
    ''' as visible as the members marked Public.
    ''' </summary>
    Property EAN13() As String
        Get
            Return _EAN13
        End Get
        Set(ByVal Value As String)
            _EAN13 = Value
        End Set
    End Property
    Property Destinatario() As String
        Get
            Return _Destinatario
        End Get
        Set(ByVal Value As String)
            _Destinatario = Value
        End Set
    End Property
    ''' <summary>
    ''' The Decimal value set here is stored as Double, so digits beyond what a Double holds (about
    ''' 15 to 17 significant digits) can come back slightly different. A Double outside Decimal's
    ''' range throws OverflowException on the read.
    ''' </summary>
    Public Property VolumenE() As Decimal
        Get
            Return _VolumenE
        End Get
        Set(ByVal Value As Decimal)
            _VolumenE = Value
        End Set
    End Property
    ''' <summary>
    ''' PesoE converts in the same way as VolumenE: Decimal in, Double stored, Decimal out.
    ''' </summary>
    Public Property PesoE() As Decimal
        Get
            Return _PesoE
        End Get
        Set(ByVal Value As Decimal)
            _PesoE = Value
        End Set
    End Property
    Public Property Total() As Integer
        Get
            Return _Total
        End Get
        Set(ByVal Value As Integer)
            _Total = Value
        End Set
    End Property
    Public ReadOnly Property UPC128() As String
        Get
            Return _UPC128
        End Get
    End Property
    Public ReadOnly Property DUN14() As String
        Get
            Return _DUN14
        End Get
    End Property
    ''' <summary>
    ''' The getter converts _PesoP from Double to Decimal on each read, and so do the other getters
    ''' down to VolumenP.
    ''' </summary>
    Private ReadOnly Property PesoP() As Decimal
        Get
            Return _PesoP
        End Get
    End Property
    Private ReadOnly Property LargoP() As Decimal
        Get
            Return _LargoP
        End Get
    End Property
    Private ReadOnly Property AnchoP() As Decimal
        Get
            Return _AnchoP
        End Get
    End Property
    Private ReadOnly Property AltoP() As Decimal
        Get
            Return _AltoP
        End Get
    End Property
    Private ReadOnly Property VolumenP() As Decimal
        Get
            Return _VolumenP
        End Get
    End Property

    Public Property Especie() As String
        Get
            Return _Especie
        End Get
        Set(ByVal Value As String)
            _Especie = Value
        End Set
    End Property

    Public Property Variedad() As String
        Get
            Return _Variedad
        End Get
        Set(ByVal Value As String)
            _Variedad = Value
        End Set
    End Property

    Public Property Calibre() As String
        Get
            Return _Calibre
        End Get
        Set(ByVal Value As String)
            _Calibre = Value
        End Set
    End Property

    Public Property Categoria() As String
        Get
            Return _Categoria
        End Get
        Set(ByVal Value As String)
            _Categoria = Value
        End Set
    End Property

    Public ReadOnly Property Origen() As String
        Get
            Return _Origen
        End Get
    End Property

    Public ReadOnly Property NombreDivisionProducto() As String
        Get
            Return _NombreDivisionProducto
        End Get
    End Property

    Public ReadOnly Property NombreGrupoProducto() As String
        Get
            Return _NombreGrupoProducto
        End Get
    End Property

    Public ReadOnly Property NombreFamiliaProducto() As String
        Get
            Return _NombreFamiliaProducto
        End Get
    End Property

    Public Property lstConjuntos() As String
        Get
            Return _lstConjuntos
        End Get
        Set(ByVal Value As String)
            _lstConjuntos = Value
        End Set
    End Property
    Private ReadOnly Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
    End Property

    ''' <summary>
    ''' IDBodega, IDCompania and their name properties are private yet writable, so only code inside
    ''' the class can assign warehouse and company data.
    ''' </summary>
    Private Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Private Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
        Set(ByVal Value As String)
            _NombreBodega = Value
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

    Private Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
        Set(ByVal Value As String)
            _NombreCompania = Value
        End Set
    End Property

    Private ReadOnly Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
    End Property

    Private ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property

    Private ReadOnly Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
    End Property

    Private ReadOnly Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
    End Property

    Private ReadOnly Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
    End Property

    Private ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property

    Private Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
        Set(ByVal Value As String)
            _NombreProducto = Value
        End Set
    End Property

    Private ReadOnly Property IDUnidadMedida() As String
        Get
            Return _IDUnidadMedida
        End Get
    End Property

    Private ReadOnly Property NombreUnidadMedida() As String
        Get
            Return _NombreUnidadMedida
        End Get
    End Property

    Private ReadOnly Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
    End Property

    Private ReadOnly Property LoteInterno() As String
        Get
            Return _LoteInterno
        End Get
    End Property

    Private ReadOnly Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
    End Property

    Private ReadOnly Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
    End Property

    Private ReadOnly Property CajaXConjunto() As Integer
        Get
            Return _CajaXConjunto
        End Get
    End Property

    ''' <summary>
    ''' Math.Round without a MidpointRounding argument uses round-half-to-even. For example,
    ''' rounding 0.125 to two places gives 0.12, not 0.13, and 0.375 gives 0.38.
    ''' </summary>
    Private ReadOnly Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
    End Property

    ''' <summary>
    ''' Cantidad is rounded to nDECIMALES places the same way as UnidadXCaja.
    ''' </summary>
    Private ReadOnly Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
    End Property

    ''' <summary>
    ''' The property is named Caja although its field is _Cajas. It rounds like the two properties
    ''' above.
    ''' </summary>
    Private ReadOnly Property Caja() As Double
        Get
            Return Math.Round(_Cajas, nDECIMALES)
        End Get
    End Property

    ''' <summary>
    ''' FechaReanalisis returns DateTime.MinValue when the field was never assigned.
    ''' </summary>
    Private ReadOnly Property FechaReanalisis() As DateTime
        Get
            Return _FechaReanalisis
        End Get
    End Property

    Private ReadOnly Property FechaCaducidad() As DateTime
        Get
            Return _FechaCaducidad
        End Get
    End Property

    Private ReadOnly Property Preingreso() As Boolean
        Get
            Return _Preingreso
        End Get
    End Property

    Public ReadOnly Property IDContenedor() As String
        Get
            Return _IDContenedor
        End Get
    End Property

    Private ReadOnly Property NombreContenedor() As String
        Get
            Return _NombreContenedor
        End Get
    End Property

    Private ReadOnly Property Tolerancia() As Decimal
        Get
            Return _Tolerancia
        End Get
    End Property

    ''' <summary>
    ''' Peso exposes the Double _Peso as Decimal, converting on each get and set.
    ''' </summary>
    Private Property Peso() As Decimal
        Get
            Return _Peso
        End Get
        Set(ByVal Value As Decimal)
            _Peso = Value
        End Set
    End Property

    Private ReadOnly Property Largo() As Decimal
        Get
            Return _Largo
        End Get
    End Property

    Private ReadOnly Property Ancho() As Decimal
        Get
            Return _Ancho
        End Get
    End Property

    Private ReadOnly Property Alto() As Decimal
        Get
            Return _Alto
        End Get
    End Property

    Private ReadOnly Property Volumen() As Decimal
        Get
            Return _Volumen
        End Get
    End Property

    Private Property callecia() As String
        Get
            Return _callecia
        End Get
        Set(ByVal Value As String)
            _callecia = Value
        End Set
    End Property
    Private Property colcia() As String
        Get
            Return _colcia
        End Get
        Set(ByVal Value As String)
            _colcia = Value
        End Set
    End Property
    Private Property delegacioncia() As String
        Get
            Return _delegacioncia
        End Get
        Set(ByVal Value As String)
            _delegacioncia = Value
        End Set
    End Property
    Private Property edocia() As String
        Get
            Return _edocia
        End Get
        Set(ByVal Value As String)
            _edocia = Value
        End Set
    End Property
    Private Property paiscia() As String
        Get
            Return _paiscia
        End Get
        Set(ByVal Value As String)
            _paiscia = Value
        End Set
    End Property
    Private Property cpcia() As String
        Get
            Return _cpcia
        End Get
        Set(ByVal Value As String)
            _cpcia = Value
        End Set
    End Property

    Private Property RazonBodega() As String
        Get
            Return _RazonBodega
        End Get
        Set(ByVal Value As String)
            _RazonBodega = Value
        End Set
    End Property


    Private Property CalleBodega() As String
        Get
            Return _CalleBodega
        End Get
        Set(ByVal Value As String)
            _CalleBodega = Value
        End Set
    End Property

    Private Property ColBodega() As String
        Get
            Return _ColBodega
        End Get
        Set(ByVal Value As String)
            _ColBodega = Value
        End Set
    End Property

    Private Property DelBodega() As String
        Get
            Return _DelBodega
        End Get
        Set(ByVal Value As String)
            _DelBodega = Value
        End Set
    End Property

    Private Property EdoBodega() As String
        Get
            Return _EdoBodega
        End Get
        Set(ByVal Value As String)
            _EdoBodega = Value
        End Set
    End Property

    Private Property CPBodega() As String
        Get
            Return _CPBodega
        End Get
        Set(ByVal Value As String)
            _CPBodega = Value
        End Set
    End Property

    ''' <summary>
    ''' NombreTipoSalida reads and writes _NombreSalida, so the _NombreTipoSalida field keeps its
    ''' own separate value.
    ''' </summary>
    Private Property NombreTipoSalida() As String
        Get
            Return _NombreSalida
        End Get
        Set(ByVal Value As String)
            _NombreSalida = Value
        End Set
    End Property
    Private Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal Value As String)
            _DocumentoAlternativo = Value
        End Set
    End Property
    Private Property DocumentoReferencia() As String
        Get
            Return _DocumentoReferencia
        End Get
        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property
    Private Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Private Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Private Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    Private Property TotalPzs() As String
        Get
            Return _TotalPzs
        End Get
        Set(ByVal Value As String)
            _TotalPzs = Value
        End Set
    End Property
    Private Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Private Property Leyenda() As String
        Get
            Return _Leyenda
        End Get
        Set(ByVal Value As String)
            _Leyenda = Value
        End Set
    End Property
    Private Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Private Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Value As String)
            _IDTipoLote = Value
        End Set
    End Property
    Private Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property


    Private ReadOnly Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
    End Property

    Private ReadOnly Property NombreOrigen() As String
        Get
            Return _NombreOrigen
        End Get
    End Property

    Private Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property

    Private Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
        Set(ByVal Value As String)
            _NombreDestino = Value
        End Set
    End Property

    Private Property IDTipoSalida() As Integer
        Get
            Return _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property

    Private ReadOnly Property OrdenCompra1() As String
        Get
            Return _OrdenCompra1
        End Get
    End Property
    Private ReadOnly Property OrdenCompra2() As String
        Get
            Return _OrdenCompra2
        End Get
    End Property
    Private ReadOnly Property OrdenCompra3() As String
        Get
            Return _OrdenCompra3
        End Get
    End Property
    Private ReadOnly Property Fecha() As DateTime
        Get
            Return _Fecha
        End Get
    End Property
    Private ReadOnly Property Bultos() As String
        Get
            Return _Bultos
        End Get
    End Property
    Private ReadOnly Property Factura() As String
        Get
            Return _Factura
        End Get
    End Property

    Private ReadOnly Property Pallet() As String
        Get
            Return _Pallet
        End Get
    End Property

    Private ReadOnly Property Proveedor() As String
        Get
            Return _Proveedor
        End Get
    End Property
    Private ReadOnly Property Destino() As String
        Get
            Return _Destino
        End Get
    End Property

    Private Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Private Property IDUsuarioEmpaque() As String
        Get
            Return _IDUsuarioEmpaque
        End Get
        Set(ByVal Value As String)
            _IDUsuarioEmpaque = Value
        End Set
    End Property

    Private ReadOnly Property IDNivelImpresionEtiqueta() As Integer
        Get
            Return _IDNivelImpresionEtiqueta
        End Get
    End Property

    Private ReadOnly Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
    End Property

    Private ReadOnly Property NombreEtiqueta() As String
        Get
            Return _NombreEtiqueta
        End Get
    End Property

    ''' <summary>
    ''' NumeroEtiquetas returns the Long _NumeroEtiquetas, which is a different field from the
    ''' _NumeroDeEtiquetas that NumeroDeEtiquetas returns.
    ''' </summary>
    Private ReadOnly Property NumeroEtiquetas() As Long
        Get
            Return _NumeroEtiquetas
        End Get
    End Property

    Private ReadOnly Property IDTipoInventario() As Integer
        Get
            Return _IDTipoInventario
        End Get
    End Property

    Private ReadOnly Property NombreTipoInventario() As String
        Get
            Return _NombreTipoInventario
        End Get
    End Property

    Private ReadOnly Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
    End Property

    Private ReadOnly Property IDTipoEtiquetaMaestra() As Integer
        Get
            Return _IDTipoEtiquetaMaestra
        End Get
    End Property

    ''' <summary>
    ''' TransaccionDB is read-only here, so the transaction object has to be assigned to
    ''' _TransaccionDB inside the class before _Rollback or _Procesa run.
    ''' </summary>
    Private ReadOnly Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
    End Property

    Public Property IDImpresora() As String
        Get
            Return _IDImpresora
        End Get
        Set(ByVal Value As String)
            _IDImpresora = Value
        End Set
    End Property

    Private Property EtiquetaMaestra() As String
        Get
            Return _EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _EtiquetaMaestra = Value
        End Set
    End Property
    ''' <summary>
    ''' The Integer field is converted to String on return; for example, 3 is returned as "3".
    ''' </summary>
    Private ReadOnly Property NumeroDeEtiqueta() As String
        Get
            Return _NumeroDeEtiqueta
        End Get
    End Property
    ''' <summary>
    ''' NumeroDeEtiquetas converts to String in the same way. _GeneraEtiqueta compares the
    ''' underlying Integer field directly, not this string.
    ''' </summary>
    Private ReadOnly Property NumeroDeEtiquetas() As String
        Get
            Return _NumeroDeEtiquetas
        End Get
    End Property

    Private Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property

    Private ReadOnly Property sEtiquetaEmpaque() As String
        Get
            Return _sEtiquetaEmpaque
        End Get
    End Property

    Private Property IDAnden() As String
        Get
            Return _IDAnden
        End Get
        Set(ByVal Value As String)
            _IDAnden = Value
        End Set
    End Property

    Private ReadOnly Property CalleNumero() As String
        Get
            Return _CalleNumero
        End Get
    End Property

    Private ReadOnly Property ColoniaPoblacion() As String
        Get
            Return _ColoniaPoblacion
        End Get
    End Property

    Private ReadOnly Property DelegacionMunicipio() As String
        Get
            Return _DelegacionMunicipio
        End Get
    End Property

    Private ReadOnly Property EstadoFederativo() As String
        Get
            Return _EstadoFederativo
        End Get
    End Property

    Private ReadOnly Property CodigoPostal() As String
        Get
            Return _CodigoPostal
        End Get
    End Property

    Private ReadOnly Property PesoTeorico() As String
        Get
            Return _PesoTeorico
        End Get
    End Property

    Private ReadOnly Property PesoBascula() As String
        Get
            Return _PesoBascula
        End Get
    End Property


    Private ReadOnly Property NumeroArchivo() As Integer
        Get
            Return _NumeroArchivo
        End Get
    End Property

    Private ReadOnly Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
    End Property

    Private ReadOnly Property Telefono() As String
        Get
            Return _Telefono
        End Get
    End Property

    Private ReadOnly Property RFC() As String
        Get
            Return _RFC
        End Get
    End Property

    Private ReadOnly Property NombreImpresora() As String
        Get
            Return _NombreImpresora
        End Get
    End Property

    Private Property IDProductoDet() As String
        Get
            Return _IDProductoDet
        End Get
        Set(ByVal Value As String)
            _IDProductoDet = Value
        End Set
    End Property

    ''' <summary>
    ''' CantidadSurtida and FechaHoraEmpaque are among the few public writable properties, so
    ''' callers can set them directly instead of through code inside the class.
    ''' </summary>
    Public Property CantidadSurtida() As Integer
        Get
            Return _CantidadSurtida
        End Get
        Set(ByVal Value As Integer)
            _CantidadSurtida = Value
        End Set
    End Property

    Private Property IDEstadoCalidadDet() As String
        Get
            Return _IDEstadoCalidadDet
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidadDet = Value
        End Set
    End Property

    Private Property TipoLoteDet() As String
        Get
            Return _TipoLoteDet
        End Get
        Set(ByVal Value As String)
            _TipoLoteDet = Value
        End Set
    End Property

    Private Property LoteDet() As String
        Get
            Return _LoteDet
        End Get
        Set(ByVal Value As String)
            _LoteDet = Value
        End Set
    End Property

    Private Property IDDetalleSalida() As Integer
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleSalida = Value
        End Set
    End Property

    Private Property IDSubDetalleSalida() As Integer
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal Value As Integer)
            _IDSubDetalleSalida = Value
        End Set
    End Property

    Private Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    Public Property FechaHoraEmpaque() As DateTime
        Get
            Return _FechaHoraEmpaque
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraEmpaque = Value
        End Set
    End Property

    Private Property NombreBascula() As String
        Get
            Return _NombreBascula
        End Get
        Set(ByVal Value As String)
            _NombreBascula = Value
        End Set
    End Property

#End Region

#Region "Métodos Privados"

    ' <add> ID: 7
    Private Sub _Rollback()
        ' The rollback is attempted every time. Only a rollback failure changes _Err and
        ' _ErrorStr, so an error recorded before the call survives when the rollback itself
        ' succeeds.
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub

    ' <add> ID: 7
    Private Sub _Procesa()
        ' _Err decides the outcome. Any error already recorded by earlier steps causes a rollback
        ' instead of a commit, so _Err must be False at this point for work to be kept.
        If _Err = False Then
            TransaccionDB.commit()
            ' On a successful commit _ErrorStr is reset to Nothing, so a caller checking it
            ' afterwards sees no message.
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                ' The commit error is stored first and then a rollback is tried. If that rollback
                ' also fails, its message overwrites the commit message, so only the last failure
                ' remains in _ErrorStr.
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If
        Else
            ' With an error already present, the existing message is kept unless this rollback
            ' fails as well.
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub

    ' <add> ID: 7
    Private Sub _GeneraEtiqueta(ByVal CadenaEtiqueta As String, ByVal ArchivoEtiqueta As String)
        Dim sRutaEtiqueta As String
        ' ConfigurationSettings.AppSettings.GetValues returns Nothing for a missing key, so
        ' GetValue(0) throws NullReferenceException when strRutaEtiqueta is not configured. The
        ' same holds for ModuloPackingList and strPrintPackingList below.
        sRutaEtiqueta = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaEtiqueta").GetValue(0)
        Dim sRutaPL As String
        sRutaPL = System.Configuration.ConfigurationSettings.AppSettings.GetValues("ModuloPackingList").GetValue(0)
        Dim sRuta As String
        ' The folder and file name are joined by plain concatenation, so the setting must end with
        ' a separator: "C:\Etiquetas\" + "A.txt" gives "C:\Etiquetas\A.txt", but "C:\Etiquetas" +
        ' "A.txt" gives "C:\EtiquetasA.txt".
        sRuta = sRutaEtiqueta + ArchivoEtiqueta
        Dim sw As StreamWriter
        Dim k As New VariablesRF_Class
        ' NumeroEtiquetasN starts at 0 on every call, so the first check below always runs and the
        ' per-user setting is read each time.
        Dim NumeroEtiquetasN As Integer
        Dim j As Integer = 0

        If NumeroEtiquetasN = 0 Then
            ' The stored value is parsed with CDbl and then rounded by CInt with
            ' round-half-to-even: "3.7" gives 4 and "2.5" gives 2. A value CDbl cannot parse
            ' throws here, before any Try block, so that exception leaves the method instead of
            ' being recorded in _Err.
            NumeroEtiquetasN = CInt(CDbl(k.ObtieneValor(IDUsuario, "Etiquetas")))
        End If

        ' A zero setting falls back to a single copy, so at least one label is always written.
        If NumeroEtiquetasN = 0 Then
            NumeroEtiquetasN = 1
        End If
        ' _NumeroDeEtiquetas can raise the count but never lower it. A setting of 2 with
        ' _NumeroDeEtiquetas 5 writes 5 copies, and a setting of 4 with _NumeroDeEtiquetas 1
        ' writes 4.
        If NumeroEtiquetasN < _NumeroDeEtiquetas Then
            NumeroEtiquetasN = _NumeroDeEtiquetas
        End If
        ' The three write blocks that follow differ only in the target path (strPrintPackingList
        ' or strRutaEtiqueta plus the file name). A change to the file format or error handling
        ' must be made in all three.
        If sRutaPL = "SI" Then
            ' This line needs a live web request, because HttpContext.Current is Nothing outside
            ' one and the Session access would throw. A session value of Nothing compares unequal
            ' to "SI", which sends the file to the normal label path.
            If HttpContext.Current.Session("PackingList") = "SI" Then

                ' This creates a PackingList folder under the label folder when it is not found.
                ' The file itself is written to the path built from strPrintPackingList, not into
                ' this folder.
                If Not (System.IO.Directory.Exists(sRutaEtiqueta + "PackingList")) Then
                    System.IO.Directory.CreateDirectory(sRutaEtiqueta + "\PackingList")
                End If

                Dim sRutaEtiPL As String
                sRutaEtiPL = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strPrintPackingList").GetValue(0)
                Dim sRuta2 As String
                sRuta2 = sRutaEtiPL + ArchivoEtiqueta
                Try
                    ' Passing False for append overwrites any earlier file with the same name.
                    ' Encoding.Default is the system's ANSI code page, so characters outside it
                    ' are replaced when written.
                    sw = New StreamWriter(sRuta2, False, System.Text.Encoding.Default)
                    ' The whole label text is written once per copy, each followed by CR LF. For
                    ' example, 3 copies put the string three times, one after another, in a single
                    ' file.
                    For j = 0 To NumeroEtiquetasN - 1
                        sw.Write(CadenaEtiqueta + CHR(13) + CHR(10))
                    Next j
                    sw.Close()
                    ' Sleep(6000) is reached only after the write and Close succeed, so the
                    ' failure path returns without it.
                    Sleep(6000)
                Catch ex As Exception
                    _Err = True
                    ' The error message ends with the target path so the failing folder or file
                    ' can be identified from _ErrorStr.
                    _ErrorStr = ex.Message + Space(1) + sRuta2
                    ' If the StreamWriter constructor itself failed, sw is still Nothing and
                    ' _CierraArchivo does nothing.
                    _CierraArchivo(sw)
                End Try
            Else
                Try
                    sw = New StreamWriter(sRuta, False, System.Text.Encoding.Default)
                    For j = 0 To NumeroEtiquetasN - 1
                        sw.Write(CadenaEtiqueta + CHR(13) + CHR(10))
                    Next j
                    sw.Close()
                    ' This is the same success-only call as in the packing-list branch, here after
                    ' writing to the strRutaEtiqueta path.
                    Sleep(6000)
                Catch ex As Exception
                    _Err = True
                    _ErrorStr = ex.Message + Space(1) + sRuta
                    _CierraArchivo(sw)
                End Try
            End If
        Else
            Try
                ' This branch runs when the packing-list module is not enabled. It writes the same
                ' repeated content to the strRutaEtiqueta path and handles errors the same way as
                ' the blocks above.
                sw = New StreamWriter(sRuta, False, System.Text.Encoding.Default)
                For j = 0 To NumeroEtiquetasN - 1
                    sw.Write(CadenaEtiqueta + CHR(13) + CHR(10))
                Next j
                sw.Close()
                Sleep(6000)
            Catch ex As Exception
                _Err = True
                _ErrorStr = ex.Message + Space(1) + sRuta
                _CierraArchivo(sw)
            End Try
        End If

        k = Nothing
    End Sub

    ''' <summary>
    ''' _CierraArchivo closes a writer left open by a failed write. It ignores any exception from
    ''' Close so that the message already set in _ErrorStr is not replaced.
    ''' </summary>
    Private Sub _CierraArchivo(ByVal sw As StreamWriter)
        If Not (sw Is Nothing) Then
            Try
                sw.Close()
            Catch
            End Try
        End If
    End Sub

    ' <add> ID: 11
    Private Sub _UsuarioImpresora(ByRef sNombreImpresora As String)

        ' _UsuarioImpresora queries the printers assigned to IDUsuario and returns the first
        ' printer's name through the ByRef argument, also storing it in _NombreImpresora.
        Dim oUsuarioImpresora As New UsuarioImpresora_Class
        Dim odtsUsuarioImpresora As DataSet
        Dim odtUsuarioImpresora As DataTable
        Dim n As Integer = 0

        oUsuarioImpresora.IDUsuario = Me.IDUsuario

        ' Selecciona returns a DataSet, and its first table is read only when the collaborator
        ' reports no error through its Err property.
        odtsUsuarioImpresora = oUsuarioImpresora.Selecciona(UsuarioImpresora_Class.OpcionConsulta.SeleccionaXUsuario)

        If oUsuarioImpresora.Err = False Then
            odtUsuarioImpresora = odtsUsuarioImpresora.Tables(0)
            If odtUsuarioImpresora.Rows.Count > 0 Then
                ' The loop exits after its first pass and reads Rows(n) with n fixed at 0, so only
                ' the first row's printer is used even when the user has several.
                For Each oRow As DataRow In odtUsuarioImpresora.Rows
                    ' A DBNull NombreImpresora becomes Nothing. When the table has no rows, the
                    ' ByRef argument keeps whatever the caller passed in and _NombreImpresora is
                    ' left unchanged.
                    sNombreImpresora = IIf(odtUsuarioImpresora.Rows(n).IsNull("NombreImpresora"), Nothing, odtUsuarioImpresora.Rows(n).Item("NombreImpresora"))
                    Me._NombreImpresora = sNombreImpresora
                    Exit For
                Next
            End If
        Else
            ' On a failed query the collaborator's error is copied here and sNombreImpresora is
            ' not touched.
            Me._Err = oUsuarioImpresora.Err
            Me._ErrorStr = oUsuarioImpresora.ErrorStr
        End If

        ' Both the DataSet and its table are disposed when present. The table check matters on the
        ' error path, where odtUsuarioImpresora was never assigned.
        If Not (odtsUsuarioImpresora Is Nothing) Then
            odtsUsuarioImpresora.Dispose()
            odtsUsuarioImpresora = Nothing
        End If
        If Not (odtUsuarioImpresora Is Nothing) Then
            odtUsuarioImpresora.Dispose()
            odtUsuarioImpresora = Nothing
        End If

        oUsuarioImpresora = Nothing

    End Sub

    ' <add> ID: 18
    Private Sub _TipoEtiqueta(ByVal iIDTipoEtiqueta As TipoEtiqueta, ByRef sNombreTipoEtiqueta As String)

        ' _TipoEtiqueta loads the label type record whose ID is iIDTipoEtiqueta and returns its
        ' name through the ByRef argument.
        Dim oTipoEtiqueta As New EntidadC_Class(EntidadC_Class.Entidad.TipoEtiqueta)

        oTipoEtiqueta.ID = iIDTipoEtiqueta
        ' SeleccionaProceso fills the entity's fields, including Nombre, for the ID set just
        ' above, and its outcome is read from the entity's Err.
        oTipoEtiqueta.SeleccionaProceso(False)

        If oTipoEtiqueta.Err = False Then

            ' The trimmed name is passed to BuscaEliminaCadena with a single space as the first
            ' argument, and Mid then keeps at most the first 15 characters. A 20-character result
            ' is cut to 15, and a 9-character one is returned whole.
            sNombreTipoEtiqueta = Mid(BuscaEliminaCadena(" ", oTipoEtiqueta.Nombre.Trim), 1, 15)

        Else
            ' On failure sNombreTipoEtiqueta keeps the value the caller passed in, and the
            ' entity's error is copied into this object.
            Me._Err = oTipoEtiqueta.Err
            Me._ErrorStr = oTipoEtiqueta.ErrorStr
        End If

        oTipoEtiqueta = Nothing

    End Sub

#End Region

End Class
