''' <summary>
''' Serves one add, edit and delete form for a RangoTipoContenedor_Class record whose key has twelve
''' parts: IDBodega, IDCompania, IDTipoContenedor, IDNave, IDArea, IDSector, IDPasillo, IDLado and
''' the four positions. The query string carries the key, and when all twelve query values equal "0"
''' the page acts as a new-record form; otherwise it loads the existing record and locks its key.
''' Every request first runs ValidaPermisos, which can redirect away and decides which buttons show.
''' The accept button goes through Actualiza and the delete button through Elimina, and each builds
''' a fresh RangoTipoContenedor_Class and reports failure through its Err and ErrorStr.
''' </summary>
Public Class RangoTipoContenedor_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Each key part has an ID box and a Nombre box. Actualiza reads back only the ID boxes, the
    ''' position boxes and txtPrioridad; the Nombre boxes are only filled by AsignaControles or
    ''' Page_Load and cleared by Inicializa.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The four position boxes belong to the record key, so in edit mode InhabilitaModifica locks
    ''' them like the ID boxes.
    ''' </summary>
    Protected WithEvents txtPosXi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosXf As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYf As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtPrioridad is the only value a modify takes from the form, and CInt throws if it holds
    ''' non-numeric text.
    ''' </summary>
    Protected WithEvents txtPrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' InhabilitaModifica hides each of these buttons together with its key box. There is no button
    ''' for the company key, which Page_Load fills from the session for new records.
    ''' </summary>
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoContenedor As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasillo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Deletes the record named by the query string, not by the text boxes, so a delete always
    ''' targets the record the page was opened for. IDTipoContenedor and IDPasillo stay strings,
    ''' while a non-numeric value in any other key part makes CLng or CInt throw.
    ''' Request.QueryString lookups ignore case, so "PosXI" here reads the same value as "PosXi" in
    ''' Actualiza.
    ''' </summary>
    Private Sub Elimina()
        Dim RangoTipoContenedor As New RangoTipoContenedor_Class

        RangoTipoContenedor.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        RangoTipoContenedor.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        RangoTipoContenedor.IDTipoContenedor = CStr(Request.QueryString.Get("IDTipoContenedor"))
        RangoTipoContenedor.IDNave = CLng(Request.QueryString.Get("IDNave"))
        RangoTipoContenedor.IDArea = CLng(Request.QueryString.Get("IDArea"))
        RangoTipoContenedor.IDSector = CLng(Request.QueryString.Get("IDSector"))
        RangoTipoContenedor.IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
        RangoTipoContenedor.IDLado = CInt(Request.QueryString.Get("IDLado"))
        RangoTipoContenedor.PosXI = CInt(Request.QueryString.Get("PosXI"))
        RangoTipoContenedor.PosXF = CInt(Request.QueryString.Get("PosXF"))
        RangoTipoContenedor.PosYI = CInt(Request.QueryString.Get("PosYI"))
        RangoTipoContenedor.PosYF = CInt(Request.QueryString.Get("PosYF"))
        RangoTipoContenedor.Elimina()

        ' On failure the error is shown and the page stays open; on success the user is sent back
        ' to the list page.
        If RangoTipoContenedor.Err Then
            Common_Class.DisplayError(Me, RangoTipoContenedor.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/RangoTipoContenedor.aspx")
        End If

        RangoTipoContenedor = Nothing
    End Sub
    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered. The company boxes
    ''' are left untouched, so the session company stays filled in for the next entry.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDTipoContenedor.Text = Nothing
        txtNombreTipoContenedor.Text = Nothing
        txtIDNave.Text = Nothing
        txtNombreNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtNombreArea.Text = Nothing
        txtIDSector.Text = Nothing
        txtNombreSector.Text = Nothing
        txtIDPasillo.Text = Nothing
        txtNombrePasillo.Text = Nothing
        txtIDLado.Text = Nothing
        txtPosXi.Text = Nothing
        txtPosXf.Text = Nothing
        txtPosYi.Text = Nothing
        txtPosYf.Text = Nothing
        txtPrioridad.Text = Nothing
    End Sub
    ''' <summary>
    ''' Prioridad comes from the form in both modes, and the mode is decided by the same all-zero
    ''' test as Page_Load. For example, with IDBodega=0 and the other eleven also "0", the key comes
    ''' from the text boxes and Agrega runs. With IDBodega=3, the key comes from the query string
    ''' and Modifica runs, so only Prioridad can change.
    ''' </summary>
    Private Sub Actualiza()
        Dim RangoTipoContenedor As New RangoTipoContenedor_Class

        RangoTipoContenedor.Prioridad = CInt(txtPrioridad.Text)

        ' A missing parameter returns Nothing, which never compares equal to "0" here, so any
        ' absent key part puts the page in modify mode.
        If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDTipoContenedor") = "0" And Request.QueryString.Get("IDNave") = "0" And Request.QueryString.Get("IDArea") = "0" And Request.QueryString.Get("IDSector") = "0" And Request.QueryString.Get("IDPasillo") = "0" And Request.QueryString.Get("IDLado") = "0" And Request.QueryString.Get("PosXi") = "0" And Request.QueryString.Get("PosXf") = "0" And Request.QueryString.Get("PosYi") = "0" And Request.QueryString.Get("PosYf") = "0" Then
            RangoTipoContenedor.IDBodega = CLng(txtIDBodega.Text)
            RangoTipoContenedor.IDCompania = CLng(txtIDCompania.Text)
            RangoTipoContenedor.IDTipoContenedor = CStr(txtIDTipoContenedor.Text)
            RangoTipoContenedor.IDNave = CLng(txtIDNave.Text)
            RangoTipoContenedor.IDArea = CLng(txtIDArea.Text)
            RangoTipoContenedor.IDSector = CLng(txtIDSector.Text)
            RangoTipoContenedor.IDPasillo = Trim(txtIDPasillo.Text)
            RangoTipoContenedor.IDLado = CInt(txtIDLado.Text)
            RangoTipoContenedor.PosXI = CInt(txtPosXi.Text)
            RangoTipoContenedor.PosXF = CInt(txtPosXf.Text)
            RangoTipoContenedor.PosYI = CInt(txtPosYi.Text)
            RangoTipoContenedor.PosYF = CInt(txtPosYf.Text)
            RangoTipoContenedor.Agrega()
        Else
            ' The key is taken from the query string rather than the locked boxes, so the row
            ' being modified is the one the page was opened with.
            RangoTipoContenedor.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
            RangoTipoContenedor.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
            RangoTipoContenedor.IDTipoContenedor = CStr(Request.QueryString.Get("IDTipoContenedor"))
            RangoTipoContenedor.IDNave = CLng(Request.QueryString.Get("IDNave"))
            RangoTipoContenedor.IDArea = CLng(Request.QueryString.Get("IDArea"))
            RangoTipoContenedor.IDSector = CLng(Request.QueryString.Get("IDSector"))
            RangoTipoContenedor.IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
            RangoTipoContenedor.IDLado = CInt(Request.QueryString.Get("IDLado"))
            RangoTipoContenedor.PosXI = CInt(Request.QueryString.Get("PosXi"))
            RangoTipoContenedor.PosXF = CInt(Request.QueryString.Get("PosXf"))
            RangoTipoContenedor.PosYI = CInt(Request.QueryString.Get("PosYi"))
            RangoTipoContenedor.PosYF = CInt(Request.QueryString.Get("PosYf"))
            RangoTipoContenedor.Modifica()
        End If


        ' The all-zero test is repeated so the message matches the branch taken above. After an
        ' add the page stays and clears for the next entry; after a modify it returns to the list.
        If RangoTipoContenedor.Err Then
            Common_Class.DisplayError(Me, RangoTipoContenedor.ErrorStr, False)
        ElseIf Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDTipoContenedor") = "0" And Request.QueryString.Get("IDNave") = "0" And Request.QueryString.Get("IDArea") = "0" And Request.QueryString.Get("IDSector") = "0" And Request.QueryString.Get("IDPasillo") = "0" And Request.QueryString.Get("IDLado") = "0" And Request.QueryString.Get("PosXi") = "0" And Request.QueryString.Get("PosXf") = "0" And Request.QueryString.Get("PosYi") = "0" And Request.QueryString.Get("PosYf") = "0" Then
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            Inicializa()
        Else
            Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
            Response.Redirect("/LORSANIX/Catalogos/RangoTipoContenedor.aspx")
        End If

        RangoTipoContenedor = Nothing

    End Sub

    ''' <summary>
    ''' Copies a loaded record into every box, converting numeric key parts with CStr, including the
    ''' descriptive names the form never sends back.
    ''' </summary>
    Private Sub AsignaControles(ByVal _RangoTipoContenedor As RangoTipoContenedor_Class)

        txtIDBodega.Text = CStr(_RangoTipoContenedor.IDBodega)
        txtNombreBodega.Text = _RangoTipoContenedor.NombreBodega
        txtIDCompania.Text = CStr(_RangoTipoContenedor.IDCompania)
        txtNombreCompania.Text = _RangoTipoContenedor.NombreCompania
        txtIDTipoContenedor.Text = CStr(_RangoTipoContenedor.IDTipoContenedor)
        txtNombreTipoContenedor.Text = _RangoTipoContenedor.NombreTipoContenedor
        txtIDNave.Text = CStr(_RangoTipoContenedor.IDNave)
        txtNombreNave.Text = _RangoTipoContenedor.NombreNave
        txtIDArea.Text = CStr(_RangoTipoContenedor.IDArea)
        txtNombreArea.Text = _RangoTipoContenedor.NombreArea
        txtIDSector.Text = CStr(_RangoTipoContenedor.IDSector)
        txtNombreSector.Text = _RangoTipoContenedor.NombreSector
        txtIDPasillo.Text = _RangoTipoContenedor.IDPasillo
        txtNombrePasillo.Text = _RangoTipoContenedor.NombrePasillo
        txtIDLado.Text = CStr(_RangoTipoContenedor.IDLado)
        txtPosXi.Text = CStr(_RangoTipoContenedor.PosXI)
        txtPosXf.Text = CStr(_RangoTipoContenedor.PosXF)
        txtPosYi.Text = CStr(_RangoTipoContenedor.PosYI)
        txtPosYf.Text = CStr(_RangoTipoContenedor.PosYF)
        txtPrioridad.Text = CStr(_RangoTipoContenedor.Prioridad)

    End Sub


    ''' <summary>
    ''' Loads the record named by the query string through SeleccionaProceso and shows it in the
    ''' form. Page_Load calls it only on the first, non-postback request in edit mode, so on later
    ''' postbacks the text boxes keep the values the user posted.
    ''' </summary>
    Private Sub refreshCampos()
        Dim RangoTipoContenedor As New RangoTipoContenedor_Class

        RangoTipoContenedor.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        RangoTipoContenedor.IDCompania = CLng(Request.QueryString.Get("IDCompania"))
        RangoTipoContenedor.IDTipoContenedor = CStr(Request.QueryString.Get("IDTipoContenedor"))
        RangoTipoContenedor.IDNave = CLng(Request.QueryString.Get("IDNave"))
        RangoTipoContenedor.IDArea = CLng(Request.QueryString.Get("IDArea"))
        RangoTipoContenedor.IDSector = CLng(Request.QueryString.Get("IDSector"))
        RangoTipoContenedor.IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
        RangoTipoContenedor.IDLado = CInt(Request.QueryString.Get("IDLado"))
        RangoTipoContenedor.PosXI = CInt(Request.QueryString.Get("PosXI"))
        RangoTipoContenedor.PosXF = CInt(Request.QueryString.Get("PosXF"))
        RangoTipoContenedor.PosYI = CInt(Request.QueryString.Get("PosYI"))
        RangoTipoContenedor.PosYF = CInt(Request.QueryString.Get("PosYF"))
        RangoTipoContenedor.SeleccionaProceso()

        ' If loading fails, the error is shown and the boxes are left as they were.
        If RangoTipoContenedor.Err Then
            Common_Class.DisplayError(Me, RangoTipoContenedor.ErrorStr, False)
        Else
            AsignaControles(RangoTipoContenedor)
        End If

        RangoTipoContenedor = Nothing
    End Sub

    ''' <summary>
    ''' Turns the edit view into a read-only view by hiding both action buttons and locking
    ''' Prioridad, the last box still editable. It runs after ValidaPermisos, so it overrides the
    ''' button visibility that the permission check set.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        Common_Class.NoEditable(txtPrioridad)

    End Sub

    ''' <summary>
    ''' Locks every key box and hides its lookup button, because in edit mode Actualiza and Elimina
    ''' read the key from the query string and edits to these boxes would have no effect.
    ''' </summary>
    Private Sub InhabilitaModifica()

        ' Enables delete here; whether the button is visible still depends on the permission
        ' result set in ValidaPermisos.
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDCompania)
        Common_Class.NoEditable(txtIDTipoContenedor)
        cmdTipoContenedor.Visible = False
        Common_Class.NoEditable(txtIDNave)
        cmdNave.Visible = False
        Common_Class.NoEditable(txtIDArea)
        cmdArea.Visible = False
        Common_Class.NoEditable(txtIDSector)
        cmdSector.Visible = False
        Common_Class.NoEditable(txtIDPasillo)
        cmdPasillo.Visible = False
        Common_Class.NoEditable(txtIDLado)
        cmdLado.Visible = False
        Common_Class.NoEditable(txtPosXi)
        Common_Class.NoEditable(txtPosXf)
        Common_Class.NoEditable(txtPosYi)
        Common_Class.NoEditable(txtPosYf)


        ' With Detalle=SI in the query string, the page only displays the record.
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' The five-argument Valida call decides access to the page at all, and failing it redirects to
    ''' the invalid-access page, ending the request. Otherwise the same call with a sixth argument
    ''' decides each button: 4 for accept when editing, 2 for accept when adding, and 3 for delete.
    ''' The role comes from Session "Rol" through CInt.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Permiso As New Seguridad_Class

        ' On postbacks EliminaCookie is called before the checks run again.
        If Page.IsPostBack Then
            Permiso.EliminaCookie(Page)
        End If

        If Not Permiso.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 211) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Not (Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDTipoContenedor") = "0" And Request.QueryString.Get("IDNave") = "0" And Request.QueryString.Get("IDArea") = "0" And Request.QueryString.Get("IDSector") = "0" And Request.QueryString.Get("IDPasillo") = "0" And Request.QueryString.Get("IDLado") = "0" And Request.QueryString.Get("PosXi") = "0" And Request.QueryString.Get("PosXf") = "0" And Request.QueryString.Get("PosYi") = "0" And Request.QueryString.Get("PosYf") = "0") Then
                cmdAceptar.Visible = Permiso.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 211, 4)
            Else
                cmdAceptar.Visible = Permiso.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 211, 2)
            End If
            cmdBorrar.Visible = Permiso.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 5, 211, 3)
        End If

        Permiso = Nothing

    End Sub

    ''' <summary>
    ''' ValidaPermisos runs first so an unauthorised user is redirected before any record is loaded.
    ''' Setup happens only on the first request: edit mode relabels the accept button, locks the key
    ''' and loads the record, while new mode fills in the session company. Postbacks skip this
    ''' block, so the click handlers work on the posted values.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Not (Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDTipoContenedor") = "0" And Request.QueryString.Get("IDNave") = "0" And Request.QueryString.Get("IDArea") = "0" And Request.QueryString.Get("IDSector") = "0" And Request.QueryString.Get("IDPasillo") = "0" And Request.QueryString.Get("IDLado") = "0" And Request.QueryString.Get("PosXi") = "0" And Request.QueryString.Get("PosXf") = "0" And Request.QueryString.Get("PosYi") = "0" And Request.QueryString.Get("PosYf") = "0") Then
                ' Only the caption changes; the same button and handler serve both add and modify.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' The company key and name are prefilled from the session; Actualiza later reads
                ' txtIDCompania for the new record's key.
                txtIDCompania.Text = Session.Item("Cia")
                txtNombreCompania.Text = Session.Item("CiaDesc")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after Page_Load, so permissions and mode setup are already applied when Actualiza
    ''' decides between add and modify.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()

    End Sub

    ''' <summary>
    ''' Delete uses the query-string key through Elimina, whatever the text boxes currently show.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
