''' <summary>
''' Backs a form that adds, modifies or deletes one restock configuration, identified by a
''' warehouse, station and restock type taken from the query string. A value of "0" for these keys
''' means a new record. Otherwise the page opens in modify mode, locks the key controls and loads
''' the stored record. Each request first checks permissions, which also decide which buttons are
''' shown. The accept button leads to Actualiza, which adds from the form or modifies the record
''' named in the query string. The delete button leads to Elimina. Both report failures through the
''' Err and ErrorStr of ConfiguracionReabasto_Class.
''' </summary>
Public Class ConfiguracionReabasto_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Comandos"

    ''' <summary>
    ''' Deletes with the three keys from the query string, not from the form, so it targets the
    ''' record the page was opened for. On success it returns to the list page; on failure it stays
    ''' and shows ErrorStr.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionReabasto As New ConfiguracionReabasto_Class

        _ConfiguracionReabasto.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
        _ConfiguracionReabasto.IDEstacion = Me.Page.Request.QueryString.Get("IDEstacion")
        _ConfiguracionReabasto.IDTipoReabasto = Me.Page.Request.QueryString.Get("IDTipoReabasto")

        _ConfiguracionReabasto.Elimina()

        If _ConfiguracionReabasto.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionReabasto.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionReabasto.aspx")
        End If

        _ConfiguracionReabasto = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered; the container list
    ''' goes back to index 1, its second item.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDEstacion.Text = Nothing
        txtNombreEstacion.Text = Nothing
        txtIDPrioridadReabasto.Text = Nothing
        txtNombrePrioridadReabasto.Text = Nothing
        ddlUtilizarContenedor.SelectedIndex = 1
    End Sub

    Private Sub Actualiza()
        Dim _ConfiguracionReabasto As New ConfiguracionReabasto_Class

        ' These two values are sent for both add and modify; only the keys come from different
        ' places.
        _ConfiguracionReabasto.UtilizarContenedor = Trim(ddlUtilizarContenedor.SelectedValue)
        _ConfiguracionReabasto.IDPrioridadReabasto = Trim(txtIDPrioridadReabasto.Text)

        ' Add mode needs all three keys to be "0", e.g. IDBodega=0&IDEstacion=0&IDTipoReabasto=0,
        ' and then the keys are read from the form. Otherwise the query string keys are used, so a
        ' modify cannot move a record to other keys.
        If Me.Page.Request.QueryString.Get("IDBodega") = "0" And Me.Page.Request.QueryString.Get("IDEstacion") = "0" And Me.Page.Request.QueryString.Get("IDTipoReabasto") = "0" Then
            _ConfiguracionReabasto.IDBodega = txtIDBodega.Text
            _ConfiguracionReabasto.IDEstacion = txtIDEstacion.Text
            _ConfiguracionReabasto.IDTipoReabasto = ddlIDTipoReabasto.SelectedValue
            _ConfiguracionReabasto.Agrega()
        Else
            _ConfiguracionReabasto.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
            _ConfiguracionReabasto.IDEstacion = Me.Page.Request.QueryString.Get("IDEstacion")
            _ConfiguracionReabasto.IDTipoReabasto = Me.Page.Request.QueryString.Get("IDTipoReabasto")
            _ConfiguracionReabasto.Modifica()
        End If

        If _ConfiguracionReabasto.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionReabasto.ErrorStr)
        Else
            ' Only IDBodega decides the success branch: "0" stays on the page with a cleared form,
            ' and any other value returns to the list.
            If Me.Page.Request.QueryString.Get("IDBodega") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                Inicializa()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionReabasto.aspx")
            End If
        End If

        _ConfiguracionReabasto = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded record into the controls; each drop-down selection is set to the index
    ''' BuscaEnCombo returns for the stored value.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionReabasto As ConfiguracionReabasto_Class)
        txtIDBodega.Text = _ConfiguracionReabasto.IDBodega
        txtNombreBodega.Text = _ConfiguracionReabasto.NombreBodega
        txtIDEstacion.Text = _ConfiguracionReabasto.IDEstacion
        txtNombreEstacion.Text = _ConfiguracionReabasto.NombreEstacion
        ddlIDTipoReabasto.SelectedIndex = Common_Class.BuscaEnCombo(ddlIDTipoReabasto, _ConfiguracionReabasto.IDTipoReabasto)
        txtIDPrioridadReabasto.Text = _ConfiguracionReabasto.IDPrioridadReabasto
        txtNombrePrioridadReabasto.Text = _ConfiguracionReabasto.NombrePrioridadReabasto
        ddlUtilizarContenedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlUtilizarContenedor, _ConfiguracionReabasto.UtilizarContenedor)
    End Sub

#End Region

#Region "Inicio"

    ''' <summary>
    ''' Loads the record named by the query string keys through SeleccionaProceso, and fills the
    ''' form only when that call reports no error.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionReabasto As New ConfiguracionReabasto_Class

        _ConfiguracionReabasto.IDBodega = Me.Page.Request.QueryString.Get("IDBodega")
        _ConfiguracionReabasto.IDEstacion = Me.Page.Request.QueryString.Get("IDEstacion")
        _ConfiguracionReabasto.IDTipoReabasto = Me.Page.Request.QueryString.Get("IDTipoReabasto")
        _ConfiguracionReabasto.SeleccionaProceso()

        If _ConfiguracionReabasto.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionReabasto.ErrorStr)
        Else
            AsignaControles(_ConfiguracionReabasto)
        End If

        _ConfiguracionReabasto = Nothing
    End Sub

    ''' <summary>
    ''' Fills both drop-downs; Page_Load runs this before refreshCampos so AsignaControles can find
    ''' the stored values in them.
    ''' </summary>
    Private Sub LlenaCombos()
        Common_Class.LlenacomboSNOb(ddlUtilizarContenedor, "NO")
        Common_Class.LlenacomboGral(ddlIDTipoReabasto, "Automatico")
    End Sub

    ''' <summary>
    ''' Used in modify mode: enables delete, makes the key fields read-only and hides the warehouse
    ''' and station lookup buttons, because a save sends the query string keys anyway.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        Common_Class.NoEditable(txtIDEstacion)
        ddlIDTipoReabasto.Enabled = False
        cmdBodega.Visible = False
        cmdEstacion.Visible = False
    End Sub

    Private Sub InicializaEtiquetas()
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        ' Failing the base check redirects away. On success the accept button is checked with one
        ' extra argument in edit mode (IDBodega not "0") and another for a new record, and the
        ' delete button with a third.
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 228) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 228, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 228, 2)
            End If

            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 228, 3)
        End If

        _Seguridad = Nothing
    End Sub


    ''' <summary>
    ''' Permissions run on every request, postbacks included; filling the combos and loading the
    ''' record happen only on the first request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            InicializaEtiquetas()
            LlenaCombos()

            ' Modify mode needs all three keys other than "0"; the button caption then changes to
            ' Modificar.
            If Me.Page.Request.QueryString.Get("IDBodega") <> "0" And Me.Page.Request.QueryString.Get("IDEstacion") <> "0" And Me.Page.Request.QueryString.Get("IDTipoReabasto") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            End If
        End If
    End Sub

#End Region

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    ''' <summary>
    ''' The delete button is enabled only by InhabilitaModifica in modify mode, and is shown only
    ''' when ValidaPermisos allows it.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub
End Class
