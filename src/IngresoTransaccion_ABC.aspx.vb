''' <summary>
''' The page adds or deletes a pairing between an income type ID and a transaction type ID, using
''' IngresoTransaccion_Class for the data work and Common_Class for messages. On every load,
''' ValidaPermisos runs first: it redirects users without access and sets which buttons are visible.
''' On the first request with both query-string IDs other than "0", the page enters modify mode. In
''' that mode it relabels the accept button, locks the ID boxes and fills the boxes from the stored
''' record. The accept button posts back to Actualiza, which adds a record, and the delete button
''' posts back to Elimina, which deletes the record named in the query string.
''' </summary>
Public Class IngresoTransaccion_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoIngreso As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoTransaccion As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The key comes from the query string, not the text boxes, so the deleted record is the one
    ''' the page was opened with.
    ''' </summary>
    Private Sub Elimina()
        Dim oIngresoTransaccion As New IngresoTransaccion_Class

        oIngresoTransaccion.IDTipoIngreso = CType(Me.Request.QueryString.Get("IDTipoIngreso"), Integer)
        oIngresoTransaccion.IDTipoTransaccion = CType(Me.Request.QueryString.Get("IDTipoTransaccion"), Integer)
        oIngresoTransaccion.Elimina()

        If oIngresoTransaccion.Err Then
            Common_Class.DisplayError(Me, oIngresoTransaccion.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' On success the user is sent back to the catalog list instead of staying on the form.
            Me.Response.Redirect("/LORSANIX/Catalogos/IngresoTransaccion.aspx")
        End If
        oIngresoTransaccion = Nothing
    End Sub

    Private Sub Inicializa()
        ' Clearing all four boxes after a successful add leaves the form ready for the next entry.
        txtIDTipoIngreso.Text = Nothing
        txtNombreTipoIngreso.Text = Nothing
        txtIDTipoTransaccion.Text = Nothing
        txtNombreTipoTransaccion.Text = Nothing
    End Sub


    Private Sub Actualiza()
        Dim oIngresoTransaccion As New IngresoTransaccion_Class

        ' Both boxes must hold integers; an empty or non-numeric value shows an error
        ' message and nothing is added.
        Try
            oIngresoTransaccion.IDTipoIngreso = CType(txtIDTipoIngreso.Text, Integer)
            oIngresoTransaccion.IDTipoTransaccion = CType(txtIDTipoTransaccion.Text, Integer)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Common_Class.DisplayError(Me, "Los identificadores deben ser números enteros", False)
            Exit Sub
        End Try
        ' Agrega reports failure through Err and ErrorStr rather than by throwing, so the result
        ' is checked right after the call.
        oIngresoTransaccion.Agrega()

        If oIngresoTransaccion.Err Then
            Common_Class.DisplayError(Me, oIngresoTransaccion.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            Inicializa()
        End If
        oIngresoTransaccion = Nothing
    End Sub

    Private Sub AsignaControles(ByVal _IngresoTransaccion As IngresoTransaccion_Class)
        ' The integer IDs are converted to text implicitly when they are assigned to the boxes.
        txtIDTipoIngreso.Text = _IngresoTransaccion.IDTipoIngreso
        txtNombreTipoIngreso.Text = _IngresoTransaccion.NombreTipoIngreso
        txtIDTipoTransaccion.Text = _IngresoTransaccion.IDTipoTransaccion
        txtNombreTipoTransaccion.Text = _IngresoTransaccion.NombreTipoTransaccion
    End Sub

    Private Sub refreshCampos()
        Dim oIngresoTransaccion As New IngresoTransaccion_Class

        oIngresoTransaccion.IDTipoIngreso = CType(Me.Request.QueryString.Get("IDTipoIngreso"), Int64)
        oIngresoTransaccion.IDTipoTransaccion = CType(Me.Request.QueryString.Get("IDTipoTransaccion"), Int64)
        ' SeleccionaProceso loads the record for both IDs, including the two names that
        ' AsignaControles then shows.
        oIngresoTransaccion.SeleccionaProceso()

        If oIngresoTransaccion.Err Then
            Common_Class.DisplayError(Me, oIngresoTransaccion.ErrorStr, False)
        Else
            AsignaControles(oIngresoTransaccion)
        End If
        oIngresoTransaccion = Nothing
    End Sub

    Private Sub InhabilitaModifica()
        ' In modify mode the key fields are locked and the lookup buttons are hidden, so the
        ' displayed pair cannot be changed and only deletion stays enabled.
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False
        txtIDTipoIngreso.ReadOnly = True
        cmdTipoIngreso.Visible = False
        txtIDTipoTransaccion.ReadOnly = True
        cmdTipoTransaccion.Visible = False
    End Sub

    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class
        If Page.IsPostBack Then
            ' EliminaCookie is called on every postback, before the permission checks run.
            seg.EliminaCookie(Page)
        End If

        ' The three-argument check gates the whole page, and the four-argument checks with 4, 2 or
        ' 3 decide which buttons are shown.
        If Not seg.Valida(User.Identity.Name, CType(Session.Item("Rol"), Integer), _
                           1, _
                           5, _
                           189) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' A missing parameter is Nothing, which compares as an empty string, so it counts as
            ' not "0". For example, IDTipoIngreso=0 with IDTipoTransaccion=7 selects add mode.
            If Me.Request.QueryString.Get("IDTipoIngreso") <> "0" And Me.Request.QueryString.Get("IDTipoTransaccion") <> "0" Then
                cmdAceptar.Visible = seg.Valida(User.Identity.Name, CType(Session.Item("Rol"), Integer), 1, 5, 189, 4)
            Else
                cmdAceptar.Visible = seg.Valida(User.Identity.Name, CType(Session.Item("Rol"), Integer), 1, 5, 189, 2)
            End If
            cmdBorrar.Visible = seg.Valida(User.Identity.Name, CType(Session.Item("Rol"), Integer), 1, 5, 189, 3)
        End If
        seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' On postbacks view state keeps the box contents, so the record is loaded only on the
        ' first request and user edits are not overwritten.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Me.Request.QueryString.Get("IDTipoIngreso") <> "0" And Me.Request.QueryString.Get("IDTipoTransaccion") <> "0" Then
                cmdAceptar.Value = "Modificar"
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
