''' <summary>
''' Base of the data classes. Carries Err and ErrorStr from ErrorGenerica_Class, the sort field
''' and direction (CampoOrdena, TipoOrdena) and the search field and value (CampoBusca,
''' ValorBusca) that the pages set before a Selecciona or SeleccionaBusca, and fills a search
''' drop-down from a comma-separated list of field names.
''' </summary>
Public Class EntidadGenerica_Class
    Inherits ErrorGenerica_Class

#Region " Atributos Privados de la Clase "

    Private _CampoOrdena As String
    Private _TipoOrdena As String
    Private _CampoBusca As String
    Private _ValorBusca As String

#End Region

#Region " Propiedades de la Clase "

    ''' <summary>
    ''' Column list for the ORDER BY, as the grid's SortExpression gives it.
    ''' </summary>
    Public Property CampoOrdena() As String
        Get
            Return Me._CampoOrdena
        End Get
        Set(ByVal Value As String)
            Me._CampoOrdena = Value
        End Set
    End Property

    ''' <summary>
    ''' "ASC" or "DESC".
    ''' </summary>
    Public Property TipoOrdena() As String
        Get
            Return Me._TipoOrdena
        End Get
        Set(ByVal Value As String)
            Me._TipoOrdena = Value
        End Set
    End Property

    ''' <summary>
    ''' Field name picked in the search drop-down (see ComboSeleccion in each class).
    ''' </summary>
    Public Property CampoBusca() As String
        Get
            Return Me._CampoBusca
        End Get
        Set(ByVal Value As String)
            Me._CampoBusca = Value
        End Set
    End Property

    Public Property ValorBusca() As String
        Get
            Return Me._ValorBusca
        End Get
        Set(ByVal Value As String)
            Me._ValorBusca = Value
        End Set
    End Property

#End Region

#Region " Metodos Protegidos "

    ''' <summary>
    ''' Adds each comma-separated field name, trimmed, to the search drop-down, in the order given,
    ''' so the index picked maps back through the class's ComboSeleccion.
    ''' </summary>
    Protected Sub _ComboBusqueda(ByVal Cadena As String, ByRef ddlBusqueda As Object)
        ComboBusqueda(Cadena, ddlBusqueda)
    End Sub

#End Region

End Class
