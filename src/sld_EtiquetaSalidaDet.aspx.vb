' Drives a page that shows the detail lines of one outbound document, updates its reference and
' observation, and prints a label for it. On first load, Page_Load runs four steps in order:
' InicializaForma reads the document ID from the query string and fills the warehouse, company and
' exit-type boxes; IniciaCamposGrid and EtiquetaSalida later read those boxes as their keys, so
' the order matters; the observation field is configured; the grid is bound. Per-user label values
' are saved through VariablesPC_Class under the page path and restored on the next first load.
' Grid sort survives postbacks through ViewState and lblSort.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Web.UI.WebControls
Partial Class sld_EtiquetaSalidaDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Declarations"

    'Tipo Embarque
    Private Enum TipoEmbarque
        ConUnidad = 1
        ''' <summary>
        ''' InicializaForma writes this value, 2, into txtIDTipoEmbarque.
        ''' </summary>
        SinUnidad = 2
    End Enum

#End Region

#Region "Subs And Functions"

    ''' <summary>
    ''' Builds the label request from form fields. The warehouse, company and exit-type IDs are
    ''' converted implicitly from text, so they must hold numbers, which InicializaForma supplies.
    ''' Purchase orders and the other free fields are trimmed before sending.
    ''' </summary>
    Private Sub EtiquetaSalida()
        Dim _PrintLabel As New GeneraEtiqueta_Class

        Dim lBodegaID, lCompaniaID As Long
        Dim iTipoSalidaID As Integer
        Dim sUsuario, sOrdenCompra1, sOrdenCompra2, sOrdenCompra3, sBultos, sFactura, sPallet, sProveedor, sDestino As String
        Dim dtFecha As Date

        lBodegaID = txtBodegaID.Text
        lCompaniaID = txtCompaniaID.Text
        iTipoSalidaID = txtTipoSalidaID.Text
        sUsuario = lblUsuario.Text
        sOrdenCompra1 = txtOrdenCompra1.Text.Trim
        sOrdenCompra2 = txtOrdenCompra2.Text.Trim
        sOrdenCompra3 = txtOrdenCompra3.Text.Trim
        ' ConvierteFecha turns the typed date text into a Date. cmdAceptar_ServerClick has already
        ' passed it through ValidaFecha.
        dtFecha = ConvierteFecha(txtFecha.Text)
        sBultos = txtBultos.Text.Trim
        sFactura = txtFactura.Text.Trim
        sPallet = txtPallet.Text.Trim
        sProveedor = txtProveedor.Text.Trim
        sDestino = txtDestino.Text.Trim

        Call _PrintLabel.EtiquetaSalidaRetail(lBodegaID, lCompaniaID, iTipoSalidaID, sUsuario, sOrdenCompra1, sOrdenCompra2, sOrdenCompra3, dtFecha, sBultos, sFactura, sPallet, sProveedor, sDestino)
        ' The label class reports failure through its Err flag and ErrorStr rather than by
        ' throwing, so the result message depends only on that flag.
        If _PrintLabel.Err Then
            Common_Class.DisplayError(Me, _PrintLabel.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Etiqueta de Documento Salida", "Impresión completada con exito")
        End If

        _PrintLabel = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when each update it attempts succeeds. A failed reference update skips the
    ''' observation update, so the caller does not print the label.
    ''' </summary>
    Private Function ModificaDocumentoSalida()

        Dim bResult As Boolean = False
        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim sDocumentoSalidaID As String

        sDocumentoSalidaID = txtDocto.Text.Trim

        _DocumentoSalida.IDDocumentoSalida = sDocumentoSalidaID

        ' In VB, comparing a String to Nothing treats Nothing as an empty string, so an empty
        ' invoice box skips the reference update and counts as success.
        If txtFactura.Text <> Nothing Then
            _DocumentoSalida.DocumentoReferencia = txtFactura.Text.Trim
            _DocumentoSalida.Modifica(DocumentoSalida_Class.TipoModificacion.DocumentoReferencia)
            If _DocumentoSalida.Err Then
                Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr)
            Else
                bResult = True
            End If
        Else
            bResult = True
        End If

        If bResult Then
            ' The observation is rewritten if any label field is non-empty. txtFecha is set to
            ' today's date on first load, so this normally holds unless the user clears the date.
            If txtOrdenCompra1.Text <> Nothing _
            Or txtOrdenCompra2.Text <> Nothing _
            Or txtOrdenCompra3.Text <> Nothing _
            Or txtPallet.Text <> Nothing _
            Or txtProveedor.Text <> Nothing _
            Or txtDestino.Text <> Nothing _
            Or txtFecha.Text <> Nothing _
            Or txtBultos.Text <> Nothing Then
                ' Appends a labelled summary to the existing observation text. With txtObs
                ' "Revisado", invoice "F1" and the rest empty, it gives "Revisado Factura: F1,
                ' Orden Compra1: , Orden Compra2:  Orden Compra3: , Pallet: , ...". Each save
                ' appends to the current contents of txtObs.
                _DocumentoSalida.Observacion = txtObs.Text + " Factura: " + txtFactura.Text + ", Orden Compra1: " + txtOrdenCompra1.Text + ", Orden Compra2: " + txtOrdenCompra2.Text + " Orden Compra3: " + txtOrdenCompra3.Text + ", Pallet: " + txtPallet.Text + ", Proveedor: " + txtProveedor.Text + ", Destino: " + txtDestino.Text + ", Fecha: " + txtFecha.Text + ", Número Bultos: " + txtBultos.Text
                _DocumentoSalida.Modifica(DocumentoSalida_Class.TipoModificacion.Observacion)
                If _DocumentoSalida.Err Then
                    bResult = False
                    Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr)
                Else
                    bResult = True
                End If
            Else
                bResult = True
            End If
        End If

        _DocumentoSalida = Nothing

        Return bResult

    End Function

    ''' <summary>
    ''' Stores each label field for the current user under the request path plus a suffix such as
    ''' ".Factura", the same keys ObtieneValores reads. Err is checked only once, after all nine
    ''' writes.
    ''' </summary>
    Private Sub EscribeValores()

        Dim _VariablesPC As New VariablesPC_Class

        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".OrdenCompra1", txtOrdenCompra1.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".OrdenCompra2", txtOrdenCompra2.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".OrdenCompra3", txtOrdenCompra3.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Bultos", txtBultos.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Factura", txtFactura.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Fecha", txtFecha.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Pallet", txtPallet.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Proveedor", txtProveedor.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Destino", txtDestino.Text)

        If _VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If

    End Sub

    ''' <summary>
    ''' Loads the detail lines of the document in txtDocto, using the sort already set on the passed
    ''' object, and binds them to DGDatos. On a load error it skips binding and goes straight to
    ''' disposing the DataSet.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleSalida As DetalleSalida_Class)

        Dim ds As DataSet
        _DetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        ds = _DetalleSalida.Selecciona()
        If _DetalleSalida.Err Then
            Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr)
            GoTo Salida
        End If

        DGDatos.DataSource = ds
        Try
            ' DataBind throws when CurrentPageIndex falls past the last page, for example after
            ' fewer rows come back. The catch resets to page 0 and binds again.
            DGDatos.DataBind()
        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
        Finally
            ' Runs even if the retry fails. Label values are saved only when rows are shown; an
            ' empty result rebinds to Nothing so the grid shows no stale rows.
            If DGDatos.Items.Count > 0 Then
                Call EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

Salida:
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Rebinds with the default sort by document, line and sub-line ascending, unless a sort
    ''' command has stored its choice in ViewState. Paging therefore keeps the user's last sort.
    ''' </summary>
    Private Sub refreshGrid()

        Dim _DetalleSalida As New DetalleSalida_Class

        _DetalleSalida.CampoOrdena = "IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida"
        _DetalleSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_DetalleSalida)

        _DetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Maps three grid sort expressions to DS-prefixed column names and passes any other expression
    ''' through unchanged. It then toggles the direction.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _DetalleSalida As New DetalleSalida_Class

        Select Case _CampoOrdena
            Case "IDDetalleSalida"
                _DetalleSalida.CampoOrdena = "DS.IDDetalleSalida"
            Case "IDSubdetalleSalida"
                _DetalleSalida.CampoOrdena = "DS.IDSubdetalleSalida"
            Case "IDProducto"
                _DetalleSalida.CampoOrdena = "DS.IDProducto"
            Case Else
                _DetalleSalida.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression of the last ascending sort. Clicking "IDProducto" once
        ' sorts "DS.IDProducto" ASC and stores "IDProducto". A second click matches, clears
        ' lblSort and sorts DESC. A third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleSalida.TipoOrdena = "ASC"
        End If
        ' The mapped column and direction are kept in ViewState so the parameterless refreshGrid
        ' can repeat this sort when the page changes.
        ViewState("CampoOrdena") = _DetalleSalida.CampoOrdena
        ViewState("TipoOrdena") = _DetalleSalida.TipoOrdena

        Call Grid(_DetalleSalida)

        _DetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Only the "Observacion" setting is mapped; other field names are ignored.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)

        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                txtObs.Text = CType(IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault), String)
                ' A stored default of the literal text "NULL" is treated as no default and leaves
                ' the box empty.
                If txtObs.Text = "NULL" Then
                    txtObs.Text = CType(IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault), String)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Only "Observacion" has a control here; other configured fields leave the page unchanged.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bEditable As Boolean)

        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                If bEditable = True Then
                    Common_Class.Editable(txtObs)
                Else
                    Common_Class.NoEditable(txtObs)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Hides or shows the observation label and box together, so neither appears without the other.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bVisible As Boolean)

        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible
        End Select

    End Sub

    ''' <summary>
    ''' Applies the field configuration for this warehouse, session company and exit type to the
    ''' "DetalleSalida" entity. It needs txtBodegaID and txtTipoSalidaID already filled by
    ''' InicializaForma.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim _ConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim iCount As Integer = 0

        _ConfiguracionDocumentoSalida.IDBodega = txtBodegaID.Text
        _ConfiguracionDocumentoSalida.IDCompania = Session.Item("Cia")
        _ConfiguracionDocumentoSalida.IDTipoSalida = txtTipoSalidaID.Text
        _ConfiguracionDocumentoSalida.Entidad = "DetalleSalida"
        ds = _ConfiguracionDocumentoSalida.SeleccionaBuscaGeneral
        If _ConfiguracionDocumentoSalida.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionDocumentoSalida.ErrorStr)
            GoTo Salida
        End If

        dt = ds.Tables(0)

        If dt.Rows.Count > 0 Then
            ' iCount advances with each pass, so dt.Rows(iCount) is the same row as dr.
            For Each dr In dt.Rows
                _ConfiguracionDocumentoSalida.Campo = CType(dt.Rows(iCount).Item("Campo"), String)
                _ConfiguracionDocumentoSalida.Visible = CType(dt.Rows(iCount).Item("Visible"), String)
                _ConfiguracionDocumentoSalida.Editable = CType(dt.Rows(iCount).Item("Editable"), String)
                _ConfiguracionDocumentoSalida.Modificable = CType(dt.Rows(iCount).Item("Modificable"), String)
                ' A database null default becomes Nothing, so the check on ValorDefault below
                ' skips it.
                _ConfiguracionDocumentoSalida.ValorDefault = CType(IIf(dt.Rows(iCount).IsNull("ValorDefault"), Nothing, dt.Rows(iCount).Item("ValorDefault")), String)
                ' Only "SI" shows a field and only "NO" makes it read-only. Any other Visible
                ' value hides the field, and any other Editable value leaves it editable.
                If _ConfiguracionDocumentoSalida.Visible = "SI" Then
                    Call VisibleCamposGrid(_ConfiguracionDocumentoSalida, True)
                    If _ConfiguracionDocumentoSalida.Editable = "NO" Then
                        Call EditableCamposGrid(_ConfiguracionDocumentoSalida, False)
                    Else
                        Call EditableCamposGrid(_ConfiguracionDocumentoSalida, True)
                    End If
                    If _ConfiguracionDocumentoSalida.ValorDefault <> Nothing Then
                        Call ValorCamposGrid(_ConfiguracionDocumentoSalida)
                    End If
                Else
                    Call VisibleCamposGrid(_ConfiguracionDocumentoSalida, False)
                End If
                iCount = iCount + 1
            Next
        End If

