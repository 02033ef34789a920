Public Class sld_EtiquetaCargaCamion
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


    Private Sub GeneraEtiqueta()
        Dim objEtiqueta As New GeneraEtiqueta_Class
        ' CLng throws on blank or non-numeric text, so the warehouse and label count must hold
        ' whole numbers.
        Dim IDBodega As Long = CLng(txtIDBodega.Text)
        ' The company comes from the session, not from txtIDCompania, so labels are always
        ' generated for the signed-in company.
        Dim IDCompania As Long = CLng(CStr(Session("Cia")))
        Dim Usuario As String = lblUsuario.Text.Trim
        Dim Cantidad As Long = CLng(txtNumeroEtiquetas.Text)
        Dim TipoEtiquetaMaestra As Integer

        If Trim(txtIDTipoEtiquetaMaestra.Text) = vbNullString Then
            ' A blank master-label type is sent as -1.
            TipoEtiquetaMaestra = -1
        Else
            TipoEtiquetaMaestra = CInt(Trim(txtIDTipoEtiquetaMaestra.Text))
        End If

        objEtiqueta.CargaCamion(IDBodega, IDCompania, Usuario, TipoEtiquetaMaestra, Fix(Cantidad))

        If Not objEtiqueta.Err Then
            Common_Class.DisplayMsg(Me, "Genera etiqueta maestra", "Generacion de etiqueta maestra completado con exito", False)
        Else
            Common_Class.DisplayError(Me, objEtiqueta.ErrorStr, False)
        End If

        objEtiqueta = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        ' Response.Redirect ends the request here, so the rest of Page_Load does not run for users
        ' without access.
        If Not objSeguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 2, 23) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Users who pass the base check but not the one with 5 see the page without the
            ' Aceptar button.
            cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 2, 23, 5)
        End If
        objSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        'Put user code to initialize the page here
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        GeneraEtiqueta()
    End Sub
End Class
