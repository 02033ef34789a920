' Web Forms page for adding, editing and deleting one equipment configuration record, keyed by the
' IDEquipo and IDConfiguracionEquipo query-string values. When both values are "0" the page adds a
' new record. Otherwise it loads the stored record, locks its keys and saves edits or deletes it.
' Every request first runs the permission check, and each operation builds a fresh
' ConfiguracionEquipo_Class. The page then reads that object's Err and ErrorStr after the call to
' decide between showing an error and confirming.
Imports System.Web
Imports System.Web.UI
Imports System.Web.HttpServerUtility
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls


Partial Public Class ConfiguracionEquipo_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la elimine o modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record named by the query string, not by the form boxes, so the keys shown on
    ''' screen cannot redirect the delete. CLng throws on a non-numeric value such as "abc". On
    ''' success the redirect ends the current response.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionEquipo_Class As New ConfiguracionEquipo_Class
        _ConfiguracionEquipo_Class.IDEquipo = CLng(Page.Request.QueryString.Get("IDEquipo"))
        _ConfiguracionEquipo_Class.IDConfiguracionEquipo = CLng(Page.Request.QueryString.Get("IDConfiguracionEquipo"))
        _ConfiguracionEquipo_Class.Elimina()
        If _ConfiguracionEquipo_Class.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionEquipo_Class.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionEquipo.aspx")
        End If
        _ConfiguracionEquipo_Class = Nothing
    End Sub

    Private Sub Inicializa()
        txtIDEquipo.Text = Nothing
        txtNombreEquipo.Text = Nothing
        txtIDConfiguracionEquipo.Text = Nothing
        txtIDLineaVenta.Text = Nothing
        txtNombreLineaVenta.Text = Nothing
        txtIDTipoTarea.Text = Nothing
        txtNombreTipoTarea.Text = Nothing
        txtIDTipoMovimiento.Text = Nothing
        txtNombreTipoMovimiento.Text = Nothing
    End Sub


    ''' <summary>
    ''' Asks the data class for the highest existing configuration number of the equipment in
    ''' txtIDEquipo and proposes the next one. For example, a result of 7 puts 8 in the box and
    ''' returns 8.
    ''' </summary>
    Private Function Maximo() As Long
        Dim _ConfiguracionEquipo_Class As New ConfiguracionEquipo_Class
        _ConfiguracionEquipo_Class.IDEquipo = txtIDEquipo.Text
        Dim l As Long = _ConfiguracionEquipo_Class.Maximo()
        If _ConfiguracionEquipo_Class.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionEquipo_Class.ErrorStr, False)
        Else
            txtIDConfiguracionEquipo.Text = l + 1
        End If
        _ConfiguracionEquipo_Class = Nothing
        ' On error the box keeps its earlier text, so the value returned is whatever was already
        ' there, or 0 when the box is blank.
        If txtIDConfiguracionEquipo.Text = Nothing Then Return 0
        Return CInt(txtIDConfiguracionEquipo.Text)
    End Function


    ''' <summary>
    ''' Copies only the non-key fields, so the caller must set IDEquipo and IDConfiguracionEquipo
    ''' separately for add or edit.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionEquipo As ConfiguracionEquipo_Class)
        _ConfiguracionEquipo.IDLineaVenta = txtIDLineaVenta.Text
        _ConfiguracionEquipo.IDTipoTarea = txtIDTipoTarea.Text
        _ConfiguracionEquipo.IDTipoMovimiento = General_Module.SSi(txtIDTipoMovimiento.Text, Nothing, txtIDTipoMovimiento.Text)
    End Sub

    Private Sub Actualiza()

        'Manda al objeto {con} todos los valores del formulario
        Dim _ConfiguracionEquipo_Class As New ConfiguracionEquipo_Class
        AsignaPropiedades(_ConfiguracionEquipo_Class)


        ' Both keys being "0" means add mode, and the same test is repeated after the save to
        ' choose the message.
        If Page.Request.QueryString.Get("IDEquipo") = "0" And _
         Page.Request.QueryString.Get("IDConfiguracionEquipo") = "0" Then
            _ConfiguracionEquipo_Class.IDEquipo = txtIDEquipo.Text
            ' A configuration number the user typed is kept; only a blank box triggers automatic
            ' numbering.
            If txtIDConfiguracionEquipo.Text <> Nothing Then
                _ConfiguracionEquipo_Class.IDConfiguracionEquipo = txtIDConfiguracionEquipo.Text
            Else
                _ConfiguracionEquipo_Class.IDConfiguracionEquipo = Maximo()
                ' A blank box here means Maximo failed and has already shown its error, so the add
                ' is skipped instead of saving with key 0.
                If txtIDConfiguracionEquipo.Text = Nothing Then Exit Sub
            End If
            _ConfiguracionEquipo_Class.Agrega()
        Else
            ' Any key pair other than both-zero is treated as an edit, and the keys come from the
            ' query string, so the locked boxes cannot change which record is modified.
            _ConfiguracionEquipo_Class.IDEquipo = Page.Request.QueryString.Get("IDEquipo")
            _ConfiguracionEquipo_Class.IDConfiguracionEquipo = Page.Request.QueryString.Get("IDConfiguracionEquipo")
            _ConfiguracionEquipo_Class.Modifica()
        End If

        If _ConfiguracionEquipo_Class.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionEquipo_Class.ErrorStr, False)
        Else
            If Page.Request.QueryString.Get("IDEquipo") = "0" And _
                Page.Request.QueryString.Get("IDConfiguracionEquipo") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                ' After an add the form is cleared and the page stays open, so another
                ' configuration can be entered.
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionEquipo.aspx")
            End If
        End If
        _ConfiguracionEquipo_Class = Nothing
    End Sub

    ''' <summary>
    ''' Fills every box, including the descriptive name boxes, which AsignaPropiedades never reads
    ''' back.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionEquipo As ConfiguracionEquipo_Class)
        txtIDEquipo.Text = _ConfiguracionEquipo.IDEquipo
        txtNombreEquipo.Text = _ConfiguracionEquipo.NombreEquipo
        txtIDConfiguracionEquipo.Text = _ConfiguracionEquipo.IDConfiguracionEquipo
        'Controles Padres
        txtIDLineaVenta.Text = _ConfiguracionEquipo.IDLineaVenta
        txtNombreLineaVenta.Text = _ConfiguracionEquipo.NombreLineaVenta
        txtIDTipoTarea.Text = _ConfiguracionEquipo.IDTipoTarea
        txtNombreTipoTarea.Text = _ConfiguracionEquipo.NombreTipoTarea
        txtIDTipoMovimiento.Text = IIf(_ConfiguracionEquipo.IDTipoMovimiento = Nothing, Nothing, _ConfiguracionEquipo.IDTipoMovimiento)
        txtNombreTipoMovimiento.Text = _ConfiguracionEquipo.NombreTipoMovimiento
    End Sub

    ''' <summary>
    ''' Loads the record for edit mode. Page_Load calls it only on the first request, so postbacks
    ''' keep what the user typed.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionEquipo_Class As New ConfiguracionEquipo_Class
        _ConfiguracionEquipo_Class.IDEquipo = CLng(Page.Request.QueryString.Get("IDEquipo"))
        _ConfiguracionEquipo_Class.IDConfiguracionEquipo = CLng(Page.Request.QueryString.Get("IDConfiguracionEquipo"))
        _ConfiguracionEquipo_Class.SeleccionaProceso()
        If _ConfiguracionEquipo_Class.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionEquipo_Class.ErrorStr, False)
        Else
            AsignaControles(_ConfiguracionEquipo_Class)
        End If
        _ConfiguracionEquipo_Class = Nothing
    End Sub

    ''' <summary>
    ''' In edit mode the delete button is enabled, and both key boxes are locked. The equipment
    ''' picker is hidden so the keys cannot change.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDEquipo)
        cmdEquipo.Visible = False
        Common_Class.NoEditable(txtIDConfiguracionEquipo)
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included. A failed base check redirects before any button
    ''' is shown. The extra last argument selects which action's permission decides the visibility
    ''' of Aceptar and Borrar.
    ''' </summary>
    Private Sub ValidaPermisos()
        'Define si tiene permiso para Ver
        Dim _Seguridad_Class As New Seguridad_Class
        ' Valida is called only after EliminaCookie runs on postbacks.
        If Page.IsPostBack Then _Seguridad_Class.EliminaCookie(Me.Page)

        ' The three numeric arguments are passed unchanged to every Valida call in this method.
        If Not _Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 208) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Not (Page.Request.QueryString.Get("IDEquipo") = "0" And Page.Request.QueryString.Get("IDConfiguracionEquipo") = "0") Then
                'En el caso de que no sean ambas cero se tiene activado Modifica
                cmdAceptar.Visible = _Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 208, 4)
            Else
                'Define si tiene permiso para Agregar
                cmdAceptar.Visible = _Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 208, 2)
            End If
            'Identifica si se tiene permiso de eliminar
            cmdBorrar.Visible = _Seguridad_Class.Valida(User.Identity.Name, Session("Rol"), 1, 5, 208, 3)
        End If
        _Seguridad_Class = Nothing
    End Sub

    ''' <summary>
    ''' Permission checks come before anything else, so a denied user is redirected before data is
    ''' loaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            ' Edit mode, with the Modificar caption and the loaded fields, starts only when both
            ' keys are non-zero. With no query string both values are Nothing, which VB treats as
            ' equal to "", so the page stays in add mode.
            If Page.Request.QueryString.Get("IDEquipo") <> "0" And Page.Request.QueryString.Get("IDConfiguracionEquipo") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If


        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

End Class
