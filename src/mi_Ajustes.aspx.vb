' Lists a warehouse's pallets without pending movements in a grid and applies a quantity
' adjustment, with a reason, to each checked row. On first load, Page_Load checks access, fills
' the reason-class list, restores the user's saved filters and binds the grid through Recupera,
' AplicaFiltro, refreshGrid and Grid. cmdAjustar_ServerClick validates the adjustment type,
' quantity and reason. For the Menos type, it checks every checked pallet and asks for
' confirmation when any quantity is already assigned. A later postback with txtConfirma set to
' "SI" runs the handler again from Page_Load and skips that check. Each successful Ajustar call
' exports the new internal document through Interfaz.
Imports System.Web.UI.WebControls

Public Class mi_Ajustes
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Enums"

    ''' <summary>
    ''' Compared against ddlClaseMotivoAjuste.SelectedValue; ConsumoInterno is the class that
    ''' ValidaCentroCosto and ValidaFilial branch on.
    ''' </summary>
    Private Enum ClaseMotivoAjuste
        Ajuste = 1
        ConsumoInterno = 2
    End Enum

    ''' <summary>
    ''' Values of rblTipoAjuste; Cero sets the pallet to zero, so cmdAjustar skips the numeric
    ''' quantity check and writes "0" into txtCantidad for that type.
    ''' </summary>
    Private Enum TipoAjuste
        Cero = 0
        Mas = 1
        Menos = 2
    End Enum

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Exports the internal movement document once, then retries up to five more times with a
    ''' two-second pause, so a document that stays busy costs six calls and about ten seconds of
    ''' sleep.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim _Interfaz As New Interfaz_Class

        _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)

        'Volver a intentar la importación por el caso de base de datos ocupada
        Dim i As Int32 = 0
        If _Interfaz.Err Then
            Do While i < 5

                ' Text comparison is case-insensitive, and any error text other than the busy,
                ' deadlock or timeout messages ends the retries at once.
                If (InStr(_Interfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or _
                    InStr(_Interfaz.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or _
                    InStr(_Interfaz.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0) = False Then Exit Do

                'Suspender el proceso durante x segundos
                System.Threading.Thread.Sleep(2000)

                _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)

                ' A successful retry stops the loop; otherwise the counter advances toward the
                ' limit of five.
                If Not _Interfaz.Err Then Exit Do

                i = i + 1
            Loop
        End If

        _Interfaz = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the reason code is numeric, the lookup reports no error and the
    ''' loaded reason's class matches the selected class; each failing branch shows its own message
    ''' and leaves the result False.
    ''' </summary>
    Private Function ValidaMotivoAjuste() As Boolean
        Dim _MotivoAjuste As New MotivoAjuste_Class
        Dim _Resultado As Boolean

        If IsNumeric(txtIDMotivoAjuste.Text) Then
            _Resultado = False

            _MotivoAjuste.IDMotivoAjuste = CInt(txtIDMotivoAjuste.Text)
            _MotivoAjuste.IDClaseMotivoAjuste = CInt(ddlClaseMotivoAjuste.SelectedValue)
            _MotivoAjuste.SeleccionaProceso()

            If Not _MotivoAjuste.Err Then
                ' The class was set from the same list before SeleccionaProceso, so this detects a
                ' mismatch only if that call replaces IDClaseMotivoAjuste with the stored value.
                If _MotivoAjuste.IDClaseMotivoAjuste = CDbl(ddlClaseMotivoAjuste.SelectedValue) Then
                    _Resultado = True
                Else
                    Common_Class.DisplayError(Me, "El motivo de ajuste no corresponde a la clase de ajuste seleccionada", False)
                End If
            Else
                Common_Class.DisplayError(Me, _MotivoAjuste.ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, "Debe seleccionar un motivo de ajuste", False)
        End If

        _MotivoAjuste = Nothing
        Return _Resultado
    End Function

    Private Function ValidaCentroCosto() As Boolean
        Dim _validacion As Boolean = True

        If CDbl(ddlClaseMotivoAjuste.SelectedValue) = ClaseMotivoAjuste.ConsumoInterno Then
        End If

        Return _validacion
    End Function

    Private Function ValidaFilial() As Boolean
        Dim _validacion As Boolean = True

        If CDbl(ddlClaseMotivoAjuste.SelectedValue) = ClaseMotivoAjuste.ConsumoInterno Then
        End If

        Return _validacion
    End Function

    ''' <summary>
    ''' Must run before Recupera on first load, because AplicaFiltro and the validators read
    ''' ddlClaseMotivoAjuste.SelectedValue.
    ''' </summary>
    Private Sub LlenaCombo()
        Dim _EntidadC As New EntidadC_Class(EntidadC_Class.Entidad.ClaseMotivoAjuste)

        _EntidadC.CargaComboDB(ddlClaseMotivoAjuste)

        If _EntidadC.Err Then Common_Class.DisplayError(Me, _EntidadC.ErrorStr, False)
        _EntidadC = Nothing
    End Sub

    ''' <summary>
    ''' Saves the filter boxes under keys built from the user name and the page path plus a suffix,
    ''' such as "/page.aspx.IDBodega"; ObtieneValores reads the same keys, so the suffixes must
    ''' match in both methods.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _Variablespc As New VariablesPC_Class

        _Variablespc.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        _Variablespc.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        _Variablespc.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso", txtDocumentoIngreso.Text)
        _Variablespc.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        _Variablespc.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino", txtIDDestino.Text)
        _Variablespc.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        _Variablespc.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".LoteInterno", txtLoteInterno.Text)

        If _Variablespc.Err Then Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
    End Sub

    ''' <summary>
    ''' txtIDBodega and txtIDCompania go through CLng and CInt without checks, so both must hold
    ''' numbers; every other filter is applied only when its box is not empty.
    ''' </summary>
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)
        Dim _Ds As DataSet

        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        ' In Visual Basic an empty string equals Nothing, so an empty text box skips its filter.
        If txtIDConjunto.Text <> Nothing Then _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        If txtDocumentoIngreso.Text <> Nothing Then _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        If txtIDProducto.Text <> Nothing Then _Conjunto.IDProducto = txtIDProducto.Text.Trim
        If txtIDDestino.Text <> Nothing Then _Conjunto.IDDestino = txtIDDestino.Text.Trim
        If txtLoteInterno.Text <> Nothing Then _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)
        If txtIDUbicacion.Text <> Nothing Then _Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        If txtLoteFabricante.Text <> Nothing Then _Conjunto.LoteFabricante = txtLoteFabricante.Text
        If txtLoteProveedor.Text <> Nothing Then _Conjunto.LoteProveedor = txtLoteProveedor.Text
        _Conjunto.IDCompania = CInt(txtIDCompania.Text)

        ' Rows with pending movements are excluded by this query option, so adjustable pallets are
        ' the only ones listed.
        _Ds = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If _Conjunto.Err Then
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = _Ds
            DGDatos.DataBind()

            ' Filters are saved only when the search returns rows, so a search with no results
            ' does not overwrite the stored values.
            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If

        End If

        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Defaults to IDConjunto ascending, but reuses the sort stored in ViewState by the
    ''' header-click overload, so refiltering keeps the user's chosen order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Conjunto As New Conjunto_Class

        _Conjunto.CampoOrdena = "IDConjunto"
        _Conjunto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Conjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Conjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Me.Grid(_Conjunto)

        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Maps grid sort expressions to columns prefixed with "C."; any other expression is passed
    ''' through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _Ds As DataSet
        Dim _Conjunto As New Conjunto_Class

        Select Case _CampoOrdena
            Case "IDConjunto"
                _Conjunto.CampoOrdena = "C.IDConjunto"
            Case "IDDestino"
                _Conjunto.CampoOrdena = "C.IDDestino"
            Case "IDProducto"
                _Conjunto.CampoOrdena = "C.IDProducto"
            Case "IDEstadoCalidad"
                _Conjunto.CampoOrdena = "C.IDEstadoCalidad"
            Case "IDUbicacion"
                _Conjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                _Conjunto.CampoOrdena = _CampoOrdena
        End Select

        'invert the sortOrder
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Conjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Conjunto.TipoOrdena = "ASC"
        End If
        ' Stored so that the parameterless refreshGrid keeps this order on later refreshes.
        ViewState("CampoOrdena") = _Conjunto.CampoOrdena
        ViewState("TipoOrdena") = _Conjunto.TipoOrdena

        Grid(_Conjunto)

        _Conjunto = Nothing

        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Does nothing but clear the warehouse name when no warehouse is entered. Otherwise it shows
    ''' the names for the entered codes and rebinds the grid, with the header sort only when a sort
    ''' expression is passed.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

            If txtIDCompania.Text <> Nothing Then
                txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
            Else
                txtNombreCompania.Text = Nothing
            End If

            If txtIDProducto.Text <> Nothing Then
                ' The product lookup is keyed by company as well as product, so it reads
                ' txtIDCompania.
                txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
            Else
                txtNombreProducto.Text = Nothing
            End If

            If txtIDDestino.Text.Trim <> Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If

            If txtIDMotivoAjuste.Text <> Nothing Then
                ' Reason codes are looked up within the selected class, so the same code can show
                ' a different name under another class.
                txtNombreMotivoAjuste.Text = MotivoAjuste_Class.readIndex(CInt(Trim(txtIDMotivoAjuste.Text)), CInt(ddlClaseMotivoAjuste.SelectedValue))
            Else
                txtNombreMotivoAjuste.Text = Nothing
            End If

            If _CampoOrdena = Nothing Then
                Me.refreshGrid()
            Else
                Me.refreshGrid(_CampoOrdena)
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Clears the adjustment inputs and the row selection before rebinding, so a finished
    ''' adjustment leaves nothing to re-submit; it serves both the filter button and the end of
    ''' cmdAjustar.
    ''' </summary>
    Private Sub Recupera()
        Me.rblTipoAjuste.SelectedIndex = -1
        Me.txtCantidad.Text = Nothing

        Me.txtIDMotivoAjuste.Text = Nothing
        Me.txtNombreMotivoAjuste.Text = Nothing

        Me.txtIDCentroCosto.Text = Nothing
        Me.txtNombreCentroCosto.Text = Nothing

        Me.txtIDFilial.Text = Nothing
        Me.txtNombreFilial.Text = Nothing

        Me.txtObservacion.Text = Nothing

        Me.DGDatos.SelectedIndex = -1
        Me.AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Adjusts the single pallet whose id cmdAjustar has just placed in txtIDConjuntoAjustar. Every
    ''' input is converted without checks, so the caller must already have validated the reason, the
    ''' type and the quantity.
    ''' </summary>
    Private Sub Ajustar()

        Dim _Ajuste As New Ajuste_Class

        Dim _IDConjunto As String = txtIDConjuntoAjustar.Text.Trim
        Dim _Usuario As String = User.Identity.Name
        Dim _IDMotivoAjuste As Integer = CInt(txtIDMotivoAjuste.Text)
        Dim _IDClaseMotivoAjuste As Integer = CInt(ddlClaseMotivoAjuste.SelectedValue)
        Dim _IDCentroCosto As String = txtIDCentroCosto.Text.Trim
        Dim _IDFilial As String = txtIDFilial.Text.Trim
        Dim _TipoAjuste As Integer
        Dim _Cantidad As Double = CDbl(txtCantidad.Text)
        Dim _IDRol As Integer = CInt(Session("Rol"))
        Dim _Observacion As String = BuscaEliminaCadena("'", txtObservacion.Text.Trim)

        ' Only Menos is translated to the Ajuste_Class value; Cero and Mas are passed through as 0
        ' and 1.
        If CDbl(rblTipoAjuste.SelectedValue) = TipoAjuste.Menos Then
            _TipoAjuste = Ajuste_Class.TipoDeAjuste.AjusteAMenos
        Else
            _TipoAjuste = CInt(rblTipoAjuste.SelectedValue)
        End If

        ' Mid keeps at most the first 200 characters; a shorter note is unchanged.
        If txtObservacion.Text.Trim <> Nothing Then _Observacion = Mid(_Observacion, 1, 200)

        _Ajuste.AjustaConjunto(_IDConjunto, _Usuario, _IDMotivoAjuste, _IDClaseMotivoAjuste, _TipoAjuste, _Cantidad, _IDRol, _Observacion, _IDCentroCosto, _IDFilial)

        If Not _Ajuste.Err Then
            ' Resetting to "NO" keeps the next postback from running the click handler again
            ' through Page_Load.
            Me.txtConfirma.Text = "NO"
            Interfaz(_Ajuste.IDDocumentoMovimientoInterno)

            Common_Class.DisplayMsg(Me, "Ajuste de pallet", "Ajuste completado con exito con el documento interno: " & _Ajuste.IDDocumentoMovimientoInterno, False)
        Else
            Common_Class.DisplayError(Me, _Ajuste.ErrorStr, False)
        End If

        _Ajuste = Nothing
    End Sub

    ''' <summary>
    ''' _Pallets arrives as a list of pallet ids, each followed by ", ", built in cmdAjustar.
    ''' </summary>
    Private Sub ConfirmarAjuste(ByRef _Pallets As String)
        Dim _Wtitulo As String = "Confirmar Ajuste"
        Dim _WOpc1 As String = "Aceptar"
        Dim _WOpc2 As String = "Cancelar"
        Dim _WMsg As String = "¿Desea ajustar el/los pallets " & _Pallets & " aun cuando la cantidad de este producto ya esta asignada?"

        Common_Class.confirmWindow(Me, _Wtitulo, _WOpc1, _WOpc2, _WMsg)
    End Sub

    ''' <summary>
    ''' Runs for Item and AlternatingItem rows only. CDbl throws if cell 11 holds any text that is
    ''' not "&amp;nbsp;" and not a number.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        If e.Item.Cells(11).Text <> "&nbsp;" Then
            ' Keeps a running total of the quantity column in txtTotalCantidad, rounding each
            ' value to nDECIMALES before adding. The header resets it to 0 and the footer prints
            ' it. "&nbsp;" marks an empty cell and is skipped.
            txtTotalCantidad.Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If

    End Sub

    ''' <summary>
    ''' Reverse of EscribeValores: refills the filter boxes from the keys saved for this user and
    ''' page.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _VariablesPC As New VariablesPC_Class

        txtIDBodega.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDConjunto.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
        txtDocumentoIngreso.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".DocumentoIngreso")
        txtIDProducto.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        txtIDDestino.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
        txtIDUbicacion.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        txtLoteInterno.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".LoteInterno")

        _VariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' The defaults are written first and ObtieneValores runs afterwards, so it writes txtIDBodega
    ''' again after the default of 1.
    ''' </summary>
    Private Sub InicializaForma()
        txtConfirma.Text = "NO"

        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        txtIDBodega.Text = 1

        Me.ObtieneValores()
    End Sub

    ''' <summary>
    ''' Runs on every request before any other work in Page_Load. On postbacks it first calls
    ''' EliminaCookie, then redirects when the user's role lacks access to the Ajustes menu item.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack = True Then _Seguridad.EliminaCookie(Me.Page)

        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.Programas.menu, _
            Seguridad_Class.Opciones.Accesar, Seguridad_Class.SubMenus.mantenimiento, Seguridad_Class.ItemMenus.Ajustes) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        _Seguridad = Nothing
    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Always True for the Cero type. For other types, when the product is picked in boxes, the
    ''' pallet quantity plus the entered quantity must be a multiple of UnidadXCaja. For example, 48
    ''' plus 6 is 54, and 54 Mod 12 is 6, which is rejected; 48 plus 12 is 60, and 60 Mod 12 is 0,
    ''' which passes.
    ''' </summary>
    Private Function ValidaUnidadProducto() As Boolean
        Dim _conjunto As New Conjunto_Class
        Dim _CriterioSurtido As New CriterioSurtido_Class
        Dim _producto As New Producto_Class
        Dim _msg As String
        ValidaUnidadProducto = False

        If CDbl(rblTipoAjuste.SelectedValue) <> CDbl(0) Then
            _conjunto.IDConjunto = txtIDConjuntoAjustar.Text.Trim
            _conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

            If Not _conjunto.Err Then

                _CriterioSurtido.IDCompania = _conjunto.IDCompania
                _CriterioSurtido.IDProducto = _conjunto.IDProducto
                _CriterioSurtido.SeleccionaProceso()

                ' When the picking-criteria lookup fails, the result stays False.
                If Not _CriterioSurtido.Err Then

                    If _CriterioSurtido.SurtidoConCajas = "SI" Then

                        _producto.IDCompania = _conjunto.IDCompania
                        _producto.IDProducto = _conjunto.IDProducto
                        _producto.SeleccionaProceso()

                        If Not _producto.Err Then
                            If ((_conjunto.Cantidad + CDbl(txtCantidad.Text)) Mod _conjunto.UnidadXCaja) > 0 Then
                                _msg = "La unidad de surtido del producto del pallet es " & _producto.IDUnidadMedidaSalida & " de "
                                _msg &= _conjunto.UnidadXCaja.ToString & " unidades. "
                                _msg &= "La cantidad resultante para el ajuste del conjunto debe ser multiplos de la unidad de medida"
                                Common_Class.DisplayError(Me, _msg, False)
                            Else
                                ValidaUnidadProducto = True
                            End If
                        Else
                            Common_Class.DisplayError(Me, _producto.ErrorStr, False)
                        End If

                    Else
                        ValidaUnidadProducto = True
                    End If

                End If

            Else
                Common_Class.DisplayError(Me, _conjunto.ErrorStr, False)
            End If
        Else
            ValidaUnidadProducto = True
        End If

        _conjunto = Nothing
        _CriterioSurtido = Nothing
        _producto = Nothing
    End Function

    ''' <summary>
    ''' The permission check runs first, before any first-load setup or confirmation handling.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name

            LlenaCombo()
            InicializaForma()
            ' Recupera binds the grid, so the list and the saved filters must already be in place.
            Recupera()

            Common_Class.LongitudTextConjunto(Session("Cia"), Me.txtIDConjunto)
        Else
            ' A confirmed adjustment posts back with txtConfirma set to "SI", and the click
            ' handler runs again from here.
            If Me.txtConfirma.Text = "SI" Then
                cmdAjustar_ServerClick(sender, e)
            End If
        End If

        'Scripts del cliente para marcar y desmarcar los check de seleccionado en el grid
        CType(Me.FindControl("chkAsigAll"), CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" + CType(Me.FindControl("chkAsigAll"), CheckBox).ClientID + "')")

        'Deshabilitar el boton cuando ya ha sido presionado
        cmdAjustar.Attributes.Add("onclick", "this.disabled = true;" + ClientScript.GetPostBackEventReference(cmdAjustar, ""))

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Me.Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The grid's sort expression goes through AplicaFiltro, so a header click also refreshes
        ' the name boxes.
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The header resets the running total that CeldaGrid adds to. The footer is bound last, so
    ''' Items.Count there holds every data row.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header

                txtTotalCantidad.Text = 0

            Case ListItemType.Item
                Me.CeldaGrid(e)

            Case ListItemType.AlternatingItem
                Me.CeldaGrid(e)

            Case ListItemType.Footer

                e.Item.Cells(1).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
                e.Item.Cells(4).Text = "Total: "

                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES)
        End Select
    End Sub

    ''' <summary>
    ''' Runs in two passes over the grid. The first pass, for Menos only and before confirmation,
    ''' validates each checked pallet and gathers those whose quantity is already assigned. The
    ''' second pass adjusts every checked pallet, and only when nothing was gathered and no check
    ''' failed.
    ''' </summary>
    Private Sub cmdAjustar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAjustar.ServerClick
        Dim _Total As Long = DGDatos.Items.Count
        Dim i As Long
        Dim SeSelecciona As Boolean = False
        Dim _Ajuste As New Ajuste_Class
        Dim _BoolConfirmaA As Boolean
        Dim _Pallets As String = ""
        Dim _IsValid As Boolean = True
        Dim _CanCel As Boolean = False
        Dim _CantidadValida As Boolean = False

        'Revisar que tipo de ajuste validando si es cuando se suma o se reta, en este ultimo indica que se puede 
        'ajustar ceros, en los otros casos que el valor neto debe ser mayor a cero
        If rblTipoAjuste.SelectedValue <> Nothing Then
            ' The Cero type needs no numeric quantity, because the pallet goes to zero.
            If CDbl(rblTipoAjuste.SelectedValue) <> CDbl(0) Then
                If IsNumeric(txtCantidad.Text) Then
                    _CantidadValida = True
                Else
                    _CantidadValida = False

                End If
            Else
                _CantidadValida = True

            End If

            If _CantidadValida Then
                If Me.ValidaMotivoAjuste AndAlso Me.ValidaCentroCosto AndAlso Me.ValidaFilial Then
                    If txtConfirma.Text <> "SI" Then
                        ' The string is converted for the comparison, so only the Menos value, 2,
                        ' reaches the per-pallet checks.
                        If rblTipoAjuste.SelectedValue <> CDbl(0) And rblTipoAjuste.SelectedValue <> CDbl(1) Then
                            For i = 0 To _Total - 1
                                ' The selection checkbox is control 1 in the grid's last column,
                                ' and cell 0 holds the pallet id.
                                If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                                    txtIDConjuntoAjustar.Text = DGDatos.Items(i).Cells(0).Text

                                    If Me.ValidaUnidadProducto Then
                                        ' True means the entered quantity is already assigned for
                                        ' that pallet, so it goes into the confirmation list
                                        ' instead of stopping the loop.
                                        _BoolConfirmaA = _Ajuste.RevisaAjusteConjunto(Me.txtIDConjuntoAjustar.Text, CDbl(txtCantidad.Text))
                                        If Not _Ajuste.Err Then
                                            If _BoolConfirmaA Then
                                                _Pallets &= DGDatos.Items(i).Cells(0).Text & ", "
                                                _IsValid = False
                                            End If
                                        Else
                                            Common_Class.DisplayError(Me, _Ajuste.ErrorStr, False)
                                            _CanCel = True
                                            Exit For
                                        End If
                                    Else
                                        _CanCel = True
                                        Exit For
                                    End If

                                End If
                            Next
                        End If
                    End If
                    'si el ajuste no supera al item entonces hacer ajuste
                    If _IsValid And _CanCel = False Then
                        For i = 0 To _Total - 1
                            If CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                                SeSelecciona = True
                                txtIDConjuntoAjustar.Text = DGDatos.Items(i).Cells(0).Text
                                ' For Cero, the quantity is set to "0" and the row's current
                                ' quantity is copied into txtCantidadAjustar.
                                If CDbl(rblTipoAjuste.SelectedValue) = CDbl(0) Then
                                    txtCantidad.Text = "0"
                                    txtCantidadAjustar.Text = DGDatos.Items(i).Cells(11).Text
                                End If
                                Ajustar()
                            End If
                        Next

                        If SeSelecciona Then
                            ' Recupera clears the inputs and the checkboxes and then rebinds the
                            ' grid with the adjusted quantities.
                            Recupera()
                        Else
                            Common_Class.DisplayError(Me, "Selecciones un registro.", False)
                        End If
                    ElseIf _CanCel = False Then
                        ' Reached only when pallets were gathered and no check failed; the
                        ' adjustment waits for the user's answer.
                        ConfirmarAjuste(_Pallets)
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, "La cantidad debe ser numérica.", False)

            End If
        Else
            Common_Class.DisplayError(Me, "Debe seleccionar un tipo ajuste.", False)
        End If

        _Ajuste = Nothing
    End Sub

    ''' <summary>
    ''' Reason codes belong to a class, so changing the class clears the chosen reason and its name.
    ''' </summary>
    Private Sub ddlClaseMotivoAjuste_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlClaseMotivoAjuste.SelectedIndexChanged
        txtIDMotivoAjuste.Text = Nothing
        txtNombreMotivoAjuste.Text = Nothing
    End Sub

#End Region

End Class
