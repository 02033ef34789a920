#Region " Namespaces "
Imports System.Web.UI
#End Region
''' <summary>
''' Displays error details that Page_Error stored in session.
''' </summary>
Public Class prs_GeneralError
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The Web Form Designer requires this method call
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Método Page_Load "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without ErrorStr it throws, and Page_Error then fills the session and redirects back
        ' here with the parameter.
        If Me.Page.Request.QueryString.Get("ErrorStr") = Nothing Then
            Throw New ArgumentNullException

        Else
            Me.Label1.Text = CType(Session("GeneralError"), String)
            ' Cleared after display, so a refresh shows no stale detail.
            Session("GeneralError") = Nothing
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Captures the base exception as HTML for the redirected request.
    ''' </summary>
    Private Sub Page_Error(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Error
        ' Get last error from the server
        Dim exc As Exception = Server.GetLastError.GetBaseException
        ' Get specific error information regarding the error
        Dim strErrorInrofmation As String = "<b>Error in: </b>" + Server.HtmlEncode(Request.Url.ToString()) + _
        "<br><b>Error Message: </b>" + Server.HtmlEncode(exc.Message.ToString())
        ' The stack trace is written to the trace log rather than the page.
        System.Diagnostics.Trace.WriteLine(exc.ToString())
        ' Save the error to a session.
        Session("GeneralError") = strErrorInrofmation.ToString()
        ' A generic redirection to Error page and then display session error information.
        Response.Redirect("/LORSANIX/Personal/prs_GeneralError.aspx?ErrorStr=Error")
        Server.ClearError()

    End Sub
End Class
