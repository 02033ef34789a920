' Maintains one row of output-document field configuration, keyed by warehouse, company, output
' type, entity and field, through ConfiguracionDocumentoSalida_Class. That class runs the select,
' insert, update and delete, and reports failures through Err and ErrorStr. The query string picks
' the mode: when all five keys are "0" the form adds a new row from its own controls; otherwise it
' loads the named row, locks its keys and updates or deletes it. The chosen field decides how
' txtCadena is shown, and txtCadena and txtValorDefault are kept in step in both directions.
' Permissions are checked on every request before anything else runs.
Imports System
Imports System.Data.SqlClient
Imports System.Web.UI

Public Class ConfiguracionDoctoSalida_ABC
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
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

#Region "SUBRUTINAS PRIVADAS DE LA PAGINA"
    ''' <summary>
    ''' Deletes the row named by the query string, not by the form controls, so it reaches a stored
    ''' row only when the page was opened in edit mode. On success it shows a message and returns to
    ''' the list page; on failure it stays and shows ErrorStr.
    ''' </summary>
    Private Sub Elimina()
        Dim ConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        'ASIGNA CONTROLES A PROPIEDADES
        ConfiguracionDocumentoSalida.IDBodega = Page.Request.QueryString.Get("IDBodega")
        ConfiguracionDocumentoSalida.IDCompania = Page.Request.QueryString.Get("IDCompania")
        ConfiguracionDocumentoSalida.IDTipoSalida = Page.Request.QueryString.Get("IDTipoSalida")
        ConfiguracionDocumentoSalida.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
        ConfiguracionDocumentoSalida.Campo = Trim(Page.Request.QueryString.Get("Campo"))
        'ENVIA DELETE
        ConfiguracionDocumentoSalida.Elimina()
        'VERIFICA SI HUBO ERROR EN BASE DE DATOS
        If ConfiguracionDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, ConfiguracionDocumentoSalida.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionDoctoSalida.aspx")
        End If
        ConfiguracionDocumentoSalida = Nothing
    End Sub
    ''' <summary>
    ''' Clears the form after a successful insert so another row can be entered. The company fields
    ''' are not cleared, so the session company set on the first load stays. ddlObligatorio goes to
    ''' index 1 while the other dropdowns go to index 0.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDTipoSalida.Text = Nothing
        txtNombreTipoSalida.Text = Nothing
        ddlEntidad.SelectedIndex = 0
        ddlCampo.SelectedIndex = 0
        ddlVisible.SelectedIndex = 0
        ddlEditable.SelectedIndex = 0
        ddlModificable.SelectedIndex = 0
        txtValorDefault.Text = Nothing
        txtCadena.Text = Nothing
        ddlObligatorio.SelectedIndex = 1
        ' Reloads the field list for the entity now at index 0, which also resets the txtCadena
        ' layout for the first field in that list.
        LlenaComboCampos()
    End Sub
    ''' <summary>
    ''' Copies the text the user sees in txtCadena into txtValorDefault, which is the value that
    ''' gets saved. Only the eighteen field names listed make the copy; for any other selected field
    ''' txtValorDefault keeps what it already holds. The same list appears in
    ''' IniciaCampoValorDefault and CampoValorDefault, so a new field must be added to all three.
    ''' </summary>
    Private Sub ValorCampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDOrigen"
                txtValorDefault.Text = txtCadena.Text
            Case "IDProducto"
                txtValorDefault.Text = txtCadena.Text
            Case "IDPrioridad"
                txtValorDefault.Text = txtCadena.Text
            Case "DocumentoReferencia"
                txtValorDefault.Text = txtCadena.Text
            Case "DocumentoAlternativo"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaDocumento"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaInicio"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaFin"
                txtValorDefault.Text = txtCadena.Text
            Case "Cantidad"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaCaducidad"
                txtValorDefault.Text = txtCadena.Text
            Case "IDTipoContenedor"
                txtValorDefault.Text = txtCadena.Text
            Case "Lote"
                txtValorDefault.Text = txtCadena.Text
            Case "IDTipoLote"
                txtValorDefault.Text = txtCadena.Text
            Case "Armado"
                txtValorDefault.Text = txtCadena.Text
            Case "IDMotivoCancelacion"
                txtValorDefault.Text = txtCadena.Text
            Case "Observacion"
                txtValorDefault.Text = txtCadena.Text
            Case "Nota1"
                txtValorDefault.Text = txtCadena.Text
            Case "Nota2"
                txtValorDefault.Text = txtCadena.Text
        End Select
    End Sub
    ''' <summary>
    ''' Copies the non-key settings into the record; the keys are set separately by Actualiza
    ''' because they come from different places in add and edit mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)
        'PROPIEDADES GENERALES
        _ConfiguracionDocumentoSalida.Visible = Trim(ddlVisible.SelectedValue)
        _ConfiguracionDocumentoSalida.Editable = Trim(ddlEditable.SelectedValue)
        _ConfiguracionDocumentoSalida.Modificable = Trim(ddlModificable.SelectedValue)
        ' Must run before ValorDefault is read on the next line, otherwise a value typed into
        ' txtCadena would not reach the record.
        ValorCampoValorDefault()
        _ConfiguracionDocumentoSalida.ValorDefault = Trim(txtValorDefault.Text)
        _ConfiguracionDocumentoSalida.Obligatorio = Trim(ddlObligatorio.SelectedValue)
    End Sub
    ''' <summary>
    ''' Inserts or updates depending on the query string, then checks Err once for whichever call
    ''' ran.
    ''' </summary>
    Private Sub Actualiza()
        Dim ConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        'ASIGNA CONTROLES A PROPIEDADES
        AsignaPropiedades(ConfiguracionDocumentoSalida)
        ' All five keys equal to "0" means add mode, so the keys are read from the form. Any other
        ' combination, even one with only a single key different from "0", is sent as an update of
        ' the row named by the query string.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDTipoSalida") = "0" And Page.Request.QueryString.Get("Entidad") = "0" And Page.Request.QueryString.Get("Campo") = "0" Then
            ConfiguracionDocumentoSalida.IDBodega = txtIDBodega.Text
            ConfiguracionDocumentoSalida.IDCompania = txtIDCompania.Text
            ConfiguracionDocumentoSalida.IDTipoSalida = txtIDTipoSalida.Text
            ConfiguracionDocumentoSalida.Entidad = Trim(ddlEntidad.SelectedValue)
            ConfiguracionDocumentoSalida.Campo = Trim(ddlCampo.SelectedValue)
            'ENVIA INSERT
            ConfiguracionDocumentoSalida.Agrega()
        Else
            ' In edit mode InhabilitaModifica has locked the key controls, so the query string is
            ' the source of the keys.
            ConfiguracionDocumentoSalida.IDBodega = Page.Request.QueryString.Get("IDBodega")
            ConfiguracionDocumentoSalida.IDCompania = Page.Request.QueryString.Get("IDCompania")
            ConfiguracionDocumentoSalida.IDTipoSalida = Page.Request.QueryString.Get("IDTipoSalida")
            ConfiguracionDocumentoSalida.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
            ConfiguracionDocumentoSalida.Campo = Trim(Page.Request.QueryString.Get("Campo"))
            'ENVIA UPDATE
            ConfiguracionDocumentoSalida.Modifica()
        End If
        'VERIFICA SI HUBO ERROR EN BASE DE DATOS
        If ConfiguracionDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, ConfiguracionDocumentoSalida.ErrorStr, False)
        Else
            ' Same add-mode test as above. After an insert the form is cleared and the page stays
            ' open for the next entry; after an update it returns to the list page.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDTipoSalida") = "0" And Page.Request.QueryString.Get("Entidad") = "0" And Page.Request.QueryString.Get("Campo") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionDoctoSalida.aspx")
            End If
        End If
        ConfiguracionDocumentoSalida = Nothing
    End Sub
    ''' <summary>
    ''' Configures the default-value input: the visibility of ddlSINO, txtCadena and cmdIndice,
    ''' whether txtCadena accepts typing, its MaxLength, its width in pixels and single- or
    ''' multi-line mode. Every call in this page passes True for txtCadena visibility and False for
    ''' both ddlSINO and multi-line.
    ''' </summary>
    Private Sub ValorDefault(ByVal bddlSINO As Boolean, ByVal btxtCadena As Boolean, ByVal btxtCadenaEditable As Boolean, ByVal bcmdIndice As Boolean, ByVal TamanoMax As Integer, ByVal Ancho As Integer, ByVal bMultilinea As Boolean)
        ddlSINO.Visible = bddlSINO
        cmdIndice.Visible = bcmdIndice
        txtCadena.Visible = btxtCadena
        If btxtCadenaEditable Then
            Common_Class.Editable(txtCadena)
        Else
            Common_Class.NoEditable(txtCadena)
        End If
        txtCadena.MaxLength = TamanoMax
        txtCadena.Width = System.Web.UI.WebControls.Unit.Pixel(Ancho)
        If bMultilinea Then
            txtCadena.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
        Else
            txtCadena.TextMode = System.Web.UI.WebControls.TextBoxMode.SingleLine
        End If
    End Sub
    ''' <summary>
    ''' Reverse of ValorCampoValorDefault: shows the stored default in txtCadena, trimmed, for the
    ''' same eighteen field names. Other fields leave txtCadena unchanged.
    ''' </summary>
    Private Sub IniciaCampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDOrigen"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "IDProducto"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "IDPrioridad"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "DocumentoReferencia"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "DocumentoAlternativo"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaDocumento"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaInicio"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaFin"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Cantidad"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaCaducidad"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "IDTipoContenedor"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Lote"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "IDTipoLote"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Armado"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "IDMotivoCancelacion"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Observacion"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Nota1"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Nota2"
                txtCadena.Text = txtValorDefault.Text.Trim
        End Select
    End Sub
    ''' <summary>
    ''' Picks the input layout for the selected field. DocumentoReferencia, DocumentoAlternativo,
    ''' Cantidad, Lote, Observacion, Nota1 and Nota2 get an editable txtCadena with cmdIndice
    ''' hidden; the rest get a read-only txtCadena with cmdIndice shown. For example, IDOrigen gives
    ''' a 15-character, 200-pixel read-only box, while Observacion gives a 200-character, 400-pixel
    ''' editable box. A field outside the list keeps the previous layout.
    ''' </summary>
    Private Sub CampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDOrigen"
                ValorDefault(False, True, False, True, 15, 200, False)
            Case "IDProducto"
                ValorDefault(False, True, False, True, 40, 400, False)
            Case "IDPrioridad"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "DocumentoReferencia"
                ValorDefault(False, True, True, False, 25, 200, False)
            Case "DocumentoAlternativo"
                ValorDefault(False, True, True, False, 25, 200, False)
            Case "FechaDocumento"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "FechaInicio"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "FechaFin"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "Cantidad"
                ValorDefault(False, True, True, False, 10, 100, False)
            Case "FechaCaducidad"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "IDTipoContenedor"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "Lote"
                ValorDefault(False, True, True, False, 25, 200, False)
            Case "IDTipoLote"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "Armado"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "IDMotivoCancelacion"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "Observacion"
                ValorDefault(False, True, True, False, 200, 400, False)
            Case "Nota1"
                ValorDefault(False, True, True, False, 100, 400, False)
            Case "Nota2"
                ValorDefault(False, True, True, False, 100, 400, False)
        End Select
    End Sub
    ''' <summary>
    ''' Loads a fetched record into the form, and the order matters. ddlCampo must be selected
    ''' before CampoValorDefault runs, so the layout matches the stored field. txtValorDefault must
    ''' be filled before IniciaCampoValorDefault copies it into txtCadena.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)
        txtIDBodega.Text = _ConfiguracionDocumentoSalida.IDBodega
        txtNombreBodega.Text = _ConfiguracionDocumentoSalida.NombreBodega
        txtIDCompania.Text = _ConfiguracionDocumentoSalida.IDCompania
        txtNombreCompania.Text = _ConfiguracionDocumentoSalida.NombreCompania
        txtIDTipoSalida.Text = _ConfiguracionDocumentoSalida.IDTipoSalida
        txtNombreTipoSalida.Text = _ConfiguracionDocumentoSalida.NombreTipoSalida
        ddlEntidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlEntidad, _ConfiguracionDocumentoSalida.Entidad)
        ddlCampo.SelectedIndex = Common_Class.BuscaEnCombo(ddlCampo, _ConfiguracionDocumentoSalida.Campo)
        CampoValorDefault()
        ddlVisible.SelectedIndex = Common_Class.BuscaEnCombo(ddlVisible, _ConfiguracionDocumentoSalida.Visible)
        ddlEditable.SelectedIndex = Common_Class.BuscaEnCombo(ddlEditable, _ConfiguracionDocumentoSalida.Editable)
        ddlModificable.SelectedIndex = Common_Class.BuscaEnCombo(ddlModificable, _ConfiguracionDocumentoSalida.Modificable)
        txtValorDefault.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
        ' A stored default of the text "NULL" is shown as empty. A stored "NULL" therefore leaves
        ' both txtValorDefault and txtCadena blank, and saving without typing then sends an empty
        ' ValorDefault.
        If txtValorDefault.Text = "NULL" Then
            txtValorDefault.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
        End If
        IniciaCampoValorDefault()
        ddlObligatorio.SelectedIndex = Common_Class.BuscaEnCombo(ddlObligatorio, _ConfiguracionDocumentoSalida.Obligatorio)
    End Sub
    ''' <summary>
    ''' Reads the row named by the query string through SeleccionaProceso and fills the form only
    ''' when no database error was reported.
    ''' </summary>
    Private Sub refreshCampos()
        Dim ConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        'ASIGNA CONTROLES A PROPIEDADES
        ConfiguracionDocumentoSalida.IDBodega = Page.Request.QueryString.Get("IDBodega")
        ConfiguracionDocumentoSalida.IDCompania = Page.Request.QueryString.Get("IDCompania")
        ConfiguracionDocumentoSalida.IDTipoSalida = Page.Request.QueryString.Get("IDTipoSalida")
        ConfiguracionDocumentoSalida.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
        ConfiguracionDocumentoSalida.Campo = Trim(Page.Request.QueryString.Get("Campo"))
        'SELECCIONA PROCESO
        ConfiguracionDocumentoSalida.SeleccionaProceso()
        'VERIFICA SI HUBO ERROR EN BASE DE DATOS
        If ConfiguracionDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, ConfiguracionDocumentoSalida.ErrorStr, False)
        Else
            AsignaControles(ConfiguracionDocumentoSalida)
        End If
        ConfiguracionDocumentoSalida = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds ddlCampo from the entity currently selected in ddlEntidad. The list is cleared
    ''' first so fields of the previous entity do not remain. On success the txtCadena layout is
    ''' reset for whichever field is now selected.
    ''' </summary>
    Private Sub LlenaComboCampos()
        Dim ConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        ddlCampo.Items.Clear()
        ConfiguracionDocumentoSalida.ComboCampo(ddlEntidad, ddlCampo)
        If ConfiguracionDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, ConfiguracionDocumentoSalida.ErrorStr, False)
        Else
            CampoValorDefault()
        End If
        ConfiguracionDocumentoSalida = Nothing
    End Sub
    ''' <summary>
    ''' Called only on the first request. ddlEntidad is filled and set to the query-string entity
    ''' before ComboCampo runs. In edit mode the field list therefore belongs to the stored entity,
    ''' and AsignaControles can find the stored field in it.
    ''' </summary>
    Private Sub LlenaCombos()
        Dim ConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        ConfiguracionDocumentoSalida.ComboEntidad(ddlEntidad)
        ddlEntidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlEntidad, Trim(Page.Request.QueryString.Get("Entidad")))
        ConfiguracionDocumentoSalida.ComboCampo(ddlEntidad, ddlCampo)
        If ConfiguracionDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, ConfiguracionDocumentoSalida.ErrorStr, False)
        Else
            ' The yes/no dropdowns are filled only when loading the field list raised no error;
            ' ddlObligatorio is the one given "NO" rather than "SI".
            Common_Class.LlenacomboSN(ddlVisible, "SI")
            Common_Class.LlenacomboSN(ddlEditable, "SI")
            Common_Class.LlenacomboSN(ddlModificable, "SI")
            Common_Class.LlenacomboSN(ddlObligatorio, "NO")
            Common_Class.LlenacomboSN(ddlSINO, "SI")
        End If
        ConfiguracionDocumentoSalida = Nothing
    End Sub
    ''' <summary>
    ''' In edit mode the key fields and their lookup buttons are locked so the row's identity cannot
    ''' change, and cmdBorrar is enabled. Whether cmdBorrar is shown is still decided by
    ''' ValidaPermisos.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDTipoSalida)
        cmdTipoSalida.Visible = False
        ddlEntidad.Enabled = False
        ddlCampo.Enabled = False
    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included, before Page_Load does anything else.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        'VERIFICA SI EXISTE COOKIE O SI ESTA LIGADO (RECARGA) A OTRA PAGINA
        If Page.IsPostBack Then
            'SI ES RECARGA O EXISTE COOKIE BORRA COOKIE
            Seguridad.EliminaCookie(Page)
        End If
        'VALIDA SI TIENE ACCESO A LA PAGINA
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 52) Then
            ' Without access the user is sent away, and the rest of the page does not run for that
            ' request.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The accept button is governed by a different permission check in edit mode than in
            ' add mode, using the same edit-mode test as Page_Load; cmdBorrar has its own check in
            ' both modes.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDTipoSalida") <> "0" And Page.Request.QueryString.Get("Entidad") <> "0" And Page.Request.QueryString.Get("Campo") <> "0" Then
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 52, 4)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 52, 2)
            End If
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 52, 3)
        End If
        Seguridad = Nothing
    End Sub
#End Region

#Region "SUBRUTINAS DE EVENTOS"
    ''' <summary>
    ''' Permissions come first. Dropdown filling and record loading happen only on the first
    ''' request, because later postbacks keep control state and must not overwrite what the user
    ''' changed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            'LLENA COMBO
            LlenaCombos()
            'VERIFICA SI ES NUEVO O MODIFICACION
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDTipoSalida") <> "0" And Page.Request.QueryString.Get("Entidad") <> "0" And Page.Request.QueryString.Get("Campo") <> "0" Then
                ' Edit mode is reached only when all five query-string keys differ from "0". It
                ' runs after LlenaCombos so the dropdowns already hold the stored values to
                ' select, and it locks the keys before loading the row.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' Add mode takes the company from the session; the user enters the other keys, and
                ' the layout is set for the first field of the selected entity.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
                CampoValorDefault()
            End If
        End If
    End Sub
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
    ''' <summary>
    ''' Changing the entity replaces the field list and resets the input layout.
    ''' </summary>
    Private Sub ddlEntidad_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlEntidad.SelectedIndexChanged
        LlenaComboCampos()
    End Sub
    ''' <summary>
    ''' Changing the field changes only the layout of txtCadena; any text already typed there is
    ''' kept.
    ''' </summary>
    Private Sub ddlCampo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlCampo.SelectedIndexChanged
        CampoValorDefault()
    End Sub
#End Region

End Class
