' Carries the values of one receipt detail line between the code that fills it and the code that
' exports it, through read-write properties over private fields. Every quantity, price, cost,
' amount and tax property except CantidadAux rounds to two decimals both when written and when
' read. Identifiers, text, dates and CantidadAux pass through untouched. No setter validates,
' converts or cross-checks another field, so properties can be set in any order and each keeps
' exactly what the caller gave it after rounding. Two read-only error properties expose protected
' fields that only a derived class can change.
Imports LORSANIX.General_Module
Imports LORSANIX.General_ModuleWS

''' <summary>
''' Holds one goods-receipt line for export. Values only, with no database access in this class.
''' </summary>
Public Class DetalleIngresoExport_Class

    ''' <summary>
    ''' Text fields start as Nothing, and no property turns Nothing into an empty string, so code
    ''' reading an unset text value such as a lot or a note must handle Nothing.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    ''' <summary>
    ''' Integer and Long fields default to 0, so an identifier that was never set reads the same as
    ''' one explicitly set to 0.
    ''' </summary>
    Private _IDDetalleIngreso As Integer
    Private _IDCompania As String
    Private _IDProducto As String
    Private _IDEstadoIngreso As Integer
    Private _DocumentoReferencia As String
    Private _DocumentoAlternativo As String
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    Private _FacturaOriginal As String
    ''' <summary>
    ''' Held as Long rather than Integer, so part numbers beyond the Integer range still fit; the
    ''' setter stores any Long without checks.
    ''' </summary>
    Private _NumeroPartidaOriginal As Long
    ''' <summary>
    ''' An unassigned Date holds its default value, which equals Nothing in Visual Basic.
    ''' </summary>
    Private _FechaFactura As Date
    ''' <summary>
    ''' Like FechaFactura, an unset expiry returns the Date default. No setter compares dates, so an
    ''' expiry earlier than the manufacture or invoice date is stored as given.
    ''' </summary>
    Private _FechaCaducidad As Date
    ''' <summary>
    ''' Quantity and money fields are kept at two decimals through their properties.
    ''' </summary>
    Private _CantidadImportada As Double
    Private _CantidadPedida As Double
    Private _CantidadRecibida As Double
    Private _CantidadAduana As Double
    Private _Cantidad As Double 'esta variable se usa en las devoluciones
    Private _Precio As Double
    Private _Costo As Double
    Private _Importe As Double
    Private _IVA As Double
    Private _IEPS As Double
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _IDEstadoCalidad As String
    Private _FechaFabricacion As Date
    Private _IDBodega As String
    Private _CantidadAux As Double
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' The date setters keep the time of day and the Kind of the value passed; nothing truncates to
    ''' the date or converts between time zones.
    ''' </summary>
    Private _FechaHora As Date

    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property
    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property
    Public Property IDCompania() As String
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Public Property IDEstadoIngreso() As Integer
        Get
            Return _IDEstadoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoIngreso = Value
        End Set
    End Property
    Public Property DocumentoReferencia() As String
        Get
            Return _DocumentoReferencia
        End Get
        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property
    Public Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal Value As String)
            _DocumentoAlternativo = Value
        End Set
    End Property
    Public Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property
    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property
    Public Property FacturaOriginal() As String
        Get
            Return _FacturaOriginal
        End Get
        Set(ByVal Value As String)
            _FacturaOriginal = Value
        End Set
    End Property
    Public Property NumeroPartidaOriginal() As Long
        Get
            Return _NumeroPartidaOriginal
        End Get
        Set(ByVal Value As Long)
            _NumeroPartidaOriginal = Value
        End Set
    End Property
    Public Property FechaFactura() As Date
        Get
            Return _FechaFactura
        End Get
        Set(ByVal Value As Date)
            _FechaFactura = Value
        End Set
    End Property
    Public Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property
    ''' <summary>
    ''' The value is rounded on both set and get with Math.Round's default midpoint-to-even rule.
    ''' For example, 0.125 becomes 0.12 and 0.375 becomes 0.38.
    ''' </summary>
    Public Property CantidadImportada() As Double
        Get
            ' Rounding the field again gives the number it already holds, so a read right after
            ' writing 10.006 returns 10.01 and repeated reads never drift.
            Return Math.Round(_CantidadImportada, 2)
        End Get
        Set(ByVal Value As Double)
            ' Negative values are rounded and kept too, so -3.456 is stored as -3.46. There is no
            ' range check, and a NaN passes through Math.Round unchanged.
            _CantidadImportada = Math.Round(Value, 2)
        End Set
    End Property
    Public Property CantidadPedida() As Double
        Get
            Return Math.Round(_CantidadPedida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadPedida = Math.Round(Value, 2)
        End Set
    End Property
    Public Property CantidadRecibida() As Double
        Get
            Return Math.Round(_CantidadRecibida, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadRecibida = Math.Round(Value, 2)
        End Set
    End Property
    Public Property CantidadAduana() As Double
        Get
            Return Math.Round(_CantidadAduana, 2)
        End Get
        Set(ByVal Value As Double)
            _CantidadAduana = Math.Round(Value, 2)
        End Set
    End Property
    ''' <summary>
    ''' Price, cost, amount and both taxes follow the same two-decimal rounding as the quantities.
    ''' </summary>
    Public Property Precio() As Double
        Get
            Return Math.Round(_Precio, 2)
        End Get
        Set(ByVal Value As Double)
            ' Each money field is rounded on its own and none is derived from another. Setting
            ' Precio to 1.333 reads back as 1.33, and an Importe of 3.999 is stored as 4.00, which
            ' need not agree with 3 × 1.33 = 3.99; any consistency check is left to the caller.
            _Precio = Math.Round(Value, 2)
        End Set
    End Property
    Public Property Costo() As Double
        Get
            Return Math.Round(_Costo, 2)
        End Get
        Set(ByVal Value As Double)
            _Costo = Math.Round(Value, 2)
        End Set
    End Property
    Public Property Importe() As Double
        Get
            Return Math.Round(_Importe, 2)
        End Get
        Set(ByVal Value As Double)
            _Importe = Math.Round(Value, 2)
        End Set
    End Property
    Public Property IVA() As Double
        Get
            Return Math.Round(_IVA, 2)
        End Get
        Set(ByVal Value As Double)
            ' The taxes are assigned directly rather than computed from Importe, so IVA and IEPS
            ' hold whatever rounded amounts the caller sets, including zero.
            _IVA = Math.Round(Value, 2)
        End Set
    End Property
    Public Property IEPS() As Double
        Get
            Return Math.Round(_IEPS, 2)
        End Get
        Set(ByVal Value As Double)
            _IEPS = Math.Round(Value, 2)
        End Set
    End Property
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property
    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Public Property FechaFabricacion() As Date
        Get
            Return _FechaFabricacion
        End Get
        Set(ByVal Value As Date)
            _FechaFabricacion = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other quantities, CantidadAux is stored and returned unrounded.
    ''' </summary>
    Public Property CantidadAux() As Double
        Get
            Return _CantidadAux
        End Get
        Set(ByVal Value As Double)
            _CantidadAux = Value
        End Set
    End Property
    Public Property IDBodega() As String
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As String)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    ''Manejo de Errores
    Protected _Err As Boolean
    ''' <summary>
    ''' _Err and _ErrorStr are independent, since Err never looks at _ErrorStr. A derived class that
    ''' records a message must also set _Err, or callers who check only Err will not notice it.
    ''' </summary>
    Protected _ErrorStr As String

    ''' <summary>
    ''' Nothing in this class assigns _Err or _ErrorStr. They stay False and Nothing unless a
    ''' derived class sets them.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property

    ''' <summary>
    ''' Callers can read the message but not clear it; only a derived class with access to the
    ''' protected field can reset it.
    ''' </summary>
    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property

End Class
