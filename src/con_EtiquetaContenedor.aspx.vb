' Serves a page that generates container labels for the warehouse, company and container type the
' user fills in. Each load first runs the permission check, which may redirect away, and only the
' first load fills the user label and company fields from the session. Clicking Accept passes the
' IDs, user name and label count to GeneraEtiqueta_Class and shows its success or error message.
Imports System.Data.SqlClient

Public Class con_EtiquetaContenedor
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNumeroEtiquetas As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoContenedor As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The helper reports failure through its Err flag and ErrorStr rather than by throwing, so the
    ''' page shows either a success message or that error text.
    ''' </summary>
    Private Sub GeneraEtiqueta()
        Dim EtiCont As New GeneraEtiqueta_Class

        ' CLng and CInt throw if any of these text boxes is empty or not numeric, so every ID and
        ' the label count must be filled before Accept is clicked.
        EtiCont.InventarioContenedor(CLng(txtIDBodega.Text), CLng(txtIDCompania.Text), CInt(txtIDTipoContenedor.Text), lblUsuario.Text.Trim, CLng(txtNumeroEtiquetas.Text))

        If Not EtiCont.Err Then
            Common_Class.DisplayMsg(Me, "Genera etiqueta de contenedor", "Generacion de etiqueta de contenedor completado con exito", False)
        Else
            Common_Class.DisplayError(Me, EtiCont.ErrorStr, False)
        End If
        EtiCont = Nothing
    End Sub


    Private Sub ValidaPermisos()
        Dim Val_acc As New Seguridad_Class

        ' On a postback the helper's cookie is removed before the access check runs.
        If Page.IsPostBack Then
            Val_acc.EliminaCookie(Page)
        End If

        If Not Val_acc.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 41) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Accept is shown only when the same check with one extra argument also passes, so a
            ' user can open the page without being able to generate labels.
            cmdAceptar.Visible = Val_acc.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 41, 5)
        End If

        Val_acc = Nothing
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        GeneraEtiqueta()
    End Sub
End Class
