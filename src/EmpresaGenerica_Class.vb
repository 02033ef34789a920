''' <summary>
''' Stores fifteen String values as plain properties added to the members inherited from
''' DireccionGenerica_Class, with each setter passing its value to the backing field unchanged.
''' </summary>
Public Class EmpresaGenerica_Class

    Inherits DireccionGenerica_Class


#Region "Variables Privadas"

    ''' <summary>
    ''' Each field starts as Nothing and keeps exactly what the setter received, with no trimming,
    ''' length limit or format check, so an empty string and an unset value stay distinguishable.
    ''' </summary>
    Private _Nombre As String
    Private _RazonSocial As String
    Private _RFC As String
    Private _Lada As String
    Private _Telefono1 As String
    Private _Telefono2 As String
    Private _Fax As String
    Private _CorreoElectronico As String
    Private _Contacto As String
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    Private _DestinatarioInterfaz As String
    Private _DestinatarioWMS As String
    Private _LogoCia As String

#End Region

#Region "Propiedades Públicas"

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    ''' <summary>
    ''' Nombre and RazonSocial are independent fields; neither setter fills the other, so a caller
    ''' that sets only one leaves the other Nothing.
    ''' </summary>
    Public Property RazonSocial() As String
        Get
            Return _RazonSocial
        End Get
        Set(ByVal value As String)
            _RazonSocial = value
        End Set
    End Property

    ''' <summary>
    ''' RFC is stored verbatim, in whatever case and spacing the caller used, so comparisons against
    ''' it see exactly what was written.
    ''' </summary>
    Public Property RFC() As String
        Get
            Return _RFC
        End Get
        Set(ByVal value As String)
            _RFC = value
        End Set
    End Property

    ''' <summary>
    ''' Lada is kept apart from Telefono1, Telefono2 and Fax and is not joined to them here, so
    ''' whoever reads these properties has to put a full number together.
    ''' </summary>
    Public Property Lada() As String
        Get
            Return _Lada
        End Get
        Set(ByVal value As String)
            _Lada = value
        End Set
    End Property

    Public Property Telefono1() As String
        Get
            Return _Telefono1
        End Get
        Set(ByVal value As String)
            _Telefono1 = value
        End Set
    End Property

    Public Property Telefono2() As String
        Get
            Return _Telefono2
        End Get
        Set(ByVal value As String)
            _Telefono2 = value
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal value As String)
            _Fax = value
        End Set
    End Property

    Public Property CorreoElectronico() As String
        Get
            Return _CorreoElectronico
        End Get
        Set(ByVal value As String)
            _CorreoElectronico = value
        End Set
    End Property

    Public Property Contacto() As String
        Get
            Return _Contacto
        End Get
        Set(ByVal value As String)
            _Contacto = value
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
    ''' DestinatarioWMS and DestinatarioInterfaz are separate values with no rule linking them;
    ''' their properties appear in a different order from their backing fields, which has no effect
    ''' on behaviour.
    ''' </summary>
    Public Property DestinatarioWMS() As String
        Get
            Return _DestinatarioWMS
        End Get
        Set(ByVal value As String)
            _DestinatarioWMS = value
        End Set
    End Property

    Public Property DestinatarioInterfaz() As String
        Get
            Return _DestinatarioInterfaz
        End Get
        Set(ByVal value As String)
            _DestinatarioInterfaz = value
        End Set
    End Property

    ''' <summary>
    ''' LogoCia holds only text; this class neither loads nor checks whatever that text refers to.
    ''' </summary>
    Public Property LogoCia() As String
        Get
            Return _LogoCia
        End Get
        Set(ByVal value As String)
            _LogoCia = value
        End Set
    End Property

#End Region


End Class
