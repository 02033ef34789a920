''' <summary>
''' Runs an ASP.NET page that adds, edits and deletes an area record keyed by a warehouse ID and an
''' area ID, which arrive in the query string. On every request Page_Load first checks permissions.
''' On the first load, when both query IDs differ from "0", it locks the key fields and fills the
''' form from the business object. The accept button runs Actualiza, which adds or modifies, and the
''' delete button runs Elimina. Each operation creates a new AreaCajon_Class, sets its keys, calls
''' it, and then reads Err and ErrorStr to choose between showing the error and showing a success
''' message.
''' </summary>
Public Class AreaCajon_ABC
    Inherits System.Web.UI.Page

#Region "Variables"

#End Region

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones"


    ''' <summary>
    ''' Deletes the record named by the query-string keys, not by the text boxes; on success it
    ''' shows a message and returns to the catalog list.
    ''' </summary>
    Private Sub Elimina()

        Dim ObjBL As New AreaCajon_Class

        ' CLng throws on a non-numeric query value, so a malformed link raises an exception rather
        ' than reaching the Err check.
        ObjBL.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        ObjBL.IDAreaCajon = CLng(Page.Request.QueryString.Get("IDAreaCajon"))

        ObjBL.Elimina()

        If ObjBL.Err Then

            Common_Class.DisplayError(Me, ObjBL.ErrorStr, False)

        Else

            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)

            ' Response.Redirect ends the response here by default, so the cleanup line below runs
            ' only on the error path.
            Response.Redirect("/LORSANIX/Catalogos/AreaCajon.aspx")

        End If

        ObjBL = Nothing

    End Sub

    ''' <summary>
    ''' Clears the four boxes after a successful add so the next record can be captured on the same
    ''' page.
    ''' </summary>
    Private Sub Inicializa()

        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDAreaCajon.Text = Nothing
        txtNombre.Text = Nothing

    End Sub

    Private Sub Actualiza()

        Dim ObjBL As New AreaCajon_Class

        ObjBL.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)

        ' Add mode applies only when both query IDs are exactly "0"; any other pair goes to
        ' Modifica with the query-string keys, and the key boxes are ignored.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDAreaCajon") = "0" Then

            'Agrega

            If Not IsNumeric(txtIDBodega.Text) Or Not IsNumeric(txtIDAreaCajon.Text) Then
                ' The IsNumeric guard keeps the CLng calls below from throwing; exiting here skips
                ' the Err check entirely.
                Common_Class.DisplayError(Me, "Capture la bodega y el área", False)
                ObjBL = Nothing
                Exit Sub
            End If

            ObjBL.IDBodega = CLng(txtIDBodega.Text)
            ObjBL.IDAreaCajon = CLng(txtIDAreaCajon.Text)

            ObjBL.Agrega()

        Else

            'Modifica

            ObjBL.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            ObjBL.IDAreaCajon = CLng(Page.Request.QueryString.Get("IDAreaCajon"))

            ObjBL.Modifica()

        End If

        If ObjBL.Err Then

            Common_Class.DisplayError(Me, ObjBL.ErrorStr, False)

        Else

            ' The mode test is repeated after the call because it decides whether to stay and
            ' clear the form or go back to the list.
            If Page.Request.QueryString.Get("IDBodega") = "0" And _
                Page.Request.QueryString.Get("IDAreaCajon") = "0" Then

                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)

                'Si se logró agregar el nuevo registros se reinicializaron las cajas de texto
                'para permitirla captura de más productos

                Inicializa()

            Else

                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/AreaCajon.aspx")

            End If

        End If

        ObjBL = Nothing

    End Sub

    ''' <summary>
    ''' Proposes the next area ID for the warehouse typed in txtIDBodega; for example, a returned
    ''' maximum of 7 puts 8 in txtIDAreaCajon.
    ''' </summary>
    Private Sub Maximo()

        Dim ObjBL As New AreaCajon_Class
        Dim ValorMaximo As Long

        ObjBL.IDBodega = CLng(txtIDBodega.Text)

        ValorMaximo = ObjBL.Maximo()

        If ObjBL.Err Then

            Common_Class.DisplayError(Me, ObjBL.ErrorStr, False)

        Else

            txtIDAreaCajon.Text = (ValorMaximo + 1)

        End If

        ObjBL = Nothing

    End Sub


    ''' <summary>
    ''' Loads the record named by the query-string keys and copies its fields, including the
    ''' warehouse name, into the form.
    ''' </summary>
    Private Sub refreshCampos()
        Dim ObjBL As New AreaCajon_Class

        ObjBL.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        ObjBL.IDAreaCajon = CLng(Page.Request.QueryString.Get("IDAreaCajon"))

        ObjBL.SeleccionaProceso()

        If ObjBL.Err Then

            Common_Class.DisplayError(Me, ObjBL.ErrorStr, False)

        Else

            txtIDBodega.Text = ObjBL.IDBodega
            txtNombreBodega.Text = ObjBL.NombreBodega
            txtIDAreaCajon.Text = ObjBL.IDAreaCajon
            txtNombre.Text = ObjBL.Nombre

        End If

        ObjBL = Nothing
    End Sub


    ''' <summary>
    ''' In edit mode the key boxes are made non-editable and the warehouse picker is hidden, so the
    ''' record's key cannot change; deleting becomes possible.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDAreaCajon)

    End Sub


    Private Sub ValidaPermisos()

        Dim objSeg As New Seguridad_Class

        If Page.IsPostBack Then

            objSeg.EliminaCookie(Page)

        End If

        ' The first check grants page access; the extra last argument in the later checks selects
        ' which button is shown.
        If Not objSeg.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, CInt(105)) Then

            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        Else

            ' This uses the inverse test, so a pair with only one "0" counts as capture here but
            ' as modification in Actualiza.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDAreaCajon") <> "0" Then

                'Modificacion
                cmdAceptar.Visible = objSeg.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, CInt(105), 4)

            Else

                'Captura
                cmdAceptar.Visible = objSeg.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, CInt(105), 2)

            End If

            cmdBorrar.Visible = objSeg.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, CInt(105), 3)

        End If

        objSeg = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Permissions run on every request, postbacks included, before any branch on IsPostBack.
        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            If Page.Request.QueryString.Get("IDBodega") <> "0" And _
                Page.Request.QueryString.Get("IDAreaCajon") <> "0" Then


                'Inhabilita ciertos campos
                InhabilitaModifica()

                'Acomoda botones
                cmdAceptar.Value = "Modificar"

                refreshCampos()

            End If

        End If

    End Sub

#End Region

    Private Sub cmdAceptar_ServerClick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Actualiza()

    End Sub

    Private Sub cmdBorrar_ServerClick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick

        Elimina()

    End Sub
End Class
