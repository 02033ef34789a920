' Maintains one record that pairs a destination and an output type with a number of expiry days.
' On every request, ValidaPermisos checks the user's access and sets which buttons are shown. On
' first load, if both IDDestino and IDTipoSalida in the query string are non-zero, the page
' switches to modify mode and fills the form from the stored record. Accept adds or modifies, and
' delete removes the record named by the query keys. Each action uses a new
' ConfiguracionDiasCaducidadDestino_Class object and then reports either its ErrorStr or a
' confirmation.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient


Public Class DiasCaducidadDestino_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' These text boxes hold the record's fields; only the ID boxes and txtDiasCaducidad are
    ''' converted or used as keys when saving.
    ''' </summary>
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoSalida As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPrioridad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipoSalida As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtDiasCaducidad As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ' Eliminar la información
    Private Sub Elimina()
        ' The record to delete is identified only by the query string, never by the text boxes, so
        ' editing the form cannot change which record is removed.
        Dim _ConfiguracionDiasCaducidadDestino As New ConfiguracionDiasCaducidadDestino_Class
        _ConfiguracionDiasCaducidadDestino.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
        _ConfiguracionDiasCaducidadDestino.IDTipoSalida = Trim(Request.QueryString.Get("IDTipoSalida"))
        _ConfiguracionDiasCaducidadDestino.Elimina()

        ' Err and ErrorStr are read after the operation; on failure the page stays put and shows
        ' the message.
        If _ConfiguracionDiasCaducidadDestino.Err Then
            DisplayError(Me, _ConfiguracionDiasCaducidadDestino.ErrorStr)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada")
            ' On success the user is sent back to the list page.
            Response.Redirect("/LORSANIX/Catalogos/DiasCaducidadDestino.aspx")
        End If

        _ConfiguracionDiasCaducidadDestino = Nothing
    End Sub

    'Inicialización los controles
    Private Sub Inicializa()
        txtIDDestino.Text = vbNullString
        txtNombreDestino.Text = vbNullString
        txtIDTipoSalida.Text = vbNullString
        txtNombreTipoSalida.Text = vbNullString
        txtDiasCaducidad.Text = vbNullString
    End Sub

    'Asigna los valores del formulario
    Private Sub AsignaPropiedades(ByVal _ConfiguracionDiasCaducidadDestino As ConfiguracionDiasCaducidadDestino_Class)
        ' CInt and CLng throw if the text is empty or not numeric, for example "" or "abc"; "15"
        ' in txtDiasCaducidad becomes 15.
        _ConfiguracionDiasCaducidadDestino.IDTipoSalida = CInt(txtIDTipoSalida.Text)
        _ConfiguracionDiasCaducidadDestino.NombreTipoSalida = txtNombreTipoSalida.Text
        _ConfiguracionDiasCaducidadDestino.IDDestino = txtIDDestino.Text
        _ConfiguracionDiasCaducidadDestino.NombreDestino = txtNombreDestino.Text.Trim
        _ConfiguracionDiasCaducidadDestino.DiasCaducidad = CLng(txtDiasCaducidad.Text)
    End Sub

    ' Actualizar el catalogo
    Private Sub Actualiza()
        Dim _ConfiguracionDiasCaducidadDestino As New ConfiguracionDiasCaducidadDestino_Class
        AsignaPropiedades(_ConfiguracionDiasCaducidadDestino)

        ' A query key that is missing compares as an empty string in VB, so it is not "0" and
        ' selects the modify branch.
        If Request.QueryString.Get("IDDestino") = "0" Or Request.QueryString.Get("IDTipoSalida") = "0" Then
            ' In add mode the keys come from the form, trimmed, and replace the values
            ' AsignaPropiedades just set.
            _ConfiguracionDiasCaducidadDestino.IDTipoSalida = Trim(txtIDTipoSalida.Text)
            _ConfiguracionDiasCaducidadDestino.IDDestino = Trim(txtIDDestino.Text)
            _ConfiguracionDiasCaducidadDestino.Agrega()
        Else
            ' In modify mode the stored keys from the query string win, so the record being
            ' changed stays the one that was opened.
            _ConfiguracionDiasCaducidadDestino.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
            _ConfiguracionDiasCaducidadDestino.IDTipoSalida = Trim(Request.QueryString.Get("IDTipoSalida"))
            _ConfiguracionDiasCaducidadDestino.Modifica()
        End If

        If _ConfiguracionDiasCaducidadDestino.Err Then
            DisplayError(Me, _ConfiguracionDiasCaducidadDestino.ErrorStr)
        Else
            ' The same test is repeated because the branch decides the follow-up: after an add the
            ' form is cleared for another entry, and after a modify the user returns to the list.
            If Request.QueryString.Get("IDDestino") = "0" Or Request.QueryString.Get("IDTipoSalida") = "0" Then
                Inicializa()
                DisplayMsg(Me, "Agrega", "Información agregada")
            Else
                DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/DiasCaducidadDestino.aspx")
            End If
        End If

        _ConfiguracionDiasCaducidadDestino = Nothing
    End Sub

    'Asigna las caracteristicas de las acciones a realizar en los controles
    Private Sub AsignaControles(ByVal _ConfiguracionDiasCaducidadDestino As ConfiguracionDiasCaducidadDestino_Class)
        ' With Option Strict Off, numeric properties such as IDTipoSalida and DiasCaducidad are
        ' converted to text implicitly.
        txtIDDestino.Text = _ConfiguracionDiasCaducidadDestino.IDDestino
        txtNombreDestino.Text = _ConfiguracionDiasCaducidadDestino.NombreDestino
        txtIDTipoSalida.Text = _ConfiguracionDiasCaducidadDestino.IDTipoSalida
        txtNombreTipoSalida.Text = _ConfiguracionDiasCaducidadDestino.NombreTipoSalida
        txtDiasCaducidad.Text = _ConfiguracionDiasCaducidadDestino.DiasCaducidad
    End Sub

    'Refresca la información de los parámetros que fueron seleccionados de la lista anterior
    Private Sub refreshCampos()
        Dim _ConfiguracionDiasCaducidadDestino As New ConfiguracionDiasCaducidadDestino_Class

        _ConfiguracionDiasCaducidadDestino.IDDestino = Trim(Request.QueryString.Get("IDDestino"))
        _ConfiguracionDiasCaducidadDestino.IDTipoSalida = Trim(Request.QueryString.Get("IDTipoSalida"))
        ' SeleccionaProceso loads the record for the two keys into the object's properties; the
        ' form is filled only when Err is not set.
        _ConfiguracionDiasCaducidadDestino.SeleccionaProceso()

        If _ConfiguracionDiasCaducidadDestino.Err Then
            DisplayError(Me, _ConfiguracionDiasCaducidadDestino.ErrorStr)
        Else
            AsignaControles(_ConfiguracionDiasCaducidadDestino)
        End If
        _ConfiguracionDiasCaducidadDestino = Nothing
    End Sub

    'Bloquear el detalle del formulario
    Private Sub InhabilitaDetalle()
        ' Used for the read-only view: both action buttons are hidden, all fields are locked, and
        ' the lookup buttons are removed.
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        NoEditable(txtIDDestino)
        NoEditable(txtNombreDestino)
        NoEditable(txtIDTipoSalida)
        NoEditable(txtNombreTipoSalida)
        NoEditable(txtDiasCaducidad)

        cmdTipoSalida.Visible = False
        cmdDestino.Visible = False
    End Sub

    'Bloquear en el formulario
    Private Sub InhabilitaModifica()
        ' Called from Page_Load after ValidaPermisos, so when Detalle is "SI" the button
        ' visibility set there is overridden to hidden.
        cmdBorrar.Disabled = False
        ' The destination key of an existing record cannot be edited.
        txtIDDestino.ReadOnly = True

        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ' Validar los permisos del usuario
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        ' On postback the cookie is removed before permissions are checked again.
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)

        ' Users without base access are redirected away before any button is configured.
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Uses And, like Page_Load, so the modify permission applies only when both keys are
            ' non-zero; any "0" key checks the add permission.
            If Request.QueryString.Get("IDDestino") <> "0" And Request.QueryString.Get("IDTipoSalida") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45, NivelEnum.modifica)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45, NivelEnum.agrega)
            End If
            ' Delete visibility depends only on the delete permission and not on the mode.
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 45, NivelEnum.elimina)
        End If
        _Seguridad = Nothing
    End Sub

    ' Cargar la pagina
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Form values are loaded only on the first request; on postback the posted control values
        ' are kept, so the user's edits reach Actualiza.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' Both keys are checked here, so only a link with non-zero IDDestino and IDTipoSalida
            ' loads the stored record and switches the button to "Modificar".
            If Request.QueryString.Get("IDDestino") <> "0" And Request.QueryString.Get("IDTipoSalida") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

    ' Actualiza la captura
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Postback click events run after Page_Load, so permissions are already checked when this
        ' runs.
        Actualiza()
    End Sub

    ' Eliminar la información
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        ' Deletes the record identified by the query string, whatever the form shows.
        Elimina()
    End Sub

End Class
