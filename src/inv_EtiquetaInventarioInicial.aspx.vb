''' <summary>
''' An ASP.NET page that generates initial-inventory labels for one warehouse of the company held in
''' session. Every request first runs the permission check, which redirects users without access to
''' the section and shows the accept button only to those with the add-new right. The first load
''' fills the user label and company boxes from session. Clicking accept sends the warehouse id,
''' session company, inventory type, trimmed user name and label count to GeneraEtiqueta_Class, then
''' shows its success message or its error text.
''' </summary>
Public Class inv_EtiquetaInventarioInicial
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Inicial (1) is the inventory type passed to the label generator.
    ''' </summary>
    Public Enum TipoInventario As Integer
        Inicial = 1
    End Enum

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNumeroEtiquetas As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ' ************************************************************************************************
    ' Procedimiento: GeneraEtiqueta
    ' Comentarios  : Genera las etiquetas
    ' ************************************************************************************************
    Private Sub GeneraEtiqueta()
        Dim oGE As New GeneraEtiqueta_Class
        With oGE
            ' The company comes from Session("Cia"), not from the txtIDCompania box.
            .InventarioInicial(CLng(txtIDBodega.Text), CLng(Session("Cia")), TipoInventario.Inicial, User.Identity.Name.Trim, Fix(CLng(txtNumeroEtiquetas.Text)))
            ' The generator reports failure through its Err flag and ErrorStr text rather than by
            ' throwing.
            If Not .Err Then
                Common_Class.DisplayMsg(Me, "Genera etiqueta de inventario inicial", "Generacion de etiqueta de inventario inicial completado con exito", False)
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        oGE = Nothing
    End Sub

    ' ************************************************************************************************
    ' Procedimiento: ValidaPermisos()
    ' Objetivo: Hace validaciones de seguridad
    ' Fecha: 07/11/04
    ' ************************************************************************************************
    Private Sub ValidaPermisos()
        Dim oSecurity As New Seguridad_Class
        If Page.IsPostBack Then
            oSecurity.EliminaCookie(Page)
        End If
        ' Response.Redirect ends the request by default, so only users who pass the section check
        ' reach the button setup.
        If Not oSecurity.Valida(User.Identity.Name, CType(Session("Rol"), Integer), _
            LORSANIX.TipoAplicacion.SIA, LORSANIX.Modulo.INV, _
            LORSANIX.Seccion.inv_EtiquetaInventarioInicial) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' A second check adds the AgregarNuevo action and decides whether cmdAceptar is
            ' rendered.
            cmdAceptar.Visible = oSecurity.Valida(User.Identity.Name, CType(Session("Rol"), Integer), _
                LORSANIX.TipoAplicacion.SIA, LORSANIX.Modulo.INV, _
                LORSANIX.Seccion.inv_EtiquetaInventarioInicial, _
                LORSANIX.Accion.AgregarNuevo)
        End If
        oSecurity = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the first-load setup and before any click handler, so permissions are
        ' rechecked on postbacks too.
        Call ValidaPermisos()
        ' On postbacks the text boxes keep their posted values instead of being refilled from
        ' session.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
        End If
    End Sub


    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Call GeneraEtiqueta()
    End Sub
End Class
