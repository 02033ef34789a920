''' <summary>
''' Web form page that adds, edits or deletes one record kept by CreaKardexAjuste_Class, keyed by
''' IDBodega, IDCompania and IDTipoTransaccion from the query string, where all three equal to "0"
''' means a new record. Page_Load first checks permissions, then on the first request fills the Tipo
''' combo and either locks the keys and loads the stored record, or takes the company from the
''' session. The accept button goes to Actualiza and the delete button to Elimina. Each of them
''' builds a fresh CreaKardexAjuste_Class, sets its keys, calls one operation, and reads Err and
''' ErrorStr to decide between an error message and success handling.
''' </summary>
Public Class CreaKardexAjuste_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record whose keys come from the query string, not from the text boxes. On
    ''' success it sends the user back to the catalog list page.
    ''' </summary>
    Private Sub Elimina()

        Dim CreaKardexAjuste As New CreaKardexAjuste_Class

        CreaKardexAjuste.IDBodega = Request.QueryString.Get("IDBodega")
        CreaKardexAjuste.IDCompania = Request.QueryString.Get("IDCompania")
        CreaKardexAjuste.IDTipoTransaccion = Request.QueryString.Get("IDTipoTransaccion")

        CreaKardexAjuste.Elimina()

        If CreaKardexAjuste.Err Then
            Common_Class.DisplayError(Me, CreaKardexAjuste.ErrorStr, 0)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", 0)
            Response.Redirect("/LORSANIX/Catalogos/CreaKardexAjuste.aspx")
        End If

        CreaKardexAjuste = Nothing

    End Sub

#Region "Inicializa"
    ''' <summary>
    ''' Clears the fields after a successful add so another record can be entered. The company boxes
    ''' are left untouched, so the session company stays filled in.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDTipoTransaccion.Text = Nothing
        txtNombreTipoTransaccion.Text = Nothing
        ddlTipo.SelectedIndex = 0
    End Sub
#End Region

#Region "Actualiza"
    Private Sub Actualiza()

        Dim CreaKardexAjuste As New CreaKardexAjuste_Class

        ' Tipo is taken from the combo for both add and modify.
        CreaKardexAjuste.Tipo = Trim(ddlTipo.SelectedValue)

        ' Only when all three query keys are "0" does this add a record, with the keys taken from
        ' the text boxes. Any other mix, even one where only some keys are "0", modifies the
        ' record named by the query string.
        If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDTipoTransaccion") = "0" Then
            CreaKardexAjuste.IDBodega = txtIDBodega.Text
            CreaKardexAjuste.IDCompania = txtIDCompania.Text
            CreaKardexAjuste.IDTipoTransaccion = txtIDTipoTransaccion.Text
            CreaKardexAjuste.Agrega()
        Else
            CreaKardexAjuste.IDBodega = Request.QueryString.Get("IDBodega")
            CreaKardexAjuste.IDCompania = Request.QueryString.Get("IDCompania")
            CreaKardexAjuste.IDTipoTransaccion = Request.QueryString.Get("IDTipoTransaccion")
            CreaKardexAjuste.Modifica()
        End If

        If CreaKardexAjuste.Err Then
            Common_Class.DisplayError(Me, CreaKardexAjuste.ErrorStr, 0)
        Else
            ' The same test chooses the outcome. An add stays on the page and clears the fields,
            ' while a modify returns to the list page.
            If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDCompania") = "0" And Request.QueryString.Get("IDTipoTransaccion") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", 0)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", 0)
                Response.Redirect("/LORSANIX/Catalogos/CreaKardexAjuste.aspx")
            End If
        End If

        CreaKardexAjuste = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Copies a loaded record into the controls. The combo index is found with BuscaEnCombo by
    ''' matching the stored Tipo.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CreaKardexAjuste As CreaKardexAjuste_Class)

        txtIDBodega.Text = _CreaKardexAjuste.IDBodega
        txtNombreBodega.Text = _CreaKardexAjuste.NombreBodega
        txtIDCompania.Text = _CreaKardexAjuste.IDCompania
        txtNombreCompania.Text = _CreaKardexAjuste.NombreCompania
        txtIDTipoTransaccion.Text = _CreaKardexAjuste.IDTipoTransaccion
        txtNombreTipoTransaccion.Text = _CreaKardexAjuste.NombreTipoTransaccion
        ddlTipo.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipo, _CreaKardexAjuste.Tipo)

    End Sub

#Region "refreshCampos"
    ''' <summary>
    ''' Loads the record for the query string keys through SeleccionaProceso. On error the controls
    ''' are left as they were.
    ''' </summary>
    Private Sub refreshCampos()

        Dim CreaKardexAjuste As New CreaKardexAjuste_Class

        CreaKardexAjuste.IDBodega = Request.QueryString.Get("IDBodega")
        CreaKardexAjuste.IDCompania = Request.QueryString.Get("IDCompania")
        CreaKardexAjuste.IDTipoTransaccion = Request.QueryString.Get("IDTipoTransaccion")

        CreaKardexAjuste.SeleccionaProceso()

        If CreaKardexAjuste.Err Then
            Common_Class.DisplayError(Me, CreaKardexAjuste.ErrorStr, 0)
        Else
            AsignaControles(CreaKardexAjuste)
        End If

        CreaKardexAjuste = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Edit mode enables delete, makes the key boxes read-only and hides their lookup buttons, so
    ''' an edit cannot change the record's key.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False
        txtIDCompania.ReadOnly = True
        txtIDTipoTransaccion.ReadOnly = True
        cmdTipoTransaccion.Visible = False
    End Sub

#Region "ValidaPermisos"
    Private Sub ValidaPermisos()

        Dim Seguridad As New Seguridad_Class

        If IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        ' The base check with 1, 5, 192 decides access, and failing it redirects to the invalid
        ' access page. A trailing 4 is checked when all keys are non-zero and a trailing 2
        ' otherwise, and that result sets the accept button's visibility. A trailing 3 sets the
        ' delete button's visibility.
        If Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 192) Then

            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDTipoTransaccion") <> "0" Then
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 192, 4)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 192, 2)
            End If

            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 192, 3)

        Else
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included, before anything else.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            Common_Class.LlenacomboTipoOperacion(Me.ddlTipo)

            ' Edit mode needs all three keys non-zero. Exit Sub skips the new-record branch, which
            ' instead fills the company from the session values Cia and CiaDesc.
            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDTipoTransaccion") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
                Exit Sub
            Else
                txtIDCompania.Text = Session.Item("Cia")
                txtNombreCompania.Text = Session.Item("CiaDesc")
            End If

        End If
    End Sub


    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