Salida:
        _ConfiguracionDocumentoSalida = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    Private Sub DetalleEmbarque()

        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim iIDDetalleEmbarque As Integer = 1

        _DetalleEmbarque.IDEmbarque = ddlIDEmbarque.SelectedValue
        _DetalleEmbarque.IDDetalleEmbarque = iIDDetalleEmbarque
        _DetalleEmbarque.SeleccionaProceso()
        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr)
            Exit Sub
        End If

        txtIDDetalleEmbarque.Text = _DetalleEmbarque.IDDetalleEmbarque
        txtAndenID.Text = CInt(SSi(_DetalleEmbarque.IDAnden, Nothing, _DetalleEmbarque.IDAnden))
        txtIDEstadoEmbarque.Text = _DetalleEmbarque.IDEstadoEmbarque
        ' The dock description is looked up only when a dock ID came back, using the warehouse
        ' from txtBodegaID.
        If txtAndenID.Text <> Nothing Then
            txtAndenDesc.Text = Anden_Class.readIndex(txtBodegaID.Text, txtAndenID.Text)
        End If

    End Sub

    ''' <summary>
    ''' Fills the shipment combo with the shipments of the current document, then loads the detail
    ''' for whichever shipment ends up selected. A load error skips that second step.
    ''' </summary>
    Private Sub CargaCombo()

        Dim _DetalleSalida As New DetalleSalida_Class

        _DetalleSalida.IDDocumentoSalida = txtDocto.Text.Trim
        _DetalleSalida.CargaEmbarqueComboDB(Me.ddlIDEmbarque)
        If _DetalleSalida.Err Then
            Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr)
            GoTo Salida
        End If

        Call DetalleEmbarque()

