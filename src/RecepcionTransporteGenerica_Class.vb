' Holds the data of one transport reception as read/write properties: identifiers for the
' reception, warehouse, company, type, subtype, states, transport, appointment and location
' (Anden, AreaCajon, PasilloCajon, LadoCajon, Cajon), plus operator, weight, plates, NoEco numbers
' and notes. Setters store values as given without checks, except Peso, which is rounded to
' nDecimales places both on write and on read. Eleven of the IDs have a read-only Nombre
' counterpart backed by a protected field that nothing here assigns, so those names stay Nothing
' until a subclass fills them.
Option Strict Off
Imports System.Math

Public Class RecepcionTransporteGenerica_Class
    Inherits LORSANIX.EntidadGenerica_Class

    ''' <summary>
    ''' These are private, so subclasses reach them only through the public properties; the
    ''' protected Nombre fields below are the ones a subclass can write directly.
    ''' </summary>
    Private _IDRecepcionTransporte As String
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    Private _IDTipoRecepcion As Integer
    Private _IDSubTipoRecepcion As Integer
    Private _IDEstadoRecepcion As Integer
    Private _IDEstadoOperacion As Integer
    Private _IDTipoTransporte As Integer
    Private _IDUnidadTransporte As Integer
    Private _IDCitaTransporte As String
    Private _IDAnden As Integer
    Private _IDAreaCajon As Integer
    Private _IDPasilloCajon As String
    Private _IDLadoCajon As Integer
    Private _IDCajon As Integer
    Private _NombreOperador As String
    ''' <summary>
    ''' Always holds an already rounded weight, because the setter rounds before storing; it starts
    ''' at 0 until Peso is assigned.
    ''' </summary>
    Private _Peso As Double
    Private _PlacaTractor As String
    Private _PlacaRemolque1 As String
    Private _PlacaRemolque2 As String
    Private _NoEcoTractor As String
    Private _NoEcoRemolque1 As String
    Private _NoEcoRemolque2 As String
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String

    ''' <summary>
    ''' Display names paired with the IDs above; they are protected and only have getters, so they
    ''' can be filled only from this class or a subclass, never by callers.
    ''' </summary>
    Protected _NombreBodega As String
    Protected _NombreCompania As String
    Protected _NombreTipoRecepcion As String
    Protected _NombreSubtipoRecepcion As String
    Protected _NombreEstadoRecepcion As String
    Protected _NombreEstadoOperacion As String
    Protected _NombreAnden As String
    Protected _NombreTipoTransporte As String
    Protected _NombreUnidadTransporte As String
    Protected _NombreAreaCajon As String
    Protected _NombrePasilloCajon As String

    ''' <summary>
    ''' Unlike most IDs here, this key is text, so it can carry non-numeric codes; it reads Nothing
    ''' until assigned rather than 0.
    ''' </summary>
    Public Property IDRecepcionTransporte() As String
        Get
            IDRecepcionTransporte = _IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer IDs default to 0, so an IDBodega that was never set reads the same as one explicitly
    ''' set to 0; the same holds for every Integer ID in this class.
    ''' </summary>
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

    Public Property IDTipoRecepcion() As Integer
        Get
            IDTipoRecepcion = _IDTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoRecepcion = Value
        End Set
    End Property

    Public Property IDSubTipoRecepcion() As Integer
        Get
            IDSubTipoRecepcion = _IDSubTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _IDSubTipoRecepcion = Value
        End Set
    End Property

    Public Property IDEstadoRecepcion() As Integer
        Get
            IDEstadoRecepcion = _IDEstadoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoRecepcion = Value
        End Set
    End Property

    Public Property IDEstadoOperacion() As Integer
        Get
            IDEstadoOperacion = _IDEstadoOperacion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoOperacion = Value
        End Set
    End Property

    Public Property IDTipoTransporte() As Integer
        Get
            IDTipoTransporte = _IDTipoTransporte
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransporte = Value
        End Set
    End Property

    Public Property IDUnidadTransporte() As Integer
        Get
            IDUnidadTransporte = _IDUnidadTransporte
        End Get
        Set(ByVal Value As Integer)
            _IDUnidadTransporte = Value
        End Set
    End Property

    ''' <summary>
    ''' Also text rather than Integer, so an unassigned appointment ID reads Nothing.
    ''' </summary>
    Public Property IDCitaTransporte() As String
        Get
            IDCitaTransporte = _IDCitaTransporte
        End Get
        Set(ByVal Value As String)
            _IDCitaTransporte = Value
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

    Public Property IDAreaCajon() As Integer
        Get
            IDAreaCajon = _IDAreaCajon
        End Get
        Set(ByVal Value As Integer)
            _IDAreaCajon = Value
        End Set
    End Property

    ''' <summary>
    ''' Text, while IDAreaCajon, IDLadoCajon and IDCajon are Integer, so the aisle part of a
    ''' location can hold letters as well as digits.
    ''' </summary>
    Public Property IDPasilloCajon() As String
        Get
            IDPasilloCajon = _IDPasilloCajon
        End Get
        Set(ByVal Value As String)
            _IDPasilloCajon = Value
        End Set
    End Property

    Public Property IDLadoCajon() As Integer
        Get
            IDLadoCajon = _IDLadoCajon
        End Get
        Set(ByVal Value As Integer)
            _IDLadoCajon = Value
        End Set
    End Property

    Public Property IDCajon() As Integer
        Get
            IDCajon = _IDCajon
        End Get
        Set(ByVal Value As Integer)
            _IDCajon = Value
        End Set
    End Property

    Public Property NombreOperador() As String
        Get
            NombreOperador = _NombreOperador
        End Get
        Set(ByVal Value As String)
            _NombreOperador = Value
        End Set
    End Property

    ''' <summary>
    ''' Both accessors call Math.Round(Double, Integer), which rounds halves to the even digit: with
    ''' nDecimales = 2, setting 0.125 stores 0.12 and setting 0.375 stores 0.38. Any nDecimales
    ''' outside 0 to 15 makes Round throw ArgumentOutOfRangeException on get or set.
    ''' </summary>
    Public Property Peso() As Double
        Get
            ' Rounding again on read ties the result to the current nDecimales: a value stored as
            ' 10.13 reads back as 10.1 if nDecimales has since become 1.
            Peso = Round(_Peso, nDecimales)
        End Get
        Set(ByVal Value As Double)
            ' Rounding before storing means the field never keeps extra digits, so raising
            ' nDecimales later cannot recover them: 10.126 stored with nDecimales = 2 becomes
            ' 10.13 and still reads 10.13 with nDecimales = 3.
            _Peso = Round(Value, nDecimales)
        End Set
    End Property

    Public Property PlacaTractor() As String
        Get
            PlacaTractor = _PlacaTractor
        End Get
        Set(ByVal Value As String)
            _PlacaTractor = Value
        End Set
    End Property

    Public Property PlacaRemolque1() As String
        Get
            PlacaRemolque1 = _PlacaRemolque1
        End Get
        Set(ByVal Value As String)
            _PlacaRemolque1 = Value
        End Set
    End Property

    Public Property PlacaRemolque2() As String
        Get
            PlacaRemolque2 = _PlacaRemolque2
        End Get
        Set(ByVal Value As String)
            _PlacaRemolque2 = Value
        End Set
    End Property

    Public Property NoEcoTractor() As String
        Get
            NoEcoTractor = _NoEcoTractor
        End Get
        Set(ByVal Value As String)
            _NoEcoTractor = Value
        End Set
    End Property

    Public Property NoEcoRemolque1() As String
        Get
            NoEcoRemolque1 = _NoEcoRemolque1
        End Get
        Set(ByVal Value As String)
            _NoEcoRemolque1 = Value
        End Set
    End Property

    Public Property NoEcoRemolque2() As String
        Get
            NoEcoRemolque2 = _NoEcoRemolque2
        End Get
        Set(ByVal Value As String)
            _NoEcoRemolque2 = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Observacion = _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Nota1 = _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Nota2 = _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    ''' <summary>
    ''' With no setter, callers cannot overwrite the name; it changes only through _NombreBodega.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            NombreCompania = _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreTipoRecepcion() As String
        Get
            NombreTipoRecepcion = _NombreTipoRecepcion
        End Get
    End Property

    Public ReadOnly Property NombreSubtipoRecepcion() As String
        Get
            NombreSubtipoRecepcion = _NombreSubtipoRecepcion
        End Get
    End Property

    Public ReadOnly Property NombreEstadoRecepcion() As String
        Get
            NombreEstadoRecepcion = _NombreEstadoRecepcion
        End Get
    End Property

    Public ReadOnly Property NombreEstadoOperacion() As String
        Get
            NombreEstadoOperacion = _NombreEstadoOperacion
        End Get
    End Property

    Public ReadOnly Property NombreAnden() As String
        Get
            NombreAnden = _NombreAnden
        End Get
    End Property

    Public ReadOnly Property NombreTipoTransporte() As String
        Get
            NombreTipoTransporte = _NombreTipoTransporte
        End Get
    End Property

    Public ReadOnly Property NombreUnidadTransporte() As String
        Get
            NombreUnidadTransporte = _NombreUnidadTransporte
        End Get
    End Property

    Public ReadOnly Property NombreAreaCajon() As String
        Get
            NombreAreaCajon = _NombreAreaCajon
        End Get
    End Property

    Public ReadOnly Property NombrePasilloCajon() As String
        Get
            NombrePasilloCajon = _NombrePasilloCajon
        End Get
    End Property

    ''' <summary>
    ''' Each member is given an explicit numeric value, so reordering the members does not change
    ''' what 0, 1 and 2 mean.
    ''' </summary>
    Private Enum TipoBusqueda
        IDConjunto = 0
        IDBodega = 1
        IDCompania = 2
    End Enum

End Class
