' Serves an add, edit and delete form for one station configuration record, keyed by a warehouse
' ID and a station ID passed in the query string, where both equal to "0" means a new record.
' Page_Load checks permissions on every request, and on the first request fills the dropdown and,
' when editing, loads the record and locks its keys. The Accept button goes through Actualiza,
' which calls Agrega or Modifica. The Delete button goes through Elimina. Each of these builds a
' fresh ConfiguracionEstacion_Class, checks its Err flag and either shows ErrorStr or reports
' success.
Imports System.Web.UI.HtmlControls

Public Class ConfiguracionEstacion_ABC
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDEstacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdEstacion As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Each priority has an ID textbox and a name textbox; only the IDs are read back in Actualiza,
    ''' while the names are filled only by AsignaControles.
    ''' </summary>
    Protected WithEvents txtIDPrioridadSurtidoConsolidado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePrioridadSurtidoConsolidado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePrioridadSurtidoEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPrioridadSurtidoEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdPrioridadSurtidoConsolidado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPrioridadSurtidoEmbarque As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Filled by LlenacomboSN with "NO"; its trimmed SelectedValue is stored as
    ''' SurtidoConsConEtiqMtra.
    ''' </summary>
    Protected WithEvents dllSurtidoConsConEtiqMtra As System.Web.UI.WebControls.DropDownList

    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones y procedimientos"

    ''' <summary>
    ''' Deletes using the keys from the query string, not the textboxes. On success it shows a
    ''' message and redirects to the list page; on error the user stays here with ErrorStr. CType
    ''' throws if a key is missing or not numeric.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionEstacion As New LORSANIX.ConfiguracionEstacion_Class

        _ConfiguracionEstacion.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        _ConfiguracionEstacion.IDEstacion = CType(Page.Request.QueryString.Get("IDEstacion"), Long)
        _ConfiguracionEstacion.Elimina()

        If _ConfiguracionEstacion.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionEstacion.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionEstacion.aspx")
        End If

        _ConfiguracionEstacion = Nothing
    End Sub

    ''' <summary>
    ''' Runs after a successful add so another record can be typed in. The dropdown goes back to
    ''' index 1 rather than being cleared.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = vbNullString
        txtNombreBodega.Text = vbNullString
        txtIDEstacion.Text = vbNullString
        txtNombreEstacion.Text = vbNullString
        txtIDPrioridadSurtidoEmbarque.Text = vbNullString
        txtNombrePrioridadSurtidoEmbarque.Text = vbNullString
        txtIDPrioridadSurtidoConsolidado.Text = vbNullString
        txtNombrePrioridadSurtidoConsolidado.Text = vbNullString
        dllSurtidoConsConEtiqMtra.SelectedIndex = 1
    End Sub


    ''' <summary>
    ''' A blank priority ID is saved as 0, the reverse of AsignaControles showing 0 as blank. For
    ''' example, " 7 " becomes 7 through Trim and CInt, and text that is not numeric makes CInt
    ''' throw.
    ''' </summary>
    Private Sub Actualiza()
        Dim _ConfiguracionEstacion As New LORSANIX.ConfiguracionEstacion_Class

        If txtIDPrioridadSurtidoEmbarque.Text = vbNullString Then
            _ConfiguracionEstacion.IDPrioridadSurtidoEmbarque = 0
        Else
            _ConfiguracionEstacion.IDPrioridadSurtidoEmbarque = CInt(Trim(txtIDPrioridadSurtidoEmbarque.Text))
        End If

        If txtIDPrioridadSurtidoConsolidado.Text = vbNullString Then
            _ConfiguracionEstacion.IDPrioridadSurtidoConsolidado = 0
        Else
            _ConfiguracionEstacion.IDPrioridadSurtidoConsolidado = CInt(Trim(txtIDPrioridadSurtidoConsolidado.Text))
        End If

        _ConfiguracionEstacion.SurtidoConsConEtiqMtra = Trim(dllSurtidoConsConEtiqMtra.SelectedValue)

        ' In add mode the keys come from the textboxes; when editing, the query string keys are
        ' used and the key textboxes are ignored.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDEstacion") = "0" Then
            ' CLng throws on an empty or non-numeric textbox, so both keys must be filled in
            ' before adding.
            _ConfiguracionEstacion.IDBodega = CLng(txtIDBodega.Text)
            _ConfiguracionEstacion.IDEstacion = CLng(txtIDEstacion.Text)

            _ConfiguracionEstacion.Agrega()
        Else
            _ConfiguracionEstacion.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
            _ConfiguracionEstacion.IDEstacion = CType(Page.Request.QueryString.Get("IDEstacion"), Long)

            _ConfiguracionEstacion.Modifica()
        End If

        If _ConfiguracionEstacion.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionEstacion.ErrorStr, False)
        Else
            ' After an add the page stays and is cleared for the next entry; after a modify it
            ' redirects to the list page.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDEstacion") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Call Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionEstacion.aspx")
            End If
        End If

        _ConfiguracionEstacion = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded record into the controls. Priority IDs of 0 are shown as empty text, so
    ''' saving again without changes writes 0 back through Actualiza.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionEstacion As ConfiguracionEstacion_Class)
        txtIDBodega.Text = _ConfiguracionEstacion.IDBodega
        txtNombreBodega.Text = _ConfiguracionEstacion.NombreBodega
        txtIDEstacion.Text = _ConfiguracionEstacion.IDEstacion
        txtNombreEstacion.Text = _ConfiguracionEstacion.NombreEstacion

        If _ConfiguracionEstacion.IDPrioridadSurtidoEmbarque = 0 Then
            txtIDPrioridadSurtidoEmbarque.Text = vbNullString
        Else
            txtIDPrioridadSurtidoEmbarque.Text = _ConfiguracionEstacion.IDPrioridadSurtidoEmbarque
        End If

        txtNombrePrioridadSurtidoEmbarque.Text = _ConfiguracionEstacion.NombrePrioridadSurtidoEmbarque

        If _ConfiguracionEstacion.IDPrioridadSurtidoConsolidado = 0 Then
            txtIDPrioridadSurtidoConsolidado.Text = vbNullString
        Else
            txtIDPrioridadSurtidoConsolidado.Text = _ConfiguracionEstacion.IDPrioridadSurtidoConsolidado
        End If

        txtNombrePrioridadSurtidoConsolidado.Text = _ConfiguracionEstacion.NombrePrioridadSurtidoConsolidado

        ' BuscaEnCombo returns the index to select for the stored value, so the dropdown must
        ' already be filled.
        dllSurtidoConsConEtiqMtra.SelectedIndex = Common_Class.BuscaEnCombo(dllSurtidoConsConEtiqMtra, _ConfiguracionEstacion.SurtidoConsConEtiqMtra)
    End Sub

    ''' <summary>
    ''' Loads the record named by the query string keys through SeleccionaProceso and fills the
    ''' controls only when Err is not set.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionEstacion As New LORSANIX.ConfiguracionEstacion_Class

        _ConfiguracionEstacion.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        _ConfiguracionEstacion.IDEstacion = CType(Page.Request.QueryString.Get("IDEstacion"), Long)
        _ConfiguracionEstacion.SeleccionaProceso()

        If _ConfiguracionEstacion.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionEstacion.ErrorStr, False)
        Else
            Call AsignaControles(_ConfiguracionEstacion)
        End If

        _ConfiguracionEstacion = Nothing
    End Sub

    Private Sub LlenaCombos()
        Call Common_Class.LlenacomboSN(dllSurtidoConsConEtiqMtra, "NO")
    End Sub

    ''' <summary>
    ''' Used in edit mode: the key textboxes become read-only and the lookup buttons are hidden so
    ''' the record's identity is not edited. The Delete button is enabled, but whether it is visible
    ''' is still set by ValidaPermisos.
    ''' </summary>
    Private Sub InhabilitaModifica()
        Me.cmdBorrar.Disabled = False

        Call Common_Class.NoEditable(Me.txtIDBodega)
        Call Common_Class.NoEditable(Me.txtIDEstacion)

        Me.cmdBodega.Visible = False
        Me.cmdEstacion.Visible = False
    End Sub

    ''' <summary>
    ''' Runs on every request. On postbacks it first calls EliminaCookie. Failing the base check on
    ''' 1, 5, 229 sends the user to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 229) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The last argument differs between editing an existing record (IDBodega and IDEstacion
            ' not both "0", as in Actualiza) and adding a new one, so the Accept button follows the
            ' matching permission.
            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDEstacion") = "0") Then
                Me.cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 229, 4)
            Else
                Me.cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 229, 2)
            End If

            ' Delete visibility depends on the permission passed as 3, whatever the mode.
            Me.cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 229, 3)
        End If

        _Seguridad = Nothing
    End Sub

#End Region

#Region "Eventos de la pagina"

    ''' <summary>
    ''' ValidaPermisos comes first so button visibility is set before anything else runs.
    ''' LlenaCombos must run before refreshCampos because AsignaControles selects an item in the
    ''' dropdown.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()

        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name

            LlenaCombos()

            ' All three values must differ from "0" for edit mode. A missing parameter compares as
            ' an empty string, not "0", so ?IDBodega=3&IDEstacion=5 enters edit mode even without
            ' IDTipoReabasto.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDEstacion") <> "0" And Page.Request.QueryString.Get("IDTipoReabasto") <> "0" Then
                cmdAceptar.Value = "Modificar"

                Call InhabilitaModifica()
                Call refreshCampos()
            End If
        End If
    End Sub

#End Region

#Region "Eventos de los controles"

    ''' <summary>
    ''' Saves through Actualiza, which decides between add and modify from the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Call Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record named by the query string through Elimina.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub

#End Region
End Class
