''' <summary>
''' Plain address holder. Setters store values as given, including Nothing, with no validation.
''' </summary>
Public Class DireccionGenerica_Class

    Inherits EntidadGenerica_Class


#Region "Variables Privadas"

    ''' <summary>
    ''' Every backing field stays Nothing until its property is set, because no constructor or
    ''' initializer here assigns them, so a getter can return Nothing for any part of the address
    ''' that was never filled.
    ''' </summary>
    Private _CalleNumero As String
    Private _ColoniaPoblacion As String
    Private _DelegacionMunicipio As String
    Private _EstadoFederativo As String
    Private _Pais As String
    ''' <summary>
    ''' A String keeps leading zeros in postal codes that a numeric type would drop.
    ''' </summary>
    Private _CodigoPostal As String

#End Region

#Region "Propiedades Públicas"

    ''' <summary>
    ''' Each property reads and writes only the one field with the same name plus a leading
    ''' underscore, with no shared logic between properties.
    ''' </summary>
    Public Property CalleNumero() As String
        Get
            Return _CalleNumero
        End Get
        Set(ByVal value As String)
            _CalleNumero = value
        End Set
    End Property

    Public Property ColoniaPoblacion() As String
        Get
            Return _ColoniaPoblacion
        End Get
        Set(ByVal value As String)
            _ColoniaPoblacion = value
        End Set
    End Property

    Public Property DelegacionMunicipio() As String
        Get
            Return _DelegacionMunicipio
        End Get
        Set(ByVal value As String)
            _DelegacionMunicipio = value
        End Set
    End Property

    Public Property EstadoFederativo() As String
        Get
            Return _EstadoFederativo
        End Get
        Set(ByVal value As String)
            _EstadoFederativo = value
        End Set
    End Property

    ''' <summary>
    ''' Pais is free text like the other parts, and nothing here checks that it agrees with
    ''' EstadoFederativo or CodigoPostal.
    ''' </summary>
    Public Property Pais() As String
        Get
            Return _Pais
        End Get
        Set(ByVal value As String)
            _Pais = value
        End Set
    End Property

    ''' <summary>
    ''' Reading back after setting "01000" returns "01000" with its leading zero intact.
    ''' </summary>
    Public Property CodigoPostal() As String
        Get
            Return _CodigoPostal
        End Get
        Set(ByVal value As String)
            _CodigoPostal = value
        End Set
    End Property

#End Region


End Class
