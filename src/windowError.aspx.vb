Public Class windowError
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Replaces the leftmost double space with a carriage return and recurses until none remain. "a
    ''' b    c" gives a, CR, b, CR, CR, c. InStr returns 0 for Nothing, so a missing message is left
    ''' unchanged.
    ''' </summary>
    Private Sub formatText(ByRef _msgTxt As String)
        If InStr(_msgTxt, "  ") <> 0 Then
            _msgTxt = Mid(_msgTxt, 1, InStr(_msgTxt, "  ") - 1) + Chr(13) + Mid(_msgTxt, InStr(_msgTxt, "  ") + 2)
            formatText(_msgTxt)
        End If
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Filled only on the first request; postbacks keep what is already shown.
        If Not Page.IsPostBack Then
            Dim title As String = Page.Request.QueryString.Get("svrTitle")
            lblTitulo.Text = Server.HtmlEncode(title)
            Dim msg As String = Page.Request.QueryString.Get("svrMsg")
            formatText(msg)
            txtMsg.Text = msg

        End If
    End Sub

End Class
