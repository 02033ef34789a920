' Adds, edits or deletes one Impresora_Class record chosen by the IDBodega and IDImpresora
' query-string values, where IDImpresora "0" means a new record. Page_Load checks rights, then on
' the first request either loads the record or proposes the next ID through Maximo. cmdAceptar
' saves through Actualiza, which adds or modifies by the same "0" test, and cmdBorrar deletes
' through Elimina. Edits and deletes return to Impresora.aspx, while adds stay for the next entry.
Imports System.Data.SqlClient
Public Class Impresora_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes by both query-string keys; on success the redirect ends this response.
    ''' </summary>
    Private Sub Elimina()
        Dim Objeto As New Impresora_Class
        Objeto.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
        Objeto.IDImpresora = Me.Page.Request.QueryString.Get("IDImpresora")
        Objeto.Elimina()
        If Objeto.Err Then
            Common_Class.DisplayError(Me, Objeto.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/Impresora.aspx")
        End If
        Objeto = Nothing
    End Sub
    Private Sub Actualiza()
        Dim Objeto As New Impresora_Class
        ' Only the name goes through BuscaEliminaCadena with a single quote; port and IP are just
        ' trimmed.
        Objeto.Nombre = General_Module.BuscaEliminaCadena("'", txtNombre.Text.Trim)
        Objeto.Puerto = Trim(txtPuerto.Text)
        Objeto.DireccionIP = Trim(txtDireccionIP.Text)
        Objeto.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
        ' In add mode the key is whatever txtID holds, possibly changed from Maximo's proposal; in
        ' edit mode it comes from the query string.
        If Me.Page.Request.QueryString.Get("IDImpresora") = "0" Then
            Objeto.IDImpresora = txtID.Text
            Objeto.Agrega()
        Else
            Objeto.IDImpresora = Me.Page.Request.QueryString.Get("IDImpresora")
            Objeto.Modifica()
        End If
        If Objeto.Err Then
            Common_Class.DisplayError(Me, Objeto.ErrorStr, False)
        Else
            ' After an add the boxes are cleared and Maximo proposes the next ID.
            If Me.Page.Request.QueryString.Get("IDImpresora") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                txtID.Text = Nothing
                txtNombre.Text = Nothing
                txtPuerto.Text = Nothing
                txtDireccionIP.Text = Nothing
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Impresora.aspx")
            End If
        End If
        Objeto = Nothing
    End Sub
    ''' <summary>
    ''' Proposes one more than the highest ID; if Maximo returns 7, txtID shows 8.
    ''' </summary>
    Private Sub Maximo()
        Dim Objeto As New Impresora_Class
        Dim pID As Long
        pID = Objeto.Maximo()
        If Objeto.Err Then
            Common_Class.DisplayError(Me, Objeto.ErrorStr, False)
        Else
            txtID.Text = pID + 1
        End If
        Objeto = Nothing
    End Sub
    Private Sub refreshCampos()
        Dim Objeto As New Impresora_Class
        Objeto.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
        Objeto.IDImpresora = Me.Page.Request.QueryString.Get("IDImpresora")
        Objeto.SeleccionaProceso()
        If Objeto.Err Then
            Common_Class.DisplayError(Me, Objeto.ErrorStr, False)
        Else
            txtID.Text = Objeto.IDImpresora
            txtNombre.Text = Objeto.Nombre
            txtPuerto.Text = Objeto.Puerto
            txtDireccionIP.Text = Objeto.DireccionIP
            ' The key stays fixed while editing, matching Actualiza taking it from the query
            ' string.
            txtID.ReadOnly = True
        End If
        Objeto = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim Objeto As New Seguridad_Class
        If Page.IsPostBack = True Then
            Objeto.EliminaCookie(Me.Page)
        End If
        If Objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 115) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' A missing IDImpresora compares as an empty string, so it counts as an existing
            ' record; editing checks with 4, adding with 2, and cmdBorrar always with 3.
            If Me.Page.Request.QueryString.Get("IDImpresora") <> "0" Then
                cmdAceptar.Visible = Objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 115, 4)
            Else
                cmdAceptar.Visible = Objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 115, 2)
            End If
            cmdBorrar.Visible = Objeto.Valida(User.Identity.Name, Session("Rol"), 1, 5, 115, 3)
        End If
        Objeto = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            ' Only an existing record gets the Modificar label, an enabled delete button and its
            ' stored values.
            If Me.Page.Request.QueryString.Get("IDImpresora") <> "0" Then
                cmdAceptar.Value = "Modificar"
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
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
