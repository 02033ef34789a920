' Provides a Web Forms page that adds, edits and deletes one packaging-type record, with the
' IDTipoEmpaque query value choosing the mode: "0" means a new record and any other value names an
' existing one. Page_Load checks permissions on every request. On the first load it either fills
' the boxes from the stored record or proposes the next ID through Maximo. The two buttons post
' back to Actualiza and Elimina. Each of these creates a fresh TipoEmpaque_Class, sets its
' properties, calls it, and then checks Err and ErrorStr before showing a message or redirecting
' to the catalog list.
Imports BaseDeDatos
Public Class TipoEmpaque_ABC
    Inherits System.Web.UI.Page

    Protected WithEvents txtID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPeso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLargo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAncho As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAlto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVolumen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTolerancia As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Deletes the record named in the query string rather than the one in txtID. On success it
    ''' goes back to the catalog list.
    ''' </summary>
    Private Sub Elimina()
        Dim o As New TipoEmpaque_Class
        o.IDTipoEmpaque = CInt(Page.Request.QueryString.Get("IDTipoEmpaque"))
        o.Elimina()
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/TipoEmpaque.aspx")
        End If
        o = Nothing
    End Sub

    Private Sub Actualiza()
        Dim o As New TipoEmpaque_Class
        o.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        ' CDbl needs numeric text in every box. An empty or non-numeric box raises a conversion
        ' error before Agrega or Modifica is reached.
        o.Tolerancia = CDbl(txtTolerancia.Text)
        o.Peso = CDbl(txtPeso.Text)
        o.Largo = CDbl(txtLargo.Text)
        o.Ancho = CDbl(txtAncho.Text)
        o.Alto = CDbl(txtAlto.Text)
        o.Volumen = CDbl(txtVolumen.Text)


        ' A new record takes its ID from txtID, which Maximo filled in. An edit always uses the
        ' query-string ID, so the form cannot change an existing record's key.
        If Page.Request.QueryString.Get("IDTipoEmpaque") = "0" Then
            o.IDTipoEmpaque = CInt(txtID.Text)
            o.Agrega()
        Else
            o.IDTipoEmpaque = CInt(Page.Request.QueryString.Get("IDTipoEmpaque"))
            o.Modifica()
        End If


        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            ' After a successful add the page stays open for further entries: the boxes are
            ' cleared and Maximo proposes the next ID again.
            If Page.Request.QueryString.Get("IDTipoEmpaque") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                txtID.Text = Nothing
                txtNombre.Text = Nothing
                txtTolerancia.Text = Nothing
                txtPeso.Text = Nothing
                txtLargo.Text = Nothing
                txtAncho.Text = Nothing
                txtAlto.Text = Nothing
                txtVolumen.Text = Nothing
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/TipoEmpaque.aspx")
            End If
        End If
        o = Nothing
    End Sub

    Private Sub Maximo()
        Dim o As New TipoEmpaque_Class
        Dim lMax As Long

        ' For example, if Maximo returns 7, the ID box shows 8. On error the box keeps its
        ' previous text.
        lMax = o.Maximo()
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            txtID.Text = CStr(lMax + 1)
        End If
        o = Nothing
    End Sub

    Private Sub refreshCampos()
        Dim o As New TipoEmpaque_Class


        ' Only reached with a nonzero query value. A missing or non-numeric value makes CInt fail
        ' here.
        o.IDTipoEmpaque = CInt(Page.Request.QueryString.Get("IDTipoEmpaque"))

        o.SeleccionaProceso()
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            txtID.Text = CStr(o.IDTipoEmpaque)
            txtNombre.Text = o.Nombre
            txtTolerancia.Text = CStr(o.Tolerancia)
            txtPeso.Text = CStr(o.Peso)
            txtLargo.Text = CStr(o.Largo)
            txtAncho.Text = CStr(o.Ancho)
            txtAlto.Text = CStr(o.Alto)
            txtVolumen.Text = CStr(o.Volumen)


            ' Locks the key while editing, since Actualiza ignores txtID in this mode anyway.
            txtID.ReadOnly = True
        End If
        o = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim o As New Seguridad_Class
        ' The cookie is removed only on postbacks, before the access check runs.
        If Page.IsPostBack Then o.EliminaCookie(Me.Page)
        ' The five-argument check decides whether the page may be shown at all. The six-argument
        ' checks below decide button visibility: 4 for Aceptar when editing, 2 when adding, and 3
        ' for Borrar.
        If o.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 161) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDTipoEmpaque") <> "0" Then
                cmdAceptar.Visible = o.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 161, 4)
            Else
                cmdAceptar.Visible = o.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 161, 2)
            End If
            cmdBorrar.Visible = o.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 161, 3)
        End If
        o = Nothing
    End Sub



    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs before the IsPostBack test, so button clicks are checked too and button visibility
        ' is recomputed on every request.
        ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            If Page.Request.QueryString.Get("IDTipoEmpaque") <> "0" Then
                cmdAceptar.Value = "Modificar"
                ' Deletion is enabled here only for an existing record, and the Aceptar caption
                ' changes to match.
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Both handlers depend on ValidaPermisos having already hidden the buttons the user may not
    ''' use.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
