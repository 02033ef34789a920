''' <summary>
''' A stored inventory set: its location, product and unit, three lot numbers, quantities, dates and
''' price.
''' </summary>
Public Class ConjuntoGenerica_Class
    Inherits EntidadGenerica_Class

#Region " Atributos Privados de la Clase "

    ''' <summary>
    ''' _IDConjunto is a String key, while _IDBodega and _IDCompania are Integer keys, the same
    ''' types as the matching keys on CitaTransporteGenerica_Class.
    ''' </summary>
    Private _IDConjunto As String
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    ''' <summary>
    ''' System.Int32 is the same type as Integer, which matches the IDTipoContenedor property.
    ''' </summary>
    Private _IDTipoContenedor As System.Int32
    Private _IDContenedor As String
    ''' <summary>
    ''' The document key is a String and the detail key beside it is an Integer. Nothing checks that
    ''' a detail number belongs to the document stored with it.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Integer
    Private _IDDocumentoMovimientoInterno As String
    Private _IDEstadoCalidad As String
    Private _IDProducto As String
    Private _IDUnidadMedida As String
    ''' <summary>
    ''' Long, wider than the other numeric keys. Narrowing it to Integer overflows above
    ''' 2,147,483,647.
    ''' </summary>
    Private _IDUbicacion As Long
    Private _IDDestino As String
    ''' <summary>
    ''' _ConjuntoOrigen is a String like _IDConjunto, while _IDArmadoOrigen near the end is an
    ''' Integer. The two origin fields are independent and nothing links them.
    ''' </summary>
    Private _ConjuntoOrigen As String
    Private _EtiquetaMaestra As String
    ''' <summary>
    ''' _Posicion has no range, so zero and negative values are stored as given.
    ''' </summary>
    Private _Posicion As Integer
    ''' <summary>
    ''' The three lot fields are set independently. Any of them may be Nothing while the others hold
    ''' values, and none is checked against another.
    ''' </summary>
    Private _LoteInterno As String
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    Private _FacturaOriginal As String
    ''' <summary>
    ''' This is a String key, the same type as IDCitaTransporte on CitaTransporteGenerica_Class.
    ''' Nothing in either class links the two.
    ''' </summary>
    Private _IDRecepcionTransporte As String
    ''' <summary>
    ''' _CajaXConjunto, _UnidadXCaja and _Cantidad are stored independently. With CajaXConjunto 10
    ''' and UnidadXCaja 2.5, the class does not compute a Cantidad of 25, so a caller that changes
    ''' one must update the others itself.
    ''' </summary>
    Private _CajaXConjunto As Integer
    Private _UnidadXCaja As Double
    Private _Cantidad As Double
    Private _FechaReanalisis As DateTime
    Private _FechaCaducidad As DateTime
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _FechaFabricacion As DateTime
    Private _IDArmadoOrigen As Integer
    ''' <summary>
    ''' _Precio is a single Double with no currency field. It uses the same nDECIMALES rounding as
    ''' the quantities.
    ''' </summary>
    Private _Precio As Double

#End Region

