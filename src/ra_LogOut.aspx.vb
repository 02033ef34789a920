Imports System.Web.Mobile

Public Class ra_LogOut
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Hall aqui el codigo de usuario para inicializar la página
        Dim usr As New Usuario_Class
        Dim sesion As New Sesion_Class

        'CAMBIO DE STATUS DE USUARIO
        usr.LogOut(Me.User.Identity.Name)

        ' SignOut only drops the authentication ticket. The role kept in Session("Rol") stays
        ' until the session is cleared below.
        MobileFormsAuthentication.SignOut()   'NO SE ENCARGA DE ELIMINAR EL ROL DEL USUARIO!

        ' Errors while ending the session are ignored, so the page still gets its style and
        ' renders.
        Try
            'FINALIZA SESION.
            sesion.IDSesion = CInt(Session("IDSesion"))
            sesion.FinalizaSesion()
        Catch ex As Exception

        Finally
            Session.Clear()
            GC.Collect()
            GC.WaitForPendingFinalizers()
            Session.Abandon()
            Session.RemoveAll()
        End Try
        'LIMPIA ESTILO
        AsignaEstiloRF(ActiveForm)

    End Sub

End Class
