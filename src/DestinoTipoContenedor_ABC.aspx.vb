Imports System
Imports System.Data.SqlClient
Imports System.DateTime
Imports System.Configuration.ConfigurationManager
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class DestinoTipoContenedor_ABC
    Inherits Page

#Region "Web Form Designer Generated Code"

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

    ''' <summary>
    ''' Takes both keys from the query string, not from the text boxes, so it deletes the record the
    ''' page was opened with; a non-numeric IDTipoContenedor makes CInt throw.
    ''' </summary>
    Private Sub Elimina()
        Dim oDestinoTipoContenedor As New DestinoTipoContenedor_Class

        oDestinoTipoContenedor.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
        oDestinoTipoContenedor.IDTipoContenedor = CInt(Request.QueryString.Get("IDTipoContenedor"))

        oDestinoTipoContenedor.Elimina()

        If oDestinoTipoContenedor.Err Then
            Common_Class.DisplayError(Me, oDestinoTipoContenedor.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' Only on success does the user leave for the catalog list; on failure the page stays
            ' as it is.
            Response.Redirect("/LORSANIX/Catalogos/DestinoTipoContenedor.aspx")
        End If


        ' Drops only the local reference.
        oDestinoTipoContenedor = Nothing
    End Sub

    ''' <summary>
    ''' Clears all four boxes after a successful add so the next entry starts blank.
    ''' </summary>
    Private Sub Inicializa()
        Me.txtIDDestino.Text = Nothing
        Me.txtNombreDestino.Text = Nothing
        Me.txtIDTipoContenedor.Text = Nothing
        Me.txtNombreTipoContenedor.Text = Nothing
    End Sub

    ''' <summary>
    ''' Always calls Agrega, even when the button reads "Modificar".
    ''' </summary>
    Private Sub Actualiza()
        Dim oDestinoTipoContenedor As New DestinoTipoContenedor_Class

        oDestinoTipoContenedor.IDDestino = Me.txtIDDestino.Text.Trim
        ' An empty or non-numeric box is reported to the user instead of being converted.
        Dim iIDTipoContenedor As Integer
        ' For example "12" becomes 12, while "abc" or an empty box shows the error and nothing is
        ' sent.
        If Not Integer.TryParse(Me.txtIDTipoContenedor.Text.Trim, iIDTipoContenedor) Then
            Common_Class.DisplayError(Me, "El tipo de contenedor debe ser numérico", False)
            oDestinoTipoContenedor = Nothing
            Exit Sub
        End If
        oDestinoTipoContenedor.IDTipoContenedor = iIDTipoContenedor

        oDestinoTipoContenedor.Agrega()

        If oDestinoTipoContenedor.Err Then
            Common_Class.DisplayError(Me, oDestinoTipoContenedor.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            Inicializa()
        End If

        oDestinoTipoContenedor = Nothing
    End Sub

    Private Sub AsignaControles(ByVal _DestinoTipoContenedor As DestinoTipoContenedor_Class)
        Me.txtIDDestino.Text = _DestinoTipoContenedor.IDDestino
        Me.txtNombreDestino.Text = _DestinoTipoContenedor.NombreDestino
        ' The numeric key is shown as text, e.g. 3 becomes "3".
        Me.txtIDTipoContenedor.Text = CStr(_DestinoTipoContenedor.IDTipoContenedor)
        Me.txtNombreTipoContenedor.Text = _DestinoTipoContenedor.NombreTipoContenedor
    End Sub

    Private Sub refreshCampos()
        Dim oDestinoTipoContenedor As New DestinoTipoContenedor_Class

        oDestinoTipoContenedor.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
        oDestinoTipoContenedor.IDTipoContenedor = CInt(Request.QueryString.Get("IDTipoContenedor"))

        oDestinoTipoContenedor.SeleccionaProceso()

        If oDestinoTipoContenedor.Err Then
            Common_Class.DisplayError(Me, oDestinoTipoContenedor.ErrorStr, False)
        Else
            AsignaControles(oDestinoTipoContenedor)
        End If

        oDestinoTipoContenedor = Nothing
    End Sub

    ''' <summary>
    ''' In modify mode the keys cannot be edited and their lookup buttons are hidden; accept is
    ''' disabled, so delete is the only action left.
    ''' </summary>
    Private Sub InhabilitaModifica()
        Me.cmdAceptar.Disabled = True
        Me.cmdBorrar.Disabled = False

        Common_Class.NoEditable(Me.txtIDDestino)
        Me.cmdDestino.Visible = False

        Common_Class.NoEditable(Me.txtIDTipoContenedor)
        Me.cmdTipoContenedor.Visible = False

    End Sub

    ''' <summary>
    ''' Access to the page needs Valida with 1, 5, 84; the optional sixth argument checks the right
    ''' behind each button.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        ' On postbacks EliminaCookie runs before the rights are checked again.
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        If Not oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 84) = True Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Both keys must differ from "0" to count as an existing record. For example,
            ' IDDestino=0&IDTipoContenedor=0 checks right 2, while
            ' IDDestino=ABC&IDTipoContenedor=3 checks right 4. A missing key compares as an empty
            ' string, so it counts as not "0".
            If Not Request.QueryString.Get("IDTipoContenedor") = "0" And Not Request.QueryString.Get("IDDestino") = "0" Then
                Me.cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 84, 4)
            Else
                Me.cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 84, 2)
            End If

            Me.cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 84, 3)
        End If

        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' The permission check runs on every request, before any setup, so an unauthorized user is
    ''' redirected before the form is filled.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            ' This uses the same existing-record test as ValidaPermisos; the controls are locked
            ' before refreshCampos fills them.
            If Not Request.QueryString.Get("IDTipoContenedor") = "0" And Not Request.QueryString.Get("IDDestino") = "0" Then
                Me.cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
