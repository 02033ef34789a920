Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
    End Sub

End Class