#Region " Propiedades de la Clase "

    Public Property IDConjunto() As String
        Get
            Return Me._IDConjunto
        End Get
        Set(ByVal Value As String)
            Me._IDConjunto = Value
        End Set
    End Property

    ''' <summary>
    ''' Like every property here except UnidadXCaja, Cantidad and Precio, this one passes the value
    ''' through unchanged in both directions.
    ''' </summary>
    Public Property IDBodega() As Integer
        Get
            Return Me._IDBodega
        End Get
        Set(ByVal Value As Integer)
            Me._IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return Me._IDCompania
        End Get
        Set(ByVal Value As Integer)
            Me._IDCompania = Value
        End Set
    End Property

    ''' <summary>
    ''' The property type Integer and the field type System.Int32 are the same type, so no
    ''' conversion happens on get or set.
    ''' </summary>
    Public Property IDTipoContenedor() As Integer
        Get
            Return Me._IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            Me._IDTipoContenedor = Value
        End Set
    End Property

    Public Property IDContenedor() As String
        Get
            Return Me._IDContenedor
        End Get
        Set(ByVal Value As String)
            Me._IDContenedor = Value
        End Set
    End Property

    Public Property IDDocumentoIngreso() As String
        Get
            Return Me._IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            Me._IDDocumentoIngreso = Value
        End Set
    End Property

    Public Property IDDetalleIngreso() As Integer
        Get
            Return Me._IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            Me._IDDetalleIngreso = Value
        End Set
    End Property

    Public Property IDDocumentoMovimientoInterno() As String
        Get
            Return Me._IDDocumentoMovimientoInterno
        End Get
        Set(ByVal Value As String)
            Me._IDDocumentoMovimientoInterno = Value
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            Return Me._IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            Me._IDEstadoCalidad = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return Me._IDProducto
        End Get
        Set(ByVal Value As String)
            Me._IDProducto = Value
        End Set
    End Property

    Public Property IDUnidadMedida() As String
        Get
            Return Me._IDUnidadMedida
        End Get
        Set(ByVal Value As String)
            Me._IDUnidadMedida = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning an Integer value widens it to Long without loss. Reading the value into an Integer
    ''' variable is where overflow can occur.
    ''' </summary>
    Public Property IDUbicacion() As Long
        Get
            Return Me._IDUbicacion
        End Get
        Set(ByVal Value As Long)
            Me._IDUbicacion = Value
        End Set
    End Property

    Public Property IDDestino() As String
        Get
            Return Me._IDDestino
        End Get
        Set(ByVal Value As String)
            Me._IDDestino = Value
        End Set
    End Property

    Public Property ConjuntoOrigen() As String
        Get
            Return Me._ConjuntoOrigen
        End Get
        Set(ByVal Value As String)
            Me._ConjuntoOrigen = Value
        End Set
    End Property

    Public Property EtiquetaMaestra() As String
        Get
            Return Me._EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            Me._EtiquetaMaestra = Value
        End Set
    End Property

    Public Property Posicion() As Integer
        Get
            Return Me._Posicion
        End Get
        Set(ByVal Value As Integer)
            Me._Posicion = Value
        End Set
    End Property

    Public Property LoteInterno() As String
        Get
            Return Me._LoteInterno
        End Get
        Set(ByVal Value As String)
            Me._LoteInterno = Value
        End Set
    End Property

    Public Property LoteFabricante() As String
        Get
            Return Me._LoteFabricante
        End Get
        Set(ByVal Value As String)
            Me._LoteFabricante = Value
        End Set
    End Property

    Public Property LoteProveedor() As String
        Get
            Return Me._LoteProveedor
        End Get
        Set(ByVal Value As String)
            Me._LoteProveedor = Value
        End Set
    End Property

    Public Property FacturaOriginal() As String
        Get
            Return Me._FacturaOriginal
        End Get
        Set(ByVal Value As String)
            Me._FacturaOriginal = Value
        End Set
    End Property

    Public Property IDRecepcionTransporte() As String
        Get
            Return Me._IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            Me._IDRecepcionTransporte = Value
        End Set
    End Property

    ''' <summary>
    ''' A negative or zero box count is stored as given, because the setter has no range check.
    ''' </summary>
    Public Property CajaXConjunto() As Integer
        Get
            Return Me._CajaXConjunto
        End Get
        Set(ByVal Value As Integer)
            Me._CajaXConjunto = Value
        End Set
    End Property

    Public Property UnidadXCaja() As Double
        Get
            ' Rounding again on read changes the result only if nDECIMALES differs from its value
            ' when the field was stored.
            Return Math.Round(Me._UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            ' Stored already rounded to nDECIMALES places using Math.Round's default
            ' round-half-to-even. With 2 places, 0.125 becomes 0.12 and 0.375 becomes 0.38.
            ' Math.Round throws ArgumentOutOfRangeException if nDECIMALES is outside 0 to 15.
            Me._UnidadXCaja = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Math.Round returns NaN and infinities unchanged, so setting either value stores it without
    ''' an error.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            ' This re-rounds on read the same way the UnidadXCaja getter does. The setter already
            ' rounded the value, so a read normally returns it unchanged: with 2 places, setting
            ' 2.456 stores 2.46 and reading gives 2.46.
            Return Math.Round(Me._Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            ' Same rounding as UnidadXCaja. Sums of rounded quantities can drift from a total
            ' rounded once: with 2 places, three sets of 1/3 each store 0.33 and add up to 0.99,
            ' not 1.00.
            Me._Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Unset dates read as DateTime.MinValue. A comparison on FechaReanalisis, FechaCaducidad or
    ''' FechaFabricacion treats that as earlier than any real date.
    ''' </summary>
    Public Property FechaReanalisis() As DateTime
        Get
            Return Me._FechaReanalisis
        End Get
        Set(ByVal Value As DateTime)
            Me._FechaReanalisis = Value
        End Set
    End Property

    Public Property FechaCaducidad() As DateTime
        Get
            Return Me._FechaCaducidad
        End Get
        Set(ByVal Value As DateTime)
            Me._FechaCaducidad = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return Me._Observacion
        End Get
        Set(ByVal Value As String)
            Me._Observacion = Value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return Me._Nota1
        End Get
        Set(ByVal Value As String)
            Me._Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return Me._Nota2
        End Get
        Set(ByVal Value As String)
            Me._Nota2 = Value
        End Set
    End Property

    ''' <summary>
    ''' No order is enforced among FechaFabricacion, FechaReanalisis and FechaCaducidad, so an
    ''' expiry date earlier than the manufacture date is stored as given.
    ''' </summary>
    Public Property FechaFabricacion() As DateTime
        Get
            Return Me._FechaFabricacion
        End Get
        Set(ByVal Value As DateTime)
            Me._FechaFabricacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other Integer keys, IDArmadoOrigen reads 0 until it is set.
    ''' </summary>
    Public Property IDArmadoOrigen() As Integer
        Get
            Return Me._IDArmadoOrigen
        End Get
        Set(ByVal Value As Integer)
            Me._IDArmadoOrigen = Value
        End Set
    End Property

    Public Property Precio() As Double
        Get
            ' With 2 places, a price set as 19.999 is stored as 20 and read back as 20, so the
            ' lost thousandths cannot be recovered.
            Return Math.Round(Me._Precio, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            ' Price is rounded to the same nDECIMALES places as quantities, so any extra precision
            ' in a price is lost when it is set.
            Me._Precio = Math.Round(value, nDECIMALES)
        End Set
    End Property

#End Region

End Class
