' Closes a cyclic inventory count for one product at one warehouse location, using values passed
' in the query string. On first load the page checks permissions and copies the query string into
' hidden text boxes. RevisaTipoAccion then either closes the count at once (action types other
' than 3 and 4) or, for 3 and 4, runs a chain that shows the receiving form:
' UsuarioBodegaCompania, then ConfiguracionIngreso, then CriterioSurtido, then NivelImpresion,
' then refreshCampos. Each link in that chain hides cmdAceptar and stops if its lookup fails. The
' hidden text boxes are the only state kept between the load and the postback. Clicking cmdAceptar
' validates the dates, runs the detailed close and, on success, passes the resulting receiving
' document to Interfaz.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Public Class inv_CierreInventarioCiclicoDetRecepcionPartida
    Inherits System.Web.UI.Page

    Protected WithEvents txtProductoID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProductoDesc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblEstadoCalidad As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlEstadoCalidad As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTipoContenedor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlTipoContenedor As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDTipoContenedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblArmado As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddlArmado As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtIDArmado As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLoteFabricante As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtLoteFabricante As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLoteProveedor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtLoteProveedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFacturaOriginal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFacturaOriginal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNumeroPartidaOriginal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtNumeroPartidaOriginal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFechaCaducidad As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFechaCaducidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPesar As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblObservacion As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtObservacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlNivelImpresion As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtCantidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadDetalle As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtIDBodega through txtIDOrigen hold the query-string keys from the first load, and methods
    ''' read them back on postback instead of reading the query string again. CType to Long or
    ''' Integer throws if a box is empty or not numeric, so the page needs these parameters present
    ''' and numeric.
    ''' </summary>
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The txtSolicita* boxes receive flags from ConfiguracionIngreso_Class, and refreshCampos
    ''' reads them. Only "SI" or "OB" make a field appear (estado calidad, tipo contenedor and
    ''' armado accept "SI" only), and cmdAceptar_ServerClick skips date validation only when the
    ''' flag is exactly "NO".
    ''' </summary>
    Protected WithEvents txtSolicitaEstadoCalidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSolicitaTipoContenedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNivelImpresionEtiqueta As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSolicitaArmado As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSolicitaLoteFabricante As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSolicitaLoteProveedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSolicitaFacturaOriginal As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSolicitaFechaCaducidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPorcentajeReciboAdicional As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSolicitaObservacion As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtPesarProducto comes from the receiving configuration and txtPesar comes from
    ''' CriterioSurtido. ControlaCierreConteoCiclico compares the two to decide whether the close
    ''' runs.
    ''' </summary>
    Protected WithEvents txtPesarProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Holds the integer action type from the query string, matching the TipoAccion enum values.
    ''' RevisaTipoAccion reads it on load, and both close overloads pass it on.
    ''' </summary>
    Protected WithEvents txtTipoAccion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFechaFactura As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFechaFactura As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSolicitaFechaFactura As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled on load by UsuarioBodegaCompania and refreshed on every Aceptar click by
    ''' ConsultaEsSupervisor. Only the value "NO" triggers the current-month rule for invoice dates.
    ''' </summary>
    Protected WithEvents txtEsSupervisor As Global.System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' Action types read from txtTipoAccion. RevisaTipoAccion sends AjusteMas (3) and the literal
    ''' 4, which equals CreacionPallet, through the form path. Any other value closes the count
    ''' directly on load.
    ''' </summary>
    Private Enum TipoAccion
        NingunaAccion = 0
        AjusteMenos = 1
        AjusteCero = 2
        AjusteMas = 3
        CreacionPallet = 4
    End Enum

    Enum CondicionIngreso
        IngresoTotal = 1
    End Enum


