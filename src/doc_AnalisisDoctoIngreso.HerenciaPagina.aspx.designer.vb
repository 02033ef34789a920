Option Strict On
Option Explicit On


Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

End Class
