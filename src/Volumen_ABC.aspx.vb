' Edits one Volumen record chosen by the IDVolumen query value, where "0" means a new record.
' Page_Load checks permissions on every request. On first load it then either fills the fields
' from the stored record through refreshCampos or proposes the next key through Maximo. The accept
' button runs Actualiza, which adds or modifies, and the delete button runs Elimina. After a
' modify or delete the user returns to the list page; after an add the form is cleared for another
' entry.
Imports System.Web.Services
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Public Class Volumen_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record named by the query value and returns to the list page only on success. On
    ''' error the user stays here with the message.
    ''' </summary>
    Private Sub Elimina()
        Dim MiVolumen As New Volumen_Class
        MiVolumen.IDVolumen = CInt(Me.Page.Request.QueryString.Get("IDVolumen"))
        MiVolumen.Elimina()
        If MiVolumen.Err Then
            Common_Class.DisplayError(Me, MiVolumen.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/Volumen.aspx")
        End If
        MiVolumen = Nothing
    End Sub

    Private Sub Inicializa()
        txtID.Text = Nothing
        txtLadoFrontal.Text = Nothing
        txtAltura.Text = Nothing
        txtProfundidad.Text = Nothing
        txtVolumen.Text = Nothing
    End Sub

    Private Sub Actualiza()
        Dim MiVolumen As New Volumen_Class

        ' CDbl throws on empty or non-numeric text, so a bad field stops the save before Agrega or
        ' Modifica runs.
        MiVolumen.LadoFrontal = CDbl(txtLadoFrontal.Text)
        MiVolumen.Altura = CDbl(txtAltura.Text)
        MiVolumen.Profundidad = CDbl(txtProfundidad.Text)
        MiVolumen.Volumen = CDbl(txtVolumen.Text)
        ' A query value of "0" adds a record whose key is read from txtID, which Maximo normally
        ' fills. Any other value modifies that record, taking the key from the query string.
        If Me.Page.Request.QueryString.Get("IDVolumen") = "0" Then

            MiVolumen.IDVolumen = CInt(txtID.Text)
            MiVolumen.Agrega()
        Else

            MiVolumen.IDVolumen = CInt(Me.Page.Request.QueryString.Get("IDVolumen"))
            MiVolumen.Modifica()
        End If
        If MiVolumen.Err Then
            Common_Class.DisplayError(Me, MiVolumen.ErrorStr, False)
        Else
            ' After an add the page stays open, the fields are cleared and the next key is
            ' proposed. After a modify the page returns to the list.
            If Me.Page.Request.QueryString.Get("IDVolumen") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Volumen.aspx")
            End If
        End If
        MiVolumen = Nothing
    End Sub

    Private Sub Maximo()
        Dim MiVolumen As New Volumen_Class
        Dim ultimo As Long

        ultimo = MiVolumen.Maximo()
        If MiVolumen.Err Then
            Common_Class.DisplayError(Me, MiVolumen.ErrorStr, False)
        Else
            ' The proposed key is one past the current maximum; for example, 14 gives 15.
            txtID.Text = CStr(ultimo + 1)
        End If
        MiVolumen = Nothing
    End Sub

    Private Sub refreshCampos()
        Dim MiVolumen As New Volumen_Class

        MiVolumen.IDVolumen = CInt(Me.Page.Request.QueryString.Get("IDVolumen"))
        MiVolumen.SeleccionaProceso()

        If MiVolumen.Err Then
            Common_Class.DisplayError(Me, MiVolumen.ErrorStr, False)
        Else
            txtID.Text = CStr(MiVolumen.IDVolumen)
            txtLadoFrontal.Text = CStr(MiVolumen.LadoFrontal)
            txtAltura.Text = CStr(MiVolumen.Altura)
            txtProfundidad.Text = CStr(MiVolumen.Profundidad)
            txtVolumen.Text = CStr(MiVolumen.Volumen)
            ' The key is shown read-only here, and Actualiza takes the key of an existing record
            ' from the query string, not from this box.
            txtID.ReadOnly = True
        End If
        MiVolumen = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim MiSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            MiSeguridad.EliminaCookie(Me.Page)
        End If
        If Not MiSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 88) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' cmdAceptar is checked with 4 for an existing record and with 2 for a new one, and
            ' cmdBorrar with 3. A missing query value compares as an empty string, so it counts as
            ' an existing record.
            If Me.Page.Request.QueryString.Get("IDVolumen") <> "0" Then
                cmdAceptar.Visible = MiSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 88, 4)
            Else
                cmdAceptar.Visible = MiSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 88, 2)
            End If
            cmdBorrar.Visible = MiSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 88, 3)
        End If
        MiSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not (Me.Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            ' Only an existing record gets the Modificar caption, an enabled delete button and its
            ' stored values. A new record gets only the proposed key.
            If Me.Page.Request.QueryString.Get("IDVolumen") <> "0" Then
                cmdAceptar.Value = "Modificar"
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
