' Shows a cyclic inventory history report for one warehouse in a DataGrid, filtered by inventory
' status, location, product, product classification and date range. Applying the filter looks up
' the names for the entered IDs, checks the dates, and then runs one of three queries picked by
' rblOpcion1 (starting quantity, final quantity, or both plus their difference), grouped by
' location or by product according to rblOpcion. While the grid binds, ItemDataBound adds up the
' quantity columns in text boxes that are reset at the header row and written into the footer row.
' After binding, column visibility comes first from the user's saved layout for this report, and
' then VistaGrid overrides it for the columns tied to the selected options.
Imports System.Web.UI.WebControls

Public Class inv_InventarioCiclicoHist
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Compared against rblOpcion.SelectedValue, so the list items must carry the values "1" and
    ''' "2" for either grouping to be picked.
    ''' </summary>
    Private Enum Opcion As Integer
        AgrupadoUbicacion = 1
        AgrupadoProducto = 2
    End Enum
    ''' <summary>
    ''' Compared against rblOpcion1.SelectedValue. The chosen value decides which query runs, which
    ''' of quantity columns 11, 12 and 13 are shown, and which running totals CeldaGrid adds up.
    ''' </summary>
    Private Enum Opcion1 As Integer
        Inicial = 1
        Final = 2
        Diferencia = 3
    End Enum
    ''' <summary>
    ''' Default inventory status that Page_Load writes into the status filter on the first request.
    ''' </summary>
    Private Enum EstadoInventario As Integer
        AjusteInventarioTerminado = 12
    End Enum

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Refreshed with the current time after every query attempt, whether it succeeded or failed.
    ''' </summary>
    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the request's URL path, set on the first load, and serves as the report key when
    ''' VistaReporte reads the user's saved column layout.
    ''' </summary>
    Protected WithEvents txtNombreReporte As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled only when the user has no saved layout, together with txtNombreColumnas, with the
    ''' grid's column indexes and header texts joined by commas.
    ''' </summary>
    Protected WithEvents txtPosiciones As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreColumnas As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Warehouse filter. AplicaFiltro queries only when it is filled, and each refresh method
    ''' converts it to Long without checking.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Running total of the difference column (13). txtTotalCantidadS and txtTotalCantidadC hold
    ''' the totals of columns 11 and 12. They carry values from one ItemDataBound call to the next.
    ''' </summary>
    Protected WithEvents txtTotalCantidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadS As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadC As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDivisionProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDivision As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDGrupoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreGrupo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDFamiliaProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreFamilia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreLineaVenta As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Quantity view: starting, final or difference (see Opcion1). It is enabled again after each
    ''' successful query.
    ''' </summary>
    Protected WithEvents rblOpcion1 As System.Web.UI.WebControls.RadioButtonList
    ''' <summary>
    ''' Grouping choice (see Opcion). It selects the query, the sort fields, and which of columns 0
    ''' to 9 are shown.
    ''' </summary>
    Protected WithEvents rblOpcion As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Column layout used throughout: indexes 0 to 9 are descriptive columns, of which 0 to 5 are
    ''' hidden when grouping by product, and 11, 12 and 13 are the starting, final and difference
    ''' quantities. VistaGrid never changes column 10.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdMotivoAjuste As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDivision As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFamilia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLinea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaInicial As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaFinal As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Starts disabled until a query succeeds, as each refresh method enables it only on success.
    ''' </summary>
    Protected WithEvents cmdConfiguracion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Private Procedure"
    ''' <summary>
    ''' Applies the selected options to column visibility. Because every refresh method calls it
    ''' right after VistaReporte, it overrides the saved layout for columns 0 to 9 and 11 to 13.
    ''' Only other columns, such as 10, keep the visibility that VistaReporte saved. A value that
    ''' matches no case leaves those columns as they were.
    ''' </summary>
    Private Sub VistaGrid()
        Select Case rblOpcion1.SelectedValue
            Case Opcion1.Inicial
                DGDatos.Columns(11).Visible = True
                DGDatos.Columns(12).Visible = False
                DGDatos.Columns(13).Visible = False
            Case Opcion1.Final
                DGDatos.Columns(11).Visible = False
                DGDatos.Columns(12).Visible = True
                DGDatos.Columns(13).Visible = False
            Case Opcion1.Diferencia
                ' The difference view shows both source quantities next to their difference, so
                ' that all three totals CeldaGrid computes in that mode can be seen.
                DGDatos.Columns(11).Visible = True
                DGDatos.Columns(12).Visible = True
                DGDatos.Columns(13).Visible = True
            Case Else
        End Select


        ' Grouping by location shows all ten descriptive columns. Grouping by product hides 0 to
        ' 5, which is why the footer labels move to columns 6 and 7 in that mode.
        Select Case rblOpcion.SelectedValue
            Case Opcion.AgrupadoUbicacion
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

            Case Opcion.AgrupadoProducto
                DGDatos.Columns(0).Visible = False
                DGDatos.Columns(1).Visible = False
                DGDatos.Columns(2).Visible = False
                DGDatos.Columns(3).Visible = False
                DGDatos.Columns(4).Visible = False
                DGDatos.Columns(5).Visible = False
                DGDatos.Columns(6).Visible = True
                DGDatos.Columns(7).Visible = True
                DGDatos.Columns(8).Visible = True
                DGDatos.Columns(9).Visible = True
        End Select

    End Sub
    ''' <summary>
    ''' Looks up the saved column layout for the current user and the report key in
    ''' txtNombreReporte. Each saved row gives a column index in Posicion and a flag in Visible.
    ''' Only the exact text "SI" shows the column, and any other value hides it. Each Posicion must
    ''' be a valid index into DGDatos.Columns.
    ''' </summary>
    Private Sub VistaReporte()

        Dim lobjVistaReporte As New VistaReporte_Class
        Dim ldtsVistaReporte As DataSet
        Dim ldtbVistaReporte As DataTable
        Dim ldrVistaReportes As DataRow
        Dim liInt As Integer = 0

        lobjVistaReporte.IDUsuario = User.Identity.Name.Trim
        lobjVistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        ' A failed lookup sets Err, and the error text is then shown instead of changing the grid.
        ldtsVistaReporte = lobjVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not lobjVistaReporte.Err Then
            ldtbVistaReporte = ldtsVistaReporte.Tables(0)
            If ldtbVistaReporte.Rows.Count > 0 Then
                For Each ldrVistaReportes In ldtbVistaReporte.Rows
                    ' Reads rows by the counter liInt, which goes up in step with the For Each
                    ' loop, so row liInt is the same row the loop is on.
                    lobjVistaReporte.Posicion = CInt(ldtbVistaReporte.Rows(liInt).Item("Posicion"))
                    lobjVistaReporte.Visible = CStr(ldtbVistaReporte.Rows(liInt).Item("Visible"))

                    If lobjVistaReporte.Visible = "SI" Then
                        DGDatos.Columns(lobjVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(lobjVistaReporte.Posicion).Visible = False
                    End If
                    liInt = liInt + 1
                Next
            Else
                'No existe reporte configurado, entonces se carga la tabla de parametros para configurar el nuevo reporte
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For liInt = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(liInt), ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(liInt).HeaderText.Trim, ",")
                Next
            End If
        Else
            Common_Class.DisplayError(Me, lobjVistaReporte.ErrorStr, False)
        End If

        lobjVistaReporte = Nothing

    End Sub
    ''' <summary>
    ''' Difference query. It uses the same class as the starting-quantity query but with the
    ''' DiferenciaSistemaConteoCiclico options, so each row carries the starting quantity, the final
    ''' quantity and their difference. Its filter building and binding steps match refreshGridFinal
    ''' and refreshGridInicial, so a change to one usually belongs in all three.
    ''' </summary>
    Private Sub refreshGridDiferencia()

        Dim lo As New HistUbicacionProductoInvSis_Class

        ' The company comes from the session, not from txtIDCompania, so the query always follows
        ' the logged-in company.
        lo.IDBodega = CType(txtIDBodega.Text.Trim, Long)
        lo.IDCompania = CType(Session("Cia"), Long)

        ' Each optional filter is set only when its text box is not empty (an empty string equals
        ' Nothing for VB strings). An empty field leaves the property at whatever default the data
        ' class has.
        If txtIDEstadoInventario.Text <> Nothing Then lo.IDEstadoInventario = CInt(txtIDEstadoInventario.Text.Trim)
        If txtIDUbicacion.Text <> Nothing Then lo.IDUbicacion = CType(txtIDUbicacion.Text.Trim, Long)
        If txtIDProducto.Text <> Nothing Then lo.IDProducto = txtIDProducto.Text.Trim
        If txtFechaInicial.Text <> Nothing Then lo.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        ' The end date is moved to the start of the following day. For example, an end date of the
        ' 15th is passed as the 16th at 00:00, so that records with any time of day on the 15th
        ' come before the bound.
        If txtFechaFinal.Text <> Nothing Then lo.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))

        If txtIDTipoProducto.Text <> Nothing Then lo.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        If txtIDDivisionProducto.Text <> Nothing Then lo.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        If txtIDGrupoProducto.Text <> Nothing Then lo.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        If txtIDFamiliaProducto.Text <> Nothing Then lo.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        If txtIDLineaVenta.Text <> Nothing Then lo.IDLineaVenta = CInt(txtIDLineaVenta.Text)

        ' Sorting is always ascending. Only the sort fields change with the grouping, matching the
        ' key columns of each grouped query.
        lo.TipoOrdena = "Asc"

        Select Case rblOpcion.SelectedValue
            Case Opcion.AgrupadoUbicacion
                lo.CampoOrdena = "HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto"
                DGDatos.DataSource = lo.Selecciona(HistUbicacionProductoInvSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoUbicacion)
            Case Opcion.AgrupadoProducto
                lo.CampoOrdena = "HUPI.IDCompania, HUPI.IDProducto"
                DGDatos.DataSource = lo.Selecciona(HistUbicacionProductoInvSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto)

        End Select

        ' DataBind comes first because binding raises ItemDataBound, which computes the totals and
        ' the footer. The column layout is applied only when at least one row came back.
        If Not lo.Err Then
            rblOpcion.Enabled = True
            rblOpcion1.Enabled = True
            cmdConfiguracion.Disabled = False
            DGDatos.DataBind()
            If DGDatos.Items.Count > 0 Then
                VistaReporte()
                VistaGrid()
            End If

        Else
            Common_Class.DisplayError(Me, lo.ErrorStr, False)
        End If

        lblTimeStamp.Text = Now.ToString
        lo = Nothing

    End Sub
    ''' <summary>
    ''' Final-quantity query. It is the one refresh method that uses HistUbicacionProductoInv_Class
    ''' instead of the Sis class. It applies the same filters, one-day end-date shift and sorting as
    ''' the other two.
    ''' </summary>
    Private Sub refreshGridFinal()

        Dim lo As New HistUbicacionProductoInv_Class

        lo.IDBodega = CType(txtIDBodega.Text.Trim, Long)
        lo.IDCompania = CType(Session("Cia"), Long)

        If txtIDEstadoInventario.Text <> Nothing Then lo.IDEstadoInventario = CInt(txtIDEstadoInventario.Text.Trim)
        If txtIDUbicacion.Text <> Nothing Then lo.IDUbicacion = CType(txtIDUbicacion.Text.Trim, Long)
        If txtIDProducto.Text <> Nothing Then lo.IDProducto = txtIDProducto.Text.Trim
        If txtFechaInicial.Text <> Nothing Then lo.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        If txtFechaFinal.Text <> Nothing Then lo.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))

        If txtIDTipoProducto.Text <> Nothing Then lo.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        If txtIDDivisionProducto.Text <> Nothing Then lo.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        If txtIDGrupoProducto.Text <> Nothing Then lo.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        If txtIDFamiliaProducto.Text <> Nothing Then lo.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        If txtIDLineaVenta.Text <> Nothing Then lo.IDLineaVenta = CInt(txtIDLineaVenta.Text)

        lo.TipoOrdena = "Asc"

        Select Case rblOpcion.SelectedValue
            Case Opcion.AgrupadoUbicacion
                lo.CampoOrdena = "HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto"
                DGDatos.DataSource = lo.Selecciona(HistUbicacionProductoInv_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion)
            Case Opcion.AgrupadoProducto
                lo.CampoOrdena = "HUPI.IDCompania, HUPI.IDProducto"
                DGDatos.DataSource = lo.Selecciona(HistUbicacionProductoInv_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto)

        End Select

        ' On success, the option lists and the configuration button are enabled again. On failure,
        ' the data class's error text is shown, and the grid is neither rebound nor rearranged.
        If Not lo.Err Then
            rblOpcion.Enabled = True
            rblOpcion1.Enabled = True
            cmdConfiguracion.Disabled = False
            DGDatos.DataBind()
            If DGDatos.Items.Count > 0 Then
                VistaReporte()
                VistaGrid()
            End If

        Else
            Common_Class.DisplayError(Me, lo.ErrorStr, False)
        End If

        lblTimeStamp.Text = Now.ToString
        lo = Nothing

    End Sub
    ''' <summary>
    ''' Starting-quantity query. It uses HistUbicacionProductoInvSis_Class with the
    ''' PorUbicacionEstadoInventario options, grouped by location or by product.
    ''' </summary>
    Private Sub refreshGridInicial()

        Dim lo As New HistUbicacionProductoInvSis_Class

        lo.IDBodega = CType(txtIDBodega.Text.Trim, Long)
        lo.IDCompania = CType(Session("Cia"), Long)

        If txtIDEstadoInventario.Text <> Nothing Then lo.IDEstadoInventario = CInt(txtIDEstadoInventario.Text.Trim)
        If txtIDUbicacion.Text <> Nothing Then lo.IDUbicacion = CType(txtIDUbicacion.Text.Trim, Long)
        If txtIDProducto.Text <> Nothing Then lo.IDProducto = txtIDProducto.Text.Trim
        If txtFechaInicial.Text <> Nothing Then lo.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        If txtFechaFinal.Text <> Nothing Then lo.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))

        If txtIDTipoProducto.Text <> Nothing Then lo.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        If txtIDDivisionProducto.Text <> Nothing Then lo.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        If txtIDGrupoProducto.Text <> Nothing Then lo.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        If txtIDFamiliaProducto.Text <> Nothing Then lo.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        If txtIDLineaVenta.Text <> Nothing Then lo.IDLineaVenta = CInt(txtIDLineaVenta.Text)

        lo.TipoOrdena = "Asc"

        Select Case rblOpcion.SelectedValue
            Case Opcion.AgrupadoUbicacion
                lo.CampoOrdena = "HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto"
                DGDatos.DataSource = lo.Selecciona(HistUbicacionProductoInvSis_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion)
            Case Opcion.AgrupadoProducto
                lo.CampoOrdena = "HUPI.IDCompania, HUPI.IDProducto"
                DGDatos.DataSource = lo.Selecciona(HistUbicacionProductoInvSis_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto)

        End Select

        ' This follows the same success and failure handling as the other two refresh methods, so
        ' the three stay consistent for the user.
        If Not lo.Err Then
            rblOpcion.Enabled = True
            rblOpcion1.Enabled = True
            cmdConfiguracion.Disabled = False
            DGDatos.DataBind()
            If DGDatos.Items.Count > 0 Then
                VistaReporte()
                VistaGrid()
            End If

        Else
            Common_Class.DisplayError(Me, lo.ErrorStr, False)
        End If

        lblTimeStamp.Text = Now.ToString
        lo = Nothing

    End Sub
    ''' <summary>
    ''' Called for each data row (item or alternating item) while the grid binds. It adds the row's
    ''' visible quantities to the running totals for the selected view. Each addend and the current
    ''' total are rounded to nDECIMALES places before adding. For example, with 2 places, a total of
    ''' "1.5" plus a cell of "2.346" becomes 1.5 + 2.35 = 3.85. The totals start at 0 only because
    ''' the header row resets them first.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        Dim liValue As Double

        Select Case rblOpcion1.SelectedValue
            Case Opcion1.Inicial
                ' A DataGrid renders an empty or null bound value as "&nbsp;". Skipping that text
                ' keeps CDbl from throwing on blank cells.
                If e.Item.Cells(11).Text <> "&nbsp;" Then

                    ' The total lives as text and is converted back with CDbl on every row, so it
                    ' must stay numeric from the header reset until the footer.
                    txtTotalCantidadS.Text = CStr(Math.Round(CDbl(txtTotalCantidadS.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES))
                End If
            Case Opcion1.Final
                If e.Item.Cells(12).Text <> "&nbsp;" Then

                    txtTotalCantidadC.Text = CStr(Math.Round(CDbl(txtTotalCantidadC.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES))
                End If
            Case Opcion1.Diferencia
                If e.Item.Cells(11).Text <> "&nbsp;" Then

                    txtTotalCantidadS.Text = CStr(Math.Round(CDbl(txtTotalCantidadS.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES))

                End If

                If e.Item.Cells(12).Text <> "&nbsp;" Then

                    txtTotalCantidadC.Text = CStr(Math.Round(CDbl(txtTotalCantidadC.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES))

                End If

                If e.Item.Cells(13).Text <> "&nbsp;" Then

                    ' The difference cell is coloured by its sign: zero is black, a positive value
                    ' is red and a negative value is blue. Only the difference view does this.
                    liValue = CDbl(e.Item.Cells(13).Text)

                    If liValue = 0 Then
                        e.Item.Cells(13).ForeColor = System.Drawing.Color.Black
                    ElseIf liValue > 0 Then
                        e.Item.Cells(13).ForeColor = System.Drawing.Color.Red
                    Else
                        e.Item.Cells(13).ForeColor = System.Drawing.Color.Blue
                    End If


                    ' Only the difference view adds to txtTotalCantidad. In the other views it
                    ' stays at the header's 0, so the footer shows 0 for column 13.
                    txtTotalCantidad.Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES))

                End If


            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Looks up the product name, checks the date filters, and runs the refresh method for the
    ''' selected quantity view. Either both dates or neither must be given. When both are given, the
    ''' start must not be later than the end. Format errors are reported before missing-date errors,
    ''' and the start date's format is checked before the end date's.
    ''' </summary>
    Private Sub VerificaFecha()
        Dim lbValidoI As Boolean = True
        Dim lbValidoF As Boolean = True

        Dim ldFechaI As Date
        Dim ldFechaF As Date

        ' AplicaFiltro has already filled the product name, so this lookup repeats it with the
        ' same company and trimmed ID.
        If txtIDProducto.Text <> Nothing Then txtNombreProducto.Text = Producto_Class.readIndex(CType(Session("Cia"), Long), txtIDProducto.Text.Trim)

        If txtFechaInicial.Text <> Nothing Then

            ' An empty date field counts as valid here. The checks below then decide whether only
            ' one date is missing.
            lbValidoI = ValidaFecha(txtFechaInicial.Text.Trim)
        End If

        If txtFechaFinal.Text <> Nothing Then
            lbValidoF = ValidaFecha(txtFechaFinal.Text.Trim)
        End If

        If lbValidoI Then
            If lbValidoF Then

                If txtFechaInicial.Text <> Nothing And txtFechaFinal.Text <> Nothing Then
                    'Verifica la validez de la fecha inicial contra la final
                    ldFechaI = ConvierteFecha(txtFechaInicial.Text.Trim)
                    ldFechaF = ConvierteFecha(txtFechaFinal.Text.Trim)

                    ' Equal dates pass. With the one-day shift in the refresh methods, a single
                    ' day such as the 15th to the 15th covers that whole day.
                    If ldFechaI <= ldFechaF Then
                        Select Case rblOpcion1.SelectedValue
                            Case Opcion1.Inicial
                                refreshGridInicial()
                            Case Opcion1.Final
                                refreshGridFinal()
                            Case Opcion1.Diferencia
                                refreshGridDiferencia()
                            Case Else

                        End Select

                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                ElseIf txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
                    Select Case rblOpcion1.SelectedValue
                        Case Opcion1.Inicial
                            refreshGridInicial()
                        Case Opcion1.Final
                            refreshGridFinal()
                        Case Opcion1.Diferencia
                            refreshGridDiferencia()
                        Case Else

                    End Select

                ElseIf txtFechaInicial.Text <> Nothing And txtFechaFinal.Text = Nothing Then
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
    ''' Runs for the filter button and for changes to either option list. Without a warehouse it
    ''' empties the grid and runs no query. Otherwise it shows the name for every filled ID, clears
    ''' the name for every empty one, and then hands off to VerificaFecha.
    ''' </summary>
    Private Sub AplicaFiltro()

        If txtIDBodega.Text <> Nothing Then

            ' Only the warehouse name lookup uses the untrimmed ID text, while most other lookups
            ' trim first.
            txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))
            If txtIDEstadoInventario.Text <> Nothing Then
                txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoInventario.Text.Trim), EntidadC_Class.Entidad.EstadoInventario)
            Else
                txtNombreEstadoInventario.Text = Nothing
            End If
            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(CType(Session("Cia"), Long), Trim(txtIDProducto.Text))
            Else
                txtNombreProducto.Text = Nothing
            End If
            If txtIDTipoProducto.Text <> Nothing Then
                txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(txtIDTipoProducto.Text))
            Else
                txtNombreTipo.Text = Nothing
            End If
            If txtIDDivisionProducto.Text <> Nothing Then
                txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(txtIDDivisionProducto.Text), EntidadABC_Class.Entidad.DivisionProducto)
            Else
                txtNombreDivision.Text = Nothing
            End If
            If txtIDGrupoProducto.Text <> Nothing Then
                txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(txtIDGrupoProducto.Text), EntidadABC_Class.Entidad.GrupoProducto)
            Else
                txtNombreGrupo.Text = Nothing
            End If
            If txtIDFamiliaProducto.Text <> Nothing Then
                txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(txtIDFamiliaProducto.Text), EntidadABC_Class.Entidad.FamiliaProducto)
            Else
                txtNombreFamilia.Text = Nothing
            End If
            If txtIDLineaVenta.Text <> Nothing Then
                txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)
            Else
                txtNombreLineaVenta.Text = Nothing
            End If

            VerificaFecha()
        Else
            ' Binding to Nothing empties the grid. The header and footer handling in ItemDataBound
            ' does not produce totals here.
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If

    End Sub
    ''' <summary>
    ''' Runs on every request, before any other page logic. On postbacks it first calls
    ''' EliminaCookie and then checks the user and session role against fixed access parameters.
    ''' Response.Redirect by default ends the response, so a user who fails the check never reaches
    ''' the rest of Page_Load.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim lValid As Boolean
        Dim lobjSecurity As New Seguridad_Class

        If Page.IsPostBack Then lobjSecurity.EliminaCookie(Page)

        lValid = lobjSecurity.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 36)

        If Not lValid Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        '**********************************************************
        'Terminación del Script
        '**********************************************************
        lobjSecurity = Nothing

    End Sub
