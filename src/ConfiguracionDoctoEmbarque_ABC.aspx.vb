' Edits one configuration row handled by ConfiguracionDocumentoEmbarque_Class, keyed by IDBodega,
' IDCompania, IDTipoEmbarque, Entidad and Campo. The five query-string keys choose the mode. When
' all are "0", a new row is typed into the form. When all are non-"0", that row is loaded and its
' key controls are locked. Page_Load checks permissions on every request, then on first load fills
' the lists and the controls. Aceptar copies the form into a fresh business object and calls
' Agrega or Modifica, and Borrar calls Elimina with the query-string key. The default value is
' edited through either a yes/no list or a text box, chosen by the selected field, and
' txtValorDefault carries the stored value between them.
Imports System.Web.UI.WebControls

Public Class ConfiguracionDoctoEmbarque_ABC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlEntidad As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlCampo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlVisible As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEditable As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlModificable As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoEmbarque As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Yes/no editor for the default value when the selected field is a flag; its value is copied
    ''' into txtValorDefault on save.
    ''' </summary>
    Protected WithEvents ddlSINO As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Text editor for the default value of the date, ID, factor and text fields; ValorDefault
    ''' resets its length, width, line mode and editability whenever the field changes.
    ''' </summary>
    Protected WithEvents txtCadena As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the default value exactly as read from and written to the record's ValorDefault;
    ''' IniciaCampoValorDefault and ValorCampoValorDefault keep the visible editors in step with it.
    ''' </summary>
    Protected WithEvents txtValorDefault As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Shown only for FechaSurtido, FechaEntrega, IDTipoAgrupacion and IDTipoSecuenciaCarga, per
    ''' the CampoValorDefault table.
    ''' </summary>
    Protected WithEvents cmdIndice As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Read-only box beside txtCadena, widened to twice txtCadena's width only for the two ID
    ''' fields and otherwise shrunk to one pixel.
    ''' </summary>
    Protected WithEvents txtNombreCadena As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlObligatorio As System.Web.UI.WebControls.DropDownList

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Deletes the row named by the query-string key, so it only makes sense in modify mode, where
    ''' InhabilitaModifica enables cmdBorrar. A missing key parameter converts to 0, and a
    ''' non-numeric one makes CLng or CInt throw InvalidCastException. On success the user goes back
    ''' to the list page; on failure the error is shown and the page stays.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class

        _ConfiguracionDocumentoEmbarque.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _ConfiguracionDocumentoEmbarque.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
        _ConfiguracionDocumentoEmbarque.IDTipoEmbarque = CInt(Page.Request.QueryString.Get("IDTipoEmbarque"))
        _ConfiguracionDocumentoEmbarque.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
        _ConfiguracionDocumentoEmbarque.Campo = Trim(Page.Request.QueryString.Get("Campo"))

        _ConfiguracionDocumentoEmbarque.Elimina()

        If _ConfiguracionDocumentoEmbarque.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoEmbarque.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionDoctoEmbarque.aspx")
        End If
        _ConfiguracionDocumentoEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another row can be entered. txtIDCompania and
    ''' txtNombreCompania are left untouched, keeping the session company.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing

        txtIDTipoEmbarque.Text = Nothing
        txtNombreTipoEmbarque.Text = Nothing

        ' The entity goes back to its first item before LlenaComboCampos, so the field list is
        ' rebuilt for that entity and the editor is laid out for its first field.
        ddlEntidad.SelectedIndex = 0
        ddlCampo.SelectedIndex = 0

        ddlVisible.SelectedIndex = 0
        ddlEditable.SelectedIndex = 0
        ddlModificable.SelectedIndex = 0
        txtValorDefault.Text = Nothing
        txtNombreCadena.Text = Nothing
        txtCadena.Text = Nothing
        ' The yes/no editor returns to "SI", the same starting value LlenaCombos gives it on first
        ' load.
        ddlSINO.SelectedIndex = Common_Class.BuscaEnCombo(ddlSINO, "SI")
        ddlObligatorio.SelectedIndex = 1

        LlenaComboCampos()
    End Sub
    ''' <summary>
    ''' Copies the visible editor back into txtValorDefault before saving: flag fields take
    ''' ddlSINO's value, and the other listed fields take txtCadena's text. A field not listed
    ''' leaves txtValorDefault as it was, so its earlier content is saved. Example: Campo
    ''' "CargaPiso" with "NO" picked saves ValorDefault "NO". The case list must match
    ''' CampoValorDefault and IniciaCampoValorDefault.
    ''' </summary>
    Private Sub ValorCampoValorDefault()

        Select Case ddlCampo.SelectedValue
            Case "FechaSurtido"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaEntrega"
                txtValorDefault.Text = txtCadena.Text
            Case "IDTipoAgrupacion"
                txtValorDefault.Text = txtCadena.Text
            Case "IDTipoSecuenciaCarga"
                txtValorDefault.Text = txtCadena.Text
            Case "CargaPiso"
                txtValorDefault.Text = ddlSINO.SelectedValue
            Case "CargaCamion"
                txtValorDefault.Text = ddlSINO.SelectedValue
            Case "AplicaSurtidoConsolidado"
                txtValorDefault.Text = ddlSINO.SelectedValue
            Case "CierraEmbarqueAutomatico"
                txtValorDefault.Text = ddlSINO.SelectedValue
            Case "FactorPeso"
                txtValorDefault.Text = txtCadena.Text
            Case "FactorVolumen"
                txtValorDefault.Text = txtCadena.Text
            Case "MultipleAnden"
                txtValorDefault.Text = ddlSINO.SelectedValue
            Case "Placas"
                txtValorDefault.Text = txtCadena.Text
            Case "NumeroEconomico"
                txtValorDefault.Text = txtCadena.Text
            Case "Observacion"
                txtValorDefault.Text = txtCadena.Text
            Case "Nota1"
                txtValorDefault.Text = txtCadena.Text
            Case "Nota2"
                txtValorDefault.Text = txtCadena.Text
            Case "LiberaTareasSecuencias"
                txtValorDefault.Text = ddlSINO.SelectedValue
        End Select
    End Sub
    ''' <summary>
    ''' Copies the non-key settings into the business object; Actualiza sets the key afterwards
    ''' according to the mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class)


        _ConfiguracionDocumentoEmbarque.Visible = Trim(ddlVisible.SelectedValue)
        _ConfiguracionDocumentoEmbarque.Editable = Trim(ddlEditable.SelectedValue)
        _ConfiguracionDocumentoEmbarque.Modificable = Trim(ddlModificable.SelectedValue)

        ' Must run before txtValorDefault is read; otherwise the saved value would be the one
        ' loaded earlier rather than what the user just typed or picked.
        ValorCampoValorDefault()
        _ConfiguracionDocumentoEmbarque.ValorDefault = Trim(txtValorDefault.Text)

        _ConfiguracionDocumentoEmbarque.Obligatorio = Trim(ddlObligatorio.SelectedValue)

    End Sub
    ''' <summary>
    ''' Saves the form. Only when all five query-string keys are exactly "0" does the key come from
    ''' the controls and Agrega insert. Every other case, including a mix of "0" and non-"0", takes
    ''' the key from the query string and calls Modifica. The same test after the call picks the
    ''' follow-up: clear the form after an add, or redirect to the list after a modify.
    ''' </summary>
    Private Sub Actualiza()
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class

        AsignaPropiedades(_ConfiguracionDocumentoEmbarque)

        If Page.Request.QueryString.Get("IDBodega") = "0" And _
            Page.Request.QueryString.Get("IDCompania") = "0" And _
            Page.Request.QueryString.Get("IDTipoEmbarque") = "0" And _
            Page.Request.QueryString.Get("Entidad") = "0" And _
            Page.Request.QueryString.Get("Campo") = "0" Then
            ' In add mode the three ID boxes must hold numbers; an empty or non-numeric box makes
            ' CLng or CInt throw InvalidCastException before Agrega is reached.
            _ConfiguracionDocumentoEmbarque.IDBodega = CLng(txtIDBodega.Text)
            _ConfiguracionDocumentoEmbarque.IDCompania = CLng(txtIDCompania.Text)
            _ConfiguracionDocumentoEmbarque.IDTipoEmbarque = CInt(txtIDTipoEmbarque.Text)
            _ConfiguracionDocumentoEmbarque.Entidad = Trim(ddlEntidad.SelectedValue)
            _ConfiguracionDocumentoEmbarque.Campo = Trim(ddlCampo.SelectedValue)
            _ConfiguracionDocumentoEmbarque.Agrega()
        Else
            ' The key controls are locked in modify mode, so the key is read from the query string
            ' rather than the form.
            _ConfiguracionDocumentoEmbarque.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            _ConfiguracionDocumentoEmbarque.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
            _ConfiguracionDocumentoEmbarque.IDTipoEmbarque = CInt(Page.Request.QueryString.Get("IDTipoEmbarque"))
            _ConfiguracionDocumentoEmbarque.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
            _ConfiguracionDocumentoEmbarque.Campo = Trim(Page.Request.QueryString.Get("Campo"))
            _ConfiguracionDocumentoEmbarque.Modifica()
        End If

        If _ConfiguracionDocumentoEmbarque.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoEmbarque.ErrorStr, False)
        Else
            If Page.Request.QueryString.Get("IDBodega") = "0" And _
                Page.Request.QueryString.Get("IDCompania") = "0" And _
                Page.Request.QueryString.Get("IDTipoEmbarque") = "0" And _
                Page.Request.QueryString.Get("Entidad") = "0" And _
                Page.Request.QueryString.Get("Campo") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionDoctoEmbarque.aspx")
            End If

        End If
        _ConfiguracionDocumentoEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Lays out the default-value editor and never changes its value. The boolean flags show or
    ''' hide ddlSINO, txtCadena and cmdIndice and set txtCadena's editability. TamanoMax and Ancho
    ''' give txtCadena's maximum length and pixel width. bMultilinea switches it between single-line
    ''' and multi-line, and btxtNombreCadena sizes the name box.
    ''' </summary>
    Private Sub ValorDefault(ByVal bddlSINO As Boolean, _
        ByVal btxtCadena As Boolean, _
        ByVal btxtCadenaEditable As Boolean, _
        ByVal bcmdIndice As Boolean, _
        ByVal TamanoMax As Integer, _
        ByVal Ancho As Integer, _
        ByVal bMultilinea As Boolean, _
        ByVal btxtNombreCadena As Boolean)

        ddlSINO.Visible = bddlSINO

        cmdIndice.Visible = bcmdIndice

        txtCadena.Visible = btxtCadena
        If btxtCadenaEditable Then
            txtCadena.Enabled = True
            Common_Class.Editable(txtCadena)
        Else
            Common_Class.NoEditable(txtCadena)
        End If
        txtCadena.MaxLength = TamanoMax
        txtCadena.Width = Unit.Pixel(Ancho)

        If bMultilinea Then
            txtCadena.TextMode = TextBoxMode.MultiLine
        Else
            txtCadena.TextMode = TextBoxMode.SingleLine
        End If


        ' txtNombreCadena is never hidden through Visible and stays read-only either way; when
        ' unwanted it shrinks to 1 by 1 pixel. Example: Ancho 100 gives a 200-pixel name box with
        ' txtCadena's height.
        If btxtNombreCadena Then
            Common_Class.NoEditable(txtNombreCadena)
            txtNombreCadena.Width = Unit.Pixel(Ancho * 2)
            txtNombreCadena.Height = txtCadena.Height
        Else
            Common_Class.NoEditable(txtNombreCadena)
            txtNombreCadena.Width = Unit.Pixel(1)
            txtNombreCadena.Height = Unit.Pixel(1)
        End If
    End Sub
    ''' <summary>
    ''' The reverse of ValorCampoValorDefault: loads the trimmed txtValorDefault into the editor the
    ''' current field uses. Flag fields look the value up in ddlSINO with BuscaEnCombo, and text
    ''' fields get it verbatim. Unlisted fields leave both editors alone. It switches on ddlCampo,
    ''' so the field must already be selected.
    ''' </summary>
    Private Sub IniciaCampoValorDefault()

        Select Case ddlCampo.SelectedValue
            Case "FechaSurtido"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "FechaEntrega"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "IDTipoAgrupacion"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "IDTipoSecuenciaCarga"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "CargaPiso"
                ddlSINO.SelectedIndex = Common_Class.BuscaEnCombo(ddlSINO, txtValorDefault.Text.Trim())

            Case "CargaCamion"
                ddlSINO.SelectedIndex = Common_Class.BuscaEnCombo(ddlSINO, txtValorDefault.Text.Trim())

            Case "AplicaSurtidoConsolidado"
                ddlSINO.SelectedIndex = Common_Class.BuscaEnCombo(ddlSINO, txtValorDefault.Text.Trim())

            Case "CierraEmbarqueAutomatico"
                ddlSINO.SelectedIndex = Common_Class.BuscaEnCombo(ddlSINO, txtValorDefault.Text.Trim())

            Case "FactorPeso"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "FactorVolumen"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "MultipleAnden"
                ddlSINO.SelectedIndex = Common_Class.BuscaEnCombo(ddlSINO, txtValorDefault.Text.Trim())

            Case "Placas"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "NumeroEconomico"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "Observacion"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "Nota1"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "Nota2"
                txtCadena.Text = txtValorDefault.Text.Trim()
            Case "LiberaTareasSecuencias"
                ddlSINO.SelectedIndex = Common_Class.BuscaEnCombo(ddlSINO, txtValorDefault.Text.Trim())
        End Select
    End Sub
    ''' <summary>
    ''' Maps each field to its editor layout. Flag fields show only ddlSINO. The dates get a
    ''' read-only 10-character box with cmdIndice, and the ID fields get an editable one plus
    ''' cmdIndice and the name box. Factors take 10 characters, Placas and NumeroEconomico 15 at 200
    ''' pixels. Fields not listed keep the previous layout.
    ''' </summary>
    Private Sub CampoValorDefault()

        Select Case ddlCampo.SelectedValue
            Case "FechaSurtido"
                ValorDefault(False, True, False, True, 10, 100, False, False)
            Case "FechaEntrega"
                ValorDefault(False, True, False, True, 10, 100, False, False)
            Case "IDTipoAgrupacion"
                ValorDefault(False, True, True, True, 10, 100, False, True)
            Case "IDTipoSecuenciaCarga"
                ValorDefault(False, True, True, True, 10, 100, False, True)
            Case "CargaPiso"
                ValorDefault(True, False, False, False, 1, 1, False, False)
            Case "CargaCamion"
                ValorDefault(True, False, False, False, 1, 1, False, False)
            Case "AplicaSurtidoConsolidado"
                ValorDefault(True, False, False, False, 1, 1, False, False)
            Case "CierraEmbarqueAutomatico"
                ValorDefault(True, False, False, False, 1, 1, False, False)

            Case "FactorPeso"
                ValorDefault(False, True, True, False, 10, 100, False, False)
            Case "FactorVolumen"
                ValorDefault(False, True, True, False, 10, 100, False, False)
            Case "MultipleAnden"
                ValorDefault(True, False, False, False, 1, 1, False, False)

            Case "Placas"
                ValorDefault(False, True, True, False, 15, 200, False, False)
            Case "NumeroEconomico"
                ValorDefault(False, True, True, False, 15, 200, False, False)
            Case "Observacion"
                ' Observacion: an editable multi-line box of up to 200 characters at 400 pixels,
                ' with ddlSINO, cmdIndice and the name box out of view; the notes differ only in
                ' allowing 100 characters.
                ValorDefault(False, True, True, False, 200, 400, True, False)
            Case "Nota1"
                ValorDefault(False, True, True, False, 100, 400, True, False)
            Case "Nota2"
                ValorDefault(False, True, True, False, 100, 400, True, False)
            Case "LiberaTareasSecuencias"
                ValorDefault(True, False, False, False, 1, 1, False, False)
        End Select
    End Sub
    ''' <summary>
    ''' Fills the form from a row loaded by SeleccionaProceso. The field must be selected before
    ''' CampoValorDefault and IniciaCampoValorDefault run, since both switch on ddlCampo. That in
    ''' turn needs ddlCampo filled for the row's entity, which LlenaCombos does from the same query
    ''' string.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class)

        txtIDBodega.Text = _ConfiguracionDocumentoEmbarque.IDBodega
        txtNombreBodega.Text = _ConfiguracionDocumentoEmbarque.NombreBodega
        txtIDCompania.Text = _ConfiguracionDocumentoEmbarque.IDCompania
        txtNombreCompania.Text = _ConfiguracionDocumentoEmbarque.NombreCompania
        txtIDTipoEmbarque.Text = _ConfiguracionDocumentoEmbarque.IDTipoEmbarque
        txtNombreTipoEmbarque.Text = _ConfiguracionDocumentoEmbarque.NombreTipoEmbarque

        ddlEntidad.SelectedIndex() = Common_Class.BuscaEnCombo(ddlEntidad, _ConfiguracionDocumentoEmbarque.Entidad)
        ddlCampo.SelectedIndex() = Common_Class.BuscaEnCombo(ddlCampo, _ConfiguracionDocumentoEmbarque.Campo)
        CampoValorDefault()

        ddlVisible.SelectedIndex() = Common_Class.BuscaEnCombo(ddlVisible, _ConfiguracionDocumentoEmbarque.Visible)
        ddlEditable.SelectedIndex() = Common_Class.BuscaEnCombo(ddlEditable, _ConfiguracionDocumentoEmbarque.Editable)
        ddlModificable.SelectedIndex() = Common_Class.BuscaEnCombo(ddlModificable, _ConfiguracionDocumentoEmbarque.Modificable)

        ' An empty default stays empty, and the literal text "NULL" is also shown as an empty box,
        ' so saving without change sends an empty value rather than "NULL".
        txtValorDefault.Text = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
        If txtValorDefault.Text = "NULL" Then
            txtValorDefault.Text = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
        End If
        IniciaCampoValorDefault()

        ddlObligatorio.SelectedIndex() = Common_Class.BuscaEnCombo(ddlObligatorio, _ConfiguracionDocumentoEmbarque.Obligatorio)
    End Sub

    ''' <summary>
    ''' Loads the row named by the query-string key and pushes it into the controls; on error the
    ''' controls keep what LlenaCombos left.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class

        _ConfiguracionDocumentoEmbarque.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _ConfiguracionDocumentoEmbarque.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
        _ConfiguracionDocumentoEmbarque.IDTipoEmbarque = CInt(Page.Request.QueryString.Get("IDTipoEmbarque"))
        _ConfiguracionDocumentoEmbarque.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
        _ConfiguracionDocumentoEmbarque.Campo = Trim(Page.Request.QueryString.Get("Campo"))

        _ConfiguracionDocumentoEmbarque.SeleccionaProceso()

        If _ConfiguracionDocumentoEmbarque.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoEmbarque.ErrorStr, False)
        Else
            AsignaControles(_ConfiguracionDocumentoEmbarque)
        End If

        _ConfiguracionDocumentoEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the field list for the currently selected entity and lays out the editor for
    ''' whichever field ends up selected; on error the layout is left alone.
    ''' </summary>
    Private Sub LlenaComboCampos()
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class

        ddlCampo.Items.Clear()
        _ConfiguracionDocumentoEmbarque.ComboCampo(ddlEntidad, ddlCampo)
        If _ConfiguracionDocumentoEmbarque.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoEmbarque.ErrorStr, False)
        Else
            CampoValorDefault()
        End If
        _ConfiguracionDocumentoEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Fills every list on first load. The entity is selected from the query string before
    ''' ComboCampo runs, so in modify mode the field list belongs to the row's entity. The yes/no
    ''' lists are filled only if ComboCampo succeeds, starting at "SI" except ddlObligatorio, which
    ''' starts at "NO".
    ''' </summary>
    Private Sub LlenaCombos()
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class

        _ConfiguracionDocumentoEmbarque.ComboEntidad(ddlEntidad)
        ddlEntidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlEntidad, Trim(Page.Request.QueryString.Get("Entidad")))
        _ConfiguracionDocumentoEmbarque.ComboCampo(ddlEntidad, ddlCampo)
        If _ConfiguracionDocumentoEmbarque.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoEmbarque.ErrorStr, False)
        Else

            Common_Class.LlenacomboSN(ddlVisible, "SI")
            Common_Class.LlenacomboSN(ddlEditable, "SI")
            Common_Class.LlenacomboSN(ddlModificable, "SI")
            Common_Class.LlenacomboSN(ddlObligatorio, "NO")

            Common_Class.LlenacomboSN(ddlSINO, "SI")
        End If

        _ConfiguracionDocumentoEmbarque = Nothing
    End Sub
    ''' <summary>
    ''' Locks the key in modify mode and enables the delete button. Warehouse and shipment type
    ''' become read-only with their lookup buttons hidden, and the entity and field lists are
    ''' disabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False

        Common_Class.NoEditable(txtIDTipoEmbarque)
        cmdTipoEmbarque.Visible = False

        ddlEntidad.Enabled = False

        ddlCampo.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. The five-argument Valida decides whether the page
    ''' may be shown at all. The six-argument form sets button visibility: one last argument applies
    ''' to the save button when all five keys are non-"0", another applies otherwise, and a third
    ''' applies to the delete button.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        ' A refused user is redirected to the invalid-access page, and Response.Redirect ends the
        ' request, so no button rights are computed for them.
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 198) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDCompania") <> "0" And _
                Page.Request.QueryString.Get("IDTipoEmbarque") <> "0" And _
                Page.Request.QueryString.Get("Entidad") <> "0" And _
                Page.Request.QueryString.Get("Campo") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 198, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 198, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 198, 3)
        End If

        _Seguridad = Nothing
    End Sub
    ''' <summary>
    ''' Permissions are checked before the first-load branch, so every postback is rechecked. On
    ''' first load, modify mode (all five keys non-"0") locks the key and loads the row. Any other
    ''' combination starts an add with the company from Session("Cia") and Session("CiaDesc").
    ''' Postbacks skip this so the controls keep what the user entered for the button handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            LlenaCombos()

            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
             Page.Request.QueryString.Get("IDCompania") <> "0" And _
             Page.Request.QueryString.Get("IDTipoEmbarque") <> "0" And _
             Page.Request.QueryString.Get("Entidad") <> "0" And _
             Page.Request.QueryString.Get("Campo") <> "0" Then
                ' The same button then performs the update, so its caption changes to match.
                cmdAceptar.Value = "Modificar"

                InhabilitaModifica()
                refreshCampos()
                CampoValorDefault()
            Else
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
                CampoValorDefault()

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
    ''' Changing the entity empties the editor text and rebuilds the field list, which also re-lays
    ''' out the editor for the new selection. txtValorDefault is not cleared here; for listed fields
    ''' ValorCampoValorDefault overwrites it on save.
    ''' </summary>
    Private Sub ddlEntidad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlEntidad.SelectedIndexChanged
        txtNombreCadena.Text = Nothing
        txtCadena.Text = Nothing
        LlenaComboCampos()
    End Sub

    ''' <summary>
    ''' Changing the field empties the editor text and re-lays out the editor for it, without
    ''' rebuilding the field list.
    ''' </summary>
    Private Sub ddlCampo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlCampo.SelectedIndexChanged
        txtNombreCadena.Text = Nothing
        txtCadena.Text = Nothing
        CampoValorDefault()
    End Sub
End Class
