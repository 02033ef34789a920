''' <summary>
''' Page_Init shows the user name and may redirect to the help menu; Page_Load sends the browser
''' back to the root index once the session lacks "Cia".
''' </summary>
Public Class Index
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        Dim s As Integer

        s = 1
        lblUsuario.Text = User.Identity.Name
        InitializeComponent()

        If ConfiguracionSistema_Class.ValorMenuAyuda(s) = "SI" Then
            Response.Redirect("/LORSANIX/Menu/IndexAyuda.aspx")
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        'Si no Hay Login (Ej:Destruccion de la sesion)
        If Session("Cia") = Nothing Then
            ' A missing "Cia" means a lost login, so the user is logged out in Usuario_Class and
            ' in forms authentication.
            Dim obj As New Usuario_Class()
            obj.LogOut(User.Identity.Name)
            System.Web.Security.FormsAuthentication.SignOut()
            Response.Redirect("/LORSANIX/Index.aspx")
        End If
    End Sub

End Class
