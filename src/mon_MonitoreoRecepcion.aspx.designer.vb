Option Strict On
Option Explicit On

Partial Public Class mon_MonitoreoRecepcion
End Class
