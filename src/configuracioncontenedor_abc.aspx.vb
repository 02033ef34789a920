' An ASP.NET Web Forms page that adds, modifies, views or deletes one container configuration
' record, keyed by warehouse, company and container type. The mode comes from the query string:
' when IDBodega, IDCompania and IDTipoContenedor are all "0" the page creates a record; otherwise
' it loads the existing record and locks its key fields. With Detalle=SI the page is read-only. On
' every request Page_Load first checks permissions. On the first load only, it fills the
' drop-downs before loading the record into the controls. The accept and delete buttons route to
' Actualiza and Elimina, which hand the work to ConfiguracionContenedor_Class and report its
' Err/ErrorStr result.
Partial Public Class ConfiguracionContenedor_ABC
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Load and only calls the empty InitializeComponent, so it sets no state.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        '
        ' Requerido por el Diseñador de Web Forms ASP.NET
        '
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Takes the key only from the query string, never from the text boxes. On success it redirects
    ''' back to the catalog list; on failure the user stays on the page with the error.
    ''' </summary>
    Private Sub Elimina()
        Dim objConfiguracionContenedor As New ConfiguracionContenedor_Class
        '
        objConfiguracionContenedor.IDBodega = Page.Request.QueryString.Get("IDBodega")
        objConfiguracionContenedor.IDCompania = Page.Request.QueryString.Get("IDCompania")
        objConfiguracionContenedor.IDTipoContenedor = Page.Request.QueryString.Get("IDTipoContenedor")

        '
        objConfiguracionContenedor.Elimina()
        '
        If objConfiguracionContenedor.Err Then
            DisplayError(Me, objConfiguracionContenedor.ErrorStr)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionContenedor.aspx")
        End If
        '
        objConfiguracionContenedor = Nothing
        '
    End Sub
    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered. The company boxes
    ''' are not cleared, so the company taken from the session stays for the next record.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDTipoContenedor.Text = Nothing
        txtNombreTipoContenedor.Text = Nothing

        txtIDTipoContenedor.Text = Nothing
        txtNombreTipoContenedor.Text = Nothing
        txtIDEtiqueta.Text = Nothing
        txtNombreEtiqueta.Text = Nothing
        '
        ddlMezclarOrigen.SelectedIndex = 0
        ddlMezclarDestino.SelectedIndex = 0
        ddlMezclarEstadoCalidad.SelectedIndex = 0
        '
        ddlAsociaArmadoCompleto.SelectedIndex = 1
        '
    End Sub
    '
    Private Sub AsignaPropiedades(ByVal _ConfiguracionContenedor As ConfiguracionContenedor_Class)
        ' CInt throws on non-numeric text; Actualiza runs Integer.TryParse before calling this, so
        ' here the value is already known to parse.
        _ConfiguracionContenedor.IDEtiqueta = CInt(txtIDEtiqueta.Text)
        _ConfiguracionContenedor.MezclarOrigen = Trim(ddlMezclarOrigen.SelectedValue)
        _ConfiguracionContenedor.MezclarDestino = Trim(ddlMezclarDestino.SelectedValue)
        _ConfiguracionContenedor.MezclarEstadoCalidad = Trim(ddlMezclarEstadoCalidad.SelectedValue)
        _ConfiguracionContenedor.AsociaArmadoCompleto = Trim(ddlAsociaArmadoCompleto.SelectedValue)
        '
    End Sub
    ''' <summary>
    ''' A new record gets its key from the text boxes. A modified record gets its key from the query
    ''' string, so the key of an existing record cannot be changed from the form. For example,
    ''' IDBodega=0&amp;IDCompania=0&amp;IDTipoContenedor=0 calls Agrega, while
    ''' IDBodega=3&amp;IDCompania=1&amp;IDTipoContenedor=2 calls Modifica.
    ''' </summary>
    Private Sub Actualiza()
        Dim objConfiguracionContenedor As New ConfiguracionContenedor_Class
        '
        '
        Dim IDEtiquetaValida As Integer
        ' Rejects the label before AsignaPropiedades reaches CInt: "12a" stops here, while " 12 "
        ' passes because it is trimmed.
        If Not Integer.TryParse(Trim(txtIDEtiqueta.Text), IDEtiquetaValida) Then
            DisplayError(Me, "La etiqueta no es válida")
            objConfiguracionContenedor = Nothing
            Exit Sub
        End If
        '
        AsignaPropiedades(objConfiguracionContenedor)
        '
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDTipoContenedor") = "0" Then
            objConfiguracionContenedor.IDBodega = txtIDBodega.Text
            objConfiguracionContenedor.IDCompania = txtIDCompania.Text
            objConfiguracionContenedor.IDTipoContenedor = txtIDTipoContenedor.Text

            objConfiguracionContenedor.Agrega()
            '
        Else
            objConfiguracionContenedor.IDBodega = Page.Request.QueryString.Get("IDBodega")
            objConfiguracionContenedor.IDCompania = Page.Request.QueryString.Get("IDCompania")
            objConfiguracionContenedor.IDTipoContenedor = Page.Request.QueryString.Get("IDTipoContenedor")

            objConfiguracionContenedor.Modifica()
        End If
        '
        If objConfiguracionContenedor.Err Then
            DisplayError(Me, objConfiguracionContenedor.ErrorStr)

        Else
            '
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDTipoContenedor") = "0" Then
                DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
            Else
                DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionContenedor.aspx")
            End If
        End If
        '
        objConfiguracionContenedor = Nothing
        '
    End Sub
    ''' <summary>
    ''' Fills the controls from a loaded record. Drop-downs are matched by value through
    ''' BuscaEnCombo, so their items must already be filled by LlenaCombos.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionContenedor As ConfiguracionContenedor_Class)
        txtIDBodega.Text = _ConfiguracionContenedor.IDBodega
        txtNombreBodega.Text = _ConfiguracionContenedor.NombreBodega
        txtIDCompania.Text = _ConfiguracionContenedor.IDCompania
        txtNombreCompania.Text = _ConfiguracionContenedor.NombreCompania
        txtIDTipoContenedor.Text = _ConfiguracionContenedor.IDTipoContenedor
        txtNombreTipoContenedor.Text = _ConfiguracionContenedor.NombreTipoContenedor

        txtIDEtiqueta.Text = _ConfiguracionContenedor.IDEtiqueta

        txtNombreEtiqueta.Text = _ConfiguracionContenedor.NombreEtiqueta


        ddlMezclarOrigen.SelectedIndex = BuscaEnCombo(ddlMezclarOrigen, _ConfiguracionContenedor.MezclarOrigen)
        ddlMezclarDestino.SelectedIndex = BuscaEnCombo(ddlMezclarDestino, _ConfiguracionContenedor.MezclarDestino)
        ddlMezclarEstadoCalidad.SelectedIndex = BuscaEnCombo(ddlMezclarEstadoCalidad, _ConfiguracionContenedor.MezclarEstadoCalidad)

        ddlAsociaArmadoCompleto.SelectedIndex = BuscaEnCombo(ddlAsociaArmadoCompleto, _ConfiguracionContenedor.AsociaArmadoCompleto)
        '
    End Sub
    ''' <summary>
    ''' Loads the record named by the query-string keys through SeleccionaProceso. If it reports an
    ''' error, the controls keep whatever values they already had.
    ''' </summary>
    Private Sub refreshCampos()
        '
        '
        Dim objConfiguracionContenedor As New ConfiguracionContenedor_Class
        '
        objConfiguracionContenedor.IDBodega = Page.Request.QueryString.Get("IDBodega")
        objConfiguracionContenedor.IDCompania = Page.Request.QueryString.Get("IDCompania")
        objConfiguracionContenedor.IDTipoContenedor = Page.Request.QueryString.Get("IDTipoContenedor")
        objConfiguracionContenedor.SeleccionaProceso()
        '
        If objConfiguracionContenedor.Err Then
            DisplayError(Me, objConfiguracionContenedor.ErrorStr)

        Else
            '
            AsignaControles(objConfiguracionContenedor)
            '
        End If
        '
        objConfiguracionContenedor = Nothing
        '
        '
    End Sub
    ''' <summary>
    ''' Must run before refreshCampos; Page_Load calls it first on the initial request.
    ''' </summary>
    Private Sub LlenaCombos()
        '
        LlenacomboSN(ddlMezclarOrigen, "SI")
        LlenacomboSN(ddlMezclarDestino, "SI")
        LlenacomboSN(ddlMezclarEstadoCalidad, "SI")
        '  
        LlenacomboSN(ddlAsociaArmadoCompleto, "NO")
        '
    End Sub
    ''' <summary>
    ''' Read-only view: hides both buttons and the label lookup, and disables every drop-down.
    ''' </summary>
    Private Sub InhabilitaDetalle()

        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        txtIDEtiqueta.ReadOnly = True
        cmdEtiqueta.Visible = False
        '
        ddlMezclarOrigen.Enabled = False
        ddlMezclarDestino.Enabled = False
        ddlMezclarEstadoCalidad.Enabled = False
        ddlAsociaArmadoCompleto.Enabled = False

    End Sub


    ''' <summary>
    ''' For an existing record the key fields are locked and their lookup buttons hidden, matching
    ''' Actualiza, which takes the key from the query string in this mode.
    ''' </summary>
    Private Sub InhabilitaModifica()

        ' This only enables the delete button; whether it is shown is set separately by
        ' ValidaPermisos.
        cmdBorrar.Disabled = False

        NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        '

        NoEditable(txtIDCompania)

        NoEditable(txtIDTipoContenedor)
        cmdTipoContenedor.Visible = False

        '
        If Page.Request.QueryString.Get("Detalle") = "SI" Then InhabilitaDetalle()

    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so a user without access is redirected even when
    ''' posting back. The accept button is checked with a different final argument for an existing
    ''' record than for a new one, and the delete button with a third.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        '
        If Me.IsPostBack Then objSeguridad.EliminaCookie(Page)


        '
        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 210) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            '
            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDCompania") <> "0" And _
                Page.Request.QueryString.Get("IDTipoContenedor") <> "0" Then
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 210, 4)
            Else
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 210, 2)
            End If

            cmdBorrar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 210, 3)
        End If
        '
        objSeguridad = Nothing
        '
    End Sub
    '
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked before any data is loaded or shown.
        ValidaPermisos()
        '
        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombos()
            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                 Page.Request.QueryString.Get("IDCompania") <> "0" And _
                 Page.Request.QueryString.Get("IDTipoContenedor") <> "0" Then
                '
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
                '
            Else
                '
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
                '
            End If
            '
        End If
        '
    End Sub
    '
    Private Sub cmdAceptar_ServerClick(sender As Object, e As EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub
    '
    Private Sub cmdBorrar_ServerClick(sender As Object, e As EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
