' Runs a web form that adds, edits, views or deletes one destination-range record. The record's
' key is thirteen query-string values, from warehouse and company down to the X/Y start and end
' positions. When all thirteen values are the string "0", the page is in add mode: the keys are
' typed into the text boxes and the company comes from the session. Any other combination is edit
' mode: Page_Load locks the key fields and loads the record through refreshCampos, and Aceptar and
' Borrar send those same query-string keys to RangoDestino_Class. ValidaPermisos runs first on
' every request. Each data method builds a fresh RangoDestino_Class, calls one operation and
' checks its Err flag before showing ErrorStr or a success message.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.WebControl
Imports System.DBNull
Imports System.Drawing.Color
''' <summary>
''' Code-behind for the form. The controls it uses are declared as WithEvents fields at the end of
''' the class and are bound by ID to the page markup.
''' </summary>
Public Class RangoDestino_ABC
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Event Procedures"

    ''' <summary>
    ''' Deletes the record named by the query string, not by the text boxes, so it acts on the
    ''' record the page was opened with. Keys are read here as PosXI, PosXF and so on, while the
    ''' mode test reads PosXi. Both find the same entry because the query-string collection compares
    ''' names case-insensitively.
    ''' </summary>
    Private Sub Elimina()
        Dim RangoDestino As New RangoDestino_Class
        Dim _IDBodega As Integer
        Dim _IDCompania As Integer
        Dim _IDDestino As String
        Dim _IDEstadoCalidad As String
        Dim _IDNave As Integer
        Dim _IDArea As Integer
        Dim _IDSector As Integer
        Dim _IDPasillo As String
        Dim _IDLado As Integer
        Dim _PosXI As Integer
        Dim _PosXF As Integer
        Dim _PosYI As Integer
        Dim _PosYF As Integer

        ' CInt throws when a numeric key is not a number, and nothing catches it here, so a bad
        ' value fails before any delete is attempted.
        _IDBodega = CInt(Request.QueryString.Get("IDBodega"))
        _IDCompania = CInt(Request.QueryString.Get("IDCompania"))
        _IDDestino = Trim(Request.QueryString.Get("IDDestino"))
        _IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))
        _IDNave = CInt(Request.QueryString.Get("IDNave"))
        _IDArea = CInt(Request.QueryString.Get("IDArea"))
        _IDSector = CInt(Request.QueryString.Get("IDSector"))
        _IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
        _IDLado = CInt(Request.QueryString.Get("IDLado"))
        _PosXI = CInt(Request.QueryString.Get("PosXI"))
        _PosXF = CInt(Request.QueryString.Get("PosXF"))
        _PosYI = CInt(Request.QueryString.Get("PosYI"))
        _PosYF = CInt(Request.QueryString.Get("PosYF"))

        RangoDestino.IDBodega = _IDBodega
        RangoDestino.IDCompania = _IDCompania
        RangoDestino.IDDestino = _IDDestino
        RangoDestino.IDEstadoCalidad = _IDEstadoCalidad
        RangoDestino.IDNave = _IDNave
        RangoDestino.IDArea = _IDArea
        RangoDestino.IDSector = _IDSector
        RangoDestino.IDPasillo = _IDPasillo
        RangoDestino.IDLado = _IDLado
        RangoDestino.PosXI = _PosXI
        RangoDestino.PosXF = _PosXF
        RangoDestino.PosYI = _PosYI
        RangoDestino.PosYF = _PosYF

        RangoDestino.Elimina()
        ' The class reports failure through Err and ErrorStr rather than by throwing, so the
        ' result must be checked before success is shown.
        If RangoDestino.Err Then
            DisplayError(Me, RangoDestino.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            ' On success the user is sent back to the catalog list, since the deleted record can
            ' no longer be shown.
            Response.Redirect("/LORSANIX/Catalogos/RangoDestino.aspx")
        End If

        RangoDestino = Nothing
    End Sub

    ''' <summary>
    ''' Empties the form after a successful add so another record can be entered. The company ID and
    ''' name boxes are not cleared, so the company filled in from the session at first load stays in
    ''' place for the next entry.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDDestino.Text = Nothing
        txtNombreDestino.Text = Nothing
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
    ''' Saves the form. In add mode the key comes from the text boxes and Agrega is called.
    ''' Otherwise the key comes from the query string and Modifica is called, so an edit changes
    ''' only what the object takes besides the key, such as the priority.
    ''' </summary>
    Private Sub Actualiza()

        Dim RangoDestino As New RangoDestino_Class

        ' Priority is read first because both modes need it. Text that is not numeric makes CInt
        ' throw before any save. Fractional text is rounded to even, so "2.5" becomes 2 and "3.5"
        ' becomes 4.
        RangoDestino.Prioridad = CInt(txtPrioridad.Text)

        ' The thirteen-way test uses And, not AndAlso, so every key is read. A missing key
        ' compares as not equal to "0", which puts the page in edit mode.
        If Request.QueryString.Get("IDBodega") = "0" And _
        (Request.QueryString.Get("IDCompania") = "0") And _
        (Request.QueryString.Get("IDDestino") = "0") And _
        (Request.QueryString.Get("IDEstadoCalidad") = "0") And _
        (Request.QueryString.Get("IDNave") = "0") And _
        (Request.QueryString.Get("IDArea") = "0") And _
        (Request.QueryString.Get("IDSector") = "0") And _
        (Request.QueryString.Get("IDPasillo") = "0") And _
        (Request.QueryString.Get("IDLado") = "0") And _
        (Request.QueryString.Get("PosXi") = "0") And _
        (Request.QueryString.Get("PosXf") = "0") And _
        (Request.QueryString.Get("PosYi") = "0") And _
        (Request.QueryString.Get("PosYf") = "0") Then

            'Agrega
            RangoDestino.IDBodega = CInt(txtIDBodega.Text)
            RangoDestino.IDCompania = CInt(txtIDCompania.Text)
            RangoDestino.IDDestino = Trim(txtIDDestino.Text)
            ' The quality-state code is upper-cased only in add mode. In edit mode it is passed
            ' exactly as it arrived in the query string.
            RangoDestino.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper()
            RangoDestino.IDNave = CInt(txtIDNave.Text)
            RangoDestino.IDArea = CInt(txtIDArea.Text)
            RangoDestino.IDSector = CInt(txtIDSector.Text)
            RangoDestino.IDPasillo = Trim(txtIDPasillo.Text)
            RangoDestino.IDLado = CInt(txtIDLado.Text)
            RangoDestino.PosXI = CInt(txtPosXi.Text)
            RangoDestino.PosXF = CInt(txtPosXf.Text)
            RangoDestino.PosYI = CInt(txtPosYi.Text)
            RangoDestino.PosYF = CInt(txtPosYf.Text)
            RangoDestino.Agrega()
        Else
            'Modifica
            RangoDestino.IDBodega = CInt(Request.QueryString.Get("IDBodega"))
            RangoDestino.IDCompania = CInt(Request.QueryString.Get("IDCompania"))
            RangoDestino.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
            RangoDestino.IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))
            RangoDestino.IDNave = CInt(Request.QueryString.Get("IDNave"))
            RangoDestino.IDArea = CInt(Request.QueryString.Get("IDArea"))
            RangoDestino.IDSector = CInt(Request.QueryString.Get("IDSector"))
            RangoDestino.IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
            RangoDestino.IDLado = CInt(Request.QueryString.Get("IDLado"))
            RangoDestino.PosXI = CInt(Request.QueryString.Get("PosXi"))
            RangoDestino.PosXF = CInt(Request.QueryString.Get("PosXf"))
            RangoDestino.PosYI = CInt(Request.QueryString.Get("PosYi"))
            RangoDestino.PosYF = CInt(Request.QueryString.Get("PosYf"))
            RangoDestino.Modifica()
        End If
        If RangoDestino.Err Then
            DisplayError(Me, RangoDestino.ErrorStr, False)
        Else
            ' The mode test is repeated to choose what happens next. After an add the form is
            ' cleared and stays open for the next record; after an edit the user returns to the
            ' catalog list.
            If Request.QueryString.Get("IDBodega") = "0" And _
           (Request.QueryString.Get("IDCompania") = "0") And _
           (Request.QueryString.Get("IDDestino") = "0") And _
           (Request.QueryString.Get("IDEstadoCalidad") = "0") And _
           (Request.QueryString.Get("IDNave") = "0") And _
           (Request.QueryString.Get("IDArea") = "0") And _
           (Request.QueryString.Get("IDSector") = "0") And _
           (Request.QueryString.Get("IDPasillo") = "0") And _
           (Request.QueryString.Get("IDLado") = "0") And _
           (Request.QueryString.Get("PosXi") = "0") And _
           (Request.QueryString.Get("PosXf") = "0") And _
           (Request.QueryString.Get("PosYi") = "0") And _
           (Request.QueryString.Get("PosYf") = "0") Then
                DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/RangoDestino.aspx")
            End If
        End If
        RangoDestino = Nothing
    End Sub

    ''' <summary>
    ''' Copies every key and descriptive name of a loaded record into the form. Numeric properties
    ''' are assigned straight to Text and rely on Visual Basic's implicit conversion to string. The
    ''' company boxes are overwritten here too, which happens only in edit mode, the one path that
    ''' calls this.
    ''' </summary>
    Private Sub AsignaControles(ByVal _RangoDestino As RangoDestino_Class)
        txtIDBodega.Text = _RangoDestino.IDBodega
        txtNombreBodega.Text = _RangoDestino.NombreBodega
        txtIDCompania.Text = _RangoDestino.IDCompania
        txtNombreCompania.Text = _RangoDestino.NombreCompania
        txtIDDestino.Text = _RangoDestino.IDDestino
        txtNombreDestino.Text = _RangoDestino.NombreDestino
        txtIDEstadoCalidad.Text = _RangoDestino.IDEstadoCalidad
        txtNombreEstadoCalidad.Text = _RangoDestino.NombreEstadoCalidad
        txtIDNave.Text = _RangoDestino.IDNave
        txtNombreNave.Text = _RangoDestino.NombreNave
        txtIDArea.Text = _RangoDestino.IDArea
        txtNombreArea.Text = _RangoDestino.NombreArea
        txtIDSector.Text = _RangoDestino.IDSector
        txtNombreSector.Text = _RangoDestino.NombreSector
        txtIDPasillo.Text = _RangoDestino.IDPasillo
        txtNombrePasillo.Text = _RangoDestino.NombrePasillo
        txtIDLado.Text = _RangoDestino.IDLado
        txtPosXi.Text = _RangoDestino.PosXI
        txtPosXf.Text = _RangoDestino.PosXF
        txtPosYi.Text = _RangoDestino.PosYI
        txtPosYf.Text = _RangoDestino.PosYF
        txtPrioridad.Text = _RangoDestino.Prioridad
    End Sub

    ''' <summary>
    ''' Loads the record named by the query string through SeleccionaProceso and shows it. Page_Load
    ''' calls it only in edit mode and only on the first request, so later values come from that
    ''' load plus the user's own edits.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _IDBodega As Integer
        Dim _IDCompania As Integer
        Dim _IDDestino As String
        Dim _IDEstadoCalidad As String
        Dim _IDNave As Integer
        Dim _IDArea As Integer
        Dim _IDSector As Integer
        Dim _IDPasillo As String
        Dim _IDLado As Integer
        Dim _PosXI As Integer
        Dim _PosXF As Integer
        Dim _PosYI As Integer
        Dim _PosYF As Integer

        _IDBodega = CInt(Request.QueryString.Get("IDBodega"))
        _IDCompania = CInt(Request.QueryString.Get("IDCompania"))
        _IDDestino = Trim(Request.QueryString.Get("IDDestino"))
        _IDEstadoCalidad = Trim(Request.QueryString.Get("IDEstadoCalidad"))
        _IDNave = CInt(Request.QueryString.Get("IDNave"))
        _IDArea = CInt(Request.QueryString.Get("IDArea"))
        _IDSector = CInt(Request.QueryString.Get("IDSector"))
        _IDPasillo = Trim(Request.QueryString.Get("IDPasillo"))
        _IDLado = CInt(Request.QueryString.Get("IDLado"))
        _PosXI = CInt(Request.QueryString.Get("PosXI"))
        _PosXF = CInt(Request.QueryString.Get("PosXF"))
        _PosYI = CInt(Request.QueryString.Get("PosYI"))
        _PosYF = CInt(Request.QueryString.Get("PosYF"))

        Dim RangoDestino As New RangoDestino_Class
        RangoDestino.IDBodega = _IDBodega
        RangoDestino.IDCompania = _IDCompania
        RangoDestino.IDDestino = _IDDestino
        RangoDestino.IDEstadoCalidad = _IDEstadoCalidad
        RangoDestino.IDNave = _IDNave
        RangoDestino.IDArea = _IDArea
        RangoDestino.IDSector = _IDSector
        RangoDestino.IDPasillo = _IDPasillo
        RangoDestino.IDLado = _IDLado
        RangoDestino.PosXI = _PosXI
        RangoDestino.PosXF = _PosXF
        RangoDestino.PosYI = _PosYI
        RangoDestino.PosYF = _PosYF

        RangoDestino.SeleccionaProceso()
        ' On error only the message is shown and the controls stay empty. Otherwise the loaded
        ' values fill them.
        If RangoDestino.Err Then
            DisplayError(Me, RangoDestino.ErrorStr, False)
        Else
            AsignaControles(RangoDestino)
        End If
        RangoDestino = Nothing
    End Sub

    ''' <summary>
    ''' Read-only view for a query string carrying Detalle=SI. Both action buttons are hidden, and
    ''' the priority, the one field still editable in edit mode, is locked too.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        NoEditable(txtPrioridad)
    End Sub

    ''' <summary>
    ''' Prepares edit mode. Every key field is locked and its lookup button hidden, because the key
    ''' identifies the record being changed, and Actualiza and Elimina take it from the query string
    ''' anyway.
    ''' </summary>
    Private Sub InhabilitaModifica()
        ' Enables the delete button, which applies once an existing record is open.
        cmdBorrar.Disabled = False
        NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        NoEditable(txtIDCompania)
        NoEditable(txtIDDestino)
        cmdDestino.Visible = False
        NoEditable(txtIDEstadoCalidad)
        cmdEstadoCalidad.Visible = False
        NoEditable(txtIDNave)
        cmdNave.Visible = False
        NoEditable(txtIDArea)
        cmdArea.Visible = False
        NoEditable(txtIDSector)
        cmdSector.Visible = False
        NoEditable(txtIDPasillo)
        cmdPasillo.Visible = False
        NoEditable(txtIDLado)
        cmdLado.Visible = False
        NoEditable(txtPosXi)
        NoEditable(txtPosXf)
        NoEditable(txtPosYi)
        NoEditable(txtPosYf)

        ' The view-only check runs after the locking above, so a detail view ends with every field
        ' locked and no action buttons.
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' Checks the user's role against this catalog on every request, postbacks included. A user
    ''' without general access is redirected away. Otherwise Aceptar is shown only if the role may
    ''' modify (edit mode) or add (add mode), and Borrar only if it may delete.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        If (IsPostBack) Then
            Seguridad.EliminaCookie(Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, _
                                Session("Rol"), _
                                Sistemas.LORSANIX, SubSistemas.Catalogos, _
                               Catalogos.RangoDestino) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' This is the same thirteen-key test as in Actualiza, negated. True means edit mode,
            ' so the Modificar right decides whether Aceptar is visible.
            If Not (Request.QueryString.Get("IDBodega") = "0" And _
            (Request.QueryString.Get("IDCompania") = "0") And _
            (Request.QueryString.Get("IDDestino") = "0") And _
            (Request.QueryString.Get("IDEstadoCalidad") = "0") And _
            (Request.QueryString.Get("IDNave") = "0") And _
            (Request.QueryString.Get("IDArea") = "0") And _
            (Request.QueryString.Get("IDSector") = "0") And _
            (Request.QueryString.Get("IDPasillo") = "0") And _
            (Request.QueryString.Get("IDLado") = "0") And _
            (Request.QueryString.Get("PosXi") = "0") And _
            (Request.QueryString.Get("PosXf") = "0") And _
            (Request.QueryString.Get("PosYi") = "0") And _
            (Request.QueryString.Get("PosYf") = "0")) Then
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), Sistemas.LORSANIX, SubSistemas.Catalogos, Catalogos.RangoDestino, Acciones.Modificar)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), Sistemas.LORSANIX, SubSistemas.Catalogos, Catalogos.RangoDestino, Acciones.Agregar)
            End If

            ' Delete rights are checked regardless of mode.
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), Sistemas.LORSANIX, SubSistemas.Catalogos, Catalogos.RangoDestino, Acciones.Borrar)
        End If
        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked before anything else, so an unauthorized user is redirected before
    ''' any record is read. Setup runs only on the first request. On postbacks the controls keep
    ''' their posted values and the button handlers do the work.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Not (Request.QueryString.Get("IDBodega") = "0" And _
            (Request.QueryString.Get("IDCompania") = "0") And _
            (Request.QueryString.Get("IDDestino") = "0") And _
            (Request.QueryString.Get("IDEstadoCalidad") = "0") And _
            (Request.QueryString.Get("IDNave") = "0") And _
            (Request.QueryString.Get("IDArea") = "0") And _
            (Request.QueryString.Get("IDSector") = "0") And _
            (Request.QueryString.Get("IDPasillo") = "0") And _
            (Request.QueryString.Get("IDLado") = "0") And _
            (Request.QueryString.Get("PosXi") = "0") And _
            (Request.QueryString.Get("PosXf") = "0") And _
            (Request.QueryString.Get("PosYi") = "0") And _
            (Request.QueryString.Get("PosYf") = "0")) Then
                ' In edit mode the accept button is relabelled, the key fields are locked and then
                ' the record is loaded. InhabilitaModifica may hide buttons that ValidaPermisos
                ' has just shown, so it must run after it.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' In add mode the company is taken from the session. That fills txtIDCompania,
                ' which Actualiza reads as the company key of the new record.
                txtIDCompania.Text = CStr(Session("Cia"))
                txtNombreCompania.Text = CStr(Session("CiaDesc"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accept either adds or modifies, depending on the mode derived from the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Delete acts on the key from the query string, whatever the text boxes show.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' Server text boxes bound by ID to the markup. The ID boxes hold key values, and the Nombre
    ''' boxes hold the matching descriptions filled in by AsignaControles.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosXi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosXf As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYi As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosYf As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label

#End Region
    ''' <summary>
    ''' HTML input buttons running as server controls. cmdAceptar and cmdBorrar raise ServerClick.
    ''' The lookup buttons are only hidden in edit mode.
    ''' </summary>
    Protected WithEvents cmdLado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasillo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstadoCalidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As System.Web.UI.HtmlControls.HtmlInputButton
End Class
