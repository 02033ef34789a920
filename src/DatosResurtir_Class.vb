''' <summary>
''' Carries one extra integer, IDTipoReposicion, on top of everything inherited from
''' DatosSurtido_Class.
''' </summary>
Public Class DatosResurtir_Class
    Inherits DatosSurtido_Class

    Private _IDTipoReposicion As Int32

    Public  Property IDTipoReposicion() As Int32
        Get
            Return _IDTipoReposicion
        End Get
        Set (ByVal value As Int32)
            _IDTipoReposicion = value
        End Set
    End Property

End Class
