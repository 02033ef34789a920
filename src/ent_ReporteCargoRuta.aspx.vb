' Builds a route-charge report for one incoming document, named by the IDDocumento query string.
' On the first request it loads the document, then its current transport reception or, failing
' that, its reception history, and fills the origin and destination address fields. It then binds
' the charge lines to DGDatos. Binding sums quantity, weight and volume into total text boxes, and
' the charge calculation reads those totals to price the larger of actual weight and
' volume-equivalent weight with the route's rate. txtVigente records whether a current or historic
' reception was found, and that choice steers every later grid refresh.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Drawing.Printing
Imports System.Security.Permissions

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class ent_ReporteCargoRuta
    Inherits System.Web.UI.Page

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    'Variables para manejo de error
    Dim _Err As String
    Dim _ErrorStr As String

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Queries the rate rows for route iRuta with the RangoPeso option and the estimated weight,
    ''' and returns the first row with a positive Peso through dCosto and dPeso. With no rows, both
    ''' outputs become 0.
    ''' </summary>
    Private Sub CostoRuta(ByVal iRuta As Integer, ByVal dPesoEstimado As Double, ByRef dCosto As Double, ByRef dPeso As Double)

        Dim oData As DataSet
        Dim oRow As DataRow
        Dim oTable As DataTable

        Dim i As Integer = 0

        Dim oRuta As New CostoRuta_Class

        oRuta.IDRuta = iRuta
        oRuta.Peso = dPesoEstimado

        oData = oRuta.Selecciona(CostoRuta_Class.TipoConsulta.RangoPeso)

        ' A query failure sets _Err, so the caller's check sees it and shows the error.
        If oRuta.Err Then
            _Err = True
            _ErrorStr = oRuta.ErrorStr
        Else

            oTable = oData.Tables(0)

            If oTable.Rows.Count > 0 Then

                For Each oRow In oTable.Rows

                    oRuta.Costo = CDbl(oRow("Costo"))
                    ' CDbl(Nothing) gives 0, so a null Peso counts as 0 and fails the positive
                    ' test below.
                    oRuta.Peso = CDbl(IIf(oRow.IsNull("Peso") = True, Nothing, oRow("Peso")))
                    If (oRuta.Peso > 0) Then
                        _Err = False
                        _ErrorStr = Nothing
                        dCosto = oRuta.Costo
                        dPeso = oRuta.Peso
                        Exit For
                    End If
                    i = i + 1
                Next
                ' Reached with a 0 only when no row had a positive weight; dPeso is forced to 0 so
                ' the caller's division guard yields a zero amount, while dCosto keeps the value
                ' the caller passed in.
                If oRuta.Peso = 0 Then dPeso = 0
            Else
                dCosto = 0
                dPeso = 0
            End If
        End If

        oRuta = Nothing

        If Not (oData Is Nothing) Then
            oData.Dispose()
            oData = Nothing
        End If
        If Not (oTable Is Nothing) Then
            oTable.Dispose()
            oTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Finds the route and comparative value for the destination in txtIDDestino. The first positive
    ''' value is returned; when the last one read is 0, 1 is returned instead.
    ''' </summary>
    Private Sub RutaDestino(ByRef iRuta As Integer, ByRef dValorComparativo As Double)

        Dim oData As DataSet
        Dim oRow As DataRow
        Dim oTable As DataTable

        Dim i As Integer = 0

        Dim oRutaDestino As New RutaDestino_Class
        oRutaDestino.IDDestino = txtIDDestino.Text.Trim

        oData = oRutaDestino.Selecciona(RutaDestino_Class.TipoConsulta.PorDestino)

        If oRutaDestino.Err Then
            ' A failed query shows its error here directly rather than through _Err.
            Common_Class.DisplayError(Me, oRutaDestino.ErrorStr, False)
        Else

            oTable = oData.Tables(0)

            If oTable.Rows.Count > 0 Then
                For Each oRow In oTable.Rows
                    oRutaDestino.IDRuta = CInt(oRow("IDRuta"))
                    oRutaDestino.ValorComparativo = CDbl(IIf(oRow.IsNull("ValorComparativo") = True, Nothing, oRow("ValorComparativo")))
                    If (oRutaDestino.ValorComparativo > 0) Then
                        _Err = False
                        _ErrorStr = Nothing
                        iRuta = oRutaDestino.IDRuta
                        dValorComparativo = oRutaDestino.ValorComparativo
                        Exit For
                    End If
                    i = i + 1
                Next
                ' A 0 here means no positive value was found, and iRuta keeps the caller's value.
                ' A negative last value leaves dValorComparativo unchanged.
                If oRutaDestino.ValorComparativo = 0 Then dValorComparativo = 1
            Else
                ' Having no route rows for the destination is reported through _Err, so
                ' CalculaCargoRuta shows the message and skips the charge.
                _Err = True
                _ErrorStr = "Falta información en la entidad RutaDestino para el Destino " & txtIDDestino.Text.Trim
            End If
        End If

        oRutaDestino = Nothing

        If Not (oData Is Nothing) Then
            oData.Dispose()
            oData = Nothing
        End If
        If Not (oTable Is Nothing) Then
            oTable.Dispose()
            oTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Computes the estimated weight and total amount from the grid totals. It must run after
    ''' DGDatos is bound, because it reads txtTotalPeso and txtTotalVolumen as filled by
    ''' DGDatos_ItemDataBound.
    ''' </summary>
    Private Sub CalculaCargoRuta()

        Dim dCosto As Double
        Dim iRuta As Integer
        Dim dValorComparativo As Double
        Dim dPesoCalculado As Double
        Dim dPesoVolumen As Double
        Dim dPeso As Double
        Dim dCostoRuta As Double
        Dim dPesoDiv As Double

        RutaDestino(iRuta, dValorComparativo)
        If _Err = False Then
            dPesoCalculado = CDbl(txtTotalPeso.Text)
            dPesoVolumen = CDbl(txtTotalVolumen.Text)
            ' Volume becomes an equivalent weight through the route's factor. For example, weight
            ' 100 and volume 2 with factor 250 give 500, so dPesoDiv = 500 is the weight charged.
            dPesoVolumen = dPesoVolumen * dValorComparativo
            If dPesoVolumen < dPesoCalculado Then
                dPesoDiv = dPesoCalculado
            Else
                dPesoDiv = dPesoVolumen
            End If
            ' dPesoCalculado is passed ByRef as dPeso, so afterwards it holds the rate row's
            ' reference weight rather than the grid total.
            CostoRuta(iRuta, dPesoDiv, dCostoRuta, dPesoCalculado)
            If _Err = False Then
                txtPesoEstimado.Text = Math.Round(CDbl(dPesoDiv), nDECIMALES)
                ' Guards the division: CostoRuta returns a reference weight of 0 when no rate row
                ' qualified.
                If dPesoDiv > 0 AndAlso dPesoCalculado > 0 Then
                    ' The rate per unit of reference weight times the charged weight. With Costo
                    ' 1000 and Peso 200 for the 500 above: 1000 / 200 * 500 = 2500.
                    txtImporteTotal.Text = CStr(dCostoRuta / dPesoCalculado * dPesoDiv)
                Else
                    txtImporteTotal.Text = 0
                End If
                txtImporteTotal.Text = Math.Round(CDbl(txtImporteTotal.Text), nDECIMALES)
            Else
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

    End Sub

    ''' <summary>
    ''' Queries the document's charge lines and binds them to DGDatos. When txtVigente is "SI" it
    ''' uses the current lines; otherwise it uses the historic lines of the reception selected in
    ''' ddlIDRecepcion.
    ''' </summary>
    Private Sub refreshGrid()

        Dim oData As DataSet
        Dim oDocumentoIngreso As New DocumentoIngreso_Class

        oDocumentoIngreso.IDDocumentoIngreso = Me.Page.Request.QueryString.Get("IDDocumento").Trim

        If txtVigente.Text = "SI" Then
            oData = oDocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaCargoRutaVigente)
        Else
            oDocumentoIngreso.IDRecepcionTransporte = ddlIDRecepcion.SelectedValue
            oData = oDocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaCargoRutaHistorico)
        End If

        If oDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, oDocumentoIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = oData
            ' DataBind raises DGDatos_ItemDataBound for the header, rows and footer, which resets
            ' and fills the totals that CalculaCargoRuta reads next, so this order must stay.
            DGDatos.DataBind()
            ' Columns counts the grid's declared columns, not returned rows; with none, the grid
            ' is cleared and no charge is computed.
            If DGDatos.Columns.Count > 0 Then
                CalculaCargoRuta()
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End If

        ' The timestamp is refreshed whether or not the query failed.
        lblTimeStamp.Text = Now.ToString
        oDocumentoIngreso = Nothing

        If Not (oData Is Nothing) Then
            oData.Dispose()
            oData = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Adds the quantity, weight and volume cells of one data row to the running totals, which
    ''' DGDatos_ItemDataBound resets at the header.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' The DataGrid renders an empty or null cell as "&nbsp;", which CDbl cannot parse, so such
        ' cells are skipped. Each value is rounded before it is added, so the totals are sums of
        ' rounded values.
        If e.Item.Cells(4).Text <> "&nbsp;" Then txtTotalCantidad.Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(4).Text), nDECIMALES))
        If e.Item.Cells(5).Text <> "&nbsp;" Then txtTotalPeso.Text = CStr(Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(5).Text), nDECIMALES))
        If e.Item.Cells(6).Text <> "&nbsp;" Then txtTotalVolumen.Text = CStr(Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES))

    End Sub

    ''' <summary>
    ''' Loads the destination in txtIDDestino and copies its address, phone and RFC into the page;
    ''' on failure it shows the error and leaves the fields as they were.
    ''' </summary>
    Private Sub Destino()

        Dim oDestino As New Destino_Class
        oDestino.IDDestino = txtIDDestino.Text.Trim
        oDestino.SeleccionaProceso()

        If oDestino.Err Then
            Common_Class.DisplayError(Me, oDestino.ErrorStr, False)
        Else
            txtCalleNumeroDestino.Text = oDestino.CalleNumero
            txtColoniaPoblacionDestino.Text = oDestino.ColoniaPoblacion
            txtEstadoFederativoDestino.Text = oDestino.EstadoFederativo
            txtCodigoPostalDestino.Text = oDestino.CodigoPostal
            txtTelefonoDestino.Text = oDestino.Telefono1
            txtRFCDestino.Text = oDestino.RFC
        End If

        oDestino = Nothing

    End Sub

    ''' <summary>
    ''' Loads the origin in txtIDOrigen into the page fields, then the destination, which is only
    ''' loaded when the origin load succeeds.
    ''' </summary>
    Private Sub Origen()

        Dim oOrigen As New Origen_Class
        oOrigen.IDOrigen = txtIDOrigen.Text.Trim
        oOrigen.SeleccionaProceso()

        If oOrigen.Err Then
            Common_Class.DisplayError(Me, oOrigen.ErrorStr, False)
        Else
            txtCalleNumeroOrigen.Text = oOrigen.CalleNumero
            txtColoniaPoblacionOrigen.Text = oOrigen.ColoniaPoblacion
            txtEstadoFederativoOrigen.Text = oOrigen.EstadoFederativo
            txtCodigoPostalOrigen.Text = oOrigen.CodigoPostal
            txtTelefonoOrigen.Text = oOrigen.Telefono1
            txtRFCOrigen.Text = oOrigen.RFC
            Destino()
        End If

        oOrigen = Nothing

    End Sub

    ''' <summary>
    ''' Fallback used when the document has no current reception. If history rows exist, it loads
    ''' one with descending IDRecepcionTransporte order requested, marks txtVigente "NO", fills the
    ''' dropdown and selects that reception before loading the addresses. With no rows nothing is
    ''' loaded and txtVigente keeps its value.
    ''' </summary>
    Private Sub HistRecepcionDoctoIngreso()

        Dim nRegistros As Double

        Dim oHistRecepcionDoctoIngreso As New HistRecepcionDoctoIngreso_Class
        oHistRecepcionDoctoIngreso.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim

        nRegistros = oHistRecepcionDoctoIngreso.CuentaPorCondicion(HistRecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorDoctoIngreso)

        If oHistRecepcionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, oHistRecepcionDoctoIngreso.ErrorStr, False)
        Else
            If nRegistros > 0 Then
                oHistRecepcionDoctoIngreso.CampoOrdena = "IDRecepcionTransporte"
                oHistRecepcionDoctoIngreso.TipoOrdena = "Desc"
                oHistRecepcionDoctoIngreso.SeleccionaProceso(HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
                If oHistRecepcionDoctoIngreso.Err Then
                    Common_Class.DisplayError(Me, oHistRecepcionDoctoIngreso.ErrorStr, False)
                Else
                    txtVigente.Text = "NO"
                    txtIDRecepcion.Text = oHistRecepcionDoctoIngreso.IDRecepcionTransporte
                    oHistRecepcionDoctoIngreso.CargaComboDB(ddlIDRecepcion)
                    If oHistRecepcionDoctoIngreso.Err Then
                        Common_Class.DisplayError(Me, oHistRecepcionDoctoIngreso.ErrorStr, False)
                    Else
                        ' The selection matters here, because refreshGrid sends
                        ' ddlIDRecepcion.SelectedValue as the reception in historic mode.
                        ddlIDRecepcion.SelectedValue = txtIDRecepcion.Text.Trim
                        Origen()
                    End If
                End If
            End If
        End If

        oHistRecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Prefers the current reception: when one exists it marks txtVigente "SI", fills and selects
    ''' the dropdown and loads the addresses. When the count is zero it falls back to the history.
    ''' </summary>
    Private Sub RecepcionDoctoIngreso()

        Dim nRegistros As Double

        Dim oRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        oRecepcionDoctoIngreso.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim

        nRegistros = oRecepcionDoctoIngreso.CuentaPorCondicion(RecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorDoctoIngreso)

        If oRecepcionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, oRecepcionDoctoIngreso.ErrorStr, False)
        Else
            If nRegistros > 0 Then
                oRecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
                If oRecepcionDoctoIngreso.Err Then
                    Common_Class.DisplayError(Me, oRecepcionDoctoIngreso.ErrorStr, False)
                Else
                    txtVigente.Text = "SI"
                    txtIDRecepcion.Text = oRecepcionDoctoIngreso.IDRecepcionTransporte
                    oRecepcionDoctoIngreso.CargaComboDB(ddlIDRecepcion)
                    If oRecepcionDoctoIngreso.Err Then
                        Common_Class.DisplayError(Me, oRecepcionDoctoIngreso.ErrorStr, False)
                    Else
                        ddlIDRecepcion.SelectedValue = txtIDRecepcion.Text.Trim
                        Origen()
                    End If
                End If
            Else
                HistRecepcionDoctoIngreso()
            End If
        End If

        oRecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Loads the document named by the IDDocumento query string, which must be present, fills its
    ''' header fields, then resolves its reception. This must run before refreshGrid, which depends
    ''' on txtVigente and ddlIDRecepcion.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim oDocumentoIngreso As New DocumentoIngreso_Class
        oDocumentoIngreso.IDDocumentoIngreso = Me.Page.Request.QueryString.Get("IDDocumento").Trim
        oDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If oDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, oDocumentoIngreso.ErrorStr, False)
        Else
            txtIDDocumentoIngreso.Text = oDocumentoIngreso.IDDocumentoIngreso
            txtDocumentoReferencia.Text = oDocumentoIngreso.DocumentoReferencia
            txtIDOrigen.Text = oDocumentoIngreso.IDOrigen
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
            txtIDDestino.Text = oDocumentoIngreso.IDDestino
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            RecepcionDoctoIngreso()
        End If

        oDocumentoIngreso = Nothing

    End Sub

    Private Sub Inicializa()
        IniciaCamposGrid()
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Runs on every request. On a postback the cookie is removed before the user name and session
    ''' role are validated against fixed arguments. A failed check redirects to the invalid-access
    ''' page.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim oSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        If oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 31, 5) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        oSeguridad = Nothing

    End Sub

    ''' <summary>
    ''' Data is loaded only on the first request; postbacks keep the text box values and rely on the
    ''' event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()
        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If

    End Sub

    ''' <summary>
    ''' The header resets the totals to 0, each data row adds to them, and the footer shows the
    ''' bound row count and the rounded totals.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidad.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                e.Item.Cells(1).Text = "Total: "
                e.Item.Cells(4).Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES))
                e.Item.Cells(5).Text = CStr(Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES))
                e.Item.Cells(6).Text = CStr(Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES))
        End Select

    End Sub

    ''' <summary>
    ''' Re-queries with the new selection. Only the historic query uses the dropdown value; the
    ''' current query ignores it.
    ''' </summary>
    Private Sub ddlIDRecepcion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlIDRecepcion.SelectedIndexChanged
        refreshGrid()
    End Sub

End Class
