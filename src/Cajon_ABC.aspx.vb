''' <summary>
''' Add, edit, view and delete page for one drawer record, keyed by warehouse, area, aisle, side and
''' drawer number taken from the query string. When all five keys are "0", the form opens empty with
''' default state and lock, and Accept adds a record. When all five are non-zero, the record is
''' loaded, its key fields are locked, and Accept modifies it. Permissions are checked on every
''' request and decide which action buttons appear. Each operation creates a fresh Cajon_Class, sets
''' its keys, calls one method, then reports Err through Common_Class.
''' </summary>
Public Class Cajon_ABC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Key and state fields come in ID/name pairs; the name boxes are filled from lookups or from
    ''' the loaded record.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAreaCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAreaCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasilloCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasilloCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLadoCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCajonCajon As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These lookup buttons are hidden in edit mode, because the keys they would set identify the
    ''' record.
    ''' </summary>
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAreaCajon As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasilloCajon As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLadoCajon As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEstadoCajon As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDBloqueo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBloqueo As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBloqueo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreEstadoCajon As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' A new drawer starts in state 1; InicializaForma writes this value into the state box.
    ''' </summary>
    Private Enum EstadoCajon
        Libre = 1
    End Enum

    ''' <summary>
    ''' A new drawer starts with lock value 1; InicializaForma writes this value into the lock box.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum

    ''' <summary>
    ''' Keys come from the query string, not the text boxes, so the deleted record is the one the
    ''' page was opened for.
    ''' </summary>
    Private Sub Elimina()
        Dim _Cajon As Cajon_Class = New Cajon_Class()
        _Cajon.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        _Cajon.IDAreaCajon = Request.QueryString.Get("IDAreaCajon")
        _Cajon.IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))
        _Cajon.IDLadoCajon = Request.QueryString.Get("IDLadoCajon")
        _Cajon.IDCajon = Request.QueryString.Get("IDCajon")
        _Cajon.Elimina()
        ' On failure the error is shown and the user stays on the page; only success returns to
        ' the list.
        If _Cajon.Err Then
            Common_Class.DisplayError(Me, _Cajon.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/Cajon.aspx")
        End If
        _Cajon = Nothing
    End Sub

    ''' <summary>
    ''' Runs after a successful add, so every box is cleared and then state and lock get their
    ''' defaults again.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDAreaCajon.Text = Nothing
        txtNombreAreaCajon.Text = Nothing
        txtIDPasilloCajon.Text = Nothing
        txtNombrePasilloCajon.Text = Nothing
        txtIDLadoCajon.Text = Nothing
        ' After an add the form is cleared for the next entry, and the next number is computed
        ' unless the user types one.
        txtIDCajon.Text = Nothing
        txtIDEstadoCajon.Text = Nothing
        txtNombreEstadoCajon.Text = Nothing
        txtIDBloqueo.Text = Nothing
        txtNombreBloqueo.Text = Nothing

        InicializaForma()

    End Sub

    ''' <summary>
    ''' Only state and lock are copied here; each caller sets the key fields itself, from the boxes
    ''' or the query string depending on mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Cajon As Cajon_Class)
        _Cajon.IDEstadoCajon = txtIDEstadoCajon.Text
        _Cajon.IDBloqueo = txtIDBloqueo.Text
    End Sub

    ''' <summary>
    ''' Next drawer number is the highest existing number in this warehouse, area, aisle and side
    ''' plus one, e.g. highest 7 gives 8. On error the text box keeps its old value, and that value
    ''' is returned, or 0 when the box is empty.
    ''' </summary>
    Private Function Maximo() As Long
        Dim _Cajon As Cajon_Class = New Cajon_Class()
        Dim lMaximo As Long
        ' CLng needs numeric text, so an empty or non-numeric warehouse, area or side box raises
        ' an exception rather than setting Err.
        _Cajon.IDBodega = CLng(txtIDBodega.Text)
        _Cajon.IDAreaCajon = CLng(txtIDAreaCajon.Text)
        _Cajon.IDPasilloCajon = Trim(txtIDPasilloCajon.Text)
        _Cajon.IDLadoCajon = CLng(txtIDLadoCajon.Text)
        lMaximo = _Cajon.Maximo()
        If _Cajon.Err Then
            Common_Class.DisplayError(Me, _Cajon.ErrorStr, False)
        Else
            ' On success the box now holds the suggested number, so the user sees which number was
            ' used.
            txtIDCajon.Text = lMaximo + 1
        End If
        _Cajon = Nothing

        ' The value is read back from the box, so on error the caller gets the box's previous
        ' content.
        Return Val(txtIDCajon.Text)
    End Function

    ''' <summary>
    ''' Saves the form, adding a record or modifying one depending on the query-string keys.
    ''' </summary>
    Private Sub Actualiza()
        Dim _Cajon As Cajon_Class = New Cajon_Class()
        AsignaPropiedades(_Cajon)
        ' Add mode applies only when all five query keys are exactly "0"; in that case the keys
        ' come from the form's text boxes.
        If Request.QueryString.Get("IDBodega") = "0" And _
               Request.QueryString.Get("IDAreaCajon") = "0" And _
               Request.QueryString.Get("IDPasilloCajon") = "0" And _
               Request.QueryString.Get("IDLadoCajon") = "0" And _
                 Request.QueryString.Get("IDCajon") = "0" Then
            _Cajon.IDBodega = CLng(txtIDBodega.Text)
            _Cajon.IDAreaCajon = txtIDAreaCajon.Text
            _Cajon.IDPasilloCajon = Trim(txtIDPasilloCajon.Text)
            _Cajon.IDLadoCajon = txtIDLadoCajon.Text

            ' The drawer number is computed only when the box is empty; after each successful add,
            ' Inicializa empties it.
            If txtIDCajon.Text <> Nothing Then
                _Cajon.IDCajon = txtIDCajon.Text
            Else
                _Cajon.IDCajon = Maximo()
                ' After a failed lookup the box is still empty and the error is already shown, so
                ' no add is attempted.
                If txtIDCajon.Text = Nothing Then Return
            End If
            _Cajon.Agrega()
        Else
            ' Modify mode takes the keys from the query string, so only state and lock can change;
            ' the key boxes are display-only here.
            _Cajon.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
            _Cajon.IDAreaCajon = CLng(Request.QueryString.Get("IDAreaCajon"))
            _Cajon.IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))
            _Cajon.IDLadoCajon = CLng(Request.QueryString.Get("IDLadoCajon"))
            _Cajon.IDCajon = Request.QueryString.Get("IDCajon")
            _Cajon.Modifica()
        End If

        If _Cajon.Err Then
            Common_Class.DisplayError(Me, _Cajon.ErrorStr, False)
        Else
            ' The same five-key test picks the follow-up: after an add the form is cleared for
            ' another entry, and after a modify the page returns to the list.
            If Request.QueryString.Get("IDBodega") = "0" And _
              Request.QueryString.Get("IDAreaCajon") = "0" And _
              Request.QueryString.Get("IDPasilloCajon") = "0" And _
              Request.QueryString.Get("IDLadoCajon") = "0" And _
                Request.QueryString.Get("IDCajon") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Cajon.aspx")
            End If
        End If
        _Cajon = Nothing
    End Sub

    ''' <summary>
    ''' Copies every field, names included, from a loaded record into the form.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Cajon As Cajon_Class)
        txtIDBodega.Text = _Cajon.IDBodega
        txtNombreBodega.Text = _Cajon.NombreBodega
        txtIDAreaCajon.Text = _Cajon.IDAreaCajon
        txtNombreAreaCajon.Text = _Cajon.NombreAreaCajon
        txtIDPasilloCajon.Text = _Cajon.IDPasilloCajon
        txtNombrePasilloCajon.Text = _Cajon.NombrePasilloCajon
        txtIDLadoCajon.Text = _Cajon.IDLadoCajon
        txtIDCajon.Text = _Cajon.IDCajon
        txtIDEstadoCajon.Text = _Cajon.IDEstadoCajon
        txtNombreEstadoCajon.Text = _Cajon.NombreEstadoCajon
        txtIDBloqueo.Text = _Cajon.IDBloqueo
        txtNombreBloqueo.Text = _Cajon.NombreBloqueo
    End Sub

    ''' <summary>
    ''' Loads the record named by the query-string keys; on error the form is left unfilled.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _Cajon As Cajon_Class = New Cajon_Class()
        _Cajon.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        _Cajon.IDAreaCajon = Request.QueryString.Get("IDAreaCajon")
        _Cajon.IDPasilloCajon = Trim(Request.QueryString.Get("IDPasilloCajon"))
        _Cajon.IDLadoCajon = Request.QueryString.Get("IDLadoCajon")
        _Cajon.IDCajon = Request.QueryString.Get("IDCajon")
        _Cajon.SeleccionaProceso()
        If _Cajon.Err Then
            Common_Class.DisplayError(Me, _Cajon.ErrorStr, False)
        Else
            AsignaControles(_Cajon)
        End If
        _Cajon = Nothing
    End Sub

    ''' <summary>
    ''' Read-only view: both action buttons are hidden and the two editable fields are locked as
    ''' well.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        Common_Class.NoEditable(txtIDEstadoCajon)
        cmdEstadoCajon.Visible = False
        Common_Class.NoEditable(txtIDBloqueo)
        cmdBloqueo.Visible = False
    End Sub

    ''' <summary>
    ''' Edit setup: all key boxes are locked and their lookup buttons hidden, leaving only state and
    ''' lock editable.
    ''' </summary>
    Private Sub InhabilitaModifica()

        ' This only enables Delete; whether it is shown is decided by ValidaPermisos.
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDAreaCajon)
        cmdAreaCajon.Visible = False
        Common_Class.NoEditable(txtIDPasilloCajon)
        cmdPasilloCajon.Visible = False
        Common_Class.NoEditable(txtIDLadoCajon)
        cmdLadoCajon.Visible = False
        Common_Class.NoEditable(txtIDCajon)

        ' Only the exact value "SI" turns the edit form into a read-only detail view.
        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' Sets state and lock to their defaults and fills each name box through readIndex on the
    ''' matching entity table.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDEstadoCajon.Text = EstadoCajon.Libre
        txtNombreEstadoCajon.Text = EntidadC_Class.readIndex(txtIDEstadoCajon.Text, EntidadC_Class.Entidad.EstadoCajon)
        txtIDBloqueo.Text = Bloqueo.SinBloqueo
        txtNombreBloqueo.Text = EntidadABC_Class.readIndex(txtIDBloqueo.Text, EntidadABC_Class.Entidad.Bloqueo)
    End Sub

    ''' <summary>
    ''' Runs on every request, before the form is set up, so the button visibility set here applies
    ''' to posts too.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As Seguridad_Class = New Seguridad_Class()
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If
        ' The five-argument call checks access to the page itself; without it the user is sent to
        ' the invalid-access page.
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 108) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDBodega") <> "0" And _
             Request.QueryString.Get("IDAreaCajon") <> "0" And _
             Request.QueryString.Get("IDPasilloCajon") <> "0" And _
             Request.QueryString.Get("IDLadoCajon") <> "0" And _
              Request.QueryString.Get("IDCajon") <> "0" Then
                ' In edit mode Accept needs the check with extra argument 4; otherwise it needs
                ' the check with 2. Delete always uses 3.
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 108, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 108, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 108, 3)
        End If
        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' The form is filled only on the first request; on postbacks it keeps the values the user
    ''' posted.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The five keys must all be non-zero for edit mode; any other combination gets the
            ' empty add form.
            If Request.QueryString.Get("IDBodega") <> "0" And _
            Request.QueryString.Get("IDAreaCajon") <> "0" And _
            Request.QueryString.Get("IDPasilloCajon") <> "0" And _
             Request.QueryString.Get("IDLadoCajon") <> "0" And _
             Request.QueryString.Get("IDCajon") <> "0" Then
                ' Relabels the Accept button so the user sees it will save changes.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()

                refreshCampos()

            Else
                InicializaForma()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Saving goes through Actualiza, which reads the same query-string keys to choose between add
    ''' and modify.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record named in the query string, whatever the key boxes show.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
