' Web form page for adding or deleting a record that grants a user access to a nave within a
' bodega. Page_Load checks permissions first. When all three query string keys differ from "0", it
' loads the existing record into locked fields. The accept button calls Usuario, which checks the
' user's type. Non-administrative users go through ValidaUsuario, and the add goes ahead only if
' that user has no permisos yet. Each step creates a new PermisoNave_Class or Usuario_Class and
' checks its Err flag before showing a result.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class PermisoNave_ABC
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only value 1 is named; Usuario compares it with the looked-up IDTipoUsuario.
    ''' </summary>
    Private Enum TipoUsuario
        Administrativo = 1
    End Enum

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

    ''' <summary>
    ''' Deletes using the keys from the query string, not the text boxes. CLng raises an exception
    ''' on non-numeric key text. On success the browser is redirected to the catalog list.
    ''' </summary>
    Private Sub Elimina()
        Dim oPermisoNave As New PermisoNave_Class

        oPermisoNave.IDUsuario = Trim(Request.QueryString.Get("IDUsuario"))
        oPermisoNave.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        oPermisoNave.IDNave = CLng(Request.QueryString.Get("IDNave"))
        oPermisoNave.Elimina()

        If oPermisoNave.Err Then
            Common_Class.DisplayError(Me, oPermisoNave.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/PermisoNave.aspx")
        End If

        oPermisoNave = Nothing
    End Sub

    ''' <summary>
    ''' Called after a successful add so the form is empty for the next entry; the name boxes are
    ''' cleared along with the IDs.
    ''' </summary>
    Private Sub Inicializa()
        txtIDUsuario.Text = Nothing
        txtNombreUsuario.Text = Nothing
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing

        txtIDNave.Text = Nothing
        txtNombreNave.Text = Nothing
    End Sub

    ''' <summary>
    ''' Reads the three keys from the text boxes and adds the record. For example, user "ABC",
    ''' bodega "2", nave "5" becomes IDBodega 2 and IDNave 5 before Agrega runs.
    ''' </summary>
    Private Sub Actualiza()
        Dim oPermisoNave As New PermisoNave_Class

        oPermisoNave.IDUsuario = Trim(txtIDUsuario.Text)
        oPermisoNave.IDBodega = CLng(txtIDBodega.Text)
        oPermisoNave.IDNave = CInt(txtIDNave.Text)
        oPermisoNave.Agrega()

        If oPermisoNave.Err Then
            Common_Class.DisplayError(Me, oPermisoNave.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
            Inicializa()
        End If

        oPermisoNave = Nothing
    End Sub

    ''' <summary>
    ''' Counts existing permisos for this user, with only IDUsuario set. A count of 0 lets Actualiza
    ''' add the record. A count of 1 or more shows the error, which limits an operative user to a
    ''' single nave.
    ''' </summary>
    Private Sub ValidaUsuario()
        Dim oPermisoNave As New PermisoNave_Class
        Dim Cuenta As Double

        oPermisoNave.IDUsuario = Trim(txtIDUsuario.Text)
        Cuenta = oPermisoNave.CuentaPorCondicion(PermisoNave_Class.OpcionCuenta.CuentaPorUsuario)

        If oPermisoNave.Err Then
            Common_Class.DisplayError(Me, oPermisoNave.ErrorStr, False)
        Else
            Select Case Cuenta
                Case 0
                    Actualiza()
                Case Else
                    Common_Class.DisplayError(Me, "El usuario es de tipo operativo no puede tener permiso a más de una nave", False)
            End Select
        End If
        oPermisoNave = Nothing
    End Sub

    Private Sub Usuario()
        'Este metodo valida que EL USUARIO DIGITADO en el TEXTBOX sea administrativo (QUE TIENE PERMISO A VARIAS NAVES
        Dim oUsuario As New Usuario_Class

        ' A type equal to TipoUsuario.Administrativo skips the count check and adds directly; any
        ' other type goes through ValidaUsuario.
        oUsuario.IDUsuario = Trim(txtIDUsuario.Text)
        oUsuario.SeleccionaProceso()

        If oUsuario.Err Then
            Common_Class.DisplayError(Me, oUsuario.ErrorStr, False)
        Else
            If oUsuario.IDTipoUsuario = TipoUsuario.Administrativo Then
                Actualiza()
            Else
                ValidaUsuario()
            End If
        End If
        oUsuario = Nothing
    End Sub

    ''' <summary>
    ''' Numeric keys go through CStr so the text boxes show them as plain numbers.
    ''' </summary>
    Private Sub AsignaControles(ByVal _PermisoNave As PermisoNave_Class)
        txtIDUsuario.Text = _PermisoNave.IDUsuario
        txtNombreUsuario.Text = _PermisoNave.NombreUsuario
        txtIDBodega.Text = CStr(_PermisoNave.IDBodega)
        txtNombreBodega.Text = _PermisoNave.NombreBodega

        txtIDNave.Text = CStr(_PermisoNave.IDNave)
        txtNombreNave.Text = _PermisoNave.NombreNave
    End Sub

    Private Sub refreshCampos()
        Dim oPermisoNave As New PermisoNave_Class

        ' The record is selected by the same three query string keys that Elimina uses.
        oPermisoNave.IDUsuario = Trim(Request.QueryString.Get("IDUsuario"))
        oPermisoNave.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        oPermisoNave.IDNave = CLng(Request.QueryString.Get("IDNave"))

        oPermisoNave.SeleccionaProceso()

        If oPermisoNave.Err Then
            Common_Class.DisplayError(Me, oPermisoNave.ErrorStr, False)
        Else
            AsignaControles(oPermisoNave)
        End If

        oPermisoNave = Nothing
    End Sub

    ''' <summary>
    ''' Edit mode locks the keys and hides the lookup buttons so the record's identity cannot
    ''' change. Accept is disabled and delete stays enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False

        txtIDUsuario.ReadOnly = True
        cmdUsuario.Visible = False

        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False

        txtIDNave.ReadOnly = True
        cmdNave.Visible = False
    End Sub

    Private Sub ValidaPermisos()
        Dim oSeg As New Seguridad_Class

        ' Runs on postbacks before validation.
        If Page.IsPostBack = True Then oSeg.EliminaCookie(Page)

        ' The call without a fourth argument decides access to the whole page; failing it
        ' redirects away.
        If oSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 11) <> True Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Uses the same condition as Page_Load. The fourth argument is 4 when editing an
            ' existing record and 2 when adding a new one.
            If Page.Request.QueryString.Get("IDUsuario") <> "0" And Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDNave") <> "0" Then
                cmdAceptar.Visible = oSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 11, 4)
            Else
                cmdAceptar.Visible = oSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 11, 2)
            End If
            cmdBorrar.Visible = oSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 11, 3)
        End If
        oSeg = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included. Fields are filled only on the
    ''' first load, so values posted back are not overwritten.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            If Page.Request.QueryString.Get("IDUsuario") <> "0" And Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDNave") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Starts the user-type check that leads to Actualiza.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Usuario()

    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
