''' <summary>
''' Declares an empty class with no fields, properties or methods.
''' </summary>
Public Class TransDocumentoIngreso_Class

End Class
