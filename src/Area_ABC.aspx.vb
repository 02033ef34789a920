''' <summary>
''' Web page for adding, editing and deleting one record keyed by IDBodega, IDNave and IDArea. The
''' mode comes from the query string: if all three IDs are nonzero the page edits that record,
''' otherwise it adds a new one. Page_Load checks permissions on every request and, in edit mode,
''' locks the key fields and fills the form from the stored record. The two buttons run Actualiza
''' (add or modify) and Elimina (delete). Each operation goes through a fresh Area_Class and reports
''' failure through its Err and ErrorStr.
''' </summary>
Public Class Area_ABC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record named by the query string IDs, not the text boxes. On success it shows a
    ''' message and redirects to the list page; on error the user stays on this page.
    ''' </summary>
    Private Sub Elimina()
        Dim objArea As New Area_Class

        objArea.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        objArea.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
        objArea.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))

        objArea.Elimina()

        If objArea.Err Then
            Common_Class.DisplayError(Me, objArea.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")

            Response.Redirect("/LORSANIX/Catalogos/Area.aspx")
        End If

        objArea = Nothing

    End Sub

    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDNave.Text = Nothing
        txtNombreNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtNombre.Text = Nothing

    End Sub

    Private Sub Actualiza()
        Dim objArea As New Area_Class


        objArea.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)
        ' Add mode is when any of the three IDs is "0"; only all nonzero values update the row the
        ' query string identifies.
        If Page.Request.QueryString.Get("IDBodega") = "0" Or Page.Request.QueryString.Get("IDNave") = "0" Or Page.Request.QueryString.Get("IDArea") = "0" Then
            ' In add mode the keys are taken from the text boxes, so CLng needs numeric text in
            ' all three.
            objArea.IDBodega = CLng(txtIDBodega.Text)
            objArea.IDNave = CLng(txtIDNave.Text)
            objArea.IDArea = CLng(txtIDArea.Text)
            objArea.Agrega()
        Else
            objArea.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            objArea.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
            objArea.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
            objArea.Modifica()

        End If


        If objArea.Err Then
            Common_Class.DisplayError(Me, objArea.ErrorStr)
        Else
            ' The mode test is repeated here to choose the follow-up step. After an add, the user
            ' stays on the page and Inicializa clears the fields for the next entry. After a
            ' modify, the user is sent back to the list page.
            If Page.Request.QueryString.Get("IDBodega") = "0" Or Page.Request.QueryString.Get("IDNave") = "0" Or Page.Request.QueryString.Get("IDArea") = "0" Then

                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")

                Inicializa()

            Else

                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")

                Response.Redirect("/LORSANIX/Catalogos/Area.aspx")

            End If
        End If

        objArea = Nothing

    End Sub

    ''' <summary>
    ''' Proposes the next IDArea from the highest value Area_Class.Maximo returns for the IDBodega
    ''' and IDNave in the text boxes. For example, a maximum of 7 yields "8". On error the field is
    ''' left unchanged.
    ''' </summary>
    Private Sub Maximo()
        Dim objArea As New Area_Class
        Dim MaximoIDA As Long

        objArea.IDBodega = CLng(txtIDBodega.Text)
        objArea.IDNave = CLng(txtIDNave.Text)


        MaximoIDA = objArea.Maximo

        If objArea.Err Then
            Common_Class.DisplayError(Me, objArea.ErrorStr)
        Else
            txtIDArea.Text = CStr(MaximoIDA + 1)
        End If

        objArea = Nothing

    End Sub
    ''' <summary>
    ''' Loads the record named by the query string and fills all six boxes, including both read-only
    ''' name fields.
    ''' </summary>
    Private Sub refreshCampos()

        Dim objArea As New Area_Class

        objArea.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        objArea.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
        objArea.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))


        objArea.SeleccionaProceso()

        If objArea.Err Then
            Common_Class.DisplayError(Me, objArea.ErrorStr)
        Else
            txtIDBodega.Text = CStr(objArea.IDBodega)
            txtNombreBodega.Text = objArea.NombreBodega
            txtIDNave.Text = CStr(objArea.IDNave)
            txtNombreNave.Text = objArea.NombreNave
            txtIDArea.Text = CStr(objArea.IDArea)
            txtNombre.Text = objArea.Nombre


        End If

        objArea = Nothing

    End Sub
    ''' <summary>
    ''' Used only in edit mode. The key boxes become read-only and their lookup buttons are hidden,
    ''' so the key being modified cannot change. The delete button is enabled.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDNave)
        cmdNave.Visible = False
        Common_Class.NoEditable(txtIDArea)
    End Sub

    Private Sub ValidaPermisos()
        Dim X As New Seguridad_Class

        ' On a postback the cookie is removed before the page-level check runs.
        If Page.IsPostBack Then
            X.EliminaCookie(Page)
        End If

        If Not X.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 90) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Edit mode requires all three IDs to be nonzero, the same test Page_Load uses. The
            ' accept button's check passes a different final argument in edit mode than in add
            ' mode.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDNave") <> "0" And Page.Request.QueryString.Get("IDArea") <> "0" Then
                cmdAceptar.Visible = X.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 90, 4)
            Else
                cmdAceptar.Visible = X.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 90, 2)

            End If
            cmdBorrar.Visible = X.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 90, 3)
        End If


        X = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()
        ' Runs only on the first request. On a postback the boxes keep their posted values, so the
        ' user's edits are not overwritten by refreshCampos.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDNave") <> "0" And Page.Request.QueryString.Get("IDArea") <> "0" Then
                InhabilitaModifica()
                cmdAceptar.Value = "Modificar"
                refreshCampos()
            End If


        End If

    End Sub

    ''' <summary>
    ''' The button handlers run after Page_Load, so ValidaPermisos has already run on the same
    ''' postback.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
