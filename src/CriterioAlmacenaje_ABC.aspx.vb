''' <summary>
''' Adds, edits, views or deletes one storage-criterion record, keyed by warehouse, company,
''' location use, location type and product, with six yes/no mixing options. Page_Load checks
''' permissions and fills the dropdowns on every first load. It then picks a mode from the query
''' string: existing-record mode loads the record and locks its keys, and new-record mode takes the
''' company from the session. The Accept button runs Actualiza and the Delete button runs Elimina.
''' The mode is not stored between requests; each step tests the query string again. After an add, a
''' checked chkConfiguracionProducto sends the user to the product configuration page, with a return
''' URL saved per user through VariablesPC_Class.
''' </summary>
Public Class CriterioAlmacenaje_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "
    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object
#End Region

#Region "Funciones_Subrutinas"
    ''' <summary>
    ''' Deletes the record named by the five query-string keys, not by the textboxes, so it works
    ''' even though the keys are locked on screen. A non-numeric key value makes CLng or CInt throw
    ''' before Elimina is reached.
    ''' </summary>
    Private Sub Elimina()
        Dim _CriterioAlmacenaje As New CriterioAlmacenaje_Class

        _CriterioAlmacenaje.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        _CriterioAlmacenaje.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        _CriterioAlmacenaje.IDUsoUbicacion = CInt(Request.QueryString.Get("IDUsoUbicacion"))
        _CriterioAlmacenaje.IDTipoUbicacion = CInt(Request.QueryString.Get("IDTipoUbicacion"))
        _CriterioAlmacenaje.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
        _CriterioAlmacenaje.Elimina()
        If _CriterioAlmacenaje.Err Then
            Common_Class.DisplayError(Me, _CriterioAlmacenaje.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' Response.Redirect ends the current request, so on success the line that releases the
            ' object is never reached.
            Response.Redirect("/LORSANIX/Catalogos/CriterioAlmacenaje.aspx")
        End If
        _CriterioAlmacenaje = Nothing
    End Sub
    ''' <summary>
    ''' Saves this page's URL, with all five keys set to "0" (new-record mode), for the current user
    ''' under the product configuration page's path plus ".Url". This uses the same path-plus-".Url"
    ''' convention that ObtieneValores reads for this page.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _VariablesPC As New VariablesPC_Class
        _VariablesPC.Escribe(lblUsuario.Text, _
            "/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx.Url", _
            "/LORSANIX/Catalogos/CriterioAlmacenaje_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoUbicacion=0&IDProducto=0")
        If _VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    ''' <summary>
    ''' Resets the form after a successful add so another criterion can be entered. The company
    ''' textbox is left as it is. When the page was reached with _IDProducto, the warehouse fields
    ''' are kept and the product is filled in again instead of being cleared.
    ''' </summary>
    Private Sub Inicializa()
        '----------------------------------------------------------------------
        ' Se limpian los campos de informacion
        '----------------------------------------------------------------------
        If Request.QueryString.Get("_IDProducto") = vbNullString Then
            txtIDBodega.Text = vbNullString
            txtNombreBodega.Text = vbNullString
        End If
        txtIDUsoUbicacion.Text = vbNullString
        txtNombreUsoUbicacion.Text = vbNullString
        txtIDTipoUbicacion.Text = vbNullString
        txtNombreTipoUbicacion.Text = vbNullString
        If Request.QueryString.Get("_IDProducto") = vbNullString Then
            txtIDProducto.Text = vbNullString
            txtNombreProducto.Text = vbNullString
        Else
            txtIDProducto.Text = Request.QueryString.Get("_IDProducto")
            ' Looks up the product name with the company textbox, so that textbox must already
            ' hold a number; refreshCampos(True) fills it from the session on first load.
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text)
        End If

        ' Each mixing dropdown goes back to its first item as filled by LlenaCombos.
        ddlMezclarProducto.SelectedIndex = 0
        ddlMezclarLote.SelectedIndex = 0
        ddlMezclarArmado.SelectedIndex = 0
        ddlMezclarCaducidad.SelectedIndex = 0
        ddlMezclarEstadoCalidad.SelectedIndex = 0
        ddlMezclarTipoContenedor.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Copies only the six mixing flags into the business object; the caller sets the five keys
    ''' separately, before Agrega or Modifica runs.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _CriterioAlmacenaje As CriterioAlmacenaje_Class)
        '----------------------------------------------------------------------
        ' Obtener los valores de los controles
        '----------------------------------------------------------------------
        _CriterioAlmacenaje.MezclarProducto = Trim(ddlMezclarProducto.SelectedValue)
        _CriterioAlmacenaje.MezclarLote = Trim(ddlMezclarLote.SelectedValue)
        _CriterioAlmacenaje.MezclarArmado = Trim(ddlMezclarArmado.SelectedValue)
        _CriterioAlmacenaje.MezclarCaducidad = Trim(ddlMezclarCaducidad.SelectedValue)
        _CriterioAlmacenaje.MezclarEstadoCalidad = Trim(ddlMezclarEstadoCalidad.SelectedValue)
        _CriterioAlmacenaje.MezclarTipoContenedor = Trim(ddlMezclarTipoContenedor.SelectedValue)
    End Sub
    ''' <summary>
    ''' Saves the form and decides between insert and update from the query string alone. The values
    ''' come from the textboxes on insert and from the query string on update.
    ''' </summary>
    Private Sub Actualiza()
        '----------------------------------------------------------------------
        ' Actualiza informacion
        '----------------------------------------------------------------------
        Dim _CriterioAlmacenaje As New CriterioAlmacenaje_Class

        AsignaPropiedades(_CriterioAlmacenaje)
        ' Agrega runs only when all five keys are exactly "0". Any other combination goes to
        ' Modifica, using query-string keys; a missing key compares as an empty string, not "0".
        ' For example, IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoUbicacion=0&IDProducto=0
        ' inserts, while the same URL with IDBodega=3 updates.
        If Request.QueryString.Get("IDBodega") = "0" And _
            Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDUsoUbicacion") = "0" And _
            Request.QueryString.Get("IDTipoUbicacion") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
            _CriterioAlmacenaje.IDBodega = CLng(txtIDBodega.Text)
            _CriterioAlmacenaje.IDCompania = CLng(txtIDCompania.Text)
            _CriterioAlmacenaje.IDUsoUbicacion = CInt(txtIDUsoUbicacion.Text)
            _CriterioAlmacenaje.IDTipoUbicacion = CInt(txtIDTipoUbicacion.Text)
            _CriterioAlmacenaje.IDProducto = Trim(txtIDProducto.Text)
            _CriterioAlmacenaje.Agrega()
        Else
            _CriterioAlmacenaje.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
            _CriterioAlmacenaje.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
            _CriterioAlmacenaje.IDUsoUbicacion = CInt(Request.QueryString.Get("IDUsoUbicacion"))
            _CriterioAlmacenaje.IDTipoUbicacion = CInt(Request.QueryString.Get("IDTipoUbicacion"))
            _CriterioAlmacenaje.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
            _CriterioAlmacenaje.Modifica()
        End If
        If _CriterioAlmacenaje.Err Then
            Common_Class.DisplayError(Me, _CriterioAlmacenaje.ErrorStr, False)
        Else
            ' The same all-"0" test is repeated here to choose the message and the next page,
            ' because the object does not report which operation it ran.
            If Request.QueryString.Get("IDBodega") = "0" And _
                Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDUsoUbicacion") = "0" And _
                Request.QueryString.Get("IDTipoUbicacion") = "0" And Request.QueryString.Get("IDProducto") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)

                ' Verifica si se desea realizar la configuración del Criterio de Almacenaje
                ' Escribir la nueva ruta a seguir
                If chkConfiguracionProducto.Visible = False Then
                    Inicializa()
                Else
                    If chkConfiguracionProducto.Checked = False Then
                        Inicializa()
                    Else
                        EscribeValores()
                        Response.Redirect("/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0&_IDProducto=" + txtIDProducto.Text)
                    End If
                End If
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                ' After an update, control always returns to the list page.
                Response.Redirect("/LORSANIX/Catalogos/CriterioAlmacenaje.aspx")
            End If
        End If
        _CriterioAlmacenaje = Nothing
    End Sub
    ''' <summary>
    ''' Fills the textboxes and dropdowns from a loaded record. BuscaEnCombo turns each stored flag
    ''' into a dropdown index, so the dropdowns must already be filled.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CriterioAlmacenaje As CriterioAlmacenaje_Class)
        '----------------------------------------------------------------------
        ' Poner la informacion en los controles
        '----------------------------------------------------------------------
        txtIDBodega.Text = CStr(_CriterioAlmacenaje.IDBodega)
        txtNombreBodega.Text = _CriterioAlmacenaje.NombreBodega
        txtIDCompania.Text = CStr(_CriterioAlmacenaje.IDCompania)
        txtNombreCompania.Text = _CriterioAlmacenaje.NombreCompania
        txtIDUsoUbicacion.Text = CStr(_CriterioAlmacenaje.IDUsoUbicacion)
        txtNombreUsoUbicacion.Text = _CriterioAlmacenaje.NombreUsoUbicacion
        txtIDTipoUbicacion.Text = CStr(_CriterioAlmacenaje.IDTipoUbicacion)
        txtNombreTipoUbicacion.Text = _CriterioAlmacenaje.NombreTipoUbicacion
        txtIDProducto.Text = _CriterioAlmacenaje.IDProducto
        txtNombreProducto.Text = _CriterioAlmacenaje.NombreProducto

        ddlMezclarProducto.SelectedIndex = Common_Class.BuscaEnCombo(ddlMezclarProducto, _CriterioAlmacenaje.MezclarProducto)
        ddlMezclarLote.SelectedIndex = Common_Class.BuscaEnCombo(ddlMezclarLote, _CriterioAlmacenaje.MezclarLote)
        ddlMezclarArmado.SelectedIndex = Common_Class.BuscaEnCombo(ddlMezclarArmado, _CriterioAlmacenaje.MezclarArmado)
        ddlMezclarCaducidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlMezclarCaducidad, _CriterioAlmacenaje.MezclarCaducidad)
        ddlMezclarEstadoCalidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlMezclarEstadoCalidad, _CriterioAlmacenaje.MezclarEstadoCalidad)
        ddlMezclarTipoContenedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlMezclarTipoContenedor, _CriterioAlmacenaje.MezclarTipoContenedor)
    End Sub
    ''' <summary>
    ''' Existing-record mode: SeleccionaProceso loads the record for the five query-string keys. On
    ''' error, the message is shown and the controls stay empty.
    ''' </summary>
    Private Sub refreshCampos()
        '----------------------------------------------------------------------
        ' Obtiene informacion del CriterioAlmacenaje para ponerla en los controles
        '----------------------------------------------------------------------
        Dim _CriterioAlmacenaje As New CriterioAlmacenaje_Class

        _CriterioAlmacenaje.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        _CriterioAlmacenaje.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        _CriterioAlmacenaje.IDUsoUbicacion = CInt(Request.QueryString.Get("IDUsoUbicacion"))
        _CriterioAlmacenaje.IDTipoUbicacion = CInt(Request.QueryString.Get("IDTipoUbicacion"))
        _CriterioAlmacenaje.IDProducto = Trim(Request.QueryString.Get("IDProducto"))
        _CriterioAlmacenaje.SeleccionaProceso()
        If _CriterioAlmacenaje.Err Then
            Common_Class.DisplayError(Me, _CriterioAlmacenaje.ErrorStr, False)
        Else
            AsignaControles(_CriterioAlmacenaje)
        End If
        _CriterioAlmacenaje = Nothing
    End Sub
    ''' <summary>
    ''' New-record mode; the Boolean argument is not read and only selects this overload.
    ''' </summary>
    Private Sub refreshCampos(ByVal bAlta As Boolean)
        txtIDCompania.Text = CStr(Session.Item("Cia"))
        txtNombreCompania.Text = CStr(Session.Item("CiaDesc"))

        chkConfiguracionProducto.Enabled = True
        ' Passes the user, this page's path and the checkbox to Common_Class.IniciaIrURL.
        ' chkConfiguracionProducto_CheckedChanged writes the checkbox state for the same user and
        ' path through EscribeIrURL.
        Common_Class.IniciaIrURL(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkConfiguracionProducto)

        ' Arriving with _IDProducto fills in the product and its name for the session company.
        If Request.QueryString.Get("_IDProducto") = vbNullString Then
        Else
            txtIDProducto.Text = Request.QueryString.Get("_IDProducto")
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text)
        End If
    End Sub
    ''' <summary>
    ''' Every mixing dropdown is filled through LlenacomboSN with the argument "SI". Page_Load calls
    ''' this before refreshCampos so that AsignaControles can find the stored values.
    ''' </summary>
    Private Sub LlenaCombos()
        Common_Class.LlenacomboSN(ddlMezclarProducto, "SI")
        Common_Class.LlenacomboSN(ddlMezclarLote, "SI")
        Common_Class.LlenacomboSN(ddlMezclarArmado, "SI")
        Common_Class.LlenacomboSN(ddlMezclarCaducidad, "SI")
        Common_Class.LlenacomboSN(ddlMezclarEstadoCalidad, "SI")
        Common_Class.LlenacomboSN(ddlMezclarTipoContenedor, "SI")
    End Sub
    ''' <summary>
    ''' Detail view: hides both buttons and freezes the mixing options, leaving the page read-only.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        ddlMezclarProducto.Enabled = False
        ddlMezclarLote.Enabled = False
        ddlMezclarArmado.Enabled = False
        ddlMezclarCaducidad.Enabled = False
        ddlMezclarEstadoCalidad.Enabled = False
        ddlMezclarTipoContenedor.Enabled = False
    End Sub
    ''' <summary>
    ''' The key fields of an existing record cannot be edited and their lookup buttons are hidden,
    ''' so an update can only change the mixing flags. A query string with Detalle=SI also turns off
    ''' the rest of the form.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDUsoUbicacion)
        cmdUsoUbicacion.Visible = False
        Common_Class.NoEditable(txtIDProducto)
        cmdProducto.Visible = False
        Common_Class.NoEditable(txtIDTipoUbicacion)
        cmdTipoUbicacion.Visible = False
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Fallback return URL when none arrives in the query string: the value saved for this user
    ''' under this page's path plus ".Url".
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _VariablesPC As New VariablesPC_Class
        txtURL.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString + ".Url")
        _VariablesPC = Nothing
    End Sub
    ''' <summary>
    ''' Runs on every request, including postbacks, before anything else in Page_Load. If the base
    ''' check with arguments 1, 5, 96 fails, the user is redirected away.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim _Seguridad As New Seguridad_Class
        Dim Path As String

        If Page.IsPostBack = True Then
            ' On a postback, a cookie is removed through Seguridad_Class before permissions are
            ' checked again.
            _Seguridad.EliminaCookie(Page)
        End If
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 96) Then
            Path = "/LORSANIX/Personal/prs_InvalidAccess.aspx"
            Response.Redirect(Path)
        Else
            ' Accept visibility depends on the mode, tested the same way as in Page_Load: extra
            ' argument 4 when all five keys are non-"0", otherwise 2. Delete visibility always
            ' uses 3.
            If Request.QueryString.Get("IDBodega") <> "0" And _
               Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDUsoUbicacion") <> "0" And _
               Request.QueryString.Get("IDTipoUbicacion") <> "0" And Request.QueryString.Get("IDProducto") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 96, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 96, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 96, 3)
        End If

        _Seguridad = Nothing

    End Sub

#End Region

#Region "EventosPagina"
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' The controls are set up only on the first load; postbacks rely on view state and the button
    ''' handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombos()
            ' Existing-record mode needs all five keys to be non-"0"; any "0" key gives new-record
            ' mode.
            If Request.QueryString.Get("IDBodega") <> "0" And _
               Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDUsoUbicacion") <> "0" And _
               Request.QueryString.Get("IDTipoUbicacion") <> "0" And Request.QueryString.Get("IDProducto") <> "0" Then
                ' Only the caption changes here. Actualiza repeats its own query-string test to
                ' decide between insert and update.
                cmdAceptar.Value = "Modificar"

                InhabilitaModifica()
                refreshCampos()
            Else
                refreshCampos(True)
            End If
            'Esta parte es para saber a donde se va, y que campos son los que hay que traernos
            txtURL.Text = Request.QueryString.Get("Url")
            If txtURL.Text = vbNullString Then
                ObtieneValores()
            End If
            If txtURL.Text = "/LORSANIX/Catalogos/CriterioAlmacenaje.aspx" Then
                ' Coming from the list page hides the checkbox, so after an add Actualiza clears
                ' the form instead of going to product configuration.
                chkConfiguracionProducto.Visible = False
                Exit Sub
            Else
                chkConfiguracionProducto.Visible = True
            End If
        End If
    End Sub
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
    ''' <summary>
    ''' Saves the checkbox state for this user and page through EscribeIrURL.
    ''' </summary>
    Private Sub chkConfiguracionProducto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConfiguracionProducto.CheckedChanged
        Common_Class.EscribeIrURL(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkConfiguracionProducto.Checked)
    End Sub
#End Region

End Class