#Region "Metodos"


    ''' <summary>
    ''' Runs only after a successful detailed close. It passes the receiving document id produced by
    ''' Inventario_Class to InterfazPredeterminada as a DocumentoIngresoExportacion exchange, with
    ''' Nothing as the third argument.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoIngreso As String)

        Dim myIClass As New Interfaz_Class

        myIClass.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, _IDDocumentoIngreso, Nothing)

    End Sub
    'Rutina que ejecuta la inventario ciclico que falte por contar de un producto
    Private Sub CierraInventarioCiclicoPorUbicacionProducto(ByVal bConfiguracionIngreso As Boolean)

        ' Detailed close used after the user confirms the form. It gathers every receiving
        ' attribute from the page, converts the optional ones, makes one Inventario_Class call,
        ' then reports the outcome and exports the new document.
        Dim [myClass] As New Inventario_Class


        Dim IDBodega As Long = CType(txtIDBodega.Text, Long)
        Dim IDCompania As Long = CType(txtIDCompania.Text, Long)
        Dim IDUsuario As String = User.Identity.Name
        Dim Rol As Integer = Session("Rol")
        Dim IDTipoIngreso As Integer = CType(txtIDTipoIngreso.Text, Integer)
        Dim IDOrigen As String = txtIDOrigen.Text.Trim


        Dim IDUbicacion As Long = CType(txtIDUbicacion.Text, Long)
        Dim IDProducto As String = txtProductoID.Text.Trim
        Dim IDTipoContenedor As Integer = CType(txtIDTipoContenedor.Text, Integer)


        Dim IDEstadoCalidad As String = txtIDEstadoCalidad.Text.Trim

        ' Optional numeric and date fields start at 0 or at the default Date (Nothing for a Date
        ' is its minimum value), and keep that value unless the matching text box is non-empty.
        Dim IDArmado As Integer = 0
        Dim LoteFabricante As String = txtLoteFabricante.Text.Trim
        Dim LoteProveedor As String = txtLoteProveedor.Text.Trim
        Dim FacturaOriginal As String = txtFacturaOriginal.Text.Trim

        Dim NumeroPartidaOriginal As Integer = 0
        Dim FechaFactura As Date = Nothing
        Dim FechaCaducidad As Date = Nothing

        Dim Cantidad As Double = CType(txtCantidad.Text, Double)
        Dim Observacion As String = txtObservacion.Text.Trim
        ' SelectedValue is a string that is converted implicitly to Integer, so the print-level
        ' combo must hold a numeric value. NivelImpresion fills it during the load chain.
        Dim IDNivelImpresionEtiqueta As Integer = ddlNivelImpresion.SelectedValue

        Dim TipoAccion As Integer = txtTipoAccion.Text

        ' These read the lot and expiry values from the query string, not from the text boxes. A
        ' missing lot parameter becomes "" before Replace, and '|' and '[' are mapped to '+' and
        ' '&' the same way Page_Load does for the visible lot fields.
        Dim LoteFabricante2 As String = If(Me.Page.Request.QueryString.Get("LoteFabricante"), "").Replace("|", "+").Replace("[", "&")
        Dim LoteProveedor2 As String = If(Me.Page.Request.QueryString.Get("LoteProveedor"), "").Replace("|", "+").Replace("[", "&")
        ' IIf evaluates both branches and returns Object. A value that IsDate rejects yields
        ' Nothing, which becomes the default Date; otherwise the query string is converted to Date
        ' with the current culture.
        Dim FechaCaducidad2 As Date = IIf(IsDate(Me.Page.Request.QueryString.Get("FechaCaducidad")) = False, Nothing, Me.Page.Request.QueryString.Get("FechaCaducidad"))

        ' Comparing a String with Nothing in VB treats Nothing as "", so this is an emptiness
        ' test. When refreshCampos marked armado as not requested, the box holds "-1" and that
        ' value is passed on.
        If txtIDArmado.Text <> Nothing Then
            IDArmado = txtIDArmado.Text
        End If

        If txtNumeroPartidaOriginal.Text <> Nothing Then
            NumeroPartidaOriginal = txtNumeroPartidaOriginal.Text
        End If

        ' Dates go through ConvierteFecha only when text is present. An empty box leaves the
        ' default Date, which is what reaches Inventario_Class.
        If txtFechaFactura.Text.Trim <> Nothing Then
            FechaFactura = ConvierteFecha(txtFechaFactura.Text.Trim)
        End If

        If txtFechaCaducidad.Text.Trim <> Nothing Then
            FechaCaducidad = ConvierteFecha(txtFechaCaducidad.Text.Trim)
        End If

        [myClass].CierraInventarioCiclicoPorUbicacionProducto(IDBodega, IDCompania, _
                                                            IDUsuario, Rol, IDTipoIngreso, _
                                                            IDOrigen, IDUbicacion, IDProducto, _
                                                            IDTipoContenedor, IDEstadoCalidad, _
                                                            IDArmado, LoteFabricante, LoteProveedor, _
                                                            FacturaOriginal, NumeroPartidaOriginal, _
                                                            FechaFactura, FechaCaducidad, _
                                                            Cantidad, Observacion, IDNivelImpresionEtiqueta, _
                                                            TipoAccion, LoteFabricante2, _
                                                            LoteProveedor2, FechaCaducidad2)

        ' Interfaz and the success message run only when Err is False. On failure, ErrorStr is
        ' shown and nothing is exported.
        If [myClass].Err = False Then
            Interfaz([myClass].IDDocumentoIngreso)
            Common_Class.DisplayMsg(Me, "Cierre de inventario ciclico", "Cierre de inventario ciclico del producto en la ubicacion completado con exito", True)
        Else
            Common_Class.DisplayError(Me, [myClass].ErrorStr)
        End If

        [myClass] = Nothing
    End Sub
    ''' <summary>
    ''' The close runs in every case except one: when the product must be weighed (txtPesarProducto
    ''' "SI") and the surtido criterion also says "SI". In that case the click does nothing. For
    ''' example, "SI"/"NO" closes, "NO"/"SI" closes, and "SI"/"SI" skips the close.
    ''' </summary>
    Private Sub ControlaCierreConteoCiclico()

        If txtPesarProducto.Text = "SI" Then
            If txtPesar.Text <> "SI" Then
                CierraInventarioCiclicoPorUbicacionProducto(True)
            End If
        Else
            CierraInventarioCiclicoPorUbicacionProducto(True)
        End If

    End Sub
    ''' <summary>
    ''' The three combo loaders share one pattern: an entity class fills the dropdown from the
    ''' database, and a failure only shows ErrorStr without stopping the caller.
    ''' </summary>
    Private Sub LlenaComboEstadoCalidad()
        Dim EntidadCB As New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)

        EntidadCB.CargaComboDB(ddlEstadoCalidad)
        If EntidadCB.Err Then
            Common_Class.DisplayError(Me, EntidadCB.ErrorStr)
        End If
        EntidadCB = Nothing
    End Sub
    Private Sub LlenaComboTipoContenedor()
        Dim EntidadCB As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)

        EntidadCB.CargaComboDB(ddlTipoContenedor)
        If EntidadCB.Err Then
            Common_Class.DisplayError(Me, EntidadCB.ErrorStr)
        End If
        EntidadCB = Nothing
    End Sub
    ''' <summary>
    ''' Armado options depend on company, product and origin, so this loader needs txtIDCompania,
    ''' txtProductoID and txtIDOrigen to be filled first. The company text goes through CDbl before
    ''' CInt, so "5.0" is accepted.
    ''' </summary>
    Private Sub LlenaComboArmado()
        Dim EntidadCB As New ArmadoOrigen_Class

        EntidadCB.IDCompania = CInt(CDbl(txtIDCompania.Text))
        EntidadCB.IDProducto = txtProductoID.Text.Trim
        EntidadCB.IDOrigen = txtIDOrigen.Text.Trim

        EntidadCB.CargaComboDB(ddlArmado)
        If EntidadCB.Err Then
            Common_Class.DisplayError(Me, EntidadCB.ErrorStr)
        End If
        EntidadCB = Nothing
    End Sub
    ''' <summary>
    ''' Shows or hides each optional input according to its txtSolicita* flag. Combos are filled and
    ''' preselected from the configured ids, and text boxes are resized with
    ''' Common_Class.CambioTamano rather than hidden; only their labels are hidden.
    ''' </summary>
    Private Sub refreshCampos()
        'Estado calidad
        If txtSolicitaEstadoCalidad.Text.Trim = "SI" Then
            LlenaComboEstadoCalidad()
            ' BuscaEnCombo returns the index of the configured id, so the defaults that
            ' ConfiguracionIngreso copied into the hidden ids appear selected.
            ddlEstadoCalidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlEstadoCalidad, txtIDEstadoCalidad.Text.Trim)
            lblEstadoCalidad.Visible = True
            ddlEstadoCalidad.Visible = True
        Else
            lblEstadoCalidad.Visible = False
            ddlEstadoCalidad.Visible = False
        End If

        'Tipo contenedor
        If txtSolicitaTipoContenedor.Text.Trim = "SI" Then
            LlenaComboTipoContenedor()
            ddlTipoContenedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoContenedor, CType(txtIDTipoContenedor.Text, Integer))
            lblTipoContenedor.Visible = True
            ddlTipoContenedor.Visible = True
        Else
            lblTipoContenedor.Visible = False
            ddlTipoContenedor.Visible = False
        End If

        'Armado
        If txtSolicitaArmado.Text.Trim = "SI" Then
            ' When armado is requested, the hidden id is cleared, so the detailed close sends
            ' IDArmado 0 unless the box has a value on postback. When armado is not requested, the
            ' box is set to -1, and that value is passed on.
            txtIDArmado.Text = Nothing
            LlenaComboArmado()
            lblArmado.Visible = True
            ddlArmado.Visible = True
            Common_Class.CambioTamano(ddlArmado, 22, 250)
        Else
            txtIDArmado.Text = -1
            lblArmado.Visible = False
            ddlArmado.Visible = False
            Common_Class.CambioTamano(ddlArmado, 1, 1)
        End If

        'LoteFabricante
        If txtSolicitaLoteFabricante.Text.Trim = "SI" Or txtSolicitaLoteFabricante.Text.Trim = "OB" Then
            lblLoteFabricante.Visible = True
            Common_Class.CambioTamano(txtLoteFabricante, 22, 200)
        Else
            lblLoteFabricante.Visible = False
            Common_Class.CambioTamano(txtLoteFabricante, 1, 1)
        End If

        'LoteProveedor
        If txtSolicitaLoteProveedor.Text.Trim = "SI" Or txtSolicitaLoteProveedor.Text.Trim = "OB" Then
            lblLoteProveedor.Visible = True
            Common_Class.CambioTamano(txtLoteProveedor, 22, 200)
        Else
            lblLoteProveedor.Visible = False
            Common_Class.CambioTamano(txtLoteProveedor, 1, 1)
        End If

        'FacturaOriginal
        If txtSolicitaFacturaOriginal.Text = "SI" Or txtSolicitaFacturaOriginal.Text = "OB" Then
            lblFacturaOriginal.Visible = True
            Common_Class.CambioTamano(txtFacturaOriginal, 22, 200)
            lblNumeroPartidaOriginal.Visible = True
            Common_Class.CambioTamano(txtNumeroPartidaOriginal, 22, 100)
        Else
            lblFacturaOriginal.Visible = False
            Common_Class.CambioTamano(txtFacturaOriginal, 1, 1)
            lblNumeroPartidaOriginal.Visible = False
            Common_Class.CambioTamano(txtNumeroPartidaOriginal, 1, 1)
        End If

        'FechaFactura
        If txtSolicitaFechaFactura.Text = "SI" Or txtSolicitaFechaFactura.Text = "OB" Then
            lblFechaFactura.Visible = True
            Common_Class.CambioTamano(txtFechaFactura, 22, 70)
        Else
            lblFechaFactura.Visible = False
            Common_Class.CambioTamano(txtFechaFactura, 1, 1)
        End If

        'FechaCaducidad
        If txtSolicitaFechaCaducidad.Text = "SI" Or txtSolicitaFechaCaducidad.Text = "OB" Then
            lblFechaCaducidad.Visible = True
            Common_Class.CambioTamano(txtFechaCaducidad, 22, 70)
        Else
            lblFechaCaducidad.Visible = False
            Common_Class.CambioTamano(txtFechaCaducidad, 1, 1)
        End If

        'Observacion
        If txtSolicitaObservacion.Text = "SI" Or txtSolicitaObservacion.Text = "OB" Then
            lblObservacion.Visible = True
            Common_Class.CambioTamano(txtObservacion, 34, 450)
        Else
            lblObservacion.Visible = False
            Common_Class.CambioTamano(txtObservacion, 1, 1)
        End If

        'Cantidad
        txtCantidadDetalle.Text = txtCantidad.Text

    End Sub
    'Rutina que carga el combo de nivel de impresion
    Private Sub NivelImpresion()


        ' Runs last in the load chain. It reveals cmdAceptar only if the print-level combo loads,
        ' then calls refreshCampos, then selects the configured print level. Any error leaves the
        ' button hidden, so the form cannot be submitted.
        Dim EntidadCB As New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)

        EntidadCB.CargaComboDB(ddlNivelImpresion)
        If EntidadCB.Err Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, EntidadCB.ErrorStr)
        Else
            cmdAceptar.Visible = True
            Me.refreshCampos()
            ddlNivelImpresion.SelectedIndex = Common_Class.BuscaEnCombo(ddlNivelImpresion, CType(txtIDNivelImpresionEtiqueta.Text, Integer))
        End If
        EntidadCB = Nothing
    End Sub
    'Rutina que toma si el producto debe ser pesado al crear la recepcion
    Private Sub CriterioSurtido()

        ' Stores the surtido weighing flag in txtPesar for ControlaCierreConteoCiclico, then
        ' continues the chain with NivelImpresion. An error hides cmdAceptar and ends the chain.
        Dim myCriterioSurtido As New CriterioSurtido_Class

        myCriterioSurtido.IDCompania = txtIDCompania.Text
        myCriterioSurtido.IDProducto = txtProductoID.Text.Trim
        myCriterioSurtido.SeleccionaProceso()
        If myCriterioSurtido.Err Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, myCriterioSurtido.ErrorStr)
        Else
            txtPesar.Text = myCriterioSurtido.Pesar
            NivelImpresion()
        End If
        myCriterioSurtido = Nothing

    End Sub
    'Rutina que toma la configuracion de ingreso para el ingreso
    Private Sub ConfiguracionIngreso()

        ' Loads the receiving configuration for warehouse, company, receiving type and product. It
        ' copies the default ids and every Solicita flag into hidden boxes so they survive the
        ' postback, then continues with CriterioSurtido.
        Dim ConfigIngreso As New ConfiguracionIngreso_Class

        ConfigIngreso.IDBodega = CType(txtIDBodega.Text, Long)
        ConfigIngreso.IDCompania = txtIDCompania.Text
        ConfigIngreso.IDTipoIngreso = txtIDTipoIngreso.Text
        ConfigIngreso.IDProducto = txtProductoID.Text.Trim
        ConfigIngreso.SeleccionaProceso()
        If ConfigIngreso.Err Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, ConfigIngreso.ErrorStr)
        Else

            txtIDEstadoCalidad.Text = ConfigIngreso.IDEstadoCalidad
            txtIDTipoContenedor.Text = ConfigIngreso.IDTipoContenedor
            txtIDNivelImpresionEtiqueta.Text = ConfigIngreso.IDNivelImpresion
            txtPorcentajeReciboAdicional.Text = ConfigIngreso.PorcentajeReciboAdicional
            txtSolicitaEstadoCalidad.Text = ConfigIngreso.SolicitaEstadoCalidad
            txtSolicitaTipoContenedor.Text = ConfigIngreso.SolicitaTipoContenedor
            txtSolicitaArmado.Text = ConfigIngreso.SolicitaArmado
            txtSolicitaLoteFabricante.Text = ConfigIngreso.SolicitaLoteFabricante
            txtSolicitaLoteProveedor.Text = ConfigIngreso.SolicitaLoteProveedor
            txtSolicitaFacturaOriginal.Text = ConfigIngreso.SolicitaFacturaOriginal
            txtSolicitaFechaFactura.Text = ConfigIngreso.SolicitaFechaFactura
            txtSolicitaFechaCaducidad.Text = ConfigIngreso.SolicitaFechaCaducidad
            txtSolicitaObservacion.Text = ConfigIngreso.SolicitaObservacion
            txtPesarProducto.Text = ConfigIngreso.PesarProducto

            Me.CriterioSurtido()
        End If

        ConfigIngreso = Nothing

    End Sub
    ''' <summary>
    ''' Direct close used on load for action types other than 3 and 4. It sends only location,
    ''' product, action and lot/expiry data, does not call Interfaz, and passes True as the third
    ''' argument to DisplayError.
    ''' </summary>
    Private Sub CierraInventarioCiclicoPorUbicacionProducto()

        Dim [myClass] As New Inventario_Class

        Dim IDBodega As Long = CType(txtIDBodega.Text, Long)
        Dim IDCompania As Long = CType(txtIDCompania.Text, Long)
        Dim IDUsuario As String = User.Identity.Name
        Dim Rol As Integer = Session("Rol")
        Dim IDTipoIngreso As Integer = CType(txtIDTipoIngreso.Text, Integer)
        Dim IDOrigen As String = txtIDOrigen.Text.Trim


        Dim IDUbicacion As Long = CType(txtIDUbicacion.Text, Long)
        Dim IDProducto As String = txtProductoID.Text.Trim()
        Dim TipoAccion As Integer = CType(txtTipoAccion.Text, Integer)


        ' Here the lots are taken untrimmed. Page_Load filled these boxes from the query string on
        ' the same request, so they hold the decoded query values.
        Dim LoteFabricante As String = txtLoteFabricante.Text
        Dim LoteProveedor As String = txtLoteProveedor.Text
        ' An empty expiry text becomes Nothing. The test below then picks between passing Nothing
        ' and passing the raw text, so Inventario_Class never receives an empty string for the
        ' date.
        Dim FechaCaducidad As String = IIf(txtFechaCaducidad.Text = "", Nothing, txtFechaCaducidad.Text)
        ' Unlike the detailed overload, a missing or empty query lot becomes Nothing rather than
        ' "". Non-empty values get the same '|' to '+' and '[' to '&' mapping.
        Dim LoteFabricante2 As String = If(Me.Page.Request.QueryString.Get("LoteFabricante") = "" Or Me.Page.Request.QueryString.Get("LoteFabricante") = Nothing, Nothing, Me.Page.Request.QueryString.Get("LoteFabricante").Replace("|", "+").Replace("[", "&"))
        Dim LoteProveedor2 As String = If(Me.Page.Request.QueryString.Get("LoteProveedor") = "" Or Me.Page.Request.QueryString.Get("LoteProveedor") = Nothing, Nothing, Me.Page.Request.QueryString.Get("LoteProveedor").Replace("|", "+").Replace("[", "&"))
        Dim FechaCaducidad2 As Date = IIf(IsDate(Me.Page.Request.QueryString.Get("FechaCaducidad")) = False, Nothing, Me.Page.Request.QueryString.Get("FechaCaducidad"))


        If FechaCaducidad = Nothing Then
            [myClass].CierraInventarioCiclicoPorUbicacionProducto(IDBodega, IDCompania, _
                                                            IDUsuario, Rol, IDTipoIngreso, _
                                                            IDOrigen, IDUbicacion, IDProducto, _
                                                            TipoAccion, LoteFabricante, _
                                                            LoteProveedor, Nothing, LoteFabricante2, _
                                                            LoteProveedor2, FechaCaducidad2)

        Else
            [myClass].CierraInventarioCiclicoPorUbicacionProducto(IDBodega, IDCompania, _
                                                            IDUsuario, Rol, IDTipoIngreso, _
                                                            IDOrigen, IDUbicacion, IDProducto, _
                                                            TipoAccion, LoteFabricante, _
                                                            LoteProveedor, FechaCaducidad, LoteFabricante2, _
                                                            LoteProveedor2, FechaCaducidad2)

        End If
        If [myClass].Err = False Then
            Common_Class.DisplayMsg(Me, "Cierre de inventario ciclico", "Cierre de inventario ciclico del producto en la ubicacion completado con exito", True)
        Else
            Common_Class.DisplayError(Me, [myClass].ErrorStr, True)
        End If

        [myClass] = Nothing
    End Sub
    ''' <summary>
    ''' First link of the load chain for action types 3 and 4. It stores the supervisor flag for the
    ''' user in this warehouse and company, then continues with ConfiguracionIngreso. A lookup error
    ''' hides cmdAceptar and stops the chain.
    ''' </summary>
    Private Sub UsuarioBodegaCompania()

        Dim UsrBodCia As New UsuarioBodegaCompania_Class

        UsrBodCia.IDUsuario = User.Identity.Name.Trim
        UsrBodCia.IDBodega = CType(txtIDBodega.Text, Long)
        UsrBodCia.IDCompania = CType(txtIDCompania.Text, Long)
        UsrBodCia.SeleccionaProceso()
        If UsrBodCia.Err Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, UsrBodCia.ErrorStr)
        Else
            txtEsSupervisor.Text = UsrBodCia.EsSupervisor
            ConfiguracionIngreso()
        End If


        UsrBodCia = Nothing

    End Sub
    ''' <summary>
    ''' Same lookup as UsuarioBodegaCompania, but without continuing the chain. A lookup error
    ''' returns "NO", so a failed check is treated as not a supervisor, and the invoice month rule
    ''' then applies.
    ''' </summary>
    Private Function ConsultaEsSupervisor() As String

        Dim UsrBodCia As New UsuarioBodegaCompania_Class

        UsrBodCia.IDUsuario = User.Identity.Name.Trim
        UsrBodCia.IDBodega = CType(txtIDBodega.Text, Long)
        UsrBodCia.IDCompania = CType(txtIDCompania.Text, Long)
        UsrBodCia.SeleccionaProceso()
        If UsrBodCia.Err Then
            ConsultaEsSupervisor = "NO"
        Else
            ConsultaEsSupervisor = UsrBodCia.EsSupervisor
        End If

        UsrBodCia = Nothing

    End Function
    ''' <summary>
    ''' Queries the system-versus-count differences for the location with inventory state 10. It
    ''' returns True if any row has Diferencia &gt; 0 (for example, rows of -2, 0 and 5 give True;
    ''' rows of -2 and 0 give False), and also returns True when the query fails, so an error blocks
    ''' the positive adjustment.
    ''' </summary>
    Private Function ExistenAjustesACeroOAMenos() As Boolean
        Dim UbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class
        Dim ds As DataSet
        Dim i As Integer = 0

        ExistenAjustesACeroOAMenos = False
        UbicacionProductoInventarioSis.IDBodega = CType(txtIDBodega.Text.Trim, Long)
        UbicacionProductoInventarioSis.IDUbicacion = CType(txtIDUbicacion.Text.Trim, Long)
        UbicacionProductoInventarioSis.IDEstadoInventario = 10


        ds = UbicacionProductoInventarioSis.Selecciona(UbicacionProductoInventarioSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclico, Nothing)

        If UbicacionProductoInventarioSis.Err Then
            Common_Class.DisplayError(Me, UbicacionProductoInventarioSis.ErrorStr, True)
            ExistenAjustesACeroOAMenos = True
        Else
            ' The loop does not stop at the first match; the result only goes from False to True.
            If ds.Tables(0).Rows.Count > 0 Then
                For i = 0 To ds.Tables(0).Rows.Count - 1 Step 1
                    If ds.Tables(0).Rows(i)("Diferencia") > 0 Then
                        ExistenAjustesACeroOAMenos = True
                    End If
                Next
            End If
        End If

        UbicacionProductoInventarioSis = Nothing

    End Function
    ''' <summary>
    ''' Gate run on first load. Action types 3 and 4 may proceed to the receiving form only when
    ''' ExistenAjustesACeroOAMenos is False; otherwise an error is shown. Every other value closes
    ''' the count immediately without showing the form.
    ''' </summary>
    Private Sub RevisaTipoAccion()

        If CType(txtTipoAccion.Text, Integer) = TipoAccion.AjusteMas Or CType(txtTipoAccion.Text, Integer) = 4 Then

            If ExistenAjustesACeroOAMenos() = False Then
                UsuarioBodegaCompania()
            Else
                Common_Class.DisplayError(Me, "Debe realizar primero los ajustes a menos o cero.", True)
            End If

        Else
            CierraInventarioCiclicoPorUbicacionProducto()
        End If


    End Sub
    ''' <summary>
    ''' On postback the security cookie is removed before validation. When Valida returns False,
    ''' Response.Redirect ends the response, so Page_Load goes no further.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim [myClass] As New Seguridad_Class

        If Page.IsPostBack Then
            [myClass].EliminaCookie(Page)
        End If


        'Validar permisos
        If [myClass].Valida(User.Identity.Name, Session("Rol"), 1, 2, 9) = False Then
            '--> sin derechos
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        [myClass] = Nothing
    End Sub

#End Region

#Region "Eventos"

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' All setup happens only on the first request. Postbacks rely on the hidden text boxes and
        ' view state to keep these values.
        If Me.Page.IsPostBack = False Then

            txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
            txtIDCompania.Text = Me.Page.Request.QueryString.Get("IDCompania")
            txtIDUbicacion.Text = Me.Page.Request.QueryString.Get("IDUbicacion")
            txtIDTipoIngreso.Text = Me.Page.Request.QueryString.Get("IDTipoIngreso")
            txtIDOrigen.Text = Me.Page.Request.QueryString.Get("IDOrigen")
            txtProductoID.Text = Me.Page.Request.QueryString.Get("IDProducto")
            txtCantidad.Text = Me.Page.Request.QueryString.Get("Cantidad")

            ' Replace is called directly on the query value, so LoteFabricante and LoteProveedor
            ' must appear in the query string, even if empty. A lot or expiry that is supplied is
            ' locked as read-only and restyled so the user cannot change it.
            txtLoteFabricante.Text = Me.Page.Request.QueryString.Get("LoteFabricante").Replace("|", "+").Replace("[", "&")
            If txtLoteFabricante.Text <> Nothing Then
                txtLoteFabricante.ReadOnly = True
                txtLoteFabricante.BorderStyle = BorderStyle.Groove
                txtLoteFabricante.BackColor = Drawing.Color.Transparent
            End If

            txtLoteProveedor.Text = Me.Page.Request.QueryString.Get("LoteProveedor").Replace("|", "+").Replace("[", "&")
            If txtLoteProveedor.Text <> Nothing Then
                txtLoteProveedor.ReadOnly = True
                txtLoteProveedor.BorderStyle = BorderStyle.Groove
                txtLoteProveedor.BackColor = Drawing.Color.Transparent
            End If

            txtFechaCaducidad.Text = Me.Page.Request.QueryString.Get("FechaCaducidad")
            If txtFechaCaducidad.Text <> Nothing Then
                txtFechaCaducidad.ReadOnly = True
                txtFechaCaducidad.BorderStyle = BorderStyle.Groove
                txtFechaCaducidad.BackColor = Drawing.Color.Transparent
            End If

            txtTipoAccion.Text = Me.Page.Request.QueryString.Get("TipoAccion")

            txtProductoDesc.Text = Producto_Class.readIndex(txtIDCompania.Text, txtProductoID.Text.Trim)

            ' Called after every hidden box is filled, because both close paths and the
            ' configuration chain read them. For action types other than 3 and 4, the count is
            ' closed during this load.
            RevisaTipoAccion()

            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)

        End If


    End Sub

    ''' <summary>
    ''' Validates the invoice and expiry dates, then closes the count only if both pass. The
    ''' supervisor flag is re-queried on each click rather than trusted from the hidden box.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Dim bValidaFechas As Boolean = False
        Dim bValidaFechaFactura As Boolean = False

        Dim today As Date = System.DateTime.Today
        Dim actualMes As Integer = DatePart(DateInterval.Month, today)
        Dim cargaMes As Integer
        Dim esSupervisor As String = ConsultaEsSupervisor()

        txtEsSupervisor.Text = esSupervisor

        ' Only the flag "NO" skips validation. An empty date passes even when the field is marked
        ' "OB", and a non-empty date must satisfy ValidaFecha.
        If txtSolicitaFechaFactura.Text = "NO" Then
            'si no esta solicitado que se valide el campo, setea la variable de validacion como true, para que siga
            bValidaFechaFactura = True
        Else
            ''si es una fecha permitida
            If txtFechaFactura.Text.Trim = Nothing Then
                bValidaFechaFactura = True
            Else
                bValidaFechaFactura = ValidaFecha(txtFechaFactura.Text.Trim)
                If bValidaFechaFactura Then
                    ' Non-supervisors may only use invoice dates in the current month of the
                    ' current year. Month and year are compared separately, so the same month in a
                    ' previous year is rejected.
                    If esSupervisor = "NO" Then 'si no es supervisor
                        cargaMes = DatePart(DateInterval.Month, CDate(txtFechaFactura.Text.Trim))

                        If actualMes = cargaMes And DatePart(DateInterval.Year, today) = DatePart(DateInterval.Year, CDate(txtFechaFactura.Text.Trim)) Then
                            bValidaFechaFactura = True
                        Else
                            bValidaFechaFactura = False
                            Common_Class.DisplayError(Me, "La fecha de la factura solo es permitida en el mes corriente. Llame a un supervisor")

                        End If
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de factura es incorrecto")
                End If
            End If
        End If

        ' Expiry dates follow the same rule as the invoice date, but format is the only check,
        ' with no month restriction for any user.
        If txtSolicitaFechaCaducidad.Text = "NO" Then
            bValidaFechas = True
        Else
            'si es una fecha permitida
            If txtFechaCaducidad.Text.Trim = Nothing Then
                bValidaFechas = True
            Else
                bValidaFechas = ValidaFecha(txtFechaCaducidad.Text.Trim)
                If bValidaFechas Then
                    bValidaFechas = True
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecto")
                End If
            End If
        End If

        ' Both flags start False and are set on every branch above, so any single failure stops
        ' the close.
        If bValidaFechaFactura And bValidaFechas Then
            ControlaCierreConteoCiclico()
        End If

    End Sub
#End Region

End Class
