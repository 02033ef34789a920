Imports System.Web.UI.WebControls.WebControl
Partial Public Class sld_EtiquetaEmpaque
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    Private Sub GeneraEtiqueta()
        Dim GeneraEtiqueta_Class As New GeneraEtiqueta_Class()

        Dim lIDBodega As Long = CLng(txtIDBodega.Text)
        Dim lIDCompania As Long = CLng(Session("Cia"))
        Dim sUsuario As String = CStr(lblUsuario.Text.Trim())
        Dim lNumeroEtiquetas As Long = CLng(txtNumeroEtiquetas.Text)

        GeneraEtiqueta_Class.EtiquetaEmpaque(lIDBodega, lIDCompania, sUsuario, Fix(lNumeroEtiquetas))

        If (Not GeneraEtiqueta_Class.Err) Then
            Common_Class.DisplayMsg(Me, "Genera etiqueta empaque", "Generacion de etiqueta empaque completado con exito", False)
        Else
            Common_Class.DisplayError(Me, GeneraEtiqueta_Class.ErrorStr, False)
        End If

        GeneraEtiqueta_Class = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim Seguridad_Class As New Seguridad_Class

        If (Page.IsPostBack) Then
            Seguridad_Class.EliminaCookie(Page)
        End If

        If (Not Seguridad_Class.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 23)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAceptar.Visible = Seguridad_Class.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 23, 5)
        End If

        Seguridad_Class = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If (Not Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        GeneraEtiqueta()
    End Sub

End Class
