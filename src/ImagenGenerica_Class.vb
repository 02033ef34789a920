''' <summary>
''' Holds one image record as plain properties: its own ID, the IDs of a server and a file
''' directory, a date-time and a free-text note, each stored and returned exactly as given with no
''' validation. NombreServidor and NombreDirectorioArchivo have no setter, and nothing here assigns
''' their protected fields, so they read Nothing until a subclass fills them. Unset values fall back
''' to the language defaults: 0 for the IDs and Date.MinValue for FechaHora.
''' </summary>
Public Class ImagenGenerica_Class
    Inherits LORSANIX.EntidadGenerica_Class

    Protected _IDImagen As Integer
    Protected _IDServidor As Integer
    Protected _IDDirectorioArchivo As Integer
    Protected _FechaHora As Date
    Protected _Observacion As String
    Protected _NombreServidor As String
    Protected _NombreDirectorioArchivo As String

    Public Property IDImagen() As Integer
        Get
            IDImagen = _IDImagen
        End Get
        Set(ByVal Value As Integer)
            _IDImagen = Value
        End Set
    End Property

    Public Property IDServidor() As Integer
        Get
            IDServidor = _IDServidor
        End Get
        Set(ByVal Value As Integer)
            _IDServidor = Value
        End Set
    End Property

    Public Property IDDirectorioArchivo() As Integer
        Get
            IDDirectorioArchivo = _IDDirectorioArchivo
        End Get
        Set(ByVal Value As Integer)
            _IDDirectorioArchivo = Value
        End Set
    End Property

    Public Property FechaHora() As Date
        Get
            FechaHora = _FechaHora
        End Get
        Set(ByVal value As Date)
            _FechaHora = value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Observacion = _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Public ReadOnly Property NombreServidor() As String
        Get
            NombreServidor = _NombreServidor
        End Get
    End Property

    Public ReadOnly Property NombreDirectorioArchivo() As String
        Get
            NombreDirectorioArchivo = _NombreDirectorioArchivo
        End Get
    End Property

End Class
