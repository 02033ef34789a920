''' <summary>
''' Web Forms page that adds, edits or deletes one route record through Ruta_Class, with the
''' query-string value IDRuta choosing the mode: "0" means a new route, and any other value edits
''' that route. Every request first checks permissions. On the first load the page fills the
''' route-type list and then either loads the existing record or proposes the next free ID. The
''' buttons post back to Actualiza or Elimina. After each Ruta_Class call the page checks Err and
''' shows ErrorStr through DisplayError if the call failed. After an add, the cost checkbox can send
''' the user on to the route-cost page with the new ID.
''' </summary>
Public Class Ruta_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtID As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlTipo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkCostoRuta As System.Web.UI.WebControls.CheckBox

    'El Diseñador de Web Forms necesita esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The ID to delete comes from the query string, not from txtID. On success the user goes back
    ''' to the route list page.
    ''' </summary>
    Private Sub Elimina()
        Dim oRuta As New Ruta_Class
        oRuta.IDRuta = CInt(Request.QueryString.Get("IDRuta"))
        oRuta.Elimina()
        If oRuta.Err Then
            DisplayError(Me, oRuta.ErrorStr)
        Else
            DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/Ruta.aspx")
        End If
        oRuta = Nothing
    End Sub

    Private Sub EscribeValores()
        Dim oPagesVars As New VariablesPC_Class
        ' Under the user's name, writes a value keyed to the cost page's URL that points back to
        ' this page in new mode. The cost page can use it to return here.
        oPagesVars.Escribe(lblUsuario.Text, "/LORSANIX/Catalogos/CostoRuta_ABC.aspx.Url", "/LORSANIX/Catalogos/Ruta_ABC.aspx?IDRuta=0")
        If oPagesVars.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

    Private Sub Inicializa()
        txtID.Text = Nothing
        ddlTipo.SelectedIndex = 0
        txtNombre.Text = Nothing
    End Sub

    Private Sub AsignaPropiedades(ByVal _Ruta As Ruta_Class)
        With _Ruta
            .IDTipoRuta = CInt(ddlTipo.SelectedValue)
            .Nombre = BuscaEliminaCadena("'", txtNombre.Text.Trim) 'Quita apostrofe
        End With
    End Sub

    Private Sub Actualiza()
        Dim oRuta As New Ruta_Class                                 'Se crea un objeto de la clase Ruta_Class

        AsignaPropiedades(oRuta)

        ' In add mode the ID is whatever is in txtID, either proposed by Maximo or typed by the
        ' user. In edit mode it comes from the query string, because refreshCampos makes txtID
        ' read-only there.
        If Request.QueryString.Get("IDRuta") = "0" Then             'Verifica si es un nuevo Ruta
            ' CInt fails on a blank or non-numeric entry, so the ID box must hold a number before
            ' an add.
            oRuta.IDRuta = CInt(txtID.Text)
            oRuta.Agrega()
        Else
            oRuta.IDRuta = CInt(Request.QueryString.Get("IDRuta"))
            oRuta.Modifica()
        End If
        If oRuta.Err Then
            DisplayError(Me, oRuta.ErrorStr)
        Else
            If Request.QueryString.Get("IDRuta") = "0" Then         'Verifica si es un nuevo Ruta
                DisplayMsg(Me, "Agrega", "Información agregada")
                ' Checkbox unchecked: the form is cleared and the next ID is proposed so another
                ' route can be added. Checkbox checked: the return URL is saved and the new ID is
                ' passed to the cost page as _IDRuta.
                If Not chkCostoRuta.Checked Then
                    Inicializa()
                    Maximo()
                Else
                    EscribeValores()
                    Response.Redirect("/LORSANIX/Catalogos/CostoRuta_ABC.aspx?IDCostoRuta=0&_IDRuta=" & txtID.Text)
                End If
            Else
                DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/Ruta.aspx")
            End If
        End If
        oRuta = Nothing
    End Sub

    ''' <summary>
    ''' Proposes the next ID as the highest existing one plus one. For example, a maximum of 17 puts
    ''' "18" in txtID.
    ''' </summary>
    Private Sub Maximo()
        Dim oRuta As New Ruta_Class
        Dim Max As Long

        Max = oRuta.Maximo
        If oRuta.Err Then
            DisplayError(Me, oRuta.ErrorStr)
        Else
            txtID.Text = CStr(Max + 1)
        End If
        oRuta = Nothing
    End Sub

    ''' <summary>
    ''' Edit mode. The record is loaded by its query-string ID.
    ''' </summary>
    Private Sub refreshCampos()
        Dim oRuta As New Ruta_Class

        oRuta.IDRuta = CInt(Request.QueryString.Get("IDRuta"))
        oRuta.SeleccionaProceso()
        If oRuta.Err Then
            DisplayError(Me, oRuta.ErrorStr)
        Else
            txtID.Text = CStr(oRuta.IDRuta)
            ' Selects the list entry whose value matches the stored type ID. The list must already
            ' be filled, which is why Page_Load calls LlenaCombo first.
            ddlTipo.SelectedIndex = BuscaEnCombo(ddlTipo, CStr(oRuta.IDTipoRuta))
            txtNombre.Text = oRuta.Nombre

            txtID.ReadOnly = True
        End If
        oRuta = Nothing
    End Sub

    ''' <summary>
    ''' New-mode setup. Enables the cost checkbox, sets its starting state through IniciaIrURL for
    ''' this user and page path, and proposes the next ID.
    ''' </summary>
    Private Sub refreshCampos(ByVal bAlta As Boolean)
        chkCostoRuta.Enabled = True
        IniciaIrURL(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkCostoRuta)
        Maximo()
    End Sub

    Private Sub LlenaCombo()
        Dim oTipoRuta As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoRuta)
        oTipoRuta.CargaComboDB(ddlTipo)
        If oTipoRuta.Err Then
            DisplayError(Me, oTipoRuta.ErrorStr)
        End If
        oTipoRuta = Nothing
    End Sub

    ''' <summary>
    ''' Users without base access are redirected away. Otherwise the last argument of Valida decides
    ''' what is shown: level 4 shows the save button when editing, level 2 shows it when adding, and
    ''' level 3 shows the delete button.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Sec As New Seguridad_Class

        If Page.IsPostBack Then
            Sec.EliminaCookie(Page)
        End If
        If Not Sec.Valida(User.Identity.Name, CInt(Session("Rol")), SubArea.FINANZAS, Secciones.Tablas, Pagina.Ruta) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDRuta") <> "0" Then
                cmdAceptar.Visible = Sec.Valida(User.Identity.Name, CInt(Session("Rol")), SubArea.FINANZAS, Secciones.Tablas, Pagina.Ruta, 4)
            Else
                cmdAceptar.Visible = Sec.Valida(User.Identity.Name, CInt(Session("Rol")), SubArea.FINANZAS, Secciones.Tablas, Pagina.Ruta, 2)
            End If
            cmdBorrar.Visible = Sec.Valida(User.Identity.Name, CInt(Session("Rol")), SubArea.FINANZAS, Secciones.Tablas, Pagina.Ruta, 3)
        End If
        Sec = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included. Load runs before the button
    ''' click handlers, so the check always comes first.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name()
            LlenaCombo()
            If Request.QueryString.Get("IDRuta") <> "0" Then
                cmdAceptar.Value = "Modificar"
                ' Delete is enabled only when an existing route is being edited.
                cmdBorrar.Disabled = False
                refreshCampos()
            Else
                refreshCampos(True)
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' Saves the checkbox state under the same user and page-path pair that IniciaIrURL reads when
    ''' the page opens in new mode.
    ''' </summary>
    Private Sub chkCostoRuta_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCostoRuta.CheckedChanged
        EscribeIrURL(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkCostoRuta.Checked)
    End Sub
End Class
