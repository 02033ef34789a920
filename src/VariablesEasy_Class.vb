''' <summary>
''' Describes one field of a fixed-width record for EasyWMS_Class. Valor holds the raw text and is
''' overwritten with the padded result by FormateaLista, while Formato, Longitud and Decimales
''' decide how _FormateaDato validates and pads it. With Longitud left at 0, an Alfanumerico value
''' becomes an empty string. A field whose Detalle list is set acts as a container instead: its own
''' Valor is not written, and the Detalle items are formatted and joined into one separate line of
''' the file.
''' </summary>
Public Class VariablesEasy_Class
    Inherits ErrorGenerica_Class

#Region "Variables"

    Private _Nombre As String
    Private _Valor As String
    Private _Formato As EasyWMS_Class.TipoDato
    Private _Longitud As Integer
    Private _Decimales As Integer
    Private _Detalle As List(Of VariablesEasy_Class)
    Private _SubDetalle As List(Of VariablesEasy_Class)

#End Region

#Region "Propiedades"

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Public Property Valor() As String
        Get
            Return _Valor
        End Get
        Set(ByVal value As String)
            _Valor = value
        End Set
    End Property

    Public Property Formato() As EasyWMS_Class.TipoDato
        Get
            Return _Formato
        End Get
        Set(ByVal value As EasyWMS_Class.TipoDato)
            _Formato = value
        End Set
    End Property

    Public Property Longitud() As Integer
        Get
            Return _Longitud
        End Get
        Set(ByVal value As Integer)
            _Longitud = value
        End Set
    End Property

    Public Property Decimales() As Integer
        Get
            Return _Decimales
        End Get
        Set(ByVal value As Integer)
            _Decimales = value
        End Set
    End Property

    Public Property Detalle() As List(Of VariablesEasy_Class)
        Get
            Return _Detalle
        End Get
        Set(ByVal value As List(Of VariablesEasy_Class))
            _Detalle = value
        End Set
    End Property

    Public Property SubDetalle() As List(Of VariablesEasy_Class)
        Get
            Return _SubDetalle
        End Get
        Set(ByVal value As List(Of VariablesEasy_Class))
            _SubDetalle = value
        End Set
    End Property

#End Region

End Class
