Namespace [LIB]
    ''' <summary>
    ''' Ids of the lookup rows that PreparacionSurtido_Class writes into Tarea and DetalleTareaSurtido,
    ''' with the numbers the rest of the code uses for them (TipoTarea 5 picking, EstadoArmado 1,
    ''' Prioridad 1, EstadoTarea 1 queued for the task processor; IDTipoMovimiento 1 full set,
    ''' 2 boxes, 3 pieces).
    ''' </summary>
    Public Class Enumerados

        Public Enum TipoMovimiento_Enum
            PICKING_CONJUNTOS = 1
            PICKING_CAJAS = 2
            PICKING_PZAS = 3
            ' ra_Surtido's device check asks for the full-unit movement.
            Normal = 1
        End Enum

        Public Enum TipoTarea_Enum
            SurtidoSimple = 5
            Traslado = 6
        End Enum

        Public Enum EstadoTareaArmado_Enum
            Activo = 1
        End Enum

        Public Enum StandarPrioridadTareas_Enum
            PrioridadTipoTareaSurtido = 1
        End Enum

        Public Enum EstadoTareaSurtido_Enum
            Programada = 1
            ' SurteTarea_Class sets the detail to 8 once the quantity picked equals the quantity required.
            SurtidoCompleto = 8
        End Enum

    End Class
End Namespace
