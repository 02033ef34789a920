''' <summary>
''' Holds the values of one line of an incoming document as plain properties added to the members
''' inherited from EntidadGenerica_Class, with no methods of its own and no checks between fields.
''' String, Integer, Long and Date properties pass values straight to their backing fields. Every
''' Double property rounds to nDECIMALES places both when it is written and when it is read. Callers
''' therefore always see quantities and amounts at the precision nDECIMALES holds at the moment of
''' reading, whatever precision they supplied.
''' </summary>
Public Class DetalleIngresoGenerica_Class

    Inherits EntidadGenerica_Class


#Region "Variables Privadas"

    ''' <summary>
    ''' Until a setter runs, the String fields are Nothing, the numeric fields are zero and the Date
    ''' fields hold Date.MinValue, so an unset value cannot be told apart from an explicit zero or
    ''' minimum date.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Integer
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDEstadoIngreso As Integer
    Private _DocumentoAlternativo As String
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    Private _FacturaOriginal As String
    Private _NumeroPartidaOriginal As Long
    ''' <summary>
    ''' FechaFactura and FechaCaducidad keep the full Date as given, time part included; nothing
    ''' here compares them or rejects an expiry date earlier than the invoice date.
    ''' </summary>
    Private _FechaFactura As Date
    Private _FechaCaducidad As Date
    ''' <summary>
    ''' Within this class the Double fields below are written only through their setters, so each
    ''' holds a value already rounded to nDECIMALES places.
    ''' </summary>
    Private _CantidadImportada As Double
    Private _CantidadPedida As Double
    Private _CantidadRecibida As Double
    Private _CantidadAduana As Double
    Private _Cantidad As Double
    Private _Precio As Double
    Private _Costo As Double
    Private _Importe As Double
    Private _IVA As Double
    Private _IEPS As Double
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _IDEstadoCalidad As String
    Private _UnidadXCaja As Double
    Private _CajaXConjunto As Long

#End Region

#Region "Propiedades Públicas"

    Public Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
        Set(ByVal value As String)
            _IDDocumentoIngreso = value
        End Set
    End Property

    Public Property IDDetalleIngreso() As Integer
        Get
            Return _IDDetalleIngreso
        End Get
        Set(ByVal value As Integer)
            _IDDetalleIngreso = value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property

    Public Property IDEstadoIngreso() As Integer
        Get
            Return _IDEstadoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDEstadoIngreso = value
        End Set
    End Property

    Public Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal value As String)
            _DocumentoAlternativo = value
        End Set
    End Property

    Public Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal value As String)
            _LoteFabricante = value
        End Set
    End Property

    Public Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal value As String)
            _LoteProveedor = value
        End Set
    End Property

    Public Property FacturaOriginal() As String
        Get
            Return _FacturaOriginal
        End Get
        Set(ByVal value As String)
            _FacturaOriginal = value
        End Set
    End Property

    Public Property NumeroPartidaOriginal() As Long
        Get
            Return _NumeroPartidaOriginal
        End Get
        Set(ByVal value As Long)
            _NumeroPartidaOriginal = value
        End Set
    End Property

    Public Property FechaFactura() As Date
        Get
            Return _FechaFactura
        End Get
        Set(ByVal value As Date)
            _FechaFactura = value
        End Set
    End Property

    Public Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal value As Date)
            _FechaCaducidad = value
        End Set
    End Property

    ''' <summary>
    ''' Because the value is rounded on both sides, a value read back equals Math.Round at the
    ''' current nDECIMALES even if that setting changed after the write. Math.Round here uses its
    ''' default round-half-to-even rule, so with two decimals 0.125 becomes 0.12 and 0.375 becomes
    ''' 0.38.
    ''' </summary>
    Public Property CantidadImportada() As Double
        Get
            Return Math.Round(_CantidadImportada, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadImportada = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadPedida() As Double
        Get
            Return Math.Round(_CantidadPedida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadPedida = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadRecibida() As Double
        Get
            Return Math.Round(_CantidadRecibida, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadRecibida = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property CantidadAduana() As Double
        Get
            Return Math.Round(_CantidadAduana, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadAduana = Math.Round(value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' Precio, Costo, Importe, IVA and IEPS are each rounded on their own and none is derived from
    ''' the others here, so an Importe set by a caller is not recalculated from Cantidad and Precio,
    ''' and separately rounded parts may differ from a rounded total by one unit in the last place.
    ''' </summary>
    Public Property Precio() As Double
        Get
            Return Math.Round(_Precio, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Precio = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property Costo() As Double
        Get
            Return Math.Round(_Costo, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Costo = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property Importe() As Double
        Get
            Return Math.Round(_Importe, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Importe = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property IVA() As Double
        Get
            Return Math.Round(_IVA, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _IVA = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property IEPS() As Double
        Get
            Return Math.Round(_IEPS, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _IEPS = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal value As String)
            _Observacion = value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal value As String)
            _Nota1 = value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal value As String)
            _Nota2 = value
        End Set
    End Property

    ''' <summary>
    ''' Cantidad follows the same round-on-write and round-on-read rule; it is stored apart from
    ''' CantidadPedida, CantidadRecibida, CantidadImportada and CantidadAduana and is not computed
    ''' from them.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Cantidad = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
    End Property

    ''' <summary>
    ''' A fractional units-per-box value survives only to nDECIMALES places; with two decimals, for
    ''' example, 12.5 stays 12.5 while one third becomes 0.33.
    ''' </summary>
    Public Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _UnidadXCaja = Math.Round(value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' CajaXConjunto is a Long stored as given; unlike UnidadXCaja it is not rounded, and zero or
    ''' negative values are accepted without any check.
    ''' </summary>
    Public Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal value As Long)
            _CajaXConjunto = value
        End Set
    End Property

#End Region


End Class
