''' <summary>
''' Page for adding, editing, viewing and deleting one company's configuration record; the
''' query-string value IDCompania chooses the mode, where "0" means a new record and any other value
''' loads that record. Page_Load checks permissions on every request. On the first request it fills
''' the drop-down lists and then, in edit mode, loads the record into them, because AsignaControles
''' can only select items that LlenaCombos has already added. On save, AsignaPropiedades copies the
''' form into a ConfiguracionCompania_Class object, and Actualiza calls either Agrega or Modifica on
''' it. Each data call reports failure through Err and ErrorStr, which are checked right after the
''' call.
''' </summary>
Public Class ConfiguracionCompania_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' In add mode this box is prefilled from the session and read back on save. In edit mode it is
    ''' made read-only, and the save takes the ID from the query string instead.
    ''' </summary>
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlAsignaExistencias As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlAsignaSustitutos As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTipoCubicacionEmbarque As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTipoCubicacionEmpaque As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEmpacaConjunto As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEmpacaCaja As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEmpacaPieza As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlValidaArmado As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlValidaCapacidadUbicacion As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlConsolidadoSurtido As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Saving is refused unless this holds a numeric value (see cmdAceptar_ServerClick).
    ''' </summary>
    Protected WithEvents txtIDEtiquetaProducto As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Display only: it is filled by lookup in AsignaControles and never read back on save.
    ''' </summary>
    Protected WithEvents txtNombreEtiqueta As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlMultipleEmpaque As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEmpacaFraccion As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEdicionTraspaso As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlVinculadoTMS As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTipoRotacion As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEmpaqueMultipleDoctoSalida As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlSolicitaEstacionOrigen As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlSolicitaTipoEmpaque As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlRellenaPS As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlProductoInterfaz As System.Web.UI.WebControls.DropDownList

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
    ''' The record to delete is taken from the query string, not from the text box. On error the
    ''' page stays and shows ErrorStr; on success it redirects away, which ends the request before
    ''' the final line runs.
    ''' </summary>
    Private Sub Elimina()
        Dim ConfiguracionCompania As New ConfiguracionCompania_Class

        ConfiguracionCompania.IDCompania = Request.QueryString.Get("IDCompania")
        ConfiguracionCompania.Elimina()

        If ConfiguracionCompania.Err Then
            Common_Class.DisplayError(Me, ConfiguracionCompania.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionCompania.aspx")
        End If

        ConfiguracionCompania = Nothing
    End Sub

    ''' <summary>
    ''' Resets every list to a fixed position (0 or 1) rather than to a value. Each index therefore
    ''' depends on the item order that LlenaCombos produced for that list, and the lists must be
    ''' filled before this runs.
    ''' </summary>
    Private Sub Inicializa()
        ddlTipoCubicacionEmbarque.SelectedIndex = 0
        ddlTipoCubicacionEmpaque.SelectedIndex = 0
        ddlAsignaExistencias.SelectedIndex = 0
        ddlAsignaSustitutos.SelectedIndex = 1
        ddlEmpacaConjunto.SelectedIndex = 1
        ddlEmpacaCaja.SelectedIndex = 1
        ddlEmpacaPieza.SelectedIndex = 1
        ddlValidaArmado.SelectedIndex = 1
        ddlValidaCapacidadUbicacion.SelectedIndex = 1
        ddlConsolidadoSurtido.SelectedIndex = 1
        ddlMultipleEmpaque.SelectedIndex = 0
        ddlEmpacaFraccion.SelectedIndex = 0
        ddlEdicionTraspaso.SelectedIndex = 1
        ddlVinculadoTMS.SelectedIndex = 1
        ddlTipoRotacion.SelectedIndex = 0
        ddlEmpaqueMultipleDoctoSalida.SelectedIndex = 1
        ddlSolicitaEstacionOrigen.SelectedIndex = 1
        ddlSolicitaTipoEmpaque.SelectedIndex = 1
        ddlRellenaPS.SelectedIndex = 1
        ddlProductoInterfaz.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Mirror of AsignaControles in the opposite direction. It does not set IDCompania, so the
    ''' caller must set it, and NombreCompania is never written back.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionCompania As ConfiguracionCompania_Class)
        ' The two cubicacion values are copied untrimmed, while the other list values below pass
        ' through Trim.
        _ConfiguracionCompania.IDTipoCubicacionEmbarque = ddlTipoCubicacionEmbarque.SelectedValue
        _ConfiguracionCompania.IDTipoCubicacionEmpaque = ddlTipoCubicacionEmpaque.SelectedValue
        _ConfiguracionCompania.AsignaExistencias = Trim(ddlAsignaExistencias.SelectedValue)
        _ConfiguracionCompania.AsignaSustitutos = Trim(ddlAsignaSustitutos.SelectedValue)
        _ConfiguracionCompania.EmpacaConjunto = Trim(ddlEmpacaConjunto.SelectedValue)
        _ConfiguracionCompania.EmpacaCaja = Trim(ddlEmpacaCaja.SelectedValue)
        _ConfiguracionCompania.EmpacaPieza = Trim(ddlEmpacaPieza.SelectedValue)
        _ConfiguracionCompania.ValidaArmado = Trim(ddlValidaArmado.SelectedValue)
        _ConfiguracionCompania.ValidaCapacidadUbicacion = Trim(ddlValidaCapacidadUbicacion.SelectedValue)
        _ConfiguracionCompania.ConsolidadoSurtido = Trim(ddlConsolidadoSurtido.SelectedValue)
        ' Already checked as numeric by cmdAceptar_ServerClick before Actualiza runs.
        _ConfiguracionCompania.IDEtiquetaProducto = Trim(txtIDEtiquetaProducto.Text)
        _ConfiguracionCompania.MultipleEmpaque = Trim(ddlMultipleEmpaque.SelectedValue)
        _ConfiguracionCompania.EmpacaFraccion = Trim(ddlEmpacaFraccion.SelectedValue)
        _ConfiguracionCompania.EdicionTraspaso = Trim(ddlEdicionTraspaso.SelectedValue)
        _ConfiguracionCompania.VinculadoTMS = Trim(ddlVinculadoTMS.SelectedValue)
        _ConfiguracionCompania.TipoRotacion = Trim(ddlTipoRotacion.SelectedValue)
        _ConfiguracionCompania.EmpaqueMultipleDoctoSalida = Trim(ddlEmpaqueMultipleDoctoSalida.SelectedValue)
        _ConfiguracionCompania.SolicitaEstacionOrigen = Trim(ddlSolicitaEstacionOrigen.SelectedValue)
        _ConfiguracionCompania.SolicitaTipoEmpaque = Trim(ddlSolicitaTipoEmpaque.SelectedValue)
        _ConfiguracionCompania.RellenaPS = Trim(ddlRellenaPS.SelectedValue)
        _ConfiguracionCompania.ProductoInterfaz = Trim(ddlProductoInterfaz.SelectedValue)
    End Sub

    Private Sub Actualiza()
        Dim ConfiguracionCompania As New ConfiguracionCompania_Class
        ' Form values are copied first; only the key and the choice between Agrega and Modifica
        ' depend on the mode.
        AsignaPropiedades(ConfiguracionCompania)

        ' If IDCompania is missing from the query string, Get returns Nothing. VB string
        ' comparison treats Nothing as an empty string, so a missing ID follows the edit path, the
        ' same as Page_Load.
        If Request.QueryString.Get("IDCompania") = "0" Then
            ConfiguracionCompania.IDCompania = txtIDCompania.Text
            ConfiguracionCompania.Agrega()
        Else
            ConfiguracionCompania.IDCompania = Request.QueryString.Get("IDCompania")
            ConfiguracionCompania.Modifica()
        End If
        ' Err is checked once, after either call, so the add and edit cases share the same error
        ' display.
        If ConfiguracionCompania.Err Then
            Common_Class.DisplayError(Me, ConfiguracionCompania.ErrorStr, False)
        Else
            If Request.QueryString.Get("IDCompania") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                ' This runs just before the redirect, which abandons the current page, so the
                ' reset lists are not sent back to the browser.
                Inicializa()
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionCompania.aspx")
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionCompania.aspx")
            End If
        End If
        ConfiguracionCompania = Nothing
    End Sub

    ''' <summary>
    ''' The stored values are turned back into list selections through BuscaEnCombo, whose result is
    ''' used directly as SelectedIndex. It needs the lists already filled by LlenaCombos, which
    ''' Page_Load calls first.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionCompania As ConfiguracionCompania_Class)
        txtIDCompania.Text = _ConfiguracionCompania.IDCompania
        txtNombreCompania.Text = _ConfiguracionCompania.NombreCompania
        ddlTipoCubicacionEmbarque.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoCubicacionEmbarque, _ConfiguracionCompania.IDTipoCubicacionEmbarque)
        ddlTipoCubicacionEmpaque.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoCubicacionEmpaque, _ConfiguracionCompania.IDTipoCubicacionEmpaque)
        ddlAsignaExistencias.SelectedIndex = Common_Class.BuscaEnCombo(ddlAsignaExistencias, _ConfiguracionCompania.AsignaExistencias)
        ddlAsignaSustitutos.SelectedIndex = Common_Class.BuscaEnCombo(ddlAsignaSustitutos, _ConfiguracionCompania.AsignaSustitutos)
        ddlEmpacaConjunto.SelectedIndex = Common_Class.BuscaEnCombo(ddlEmpacaConjunto, _ConfiguracionCompania.EmpacaConjunto)
        ddlEmpacaCaja.SelectedIndex = Common_Class.BuscaEnCombo(ddlEmpacaCaja, _ConfiguracionCompania.EmpacaCaja)
        ddlEmpacaPieza.SelectedIndex = Common_Class.BuscaEnCombo(ddlEmpacaPieza, _ConfiguracionCompania.EmpacaPieza)
        ddlValidaArmado.SelectedIndex = Common_Class.BuscaEnCombo(ddlValidaArmado, _ConfiguracionCompania.ValidaArmado)
        ddlValidaCapacidadUbicacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlValidaCapacidadUbicacion, _ConfiguracionCompania.ValidaCapacidadUbicacion)
        ddlConsolidadoSurtido.SelectedIndex = Common_Class.BuscaEnCombo(ddlConsolidadoSurtido, _ConfiguracionCompania.ConsolidadoSurtido)
        txtIDEtiquetaProducto.Text = _ConfiguracionCompania.IDEtiquetaProducto.ToString
        txtNombreEtiqueta.Text = Etiqueta_Class.readIndex(txtIDEtiquetaProducto.Text)
        ddlMultipleEmpaque.SelectedIndex = Common_Class.BuscaEnCombo(ddlMultipleEmpaque, _ConfiguracionCompania.MultipleEmpaque)
        ddlEmpacaFraccion.SelectedIndex = Common_Class.BuscaEnCombo(ddlEmpacaFraccion, _ConfiguracionCompania.EmpacaFraccion)
        ddlEdicionTraspaso.SelectedIndex = Common_Class.BuscaEnCombo(ddlEdicionTraspaso, _ConfiguracionCompania.EdicionTraspaso)
        ddlVinculadoTMS.SelectedIndex = Common_Class.BuscaEnCombo(ddlVinculadoTMS, _ConfiguracionCompania.VinculadoTMS)
        ddlTipoRotacion.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoRotacion, _ConfiguracionCompania.TipoRotacion)
        ddlEmpaqueMultipleDoctoSalida.SelectedIndex = Common_Class.BuscaEnCombo(ddlEmpaqueMultipleDoctoSalida, _ConfiguracionCompania.EmpaqueMultipleDoctoSalida)
        ddlSolicitaEstacionOrigen.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaEstacionOrigen, _ConfiguracionCompania.SolicitaEstacionOrigen)
        ddlSolicitaTipoEmpaque.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaTipoEmpaque, _ConfiguracionCompania.SolicitaTipoEmpaque)
        ddlRellenaPS.SelectedIndex = Common_Class.BuscaEnCombo(ddlRellenaPS, _ConfiguracionCompania.RellenaPS)
        ddlProductoInterfaz.SelectedIndex = Common_Class.BuscaEnCombo(ddlProductoInterfaz, _ConfiguracionCompania.ProductoInterfaz)
    End Sub

    ''' <summary>
    ''' Loads the record named in the query string. If SeleccionaProceso fails, only the error is
    ''' shown, and the controls keep whatever LlenaCombos left in them.
    ''' </summary>
    Private Sub refreshCampos()
        Dim ConfiguracionCompania As New ConfiguracionCompania_Class

        ConfiguracionCompania.IDCompania = Request.QueryString.Get("IDCompania")
        ConfiguracionCompania.SeleccionaProceso()

        If ConfiguracionCompania.Err Then
            Common_Class.DisplayError(Me, ConfiguracionCompania.ErrorStr, False)
        Else
            AsignaControles(ConfiguracionCompania)
        End If

        ConfiguracionCompania = Nothing
    End Sub

    ''' <summary>
    ''' The same EntidadC_Class instance fills both cubicacion lists, one after the other. If the
    ''' first load sets Err, the second load and all the remaining lists are skipped. The same
    ''' happens if the second load fails, so the yes/no lists stay empty.
    ''' </summary>
    Private Sub LlenaCombos()
        Dim TipoCubi As EntidadC_Class
        TipoCubi = New EntidadC_Class(EntidadC_Class.Entidad.TipoCubicacion)
        TipoCubi.CargaComboDB(ddlTipoCubicacionEmbarque)
        If TipoCubi.Err Then
            Common_Class.DisplayError(Me, TipoCubi.ErrorStr, False)
        Else
            TipoCubi.CargaComboDB(ddlTipoCubicacionEmpaque)
            If TipoCubi.Err Then
                Common_Class.DisplayError(Me, TipoCubi.ErrorStr, False)
            Else
                ' Each list gets its own second argument here; Inicializa's fixed indices assume
                ' the item order these calls produce.
                Common_Class.LlenacomboSN(ddlAsignaExistencias, "SI")
                Common_Class.LlenacomboSN(ddlAsignaSustitutos, "NO")
                Common_Class.LlenacomboSN(ddlEmpacaConjunto, "NO")
                Common_Class.LlenacomboSN(ddlEmpacaCaja, "NO")
                Common_Class.LlenacomboSN(ddlEmpacaPieza, "NO")
                Common_Class.LlenacomboSN(ddlValidaArmado, "NO")
                Common_Class.LlenacomboSN(ddlValidaCapacidadUbicacion, "NO")
                Common_Class.LlenacomboSN(ddlConsolidadoSurtido, "NO")
                Common_Class.LlenacomboSN(ddlMultipleEmpaque, "SI")
                Common_Class.LlenacomboSN(ddlEmpacaFraccion, "SI")
                Common_Class.LlenacomboSNOb(ddlEdicionTraspaso, "NO")
                Common_Class.LlenacomboSN(ddlVinculadoTMS, "NO")
                ' ddlEdicionTraspaso above and this list use different fill helpers from the rest,
                ' so their item order can differ from the yes/no lists.
                Common_Class.LlenacomboTipoRotacion(ddlTipoRotacion)
                Common_Class.LlenacomboSN(ddlEmpaqueMultipleDoctoSalida, "NO")
                Common_Class.LlenacomboSN(ddlSolicitaEstacionOrigen, "NO")
                Common_Class.LlenacomboSN(ddlSolicitaTipoEmpaque, "NO")
                Common_Class.LlenacomboSN(ddlRellenaPS, "NO")
                Common_Class.LlenacomboSN(ddlProductoInterfaz, "NO")
            End If
        End If
        TipoCubi = Nothing
    End Sub

    ''' <summary>
    ''' Read-only view: both action buttons are hidden and every editable input is disabled.
    ''' txtIDCompania is left alone because InhabilitaModifica has already made it read-only.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        ' This runs after ValidaPermisos has set Visible from the permission checks, so in detail
        ' view these buttons stay hidden whatever the user's permissions are.
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        ddlTipoCubicacionEmbarque.Enabled = False
        ddlTipoCubicacionEmpaque.Enabled = False
        ddlAsignaExistencias.Enabled = False
        ddlAsignaSustitutos.Enabled = False
        ddlEmpacaConjunto.Enabled = False
        ddlEmpacaCaja.Enabled = False
        ddlEmpacaPieza.Enabled = False
        ddlValidaArmado.Enabled = False
        ddlValidaCapacidadUbicacion.Enabled = False
        ddlConsolidadoSurtido.Enabled = False
        txtIDEtiquetaProducto.Enabled = False
        ddlMultipleEmpaque.Enabled = False
        ddlEmpacaFraccion.Enabled = False
        ddlEdicionTraspaso.Enabled = False
        ddlVinculadoTMS.Enabled = False
        ddlTipoRotacion.Enabled = False
        ddlEmpaqueMultipleDoctoSalida.Enabled = False
        ddlSolicitaEstacionOrigen.Enabled = False
        ddlSolicitaTipoEmpaque.Enabled = False
        ddlRellenaPS.Enabled = False
        ddlProductoInterfaz.Enabled = False
    End Sub

    ''' <summary>
    ''' Only called in edit mode. The ID becomes read-only because the save then takes the key from
    ''' the query string.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDCompania.ReadOnly = True
        ' Only the exact value "SI" switches to detail view; any other value, or none, leaves the
        ' form editable.
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so a user who loses access is redirected even in
    ''' the middle of an edit.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Permiso As New Seguridad_Class

        If Page.IsPostBack Then
            ' The cookie is removed only on postbacks, before Valida is called.
            Permiso.EliminaCookie(Page)
        End If
        ' The base check uses three fixed arguments. Each button check below repeats them and adds
        ' a fourth argument, which differs between edit mode, add mode and delete.
        If Not Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 57) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The same "0" test as Page_Load and Actualiza decides which permission controls the
            ' Accept button.
            If Request.QueryString.Get("IDCompania") <> "0" Then
                cmdAceptar.Visible = Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 57, 4)
            Else
                cmdAceptar.Visible = Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 57, 2)
            End If
            ' Delete visibility is set in both modes, including add mode.
            cmdBorrar.Visible = Permiso.Valida(User.Identity.Name, Session("Rol"), 1, 5, 57, 3)
        End If
        Permiso = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()
        ' Lists and values are built only on the first request; on postbacks ViewState keeps them,
        ' so the user's choices are not overwritten before the click handlers read them.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombos()
            ' Order matters here: lists are filled first, then the ID is locked and buttons are
            ' adjusted, then the record is loaded into the filled lists.
            If Request.QueryString.Get("IDCompania") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' A new record defaults to the company held in the session; the user can still
                ' edit the ID because it is not locked in add mode.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' IsNumeric returns False for an empty string, so a blank label ID is rejected instead of
        ' being passed to Actualiza.
        If IsNumeric(txtIDEtiquetaProducto.Text) Then
            Actualiza()
        Else
            Common_Class.DisplayError(Me, "El campo IDEtiquetaProducto debe ser numerico.", False)
        End If
    End Sub

    ''' <summary>
    ''' No confirmation or mode check is done here; Elimina uses the query-string ID, so in add mode
    ''' it is called with "0".
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