#End Region

#Region "Event Handler"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()

        ' Defaults are set only on the first request, so a postback keeps whatever the user
        ' entered in the filters.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString
            ' The page path is the key under which the column layout is saved and read per user.
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            txtIDCompania.Text = CType(Session("Cia"), String)
            txtNombreCompania.Text = CType(Session("CiaDesc"), String)
            'Parametros
            txtIDEstadoInventario.Text = CType(EstadoInventario.AjusteInventarioTerminado, String)
            txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoInventario.Text.Trim), EntidadC_Class.Entidad.EstadoInventario)


        End If
    End Sub

    ''' <summary>
    ''' The only handler that starts a query on demand. The option lists call the same routine.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The grid raises this for the header row first, then once for each data row, then for the
    ''' footer. That order is what lets the totals reset, add up and then be shown.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadS.Text = CStr(0)
                txtTotalCantidadC.Text = CStr(0)
                txtTotalCantidad.Text = CStr(0)
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            ' The count and "Total" labels go in the first visible descriptive columns: 0 and 6
            ' when grouped by location, and 6 and 7 when grouped by product, since columns 0 to 5
            ' are hidden in that mode. The "Total" label appears only when at least one quantity
            ' cell is visible.
            Case ListItemType.Footer
                Select Case rblOpcion.SelectedValue
                    Case Opcion.AgrupadoUbicacion
                        e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If
                    Case Opcion.AgrupadoProducto
                        e.Item.Cells(6).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Then
                            e.Item.Cells(7).Text = "Total: "
                        End If

                End Select
                ' All three totals are always written, rounded to nDECIMALES places. A total that
                ' was not added to in the current view shows its header value of 0.
                e.Item.Cells(11).Text = CStr(Math.Round(CDbl(txtTotalCantidadS.Text), nDECIMALES))
                e.Item.Cells(12).Text = CStr(Math.Round(CDbl(txtTotalCantidadC.Text), nDECIMALES))
                e.Item.Cells(13).Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES))

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Changing the grouping runs the whole filter again, because each grouping uses a different
    ''' query and sort order.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Changing the quantity view also runs the filter again, since each view has its own query and
    ''' its own totals.
    ''' </summary>
    Private Sub rblOpcion1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion1.SelectedIndexChanged
        AplicaFiltro()
    End Sub
#End Region


End Class
