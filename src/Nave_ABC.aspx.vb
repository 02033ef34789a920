Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Nave_ABC
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes by the query-string keys, not the text boxes, so the bay removed is the one the page
    ''' was opened for.
    ''' </summary>
    Private Sub Elimina()
        Dim myNave As New Nave_Class

        'Obtiene datos de la instancia
        myNave.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        myNave.IDNave = CType(Page.Request.QueryString.Get("IDNave"), Long)

        myNave.Elimina()

        If myNave.Err Then
            Common_Class.DisplayError(Me, myNave.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)

            'Redirecciona a Pagina principal ABC
            Response.Redirect("/LORSANIX/Catalogos/Nave.aspx")

        End If

        myNave = Nothing
    End Sub

    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDNave.Text = Nothing
        txtNombre.Text = Nothing


    End Sub

    Private Sub Actualiza()
        Dim myNave As New Nave_Class

        myNave.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim())

        ' Insert mode only when both query keys are "0"; any other pair, including just one "0",
        ' updates the record named by the query string.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" Then
            'Esta insertando
            myNave.IDBodega = CType(txtIDBodega.Text, Long)
            myNave.IDNave = CType(txtIDNave.Text, Long)
            myNave.Agrega()
        Else
            'Esta editando
            myNave.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
            myNave.IDNave = CType(Page.Request.QueryString.Get("IDNave"), Long)
            myNave.Modifica()

        End If

        If myNave.Err Then
            Common_Class.DisplayError(Me, myNave.ErrorStr, False)
        Else
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0" Then
                'Usuario agrega
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                ' After an insert the page stays open with blank fields for the next bay, while
                ' edits and deletes return to the list.
                Inicializa()
            Else
                'Usuario modifica
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                'Redirecciona a Pagina principal ABC
                Response.Redirect("/LORSANIX/Catalogos/Nave.aspx")
            End If
        End If

        myNave = Nothing
    End Sub

    Private Sub Maximo()
        Dim myNave As New Nave_Class
        'Obtiene maximo ID de tabla validando ID de Bodega
        myNave.IDBodega = CType(txtIDBodega.Text, Long)

        Dim Maxim As Long


        Maxim = myNave.Maximo()

        If myNave.Err Then
            Common_Class.DisplayError(Me, myNave.ErrorStr, False)
        Else
            ' Suggests the next bay number for this bodega, for example a maximum of 7 gives 8.
            txtIDNave.Text = CType(Maxim + 1, String)
        End If

        myNave = Nothing
    End Sub

    Private Sub refreshCampos()
        Dim myNave As New Nave_Class

        'Obtiene datos de la instancia
        myNave.IDBodega = CType(Page.Request.QueryString.Get("IDBodega"), Long)
        myNave.IDNave = CType(Page.Request.QueryString.Get("IDNave"), Long)

        myNave.SeleccionaProceso()

        If myNave.Err Then
            Common_Class.DisplayError(Me, myNave.ErrorStr, False)
        Else
            txtIDBodega.Text = myNave.IDBodega
            txtNombreBodega.Text = myNave.NombreBodega
            txtIDNave.Text = myNave.IDNave
            txtNombre.Text = myNave.Nombre
        End If

        myNave = Nothing
    End Sub

    Private Sub InhabilitaModifica()
        ' In edit mode the keys are read-only and the bodega selector is hidden, because the
        ' record is identified by the query string.
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Visible = False
        txtIDNave.ReadOnly = True
    End Sub

    Private Sub ValidaPermisos()
        Dim myUser As New Seguridad_Class

        If Page.IsPostBack Then
            ' Runs on every postback, before the access check below.
            myUser.EliminaCookie(Page)
        End If

        'Valida
        If Not myUser.Valida(User.Identity.Name, Session("Rol"), 1, 5, 89) Then 'Valida acceso a la forma
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Any keys other than both "0" mean edit mode, matching Actualiza and Page_Load.
            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0") Then
                'Usuario en el modo modifica
                cmdAceptar.Visible = myUser.Valida(User.Identity.Name, Session("Rol"), 1, 5, 89, 4)
            Else
                'Usuario en el modo agrega
                cmdAceptar.Visible = myUser.Valida(User.Identity.Name, Session("Rol"), 1, 5, 89, 2)
            End If
            cmdBorrar.Visible = myUser.Valida(User.Identity.Name, Session("Rol"), 1, 5, 89, 3)
        End If

        myUser = Nothing


    End Sub


    '*************************************************************************************
    ' Evento que se ejecuta al cargar la página.
    '
    ' Recibe: Sender - Referencia al objeto que genera el evento
    '               e - Argumentos del evento
    '*************************************************************************************
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked on every request, postbacks included, so button visibility is
        ' reset before any click handler runs.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDNave") = "0") Then
                'Usuario en el modo modifica
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                ' Loads the record only on the first request; on postbacks the text boxes keep
                ' their posted values.
                refreshCampos()
            End If
        End If
    End Sub

    '*************************************************************************************
    ' Evento que se ejecuta al dar clic en botón cmdAceptar.
    '
    ' Recibe: Sender - Referencia al objeto que genera el evento
    '               e - Argumentos del evento
    '*************************************************************************************
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    '*************************************************************************************
    ' Evento que se ejecuta al dar clic en botón cmdBorrar.
    '
    ' Recibe: Sender - Referencia al objeto que genera el evento
    '               e - Argumentos del evento
    '*************************************************************************************
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
