''' <summary>
''' Holds the list of fields that EasyWMS_Class formats and writes as one file; only the Registro
''' list is read.
''' </summary>
Public Class RegistroEasy_Class
    Inherits ErrorGenerica_Class
    Private _Registro As List(Of VariablesEasy_Class)

    Public Property Registro() As List(Of VariablesEasy_Class)
        Get
            Return _Registro
        End Get
        Set(ByVal value As List(Of VariablesEasy_Class))
            _Registro = value
        End Set
    End Property


End Class
