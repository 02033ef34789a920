' Maintains one document-appointment configuration record, keyed by IDBodega, IDCompania,
' IDTipoRecepcion, Entidad and Campo, from a single page that adds, modifies or deletes it. The
' query string sets the mode. When all five keys differ from "0", the page loads that record,
' locks its key controls and saves through Modifica; otherwise it starts blank with the session's
' company and saves through Agrega. ValidaPermisos runs on every request before anything else and
' decides which buttons appear. The selected field sets the shape of txtCadena through
' CampoValorDefault, and values are copied between txtCadena and txtValorDefault on load and on
' save, so the dropdowns must be filled before either copy runs.
Option Explicit On


Public Class ConfiguracionDoctoCita_ABC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlEntidad As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlCampo As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Holds the value actually stored as ValorDefault; for the fields CampoValorDefault handles,
    ''' the user edits txtCadena, and the text is copied here on save and back out on load.
    ''' </summary>
    Protected WithEvents txtValorDefault As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlVisible As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEditable As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlModificable As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlSINO As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' The box the user edits; ValorDefault sets its visibility, read-only state, MaxLength, width
    ''' and line mode for each field.
    ''' </summary>
    Protected WithEvents txtCadena As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoRecepcion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdIndice As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreCadena As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlObligatorio As System.Web.UI.WebControls.DropDownList

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

