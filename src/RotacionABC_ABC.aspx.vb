' Web Forms page that adds, edits or deletes one RotacionABC record, with the IDRotacionABC query
' parameter choosing the mode: "0" means a new record, and any other value is the ID of an
' existing one. Page_Load checks permissions first; on the first request it either fills the
' fields from the stored record or proposes the next free ID. The accept button runs Actualiza,
' which adds or modifies, and the delete button runs Elimina. Each routine builds its own
' RotacionABC_Class, calls it, then checks Err and ErrorStr before showing a message or
' redirecting to the catalog list.
Option Strict On
Imports Utilerias
Partial Public Class RotacionABC_ABC
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    Private Sub Elimina()
        'Se crea un objeto 
        Dim Rotacion As New RotacionABC_Class

        ' Deletion keys only on the query-string ID, not on the form's txtID.
        Rotacion.IDRotacionABC = CInt(Request.QueryString.Get("IDRotacionABC"))
        Rotacion.Elimina()

        ' On failure the user stays on this page and sees the error text from the class.
        If (Rotacion.Err) Then
            Common_Class.DisplayError(Me, Rotacion.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            'Se redirecciona a RotacionABC.aspx
            Response.Redirect("/LORSANIX/Catalogos/RotacionABC.aspx")
        End If

        Rotacion = Nothing

    End Sub

    Private Sub Actualiza()
        'Se crea un objeto 
        Dim Rotacion As New RotacionABC_Class

        Rotacion.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim())
        ' Empty or non-numeric text is reported here, before anything is saved.
        Try
            ' CLng parses the text first, so "3000000000" becomes a Long and then overflows in
            ' CInt, while empty text raises InvalidCastException; both are caught below.
            Rotacion.ConteoXCiclo = CInt(CLng(txtConteoXCiclo.Text))
            Rotacion.Dispersion = CInt(CLng(txtDispersion.Text))
            Rotacion.Trabajo = CDbl(txtTrabajo.Text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Common_Class.DisplayError(Me, "Capture valores numéricos válidos")
            Exit Sub
        End Try
        Rotacion.Nmonico = BuscaEliminaCadena("'", txtNmonico.Text.Trim())


        ' A new record takes its key from txtID, which Maximo prefilled and the user may edit; an
        ' edit always keys on the query-string ID.
        If (Request.QueryString.Get("IDRotacionABC") = "0") Then
            Rotacion.IDRotacionABC = CInt(txtID.Text)
            Rotacion.Agrega()
        Else
            Rotacion.IDRotacionABC = CInt(Request.QueryString.Get("IDRotacionABC"))
            Rotacion.Modifica()
        End If

        If (Rotacion.Err) Then
            Common_Class.DisplayError(Me, Rotacion.ErrorStr)
        Else
            'Para que se pueda agregar más de un registro
            If (Request.QueryString.Get("IDRotacionABC") = "0") Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                ' Clearing the fields and calling Maximo again leaves the form ready for the next
                ' insert without a reload.
                txtID.Text = Nothing
                txtNombre.Text = Nothing
                txtConteoXCiclo.Text = Nothing
                txtDispersion.Text = Nothing
                txtTrabajo.Text = Nothing
                txtNmonico.Text = Nothing
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                'Se redirecciona a RotacionABC.aspx
                Response.Redirect("/LORSANIX/Catalogos/RotacionABC.aspx")
            End If
        End If
        Rotacion = Nothing

    End Sub


    Private Sub Maximo()
        'Se crea un objeto 
        Dim Rotacion As New RotacionABC_Class
        Dim MaximoID As Long

        ' The returned highest ID is used only when Err is not set.
        MaximoID = Rotacion.Maximo()

        If (Rotacion.Err) Then
            Common_Class.DisplayError(Me, Rotacion.ErrorStr)
        Else
            ' If the highest stored ID is 14, the field shows "15".
            txtID.Text = CStr(MaximoID + 1)
        End If

        Rotacion = Nothing

    End Sub

    Private Sub refreshCampos()
        'Se crea un objeto 
        Dim Rotacion As New RotacionABC_Class

        Rotacion.IDRotacionABC = CInt(Request.QueryString.Get("IDRotacionABC"))
        Rotacion.SeleccionaProceso()

        If (Rotacion.Err) Then
            Common_Class.DisplayError(Me, Rotacion.ErrorStr)
        Else
            txtID.Text = CStr(Rotacion.IDRotacionABC)
            txtNombre.Text = Rotacion.Nombre
            txtConteoXCiclo.Text = CStr(Rotacion.ConteoXCiclo)
            txtDispersion.Text = CStr(Rotacion.Dispersion)
            txtTrabajo.Text = CStr(Rotacion.Trabajo)
            txtNmonico.Text = Rotacion.Nmonico
            ' The ID is locked because Modifica keys on the query-string value, so edits to this
            ' field would be ignored.
            txtID.ReadOnly = True
        End If

        Rotacion = Nothing

    End Sub


    Private Sub ValidaPermisos()
        Dim Seguridad As Seguridad_Class = New Seguridad_Class

        'Se manda llamar la función para eliminar la cookie
        If (Page.IsPostBack) Then
            ' On every postback the cookie removal runs before the access check.
            Seguridad.EliminaCookie(Me.Page)
        End If

        ' Failing this page-level check redirects to the invalid-access page before any field is
        ' loaded.
        If (Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 79)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else

            ' The accept permission is checked with a different final argument for edit and for
            ' add; delete visibility is checked separately.
            If Not (Request.QueryString.Get("IDRotacionABC") = "0") Then
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 237, 4)
            Else
                cmdAceptar.Visible = Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 237, 2)
            End If
            cmdBorrar.Visible = Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 237, 3)
        End If

        Seguridad = Nothing
    End Sub


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Validando Permisos
        ValidaPermisos()

        ' Fields are filled only on the first request, so values the user posts back are not
        ' overwritten by stored data.
        If (Not Page.IsPostBack) Then

            lblUsuario.Text = User.Identity.Name
            'Si el parámetro es diferente de 0 entonces los datos se van a modificar
            If Not (Request.QueryString.Get("IDRotacionABC") = "0") Then
                ' Only in edit mode does the accept button read "Modificar" and the delete button
                ' become enabled.
                cmdAceptar.Value = "Modificar"
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                Maximo()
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
