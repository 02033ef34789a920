' Web form that adds, edits and deletes one product conversion record for the company held in the
' session. Each request first runs ValidaPermisos. On the first load, Page_Load either fills the
' fields from the stored record (refreshCampos, then AsignaControles) or fills in the session
' company for a new entry. The query-string values IDCompania and IDConversionProducto pick the
' mode in every handler, with "0" meaning a new record. Edits and deletes are refused unless the
' company in the query string equals Session("Cia"), and a successful edit or delete redirects
' back to the catalog list.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing

Public Class ConversionProducto_ABC
    Inherits System.Web.UI.Page

#Region "Declaraciones"
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMarca As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDConversionProducto As System.Web.UI.WebControls.TextBox
#End Region

#Region "Código generado por el Diseñador de Web Forms"
    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Procedimientos"
    ''' <summary>
    ''' Takes the keys from the query string rather than the text boxes. CLng throws if IDCompania
    ''' is missing or not numeric. For example, IDCompania=3 while Session("Cia") is 5 shows an
    ''' error and nothing is deleted.
    ''' </summary>
    Private Sub Elimina()
        Dim vConversionProducto_Class As New ConversionProducto_Class

        vConversionProducto_Class.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
        vConversionProducto_Class.IDConversionProducto = Trim(Page.Request.QueryString.Get("IDConversionProducto"))
        If vConversionProducto_Class.IDCompania <> CLng(Session("Cia")) Then
            Common_Class.DisplayError(Me, "Compañía no válida")
            vConversionProducto_Class = Nothing
            Exit Sub
        End If
        vConversionProducto_Class.Elimina()

        If vConversionProducto_Class.Err Then
            Common_Class.DisplayError(Me, vConversionProducto_Class.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/ConversionProducto.aspx")
        End If

        vConversionProducto_Class = Nothing
    End Sub

    ''' <summary>
    ''' Adds when both query keys are exactly "0", and modifies otherwise. In both cases IDProducto
    ''' and Marca come from the text boxes.
    ''' </summary>
    Private Sub Actualiza()
        Dim vConversionProducto_Class As New ConversionProducto_Class


        vConversionProducto_Class.IDCompania = CLng(Session("Cia"))
        vConversionProducto_Class.IDProducto = txtIDProducto.Text
        vConversionProducto_Class.Marca = txtMarca.Text

        If Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDConversionProducto") = "0" Then
            ' In add mode the company comes from txtIDCompania, which Page_Load filled from
            ' Session("Cia") on the first load.
            vConversionProducto_Class.IDCompania = CLng(txtIDCompania.Text)
            vConversionProducto_Class.IDConversionProducto = Trim(txtIDConversionProducto.Text)
            vConversionProducto_Class.Agrega()

        Else
            ' In edit mode the keys come from the query string, not from the read-only text box,
            ' and are checked against the session company before Modifica runs.
            vConversionProducto_Class.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
            vConversionProducto_Class.IDConversionProducto = Trim(Page.Request.QueryString.Get("IDConversionProducto"))

            If vConversionProducto_Class.IDCompania <> CLng(Session("Cia")) Then
                Common_Class.DisplayError(Me, "Compañía no válida")
                vConversionProducto_Class = Nothing
                Exit Sub
            End If
            vConversionProducto_Class.Modifica()
        End If

        If vConversionProducto_Class.Err Then
            Common_Class.DisplayError(Me, vConversionProducto_Class.ErrorStr)
        Else
            ' Checks the same mode condition as above, so the message matches the operation that
            ' was run.
            If Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDConversionProducto") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                ' After an add, only the record fields are cleared so another record can be
                ' entered. The company fields stay filled.
                txtIDConversionProducto.Text = Nothing
                txtIDProducto.Text = Nothing
                txtNombreProducto.Text = Nothing
                txtMarca.Text = Nothing
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/ConversionProducto.aspx")
            End If
        End If

        vConversionProducto_Class = Nothing
    End Sub

    ''' <summary>
    ''' Copies the loaded record into the controls, including the company and product names that
    ''' only the lookup supplies.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConversionProducto As ConversionProducto_Class)

        txtIDCompania.Text = _ConversionProducto.IDCompania
        txtNombreCompania.Text = _ConversionProducto.NombreCompania
        txtIDConversionProducto.Text = _ConversionProducto.IDConversionProducto
        txtIDProducto.Text = _ConversionProducto.IDProducto
        txtNombreProducto.Text = _ConversionProducto.NombreProducto
        txtMarca.Text = _ConversionProducto.Marca

    End Sub

    ''' <summary>
    ''' Loads the record named by the query-string keys through SeleccionaProceso. The fields are
    ''' filled only if that call reports no error.
    ''' </summary>
    Private Sub refreshCampos()
        Dim vConversionProducto_Class As New ConversionProducto_Class

        vConversionProducto_Class.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
        vConversionProducto_Class.IDConversionProducto = Trim(Page.Request.QueryString.Get("IDConversionProducto"))

        vConversionProducto_Class.SeleccionaProceso()

        If vConversionProducto_Class.Err Then
            Common_Class.DisplayError(Me, vConversionProducto_Class.ErrorStr)
        Else
            Call AsignaControles(vConversionProducto_Class)
        End If

        vConversionProducto_Class = Nothing
    End Sub

    ''' <summary>
    ''' A failed base check sends the user to the invalid-access page. Otherwise the button
    ''' visibility depends on the same check with an extra argument added.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim vSeguridad_Class As New Seguridad_Class

        'Si se postea se borra la cookie de acceso.
        If Page.IsPostBack = True Then
            ' Runs on every postback, before the access checks below.
            vSeguridad_Class.EliminaCookie(Page)
        End If


        If vSeguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 81) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Only IDConversionProducto is tested here, while Page_Load tests both keys. The
            ' accept button uses extra argument 4 for an existing record and 2 for a new one.
            If Page.Request.QueryString.Get("IDConversionProducto") <> "0" Then
                cmdAceptar.Visible = vSeguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 81, 4)
            Else
                cmdAceptar.Visible = vSeguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 81, 2)
            End If

            ' The delete button's visibility uses extra argument 3 and does not depend on the
            ' mode.
            cmdBorrar.Visible = vSeguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 81, 3)
        End If

        vSeguridad_Class = Nothing
    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' The permissions are checked on every request, including postbacks. The fields are set up
    ''' only on the first load, so typed values survive postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name

            ' Edit mode needs both query keys to differ from "0". In that mode the record key is
            ' locked and shown greyed, and the stored values are loaded.
            If Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDConversionProducto") <> "0" Then
                cmdAceptar.Value = "Modificar"
                cmdBorrar.Disabled = False
                txtIDConversionProducto.ReadOnly = True
                txtIDConversionProducto.BackColor = Color.Gainsboro
                txtIDConversionProducto.BorderStyle = BorderStyle.Groove

                Call refreshCampos()
            Else
                ' In new mode the company comes from the session, so added records default to the
                ' user's current company.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Call Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub
#End Region


End Class
