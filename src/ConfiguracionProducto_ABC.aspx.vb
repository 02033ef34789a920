' Backs an add/edit/delete form for a product's configuration per warehouse and company, keyed by
' IDBodega, IDCompania and IDProducto in the query string. Page_Load first checks permissions,
' then picks a mode: edit when none of the three keys is "0", otherwise add. The Aceptar and
' Borrar handlers call Actualiza and Elimina, which fill a ConfiguracionProducto_Class, run its
' operation and check its Err flag. After a successful add, the page can chain to the
' CriterioSurtido page, storing a per-user return URL first so that page can come back here in add
' mode.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Configuration

Public Class ConfiguracionProducto_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEtiqueta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEtiqueta As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the signed-in user name, set on first load; it is the per-user key for every stored
    ''' page value and permission check below.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdEtiqueta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtDiasInventarioSeguro As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDiasEntregaProveedor As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the return URL, taken from the "Url" query parameter or from the value stored for this
    ''' page; it decides whether the checkbox is shown.
    ''' </summary>
    Protected WithEvents txtURL As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Checked means a successful add continues to the CriterioSurtido page; its state is saved per
    ''' user and page when it changes.
    ''' </summary>
    Protected WithEvents chkCriterioSurtido As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtNombreOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdOrigen As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDOrigen As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor del código.
        InitializeComponent()
    End Sub

#End Region

#Region " Metodos "

    ''' <summary>
    ''' Deletes by the query-string keys, not the text boxes, so it only acts on the record the page
    ''' was opened for. On success it sends the user back to the configuration list.
    ''' </summary>
    Private Sub Elimina()
        Dim _ConfiguracionProducto As New ConfiguracionProducto_Class

        _ConfiguracionProducto.IDBodega = Page.Request.QueryString.Get("IDBodega")
        _ConfiguracionProducto.IDCompania = Page.Request.QueryString.Get("IDCompania")
        _ConfiguracionProducto.IDProducto = Trim(Page.Request.QueryString.Get("IDProducto"))
        _ConfiguracionProducto.Elimina()

        If _ConfiguracionProducto.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionProducto.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/ConfiguracionProducto.aspx")
        End If

        _ConfiguracionProducto = Nothing
    End Sub

    ''' <summary>
    ''' Stores, for this user, the return URL of the CriterioSurtido page under that page's path
    ''' plus ".Url", pointing back here with all keys "0" so it reopens in add mode. ObtieneValores
    ''' reads the same kind of key for this page.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _PantallaVariable As New VariablesPC_Class

        _PantallaVariable.Escribe(lblUsuario.Text, "/LORSANIX/Catalogos/CriterioSurtido_ABC.aspx.Url", "/LORSANIX/Catalogos/ConfiguracionProducto_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0")

        If _PantallaVariable.Err = True Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

    ''' <summary>
    ''' Clears the detail fields after an add so another record can be entered. With no _IDProducto
    ''' in the query string, warehouse and product are cleared too; otherwise the product is kept
    ''' and its name looked up again. CLng needs txtIDCompania to hold a number, which add mode sets
    ''' from the session.
    ''' </summary>
    Private Sub Inicializa()
        If Page.Request.QueryString.Get("_IDProducto") = vbNullString Then
            txtIDBodega.Text = vbNullString
            txtNombreBodega.Text = vbNullString
            txtIDProducto.Text = vbNullString
            txtNombreProducto.Text = vbNullString
        Else
            txtIDProducto.Text = Page.Request.QueryString.Get("_IDProducto")
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text)
        End If

        txtIDEtiqueta.Text = vbNullString
        txtIDOrigen.Text = vbNullString
        txtNombreEtiqueta.Text = vbNullString
        txtDiasInventarioSeguro.Text = vbNullString
        txtDiasEntregaProveedor.Text = vbNullString
    End Sub

    ''' <summary>
    ''' Copies only the editable detail fields; Actualiza sets the key fields separately depending
    ''' on the mode. For the day counts, SSi is called with the text, vbNullString and the text
    ''' again.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ConfiguracionProducto As ConfiguracionProducto_Class)
        _ConfiguracionProducto.IDEtiqueta = txtIDEtiqueta.Text
        _ConfiguracionProducto.IDOrigen = txtIDOrigen.Text.Trim
        _ConfiguracionProducto.DiasInventarioSeguro = SSi(txtDiasInventarioSeguro.Text, vbNullString, txtDiasInventarioSeguro.Text)
        _ConfiguracionProducto.DiasEntregaProveedor = SSi(txtDiasEntregaProveedor.Text, vbNullString, txtDiasEntregaProveedor.Text)
    End Sub

    ''' <summary>
    ''' Adds when all three query keys are "0", taking the keys from the text boxes; otherwise it
    ''' modifies the record named by the query string. The InterfazConfig app setting must exist,
    ''' because GetValues returns Nothing when the key is absent and GetValue(0) would then throw.
    ''' </summary>
    Private Sub Actualiza()
        Dim _ConfiguracionProducto As New ConfiguracionProducto_Class
        Dim sKeyProductoConfig As String
        Dim sValor As String

        sKeyProductoConfig = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)

        AsignaPropiedades(_ConfiguracionProducto)

        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDProducto") = "0" Then
            _ConfiguracionProducto.IDBodega = txtIDBodega.Text
            _ConfiguracionProducto.IDCompania = txtIDCompania.Text
            _ConfiguracionProducto.IDProducto = Trim(txtIDProducto.Text)
            _ConfiguracionProducto.Agrega()
        Else
            _ConfiguracionProducto.IDBodega = Page.Request.QueryString.Get("IDBodega")
            _ConfiguracionProducto.IDCompania = Page.Request.QueryString.Get("IDCompania")
            _ConfiguracionProducto.IDProducto = Trim(Page.Request.QueryString.Get("IDProducto"))
            _ConfiguracionProducto.Modifica()
        End If

        If _ConfiguracionProducto.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionProducto.ErrorStr)
        Else
            ' After an add, the CriterioSurtido page is opened only when the checkbox is visible,
            ' it is checked and the stored ProductoConfig value is "NO". Every other case resets
            ' the form with Inicializa and stays here.
            If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" And Page.Request.QueryString.Get("IDProducto") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                sValor = Persistencia_Class._LeerConfiguracion(sKeyProductoConfig, "ProductoConfig")

                If chkCriterioSurtido.Visible = False Then
                    Inicializa()
                Else
                    If chkCriterioSurtido.Checked = False Then
                        Inicializa()
                    Else
                        If sValor = "NO" Then
                            EscribeValores()
                            ' Passes the new product as _IDProducto so the next page can prefill
                            ' it.
                            Response.Redirect("/LORSANIX/Catalogos/CriterioSurtido_ABC.aspx?IDCompania=0&IDProducto=0&_IDProducto=" & txtIDProducto.Text)
                        Else
                            Inicializa()
                        End If
                    End If
                End If
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/ConfiguracionProducto.aspx")
            End If
        End If

        sKeyProductoConfig = Nothing
        _ConfiguracionProducto = Nothing
    End Sub

    ''' <summary>
    ''' A zero day count is shown as an empty box. For example, DiasInventarioSeguro 0 gives "" and
    ''' 7 gives "7", which matches how empty input is treated on save.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ConfiguracionProducto As ConfiguracionProducto_Class)
        txtIDBodega.Text = _ConfiguracionProducto.IDBodega
        txtNombreBodega.Text = _ConfiguracionProducto.NombreBodega
        txtIDCompania.Text = _ConfiguracionProducto.IDCompania
        txtNombreCompania.Text = _ConfiguracionProducto.NombreCompania
        txtIDProducto.Text = _ConfiguracionProducto.IDProducto
        txtNombreProducto.Text = _ConfiguracionProducto.NombreProducto
        txtIDEtiqueta.Text = _ConfiguracionProducto.IDEtiqueta
        txtNombreEtiqueta.Text = _ConfiguracionProducto.NombreEtiqueta
        txtIDOrigen.Text = _ConfiguracionProducto.IDOrigen
        txtNombreOrigen.Text = _ConfiguracionProducto.NombreOrigen
        txtDiasInventarioSeguro.Text = IIf(_ConfiguracionProducto.DiasInventarioSeguro = 0, vbNullString, _ConfiguracionProducto.DiasInventarioSeguro)
        txtDiasEntregaProveedor.Text = IIf(_ConfiguracionProducto.DiasEntregaProveedor = 0, vbNullString, _ConfiguracionProducto.DiasEntregaProveedor)
    End Sub

    ''' <summary>
    ''' Edit-mode load: fetches the record by the query-string keys through SeleccionaProceso and
    ''' fills the controls only if no error was raised.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _ConfiguracionProducto As New ConfiguracionProducto_Class

        _ConfiguracionProducto.IDBodega = Page.Request.QueryString.Get("IDBodega")
        _ConfiguracionProducto.IDCompania = Page.Request.QueryString.Get("IDCompania")
        _ConfiguracionProducto.IDProducto = Trim(Page.Request.QueryString.Get("IDProducto"))
        _ConfiguracionProducto.SeleccionaProceso()

        If _ConfiguracionProducto.Err = True Then
            Common_Class.DisplayError(Me, _ConfiguracionProducto.ErrorStr)
        Else
            AsignaControles(_ConfiguracionProducto)
        End If

        _ConfiguracionProducto = Nothing
    End Sub

    ''' <summary>
    ''' Add-mode load: company comes from the session rather than the query string. IniciaIrURL
    ''' restores the checkbox state saved for this user and page. A _IDProducto parameter prefills
    ''' the product and looks up its name within that company.
    ''' </summary>
    Private Sub refreshCampos(ByVal bAlta As Boolean)
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        chkCriterioSurtido.Enabled = True

        Common_Class.IniciaIrURL(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkCriterioSurtido)
        If Page.Request.QueryString.Get("_IDProducto") <> vbNullString Then
            txtIDProducto.Text = Page.Request.QueryString.Get("_IDProducto")
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text)
        End If
    End Sub

    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Common_Class.NoEditable(txtIDEtiqueta)
        cmdEtiqueta.Visible = False
        Common_Class.NoEditable(txtIDOrigen)
        cmdOrigen.Visible = False
        Common_Class.NoEditable(txtDiasInventarioSeguro)
        Common_Class.NoEditable(txtDiasEntregaProveedor)
    End Sub

    ''' <summary>
    ''' In edit mode the key fields and their lookup buttons are locked, so a modify can't change
    ''' which record it targets.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDBodega)
        cmdBodega.Visible = False
        Common_Class.NoEditable(txtIDProducto)
        cmdProducto.Visible = False
    End Sub

    ''' <summary>
    ''' Reads the return URL stored for this user under this page's path plus ".Url", the
    ''' counterpart of what EscribeValores writes for the CriterioSurtido page.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _PantallaVariable As New VariablesPC_Class

        txtURL.Text = _PantallaVariable.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".Url")

        _PantallaVariable = Nothing
    End Sub

    ''' <summary>
    ''' On postback, EliminaCookie is called before validating. Failing the base check redirects to
    ''' the invalid-access page. Otherwise Aceptar's visibility is checked with one extra argument
    ''' in edit mode and another in add mode, and Borrar's with a third.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack = True Then _Seguridad.EliminaCookie(Page)

        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 217) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDProducto") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 217, 4)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 217, 2)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 217, 3)
        End If

        _Seguridad = Nothing
    End Sub

#End Region

#Region " Eventos "

    ''' <summary>
    ''' Permissions are checked on every request, so a postback can't skip them; the rest runs only
    ''' on the first load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' Edit mode needs all three keys to differ from "0"; any "0" key gives the add-mode
            ' setup.
            If Page.Request.QueryString.Get("IDBodega") <> "0" And Page.Request.QueryString.Get("IDCompania") <> "0" And Page.Request.QueryString.Get("IDProducto") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                refreshCampos(True)
            End If

            ' If the query string carries no Url, the stored per-user value is used instead.
            txtURL.Text = Page.Request.QueryString.Get("Url")
            If txtURL.Text = vbNullString Then
                ObtieneValores()
            End If

            ' When the page returns to the configuration list, the checkbox is hidden, which makes
            ' Actualiza just reset the form after an add.
            If txtURL.Text = "/LORSANIX/Catalogos/ConfiguracionProducto.aspx" Then
                chkCriterioSurtido.Visible = False
            Else
                chkCriterioSurtido.Visible = True
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' Saves the new checkbox state per user and page so refreshCampos(True) can restore it next
    ''' time.
    ''' </summary>
    Private Sub chkCriterioSurtido_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCriterioSurtido.CheckedChanged
        Common_Class.EscribeIrURL(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkCriterioSurtido.Checked)
    End Sub

#End Region

End Class
