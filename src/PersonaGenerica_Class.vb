''' <summary>
''' Person record built on EntidadGenerica_Class: name, surnames, sex, birth date and identity and
''' contact data, stored as given.
''' </summary>
Public Class PersonaGenerica_Class
    Inherits EntidadGenerica_Class

#Region " Atributos Privados de la Clase "

    ''' <summary>
    ''' The string fields start as Nothing. VB's = treats Nothing and "" as equal, so Nombre = "" is
    ''' True on a new object, while Nombre Is Nothing tells the two apart.
    ''' </summary>
    Private _Nombre As String
    Private _ApellidoPaterno As String
    Private _ApellidoMaterno As String
    Private _Sexo As String
    ''' <summary>
    ''' Date is a value type, so this field can never be a null reference. A new object holds
    ''' Date.MinValue, and only a comparison with that value shows the date was never set.
    ''' </summary>
    Private _FechaNacimiento As Date
    Private _RFC As String
    Private _CURP As String
    Private _CorreoElectronico As String
    Private _Observacion As String

#End Region

#Region " Propiedades de la Clase "

    ''' <summary>
    ''' Get and Set only touch the backing field, with no trim, case change or length check, so what
    ''' is set is exactly what is read back.
    ''' </summary>
    Public Property Nombre() As String
        Get
            Return Me._Nombre
        End Get
        Set(ByVal Value As String)
            Me._Nombre = Value
        End Set
    End Property

    Public Property ApellidoPaterno() As String
        Get
            Return Me._ApellidoPaterno
        End Get
        Set(ByVal Value As String)
            Me._ApellidoPaterno = Value
        End Set
    End Property

    Public Property ApellidoMaterno() As String
        Get
            Return Me._ApellidoMaterno
        End Get
        Set(ByVal Value As String)
            Me._ApellidoMaterno = Value
        End Set
    End Property

    ''' <summary>
    ''' Any string is accepted; no fixed set of codes is enforced here.
    ''' </summary>
    Public Property Sexo() As String
        Get
            Return Me._Sexo
        End Get
        Set(ByVal Value As String)
            Me._Sexo = Value
        End Set
    End Property

    ''' <summary>
    ''' Unset reads as Nothing (DateTime.MinValue), which the callers write as NULL.
    ''' </summary>
    Public Property FechaNacimiento() As Date
        Get
            Return Me._FechaNacimiento
        End Get
        Set(ByVal Value As Date)
            Me._FechaNacimiento = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is kept exactly as set, and no format or length check is applied to RFC, CURP or
    ''' CorreoElectronico.
    ''' </summary>
    Public Property RFC() As String
        Get
            Return Me._RFC
        End Get
        Set(ByVal Value As String)
            Me._RFC = Value
        End Set
    End Property

    Public Property CURP() As String
        Get
            Return Me._CURP
        End Get
        Set(ByVal Value As String)
            Me._CURP = Value
        End Set
    End Property

    Public Property CorreoElectronico() As String
        Get
            Return Me._CorreoElectronico
        End Get
        Set(ByVal Value As String)
            Me._CorreoElectronico = Value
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

#End Region

End Class
