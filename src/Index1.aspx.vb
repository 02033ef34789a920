''' <summary>
''' Page whose Load handler is empty, so it runs no code of its own.
''' </summary>
Public Class Index1
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

End Class
