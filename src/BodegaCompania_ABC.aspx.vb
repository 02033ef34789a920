' Maintains one pairing of an IDBodega with an IDCompania through a Web Forms page backed by
' BodegaCompania_Class. Every load first checks the user's permissions on the warehouse catalog
' and shows or hides the accept and delete buttons accordingly. A first request whose query string
' carries two nonzero IDs opens in modify mode: the keys are locked and the stored record is
' loaded through SeleccionaProceso. The accept button saves the typed pair through Agrega, and the
' delete button removes the pair named in the query string through Elimina; each reports failure
' through the class's Err and ErrorStr.
Imports System.Web.UI
Public Class BodegaCompania_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCompania As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Takes both keys from the query string rather than from the text boxes, so it deletes the
    ''' record the page was opened for. On success it shows a message and then redirects to the
    ''' catalog list.
    ''' </summary>
    Private Sub Elimina()
        Dim ofrmCompania As BodegaCompania_Class

        ofrmCompania = New BodegaCompania_Class

        ofrmCompania.IDBodega = CLng(Me.Request.QueryString.Get("IDBodega"))
        ofrmCompania.IDCompania = CLng(Me.Request.QueryString.Get("IDCompania"))
        ofrmCompania.Elimina()

        If ofrmCompania.Err Then
            DisplayError(Me, ofrmCompania.ErrorStr, False)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/BodegaCompania.aspx")
        End If

        ofrmCompania = Nothing
    End Sub

    Private Sub Inicializa()
        Me.txtIDBodega.Text = Nothing
        Me.txtNombreBodega.Text = Nothing
        Me.txtIDCompania.Text = Nothing
        Me.txtNombreCompania.Text = Nothing

    End Sub

    ''' <summary>
    ''' Keys come from the text boxes, and CLng throws if a box is empty or not numeric, for example
    ''' "" or "abc", so Agrega is not reached in that case. After a successful save, Inicializa
    ''' clears the fields for the next entry.
    ''' </summary>
    Private Sub Actualiza()
        Dim ofrmCompania As BodegaCompania_Class

        ofrmCompania = New BodegaCompania_Class

        ofrmCompania.IDBodega = CLng(Me.txtIDBodega.Text)
        ofrmCompania.IDCompania = CLng(Me.txtIDCompania.Text)

        ofrmCompania.Agrega()

        If ofrmCompania.Err Then
            DisplayError(Me, ofrmCompania.ErrorStr, False)
        Else
            DisplayMsg(Me, "Agrega", "Información agregada", False)
            Inicializa()
        End If

        ofrmCompania = Nothing
    End Sub

    ''' <summary>
    ''' The numeric IDs are converted implicitly to strings when they are assigned to Text.
    ''' </summary>
    Private Sub AsignaControles(ByVal _BodegaCompania As BodegaCompania_Class)

        Me.txtIDBodega.Text = _BodegaCompania.IDBodega
        Me.txtNombreBodega.Text = _BodegaCompania.NombreBodega
        Me.txtIDCompania.Text = _BodegaCompania.IDCompania
        Me.txtNombreCompania.Text = _BodegaCompania.NombreCompania

    End Sub

    ''' <summary>
    ''' Loads the stored record named by the query string keys into the form. On error, the fields
    ''' keep whatever values they already had.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _BodegaCompania As BodegaCompania_Class

        _BodegaCompania = New BodegaCompania_Class
        _BodegaCompania.IDBodega = CLng(Me.Request.QueryString.Get("IDBodega"))
        _BodegaCompania.IDCompania = CLng(Me.Request.QueryString.Get("IDCompania"))
        _BodegaCompania.SeleccionaProceso()

        If _BodegaCompania.Err Then
            DisplayError(Me, _BodegaCompania.ErrorStr, False)
        Else
            AsignaControles(_BodegaCompania)
        End If
        _BodegaCompania = Nothing
    End Sub

    ''' <summary>
    ''' In modify mode the two keys identify the record. Their boxes become read-only and the lookup
    ''' buttons that could change them are hidden. Delete stays enabled, while accept is disabled on
    ''' the client.
    ''' </summary>
    Private Sub InhabilitaModifica()
        Me.cmdAceptar.Disabled = True
        Me.cmdBorrar.Disabled = False
        Me.txtIDBodega.ReadOnly = True
        Me.cmdBodega.Visible = False
        Me.txtIDCompania.ReadOnly = True
        Me.cmdCompania.Visible = False

    End Sub

    ''' <summary>
    ''' Consult permission is needed to see the page at all; without it the user is redirected. The
    ''' accept button then needs modify permission when both query IDs are nonzero, for example
    ''' IDBodega=5 and IDCompania=2, and add permission when either one is "0". The delete button
    ''' needs eliminate permission.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeg As Seguridad_Class

        oSeg = New Seguridad_Class

        If Me.IsPostBack Then
            oSeg.EliminaCookie(Me.Page)
        End If

        If Not oSeg.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), eMenu.eCatalogos, eSubMenu.eBodegas, ePermiso.eConsultar) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDCompania") <> "0" Then
                Me.cmdAceptar.Visible = oSeg.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), eMenu.eCatalogos, eSubMenu.eBodegas, ePermiso.eConsultar, ePermiso.eModificar)
            Else
                Me.cmdAceptar.Visible = oSeg.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), eMenu.eCatalogos, eSubMenu.eBodegas, ePermiso.eConsultar, ePermiso.eAgregar)
            End If
            Me.cmdBorrar.Visible = oSeg.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), eMenu.eCatalogos, eSubMenu.eBodegas, ePermiso.eConsultar, ePermiso.eEliminar)
        End If
        oSeg = Nothing
    End Sub

    ''' <summary>
    ''' ValidaPermisos runs on every request, postbacks included, and before the click handlers. The
    ''' button visibility those handlers check therefore reflects the current permissions.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Me.IsPostBack Then
            Me.lblUsuario.Text = Me.User.Identity.Name
            ' This is the same test as in ValidaPermisos: both IDs nonzero selects modify mode.
            ' That keeps the button label, the locked keys and the loaded record consistent with
            ' the permission that set cmdAceptar's visibility.
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDCompania") <> "0" Then
                Me.cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If

    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Visibility was set from the user's permissions during Page_Load of this same postback.
        ' It is rechecked here before saving, and a user without permission is sent to the
        ' invalid-access page.
        If Not Me.cmdAceptar.Visible Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Return
        End If
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        ' Deleting follows the same rule, based on the eliminate permission.
        If Not Me.cmdBorrar.Visible Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Return
        End If
        Elimina()
    End Sub

End Class
