Partial Public Class doc_DoctosMovtoInterno
End Class