Salida:
        _DetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Restores the label values last saved by EscribeValores for this user and page path.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim _VariablesPC As New VariablesPC_Class

        txtOrdenCompra1.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".OrdenCompra1")
        txtOrdenCompra2.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".OrdenCompra2")
        txtOrdenCompra3.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".OrdenCompra3")
        txtBultos.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Bultos")
        txtFactura.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Factura")
        txtFecha.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Fecha")
        txtPallet.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Pallet")
        txtProveedor.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Proveedor")
        ' When nothing has been saved for the supplier, a fixed supplier code is used.
        If txtProveedor.Text = Nothing Then
            txtProveedor.Text = "880191"
        End If
        txtDestino.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Destino")

        _VariablesPC = Nothing

    End Sub

    ''' <summary>
    ''' Needs the query string to carry IDDocumentoSalida. Values are restored first, so the date
    ''' set just after always replaces any saved date with today.
    ''' </summary>
    Private Sub InicializaForma()

        Dim _DocumentoSalida As New DocumentoSalida_Class

        Call ObtieneValores()

        txtDocto.Text = Me.Page.Request.QueryString.Get("IDDocumentoSalida").Trim
        txtFecha.Text = Date.Today
        _DocumentoSalida.IDDocumentoSalida = txtDocto.Text.Trim

        ' Loads the document header. On error the warehouse, company and exit-type boxes stay
        ' empty, and the steps that use them in Page_Load then get empty IDs.
        _DocumentoSalida.SeleccionaProceso()
        If _DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr)
            GoTo Salida
        End If

        '-Datos Bodega
        txtBodegaID.Text = CType(_DocumentoSalida.IDBodega, String)
        txtNombreBodega.Text = CType(_DocumentoSalida.NombreBodega, String)
        '-Datos Compania
        txtCompaniaID.Text = CType(_DocumentoSalida.IDCompania, String)
        txtCompaniaDesc.Text = CType(_DocumentoSalida.NombreCompania, String)
        '-Datos Tipo Salida
        txtTipoSalidaID.Text = CType(_DocumentoSalida.IDTipoSalida, String)
        txtNombreTipoSalida.Text = CType(_DocumentoSalida.NombreTipoSalida, String)
        '-Datos Detalle Embarque
        txtIDTipoEmbarque.Text = CType(TipoEmbarque.SinUnidad, String)
        ' Runs last because CargaCombo reads the document ID from txtDocto, which is set above.
        Call CargaCombo()

