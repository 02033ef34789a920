''' <summary>
''' Records the receipt of one line of an ingreso document. On first load, a chain of lookups fills
''' hidden boxes that later postbacks read instead of querying again: the document, the user's
''' warehouse link, the receiving configuration, the dock location, the line and its packing. The
''' accept button runs the date and packing checks in creaEtiqueta. ValidaCantidad and
''' ControlaIngreso then choose one of three routes: a direct receipt, a receipt split over the
''' line's distribution destinations, or a hand-off to another page through values stored with
''' VariablesPC_Class. The automation flags and the weighing settings pick the Ingreso_Class method,
''' and the SolicitaArmado mapping is repeated in three methods that must stay alike.
''' </summary>
Public Class ent_RecepcionPartida
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs on the page's Init event, before Page_Load. InitializeComponent has an empty body, so
    ''' this call changes nothing on the page.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Holds the TipoTransaccion value of the last Ingreso_Class call made by the distribution
    ''' branch, that is TipoIngresoDI and its three helpers. EtiquetaDetalle passes it to label
    ''' generation. The direct-receipt helpers never set it. A new page object serves each request,
    ''' so it starts at 0 on every postback.
    ''' </summary>
    Private IDTipoTransaccion As Integer
    ''' <summary>
    ''' Matched against txtIDCondicionIngreso in refreshCampos. Only IngresoTotal is acted on, by
    ''' making the quantity box read-only.
    ''' </summary>
    Private Enum CondicionIngreso
        ''' <summary>La cantidad ingresada sera la cantidad total indicada en la distribucion del ingreso</summary>
        IngresoTotal = 1
    End Enum
    ''' <summary>
    ''' Compared with the selected value of ddlNivelImpresion after a distributed receipt. The
    ''' Ninguna value skips EtiquetaDetalle.
    ''' </summary>
    Private Enum NivelImpresionEtiqueta
        ''' <summary>No generar etiquetas para la partida a recibir</summary>
        Ninguna = 1
    End Enum
    ''' <summary>
    ''' Each value records how far an Ingreso_Class call carried the receipt. Mensaje turns it into
    ''' the success text, and the DI helpers also store it in IDTipoTransaccion.
    ''' </summary>
    Private Enum TipoTransaccion
        ''' <summary>
        ''' Set whenever only CreaIngresoDetalle ran, including the case where the product is
        ''' weighed next on the weighing page.
        ''' </summary>
        CreaConjunto = 1
        ''' <summary>
        ''' Set after CreaIngresoDetalleConVerifica, when verification is automatic but placement is
        ''' not.
        ''' </summary>
        VerificaConjunto = 2
        ''' <summary>El sistema asignara ubicacion automaticamente</summary>
        AsignaUbicacion = 3
        ''' <summary>el sistema solo ingresara el conjunto y le confirmara la ubicacion automaticamente</summary>
        ConfirmaUbicacion = 4
    End Enum
    ''' <summary>
    ''' Removes per-user values this page stored through VariablesPC_Class on an earlier pass. Each
    ''' key is the page's absolute path, read from the current request, plus a dot and the field
    ''' name. These keys match the ones written by RecibePalletsConPeso and
    ''' RecibePartidaDICantidadDiferente only while the page is served from the same path.
    ''' </summary>
    Private Sub EliminaVariablesPC()
        Dim clsVariablesPC As New VariablesPC_Class
        Dim _IDUsuario As String = User.Identity.Name()

        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDDetalleIngreso")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDCompania")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDUsuario")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDTipoContenedor")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCalidad")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDArmado")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".LoteFabricante")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".LoteProveedor")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FacturaOriginal")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".NumeroPartidaOriginal")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FechaFactura")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FechaCaducidad")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Observacion")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Cantidad")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDRol")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDNivelImpresionEtiqueta")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".PesarProducto")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Pesar")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".VerificacionAutomatica")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".UbicacionAutomatica")
        clsVariablesPC.Elimina(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".ConfirmacionAutomatica")
    End Sub

    ''' <summary>
    ''' Used when IngresoConPesos is anything other than NO. Nothing is received here. It reads
    ''' every form field, clears older stored values, writes the current ones through
    ''' VariablesPC_Class and redirects to the pallet receiving page. Any reader of these values
    ''' must build the same keys: this page's absolute path, a dot and the field name, for example
    ''' the path followed by ".Cantidad".
    ''' </summary>
    Private Sub RecibePalletsConPeso()
        Dim clsVariablesPC As New VariablesPC_Class
        Dim _IDDocumentoIngreso As String = txtDocto.Text.Trim
        ' These are implicit conversions from hidden boxes. Converting empty or non-numeric text
        ' to Integer, Long or Double throws InvalidCastException, so txtIDTipoIngreso,
        ' txtIDDetalleIngreso, txtIDTipoContenedor, txtIDUbicacion and txtCantidad must hold
        ' numbers before anything is stored.
        Dim _IDTipoIngreso As Integer = txtIDTipoIngreso.Text
        Dim _IDDetalleIngreso As Integer = txtIDDetalleIngreso.Text
        ' The warehouse is the one chosen in ddlBodega, which can differ from the document's
        ' warehouse kept in txtIDBodega.
        Dim _IDBodega As Long = ddlBodega.SelectedValue
        ' Company and role come from the session, not from the document header loaded into
        ' txtIDCompania.
        Dim _IDCompania As Long = Session("Cia")
        Dim _IDUsuario As String = User.Identity.Name()
        Dim _IDProducto As String = txtProductoID.Text.Trim
        Dim _IDTipoContenedor As Integer = txtIDTipoContenedor.Text
        Dim _IDEstadoCalidad As String = txtIDEstadoCalidad.Text.Trim.ToUpper
        Dim _IDArmado As Integer
        Dim _IDUbicacion As Long = txtIDUbicacion.Text
        Dim _LoteFabricante As String = txtLoteFabricante.Text.Trim
        Dim _LoteProveedor As String = txtLoteProveedor.Text.Trim
        Dim _FacturaOriginal As String = txtFacturaOriginal.Text
        Dim _NumeroPartidaOriginal As Integer = SSi(txtNumeroPartidaOriginal.Text, Nothing, txtNumeroPartidaOriginal.Text)
        Dim _FechaFactura As Date = Nothing
        Dim _FechaCaducidad As Date = Nothing
        Dim _Nota1 As String = General_Module.BuscaEliminaCadena("'", txtNota1.Text.Trim())
        Dim _Nota2 As String = General_Module.BuscaEliminaCadena("'", txtNota2.Text.Trim())
        Dim _Observacion As String = General_Module.BuscaEliminaCadena("'", txtObservacion.Text.Trim())
        Dim _Cantidad As Double = txtCantidad.Text
        Dim _IDRol As Integer = Session("Rol")
        Dim _IDNivelImpresionEtiqueta As Integer = ddlNivelImpresion.SelectedValue
        Dim _PesarProducto As String = txtPesarProducto.Text.Trim
        Dim _Pesar As String = txtPesar.Text.Trim
        Dim _VerificacionAutomatica As String = txtVerificacionAutomatica.Text.Trim
        Dim _UbicacionAutomatica As String = txtUbicacionAutomatica.Text.Trim
        Dim _ConfirmacionAutomatica As String = txtConfirmacionAutomatica.Text.Trim

        ' Cleared before writing, so a key this pass does not write cannot keep a value from an
        ' earlier pass. RevisaPartida does the same before choosing its branch.
        Call EliminaVariablesPC()

        ' VB treats Nothing as an empty string when it is compared with a String. This test is
        ' therefore true only for non-blank text; otherwise the date keeps Date's default value.
        If txtFechaFactura.Text.Trim <> Nothing Then
            _FechaFactura = General_Module.ConvierteFecha(txtFechaFactura.Text.Trim)
        End If
        If txtFechaCaducidad.Text.Trim <> Nothing Then
            _FechaCaducidad = General_Module.ConvierteFecha(txtFechaCaducidad.Text.Trim)
        End If
        ' Mid is 1-based, so this keeps the first 200 characters. A 250-character entry loses its
        ' last 50, and shorter text passes whole.
        If txtObservacion.Text.Trim <> Nothing Then
            _Observacion = Mid(txtObservacion.Text.Trim, 1, 200)
        End If
        ' Each value goes to Escribe with the user's name and a key made from this page's path
        ' plus the field name. Dates and numbers are passed as they are.
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso", _IDDocumentoIngreso)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDTipoIngreso", _IDTipoIngreso)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDDetalleIngreso", _IDDetalleIngreso)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", _IDBodega)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", _IDCompania)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDUsuario", _IDUsuario)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDProducto", _IDProducto)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDTipoContenedor", _IDTipoContenedor)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCalidad", _IDEstadoCalidad)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDArmado", _IDArmado)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", _IDUbicacion)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".LoteFabricante", _LoteFabricante)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".LoteProveedor", _LoteProveedor)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FacturaOriginal", _FacturaOriginal)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".NumeroPartidaOriginal", _NumeroPartidaOriginal)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FechaFactura", _FechaFactura)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FechaCaducidad", _FechaCaducidad)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Observacion", _Observacion)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Nota1", _Nota1)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Nota2", _Nota2)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Cantidad", _Cantidad)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDRol", _IDRol)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDNivelImpresionEtiqueta", _IDNivelImpresionEtiqueta)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".PesarProducto", _PesarProducto)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Pesar", _Pesar)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".VerificacionAutomatica", _VerificacionAutomatica)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".UbicacionAutomatica", _UbicacionAutomatica)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".ConfirmacionAutomatica", _ConfirmacionAutomatica)

        ' When Err is set after the writes, the page shows an error and returns without
        ' redirecting, so the user stays on this form.
        If clsVariablesPC.Err = True Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
            Exit Sub
        End If

        ' Response.Redirect with only a URL ends the current response. No code after this point
        ' runs on this request, here or in the callers up the chain.
        Response.Redirect("/LORSANIX/Entradas/ent_RecepcionPartidaPallet.aspx")
    End Sub
    ''' <summary>
    ''' Used by RevisaPartida when the typed quantity differs from the line's total pedida. It works
    ''' like RecibePalletsConPeso, but first resolves the armado, boxes per conjunto and units per
    ''' box from SolicitaArmado and stores those as well. It then redirects to the distribution
    ''' receiving page. It does not clear older values itself; RevisaPartida calls
    ''' EliminaVariablesPC just before.
    ''' </summary>
    Private Sub RecibePartidaDICantidadDiferente()
        Dim clsVariablesPC As New VariablesPC_Class
        Dim _IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim _IDTipoIngreso As Integer = txtIDTipoIngreso.Text
        Dim _IDDetalleIngreso As Integer = txtIDDetalleIngreso.Text
        Dim _IDBodega As Long = ddlBodega.SelectedValue
        Dim _IDCompania As Long = Session("Cia")
        Dim _IDUsuario As String = User.Identity.Name()
        Dim _IDProducto As String = txtProductoID.Text.Trim
        Dim _IDTipoContenedor As Integer = txtIDTipoContenedor.Text
        Dim _IDEstadoCalidad As String = txtIDEstadoCalidad.Text.Trim.ToUpper
        Dim _SolicitaArmado As String = txtSolicitaArmado.Text
        Dim _IDArmado As Integer
        Dim _CajaXConjunto As Integer = SSi(txtCajaXConjunto.Text, Nothing, txtCajaXConjunto.Text)
        Dim _UnidadXCaja As Double = SSi(txtUnidadXCaja.Text, Nothing, txtUnidadXCaja.Text)
        Dim _IDUbicacion As Long = txtIDUbicacion.Text
        Dim _LoteFabricante As String = txtLoteFabricante.Text.Trim
        Dim _LoteProveedor As String = txtLoteProveedor.Text.Trim
        Dim _FacturaOriginal As String = txtFacturaOriginal.Text
        Dim _NumeroPartidaOriginal As Integer = SSi(txtNumeroPartidaOriginal.Text, Nothing, txtNumeroPartidaOriginal.Text)
        Dim _FechaFactura As Date = Nothing
        Dim _FechaCaducidad As Date = Nothing
        Dim _Nota1 As String = General_Module.BuscaEliminaCadena("'", txtNota1.Text.Trim())
        Dim _Nota2 As String = General_Module.BuscaEliminaCadena("'", txtNota2.Text.Trim())
        Dim _Observacion As String = General_Module.BuscaEliminaCadena("'", txtObservacion.Text.Trim())
        Dim _Cantidad As Double = txtCantidad.Text
        Dim _IDRol As Integer = Session("Rol")
        Dim _IDNivelImpresionEtiqueta As Integer = ddlNivelImpresion.SelectedValue
        Dim _PesarProducto As String = txtPesarProducto.Text.Trim
        Dim _Pesar As String = txtPesar.Text.Trim
        Dim _VerificacionAutomatica As String = txtVerificacionAutomatica.Text.Trim
        Dim _UbicacionAutomatica As String = txtUbicacionAutomatica.Text.Trim
        Dim _ConfirmacionAutomatica As String = txtConfirmacionAutomatica.Text.Trim

        ' Maps SolicitaArmado to the armado id and packing numbers. SI takes the armado held in
        ' txtIDArmado. NO and VARIABLE use -1 with the typed counts. SINORIGEN uses -2. Any other
        ' text leaves _IDArmado at 0. The equal-one cases overwrite one or both counts. For
        ' IGUALCANTIDAD with a quantity of 30, CajaXConjunto becomes 30 and UnidadXCaja 1.
        Select Case txtSolicitaArmado.Text.Trim
            Case "SI"
                ' txtIDArmado is filled by LlenaComboArmado or ddlArmado_SelectedIndexChanged.
                ' refreshCampos empties it first, so it stays empty if the armado dropdown failed
                ' to load, and this conversion then throws.
                _IDArmado = txtIDArmado.Text
            Case "NO"
                _IDArmado = -1
            Case "VARIABLE"
                _IDArmado = -1
            Case "IGUALCANTIDAD"
                _IDArmado = -1
                ' CajaXConjunto is an Integer, so VB rounds a fractional quantity here, taking
                ' halves to even: 30.5 becomes 30 and 31.5 becomes 32.
                _CajaXConjunto = _Cantidad
                _UnidadXCaja = 1
            Case "UXCIGUAL1"
                _IDArmado = -1
                _UnidadXCaja = 1
                ' The typed box count is taken as is; an empty txtCajaXConjunto makes this
                ' conversion throw.
                _CajaXConjunto = txtCajaXConjunto.Text
            Case "CXPIGUAL1"
                _IDArmado = -1
                _CajaXConjunto = 1
                _UnidadXCaja = txtUnidadXCaja.Text
            Case "UXCYCXP1"
                _IDArmado = -1
                _CajaXConjunto = 1
                _UnidadXCaja = 1
            Case "SINORIGEN"
                ' -2 tells SINORIGEN apart from the -1 used by every other case that has no chosen
                ' armado.
                _IDArmado = -2
        End Select

        If txtFechaFactura.Text.Trim <> Nothing Then
            _FechaFactura = General_Module.ConvierteFecha(txtFechaFactura.Text.Trim)
        End If
        If txtFechaCaducidad.Text.Trim <> Nothing Then
            _FechaCaducidad = General_Module.ConvierteFecha(txtFechaCaducidad.Text.Trim)
        End If
        If txtObservacion.Text.Trim <> Nothing Then
            _Observacion = Mid(txtObservacion.Text.Trim, 1, 200)
        End If
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso", _IDDocumentoIngreso)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDTipoIngreso", _IDTipoIngreso)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDDetalleIngreso", _IDDetalleIngreso)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", _IDBodega)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", _IDCompania)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDUsuario", _IDUsuario)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDProducto", _IDProducto)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDTipoContenedor", _IDTipoContenedor)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCalidad", _IDEstadoCalidad)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".SolicitaArmado", _SolicitaArmado)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDArmado", _IDArmado)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".CajaXConjunto", _CajaXConjunto)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".UnidadXCaja", _UnidadXCaja)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", _IDUbicacion)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".LoteFabricante", _LoteFabricante)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".LoteProveedor", _LoteProveedor)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FacturaOriginal", _FacturaOriginal)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".NumeroPartidaOriginal", _NumeroPartidaOriginal)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FechaFactura", _FechaFactura)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".FechaCaducidad", _FechaCaducidad)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Observacion", _Observacion)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Nota1", _Nota1)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Nota2", _Nota2)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Cantidad", _Cantidad)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDRol", _IDRol)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".IDNivelImpresionEtiqueta", _IDNivelImpresionEtiqueta)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".PesarProducto", _PesarProducto)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".Pesar", _Pesar)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".VerificacionAutomatica", _VerificacionAutomatica)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".UbicacionAutomatica", _UbicacionAutomatica)
        clsVariablesPC.Escribe(_IDUsuario, Page.Request.Url.AbsolutePath.ToString & ".ConfirmacionAutomatica", _ConfirmacionAutomatica)

        ' On a write error the message is shown and the page stays. Otherwise the redirect ends
        ' the response, so the release of clsVariablesPC below runs only on the error path.
        If clsVariablesPC.Err = True Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        Else
            Response.Redirect("/LORSANIX/Entradas/ent_RecepcionPartidaDI.aspx")
        End If

        clsVariablesPC = Nothing
    End Sub
    ''' <summary>
    ''' Generates labels for the whole detail line once, after RecibePartidaDICantidadIgual has
    ''' received every destination. It passes IDTipoTransaccion, which holds the value left by the
    ''' last destination's receipt, and the configured print level from txtIDNivelImpresionEtiqueta.
    ''' A failure is shown but not returned to the caller.
    ''' </summary>
    Private Sub EtiquetaDetalle()
        Dim clsVariablesPC As New VariablesPC_Class
        Dim clsGeneraEtiqueta As New GeneraEtiqueta_Class
        Dim _IDBodega As Long = ddlBodega.SelectedValue
        ' The company here comes from the document header box, whereas the Recibe methods take it
        ' from the session.
        Dim _IDCompania As Long = txtIDCompania.Text
        Dim _IDTipoIngreso As Integer = txtIDTipoIngreso.Text
        Dim _IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim _IDDetalleIngreso As Integer = txtIDDetalleIngreso.Text
        Dim _IDUsuario As String = User.Identity.Name()
        Dim _IDNivelImpresionEtiqueta As Integer = txtIDNivelImpresionEtiqueta.Text

        clsGeneraEtiqueta.DetalleIngreso(_IDBodega, _IDCompania, _IDTipoIngreso, _IDDocumentoIngreso, _IDDetalleIngreso, _IDUsuario, IDTipoTransaccion, _IDNivelImpresionEtiqueta, Nothing)
        If clsGeneraEtiqueta.Err Then
            Common_Class.DisplayError(Me, clsGeneraEtiqueta.ErrorStr, False)
        End If

        clsGeneraEtiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Distribution-branch helper for when verification, placement and confirmation are all
    ''' automatic. If the product is not weighed, or the page was opened with Pesar=NO, it calls
    ''' CreaIngresoDetalleConVerificaUbicaConfirma and records ConfirmaUbicacion. Otherwise it only
    ''' creates the detail and records CreaConjunto. The chosen value goes to the caller through
    ''' _TipoMensaje and also to the IDTipoTransaccion field read by EtiquetaDetalle.
    ''' </summary>
    Private Sub VerificaUbicaConfirmaDI(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _IDDestino As String, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        ' _Pesar holds the product setting from txtPesarProducto, not the request's Pesar value,
        ' which is read from txtPesar below.
        Dim _Pesar As String = txtPesarProducto.Text.Trim

        If _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0, Nothing)
            _TipoMensaje = TipoTransaccion.ConfirmaUbicacion
            IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
            Exit Sub
        End If
        ' Reached only when PesarProducto is not NO. Page_Load trimmed txtPesar when it filled the
        ' box from the query string.
        If txtPesar.Text = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0, Nothing)
            _TipoMensaje = TipoTransaccion.ConfirmaUbicacion
            IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
            Exit Sub
        End If

        ' Both the product and the request ask for weighing, so only plain creation runs.
        ' ControlaRecibePartidaDI then redirects to the weighing page instead of showing a
        ' message.
        _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0, Nothing)
        _TipoMensaje = TipoTransaccion.CreaConjunto
        IDTipoTransaccion = TipoTransaccion.CreaConjunto
    End Sub
    ''' <summary>
    ''' The same decision as VerificaUbicaConfirmaDI, but for automatic verification and placement
    ''' without confirmation. The unweighed path calls CreaIngresoDetalleConVerificaUbica and
    ''' records AsignaUbicacion.
    ''' </summary>
    Private Sub VerificaUbicaDI(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _IDDestino As String, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        Dim _Pesar As String = txtPesarProducto.Text.Trim

        If _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0)
            _TipoMensaje = TipoTransaccion.AsignaUbicacion
            IDTipoTransaccion = TipoTransaccion.AsignaUbicacion
            Exit Sub
        End If
        If txtPesar.Text = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0)
            _TipoMensaje = TipoTransaccion.AsignaUbicacion
            IDTipoTransaccion = TipoTransaccion.AsignaUbicacion
            Exit Sub
        End If

        _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0, Nothing)
        _TipoMensaje = TipoTransaccion.CreaConjunto
        IDTipoTransaccion = TipoTransaccion.CreaConjunto
    End Sub
    ''' <summary>
    ''' The same decision for automatic verification with manual placement. It uses
    ''' CreaIngresoDetalleConVerifica and VerificaConjunto, or plain creation with CreaConjunto when
    ''' both weighing values are SI.
    ''' </summary>
    Private Sub VerificaNoUbicaDI(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _IDDestino As String, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        Dim _Pesar As String = txtPesarProducto.Text.Trim

        If _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0)
            _TipoMensaje = TipoTransaccion.VerificaConjunto
            IDTipoTransaccion = TipoTransaccion.VerificaConjunto
            Exit Sub
        End If
        If txtPesar.Text = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0)
            _TipoMensaje = TipoTransaccion.VerificaConjunto
            IDTipoTransaccion = TipoTransaccion.VerificaConjunto
            Exit Sub
        End If

        _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0, Nothing)
        _TipoMensaje = TipoTransaccion.CreaConjunto
        IDTipoTransaccion = TipoTransaccion.CreaConjunto
    End Sub
    ''' <summary>
    ''' Chooses the Ingreso_Class path for one distribution destination from three flags. The If
    ''' blocks test conditions that exclude each other, so at most one runs. VerificacionAutomatica
    ''' NO creates the detail only. SI with UbicacionAutomatica NO goes to VerificaNoUbicaDI. SI
    ''' with SI goes to VerificaUbicaDI when ConfirmacionAutomatica is NO, and to
    ''' VerificaUbicaConfirmaDI otherwise. Any other mix runs nothing and leaves _TipoMensaje at 0.
    ''' </summary>
    Private Sub TipoIngresoDI(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _IDDestino As String, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        If txtVerificacionAutomatica.Text.Trim = "NO" Then
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0, Nothing)
            _TipoMensaje = TipoTransaccion.CreaConjunto
            IDTipoTransaccion = TipoTransaccion.CreaConjunto
        End If


        If txtVerificacionAutomatica.Text.Trim = "SI" And txtUbicacionAutomatica.Text.Trim = "NO" Then
            Call VerificaNoUbicaDI(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _IDDestino, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
        End If

        If txtVerificacionAutomatica.Text.Trim = "SI" And txtUbicacionAutomatica.Text.Trim = "SI" Then

            If txtConfirmacionAutomatica.Text.Trim = "NO" Then
                Call VerificaUbicaDI(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _IDDestino, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
            Else
                Call VerificaUbicaConfirmaDI(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _IDDestino, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Receives one distribution destination. It rebuilds the receipt values from the form, using
    ''' the lot boxes the caller set for this destination, resolves the armado as RecibePartida
    ''' does, and runs TipoIngresoDI with the destination id and its pending quantity. It returns
    ''' True when Ingreso_Class reports no error and False after showing the error. The weighing
    ''' redirect ends the response before it can return.
    ''' </summary>
    Private Function ControlaRecibePartidaDI(ByVal _IDDestino As String, ByVal _Cantidad As Double) As Boolean
        Dim clsIngreso As New Ingreso_Class
        Dim _IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim _IDDetalleIngreso As Integer = txtIDDetalleIngreso.Text
        Dim _IDBodega As Long = ddlBodega.SelectedValue
        Dim _IDUsuario As String = User.Identity.Name()
        Dim _IDTipoContenedor As Integer = txtIDTipoContenedor.Text
        Dim _IDEstadoCalidad As String = txtIDEstadoCalidad.Text.Trim.ToUpper
        Dim _IDArmado As Integer
        Dim _CajaXConjunto As Integer = SSi(txtCajaXConjunto.Text, Nothing, txtCajaXConjunto.Text)
        Dim _UnidadXCaja As Double = SSi(txtUnidadXCaja.Text, Nothing, txtUnidadXCaja.Text)
        Dim _IDUbicacion As Long = txtIDUbicacion.Text
        Dim _LoteFabricante As String = txtLoteFabricante.Text.Trim
        Dim _LoteProveedor As String = txtLoteProveedor.Text.Trim
        Dim _FacturaOriginal As String = txtFacturaOriginal.Text
        Dim _NumeroPartidaOriginal As Integer = SSi(txtNumeroPartidaOriginal.Text, Nothing, txtNumeroPartidaOriginal.Text)
        Dim _FechaFactura As Date = Nothing
        Dim _FechaCaducidad As Date = Nothing
        Dim _Nota1 As String = General_Module.BuscaEliminaCadena("'", txtNota1.Text.Trim())
        Dim _Nota2 As String = General_Module.BuscaEliminaCadena("'", txtNota2.Text.Trim())
        Dim _Observacion As String = General_Module.BuscaEliminaCadena("'", txtObservacion.Text.Trim())
        Dim _IDRol As Integer = Session("Rol")
        Dim _IDNivelImpresionEtiqueta As Integer = ddlNivelImpresion.SelectedValue
        Dim _TipoMensaje As Integer
        Dim _GeneraEtiqueta As Boolean = False

        Select Case txtSolicitaArmado.Text.Trim
            Case "SI"
                _IDArmado = txtIDArmado.Text
            Case "NO"
                _IDArmado = -1
            Case "VARIABLE"
                _IDArmado = -1
            Case "IGUALCANTIDAD"
                _IDArmado = -1
                ' Uses the pending quantity passed in for this destination, not txtCantidad. With
                ' 25 pending, CajaXConjunto becomes 25.
                _CajaXConjunto = _Cantidad
                _UnidadXCaja = 1
            Case "UXCIGUAL1"
                _IDArmado = -1
                _UnidadXCaja = 1
                _CajaXConjunto = txtCajaXConjunto.Text
            Case "CXPIGUAL1"
                _IDArmado = -1
                _CajaXConjunto = 1
                _UnidadXCaja = txtUnidadXCaja.Text
            Case "UXCYCXP1"
                _IDArmado = -1
                _CajaXConjunto = 1
                _UnidadXCaja = 1
            Case "SINORIGEN"
                _IDArmado = -2
        End Select

        If txtFechaFactura.Text.Trim <> Nothing Then
            _FechaFactura = General_Module.ConvierteFecha(txtFechaFactura.Text.Trim)
        End If
        If txtFechaCaducidad.Text.Trim <> Nothing Then
            _FechaCaducidad = General_Module.ConvierteFecha(txtFechaCaducidad.Text.Trim)
        End If
        If txtObservacion.Text.Trim <> Nothing Then
            _Observacion = Mid(txtObservacion.Text.Trim, 1, 200)
        End If

        ' _TipoMensaje is filled ByRef by whichever helper ran, and IDTipoTransaccion is set along
        ' with it.
        Call TipoIngresoDI(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _IDDestino, _CajaXConjunto, _UnidadXCaja, clsIngreso, _TipoMensaje)
        If clsIngreso.Err = False Then
            ' Set before the weighing check, so a successful receipt returns True whether a
            ' message is shown or not.
            _GeneraEtiqueta = True
            If txtPesarProducto.Text = "SI" Then
                If txtPesar.Text = "SI" Then
                    ' IDConjunto=0 and Ingreso=SI are fixed in the query string. The document id
                    ' is trimmed and the detail id is converted to Long before being appended.
                    Response.Redirect("/LORSANIX/Entradas/ent_RecepcionPartidaPeso.aspx?IDDocto=" & Trim(txtDocto.Text) & "&IDDetalleIngreso=" & CLng(txtIDDetalleIngreso.Text) & "&IDConjunto=0&Ingreso=SI")
                Else
                    Call Mensaje(_TipoMensaje)
                End If
            Else
                Call Mensaje(_TipoMensaje)
            End If
        Else
            Common_Class.DisplayError(Me, clsIngreso.ErrorStr, False)
        End If

        clsIngreso = Nothing
        Return _GeneraEtiqueta
    End Function
    ''' <summary>
    ''' Used when the typed quantity equals the line's total pedida. For each destination still to
    ''' receive, it puts that destination's lots into the form boxes, computes its pending quantity
    ''' and calls ControlaRecibePartidaDI. The loop stops at the first failure. Labels are printed
    ''' once for the whole detail, only if the last call succeeded and the chosen level is not
    ''' Ninguna.
    ''' </summary>
    Private Sub RecibePartidaDICantidadIgual()
        Dim clsDistribucionIngreso As New DistribucionIngreso_Class
        Dim _IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim _IDDetalleIngreso As Integer = txtIDDetalleIngreso.Text
        Dim _IDBodega As Long = ddlBodega.SelectedValue
        Dim _IDNivelImpresionEtiqueta As Integer = ddlNivelImpresion.SelectedValue
        Dim _CantidadRecibida As Double
        Dim dtsDistribucionIngreso As DataSet
        Dim dttDistribucionIngreso As DataTable
        Dim c As Integer = 0
        Dim _RecibePallet As Boolean = False
        ' The lots the user typed are kept so that a destination without its own lot gets them
        ' back after an earlier destination overwrote the boxes.
        Dim _LoteFabricanteCapturado As String = txtLoteFabricante.Text
        Dim _LoteProveedorCapturado As String = txtLoteProveedor.Text

        clsDistribucionIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        clsDistribucionIngreso.IDDetalleIngreso = _IDDetalleIngreso
        ' These three properties are set before Selecciona and stay fixed, while the loop changes
        ' the per-destination properties on the same object.
        clsDistribucionIngreso.IDBodega = _IDBodega

        dtsDistribucionIngreso = clsDistribucionIngreso.Selecciona(DistribucionIngreso_Class.OpcionConsulta.SeleccionaPorRecibir)
        If clsDistribucionIngreso.Err = True Then
            Common_Class.DisplayError(Me, clsDistribucionIngreso.ErrorStr, False)
        Else
            dttDistribucionIngreso = dtsDistribucionIngreso.Tables(0)
            If dttDistribucionIngreso.Rows.Count > 0 Then
                ' The row is read through the counter c rather than dtrRow. c starts at 0 and
                ' grows by one per pass, so both refer to the same row.
                For Each dtrRow As DataRow In dttDistribucionIngreso.Rows
                    clsDistribucionIngreso.IDDestino = dttDistribucionIngreso.Rows(c)("IDDestino")
                    ' A null lot in the row becomes Nothing. A null CantidadRecibida becomes 0, so
                    ' the subtraction below always has a number.
                    clsDistribucionIngreso.LoteFabricante = IIf(dttDistribucionIngreso.Rows(c).IsNull("LoteFabricante"), Nothing, dttDistribucionIngreso.Rows(c)("LoteFabricante"))
                    clsDistribucionIngreso.LoteProveedor = IIf(dttDistribucionIngreso.Rows(c).IsNull("LoteProveedor"), Nothing, dttDistribucionIngreso.Rows(c)("LoteProveedor"))
                    clsDistribucionIngreso.CantidadPedida = dttDistribucionIngreso.Rows(c)("CantidadPedida")
                    clsDistribucionIngreso.CantidadRecibida = IIf(dttDistribucionIngreso.Rows(c).IsNull("CantidadRecibida"), 0, dttDistribucionIngreso.Rows(c)("CantidadRecibida"))
                    ' VB compares Nothing and an empty string as equal, so in either case the
                    ' captured lot is restored.
                    If clsDistribucionIngreso.LoteFabricante <> Nothing Then
                        txtLoteFabricante.Text = clsDistribucionIngreso.LoteFabricante
                    Else
                        txtLoteFabricante.Text = _LoteFabricanteCapturado
                    End If
                    If clsDistribucionIngreso.LoteProveedor <> Nothing Then
                        txtLoteProveedor.Text = clsDistribucionIngreso.LoteProveedor
                    Else
                        txtLoteProveedor.Text = _LoteProveedorCapturado
                    End If
                    ' Pending quantity for this destination: with CantidadPedida 40 and
                    ' CantidadRecibida 15, 25 is received.
                    _CantidadRecibida = clsDistribucionIngreso.CantidadPedida - clsDistribucionIngreso.CantidadRecibida
                    _RecibePallet = ControlaRecibePartidaDI(clsDistribucionIngreso.IDDestino, _CantidadRecibida)
                    ' Stopping here leaves _RecibePallet False, which also suppresses the labels
                    ' below. Destinations handled before the failure are not revisited.
                    If _RecibePallet = False Then
                        Exit For
                    End If
                    c += 1
                Next

                If _RecibePallet = True Then
                    ' The level compared is the dropdown's value, read once before the loop.
                    If _IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                        EtiquetaDetalle()
                    End If
                End If

                ' closeWindow is called after the loop whether it succeeded or stopped early.
                Common_Class.closeWindow(Me)
            Else
                ' An empty result shows an error naming the document, detail and warehouse keys.
                Common_Class.DisplayError(Me, "Falta información en la entidad DistribucionIngreso para el IDDocumentoIngreso " & clsDistribucionIngreso.IDDocumentoIngreso & " IDDetalleIngreso " & clsDistribucionIngreso.IDDetalleIngreso & " IDBodega " & clsDistribucionIngreso.IDBodega, False)
            End If
        End If

        clsDistribucionIngreso = Nothing
        ' dttDistribucionIngreso is only assigned when the query succeeded, so both disposals are
        ' guarded.
        If dtsDistribucionIngreso IsNot Nothing Then
            dtsDistribucionIngreso.Dispose()
            dtsDistribucionIngreso = Nothing
        End If
        If dttDistribucionIngreso IsNot Nothing Then
            dttDistribucionIngreso.Dispose()
            dttDistribucionIngreso = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Entry point when DistribucionIngreso is not NO. It clears stored page values, then uses two
    ''' counts to check that the line has a distribution and that its pedida total for the chosen
    ''' warehouse is positive. The receipt goes to RecibePartidaDICantidadIgual when the typed
    ''' quantity equals that total, and to RecibePartidaDICantidadDiferente otherwise. For a total
    ''' of 100, typing 100 splits across destinations here; typing 60 goes to the distribution page.
    ''' </summary>
    Private Sub RevisaPartida()
        Dim clsDistribucionIngreso As New DistribucionIngreso_Class
        Dim _IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim _IDDetalleIngreso As Integer = txtIDDetalleIngreso.Text
        Dim _IDBodega As Long = ddlBodega.SelectedValue
        Dim _CantidadRecibida As Double = txtCantidad.Text

        Call EliminaVariablesPC()
        clsDistribucionIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        clsDistribucionIngreso.IDDetalleIngreso = _IDDetalleIngreso
        ' IDBodega is set only after this first count, so only document and detail are set when it
        ' runs.
        Dim _Cantidad As Long = clsDistribucionIngreso.CuentaPorCondicion(DistribucionIngreso_Class.OpcionCuenta.CuentaDetalleIngreso)
        Dim _CantidadPedida As Double
        If clsDistribucionIngreso.Err = True Then
            Common_Class.DisplayError(Me, clsDistribucionIngreso.ErrorStr, False)
        ElseIf _Cantidad > 0 Then
            clsDistribucionIngreso.IDBodega = _IDBodega
            _CantidadPedida = clsDistribucionIngreso.CuentaPorCondicion(DistribucionIngreso_Class.OpcionCuenta.CuentaCantidadPedida)
            If clsDistribucionIngreso.Err = True Then
                Common_Class.DisplayError(Me, clsDistribucionIngreso.ErrorStr, False)
            ElseIf _CantidadPedida > 0 Then
                ' This is exact Double equality: 100 and 100.0 match, while 99.999 does not.
                If _CantidadPedida = _CantidadRecibida Then
                    Call RecibePartidaDICantidadIgual()
                Else
                    Call RecibePartidaDICantidadDiferente()
                End If
            Else
                ' Both error branches show a message and receive nothing.
                Common_Class.DisplayError(Me, "No existe distribucion de ingreso (cantidad pedida) para la bodega " & _IDBodega.ToString, False)
            End If
        Else
            Common_Class.DisplayError(Me, "No existe distribucion de ingreso para el producto " & txtProductoID.Text, False)
        End If

        clsDistribucionIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Shows the success text for a TipoTransaccion value. Any other value, including 0 when no
    ''' receipt path ran, shows nothing.
    ''' </summary>
    Private Sub Mensaje(ByVal _TipoMensaje As Integer)
        Select Case _TipoMensaje
            Case TipoTransaccion.CreaConjunto
                Common_Class.DisplayMsg(Me, "Recibo de producto", "Ingreso de producto terminado con exito", True)
            Case TipoTransaccion.VerificaConjunto
                Common_Class.DisplayMsg(Me, "Recibo de producto", "Ingreso y verificacion de producto terminado con exito", True)
            Case TipoTransaccion.AsignaUbicacion
                Common_Class.DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y ubicacion de producto terminado con exito", True)
            Case TipoTransaccion.ConfirmaUbicacion
                Common_Class.DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y arrastre de producto terminado con exito", True)
        End Select
    End Sub
    ''' <summary>
    ''' Direct-receipt counterpart of VerificaUbicaConfirmaDI, using the same weighing test. It also
    ''' passes the notes and the selected printer, and it sets only _TipoMensaje, never
    ''' IDTipoTransaccion.
    ''' </summary>
    Private Sub VerificaUbicaConfirma(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Nota1 As String, ByVal _Nota2 As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, Optional ByVal _IDImpresora As String = Nothing)
        Dim _Pesar As String = txtPesarProducto.Text.Trim

        If _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja, _IDImpresora)
            _TipoMensaje = TipoTransaccion.ConfirmaUbicacion
            Exit Sub
        End If
        If txtPesar.Text = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja, _IDImpresora)
            _TipoMensaje = TipoTransaccion.ConfirmaUbicacion
            Exit Sub
        End If

        ' The weighed path passes Nothing as the printer, even when one is selected.
        _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja, Nothing)
        _TipoMensaje = TipoTransaccion.CreaConjunto
    End Sub
    ''' <summary>
    ''' Direct-receipt counterpart of VerificaUbicaDI. No printer is passed on either path.
    ''' </summary>
    Private Sub VerificaUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Nota1 As String, ByVal _Nota2 As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        Dim _Pesar As String = txtPesarProducto.Text.Trim

        If _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.AsignaUbicacion
            Exit Sub
        End If
        If txtPesar.Text = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.AsignaUbicacion
            Exit Sub
        End If

        _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja, Nothing)
        _TipoMensaje = TipoTransaccion.CreaConjunto
    End Sub
    ''' <summary>
    ''' Direct-receipt counterpart of VerificaNoUbicaDI. It uses CreaIngresoDetalleConVerifica
    ''' unless both weighing values are SI.
    ''' </summary>
    Private Sub VerificaNoUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Nota1 As String, ByVal _Nota2 As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        Dim _Pesar As String = txtPesarProducto.Text.Trim

        If _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.VerificaConjunto
            Exit Sub
        End If
        If txtPesar.Text = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.VerificaConjunto
            Exit Sub
        End If

        _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja, Nothing)
        _TipoMensaje = TipoTransaccion.CreaConjunto
    End Sub
    ''' <summary>
    ''' Chooses the Ingreso_Class path for a direct receipt, using the same mutually exclusive flag
    ''' tests as TipoIngresoDI. Only the plain creation for VerificacionAutomatica NO and
    ''' VerificaUbicaConfirma receive the printer from ddlIDImpresora; the other two helpers take
    ''' none.
    ''' </summary>
    Private Sub TipoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Nota1 As String, ByVal _Nota2 As String, ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        Dim _IDImpresora As String = Nothing
        ' An empty SelectedValue compares equal to Nothing, so with no printer chosen _IDImpresora
        ' stays Nothing.
        If ddlIDImpresora.SelectedValue <> Nothing Then
            _IDImpresora = ddlIDImpresora.SelectedValue
        End If

        If txtVerificacionAutomatica.Text.Trim = "NO" Then
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja, _IDImpresora)
            _TipoMensaje = TipoTransaccion.CreaConjunto
        End If


        If txtVerificacionAutomatica.Text.Trim = "SI" And txtUbicacionAutomatica.Text.Trim = "NO" Then
            Call VerificaNoUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
        End If

        If txtVerificacionAutomatica.Text.Trim = "SI" And txtUbicacionAutomatica.Text.Trim = "SI" Then

            If txtConfirmacionAutomatica.Text.Trim = "NO" Then
                Call VerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
            Else
                Call VerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje, _IDImpresora)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Entry point for a direct receipt, neither weight-based nor distributed. It reads every
    ''' field, resolves the armado and runs TipoIngreso with one Ingreso_Class instance. It then
    ''' either redirects to the weighing page or shows the success message for the TipoTransaccion
    ''' the helper reported.
    ''' </summary>
    Private Sub RecibePartida()
        Dim clsIngreso As New Ingreso_Class
        Dim _IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim _IDDetalleIngreso As Integer = txtIDDetalleIngreso.Text
        ' The warehouse comes from ddlBodega, so a receipt after a warehouse change uses the newly
        ' chosen one.
        Dim _IDBodega As Long = ddlBodega.SelectedValue
        Dim _IDUsuario As String = User.Identity.Name()
        Dim _IDTipoContenedor As Integer = txtIDTipoContenedor.Text
        Dim _IDEstadoCalidad As String = txtIDEstadoCalidad.Text.Trim.ToUpper
        Dim _IDArmado As Integer
        Dim _CajaXConjunto As Integer = SSi(txtCajaXConjunto.Text, Nothing, txtCajaXConjunto.Text)
        Dim _UnidadXCaja As Double = SSi(txtUnidadXCaja.Text, Nothing, txtUnidadXCaja.Text)
        Dim _IDUbicacion As Long = txtIDUbicacion.Text
        Dim _LoteFabricante As String = txtLoteFabricante.Text.Trim
        Dim _LoteProveedor As String = txtLoteProveedor.Text.Trim
        Dim _FacturaOriginal As String = txtFacturaOriginal.Text
        Dim _NumeroPartidaOriginal As Integer = SSi(txtNumeroPartidaOriginal.Text, Nothing, txtNumeroPartidaOriginal.Text)
        Dim _FechaFactura As Date = Nothing
        Dim _FechaCaducidad As Date = Nothing
        Dim _Nota1 As String = General_Module.BuscaEliminaCadena("'", txtNota1.Text.Trim())
        Dim _Nota2 As String = General_Module.BuscaEliminaCadena("'", txtNota2.Text.Trim())
        Dim _Observacion As String = General_Module.BuscaEliminaCadena("'", txtObservacion.Text.Trim())
        Dim _Cantidad As Double = txtCantidad.Text
        Dim _IDRol As Integer = Session("Rol")
        Dim _IDNivelImpresionEtiqueta As Integer = ddlNivelImpresion.SelectedValue
        Dim _TipoMensaje As Integer

        ' Same SolicitaArmado mapping as in RecibePartidaDICantidadDiferente and
        ' ControlaRecibePartidaDI; here IGUALCANTIDAD takes the typed txtCantidad.
        Select Case txtSolicitaArmado.Text.Trim
            Case "SI"
                _IDArmado = txtIDArmado.Text
            Case "NO"
                _IDArmado = -1
            Case "VARIABLE"
                _IDArmado = -1
            Case "IGUALCANTIDAD"
                _IDArmado = -1
                _CajaXConjunto = _Cantidad
                _UnidadXCaja = 1
            Case "UXCIGUAL1"
                _IDArmado = -1
                _UnidadXCaja = 1
                _CajaXConjunto = txtCajaXConjunto.Text
            Case "CXPIGUAL1"
                _IDArmado = -1
                _CajaXConjunto = 1
                _UnidadXCaja = txtUnidadXCaja.Text
            Case "UXCYCXP1"
                _IDArmado = -1
                _CajaXConjunto = 1
                _UnidadXCaja = 1
            Case "SINORIGEN"
                _IDArmado = -2
        End Select

        If txtFechaFactura.Text.Trim <> Nothing Then
            _FechaFactura = General_Module.ConvierteFecha(txtFechaFactura.Text.Trim)
        End If
        If txtFechaCaducidad.Text.Trim <> Nothing Then
            _FechaCaducidad = General_Module.ConvierteFecha(txtFechaCaducidad.Text.Trim)
        End If
        If txtObservacion.Text.Trim <> Nothing Then
            _Observacion = Mid(txtObservacion.Text.Trim, 1, 200)
        End If

        Call TipoIngreso(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, clsIngreso, _TipoMensaje)
        If clsIngreso.Err = False Then
            ' Only when both the product setting and the request ask for weighing does the user
            ' move on to the weighing page. In that case the helpers ran plain creation only.
            If txtPesarProducto.Text = "SI" Then
                If txtPesar.Text = "SI" Then
                    Response.Redirect("/LORSANIX/Entradas/ent_RecepcionPartidaPeso.aspx?IDDocto=" & Trim(txtDocto.Text) & "&IDDetalleIngreso=" & CLng(txtIDDetalleIngreso.Text) & "&IDConjunto=0&Ingreso=SI")
                Else
                    Call Mensaje(_TipoMensaje)
                End If
            Else
                Call Mensaje(_TipoMensaje)
            End If
        Else
            Common_Class.DisplayError(Me, clsIngreso.ErrorStr, True)
        End If

        clsIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Routes the receipt once every check has passed. Any IngresoConPesos value other than exactly
    ''' NO, including an empty one, goes to RecibePalletsConPeso. Otherwise, DistribucionIngreso NO
    ''' means a direct receipt and any other value a distributed one.
    ''' </summary>
    Private Sub ControlaIngreso()
        If txtIngresoConPesos.Text = "NO" Then
            If txtDistribucionIngreso.Text = "NO" Then
                Call RecibePartida()
            Else
                Call RevisaPartida()
            End If
        Else
            Call RecibePalletsConPeso()
        End If
    End Sub
    ''' <summary>
    ''' Checks that the quantity is a whole number of boxes before routing it. The check is skipped
    ''' when VerificacionConCajas is NO or the receipt is by weight. Otherwise the quantity must
    ''' divide exactly by units per box, in Decimal so fractions work: 48 with 12 per box leaves 0
    ''' and proceeds, 50 leaves 2 and is refused, and 7.5 with 2.5 leaves 0.
    ''' </summary>
    Private Sub ValidaCantidad(ByVal _Cantidad As Double)
        Dim _CajasTotales As Decimal
        Dim _UniadXCaja As Double

        If txtVerificacionConCajas.Text = "NO" Or txtIngresoConPesos.Text = "SI" Then
            Call ControlaIngreso()
        Else
            _UniadXCaja = txtUnidadXCaja.Text
            ' Decimal Mod by zero throws DivideByZeroException, so txtUnidadXCaja must be non-zero
            ' here. BuscaArmado, ExistenciaInventario or refreshCampos fill it when the form
            ' loads.
            _CajasTotales = CDec(_Cantidad) Mod CDec(_UniadXCaja)
            If _CajasTotales = 0 Then
                Call ControlaIngreso()
            Else
                Common_Class.DisplayError(Me, "La cantidad a ingresar debe ser un multiplo de unidad x caja que es " & _UniadXCaja, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads the receiving configuration when the user picks another warehouse. It mirrors
    ''' ConfiguracionIngreso, except that the warehouse comes from ddlBodega instead of txtIDBodega.
    ''' It then calls Ubicacion, which compares ddlBodega with txtIDBodega to decide whether the
    ''' dock location must be checked in the chosen warehouse.
    ''' </summary>
    Private Sub ConfiguracionIngresoOtraBodega()
        Dim clsConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim clsDetalleIngreso As New DetalleIngreso_Class

        clsDetalleIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        clsDetalleIngreso.IDDetalleIngreso = txtIDDetalleIngreso.Text
        clsDetalleIngreso.SeleccionaProceso()
        If clsDetalleIngreso.Err = True Then
            ' Hiding cmdAceptar on a load error means no receipt can be submitted until a later
            ' load succeeds.
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsDetalleIngreso.ErrorStr, False)
        Else
            clsConfiguracionIngreso.IDBodega = ddlBodega.SelectedValue
            clsConfiguracionIngreso.IDCompania = txtIDCompania.Text
            clsConfiguracionIngreso.IDTipoIngreso = txtIDTipoIngreso.Text
            clsConfiguracionIngreso.IDProducto = clsDetalleIngreso.IDProducto
            clsConfiguracionIngreso.SeleccionaProceso()
            If clsConfiguracionIngreso.Err = True Then
                cmdAceptar.Visible = False
                Common_Class.DisplayError(Me, clsConfiguracionIngreso.ErrorStr, False)
            Else
                ' Settings are kept in form boxes so they come back with each postback.
                ' refreshCampos, TipoIngreso, creaEtiqueta, ValidaCantidad and ControlaIngreso
                ' read these boxes.
                cmdAceptar.Visible = True
                txtIDEstadoCalidad.Text = clsConfiguracionIngreso.IDEstadoCalidad
                txtIDTipoContenedor.Text = clsConfiguracionIngreso.IDTipoContenedor
                txtIDNivelImpresionEtiqueta.Text = clsConfiguracionIngreso.IDNivelImpresion
                txtIDCondicionIngreso.Text = clsConfiguracionIngreso.IDCondicionIngreso
                txtPorcentajeReciboAdicional.Text = clsConfiguracionIngreso.PorcentajeReciboAdicional
                txtSolicitaEstadoCalidad.Text = clsConfiguracionIngreso.SolicitaEstadoCalidad
                txtSolicitaTipoContenedor.Text = clsConfiguracionIngreso.SolicitaTipoContenedor
                txtSolicitaArmado.Text = clsConfiguracionIngreso.SolicitaArmado
                txtSolicitaLoteFabricante.Text = clsConfiguracionIngreso.SolicitaLoteFabricante
                txtSolicitaLoteProveedor.Text = clsConfiguracionIngreso.SolicitaLoteProveedor
                txtSolicitaFacturaOriginal.Text = clsConfiguracionIngreso.SolicitaFacturaOriginal
                txtSolicitaFechaFactura.Text = clsConfiguracionIngreso.SolicitaFechaFactura
                txtSolicitaFechaCaducidad.Text = clsConfiguracionIngreso.SolicitaFechaCaducidad
                txtSolicitaObservacion.Text = clsConfiguracionIngreso.SolicitaObservacion
                txtVerificacionAutomatica.Text = clsConfiguracionIngreso.VerificacionAutomatica
                txtUbicacionAutomatica.Text = clsConfiguracionIngreso.UbicacionAutomatica
                txtConfirmacionAutomatica.Text = clsConfiguracionIngreso.ConfirmacionAutomatica
                txtPesarProducto.Text = clsConfiguracionIngreso.PesarProducto
                txtDistribucionIngreso.Text = clsConfiguracionIngreso.DistribucionIngreso
                txtVerificaFechaCaducidad.Text = clsConfiguracionIngreso.VerificaFechaCaducidad
                txtDiasCaducidad.Text = clsConfiguracionIngreso.DiasCaducidad
                txtIngresoConPesos.Text = clsConfiguracionIngreso.IngresoConPesos
                txtVerificacionConCajas.Text = clsConfiguracionIngreso.VerificacionConCajas
                Call Ubicacion()
            End If
        End If

        clsDetalleIngreso = Nothing
        clsConfiguracionIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Fills ddlEstadoCalidad from the database. refreshCampos calls it only when
    ''' SolicitaEstadoCalidad is SI.
    ''' </summary>
    Private Sub LlenaComboEstadoCalidad()
        Dim clsEstadoCalidad As New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)

        clsEstadoCalidad.CargaComboDB(ddlEstadoCalidad)
        If clsEstadoCalidad.Err = True Then
            Common_Class.DisplayError(Me, clsEstadoCalidad.ErrorStr, False)
        End If

        clsEstadoCalidad = Nothing
    End Sub
    ''' <summary>
    ''' Fills ddlTipoContenedor. refreshCampos calls it only when SolicitaTipoContenedor is SI.
    ''' </summary>
    Private Sub LlenaComboTipoContenedor()
        Dim clsTipoContenedor As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)

        clsTipoContenedor.CargaComboDB(ddlTipoContenedor)
        If clsTipoContenedor.Err = True Then
            Common_Class.DisplayError(Me, clsTipoContenedor.ErrorStr, False)
        End If

        clsTipoContenedor = Nothing

    End Sub
    ''' <summary>
    ''' Fills ddlArmado for the document's company, product and origin. It then copies the
    ''' dropdown's selected value to txtIDArmado, so a receipt made without touching the dropdown
    ''' uses that default.
    ''' </summary>
    Private Sub LlenaComboArmado()
        Dim clsArmado As New ArmadoOrigen_Class

        ' The company text is read as Double first and then converted to Integer, so text such as
        ' 3.0 is accepted.
        clsArmado.IDCompania = CInt(CDbl(txtIDCompania.Text))
        clsArmado.IDProducto = txtProductoID.Text.Trim
        clsArmado.IDOrigen = txtIDOrigen.Text.Trim
        clsArmado.CargaComboDB(ddlArmado)
        If clsArmado.Err = True Then
            Common_Class.DisplayError(Me, clsArmado.ErrorStr, False)
        Else
            txtIDArmado.Text = ddlArmado.SelectedValue
        End If

        clsArmado = Nothing
    End Sub
    ''' <summary>
    ''' Lays out the form for one line from the configuration boxes. It fills product and line
    ''' values, shows or sizes each optional field and proposes the pending quantity.
    ''' txtSolicitaUnDato becomes SI when a quality, container, lot, invoice, date or observation
    ''' field is requested. A line carrying both UnidadXCaja and CajaXConjunto overrides the
    ''' SolicitaArmado layout. UnidadProducto calls it only after BuscaArmado succeeds.
    ''' </summary>
    Private Sub refreshCampos(ByVal _DetalleIngreso As DetalleIngreso_Class)
        Dim _Cantidad As Double
        txtSolicitaUnDato.Text = "NO"
        txtProductoID.Text = _DetalleIngreso.IDProducto
        txtProductoDesc.Text = _DetalleIngreso.NombreProducto
        ' Quality state and container type are shown only for SI. The lot, invoice, date and
        ' observation fields below are shown for SI or OB.
        If txtSolicitaEstadoCalidad.Text.Trim = "SI" Then
            Call LlenaComboEstadoCalidad()
            ' The dropdown is placed on the configured state at the index BuscaEnCombo returns.
            ddlEstadoCalidad.SelectedIndex = Common_Class.BuscaEnCombo(ddlEstadoCalidad, txtIDEstadoCalidad.Text.Trim)
            lblEstadoCalidad.Visible = True
            ddlEstadoCalidad.Visible = True
            txtSolicitaUnDato.Text = "SI"
        Else
            lblEstadoCalidad.Visible = False
            ddlEstadoCalidad.Visible = False
        End If
        If txtSolicitaTipoContenedor.Text.Trim = "SI" Then
            Call LlenaComboTipoContenedor()
            ddlTipoContenedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoContenedor, CInt(txtIDTipoContenedor.Text))
            lblTipoContenedor.Visible = True
            ddlTipoContenedor.Visible = True
            txtSolicitaUnDato.Text = "SI"
        Else
            lblTipoContenedor.Visible = False
            ddlTipoContenedor.Visible = False
        End If
        ' txtIDArmado gets -1 for every value except SI, where LlenaComboArmado sets it, and
        ' SINORIGEN, which gets -2. Counts fixed at 1 are also made read-only so the user cannot
        ' change them.
        Select Case txtSolicitaArmado.Text.Trim
            Case "SI"
                ' Cleared first so that a failure in LlenaComboArmado leaves no earlier armado id
                ' behind.
                txtIDArmado.Text = Nothing
                Call LlenaComboArmado()
                lblArmado.Visible = True
                ddlArmado.Visible = True
                ' CambioTamano is called with 1, 1 for boxes the configuration does not request
                ' and with larger sizes for boxes it shows. Labels are toggled with Visible
                ' instead.
                Call Common_Class.CambioTamano(ddlArmado, 22, 250)
                lblUnidadXCaja.Visible = False
                txtUnidadXCaja.Visible = False
                lblCajaXConjunto.Visible = False
                txtCajaXConjunto.Visible = False
            Case "NO"
                txtIDArmado.Text = -1
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Call Common_Class.CambioTamano(ddlArmado, 1, 1)
                lblUnidadXCaja.Visible = False
                Call Common_Class.CambioTamano(txtUnidadXCaja, 1, 1)
                lblCajaXConjunto.Visible = False
                Call Common_Class.CambioTamano(txtCajaXConjunto, 1, 1)
            Case "VARIABLE"
                txtIDArmado.Text = -1
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Call Common_Class.CambioTamano(ddlArmado, 1, 1)
                lblUnidadXCaja.Visible = True
                Call Common_Class.CambioTamano(txtUnidadXCaja, 22, 100)
                lblCajaXConjunto.Visible = True
                Call Common_Class.CambioTamano(txtCajaXConjunto, 22, 100)
            Case "IGUALCANTIDAD"
                txtIDArmado.Text = -1
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Call Common_Class.CambioTamano(ddlArmado, 1, 1)
                lblUnidadXCaja.Visible = False
                Call Common_Class.CambioTamano(txtUnidadXCaja, 1, 1)
                lblCajaXConjunto.Visible = False
                Call Common_Class.CambioTamano(txtCajaXConjunto, 1, 1)
            Case "UXCIGUAL1"
                txtIDArmado.Text = -1
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Call Common_Class.CambioTamano(ddlArmado, 1, 1)
                lblUnidadXCaja.Visible = True
                Call Common_Class.CambioTamano(txtUnidadXCaja, 22, 100)
                txtUnidadXCaja.Text = 1
                txtUnidadXCaja.ReadOnly = True
                txtUnidadXCaja.BackColor = System.Drawing.Color.Transparent
                txtUnidadXCaja.BorderStyle = System.Web.UI.WebControls.BorderStyle.Groove
                lblCajaXConjunto.Visible = True
                Call Common_Class.CambioTamano(txtCajaXConjunto, 22, 100)
            Case "CXPIGUAL1"
                txtIDArmado.Text = -1
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Call Common_Class.CambioTamano(ddlArmado, 1, 1)
                lblUnidadXCaja.Visible = True
                Call Common_Class.CambioTamano(txtUnidadXCaja, 22, 100)
                txtCajaXConjunto.Text = 1
                txtCajaXConjunto.ReadOnly = True
                txtCajaXConjunto.BackColor = System.Drawing.Color.Transparent
                txtCajaXConjunto.BorderStyle = System.Web.UI.WebControls.BorderStyle.Groove
                lblCajaXConjunto.Visible = True
                Call Common_Class.CambioTamano(txtCajaXConjunto, 22, 100)
            Case "UXCYCXP1"
                txtIDArmado.Text = -1
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Call Common_Class.CambioTamano(ddlArmado, 1, 1)
                lblUnidadXCaja.Visible = True
                Call Common_Class.CambioTamano(txtUnidadXCaja, 22, 100)
                txtCajaXConjunto.Text = 1
                txtCajaXConjunto.ReadOnly = True
                txtCajaXConjunto.BackColor = System.Drawing.Color.Transparent
                txtCajaXConjunto.BorderStyle = System.Web.UI.WebControls.BorderStyle.Groove
                txtUnidadXCaja.Text = 1
                txtUnidadXCaja.ReadOnly = True
                txtUnidadXCaja.BackColor = System.Drawing.Color.Transparent
                txtUnidadXCaja.BorderStyle = System.Web.UI.WebControls.BorderStyle.Groove
                lblCajaXConjunto.Visible = True
                Call Common_Class.CambioTamano(txtCajaXConjunto, 22, 100)
            Case "SINORIGEN"
                txtIDArmado.Text = -2
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Call Common_Class.CambioTamano(ddlArmado, 1, 1)
                lblUnidadXCaja.Visible = False
                Call Common_Class.CambioTamano(txtUnidadXCaja, 1, 1)
                lblCajaXConjunto.Visible = False
                Call Common_Class.CambioTamano(txtCajaXConjunto, 1, 1)
        End Select
        ' A line that carries its own packing wins over the configuration. With UnidadXCaja 12 and
        ' CajaXConjunto 40 on the line, the armado id becomes -1, the packing fields are sized 1,
        ' 1 and the boxes hold 40 and 12.
        If _DetalleIngreso.UnidadXCaja <> 0 And _DetalleIngreso.CajaXConjunto <> 0 Then
            txtIDArmado.Text = -1
            lblArmado.Visible = False
            ddlArmado.Visible = False
            Call Common_Class.CambioTamano(ddlArmado, 1, 1)
            lblUnidadXCaja.Visible = False
            Call Common_Class.CambioTamano(txtUnidadXCaja, 1, 1)
            lblCajaXConjunto.Visible = False
            Call Common_Class.CambioTamano(txtCajaXConjunto, 1, 1)
            txtCajaXConjunto.Text = _DetalleIngreso.CajaXConjunto.ToString
            txtUnidadXCaja.Text = _DetalleIngreso.UnidadXCaja.ToString
        End If
        txtLoteFabricante.Text = _DetalleIngreso.LoteFabricante
        If txtSolicitaLoteFabricante.Text.Trim = "SI" Or txtSolicitaLoteFabricante.Text.Trim = "OB" Then
            lblLoteFabricante.Visible = True
            Call Common_Class.CambioTamano(txtLoteFabricante, 22, 200)
            txtSolicitaUnDato.Text = "SI"
        Else
            lblLoteFabricante.Visible = False
            Call Common_Class.CambioTamano(txtLoteFabricante, 1, 1)
        End If
        txtLoteProveedor.Text = _DetalleIngreso.LoteProveedor
        If txtSolicitaLoteProveedor.Text.Trim = "SI" Or txtSolicitaLoteProveedor.Text.Trim = "OB" Then
            lblLoteProveedor.Visible = True
            Call Common_Class.CambioTamano(txtLoteProveedor, 22, 200)
            txtSolicitaUnDato.Text = "SI"
        Else
            lblLoteProveedor.Visible = False
            Call Common_Class.CambioTamano(txtLoteProveedor, 1, 1)
        End If
        txtFacturaOriginal.Text = _DetalleIngreso.FacturaOriginal
        ' A zero original partida number is shown as an empty box rather than 0.
        txtNumeroPartidaOriginal.Text = IIf(_DetalleIngreso.NumeroPartidaOriginal = 0, Nothing, _DetalleIngreso.NumeroPartidaOriginal)
        If txtSolicitaFacturaOriginal.Text = "SI" Or txtSolicitaFacturaOriginal.Text = "OB" Then
            lblFacturaOriginal.Visible = True
            Call Common_Class.CambioTamano(txtFacturaOriginal, 22, 200)
            lblNumeroPartidaOriginal.Visible = True
            Call Common_Class.CambioTamano(txtNumeroPartidaOriginal, 22, 100)
            txtSolicitaUnDato.Text = "SI"
        Else
            lblFacturaOriginal.Visible = False
            Call Common_Class.CambioTamano(txtFacturaOriginal, 1, 1)
            lblNumeroPartidaOriginal.Visible = False
            Call Common_Class.CambioTamano(txtNumeroPartidaOriginal, 1, 1)
        End If
        If txtSolicitaFechaFactura.Text = "SI" Or txtSolicitaFechaFactura.Text = "OB" Then
            lblFechaFactura.Visible = True
            Call Common_Class.CambioTamano(txtFechaFactura, 22, 70)
            txtSolicitaUnDato.Text = "SI"
        Else
            lblFechaFactura.Visible = False
            Call Common_Class.CambioTamano(txtFechaFactura, 1, 1)
        End If
        If txtSolicitaFechaCaducidad.Text = "SI" Or txtSolicitaFechaCaducidad.Text = "OB" Then
            lblFechaCaducidad.Visible = True
            Call Common_Class.CambioTamano(txtFechaCaducidad, 22, 70)
            txtSolicitaUnDato.Text = "SI"
        Else
            lblFechaCaducidad.Visible = False
            Call Common_Class.CambioTamano(txtFechaCaducidad, 1, 1)
        End If
        txtObservacion.Text = _DetalleIngreso.Observacion
        txtNota1.Text = _DetalleIngreso.Nota1
        txtNota2.Text = _DetalleIngreso.Nota2
        ' A quality state stored on the line replaces the configured one, both in the dropdown and
        ' in the hidden box read at receipt time.
        If IsNothing(_DetalleIngreso.IDEstadoCalidad) = False Then
            ddlEstadoCalidad.SelectedValue = _DetalleIngreso.IDEstadoCalidad
            txtIDEstadoCalidad.Text = _DetalleIngreso.IDEstadoCalidad
        End If
        If txtSolicitaObservacion.Text = "SI" Or txtSolicitaObservacion.Text = "OB" Then
            lblObservacion.Visible = True
            Call Common_Class.CambioTamano(txtObservacion, 34, 450)
            txtSolicitaUnDato.Text = "SI"

            lblNota1.Visible = True
            lblNota2.Visible = True
            Call Common_Class.CambioTamano(txtNota1, 22, 200)
            Call Common_Class.CambioTamano(txtNota2, 22, 200)
        Else
            lblObservacion.Visible = False
            Call Common_Class.CambioTamano(txtObservacion, 1, 1)
            lblNota1.Visible = False
            lblNota2.Visible = False
            Call Common_Class.CambioTamano(txtNota1, 1, 1)
            Call Common_Class.CambioTamano(txtNota2, 1, 1)
        End If
        ' Under IngresoTotal the user cannot edit the quantity, so the pending quantity proposed
        ' below is what gets received.
        If CInt(txtIDCondicionIngreso.Text) = CondicionIngreso.IngresoTotal Then
            txtCantidad.ReadOnly = True
        End If
        ' Pending quantity proposed to the user: pedida 100 and recibida 30 give 70. When nothing
        ' is pending (0 or less) the boxes show 0, and txtCantidadRecibida keeps its previous
        ' text.
        _Cantidad = _DetalleIngreso.CantidadPedida - _DetalleIngreso.CantidadRecibida
        If _Cantidad > 0 Then
            txtCantidad.Text = _Cantidad
            txtCantidadDetalle.Text = _DetalleIngreso.CantidadPedida
            txtCantidadRecibida.Text = _DetalleIngreso.CantidadRecibida
        Else
            txtCantidad.Text = 0
            txtCantidadDetalle.Text = 0
        End If
        ' For weight-based receipts, the quantity box and armado dropdown are sized 1, 1 and
        ' txtIDArmado is -1. The method returns before the quantity box is sized for display.
        If txtIngresoConPesos.Text = "SI" Then
            lblCantidad.Visible = False
            Call Common_Class.CambioTamano(txtCantidad, 1, 1)
            txtIDArmado.Text = -1
            lblArmado.Visible = False
            ddlArmado.Visible = False
            Call Common_Class.CambioTamano(ddlArmado, 1, 1)
            Exit Sub
        End If
        lblCantidad.Visible = True
        Call Common_Class.CambioTamano(txtCantidad, 22, 100)
    End Sub
    ''' <summary>
    ''' Fallback packing lookup used by BuscaArmado when no armado with an origin was found. It
    ''' takes CajaXConjunto and UnidadXCaja from the first conjunto of the product in the document's
    ''' warehouse. With none, units per box come from FactorIngresoAlmacen, or 1 when that box is
    ''' empty. It returns True in every case except a failed conjunto query, which shows the error
    ''' and returns False.
    ''' </summary>
    Private Function ExistenciaInventario(ByVal _DetalleIngreso As DetalleIngreso_Class) As Boolean
        Dim clsConjunto As New Conjunto_Class
        Dim c As Integer = 0
        ' Uses the document's warehouse from txtIDBodega, not the one selected in ddlBodega.
        Dim _IDBodegaLong As Long = txtIDBodega.Text
        Dim dtsConjunto As DataSet
        Dim dttConjunto As DataTable
        Dim _ArmadoOrigen As Boolean = False

        clsConjunto.IDBodega = _IDBodegaLong
        clsConjunto.IDCompania = _DetalleIngreso.IDCompania
        clsConjunto.IDProducto = _DetalleIngreso.IDProducto
        dtsConjunto = clsConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorProducto)
        If clsConjunto.Err = False Then
            dttConjunto = dtsConjunto.Tables(0)
            If dttConjunto.Rows.Count > 0 Then
                ' The loop exits after the first row, so only that row's packing is used.
                For Each dtrRow As DataRow In dttConjunto.Rows
                    _ArmadoOrigen = True
                    clsConjunto.CajaXConjunto = dttConjunto.Rows(c)("CajaXConjunto")
                    clsConjunto.UnidadXCaja = dttConjunto.Rows(c)("UnidadXCaja")
                    txtCajaXConjunto.Text = clsConjunto.CajaXConjunto
                    txtUnidadXCaja.Text = clsConjunto.UnidadXCaja
                    Exit For
                Next
            Else
                If txtFactorIngresoAlmacen.Text <> Nothing Then
                    _ArmadoOrigen = True
                    txtUnidadXCaja.Text = txtFactorIngresoAlmacen.Text
                Else
                    _ArmadoOrigen = True
                    txtUnidadXCaja.Text = 1
                End If
            End If
        Else
            Common_Class.DisplayError(Me, clsConjunto.ErrorStr, False)
        End If

        If dtsConjunto IsNot Nothing Then
            dtsConjunto.Dispose()
            dtsConjunto = Nothing
        End If
        If dttConjunto IsNot Nothing Then
            dttConjunto.Dispose()
            dttConjunto = Nothing
        End If
        clsConjunto = Nothing

        Return _ArmadoOrigen
    End Function
    ''' <summary>
    ''' Returns True when the armado has at least one origin record. A count of 0, or a failed count
    ''' shown as an error, gives False.
    ''' </summary>
    Private Function BuscaArmadoOrigen(ByVal lIDArmado As Long) As Boolean
        Dim clsArmadoOrigen As New ArmadoOrigen_Class
        Dim lCantidad As Long
        Dim bEsArmadoOrigen As Boolean = False

        clsArmadoOrigen.IDArmado = lIDArmado
        lCantidad = clsArmadoOrigen.CuentaPorCondicion(ArmadoOrigen_Class.OpcionCuenta.CuentaPorArmado)
        If clsArmadoOrigen.Err = False Then
            If lCantidad > 0 Then
                bEsArmadoOrigen = True
            Else
                bEsArmadoOrigen = False
            End If
        Else
            Common_Class.DisplayError(Me, clsArmadoOrigen.ErrorStr, False)
        End If

        clsArmadoOrigen = Nothing

        Return bEsArmadoOrigen
    End Function
    ''' <summary>
    ''' Finds the packing to propose for a box-based product. A line with both UnidadXCaja and
    ''' CajaXConjunto non-zero uses them directly, with armado -1. Otherwise it walks the product's
    ''' armados from the MaxPresentacion query in order, takes the first one BuscaArmadoOrigen
    ''' confirms, and falls back to ExistenciaInventario. It returns True only when such an armado
    ''' was found or ExistenciaInventario succeeded.
    ''' </summary>
    Private Function BuscaArmado(ByVal _DetalleIngreso As DetalleIngreso_Class) As Boolean
        Dim clsArmado As New Armado_Class
        Dim dtsArmado As DataSet
        Dim dttArmado As DataTable
        Dim c As Integer = 0
        Dim bEsArmadoOrigen As Boolean = False

        If _DetalleIngreso.UnidadXCaja <> 0 And _DetalleIngreso.CajaXConjunto <> 0 Then
            txtIDArmado.Text = -1
            txtCajaXConjunto.Text = _DetalleIngreso.CajaXConjunto.ToString
            txtUnidadXCaja.Text = _DetalleIngreso.UnidadXCaja.ToString
        Else
            clsArmado.IDCompania = _DetalleIngreso.IDCompania
            clsArmado.IDProducto = _DetalleIngreso.IDProducto
            dtsArmado = clsArmado.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
            If Not clsArmado.Err Then
                dttArmado = dtsArmado.Tables(0)
                If dttArmado.Rows.Count > 0 Then
                    ' c tracks the row index alongside dtrRow. It grows only after a row that does
                    ' not match, since a match exits the loop.
                    For Each dtrRow As DataRow In dttArmado.Rows
                        clsArmado.IDArmado = dttArmado.Rows(c)("IDArmado")
                        clsArmado.CajaXConjunto = dttArmado.Rows(c)("CajaXConjunto")
                        clsArmado.UnidadXCaja = dttArmado.Rows(c)("UnidadXCaja")
                        bEsArmadoOrigen = BuscaArmadoOrigen(clsArmado.IDArmado)
                        If bEsArmadoOrigen = True Then
                            txtCajaXConjunto.Text = clsArmado.CajaXConjunto
                            txtUnidadXCaja.Text = clsArmado.UnidadXCaja
                            Exit For
                        End If
                        c += 1
                    Next
                End If
                If bEsArmadoOrigen = False Then
                    bEsArmadoOrigen = ExistenciaInventario(_DetalleIngreso)
                End If
            Else
                Common_Class.DisplayError(Me, clsArmado.ErrorStr, False)
            End If
        End If

        ' Neither variable is assigned on the first branch, so both are checked before disposal.
        If dtsArmado IsNot Nothing Then
            dtsArmado.Dispose()
            dtsArmado = Nothing
        End If
        If dttArmado IsNot Nothing Then
            dttArmado.Dispose()
            dttArmado = Nothing
        End If
        clsArmado = Nothing

        Return bEsArmadoOrigen
    End Function
    ''' <summary>
    ''' Loads the product and its unit to label the quantity box, stores FactorIngresoAlmacen for
    ''' ExistenciaInventario, and runs BuscaArmado. Only when BuscaArmado returns True does it show
    ''' cmdAceptar, call refreshCampos and position the print-level dropdown. An empty product id
    ''' skips everything without a message.
    ''' </summary>
    Private Sub UnidadProducto(ByVal _DetalleIngreso As DetalleIngreso_Class)
        Dim clsProducto As New Producto_Class
        Dim clsUnidadProducto As New UnidadProducto_Class

        If _DetalleIngreso.IDProducto <> Nothing Then
            clsProducto.IDCompania = _DetalleIngreso.IDCompania
            clsProducto.IDProducto = _DetalleIngreso.IDProducto
            ' Each lookup feeds the next: the product gives the unit id, and the unit gives the
            ' receiving unit text and factor.
            clsProducto.SeleccionaProceso()
            If clsProducto.Err = False Then
                clsUnidadProducto.IDUnidadProducto = clsProducto.IDUnidadProducto
                clsUnidadProducto.SeleccionaProceso()
                If Not clsUnidadProducto.Err Then
                    txtUnidadProducto.Text = "Unidad: " & clsUnidadProducto.IDUnidadMedidaIngreso
                    txtFactorIngresoAlmacen.Text = clsUnidadProducto.FactorIngresoAlmacen
                    txtProductoDesc.Text = clsProducto.Nombre
                    If BuscaArmado(_DetalleIngreso) Then
                        ' With 12 in txtUnidadXCaja, the label ends in "de 12 unidad(es)".
                        txtUnidadProducto.Text = txtUnidadProducto.Text & " de " & txtUnidadXCaja.Text & " unidad(es)"
                        cmdAceptar.Visible = True
                        Call refreshCampos(_DetalleIngreso)
                        ' Places the print-level dropdown, which NivelImpresion filled, on the
                        ' configured level.
                        ddlNivelImpresion.SelectedIndex = Common_Class.BuscaEnCombo(ddlNivelImpresion, CInt(txtIDNivelImpresionEtiqueta.Text))
                    End If
                Else
                    Common_Class.DisplayError(Me, clsUnidadProducto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, clsProducto.ErrorStr, False)
            End If
        End If

        clsUnidadProducto = Nothing
        clsProducto = Nothing
    End Sub
    ''' <summary>
    ''' Fills the print-level dropdown, then decides how to finish the form. When
    ''' VerificacionConCajas is NO, the unit label is set to PZ and refreshCampos runs at once.
    ''' Otherwise UnidadProducto looks up unit and packing first. A failure to fill the dropdown
    ''' hides cmdAceptar and stops the load.
    ''' </summary>
    Private Sub NivelImpresion(ByVal _DetalleIngreso As DetalleIngreso_Class)
        Dim clsNivelImpresionEtiqueta As New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)

        ' lleno el combo de nivel de impresion 
        clsNivelImpresionEtiqueta.CargaComboDB(ddlNivelImpresion)
        If clsNivelImpresionEtiqueta.Err = True Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsNivelImpresionEtiqueta.ErrorStr, False)
        ElseIf txtVerificacionConCajas.Text = "NO" Then
            txtUnidadProducto.Text = "PZ"
            cmdAceptar.Visible = True
            Call refreshCampos(_DetalleIngreso)
            ddlNivelImpresion.SelectedIndex = Common_Class.BuscaEnCombo(ddlNivelImpresion, CInt(txtIDNivelImpresionEtiqueta.Text))
        Else
            Call UnidadProducto(_DetalleIngreso)
        End If

        clsNivelImpresionEtiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Loads the line named by txtDocto and txtIDDetalleIngreso and hands the loaded object to
    ''' NivelImpresion, which passes it further down the chain.
    ''' </summary>
    Private Sub DetalleIngreso()
        Dim clsDetalleIngreso As New DetalleIngreso_Class

        clsDetalleIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        clsDetalleIngreso.IDDetalleIngreso = txtIDDetalleIngreso.Text
        clsDetalleIngreso.SeleccionaProceso()
        If clsDetalleIngreso.Err = True Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsDetalleIngreso.ErrorStr, False)
        Else
            Call NivelImpresion(clsDetalleIngreso)
        End If

        clsDetalleIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Used when ddlBodega differs from txtIDBodega. It looks up the dock location found by
    ''' Ubicacion in the chosen warehouse and loads the line only if that lookup reports no error;
    ''' otherwise it hides cmdAceptar.
    ''' </summary>
    Private Sub UbicacionAndenOtraBodega()
        Dim clsUbicacion As New Ubicacion_Class

        clsUbicacion.IDBodega = CLng(ddlBodega.SelectedValue)
        clsUbicacion.IDUbicacion = txtIDUbicacion.Text.Trim
        clsUbicacion.SeleccionaProceso()
        If clsUbicacion.Err = True Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsUbicacion.ErrorStr, False)
        Else
            Call DetalleIngreso()
        End If

        clsUbicacion = Nothing
    End Sub
    ''' <summary>
    ''' Finds the receiving location. The document leads to its RecepcionTransporte, that gives a
    ''' warehouse and andén, and the andén gives the ubicación. The ubicación is stored in
    ''' txtIDUbicacion and passed to every Ingreso_Class call. The line is then loaded directly, or
    ''' after checking the location in another warehouse. Any failure in the chain hides cmdAceptar.
    ''' </summary>
    Private Sub Ubicacion()
        Dim clsRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim clsRecepcionTransporte As New RecepcionTransporte_Class
        Dim clsUbicacionAnden As New UbicacionAnden_Class

        clsRecepcionDoctoIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        clsRecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
        If clsRecepcionDoctoIngreso.Err = True Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsRecepcionDoctoIngreso.ErrorStr, False)
        Else
            clsRecepcionTransporte.IDRecepcionTransporte = clsRecepcionDoctoIngreso.IDRecepcionTransporte
            clsRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
            If clsRecepcionTransporte.Err = True Then
                cmdAceptar.Visible = False
                Common_Class.DisplayError(Me, clsRecepcionTransporte.ErrorStr, False)
            Else
                ' The andén's warehouse comes from the transport record, not from the document or
                ' the dropdown.
                clsUbicacionAnden.IDBodega = clsRecepcionTransporte.IDBodega
                clsUbicacionAnden.IDAnden = clsRecepcionTransporte.IDAnden
                clsUbicacionAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)
                If clsUbicacionAnden.Err = True Then
                    cmdAceptar.Visible = False
                    Common_Class.DisplayError(Me, clsUbicacionAnden.ErrorStr, False)
                Else
                    txtIDUbicacion.Text = clsUbicacionAnden.IDUbicacion
                    ' On first load LlenaComboBodega copied the dropdown's value into txtIDBodega,
                    ' so the two match. They differ only after the user picks another warehouse.
                    If CLng(txtIDBodega.Text) = CLng(ddlBodega.SelectedValue) Then
                        Call DetalleIngreso()
                    Else
                        Call UbicacionAndenOtraBodega()
                    End If
                End If
            End If
        End If

        clsUbicacionAnden = Nothing
        clsRecepcionTransporte = Nothing
        clsRecepcionDoctoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Loads the line to learn its product, then the receiving configuration for the document's
    ''' warehouse, company, ingreso type and that product. It copies each setting into its hidden
    ''' box and continues with Ubicacion. Any lookup error hides cmdAceptar and stops the chain.
    ''' </summary>
    Private Sub ConfiguracionIngreso()
        Dim clsConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim clsDetalleIngreso As New DetalleIngreso_Class

        clsDetalleIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        clsDetalleIngreso.IDDetalleIngreso = txtIDDetalleIngreso.Text
        clsDetalleIngreso.SeleccionaProceso()
        If clsDetalleIngreso.Err = True Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsDetalleIngreso.ErrorStr, False)
        Else
            clsConfiguracionIngreso.IDBodega = txtIDBodega.Text
            clsConfiguracionIngreso.IDCompania = txtIDCompania.Text
            clsConfiguracionIngreso.IDTipoIngreso = txtIDTipoIngreso.Text
            clsConfiguracionIngreso.IDProducto = clsDetalleIngreso.IDProducto
            clsConfiguracionIngreso.SeleccionaProceso()
            If clsConfiguracionIngreso.Err = True Then
                cmdAceptar.Visible = False
                Common_Class.DisplayError(Me, clsConfiguracionIngreso.ErrorStr, False)
            Else
                cmdAceptar.Visible = True
                txtIDEstadoCalidad.Text = clsConfiguracionIngreso.IDEstadoCalidad
                txtIDTipoContenedor.Text = clsConfiguracionIngreso.IDTipoContenedor
                txtIDNivelImpresionEtiqueta.Text = clsConfiguracionIngreso.IDNivelImpresion
                txtIDCondicionIngreso.Text = clsConfiguracionIngreso.IDCondicionIngreso
                txtPorcentajeReciboAdicional.Text = clsConfiguracionIngreso.PorcentajeReciboAdicional
                txtSolicitaEstadoCalidad.Text = clsConfiguracionIngreso.SolicitaEstadoCalidad
                txtSolicitaTipoContenedor.Text = clsConfiguracionIngreso.SolicitaTipoContenedor
                txtSolicitaArmado.Text = clsConfiguracionIngreso.SolicitaArmado
                txtSolicitaLoteFabricante.Text = clsConfiguracionIngreso.SolicitaLoteFabricante
                txtSolicitaLoteProveedor.Text = clsConfiguracionIngreso.SolicitaLoteProveedor
                txtSolicitaFacturaOriginal.Text = clsConfiguracionIngreso.SolicitaFacturaOriginal
                txtSolicitaFechaFactura.Text = clsConfiguracionIngreso.SolicitaFechaFactura
                txtSolicitaFechaCaducidad.Text = clsConfiguracionIngreso.SolicitaFechaCaducidad
                txtSolicitaObservacion.Text = clsConfiguracionIngreso.SolicitaObservacion
                txtVerificacionAutomatica.Text = clsConfiguracionIngreso.VerificacionAutomatica
                txtUbicacionAutomatica.Text = clsConfiguracionIngreso.UbicacionAutomatica
                txtConfirmacionAutomatica.Text = clsConfiguracionIngreso.ConfirmacionAutomatica
                txtPesarProducto.Text = clsConfiguracionIngreso.PesarProducto
                txtDistribucionIngreso.Text = clsConfiguracionIngreso.DistribucionIngreso
                txtVerificaFechaCaducidad.Text = clsConfiguracionIngreso.VerificaFechaCaducidad
                txtDiasCaducidad.Text = clsConfiguracionIngreso.DiasCaducidad
                txtIngresoConPesos.Text = clsConfiguracionIngreso.IngresoConPesos
                txtVerificacionConCajas.Text = clsConfiguracionIngreso.VerificacionConCajas
                Call Ubicacion()
            End If
        End If

        clsDetalleIngreso = Nothing
        clsConfiguracionIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Fills ddlBodega with the warehouses listed for the user in the session's company and selects
    ''' the document's warehouse. It writes the selection back to txtIDBodega before loading the
    ''' configuration.
    ''' </summary>
    Private Sub LlenaComboBodega()
        Dim clsUsuarioBodegaCompania As New UsuarioBodegaCompania_Class

        clsUsuarioBodegaCompania.IDUsuario = User.Identity.Name()
        clsUsuarioBodegaCompania.IDCompania = Session("Cia")
        clsUsuarioBodegaCompania.CargaComboDB(ddlBodega)
        If clsUsuarioBodegaCompania.Err = True Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsUsuarioBodegaCompania.ErrorStr, False)
        Else
            ' txtIDBodega is overwritten with the selected value, so later comparisons use what
            ' the dropdown actually shows.
            ddlBodega.SelectedIndex = Common_Class.BuscaEnCombo(ddlBodega, CLng(txtIDBodega.Text))
            txtIDBodega.Text = ddlBodega.SelectedValue
            Call ConfiguracionIngreso()
        End If

        clsUsuarioBodegaCompania = Nothing
    End Sub
    ''' <summary>
    ''' Looks up the user's link to the document's warehouse and company; a failed lookup hides
    ''' cmdAceptar. The link's EsSupervisor flag is kept for creaEtiqueta, which restricts users
    ''' flagged NO to invoice dates in the current month.
    ''' </summary>
    Private Sub UsuarioBodegaCompania()
        Dim clsUsuarioBodegaCompania As New UsuarioBodegaCompania_Class

        clsUsuarioBodegaCompania.IDUsuario = User.Identity.Name().Trim
        clsUsuarioBodegaCompania.IDBodega = txtIDBodega.Text
        clsUsuarioBodegaCompania.IDCompania = txtIDCompania.Text
        clsUsuarioBodegaCompania.SeleccionaProceso()
        If clsUsuarioBodegaCompania.Err = True Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsUsuarioBodegaCompania.ErrorStr, False)
        Else
            txtEsSupervisor.Text = clsUsuarioBodegaCompania.EsSupervisor
            Call LlenaComboBodega()
        End If

        clsUsuarioBodegaCompania = Nothing
    End Sub
    ''' <summary>
    ''' Start of the load chain. It reads the document header and stores its warehouse, company,
    ''' ingreso type and origin in hidden boxes for every later lookup.
    ''' </summary>
    Private Sub DocumentoIngreso()
        Dim clsDocumentoIngreso As New DocumentoIngreso_Class

        clsDocumentoIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        clsDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If clsDocumentoIngreso.Err = True Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, clsDocumentoIngreso.ErrorStr, False)
        Else
            txtIDBodega.Text = clsDocumentoIngreso.IDBodega
            txtIDCompania.Text = clsDocumentoIngreso.IDCompania
            txtIDTipoIngreso.Text = clsDocumentoIngreso.IDTipoIngreso
            txtIDOrigen.Text = clsDocumentoIngreso.IDOrigen
            Call UsuarioBodegaCompania()
        End If

        clsDocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request before anything else. On postbacks it first calls EliminaCookie. If
    ''' Seguridad_Class.Valida then rejects the user's name and session role for the fixed arguments
    ''' given, the page redirects to the invalid-access page, which ends the request.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim clsSeguridad As New Seguridad_Class
        If Page.IsPostBack = True Then
            clsSeguridad.EliminaCookie(Page)
        End If
        If clsSeguridad.Valida(User.Identity.Name(), Session("Rol"), 1, 2, 15, 5) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        clsSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' For UXCIGUAL1 the boxes per pallet must equal the quantity, and for CXPIGUAL1 the units per
    ''' box must. The comparison is on the raw text, so 24 and 24 match while 24 and 24.0 do not.
    ''' Other SolicitaArmado values always pass.
    ''' </summary>
    Private Function ValidaCantidades() As Boolean
        Dim ErrorStr As String
        Dim _ValidaCantidades As Boolean = True
        Select Case txtSolicitaArmado.Text.Trim
            Case "UXCIGUAL1"
                If txtCajaXConjunto.Text <> txtCantidad.Text Then
                    ErrorStr = "Caja X Pallet debe ser igual a la Cantidad."
                    _ValidaCantidades = False
                End If
            Case "CXPIGUAL1"
                If txtUnidadXCaja.Text <> txtCantidad.Text Then
                    ErrorStr = "Unidad X Caja debe ser igual a la Cantidad."
                    _ValidaCantidades = False
                End If
        End Select
        If _ValidaCantidades = False Then
            Common_Class.DisplayError(Me, ErrorStr, False)
        End If
        Return _ValidaCantidades
    End Function

    ''' <summary>
    ''' Fills the printer dropdown for the warehouse selected in ddlBodega; with no warehouse
    ''' selected it is left as it is. Page_Load calls it once, after the load chain has set
    ''' ddlBodega.
    ''' </summary>
    Private Sub CargaComboImpresora()
        Dim clsImpresora As New Impresora_Class

        If ddlBodega.SelectedValue <> Nothing Then
            clsImpresora.IDBodega = ddlBodega.SelectedValue
            clsImpresora.CargaComboDB(ddlIDImpresora)
        End If

        clsImpresora = Nothing
    End Sub
    ''' <summary>
    ''' On first load the query string must carry IDDocto and Pesar, because Get returns Nothing for
    ''' a missing key and Trim on Nothing throws. The load chain starts at DocumentoIngreso.
    ''' LongitudTextConjunto is then applied to both lot boxes and the printers are loaded.
    ''' Postbacks rely on the values already in the form.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()
        If Page.IsPostBack = False Then
            txtDocto.Text = Page.Request.QueryString.Get("IDDocto").Trim
            txtIDDetalleIngreso.Text = CInt(Page.Request.QueryString.Get("IDDetalleIngreso"))
            txtPesar.Text = Page.Request.QueryString.Get("Pesar").Trim
            Call DocumentoIngreso()
            Call Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Call Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)

            Call CargaComboImpresora()
        End If
    End Sub


    ''' <summary>
    ''' Reads CantidadMaximaRecepcion for the ingreso type and compares it with the typed quantity.
    ''' A maximum of 0, which is also the value when no row comes back, means no limit. Otherwise a
    ''' larger quantity is refused: with a maximum of 500, 500 passes and 600 shows the limit. Any
    ''' exception, such as non-numeric quantity text, is caught, shown and treated as a refusal.
    ''' </summary>
    Private Function VerificaCantidadMaximaRecepcion() As Boolean
        Dim clsConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim _CantidadMaximaRecepcion As Integer
        Dim _Respuesta As Boolean = True
        Dim dtsTipoIngreso As DataSet
        Try
            clsConfiguracionIngreso.IDBodega = txtIDBodega.Text
            clsConfiguracionIngreso.IDCompania = txtIDCompania.Text
            clsConfiguracionIngreso.IDTipoIngreso = txtIDTipoIngreso.Text.Trim
            ' Only warehouse, company and ingreso type are set here, unlike ConfiguracionIngreso,
            ' which also sets the product.
            dtsTipoIngreso = clsConfiguracionIngreso.SeleccionaLlave()
            If dtsTipoIngreso.Tables(0).Rows.Count > 0 Then
                _CantidadMaximaRecepcion = dtsTipoIngreso.Tables(0).Rows(0).Item("CantidadMaximaRecepcion")
            End If
            ' The Integer maximum is compared with the quantity text, which VB converts to a
            ' number for the comparison.
            If _CantidadMaximaRecepcion >= txtCantidad.Text.Trim Or _CantidadMaximaRecepcion = 0 Then
                _Respuesta = True
            Else
                _Respuesta = False
                Common_Class.DisplayError(Me, "La cantidad máxima para la recepción del tipo ingreso " & txtIDTipoIngreso.Text.ToString & " es de: " & _CantidadMaximaRecepcion, False)
            End If
        Catch ex As Exception
            _Respuesta = False
            Common_Class.DisplayError(Me, "Error: " & ex.Message, False)
        End Try
        ' dtsTipoIngreso stays Nothing if an exception is thrown before SeleccionaLlave returns.
        If dtsTipoIngreso IsNot Nothing Then
            dtsTipoIngreso.Dispose()
            dtsTipoIngreso = Nothing
        End If
        Return _Respuesta
    End Function

    ''' <summary>
    ''' Handler of the accept button. It runs the quantity-limit check, then creaEtiqueta with the
    ''' typed quantity, which leads to the actual receipt. Session ImpresionIngreso is SI while that
    ''' runs and is removed afterwards along with conteoEtiquetas. A redirect inside the receipt
    ''' ends the request before these lines run.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim cEtiqueta As New GeneraEtiqueta_Class
        If Me.VerificaCantidadMaximaRecepcion() Then
            cEtiqueta.contadorArchivos = 1
            Session("ImpresionIngreso") = "SI"
            creaEtiqueta(CDbl(txtCantidad.Text))
        End If
        cEtiqueta.contadorArchivos = 0
        Session("conteoEtiquetas") = Nothing
        Session.Remove("conteoEtiquetas")
        Session("ImpresionIngreso") = Nothing
        Session.Remove("ImpresionIngreso")
    End Sub
    ''' <summary>
    ''' Runs the date and packing checks that come before a receipt and, when all pass, hands the
    ''' quantity to ValidaCantidad. It may first rewrite txtFechaCaducidad through ObtieneCaducidad,
    ''' even when ValidaCantidades then fails. Each failed check shows its own error, and both date
    ''' checks must pass.
    ''' </summary>
    Sub creaEtiqueta(ByVal cantidad As Double)
        Dim _Cantidad As Double = cantidad
        Dim _Continua As Boolean = False
        Dim _ContinuaFechaCad As Boolean = False
        ' Today's date and month are compared with the invoice date below.
        Dim fecha As Date = Date.Today
        Dim mesactual As Integer = DatePart(DateInterval.Month, fecha)
        Dim mesfac As Integer
        Dim errstr As String
        ' The subproject of the session's company decides where the expiry date comes from.
        Dim subproyecto As String = Common_Class.ObtieneSubProyecto(Session("Cia"))
        ' For one specific subproject with a supplier lot entered, the last three characters of
        ' that lot go to ObtieneCaducidad instead of the typed expiry: AB12345 gives 345. A lot
        ' shorter than three characters, such as 12, is passed whole because Math.Max keeps the
        ' start index at 0.
        If txtLoteProveedor.Text.Trim <> Nothing And subproyecto = "daldavan" Then
            Dim lpro As String = txtLoteProveedor.Text.Trim
            lpro = lpro.Substring(Math.Max(lpro.Length - 3, 0))
            txtFechaCaducidad.Text = General_Module.ObtieneCaducidad(lpro, txtProductoID.Text.Trim)
        Else
            ' Otherwise a typed expiry is passed through ObtieneCaducidad with the product id and
            ' replaced by its result.
            If txtFechaCaducidad.Text.Trim <> Nothing Then
                txtFechaCaducidad.Text = General_Module.ObtieneCaducidad(txtFechaCaducidad.Text, txtProductoID.Text.Trim)
            End If
        End If
        If ValidaCantidades() Then
            ' Invoice date: not requested or left empty passes. Otherwise it must pass
            ' ValidaFecha, and a user whose EsSupervisor flag is NO may only use the current month
            ' of the current year, so the same month of last year is refused.
            If txtSolicitaFechaFactura.Text = "NO" Then
                _Continua = True
            ElseIf txtFechaFactura.Text.Trim = Nothing Then
                _Continua = True
            Else
                _Continua = General_Module.ValidaFecha(txtFechaFactura.Text.Trim)
                If _Continua Then
                    If txtEsSupervisor.Text = "NO" Then
                        ' CDate parses the invoice text only after ValidaFecha has accepted it.
                        mesfac = DatePart(DateInterval.Month, CDate(txtFechaFactura.Text.Trim))
                        If mesactual = mesfac AndAlso DatePart(DateInterval.Year, fecha) = DatePart(DateInterval.Year, CDate(txtFechaFactura.Text.Trim)) Then
                            _Continua = True
                        Else
                            _Continua = False
                            Common_Class.DisplayError(Me, "La fecha de la factura solo es permitida en el mes corriente. Llame a un supervisor", False)
                        End If
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de factura es incorrecto", False)
                End If
            End If

            ' Expiry date: not requested passes. Empty passes only when VerificaFechaCaducidad is
            ' SI; otherwise, including OB, it asks for the date. A typed date must pass
            ' ValidaFecha and, for SI or OB, ValidaDiasCaducidad against DiasCaducidad, whose
            ' error text is shown on failure.
            If txtSolicitaFechaCaducidad.Text = "NO" Then
                _ContinuaFechaCad = True
            ElseIf txtFechaCaducidad.Text.Trim = Nothing Then
                If Me.txtVerificaFechaCaducidad.Text = "SI" Then
                    _ContinuaFechaCad = True
                Else
                    Common_Class.DisplayError(Me, "Debe indicar la fecha de caducidad", False)
                End If
            Else
                _ContinuaFechaCad = General_Module.ValidaFecha(txtFechaCaducidad.Text.Trim)
                If _ContinuaFechaCad = True Then
                    _ContinuaFechaCad = True
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecto", False)
                End If
                If (_ContinuaFechaCad = True AndAlso (Me.txtVerificaFechaCaducidad.Text = "SI" Or Me.txtVerificaFechaCaducidad.Text = "OB")) Then
                    If Not General_Module.ValidaDiasCaducidad(Me.txtFechaCaducidad.Text, CInt(Me.txtDiasCaducidad.Text), errstr) Then
                        _ContinuaFechaCad = False
                        Common_Class.DisplayError(Me, errstr, False)
                    End If
                End If
            End If
            ' Both flags start False and only the branches above set them True, so any failed or
            ' unhandled path blocks the receipt.
            If _Continua And _ContinuaFechaCad Then
                ' ValidaCantidad checks the box multiple and then calls ControlaIngreso.
                Call ValidaCantidad(_Cantidad)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new warehouse choice reloads the configuration and location for that warehouse.
    ''' </summary>
    Private Sub ddlBodega_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlBodega.SelectedIndexChanged
        Call ConfiguracionIngresoOtraBodega()
    End Sub

    ''' <summary>
    ''' The choice is copied into a hidden box because the receipt methods read txtIDEstadoCalidad,
    ''' not the dropdown.
    ''' </summary>
    Private Sub ddlEstadoCalidad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlEstadoCalidad.SelectedIndexChanged
        txtIDEstadoCalidad.Text = ddlEstadoCalidad.SelectedValue
    End Sub

    ''' <summary>
    ''' The receipt methods read txtIDTipoContenedor, so the choice is copied there.
    ''' </summary>
    Private Sub ddlTipoContenedor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipoContenedor.SelectedIndexChanged
        txtIDTipoContenedor.Text = ddlTipoContenedor.SelectedValue
    End Sub

    ''' <summary>
    ''' The receipt methods convert txtIDArmado when SolicitaArmado is SI, so the chosen armado is
    ''' copied there.
    ''' </summary>
    Private Sub ddlArmado_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlArmado.SelectedIndexChanged
        txtIDArmado.Text = ddlArmado.SelectedValue
    End Sub
End Class
