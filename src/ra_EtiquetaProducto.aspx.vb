' Mobile page that lets a user pick a product and generate its labels. The product can be picked
' by typing a product key, by a set key that resolves to a product, or by choosing from a name
' search list, and the user then enters a label count. Each screen is a mobile form, and
' _ActivaForma switches between them. It also records the current form under "FormaActual" in
' per-user variables kept by VariablesRF_Class, so a first load or the error screen's accept
' button resumes where the user was. The chosen company, product, name and count are written to
' those variables and read back when printing. Button handlers first check the posting form with
' ValidaFormaRF, and any failure routes to frmError, which shows the message placed in
' lblErrorMsg.
Imports System.Web.UI
Imports System.Web.UI.MobileControls
Imports LORSANIX.GeneralRF_Module

Public Class ra_EtiquetaProducto
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente método de marcador de posición
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Joins, in key order, the names of request parameters that start with "_ctl" (InStr returning
    ''' 1 means a match at the first character). The scan stops after the "ASP.NET_SessionId" key or
    ''' at the end of the collection. For example, the keys "_ctl0:a", "x", "_ctl1" give
    ''' "_ctl0:a_ctl1". The result is Nothing when no key matches.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim valor As String = Nothing
        Dim NombreControl As String = Nothing

        Do
            valor = Page.Request.Params.Keys(i)
            If InStr(valor, "_ctl") = 1 Then
                NombreControl += valor
            End If
            i += 1
        Loop While (i < Page.Request.Params.Count And valor <> "ASP.NET_SessionId")

        Return NombreControl
    End Function

    ''' <summary>
    ''' Searches the products of the session company for the trimmed text in txtNombreProducto and
    ''' binds the result to olProductosVista. It returns True only when the search reports no error
    ''' and its first table has at least one row. Otherwise the reason, including any exception
    ''' message, is left in lblErrorMsg for frmError.
    ''' </summary>
    Private Function _CargaProductos() As Boolean
        Dim txtControl As TextBox = Me.PanelBuscaProducto.Content.FindControl("txtNombreProducto")
        Dim olControl As ObjectList = Me.PanelSeleccionProductoVista.Content.FindControl("olProductosVista")
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim c As New VariablesRF_Class
        Dim p As New Producto_Class
        Dim ds As DataSet
        Dim IDCia As Long
        Dim R As Boolean = False

        IDCia = Session("Cia")
        p.IDCompania = IDCia

        p.ValorBusca = Trim(txtControl.Text)
        Try
            ds = p.SeleccionaBuscaRF
            If Not p.Err Then
                If ds.Tables(0).Rows.Count > 0 Then
                    olControl.DataSource = ds
                    olControl.DataBind()
                    R = True
                Else
                    lbErrorMsg.Text = "No existen productos con el nombre indicado"
                End If
            Else
                lbErrorMsg.Text = p.ErrorStr
            End If
        Catch ex As Exception
            lbErrorMsg.Text = ex.Message
        End Try
        p = Nothing
        ' ds stays Nothing if SeleccionaBuscaRF threw, so the dispose is guarded. It runs after
        ' binding whether or not the search found rows.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        Return R
    End Function

    ''' <summary>
    ''' Resolves which label design to use. The product-in-warehouse configuration is tried first,
    ''' and only if that lookup reports an error is the company's IDEtiquetaProducto used. It
    ''' returns True when either lookup succeeds, and the id is passed back through _IDEtiqueta. If
    ''' both fail, _IDEtiqueta is left unchanged and the message shown is the product
    ''' configuration's error, not the company's.
    ''' </summary>
    Private Function _ConfiguracionProducto(_IDBodega As Long, _IDCompania As Long, _IDProducto As String, ByRef _IDEtiqueta As Integer) As Boolean
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim c As New ConfiguracionProducto_Class
        Dim compania As New ConfiguracionCompania_Class
        Dim R As Boolean = False

        c.IDBodega = _IDBodega
        c.IDCompania = _IDCompania
        c.IDProducto = _IDProducto
        c.SeleccionaProceso()
        If Not c.Err Then
            R = True
            _IDEtiqueta = c.IDEtiqueta
        Else
            compania.IDCompania = _IDCompania
            compania.SeleccionaProceso()
            If Not compania.Err Then
                R = True
                _IDEtiqueta = compania.IDEtiquetaProducto
            Else
                lbErrorMsg.Text = c.ErrorStr
            End If
        End If

        compania = Nothing
        c = Nothing
        Return R
    End Function

    ''' <summary>
    ''' Generates the labels for the product stored by _ValidaProducto, in the warehouse the user is
    ''' signed into. Warehouse, company and product all come from the per-user variables, not from
    ''' the form controls. The steps run in order: product data, then label id, then file
    ''' generation. A failure at any step stops the chain and leaves its message in lblErrorMsg.
    ''' _ConfiguracionProducto writes its own message.
    ''' </summary>
    Private Function _ImprimeEtiquetas() As Boolean
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim v As New VariablesRF_Class
        Dim p As New GeneraEtiqueta_Class
        Dim IDBodega As Long
        Dim IDCia As Long
        Dim IDProducto As String
        Dim usuario As String = Me.User.Identity.Name.Trim
        Dim IDEtiqueta As Integer = 0
        Dim ArchivoXML, ArchivoTPO As String
        Dim EtiquetasImpresas As Boolean = False

        v.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        ' In a VB string comparison Nothing equals the empty string, so an empty stored warehouse
        ' is rejected here just like a missing one.
        If Not v.Err And v.Valor <> Nothing Then
            IDBodega = v.Valor
            IDCia = v.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            IDProducto = Trim(v.ObtieneValor(Me.User.Identity.Name, "IDProducto"))

            p.Producto(IDBodega, IDCia, IDProducto, ArchivoTPO, ArchivoXML, 1)
            If Not p.Err Then
                If _ConfiguracionProducto(IDBodega, IDCia, IDProducto, IDEtiqueta) Then
                    p.GeneraArchivo(usuario, IDEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Producto, ArchivoXML, ArchivoTPO, 1)
                    If Not p.Err Then
                        EtiquetasImpresas = True
                    Else
                        lbErrorMsg.Text = p.ErrorStr
                    End If
                End If
            Else
                lbErrorMsg.Text = p.ErrorStr
            End If
        Else
            lbErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        p = Nothing
        v = Nothing
        Return EtiquetasImpresas
    End Function

    ''' <summary>
    ''' Validates the count typed in txtEtiquetas and stores it under "Etiquetas". The checks run in
    ''' order: not blank, IsNumeric, no comma, greater than zero. Only the first failing check sets
    ''' the message. For example, "3" stores 3, "0" and "-1" fail the last check, and "abc" fails
    ''' IsNumeric.
    ''' </summary>
    Private Function _ValidaEtiquetas() As Boolean
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim txtEtiquetas As TextBox = Me.PanelEtiquetas.Content.FindControl("txtEtiquetas")

        Dim v As New VariablesRF_Class
        Dim NumEtiquetas As Integer
        Dim R As Boolean = False

        If Trim(txtEtiquetas.Text) <> Nothing Then
            If IsNumeric(Trim(txtEtiquetas.Text)) Then
                If Trim(txtEtiquetas.Text).IndexOf(",") = -1 Then
                    NumEtiquetas = Trim(txtEtiquetas.Text)
                    If NumEtiquetas > 0 Then
                        v.Escribe(Me.User.Identity.Name, "Etiquetas", NumEtiquetas)
                        R = True
                    Else
                        lbErrorMsg.Text = "Numero de etiquetas del producto debe ser mayor a cero"
                    End If
                Else
                    lbErrorMsg.Text = "Numero de etiquetas solo acepta numeros"
                End If
            Else
                lbErrorMsg.Text = "Numero de etiquetas debe ser un valor numerico"
            End If
        Else
            lbErrorMsg.Text = "Falta numero etiquetas"
        End If

        v = Nothing
        Return R
    End Function

    ''' <summary>
    ''' Resolves the typed key to a product. The key is first tried as a product key; if that fails,
    ''' it is looked up as a set key and the set's product replaces the text in txtProductoID. The
    ''' product is then loaded. Only when that load succeeds are IDCompania, IDProducto and
    ''' NombreProducto stored for _ActivafrmEtiquetas and _ImprimeEtiquetas, and only then is True
    ''' returned.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim txtControl As TextBox = Me.PanelSeleccionProducto.Content.FindControl("txtProductoID")

        Dim v As New VariablesRF_Class
        Dim p As New Producto_Class
        Dim c As New Conjunto_Class
        Dim IDCia As Long
        Dim IDProducto As String
        Dim LlaveValida As Boolean = False
        Dim Existe As Boolean = False

        If Trim(txtControl.Text) <> Nothing Then
            IDCia = Session("Cia")
            ' When this returns True, the IDProducto variable passed here is what the later
            ' product load uses.
            If p.ValidaProducto(IDCia, Trim(txtControl.Text), IDProducto, False) Then
                Existe = True
            Else
                c.IDConjunto = Trim(txtControl.Text)
                c.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If Not c.Err Then
                    txtControl.Text = c.IDProducto
                    IDProducto = c.IDProducto
                    Existe = True
                Else
                    lbErrorMsg.Text = "El producto indicado no esta definido en el sistema"
                End If
            End If
        Else
            lbErrorMsg.Text = "Falta el producto"
        End If

        If Existe Then
            p.IDCompania = IDCia
            p.IDProducto = IDProducto
            p.SeleccionaProceso()
            If Not p.Err Then
                LlaveValida = True
                v.Escribe(Me.User.Identity.Name, "IDCompania", IDCia)
                v.Escribe(Me.User.Identity.Name, "IDProducto", IDProducto)
                v.Escribe(Me.User.Identity.Name, "NombreProducto", p.Nombre)
            Else
                lbErrorMsg.Text = p.ErrorStr
            End If
        End If

        c = Nothing
        p = Nothing
        v = Nothing
        Return LlaveValida
    End Function

    ''' <summary>
    ''' Runs when the error screen is accepted. If the stored "URL" is this page, the form named in
    ''' "FormaActual" is reactivated; otherwise the user is sent to the stored page. Callers set
    ''' "FormaActual" before showing frmError to choose where this returns. For example, after a
    ''' successful print it is set to frmSeleccionProducto.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim v As New VariablesRF_Class
        Dim Pagina As String

        Pagina = v.ObtieneValor(Me.User.Identity.Name, "URL")
        If Pagina = Me.Page.Request.Url.AbsolutePath.ToString Then
            v.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(v.Valor)
        Else
            RedirectToMobilePage(Pagina)
        End If
        v = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every per-user variable before leaving, so the next page opened by this user finds
    ''' no stored URL or form and starts fresh.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim v As New VariablesRF_Class

        v.IDUsuario = Me.User.Identity.Name
        v.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    ''' <summary>
    ''' The error text is cleared first so frmError shows only the search's own message. On failure
    ''' "FormaActual" is not rewritten, so accepting the error returns to the form recorded before,
    ''' such as frmBuscaProducto.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProductoVista()
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim variables As New VariablesRF_Class
        Dim Usuario As String

        Usuario = Me.User.Identity.Name.Trim
        lbErrorMsg.Text = Nothing
        If _CargaProductos() Then
            variables.Escribe(Usuario, "FormaActual", "frmSeleccionProductoVista")
            Me.ActiveForm = Me.frmSeleccionProductoVista
        Else
            _ActivaForma("frmError")
        End If

        variables = Nothing
    End Sub

    Private Sub _ActivafrmBuscaProducto()
        Dim txtControl As TextBox = Me.PanelBuscaProducto.Content.FindControl("txtNombreProducto")
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim variables As New VariablesRF_Class

        txtControl.Text = Nothing
        lbErrorMsg.Text = Nothing

        variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmBuscaProducto")
        Me.ActiveForm = Me.frmBuscaProducto
    End Sub

    ''' <summary>
    ''' Defaults the count to 1 and shows the product key and name that _ValidaProducto stored, not
    ''' values from the other forms' controls.
    ''' </summary>
    Private Sub _ActivafrmEtiquetas()
        Dim txtProducto As Label = Me.PanelEtiquetas.Content.FindControl("lblProductoID")
        Dim txtNombreProducto As Label = Me.PanelEtiquetas.Content.FindControl("lblProductoDesc")
        Dim txtNumEtiquetas As TextBox = Me.PanelEtiquetas.Content.FindControl("txtEtiquetas")
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim v As New VariablesRF_Class
        Dim Producto As String
        Dim NombreProducto As String

        txtNumEtiquetas.Text = 1
        lbErrorMsg.Text = Nothing
        Producto = Trim(v.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
        NombreProducto = Trim(v.ObtieneValor(Me.User.Identity.Name, "NombreProducto"))
        txtProducto.Text = "Producto: " & Producto
        txtNombreProducto.Text = NombreProducto

        v.Escribe(Me.User.Identity.Name, "FormaActual", "frmEtiquetas")
        Me.ActiveForm = Me.frmEtiquetas
    End Sub

    Private Sub _ActivafrmSeleccionProducto()
        Dim txtControl As TextBox = Me.PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim variables As New VariablesRF_Class

        txtControl.Text = Nothing
        lbErrorMsg.Text = Nothing
        variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        Me.ActiveForm = Me.frmSeleccionProducto
    End Sub

    ''' <summary>
    ''' Forms that have an _Activa method reset their controls and record themselves in
    ''' "FormaActual". frmError and frmNoAcceso only become active, so the recorded form stays the
    ''' one to resume. "frmMenu" leaves the page. Any other name, including Nothing, falls back to
    ''' product entry.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmEtiquetas"
                _ActivafrmEtiquetas()
            Case "frmBuscaProducto"
                _ActivafrmBuscaProducto()
            Case "frmSeleccionProductoVista"
                _ActivafrmSeleccionProductoVista()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                Me.ActiveForm = Me.frmError
            Case "frmNoAcceso"
                Me.ActiveForm = Me.frmNoAcceso
            Case Else
                _ActivafrmSeleccionProducto()
        End Select
    End Sub

    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' The full print chain is validate form, validate count, then generate labels. On success,
    ''' frmError doubles as a message screen for the success text, and "FormaActual" is set so
    ''' accepting that message returns to product entry.
    ''' </summary>
    Public Sub cmdAceptaEtiquetas_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim v As New VariablesRF_Class
        Dim Producto As String
        If ValidaFormaRF(Me.User.Identity.Name, "frmEtiquetas", Me.Page.Request.Url.AbsolutePath.ToString, lbErrorMsg.Text) Then
            If _ValidaEtiquetas() Then
                If _ImprimeEtiquetas() Then
                    Producto = Trim(v.ObtieneValor(Me.User.Identity.Name.Trim, "IDProducto"))
                    lbErrorMsg.Text = "Impresion de etiqueta terminada con exito del producto " & Producto
                    v.Escribe(Me.User.Identity.Name.Trim, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                Else
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        v = Nothing
    End Sub

    Public Sub cmdCancelaEtiquetas_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmEtiquetas", Me.Page.Request.Url.AbsolutePath.ToString, lbErrorMsg.Text) Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Recreated in every Page_Load. ASP.NET runs Load before postback events, so the command
    ''' handlers below always find an instance.
    ''' </summary>
    Public cmdSelProductosVista As ObjectListCommand

    ''' <summary>
    ''' Adds the "Seleccionar" command only when a command with that name is not already in the
    ''' list, so repeated calls do not add duplicates.
    ''' </summary>
    Public Sub addCommandProductosVista(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olControl As ObjectList = CType(Me.PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), ObjectList)
        If olControl.Commands.IndexOf(cmdSelProductosVista.Name) < 0 Then
            olControl.Commands.Add(cmdSelProductosVista)
        End If
    End Sub


    ''' <summary>
    ''' Copies the selected item's field at index 1 into txtProductoID, so _ValidaProducto validates
    ''' it exactly as if the user had typed it.
    ''' </summary>
    Public Sub olProductosVista_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim txtControl As TextBox = CType(Me.PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim v As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            txtControl.Text = Trim(e.ListItem.Item(1))
            If _ValidaProducto() Then
                _ActivaForma("frmEtiquetas")
            Else
                _ActivaForma("frmError")
            End If
        End If
    End Sub

    Public Sub cmdCancelaProductosVista_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionProductoVista", Me.Page.Request.Url.AbsolutePath.ToString, lbErrorMsg.Text) Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' The search itself runs inside _ActivafrmSeleccionProductoVista, using the text still held in
    ''' txtNombreProducto.
    ''' </summary>
    Public Sub cmdAceptaBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmBuscaProducto", Me.Page.Request.Url.AbsolutePath.ToString, lbErrorMsg.Text) Then
            _ActivaForma("frmSeleccionProductoVista")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdCancelaBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmBuscaProducto", Me.Page.Request.Url.AbsolutePath.ToString, lbErrorMsg.Text) Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdAceptaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionProducto", Me.Page.Request.Url.AbsolutePath.ToString, lbErrorMsg.Text) Then
            If _ValidaProducto() Then
                _ActivaForma("frmEtiquetas")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Cancelling product entry goes to the menu, which also clears all of this user's stored
    ''' variables.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionProducto", Me.Page.Request.Url.AbsolutePath.ToString, lbErrorMsg.Text) Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionProducto", Me.Page.Request.Url.AbsolutePath.ToString, lbErrorMsg.Text) Then
            _ActivaForma("frmBuscaProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub


    ''' <summary>
    ''' Setup runs only on the first request; postbacks just restyle the active form. The permission
    ''' check uses the fixed values 1, 8, 42 and 5, and its second argument is read from
    ''' Session("Rol"). If a different page is stored under "URL", the user is redirected there.
    ''' This page's path is then stored, and the recorded form is resumed. With no recorded form, a
    ''' user who passes usuarioBodegaRF starts at product entry. Anyone else sees the error with
    ''' "frmMenu" recorded, so accepting the error leads back to the menu.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim lbErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim lbNoAcceso As Label = Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim variables As New VariablesRF_Class
        Dim Usuario, Forma As String
        Dim Pagina As String
        Dim IDCia As Integer
        Dim AppSistema As Integer
        Dim IDMenu As Integer
        Dim NivelPermiso As Integer
        Dim URL As String

        Usuario = Me.User.Identity.Name
        IDCia = Session("Rol")
        AppSistema = 1
        IDMenu = 8
        NivelPermiso = 42
        URL = Me.Page.Request.Url.AbsolutePath.ToString
        cmdSelProductosVista = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            If ValidaPermisosRF(Usuario, IDCia, AppSistema, IDMenu, NivelPermiso, 5, URL, lbNoAcceso.Text) Then
                variables.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If Not variables.Err And variables.Valor <> Nothing Then
                    If variables.Valor <> URL Then
                        RedirectToMobilePage(variables.Valor)
                    End If
                End If
                variables.Escribe(Me.User.Identity.Name, "URL", URL)

                variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                If Not variables.Err Then
                    _ActivaForma(variables.Valor)
                Else
                    If usuarioBodegaRF(Usuario, IDCia, lbErrorMsg.Text) Then
                        variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmSeleccionProducto")
                    Else
                        variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If
        variables = Nothing

        ' Applied on every request, postbacks included, to whichever form ended up active.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' When the view state has expired, the page's forms cannot be restored, so the user is sent to
    ''' the timeout page instead.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub


End Class