Salida:
        _DocumentoSalida = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request. On postback it first removes the security cookie through
    ''' EliminaCookie. Failing the page check redirects away. The Accept button is shown only if the
    ''' extended check with the extra argument 5 also passes.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 58) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            GoTo Salida
        End If
        cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 58, 5)

Salida:
        _Seguridad = Nothing

    End Sub

#End Region

#Region "Events"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador Web Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call ValidaPermisos()

        ' Postbacks rely on control values and ViewState kept from the first load, so nothing is
        ' reloaded here.
        If Page.IsPostBack Then

        Else 'It is the first time we are calling this page
            lblUsuario.Text = User.Identity.Name
            Call InicializaForma()
            Call IniciaCamposGrid()
            Call refreshGrid()
            Common_Class.LongitudTextConjunto(Session.Item("Cia"), txtPallet)
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new index must be set before rebinding, because Grid binds with CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Paging rebinds with the last column sort.
        refreshGrid()

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        refreshGrid(e.SortExpression)

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            ' The footer is bound after the data rows, so Items.Count here is the number of rows
            ' on the current page, not the total.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

    Private Sub ddlIDEmbarque_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlIDEmbarque.SelectedIndexChanged

        ' Refreshes the dock and state boxes for the newly chosen shipment.
        Call DetalleEmbarque()

    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Dim bError As Boolean = True

        ' Despite its name, bError True means the request may go ahead. An empty date keeps it
        ' True, and otherwise ValidaFecha's result decides.
        If txtFecha.Text <> Nothing Then
            bError = ValidaFecha(txtFecha.Text.Trim)
        End If

        If bError Then
            ' Order matters: the document is updated first. Values are saved and the label printed
            ' only if every update succeeded.
            If ModificaDocumentoSalida() Then
                Call EscribeValores()
                Call EtiquetaSalida()
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha es incorrecto")
        End If

    End Sub

#End Region

End Class
