' Code-behind for a page that adds, edits or deletes one record linking a user, a warehouse
' (bodega) and a company, with a supervisor flag. The query string picks the mode: IDUsuario,
' IDBodega and IDCompania all "0" means a new record, all non-"0" means editing that record.
' Page_Load checks permissions first, then on the first request loads the existing record into the
' controls. The Aceptar and Borrar buttons hand off to Actualiza and Elimina, which fill a
' UsuarioBodegaCompania_Class, call its data method and then check its Err flag rather than
' catching exceptions.
Imports System.Data.SqlClient

Public Class UsuarioBodegaCompania_ABC
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ' ======================================================
    '   Nombre: Elimina
    '   Fecha:
    '   Descripcion: 
    '   Entradas: 
    '   Salidas: 
    '   Modificaciones:
    '
    ' ======================================================
    Private Sub Elimina()
        ' Deletes the record named by the three keys in the query string, not by the text boxes.
        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class

        UsuarioBodegaCompania.IDUsuario = Trim(Page.Request.QueryString.Get("IDUsuario"))
        UsuarioBodegaCompania.IDBodega = (Page.Request.QueryString.Get("IDBodega"))
        UsuarioBodegaCompania.IDCompania = (Page.Request.QueryString.Get("IDCompania"))
        UsuarioBodegaCompania.Elimina()

        ' The data class reports failure through Err and ErrorStr, so the error text is shown on
        ' this page and no redirect happens.
        If UsuarioBodegaCompania.Err Then
            Common_Class.DisplayError(Me, UsuarioBodegaCompania.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            ' Only on success does the browser go back to the catalog list.
            Response.Redirect("/LORSANIX/Catalogos/UsuarioBodegaCompania.aspx")
        End If

        UsuarioBodegaCompania = Nothing
    End Sub

    ' ======================================================
    '   Nombre: Inicializa
    '   Fecha:
    '   Descripcion: 
    '   Entradas: 
    '   Salidas: 
    '   Modificaciones:
    '
    ' ======================================================
    Private Sub Inicializa()
        txtIDUsuario.Text = Nothing
        txtNombreUsuario.Text = Nothing
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDCompania.Text = Nothing
        txtNombreCompania.Text = Nothing
        ' Resets the supervisor list to its second entry, the default for a fresh form.
        ddlEsSupervisor.SelectedIndex = 1
    End Sub

    ' ======================================================
    '   Nombre: Actualiza
    '   Fecha:
    '   Descripcion: 
    '   Entradas: 
    '   Salidas: 
    '   Modificaciones:
    '
    ' ======================================================
    Private Sub Actualiza()
        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class

        ' Set before the branch so the flag is saved for both adding and modifying.
        UsuarioBodegaCompania.EsSupervisor = Trim(ddlEsSupervisor.SelectedValue)

        ' The add path needs all three keys to be "0", for example
        ' ?IDUsuario=0&IDBodega=0&IDCompania=0; ?IDUsuario=5&IDBodega=2&IDCompania=1 takes the
        ' modify path.
        If Page.Request.QueryString.Get("IDUsuario") = "0" And Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" Then
            ' A new record takes its keys from what the user typed, since nothing identifies it
            ' yet.
            UsuarioBodegaCompania.IDUsuario = Trim(txtIDUsuario.Text)
            UsuarioBodegaCompania.IDBodega = (txtIDBodega.Text)
            UsuarioBodegaCompania.IDCompania = (txtIDCompania.Text)
            UsuarioBodegaCompania.Agrega()
        Else
            ' On modify the keys come from the URL, matching the read-only key boxes, so only the
            ' supervisor flag can change.
            UsuarioBodegaCompania.IDUsuario = Trim(Page.Request.QueryString.Get("IDUsuario"))
            UsuarioBodegaCompania.IDBodega = Page.Request.QueryString.Get("IDBodega")
            UsuarioBodegaCompania.IDCompania = Page.Request.QueryString.Get("IDCompania")
            UsuarioBodegaCompania.Modifica()
        End If

        If UsuarioBodegaCompania.Err Then
            Common_Class.DisplayError(Me, UsuarioBodegaCompania.ErrorStr)
        Else
            If Page.Request.QueryString.Get("IDUsuario") = "0" And Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                ' After an add the page stays open and clears the form so another record can be
                ' entered.
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/UsuarioBodegaCompania.aspx")
            End If
        End If

        UsuarioBodegaCompania = Nothing
    End Sub

    ' ======================================================
    '   Nombre: AsignaControles
    '   Fecha:
    '   Descripcion: 
    '   Entradas: 
    '   Salidas: 
    '   Modificaciones:
    '
    ' ======================================================
    Private Sub AsignaControles(ByVal _UsuarioBodegaCompania As UsuarioBodegaCompania_Class)

        txtIDUsuario.Text = _UsuarioBodegaCompania.IDUsuario
        txtNombreUsuario.Text = _UsuarioBodegaCompania.NombreUsuario
        txtIDBodega.Text = _UsuarioBodegaCompania.IDBodega
        txtNombreBodega.Text = _UsuarioBodegaCompania.NombreBodega
        txtIDCompania.Text = _UsuarioBodegaCompania.IDCompania
        txtNombreCompania.Text = _UsuarioBodegaCompania.NombreCompania
        ' BuscaEnCombo turns the stored value into a list index so the matching item is selected.
        ddlEsSupervisor.SelectedIndex = Common_Class.BuscaEnCombo(ddlEsSupervisor, _UsuarioBodegaCompania.EsSupervisor)
    End Sub

    ' ======================================================
    '   Nombre: refreshCampos
    '   Fecha:
    '   Descripcion: 
    '   Entradas: 
    '   Salidas: 
    '   Modificaciones:
    '
    ' ======================================================
    Private Sub refreshCampos()
        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class

        UsuarioBodegaCompania.IDUsuario = Trim(Page.Request.QueryString.Get("IDUsuario"))
        UsuarioBodegaCompania.IDBodega = (Page.Request.QueryString.Get("IDBodega"))
        UsuarioBodegaCompania.IDCompania = (Page.Request.QueryString.Get("IDCompania"))
        ' Loads the stored record into the object's properties; AsignaControles then copies them
        ' to the controls only if no error was flagged.
        UsuarioBodegaCompania.SeleccionaProceso()

        If UsuarioBodegaCompania.Err Then
            Common_Class.DisplayError(Me, UsuarioBodegaCompania.ErrorStr)
        Else
            AsignaControles(UsuarioBodegaCompania)
        End If

        UsuarioBodegaCompania = Nothing
    End Sub


    ' ======================================================
    '   Nombre: InhabilitaModifica
    '   Fecha:
    '   Descripcion: Inhabilita los controles que no se 
    '                pueden modificar.
    '   Entradas: 
    '   Salidas: 
    '   Modificaciones:
    '
    ' ======================================================
    Private Sub InhabilitaModifica()
        ' In edit mode the delete button is enabled and the key fields are locked, with their
        ' lookup buttons hidden.
        cmdBorrar.Disabled = False
        txtIDUsuario.ReadOnly = True
        cmdUsuario.Visible = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False
        txtIDCompania.ReadOnly = True
    End Sub

    ' ======================================================
    '   Nombre: ValidaPermisos
    '   Fecha:
    '   Descripcion: 
    '   Entradas: 
    '   Salidas: 
    '   Modificaciones:
    '
    ' ======================================================
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        ' EliminaCookie is called on every postback, before the permission check.
        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If

        ' Without the base permission the whole page is left. Otherwise the extra last argument
        ' picks the check for each button: 4 for Aceptar when editing, 2 when adding, and 3 for
        ' Borrar.
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 6, 10) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Edit mode needs all three keys non-"0", the same test Page_Load uses.
            If Page.Request.QueryString.Get("IDUsuario") <> "0" And Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" Then
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 6, 10, 4)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 6, 10, 2)
            End If
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 6, 10, 3)
        End If

        Seguridad = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs on every request, including postbacks, so button visibility is rechecked each time.
        ValidaPermisos()

        ' Controls are filled only on the first request; on a postback this would overwrite what
        ' the user typed with the stored values.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The supervisor list is filled once; on postbacks its items come back from view
            ' state.
            Common_Class.LlenacomboSN(ddlEsSupervisor, "NO")
            If Page.Request.QueryString.Get("IDUsuario") <> "0" And Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" Then
                ' Changes the caption of the submit button in edit mode; Actualiza itself chooses
                ' add or modify from the query string again.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
