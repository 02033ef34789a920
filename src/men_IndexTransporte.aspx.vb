' Menu page code-behind that shows the user name, checks the session on every load and navigates
' from its image buttons. ImgEmbarque leads forward into a submenu under Menu/Transporte, while
' ImgRegresar goes back to the help menu index.
Imports System.Web.Security

Class men_IndexTransporte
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
            ' With no company entry in session, the login is closed both through Usuario_Class and
            ' through the forms cookie before going to the start page.
            Dim objUsuarioClass As New Usuario_Class
            objUsuarioClass.LogOut(User.Identity.Name)
            System.Web.Security.FormsAuthentication.SignOut()
            Response.Redirect("/LORSANIX/Index.aspx")
        End If
    End Sub

    Private Sub ImgEmbarque_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgEmbarque.Click
        ' Opens the shipment menu, rooted at /LORSANIX.
        Response.Redirect("/LORSANIX/Menu/Transporte/men_trans_Embarque.aspx")
    End Sub

    Private Sub ImgRegresar_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgRegresar.Click
        Response.Redirect("/LORSANIX/Menu/IndexAyuda.aspx")
    End Sub
End Class
