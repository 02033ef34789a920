''' <summary>
''' Web Forms page that adds, edits or deletes one sector record, keyed by IDBodega, IDNave, IDArea
''' and IDSector. The mode is add when all four query string values are "0" and edit otherwise.
''' Page_Load checks permissions on every request. On the first load in edit mode it locks the key
''' fields and fills the form from the stored record. The accept button runs Actualiza and the
''' delete button runs Elimina, and each uses a fresh Sector_Class whose Err flag decides between
''' showing ErrorStr and showing a success message.
''' </summary>
Public Class Sector_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record named by the query string keys rather than by the text boxes, so it
    ''' removes the record the page was opened for; on success it returns to the sector list.
    ''' </summary>
    Private Sub Elimina()
        Dim objSector As New Sector_Class

        objSector.IDBodega = CLng(Me.Page.Request.QueryString.Get("IDBodega"))
        objSector.IDNave = CLng(Me.Page.Request.QueryString.Get("IDNave"))
        objSector.IDArea = CLng(Me.Page.Request.QueryString.Get("IDArea"))
        objSector.IDSector = CLng(Me.Page.Request.QueryString.Get("IDSector"))

        objSector.Elimina()

        If objSector.Err Then
            Common_Class.DisplayError(Me, objSector.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/Sector.aspx")
        End If

        objSector = Nothing
    End Sub

    ''' <summary>
    ''' Clears all eight text boxes, used after a successful add so the form is ready for the next
    ''' entry.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDNave.Text = Nothing
        txtNombreNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtNombreArea.Text = Nothing
        txtIDSector.Text = Nothing
        txtNombre.Text = Nothing
    End Sub

    Private Sub Actualiza()
        Dim objSector As New Sector_Class

        ' The name is set before the mode branch so that both Agrega and Modifica receive it.
        objSector.Nombre = BuscaEliminaCadena("'", Me.txtNombre.Text.Trim)

        ' In add mode the keys come from what the user typed; CLng throws on an empty or
        ' non-numeric box.
        If Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDNave") = "0" And Me.Page.Request.QueryString.Get("IDArea") = "0" And Me.Page.Request.QueryString.Get("IDSector") = "0" Then
            objSector.IDBodega = CLng(txtIDBodega.Text)
            objSector.IDNave = CLng(txtIDNave.Text)
            objSector.IDArea = CLng(txtIDArea.Text)
            objSector.IDSector = CLng(txtIDSector.Text)

            objSector.Agrega()
        Else
            ' In edit mode the keys come from the query string, and InhabilitaModifica has already
            ' made the key boxes read-only.
            objSector.IDBodega = CLng(Me.Page.Request.QueryString.Get("IDBodega"))
            objSector.IDNave = CLng(Me.Page.Request.QueryString.Get("IDNave"))
            objSector.IDArea = CLng(Me.Page.Request.QueryString.Get("IDArea"))
            objSector.IDSector = CLng(Me.Page.Request.QueryString.Get("IDSector"))

            objSector.Modifica()
        End If

        If objSector.Err Then
            Common_Class.DisplayError(Me, objSector.ErrorStr)
        Else
            ' The four-"0" test is repeated here to choose the outcome: an add stays on the page
            ' and clears the form, while an edit redirects back to the list.
            If Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDNave") = "0" And Me.Page.Request.QueryString.Get("IDArea") = "0" And Me.Page.Request.QueryString.Get("IDSector") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")

                Response.Redirect("/LORSANIX/Catalogos/Sector.aspx")
            End If
        End If

        objSector = Nothing
    End Sub

    Private Sub Maximo()
        Dim objSector As New Sector_Class
        Dim dblID As Long

        objSector.IDBodega = CLng(txtIDBodega.Text)
        objSector.IDNave = CLng(txtIDNave.Text)
        objSector.IDArea = CLng(txtIDArea.Text)

        If objSector.Err Then
            Common_Class.DisplayError(Me, objSector.ErrorStr)
        Else
            ' The Long sum is implicitly converted to a string for the Text property.
            txtIDSector.Text = dblID + 1
        End If

        objSector = Nothing
    End Sub

    ''' <summary>
    ''' Loads the record named by the query string through SeleccionaProceso and copies its keys,
    ''' its name and the names of its bodega, nave and area into the form.
    ''' </summary>
    Private Sub refreshCampos()
        Dim objSector As New Sector_Class

        objSector.IDBodega = CLng(Me.Page.Request.QueryString.Get("IDBodega"))
        objSector.IDNave = CLng(Me.Page.Request.QueryString.Get("IDNave"))
        objSector.IDArea = CLng(Me.Page.Request.QueryString.Get("IDArea"))
        objSector.IDSector = CLng(Me.Page.Request.QueryString.Get("IDSector"))

        objSector.SeleccionaProceso()

        If objSector.Err Then
            Common_Class.DisplayError(Me, objSector.ErrorStr)
        Else
            txtIDBodega.Text = objSector.IDBodega
            txtNombreBodega.Text = objSector.NombreBodega
            txtIDNave.Text = objSector.IDNave
            txtNombreNave.Text = objSector.NombreNave
            txtIDArea.Text = objSector.IDArea
            txtNombreArea.Text = objSector.NombreArea
            txtIDSector.Text = objSector.IDSector
            txtNombre.Text = objSector.Nombre
        End If

        objSector = Nothing
    End Sub

    ''' <summary>
    ''' In edit mode the record's keys must not change, so the key boxes become read-only and the
    ''' lookup buttons are hidden; the delete button is enabled, but ValidaPermisos still decides
    ''' whether it is visible.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False
        txtIDNave.ReadOnly = True
        cmdNave.Visible = False
        txtIDArea.ReadOnly = True
        cmdArea.Visible = False
        txtIDSector.ReadOnly = True
    End Sub

    ''' <summary>
    ''' The first Valida call decides page access, and a failure redirects. The later calls add a
    ''' fifth argument that sets button visibility: 4 for accept in edit mode, 2 for accept in add
    ''' mode and 3 for delete.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then objSeguridad.EliminaCookie(Me.Page)

        If objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 91) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Not (Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDNave") = "0" And Me.Page.Request.QueryString.Get("IDArea") = "0" And Me.Page.Request.QueryString.Get("IDSector") = "0") Then
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 91, 4)
            Else
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 91, 2)
            End If

            cmdBorrar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 91, 3)
        End If

        objSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions run on every request, postbacks included, before any button handler executes.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Filling happens only on the first load, so refreshCampos never overwrites values the
        ' user posted back.
        If Me.Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name

            ' Add mode is the case where all four keys in the query string equal "0". Any other
            ' combination is edit mode, as in Actualiza.
            If Not (Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDNave") = "0" And Me.Page.Request.QueryString.Get("IDArea") = "0" And Me.Page.Request.QueryString.Get("IDSector") = "0") Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the form as an add or an edit, depending on the query string.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record named by the query string.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
