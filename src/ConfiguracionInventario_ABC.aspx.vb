''' <summary>
''' Web Forms page that adds, edits, views or deletes one inventory configuration record, keyed by
''' company, product and inventory-type ids taken from the query string. When all three ids are "0"
''' the page is in add mode and takes the key from its text boxes. Otherwise Page_Load loads the
''' record through refreshCampos and AsignaControles and locks the key fields, and Detalle=SI locks
''' everything else too. Saving runs cmdAceptar_ServerClick, then Actualiza, then AsignaPropiedades,
''' then Agrega or Modifica on ConfiguracionInventario_Class, and the page checks Err and ErrorStr
''' after each data call. Adds, edits and deletes only ever target the session's Cia company, and
''' ValidaPermisos decides on every request whether the page opens and which buttons show.
''' </summary>
Public Class ConfiguracionInventario_ABC
    Inherits System.Web.UI.Page

    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoInventario As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoInventario As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSolicitaEstadoCalidad As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSolicitaTipoContenedor As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDTipoContenedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoContenedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSolicitaLoteFabricante As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtLoteFabricante As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSolicitaLoteProveedor As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtLoteProveedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSolicitaArmado As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtCajaXConjunto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadXCaja As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSolicitaFechaCaducidad As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDCriterioFechaCaducidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCriterioFechaCaducidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaCaducidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlSolicitaFechaReanalisis As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDCriterioFechaReanalisis As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCriterioFechaReanalisis As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaReanalisis As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProducto As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoInventario As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstadoCalidad As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoContenedor As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCriterioFechaCaducidad As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaCaducidad As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCriterioFechaReanalisis As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaReanalisis As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblLicencia As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlInventarioPorPieza As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlSegConteo As Global.System.Web.UI.WebControls.DropDownList

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Deletes the record named by the query string, but only after its company matches the session
    ''' company. On success it shows a message and sends the user back to the catalogue list.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionInventario As New ConfiguracionInventario_Class
        Dim ParmIDCompania As Long
        Dim ParmIDProducto As String
        Dim ParmIDTipoInventario As Integer

        ' The query string text is converted implicitly to Long, so a non-numeric value throws
        ' here before the company check runs.
        ParmIDCompania = Me.Page.Request.QueryString.Get("IDCompania")
        ' A query string naming another company stops here with an error, and nothing is deleted.
        If ParmIDCompania <> CLng(Session("Cia")) Then
            Common_Class.DisplayError(Me, "Compañía no válida", False)
            Exit Sub
        End If
        ParmIDProducto = Me.Page.Request.QueryString.Get("IDProducto").Trim
        ParmIDTipoInventario = Me.Page.Request.QueryString.Get("IDTipoInventario")

        _ConfiguracionInventario.IDCompania = ParmIDCompania
        _ConfiguracionInventario.IDProducto = ParmIDProducto
        _ConfiguracionInventario.IDTipoInventario = ParmIDTipoInventario
        _ConfiguracionInventario.Elimina()
        ' The data class signals failure through Err, and ErrorStr carries the text shown to the
        ' user.
        If _ConfiguracionInventario.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionInventario.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionInventario.aspx")
        End If

        _ConfiguracionInventario = Nothing
    End Sub
    
    ''' <summary>
    ''' Clears the entry fields after a successful add so the next record can be typed in. The
    ''' company boxes are left alone, so they keep the session company set on first load. The
    ''' SelectedIndex values assume LlenaCombos has already given each list at least two items.
    ''' </summary>
    Private Sub Inicializa()
        txtIDProducto.Text = Nothing
        txtNombreProducto.Text = Nothing
        txtIDTipoInventario.Text = Nothing
        txtNombreTipoInventario.Text = Nothing
        ddlSolicitaEstadoCalidad.SelectedIndex = 0
        txtIDEstadoCalidad.Text = Nothing
        txtNombreEstadoCalidad.Text = Nothing
        ddlSolicitaTipoContenedor.SelectedIndex = 1
        txtIDTipoContenedor.Text = Nothing
        txtNombreTipoContenedor.Text = Nothing
        ddlSolicitaArmado.SelectedIndex = 1
        txtCajaXConjunto.Text = Nothing
        txtUnidadXCaja.Text = Nothing
        ddlSolicitaLoteFabricante.SelectedIndex = 1
        txtLoteFabricante.Text = Nothing
        ddlSolicitaLoteProveedor.SelectedIndex = 1
        txtLoteProveedor.Text = Nothing
        ddlSolicitaFechaCaducidad.SelectedIndex = 1
        txtIDCriterioFechaCaducidad.Text = Nothing
        txtNombreCriterioFechaCaducidad.Text = Nothing
        txtFechaCaducidad.Text = Nothing
        ddlSolicitaFechaReanalisis.SelectedIndex = 1
        txtIDCriterioFechaReanalisis.Text = Nothing
        txtNombreCriterioFechaReanalisis.Text = Nothing
        txtFechaReanalisis.Text = Nothing
        ddlInventarioPorPieza.SelectedIndex = 1
        ddlSegConteo.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Copies every non-key field from the controls into the data object. Actualiza calls it first
    ''' and sets the key properties afterwards, so this method never touches the ids.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionInventario As ConfiguracionInventario_Class)
       
        _ConfiguracionInventario.SolicitaEstadoCalidad = Trim(ddlSolicitaEstadoCalidad.SelectedValue)
        ' Only the quality-state id is upper-cased. The other ids are passed as typed.
        _ConfiguracionInventario.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper

        _ConfiguracionInventario.SolicitaTipoContenedor = Trim(ddlSolicitaTipoContenedor.SelectedValue)
        _ConfiguracionInventario.IDTipoContenedor = SSi(txtIDTipoContenedor.Text, Nothing, txtIDTipoContenedor.Text)

        _ConfiguracionInventario.SolicitaArmado = Trim(ddlSolicitaArmado.SelectedValue)
        ' Going through Double first lets decimal text through. CLng then rounds half to even, so
        ' "12" gives 12, "12.6" gives 13 and "2.5" gives 2.
        _ConfiguracionInventario.CajaXConjunto = CLng(CDbl(SSi(txtCajaXConjunto.Text, Nothing, txtCajaXConjunto.Text)))
        _ConfiguracionInventario.UnidadXCaja = SSi(txtUnidadXCaja.Text, Nothing, txtUnidadXCaja.Text)

        _ConfiguracionInventario.SolicitaLoteFabricante = Trim(ddlSolicitaLoteFabricante.SelectedValue)
        _ConfiguracionInventario.LoteFabricante = Trim(txtLoteFabricante.Text)

        _ConfiguracionInventario.SolicitaLoteProveedor = Trim(ddlSolicitaLoteProveedor.SelectedValue)
        _ConfiguracionInventario.LoteProveedor = Trim(txtLoteProveedor.Text)

        _ConfiguracionInventario.SolicitaFechaCaducidad = Trim(ddlSolicitaFechaCaducidad.SelectedValue)
        _ConfiguracionInventario.IDCriterioFechaCaducidad = SSi(txtIDCriterioFechaCaducidad.Text, Nothing, txtIDCriterioFechaCaducidad.Text)
        ' A blank date box leaves the property as the new object has it. cmdAceptar_ServerClick
        ' has already run ValidaFecha on any non-blank date before this point.
        If txtFechaCaducidad.Text <> Nothing Then
            _ConfiguracionInventario.FechaCaducidad = ConvierteFecha(txtFechaCaducidad.Text)
        End If
        
        _ConfiguracionInventario.SolicitaFechaReanalisis = Trim(ddlSolicitaFechaReanalisis.SelectedValue)
        _ConfiguracionInventario.IDCriterioFechaReanalisis = SSi(txtIDCriterioFechaReanalisis.Text, Nothing, txtIDCriterioFechaReanalisis.Text)
        If txtFechaReanalisis.Text <> Nothing Then
            _ConfiguracionInventario.FechaReanalisis = ConvierteFecha(txtFechaReanalisis.Text)
        End If

        _ConfiguracionInventario.InventarioPorPieza = Trim(ddlInventarioPorPieza.SelectedValue)
        _ConfiguracionInventario.InventarioPorPieza = Trim(ddlInventarioPorPieza.SelectedValue)
        _ConfiguracionInventario.SegundoConteo = Trim(ddlSegConteo.SelectedValue)
    End Sub
    
    ''' <summary>
    ''' Saves the form by inserting a new record in add mode or updating the record named by the
    ''' query string in edit mode. On failure it shows ErrorStr and leaves the form as the user
    ''' entered it.
    ''' </summary>
    Private Sub Actualiza()
        Dim _ConfiguracionInventario As New ConfiguracionInventario_Class
        
        AsignaPropiedades(_ConfiguracionInventario)
        ' Add mode is chosen only when all three query ids are exactly "0". In that case the key
        ' comes from the text boxes and the company from the session.
        If Me.Page.Request.QueryString.Get("IDCompania") = "0" And Me.Page.Request.QueryString.Get("IDProducto") = "0" And Me.Page.Request.QueryString.Get("IDTipoInventario") = "0" Then
            _ConfiguracionInventario.IDCompania = CLng(Session("Cia"))
            _ConfiguracionInventario.IDProducto = txtIDProducto.Text.Trim
            ' The inventory type is checked before Agrega, so text such as "A1" stops with a
            ' message and nothing is saved. Numeric text like "2.5" passes and CInt turns it into
            ' 2.
            If Not IsNumeric(txtIDTipoInventario.Text) Then
                Common_Class.DisplayError(Me, "El tipo de inventario es incorrecto", False)
                Exit Sub
            End If
            _ConfiguracionInventario.IDTipoInventario = CInt(txtIDTipoInventario.Text)
            _ConfiguracionInventario.Agrega()
        Else
            ' Edit mode refuses to update a record whose company differs from the session company.
            If CLng(Me.Page.Request.QueryString.Get("IDCompania")) <> CLng(Session("Cia")) Then
                Common_Class.DisplayError(Me, "Compañía no válida", False)
                Exit Sub
            End If
            ' In edit mode the key comes from the query string, not from the text boxes, which
            ' InhabilitaModifica has made read-only.
            _ConfiguracionInventario.IDCompania = CLng(Me.Page.Request.QueryString.Get("IDCompania"))
            _ConfiguracionInventario.IDProducto = Me.Page.Request.QueryString.Get("IDProducto").Trim
            _ConfiguracionInventario.IDTipoInventario = CInt(Me.Page.Request.QueryString.Get("IDTipoInventario"))
            _ConfiguracionInventario.Modifica()
        End If
        If _ConfiguracionInventario.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionInventario.ErrorStr, False)
        Else
            ' The same three-zero test picks the outcome. After an add the form is cleared and the
            ' page stays open for another entry, and after an edit the user goes back to the list.
            If Me.Page.Request.QueryString.Get("IDCompania") = "0" And Me.Page.Request.QueryString.Get("IDProducto") = "0" And Me.Page.Request.QueryString.Get("IDTipoInventario") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionInventario.aspx")
            End If
        End If
        
        _ConfiguracionInventario = Nothing
    End Sub
    
    ''' <summary>
    ''' Fills the controls from a loaded record, the reverse of AsignaPropiedades, and also shows
    ''' the descriptive names that AsignaPropiedades never reads back.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionInventario As ConfiguracionInventario_Class)
        ' Never assigned, so it holds the default Date value and serves as the marker for "no
        ' date" when comparing below.
        Dim _wFecha As Date
                
        txtIDCompania.Text = _ConfiguracionInventario.IDCompania
        txtNombreCompania.Text = _ConfiguracionInventario.NombreCompania
        txtIDProducto.Text = _ConfiguracionInventario.IDProducto
        txtNombreProducto.Text = _ConfiguracionInventario.NombreProducto
        txtIDTipoInventario.Text = _ConfiguracionInventario.IDTipoInventario
        txtNombreTipoInventario.Text = _ConfiguracionInventario.NombreTipoInventario
        ' BuscaEnCombo selects the list item matching the stored value, which only works because
        ' LlenaCombos has filled the lists first.
        ddlSolicitaEstadoCalidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaEstadoCalidad, _ConfiguracionInventario.SolicitaEstadoCalidad)
        txtIDEstadoCalidad.Text = _ConfiguracionInventario.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _ConfiguracionInventario.NombreEstadoCalidad
        
        ddlSolicitaTipoContenedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaTipoContenedor, _ConfiguracionInventario.SolicitaTipoContenedor)
        ' IIf evaluates both branches. A value equal to its type's default (0 for a number, empty
        ' for a string) is shown blank, so a CajaXConjunto of 0 displays "" while 24 displays
        ' "24".
        txtIDTipoContenedor.Text = IIf(_ConfiguracionInventario.IDTipoContenedor = Nothing, Nothing, _ConfiguracionInventario.IDTipoContenedor)
        txtNombreTipoContenedor.Text = _ConfiguracionInventario.NombreTipoContenedor

        ddlSolicitaLoteFabricante.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaLoteFabricante, _ConfiguracionInventario.SolicitaLoteFabricante)
        txtLoteFabricante.Text = _ConfiguracionInventario.LoteFabricante
        ddlSolicitaLoteProveedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaLoteProveedor, _ConfiguracionInventario.SolicitaLoteProveedor)
        txtLoteProveedor.Text = _ConfiguracionInventario.LoteProveedor

        ddlSolicitaArmado.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaArmado, _ConfiguracionInventario.SolicitaArmado)
        txtCajaXConjunto.Text = IIf(_ConfiguracionInventario.CajaXConjunto = Nothing, Nothing, _ConfiguracionInventario.CajaXConjunto)
        txtUnidadXCaja.Text = IIf(_ConfiguracionInventario.UnidadXCaja = Nothing, Nothing, _ConfiguracionInventario.UnidadXCaja)

        ddlSolicitaFechaCaducidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaFechaCaducidad, _ConfiguracionInventario.SolicitaFechaCaducidad)
        txtIDCriterioFechaCaducidad.Text = IIf(_ConfiguracionInventario.IDCriterioFechaCaducidad = Nothing, Nothing, _ConfiguracionInventario.IDCriterioFechaCaducidad)
        txtNombreCriterioFechaCaducidad.Text = _ConfiguracionInventario.NombreCriterioFecCad
        ' A date equal to the default Date shows as an empty box. Any other date is formatted
        ' through ConvierteFecha.
        txtFechaCaducidad.Text = IIf(_ConfiguracionInventario.FechaCaducidad = _wFecha, Nothing, ConvierteFecha(_ConfiguracionInventario.FechaCaducidad))
        
        ddlSolicitaFechaReanalisis.SelectedIndex = Common_Class.BuscaEnCombo(ddlSolicitaFechaReanalisis, _ConfiguracionInventario.SolicitaFechaReanalisis)
        txtIDCriterioFechaReanalisis.Text = IIf(_ConfiguracionInventario.IDCriterioFechaReanalisis = Nothing, Nothing, _ConfiguracionInventario.IDCriterioFechaReanalisis)
        txtNombreCriterioFechaReanalisis.Text = _ConfiguracionInventario.NombreCriterioFecRea
        txtFechaReanalisis.Text = IIf(_ConfiguracionInventario.FechaReanalisis = _wFecha, Nothing, ConvierteFecha(_ConfiguracionInventario.FechaReanalisis))
               
        ddlInventarioPorPieza.SelectedIndex = Common_Class.BuscaEnCombo(ddlInventarioPorPieza, _ConfiguracionInventario.InventarioPorPieza)
        ddlSegConteo.SelectedIndex = Common_Class.BuscaEnCombo(ddlSegConteo, _ConfiguracionInventario.SegundoConteo)
    End Sub

    ''' <summary>
    ''' Loads the record named by the query string and shows it, and it runs only on first load. If
    ''' SeleccionaProceso reports an error, the controls keep the values LlenaCombos gave them.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionInventario As New ConfiguracionInventario_Class
        
        _ConfiguracionInventario.IDCompania = CLng(Me.Page.Request.QueryString.Get("IDCompania"))
        _ConfiguracionInventario.IDProducto = Me.Page.Request.QueryString.Get("IDProducto").Trim
        _ConfiguracionInventario.IDTipoInventario = CInt(Me.Page.Request.QueryString.Get("IDTipoInventario"))
        _ConfiguracionInventario.SeleccionaProceso()
                
        If _ConfiguracionInventario.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionInventario.ErrorStr, False)
        Else
            AsignaControles(_ConfiguracionInventario)
        End If

        _ConfiguracionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Fills the yes/no style lists. This must run before refreshCampos or Inicializa, because both
    ''' select items by index or value.
    ''' </summary>
    Private Sub LlenaCombos()
        Common_Class.LlenacomboSN(ddlSolicitaEstadoCalidad, "SI")
        Common_Class.LlenacomboSN(ddlSolicitaTipoContenedor, "NO")
        Common_Class.LlenacomboSN(ddlSolicitaLoteFabricante, "NO")
        Common_Class.LlenacomboSN(ddlSolicitaLoteProveedor, "NO")
        ' The assembly list is filled by a different routine from all the others.
        Common_Class.LlenacomboSNIC(ddlSolicitaArmado, "NO")
        Common_Class.LlenacomboSN(ddlSolicitaFechaCaducidad, "NO")
        Common_Class.LlenacomboSN(ddlSolicitaFechaReanalisis, "NO")
        Common_Class.LlenacomboSN(ddlInventarioPorPieza, "NO")
        Common_Class.LlenacomboSN(ddlSegConteo, "NO")
    End Sub

    ''' <summary>
    ''' View-only mode locks every editable field and hides each lookup button next to it. It runs
    ''' after ValidaPermisos, so it hides Accept and Delete even when the user's permissions would
    ''' show them.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        ddlSolicitaEstadoCalidad.Enabled = False
        txtIDEstadoCalidad.ReadOnly = True
        cmdEstadoCalidad.Visible = False
        ddlSolicitaTipoContenedor.Enabled = False
        txtIDTipoContenedor.ReadOnly = True
        cmdTipoContenedor.Visible = False
        ddlSolicitaLoteFabricante.Enabled = False
        txtLoteFabricante.ReadOnly = True
        ddlSolicitaLoteProveedor.Enabled = False
        txtLoteProveedor.ReadOnly = True
        ddlSolicitaArmado.Enabled = False
        txtCajaXConjunto.ReadOnly = True
        txtUnidadXCaja.ReadOnly = True
        ddlSolicitaFechaCaducidad.Enabled = False
        txtIDCriterioFechaCaducidad.ReadOnly = True
        cmdCriterioFechaCaducidad.Visible = False
        txtFechaCaducidad.ReadOnly = True
        cmdFechaCaducidad.Visible = False
        ddlSolicitaFechaReanalisis.Enabled = False
        txtIDCriterioFechaReanalisis.ReadOnly = True
        cmdCriterioFechaReanalisis.Visible = False
        txtFechaReanalisis.ReadOnly = True
        cmdFechaReanalisis.Visible = False
        ddlInventarioPorPieza.Enabled = CType(False, Boolean)
        ddlSegConteo.Enabled = CType(False, Boolean)
    End Sub
        
    ''' <summary>
    ''' Locks the key fields once an existing record is opened, since the key identifies the record
    ''' that Actualiza will modify. The product and inventory-type lookup buttons are hidden with
    ''' them.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDCompania.ReadOnly = True
        txtIDProducto.ReadOnly = True
        cmdProducto.Visible = False
        txtIDTipoInventario.ReadOnly = True
        cmdTipoInventario.Visible = False
        
        ' Detalle=SI in the query string further turns the edit view into a read-only view.
        If Me.Page.Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Runs at the start of every request, first load or postback. It redirects users without
    ''' access and sets Accept and Delete visibility from their rights.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim wTieneAcceso As Boolean
        Dim _Seguridad As New Seguridad_Class
        
        ' On postbacks the cookie removal happens before the access check below.
        If Me.Page.IsPostBack = True Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        wTieneAcceso = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 183)
        If wTieneAcceso = False Then
            ' Response.Redirect with only a URL ends the response, so nothing after this line runs
            ' for a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The Accept button is checked against a different right in edit mode than in add
            ' mode. The mode test here requires all three ids to differ from "0".
            If Me.Page.Request.QueryString.Get("IDCompania") <> "0" And Me.Page.Request.QueryString.Get("IDProducto") <> "0" And Me.Page.Request.QueryString.Get("IDTipoInventario") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 183, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 183, 2)
            End If
            ' Delete visibility uses its own right, the same in both modes.
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 183, 3)
        End If

        _Seguridad = Nothing
    End Sub
    
    ''' <summary>
    ''' Order matters here. Permissions come first, the lists are filled before the record is
    ''' loaded, and the key and detail locks are applied after the permission-based button
    ''' visibility.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Controls are set up only on the first request. Postbacks keep the user's posted values
        ' and view state.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The licence label text is decrypted from the first value of an application setting.
            lblLicencia.Text = StringCrypto.DecryptString(System.Configuration.ConfigurationSettings.AppSettings.GetValues("LicContrato").GetValue(0))
            LlenaCombos()
            If Me.Page.Request.QueryString.Get("IDCompania") <> "0" And Me.Page.Request.QueryString.Get("IDProducto") <> "0" And Me.Page.Request.QueryString.Get("IDTipoInventario") <> "0" Then
                ' Edit mode renames the Accept button, locks the key and then loads the stored
                ' values.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' Add mode shows the session company, which Actualiza will use as the new record's
                ' company.
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
            End If
            
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If
    End Sub

    ''' <summary>
    ''' Both dates must pass before anything is saved. A True result means the date passed
    ''' ValidaFecha or the box was blank, so blank dates are never checked.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim Err1 As Boolean = True
        Dim Err2 As Boolean = True

        If txtFechaCaducidad.Text <> Nothing Then
            Err1 = ValidaFecha(txtFechaCaducidad.Text.Trim)
        End If
        If txtFechaReanalisis.Text <> Nothing Then
            Err2 = ValidaFecha(txtFechaReanalisis.Text.Trim)
        End If

        ' The expiry date is tested first. When both dates are bad, only the expiry message is
        ' shown.
        If Err1 = True Then
            If Err2 = True Then
                Actualiza()
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de reanalisis es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecto", False)
        End If
        
    End Sub

    ''' <summary>
    ''' Delete goes straight to Elimina, which takes the key from the query string and checks the
    ''' company again.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    Protected Sub txtIDProducto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIDProducto.TextChanged

    End Sub
End Class
