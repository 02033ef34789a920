' Web Forms page that adds, edits, views or deletes one container-location configuration record,
' identified by four query-string keys. When all four keys are "0" the page works as an add form
' and takes the keys from text boxes. When all four are non-zero, Page_Load loads the record
' through ConfiguracionContenedorUbica_Class and locks the key fields. Button clicks post back to
' Actualiza or Elimina, which pass the values to the same class and show either its error text or
' a success message. ValidaPermisos runs on every request before any field setup and decides which
' buttons are visible.
Imports System.Data.SqlClient

Public Class ConfiguracionContenedorUbicaUbica_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUsoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUsoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoContenedor As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUsoUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPrioridad As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record named by the query string, not by the text boxes, so edits to the key
    ''' boxes have no effect here. CType fails if a key is missing or not numeric. On success it
    ''' shows the message and redirects to the list page.
    ''' </summary>
    Private Sub Elimina()

        Dim lDatos As New ConfiguracionContenedorUbica_Class

        lDatos.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        lDatos.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)
        lDatos.IDTipoContenedor = CType(Page.Request.QueryString.Get("IDTipoContenedor"), Integer)
        lDatos.IDUsoUbicacion = CType(Page.Request.QueryString.Get("IDUsoUbicacion"), Integer)
        lDatos.Elimina()

        If lDatos.Err Then
            Common_Class.DisplayError(Me, lDatos.ErrorStr)
        Else

            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionContenedorUbica.aspx")


        End If

        lDatos = Nothing

    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered. The company boxes
    ''' are left untouched, so the session company set by Page_Load stays for the next entry.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing

        txtIDTipoContenedor.Text = Nothing
        txtNombreTipoContenedor.Text = Nothing

        txtIDTipoContenedor.Text = Nothing
        txtNombreTipoContenedor.Text = Nothing

        txtIDUsoUbicacion.Text = Nothing
        txtNombreUsoUbicacion.Text = Nothing

        txtPrioridad.Text = Nothing


    End Sub

    ''' <summary>
    ''' Saves Prioridad plus the four keys. It adds a record only when all four query-string keys
    ''' equal "0", and then reads the keys from the text boxes. Any other combination modifies the
    ''' record named by the query string. For example,
    ''' IDBodega=0&amp;IDCompania=0&amp;IDTipoContenedor=0&amp;IDUsoUbicacion=0 adds and then clears
    ''' the form, while IDBodega=3&amp;IDCompania=1&amp;IDTipoContenedor=2&amp;IDUsoUbicacion=5
    ''' modifies and redirects to the list.
    ''' </summary>
    Private Sub Actualiza()

        Dim lDatos As New ConfiguracionContenedorUbica_Class

        lDatos.Prioridad = txtPrioridad.Text

        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDTipoContenedor") = "0" And Page.Request.QueryString.Get("IDUsoUbicacion") = "0" Then
            lDatos.IDBodega = txtIDBodega.Text
            lDatos.IDCompania = txtIDCompania.Text
            lDatos.IDTipoContenedor = txtIDTipoContenedor.Text
            lDatos.IDUsoUbicacion = txtIDUsoUbicacion.Text
            lDatos.Agrega()
        Else
            lDatos.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
            lDatos.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)
            lDatos.IDTipoContenedor = CType(Page.Request.QueryString.Get("IDTipoContenedor"), Integer)
            lDatos.IDUsoUbicacion = CType(Page.Request.QueryString.Get("IDUsoUbicacion"), Integer)
            lDatos.Modifica()
        End If

        ' The add test is repeated so that the message and the follow-up action match the branch
        ' taken above.
        If lDatos.Err Then
            Common_Class.DisplayError(Me, lDatos.ErrorStr)
        ElseIf Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDTipoContenedor") = "0" And Page.Request.QueryString.Get("IDUsoUbicacion") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
            Inicializa()
        Else
            Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionContenedorUbica.aspx")
        End If

        lDatos = Nothing

    End Sub

    ''' <summary>
    ''' Copies a loaded record, including the display names of the bodega, company, container type
    ''' and location use, into the form controls. Only refreshCampos calls it.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionContenedorUbica As ConfiguracionContenedorUbica_Class)

        txtIDBodega.Text = _ConfiguracionContenedorUbica.IDBodega
        txtNombreBodega.Text = _ConfiguracionContenedorUbica.NombreBodega

        txtIDCompania.Text = _ConfiguracionContenedorUbica.IDCompania
        txtNombreCompania.Text = _ConfiguracionContenedorUbica.NombreCompania

        txtIDTipoContenedor.Text = _ConfiguracionContenedorUbica.IDTipoContenedor
        txtNombreTipoContenedor.Text = _ConfiguracionContenedorUbica.NombreTipoContenedor

        txtIDUsoUbicacion.Text = _ConfiguracionContenedorUbica.IDUsoUbicacion
        txtNombreUsoUbicacion.Text = _ConfiguracionContenedorUbica.NombreUsoUbicacion

        txtPrioridad.Text = _ConfiguracionContenedorUbica.Prioridad

    End Sub

    ''' <summary>
    ''' Loads the record for the four query-string keys via SeleccionaProceso. The form is filled
    ''' only when the class reports no error; otherwise the boxes stay as they were and the error is
    ''' shown.
    ''' </summary>
    Private Sub refreshCampos()
        Dim lDatos As New ConfiguracionContenedorUbica_Class

        lDatos.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        lDatos.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)
        lDatos.IDTipoContenedor = CType(Page.Request.QueryString.Get("IDTipoContenedor"), Integer)
        lDatos.IDUsoUbicacion = CType(Page.Request.QueryString.Get("IDUsoUbicacion"), Integer)
        lDatos.SeleccionaProceso()

        If lDatos.Err Then
            Common_Class.DisplayError(Me, lDatos.ErrorStr)
        Else
            AsignaControles(lDatos)
        End If

        lDatos = Nothing

    End Sub

    ''' <summary>
    ''' Detail view: hides the save and delete buttons and locks Prioridad, the one field that stays
    ''' editable in edit mode.
    ''' </summary>
    Private Sub InhabilitaDetalle()

        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        txtPrioridad.ReadOnly = True


    End Sub

    ''' <summary>
    ''' Edit mode: the four keys identify the record, so they become read-only, and the lookup
    ''' buttons that would change them are hidden. The company key has no lookup button on this
    ''' page.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False

        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False

        txtIDCompania.ReadOnly = True


        txtIDTipoContenedor.ReadOnly = True
        cmdTipoContenedor.Visible = False

        txtIDUsoUbicacion.ReadOnly = True
        cmdUsoUbicacion.Visible = False


        ' Detalle=SI further turns the page into a view-only page. Because Page_Load calls
        ' ValidaPermisos first, hiding the buttons here overrides the visibility granted by the
        ' permission checks.
        If Page.Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
            Return
        End If


    End Sub

    ''' <summary>
    ''' Checks the user's identity and session role against the page's permission. Failing the base
    ''' check redirects to the invalid-access page, so nothing else in Page_Load runs for that user.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim lSeguridad As New Seguridad_Class

        ' On postbacks the security cookie is removed before validating.
        If Page.IsPostBack Then lSeguridad.EliminaCookie(Page)

        If Not lSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 212) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' When all four keys are non-zero, Aceptar visibility comes from the check with final
            ' argument 4, otherwise from the one with 2. Borrar uses 3 in both cases.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDTipoContenedor") <> "0" And Page.Request.QueryString.Get("IDUsoUbicacion") <> "0" Then
                cmdAceptar.Visible = lSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 212, 4)
            Else
                cmdAceptar.Visible = lSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 212, 2)
            End If
            cmdBorrar.Visible = lSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 212, 3)
        End If

        lSeguridad = Nothing

    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. The form is filled only on the first request, and
    ''' later postbacks keep the control values through view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            ' Example: with keys 3, 1, 2 and 5 the button is relabelled Modificar, the keys are
            ' locked and the stored record is loaded.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDTipoContenedor") <> "0" And Page.Request.QueryString.Get("IDUsoUbicacion") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' New record: the company comes from the session rather than from a lookup.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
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
