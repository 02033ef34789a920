' Builds a report of outgoing documents for one warehouse, with seven groupings and a choice
' between all records and only supplied quantities. The filter button, both option lists and
' paging all call AplicaFiltro. AplicaFiltro requires a warehouse ID and fills the name boxes for
' the entered IDs. It then calls VerificaFecha, which checks the dates and calls refreshGrid.
' refreshGrid queries DocumentoSalida_Class, binds DGDatos, and applies the user's saved column
' view followed by the grouping's column layout. While binding, ItemDataBound resets the total
' text boxes at the header, adds each row into them, and writes them out in the footer, so those
' boxes are state shared across one bind.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class doc_DoctoSalEmbarcado
    Inherits System.Web.UI.Page

#Region "Diseñador de Web Forms"

    ''' <summary>
    ''' Each member is compared with rblOpcion.SelectedValue in VistaGrid, refreshGrid and the
    ''' footer code, so the list items' values must be these numbers; a value outside 1 to 7 matches
    ''' no Case, and the columns, query and footer are then left untouched.
    ''' </summary>
    Private Enum Opcion As Integer
        AgrupadoDocto = 1
        AgrupadoDetalle = 2
        AgrupadoOrigen = 3
        AgrupadoDestino = 4
        AgrupadoProducto = 5
        AgrupadoOrigenProducto = 6
        AgrupadoDestinoProducto = 7
    End Enum

    ''' <summary>
    ''' Compared with rblOpcion1.SelectedValue and copied into TpoConsulta; a list value other than
    ''' 0 or 1 leaves TpoConsulta at whatever DocumentoSalida_Class defaults to.
    ''' </summary>
    Private Enum ConsultaCantidad As Integer
        Todos = 0
        CantidadSurtida = 1
    End Enum

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Procedimientos"


    ''' <summary>
    ''' Sets visibility for columns 0 to 10 only; columns from 11 on keep whatever VistaReporte or
    ''' the markup gave them. The pairs follow refreshGrid's sort fields: the origen grouping shows
    ''' 3 and 4, destino shows 5 and 6, producto shows 7 and 8, and the two combined groupings show
    ''' the union, e.g. AgrupadoOrigenProducto shows 3, 4, 7 and 8.
    ''' </summary>
    Private Sub VistaGrid()
        Select Case rblOpcion.SelectedValue
            Case Opcion.AgrupadoDocto
                DGDatos.Columns(0).Visible = True
                DGDatos.Columns(1).Visible = True
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = True
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = False
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(9).Visible = False
                DGDatos.Columns(10).Visible = False
            Case Opcion.AgrupadoDetalle
                DGDatos.Columns(0).Visible = True
                DGDatos.Columns(1).Visible = True
                DGDatos.Columns(2).Visible = True
                DGDatos.Columns(3).Visible = True
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
                DGDatos.Columns(9).Visible = True
                DGDatos.Columns(10).Visible = True
            Case Opcion.AgrupadoOrigen
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = True
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = False
                DGDatos.Columns(6).Visible = False
                DGDatos.Columns(7).Visible = False
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(9).Visible = False
                DGDatos.Columns(10).Visible = False
            Case Opcion.AgrupadoDestino
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = False
                DGDatos.Columns(4).Visible = False
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = False
                DGDatos.Columns(8).Visible = False
                DGDatos.Columns(9).Visible = False
                DGDatos.Columns(10).Visible = False
            Case Opcion.AgrupadoProducto
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = False
                DGDatos.Columns(4).Visible = False
                DGDatos.Columns(5).Visible = False
                DGDatos.Columns(6).Visible = False
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
                DGDatos.Columns(9).Visible = False
                DGDatos.Columns(10).Visible = False
            Case Opcion.AgrupadoOrigenProducto
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = True
                DGDatos.Columns(4).Visible = True
                DGDatos.Columns(5).Visible = False
                DGDatos.Columns(6).Visible = False
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
                DGDatos.Columns(9).Visible = False
                DGDatos.Columns(10).Visible = False
            Case Opcion.AgrupadoDestinoProducto
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = False
                DGDatos.Columns(4).Visible = False
                DGDatos.Columns(5).Visible = True
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
                DGDatos.Columns(9).Visible = False
                DGDatos.Columns(10).Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the saved column view for the logged-in user and this page, keyed by
    ''' txtNombreReporte, which Page_Load sets to the page path on first load. Each saved row names
    ''' a column position and whether it is shown. If no view is saved, the two text boxes instead
    ''' receive every column index and header text, joined with commas through ConcatenaCadena.
    ''' </summary>
    Private Sub VistaReporte()
        Dim objVista As New VistaReporte_Class
        Dim dtsDatos As DataSet
        Dim dtbDatos As DataTable

        Dim dtrDatos As DataRow
        Dim intPos As Integer = 0

        objVista.IDUsuario = User.Identity.Name.Trim
        objVista.NombreReporte = txtNombreReporte.Text.Trim
        dtsDatos = objVista.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not objVista.Err Then
            dtbDatos = dtsDatos.Tables(0)
            If dtbDatos.Rows.Count > 0 Then
                For Each dtrDatos In dtbDatos.Rows
                    ' intPos walks the rows in step with the For Each loop, so both address the
                    ' same row. A Posicion outside DGDatos.Columns would throw here.
                    objVista.Posicion = dtbDatos.Rows(intPos).Item("Posicion")
                    objVista.Visible = dtbDatos.Rows(intPos).Item("Visible")
                    ' Only the exact text "SI" shows the column; any other stored value hides it.
                    If objVista.Visible = "SI" Then
                        DGDatos.Columns(objVista.Posicion).Visible = True
                    Else
                        DGDatos.Columns(objVista.Posicion).Visible = False
                    End If
                    intPos += 1
                Next
            Else
                ' Both boxes are cleared first because each ConcatenaCadena call builds on the
                ' box's current text; otherwise indexes from an earlier request would stay in
                ' front.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For intPos = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(intPos), ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(intPos).HeaderText.Trim, ",")
                Next
            End If
        Else
            Common_Class.DisplayError(Me, objVista.ErrorStr, False)
        End If
        objVista = Nothing
    End Sub

    ''' <summary>
    ''' Runs the query for the chosen grouping and binds the grid. Filters whose text box is empty
    ''' are never assigned, so the query class keeps its own default for them. Warehouse and company
    ''' are always sent, and the company comes from Session("Cia").
    ''' </summary>
    Private Sub refreshGrid()
        Dim cDoctos As New DocumentoSalida_Class
        cDoctos.IDBodega = txtIDBodega.Text ' bodega
        cDoctos.IDCompania = CStr(Session("Cia")) ' compañia
        If Not txtIDProducto.Text = Nothing Then cDoctos.IDProducto = txtIDProducto.Text.Trim 'producto
        If Not txtIDOrigen.Text = Nothing Then cDoctos.IDOrigen = txtIDOrigen.Text.Trim 'origen
        If Not txtIDDestino.Text = Nothing Then cDoctos.IDDestino = txtIDDestino.Text.Trim ' destino
        If Not txtFechaInicial.Text = Nothing Then cDoctos.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        ' Example: a final date of day 15 sends the start of day 16 as the bound. A document
        ' stamped at 15:30 on day 15 therefore still falls before the limit.
        If Not txtFechaFinal.Text = Nothing Then cDoctos.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim)) 'fecha final, se le suma un dia para incluir el dia final en la consulta
        ' CInt throws on non-numeric text. AplicaFiltro converts these same boxes before this
        ' method is reached, so a bad value fails there first.
        If Not txtIDTipoProducto.Text = Nothing Then cDoctos.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        If Not txtIDDivisionProducto.Text = Nothing Then cDoctos.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        If Not txtIDGrupoProducto.Text = Nothing Then cDoctos.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        If Not txtIDFamiliaProducto.Text = Nothing Then cDoctos.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        If Not txtIDLineaVenta.Text = Nothing Then cDoctos.IDLineaVenta = CInt(txtIDLineaVenta.Text)

        cDoctos.TipoOrdena = "Asc" 'tipo de orden para todos los casos es "ascendente"
        Select Case rblOpcion1.SelectedValue
            Case ConsultaCantidad.Todos
                cDoctos.TpoConsulta = ConsultaCantidad.Todos
            Case ConsultaCantidad.CantidadSurtida
                cDoctos.TpoConsulta = ConsultaCantidad.CantidadSurtida
        End Select

        ' Each grouping pairs a sort string with its own query kind. The string is passed as text
        ' to CampoOrdena, and the result set goes straight into DGDatos.DataSource.
        Select Case rblOpcion.SelectedValue
            Case Opcion.AgrupadoDocto
                cDoctos.CampoOrdena = "DS.IDDocumentoSalida" 'campo por el que se ordena la clase de entidad regresada por la función Selecciona
                DGDatos.DataSource = cDoctos.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDoctoE) 'obtenemos el DataSet con los detalles del documento
            Case Opcion.AgrupadoDetalle
                cDoctos.CampoOrdena = "DS.IDDocumentoSalida, DetS.IDDetalleSalida, DS.IDOrigen, DS.IDDestino, DetS.IDProducto, DetS.IDEmbarque, DetS.IDDetalleEmbarque" 'campo por el que se ordena la clase de entidad regresada por la función Selecciona
                DGDatos.DataSource = cDoctos.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalleE) 'obtenemos el DataSet con los detalles del documento
            Case Opcion.AgrupadoOrigen
                cDoctos.CampoOrdena = "DS.IDOrigen" 'campo por el que se ordena la clase de entidad regresada por la función Selecciona
                DGDatos.DataSource = cDoctos.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenE) 'obtenemos el DataSet con los detalles del documento
            Case Opcion.AgrupadoDestino
                cDoctos.CampoOrdena = "DS.IDDestino" 'campo por el que se ordena la clase de entidad regresada por la función Selecciona
                DGDatos.DataSource = cDoctos.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoE) 'obtenemos el DataSet con los detalles del documento
            Case Opcion.AgrupadoProducto
                cDoctos.CampoOrdena = "DetS.IDProducto" 'campo por el que se ordena la clase de entidad regresada por la función Selecciona
                DGDatos.DataSource = cDoctos.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoProductoE) 'obtenemos el DataSet con los detalles del documento
            Case Opcion.AgrupadoOrigenProducto
                cDoctos.CampoOrdena = "DS.IDOrigen, DetS.IDProducto" 'campo por el que se ordena la clase de entidad regresada por la función Selecciona
                DGDatos.DataSource = cDoctos.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenProductoE) 'obtenemos el DataSet con los detalles del documento
            Case Opcion.AgrupadoDestinoProducto
                cDoctos.CampoOrdena = "DS.IDDestino, DetS.IDProducto" 'campo por el que se ordena la clase de entidad regresada por la función Selecciona
                DGDatos.DataSource = cDoctos.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoProductoE) 'obtenemos el DataSet con los detalles del documento
        End Select
        ' Err is checked only after the Select. If no grouping matched, DataSource keeps its
        ' previous value and that value is what gets bound.
        If Not cDoctos.Err Then
            rblOpcion.Enabled = True
            rblOpcion1.Enabled = True
            cmdConfiguracion.Disabled = False
            ' DataBind raises ItemDataBound for the header, each row and the footer in that order,
            ' which is where the totals are reset, summed and written.
            DGDatos.DataBind() 'refrescamos el grid para que muestre los cambios
            ' The column view is applied only when rows came back, so an empty result keeps the
            ' previous visibility. VistaGrid runs after VistaReporte, so the grouping's layout for
            ' columns 0 to 10 overrides any saved setting for them. Saved settings for later
            ' columns remain.
            If DGDatos.Items.Count > 0 Then
                'cargamos la configuracion del reporte
                VistaReporte()
                VistaGrid()
            End If

        Else
            Common_Class.DisplayError(Me, cDoctos.ErrorStr, False)
        End If
        ' Updated whether or not the query failed.
        lblTimeStamp.Text = Now.ToString
        cDoctos = Nothing
    End Sub

    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' The DataGrid renders an empty or null bound value as "&nbsp;". A row with no origen ID
        ' shows "Sin Origen" in the name cell. Cells 11 to 17 are skipped when empty, so a missing
        ' quantity adds nothing.
        If e.Item.Cells(3).Text = "&nbsp;" Or e.Item.Cells(3).Text = "" Then
            e.Item.Cells(4).Text = "Sin Origen"
        End If
        ' Cells(11)"Importacion"
        If Not e.Item.Cells(11).Text = "&nbsp;" Then
            ' Each running total is parsed from its text box, rounded, added to the rounded cell
            ' value and stored back as text. Example with nDECIMALES at 2: a box holding "10.5"
            ' and a cell of "2.257" give 10.5 + 2.26 = 12.76. The box must hold a number before
            ' the first row, which the header case of DGDatos_ItemDataBound ensures.
            txtTotalCantidadImportada.Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If
        ' Cells(12)"Requerido"
        If Not e.Item.Cells(12).Text = "&nbsp;" Then
            txtTotalCantidadRequerida.Text = Math.Round(CDbl(txtTotalCantidadRequerida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)
        End If
        ' Cells(13)"Asignado"
        If Not e.Item.Cells(13).Text = "&nbsp;" Then
            txtTotalCantidadAsignada.Text = Math.Round(CDbl(txtTotalCantidadAsignada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)
        End If
        ' Cells(14)"Surtido"
        If Not e.Item.Cells(14).Text = "&nbsp;" Then
            txtTotalCantidadSurtida.Text = Math.Round(CDbl(txtTotalCantidadSurtida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES)
        End If
        ' Cells(15)"Embarque"
        If Not e.Item.Cells(15).Text = "&nbsp;" Then
            txtTotalCantidadCargada.Text = Math.Round(CDbl(txtTotalCantidadCargada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(15).Text), nDECIMALES)
        End If
        ' Cells(16)"Peso"
        If Not e.Item.Cells(16).Text = "&nbsp;" Then
            ' Peso and Volumen are summed exactly like the quantities above, through their own
            ' text boxes.
            txtTotalPeso.Text = Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(16).Text), nDECIMALES)
        End If
        ' Cells(17)"Volumen"
        If Not e.Item.Cells(17).Text = "&nbsp;" Then
            txtTotalVolumen.Text = Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(17).Text), nDECIMALES)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the product name and then decides whether to query. Both dates present and valid
    ''' with initial not after final runs refreshGrid. Both empty runs it with no date range. Only
    ''' one date present shows an error instead. Example: initial day 10 and final day 5 show the
    ''' ordering error and leave the grid as it was.
    ''' </summary>
    Private Sub VerificaFecha()
        Dim dtmFechaInicial As Date
        Dim dtmFechaFinal As Date
        ' Both flags start True, so an empty box counts as valid and only the pairing check below
        ' decides.
        Dim blnFechaInicial As Boolean = True
        Dim blnFechaFinal As Boolean = True

        ' nombre del producto
        If Not txtIDProducto.Text = Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CStr(Session("Cia")), txtIDProducto.Text.Trim)
        End If


        ' verificamos que las fechas pudieran haber sido tecleadas a mano y se validen
        If Not txtFechaInicial.Text = Nothing Then
            blnFechaInicial = ValidaFecha(txtFechaInicial.Text.Trim) ' obtenemos la fecha inicial de los controles de texto
        End If
        If Not txtFechaFinal.Text = Nothing Then
            blnFechaFinal = ValidaFecha(txtFechaFinal.Text.Trim) 'obtenemos la fecha final de los controles de texto
        End If
        If blnFechaInicial Then
            If blnFechaFinal Then
                If Not txtFechaInicial.Text = Nothing And Not txtFechaFinal.Text = Nothing Then
                    ' The order check uses ConvierteFecha, whereas refreshGrid converts the same
                    ' text with CDate.
                    dtmFechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim) ' obtenemos la fecha inicial de los controles de texto
                    dtmFechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim) 'obtenemos la fecha final de los controles de texto
                    If dtmFechaInicial <= dtmFechaFinal Then
                        refreshGrid()
                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                ElseIf txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
                    refreshGrid()
                ElseIf Not txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
                    Common_Class.DisplayError(Me, "Falta la fecha final", False)
                Else
                    Common_Class.DisplayError(Me, "Falta la fecha inicial", False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
        End If
    End Sub

    ''' <summary>
    ''' With no warehouse ID, the grid is emptied and no query runs. Otherwise each name box is
    ''' looked up from its ID, or cleared when the ID is empty so no stale name remains, and
    ''' VerificaFecha decides whether refreshGrid runs.
    ''' </summary>
    Private Sub AplicaFiltro()
        ' verificamos que tenga bodega
        If Not txtIDBodega.Text = Nothing Then
            'nombre de bodega
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            ' Origen, destino, producto, tipo, division, grupo, familia, linea

            ' origen
            If Not txtIDOrigen.Text = Nothing Then
                txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
            Else
                txtNombreOrigen.Text = Nothing
            End If
            ' destino
            If Not txtIDDestino.Text = Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If
            ' producto
            If Not txtIDProducto.Text = Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(CStr(Session("Cia")), Trim(txtIDProducto.Text))
            Else
                txtNombreProducto.Text = Nothing
            End If
            ' tipo
            If Not txtIDTipoProducto.Text = Nothing Then
                ' CInt throws on non-numeric text; this is the first place the numeric filter
                ' boxes are converted on the way to the query.
                txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(txtIDTipoProducto.Text))
            Else
                txtNombreTipo.Text = Nothing
            End If
            ' division
            If Not txtIDDivisionProducto.Text = Nothing Then
                txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(txtIDDivisionProducto.Text), EntidadABC_Class.Entidad.DivisionProducto)
            Else
                txtNombreDivision.Text = Nothing
            End If
            ' grupo
            If Not txtIDGrupoProducto.Text = Nothing Then
                txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(txtIDGrupoProducto.Text), EntidadABC_Class.Entidad.GrupoProducto)
            Else
                txtNombreGrupo.Text = Nothing
            End If
            ' familia
            If Not txtIDFamiliaProducto.Text = Nothing Then
                txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(txtIDFamiliaProducto.Text), EntidadABC_Class.Entidad.FamiliaProducto)
            Else
                txtNombreFamilia.Text = Nothing
            End If
            ' linea
            If Not txtIDLineaVenta.Text = Nothing Then
                txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)
            Else
                txtNombreLineaVenta.Text = Nothing
            End If
            'checamos fechas y refrescamos el reporte
            VerificaFecha()
        Else
            ' Binding a Nothing source clears the rows left from an earlier request.
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If
    End Sub


#End Region

#Region "Permisos"
    ''' <summary>
    ''' Runs on every request before any other work. On postbacks EliminaCookie is called before
    ''' Valida is checked.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        Dim blnAcceso As Boolean


        If Me.Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If

        ' Passes the user name, the role held in Session("Rol") and three fixed arguments; a False
        ' result sends the user away.
        blnAcceso = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 36)
        If Not blnAcceso Then
            ' Response.Redirect ends the response by default, so the rest of Page_Load does not
            ' run for a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeguridad = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' ValidaPermisos must stay first so a denied user is redirected before any control is filled.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permisos
        ValidaPermisos()
        ' Controles
        If Not Page.IsPostBack Then
            ' Runs on first load only. The controls keep these values across postbacks, including
            ' the page path that VistaReporte uses as the report name.
            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString
            ' nombre de la pagina
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString()

            ' compania
            txtIDCompania.Text = Session("Cia")
            ' Session("Cia") is also the company refreshGrid sends to the query and the name
            ' lookups use.
            txtNombreCompania.Text = Session("CiaDesc")
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Every filter change, grouping change and page change goes through AplicaFiltro, so all
        ' of them rebuild the data the same way.
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Totals live in the text boxes between events of one bind: the header zeroes them, every data
    ''' row adds to them, and the footer prints them. Pager and separator items fall through without
    ''' effect.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                ' Assigning 0 to Text stores "0", so the first CDbl in CeldaGrid has a number to
                ' parse.
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadRequerida.Text = 0
                txtTotalCantidadAsignada.Text = 0
                txtTotalCantidadSurtida.Text = 0
                txtTotalCantidadCargada.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            ' DGDatos.Items holds only the rows on the current page, so with paging the count and
            ' the totals shown here cover that page.
            Case ListItemType.Footer
                ' la 1ra columna visible hace el conteo: ListItemType.Footer
                ' la 1ra columna visible en donde se proporciona el total ListItemType.Footer
                Select Case rblOpcion.SelectedValue
                    Case Opcion.AgrupadoDocto
                        ' The count goes in the first column VistaGrid shows for the grouping and
                        ' the "Total: " label in the next one. The label is written only when at
                        ' least one of the total columns 11 to 17 is visible.
                        e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then e.Item.Cells(1).Text = "Total: "
                    Case Opcion.AgrupadoDetalle
                        e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then e.Item.Cells(1).Text = "Total: "
                    Case Opcion.AgrupadoOrigen
                        ' The origen-based groupings use cells 3 and 4, matching the columns
                        ' VistaGrid shows for them.
                        e.Item.Cells(3).Text = "Registros: " + DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then e.Item.Cells(4).Text = "Total: "
                    Case Opcion.AgrupadoDestino
                        e.Item.Cells(5).Text = "Registros: " + DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then e.Item.Cells(6).Text = "Total: "
                    Case Opcion.AgrupadoProducto
                        e.Item.Cells(7).Text = "Registros: " + DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then e.Item.Cells(8).Text = "Total: "
                    Case Opcion.AgrupadoOrigenProducto
                        e.Item.Cells(3).Text = "Registros: " + DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then e.Item.Cells(4).Text = "Total: "
                    Case Opcion.AgrupadoDestinoProducto
                        e.Item.Cells(5).Text = "Registros: " + DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then e.Item.Cells(6).Text = "Total: "
                End Select
                ' 'Importacion"
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES)
                ' 'Requerido"
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalCantidadRequerida.Text), nDECIMALES)
                ' 'Asignado"
                e.Item.Cells(13).Text = Math.Round(CDbl(txtTotalCantidadAsignada.Text), nDECIMALES)
                ' 'Surtido"
                e.Item.Cells(14).Text = Math.Round(CDbl(txtTotalCantidadSurtida.Text), nDECIMALES)
                ' 'Embarque"
                e.Item.Cells(15).Text = Math.Round(CDbl(txtTotalCantidadCargada.Text), nDECIMALES)

                ' 'Peso"
                e.Item.Cells(16).Text = Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES)

                ' 'Volumen"
                e.Item.Cells(17).Text = Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES)

        End Select

    End Sub

    ''' <summary>
    ''' Setting CurrentPageIndex alone does not redraw rows; AplicaFiltro re-queries and rebinds so
    ''' the new page, its totals and the column view are shown.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex ' 'Reset the page index to the new index that is to be displayed()
        AplicaFiltro()
    End Sub


    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        ' A grouping change must re-query because the query kind, sort and column layout all
        ' depend on rblOpcion.
        AplicaFiltro()
    End Sub

    Private Sub rblOpcion1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion1.SelectedIndexChanged
        ' Switching between all records and supplied quantities changes TpoConsulta, so the data
        ' is fetched again.
        AplicaFiltro()
    End Sub
End Class
