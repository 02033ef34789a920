''' <summary>
''' A transport appointment at a receiving dock: keys to the warehouse, company, dock and related
''' catalogs, plus the vehicle and driver data recorded for it.
''' </summary>
Public Class CitaTransporteGenerica_Class
    Inherits EntidadGenerica_Class

#Region " Atributos Privados de la Clase "

    ''' <summary>
    ''' The appointment key is a String, while the other catalog keys are Integer. Integer keys read
    ''' 0 until assigned, and the class doesn't tell that apart from a real key of 0.
    ''' </summary>
    Private _IDCitaTransporte As String
    ''' <summary>
    ''' The Integer keys from _IDBodega through _IDAnden, and _IDPeriodoCita, are stored exactly as
    ''' their setters receive them, with no range check, so negative values are kept too.
    ''' </summary>
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    Private _IDTipoRecepcion As Integer
    Private _IDEstadoCita As Integer
    Private _IDTipoTransporte As Integer
    Private _IDUnidadTransporte As Integer
    Private _IDAnden As Integer
    ''' <summary>
    ''' _IDOrigen and _IDDestino are String keys, unlike the Integer catalog keys around them. Their
    ''' unset value is therefore Nothing rather than 0, which a caller can tell apart from an
    ''' assigned key.
    ''' </summary>
    Private _IDOrigen As String
    Private _IDDestino As String
    Private _IDPeriodoCita As Integer
    ''' <summary>
    ''' DateTime fields hold DateTime.MinValue until assigned. Nothing here checks that FechaHoraFin
    ''' is after FechaHoraInicio or that FechaHoraEntrada falls in that window, so callers must keep
    ''' that order.
    ''' </summary>
    Private _FechaHoraInicio As DateTime
    ''' <summary>
    ''' Together with _FechaHoraInicio this holds the scheduled window. DateTime comparison looks
    ''' only at ticks and ignores Kind, so comparing a value set from a local clock with one set
    ''' from UTC is off by the UTC offset.
    ''' </summary>
    Private _FechaHoraFin As DateTime
    ''' <summary>
    ''' This stays at DateTime.MinValue until a caller assigns it. A MinValue here can mean "not
    ''' recorded" only as long as no caller stores MinValue on purpose.
    ''' </summary>
    Private _FechaHoraEntrada As DateTime
    ''' <summary>
    ''' Unlike the protected Nombre fields, _NombreOperador has a public setter and no matching ID
    ''' key, so it is plain free text.
    ''' </summary>
    Private _NombreOperador As String
    ''' <summary>
    ''' Plates are stored as received, with no trimming or case change. Comparing plates across
    ''' records therefore depends on callers normalizing them the same way.
    ''' </summary>
    Private _PlacaTractor As String
    ''' <summary>
    ''' Up to two trailers per appointment. Unused slots stay Nothing.
    ''' </summary>
    Private _PlacaRemolque1 As String
    Private _PlacaRemolque2 As String
    ''' <summary>
    ''' Each NoEco field pairs by suffix with a Placa field, for example NoEcoTractor with
    ''' PlacaTractor and NoEcoRemolque1 with PlacaRemolque1. The setters are independent, so nothing
    ''' keeps a pair filled together.
    ''' </summary>
    Private _NoEcoTractor As String
    Private _NoEcoRemolque1 As String
    Private _NoEcoRemolque2 As String
    ''' <summary>
    ''' No length limit or content rule applies to _Observacion, _Nota1 or _Nota2 here. Nothing and
    ''' empty strings are both accepted.
    ''' </summary>
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String

#End Region

#Region " Atributos Protegidos de la Clase "

    'Entidades
    Protected _NombreBodega As String
    ''' <summary>
    ''' Each protected name field mirrors the ID field with the same suffix, from Bodega to
    ''' PeriodoCita. The ID setters never touch them, so after IDBodega changes, NombreBodega still
    ''' describes the old key until a subclass reloads it.
    ''' </summary>
    Protected _NombreCompania As String
    Protected _NombreTipoRecepcion As String
    Protected _NombreEstadoCita As String
    Protected _NombreTipoTransporte As String
    Protected _NombreUnidadTransporte As String
    Protected _NombreAnden As String
    Protected _NombreOrigen As String
    Protected _NombreDestino As String
    ''' <summary>
    ''' A new object reports IDPeriodoCita 0 with NombrePeriodoCita Nothing. A caller cannot tell
    ''' that state from a record whose key really is 0 but whose name was never loaded.
    ''' </summary>
    Protected _NombrePeriodoCita As String

#End Region

