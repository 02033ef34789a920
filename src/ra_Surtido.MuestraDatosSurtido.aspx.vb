' Fills the product-selection panel of a mobile picking page from the current task's picking data
' in _ctColaTarea.DatosSurtido, in one of two layouts. _MuestraDatosSurtido drives the regular
' layout and _MuestraDatosSurtidoCjaPqte the box/package layout; each shows the buttons of its own
' layout and hides the other's, so whichever runs last decides what the operator sees. Both take a
' verification string, the kind VerificaSurtido produces for a task: "SI", "Cantidad" or "Pallet"
' leave the matching confirmation field blank for the operator to type, while any other value
' prefills it. Both also share per-user values through VariablesRF_Class (keyed by the signed-in
' user's name) and read the warehouse/company configuration to decide whether the change-location
' button appears.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Web.UI.MobileControls

Partial Public Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Shows or hides each group of labels by whether its source field in DatosSurtido is set,
    ''' fills their text, and prepares the quantity and pallet confirmation boxes according to
    ''' sVerificaSurtido. The steps run in order because later ones read results of earlier ones:
    ''' the pallet block tests txtCantidadConf.Visible set by the quantity block, and the
    ''' configuration lookup at the end overrides the change-location button set by the weight
    ''' block.
    ''' </summary>
    Private Sub _MuestraDatosSurtido(ByVal sVerificaSurtido As String)
        ' busca los controles label para asignar descripcion
        Dim lblProducto As Label = PanelSeleccionProducto.Content.FindControl("lblProducto")
        Dim lblProductoID As Label = PanelSeleccionProducto.Content.FindControl("lblProductoID")
        Dim lblProductoDesc As Label = PanelSeleccionProducto.Content.FindControl("lblProductoDesc")
        Dim lblLote As Label = PanelSeleccionProducto.Content.FindControl("lblLote")
        Dim lblLoteDesc As Label = PanelSeleccionProducto.Content.FindControl("lblLoteDesc")
        Dim lblCalidad As Label = PanelSeleccionProducto.Content.FindControl("lblCalidad")
        Dim lblCalidadDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCalidadDesc")
        Dim lblCajaXConjunto As Label = PanelSeleccionProducto.Content.FindControl("lblCajaXConjunto")
        Dim lblCajaXConjuntoDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCajaXConjuntoDesc")
        Dim lblUnidadXCaja As Label = PanelSeleccionProducto.Content.FindControl("lblUnidadXCaja")
        Dim lblUnidadXCajaDesc As Label = PanelSeleccionProducto.Content.FindControl("lblUnidadXCajaDesc")
        Dim lblContenedor As Label = PanelSeleccionProducto.Content.FindControl("lblContenedor")
        Dim lblContenedorDesc As Label = PanelSeleccionProducto.Content.FindControl("lblContenedorDesc")
        Dim lblCantidadRequerida As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadRequerida")
        Dim lblCantidadRequeridaDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadRequeridaDesc")
        Dim lblCantidadSurtida As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadSurtida")
        Dim lblCantidadSurtidaDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadSurtidaDesc")
        Dim lblCantidad As Label = PanelSeleccionProducto.Content.FindControl("lblCantidad")
        Dim lblCantidadDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadDesc")
        Dim lblCantidadCajas As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadCajas")
        Dim lblCantidadCajasDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadCajasDesc")
        Dim lblUnidades As Label = PanelSeleccionProducto.Content.FindControl("lblUnidades")
        Dim lblUnidadesDesc As Label = PanelSeleccionProducto.Content.FindControl("lblUnidadesDesc")
        Dim lblConjunto As Label = PanelSeleccionProducto.Content.FindControl("lblConjunto")
        Dim lblConjuntoDesc As Label = PanelSeleccionProducto.Content.FindControl("lblConjuntoDesc")
        Dim lblPosicion As Label = PanelSeleccionProducto.Content.FindControl("lblPosicion")
        Dim lblCantidadPallet As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadPallet")
        Dim lblCantidadPalletDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadPalletDesc")
        Dim lblCantidadRequeridaDePallets As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadRequeridaDePallets")
        Dim lblCantidadRequeridaDePalletsDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadRequeridaDePalletsDesc")
        Dim lblPosicionDesc As Label = PanelSeleccionProducto.Content.FindControl("lblPosicionDesc")
        Dim lblCantidadConf As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadConf")
        Dim txtCantidadConf As TextBox = PanelSeleccionProducto.Content.FindControl("txtCantidadConf")
        Dim lblPalletConf As Label = PanelSeleccionProducto.Content.FindControl("lblPalletConf")
        Dim txtPalletConf As TextBox = PanelSeleccionProducto.Content.FindControl("txtPalletConf")
        ' Every control looked up here is dereferenced later without a null check, so each id must
        ' exist in the panel's content or the method throws when it reaches that control.
        Dim cmdAceptaSurtido As Command = PanelSeleccionProducto.Content.FindControl("cmdAceptaSurtido")
        Dim cmdCancelaSurtido As Command = PanelSeleccionProducto.Content.FindControl("cmdCancelaSurtido")
        Dim cmdCambiaUbicacion As Command = PanelSeleccionProducto.Content.FindControl("cmdCambiaUbicacion")
        Dim cmdAceptaSurtidoConPeso As Command = PanelSeleccionProducto.Content.FindControl("cmdAceptaSurtidoConPeso")
        Dim cmdCancelaSurtidoConPeso As Command = PanelSeleccionProducto.Content.FindControl("cmdCancelaSurtidoConPeso")
        Dim cmdCierraSurtido As Command = PanelSeleccionProducto.Content.FindControl("cmdCierraSurtido")
        Dim cmdAceptaSurtidoCjaPqt As Command = PanelSeleccionProducto.Content.FindControl("cmdAceptaSurtidoCjaPqt")
        Dim cmdCancelaSurtidoCjaPqt As Command = PanelSeleccionProducto.Content.FindControl("cmdCancelaSurtidoCjaPqt")
        Dim cmdCambiaUbicacion2 As Command = PanelSeleccionProducto.Content.FindControl("cmdCambiaUbicacion2")
        Dim lblLoteConf As Label = PanelSeleccionProducto.Content.FindControl("lblLoteConf")
        Dim txtLote As TextBox = PanelSeleccionProducto.Content.FindControl("txtLote")
        Dim lblDocumentoSalida As Label = PanelSeleccionProducto.Content.FindControl("lblDocumentoSalida")
        Dim lblIDDocumentoSalida As Label = PanelSeleccionProducto.Content.FindControl("lblIDDocumentoSalida")

        ' Reads and writes per-user variables by user name and variable name; values written here
        ' are left for other code on the page to read back.
        Dim _LeerVariables As New VariablesRF_Class

        ' ocultar items de layout m3k5cajapallet
        cmdAceptaSurtidoCjaPqt.Visible = False
        cmdCancelaSurtidoCjaPqt.Visible = False
        cmdCambiaUbicacion2.Visible = False

        ' In Visual Basic, = Nothing is true for an empty string as well as a null one, and for a
        ' numeric field it means zero, so these tests hide a group whenever its source value is
        ' blank.
        If _ctColaTarea.DatosSurtido.IDProducto = Nothing Then ' producto
            lblProducto.Visible = False
            lblProductoID.Visible = False
            lblProductoDesc.Visible = False

            lblProductoID.Text = Nothing ' Texto del label
            lblProductoDesc.Text = Nothing ' Texto del label
        Else
            lblProducto.Visible = True ' label
            lblProductoID.Visible = True ' label
            lblProductoDesc.Visible = True ' label

            lblProductoID.Text = _ctColaTarea.DatosSurtido.IDProducto ' Texto del label
            lblProductoDesc.Text = _ctColaTarea.DatosSurtido.NombreProducto ' Texto del label
        End If

        If _ctColaTarea.DatosSurtido.Lote = Nothing Then ' lote
            lblLote.Visible = False
            lblLoteDesc.Visible = False

            lblLoteDesc.Text = Nothing ' Texto del label
        Else
            lblLote.Visible = True
            lblLoteDesc.Visible = True

            ' The lot caption itself is replaced by the lot type, so the label names the kind of
            ' lot instead of a fixed heading.
            lblLote.Text = _ctColaTarea.DatosSurtido.IDTipoLote 'Parametro de lote
            lblLoteDesc.Text = _ctColaTarea.DatosSurtido.Lote ' Texto del label

            ' The lot entry box appears only when SeparaLoteSurtido is anything but "NO" and
            ' SolicitaLoteSurtido is exactly "SI"; when either check fails, or when there is no
            ' lot, lblLoteConf and txtLote keep whatever visibility they already had.
            If _LeerVariables.ObtieneValor(Me.User.Identity.Name, "SeparaLoteSurtido") <> "NO" Then
                If _LeerVariables.ObtieneValor(Me.User.Identity.Name, "SolicitaLoteSurtido") = "SI" Then
                    lblLoteConf.Visible = True
                    txtLote.Text = Nothing
                    txtLote.Visible = True
                End If
            End If
        End If

        If _ctColaTarea.DatosSurtido.IDEstadoCalidad = Nothing Then
            lblCalidad.Visible = False
            lblCalidadDesc.Visible = False

            lblCalidadDesc.Text = Nothing ' Texto del label
        Else
            lblCalidad.Visible = True
            lblCalidadDesc.Visible = True

            lblCalidadDesc.Text = _ctColaTarea.DatosSurtido.NombreEstadoCalidad() ' Texto del label
        End If

        ' CajaXConjunto and UnidadXCaja are compared with 0, so a zero count hides its row just as
        ' a missing one would.
        If _ctColaTarea.DatosSurtido.CajaXConjunto = 0 Then
            lblCajaXConjunto.Visible = False
            lblCajaXConjuntoDesc.Visible = False

            lblCajaXConjuntoDesc.Text = Nothing ' Texto del label
        Else
            lblCajaXConjunto.Visible = True
            lblCajaXConjuntoDesc.Visible = True

            lblCajaXConjuntoDesc.Text = _ctColaTarea.DatosSurtido.CajaXConjunto() ' Texto del label
        End If

        If _ctColaTarea.DatosSurtido.UnidadXCaja = 0 Then
            lblUnidadXCaja.Visible = False
            lblUnidadXCajaDesc.Visible = False

            lblUnidadXCajaDesc.Text = Nothing ' Texto del label
        Else
            lblUnidadXCaja.Visible = True
            lblUnidadXCajaDesc.Visible = True

            lblUnidadXCajaDesc.Text = _ctColaTarea.DatosSurtido.UnidadXCaja() ' Texto del label
        End If
        If _ctColaTarea.DatosSurtido.IDTipoContenedor = Nothing Then
            lblContenedor.Visible = False
            lblContenedorDesc.Visible = False

            lblContenedorDesc.Text = Nothing ' Texto del label
        Else
            lblContenedor.Visible = True
            lblContenedorDesc.Visible = True

            lblContenedorDesc.Text = _ctColaTarea.DatosSurtido.NombreTipoContenedor() ' Texto del label
        End If
        ' A zero quantity to take hides txtCantidadConf, and that visibility is what the pallet
        ' block further down uses to decide whether to show the pallet quantity labels.
        If _ctColaTarea.DatosSurtido.CantidadATomar = 0 Then ' cantidad
            lblCantidad.Visible = False
            lblCantidadDesc.Visible = False
            lblCantidadConf.Visible = False
            txtCantidadConf.Visible = False
            lblCantidadDesc.Text = Nothing ' Texto del label
            txtCantidadConf.Text = Nothing ' Texto del label
        Else
            lblCantidad.Text = "Cantidad: "
            lblCantidad.Visible = True
            lblCantidadDesc.Visible = True
            lblCantidadConf.Visible = True
            txtCantidadConf.Visible = True

            lblCantidadDesc.Text = _ctColaTarea.DatosSurtido.CantidadATomar() ' Texto del label
            ' Appends the unit after a space, so a quantity of 12 shows as "12" followed by a
            ' space and the UnidadCantidad text.
            lblCantidadDesc.Text = lblCantidadDesc.Text & " " & _ctColaTarea.DatosSurtido.UnidadCantidad ' Texto del label

            ' With "SI" or "Cantidad" the box is blanked so the operator has to type the quantity;
            ' any other value, including "Pallet", prefills it with the expected quantity so
            ' accepting needs no typing.
            If (sVerificaSurtido = "SI" Or sVerificaSurtido = "Cantidad") Then
                txtCantidadConf.Text = Nothing ' Texto del label
            Else
                txtCantidadConf.Text = _ctColaTarea.DatosSurtido.CantidadATomar() ' Texto del label
            End If

            ' Stored only when the quantity is nonzero; with a zero quantity the user's previously
            ' stored CantidadATomar is left untouched.
            _LeerVariables.Escribe(Me.User.Identity.Name, "CantidadATomar", _ctColaTarea.DatosSurtido.CantidadATomar.ToString)
        End If
        If _ctColaTarea.DatosSurtido.CantidadCajas = 0 Then ' cantidad
            lblCantidadCajas.Visible = False
            lblCantidadCajasDesc.Visible = False
            lblUnidades.Visible = False
            lblUnidadesDesc.Visible = False
        Else
            lblCantidadCajas.Visible = True
            lblCantidadCajasDesc.Visible = True
            lblUnidades.Visible = True
            lblUnidadesDesc.Visible = True

            ' Str reserves a leading space for the sign of non-negative numbers, so 3 boxes of 10
            ' units render as " 3 ( 10 unidades por caja)" and 30 pieces as " 30".
            lblCantidadCajasDesc.Text = Str(_ctColaTarea.DatosSurtido.CantidadCajas()) ' Texto del label
            lblCantidadCajasDesc.Text = lblCantidadCajasDesc.Text & " (" & Str(_ctColaTarea.DatosSurtido.UnidadesXCaja()) ' Texto del label
            lblCantidadCajasDesc.Text = lblCantidadCajasDesc.Text & " unidades por caja)"
            lblUnidadesDesc.Text = Str(_ctColaTarea.DatosSurtido.CantidadPiezas()) ' Texto del label
        End If

        ' Without a set, all pallet-related labels and the pallet confirmation box are hidden and
        ' cleared.
        If _ctColaTarea.DatosSurtido.IDConjunto = Nothing Then ' conjunto
            lblConjunto.Visible = False
            lblConjuntoDesc.Visible = False
            lblPalletConf.Visible = False
            txtPalletConf.Visible = False
            lblPosicion.Visible = False
            lblPosicionDesc.Visible = False
            lblCantidadPallet.Visible = False
            lblCantidadPalletDesc.Visible = False
            lblCantidadRequeridaDePallets.Visible = False
            lblCantidadRequeridaDePalletsDesc.Visible = False

            lblConjuntoDesc.Text = Nothing ' Texto del label
            txtPalletConf.Text = Nothing ' Texto del label
            lblPosicion = Nothing
            lblPosicionDesc = Nothing
            lblCantidadPallet = Nothing
            lblCantidadPalletDesc = Nothing
            lblCantidadRequeridaDePallets = Nothing
            lblCantidadRequeridaDePalletsDesc = Nothing

        Else
            lblConjunto.Visible = True
            lblConjuntoDesc.Visible = True
            lblPalletConf.Visible = True
            txtPalletConf.Visible = True
            lblPosicion.Visible = True
            lblPosicionDesc.Visible = True

            ' Depends on the quantity block having already run: the pallet quantity and
            ' required-pallets labels show only when there is no per-item quantity to confirm, so
            ' the two quantity displays never appear together.
            If txtCantidadConf.Visible = False Then
                lblCantidadPalletDesc.Visible = True
                lblCantidadPallet.Visible = True
                lblCantidadRequeridaDePallets.Visible = True
                lblCantidadRequeridaDePalletsDesc.Visible = True
            Else
                lblCantidadPalletDesc.Visible = False
                lblCantidadPallet.Visible = False
                lblCantidadRequeridaDePallets.Visible = False
                lblCantidadRequeridaDePalletsDesc.Visible = False
            End If

            lblConjuntoDesc.Text = _ctColaTarea.DatosSurtido.IDConjunto() ' Texto del label
            lblPosicionDesc.Text = _ctColaTarea.DatosSurtido.Posicion
            ' IIf evaluates both of its arguments, so CantidadPallet runs a set lookup even when
            ' CantidadATomar is nonzero; the label shows the set's stored quantity only when
            ' CantidadATomar is 0, e.g. 0 to take on a set holding 40 shows 40, while 12 to take
            ' shows 12.
            lblCantidadPallet.Text = IIf(_ctColaTarea.DatosSurtido.CantidadATomar = 0, CantidadPallet(_ctColaTarea.DatosSurtido.IDConjunto), _ctColaTarea.DatosSurtido.CantidadATomar)
            ' The required-per-location figure comes from the user's stored variables, not from
            ' DatosSurtido.
            lblCantidadRequeridaDePallets.Text = _LeerVariables.ObtieneValor(Me.User.Identity.Name, "CantidadRequeridaPorUbicacion")
            ' "SI" or "Pallet" blank the pallet box for the operator to scan or type; otherwise it
            ' is prefilled with the set id, so a "Cantidad" verification confirms only the
            ' quantity.
            If (sVerificaSurtido = "SI" Or sVerificaSurtido = "Pallet") Then
                txtPalletConf.Text = Nothing ' Texto del label
            Else
                txtPalletConf.Text = _ctColaTarea.DatosSurtido.IDConjunto() ' Texto del label
            End If
        End If
        If _ctColaTarea.DatosSurtido.IDDocumentoSalida <> Nothing Then
            lblDocumentoSalida.Visible = True
            lblIDDocumentoSalida.Visible = True
            lblIDDocumentoSalida.Text = _ctColaTarea.DatosSurtido.IDDocumentoSalida
        Else
            lblDocumentoSalida.Visible = False
            lblIDDocumentoSalida.Visible = False
        End If

        ' Only the exact value "SI" selects the weighing buttons and the requested/picked totals;
        ' any other value, including an empty one, gets the regular accept, cancel and
        ' change-location buttons.
        If _ctColaTarea.DatosSurtido.Pesar = "SI" Then
            cmdAceptaSurtido.Visible = False
            cmdCancelaSurtido.Visible = False
            cmdCambiaUbicacion.Visible = False

            cmdAceptaSurtidoConPeso.Visible = True
            cmdCancelaSurtidoConPeso.Visible = True
            cmdCierraSurtido.Visible = True

            lblCantidadRequerida.Visible = True
            lblCantidadRequeridaDesc.Visible = True
            lblCantidadSurtida.Visible = True
            lblCantidadSurtidaDesc.Visible = True

            lblCantidadRequeridaDesc.Text = _ctColaTarea.DatosSurtido.CantidadTotalRequerida
            lblCantidadSurtidaDesc.Text = _ctColaTarea.DatosSurtido.CantidadTotalSurtida

            ' ConPeso is written in both branches with the raw Pesar value, so the stored flag
            ' always matches the layout just chosen.
            _LeerVariables.Escribe(Me.User.Identity.Name, "ConPeso", _ctColaTarea.DatosSurtido.Pesar)
        Else
            cmdAceptaSurtido.Visible = True
            cmdCancelaSurtido.Visible = True
            cmdCambiaUbicacion.Visible = True

            cmdAceptaSurtidoConPeso.Visible = False
            cmdCancelaSurtidoConPeso.Visible = False
            cmdCierraSurtido.Visible = False

            lblCantidadRequerida.Visible = False
            lblCantidadRequeridaDesc.Visible = False
            lblCantidadSurtida.Visible = False
            lblCantidadSurtidaDesc.Visible = False

            lblCantidadRequeridaDesc.Text = Nothing
            lblCantidadSurtidaDesc.Text = Nothing

            _LeerVariables.Escribe(Me.User.Identity.Name, "ConPeso", _ctColaTarea.DatosSurtido.Pesar)
        End If

        ' The configuration is looked up by the user's stored warehouse and the session's company
        ' before CambiaUbicacionTarea is read.
        Dim _Configura As New ConfiguracionBodegaCompania_Class
        _Configura.IDBodega = _LeerVariables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _Configura.IDCompania = Me.Session("Cia")
        _Configura.SeleccionaProceso()

        ' Runs after the weighing branch, so this setting decides the final visibility of the
        ' change-location button in both modes, including weighing mode where that branch had
        ' hidden it.
        If _Configura.CambiaUbicacionTarea = "SI" Then
            cmdCambiaUbicacion.Visible = True
        Else
            cmdCambiaUbicacion.Visible = False
        End If

        _LeerVariables = Nothing
    End Sub

    ''' <summary>
    ''' Looks the set up by its key and returns its stored quantity; when the lookup reports Err the
    ''' function ends without a Return, so it yields the Integer default 0.
    ''' </summary>
    Private Function CantidadPallet(ByVal IDConjunto As String) As Integer
        Dim _Conjunto As New Conjunto_Class

        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If _Conjunto.Err = False Then
            Return _Conjunto.Cantidad
        End If
    End Function

    ''' <summary>
    ''' Box/package counterpart of _MuestraDatosSurtido: it shows this layout's three buttons and
    ''' hides all six regular ones, always hides the per-set box counts, box totals and weighing
    ''' totals, and offers no lot entry. Quantity text carries the conversion factor, and the pallet
    ''' box follows a different rule under verification. ConPeso and FactorConversionCantidad are
    ''' written on every call, CantidadATomar only when nonzero.
    ''' </summary>
    Private Sub _MuestraDatosSurtidoCjaPqte(ByVal sVerificaSurtido As String)
        ' busca los controles label para asignar descripcion
        Dim lblProducto As Label = PanelSeleccionProducto.Content.FindControl("lblProducto")
        Dim lblProductoID As Label = PanelSeleccionProducto.Content.FindControl("lblProductoID")
        Dim lblProductoDesc As Label = PanelSeleccionProducto.Content.FindControl("lblProductoDesc")
        Dim lblLote As Label = PanelSeleccionProducto.Content.FindControl("lblLote")
        Dim lblLoteDesc As Label = PanelSeleccionProducto.Content.FindControl("lblLoteDesc")
        Dim lblCalidad As Label = PanelSeleccionProducto.Content.FindControl("lblCalidad")
        Dim lblCalidadDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCalidadDesc")
        Dim lblCajaXConjunto As Label = PanelSeleccionProducto.Content.FindControl("lblCajaXConjunto")
        Dim lblCajaXConjuntoDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCajaXConjuntoDesc")
        Dim lblUnidadXCaja As Label = PanelSeleccionProducto.Content.FindControl("lblUnidadXCaja")
        Dim lblUnidadXCajaDesc As Label = PanelSeleccionProducto.Content.FindControl("lblUnidadXCajaDesc")
        Dim lblContenedor As Label = PanelSeleccionProducto.Content.FindControl("lblContenedor")
        Dim lblContenedorDesc As Label = PanelSeleccionProducto.Content.FindControl("lblContenedorDesc")
        Dim lblCantidadRequerida As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadRequerida")
        Dim lblCantidadRequeridaDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadRequeridaDesc")
        Dim lblCantidadSurtida As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadSurtida")
        Dim lblCantidadSurtidaDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadSurtidaDesc")
        Dim lblCantidad As Label = PanelSeleccionProducto.Content.FindControl("lblCantidad")
        Dim lblCantidadDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadDesc")
        Dim lblCantidadCajas As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadCajas")
        Dim lblCantidadCajasDesc As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadCajasDesc")
        Dim lblUnidades As Label = PanelSeleccionProducto.Content.FindControl("lblUnidades")
        Dim lblUnidadesDesc As Label = PanelSeleccionProducto.Content.FindControl("lblUnidadesDesc")
        Dim lblConjunto As Label = PanelSeleccionProducto.Content.FindControl("lblConjunto")
        Dim lblConjuntoDesc As Label = PanelSeleccionProducto.Content.FindControl("lblConjuntoDesc")
        Dim lblCantidadConf As Label = PanelSeleccionProducto.Content.FindControl("lblCantidadConf")
        Dim txtCantidadConf As TextBox = PanelSeleccionProducto.Content.FindControl("txtCantidadConf")
        Dim lblPalletConf As Label = PanelSeleccionProducto.Content.FindControl("lblPalletConf")
        Dim txtPalletConf As TextBox = PanelSeleccionProducto.Content.FindControl("txtPalletConf")
        Dim cmdAceptaSurtido As Command = PanelSeleccionProducto.Content.FindControl("cmdAceptaSurtido")
        Dim cmdCancelaSurtido As Command = PanelSeleccionProducto.Content.FindControl("cmdCancelaSurtido")
        Dim cmdCambiaUbicacion As Command = PanelSeleccionProducto.Content.FindControl("cmdCambiaUbicacion")
        Dim cmdAceptaSurtidoConPeso As Command = PanelSeleccionProducto.Content.FindControl("cmdAceptaSurtidoConPeso")
        Dim cmdCancelaSurtidoConPeso As Command = PanelSeleccionProducto.Content.FindControl("cmdCancelaSurtidoConPeso")
        Dim cmdCierraSurtido As Command = PanelSeleccionProducto.Content.FindControl("cmdCierraSurtido")
        Dim cmdAceptaSurtidoCjaPqt As Command = PanelSeleccionProducto.Content.FindControl("cmdAceptaSurtidoCjaPqt")
        Dim cmdCancelaSurtidoCjaPqt As Command = PanelSeleccionProducto.Content.FindControl("cmdCancelaSurtidoCjaPqt")
        Dim cmdCambiaUbicacion2 As Command = PanelSeleccionProducto.Content.FindControl("cmdCambiaUbicacion2")

        Dim _LeerVariables As New VariablesRF_Class

        ' habilitar items de layout  m3k5cajapallet
        cmdAceptaSurtidoCjaPqt.Visible = True
        cmdCancelaSurtidoCjaPqt.Visible = True
        ' cmdCambiaUbicacion2 is shown here but may be hidden again by the configuration check at
        ' the end, which has the final say.
        cmdCambiaUbicacion2.Visible = True


        If _ctColaTarea.DatosSurtido.IDProducto = Nothing Then ' producto
            lblProducto.Visible = False
            lblProductoID.Visible = False
            lblProductoDesc.Visible = False

            lblProductoID.Text = Nothing ' Texto del label
            lblProductoDesc.Text = Nothing ' Texto del label
        Else
            lblProducto.Visible = True ' label
            lblProductoID.Visible = True ' label
            lblProductoDesc.Visible = True ' label

            lblProductoID.Text = _ctColaTarea.DatosSurtido.IDProducto ' Texto del label
            lblProductoDesc.Text = _ctColaTarea.DatosSurtido.NombreProducto ' Texto del label
        End If

        ' Unlike the regular layout, a present lot never brings up the lot entry box; lblLoteConf
        ' and txtLote are not touched in this method.
        If _ctColaTarea.DatosSurtido.Lote = Nothing Then ' lote
            lblLote.Visible = False
            lblLoteDesc.Visible = False

            lblLoteDesc.Text = Nothing ' Texto del label
        Else
            lblLote.Visible = True
            lblLoteDesc.Visible = True

            lblLote.Text = _ctColaTarea.DatosSurtido.IDTipoLote 'Parametro de lote
            lblLoteDesc.Text = _ctColaTarea.DatosSurtido.Lote ' Texto del label
        End If

        If _ctColaTarea.DatosSurtido.IDEstadoCalidad = Nothing Then
            lblCalidad.Visible = False
            lblCalidadDesc.Visible = False

            lblCalidadDesc.Text = Nothing ' Texto del label
        Else
            lblCalidad.Visible = True
            lblCalidadDesc.Visible = True

            lblCalidadDesc.Text = _ctColaTarea.DatosSurtido.NombreEstadoCalidad() ' Texto del label
        End If

        ' In m3k5cajapallet remover estos atributos
        lblCajaXConjunto.Visible = False
        ' These rows are hidden unconditionally in this layout, whatever CajaXConjunto and
        ' UnidadXCaja hold.
        lblCajaXConjuntoDesc.Visible = False
        lblCajaXConjuntoDesc.Text = Nothing ' Texto del label

        lblUnidadXCaja.Visible = False
        lblUnidadXCajaDesc.Visible = False
        lblUnidadXCajaDesc.Text = Nothing ' Texto del label

        If _ctColaTarea.DatosSurtido.IDTipoContenedor = Nothing Then
            lblContenedor.Visible = False
            lblContenedorDesc.Visible = False

            lblContenedorDesc.Text = Nothing ' Texto del label
        Else
            lblContenedor.Visible = True
            lblContenedorDesc.Visible = True

            lblContenedorDesc.Text = _ctColaTarea.DatosSurtido.NombreTipoContenedor() ' Texto del label
        End If
        If _ctColaTarea.DatosSurtido.CantidadATomar = 0 Then ' cantidad
            lblCantidad.Visible = False
            lblCantidadDesc.Visible = False
            lblCantidadConf.Visible = False
            txtCantidadConf.Visible = False
            lblCantidadDesc.Text = Nothing ' Texto del label
            txtCantidadConf.Text = Nothing ' Texto del label
        Else
            lblCantidad.Text = "Cantidad: "
            lblCantidad.Visible = True
            lblCantidadDesc.Visible = True
            lblCantidadConf.Visible = True
            txtCantidadConf.Visible = True

            lblCantidadDesc.Text = _ctColaTarea.DatosSurtido.CantidadATomar() ' Texto del label
            ' Appends the unit and the conversion factor, so 4 to take with a factor of 12 shows
            ' as "4", a space, the UnidadCantidad text, then " de 12 unidades".
            lblCantidadDesc.Text = lblCantidadDesc.Text & " " & _ctColaTarea.DatosSurtido.UnidadCantidad & " de " & _ctColaTarea.DatosSurtido.FactorConversionCantidad.ToString & " unidades" ' Texto del label

            ' Same rule as the regular layout: "SI" or "Cantidad" leave the box empty for the
            ' operator to fill, anything else prefills the expected quantity.
            If (sVerificaSurtido = "SI" Or sVerificaSurtido = "Cantidad") Then
                txtCantidadConf.Text = Nothing ' Texto del label
            Else
                txtCantidadConf.Text = _ctColaTarea.DatosSurtido.CantidadATomar() ' Texto del label
            End If

            ' As in the regular layout, the stored CantidadATomar is overwritten only when the
            ' quantity is nonzero.
            _LeerVariables.Escribe(Me.User.Identity.Name, "CantidadATomar", _ctColaTarea.DatosSurtido.CantidadATomar.ToString)
        End If

        ' No pallet quantity or position labels are handled in this layout; only the set id and
        ' its confirmation box.
        If _ctColaTarea.DatosSurtido.IDConjunto = Nothing Then ' conjunto
            lblConjunto.Visible = False
            lblConjuntoDesc.Visible = False
            lblPalletConf.Visible = False
            txtPalletConf.Visible = False
            lblConjuntoDesc.Text = Nothing ' Texto del label
            txtPalletConf.Text = Nothing ' Texto del label
        Else
            lblConjunto.Visible = True
            lblConjuntoDesc.Visible = True
            lblPalletConf.Visible = True
            txtPalletConf.Visible = True
            lblConjuntoDesc.Text = _ctColaTarea.DatosSurtido.IDConjunto() ' Texto del label

            ' Under "SI" or "Pallet" the box is prefilled only when _ctColaTarea.sIDConjunto is
            ' non-empty and is otherwise left blank for the operator; without verification it is
            ' always prefilled with the set id.
            If (sVerificaSurtido = "SI" Or sVerificaSurtido = "Pallet") Then
                If _ctColaTarea.sIDConjunto <> Nothing Then
                    txtPalletConf.Text = _ctColaTarea.DatosSurtido.IDConjunto() ' Texto del label
                Else
                    txtPalletConf.Text = Nothing
                End If
            Else
                txtPalletConf.Text = _ctColaTarea.DatosSurtido.IDConjunto() ' Texto del label
            End If
        End If

        ' In m3k5cajapallet remover estos atributos
        lblCantidadCajas.Text = Nothing ' Texto del label
        ' Texts are cleared as well as hidden so no values from an earlier display of the regular
        ' layout linger in these labels.
        lblCantidadCajasDesc.Text = Nothing ' Texto del label
        lblUnidades.Text = Nothing ' Texto del label
        lblUnidadesDesc.Text = Nothing ' Texto del label
        lblCantidadCajas.Visible = False
        lblCantidadCajasDesc.Visible = False
        lblUnidades.Visible = False
        lblUnidadesDesc.Visible = False
        lblCantidadRequerida.Visible = False
        lblCantidadRequeridaDesc.Visible = False
        lblCantidadSurtida.Visible = False
        lblCantidadSurtidaDesc.Visible = False

        ' All six regular-layout buttons are hidden, so only this layout's accept, cancel and
        ' change-location buttons can be used.
        cmdAceptaSurtido.Visible = False
        cmdCancelaSurtido.Visible = False
        cmdCambiaUbicacion.Visible = False
        cmdAceptaSurtidoConPeso.Visible = False
        cmdCancelaSurtidoConPeso.Visible = False
        cmdCierraSurtido.Visible = False

        ' Both values are written on every call, even when Pesar is empty or the factor is zero,
        ' so the user's stored copies always reflect the current task.
        _LeerVariables.Escribe(Me.User.Identity.Name, "ConPeso", _ctColaTarea.DatosSurtido.Pesar)
        _LeerVariables.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", _ctColaTarea.DatosSurtido.FactorConversionCantidad)

        Dim _Configura As New ConfiguracionBodegaCompania_Class
        _Configura.IDBodega = _LeerVariables.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _Configura.IDCompania = Me.Session("Cia")
        _Configura.SeleccionaProceso()

        ' Same configuration check as the regular layout, but it governs cmdCambiaUbicacion2, this
        ' layout's change-location button.
        If _Configura.CambiaUbicacionTarea = "SI" Then
            cmdCambiaUbicacion2.Visible = True
        Else
            cmdCambiaUbicacion2.Visible = False
        End If

        _LeerVariables = Nothing
    End Sub

    ''' <summary>
    ''' Sets sVerificaSurtido through ByRef to the first column of the first row returned by the
    ''' verification query for the task in _DatosSurtir.IDTarea. With no rows it falls back to "SI",
    ''' which makes both display methods leave the quantity and pallet boxes blank.
    ''' </summary>
    Private Sub VerificaSurtido(ByRef sVerificaSurtido As String)
        Dim _Tabla As DataSet
        Dim _Tarea As New DesgloseDetalleTareaSurtido_Class
        _Tarea.IDTarea = _DatosSurtir.IDTarea
        _Tabla = _Tarea.Selecciona(DesgloseDetalleTareaSurtido_Class.TipoConsulta.VerificacionSurtido)
        If _Tabla.Tables(0).Rows.Count > 0 Then
            ' A database null turns into an empty string through ToString, and since the display
            ' methods match only "SI", "Cantidad" and "Pallet", an empty value prefills both
            ' boxes.
            sVerificaSurtido = _Tabla.Tables(0).Rows(0).Item(0).ToString
        Else
            sVerificaSurtido = "SI"
        End If
    End Sub

End Class
