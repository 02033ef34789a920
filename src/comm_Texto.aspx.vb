Imports System.Drawing
Imports System.Web

Partial Public Class comm_Texto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    Private Sub ObtieneTitulo()
        Select Case lblCampo.Text
            Case "txtObservacion"
                lblTitulo.Text = "Observación"
                lblTituloCampo.Text = "Observación:"
            Case "txtNota1"
                lblTitulo.Text = "Nota1"
                lblTituloCampo.Text = "Nota1:"
            Case "txtNota2"
                lblTitulo.Text = "Nota2"
                lblTituloCampo.Text = "Nota2:"
        End Select

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.IsPostBack Then
            Me.lblCampo.Text = HttpUtility.HtmlEncode(Request.QueryString.Get("campoID"))
            ObtieneTitulo()
            txtCampo.Text = Request.QueryString.Get("campoDesc")
        End If

    End Sub
End Class
