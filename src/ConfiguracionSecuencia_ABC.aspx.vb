' Adds, edits and deletes one sequence configuration record, keyed by warehouse, company and
' sequence type taken from the query string. When all three keys are "0" the page works in add
' mode; otherwise it works with the existing record. Page_Load checks permissions, fills the
' drop-downs, and then either loads the record into the controls or fills the company from
' session. The accept button runs Actualiza, which copies the controls into a
' ConfiguracionSecuencia_Class and calls Agrega or Modifica. The delete button runs Elimina, and
' every data call reports failure through Err and ErrorStr.
Partial Public Class ConfiguracionSecuencia_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

#Region "metodos privados"

    ''' <summary>
    ''' Deletes the record named by the three query-string keys, not by the control values. It goes
    ''' back to the catalog list only when Err is not set, so on failure the user stays here with
    ''' the error shown.
    ''' </summary>
    Private Overloads Sub Elimina()

        Dim _ConfiguracionSecuencia As New LORSANIX.ConfiguracionSecuencia_Class

        _ConfiguracionSecuencia.IDBodega = Page.Request.QueryString.Get("IDBodega")
        _ConfiguracionSecuencia.IDCompania = Page.Request.QueryString.Get("IDCompania")
        _ConfiguracionSecuencia.IDTipoSecuencia = Page.Request.QueryString.Get("IDTipoSecuencia")

        _ConfiguracionSecuencia.Elimina()
        If _ConfiguracionSecuencia.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionSecuencia.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionSecuencia.aspx")
        End If

        _ConfiguracionSecuencia = Nothing
    End Sub

    ''' <summary>
    ''' Resets the form after a successful add so another record can be entered. txtIDCompania and
    ''' txtNombreCompania are left alone, so the company loaded from session carries over to the
    ''' next entry.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing

        ddlTipoSecuencia.SelectedIndex = 0
        ddlAnio.SelectedIndex = 0
        ddlMes.SelectedIndex = 0
        ddlDia.SelectedIndex = 0

        ' The two mnemonic lists reset to index 1 while the date-part lists reset to index 0,
        ' which matches what each list defaults to after this reset.
        ddlNmonicoBodega.SelectedIndex = 1
        ddlNmonicoCompania.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Copies only the non-key fields, trimmed, from the drop-downs; the keys are set by the caller
    ''' because their source depends on the mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionSecuencia As LORSANIX.ConfiguracionSecuencia_Class)

        _ConfiguracionSecuencia.Anio = Trim(ddlAnio.SelectedValue)
        _ConfiguracionSecuencia.Mes = Trim(ddlMes.SelectedValue)
        _ConfiguracionSecuencia.Dia = Trim(ddlDia.SelectedValue)
        _ConfiguracionSecuencia.NmonicoBodega = Trim(ddlNmonicoBodega.SelectedValue)
        _ConfiguracionSecuencia.NmonicoCompania = Trim(ddlNmonicoCompania.SelectedValue)

    End Sub

    Private Sub Actualiza()

        Dim _ConfiguracionSecuencia As New LORSANIX.ConfiguracionSecuencia_Class

        ' Runs before the mode branch so Agrega and Modifica both receive the same date and
        ' mnemonic values.
        AsignaPropiedades(_ConfiguracionSecuencia)

        ' This is the same all-three-"0" test used by ValidaPermisos. For example, IDBodega=0,
        ' IDCompania=0, IDTipoSecuencia=0 adds a record, while 5, 2, 1 modifies that record.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And _
        Page.Request.QueryString.Get("IDTipoSecuencia") = "0" Then
            ' In add mode the keys come from the form: the warehouse textbox, the company filled
            ' from Session("Cia") on first load, and the selected sequence type.
            _ConfiguracionSecuencia.IDBodega = txtIDBodega.Text
            _ConfiguracionSecuencia.IDCompania = txtIDCompania.Text
            _ConfiguracionSecuencia.IDTipoSecuencia = ddlTipoSecuencia.SelectedValue
            _ConfiguracionSecuencia.Agrega()
        Else
            ' In edit mode the keys come from the query string, because InhabilitaModifica locked
            ' the warehouse and type controls.
            _ConfiguracionSecuencia.IDBodega = Page.Request.QueryString.Get("IDBodega")
            _ConfiguracionSecuencia.IDCompania = Page.Request.QueryString.Get("IDCompania")
            _ConfiguracionSecuencia.IDTipoSecuencia = Page.Request.QueryString.Get("IDTipoSecuencia")
            _ConfiguracionSecuencia.Modifica()
        End If

        If _ConfiguracionSecuencia.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionSecuencia.ErrorStr, False)
        ElseIf Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And _
        Page.Request.QueryString.Get("IDTipoSecuencia") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            Inicializa()
        Else
            Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionSecuencia.aspx")
        End If

        _ConfiguracionSecuencia = Nothing

    End Sub

    ''' <summary>
    ''' Copies a loaded record into the controls. Each drop-down gets the index that
    ''' Common_Class.BuscaEnCombo returns for the stored value.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionSecuencia As LORSANIX.ConfiguracionSecuencia_Class)

        txtIDBodega.Text = _ConfiguracionSecuencia.IDBodega
        txtNombreBodega.Text = _ConfiguracionSecuencia.NombreBodega
        txtIDCompania.Text = _ConfiguracionSecuencia.IDCompania
        txtNombreCompania.Text = _ConfiguracionSecuencia.NombreCompania

        ddlTipoSecuencia.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoSecuencia, _ConfiguracionSecuencia.IDTipoSecuencia)
        ddlAnio.SelectedIndex = Common_Class.BuscaEnCombo(ddlAnio, _ConfiguracionSecuencia.Anio)
        ddlMes.SelectedIndex = Common_Class.BuscaEnCombo(ddlMes, _ConfiguracionSecuencia.Mes)
        ddlDia.SelectedIndex = Common_Class.BuscaEnCombo(ddlDia, _ConfiguracionSecuencia.Dia)

        ddlNmonicoBodega.SelectedIndex = Common_Class.BuscaEnCombo(ddlNmonicoBodega, _ConfiguracionSecuencia.NmonicoBodega)
        ddlNmonicoCompania.SelectedIndex = Common_Class.BuscaEnCombo(ddlNmonicoCompania, _ConfiguracionSecuencia.NmonicoCompania)

    End Sub


    ''' <summary>
    ''' Loads the record for the query-string keys through SeleccionaProceso. The controls are
    ''' filled only when no error is reported.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _ConfiguracionSecuencia As New LORSANIX.ConfiguracionSecuencia_Class

        _ConfiguracionSecuencia.IDBodega = Page.Request.QueryString.Get("IDBodega")
        _ConfiguracionSecuencia.IDCompania = Page.Request.QueryString.Get("IDCompania")
        _ConfiguracionSecuencia.IDTipoSecuencia = Page.Request.QueryString.Get("IDTipoSecuencia")

        _ConfiguracionSecuencia.SeleccionaProceso()
        If _ConfiguracionSecuencia.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionSecuencia.ErrorStr, False)
        Else

            AsignaControles(_ConfiguracionSecuencia)
        End If

        _ConfiguracionSecuencia = Nothing
    End Sub

    ''' <summary>
    ''' Fills the sequence-type list from the database through EntidadC_Class. A load error is
    ''' shown, but page setup continues.
    ''' </summary>
    Private Sub LlenaCombo()
        Dim _EntidadC As New LORSANIX.EntidadC_Class(EntidadC_Class.Entidad.TipoSecuencia)
        _EntidadC.CargaComboDB(ddlTipoSecuencia)

        If _EntidadC.Err Then
            Common_Class.DisplayError(Me, _EntidadC.ErrorStr, False)

        End If

        _EntidadC = Nothing
    End Sub

    ''' <summary>
    ''' Must run before refreshCampos or Inicializa, because those select items by index or by value
    ''' in these lists.
    ''' </summary>
    Private Sub LlenaCombos()

        Common_Class.LlenacomboSN(ddlAnio, "SI")
        Common_Class.LlenacomboSN(ddlMes, "SI")
        Common_Class.LlenacomboSN(ddlDia, "SI")
        Common_Class.LlenacomboSN(ddlNmonicoBodega, "NO")
        Common_Class.LlenacomboSN(ddlNmonicoCompania, "NO")

        LlenaCombo()
    End Sub

    ''' <summary>
    ''' In edit mode this locks the key fields: warehouse not editable, its lookup button hidden,
    ''' and the type list disabled. Delete is enabled because a record now exists.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        ddlTipoSecuencia.Enabled = False

    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks and before the button handlers, so access rules
    ''' are enforced again on each request.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim oSeguridad As New Seguridad_Class

        'Evitar que se puedan ver paginas protegidas despues de desloguearse
        If Me.Page.IsPostBack Then
            oSeguridad.EliminaCookie(Me.Page)
        End If

        ' The call without a Validacion argument controls access to the page itself. A failure
        ' redirects away before any other setup runs.
        If Not oSeguridad.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.Empresa.LORSANIX, _
                                                Seguridad_Class.Modulo.Catalogos, Seguridad_Class.Catalogos.ConfiguracionSecuencia) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else

            ' The accept button is shown only when the user holds the Agrega right in add mode or
            ' the Modifica right in edit mode.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And _
            Page.Request.QueryString.Get("IDTipoSecuencia") = "0" Then
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, _
                                                Session("Rol"), Seguridad_Class.Empresa.LORSANIX, _
                                                Seguridad_Class.Modulo.Catalogos, Seguridad_Class.Catalogos.ConfiguracionSecuencia, _
                                                Seguridad_Class.Validacion.Agrega)
            Else
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, _
                                            Session("Rol"), Seguridad_Class.Empresa.LORSANIX, _
                                            Seguridad_Class.Modulo.Catalogos, Seguridad_Class.Catalogos.ConfiguracionSecuencia, _
                                            Seguridad_Class.Validacion.Modifica)
            End If

            ' Delete visibility depends only on the Elimina right, whatever the mode.
            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, _
                                Session("Rol"), Seguridad_Class.Empresa.LORSANIX, _
                                Seguridad_Class.Modulo.Catalogos, Seguridad_Class.Catalogos.ConfiguracionSecuencia, _
                                Seguridad_Class.Validacion.Elimina)
        End If

        oSeguridad = Nothing
    End Sub
#End Region

#Region "metodos protegidos"


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '************************************
        'Se v alida que el usuario tenga acceso a la página
        '************************************
        ValidaPermisos()
        ' The drop-downs and the loaded values are set only on the first request, so the user's
        ' changes survive postbacks.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            '************************************
            'Se llenan los combos de la página
            '************************************
            LlenaCombos()

            '************************************
            'Si es modificacion se infocan 
            'los objetos de la página, de lo 
            'contrario se inicializan
            '************************************
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And _
            Page.Request.QueryString.Get("IDTipoSecuencia") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
                ' Leaving here skips the session company defaults, because refreshCampos has
                ' already filled the company fields from the record.
                Exit Sub
            Else
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
            End If
        End If
    End Sub

    ''' <summary>
    ''' ASP.NET raises this after Page_Load, so permissions have been checked and the controls hold
    ''' the posted values.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
#End Region
End Class
