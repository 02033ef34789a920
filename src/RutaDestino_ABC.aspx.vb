''' <summary>
''' Web Forms page that adds, edits or deletes one route-destination record, identified by the
''' IDRuta and IDDestino query-string values. When both values are "0" the page is in add mode: it
''' proposes the next sequence number, Accept calls Agrega, and the form is cleared for another
''' entry. Otherwise it loads the record, locks the key fields, and Accept calls Modifica. Each
''' operation builds a fresh RutaDestino_Class, sets its properties, calls one method and then
''' checks Err and ErrorStr. Permission checks run on every request before anything else and decide
''' which buttons are visible.
''' </summary>
Public Class RutaDestino_ABC
    Inherits System.Web.UI.Page


#Region " Codigo generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDRuta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreRuta As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdRuta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Textbox1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Textbox3 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Textbox4 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSecuencia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtKilometros As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtValorComparativo As System.Web.UI.WebControls.TextBox

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record the page was opened for, using the query-string keys rather than the text
    ''' boxes. The IDRuta value must convert to Integer and IDDestino must be present, or the
    ''' conversion or the Trim call throws before the delete. On success it returns to the catalogue
    ''' list.
    ''' </summary>
    Private Sub Elimina()

        Dim oRutaDestino As New RutaDestino_Class

        oRutaDestino.IDRuta = CType(Request.QueryString.Get("IDRuta"), Integer)
        oRutaDestino.IDDestino = Request.QueryString.Get("IDDestino").Trim
        oRutaDestino.Elimina()
        If (oRutaDestino.Err) Then
            Common_Class.DisplayError(Me, oRutaDestino.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/RutaDestino.aspx")
        End If
        oRutaDestino = Nothing
    End Sub

    ''' <summary>
    ''' Blanks every field so the form is ready for another new entry after a successful add.
    ''' </summary>
    Private Sub Inicializa()

        txtIDRuta.Text = Nothing
        txtNombreRuta.Text = Nothing
        txtIDDestino.Text = Nothing
        txtNombreDestino.Text = Nothing
        txtSecuencia.Text = Nothing
        txtKilometros.Text = Nothing
        txtValorComparativo.Text = Nothing
    End Sub

    Private Sub Actualiza()

        Dim oRutaDestino As New RutaDestino_Class

        oRutaDestino.Secuencia = txtSecuencia.Text
        oRutaDestino.Kilometros = SSi(txtKilometros.Text, Nothing, txtKilometros.Text)
        oRutaDestino.ValorComparativo = SSi(txtValorComparativo.Text, Nothing, txtValorComparativo.Text)

        ' Add mode applies only when both keys are "0". For example, IDRuta=0&IDDestino=0 adds
        ' using the keys typed in the text boxes, while IDRuta=3&IDDestino=A modifies using the
        ' query-string keys, so edits to the key boxes are ignored.
        If (Request.QueryString.Get("IDRuta") = "0" And Request.QueryString.Get("IDDestino") = "0") Then
            oRutaDestino.IDRuta = txtIDRuta.Text
            oRutaDestino.IDDestino = txtIDDestino.Text.Trim
            oRutaDestino.Agrega()
        Else
            oRutaDestino.IDRuta = Request.QueryString.Get("IDRuta")
            oRutaDestino.IDDestino = Request.QueryString.Get("IDDestino").Trim
            oRutaDestino.Modifica()
        End If
        If (oRutaDestino.Err) Then
            Common_Class.DisplayError(Me, oRutaDestino.ErrorStr, False)
        Else
            ' After an add the page stays open, cleared and with a new proposed sequence, so
            ' several records can be entered in a row; after a modify it returns to the list.
            If (Request.QueryString.Get("IDRuta") = "0" And Request.QueryString.Get("IDDestino") = "0") Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                Inicializa()
                Maximo()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/RutaDestino.aspx")
            End If
        End If
        oRutaDestino = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded record into the form. A zero Kilometros or ValorComparativo is shown as an
    ''' empty box rather than "0": for example, Kilometros = 0 leaves txtKilometros blank, while 12
    ''' shows "12".
    ''' </summary>
    Private Sub AsignaControles(ByVal _RutaDestino As RutaDestino_Class)
        txtIDRuta.Text = _RutaDestino.IDRuta
        txtNombreRuta.Text = _RutaDestino.NombreRuta
        txtIDDestino.Text = _RutaDestino.IDDestino
        txtNombreDestino.Text = _RutaDestino.NombreDestino
        txtSecuencia.Text = _RutaDestino.Secuencia
        txtKilometros.Text = IIf(_RutaDestino.Kilometros = 0, Nothing, _RutaDestino.Kilometros)
        txtValorComparativo.Text = IIf(_RutaDestino.ValorComparativo = 0, Nothing, _RutaDestino.ValorComparativo)
    End Sub

    ''' <summary>
    ''' Proposes the next sequence as one above the value returned by the data class: if Maximo
    ''' returns 7, txtSecuencia shows 8. No key properties are set on the object before the call,
    ''' and the box is left untouched if the call reports an error.
    ''' </summary>
    Private Sub Maximo()
        Dim oRutaDestino As New RutaDestino_Class
        Dim intSec As Long

        intSec = oRutaDestino.Maximo()
        If (oRutaDestino.Err) Then
            Common_Class.DisplayError(Me, oRutaDestino.ErrorStr, False)
        Else
            txtSecuencia.Text = intSec + 1
        End If
        oRutaDestino = Nothing
    End Sub

    ''' <summary>
    ''' Reloads the record named by the query-string keys through SeleccionaProceso and fills the
    ''' form only when no error is reported.
    ''' </summary>
    Private Sub refreshCampos()
        Dim oRutaDestino As New RutaDestino_Class

        oRutaDestino.IDRuta = Request.QueryString.Get("IDRuta")
        oRutaDestino.IDDestino = Request.QueryString.Get("IDDestino").Trim
        oRutaDestino.SeleccionaProceso()
        If (oRutaDestino.Err) Then
            Common_Class.DisplayError(Me, oRutaDestino.ErrorStr, False)
        Else
            AsignaControles(oRutaDestino)
        End If
        oRutaDestino = Nothing

    End Sub

    ''' <summary>
    ''' Used in edit mode: locks both key boxes and hides their lookup buttons so the record's
    ''' identity cannot change, and enables Delete. Whether Delete is visible is decided separately
    ''' in ValidaPermisos.
    ''' </summary>
    Private Sub InhabilitaModifica()

        'Inhabilita los controles de las llaves del registro

        cmdBorrar.Disabled = False

        Common_Class.NoEditable(txtIDRuta)
        cmdRuta.Visible = False
        Common_Class.NoEditable(txtIDDestino)
        cmdDestino.Visible = False

    End Sub

    ''' <summary>
    ''' A failed base check for module 181 redirects to the invalid-access page. Otherwise each
    ''' button's visibility comes from a further check whose last argument differs by action: 4 for
    ''' Accept in edit mode, 2 for Accept in add mode, and 3 for Delete. On postbacks EliminaCookie
    ''' is called before validating.
    ''' </summary>
    Private Sub ValidaPermisos()

        Const _modulo As Integer = 181

        Dim _ok As Boolean
        Dim oSeguridad As New Seguridad_Class

        If (Page.IsPostBack) Then
            oSeguridad.EliminaCookie(Page)
        End If
        _ok = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, _modulo)

        If (Not _ok) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Not (Request.QueryString.Get("IDRuta") = "0" And Request.QueryString.Get("IDDestino") = "0") Then
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, _modulo, 4)
            Else
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, _modulo, 2)
            End If

            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, _modulo, 3)

        End If
        oSeguridad = Nothing

    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, including postbacks, before the click handlers
    ''' run. Mode setup and data loading happen only on the first request, so posted-back field
    ''' values are kept rather than reloaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Validar permisos
        ValidaPermisos()

        If (Page.IsPostBack = False) Then

            lblUsuario.Text = User.Identity.Name

            If Not (Request.QueryString.Get("IDRuta") = "0" And Request.QueryString.Get("IDDestino") = "0") Then
                'Actualización
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                'nuevo
                Maximo()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Accept adds or modifies depending on the query-string mode; Delete removes the current
    ''' record.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
