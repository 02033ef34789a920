''' <summary>
''' Web Forms page class whose Load handler, run per request, takes no action.
''' </summary>
Public Class cit_MonitoreoCitaDet
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