#Region "Procedimientos"

    ''' <summary>
    ''' Deletes the record named by the query-string keys rather than the form controls, so it acts
    ''' on the record the page was opened for. On success it shows a message and then redirects to
    ''' the catalogue list; on failure the page stays with the error.
    ''' </summary>
    Private Sub Elimina()
        Dim oConfiguracionDocumentoCita As New LORSANIX.ConfiguracionDocumentoCita_Class

        oConfiguracionDocumentoCita.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        oConfiguracionDocumentoCita.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)
        oConfiguracionDocumentoCita.IDTipoRecepcion = CType(Page.Request.QueryString.Get("IDTipoRecepcion"), Integer)
        oConfiguracionDocumentoCita.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
        oConfiguracionDocumentoCita.Campo = Trim(Page.Request.QueryString.Get("Campo"))
        oConfiguracionDocumentoCita.Elimina()
        If oConfiguracionDocumentoCita.Err Then
            Common_Class.DisplayError(Me, oConfiguracionDocumentoCita.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionDoctoCita.aspx")
        End If
        oConfiguracionDocumentoCita = Nothing
    End Sub

    ''' <summary>
    ''' Resets the form after a successful add so another record can be entered. The company boxes
    ''' are not touched, so the session company stays filled in. LlenaComboCampos reloads the field
    ''' list for the entity at index 0 and reshapes txtCadena before ddlObligatorio is set to its
    ''' second item.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = CType(Nothing, String)
        txtNombreBodega.Text = CType(Nothing, String)
        txtIDTipoRecepcion.Text = CType(Nothing, String)
        txtNombreTipoRecepcion.Text = CType(Nothing, String)
        ddlEntidad.SelectedIndex = 0
        ddlCampo.SelectedIndex = 0
        ddlVisible.SelectedIndex = 0
        ddlEditable.SelectedIndex = 0
        ddlModificable.SelectedIndex = 0
        txtValorDefault.Text = CType(Nothing, String)
        txtCadena.Text = CType(Nothing, String)
        LlenaComboCampos()
        ddlObligatorio.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Save-side copy from txtCadena into txtValorDefault for the fifteen listed fields; for any
    ''' other field txtValorDefault keeps what it already holds. IniciaCampoValorDefault does the
    ''' reverse copy on load.
    ''' </summary>
    Private Sub ValorCampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDTipoTransporte"
                txtValorDefault.Text = txtCadena.Text
            Case "IDUnidadTransporte"
                txtValorDefault.Text = txtCadena.Text
            Case "IDOrigen"
                txtValorDefault.Text = txtCadena.Text
            Case "IDDestino"
                txtValorDefault.Text = txtCadena.Text
            Case "TiempoTolerancia"
                txtValorDefault.Text = txtCadena.Text
            Case "NombreOperador"
                txtValorDefault.Text = txtCadena.Text
            Case "PlacaTractor"
                txtValorDefault.Text = txtCadena.Text
            Case "PlacaRemolque1"
                txtValorDefault.Text = txtCadena.Text
            Case "PlacaRemolque2"
                txtValorDefault.Text = txtCadena.Text
            Case "NoEcoTractor"
                txtValorDefault.Text = txtCadena.Text
            Case "NoEcoRemolque1"
                txtValorDefault.Text = txtCadena.Text
            Case "NoEcoRemolque2"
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
    ''' Fills the non-key properties from the form. ValorCampoValorDefault must run before
    ''' ValorDefault is read, otherwise text typed in txtCadena would be ignored and the older
    ''' txtValorDefault value saved. Actualiza sets the key properties itself because their source
    ''' depends on the mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionDocumentoCita As ConfiguracionDocumentoCita_Class)
        _ConfiguracionDocumentoCita.Visible = Trim(ddlVisible.SelectedValue)
        _ConfiguracionDocumentoCita.Editable = Trim(ddlEditable.SelectedValue)
        _ConfiguracionDocumentoCita.Modificable = Trim(ddlModificable.SelectedValue)

        ValorCampoValorDefault()
        _ConfiguracionDocumentoCita.ValorDefault = Trim(txtValorDefault.Text)
        _ConfiguracionDocumentoCita.Obligatorio = Trim(ddlObligatorio.SelectedValue)

    End Sub

    ''' <summary>
    ''' Saves the form. In add mode the keys come from the form controls, and in edit mode from the
    ''' query string, which keeps the record identity fixed even though the key controls are still
    ''' shown. After a successful add the form is reset for the next entry; after a successful
    ''' modify the user is sent back to the list. A failed save keeps the entered values on screen
    ''' with the error.
    ''' </summary>
    Private Sub Actualiza()
        Dim oConfiguracionDocumentoCita As New LORSANIX.ConfiguracionDocumentoCita_Class

        ' Runs before the mode test so Agrega and Modifica both receive the same visible,
        ' editable, modifiable, default and mandatory values.
        AsignaPropiedades(oConfiguracionDocumentoCita)
        ' Same test as Page_Load's edit mode: only when all five keys differ from "0" does it
        ' fall to Modifica with the query-string keys. Any other combination adds.
        If Not (Page.Request.QueryString.Get("IDBodega") <> "0" And _
                    Page.Request.QueryString.Get("IDCompania") <> "0" And _
                    Page.Request.QueryString.Get("IDTipoRecepcion") <> "0" And _
                    Page.Request.QueryString.Get("Entidad") <> "0" And _
                    Page.Request.QueryString.Get("Campo") <> "0") Then
            ' An empty or non-numeric key box stops the save with a message.
            If Not IsNumeric(txtIDBodega.Text) Or Not IsNumeric(txtIDCompania.Text) Or Not IsNumeric(txtIDTipoRecepcion.Text) Then
                Common_Class.DisplayError(Me, "Debe capturar la bodega, la compañía y el tipo de recepción", False)
                Exit Sub
            End If
            ' In add mode IDCompania is read from its text box, which Page_Load filled from
            ' Session("Cia") on the first request.
            oConfiguracionDocumentoCita.IDBodega = CType(txtIDBodega.Text, Long)
            oConfiguracionDocumentoCita.IDCompania = CType(txtIDCompania.Text, Long)
            oConfiguracionDocumentoCita.IDTipoRecepcion = CType(txtIDTipoRecepcion.Text, Integer)
            oConfiguracionDocumentoCita.Entidad = Trim(ddlEntidad.SelectedValue)
            oConfiguracionDocumentoCita.Campo = Trim(ddlCampo.SelectedValue)
            oConfiguracionDocumentoCita.Agrega()
        Else
            oConfiguracionDocumentoCita.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
            oConfiguracionDocumentoCita.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)
            oConfiguracionDocumentoCita.IDTipoRecepcion = CType(Page.Request.QueryString.Get("IDTipoRecepcion"), Integer)
            oConfiguracionDocumentoCita.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
            oConfiguracionDocumentoCita.Campo = Trim(Page.Request.QueryString.Get("Campo"))
            oConfiguracionDocumentoCita.Modifica()
        End If

        If oConfiguracionDocumentoCita.Err Then
            Common_Class.DisplayError(Me, oConfiguracionDocumentoCita.ErrorStr, False)
        Else
            ' Repeats the mode test to pick the success path; an error from either Agrega or
            ' Modifica skips both paths.
            If Not (Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDCompania") <> "0" And _
                Page.Request.QueryString.Get("IDTipoRecepcion") <> "0" And _
                Page.Request.QueryString.Get("Entidad") <> "0" And _
                Page.Request.QueryString.Get("Campo") <> "0") Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionDoctoCita.aspx")
            End If
        End If
        oConfiguracionDocumentoCita = Nothing
    End Sub

    ''' <summary>
    ''' Shapes the editing controls for one field. The flags set whether ddlSINO, txtCadena and
    ''' cmdIndice are visible and whether txtCadena is editable; TamanoMax becomes its MaxLength,
    ''' Ancho its pixel width, and bMultilinea its text mode. For example, NombreOperador passes 100
    ''' and 400, giving an editable single-line box of at most 100 characters and 400 pixels wide.
    ''' </summary>
    Private Sub ValorDefault(ByVal bddlSINO As Boolean, _
                                 ByVal btxtCadena As Boolean, _
                                 ByVal btxtCadenaEditable As Boolean, _
                                 ByVal bcmdIndice As Boolean, _
                                 ByVal TamanoMax As Integer, _
                                 ByVal Ancho As Integer, _
                                 ByVal bMultilinea As Boolean)
        ddlSINO.Visible = bddlSINO
        cmdIndice.Visible = bcmdIndice
        txtCadena.Visible = btxtCadena
        If btxtCadenaEditable Then
            Editable(txtCadena)
        Else
            NoEditable(txtCadena)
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
    ''' Load-side copy of the trimmed txtValorDefault into txtCadena for the same fifteen fields;
    ''' other fields leave txtCadena as it was. AsignaControles calls it after txtValorDefault is
    ''' set and after CampoValorDefault has shaped txtCadena.
    ''' </summary>
    Private Sub IniciaCampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDTipoTransporte"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "IDUnidadTransporte"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "IDOrigen"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "IDDestino"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "TiempoTolerancia"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "NombreOperador"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "PlacaTractor"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "PlacaRemolque1"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "PlacaRemolque2"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "NoEcoTractor"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "NoEcoRemolque1"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "NoEcoRemolque2"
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
    ''' Chooses the txtCadena layout for the selected field. Every listed case hides ddlSINO and
    ''' cmdIndice and shows txtCadena. The four ID fields make it read-only, the text fields make it
    ''' editable, and only Observacion, Nota1 and Nota2 get a multi-line box. An unlisted or empty
    ''' selection leaves the controls as the previous call set them.
    ''' </summary>
    Private Sub CampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDTipoTransporte"
                'IDTipoTransporte int C0 S
                ValorDefault(False, True, False, False, 10, 100, False)
            Case "IDUnidadTransporte"
                'IDUnidadTransporte int 10 C0 S
                ValorDefault(False, True, False, False, 10, 100, False)
            Case "IDOrigen"
                'IDOrigen int 10 C1 N
                ValorDefault(False, True, False, False, 15, 100, False)
            Case "IDDestino"
                'IDDestino int 10 C1 N
                ValorDefault(False, True, False, False, 15, 100, False)
            Case "TiempoTolerancia"
                'TiempoTolerancia varchar 100 C2 N
                ValorDefault(False, True, True, False, 10, 100, False)
            Case "NombreOperador"
                'NombreOperador varchar 200 C2 N
                ValorDefault(False, True, True, False, 100, 400, False)
            Case "PlacaTractor"
                'PlacaTractor varchar 15 C2 N
                ValorDefault(False, True, True, False, 15, 200, False)
            Case "PlacaRemolque1"
                'PlacaRemolque1 varchar 15 C2 N
                ValorDefault(False, True, True, False, 15, 200, False)
            Case "PlacaRemolque2"
                'PlacaRemolque2 varchar 15 C2 N
                ValorDefault(False, True, True, False, 15, 200, False)
            Case "NoEcoTractor"
                'NoEcoTractor varchar 15 C2 N
                ValorDefault(False, True, True, False, 15, 200, False)
            Case "NoEcoRemolque1"
                'NoEcoRemolque1 varchar 15 C2 N
                ValorDefault(False, True, True, False, 15, 200, False)
            Case "NoEcoRemolque2"
                'NoEcoRemolque2 nvarchar 15 C2 N
                ValorDefault(False, True, True, False, 15, 200, False)
            Case "Observacion"
                'Observacion varchar 400 C3 S
                ValorDefault(False, True, True, False, 200, 400, True)
            Case "Nota1"
                'Nota1 varchar 200 C2 N
                ValorDefault(False, True, True, False, 100, 400, True)
            Case "Nota2"
                'Nota2 varchar 200 C2 N
                ValorDefault(False, True, True, False, 100, 400, True)
        End Select
    End Sub

    ''' <summary>
    ''' Copies a loaded record into the form. ddlCampo must be selected before CampoValorDefault,
    ''' which switches on it, and txtValorDefault must be set before IniciaCampoValorDefault copies
    ''' it into txtCadena. BuscaEnCombo finds each dropdown index from the stored text.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionDocumentoCita As ConfiguracionDocumentoCita_Class)
        txtIDBodega.Text = CType(_ConfiguracionDocumentoCita.IDBodega, String)
        txtNombreBodega.Text = _ConfiguracionDocumentoCita.NombreBodega
        txtIDCompania.Text = CType(_ConfiguracionDocumentoCita.IDCompania, String)
        txtNombreCompania.Text = _ConfiguracionDocumentoCita.NombreCompania
        txtIDTipoRecepcion.Text = CType(_ConfiguracionDocumentoCita.IDTipoRecepcion, String)
        txtNombreTipoRecepcion.Text = _ConfiguracionDocumentoCita.NombreTipoRecepcion
        ddlEntidad.SelectedIndex = BuscaEnCombo(ddlEntidad, _ConfiguracionDocumentoCita.Entidad)
        ddlCampo.SelectedIndex = BuscaEnCombo(ddlCampo, _ConfiguracionDocumentoCita.Campo)
        CampoValorDefault()
        ddlVisible.SelectedIndex = BuscaEnCombo(ddlVisible, _ConfiguracionDocumentoCita.Visible)
        ddlEditable.SelectedIndex = BuscaEnCombo(ddlEditable, _ConfiguracionDocumentoCita.Editable)
        ddlModificable.SelectedIndex = BuscaEnCombo(ddlModificable, _ConfiguracionDocumentoCita.Modificable)
        Try
            ' VB string comparison treats an empty string as equal to Nothing, so an empty or
            ' unset ValorDefault leaves the box empty and any other value is shown as is. If this
            ' line throws, the Catch retries with the text NULL in place of an empty value.
            txtValorDefault.Text = CType(IIf(_ConfiguracionDocumentoCita.ValorDefault = CType(Nothing, String), Nothing, _ConfiguracionDocumentoCita.ValorDefault), String)
        Catch ex As System.Exception
            txtValorDefault.Text = CType(IIf(_ConfiguracionDocumentoCita.ValorDefault = CType(Nothing, String), "NULL", _ConfiguracionDocumentoCita.ValorDefault), String)
        End Try
        IniciaCampoValorDefault()
        ddlObligatorio.SelectedIndex = BuscaEnCombo(ddlObligatorio, _ConfiguracionDocumentoCita.Obligatorio)
    End Sub

    ''' <summary>
    ''' Loads the record named by the query-string keys through SeleccionaProceso and shows it only
    ''' on success; on error the controls keep what LlenaCombos set. It depends on LlenaCombos
    ''' having already filled the dropdowns that AsignaControles selects in.
    ''' </summary>
    Private Sub refreshCampos()
        Dim oConfiguracionDocumentoCita As New LORSANIX.ConfiguracionDocumentoCita_Class

        oConfiguracionDocumentoCita.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        oConfiguracionDocumentoCita.IDCompania = CType(Page.Request.QueryString.Get("IDCompania"), Long)
        oConfiguracionDocumentoCita.IDTipoRecepcion = CType(Page.Request.QueryString.Get("IDTipoRecepcion"), Integer)
        oConfiguracionDocumentoCita.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
        oConfiguracionDocumentoCita.Campo = Trim(Page.Request.QueryString.Get("Campo"))
        oConfiguracionDocumentoCita.SeleccionaProceso()
        If oConfiguracionDocumentoCita.Err Then
            Common_Class.DisplayError(Me, oConfiguracionDocumentoCita.ErrorStr, False)
        Else
            AsignaControles(oConfiguracionDocumentoCita)
        End If
        oConfiguracionDocumentoCita = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the field list for the entity now selected in ddlEntidad. The list is cleared
    ''' before ComboCampo refills it, and CampoValorDefault then reshapes txtCadena for whichever
    ''' field ends up selected.
    ''' </summary>
    Private Sub LlenaComboCampos()
        Dim oConfiguracionDocumentoCita As New LORSANIX.ConfiguracionDocumentoCita_Class

        ddlCampo.Items.Clear()
        oConfiguracionDocumentoCita.ComboCampo(ddlEntidad, ddlCampo)
        If oConfiguracionDocumentoCita.Err Then
            Common_Class.DisplayError(Me, oConfiguracionDocumentoCita.ErrorStr, False)
        Else
            CampoValorDefault()
        End If
        oConfiguracionDocumentoCita = Nothing
    End Sub

    ''' <summary>
    ''' Fills every dropdown on the first request. The entity from the query string is selected
    ''' before ComboCampo runs, so in edit mode the field list belongs to the record's entity. The
    ''' yes/no lists are filled only when ComboCampo reports no error; LlenacomboSN gets "SI" for
    ''' four of them and "NO" for ddlObligatorio.
    ''' </summary>
    Private Sub LlenaCombos()
        Dim oConfiguracionDocumentoCita As New LORSANIX.ConfiguracionDocumentoCita_Class

        oConfiguracionDocumentoCita.ComboEntidad(ddlEntidad)
        ddlEntidad.SelectedIndex = BuscaEnCombo(ddlEntidad, Trim(Page.Request.QueryString.Get("Entidad")))
        oConfiguracionDocumentoCita.ComboCampo(ddlEntidad, ddlCampo)
        If oConfiguracionDocumentoCita.Err Then
            Common_Class.DisplayError(Me, oConfiguracionDocumentoCita.ErrorStr, False)
        Else
            LlenacomboSN(ddlVisible, "SI")
            LlenacomboSN(ddlEditable, "SI")
            LlenacomboSN(ddlModificable, "SI")
            LlenacomboSN(ddlObligatorio, "NO")
            LlenacomboSN(ddlSINO, "SI")
        End If
        oConfiguracionDocumentoCita = Nothing
    End Sub

    ''' <summary>
    ''' Edit mode locks the key controls: IDBodega and IDTipoRecepcion become read-only with their
    ''' lookup buttons hidden, and Entidad and Campo are disabled. This matches Actualiza and
    ''' Elimina, which take the keys from the query string in this mode. The delete button is
    ''' enabled here, but ValidaPermisos still decides whether it is visible.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        NoEditable(txtIDTipoRecepcion)
        cmdTipoRecepcion.Visible = False
        ddlEntidad.Enabled = False
        ddlCampo.Enabled = False
    End Sub

    ''' <summary>
    ''' Checks access on every request. If the base check with 1, 5 and 198 fails, the user is
    ''' redirected to the invalid-access page. Otherwise cmdAceptar's visibility comes from a second
    ''' check whose last argument is 4 in edit mode and 2 in add mode, and cmdBorrar's from one
    ''' ending in 3, so denied actions are hidden rather than disabled.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        ' EliminaCookie runs only on postbacks, before the check.
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        If oSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 198) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' A query-string key that is absent comes back as Nothing, which VB compares as empty
            ' text, so it counts as differing from "0".
            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDCompania") <> "0" And _
                Page.Request.QueryString.Get("IDTipoRecepcion") <> "0" And _
                Page.Request.QueryString.Get("Entidad") <> "0" And _
                Page.Request.QueryString.Get("Campo") <> "0" Then
                cmdAceptar.Visible = CType(oSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 198, 4), Boolean)
            Else
                cmdAceptar.Visible = CType(oSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 198, 2), Boolean)
            End If
            cmdBorrar.Visible = CType(oSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 198, 3), Boolean)
        End If
        oSeguridad = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' The permission check comes first on every request, including postbacks, so a denied user is
    ''' redirected before any button handler runs. The lists are filled and the mode set up only on
    ''' the first request; postbacks keep control state and rely on the event handlers below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' LlenaCombos must come before refreshCampos so the loaded values can be found in the
            ' dropdowns.
            LlenaCombos()
            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDCompania") <> "0" And _
                Page.Request.QueryString.Get("IDTipoRecepcion") <> "0" And _
                Page.Request.QueryString.Get("Entidad") <> "0" And _
                Page.Request.QueryString.Get("Campo") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' Add mode starts with the session's company filled in, then shapes txtCadena for
                ' whatever field ComboCampo left selected.
                txtIDCompania.Text = CType(Session("Cia"), String)
                txtNombreCompania.Text = CType(Session("CiaDesc"), String)
                CampoValorDefault()
            End If
        End If
    End Sub

#Region "Control Events"

    ''' <summary>
    ''' Actualiza uses the query string to decide between add and modify.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record identified by the query string, not by the form.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' A new entity needs its own field list; refilling it also reshapes txtCadena.
    ''' </summary>
    Private Sub ddlEntidad_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlEntidad.SelectedIndexChanged
        LlenaComboCampos()
    End Sub

    ''' <summary>
    ''' Only reshapes txtCadena; its current text is neither cleared nor copied.
    ''' </summary>
    Private Sub ddlCampo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlCampo.SelectedIndexChanged
        CampoValorDefault()
    End Sub

#End Region

End Class
