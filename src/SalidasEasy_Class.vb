''' <summary>
''' Carries one numeric quantity stored as a Double and five string values behind plain get/set
''' properties. There is no validation or conversion, so the strings stay Nothing and the quantity
''' stays zero until they are assigned. Because the quantity is a Double, fractional amounts are
''' held as binary floating point and can show rounding when formatted. The class inherits
''' ErrorGenerica_Class, although none of its own code reads or sets the inherited members.
''' </summary>
Public Class SalidasEasy_Class
    Inherits ErrorGenerica_Class
    Private _cantidad As Double
    Private _descripcion As String
    Private _comment As String
    Private _productCode As String
    Private _idEstadoCalidad As String
    Private _IDDocumentoSalida As String

    Public Property cantidad() As Double
        Get
            Return _cantidad
        End Get
        Set(ByVal value As Double)
            _cantidad = value
        End Set
    End Property


    Public Property descripcion() As String
        Get
            Return _descripcion
        End Get
        Set(ByVal value As String)
            _descripcion = value
        End Set
    End Property


    Public Property comment() As String
        Get
            Return _comment
        End Get
        Set(ByVal value As String)
            _comment = value
        End Set
    End Property

    Public Property productCode() As String
        Get
            Return _productCode
        End Get
        Set(ByVal value As String)
            _productCode = value
        End Set
    End Property


    Public Property idEstadoCalidad() As String
        Get
            Return _idEstadoCalidad
        End Get
        Set(ByVal value As String)
            _idEstadoCalidad = value
        End Set
    End Property


    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal value As String)
            _IDDocumentoSalida = value
        End Set
    End Property

End Class
