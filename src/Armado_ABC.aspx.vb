' Web Forms page for adding, editing, viewing or deleting one Armado record, chosen by the
' IDArmado query value: "0" means add mode, any other value loads that record. Page_Load checks
' permissions on every request, and on the first request fills the form and settles the return
' URL. The accept button runs Actualiza, which copies the controls into an Armado_Class through
' AsignaPropiedades, checks for duplicates with ValidaAgrega when needed, and then calls Agrega or
' Modifica. The delete button runs Elimina. The hidden *Ant text boxes and txtURL carry state from
' the first request to the postbacks that follow.
Imports System.Web.UI.Page

Public Class Armado_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUnidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDArmado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPesoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLargoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAnchoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAltoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtVolumenContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTiempoCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCajaXConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadXCaja As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCamaConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUnidadTiempo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUnidadTiempo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkArmadoOrigen As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Holds the CajaXConjunto value as loaded; together with txtUnidadXCajaAnt it lets Actualiza
    ''' tell whether the duplicate check must run again on an edit.
    ''' </summary>
    Protected WithEvents txtCajaXConjuntoAnt As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadXCajaAnt As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Return URL worked out in Page_Load; EscribeValores compares it with the list page to decide
    ''' where ArmadoOrigen_ABC should send the user back.
    ''' </summary>
    Protected WithEvents txtURL As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents txtTiempoDescarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDUN14 As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Deletes the record whose ID is in the query string; CLng throws if IDArmado is missing or
    ''' not numeric. On error the message is shown and the page stays; on success it redirects to
    ''' the list page.
    ''' </summary>
    Private Sub Elimina()
        Dim bResultado As Boolean
        Dim oArmado As New Armado_Class

        oArmado.IDArmado = CLng(Page.Request.QueryString.Get("IDArmado"))
        oArmado.Elimina()
        If oArmado.Err Then
            Common_Class.DisplayError(Me, oArmado.ErrorStr, bResultado)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", bResultado)
            Response.Redirect("/LORSANIX/Catalogos/Armado.aspx")
        End If

        oArmado = Nothing
    End Sub

    ''' <summary>
    ''' Stores, under the user name and the key of the ArmadoOrigen_ABC page's Url, where that page
    ''' should return: this page in add mode when the form was opened from the Armado list,
    ''' otherwise Producto_ABC in add mode. Actualiza calls this only just before it redirects to
    ''' ArmadoOrigen_ABC.
    ''' </summary>
    Private Sub EscribeValores()
        Dim bResultado As Boolean
        Dim oVariables As New VariablesPC_Class

        If txtURL.Text = "/LORSANIX/Catalogos/Armado.aspx" Then
            oVariables.Escribe(lblUsuario.Text, "/LORSANIX/Catalogos/ArmadoOrigen_ABC.aspx.Url", "/LORSANIX/Catalogos/Armado_ABC.aspx?IDArmado=0")
        Else
            oVariables.Escribe(lblUsuario.Text, "/LORSANIX/Catalogos/ArmadoOrigen_ABC.aspx.Url", "/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=0&IDProducto=0")
        End If

        If oVariables.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", bResultado)
        End If

        oVariables = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another record can be entered; the company fields
    ''' are kept. Actualiza calls Maximo right after this to give the blank form a new ID.
    ''' </summary>
    Private Sub Inicializa()
        txtIDArmado.Text = Nothing
        ' When the page was opened with a _IDProducto, the product stays filled in and its name is
        ' read again, so repeated adds stay on the same product.
        If Page.Request.QueryString.Get("_IDProducto") = Nothing Then
            txtIDProducto.Text = Nothing
            txtNombreProducto.Text = Nothing
        Else
            txtIDProducto.Text = Page.Request.QueryString.Get("_IDProducto")
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text)
        End If
        txtIDUnidadTiempo.Text = Nothing
        txtNombreUnidad.Text = Nothing
        txtCajaXConjunto.Text = Nothing
        txtUnidadXCaja.Text = Nothing
        txtCamaConjunto.Text = Nothing
        txtPesoContenedor.Text = Nothing
        txtLargoContenedor.Text = Nothing
        txtAnchoContenedor.Text = Nothing
        txtAltoContenedor.Text = Nothing
        txtVolumenContenedor.Text = Nothing
        txtTiempoCarga.Text = Nothing
        txtTiempoDescarga.Text = Nothing
        txtDUN14.Text = Nothing
    End Sub

    ''' <summary>
    ''' Copies the form into the business object for both add and modify. CLng on the company ID
    ''' throws if the box is empty. The optional numeric fields pass through SSi with Nothing, while
    ''' the three quantity fields are assigned as raw text.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Armado As Armado_Class)
        _Armado.IDCompania = CLng(txtIDCompania.Text)
        _Armado.IDProducto = Trim(txtIDProducto.Text)
        _Armado.IDUnidadTiempo = SSi(txtIDUnidadTiempo.Text, Nothing, txtIDUnidadTiempo.Text)
        _Armado.CajaXConjunto = txtCajaXConjunto.Text
        _Armado.UnidadXCaja = txtUnidadXCaja.Text
        _Armado.CamaConjunto = txtCamaConjunto.Text
        _Armado.PesoContenedor = SSi(txtPesoContenedor.Text, Nothing, txtPesoContenedor.Text)
        _Armado.LargoContenedor = SSi(txtLargoContenedor.Text, Nothing, txtLargoContenedor.Text)
        _Armado.AnchoContenedor = SSi(txtAnchoContenedor.Text, Nothing, txtAnchoContenedor.Text)
        _Armado.AltoContenedor = SSi(txtAltoContenedor.Text, Nothing, txtAltoContenedor.Text)
        _Armado.VolumenContenedor = SSi(txtVolumenContenedor.Text, Nothing, txtVolumenContenedor.Text)
        ' Fills in the volume only when none was entered and all three dimensions are non-zero;
        ' for example 2 x 3 x 4 gives 24. A non-zero volume the user typed is kept as is, even if
        ' it differs from the product.
        _Armado.VolumenContenedor = IIf(_Armado.VolumenContenedor = 0 And _Armado.LargoContenedor <> 0 And _Armado.AnchoContenedor <> 0 And _Armado.AltoContenedor <> 0, _Armado.LargoContenedor * _Armado.AnchoContenedor * _Armado.AltoContenedor, _Armado.VolumenContenedor)
        _Armado.TiempoCarga = SSi(txtTiempoCarga.Text, Nothing, txtTiempoCarga.Text)
        _Armado.TiempoDescarga = SSi(txtTiempoDescarga.Text, Nothing, txtTiempoDescarga.Text)
        _Armado.DUN14 = SSi(txtDUN14.Text, Nothing, txtDUN14.Text)
    End Sub

    ''' <summary>
    ''' Duplicate check for a new or re-keyed record, done on its own Armado_Class rather than the
    ''' one being saved. It first counts records that match company, product, CajaXConjunto and
    ''' UnidadXCaja. If that count is 0 the record is allowed. Otherwise it sets CamaConjunto and
    ''' counts again on the same object, and it rejects the record only if that second count is also
    ''' non-zero. Any data error is shown and returns False.
    ''' </summary>
    Private Function ValidaAgrega() As Boolean
        Dim bResultado As Boolean
        Dim oArmado As New Armado_Class

        oArmado.IDCompania = CLng(txtIDCompania.Text)
        oArmado.IDProducto = Trim(txtIDProducto.Text)
        oArmado.CajaXConjunto = txtCajaXConjunto.Text
        oArmado.UnidadXCaja = txtUnidadXCaja.Text
        Dim iRegs As Double = oArmado.CuentaPorCondicion(Armado_Class.OpcionCuenta.CuentaPorArmadoProducto)
        If Not oArmado.Err Then
            If iRegs = 0 Then
                ValidaAgrega = True
            Else
                oArmado.CamaConjunto = txtCamaConjunto.Text
                iRegs = oArmado.CuentaPorCondicion(Armado_Class.OpcionCuenta.CuentaPorArmadoProducto)
                If Not oArmado.Err Then
                    If iRegs = 0 Then
                        ValidaAgrega = True
                    Else
                        Common_Class.DisplayError(Me, "No se puede agregar el armado porque ya existe para el producto " + txtIDProducto.Text.Trim + " con los valores cajaxconjunto= " + txtCajaXConjunto.Text.Trim + " unidadxcaja= " + txtUnidadXCaja.Text.Trim + " camaxpallet= " + txtCamaConjunto.Text.Trim, bResultado)
                        ValidaAgrega = False
                    End If
                Else
                    Common_Class.DisplayError(Me, oArmado.ErrorStr, bResultado)
                    ValidaAgrega = False
                End If
            End If
        Else
            Common_Class.DisplayError(Me, oArmado.ErrorStr, bResultado)
            ValidaAgrega = False
        End If
    End Function

    ''' <summary>
    ''' Saves the form. In add mode ValidaAgrega always runs. In edit mode it runs only when
    ''' CajaXConjunto or UnidadXCaja differ from the values loaded into the *Ant boxes, so a change
    ''' to CamaConjunto alone skips the check. despliegue records whether a save was attempted.
    ''' </summary>
    Private Sub Actualiza()
        Dim bResultado As Boolean
        Dim oArmado As New Armado_Class
        Dim despliegue As Boolean = False

        Call AsignaPropiedades(oArmado)
        If Page.Request.QueryString.Get("IDArmado") = "0" Then
            despliegue = ValidaAgrega()
            If despliegue = True Then
                ' In add mode the ID comes from the text box that Maximo filled, not from the
                ' query string, which is still "0".
                oArmado.IDArmado = CLng(txtIDArmado.Text)
                oArmado.Agrega()
            End If
        Else
            If txtCajaXConjunto.Text <> txtCajaXConjuntoAnt.Text Then
                despliegue = ValidaAgrega()
            ElseIf txtUnidadXCaja.Text <> txtUnidadXCajaAnt.Text Then
                despliegue = ValidaAgrega()
            Else
                despliegue = True
            End If
            If despliegue = True Then
                oArmado.IDArmado = CLng(Page.Request.QueryString.Get("IDArmado"))
                oArmado.Modifica()
            End If
        End If
        ' When validation failed, ValidaAgrega has already shown its error, so nothing more is
        ' done here.
        If despliegue = True Then
            If oArmado.Err Then
                Common_Class.DisplayError(Me, oArmado.ErrorStr, bResultado)
            Else
                If Page.Request.QueryString.Get("IDArmado") = "0" Then
                    Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", bResultado)
                    ' With the checkbox unchecked, the page stays in add mode with a cleared form
                    ' and a fresh ID. With it checked, the return URL is stored and the user goes
                    ' to ArmadoOrigen_ABC with the new ID, CajaXConjunto, UnidadXCaja and product
                    ' in the query string.
                    If chkArmadoOrigen.Checked = False Then
                        Call Inicializa()
                        Call Maximo()
                    Else
                        Call EscribeValores()

                        Response.Redirect("/LORSANIX/Catalogos/ArmadoOrigen_ABC.aspx?IDArmado=0&IDOrigen=0&_IDArmado=" + txtIDArmado.Text + "&_CajaXConjunto=" & txtCajaXConjunto.Text & "&_UnidadXCaja=" & txtUnidadXCaja.Text & "&_IDProducto=" & txtIDProducto.Text)
                    End If
                Else
                    Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", bResultado)
                    Response.Redirect("/LORSANIX/Catalogos/Armado.aspx")
                End If
            End If
        End If

        oArmado = Nothing
    End Sub

    ''' <summary>
    ''' Reverse of AsignaPropiedades: numeric fields that are 0 are shown blank, so saving an
    ''' untouched form gives back the same values. The loaded CajaXConjunto and UnidadXCaja are also
    ''' copied into the *Ant boxes that Actualiza compares against.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Armado As Armado_Class)
        txtIDArmado.Text = _Armado.IDArmado
        txtIDCompania.Text = _Armado.IDCompania
        txtNombreCompania.Text = _Armado.NombreCompania
        txtIDArmado.Text = _Armado.IDArmado
        txtIDProducto.Text = _Armado.IDProducto
        txtNombreProducto.Text = _Armado.NombreProducto
        txtIDUnidadTiempo.Text = IIf(_Armado.IDUnidadTiempo = 0, Nothing, _Armado.IDUnidadTiempo)
        txtNombreUnidad.Text = _Armado.NombreUnidad
        txtCajaXConjunto.Text = _Armado.CajaXConjunto
        txtCajaXConjuntoAnt.Text = _Armado.CajaXConjunto
        txtUnidadXCaja.Text = _Armado.UnidadXCaja
        txtUnidadXCajaAnt.Text = _Armado.UnidadXCaja
        txtCamaConjunto.Text = _Armado.CamaConjunto
        txtPesoContenedor.Text = IIf(_Armado.PesoContenedor = 0, Nothing, _Armado.PesoContenedor)
        txtLargoContenedor.Text = IIf(_Armado.LargoContenedor = 0, Nothing, _Armado.LargoContenedor)
        txtAnchoContenedor.Text = IIf(_Armado.AnchoContenedor = 0, Nothing, _Armado.AnchoContenedor)
        txtAltoContenedor.Text = IIf(_Armado.AltoContenedor = 0, Nothing, _Armado.AltoContenedor)
        txtVolumenContenedor.Text = IIf(_Armado.VolumenContenedor = 0, Nothing, _Armado.VolumenContenedor)
        txtTiempoCarga.Text = IIf(_Armado.TiempoCarga = 0, Nothing, _Armado.TiempoCarga)
        txtTiempoDescarga.Text = IIf(_Armado.TiempoDescarga = 0, Nothing, _Armado.TiempoDescarga)
        txtDUN14.Text = IIf(_Armado.DUN14 = Nothing, Nothing, _Armado.DUN14)
    End Sub

    ''' <summary>
    ''' Proposes the next ID as the current maximum plus one; for example, a maximum of 41 shows 42.
    ''' The value lives only in txtIDArmado until Actualiza reads it back for Agrega.
    ''' </summary>
    Private Sub Maximo()
        Dim bResultado As Boolean
        Dim oArmado As New Armado_Class
        Dim lID As Long = oArmado.Maximo
        If oArmado.Err Then
            Common_Class.DisplayError(Me, oArmado.ErrorStr, bResultado)
        Else
            txtIDArmado.Text = lID + 1
        End If
        oArmado = Nothing
    End Sub

    ''' <summary>
    ''' Edit/view-mode load: reads the record by its key from the query string and fills the
    ''' controls, or shows the error and leaves them empty.
    ''' </summary>
    Private Sub refreshCampos()
        Dim bResultado As Boolean
        Dim oArmado As New Armado_Class

        oArmado.IDArmado = CLng(Page.Request.QueryString.Get("IDArmado"))
        oArmado.SeleccionaProceso(Armado_Class.TipoConsulta.PorLlave)
        If oArmado.Err Then
            Common_Class.DisplayError(Me, oArmado.ErrorStr, bResultado)
        Else
            Call AsignaControles(oArmado)
        End If

        oArmado = Nothing
    End Sub

    ''' <summary>
    ''' Add-mode setup. The company comes from the session values Cia and CiaDesc. The checkbox is
    ''' enabled and passed to Common_Class.IniciaIrURL with the user and this page's path, the same
    ''' pair under which chkArmadoOrigen_CheckedChanged stores its state. A _IDProducto in the query
    ''' pre-fills the product, and Maximo supplies the new ID.
    ''' </summary>
    Private Sub refreshCampos(ByVal bAlta As Boolean)
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")

        chkArmadoOrigen.Enabled = True
        Common_Class.IniciaIrURL(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkArmadoOrigen)

        If Page.Request.QueryString.Get("_IDProducto") <> Nothing Then
            txtIDProducto.Text = Page.Request.QueryString.Get("_IDProducto")
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text)
        End If
        Call Maximo()
    End Sub

    ''' <summary>
    ''' Read-only view used when Detalle=SI: it hides the save, delete and lookup buttons and locks
    ''' every field, whatever ValidaPermisos allowed.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False
        Call Common_Class.NoEditable(txtIDCompania)
        Call Common_Class.NoEditable(txtIDProducto)
        cmdProducto.Visible = False
        Call Common_Class.NoEditable(txtIDUnidadTiempo)
        cmdUnidadTiempo.Visible = False
        Call Common_Class.NoEditable(txtCajaXConjunto)
        Call Common_Class.NoEditable(txtUnidadXCaja)
        Call Common_Class.NoEditable(txtCamaConjunto)
        Call Common_Class.NoEditable(txtPesoContenedor)
        Call Common_Class.NoEditable(txtLargoContenedor)
        Call Common_Class.NoEditable(txtAnchoContenedor)
        Call Common_Class.NoEditable(txtAltoContenedor)
        Call Common_Class.NoEditable(txtVolumenContenedor)
        Call Common_Class.NoEditable(txtTiempoCarga)
        Call Common_Class.NoEditable(txtTiempoDescarga)
        Call Common_Class.NoEditable(txtDUN14)
    End Sub

    ''' <summary>
    ''' Edit mode: the ID becomes read-only and the delete button is enabled. Whether the button is
    ''' visible was already set by ValidaPermisos, which Page_Load runs first.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Call Common_Class.NoEditable(txtIDArmado)
        If Page.Request.QueryString.Get("Detalle") = "SI" Then
            Call InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Looks up a stored return URL for this page under its path plus ".Url", the same key format
    ''' EscribeValores uses. It depends on lblUsuario already holding the user name.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim oVariables As New VariablesPC_Class

        txtURL.Text = oVariables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString + ".Url")

        oVariables = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, and redirects away if the base check with 1, 5,
    ''' 83 fails. The extra argument differs by case: 4 for the save button when editing, 2 when
    ''' adding, and 3 for the delete button.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        If Not oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 83) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Page.Request.QueryString.Get("IDArmado") <> "0" Then
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 83, 4)
            Else
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 83, 2)
            End If
            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 83, 3)
        End If

        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario is set before refreshCampos and ObtieneValores because both use it as the
    ''' per-user key. The later handlers that write variables read it back on postback.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            If Page.Request.QueryString.Get("IDArmado") <> "0" Then
                cmdAceptar.Value = "Modificar"
                Call InhabilitaModifica()
                Call refreshCampos()
            Else
                Call refreshCampos(True)
            End If

            ' Return URL priority: the Url query value first, then the value stored for this user
            ' and page, and finally the Armado list page.
            txtURL.Text = Page.Request.QueryString.Get("Url")
            If txtURL.Text = Nothing Then
                Call ObtieneValores()
                If txtURL.Text = Nothing Then
                    txtURL.Text = "/LORSANIX/Catalogos/Armado.aspx"
                End If
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Call Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub

    ''' <summary>
    ''' Saves the checkbox state for this user and page path, so refreshCampos(True) can restore it
    ''' on later add visits.
    ''' </summary>
    Private Sub chkArmadoOrigen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkArmadoOrigen.CheckedChanged
        Common_Class.EscribeIrURL(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkArmadoOrigen.Checked)
    End Sub

End Class
