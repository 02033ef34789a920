' Menu page code-behind that shows the user name, ends the login when the session has no company
' value, and routes image-button clicks. Two buttons, exit and change user, lead to the same
' logout page, so changing user means logging out and signing in again; the third returns to the
' help menu.
Imports System.Web.Security

Class men_IndexSistema
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.lblUsuario.Text = User.Identity.Name
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' CONTROL DE SESSION
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CONTROL DE SESSION
        If Session("Cia") = Nothing Then
            Dim objUsuarioClass As New Usuario_Class
            objUsuarioClass.LogOut(User.Identity.Name)
            System.Web.Security.FormsAuthentication.SignOut()
            ' The redirect ends the response, so none of the three click handlers run after a
            ' failed session check.
            Response.Redirect("/LORSANIX/Index.aspx")
        End If
    End Sub

    Private Sub ImgSalirSistema_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgSalirSistema.Click
        Response.Redirect("/LORSANIX/Personal/prs_LogOut.aspx")
    End Sub

    Private Sub ImgCambiarUsuario_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgCambiarUsuario.Click
        Response.Redirect("/LORSANIX/Personal/prs_LogOut.aspx")
    End Sub

    Private Sub ImgRegresar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgRegresar.Click
        Response.Redirect("/LORSANIX/Menu/IndexAyuda.aspx")
    End Sub
End Class
