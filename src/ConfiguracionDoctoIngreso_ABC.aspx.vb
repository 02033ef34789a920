' A Web Forms page for adding, editing and deleting one income-document field configuration, keyed
' by warehouse, company, income type, entity and field, with visible, editable, modifiable and
' mandatory flags and a default value. The query string chooses the mode: when its five keys are
' not "0", Page_Load loads that record and locks the key controls; otherwise the form starts empty
' with the session company. Choosing a field reshapes the txtCadena editor through
' CampoValorDefault and ValorDefault. Text is copied from txtCadena into txtValorDefault before
' saving, and back after loading. Every load, save and delete goes through
' ConfiguracionDocumentoIngreso_Class, whose Err flag is checked after each call.
Imports System.Web.UI.WebControls

Public Class ConfiguracionDoctoIngreso_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' The key and name boxes are filled from the loaded record by AsignaControles; in add mode
    ''' Actualiza parses the three ID boxes as numbers.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Lookup buttons for the warehouse and income type; InhabilitaModifica hides them in edit mode
    ''' so the key cannot change.
    ''' </summary>
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoIngreso As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlVisible As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEditable As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlEntidad As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlCampo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlModificable As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' The on-screen editor for the default value: each field resizes it, and
    ''' ValorCampoValorDefault copies its text into txtValorDefault, which is the value actually
    ''' saved.
    ''' </summary>
    Protected WithEvents txtCadena As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' LlenaCombos fills it with SI/NO, but every CampoValorDefault case passes False for it, so
    ''' the listed fields keep it hidden.
    ''' </summary>
    Protected WithEvents ddlSINO As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtValorDefault As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Shown by CampoValorDefault for fields whose txtCadena is read-only (IDDestino and the date
    ''' fields).
    ''' </summary>
    Protected WithEvents cmdIndice As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreCadena As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlObligatorio As System.Web.UI.WebControls.DropDownList

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record named by the five query string keys, not by the form controls. On success
    ''' it shows a message and goes back to the list page; on error it stays on this page and shows
    ''' the error text.
    ''' </summary>
    Private Sub Elimina()
        Dim myConfiguracionDoctoIngreso As New ConfiguracionDocumentoIngreso_Class
        'Obtiene los valores de la QueryString
        myConfiguracionDoctoIngreso.IDBodega = Page.Request.QueryString.Get("IDBodega")
        myConfiguracionDoctoIngreso.IDCompania = Page.Request.QueryString.Get("IDCompania")
        myConfiguracionDoctoIngreso.IDTipoIngreso = Page.Request.QueryString.Get("IDTipoIngreso")
        ' Entidad and Campo are trimmed; the three IDs are passed as they appear in the query
        ' string.
        myConfiguracionDoctoIngreso.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
        myConfiguracionDoctoIngreso.Campo = Trim(Page.Request.QueryString.Get("Campo"))
        '
        myConfiguracionDoctoIngreso.Elimina()
        If myConfiguracionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, myConfiguracionDoctoIngreso.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionDoctoIngreso.aspx")
        End If
        myConfiguracionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another entry can be typed. The company boxes are
    ''' left alone, so the session company carries over.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDTipoIngreso.Text = Nothing
        txtNombreTipoIngreso.Text = Nothing
        ddlEntidad.SelectedIndex = 0
        ddlCampo.SelectedIndex = 0
        ddlVisible.SelectedIndex = 0
        ddlEditable.SelectedIndex = 0
        ddlModificable.SelectedIndex = 0
        txtValorDefault.Text = Nothing
        txtCadena.Text = Nothing
        ' Mandatory is reset to index 1 while the other combos go back to index 0.
        ddlObligatorio.SelectedIndex = 1
        ' Rebuilds the field list for the entity now selected and reapplies the editor layout for
        ' its selected field.
        LlenaComboCampos()
    End Sub

    ''' <summary>
    ''' Copies the editor text into txtValorDefault when the selected field is one of the listed
    ''' names; for any other field txtValorDefault keeps its current text. Every listed case does
    ''' the same copy.
    ''' </summary>
    Private Sub ValorCampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDDestino"
                txtValorDefault.Text = txtCadena.Text
            Case "DocumentoReferencia"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaDocumento"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaInicio"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaFin"
                txtValorDefault.Text = txtCadena.Text
            Case "LoteFabricante"
                txtValorDefault.Text = txtCadena.Text
            Case "LoteProveedor"
                txtValorDefault.Text = txtCadena.Text
            Case "FacturaOriginal"
                txtValorDefault.Text = txtCadena.Text
            Case "NumeroPartidaOriginal"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaFactura"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaCaducidad"
                txtValorDefault.Text = txtCadena.Text
            Case "Costo"
                txtValorDefault.Text = txtCadena.Text
            Case "Observacion"
                txtValorDefault.Text = txtCadena.Text
            Case "Nota1"
                txtValorDefault.Text = txtCadena.Text
            Case "Nota2"
                txtValorDefault.Text = txtCadena.Text
            Case "FechaFabricacion"
                txtValorDefault.Text = txtCadena.Text
        End Select
    End Sub

    ''' <summary>
    ''' Sets the non-key settings on the record from the form. Key values are set by the caller,
    ''' because where they come from depends on the mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class)
        'Especificamente los que no son numericos (value object)
        _ConfiguracionDocumentoIngreso.Visible = Trim(ddlVisible.SelectedValue)
        _ConfiguracionDocumentoIngreso.Editable = Trim(ddlEditable.SelectedValue)
        _ConfiguracionDocumentoIngreso.Modificable = Trim(ddlModificable.SelectedValue)

        ' Must run before txtValorDefault is read below; otherwise the text typed in txtCadena
        ' would not be saved.
        ValorCampoValorDefault()

        _ConfiguracionDocumentoIngreso.ValorDefault = Trim(txtValorDefault.Text)

        _ConfiguracionDocumentoIngreso.Obligatorio = Trim(ddlObligatorio.SelectedValue)

    End Sub

    ''' <summary>
    ''' Saves the form as a new record or as a change to an existing one, then reports the result.
    ''' </summary>
    Private Sub Actualiza()
        Dim myConfiguracionDoctoIngreso As New ConfiguracionDocumentoIngreso_Class

        AsignaPropiedades(myConfiguracionDoctoIngreso)

        ' Add mode applies only when all five query string keys equal "0". Keys then come from the
        ' form, and CLng/CInt throw if an ID box is empty or not numeric, for example txtIDBodega
        ' = "" raises InvalidCastException before Agrega is reached.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDTipoIngreso") = "0" And Page.Request.QueryString.Get("Entidad") = "0" And Page.Request.QueryString.Get("Campo") = "0" Then
            myConfiguracionDoctoIngreso.IDBodega = CLng(txtIDBodega.Text)
            myConfiguracionDoctoIngreso.IDCompania = CLng(txtIDCompania.Text)
            myConfiguracionDoctoIngreso.IDTipoIngreso = CInt(txtIDTipoIngreso.Text)
            myConfiguracionDoctoIngreso.Entidad = Trim(ddlEntidad.SelectedValue)
            myConfiguracionDoctoIngreso.Campo = Trim(ddlCampo.SelectedValue)
            myConfiguracionDoctoIngreso.Agrega()
        Else
            ' Any other key combination modifies the record named by the query string, so edits to
            ' the locked key controls are ignored.
            myConfiguracionDoctoIngreso.IDBodega = Page.Request.QueryString.Get("IDBodega")
            myConfiguracionDoctoIngreso.IDCompania = Page.Request.QueryString.Get("IDCompania")
            myConfiguracionDoctoIngreso.IDTipoIngreso = Page.Request.QueryString.Get("IDTipoIngreso")
            myConfiguracionDoctoIngreso.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
            myConfiguracionDoctoIngreso.Campo = Trim(Page.Request.QueryString.Get("Campo"))
            myConfiguracionDoctoIngreso.Modifica()
        End If

        If myConfiguracionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, myConfiguracionDoctoIngreso.ErrorStr, False)
        Else
            ' Repeats the add-mode test. After an add, the form is cleared and the user stays on
            ' this page; after a modify, the browser returns to the list page.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDTipoIngreso") = "0" And Page.Request.QueryString.Get("Entidad") = "0" And Page.Request.QueryString.Get("Campo") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionDoctoIngreso.aspx")
            End If
        End If
        myConfiguracionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Lays out the default-value editor: bddlSINO and bcmdIndice show ddlSINO and the lookup
    ''' button, btxtCadena shows txtCadena, btxtCadenaEditable makes it editable or read-only,
    ''' TamanoMax caps its length, Ancho sets its width in pixels and bMultilinea switches it to
    ''' multi-line.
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
        txtCadena.Width = Unit.Pixel(Ancho)
        If bMultilinea Then
            txtCadena.TextMode = TextBoxMode.MultiLine
        Else
            txtCadena.TextMode = TextBoxMode.SingleLine
        End If
    End Sub

    ''' <summary>
    ''' Opposite of ValorCampoValorDefault: puts the stored default, trimmed, into the editor for
    ''' the listed fields; for other fields txtCadena keeps its current text.
    ''' </summary>
    Private Sub IniciaCampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDDestino"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "DocumentoReferencia"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaDocumento"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaInicio"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaFin"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "LoteFabricante"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "LoteProveedor"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FacturaOriginal"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "NumeroPartidaOriginal"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaFactura"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaCaducidad"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Costo"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Observacion"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Nota1"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "Nota2"
                txtCadena.Text = txtValorDefault.Text.Trim
            Case "FechaFabricacion"
                txtCadena.Text = txtValorDefault.Text.Trim
        End Select
    End Sub

    ''' <summary>
    ''' Picks the editor layout for the selected field. For example, Observacion gives an editable
    ''' multi-line box of 200 characters and 400 pixels with no lookup button, and FechaDocumento
    ''' gives a read-only 10-character, 100-pixel box with cmdIndice shown. A field not listed
    ''' leaves the previous layout in place.
    ''' </summary>
    Private Sub CampoValorDefault()
        Select Case ddlCampo.SelectedValue
            Case "IDDestino"
                ValorDefault(False, True, False, True, 15, 200, False)
            Case "DocumentoReferencia"
                ValorDefault(False, True, True, False, 20, 200, False)
            Case "FechaDocumento"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "FechaInicio"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "FechaFin"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "LoteFabricante"
                ValorDefault(False, True, True, False, 25, 200, False)
            Case "LoteProveedor"
                ValorDefault(False, True, True, False, 25, 200, False)
            Case "FacturaOriginal"
                ValorDefault(False, True, True, False, 30, 200, False)
            Case "NumeroPartidaOriginal"
                ValorDefault(False, True, True, False, 10, 100, False)
            Case "FechaFactura"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "FechaCaducidad"
                ValorDefault(False, True, False, True, 10, 100, False)
            Case "Costo"
                ValorDefault(False, True, True, False, 10, 100, False)
            Case "Observacion"
                ValorDefault(False, True, True, False, 200, 400, True)
            Case "Nota1"
                ValorDefault(False, True, True, False, 100, 400, True)
            Case "Nota2"
                ValorDefault(False, True, True, False, 100, 400, True)
            Case "FechaFabricacion"
                ValorDefault(False, True, False, True, 10, 100, False)
        End Select
    End Sub

    ''' <summary>
    ''' Fills the controls from a loaded record. Campo is selected before CampoValorDefault runs
    ''' because the layout reads ddlCampo, and txtValorDefault is set before IniciaCampoValorDefault
    ''' copies it into the editor.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class)
        txtIDBodega.Text = _ConfiguracionDocumentoIngreso.IDBodega
        txtNombreBodega.Text = _ConfiguracionDocumentoIngreso.NombreBodega
        txtIDCompania.Text = _ConfiguracionDocumentoIngreso.IDCompania
        txtNombreCompania.Text = _ConfiguracionDocumentoIngreso.NombreCompania
        txtIDTipoIngreso.Text = _ConfiguracionDocumentoIngreso.IDTipoIngreso
        txtNombreTipoIngreso.Text = _ConfiguracionDocumentoIngreso.NombreTipoIngreso

        ddlEntidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlEntidad, _ConfiguracionDocumentoIngreso.Entidad)
        ddlCampo.SelectedIndex = Common_Class.BuscaEnCombo(ddlCampo, _ConfiguracionDocumentoIngreso.Campo)
        CampoValorDefault() ' esta subrutina es para asignar las propiedades del control que liste el valor default
        ddlVisible.SelectedIndex = Common_Class.BuscaEnCombo(ddlVisible, _ConfiguracionDocumentoIngreso.Visible)
        ddlEditable.SelectedIndex = Common_Class.BuscaEnCombo(ddlEditable, _ConfiguracionDocumentoIngreso.Editable)
        ddlModificable.SelectedIndex = Common_Class.BuscaEnCombo(ddlModificable, _ConfiguracionDocumentoIngreso.Modificable)
        ' Both IIf branches yield the stored value or Nothing, so the box receives the stored
        ' text, and an empty value gives an empty box.
        txtValorDefault.Text = CStr(IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault))
        ' A stored default of the literal text "NULL" is shown as an empty box, so "NULL" becomes
        ' "".
        If txtValorDefault.Text = "NULL" Then txtValorDefault.Text = CStr(IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault))
        IniciaCampoValorDefault() ' esta subrutina es para para pasar el valor default contenido en la propiedad ...ValorDefault al control destino
        ddlObligatorio.SelectedIndex = Common_Class.BuscaEnCombo(ddlObligatorio, _ConfiguracionDocumentoIngreso.Obligatorio)
    End Sub

    ''' <summary>
    ''' Loads the record named by the query string keys through SeleccionaProceso and, if there is
    ''' no error, copies it into the controls.
    ''' </summary>
    Private Sub refreshCampos()
        Dim myConfiguracionDoctoIngreso As New ConfiguracionDocumentoIngreso_Class

        myConfiguracionDoctoIngreso.IDBodega = Page.Request.QueryString.Get("IDBodega")
        myConfiguracionDoctoIngreso.IDCompania = Page.Request.QueryString.Get("IDCompania")
        myConfiguracionDoctoIngreso.IDTipoIngreso = Page.Request.QueryString.Get("IDTipoIngreso")
        myConfiguracionDoctoIngreso.Entidad = Trim(Page.Request.QueryString.Get("Entidad"))
        myConfiguracionDoctoIngreso.Campo = Trim(Page.Request.QueryString.Get("Campo"))
        myConfiguracionDoctoIngreso.SeleccionaProceso()
        If myConfiguracionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, myConfiguracionDoctoIngreso.ErrorStr, False)
        Else
            AsignaControles(myConfiguracionDoctoIngreso)
        End If
        myConfiguracionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Clears the field list and asks ComboCampo to refill it for the selected entity. On success
    ''' it applies the editor layout for whichever field ends up selected.
    ''' </summary>
    Private Sub LlenaComboCampos()
        Dim myConfiguracionDoctoIngreso As New ConfiguracionDocumentoIngreso_Class

        ddlCampo.Items.Clear()
        myConfiguracionDoctoIngreso.ComboCampo(ddlEntidad, ddlCampo)
        If myConfiguracionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, myConfiguracionDoctoIngreso.ErrorStr, False)
        Else
            CampoValorDefault()
        End If
        myConfiguracionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Fills the entity list and selects the query string entity before the field list is built, so
    ''' that the fields belong to that entity. The SI/NO combos are filled only if ComboCampo
    ''' reports no error; the second argument is the item each one starts on.
    ''' </summary>
    Private Sub LlenaCombos()
        Dim myConfiguracionDoctoIngreso As New ConfiguracionDocumentoIngreso_Class

        myConfiguracionDoctoIngreso.ComboEntidad(ddlEntidad)
        ddlEntidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlEntidad, Trim(Page.Request.QueryString.Get("Entidad")))
        myConfiguracionDoctoIngreso.ComboCampo(ddlEntidad, ddlCampo)
        If myConfiguracionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, myConfiguracionDoctoIngreso.ErrorStr, False)
        Else
            Common_Class.LlenacomboSN(ddlVisible, "SI")
            Common_Class.LlenacomboSN(ddlEditable, "SI")
            Common_Class.LlenacomboSN(ddlModificable, "SI")
            Common_Class.LlenacomboSN(ddlObligatorio, "NO")
            Common_Class.LlenacomboSN(ddlSINO, "SI")
        End If
        myConfiguracionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Edit mode locks the five key controls, since Actualiza takes the keys from the query string.
    ''' Whether cmdBorrar can be seen is still decided by ValidaPermisos.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDTipoIngreso)
        cmdTipoIngreso.Visible = False
        ddlEntidad.Enabled = False
        ddlCampo.Enabled = False
    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, where the cookie is removed first. Failing the
    ''' base check sends the user to the invalid-access page. The Accept button is then checked with
    ''' fourth argument 4 when all five keys are non-"0" and 2 otherwise, and the Delete button with
    ''' 3.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim myLogin As New Seguridad_Class
        If Page.IsPostBack Then myLogin.EliminaCookie(Page)
        If Not myLogin.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 51) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Not Page.Request.QueryString.Get("IDBodega") = "0" And Not Page.Request.QueryString.Get("IDCompania") = "0" And Not Page.Request.QueryString.Get("IDTipoIngreso") = "0" And Not Page.Request.QueryString.Get("Entidad") = "0" And Not Page.Request.QueryString.Get("Campo") = "0" Then
                cmdAceptar.Visible = myLogin.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 51, 4)
            Else
                cmdAceptar.Visible = myLogin.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 51, 2)
            End If
            cmdBorrar.Visible = myLogin.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 51, 3)
        End If
        myLogin = Nothing
    End Sub

    ''' <summary>
    ''' The permission check comes first, so a user without access is redirected before any combo is
    ''' filled. Combos are filled and the record is loaded only on the first request; postbacks keep
    ''' the control state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            LlenaCombos()
            ' Edit mode requires all five keys to differ from "0"; any other combination is
            ' handled as a new entry.
            If Not Page.Request.QueryString.Get("IDBodega") = "0" And Not Page.Request.QueryString.Get("IDCompania") = "0" And Not Page.Request.QueryString.Get("IDTipoIngreso") = "0" And Not Page.Request.QueryString.Get("Entidad") = "0" And Not Page.Request.QueryString.Get("Campo") = "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' si accesa por menu, iniciamos la compañia global
                txtIDCompania.Text = Session.Item("Cia")
                ' Opening the page from the menu seeds the company from the session instead of
                ' from a record.
                txtNombreCompania.Text = Session.Item("CiaDesc")
                ' Sets up the editor for the field that LlenaCombos left selected.
                CampoValorDefault() ' esta subrutina es para asignar las propiedades del control que liste el valor default
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Add or modify is chosen inside Actualiza from the query string, not from the button
        ' caption.
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        ' Deletes using the query string keys, whatever the form shows.
        Elimina()
    End Sub

    Private Sub ddlEntidad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlEntidad.SelectedIndexChanged
        ' Changing the entity rebuilds the field list and the editor layout.
        LlenaComboCampos()
    End Sub

    Private Sub ddlCampo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlCampo.SelectedIndexChanged
        ' Changing the field reshapes the editor but does not move any text between txtCadena and
        ' txtValorDefault.
        CampoValorDefault()
    End Sub

End Class
