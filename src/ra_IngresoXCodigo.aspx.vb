' Runs a mobile receiving flow. The operator enters an anden number, scans product or box codes to
' build a count for each product, and then posts those counts as receipts against the pending
' lines of inbound documents. Four mobile forms are switched through ActiveForm: the anden prompt,
' the product prompt, the error form and the no-access form. The current step is kept outside the
' session as per-user variables, read and written through VariablesRF_Class, mainly "URL" and
' "FormaActual". Scans build up in numbered variable slots such as IDProducto1 and Cantidad1,
' which cmdRecibirProducto later walks, sending each matching document row to RecibeCompleto.
' Finishing or cancelling deletes all of the user's variables and then reloads the page or returns
' to the menu.
Imports System.Web.UI
Imports System.Web.UI.MobileControls

Public Class ra_IngresoXCodigo
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' The four forms are the steps of the flow, and each has one panel. Controls inside a panel
    ''' are not declared as fields, so the handlers reach them with Content.FindControl by name. If
    ''' a control is renamed in the markup, that lookup returns Nothing and the first use of its
    ''' Text fails.
    ''' </summary>
    Protected WithEvents frmSolAnden As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSolAnden As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific3 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents frmSolProducto As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSolProducto As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific1 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents frmError As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents PanelError As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific4 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents frmNoAcceso As Global.System.Web.UI.MobileControls.Form
    Protected WithEvents PanelNoAcceso As Global.System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific5 As Global.System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents StyleSheet1 As Global.System.Web.UI.MobileControls.StyleSheet

    ''' <summary>
    ''' The setup runs only on the first request. On a postback the button handlers pick the form,
    ''' and only the styling at the end runs here. The order is: check permission, follow any
    ''' unfinished process stored elsewhere, claim "URL" for this page, check the bodega, then
    ''' restore or start the step.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim objVariablesRF As New VariablesRF_Class
        If Not (Page.IsPostBack) Then
            If ValidaPermisos(True) Then
                With objVariablesRF
                    .SeleccionaProceso(Me.User.Identity.Name, "URL")
                    ' A stored URL that names another page means the user left a process
                    ' unfinished there, so the user is sent back to it. An empty stored value, or
                    ' this page's own path, falls through.
                    If Not .Err And Not .Valor = Nothing AndAlso Not (.Valor = "/LORSANIX/Radio/Ingreso/ra_IngresoXCodigo.aspx") Then
                        RedirectToMobilePage(.Valor)
                    End If
                    ' Storing this page as "URL" lets _errorResume and _ValidaForma later
                    ' recognise that the user is inside this page.
                    .Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Ingreso/ra_IngresoXCodigo.aspx")
                    ' _usuarioBodega stores IDBodega, which the anden handler needs. It also syncs
                    ' the role between the session and the stored variables, and on failure it
                    ' fills the error label.
                    If _usuarioBodega() Then
                        .SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                        ' A stored step means the user is returning mid-process, for example after
                        ' reloading the page, so that form is reopened. With no stored step, the
                        ' flow starts at the anden prompt and records that step.
                        If Not (.Err) Then
                            _ActivaPantalla(.Valor)
                            ' errorResume reads FormaActual again. Unlike _ActivaPantalla, it also
                            ' handles "Menu" by clearing the user's variables and leaving the
                            ' page.
                            errorResume()
                        Else
                            .Escribe(Me.User.Identity.Name, "FormaActual", "frmSolAnden")
                            ActiveForm = frmSolAnden
                        End If
                    Else
                        ' Recording "Menu" means that pressing accept on the error form goes
                        ' through _errorResume and _ActivaForma to _goBack. That clears the user's
                        ' variables and returns to the menu instead of retrying.
                        .Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    End If
                End With
            Else
                ' ValidaPermisos has already written the message into the no-access label.
                ActiveForm = frmNoAcceso
            End If
        End If
        ' This runs on every request, postbacks included, so whichever form the handlers chose is
        ' styled before it renders.
        AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' Checks that the entered anden has at least one transport reception in the user's bodega,
    ''' stores that reception, and moves the stored step to the product prompt.
    ''' </summary>
    Public Sub cmdAceptaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDAnden As TextBox = PanelSolAnden.Content.FindControl("txtIDAnden")
        Dim oRecepcionTransporte As New RecepcionTransporte_Class
        Dim cuantos As Long
        Dim objVariablesRF As New VariablesRF_Class
        ' On a mismatch, controlDePantallas has already written the out-of-sequence text into
        ' lblErrorMsg. Setting frmError here shows that text, and accepting it returns to the
        ' stored step.
        If controlDePantallas("frmSolAnden") Then
            If IsNumeric(txtIDAnden.Text) Then
                With oRecepcionTransporte
                    ' IDBodega comes from the per-user variable written by _usuarioBodega during
                    ' Page_Load, not from the session.
                    .IDBodega = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                    .IDAnden = txtIDAnden.Text
                    ' The reception rows for the anden are counted first. A count of zero gets its
                    ' own message rather than a failed selection.
                    cuantos = .CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
                    If Not (.Err) Then
                        If cuantos > 0 Then
                            ' SeleccionaXAnden fills IDRecepcionTransporte. The product step uses
                            ' that id to look up the document lines of this reception.
                            .SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                            If Not (.Err) Then
                                ' These three writes hand off to the product step. Writing
                                ' FormaActual as frmSolProducto is what lets cmdAceptaProducto and
                                ' cmdCancelaProducto pass controlDePantallas.
                                objVariablesRF.Escribe(Me.User.Identity.Name, "IDAnden", txtIDAnden.Text)
                                objVariablesRF.Escribe(Me.User.Identity.Name, "IDRecepcionTransporte", .IDRecepcionTransporte)
                                objVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolProducto")
                                ActiveForm = frmSolProducto
                            Else
                                ActiveForm = frmError
                                lblErrorMsg.Text = .ErrorStr
                            End If
                        Else
                            ActiveForm = frmError
                            lblErrorMsg.Text = "No hay documento(s) asociado(s) al anden seleccionado"
                        End If
                    Else
                        ActiveForm = frmError
                        lblErrorMsg.Text = .ErrorStr
                    End If
                End With
            Else
                lblErrorMsg.Text = "El anden debe ser numerico"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        ' The box is cleared on every outcome, so the next entry starts empty.
        txtIDAnden.Text = Nothing
        objVariablesRF = Nothing
        oRecepcionTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Leaving from the anden prompt deletes all of the user's variables and returns to the menu.
    ''' Nothing has been stored for a reception yet at this point.
    ''' </summary>
    Public Sub cmdCancelaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmSolAnden") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Each accepted scan adds to the running quantity of the scanned product's slot. A plain
    ''' product code adds one unit; a DUN14 box code adds the box's units. The scan is accepted only
    ''' while the total stays within the pending quantity of the first matching document line. Only
    ''' per-user variables change here; no receipt is posted.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDProducto As TextBox = PanelSolProducto.Content.FindControl("txtIDProducto")
        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim objVariablesRF As New VariablesRF_Class
        Dim oProducto As New Producto_Class
        Dim oArmado As New Armado_Class
        Dim bDun14 As Boolean = False
        Dim dCantidad As Double
        Dim sTmp As String
        Dim iNumProductos As Integer = 0
        Dim Producto As Integer = 0
        Dim i As Integer
        Dim dsResulCUP As DataSet
        Dim bExisteProducto As Boolean = False
        If controlDePantallas("frmSolProducto") Then
            ' ValidaProducto takes the company from Session("Cia") and resolves the scanned text
            ' into a product id, returned in sTmp. It sets bDun14 when the text is a box code, and
            ' in that case the raw text is used below as the DUN14.
            If oProducto.ValidaProducto(Me.Session("Cia"), txtIDProducto.Text, sTmp, bDun14) Then
                oRecepcionDoctoIngreso.IDRecepcionTransporte = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRecepcionTransporte")
                oRecepcionDoctoIngreso.IDProducto = sTmp
                ' Selecting by reception and product confirms that the product is on a document at
                ' this anden. Only row 0 of the result is used below.
                dsResulCUP = oRecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionXProducto)
                If Not (oRecepcionDoctoIngreso.Err) Then
                    If dsResulCUP.Tables.Count > 0 Then
                        If dsResulCUP.Tables(0).Rows.Count > 0 Then
                            ' The slot table works like this: NumeroDeProductos holds the count n,
                            ' and IDProducto1 through IDProducto n hold the product in each slot.
                            ' The same product always maps to the same slot, so repeated scans add
                            ' to one Cantidad value.
                            objVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "NumeroDeProductos")
                            If IsNumeric(objVariablesRF.Valor) Then
                                iNumProductos = objVariablesRF.Valor
                            End If
                            If iNumProductos > 0 Then
                                ' This is a linear search over the slots, and the first slot
                                ' holding the product wins.
                                For i = 1 To iNumProductos
                                    If objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto" & i.ToString) = sTmp Then
                                        Producto = i
                                        Exit For
                                    End If
                                Next
                                ' If the product was not found, a new slot is appended. For
                                ' example, with NumeroDeProductos at 2 and a new product, slot 3
                                ' is created and the count becomes 3. The slot is written before
                                ' the quantity check below, so it stays registered even when that
                                ' check rejects the scan.
                                If Producto = 0 Then
                                    iNumProductos += 1
                                    Producto = iNumProductos
                                    objVariablesRF.Escribe(Me.User.Identity.Name, "NumeroDeProductos", iNumProductos)
                                    objVariablesRF.Escribe(Me.User.Identity.Name, "IDProducto" & iNumProductos.ToString, sTmp)
                                End If
                            Else
                                ' If the count is missing, non-numeric or zero, this product
                                ' becomes slot 1 and the count is set to 1, which starts a fresh
                                ' table.
                                Producto = 1
                                iNumProductos += 1
                                objVariablesRF.Escribe(Me.User.Identity.Name, "NumeroDeProductos", 1)
                                objVariablesRF.Escribe(Me.User.Identity.Name, "IDProducto1", sTmp)
                            End If
                            ' This is the slot's running total so far; the branch below adds
                            ' either the box's units or one.
                            dCantidad = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "Cantidad" & Producto.ToString)
                            If bDun14 Then 'Entonces se lee una caja
                                oArmado.DUN14 = txtIDProducto.Text
                                ' The armado lookup by DUN14 supplies UnidadXCaja, the number of
                                ' units one box scan adds.
                                oArmado.SeleccionaProceso(Armado_Class.TipoConsulta.PorDUN14)
                                If Not (oArmado.Err) Then
                                    dCantidad += oArmado.UnidadXCaja
                                    bExisteProducto = True
                                Else
                                    ' When the box lookup fails, bExisteProducto stays False, so
                                    ' the quantity is not stored.
                                    lblErrorMsg.Text = oArmado.ErrorStr
                                    ActiveForm = frmError
                                End If
                            Else
                                bExisteProducto = True
                                dCantidad += 1
                            End If
                            If bExisteProducto Then
                                ' The total is compared against CantidadPendiente of the first row
                                ' only. For example, with 10 pending and a box of 6 units, the
                                ' first box gives 0+6=6 and is stored. The second gives 12, which
                                ' is more than 10, so it is rejected and the stored 6 stays.
                                If dCantidad <= dsResulCUP.Tables(0).Rows(0)("CantidadPendiente") Then
                                    ' The line ids and the DistribucionIngreso flag from row 0 are
                                    ' stored per slot, so cmdRecibirProducto can rebuild its query
                                    ' without the product. Each accepted scan overwrites them.
                                    objVariablesRF.Escribe(Me.User.Identity.Name, "Cantidad" & Producto.ToString, dCantidad.ToString)
                                    objVariablesRF.Escribe(Me.User.Identity.Name, "IDDocumentoIngreso" & Producto.ToString, CStr(dsResulCUP.Tables(0).Rows(0)("IDDocumentoIngreso")))
                                    objVariablesRF.Escribe(Me.User.Identity.Name, "IDDetalleIngreso" & Producto.ToString, CStr(dsResulCUP.Tables(0).Rows(0)("IDDetalleIngreso")))
                                    objVariablesRF.Escribe(Me.User.Identity.Name, "DistribucionIngreso" & Producto.ToString, CStr(dsResulCUP.Tables(0).Rows(0)("DistribucionIngreso")))
                                    ' Staying on frmSolProducto lets the operator keep scanning.
                                    ActiveForm = frmSolProducto
                                Else
                                    lblErrorMsg.Text = "La cantidad es mayor a la requerida del producto: " & sTmp
                                    ActiveForm = frmError
                                End If
                            End If
                        Else
                            lblErrorMsg.Text = "El Anden no contiene un documento de ingreso con el producto " & sTmp & " pendiente de recibir"
                            ActiveForm = frmError
                        End If
                    Else
                        lblErrorMsg.Text = "El Anden no contiene un documento de ingreso con el producto " & sTmp & " pendiente de recibir"
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = oRecepcionDoctoIngreso.ErrorStr
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "El producto es incorrecto o no existe"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        ' The scan box is cleared whatever the outcome, so the next scan starts empty.
        txtIDProducto.Text = Nothing
        oArmado = Nothing
        oProducto = Nothing
        objVariablesRF = Nothing
        oRecepcionDoctoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Posts every slot's stored quantity. For each slot it loads the document line, plus one row
    ''' per destination when the line is distributed. It splits the quantity across those rows,
    ''' calls RecibeCompleto for each row, and writes the remaining quantity back after each
    ''' success.
    ''' </summary>
    Public Sub cmdRecibirProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim objVariablesRF As New VariablesRF_Class
        Dim oDataBase As New DBNew_Class
        Dim dtResultado As DataTable
        Dim ProductoRecibir As Integer = 0
        Dim sCommand As String
        Dim sIDDetalleIngreso As String
        Dim sIDEstadoCalidad As String
        Dim dCantidad As Double
        Dim sLoteFabricante As String
        Dim sLoteProveedor As String
        Dim sFacturaOriginal As String
        Dim iNumeroPartidaOriginal As Integer
        Dim dFechaFactura As Date
        Dim dFechaCaducidad As Date
        Dim sObservacion As String
        Dim sVerificacionAutomatica As String
        Dim sUbicacionAutomatica As String
        Dim sConfirmacionAutomatica As String
        Dim iIDNivelImpresionEtiqueta As Integer
        Dim iIDTipoContenedor As Integer
        Dim lCajaXConjunto As Long
        Dim dUnidadXCaja As Double
        Dim IDDestino As String = Nothing
        Dim oRecibirProducto As Integer = -1
        Dim iIDBodega, iIDAnden As Long
        Dim oIDDocumentoIngreso As String
        Dim bRegreso As Boolean = False
        Dim bFallo As Boolean = False

        ' NumeroDeProductos bounds the slot loop. If it is missing or non-numeric, nothing is
        ' posted and bRegreso stays False, so the form does not change.
        objVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "NumeroDeProductos")

        Dim DistribucionIngreso As String
        If IsNumeric(objVariablesRF.Valor) Then
            Dim NumeroProducto As Integer
            Dim dCantidadProducto As Double
            For NumeroProducto = 1 To objVariablesRF.Valor
                DistribucionIngreso = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "DistribucionIngreso" & NumeroProducto.ToString)
                ' IDAnden and IDBodega are the same for every slot; RecibeCompleto uses them to
                ' find the anden's ubicacion.
                iIDAnden = CLng(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDAnden"))
                iIDBodega = CLng(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                oIDDocumentoIngreso = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDDocumentoIngreso" & NumeroProducto.ToString)
                dCantidadProducto = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "Cantidad" & NumeroProducto.ToString)
                ' For a distributed line ("SI"), the query returns one row per destination.
                ' Cantidad is that destination's pending quantity and CantidadDetalle is the whole
                ' line's pending quantity. Rows come in ascending D.IDPrioridad order, which is
                ' the order the loop fills them.
                If DistribucionIngreso = "SI" Then
                    sCommand = "SELECT DI.IDDetalleIngreso, ISNULL(DI.IDEstadoCalidad,ISNULL(CPI.IDEstadoCalidad,CI.IDEstadoCalidad))IDEstadoCalidad,  "
                    sCommand &= "     DistI.LoteFabricante, DistI.LoteProveedor, DI.NumeroPartidaOriginal, "
                    sCommand &= "	    DI.FacturaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.Observacion, "
                    sCommand &= "     DistI.CantidadPedida-IsNull(DistI.CantidadRecibida,0)Cantidad,"
                    sCommand &= "     DI.CantidadPedida-IsNull(DI.CantidadRecibida,0)CantidadDetalle,"

                    sCommand &= "	    ISNULL(CPI.VerificacionAutomatica,CI.VerificacionAutomatica)VerificacionAutomatica, "
                    sCommand &= "	    ISNULL(CPI.UbicacionAutomatica,CI.UbicacionAutomatica)UbicacionAutomatica, "
                    sCommand &= "	    ISNULL(CPI.ConfirmacionAutomatica,CI.ConfirmacionAutomatica)ConfirmacionAutomatica, "
                    sCommand &= "	    ISNULL(CPI.IDNivelImpresion,CI.IDNivelImpresion)IDNivelImpresionEtiqueta, "
                    sCommand &= "	    ISNULL(CPI.IDTipoContenedor,CI.IDTipoContenedor)IDTipoContenedor, "
                    sCommand &= "	    DI.CajaXConjunto, DI.UnidadXCaja, ISNULL(CPI.SolicitaArmado,CI.SolicitaArmado)SolicitaArmado,"
                    sCommand &= "     DistI.IDDestino"
                    sCommand &= " FROM DocumentoIngreso DocI(NOLOCK)"
                    ' ConfiguracionIngreso is joined by bodega, company and ingreso type.
                    ' ConfiguracionProductoIngreso is a LEFT JOIN by product, so the ISNULL pairs
                    ' in the select list take product-level settings when present and fall back to
                    ' the general ones.
                    sCommand &= "	    INNER JOIN DetalleIngreso DI(NOLOCK)ON DocI.IDDocumentoIngreso=DI.IDDocumentoIngreso And DocI.IDCompania=DI.IDCompania"
                    sCommand &= "	    INNER JOIN DistribucionIngreso DistI(NOLOCK)ON DI.IDDocumentoIngreso=DistI.IDDocumentoIngreso And DocI.IDBodega=DistI.IDBodega And DI.IDDetalleIngreso=DistI.IDDetalleIngreso"
                    sCommand &= "     INNER JOIN Destino D(NOLOCK)ON DistI.IDDestino=D.IDDestino"
                    sCommand &= "	    INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON DocI.IDBodega=CI.IDBodega AND DocI.IDCompania=CI.IDCompania And DocI.IDTipoIngreso=CI.IDTipoIngreso "
                    sCommand &= "	    LEFT JOIN ConfiguracionProductoIngreso CPI(NOLOCK)ON DocI.IDBodega=CPI.IDBodega AND DocI.IDCompania=CPI.IDCompania And DI.IDProducto=CPI.IDProducto"
                    ' Single quotes in the document id are doubled inside the literal. The detail
                    ' id goes through Val, so only its leading number reaches the SQL. Bodega and
                    ' company are appended as plain values.
                    sCommand &= " WHERE DocI.IDDocumentoIngreso='" & Replace(oIDDocumentoIngreso, "'", "''") & "'"
                    sCommand &= "	    AND DocI.IDBodega=" & iIDBodega
                    sCommand += "	    AND DocI.IDCompania=" & Me.Session("Cia")
                    ' Only lines in IDEstadoIngreso 1 or 2 are returned. A line in any other state
                    ' yields no rows, and the slot is skipped.
                    sCommand &= "	    AND DI.IDEstadoIngreso IN (1,2)"
                    sCommand &= "	    AND DI.IDDetalleIngreso = " & Val(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDDetalleIngreso" & NumeroProducto.ToString))
                    sCommand &= "	ORDER BY D.IDPrioridad"
                Else
                    ' For a non-distributed line, the query returns one row for the line.
                    ' IDDestino is NULL and there is no CantidadDetalle column, which the branch
                    ' at the split never reads in this case.
                    sCommand = "SELECT DI.IDDetalleIngreso, ISNULL(DI.IDEstadoCalidad,ISNULL(CPI.IDEstadoCalidad,CI.IDEstadoCalidad))IDEstadoCalidad,  "
                    sCommand &= "     DI.LoteFabricante, DI.LoteProveedor, DI.NumeroPartidaOriginal, "
                    sCommand &= "	    DI.FacturaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.Observacion, "
                    sCommand &= "     DI.CantidadPedida-IsNull(DI.CantidadRecibida,0)Cantidad,"
                    sCommand &= "	    ISNULL(CPI.VerificacionAutomatica,CI.VerificacionAutomatica)VerificacionAutomatica, "
                    sCommand &= "	    ISNULL(CPI.UbicacionAutomatica,CI.UbicacionAutomatica)UbicacionAutomatica, "
                    sCommand &= "	    ISNULL(CPI.ConfirmacionAutomatica,CI.ConfirmacionAutomatica)ConfirmacionAutomatica, "
                    sCommand &= "	    ISNULL(CPI.IDNivelImpresion,CI.IDNivelImpresion)IDNivelImpresionEtiqueta, "
                    sCommand &= "	    ISNULL(CPI.IDTipoContenedor,CI.IDTipoContenedor)IDTipoContenedor, "
                    sCommand &= "	    DI.CajaXConjunto, DI.UnidadXCaja, ISNULL(CPI.SolicitaArmado,CI.SolicitaArmado)SolicitaArmado,"
                    sCommand &= "     NULL IDDestino"
                    sCommand &= " FROM DocumentoIngreso DocI(NOLOCK)"
                    sCommand &= "	    INNER JOIN DetalleIngreso DI(NOLOCK)ON DocI.IDDocumentoIngreso=DI.IDDocumentoIngreso And DocI.IDCompania=DI.IDCompania"
                    sCommand &= "	    INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON DocI.IDBodega=CI.IDBodega AND DocI.IDCompania=CI.IDCompania And DocI.IDTipoIngreso=CI.IDTipoIngreso "
                    sCommand &= "	    LEFT JOIN ConfiguracionProductoIngreso CPI(NOLOCK)ON DocI.IDBodega=CPI.IDBodega AND DocI.IDCompania=CPI.IDCompania And DI.IDProducto=CPI.IDProducto"
                    sCommand &= " WHERE DocI.IDDocumentoIngreso='" & Replace(oIDDocumentoIngreso, "'", "''") & "'"
                    sCommand &= "	    AND DocI.IDBodega=" & iIDBodega
                    sCommand += "	    AND DocI.IDCompania=" & Me.Session("Cia")
                    sCommand &= "	    AND DI.IDEstadoIngreso IN (1,2)"
                    sCommand &= "	    AND DI.IDDetalleIngreso = " & Val(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDDetalleIngreso" & NumeroProducto.ToString))
                End If
                dtResultado = oDataBase.ObtienConsulta(sCommand).Tables(0)
                ' A slot with no matching row, or with nothing left to receive, is skipped
                ' without a message.
                If dtResultado.Rows.Count > 0 AndAlso dCantidadProducto > 0 Then
                    ' ProductoRecibir indexes the same row the For Each is on. It is reset for
                    ' each slot and moved forward at the end of each pass.
                    ProductoRecibir = 0
                    Dim drRenglon As DataRow
                    For Each drRenglon In dtResultado.Rows
                        sIDDetalleIngreso = dtResultado.Rows(ProductoRecibir)("IDDetalleIngreso")
                        sIDEstadoCalidad = dtResultado.Rows(ProductoRecibir)("IDEstadoCalidad")
                        dCantidad = dtResultado.Rows(ProductoRecibir)("Cantidad")
                        ' Nullable columns become Nothing, which gives the type's default value
                        ' for the Date and Integer targets. IIf evaluates both branches, but
                        ' reading a DBNull column returns DBNull.Value rather than throwing.
                        sLoteFabricante = IIf(dtResultado.Rows(ProductoRecibir).IsNull("LoteFabricante"), Nothing, dtResultado.Rows(ProductoRecibir)("LoteFabricante"))
                        sLoteProveedor = IIf(dtResultado.Rows(ProductoRecibir).IsNull("LoteProveedor"), Nothing, dtResultado.Rows(ProductoRecibir)("LoteProveedor"))
                        sFacturaOriginal = IIf(dtResultado.Rows(ProductoRecibir).IsNull("FacturaOriginal"), Nothing, dtResultado.Rows(ProductoRecibir)("FacturaOriginal"))
                        dFechaFactura = IIf(dtResultado.Rows(ProductoRecibir).IsNull("FechaFactura"), Nothing, dtResultado.Rows(ProductoRecibir)("FechaFactura"))
                        iNumeroPartidaOriginal = IIf(dtResultado.Rows(ProductoRecibir).IsNull("NumeroPartidaOriginal"), Nothing, dtResultado.Rows(ProductoRecibir)("NumeroPartidaOriginal"))
                        dFechaCaducidad = IIf(dtResultado.Rows(ProductoRecibir).IsNull("FechaCaducidad"), Nothing, dtResultado.Rows(ProductoRecibir)("FechaCaducidad"))
                        sObservacion = IIf(dtResultado.Rows(ProductoRecibir).IsNull("Observacion"), Nothing, dtResultado.Rows(ProductoRecibir)("Observacion"))
                        ' These columns are read without null checks. The ISNULL calls in the
                        ' query already fell back to ConfiguracionIngreso for them.
                        sVerificacionAutomatica = dtResultado.Rows(ProductoRecibir)("VerificacionAutomatica")
                        sUbicacionAutomatica = dtResultado.Rows(ProductoRecibir)("UbicacionAutomatica")
                        sConfirmacionAutomatica = dtResultado.Rows(ProductoRecibir)("ConfirmacionAutomatica")
                        iIDNivelImpresionEtiqueta = dtResultado.Rows(ProductoRecibir)("IDNivelImpresionEtiqueta")
                        iIDTipoContenedor = dtResultado.Rows(ProductoRecibir)("IDTipoContenedor")
                        IDDestino = IIf(dtResultado.Rows(ProductoRecibir).IsNull("IDDestino"), Nothing, dtResultado.Rows(ProductoRecibir)("IDDestino"))
                        Dim sSolicitaArmado As String = dtResultado.Rows(ProductoRecibir)("SolicitaArmado")
                        ' Distributed split example: the slot quantity is 8, two destinations have
                        ' 5 and 10 pending, and the line has 15 pending. Row 1 receives 5, leaving
                        ' 3. Row 2 passes the check of CantidadDetalle against 3, and its 10 is
                        ' more than 3, so it receives 3. The remainder becomes 0 and the check at
                        ' the end of the loop stops it.
                        If DistribucionIngreso = "SI" Then
                            ' The line's own pending quantity must still cover what is left of the
                            ' scanned total. Otherwise this slot stops with an error before
                            ' anything more is posted for it.
                            If CDbl(dtResultado.Rows(ProductoRecibir)("CantidadDetalle")) >= dCantidadProducto Then
                                If dCantidad > dCantidadProducto Then
                                    dCantidad = dCantidadProducto
                                    dCantidadProducto = (dCantidadProducto - dCantidad).ToString
                                Else
                                    dCantidadProducto = (dCantidadProducto - dCantidad).ToString
                                End If
                            Else
                                lblErrorMsg.Text = "La cantidad es mayor a la requerida"
                                bFallo = True
                                ActiveForm = frmError
                                ' Exit For leaves only the row loop. The slot loop goes on to the
                                ' next slot, and bFallo keeps the error visible.
                                Exit For
                            End If
                        Else
                            ' A non-distributed line has one row, and it must cover the whole
                            ' scanned quantity, which is then posted in one call. For example,
                            ' with 10 pending and 6 scanned, 6 is posted and the remainder is 0.
                            If dCantidad >= dCantidadProducto Then
                                dCantidad = dCantidadProducto
                                dCantidadProducto = (dCantidadProducto - dCantidad).ToString
                            Else
                                lblErrorMsg.Text = "La cantidad es mayor a la requerida"
                                bFallo = True
                                ActiveForm = frmError
                                Exit For
                            End If
                        End If

                        ' SolicitaArmado picks the armado id passed down and sets defaults for
                        ' boxes per set and units per box when the line leaves them null. Example
                        ' with quantity 12 and both null: IGUALCANTIDAD and UXCIGUAL1 give 12
                        ' boxes of 1 unit. UXCYCXC1 gives 1 and 1. Any value not listed gives 1
                        ' box of 12 units. SI, NO, VARIABLE and SINORIGEN pass 0 for both.
                        Select Case sSolicitaArmado
                            Case "SI"
                                oRecibirProducto = -1
                                lCajaXConjunto = IIf(dtResultado.Rows(ProductoRecibir).IsNull("CajaXConjunto"), Nothing, dtResultado.Rows(ProductoRecibir)("CajaXConjunto"))
                                dUnidadXCaja = IIf(dtResultado.Rows(ProductoRecibir).IsNull("UnidadXCaja"), Nothing, dtResultado.Rows(ProductoRecibir)("UnidadXCaja"))
                            Case "NO"
                                oRecibirProducto = -1
                                lCajaXConjunto = IIf(dtResultado.Rows(ProductoRecibir).IsNull("CajaXConjunto"), Nothing, dtResultado.Rows(ProductoRecibir)("CajaXConjunto"))
                                dUnidadXCaja = IIf(dtResultado.Rows(ProductoRecibir).IsNull("UnidadXCaja"), Nothing, dtResultado.Rows(ProductoRecibir)("UnidadXCaja"))
                            Case "VARIABLE"
                                oRecibirProducto = -1
                                lCajaXConjunto = IIf(dtResultado.Rows(ProductoRecibir).IsNull("CajaXConjunto"), Nothing, dtResultado.Rows(ProductoRecibir)("CajaXConjunto"))
                                dUnidadXCaja = IIf(dtResultado.Rows(ProductoRecibir).IsNull("UnidadXCaja"), Nothing, dtResultado.Rows(ProductoRecibir)("UnidadXCaja"))
                            Case "IGUALCANTIDAD"
                                oRecibirProducto = -1
                                lCajaXConjunto = dCantidad
                                dUnidadXCaja = 1
                            ' This case and UXCIGUAL1 pass -1 as the armado id.
                            Case "UXCYCXC1"
                                oRecibirProducto = -1
                                lCajaXConjunto = IIf(dtResultado.Rows(ProductoRecibir).IsNull("CajaXConjunto"), 1, dtResultado.Rows(ProductoRecibir)("CajaXConjunto"))
                                dUnidadXCaja = IIf(dtResultado.Rows(ProductoRecibir).IsNull("UnidadXCaja"), 1, dtResultado.Rows(ProductoRecibir)("UnidadXCaja"))
                            Case "UXCIGUAL1"
                                oRecibirProducto = -1
                                lCajaXConjunto = IIf(dtResultado.Rows(ProductoRecibir).IsNull("CajaXConjunto"), dCantidad, dtResultado.Rows(ProductoRecibir)("CajaXConjunto"))
                                dUnidadXCaja = IIf(dtResultado.Rows(ProductoRecibir).IsNull("UnidadXCaja"), 1, dtResultado.Rows(ProductoRecibir)("UnidadXCaja"))
                            ' SINORIGEN is the only case that passes -2 as the armado id.
                            Case "SINORIGEN"
                                oRecibirProducto = -2
                                lCajaXConjunto = IIf(dtResultado.Rows(ProductoRecibir).IsNull("CajaXConjunto"), Nothing, dtResultado.Rows(ProductoRecibir)("CajaXConjunto"))
                                dUnidadXCaja = IIf(dtResultado.Rows(ProductoRecibir).IsNull("UnidadXCaja"), Nothing, dtResultado.Rows(ProductoRecibir)("UnidadXCaja"))
                            ' This branch does not set oRecibirProducto. It keeps its last value,
                            ' which every other branch sets to -1 or -2 and which starts at -1.
                            Case Else
                                lCajaXConjunto = IIf(dtResultado.Rows(ProductoRecibir).IsNull("CajaXConjunto"), 1, dtResultado.Rows(ProductoRecibir)("CajaXConjunto"))
                                dUnidadXCaja = IIf(dtResultado.Rows(ProductoRecibir).IsNull("UnidadXCaja"), dCantidad, dtResultado.Rows(ProductoRecibir)("UnidadXCaja"))
                        End Select

                        ' Inside RecibeCompleto only _flag is assigned; it comes back here as
                        ' bRegreso and decides whether the remainder is stored.
                        RecibeCompleto(iIDBodega, oIDDocumentoIngreso, sIDDetalleIngreso, sIDEstadoCalidad, dCantidad, sLoteFabricante, sLoteProveedor, sFacturaOriginal, dFechaFactura, iNumeroPartidaOriginal, dFechaCaducidad, sObservacion, sVerificacionAutomatica, sUbicacionAutomatica, sConfirmacionAutomatica, iIDNivelImpresionEtiqueta, iIDTipoContenedor, oRecibirProducto, lCajaXConjunto, dUnidadXCaja, IDDestino, iIDAnden, bRegreso)
                        If bRegreso Then
                            ' The remainder is written after each successful row. If a later row
                            ' fails, Cantidad for this slot holds only the quantity not yet
                            ' posted, which is what the next run of this handler reads.
                            objVariablesRF.Escribe(Me.User.Identity.Name, "Cantidad" & NumeroProducto.ToString, dCantidadProducto.ToString)
                        Else
                            ' On failure, RecibeCompleto has already switched to frmError and
                            ' shown the Ingreso message. The rest of this slot's rows are skipped.
                            bFallo = True
                            Exit For
                        End If
                        ProductoRecibir += 1
                        ' The loop stops once the scanned total is used up, so later destinations
                        ' in priority order receive nothing.
                        If dCantidadProducto <= 0 Then Exit For
                    Next
                End If
            Next
        End If
        ' bRegreso holds the result of the last RecibeCompleto call and bFallo marks any failure.
        ' When every receipt succeeded, the cancel handler clears the user's variables and reloads
        ' the page, but only while FormaActual is still frmSolProducto.
        If bRegreso And Not bFallo Then
            cmdCancelaProducto_Click(sender, e)
        End If
        objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Reached from the cancel button, or from cmdRecibirProducto after every receipt succeeded.
    ''' Either way it needs the stored step to be frmSolProducto.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objVariablesRF As New VariablesRF_Class
        If controlDePantallas("frmSolProducto") Then
            With objVariablesRF
                .IDUsuario = Me.User.Identity.Name
                ' This deletes every variable of the user, including URL, FormaActual and all
                ' product slots, so the reloaded page finds no unfinished process.
                .Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
            End With
            objVariablesRF = Nothing
            ' Response.Redirect ends the current response. Nothing after it runs, here or in a
            ' calling handler.
            Response.Redirect("/LORSANIX/Radio/Ingreso/ra_IngresoXCodigo.aspx")
        Else
            ActiveForm = frmError
        End If
        objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the user's variables before leaving, so no unfinished process stays recorded and the
    ''' next visit to this page starts over.
    ''' </summary>
    Private Sub _goBack()
        Dim objVariablesRF As New VariablesRF_Class
        objVariablesRF.IDUsuario = Me.User.Identity.Name
        objVariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
    End Sub

    ''' <summary>
    ''' Checks more than controlDePantallas does: the stored URL must also be this page. On failure
    ''' it only sets the out-of-sequence message and does not switch forms.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim objVariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim res As Boolean
        If objVariablesRF.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Ingreso/ra_IngresoXCodigo.aspx" Then
            With objVariablesRF
                .SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                If _pantalla <> .Valor Then
                    lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                    res = False
                Else
                    res = True
                End If
            End With
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            res = False
        End If
        objVariablesRF = Nothing
        Return res
    End Function

    ''' <summary>
    ''' Asks Seguridad_Class whether the user's session role has access to this menu option, using
    ''' the fixed arguments shown. The result is recorded as PermisoModulo "SI" or "NO". Page_Load
    ''' passes True, so only the first, short sentence of the message is shown from there.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim objSeguridad As New Seguridad_Class
        Dim lblMsgAcceso As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim objVariablesRF As New VariablesRF_Class
        Dim res As Boolean = False
        If Not objSeguridad.Valida(Me.User.Identity.Name, Me.Session("Rol"), 1, 8, 14, enumOpcionesMenu.Acceso) Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            objVariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            objVariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            res = True
        End If
        objVariablesRF = Nothing
        Return res
    End Function

    ''' <summary>
    ''' Maps a stored step name to its form. "Menu" leaves through _goBack. Any other name leaves
    ''' ActiveForm as it is, which on a postback from the error form keeps the error form showing.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSolAnden"
                ActiveForm = frmSolAnden
            Case "frmSolProducto"
                ActiveForm = frmSolProducto
            Case "Menu"
                _goBack()
            Case "frmError"
                ActiveForm = frmError
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Requires exactly one bodega row for the user; zero rows also take the "more than one bodega"
    ''' branch. It stores IDBodega for the anden handler and keeps the role in sync both ways: an
    ''' empty session role is restored from the stored IDRol, and otherwise IDRol is refreshed from
    ''' the session.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim IDUsuario As String = Me.User.Identity.Name
        Dim IDBodega As Long = 0
        Dim bExito As Boolean = True
        Dim UsuarioBodegaC As New UsuarioBodegaCompania_Class
        Dim dsUsuarioBodegas As DataSet
        Dim objVariablesRF As New VariablesRF_Class
        ' Cleared first, so a success leaves no old message in the shared error label.
        lblErrorMsg.Text = Nothing
        With UsuarioBodegaC
            .IDUsuario = IDUsuario
            dsUsuarioBodegas = .Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
            If Not (.Err) Then
                If dsUsuarioBodegas.Tables(0).Rows.Count = 1 Then
                    IDBodega = dsUsuarioBodegas.Tables(0).Rows(0).Item("IDBodega")
                    objVariablesRF.Escribe(Me.User.Identity.Name, "IDBodega", IDBodega.ToString)
                    ' RecibeCompleto and cmdAceptaNoAcceso read Session("Rol"), so restoring it
                    ' here lets the flow continue after the session has lost it.
                    If Me.Session("Rol") = Nothing Then
                        objVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                        If Not (objVariablesRF.Err) Then
                            Me.Session("Rol") = CLng(objVariablesRF.Valor)
                        Else
                            ' No stored IDRol either, so the user has to start a new session.
                            bExito = False
                        End If
                    Else
                        objVariablesRF.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                    End If
                    If Not bExito Then
                        lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    End If
                Else
                    bExito = False
                    lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                End If
            Else
                bExito = False
                lblErrorMsg.Text = .ErrorStr
            End If
        End With
        UsuarioBodegaC = Nothing
        objVariablesRF = Nothing
        If Not (dsUsuarioBodegas Is Nothing) Then
            dsUsuarioBodegas.Dispose()
            dsUsuarioBodegas = Nothing
        End If
        Return bExito
    End Function

    ''' <summary>
    ''' Only the anden prompt has a control to clear; any other name does nothing.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim txtIDAnden As TextBox = PanelSolAnden.Content.FindControl("txtIDAnden")
        Select Case NombreForma
            Case "frmSolAnden"
                txtIDAnden.Text = Nothing
            Case Else
        End Select
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Leaves the error form for the step recorded in the user's variables.
        _errorResume()
    End Sub

    ''' <summary>
    ''' A numeric role in the session means the session is still alive, so the user goes to the
    ''' menu. Otherwise the user goes to the timeout page.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If IsNumeric(Me.Session("Rol")) Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If
    End Sub

    ''' <summary>
    ''' If URL still names this page, _ActivaForma reopens the stored step, or leaves through
    ''' _goBack for "Menu". If URL names another page, the user is redirected there.
    ''' </summary>
    Private Sub _errorResume()
        Dim objVariablesRF As New VariablesRF_Class
        Dim Url As String
        Url = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
        If Url = "/LORSANIX/Radio/Ingreso/ra_IngresoXCodigo.aspx" Then
            objVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(objVariablesRF.Valor)
        Else
            RedirectToMobilePage(Url)
        End If
        objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Finds the anden's ubicacion, takes the role from the session, and lets TipoIngreso post the
    ''' receipt through a single Ingreso_Class instance. That instance's Err decides _flag. On error
    ''' it switches to frmError and shows the instance's message.
    ''' </summary>
    Private Sub RecibeCompleto( _
        ByRef _IDBodega As Long, _
        ByRef _IDDocumentoIngreso As String, _
        ByRef _IDDetalleIngreso As String, _
        ByRef _IDEstadoCalidad As String, _
        ByVal _Cantidad As Double, _
        ByRef _LoteFabricante As String, _
        ByRef _LoteProveedor As String, _
        ByRef _FacturaOriginal As String, _
        ByVal _FechaFactura As Date, _
        ByRef _NumeroPartidaOriginal As Integer, _
        ByRef _FechaCaducidad As Date, _
        ByRef _Observacion As String, _
        ByRef _VerificacionAutomatica As String, _
        ByRef _UbicacionAutomatica As String, _
        ByRef _ConfirmacionAutomatica As String, _
        ByRef _IDNivelImpresionEtiqueta As Integer, _
        ByRef _IDTipoContenedor As Integer, _
        ByRef _IDArmado As Integer, _
        ByRef _CajaXConjunto As Long, _
        ByRef _UnidadXCaja As Double, _
        ByRef _IDDestino As String, _
        ByRef _IDAnden As Long, _
        ByRef _flag As Boolean)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim oIngreso As New Ingreso_Class
        Dim sIDUsuario As String = Me.User.Identity.Name
        ' If the anden lookup fails, Ubicacion returns 0, and that 0 is what is passed on as the
        ' location.
        Dim IDUbicacion As Long = Ubicacion(_IDBodega, _IDAnden)
        Dim iIDRol As Integer = Me.Session("Rol")
        Dim iTipoMensaje As Integer
        TipoIngreso(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, sIDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, iIDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, oIngreso, iTipoMensaje, _VerificacionAutomatica, _UbicacionAutomatica, _ConfirmacionAutomatica, _IDDestino)
        If Not (oIngreso.Err) Then
            _flag = True
        Else
            _flag = False
            ActiveForm = frmError
            lblErrorMsg.Text = oIngreso.ErrorStr
        End If
        oIngreso = Nothing
    End Sub

    ''' <summary>
    ''' The three flags select one creation call. VerificacionAutomatica "NO" gives a plain detail
    ''' ingreso with message type 1. "SI" with UbicacionAutomatica "NO" gives verify only, type 2.
    ''' "SI" with "SI" and ConfirmacionAutomatica "NO" gives verify and locate, type 3; any other
    ''' confirmation value gives verify, locate and confirm, type 4. Other flag pairs call nothing.
    ''' Boxes per set is Integer here, so the Long passed by RecibeCompleto is narrowed.
    ''' </summary>
    Private Sub TipoIngreso( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, _
        ByVal _IDUsuario As String, _
        ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, _
        ByVal _IDArmado As Integer, _
        ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, _
        ByVal _FechaFactura As Date, _
        ByVal _FechaCaducidad As Date, _
        ByVal _Observacion As String, _
        ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, _
        ByVal _CajaXConjunto As Integer, _
        ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, _
        ByRef _TipoMensaje As Integer, _
        ByRef _VerificacionAutomatica As String, _
        ByRef _UbicacionAutomatica As String, _
        ByRef _ConfirmacionAutomatica As String, _
        ByRef _IDDestino As String)

        If _VerificacionAutomatica = "NO" Then '/ SI SE CREA UN INGRESO PERO NO UNO VERIFICADO
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, Nothing, Nothing, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja, Nothing)
            _TipoMensaje = 1
        End If
        ' The two conditions below cannot both be true with the one above, so at most one creation
        ' call runs even though the If blocks are separate.
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "NO" Then 'PERO CON VERIFICACION AUTOMATICA
            VerificaNoUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje, _IDDestino)
        End If
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "SI" Then
            If _ConfirmacionAutomatica = "NO" Then
                VerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje, _IDDestino)
            Else
                VerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje, _IDDestino)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A thin wrapper around CreaIngresoDetalleConVerifica. The Nothing arguments fill parameters
    ''' this page never supplies, and the wrapper records message type 2.
    ''' </summary>
    Private Sub VerificaNoUbica( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, _
        ByVal _IDUsuario As String, _
        ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, _
        ByVal _IDArmado As Integer, _
        ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, _
        ByVal _FechaFactura As Date, _
        ByVal _FechaCaducidad As Date, _
        ByVal _Observacion As String, _
        ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, _
        ByVal _CajaXConjunto As Integer, _
        ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, _
        ByRef _TipoMensaje As Integer, _
        Optional ByRef _IDDestino As String = Nothing)
        _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, Nothing, Nothing, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja)
        _TipoMensaje = 2
    End Sub

    ''' <summary>
    ''' A thin wrapper around CreaIngresoDetalleConVerificaUbica, with the same argument layout as
    ''' VerificaNoUbica, that records message type 3.
    ''' </summary>
    Private Sub VerificaUbica( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, _
        ByVal _IDUsuario As String, _
        ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, _
        ByVal _IDArmado As Integer, _
        ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, _
        ByVal _FechaFactura As Date, _
        ByVal _FechaCaducidad As Date, _
        ByVal _Observacion As String, _
        ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, _
        ByVal _CajaXConjunto As Integer, _
        ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, _
        ByRef _TipoMensaje As Integer, _
        Optional ByRef _IDDestino As String = Nothing)
        _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, Nothing, Nothing, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja)
        _TipoMensaje = 3
    End Sub

    ''' <summary>
    ''' A thin wrapper around CreaIngresoDetalleConVerificaUbicaConfirma. Like the plain call in
    ''' TipoIngreso, it passes a trailing Nothing, and it records message type 4.
    ''' </summary>
    Private Sub VerificaUbicaConfirma( _
        ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, _
        ByVal _IDUsuario As String, _
        ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, _
        ByVal _IDArmado As Integer, _
        ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, _
        ByVal _FechaFactura As Date, _
        ByVal _FechaCaducidad As Date, _
        ByVal _Observacion As String, _
        ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, _
        ByVal _CajaXConjunto As Integer, _
        ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, _
        ByRef _TipoMensaje As Integer, _
        Optional ByRef _IDDestino As String = Nothing)
        _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, Nothing, Nothing, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _CajaXConjunto, _UnidadXCaja, Nothing)
        _TipoMensaje = 4
    End Sub

    ''' <summary>
    ''' Looks up the ubicacion tied to the anden in the bodega. When the lookup reports an error the
    ''' function result is never assigned, so the caller gets the Long default of 0.
    ''' </summary>
    Private Function Ubicacion( _
        ByRef _IDBodega As Long, _
        ByRef _IDAnden As Long) As Long
        Dim oUbicacionAnden As New UbicacionAnden_Class
        oUbicacionAnden.IDBodega = _IDBodega
        oUbicacionAnden.IDAnden = _IDAnden
        oUbicacionAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)
        If Not (oUbicacionAnden.Err) Then
            Ubicacion = oUbicacionAnden.IDUbicacion
        End If
        oUbicacionAnden = Nothing
    End Function

    ''' <summary>
    ''' Page_Load calls this after _ActivaPantalla. It reads FormaActual and additionally handles
    ''' "Menu" by clearing the user's variables and redirecting. For "frmError" or any unknown value
    ''' the form stays as already set.
    ''' </summary>
    Private Sub errorResume()
        Dim objVariablesRF As New VariablesRF_Class
        objVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
        Select Case objVariablesRF.Valor
            Case "frmSolAnden"
                ActiveForm = frmSolAnden
            Case "frmSolProducto"
                ActiveForm = frmSolProducto
            Case "Menu"
                _goBack()
                Exit Sub
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Only the two input steps are mapped. "Menu", "frmError" and any unknown value leave
    ''' ActiveForm unchanged, which is why callers set their own fallback.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal _pantalla As String)
        Dim objVariablesRF As New VariablesRF_Class
        Select Case _pantalla
            Case "frmSolAnden"
                ActiveForm = frmSolAnden
            Case "frmSolProducto"
                ActiveForm = frmSolProducto
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Guard used by the anden and product accept and cancel handlers. It compares the stored
    ''' FormaActual with the step the posting button belongs to. On a mismatch it sets the
    ''' out-of-sequence message, moves to the stored step and returns False, and the caller then
    ''' shows frmError. Example: the user goes back to the anden prompt after advancing and presses
    ''' accept; the stored step is frmSolProducto, so the call returns False.
    ''' </summary>
    Private Function controlDePantallas(ByVal _pantalla As String) As Boolean
        Dim res As Boolean
        Dim objVariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        With objVariablesRF
            .SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> .Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                ' The stored step is activated first, so it is the form that accepting the error
                ' later resolves to. The caller then replaces it with the error form.
                _ActivaPantalla(.Valor)
                res = False
            Else
                res = True
            End If
        End With
        Return res
    End Function

End Class
