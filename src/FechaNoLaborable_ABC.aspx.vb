' Adds, edits or deletes one non-working date chosen by the IDFechaNoLaborable query-string value,
' where "0" means a new record. ValidaPermisos runs on every request and sets which buttons
' appear. On the first request, Page_Load either loads the existing record or proposes the next ID
' through Maximo. cmdAceptar validates the date and calls Actualiza, and cmdBorrar calls Elimina.
' Successful edits and deletes return to the list page, while a successful add clears the form for
' another entry.
Option Explicit On


Public Class FechaNoLaborable_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaNoLaborable As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaNoLaborable As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes by the query-string ID, not txtID. The page leaves only on success, so a failure is
    ''' reported on this form.
    ''' </summary>
    Private Sub Elimina()
        Dim DocumentType As New FechaNoLaborable_Class

        DocumentType.IDFechaNoLaborable = CInt(Page.Request.QueryString.Get("IDFechaNoLaborable"))
        DocumentType.Elimina()

        If DocumentType.Err Then
                Common_Class.DisplayError(Me, DocumentType.ErrorStr)
            Else
                Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
        Response.Redirect("/LORSANIX/Catalogos/FechaNoLaborable.aspx")
            End If

            DocumentType = Nothing
    End Sub

    ''' <summary>
    ''' In add mode the key comes from txtID, the number Maximo proposed. In edit mode it comes from
    ''' the query string.
    ''' </summary>
    Private Sub Actualiza()
        Dim DocumentType As New FechaNoLaborable_Class

        DocumentType.FechaNoLaborable = ConvierteFecha(txtFechaNoLaborable.Text.Trim)

        If Page.Request.QueryString.Get("IDFechaNoLaborable") = "0" Then
            DocumentType.IDFechaNoLaborable = CInt(txtID.Text)
            DocumentType.Agrega()
        Else
            DocumentType.IDFechaNoLaborable = CInt(Page.Request.QueryString.Get("IDFechaNoLaborable"))
            DocumentType.Modifica()
        End If

        If DocumentType.Err Then
            Common_Class.DisplayError(Me, DocumentType.ErrorStr)
        Else
            ' After an add the form stays open: the fields are cleared and Maximo proposes a fresh
            ' key for the next entry.
            If Page.Request.QueryString.Get("IDFechaNoLaborable") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                txtID.Text = Nothing
                txtFechaNoLaborable.Text = Nothing
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/FechaNoLaborable.aspx")
            End If
        End If

        DocumentType = Nothing
    End Sub

    ''' <summary>
    ''' Proposes the next key as the current maximum plus one, for example 41 gives 42. On error,
    ''' txtID keeps its previous text.
    ''' </summary>
    Private Sub Maximo()
        Dim DocumentType As New FechaNoLaborable_Class
        Dim _Valor As Long

        _Valor = DocumentType.Maximo

        If DocumentType.Err Then
            Common_Class.DisplayError(Me, DocumentType.ErrorStr)
            GoTo HandleExit
        End If

        txtID.Text = CStr(_Valor + 1)

HandleExit:
        DocumentType = Nothing

    End Sub

    ''' <summary>
    ''' Fills the form from the stored record and makes txtID read-only so the key cannot change.
    ''' </summary>
    Private Sub refreshCampos()
        Dim DocumentType As New FechaNoLaborable_Class

        DocumentType.IDFechaNoLaborable = CInt(Page.Request.QueryString.Get("IDFechaNoLaborable"))
        DocumentType.SeleccionaProceso()

        If DocumentType.Err Then
            Common_Class.DisplayError(Me, DocumentType.ErrorStr)
        Else
            txtID.Text = CStr(DocumentType.IDFechaNoLaborable)
            txtFechaNoLaborable.Text = ConvierteFecha(DocumentType.FechaNoLaborable)
            txtID.ReadOnly = True
        End If

        DocumentType = Nothing
    End Sub

    ''' <summary>
    ''' The extra Valida argument depends on mode: 4 decides cmdAceptar when editing, 2 when adding,
    ''' and 3 decides cmdBorrar in both.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class

        If Page.IsPostBack Then
            seg.EliminaCookie(Page)
        End If

        If Not seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 124) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDFechaNoLaborable") <> "0" Then
                cmdAceptar.Visible = seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 124, 4)
            Else
                cmdAceptar.Visible = seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 124, 2)
            End If

            cmdBorrar.Visible = seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 124, 3)
        End If

        seg = Nothing
    End Sub

    ''' <summary>
    ''' Any ID other than "0" means edit mode, which relabels the button, locks the key, enables
    ''' deleting and loads the record. This runs only once, so postbacks keep what the user typed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            If Page.Request.QueryString.Get("IDFechaNoLaborable") <> "0" Then
                cmdAceptar.Value = "Modificar"
                Common_Class.NoEditable(txtID)
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing is saved unless ValidaFecha accepts the trimmed text. Otherwise an error is shown
    ''' and the form is left as typed.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        If ValidaFecha(txtFechaNoLaborable.Text.Trim) Then
            Actualiza()
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha no laborable es incorrecto")
        End If

    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
