''' <summary>
''' Task states (IDEstadoTarea of table EstadoTarea) that the task queue (ColaTarea_Class) reads on
''' picking tasks: the Tarea_Class queries PorProcesarXCola (1), TareasPorReprocesar (3) and
''' TareasPorCancelar (11, 13).
''' </summary>
Public Class EstadoTarea_Class
    Public Enum Estado
        Nuevo = 1
        Cancelada = 3
        SurtidoParcial = 11
        CanceladaConSurtidoParcial = 13
    End Enum
End Class
