Partial Public Class doc_DoctosMovtoInternoDet
End Class
