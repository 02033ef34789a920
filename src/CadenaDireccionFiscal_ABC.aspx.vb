' Adds, edits and deletes a record whose key is the IDDestino query-string value, with IDCadena
' and IDDireccionFiscal as its other fields. Page_Load checks permissions on every request. On
' first load, when IDDestino is not "0", it switches to edit mode and fills the controls through
' CadenaDireccionFiscal_Class.SeleccionaProceso. The accept button runs Actualiza, which adds or
' modifies; the delete button runs Elimina. Each data operation builds a new
' CadenaDireccionFiscal_Class, checks its Err flag and reports through DisplayError or DisplayMsg.
Imports System.Web.UI.WebControls

Public Class CadenaDireccionFiscal_ABC
    Inherits System.Web.UI.Page

    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDCadena As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCadena As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdCadena As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDireccionFiscal As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDDireccionFiscal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDireccionFiscal As System.Web.UI.WebControls.TextBox

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub
    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private Sub Elimina()
        Dim objData As New CadenaDireccionFiscal_Class
        ' The record to delete is taken from the query string, not the text box, so the URL must
        ' carry IDDestino; if it is missing, Trim is called on Nothing and throws.
        objData.IDDestino = (Page.Request.QueryString.Get("IDDestino")).Trim

        objData.Elimina()
        If objData.Err Then
            DisplayError(Me, objData.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' A successful delete sends the user back to the catalog list page.
            Response.Redirect("/LORSANIX/Catalogos/CadenaDireccionFiscal.aspx")
        End If
        objData = Nothing
    End Sub

    Private Sub Inicializa()
        txtIDDestino.Text = Nothing
        txtNombreDestino.Text = Nothing
        txtIDCadena.Text = Nothing
        txtNombreCadena.Text = Nothing
        txtIDDireccionFiscal.Text = Nothing
        txtNombreDireccionFiscal.Text = Nothing
    End Sub

    Private Sub Actualiza()
        Dim objData As New CadenaDireccionFiscal_Class
        objData.IDCadena = txtIDCadena.Text.Trim()
        objData.IDDireccionFiscal = txtIDDireccionFiscal.Text.Trim()
        ' IDDestino "0" marks a new record, so the key comes from the text box. Otherwise the key
        ' comes from the query string, because in edit mode the ID box is read-only.
        If Page.Request.QueryString.Get("IDDestino") = "0" Then
            objData.IDDestino = txtIDDestino.Text.Trim()
            objData.Agrega()
        Else
            objData.IDDestino = (Page.Request.QueryString.Get("IDDestino")).Trim
            objData.Modifica()
        End If
        If objData.Err Then
            DisplayError(Me, objData.ErrorStr, False)
        Else
            If Page.Request.QueryString.Get("IDDestino") = "0" Then
                DisplayMsg(Me, "Agrega", "Información agregada", False)
                ' After an add the fields are cleared so another record can be entered on the same
                ' page. After a modify the user goes back to the list instead.
                Inicializa()
            Else
                DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/CadenaDireccionFiscal.aspx")
            End If
        End If
        objData = Nothing
    End Sub

    ''' <summary>
    ''' Copies both the IDs and their display names, so the name boxes show text that is not stored
    ''' by Actualiza.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CadenaDireccionFiscal As CadenaDireccionFiscal_Class)
        txtIDDestino.Text = _CadenaDireccionFiscal.IDDestino
        txtNombreDestino.Text = _CadenaDireccionFiscal.NombreDestino
        txtIDCadena.Text = _CadenaDireccionFiscal.IDCadena
        txtNombreCadena.Text = _CadenaDireccionFiscal.NombreCadena
        txtIDDireccionFiscal.Text = _CadenaDireccionFiscal.IDDireccionFiscal
        txtNombreDireccionFiscal.Text = _CadenaDireccionFiscal.NombreDireccionFiscal
    End Sub

    Private Sub refreshCampos()
        Dim objData As New CadenaDireccionFiscal_Class
        objData.IDDestino = (Page.Request.QueryString.Get("IDDestino")).Trim

        objData.SeleccionaProceso()
        If objData.Err Then
            DisplayError(Me, objData.ErrorStr, False)
        Else
            AsignaControles(objData)
        End If
        objData = Nothing
    End Sub

    ''' <summary>
    ''' Sets up edit mode: delete is enabled, the key field is locked and greyed, and the
    ''' destination picker button is hidden so the key cannot be changed.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDDestino.ReadOnly = True
        txtIDDestino.BackColor = System.Drawing.Color.Gainsboro
        txtIDDestino.BorderStyle = BorderStyle.Groove
        cmdDestino.Visible = False
    End Sub

    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        ' On postbacks, Seguridad_Class.EliminaCookie runs before the access check.
        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        ' Failing the base check leaves the page. Otherwise the same call with an extra last
        ' argument decides each button's visibility: 4 when IDRuta and IDDestino are both not "0",
        ' 2 in other cases, and 3 for delete.
        If Not (objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 194)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDRuta") <> "0" And Page.Request.QueryString.Get("IDDestino") <> "0" Then
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 194, 4)
            Else
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 194, 2)
            End If
            cmdBorrar.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 194, 3)
        End If

        objSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before any button handler, so button visibility is recomputed on every postback.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' Edit-mode setup happens only on the first request; later postbacks rely on the
            ' controls keeping their state between requests.
            If Page.Request.QueryString.Get("IDDestino") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Actualiza chooses add or modify from the query string, not from the button caption.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
