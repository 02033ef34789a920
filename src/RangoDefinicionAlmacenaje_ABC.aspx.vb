''' <summary>
''' Add, change, view and delete page for one storage-rule range. The mode comes from the query
''' string: thirteen key values, all "0" to add, any other mix to change or view, and Detalle=SI for
''' view only.
''' </summary>
Public Class RangoDefinicionAlmacenaje_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDefinicionAlmacenaje As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDefinicionAlmacenaje As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdLado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtPosXi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosXf As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYf As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDefinicionAlmacenaje As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstadoCalidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasillo As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the range named by the query string, not by the textboxes. The textboxes can hold
    ''' edits, but the thirteen keys identify the stored row. On failure the page stays and shows
    ''' Rango.ErrorStr. On success it returns to the range list.
    ''' </summary>
    Private Sub Elimina()
        Dim Rango As New RangoDefinicionAlmacenaje_Class
        ' Query-string lookups in ASP.NET ignore case, so "PosXI" here and "PosXi" in Actualiza
        ' read the same value. A non-numeric key value makes CLng or CInt throw before Elimina is
        ' reached.
        Rango.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        ' The company always comes from the session, never from the IDCompania query value. That
        ' value only takes part in the add-mode test in the other methods.
        Rango.IDCompania = CLng(Session("Cia"))
        Rango.IDDefinicionAlmacenaje = CInt(Page.Request.QueryString.Get("IDDefinicionAlmacenaje"))
        ' The quality-state and aisle keys are text keys. They are trimmed but not upper-cased
        ' here, unlike the add path in Actualiza.
        Rango.IDEstadoCalidad = Trim(Page.Request.QueryString.Get("IDEstadoCalidad"))
        Rango.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
        Rango.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
        Rango.IDSector = CLng(Page.Request.QueryString.Get("IDSector"))
        Rango.IDPasillo = Trim(Page.Request.QueryString.Get("IDPasillo"))
        Rango.IDLado = CInt(Page.Request.QueryString.Get("IDLado"))
        Rango.PosXI = CInt(Page.Request.QueryString.Get("PosXI"))
        Rango.PosXF = CInt(Page.Request.QueryString.Get("PosXF"))
        Rango.PosYI = CInt(Page.Request.QueryString.Get("PosYI"))
        Rango.PosYF = CInt(Page.Request.QueryString.Get("PosYF"))
        Rango.Elimina()
        If Rango.Err Then
            Common_Class.DisplayError(Me, Rango.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' Response.Redirect with only a URL ends the response, so on success the statements
            ' after it in this method do not run.
            Response.Redirect("/LORSANIX/Catalogos/RangoDefinicionAlmacenaje.aspx")
        End If
        Rango = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another range can be entered. The company
    ''' textboxes are left alone, so the session company shown on first load stays on screen.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDDefinicionAlmacenaje.Text = Nothing
        txtNombreDefinicionAlmacenaje.Text = Nothing
        txtIDEstadoCalidad.Text = Nothing
        txtNombreEstadoCalidad.Text = Nothing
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
    ''' Saves the form. The thirteen query-string keys choose between adding a new range from the
    ''' textboxes and changing the range named by the query string. The same test then picks the
    ''' follow-up: clear the form after an add, or go back to the list after a change.
    ''' </summary>
    Private Sub Actualiza()
        Dim Rango As New RangoDefinicionAlmacenaje_Class

        ' Prioridad is converted before the mode test, so a blank or non-numeric priority throws
        ' before anything is saved. CInt rounds halves to even, so "2.5" becomes 2 and "3.5"
        ' becomes 4.
        Rango.Prioridad = CInt(txtPrioridad.Text)
        ' Add mode needs every one of the thirteen keys to equal "0". Any other mix, including a
        ' missing key (read as an empty string, not "0"), goes to Modifica, as in Page_Load and
        ' ValidaPermisos, so an existing range with a zero side or position is changed, not added.
        If _
          CStr(Page.Request.QueryString.Get("IDBodega")) = "0" And _
          CStr(Page.Request.QueryString.Get("IDCompania")) = "0" And _
          CStr(Page.Request.QueryString.Get("IDDefinicionAlmacenaje")) = "0" And _
          CStr(Page.Request.QueryString.Get("IDEstadoCalidad")) = "0" And _
          CStr(Page.Request.QueryString.Get("IDNave")) = "0" And _
          CStr(Page.Request.QueryString.Get("IDArea")) = "0" And _
          CStr(Page.Request.QueryString.Get("IDSector")) = "0" And _
          CStr(Page.Request.QueryString.Get("IDPasillo")) = "0" And _
          CStr(Page.Request.QueryString.Get("IDLado")) = "0" And _
          CStr(Page.Request.QueryString.Get("PosXi")) = "0" And _
          CStr(Page.Request.QueryString.Get("PosXf")) = "0" And _
          CStr(Page.Request.QueryString.Get("PosYi")) = "0" And _
          CStr(Page.Request.QueryString.Get("PosYf")) = "0" Then
            ' Add mode takes every key from the textboxes, which the picker buttons and typed
            ' positions fill. The company again comes from the session.
            Rango.IDBodega = CLng(txtIDBodega.Text)
            Rango.IDCompania = CLng(Session("Cia"))
            Rango.IDDefinicionAlmacenaje = CInt(txtIDDefinicionAlmacenaje.Text)
            ' In add mode the quality-state code is also upper-cased. Typing "ok " therefore
            ' stores "OK".
            Rango.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
            Rango.IDNave = CLng(txtIDNave.Text)
            Rango.IDArea = CLng(txtIDArea.Text)
            Rango.IDSector = CLng(txtIDSector.Text)
            Rango.IDPasillo = Trim(txtIDPasillo.Text)
            Rango.IDLado = CInt(txtIDLado.Text)
            Rango.PosXI = CInt(txtPosXi.Text)
            Rango.PosXF = CInt(txtPosXf.Text)
            Rango.PosYI = CInt(txtPosYi.Text)
            Rango.PosYF = CInt(txtPosYf.Text)
            Rango.Agrega()
        Else
            ' Change mode rebuilds the key from the query string. The key textboxes are locked by
            ' InhabilitaModifica, so Prioridad is the only value the user can alter.
            Rango.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            Rango.IDCompania = CLng(Session("Cia"))
            Rango.IDDefinicionAlmacenaje = CInt(Page.Request.QueryString.Get("IDDefinicionAlmacenaje"))
            Rango.IDEstadoCalidad = Trim(Page.Request.QueryString.Get("IDEstadoCalidad"))
            Rango.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
            Rango.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
            Rango.IDSector = CLng(Page.Request.QueryString.Get("IDSector"))
            Rango.IDPasillo = Trim(Page.Request.QueryString.Get("IDPasillo"))
            Rango.IDLado = CInt(Page.Request.QueryString.Get("IDLado"))
            Rango.PosXI = CInt(Page.Request.QueryString.Get("PosXi"))
            Rango.PosXF = CInt(Page.Request.QueryString.Get("PosXf"))
            Rango.PosYI = CInt(Page.Request.QueryString.Get("PosYi"))
            Rango.PosYF = CInt(Page.Request.QueryString.Get("PosYf"))
            Rango.Modifica()
        End If
        ' Rango.Err and Rango.ErrorStr are read after Agrega or Modifica. A failure leaves the
        ' form as it is so the user can correct it.
        If Rango.Err Then
            Common_Class.DisplayError(Me, Rango.ErrorStr, False)
        Else
            ' Repeats the same thirteen-key test, so the message and next step match the branch
            ' that saved the data.
            If _
             CStr(Page.Request.QueryString.Get("IDBodega")) = "0" And _
             CStr(Page.Request.QueryString.Get("IDCompania")) = "0" And _
             CStr(Page.Request.QueryString.Get("IDDefinicionAlmacenaje")) = "0" And _
             CStr(Page.Request.QueryString.Get("IDEstadoCalidad")) = "0" And _
             CStr(Page.Request.QueryString.Get("IDNave")) = "0" And _
             CStr(Page.Request.QueryString.Get("IDArea")) = "0" And _
             CStr(Page.Request.QueryString.Get("IDSector")) = "0" And _
             CStr(Page.Request.QueryString.Get("IDPasillo")) = "0" And _
             CStr(Page.Request.QueryString.Get("IDLado")) = "0" And _
             CStr(Page.Request.QueryString.Get("PosXi")) = "0" And _
             CStr(Page.Request.QueryString.Get("PosXf")) = "0" And _
             CStr(Page.Request.QueryString.Get("PosYi")) = "0" And _
             CStr(Page.Request.QueryString.Get("PosYf")) = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                ' After an add the page stays in add mode, because the query string is unchanged,
                ' and the fields are emptied for the next entry.
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/RangoDefinicionAlmacenaje.aspx")
            End If
        End If
        Rango = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded range into the form, names included, so the read-only name boxes show what
    ''' each ID refers to. Numeric keys go through CStr. For example, IDLado 2 shows as "2".
    ''' </summary>
    Private Sub AsignaControles(ByVal _RangoDefinicionAlmacenaje As RangoDefinicionAlmacenaje_Class)
        txtIDBodega.Text = CStr(_RangoDefinicionAlmacenaje.IDBodega)
        txtNombreBodega.Text = _RangoDefinicionAlmacenaje.NombreBodega
        txtIDCompania.Text = CStr(_RangoDefinicionAlmacenaje.IDCompania)
        txtNombreCompania.Text = _RangoDefinicionAlmacenaje.NombreCompania
        txtIDDefinicionAlmacenaje.Text = CStr(_RangoDefinicionAlmacenaje.IDDefinicionAlmacenaje)
        txtNombreDefinicionAlmacenaje.Text = _RangoDefinicionAlmacenaje.NombreDefinicionAlmacenaje
        txtIDEstadoCalidad.Text = _RangoDefinicionAlmacenaje.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _RangoDefinicionAlmacenaje.NombreEstadoCalidad
        txtIDNave.Text = CStr(_RangoDefinicionAlmacenaje.IDNave)
        txtNombreNave.Text = _RangoDefinicionAlmacenaje.NombreNave
        txtIDArea.Text = CStr(_RangoDefinicionAlmacenaje.IDArea)
        txtNombreArea.Text = _RangoDefinicionAlmacenaje.NombreArea
        txtIDSector.Text = CStr(_RangoDefinicionAlmacenaje.IDSector)
        txtNombreSector.Text = _RangoDefinicionAlmacenaje.NombreSector
        txtIDPasillo.Text = _RangoDefinicionAlmacenaje.IDPasillo
        txtNombrePasillo.Text = _RangoDefinicionAlmacenaje.NombrePasillo
        txtIDLado.Text = CStr(_RangoDefinicionAlmacenaje.IDLado)
        txtPosXi.Text = CStr(_RangoDefinicionAlmacenaje.PosXI)
        txtPosXf.Text = CStr(_RangoDefinicionAlmacenaje.PosXF)
        txtPosYi.Text = CStr(_RangoDefinicionAlmacenaje.PosYI)
        txtPosYf.Text = CStr(_RangoDefinicionAlmacenaje.PosYF)
        txtPrioridad.Text = CStr(_RangoDefinicionAlmacenaje.Prioridad)
    End Sub

    ''' <summary>
    ''' Loads the range named by the query string into the form. Page_Load calls it only on the
    ''' first request in change or view mode. On postbacks the textboxes keep their values through
    ''' view state. If SeleccionaProceso reports an error, the controls stay empty and the error is
    ''' shown.
    ''' </summary>
    Private Sub refreshCampos()
        Dim Rango As New RangoDefinicionAlmacenaje_Class
        Rango.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        Rango.IDCompania = CLng(Session("Cia"))
        Rango.IDDefinicionAlmacenaje = CInt(Page.Request.QueryString.Get("IDDefinicionAlmacenaje"))
        Rango.IDEstadoCalidad = Trim(Page.Request.QueryString.Get("IDEstadoCalidad"))
        Rango.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
        Rango.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
        Rango.IDSector = CLng(Page.Request.QueryString.Get("IDSector"))
        Rango.IDPasillo = Trim(Page.Request.QueryString.Get("IDPasillo"))
        Rango.IDLado = CInt(Page.Request.QueryString.Get("IDLado"))
        Rango.PosXI = CInt(Page.Request.QueryString.Get("PosXI"))
        Rango.PosXF = CInt(Page.Request.QueryString.Get("PosXF"))
        Rango.PosYI = CInt(Page.Request.QueryString.Get("PosYI"))
        Rango.PosYF = CInt(Page.Request.QueryString.Get("PosYF"))
        ' SeleccionaProceso is called only after all key properties are set. Its result is read
        ' back from the same Rango object through Err and the Nombre and Prioridad properties.
        Rango.SeleccionaProceso()
        If Rango.Err Then
            Common_Class.DisplayError(Me, Rango.ErrorStr, False)
        Else
            AsignaControles(Rango)
        End If
        Rango = Nothing
    End Sub

    ''' <summary>
    ''' View-only mode. It hides both action buttons and locks Prioridad, the one field that
    ''' InhabilitaModifica leaves editable. After both run, nothing on the form can be changed or
    ''' submitted.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtPrioridad)
    End Sub

    ''' <summary>
    ''' Change mode locks every key textbox and hides its picker button. Actualiza and Elimina take
    ''' the key from the query string, so a key edited here would not reach the stored row.
    ''' </summary>
    Private Sub InhabilitaModifica()
        ' Delete is enabled here, but whether it can be seen is still decided by ValidaPermisos.
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega) : cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDCompania)
        Common_Class.NoEditable(txtIDDefinicionAlmacenaje) : cmdDefinicionAlmacenaje.Visible = False
        Common_Class.NoEditable(txtIDEstadoCalidad) : cmdEstadoCalidad.Visible = False
        Common_Class.NoEditable(txtIDNave) : cmdNave.Visible = False
        Common_Class.NoEditable(txtIDArea) : cmdArea.Visible = False
        Common_Class.NoEditable(txtIDSector) : cmdSector.Visible = False
        Common_Class.NoEditable(txtIDPasillo) : cmdPasillo.Visible = False
        Common_Class.NoEditable(txtIDLado) : cmdLado.Visible = False
        Common_Class.NoEditable(txtPosXi)
        Common_Class.NoEditable(txtPosXf)
        Common_Class.NoEditable(txtPosYi)
        Common_Class.NoEditable(txtPosYf)
        ' Detalle=SI only adds to the change-mode locking. View mode therefore still needs a
        ' non-add key in the query string to reach this point.
        If CStr(Page.Request.QueryString.Get("Detalle")) = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, before any other page logic. A user who fails the
    ''' base check is redirected before controls are set up. Otherwise the check is repeated with a
    ''' sixth argument that decides whether each action button shows.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        If Page.IsPostBack Then
            ' On postbacks Seguridad.EliminaCookie runs before the permission check. On the first
            ' request it does not.
            Seguridad.EliminaCookie(Page)
        End If
        If Not (Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 98)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If _
              Not (CStr(Page.Request.QueryString.Get("IDBodega")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDCompania")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDDefinicionAlmacenaje")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDEstadoCalidad")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDNave")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDArea")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDSector")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDPasillo")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDLado")) = "0" And _
              CStr(Page.Request.QueryString.Get("PosXi")) = "0" And _
              CStr(Page.Request.QueryString.Get("PosXf")) = "0" And _
              CStr(Page.Request.QueryString.Get("PosYi")) = "0" And _
              CStr(Page.Request.QueryString.Get("PosYf")) = "0") Then
                ' A change or view request checks permission with 4 as the sixth argument. An add
                ' request, in the Else branch, uses 2. The delete button below always uses 3,
                ' whatever the mode.
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 98, 4)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 98, 2)
            End If
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 98, 3)
        End If
        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' ValidaPermisos runs first, so InhabilitaModifica and InhabilitaDetalle run after the
    ''' permission-based visibility is set. Detail mode can therefore hide buttons the user is
    ''' allowed to use. On postbacks only ValidaPermisos runs here. The click handlers then run
    ''' later in the page life cycle.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If _
              Not (CStr(Page.Request.QueryString.Get("IDBodega")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDCompania")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDDefinicionAlmacenaje")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDEstadoCalidad")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDNave")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDArea")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDSector")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDPasillo")) = "0" And _
              CStr(Page.Request.QueryString.Get("IDLado")) = "0" And _
              CStr(Page.Request.QueryString.Get("PosXi")) = "0" And _
              CStr(Page.Request.QueryString.Get("PosXf")) = "0" And _
              CStr(Page.Request.QueryString.Get("PosYi")) = "0" And _
              CStr(Page.Request.QueryString.Get("PosYf")) = "0") Then
                ' The caption changes only on the first request and then persists. Actualiza
                ' decides add or change from the query string, not from this caption.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' In add mode the company is shown from the session. It is the same value
                ' Actualiza later stores as IDCompania.
                txtIDCompania.Text = CStr(Session("Cia"))
                txtNombreCompania.Text = CStr(Session("CiaDesc"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' All saving goes through Actualiza, which reads the mode again from the query string on this
    ''' postback.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deleting goes through Elimina, which uses the query-string keys and the session company. It
    ''' does not use the form contents.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
