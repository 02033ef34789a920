Imports System.Web.UI.WebControls

''' <summary>
''' Menu page that only offers going back to the help index or logging out, and it requires a
''' company in session.
''' </summary>
Public Class men_IndexVisualizacion
    Inherits System.Web.UI.Page

#Region "Codigo generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Debe modificarse mediante el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        lblUsuario.Text = User.Identity.Name()
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada al método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The VB comparison with Nothing is also true for an empty string or zero, so either value
        ' stored as "Cia" counts as missing and logs the user out.
        If Session("Cia") = Nothing Then
            'Registra el Logout del usuario
            Dim Usuario As New Usuario_Class
            Usuario.LogOut(User.Identity.Name)

            'Cierra la authenticacion del archivo web.config
            System.Web.Security.FormsAuthentication.SignOut()

            ' Redirect ends the response here, so no later handler of this request runs.
            Response.Redirect("/LORSANIX/Index.aspx")
        End If
    End Sub

    Private Sub ImgSalirSistema_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgSalirSistema.Click
        Response.Redirect("/LORSANIX/Personal/prs_LogOut.aspx")
    End Sub

    Private Sub ImgRegresar_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgRegresar.Click
        Response.Redirect("/LORSANIX/Menu/IndexAyuda.aspx")
    End Sub
End Class
