Partial Public Class doc_DoctosMovtoInterno
    Inherits System.Web.UI.Page

    'Declaración de marcador de posición requerida por el Diseñador de WebForms.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'EL Diseñador de WebForms requiere esta llamada.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Nothing runs on first load or postback, so the page renders only what its markup declares.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página

    End Sub
End Class
