''' <summary>
''' Web page for adding, viewing and deleting a user-to-role assignment, driven by the IDUsuario and
''' IDRol query-string values. Each load first checks module permissions; on the first request with
''' both values other than "0" it switches to edit mode, locks the key fields and fills them from
''' the stored record. Accept looks up the user's type: administrative users get the role added
''' directly, while any other user gets it only if they have no role yet. Delete removes the record
''' named in the query string and returns to the listing page.
''' </summary>
Public Class UsuarioRol_ABC
    Inherits System.Web.UI.Page

    Private Enum TipoUsuario
        Administrativo = 1
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Debe modificarse usando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes using the query-string keys, not the text boxes, so it works even though those
    ''' fields are read-only in edit mode; on success it redirects to the listing page.
    ''' </summary>
    Private Sub Elimina()

        'Variables
        Dim oUsuarioRol As New UsuarioRol_Class

        With oUsuarioRol

            'Propiedades
            .IDUsuario = Trim(Page.Request.QueryString.Get("IDUsuario"))
            ' CLng rounds before CInt narrows, so "3.5" becomes 4; text that is not numeric throws
            ' and is not caught here.
            .IDRol = CInt(CLng(Page.Request.QueryString.Get("IDRol")))

            'Metodos
            .Elimina()

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
                'Redirect
                Response.Redirect("/LORSANIX/Catalogos/UsuarioRol.aspx")
            End If

        End With

        'Object Clean Up
        oUsuarioRol = Nothing

    End Sub

    ''' <summary>
    ''' Clears all four fields after a successful add so the form is ready for a new entry.
    ''' </summary>
    Private Sub Inicializa()
        'Inicialza
        txtIDUsuario.Text = Nothing
        txtNombreUsuario.Text = Nothing
        txtIDRol.Text = Nothing
        txtNombreRol.Text = Nothing
    End Sub

    ''' <summary>
    ''' Always calls Agrega, never an update method; in edit mode Accept is disabled, so this path
    ''' only runs when adding.
    ''' </summary>
    Private Sub Actualiza()

        'Variables
        Dim oUsuarioRol As New UsuarioRol_Class

        With oUsuarioRol

            'Propiedades
            .IDUsuario = Trim(txtIDUsuario.Text)
            .IDRol = CInt(CLng(txtIDRol.Text))

            'Metodos
            .Agrega()

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                'Inicialza campos
                Inicializa()
            End If

        End With

        'Object CleanUp
        oUsuarioRol = Nothing

    End Sub

    ''' <summary>
    ''' Reached only for non-administrative users; it counts the roles the user already holds and
    ''' adds the new one only when that count is zero.
    ''' </summary>
    Private Sub ValidaUsuario()

        'Variables
        Dim oUsuarioRol As New UsuarioRol_Class
        Dim dblCuenta As Double

        With oUsuarioRol
            'propiedades
            .IDUsuario = Trim(txtIDUsuario.Text)
            'Metodos
            dblCuenta = .CuentaPorCondicion(UsuarioRol_Class.OpcionCuenta.CuentaPorUsuario)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                ' A user with one existing role gets a count of 1 and is refused with the error
                ' message below.
                If dblCuenta = 0 Then
                    Actualiza()
                Else
                    Common_Class.DisplayError(Me, "El usuario es de tipo operativo no puede tener más de un rol")
                End If
            End If
        End With
        oUsuarioRol = Nothing
    End Sub

    ''' <summary>
    ''' First step of Accept: it loads the user record to read its type before deciding which add
    ''' path to take.
    ''' </summary>
    Private Sub Usuario()

        'Variables
        Dim objUsuario As New Usuario_Class

        With objUsuario
            'Propiedades
            .IDUsuario = Trim(txtIDUsuario.Text)
            'Metodos
            .SeleccionaProceso()

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                If .IDTipoUsuario = TipoUsuario.Administrativo Then
                    Actualiza()
                Else
                    ValidaUsuario()
                End If
            End If
        End With

        ' ObjectClearup
        objUsuario = Nothing
    End Sub

    Private Sub AsignaControles(ByVal _UsuarioRol As UsuarioRol_Class)

        'Asigna
        With _UsuarioRol
            txtIDUsuario.Text = .IDUsuario
            txtNombreUsuario.Text = .NombreUsuario
            txtIDRol.Text = CStr(.IDRol)
            txtNombreRol.Text = .NombreRol
        End With
    End Sub

    ''' <summary>
    ''' Loads the record named by the query-string keys and copies its values, including the user
    ''' and role names, into the form fields.
    ''' </summary>
    Private Sub refreshCampos()

        'Variables
        Dim oUsuarioRol As New UsuarioRol_Class

        With oUsuarioRol
            'propiedades
            .IDUsuario = Trim(Page.Request.QueryString.Get("IDUsuario"))
            .IDRol = CInt(CLng(Page.Request.QueryString.Get("IDRol")))
            'Metodos
            .SeleccionaProceso()

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                'Asigna propiedades del nivel medias a controles
                AsignaControles(oUsuarioRol)
            End If

        End With

        'Destuye el objeto
        oUsuarioRol = Nothing
    End Sub

    ''' <summary>
    ''' In edit mode the key fields are read-only and their picker buttons are hidden. Accept is
    ''' disabled, so the browser does not submit it, leaving Delete as the only action.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdAceptar.Disabled = True
        cmdBorrar.Disabled = False
        txtIDUsuario.ReadOnly = True
        cmdUsuario.Visible = False
        txtIDRol.ReadOnly = True
        cmdRol.Visible = False
    End Sub

    ''' <summary>
    ''' Runs on every request before any other work. If the base check fails, the user is redirected
    ''' away; otherwise each button's visibility comes from a separate Valida call that differs only
    ''' in its last argument.
    ''' </summary>
    Private Sub ValidaPermisos()
        'Objetos
        Dim intRolModulo As New Seguridad_Class

        'Eliminar Cookie
        If Page.IsPostBack = True Then
            intRolModulo.EliminaCookie(Page)
        End If

        'Valida acceso
        If intRolModulo.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 8) = False Then
            'Cambiamos el Formulario de liga a una pagina denegada
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' A missing parameter returns Nothing, which VB compares as an empty string, so it
            ' also counts as different from "0" and selects the edit check.
            If Page.Request.QueryString.Get("IDUsuario") <> "0" And Page.Request.QueryString.Get("IDRol") <> "0" Then
                'Actualizar
                cmdAceptar.Visible = intRolModulo.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 8, 4)
            Else
                'Agregar
                cmdAceptar.Visible = intRolModulo.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 8, 2)
            End If
            cmdBorrar.Visible = intRolModulo.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 8, 3)
        End If

        intRolModulo = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name

            ' Uses the same two-key test as ValidaPermisos, so the button check and edit mode
            ' always agree.
            If Page.Request.QueryString.Get("IDUsuario") <> "0" And Page.Request.QueryString.Get("IDRol") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Accept never adds directly; Usuario decides whether the user-type rule applies first.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Usuario()

    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
