Partial Public Class UsuarioImpresora_ABC
End Class
