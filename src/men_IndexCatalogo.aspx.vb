' Menu page code-behind that labels the signed-in user, ends the login when the session lacks a
' company value, and sends image-button clicks to fixed pages. Load runs this check on every
' request, postbacks included, before any click handler fires.
Imports System.Web.Security

Class men_IndexCatalogo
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
            ' Redirect ends the response by default, so after a failed check no click handler
            ' runs.
            Response.Redirect("/LORSANIX/Index.aspx")
        End If
    End Sub

    Private Sub ImgSalirSistema_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgSalirSistema.Click
        Response.Redirect("/LORSANIX/Personal/prs_LogOut.aspx")
    End Sub

    Private Sub ImgRegresar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgRegresar.Click
        Response.Redirect("/LORSANIX/Menu/IndexAyuda.aspx")
    End Sub
End Class