#Region " Propiedades de la Clase "

    ''' <summary>
    ''' The getter and setter only pass the field through, as every property in this class does, so
    ''' a value read back is always the value last set.
    ''' </summary>
    Public Property IDCitaTransporte() As String
        Get
            Return Me._IDCitaTransporte
        End Get
        Set(ByVal Value As String)
            Me._IDCitaTransporte = Value
        End Set
    End Property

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

    Public Property IDTipoRecepcion() As Integer
        Get
            Return Me._IDTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            Me._IDTipoRecepcion = Value
        End Set
    End Property

    ''' <summary>
    ''' The state is just an Integer key with no transition rules in this class. Any value can
    ''' replace any other, in any order.
    ''' </summary>
    Public Property IDEstadoCita() As Integer
        Get
            Return Me._IDEstadoCita
        End Get
        Set(ByVal Value As Integer)
            Me._IDEstadoCita = Value
        End Set
    End Property

    Public Property IDTipoTransporte() As Integer
        Get
            Return Me._IDTipoTransporte
        End Get
        Set(ByVal Value As Integer)
            Me._IDTipoTransporte = Value
        End Set
    End Property

    Public Property IDUnidadTransporte() As Integer
        Get
            Return Me._IDUnidadTransporte
        End Get
        Set(ByVal Value As Integer)
            Me._IDUnidadTransporte = Value
        End Set
    End Property

    Public Property IDAnden() As Integer
        Get
            Return Me._IDAnden
        End Get
        Set(ByVal Value As Integer)
            Me._IDAnden = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts both Nothing and an empty string and stores either one unchanged, so the
    ''' class treats them as different values.
    ''' </summary>
    Public Property IDOrigen() As String
        Get
            Return Me._IDOrigen
        End Get
        Set(ByVal Value As String)
            Me._IDOrigen = Value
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

    Public Property IDPeriodoCita() As Integer
        Get
            Return Me._IDPeriodoCita
        End Get
        Set(ByVal Value As Integer)
            Me._IDPeriodoCita = Value
        End Set
    End Property

    Public Property FechaHoraInicio() As DateTime
        Get
            Return Me._FechaHoraInicio
        End Get
        Set(ByVal Value As DateTime)
            Me._FechaHoraInicio = Value
        End Set
    End Property

    Public Property FechaHoraFin() As DateTime
        Get
            Return Me._FechaHoraFin
        End Get
        Set(ByVal Value As DateTime)
            Me._FechaHoraFin = Value
        End Set
    End Property

    Public Property FechaHoraEntrada() As DateTime
        Get
            Return Me._FechaHoraEntrada
        End Get
        Set(ByVal Value As DateTime)
            Me._FechaHoraEntrada = Value
        End Set
    End Property

    Public Property NombreOperador() As String
        Get
            Return Me._NombreOperador
        End Get
        Set(ByVal Value As String)
            Me._NombreOperador = Value
        End Set
    End Property

    Public Property PlacaTractor() As String
        Get
            Return Me._PlacaTractor
        End Get
        Set(ByVal Value As String)
            Me._PlacaTractor = Value
        End Set
    End Property

    Public Property PlacaRemolque1() As String
        Get
            Return Me._PlacaRemolque1
        End Get
        Set(ByVal Value As String)
            Me._PlacaRemolque1 = Value
        End Set
    End Property

    ''' <summary>
    ''' PlacaRemolque2 can be set while PlacaRemolque1 stays Nothing, because no order is enforced
    ''' between the two trailer slots.
    ''' </summary>
    Public Property PlacaRemolque2() As String
        Get
            Return Me._PlacaRemolque2
        End Get
        Set(ByVal Value As String)
            Me._PlacaRemolque2 = Value
        End Set
    End Property

    Public Property NoEcoTractor() As String
        Get
            Return Me._NoEcoTractor
        End Get
        Set(ByVal Value As String)
            Me._NoEcoTractor = Value
        End Set
    End Property

    Public Property NoEcoRemolque1() As String
        Get
            Return Me._NoEcoRemolque1
        End Get
        Set(ByVal Value As String)
            Me._NoEcoRemolque1 = Value
        End Set
    End Property

    Public Property NoEcoRemolque2() As String
        Get
            Return Me._NoEcoRemolque2
        End Get
        Set(ByVal Value As String)
            Me._NoEcoRemolque2 = Value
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
    ''' The Nombre properties are read-only over protected fields, so only this class or a subclass
    ''' can fill them. Callers see Nothing until a subclass loads them.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return Me._NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return Me._NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreTipoRecepcion() As String
        Get
            Return Me._NombreTipoRecepcion
        End Get
    End Property

    Public ReadOnly Property NombreEstadoCita() As String
        Get
            Return Me._NombreEstadoCita
        End Get
    End Property

    Public ReadOnly Property NombreTipoTransporte() As String
        Get
            Return Me._NombreTipoTransporte
        End Get
    End Property

    Public ReadOnly Property NombreUnidadTransporte() As String
        Get
            Return Me._NombreUnidadTransporte
        End Get
    End Property

    Public ReadOnly Property NombreAnden() As String
        Get
            Return Me._NombreAnden
        End Get
    End Property

    Public ReadOnly Property NombreOrigen() As String
        Get
            Return Me._NombreOrigen
        End Get
    End Property

    Public ReadOnly Property NombreDestino() As String
        Get
            Return Me._NombreDestino
        End Get
    End Property

    Public ReadOnly Property NombrePeriodoCita() As String
        Get
            Return Me._NombrePeriodoCita
        End Get
    End Property

#End Region

#Region " Constructor de la Clase "

    ''' <summary>
    ''' Only defers to EntidadGenerica_Class, so every field starts at its type's default.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Funciones y Procedimientos Privados "

#End Region

#Region " Funciones y Procedimientos Protegidos "

#End Region

#Region " Funciones y Procedimientos Públicos "

    ''' <summary>
    ''' Private, so these search kinds are visible only inside this class.
    ''' </summary>
    Private Enum TipoBusqueda
        ''' <summary>
        ''' The members take the values 0, 1 and 2 in declaration order. Inserting or reordering a
        ''' member shifts the numeric value of every member after it.
        ''' </summary>
        IDConjunto
        IDBodega
        IDCompania
    End Enum

#End Region

End Class
