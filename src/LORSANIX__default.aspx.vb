''' <summary>
''' Página de bienvenida para el ensamblado Web
''' </summary>
Public Class _default
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No debe eliminarse ni moverse.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método
    'No debe eliminarse ni moverse.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Response.Redirect("/LORSANIX/Index.aspx")


    End Sub

End Class
