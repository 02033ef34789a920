''' <summary>
''' Add, edit and delete page. IDTipoProducto = "0" in the query string means a new record.
''' </summary>
Public Class TipoProducto_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlClase As System.Web.UI.WebControls.DropDownList

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Elimina()
        Dim _Tipo As New TipoProducto_Class
        _Tipo.IDTipoProducto = CInt(Request.QueryString.Get("IDTipoProducto"))
        _Tipo.Elimina()

        If _Tipo.Err Then
            'hubo un error
            DisplayError(Me, _Tipo.ErrorStr, False)
        Else
            'se eliminó correctamente
            DisplayMsg(Me, "Elimina", "Información eliminada", False)
            'IMPORTANTE: como ya no hay registro que consultar, regreso a la pantalla original
            Response.Redirect("/LORSANIX/Catalogos/TipoProducto.aspx")
        End If
        _Tipo = Nothing
    End Sub

    Private Sub Actualiza()
        Dim _Tipo As New TipoProducto_Class
        ' On insert the key is taken from txtID, which Maximo fills with the next proposed value.
        ' On update it comes from the query string.
        _Tipo.IDClaseTipoProducto = CInt(ddlClase.SelectedValue)
        _Tipo.Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim)


        'Esto lo hago para identificar si se insertrta o se actualiza e lregistro
        If (Request.QueryString.Get("IDTipoProducto") = "0") Then
            'inserto
            _Tipo.IDTipoProducto = CInt(txtID.Text)
            _Tipo.Agrega()
        Else
            'actualizo
            _Tipo.IDTipoProducto = CInt(Request.QueryString.Get("IDTipoProducto"))
            _Tipo.Modifica()
        End If

        If _Tipo.Err Then
            'hubo un error
            DisplayError(Me, _Tipo.ErrorStr, False)
        Else
            'se hizo con exito
            If (Request.QueryString.Get("IDTipoProducto") = "0") Then
                ' After an insert the form is cleared and a new ID is proposed, so another record
                ' can be added without leaving the page.
                DisplayMsg(Me, "Agrega", "Información agregada", False)

                txtID.Text = Nothing
                ddlClase.SelectedIndex = 0
                txtNombre.Text = Nothing

                Maximo()
            Else
                DisplayMsg(Me, "Modifica", "Información modificada", False)
                ' After an edit, control goes back to the list page.
                Response.Redirect("/LORSANIX/Catalogos/TipoProducto.aspx")
            End If
        End If

        _Tipo = Nothing
    End Sub

    ''' <summary>
    ''' Proposes the largest existing ID plus one; for example, 12 gives "13". On error txtID is
    ''' left as it was.
    ''' </summary>
    Private Sub Maximo()
        Dim _Tipo As New TipoProducto_Class
        Dim Maximo As Long
        Maximo = _Tipo.Maximo()

        If _Tipo.Err Then
            'hubo un error
            DisplayError(Me, _Tipo.ErrorStr, False)
        Else
            'se hizo con exito
            txtID.Text = CStr(Maximo + 1)
        End If

        _Tipo = Nothing
    End Sub

    Private Sub refreshCampos()
        Dim _Tipo As New TipoProducto_Class
        _Tipo.IDTipoProducto = CInt(Request.QueryString.Get("IDTipoProducto"))

        _Tipo.SeleccionaProceso()

        If _Tipo.Err Then
            'hubo un error
            DisplayError(Me, _Tipo.ErrorStr, False)
        Else
            'se hizo con exito
            txtID.Text = CStr(_Tipo.IDTipoProducto)
            ' Picks the class by its value, so ddlClase must already be filled; that is why
            ' Page_Load calls LlenaCombo first.
            ddlClase.SelectedIndex = BuscaEnCombo(ddlClase, CStr(_Tipo.IDClaseTipoProducto))

            txtNombre.Text = _Tipo.Nombre

            'para que solo se pueda modificar y no capturar otro
            NoEditable(txtID)
        End If
        _Tipo = Nothing
    End Sub


    Private Sub LlenaCombo()
        Dim _Tipo As New EntidadC_Class(EntidadC_Class.Entidad.ClaseTipoProducto)
        _Tipo.CargaComboDB(ddlClase)

        If _Tipo.Err Then
            'hubo un error
            DisplayError(Me, _Tipo.ErrorStr, False)
        End If

        _Tipo = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Sec As New Seguridad_Class

        If Page.IsPostBack = True Then
            _Sec.EliminaCookie(Page)
        End If

        ' A missing IDTipoProducto compares as an empty string, which is not "0", so it is treated
        ' as an edit.
        If _Sec.Valida(Page.User.Identity.Name, Session("Rol"), 1, 5, 70) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDTipoProducto") <> "0" Then
                cmdAceptar.Visible = _Sec.Valida(Page.User.Identity.Name, Session("Rol"), 1, 5, 70, Permisos.Edita)
            Else
                ' The Accept button needs Edita for an existing record and Alta for a new one. The
                ' Delete button needs Baja in both cases.
                cmdAceptar.Visible = _Sec.Valida(Page.User.Identity.Name, Session("Rol"), 1, 5, 70, Permisos.Alta)
            End If

            cmdBorrar.Visible = _Sec.Valida(Page.User.Identity.Name, Session("Rol"), 1, 5, 70, Permisos.Baja)
        End If

        _Sec = Nothing

    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        'Put user code to initialize the page here
        If Page.IsPostBack = False Then
            lblUsuario.Text = Page.User.Identity.Name
            LlenaCombo()

            'Esto lo hago para identificar si se insertrta o se actualiza e lregistro
            If (Request.QueryString.Get("IDTipoProducto") <> "0") Then
                'actualiza
                cmdAceptar.Value = "Modificar"
                ' Delete is enabled only when an existing record is being edited.
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                'debo darle un valor al catálogo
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
