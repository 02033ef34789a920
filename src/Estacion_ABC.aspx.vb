' Serves the add, edit and delete page for a station record keyed by a warehouse ID and a station
' ID. The IDBodega and IDEstacion query-string values choose the mode: both "0" means a new
' record, and both nonzero means an existing one, which Page_Load loads and locks on the first
' request. Every request first passes ValidaPermisos, which decides whether the page opens and
' which buttons show. The accept button runs Actualiza to add or modify through Estacion_Class,
' and the delete button runs Elimina; each reports the class's Err and ErrorStr through
' Common_Class.
Imports System.Drawing
Public Class Estacion_ABC
    Inherits System.Web.UI.Page

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDEstacion As System.Web.UI.WebControls.TextBox

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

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

    ''' <summary>
    ''' Deletes the record named by the query-string keys, not by the text boxes, so it acts on the
    ''' record the page was opened for. On success it shows a message and goes back to the station
    ''' list; on error it stays on the page.
    ''' </summary>
    Private Sub Elimina()
        Dim oEstacion As New Estacion_Class

        oEstacion.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        oEstacion.IDEstacion = CLng(Request.QueryString.Get("IDEstacion"))
        oEstacion.Elimina()
        If oEstacion.Err Then
            Common_Class.DisplayError(Me, oEstacion.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/Estacion.aspx")
        End If
        oEstacion = Nothing
    End Sub

    ''' <summary>
    ''' Clears the four fields so the form is ready for another record after a successful add.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDEstacion.Text = Nothing
        txtNombre.Text = Nothing
    End Sub

    ''' <summary>
    ''' Proposes the next station ID for the warehouse typed in txtIDBodega by writing one more than
    ''' oEstacion.Maximo into txtIDEstacion, so a maximum of 7 gives 8. On error the box is left as
    ''' it was, and an empty box makes the function return 0, which is why Actualiza checks the box
    ''' and not the return value.
    ''' </summary>
    Private Function Maximo() As Long
        Dim oEstacion As New Estacion_Class
        Dim intMaximo As Long

        oEstacion.IDBodega = CLng(txtIDBodega.Text)
        intMaximo = oEstacion.Maximo
        If oEstacion.Err Then
            Common_Class.DisplayError(Me, oEstacion.ErrorStr, False)
        Else
            txtIDEstacion.Text = intMaximo + 1
        End If
        oEstacion = Nothing
        If txtIDEstacion.Text <> Nothing Then Maximo = CInt(txtIDEstacion.Text)
    End Function

    Private Sub Actualiza()
        Dim oEstacion As New Estacion_Class

        ' The name is trimmed and passed through BuscaEliminaCadena with a single quote before it
        ' is stored, in both add and edit modes.
        oEstacion.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim())
        ' Add mode only when both query-string IDs are exactly "0"; And evaluates both
        ' comparisons.
        If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDEstacion") = "0" Then
            oEstacion.IDBodega = CLng(txtIDBodega.Text)

            ' A station ID the user typed is kept; an empty box makes Maximo fill it, and if it is
            ' still empty because the lookup failed and the error was shown, the add is abandoned.
            If txtIDEstacion.Text <> Nothing Then
                oEstacion.IDEstacion = txtIDEstacion.Text
            Else
                oEstacion.IDEstacion = Maximo()
                If txtIDEstacion.Text = Nothing Then Exit Sub
            End If

            oEstacion.Agrega()
        Else
            ' In edit mode the keys come from the query string, since the key boxes are read-only.
            oEstacion.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
            oEstacion.IDEstacion = CLng(Request.QueryString.Get("IDEstacion"))
            oEstacion.Modifica()
        End If

        If oEstacion.Err Then
            Common_Class.DisplayError(Me, oEstacion.ErrorStr, False)
        Else
            ' After a successful add the page stays open with a cleared form; after a modify it
            ' returns to the list.
            If Request.QueryString.Get("IDBodega") = "0" And Request.QueryString.Get("IDEstacion") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/Estacion.aspx")
            End If
        End If
        oEstacion = Nothing
    End Sub

    ''' <summary>
    ''' Loads the record chosen by the query-string keys and copies its values, including the
    ''' warehouse name, into the form; on error the fields keep their values.
    ''' </summary>
    Private Sub refreshCampos()
        Dim oEstacion As New Estacion_Class

        oEstacion.IDBodega = CLng(Request.QueryString.Get("IDBodega"))
        oEstacion.IDEstacion = CLng(Request.QueryString.Get("IDEstacion"))
        oEstacion.SeleccionaProceso()
        If oEstacion.Err Then
            Common_Class.DisplayError(Me, oEstacion.ErrorStr, False)
        Else
            txtIDBodega.Text = oEstacion.IDBodega
            txtNombreBodega.Text = oEstacion.NombreBodega
            txtIDEstacion.Text = oEstacion.IDEstacion
            txtNombre.Text = oEstacion.Nombre
        End If
        oEstacion = Nothing
    End Sub
    ''' <summary>
    ''' Locks both key fields and hides the warehouse picker so an existing record's keys cannot be
    ''' changed, and enables the delete button.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        txtIDBodega.BackColor = Color.Gainsboro
        txtIDBodega.BorderStyle = System.Web.UI.WebControls.BorderStyle.Groove
        cmdBodega.Visible = False

        txtIDEstacion.ReadOnly = True
        txtIDEstacion.BackColor = Color.Gainsboro
        txtIDEstacion.BorderStyle = System.Web.UI.WebControls.BorderStyle.Groove
    End Sub


    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        ' Without base access to this option the user is sent to the invalid-access page. With it,
        ' the accept button needs modify rights when both IDs are nonzero and add rights
        ' otherwise, and the delete button needs delete rights.
        If oSeguridad.Valida(User.Identity.Name, Session("Rol"), Menu.menu_Ejes_Tractivos, Menu.opcn_Estaciones, Modulos.modu_Mantenimiento) Then
            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDEstacion") <> "0" Then
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), Menu.menu_Ejes_Tractivos, Menu.opcn_Estaciones, Modulos.modu_Mantenimiento, Acciones.acc_Modificacion)
            Else
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), Menu.menu_Ejes_Tractivos, Menu.opcn_Estaciones, Modulos.modu_Mantenimiento, Acciones.acc_Alta)
            End If
            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), Menu.menu_Ejes_Tractivos, Menu.opcn_Estaciones, Modulos.modu_Mantenimiento, Acciones.acc_Bajas)
        Else
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Only on the first request, so posted values are not overwritten: in edit mode the button
        ' is relabelled, the keys are locked and the record is loaded.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            If Request.QueryString.Get("IDBodega") <> "0" And Request.QueryString.Get("IDEstacion") <> "0" Then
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
