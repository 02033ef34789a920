' A server page records the receipt of a product into one warehouse location. The first load runs
' a chain of lookups: ConfiguracionIngreso, then UsuarioBodegaCompania, CriterioSurtido,
' NivelImpresion and, when box verification is on, UnidadProducto, BuscaArmado and
' ExistenciaInventario. Each step calls the next only on success, and a failure in the first four
' hides cmdAceptar. Their results are stored in text controls, so the accept handler can read the
' configuration back on postback. cmdAceptar then validates the adjustment reason, the dates and
' the quantity in that order before Ingreso posts the entry. Ingreso can also group several
' entries under one document kept in per-user stored variables.
Option Explicit On
Imports System
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls

Public Class ent_IngresoUbicacionRecepcionPartida
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Enum CondicionIngreso
        IngresoTotal = 1
    End Enum

    ''' <summary>
    ''' Loads the adjustment reason by the typed reason ID and class ID, then confirms that the
    ''' class held by the loaded record still equals the typed class. Both text boxes must hold
    ''' integers, because CInt throws on non-numeric text. The result is True only when the load
    ''' succeeds and the classes match; every other path shows an error and returns False.
    ''' </summary>
    Private Function ValidaMotivoAjuste() As Boolean
        Dim motivoajusteobj As New MotivoAjuste_Class
        Dim lblnOk As Boolean = False
        With motivoajusteobj
            .IDMotivoAjuste = CInt(txtIDMotivoAjuste.Text)
            .IDClaseMotivoAjuste = CInt(txtIDClaseMotivoAjuste.Text)
            .SeleccionaProceso()
            If Not .Err Then
                If .IDClaseMotivoAjuste = CDbl(txtIDClaseMotivoAjuste.Text) Then
                    lblnOk = True
                Else
                    Common_Class.DisplayError(Me, "El motivo de ajuste no corresponde a la clase de ajuste seleccionada", False)
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        motivoajusteobj = Nothing
        ValidaMotivoAjuste = lblnOk
    End Function
    ''' <summary>
    ''' Sends the given entry document through the default interface, using the
    ''' DocumentoIngresoExportacion exchange type; Ingreso calls it only after the entry succeeds
    ''' and only when ChkInterfazar is checked.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoIngreso As String)
        Dim conceptoobj As New Interfaz_Class
        conceptoobj.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, _IDDocumentoIngreso, Nothing)
    End Sub

    ''' <summary>
    ''' Saves the current warehouse, company, product and location for this user under keys built
    ''' from the page path plus a suffix (path + ".IDBodega", and so on), along with a marker
    ''' ".Ingreso" = "SI". Only the error flag left after the last write is checked, and a failure
    ''' shows a message without undoing the entry already posted.
    ''' </summary>
    Private Sub EscribeValores()
        Dim varpcobj As New VariablesPC_Class
        'Varpc con eje x, y = 0
        varpcobj.Escribe(User.Identity.Name, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtIDBodega.Text)
        varpcobj.Escribe(User.Identity.Name, Me.Page.Request.Url.AbsolutePath.ToString + ".IDCompania", txtIDCompania.Text)
        varpcobj.Escribe(User.Identity.Name, Me.Page.Request.Url.AbsolutePath.ToString + ".IDProducto", txtProductoID.Text)
        varpcobj.Escribe(User.Identity.Name, Me.Page.Request.Url.AbsolutePath.ToString + ".IDUbicacion", txtIDUbicacion.Text)
        varpcobj.Escribe(User.Identity.Name, Me.Page.Request.Url.AbsolutePath.ToString + ".Ingreso", "SI")
        If varpcobj.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Gathers every field of the form, converts it to its typed value and posts a single entry
    ''' through IngresoUbicacion_Class. Required numeric boxes (warehouse, company, location, entry
    ''' type, container type, quantity) are converted with CLng, CInt or CDbl with no check, so they
    ''' must already hold numbers. Optional boxes fall back to 0 or Date.MinValue when they are
    ''' empty.
    ''' </summary>
    Private Sub Ingreso()
        Dim ingresoubicacionobj As New IngresoUbicacion_Class
        Dim lngIDBodega As Long = CLng(txtIDBodega.Text)
        Dim lngIDCompania As Long = CLng(txtIDCompania.Text)
        Dim strIDUsuario As String = User.Identity.Name
        Dim intIDRol As Integer = CInt(Session("Rol"))
        Dim intIDTipoIngreso As Integer = CInt(txtIDTipoIngreso.Text)
        Dim strIDOrigen As String = txtIDOrigen.Text.Trim
        Dim lngIDUbicacion As Long = CLng(txtIDUbicacion.Text)
        Dim strIDProducto As String = txtProductoID.Text.Trim
        Dim intIDTipoContenedor As Integer = CInt(txtIDTipoContenedor.Text)
        Dim strIDEstadoCalidad As String = txtIDEstadoCalidad.Text.Trim
        Dim intIDArmado As Integer = 0
        Dim strLoteFabricante As String = txtLoteFabricante.Text.Trim
        Dim strLoteProveedor As String = txtLoteProveedor.Text.Trim
        Dim strFacturaOriginal As String = txtFacturaOriginal.Text.Trim
        Dim intNumeroPartidaOriginal As Integer = 0
        Dim dtmFechaFactura As Date = Date.MinValue
        Dim dtmFechaCaducidad As Date = Date.MinValue
        Dim dblCantidad As Double = CDbl(txtCantidad.Text)
        Dim strObservacion As String = txtObservacion.Text.Trim
        Dim intIDNivelImpresion As Integer = CInt(ddlNivelImpresion.SelectedValue)
        Dim strIDDestino As String = txtIDDestino.Text.Trim
        ' Pack sizes go through SSi before the numeric conversion; for armado modes such as
        ' IGUALCANTIDAD, refreshCampos and cmdAceptar have already overwritten these boxes.
        Dim intCajaXConjunto As Integer = CInt(SSi(txtCajaXConjunto.Text, Nothing, txtCajaXConjunto.Text))
        Dim dblUnidadXCaja As Double = CDbl(SSi(txtUnidadXCaja.Text, Nothing, txtUnidadXCaja.Text))
        Dim intIDClaseMotivoAjuste As Integer = 0
        Dim intIDMotivoAjuste As Integer = 0

        ' Stays Nothing unless grouping finds a stored document. Nothing makes the entry class
        ' start a new document.
        Dim strIDDocumentoIngreso As String = Nothing

        Dim varpcobj As New VariablesPC_Class
        Dim strSQL As String = Nothing
        Dim dbo As New DBNew_Class

        'Estado de calidad
        If txtSolicitaEstadoCalidad.Text = "SI" Then
            ' The dropdown choice replaces the configured default quality state only when the
            ' configuration asks the user for it.
            strIDEstadoCalidad = ddlEstadoCalidad.SelectedValue
        End If

        ' Reason IDs default to 0 when their boxes are empty or not numeric, so entries that do
        ' not use adjustment reasons still pass integers.
        If IsNumeric(txtIDClaseMotivoAjuste.Text) Then
            intIDClaseMotivoAjuste = CInt(txtIDClaseMotivoAjuste.Text)
        End If
        If IsNumeric(txtIDMotivoAjuste.Text) Then
            intIDMotivoAjuste = CInt(txtIDMotivoAjuste.Text)
        End If

        ' refreshCampos writes -1 or -2 here for the non-selectable armado modes. In the "SI" mode
        ' it clears the box, so the value stays 0 unless something fills the box again.
        If txtIDArmado.Text <> Nothing Then
            intIDArmado = CInt(txtIDArmado.Text)
        End If

        If txtNumeroPartidaOriginal.Text <> Nothing Then
            intNumeroPartidaOriginal = CInt(txtNumeroPartidaOriginal.Text)
        End If

        ' Dates are converted only when text is present. An empty box sends Date.MinValue, which
        ' cmdAceptar accepts as "no date given".
        If txtFechaFactura.Text.Trim <> Nothing Then
            dtmFechaFactura = General_Module.ConvierteFecha(txtFechaFactura.Text.Trim)
        End If

        If txtFechaCaducidad.Text.Trim <> Nothing Then
            dtmFechaCaducidad = General_Module.ConvierteFecha(txtFechaCaducidad.Text.Trim)
        End If

        ' For one particular subproject of the company, the supplier lot field carries both lots
        ' joined by a pipe; supplier "P1" and manufacturer "F1" become "P1|F1".
        If Common_Class.ObtieneSubProyecto(lngIDCompania) = "welvotor" Then
            strLoteProveedor = strLoteProveedor + "|" + strLoteFabricante
        End If

        ' With grouping on, the entry joins the document stored for this user under "Documento" if
        ' there is one. Otherwise it starts a new document and stores the origin, invoice date and
        ' invoice number for the entries that follow.
        If ChkAgrupar.Checked = True Then
            strIDDocumentoIngreso = varpcobj.ObtieneValor(User.Identity.Name, "Documento")
            If strIDDocumentoIngreso <> Nothing Then
                Dim intIDDetalleIngreso As Integer
                Try
                    ' The next detail number is one past the highest in the document: details 1 to
                    ' 3 give 4, and a document with no details gives isnull(NULL,0)+1 = 1.
                    strSQL = "Select isnull(max(IDDetalleIngreso),0) + 1 from DetalleIngreso where IDDocumentoIngreso='" + strIDDocumentoIngreso.Replace("'", "''") + "'"
                    intIDDetalleIngreso = CInt(dbo.ObtienePrimerDato(strSQL))
                Catch ex As Exception
                End Try
                ingresoubicacionobj.IngresoProductoUbicacion(lngIDBodega, lngIDCompania, strIDUsuario, intIDRol, intIDTipoIngreso, strIDOrigen, lngIDUbicacion, strIDProducto, intIDTipoContenedor, strIDEstadoCalidad, intIDArmado, strLoteFabricante, strLoteProveedor, strFacturaOriginal, intNumeroPartidaOriginal, dtmFechaFactura, dtmFechaCaducidad, dblCantidad, strObservacion, intIDNivelImpresion, strIDDocumentoIngreso, intIDDetalleIngreso, Nothing, strIDDestino, dblUnidadXCaja, intCajaXConjunto, intIDClaseMotivoAjuste, intIDMotivoAjuste)
            Else
                ' These values are what ChkAgrupar_CheckedChanged reads back to prefill the
                ' invoice fields of the next grouped entry.
                varpcobj.Escribe(User.Identity.Name, "Origen", txtIDOrigen.Text)
                varpcobj.Escribe(User.Identity.Name, "Fecha", txtFechaFactura.Text)
                varpcobj.Escribe(User.Identity.Name, "Factura", txtFacturaOriginal.Text)
                ' Uses the overload without a document ID or detail number, the same call as the
                ' ungrouped path, so a new document is created.
                ingresoubicacionobj.IngresoProductoUbicacion(lngIDBodega, lngIDCompania, strIDUsuario, intIDRol, intIDTipoIngreso, strIDOrigen, lngIDUbicacion, strIDProducto, intIDTipoContenedor, strIDEstadoCalidad, intIDArmado, strLoteFabricante, strLoteProveedor, strFacturaOriginal, intNumeroPartidaOriginal, dtmFechaFactura, dtmFechaCaducidad, dblCantidad, strObservacion, intIDNivelImpresion, Nothing, strIDDestino, dblUnidadXCaja, intCajaXConjunto, intIDClaseMotivoAjuste, intIDMotivoAjuste)
            End If
        Else
            ingresoubicacionobj.IngresoProductoUbicacion(lngIDBodega, lngIDCompania, strIDUsuario, intIDRol, intIDTipoIngreso, strIDOrigen, lngIDUbicacion, strIDProducto, intIDTipoContenedor, strIDEstadoCalidad, intIDArmado, strLoteFabricante, strLoteProveedor, strFacturaOriginal, intNumeroPartidaOriginal, dtmFechaFactura, dtmFechaCaducidad, dblCantidad, strObservacion, intIDNivelImpresion, Nothing, strIDDestino, dblUnidadXCaja, intCajaXConjunto, intIDClaseMotivoAjuste, intIDMotivoAjuste)
        End If

        ' Only a successful entry saves page variables, sends the interface and clears the stored
        ' grouping keys. On failure the stored document is kept, so a retry still joins the same
        ' group.
        If Not ingresoubicacionobj.Err Then
            EscribeValores()
            If ChkInterfazar.Checked = True Then
                If ChkAgrupar.Checked = True Then
                    strIDOrigen = varpcobj.ObtieneValor(User.Identity.Name, "Origen")
                End If
                Interfaz(ingresoubicacionobj.IDDocumentoIngreso)
                ' Deleting "Documento", "Fecha" and "Factura" after interfacing closes the group;
                ' the next grouped entry starts a new document.
                varpcobj.Elimina(User.Identity.Name, "Documento")
                varpcobj.Elimina(User.Identity.Name, "Fecha")
                varpcobj.Elimina(User.Identity.Name, "Factura")
            End If
            ' The success message carries the document ID that the entry class set during the
            ' call.
            Common_Class.DisplayMsg(Me, "Ingreso de producto a una ubicacion", "Ingreso de producto a una ubicacion con el documento ingreso " + ingresoubicacionobj.IDDocumentoIngreso + " completado con exito", True)
        Else
            Common_Class.DisplayError(Me, ingresoubicacionobj.ErrorStr, False)
        End If
        ingresoubicacionobj = Nothing
    End Sub

    ''' <summary>
    ''' Branches on the PesarProducto and Pesar settings loaded during the first page load; each
    ''' branch ends in Ingreso.
    ''' </summary>
    Private Sub ControlaIngreso()
        If txtPesarProducto.Text = "SI" Then
            If txtPesar.Text = "SI" Then
                Ingreso()
            Else
                Ingreso()
            End If
        Else
            Ingreso()
        End If
    End Sub

    ''' <summary>
    ''' Last quantity check before posting. With VerificacionConCajas = "NO" any quantity is
    ''' accepted. Otherwise the quantity must be a non-zero multiple of units per box: 24 with 6 per
    ''' box passes (24 mod 6 = 0), 25 is rejected, and a zero pack size is rejected before the Mod,
    ''' which avoids a division by zero.
    ''' </summary>
    Private Sub ValidaCantidad()
        Dim dblCantidad As Double = CDbl(txtCantidad.Text)

        If txtVerificacionConCajas.Text = "NO" Then
            ControlaIngreso()
        Else
            Dim dblUnidadXCaja As Double = CDbl(txtUnidadXCaja.Text)

            ' Converting to Decimal before Mod keeps fractional pack sizes exact: 0.3 Mod 0.1
            ' gives 0 in Decimal but a non-zero remainder in Double.
            If dblUnidadXCaja <> 0 AndAlso CDec(dblCantidad) Mod CDec(dblUnidadXCaja) = 0 Then
                ControlaIngreso()
            Else
                Common_Class.DisplayError(Me, "La cantidad a ingresar debe ser un multiplo de unidad x caja que es " + CStr(dblUnidadXCaja), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the quality-state dropdown from the string-keyed catalog; refreshCampos calls it only
    ''' when the configuration asks for a quality state.
    ''' </summary>
    Private Sub LlenaComboEstadoCalidad()
        Dim estadocalidadobj As New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)
        estadocalidadobj.CargaComboDB(ddlEstadoCalidad)
        If estadocalidadobj.Err Then
            Common_Class.DisplayError(Me, estadocalidadobj.ErrorStr, False)
        End If
        estadocalidadobj = Nothing
    End Sub

    Private Sub LlenaComboTipoContenedor()
        Dim tipocontenedorobj As New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
        tipocontenedorobj.CargaComboDB(ddlTipoContenedor)
        If tipocontenedorobj.Err Then
            Common_Class.DisplayError(Me, tipocontenedorobj.ErrorStr, False)
        End If
        tipocontenedorobj = Nothing
    End Sub

    ''' <summary>
    ''' Loads into the dropdown the armado options assigned to the current company, product and
    ''' origin. The company text goes through CDbl before CInt, so a value such as "3.0" still
    ''' converts.
    ''' </summary>
    Private Sub LlenaComboArmado()
        Dim armadoorigenobj As New ArmadoOrigen_Class
        armadoorigenobj.IDCompania = CInt(CDbl(txtIDCompania.Text))
        armadoorigenobj.IDProducto = txtProductoID.Text.Trim
        armadoorigenobj.IDOrigen = txtIDOrigen.Text.Trim
        armadoorigenobj.CargaComboDB(ddlArmado)
        If armadoorigenobj.Err Then
            Common_Class.DisplayError(Me, armadoorigenobj.ErrorStr, False)
        End If
        armadoorigenobj = Nothing
    End Sub

    ''' <summary>
    ''' Shows or collapses each optional input according to the Solicita* flags copied from the
    ''' configuration. "SI" and "OB" both show a field; any other value collapses the field with
    ''' CambioTamano(…, 1, 1) and hides its label. It also writes the armado marker and pack sizes
    ''' that Ingreso later reads.
    ''' </summary>
    Private Sub refreshCampos()
        If txtSolicitaEstadoCalidad.Text.Trim = "SI" Then
            LlenaComboEstadoCalidad()
            ' Preselects the configured default quality state in the freshly loaded list.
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
            ' txtIDTipoContenedor must hold an integer here; ConfiguracionIngreso fills it from
            ' the configuration before refreshCampos runs.
            ddlTipoContenedor.SelectedIndex = Common_Class.BuscaEnCombo(ddlTipoContenedor, CInt(txtIDTipoContenedor.Text))
            lblTipoContenedor.Visible = True
            ddlTipoContenedor.Visible = True
        Else
            lblTipoContenedor.Visible = False
            ddlTipoContenedor.Visible = False
        End If

        'Armado
        Select Case txtSolicitaArmado.Text.Trim
            ' "SI" is the only mode that shows the armado list; every other mode stores a fixed
            ' marker in txtIDArmado (-1, or -2 for SINORIGEN) and collapses the list.
            Case "SI"
                txtIDArmado.Text = Nothing
                LlenaComboArmado()
                lblArmado.Visible = True
                ddlArmado.Visible = True
                Common_Class.CambioTamano(ddlArmado, 22, 250)
            Case "NO"
                txtIDArmado.Text = CStr(-1)
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Common_Class.CambioTamano(ddlArmado, 1, 1)
            Case "VARIABLE"
                txtIDArmado.Text = CStr(-1)
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Common_Class.CambioTamano(ddlArmado, 1, 1)
            ' Quantity becomes the boxes per set with one unit per box: a quantity of 12 gives
            ' CajaXConjunto 12 and UnidadXCaja 1, so the multiple check always passes.
            Case "IGUALCANTIDAD"
                txtIDArmado.Text = CStr(-1)
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Common_Class.CambioTamano(ddlArmado, 1, 1)
                txtCajaXConjunto.Text = txtCantidad.Text
                txtUnidadXCaja.Text = CStr(1)
            Case "UXCIGUAL1"
                txtIDArmado.Text = CStr(-1)
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Common_Class.CambioTamano(ddlArmado, 1, 1)
                txtCajaXConjunto.Text = txtCantidad.Text
                txtUnidadXCaja.Text = CStr(1)
            ' The reverse of IGUALCANTIDAD: a quantity of 12 gives one box of 12 units, and 12 Mod
            ' 12 = 0 passes the multiple check.
            Case "CXPIGUAL1"
                txtIDArmado.Text = CStr(-1)
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Common_Class.CambioTamano(ddlArmado, 1, 1)
                txtCajaXConjunto.Text = CStr(1)
                txtUnidadXCaja.Text = txtCantidad.Text
            Case "UXCYCXP1"
                txtIDArmado.Text = CStr(-1)
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Common_Class.CambioTamano(ddlArmado, 1, 1)
                txtCajaXConjunto.Text = CStr(1)
                txtUnidadXCaja.Text = CStr(1)
            ' SINORIGEN uses marker -2 and also collapses both pack-size boxes, leaving their
            ' values as earlier lookups set them.
            Case "SINORIGEN"
                txtIDArmado.Text = CStr(-2)
                lblArmado.Visible = False
                ddlArmado.Visible = False
                Common_Class.CambioTamano(ddlArmado, 1, 1)
                Common_Class.CambioTamano(txtUnidadXCaja, 1, 1)
                Common_Class.CambioTamano(txtCajaXConjunto, 1, 1)
        End Select

        If txtSolicitaLoteFabricante.Text.Trim = "SI" Or txtSolicitaLoteFabricante.Text.Trim = "OB" Then
            lblLoteFabricante.Visible = True
            Common_Class.CambioTamano(txtLoteFabricante, 22, 200)
        Else
            lblLoteFabricante.Visible = False
            Common_Class.CambioTamano(txtLoteFabricante, 1, 1)
        End If

        If txtSolicitaLoteProveedor.Text.Trim = "SI" Or txtSolicitaLoteProveedor.Text.Trim = "OB" Then
            lblLoteProveedor.Visible = True
            Common_Class.CambioTamano(txtLoteProveedor, 22, 200)
        Else
            lblLoteProveedor.Visible = False
            Common_Class.CambioTamano(txtLoteProveedor, 1, 1)
        End If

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

        If txtSolicitaFechaFactura.Text = "SI" Or txtSolicitaFechaFactura.Text = "OB" Then
            lblFechaFactura.Visible = True
            Common_Class.CambioTamano(txtFechaFactura, 22, 70)
        Else
            lblFechaFactura.Visible = False
            Common_Class.CambioTamano(txtFechaFactura, 1, 1)
        End If

        If txtSolicitaFechaCaducidad.Text = "SI" Or txtSolicitaFechaCaducidad.Text = "OB" Then
            lblFechaCaducidad.Visible = True
            Common_Class.CambioTamano(txtFechaCaducidad, 22, 70)
        Else
            lblFechaCaducidad.Visible = False
            Common_Class.CambioTamano(txtFechaCaducidad, 1, 1)
        End If

        If txtSolicitaObservacion.Text = "SI" Or txtSolicitaObservacion.Text = "OB" Then
            lblObservacion.Visible = True
            Common_Class.CambioTamano(txtObservacion, 34, 450)
        Else
            lblObservacion.Visible = False
            Common_Class.CambioTamano(txtObservacion, 1, 1)
        End If

        ' Copies the quantity into the detail quantity box on every refresh, so the two boxes stay
        ' equal after each configuration pass.
        txtCantidadDetalle.Text = txtCantidad.Text
    End Sub

    ''' <summary>
    ''' Fallback for pack sizes when no assigned armado is found. If the product already has sets in
    ''' this warehouse, the first set's boxes per set and units per box are copied to the form. If
    ''' it has none, units per box becomes the warehouse output factor, or 1 when that factor is
    ''' empty. It returns True in every case except a query error.
    ''' </summary>
    Private Function ExistenciaInventario() As Boolean
        Dim conjuntoobj As New Conjunto_Class
        Dim intCorre As Integer = 0
        Dim lngIDBodega As Long = CLng(txtIDBodega.Text)
        Dim lngIDCompania As Long = CLng(txtIDCompania.Text)
        Dim strIDProducto As String = txtProductoID.Text.Trim
        Dim dstConsulta As DataSet
        Dim dtrConsulta As DataTable
        Dim dtwConsulta As DataRow
        Dim lblnOk As Boolean = False

        With conjuntoobj
            .IDBodega = CInt(lngIDBodega)
            .IDCompania = CInt(lngIDCompania)
            .IDProducto = strIDProducto
            ' Queries existing sets by warehouse, company and product; only the first returned row
            ' is used, because the loop exits after one pass.
            dstConsulta = .Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorProducto)
            If Not .Err Then
                dtrConsulta = dstConsulta.Tables(0)
                If dtrConsulta.Rows.Count > 0 Then
                    For Each dtwConsulta In dtrConsulta.Rows
                        lblnOk = True
                        .CajaXConjunto = CInt(dtrConsulta.Rows(intCorre).Item("CajaXConjunto"))
                        .UnidadXCaja = CDbl(dtrConsulta.Rows(intCorre).Item("UnidadXCaja"))
                        txtCajaXConjunto.Text = CStr(.CajaXConjunto)
                        txtUnidadXCaja.Text = CStr(.UnidadXCaja)
                        Exit For
                    Next
                Else
                    If txtFactorSalidaAlmacen.Text <> Nothing Then
                        lblnOk = True
                        txtUnidadXCaja.Text = txtFactorSalidaAlmacen.Text
                    Else
                        lblnOk = True
                        txtUnidadXCaja.Text = CStr(1)
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If

        End With

        If Not dstConsulta Is Nothing Then dstConsulta.Dispose() : dstConsulta = Nothing
        If Not dtrConsulta Is Nothing Then dtrConsulta.Dispose() : dtrConsulta = Nothing
        conjuntoobj = Nothing
        ExistenciaInventario = lblnOk
    End Function

    ''' <summary>
    ''' Returns True when at least one origin record is assigned to the given armado, using a count
    ''' query. A query error shows a message and returns False.
    ''' </summary>
    Private Function BuscaArmadoOrigen(ByVal lIDArmado As Long) As Boolean
        Dim orm As New ArmadoOrigen_Class
        Dim intCantidad As Long
        Dim IntOk As Boolean = False
        With orm
            .IDArmado = lIDArmado
            intCantidad = CLng(.CuentaPorCondicion(ArmadoOrigen_Class.OpcionCuenta.CuentaPorArmado))
            If Not .Err Then
                If intCantidad > 0 Then
                    IntOk = True
                Else
                    IntOk = False
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If
        End With
        orm = Nothing
        BuscaArmadoOrigen = IntOk
    End Function

    ''' <summary>
    ''' Walks the product's armados from the MaxPresentacion query in returned order and takes the
    ''' first one that has an origin assignment. Its boxes per set and units per box fill the form.
    ''' If none qualifies, or there are no rows, it falls back to ExistenciaInventario; a query
    ''' error returns False without the fallback.
    ''' </summary>
    Private Function BuscaArmado() As Boolean
        Dim armadoobj As New Armado_Class
        Dim intCorre As Integer = 0
        Dim lngIDCompania As Long = CLng(txtIDCompania.Text)
        Dim strIDProducto As String = txtProductoID.Text.Trim
        Dim dstConsulta As DataSet
        Dim dtrConsulta As DataTable
        Dim dtwConsulta As DataRow
        Dim lblnOk As Boolean = False

        With armadoobj
            .IDCompania = CInt(lngIDCompania)
            .IDProducto = strIDProducto
            dstConsulta = .Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
            If Not .Err Then
                dtrConsulta = dstConsulta.Tables(0)
                If dtrConsulta.Rows.Count > 0 Then
                    For Each dtwConsulta In dtrConsulta.Rows
                        .IDArmado = CInt(dtrConsulta.Rows(intCorre).Item("IDArmado"))
                        .CajaXConjunto = CInt(dtrConsulta.Rows(intCorre).Item("CajaXConjunto"))
                        .UnidadXCaja = CDbl(dtrConsulta.Rows(intCorre).Item("UnidadXCaja"))
                        'Busca si esta armado asignado al producto
                        lblnOk = BuscaArmadoOrigen(.IDArmado)
                        ' intCorre advances only for rows that are not taken, so it stays in step
                        ' with the For Each row until the Exit.
                        If lblnOk = True Then
                            txtCajaXConjunto.Text = CStr(.CajaXConjunto)
                            txtUnidadXCaja.Text = CStr(.UnidadXCaja)
                            Exit For
                        End If
                        intCorre = intCorre + 1
                    Next
                End If
                If lblnOk = False Then
                    lblnOk = ExistenciaInventario()
                End If
            Else
                Common_Class.DisplayError(Me, .ErrorStr, False)
            End If

        End With

        If Not dstConsulta Is Nothing Then dstConsulta.Dispose() : dstConsulta = Nothing
        If Not dtrConsulta Is Nothing Then dtrConsulta.Dispose() : dtrConsulta = Nothing
        armadoobj = Nothing
        BuscaArmado = lblnOk
    End Function

    ''' <summary>
    ''' Runs only when box verification is on. It loads the product and then its unit to build the
    ''' unit caption and the output factor that ExistenciaInventario may fall back on. When a pack
    ''' size is found it appends it to the caption, for example "Unidad: CJ de 12 unidad(es)", shows
    ''' cmdAceptar and refreshes the fields again with the new pack sizes.
    ''' </summary>
    Private Sub UnidadProducto()
        Dim productoobj As New Producto_Class
        Dim unidadproductoobj As New UnidadProducto_Class
        If txtProductoID.Text <> Nothing Then
            With productoobj
                .IDCompania = CLng(txtIDCompania.Text)
                .IDProducto = txtProductoID.Text.Trim
                .SeleccionaProceso()
                If Not .Err Then
                    With unidadproductoobj
                        .IDUnidadProducto = CInt(productoobj.IDUnidadProducto)
                        .SeleccionaProceso()
                        If Not .Err Then
                            txtUnidadProducto.Text = "Unidad: " + .IDUnidadMedidaIngreso
                            txtFactorSalidaAlmacen.Text = CStr(.FactorSalidaAlmacen)
                            txtProductoDesc.Text = productoobj.Nombre
                            If BuscaArmado() = True Then
                                txtUnidadProducto.Text = txtUnidadProducto.Text + " de " + txtUnidadXCaja.Text + " unidad(es)"
                                cmdAceptar.Visible = True
                                refreshCampos()
                                ' Preselects the configured label print level;
                                ' txtIDNivelImpresionEtiqueta must hold an integer, set by
                                ' ConfiguracionIngreso.
                                ddlNivelImpresion.SelectedIndex = Common_Class.BuscaEnCombo(ddlNivelImpresion, CInt(txtIDNivelImpresionEtiqueta.Text))
                            End If
                        Else
                            Common_Class.DisplayError(Me, .ErrorStr, False)
                        End If
                    End With
                Else
                    Common_Class.DisplayError(Me, .ErrorStr, False)
                End If
            End With
        End If
        unidadproductoobj = Nothing
        productoobj = Nothing
    End Sub

    ''' <summary>
    ''' Loads the label print levels, then refreshes the field layout. Without box verification the
    ''' unit is shown as "PZ" and the form is ready at once; with it, pack sizes must first be found
    ''' by UnidadProducto before cmdAceptar is shown.
    ''' </summary>
    Private Sub NivelImpresion()
        Dim entidadcobj As New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)
        entidadcobj.CargaComboDB(ddlNivelImpresion)
        If entidadcobj.Err Then
            cmdAceptar.Visible = False
            Common_Class.DisplayError(Me, entidadcobj.ErrorStr, False)
        Else
            refreshCampos()
            If txtVerificacionConCajas.Text = "NO" Then
                txtUnidadProducto.Text = "PZ"
                cmdAceptar.Visible = True
                ddlNivelImpresion.SelectedIndex = Common_Class.BuscaEnCombo(ddlNivelImpresion, CInt(txtIDNivelImpresionEtiqueta.Text))
            Else
                UnidadProducto()
            End If
        End If
        entidadcobj = Nothing
    End Sub

    Private Sub CriterioSurtido()
        Dim criteriosurtidoobj As New CriterioSurtido_Class
        With criteriosurtidoobj
            .IDCompania = CLng(txtIDCompania.Text)
            .IDProducto = txtProductoID.Text.Trim
            .SeleccionaProceso()
            If .Err Then
                cmdAceptar.Visible = False
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                ' The Pesar value read here is what ControlaIngreso branches on when the entry is
                ' posted.
                txtPesar.Text = .Pesar
                NivelImpresion()
            End If
        End With
        criteriosurtidoobj = Nothing
    End Sub

    ''' <summary>
    ''' Reads this user's profile for the warehouse and company. EsSupervisor lets cmdAceptar skip
    ''' the current-month invoice rule.
    ''' </summary>
    Private Sub UsuarioBodegaCompania()
        Dim usuariobodegacompaniaobj As New UsuarioBodegaCompania_Class
        With usuariobodegacompaniaobj
            .IDUsuario = User.Identity.Name.Trim
            .IDBodega = CLng(txtIDBodega.Text)
            .IDCompania = CLng(txtIDCompania.Text)
            .SeleccionaProceso()
            If .Err Then
                cmdAceptar.Visible = False
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                txtEsSupervisor.Text = .EsSupervisor
                CriterioSurtido()
            End If
        End With
        usuariobodegacompaniaobj = Nothing
    End Sub

    ''' <summary>
    ''' First lookup in the load chain: copies the entry configuration for warehouse, company and
    ''' entry type into text controls. Every later step and the postback handlers read these values,
    ''' so they must be filled before UsuarioBodegaCompania runs.
    ''' </summary>
    Private Sub ConfiguracionIngreso()
        Dim configuracioningresoobj As New ConfiguracionIngreso_Class
        With configuracioningresoobj
            .IDBodega = CLng(txtIDBodega.Text)
            .IDCompania = CLng(txtIDCompania.Text)
            .IDTipoIngreso = CInt(txtIDTipoIngreso.Text)
            .SeleccionaProceso()
            If .Err Then
                cmdAceptar.Visible = False
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                txtIDEstadoCalidad.Text = .IDEstadoCalidad
                txtIDTipoContenedor.Text = CStr(.IDTipoContenedor)
                txtIDNivelImpresionEtiqueta.Text = CStr(.IDNivelImpresion)
                txtPorcentajeReciboAdicional.Text = CStr(.PorcentajeReciboAdicional)
                txtSolicitaEstadoCalidad.Text = .SolicitaEstadoCalidad
                txtSolicitaTipoContenedor.Text = .SolicitaTipoContenedor
                txtSolicitaArmado.Text = .SolicitaArmado
                txtSolicitaLoteFabricante.Text = .SolicitaLoteFabricante
                txtSolicitaLoteProveedor.Text = .SolicitaLoteProveedor
                txtSolicitaFacturaOriginal.Text = .SolicitaFacturaOriginal
                txtSolicitaFechaFactura.Text = .SolicitaFechaFactura
                txtSolicitaFechaCaducidad.Text = .SolicitaFechaCaducidad
                txtSolicitaObservacion.Text = .SolicitaObservacion
                txtPesarProducto.Text = .PesarProducto
                txtVerificacionConCajas.Text = .VerificacionConCajas
                txtAplicaMotivoAjuste.Text = .AplicaMotivoAjuste
                txtValidaMes.Text = .ValidaMes
                UsuarioBodegaCompania()
            End If
        End With
        configuracioningresoobj = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request before anything else: on postback it first removes the security
    ''' cookie, then redirects to the invalid-access page when the user's session role fails
    ''' validation.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seguridadobj As New Seguridad_Class
        If Me.Page.IsPostBack Then
            seguridadobj.EliminaCookie(Me.Page)
        End If
        If Not seguridadobj.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        seguridadobj = Nothing
    End Sub

    ''' <summary>
    ''' Only the first request reads the query string and runs the configuration chain. Postbacks
    ''' rely on the values already held in the text controls.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
            txtIDCompania.Text = Page.Request.QueryString.Get("IDCompania")
            txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
            txtIDTipoIngreso.Text = Page.Request.QueryString.Get("IDTipoIngreso")
            txtIDOrigen.Text = Page.Request.QueryString.Get("IDOrigen")

            Dim varpcobj As New VariablesPC_Class
            ' The product comes from this user's stored variables, not from the query string.
            txtProductoID.Text = varpcobj.ObtieneValor(User.Identity.Name, "IDProducto")
            txtProductoDesc.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtProductoID.Text.Trim)
            varpcobj = Nothing

            txtCantidad.Text = Page.Request.QueryString.Get("Cantidad")
            txtIDDestino.Text = Page.Request.QueryString.Get("IDDestino")
            txtIDClaseMotivoAjuste.Text = Page.Request.QueryString.Get("IDClaseMotivoAjuste")
            txtIDMotivoAjuste.Text = Page.Request.QueryString.Get("IDMotivoAjuste")

            ' Starts the chain of lookups; each step calls the next only after it succeeds.
            ConfiguracionIngreso()
            'Longitud en Lote Proveedor
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If

    End Sub


    ''' <summary>
    ''' Validates in order: the adjustment reason (when AplicaMotivoAjuste = "SI"), the invoice
    ''' date, then the expiry date. All three flags must be True before ValidaCantidad runs. When
    ''' the reason check fails, the date flags stay False and nothing is posted.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim flagFechaFactura As Boolean = False
        Dim flagFechaCaducidad As Boolean = False
        Dim flagMotivoAjuste As Boolean = False
        Dim dtmFechaActual As Date = Today
        Dim intMesActual As Integer = DatePart(DateInterval.Month, dtmFechaActual)

        If txtAplicaMotivoAjuste.Text = "SI" Then
            If ValidaMotivoAjuste() Then
                flagMotivoAjuste = True
            End If
        Else
            flagMotivoAjuste = True
        End If
        If flagMotivoAjuste = True Then
            Dim intMesFactura As Integer
            ' An empty invoice date passes even when requested; Ingreso then sends Date.MinValue.
            If txtSolicitaFechaFactura.Text = "NO" Then
                flagFechaFactura = True
            Else
                If txtFechaFactura.Text.Trim = Nothing Then
                    flagFechaFactura = True
                Else
                    flagFechaFactura = General_Module.ValidaFecha(txtFechaFactura.Text.Trim)
                    If flagFechaFactura = True Then
                        ' For non-supervisors with ValidaMes = "SI", the invoice must fall in the
                        ' current month and year; the same month of an earlier year fails because
                        ' the years are compared as well.
                        If txtValidaMes.Text = "SI" AndAlso txtEsSupervisor.Text = "NO" Then
                            intMesFactura = DatePart(DateInterval.Month, CDate(txtFechaFactura.Text.Trim))
                            If intMesActual = intMesFactura AndAlso DatePart(DateInterval.Year, dtmFechaActual) = DatePart(DateInterval.Year, CDate(txtFechaFactura.Text.Trim)) Then
                                flagFechaFactura = True
                            Else
                                flagFechaFactura = False
                                Common_Class.DisplayError(Me, "La fecha de la factura solo es permitida en el mes corriente. Llame a un supervisor", False)
                            End If
                        End If
                    Else
                        Common_Class.DisplayError(Me, "El formato de la fecha de factura es incorrecto", False)
                    End If
                End If

            End If

            ' The expiry date only needs a valid format; it has no month restriction.
            If txtSolicitaFechaCaducidad.Text = "NO" Then
                flagFechaCaducidad = True
            Else
                If txtFechaCaducidad.Text.Trim = Nothing Then
                    flagFechaCaducidad = True
                Else
                    flagFechaCaducidad = General_Module.ValidaFecha(txtFechaCaducidad.Text.Trim)
                    If flagFechaCaducidad = True Then
                        flagFechaCaducidad = True
                    Else
                        Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecto", False)
                    End If
                End If
            End If

            ' Rewrites the armado marker and pack sizes from the quantity just submitted.
            ' refreshCampos ran at load time, so the user may have changed the quantity since
            ' then, and ValidaCantidad and Ingreso read these boxes.
            Select Case txtSolicitaArmado.Text.Trim
                Case "IGUALCANTIDAD"
                    txtIDArmado.Text = CStr(-1)
                    txtCajaXConjunto.Text = txtCantidad.Text
                    txtUnidadXCaja.Text = CStr(1)
                Case "UXCIGUAL1"
                    txtIDArmado.Text = CStr(-1)
                    txtCajaXConjunto.Text = txtCantidad.Text
                    txtUnidadXCaja.Text = CStr(1)
                Case "CXPIGUAL1"
                    txtIDArmado.Text = CStr(-1)
                    txtCajaXConjunto.Text = CStr(1)
                    txtUnidadXCaja.Text = txtCantidad.Text
                Case "UXCYCXP1"
                    txtIDArmado.Text = CStr(-1)
                    txtCajaXConjunto.Text = CStr(1)
                    txtUnidadXCaja.Text = CStr(1)
                Case "SINORIGEN"
                    txtIDArmado.Text = CStr(-2)
            End Select
        End If

        If flagFechaFactura = True And flagFechaCaducidad = True And flagMotivoAjuste = True Then
            ValidaCantidad()
        End If
    End Sub

    ''' <summary>
    ''' When grouping is switched on and no invoice number has been typed, prefills the invoice date
    ''' and number that Ingreso stored when it started the current group.
    ''' </summary>
    Protected Sub ChkAgrupar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkAgrupar.CheckedChanged
        Dim varpcobj As New VariablesPC_Class
        If ChkAgrupar.Checked = True And txtFacturaOriginal.Text = Nothing Then
            Try
                txtFechaFactura.Text = varpcobj.ObtieneValor(User.Identity.Name, "Fecha")
                txtFacturaOriginal.Text = varpcobj.ObtieneValor(User.Identity.Name, "Factura")
            Catch ex As Exception

            End Try

        End If
    End Sub
End Class
