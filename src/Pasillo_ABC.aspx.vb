''' <summary>
''' Maintains one aisle record (Pasillo_Class) under its warehouse, building, area and sector, as an
''' add/edit/delete page. The five query-string keys choose the mode: when all five equal "0" the
''' page adds a record from the text boxes, otherwise it loads and edits the record those keys
''' identify. Page_Load checks permissions on every request, then, on the first request of an edit,
''' locks the key fields and fills the form. The accept button saves through Actualiza, and the
''' delete button removes the record through Elimina. Each data call reports failure through
''' Pasillo_Class.Err and ErrorStr, which the page shows with Common_Class.DisplayError.
''' </summary>
Public Class Pasillo_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    ''' <summary>
    ''' The four parent levels each have an ID box and a name box. The ID boxes are locked and their
    ''' lookup buttons hidden when an existing record is edited.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The caption is switched to "Modificar" on the first load of an edit, and its visibility
    ''' comes from the add or modify permission check.
    ''' </summary>
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The record to delete is identified by the query-string keys, not the text boxes. A
    ''' non-numeric parent ID makes CLng throw before any delete is attempted.
    ''' </summary>
    Private Sub Elimina()

        Dim cnPasillo As New Pasillo_Class

        cnPasillo.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        cnPasillo.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
        cnPasillo.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
        cnPasillo.IDSector = CLng(Page.Request.QueryString.Get("IDSector"))
        cnPasillo.IDPasillo = Trim(Page.Request.QueryString.Get("IDPasillo"))

        cnPasillo.Elimina()

        ' On success the user goes back to the aisle list. On failure the page stays as it is so
        ' the error can be read.
        If cnPasillo.Err Then
            Common_Class.DisplayError(Me, cnPasillo.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/Pasillo.aspx")
        End If

        cnPasillo = Nothing

    End Sub

    ''' <summary>
    ''' Clears all ten ID and name boxes so another record can be typed in after a successful add.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDNave.Text = Nothing
        txtNombreNave.Text = Nothing
        txtIDArea.Text = Nothing
        txtNombreArea.Text = Nothing
        txtIDSector.Text = Nothing
        txtNombreSector.Text = Nothing
        txtIDPasillo.Text = Nothing
        txtNombre.Text = Nothing

    End Sub

    ''' <summary>
    ''' The name is trimmed and passed through General_Module.BuscaEliminaCadena with a single-quote
    ''' argument before it is stored. Both the add and modify paths then share that value.
    ''' </summary>
    Private Sub Actualiza()

        Dim cnPasillo As New Pasillo_Class

        'Asigna los atributos y actualiza el registro

        cnPasillo.Nombre = General_Module.BuscaEliminaCadena("'", txtNombre.Text.Trim())

        'Si se cumple la condición, entonces se trata de un Insert
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" And Page.Request.QueryString.Get("IDArea") = "0" And Page.Request.QueryString.Get("IDSector") = "0" And Page.Request.QueryString.Get("IDPasillo") = "0" Then

            ' Add mode takes every key from the boxes. For example, boxes 1, 2, 3, 4 and "A-01"
            ' create aisle "A-01" in sector 4 of area 3, building 2, warehouse 1. The aisle ID is
            ' kept as trimmed text, not converted to a number.
            cnPasillo.IDBodega = CLng(txtIDBodega.Text)
            cnPasillo.IDNave = CLng(txtIDNave.Text)
            cnPasillo.IDArea = CLng(txtIDArea.Text)
            cnPasillo.IDSector = CLng(txtIDSector.Text)
            cnPasillo.IDPasillo = Trim(txtIDPasillo.Text)
            cnPasillo.Agrega()
        Else
            ' Modify mode takes the keys from the query string, so the record updated is always
            ' the one that was loaded, whatever the boxes show.
            cnPasillo.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            cnPasillo.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
            cnPasillo.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
            cnPasillo.IDSector = CLng(Page.Request.QueryString.Get("IDSector"))
            cnPasillo.IDPasillo = Trim(Page.Request.QueryString.Get("IDPasillo"))
            cnPasillo.Modifica()
        End If

        If cnPasillo.Err Then
            Common_Class.DisplayError(Me, cnPasillo.ErrorStr, False)
        Else
            ' The same all-"0" test chooses the follow-up. After an add the form is cleared so the
            ' user can keep adding. After a modify the user returns to the list.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" And Page.Request.QueryString.Get("IDArea") = "0" And Page.Request.QueryString.Get("IDSector") = "0" And Page.Request.QueryString.Get("IDPasillo") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Pasillo.aspx")
            End If
        End If

        cnPasillo = Nothing

    End Sub

    ''' <summary>
    ''' Fills the aisle ID box with pMax + 1, and pMax is not assigned here. The four parent ID
    ''' boxes must hold numeric text, or CLng throws.
    ''' </summary>
    Private Sub Maximo()

        Dim cnPasillo As New Pasillo_Class
        Dim pMax As Long

        cnPasillo.IDBodega = CLng(txtIDBodega.Text)
        cnPasillo.IDNave = CLng(txtIDNave.Text)
        cnPasillo.IDArea = CLng(txtIDArea.Text)
        cnPasillo.IDSector = CLng(txtIDSector.Text)

        If cnPasillo.Err Then
            Common_Class.DisplayError(Me, cnPasillo.ErrorStr, False)
        Else
            txtIDPasillo.Text = pMax + 1
        End If

        cnPasillo = Nothing

    End Sub

    ''' <summary>
    ''' Loads the record named by the query-string keys through SeleccionaProceso, then copies its
    ''' keys and the parent names it returns into the form.
    ''' </summary>
    Private Sub refreshCampos()

        Dim cnPasillo As New Pasillo_Class

        cnPasillo.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        cnPasillo.IDNave = CLng(Page.Request.QueryString.Get("IDNave"))
        cnPasillo.IDArea = CLng(Page.Request.QueryString.Get("IDArea"))
        cnPasillo.IDSector = CLng(Page.Request.QueryString.Get("IDSector"))
        cnPasillo.IDPasillo = Trim(Page.Request.QueryString.Get("IDPasillo"))
        cnPasillo.SeleccionaProceso()

        If cnPasillo.Err Then
            Common_Class.DisplayError(Me, cnPasillo.ErrorStr, False)
        Else
            txtIDBodega.Text = cnPasillo.IDBodega
            txtNombreBodega.Text = cnPasillo.NombreBodega
            txtIDNave.Text = cnPasillo.IDNave
            txtNombreNave.Text = cnPasillo.NombreNave
            txtIDArea.Text = cnPasillo.IDArea
            txtNombreArea.Text = cnPasillo.NombreArea
            txtIDSector.Text = cnPasillo.IDSector
            txtNombreSector.Text = cnPasillo.NombreSector
            txtIDPasillo.Text = cnPasillo.IDPasillo
            txtNombre.Text = cnPasillo.Nombre
        End If

        cnPasillo = Nothing

    End Sub

    ''' <summary>
    ''' Used only in edit mode. It stops the record key from being changed and enables deletion.
    ''' Making the warehouse ID read-only and hiding its lookup button is done directly here; the
    ''' other IDs go through Common_Class.NoEditable.
    ''' </summary>
    Private Sub InhabilitaModifica()

        'Inhabilita los campos para prevenir su modificación
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDNave)
        cmdNave.Visible = False
        Common_Class.NoEditable(txtIDArea)
        cmdArea.Visible = False
        Common_Class.NoEditable(txtIDSector)
        cmdSector.Visible = False
        Common_Class.NoEditable(txtIDPasillo)

    End Sub

    ''' <summary>
    ''' Runs on every request, first posts included, and sends users who fail the base check to the
    ''' invalid-access page before anything else happens.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim cnSeguridad As New Seguridad_Class

        ' On a postback, Seguridad_Class.EliminaCookie is called before the rights are checked.
        If Page.IsPostBack Then cnSeguridad.EliminaCookie(Page)
        If cnSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 92) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The extra argument depends on the mode: 4 is checked when editing and 2 when adding.
            ' That result alone decides whether the accept button is shown.
            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" And Page.Request.QueryString.Get("IDArea") = "0" And Page.Request.QueryString.Get("IDSector") = "0" And Page.Request.QueryString.Get("IDPasillo") = "0") Then
                cmdAceptar.Visible = cnSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 92, 4)
            Else
                cmdAceptar.Visible = cnSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 92, 2)
            End If
            ' The delete button's visibility is checked with argument 3 in both modes.
            cmdBorrar.Visible = cnSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 92, 3)
        End If

        cnSeguridad = Nothing

    End Sub

    'Establece las opciones de seguridad
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The permission check comes first so that a redirect happens before any record is read.
        ValidaPermisos()

        ' The form is filled only on the first request. On postbacks the posted box values are
        ' kept, which Actualiza then reads.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            'Si existe la variable Pasillo, entonces se trata de una modificación 
            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" And Page.Request.QueryString.Get("IDArea") = "0" And Page.Request.QueryString.Get("IDSector") = "0" And Page.Request.QueryString.Get("IDPasillo") = "0") Then
                ' Both InhabilitaModifica and refreshCampos rely on the query-string keys naming
                ' an existing record.
                cmdAceptar.Value = "Modificar"

                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves using whichever mode the query string selects, either add or modify.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' Deletes the record named by the query string. In add mode all of those keys are "0".
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
