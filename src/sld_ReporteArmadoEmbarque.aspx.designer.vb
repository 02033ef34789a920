Partial Public Class sld_ReporteArmadoEmbarque
End Class
