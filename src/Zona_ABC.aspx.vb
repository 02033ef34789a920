#Region " Option statements "
#End Region

#Region " Imports statements "
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
#End Region

Public Class Zona_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlFraccionar As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNmonico As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCodigoArea As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        ' No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub

#End Region

#Region " Procedimientos y funciones "
    ' Elimina la zona de la base de datos:
    Private Sub Elimina()
        Dim o As New Zona_Class()
        o.IDZona = CType(Me.Request.QueryString.Get("IDZona"), Integer)
        o.Elimina()
        ' On error the user stays on the page and sees the message.
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/Zona.aspx")
        End If
        o = Nothing
    End Sub

    'Actualiza o agrega la zona a la base de datos:
    Private Sub Actualiza()
        Dim o As New Zona_Class()
        'Intenta hacer la actualizacion/adición:
        o.Nombre = BuscaEliminaCadena("'", Me.txtNombre.Text.Trim)
        o.Nmonico = BuscaEliminaCadena("'", Me.txtNmonico.Text.Trim)
        o.NombreEstado = Trim(Me.txtNombreEstado.Text)
        o.CodigoArea = Trim(Me.txtCodigoArea.Text)
        ' IDZona "0" in the query string means add mode. Any other value is the ID of the zone
        ' being edited, and it is what gets saved, not the text box.
        If Me.Request.QueryString.Get("IDZona") = "0" Then
            ' In add mode the ID comes from the text box, which holds the proposed ID but can be
            ' edited. A non-numeric value is reported to the user.
            Dim idNuevo As Integer
            If Not Integer.TryParse(Me.txtID.Text, idNuevo) Then
                Common_Class.DisplayError(Me, "El ID debe ser numérico", False)
                Exit Sub
            End If
            o.IDZona = idNuevo
            o.Agrega()
        Else
            o.IDZona = CType(Me.Request.QueryString.Get("IDZona"), Integer)
            o.Modifica()
        End If

        'Display error or success message:
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            If Me.Request.QueryString.Get("IDZona") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                'Limpia los controles:
                Me.txtID.Text = Nothing
                Me.txtNombre.Text = Nothing
                Me.txtNmonico.Text = Nothing
                Me.txtNombreEstado.Text = Nothing
                Me.txtCodigoArea.Text = Nothing
                ' After an add the page stays open, with cleared fields and a freshly proposed ID
                ' for the next entry.
                Me.Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                'Cierra el webform actual y redirecciona al webform de la tabla de archivos:
                Response.Redirect("/LORSANIX/Catalogos/Zona.aspx")
            End If
        End If
        o = Nothing
    End Sub

    ' Obtiene el maximo ID de las zonas y propone el siguiente:
    Private Sub Maximo()
        Dim uw As New Zona_Class()
        Dim m As Long = uw.Maximo()
        If uw.Err Then
            Common_Class.DisplayError(Me, uw.ErrorStr, False)
        Else
            ' Proposes the highest existing ID plus one. For example, a maximum of 17 proposes 18.
            Me.txtID.Text = (m + 1).ToString()
        End If
        uw = Nothing
    End Sub

    'Despliega ROW Principal
    Private Sub refreshCampos()
        Dim dr As New Zona_Class()
        'Prepara datos para pasarlos al método SeleccionaProceso de la clase Zona_Class:
        dr.IDZona = CType(Me.Request.QueryString.Get("IDZona"), Integer)
        'Llama a la función SeleccionaProceso:
        dr.SeleccionaProceso()
        If dr.Err Then
            Common_Class.DisplayError(Me, dr.ErrorStr, False)
        Else
            Me.txtID.Text = CStr(dr.IDZona)
            Me.txtNombre.Text = dr.Nombre
            Me.txtNmonico.Text = dr.Nmonico
            Me.txtNombreEstado.Text = dr.NombreEstado
            Me.txtCodigoArea.Text = dr.CodigoArea
            ' The ID is locked when editing, because the record is identified by the query string.
            Me.txtID.ReadOnly = True
        End If
        dr = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim pm As New Seguridad_Class
        ' On postback the cookie is removed before validating.
        If Page.IsPostBack Then pm.EliminaCookie(Page)
        'Si el usuario no tiene permisos de administrador, entonces no deja modificar el dato:
        If Not pm.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 41) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The extra argument selects the action being checked: 4 for modify, 2 for add, 3 for
            ' delete.
            If Request.QueryString.Get("IDZona") <> "0" Then
                'Permisos de MODIFICACIÓN.
                cmdAceptar.Visible = pm.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 41, 4)
            Else
                'Permisos de AGREGAR.
                cmdAceptar.Visible = pm.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 41, 2)
            End If
            'Permisos de BORRAR.
            cmdBorrar.Visible = pm.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 41, 3)
        End If
        pm = Nothing
    End Sub
#End Region

#Region "Postback"
    ''' <summary>
    ''' Permissions are checked on every request, postbacks included, before the click handlers run,
    ''' so a user without access is redirected before any add, edit or delete happens.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'aqui lo que se ponga estara presente al cargar la pagina
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Me.Request.QueryString.Get("IDZona") <> "0" Then
                Me.cmdAceptar.Value = "Modificar"
                ' Delete is enabled only when editing an existing zone.
                cmdBorrar.Disabled = False

                'Despliega los datos actuales:
                refreshCampos()
            Else
                ' The next ID is proposed only on first load in add mode. Later adds refresh it
                ' from Actualiza.
                Me.Maximo()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
#End Region

End Class
