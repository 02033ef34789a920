Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Shipment menu: each working button redirects to one outgoing-shipment page under
''' /LORSANIX/Salidas.
''' </summary>
Public Class men_trans_Embarque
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
        ' stored as "Cia" counts as missing. The logout is recorded before SignOut and before
        ' Redirect, because Redirect ends the response.
        If Session("Cia") = Nothing Then
            'Registra el Logout del usuario
            Dim Usuario As New Usuario_Class
            Usuario.LogOut(User.Identity.Name)

            'Cierra la authenticacion del archivo web.config
            System.Web.Security.FormsAuthentication.SignOut()

            Response.Redirect("/LORSANIX/Index.aspx")
        End If

    End Sub

    Private Sub ImgArmadoEmbarque_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgArmadoEmbarque.Click
        Response.Redirect("/LORSANIX/Salidas/sld_Embarques.aspx")
    End Sub

    Private Sub ImgLiberacionPresurtido_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgLiberacionPresurtido.Click
    End Sub

    Private Sub ImgLiberacionSurtido_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgLiberacionSurtido.Click
        Response.Redirect("/LORSANIX/Salidas/sld_LiberacionEmbarques.aspx")
    End Sub

    Private Sub ImgCierreEmbarque_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgCierreEmbarque.Click
        Response.Redirect("/LORSANIX/Salidas/sld_CierreEmbarques.aspx")
    End Sub


    Private Sub ImgRegresar_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgRegresar.Click
        ' Back leads to the transport menu, not to the help index used by the other menu.
        Response.Redirect("/LORSANIX/Menu/men_IndexTransporte.aspx")
    End Sub
End Class
