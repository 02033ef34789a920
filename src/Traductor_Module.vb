''' <summary>
''' Exposes the "IDConjunto" and "IDContenedor" values from the "Traductor" configuration section as
''' public strings read at module initialization.
''' </summary>
Module Traductor_Module
    Public IDConjunto_Traductor As String = Persistencia_Class._LeerConfiguracion("Traductor", "IDConjunto")
    Public IDContenedor_Traductor As String = Persistencia_Class._LeerConfiguracion("Traductor", "IDContenedor")
End Module
