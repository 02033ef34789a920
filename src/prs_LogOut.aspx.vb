' Handles the logout button. It logs the user out through Usuario_Class, signs out of forms
' authentication, and closes the session row held in Session("IDSesion"). It then clears and
' abandons the ASP.NET session, deletes the user's stored VariablesPC rows, and redirects to the
' index page. Exceptions are swallowed, so the redirect in Finally runs either way.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security

Public Class prs_LogOut
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick


        Dim lobjUsuario As New Usuario_Class
        Dim lobjSesion As New Sesion_Class
        lobjUsuario.LogOut(User.Identity.Name)


        Dim usuario As String = Nothing
        FormsAuthentication.SignOut()

        Try
            ' Both session values are read before Session.Clear, which discards them.
            usuario = CType(Session("IDUsuario"), String)
            lobjSesion.IDSesion = CType(Session("IDSesion"), Integer)
            lobjSesion.FinalizaSesion()
            Session.Clear()
            GC.Collect()
            GC.WaitForPendingFinalizers()
            'agregas esta linea para Limpiar La memoria y las short variables
            Session.Abandon()
            ' agrega esta para que todo se destruya
            Session.RemoveAll()

            ' This uses the user id captured before the session was cleared.
            EliminaVariables(usuario)

        Catch ex As Exception

        Finally

            lobjSesion = Nothing
            ' This sits in Finally, so it also runs after a swallowed exception.
            Response.Redirect("/LORSANIX/Index.aspx")
        End Try
       
    End Sub
    Private Sub EliminaVariables(ByVal IDUsuario As String)

        Dim query As String = Nothing
        Dim db As New DBNew_Class
        Try
            ' Rows whose NombreVariable contains the emp_EmpaqueXcontenedor2.aspx path are kept,
            ' so that page's values survive logout.
            query = "delete VariablesPC where IDUsuario = '" & Replace(IDUsuario, "'", "''") & "' and NombreVariable not like '%/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx.%'"
            db.EjecutaQuery(query)
        Catch ex As Exception

        Finally
            db = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Starts a session row for the client's address, and stores the new id and the trimmed user id
    ''' only if IniciaSesion reported no error.
    ''' </summary>
    Private Sub InsertaSesion(ByRef usuario As String)
        Dim lobjSesion As New Sesion_Class
        Dim sesion As New DBNew_Class
        lobjSesion.IDUsuario = usuario
        lobjSesion.IP = HttpContext.Current.Request.ServerVariables("REMOTE_ADDR")
        lobjSesion.IDRol = lobjSesion.RegresaIDRol(usuario)
        lobjSesion.IniciaSesion()
        If lobjSesion.err = False Then
            HttpContext.Current.Session("IDSesion") = lobjSesion.RegresaIDSesion
            HttpContext.Current.Session("IDUsuario") = usuario.Trim
        End If
    End Sub

End Class
