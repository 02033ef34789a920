' Stands in for ASP.NET's System.Web.Mobile.MobileFormsAuthentication, which Mono lacks: forms authentication for the mobile pages.
Imports System.Web.Security

Namespace System.Web.Mobile

    Public NotInheritable Class MobileFormsAuthentication

        Private Sub New()
        End Sub

        Public Shared Sub RedirectFromLoginPage(ByVal userName As String, ByVal createPersistentCookie As Boolean)
            FormsAuthentication.RedirectFromLoginPage(userName, createPersistentCookie)
        End Sub

        Public Shared Sub SignOut()
            FormsAuthentication.SignOut()
        End Sub

    End Class

End Namespace
