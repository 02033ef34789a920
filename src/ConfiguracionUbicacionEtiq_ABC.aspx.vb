Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ConfiguracionUbicacionEtiq_ABC
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the row whose key is given by the three query values.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionUbicacionEtiq As New ConfiguracionUbicacionEtiq_Class
        _ConfiguracionUbicacionEtiq.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _ConfiguracionUbicacionEtiq.IDUsoUbicacion = CInt(Page.Request.QueryString.Get("IDUsoUbicacion"))
        _ConfiguracionUbicacionEtiq.IDTipoUbicacion = CInt(Page.Request.QueryString.Get("IDTipoUbicacion"))
        _ConfiguracionUbicacionEtiq.Elimina()
        If _ConfiguracionUbicacionEtiq.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionUbicacionEtiq.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq.aspx")
        End If
        _ConfiguracionUbicacionEtiq = Nothing
    End Sub

    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDUsoUbicacion.Text = Nothing
        txtNombreUsoUbicacion.Text = Nothing
        txtIDTipoUbicacion.Text = Nothing
        txtNombreTipoUbicacion.Text = Nothing
        txtIDEtiqueta.Text = Nothing
        txtNombreEtiqueta.Text = Nothing
    End Sub

    Private Sub Actualiza()
        Dim _ConfiguracionUbicacionEtiq As New ConfiguracionUbicacionEtiq_Class
        ' The label ID must be numeric before any save is attempted.
        Dim _IDEtiqueta As Integer
        If Not Integer.TryParse(txtIDEtiqueta.Text, _IDEtiqueta) Then
            Common_Class.DisplayError(Me, "Etiqueta inválida", False)
            Exit Sub
        End If
        _ConfiguracionUbicacionEtiq.IDEtiqueta = _IDEtiqueta
        ' Modify only when all three query keys are non-zero, as in Page_Load; in any other case
        ' a new row is added.
        If Not (Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDUsoUbicacion") <> "0" And Page.Request.QueryString.Get("IDTipoUbicacion") <> "0") Then
            _ConfiguracionUbicacionEtiq.IDBodega = CLng(txtIDBodega.Text)
            _ConfiguracionUbicacionEtiq.IDUsoUbicacion = CInt(txtIDUsoUbicacion.Text)
            _ConfiguracionUbicacionEtiq.IDTipoUbicacion = CInt(txtIDTipoUbicacion.Text)
            _ConfiguracionUbicacionEtiq.Agrega()
        Else
            ' On modify the key comes from the query, not the text boxes, because the key boxes
            ' are read-only in edit mode; only the label can change.
            _ConfiguracionUbicacionEtiq.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            _ConfiguracionUbicacionEtiq.IDUsoUbicacion = CInt(Page.Request.QueryString.Get("IDUsoUbicacion"))
            _ConfiguracionUbicacionEtiq.IDTipoUbicacion = CInt(Page.Request.QueryString.Get("IDTipoUbicacion"))
            _ConfiguracionUbicacionEtiq.Modifica()
        End If
        If _ConfiguracionUbicacionEtiq.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionUbicacionEtiq.ErrorStr, False)
        Else
            ' After an add the form is cleared for the next entry; after a modify the page reloads
            ' without the query.
            If Not (Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDUsoUbicacion") <> "0" And Page.Request.QueryString.Get("IDTipoUbicacion") <> "0") Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq.aspx")
            End If
        End If
        _ConfiguracionUbicacionEtiq = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded row into the form, with the numeric IDs as text.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionUbicacionEtiq As ConfiguracionUbicacionEtiq_Class)
        txtIDBodega.Text = CStr(_ConfiguracionUbicacionEtiq.IDBodega)
        txtNombreBodega.Text = _ConfiguracionUbicacionEtiq.NombreBodega
        txtIDUsoUbicacion.Text = CStr(_ConfiguracionUbicacionEtiq.IDUsoUbicacion)
        txtNombreUsoUbicacion.Text = _ConfiguracionUbicacionEtiq.NombreUsoUbicacion
        txtIDTipoUbicacion.Text = CStr(_ConfiguracionUbicacionEtiq.IDTipoUbicacion)
        txtNombreTipoUbicacion.Text = _ConfiguracionUbicacionEtiq.NombreTipoUbicacion
        txtIDEtiqueta.Text = CStr(_ConfiguracionUbicacionEtiq.IDEtiqueta)
        txtNombreEtiqueta.Text = _ConfiguracionUbicacionEtiq.NombreEtiqueta
    End Sub

    Private Sub refreshCampos()
        Dim _ConfiguracionUbicacionEtiq As New ConfiguracionUbicacionEtiq_Class
        _ConfiguracionUbicacionEtiq.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _ConfiguracionUbicacionEtiq.IDUsoUbicacion = CInt(Page.Request.QueryString.Get("IDUsoUbicacion"))
        _ConfiguracionUbicacionEtiq.IDTipoUbicacion = CInt(Page.Request.QueryString.Get("IDTipoUbicacion"))
        _ConfiguracionUbicacionEtiq.SeleccionaProceso()
        ' On a failed read the error is shown and the controls stay empty.
        If _ConfiguracionUbicacionEtiq.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionUbicacionEtiq.ErrorStr, False)
        Else
            AsignaControles(_ConfiguracionUbicacionEtiq)
        End If
        _ConfiguracionUbicacionEtiq = Nothing
    End Sub

    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        txtIDEtiqueta.ReadOnly = True
        cmdEtiqueta.Visible = False
    End Sub

    ''' <summary>
    ''' The three IDs identify the row, so they are locked in edit mode, and delete is enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False
        txtIDUsoUbicacion.ReadOnly = True
        cmdUsoUbicacion.Visible = False
        txtIDTipoUbicacion.ReadOnly = True
        cmdTipoUbicacion.Visible = False
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 216) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The edit branch checks permission with 4 and the add branch with 2; a mix of zero
            ' and non-zero keys falls to the add check.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDUsoUbicacion") <> "0" And Page.Request.QueryString.Get("IDTipoUbicacion") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 216, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 216, 2)
            End If
            ' Delete visibility is checked apart from the save button in either mode.
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 216, 3)
        End If

        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs on every request, first load or postback, so a user without access is redirected
        ' before any data is read.
        ValidaPermisos()
        ' Load the stored row only on the first request, so a postback keeps the user's edits for
        ' the click handler, which runs after Load.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            ' Edit mode only when all three keys in the query are non-zero; otherwise the page
            ' stays in add mode with empty fields.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDUsoUbicacion") <> "0" And Page.Request.QueryString.Get("IDTipoUbicacion") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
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
