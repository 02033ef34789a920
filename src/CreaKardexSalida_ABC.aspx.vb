''' <summary>
''' Web Forms page that adds, modifies or deletes one record identified by four keys (bodega,
''' compania, tipo de salida, tipo de transaccion) through CreaKardexSalida_Class. The mode comes
''' from the query string: when all four keys are "0" the page starts empty for a new record,
''' otherwise it loads that record and locks its keys. Page_Load checks permissions with
''' Seguridad_Class on every request, then on first load fills the type combo and either loads the
''' record or takes the company from session. Aceptar and Borrar post back to Actualiza and Elimina,
''' which report errors through Common_Class; a successful modify or delete redirects to the list
''' page, while a successful add stays and clears the form.
''' </summary>
Public Class CreaKardexSalida_ABC
    Inherits System.Web.UI.Page

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoTransaccion As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlTipo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoSalida As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoTransaccion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Deletes the record named by the query string keys, not by the text boxes, so it acts on the
    ''' record the page was opened with. On error the ErrorStr message is shown and the page stays;
    ''' on success a message is shown and the page redirects to the catalog list.
    ''' </summary>
    Private Sub Elimina()
        Dim MiCreaKardexSalida As New CreaKardexSalida_Class
        'Establece Parametros de seleccion
        MiCreaKardexSalida.IDBodega = Page.Request.QueryString.Get("IDBodega")
        MiCreaKardexSalida.IDCompania = Page.Request.QueryString.Get("IDCompania")
        MiCreaKardexSalida.IDTipoSalida = Page.Request.QueryString.Get("IDTipoSalida")
        MiCreaKardexSalida.IDTipoTransaccion = Page.Request.QueryString.Get("IDTipoTransaccion")
        MiCreaKardexSalida.Elimina()
        If MiCreaKardexSalida.Err Then
            Common_Class.DisplayError(Me, MiCreaKardexSalida.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/CreaKardexSalida.aspx")
        End If
        MiCreaKardexSalida = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered. The company ID and
    ''' name are not cleared, so the company taken from session stays for the next record. The combo
    ''' goes back to its first item.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDTipoSalida.Text = Nothing
        txtNombreTipoSalida.Text = Nothing
        txtIDTipoTransaccion.Text = Nothing
        txtNombreTipoTransaccion.Text = Nothing
        ddlTipo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Saves the form. The Tipo value is trimmed from the combo in both the add and the modify
    ''' case.
    ''' </summary>
    Private Sub Actualiza()
        Dim MiCreaKardexSalida As New CreaKardexSalida_Class
        'Asigna valores generales
        MiCreaKardexSalida.Tipo = Trim(ddlTipo.SelectedValue)
        ' All four query keys equal to "0" means a new record: the keys come from the text boxes
        ' and Agrega is called.
        If Page.Request.QueryString.Get("IDBodega") = "0" And _
           Page.Request.QueryString.Get("IDCompania") = "0" And _
           Page.Request.QueryString.Get("IDTipoSalida") = "0" And _
           Page.Request.QueryString.Get("IDTipoTransaccion") = "0" Then
            'Asigna parámetros de identificación
            MiCreaKardexSalida.IDBodega = txtIDBodega.Text
            MiCreaKardexSalida.IDCompania = txtIDCompania.Text
            MiCreaKardexSalida.IDTipoSalida = txtIDTipoSalida.Text
            MiCreaKardexSalida.IDTipoTransaccion = txtIDTipoTransaccion.Text
            MiCreaKardexSalida.Agrega()
        Else
            'Asigna parámetros de identificación
            MiCreaKardexSalida.IDBodega = Page.Request.QueryString.Get("IDBodega")
            MiCreaKardexSalida.IDCompania = Page.Request.QueryString.Get("IDCompania")
            MiCreaKardexSalida.IDTipoSalida = Page.Request.QueryString.Get("IDTipoSalida")
            MiCreaKardexSalida.IDTipoTransaccion = Page.Request.QueryString.Get("IDTipoTransaccion")
            MiCreaKardexSalida.Modifica()
        End If
        If MiCreaKardexSalida.Err Then
            Common_Class.DisplayError(Me, MiCreaKardexSalida.ErrorStr, False)
        Else
            ' The same test picks the follow-up: after an add the page stays and Inicializa clears
            ' it for the next entry; after a modify it redirects to the list.
            If Page.Request.QueryString.Get("IDBodega") = "0" And _
               Page.Request.QueryString.Get("IDCompania") = "0" And _
               Page.Request.QueryString.Get("IDTipoSalida") = "0" And _
               Page.Request.QueryString.Get("IDTipoTransaccion") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/CreaKardexSalida.aspx")
            End If
        End If
        MiCreaKardexSalida = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded record into the controls, including the display names, which are only shown
    ''' and are not read back by Actualiza.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CreaKardexSalida As CreaKardexSalida_Class)
        txtIDBodega.Text = _CreaKardexSalida.IDBodega
        txtNombreBodega.Text = _CreaKardexSalida.NombreBodega
        txtIDCompania.Text = _CreaKardexSalida.IDCompania
        txtNombreCompania.Text = _CreaKardexSalida.NombreCompania
        txtIDTipoSalida.Text = _CreaKardexSalida.IDTipoSalida
        txtNombreTipoSalida.Text = _CreaKardexSalida.NombreTipoSalida
        txtIDTipoTransaccion.Text = _CreaKardexSalida.IDTipoTransaccion
        txtNombreTipoTransaccion.Text = _CreaKardexSalida.NombreTipoTransaccion
        ' The combo index comes from Common_Class.BuscaEnCombo applied to the stored Tipo, so the
        ' saved value shows as selected.
        ddlTipo.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipo, _CreaKardexSalida.Tipo)
    End Sub

    ''' <summary>
    ''' Loads the record for the query string keys with SeleccionaProceso and fills the controls
    ''' only when no error was reported; otherwise the error is shown instead.
    ''' </summary>
    Private Sub refreshCampos()
        Dim MiCreaKardexSalida As New CreaKardexSalida_Class
        MiCreaKardexSalida.IDBodega = Page.Request.QueryString.Get("IDBodega")
        MiCreaKardexSalida.IDCompania = Page.Request.QueryString.Get("IDCompania")
        MiCreaKardexSalida.IDTipoSalida = Page.Request.QueryString.Get("IDTipoSalida")
        MiCreaKardexSalida.IDTipoTransaccion = Page.Request.QueryString.Get("IDTipoTransaccion")
        MiCreaKardexSalida.SeleccionaProceso()
        If MiCreaKardexSalida.Err Then
            Common_Class.DisplayError(Me, MiCreaKardexSalida.ErrorStr, False)
        Else
            AsignaControles(MiCreaKardexSalida)
        End If
        MiCreaKardexSalida = Nothing
    End Sub

    ''' <summary>
    ''' Used in modify mode: the key text boxes become read-only and the lookup buttons for bodega,
    ''' tipo de salida and tipo de transaccion are hidden, so the key cannot be changed from the
    ''' page. Company has no lookup button here.
    ''' </summary>
    Private Sub InhabilitaModifica()
        'Permite borrar, pero no modificar la clave
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False
        txtIDCompania.ReadOnly = True
        txtIDTipoSalida.ReadOnly = True
        cmdTipoSalida.Visible = False
        txtIDTipoTransaccion.ReadOnly = True
        cmdTipoTransaccion.Visible = False
    End Sub

    ''' <summary>
    ''' Runs on every request before anything else in Page_Load. A failed base check redirects to
    ''' the invalid-access page; otherwise each button's visibility comes from a further Valida call
    ''' that adds one trailing argument.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim MiSeguridad As New Seguridad_Class
        ' On postback EliminaCookie is called before the checks run.
        If Page.IsPostBack Then
            MiSeguridad.EliminaCookie(Page)
        End If
        If MiSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 193) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Modify mode here needs all four keys different from "0"; Aceptar then uses the check
            ' with trailing argument 4, and a new record uses the check with argument 2.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDCompania") <> "0" And _
                Page.Request.QueryString.Get("IDTipoSalida") <> "0" And _
                Page.Request.QueryString.Get("IDTipoTransaccion") <> "0" Then
                cmdAceptar.Visible = MiSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 193, 4)
            Else
                cmdAceptar.Visible = MiSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 193, 2)
            End If
            ' Borrar visibility uses the same check in both modes.
            cmdBorrar.Visible = MiSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 193, 3)
        End If
        MiSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked first, so a redirect happens before any data is loaded. The combo is
    ''' filled and the record loaded only on first load, so a postback does not reset what the user
    ''' entered.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Common_Class.LlenacomboTipoOperacion(ddlTipo)
            ' With all four keys different from "0" the button reads Modificar, the keys are
            ' locked, and the stored record is loaded into the controls.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDCompania") <> "0" And _
                Page.Request.QueryString.Get("IDTipoSalida") <> "0" And _
                Page.Request.QueryString.Get("IDTipoTransaccion") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' For a new record the company comes from the session items Cia and CiaDesc, since
                ' the page offers no lookup for it.
                txtIDCompania.Text = Session.Item("Cia")
                txtNombreCompania.Text = Session.Item("CiaDesc")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Add or modify is decided inside Actualiza from the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record the page was opened with.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
