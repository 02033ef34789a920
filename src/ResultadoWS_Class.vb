''' <summary>
''' Carries a result as a Boolean error flag and an error message string. Each property reads and
''' writes its private field directly, and nothing ties the message to the flag.
''' </summary>
Public Class ResultadoWS_Class
#Region " Atributos Privados de la Clase "

    Private _Err As Boolean
    Private _ErrorStr As String

#End Region

#Region " Propiedades de la Clase "

    Public Property Err() As Boolean
        Get
            Return Me._Err
        End Get
        Set(ByVal Value As Boolean)
            Me._Err = Value
        End Set
    End Property

    Public Property ErrorStr() As String
        Get
            Return Me._ErrorStr
        End Get
        Set(ByVal Value As String)
            Me._ErrorStr = Value
        End Set
    End Property

#End Region

End Class
