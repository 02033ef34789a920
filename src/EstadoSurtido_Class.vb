''' <summary>
''' Picking states (IDEstadoSurtido of table EstadoSurtido) of a shipment detail line.
''' </summary>
Public Class EstadoSurtido_Class
    Public Enum enumEstadoSurtido
        Parcial = 2
        Total = 3
        EnProceso = 5
    End Enum
End Class
