''' <summary>
''' Dock states (IDEstadoAnden of table EstadoAnden). A dock being loaded is occupied (2).
''' </summary>
Public Class EstadoAnden_Class
    Public Enum enumEstadoAnden
        Cargando = 2
    End Enum
End Class
