Option Strict On
Option Explicit On


Partial Public Class PDF_ABC
    Inherits System.Web.UI.Page

End Class
