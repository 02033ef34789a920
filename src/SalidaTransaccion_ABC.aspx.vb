''' <summary>
''' Maintains one pairing of an IDTipoSalida and an IDTipoTransaccion, whose keys arrive in the
''' query string. Page_Load first runs ValidaPermisos. On the first request, if both keys differ
''' from "0", it loads the record through refreshCampos and locks the key fields. The accept button
''' calls Actualiza, which always calls Agrega with the keys typed into the text boxes. The delete
''' button calls Elimina, which deletes by the query-string keys. Each operation builds its own
''' SalidaTransaccion_Class and reports failure through its Err and ErrorStr properties.
''' </summary>
Public Class SalidaTransaccion_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents txtIDTipoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdTipoSalida As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoTransaccion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Elimina()
        Dim SalidaTransaccion As New SalidaTransaccion_Class
        ' The keys come from the URL, not from the text boxes, so the delete targets the record
        ' the page was opened for whatever the fields now show.
        SalidaTransaccion.IDTipoSalida = CType(Page.Request.QueryString.Get("IDTipoSalida"), Integer)
        SalidaTransaccion.IDTipoTransaccion = CType(Page.Request.QueryString.Get("IDTipoTransaccion"), Integer)

        SalidaTransaccion.Elimina()
        If SalidaTransaccion.Err Then
            Common_Class.DisplayError(Me, SalidaTransaccion.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' Response.Redirect ends the current response, so on success nothing after this line
            ' runs.
            Response.Redirect("/LORSANIX/Catalogos/SalidaTransaccion.aspx")

        End If

        SalidaTransaccion = Nothing
    End Sub

    Private Sub Inicializa()
        txtIDTipoSalida.Text = Nothing
        txtNombreTipoSalida.Text = Nothing
        txtIDTipoTransaccion.Text = Nothing
        txtNombreTipoTransaccion.Text = Nothing
    End Sub

    Private Sub Actualiza()
        Dim SalidaTransaccion As New SalidaTransaccion_Class

        ' Text that is not a whole number within Integer range is reported here, before Agrega is
        ' called.
        Try
            SalidaTransaccion.IDTipoSalida = CType(txtIDTipoSalida.Text, Integer)
            SalidaTransaccion.IDTipoTransaccion = CType(txtIDTipoTransaccion.Text, Integer)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Common_Class.DisplayError(Me, "Captura un ID numérico válido", False)
            Exit Sub
        End Try

        ' Agrega is called in both modes; nothing here calls an update method.
        SalidaTransaccion.Agrega()

        If SalidaTransaccion.Err Then
            Common_Class.DisplayError(Me, SalidaTransaccion.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            ' Clearing the fields after a successful add leaves the form blank for the next entry.
            Inicializa()
        End If

        SalidaTransaccion = Nothing
    End Sub

    Private Sub AsignaControles(ByVal _SalidaTransaccion As SalidaTransaccion_Class)
        ' The numeric IDs are converted implicitly to text for display.
        txtIDTipoSalida.Text = _SalidaTransaccion.IDTipoSalida
        txtNombreTipoSalida.Text = _SalidaTransaccion.NombreTipoSalida
        txtIDTipoTransaccion.Text = _SalidaTransaccion.IDTipoTransaccion
        txtNombreTipoTransaccion.Text = _SalidaTransaccion.NombreTipoTransaccion

    End Sub

    Private Sub refreshCampos()
        Dim SalidaTransaccion As New SalidaTransaccion_Class

        ' Like Elimina, this reads the keys from the query string, so the fields show the record
        ' named in the URL.
        SalidaTransaccion.IDTipoSalida = CType(Page.Request.QueryString.Get("IDTipoSalida"), Long)
        SalidaTransaccion.IDTipoTransaccion = CType(Page.Request.QueryString.Get("IDTipoTransaccion"), Long)

        SalidaTransaccion.SeleccionaProceso()

        If SalidaTransaccion.Err Then
            Common_Class.DisplayError(Me, SalidaTransaccion.ErrorStr, False)
        Else
            AsignaControles(SalidaTransaccion)
        End If

        SalidaTransaccion = Nothing
    End Sub

    Private Sub InhabilitaModifica()
        ' In existing-record mode, accept is disabled and delete stays enabled. The keys cannot be
        ' edited, and their lookup buttons are hidden.
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False

        txtIDTipoSalida.ReadOnly = True
        cmdTipoSalida.Visible = False

        txtIDTipoTransaccion.ReadOnly = True
        cmdTipoTransaccion.Visible = False

    End Sub

    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class

        'Elimina la cookie con la ultima pagina visitada
        If Page.IsPostBack Then seg.EliminaCookie(Page)

        ' If the base check fails, the user is sent to the invalid-access page and the response
        ' ends. If Session("Rol") is missing, CType yields 0.
        If Not seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 190) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The extra argument to Valida depends on the mode: 4 when both keys are non-"0",
            ' otherwise 2. The delete button always uses 3.
            If (Page.Request.QueryString.Get("IDTipoSalida") <> "0" And Page.Request.QueryString.Get("IDTipoTransaccion") <> "0") Then
                cmdAceptar.Visible = seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 190, 4)
            Else
                cmdAceptar.Visible = seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 190, 2)
            End If
            cmdBorrar.Visible = seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 190, 3)
        End If

        seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This runs before the IsPostBack branch on every request, so button visibility is
        ' reapplied on postbacks and unauthorized users leave before any data loads.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' Both keys must be non-"0" for existing-record mode. For example,
            ' ?IDTipoSalida=3&IDTipoTransaccion=0 gives True And False, which is False, so the
            ' page opens as a new entry. A missing parameter compares as an empty string, which
            ' counts as non-"0".
            If (Page.Request.QueryString.Get("IDTipoSalida") <> "0" And Page.Request.QueryString.Get("IDTipoTransaccion") <> "0") Then
                ' Only the caption changes here; InhabilitaModifica then sets what can be clicked.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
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
