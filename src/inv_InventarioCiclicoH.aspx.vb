' Shows cycle-count inventory history for one warehouse, filtered by inventory state, location,
' product, date range and product classification, and grouped by location or by product. Page_Load
' checks permissions on every request and, on first load, fills default values, including
' inventory state 12. The filter button and both radio lists call AplicaFiltro, which looks up
' display names, and VerificaFecha checks the dates and then runs one of three refresh methods
' chosen by rblOpcion1. Each refresh builds a query object, binds DGDatos and, if rows come back,
' applies the saved column layout and then the option-driven visibility. While the grid binds, the
' header, row and footer events keep running totals in hidden text boxes, so column indices 0 to
' 13 must match across VistaGrid, CeldaGrid and the footer code.
Partial Class inv_InventarioCiclicoH
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Compared against rblOpcion.SelectedValue, a string, so the radio list's item values must be
    ''' "1" and "2" for any Select Case in this page to match.
    ''' </summary>
    Private Enum Opcion
        AgrupadoUbicacion = 1
        AgrupadoProducto = 2
    End Enum

    ''' <summary>
    ''' Compared against rblOpcion1.SelectedValue. It picks which query runs and which of the
    ''' quantity columns 11, 12 and 13 are shown and totalled.
    ''' </summary>
    Private Enum Opcion1
        Inicial = 1
        Final = 2
        Diferencia = 3
    End Enum

    ''' <summary>
    ''' Its only member is used as the default inventory-state filter that Page_Load writes into
    ''' txtIDEstadoInventario on first load.
    ''' </summary>
    Private Enum EstadoInventario
        AjusteInventarioTerminado = 12
    End Enum

    ''' <summary>
    ''' Sets column visibility from both radio lists. It runs after VistaReporte, so for columns 0
    ''' to 9 and 11 to 13 the option-driven settings override the user's saved layout. Column 10 and
    ''' any column past 13 keep whatever VistaReporte set.
    ''' </summary>
    Private Sub VistaGrid()
        Dim Opcion As String

        Opcion = Me.rblOpcion1.SelectedValue
        Select Case Opcion
            Case inv_InventarioCiclicoH.Opcion1.Inicial
                ' Inicial shows only column 11, whose values CeldaGrid adds into
                ' txtTotalCantidadS.
                Me.DGDatos.Columns(11).Visible = True
                Me.DGDatos.Columns(12).Visible = False
                Me.DGDatos.Columns(13).Visible = False
            Case inv_InventarioCiclicoH.Opcion1.Final
                ' Final shows only column 12, whose values CeldaGrid adds into txtTotalCantidadC.
                Me.DGDatos.Columns(11).Visible = False
                Me.DGDatos.Columns(12).Visible = True
                Me.DGDatos.Columns(13).Visible = False
            Case inv_InventarioCiclicoH.Opcion1.Diferencia
                ' Diferencia shows all three quantity columns, and CeldaGrid also totals and
                ' colours column 13.
                Me.DGDatos.Columns(11).Visible = True
                Me.DGDatos.Columns(12).Visible = True
                Me.DGDatos.Columns(13).Visible = True
            ' An unrecognised value leaves the current visibility of columns 11 to 13 unchanged.
            Case Else
                Exit Select
        End Select

        Opcion = Me.rblOpcion.SelectedValue
        Select Case Opcion
            Case inv_InventarioCiclicoH.Opcion.AgrupadoUbicacion
                ' Location grouping shows columns 0 to 9. The footer then writes the record count
                ' into column 0.
                Me.DGDatos.Columns(0).Visible = True
                Me.DGDatos.Columns(1).Visible = True
                Me.DGDatos.Columns(2).Visible = True
                Me.DGDatos.Columns(3).Visible = True
                Me.DGDatos.Columns(4).Visible = True
                Me.DGDatos.Columns(5).Visible = True
                Me.DGDatos.Columns(6).Visible = True
                Me.DGDatos.Columns(7).Visible = True
                Me.DGDatos.Columns(8).Visible = True
                Me.DGDatos.Columns(9).Visible = True
            Case inv_InventarioCiclicoH.Opcion.AgrupadoProducto
                ' Product grouping hides columns 0 to 5, so the footer moves its count label to
                ' column 6 and its total label to column 7.
                Me.DGDatos.Columns(0).Visible = False
                Me.DGDatos.Columns(1).Visible = False
                Me.DGDatos.Columns(2).Visible = False
                Me.DGDatos.Columns(3).Visible = False
                Me.DGDatos.Columns(4).Visible = False
                Me.DGDatos.Columns(5).Visible = False
                Me.DGDatos.Columns(6).Visible = True
                Me.DGDatos.Columns(7).Visible = True
                Me.DGDatos.Columns(8).Visible = True
                Me.DGDatos.Columns(9).Visible = True
            Case Else
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Loads the column layout saved for the current user and report name. The report name comes
    ''' from txtNombreReporte, which Page_Load sets to the page's URL path. A stored layout drives
    ''' column visibility. When none is stored, the method instead writes the grid's column
    ''' positions and header texts into the two text boxes.
    ''' </summary>
    Private Sub VistaReporte()
        Dim oReporte As New VistaReporte_Class
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable
        Dim oDataRow As DataRow
        Dim i As Integer = 0
        Dim Posicion As Integer

        oReporte.IDUsuario = Me.User.Identity.Name.Trim
        oReporte.NombreReporte = Me.txtNombreReporte.Text.Trim
        ' Errors from the lookup are shown on the page. In that case visibility is left as the
        ' grid already had it.
        oDataSet = oReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If oReporte.Err Then
            Common_Class.DisplayError(Me, oReporte.ErrorStr, False)
        Else
            oDataTable = oDataSet.Tables(0)
            If oDataTable.Rows.Count > 0 Then
                ' The loop reads rows through the counter i rather than oDataRow. Both advance one
                ' row per pass, so they always refer to the same row.
                For Each oDataRow In oDataTable.Rows
                    ' Posicion is used directly as a column index, so a stored value outside 0 to
                    ' Columns.Count-1 raises an out-of-range error.
                    oReporte.Posicion = CType(oDataTable.Rows(i)("Posicion"), Integer)
                    oReporte.Visible = CType(oDataTable.Rows(i)("Visible"), String)
                    ' This is an exact, case-sensitive string match. Any stored value other than
                    ' "SI" hides the column.
                    If oReporte.Visible = "SI" Then
                        Me.DGDatos.Columns(oReporte.Posicion).Visible = True
                    Else
                        Me.DGDatos.Columns(oReporte.Posicion).Visible = False
                    End If
                    i += 1
                Next
            Else
                ' With no saved layout, every column position and header text is passed through
                ' ConcatenaCadena with a comma separator. The text boxes are emptied first so the
                ' lists are rebuilt on every refresh.
                Me.txtPosiciones.Text = vbNullString
                Me.txtNombreColumnas.Text = vbNullString
                ' Walks every column index from 0 up, so the positions list and the header list
                ' line up entry for entry.
                For Posicion = 0 To Me.DGDatos.Columns.Count - 1
                    Me.txtPosiciones.Text = ConcatenaCadena(Me.txtPosiciones.Text, CStr(Posicion), ",")
                    Me.txtNombreColumnas.Text = ConcatenaCadena(Me.txtNombreColumnas.Text, Me.DGDatos.Columns(Posicion).HeaderText.Trim, ",")
                Next
            End If
        End If
        oReporte = Nothing
    End Sub

    ''' <summary>
    ''' Runs the difference query through HistUbicacionProductoInvSis_Class. Warehouse and company
    ''' are always set. The warehouse is never empty here because AplicaFiltro only continues when
    ''' txtIDBodega has text. Every other filter is set only when its text box is non-empty;
    ''' otherwise the property keeps whatever value the class starts with. Non-numeric text in a
    ''' numeric filter box makes CType throw.
    ''' </summary>
    Private Sub refreshGridDiferencia()
        Dim oMovimiento As New HistUbicacionProductoInvSis_Class
        Dim Opcion As String

        ' Company comes from the session rather than from a text box, so a user can only query the
        ' company tied to the session.
        oMovimiento.IDBodega = CType(Me.txtIDBodega.Text.Trim, Long)
        oMovimiento.IDCompania = CType(Session("Cia"), Long)
        If Me.txtIDEstadoInventario.Text <> vbNullString Then
            oMovimiento.IDEstadoInventario = CType(Me.txtIDEstadoInventario.Text.Trim, Integer)
        End If

        If Me.txtIDUbicacion.Text <> vbNullString Then
            oMovimiento.IDUbicacion = CType(Me.txtIDUbicacion.Text.Trim, Long)
        End If

        If Me.txtIDProducto.Text <> vbNullString Then
            ' The product ID is passed as trimmed text, not converted to a number.
            oMovimiento.IDProducto = Me.txtIDProducto.Text.Trim
        End If

        If Me.txtFechaInicial.Text <> vbNullString Then
            oMovimiento.FechaInicial = CType(Me.txtFechaInicial.Text.Trim, Date)
        End If

        If Me.txtFechaFinal.Text <> vbNullString Then
            ' The end of the range moves to midnight of the following day. A final date of day D
            ' becomes D+1 at 00:00, so records made during day D are not cut off by their time of
            ' day.
            oMovimiento.FechaFinal = DateAdd(DateInterval.Day, 1, CType(Me.txtFechaFinal.Text.Trim, Date))
        End If


        If Me.txtIDTipoProducto.Text <> vbNullString Then
            oMovimiento.IDTipoProducto = CType(Me.txtIDTipoProducto.Text, Integer)
        End If


        If Me.txtIDDivisionProducto.Text <> vbNullString Then
            oMovimiento.IDDivisionProducto = CType(Me.txtIDDivisionProducto.Text, Integer)
        End If


        If Me.txtIDGrupoProducto.Text <> vbNullString Then
            oMovimiento.IDGrupoProducto = CType(Me.txtIDGrupoProducto.Text, Integer)
        End If


        If Me.txtIDFamiliaProducto.Text <> vbNullString Then
            oMovimiento.IDFamiliaProducto = CType(Me.txtIDFamiliaProducto.Text, Integer)
        End If


        If Me.txtIDLineaVenta.Text <> vbNullString Then
            oMovimiento.IDLineaVenta = CType(Me.txtIDLineaVenta.Text, Integer)
        End If


        ' Sort columns use the HUPI alias. The location grouping sorts by warehouse, location,
        ' company and product; the product grouping sorts by company and product only.
        oMovimiento.TipoOrdena = "Asc"
        Opcion = Me.rblOpcion.SelectedValue
        Select Case Opcion
            Case inv_InventarioCiclicoH.Opcion.AgrupadoUbicacion
                oMovimiento.CampoOrdena = "HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto"
                Me.DGDatos.DataSource = oMovimiento.Selecciona(HistUbicacionProductoInvSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoUbicacion)
            Case inv_InventarioCiclicoH.Opcion.AgrupadoProducto
                oMovimiento.CampoOrdena = "HUPI.IDCompania, HUPI.IDProducto"
                Me.DGDatos.DataSource = oMovimiento.Selecciona(HistUbicacionProductoInvSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclicoAgrupadoProducto)
        End Select


        If oMovimiento.Err Then
            Common_Class.DisplayError(Me, oMovimiento.ErrorStr, False)
        Else
            ' The option lists and the configuration button are enabled only after a query
            ' succeeds, so the user cannot change layout before data exists.
            Me.rblOpcion.Enabled = True
            Me.rblOpcion1.Enabled = True
            Me.cmdConfiguracion.Disabled = False
            ' DataBind raises ItemDataBound for the header, each row and the footer. The running
            ' totals are therefore computed here, before the visibility methods below run.
            DGDatos.DataBind()

            ' The saved layout and option-driven visibility are applied only when rows came back.
            ' An empty result leaves the columns as they were.
            If Me.DGDatos.Items.Count > 0 Then
                Me.VistaReporte()
                Me.VistaGrid()
            End If
        End If


        ' The timestamp is refreshed whether or not the query failed.
        Me.lblTimeStamp.Text = Now.ToString
        oMovimiento = Nothing
    End Sub

    ''' <summary>
    ''' Same filter set-up as the other two refresh methods, but it uses
    ''' HistUbicacionProductoInv_Class instead of the Sis class. Changes to the filters have to be
    ''' repeated in all three methods.
    ''' </summary>
    Private Sub refreshGridFinal()
        Dim oMovimiento As New HistUbicacionProductoInv_Class
        Dim Opcion As String

        oMovimiento.IDBodega = CType(Me.txtIDBodega.Text.Trim, Long)
        oMovimiento.IDCompania = CType(Session("Cia"), Long)
        If Me.txtIDEstadoInventario.Text <> vbNullString Then
            oMovimiento.IDEstadoInventario = CType(Me.txtIDEstadoInventario.Text.Trim, Integer)
        End If

        If Me.txtIDUbicacion.Text <> vbNullString Then
            oMovimiento.IDUbicacion = CType(Me.txtIDUbicacion.Text.Trim, Long)
        End If

        If Me.txtIDProducto.Text <> vbNullString Then
            oMovimiento.IDProducto = Me.txtIDProducto.Text.Trim
        End If

        If Me.txtFechaInicial.Text <> vbNullString Then
            oMovimiento.FechaInicial = CType(Me.txtFechaInicial.Text.Trim, Date)
        End If

        If Me.txtFechaFinal.Text <> vbNullString Then
            oMovimiento.FechaFinal = DateAdd(DateInterval.Day, 1, CType(Me.txtFechaFinal.Text.Trim, Date))
        End If

        If Me.txtIDTipoProducto.Text <> vbNullString Then
            oMovimiento.IDTipoProducto = CType(Me.txtIDTipoProducto.Text, Integer)
        End If


        If Me.txtIDDivisionProducto.Text <> vbNullString Then
            oMovimiento.IDDivisionProducto = CType(Me.txtIDDivisionProducto.Text, Integer)
        End If


        If Me.txtIDGrupoProducto.Text <> vbNullString Then
            oMovimiento.IDGrupoProducto = CType(Me.txtIDGrupoProducto.Text, Integer)
        End If


        If Me.txtIDFamiliaProducto.Text <> vbNullString Then
            oMovimiento.IDFamiliaProducto = CType(Me.txtIDFamiliaProducto.Text, Integer)
        End If


        If Me.txtIDLineaVenta.Text <> vbNullString Then
            oMovimiento.IDLineaVenta = CType(Me.txtIDLineaVenta.Text, Integer)
        End If


        oMovimiento.TipoOrdena = "Asc"
        Opcion = Me.rblOpcion.SelectedValue
        Select Case Opcion
            Case inv_InventarioCiclicoH.Opcion.AgrupadoUbicacion
                oMovimiento.CampoOrdena = "HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto"
                ' The two query options here have the same names as in refreshGridInicial but
                ' belong to a different class. Each class maps the option to its own query.
                Me.DGDatos.DataSource = oMovimiento.Selecciona(HistUbicacionProductoInv_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion)
            Case inv_InventarioCiclicoH.Opcion.AgrupadoProducto
                oMovimiento.CampoOrdena = "HUPI.IDCompania, HUPI.IDProducto"
                Me.DGDatos.DataSource = oMovimiento.Selecciona(HistUbicacionProductoInv_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto)
        End Select

        If oMovimiento.Err Then
            Common_Class.DisplayError(Me, oMovimiento.ErrorStr, False)
        Else
            Me.rblOpcion.Enabled = True
            Me.rblOpcion1.Enabled = True
            Me.cmdConfiguracion.Disabled = False
            DGDatos.DataBind()
            If Me.DGDatos.Items.Count > 0 Then
                Me.VistaReporte()
                Me.VistaGrid()
            End If
        End If


        Me.lblTimeStamp.Text = Now.ToString
        oMovimiento = Nothing
    End Sub


    ''' <summary>
    ''' Same filters and sorting as refreshGridFinal, but it goes through
    ''' HistUbicacionProductoInvSis_Class, the same class refreshGridDiferencia uses, with the
    ''' PorUbicacionEstadoInventario query options.
    ''' </summary>
    Private Sub refreshGridInicial()
        Dim oMovimiento As New HistUbicacionProductoInvSis_Class
        Dim Opcion As String

        oMovimiento.IDBodega = CType(Me.txtIDBodega.Text.Trim, Long)
        oMovimiento.IDCompania = CType(Session("Cia"), Long)
        If Me.txtIDEstadoInventario.Text <> vbNullString Then
            oMovimiento.IDEstadoInventario = CType(Me.txtIDEstadoInventario.Text.Trim, Integer)
        End If

        If Me.txtIDUbicacion.Text <> vbNullString Then
            oMovimiento.IDUbicacion = CType(Me.txtIDUbicacion.Text.Trim, Long)
        End If

        If Me.txtIDProducto.Text <> vbNullString Then
            oMovimiento.IDProducto = Me.txtIDProducto.Text.Trim
        End If

        If Me.txtFechaInicial.Text <> vbNullString Then
            oMovimiento.FechaInicial = CType(Me.txtFechaInicial.Text.Trim, Date)
        End If

        If Me.txtFechaFinal.Text <> vbNullString Then
            oMovimiento.FechaFinal = DateAdd(DateInterval.Day, 1, CType(Me.txtFechaFinal.Text.Trim, Date))
        End If


        If Me.txtIDTipoProducto.Text <> vbNullString Then
            oMovimiento.IDTipoProducto = CType(Me.txtIDTipoProducto.Text, Integer)
        End If


        If Me.txtIDDivisionProducto.Text <> vbNullString Then
            oMovimiento.IDDivisionProducto = CType(Me.txtIDDivisionProducto.Text, Integer)
        End If


        If Me.txtIDGrupoProducto.Text <> vbNullString Then
            oMovimiento.IDGrupoProducto = CType(Me.txtIDGrupoProducto.Text, Integer)
        End If


        If Me.txtIDFamiliaProducto.Text <> vbNullString Then
            oMovimiento.IDFamiliaProducto = CType(Me.txtIDFamiliaProducto.Text, Integer)
        End If


        If Me.txtIDLineaVenta.Text <> vbNullString Then
            oMovimiento.IDLineaVenta = CType(Me.txtIDLineaVenta.Text, Integer)
        End If


        oMovimiento.TipoOrdena = "Asc"
        Opcion = Me.rblOpcion.SelectedValue
        Select Case Opcion
            Case inv_InventarioCiclicoH.Opcion.AgrupadoUbicacion
                oMovimiento.CampoOrdena = "HUPI.IDBodega, HUPI.IDUbicacion, HUPI.IDCompania, HUPI.IDProducto"
                Me.DGDatos.DataSource = oMovimiento.Selecciona(HistUbicacionProductoInvSis_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoUbicacion)
            Case inv_InventarioCiclicoH.Opcion.AgrupadoProducto
                oMovimiento.CampoOrdena = "HUPI.IDCompania, HUPI.IDProducto"
                Me.DGDatos.DataSource = oMovimiento.Selecciona(HistUbicacionProductoInvSis_Class.OpcionConsulta.PorUbicacionEstadoInventarioAgrupadoProducto)
        End Select


        If oMovimiento.Err Then
            Common_Class.DisplayError(Me, oMovimiento.ErrorStr, False)
        Else
            Me.rblOpcion.Enabled = True
            Me.rblOpcion1.Enabled = True
            Me.cmdConfiguracion.Disabled = False
            DGDatos.DataBind()

            If Me.DGDatos.Items.Count > 0 Then
                Me.VistaReporte()
                Me.VistaGrid()
            End If
        End If


        Me.lblTimeStamp.Text = Now.ToString
        oMovimiento = Nothing
    End Sub


    ''' <summary>
    ''' Adds one data row's quantities into running totals that are kept as text in hidden boxes.
    ''' The header case of DGDatos_ItemDataBound resets those boxes to "0" first, so CDbl always has
    ''' a number to parse. Each step rounds the stored total and the cell to nDECIMALES before
    ''' adding. For example, if nDECIMALES were 2, a total of "1.5" plus a cell of "2.344" gives 1.5
    ''' + 2.34 = 3.84.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim Cantidad As Double
        Dim Opcion As String

        Opcion = Me.rblOpcion1.SelectedValue
        Select Case Opcion
            Case inv_InventarioCiclicoH.Opcion1.Inicial
                ' The DataGrid renders an empty value as "&nbsp;". Such cells are skipped because
                ' CDbl cannot convert that text.
                If e.Item.Cells(11).Text <> "&nbsp;" Then
                    Me.txtTotalCantidadS.Text = CStr(Math.Round(CDbl(Me.txtTotalCantidadS.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES))
                End If
            Case inv_InventarioCiclicoH.Opcion1.Final
                If e.Item.Cells(12).Text <> "&nbsp;" Then
                    Me.txtTotalCantidadC.Text = CStr(Math.Round(CDbl(Me.txtTotalCantidadC.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES))
                End If
            Case inv_InventarioCiclicoH.Opcion1.Diferencia
                ' In Diferencia mode, both the column 11 and column 12 totals are accumulated, as
                ' in the single-column modes.
                If e.Item.Cells(11).Text <> "&nbsp;" Then Me.txtTotalCantidadS.Text = CStr(Math.Round(CDbl(Me.txtTotalCantidadS.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES))
                If e.Item.Cells(12).Text <> "&nbsp;" Then Me.txtTotalCantidadC.Text = CStr(Math.Round(CDbl(Me.txtTotalCantidadC.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES))
                ' The cell check stops CDbl from seeing the grid's "&nbsp;" placeholder for an
                ' empty difference.
                If e.Item.Cells(13).Text <> "&nbsp;" Then
                    Cantidad = CDbl(e.Item.Cells(13).Text)
                    ' Colours by sign: exactly zero is black, any positive value is red and any
                    ' negative value is blue. For example, -3 is blue, and 0.001 is red because
                    ' only an exact zero matches the first case.
                    Select Case Cantidad
                        Case 0
                            e.Item.Cells(13).ForeColor = System.Drawing.Color.Black
                        Case Is > 0
                            e.Item.Cells(13).ForeColor = System.Drawing.Color.Red
                        Case Else
                            e.Item.Cells(13).ForeColor = System.Drawing.Color.Blue
                    End Select
                    Me.txtTotalCantidad.Text = CStr(Math.Round(CDbl(Me.txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES))
                End If

            Case Else
                Exit Select
        End Select

    End Sub


    ''' <summary>
    ''' Validates the optional date range and then dispatches to the refresh method chosen by
    ''' rblOpcion1. The checks run in this order: initial date format, final date format,
    ''' both-or-neither filled, and then order. The first failure shows its message and no refresh
    ''' happens. The product name lookup repeats the one AplicaFiltro already did.
    ''' </summary>
    Private Sub VerificaFecha()
        Dim fI As Date
        Dim fF As Date
        Dim bFechaInicial As Boolean = True
        Dim bFechaFinal As Boolean = True
        Dim Opcion As String

        If Me.txtIDProducto.Text <> vbNullString Then
            Me.txtNombreProducto.Text = Producto_Class.readIndex(CType(Session("Cia"), Long), Me.txtIDProducto.Text.Trim)
        End If

        If Me.txtFechaInicial.Text <> vbNullString Then 'valida fechas
            bFechaInicial = ValidaFecha(Me.txtFechaInicial.Text.Trim)
        End If

        If Me.txtFechaFinal.Text <> vbNullString Then ' valida fechas
            bFechaFinal = ValidaFecha(Me.txtFechaFinal.Text.Trim)
        End If

        ' A blank date box skips format checking because its flag starts True, so only filled
        ' boxes can fail here.
        If bFechaInicial Then
            If bFechaFinal Then
                If Me.txtFechaInicial.Text <> vbNullString And Me.txtFechaFinal.Text <> vbNullString Then
                    fI = ConvierteFecha(Me.txtFechaInicial.Text.Trim)
                    fF = ConvierteFecha(Me.txtFechaFinal.Text.Trim)

                    ' Equal dates are accepted. With the one-day extension in the refresh methods,
                    ' this covers a single whole day.
                    If fI <= fF Then
                        Opcion = Me.rblOpcion1.SelectedValue
                        Select Case Opcion
                            Case inv_InventarioCiclicoH.Opcion1.Inicial
                                Call Me.refreshGridInicial()

                            Case inv_InventarioCiclicoH.Opcion1.Final
                                Call Me.refreshGridFinal()

                            Case inv_InventarioCiclicoH.Opcion1.Diferencia
                                Call Me.refreshGridDiferencia()

                        End Select
                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                ElseIf Me.txtFechaInicial.Text = vbNullString And Me.txtFechaFinal.Text = vbNullString Then
                    Opcion = Me.rblOpcion1.SelectedValue
                    Select Case Opcion
                        Case inv_InventarioCiclicoH.Opcion1.Inicial
                            Call refreshGridInicial()

                        Case inv_InventarioCiclicoH.Opcion1.Final
                            Call refreshGridFinal()

                        Case inv_InventarioCiclicoH.Opcion1.Diferencia
                            Call refreshGridDiferencia()
                    End Select
                Else
                    ' This branch is reached only when exactly one date is filled, so the message
                    ' names the missing one.
                    If Me.txtFechaInicial.Text <> vbNullString And Me.txtFechaFinal.Text = vbNullString Then
                        Common_Class.DisplayError(Me, "Falta la fecha final", False)
                    Else
                        Common_Class.DisplayError(Me, "Falta la fecha inicial", False)
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
        End If
    End Sub

    ''' <summary>
    ''' Entry point for every refresh. A warehouse is required: without it the grid is cleared and
    ''' nothing else runs. Each filled filter ID is resolved to its display name, and each blank one
    ''' has its name box emptied so stale names don't remain. The date checks and the query then run
    ''' through VerificaFecha.
    ''' </summary>
    Private Sub AplicaFiltro()
        If Me.txtIDBodega.Text <> vbNullString Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CType(Me.txtIDBodega.Text, Long))
            If Me.txtIDEstadoInventario.Text <> vbNullString Then
                ' The inventory-state ID is converted to an integer and looked up among the
                ' EstadoInventario entities of EntidadC_Class.
                Me.txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(CType(Me.txtIDEstadoInventario.Text.Trim, Integer), EntidadC_Class.Entidad.EstadoInventario)
            Else
                Me.txtNombreEstadoInventario.Text = Nothing
            End If

            If Me.txtIDProducto.Text <> vbNullString Then
                Me.txtNombreProducto.Text = Producto_Class.readIndex(CType(Session("Cia"), Long), Trim(Me.txtIDProducto.Text))
            Else
                Me.txtNombreProducto.Text = Nothing
            End If

            If Me.txtIDTipoProducto.Text <> vbNullString Then
                Me.txtNombreTipo.Text = TipoProducto_Class.readIndex(CType(Me.txtIDTipoProducto.Text, Integer))
            Else
                Me.txtNombreTipo.Text = Nothing
            End If


            If Me.txtIDDivisionProducto.Text <> vbNullString Then
                ' Division, group, family and sales line are all looked up through
                ' EntidadABC_Class, each with its own Entidad value.
                Me.txtNombreDivision.Text = EntidadABC_Class.readIndex(CType(Me.txtIDDivisionProducto.Text, Integer), EntidadABC_Class.Entidad.DivisionProducto)
            Else
                Me.txtNombreDivision.Text = Nothing
            End If

            If Me.txtIDGrupoProducto.Text <> vbNullString Then
                Me.txtNombreGrupo.Text = EntidadABC_Class.readIndex(CType(Me.txtIDGrupoProducto.Text, Integer), EntidadABC_Class.Entidad.GrupoProducto)
            Else
                Me.txtNombreGrupo.Text = Nothing
            End If

            If Me.txtIDFamiliaProducto.Text <> vbNullString Then
                Me.txtNombreFamilia.Text = EntidadABC_Class.readIndex(CType(Me.txtIDFamiliaProducto.Text, Integer), EntidadABC_Class.Entidad.FamiliaProducto)
            Else
                Me.txtNombreFamilia.Text = Nothing
            End If


            If Me.txtIDLineaVenta.Text <> vbNullString Then
                Me.txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CType(Me.txtIDLineaVenta.Text, Integer), EntidadABC_Class.Entidad.LineaVenta)
            Else
                Me.txtNombreLineaVenta.Text = Nothing
            End If

            Me.VerificaFecha()
        Else
            ' Binding Nothing empties the grid rendered on the previous request.
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, before any other page logic. On postbacks it first calls
    ''' EliminaCookie. It then checks the user name and the session role against the fixed arguments
    ''' 1, 4 and 36. On failure, Response.Redirect ends the response, so the rest of the page does
    ''' not run.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        ' check if this page is being refreshed
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        ' check the access permissions
        If oSeguridad.Valida(Me.User.Identity.Name, CType(Session("Rol"), Integer), 1, 4, 36) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub


    ''' <summary>
    ''' Permissions are checked on every load. Defaults are filled only on the first request; after
    ''' that, ViewState keeps the values the user typed. The grid stays empty until the user applies
    ''' a filter.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' check permissions
        Call Me.ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            Me.lblUsuario.Text = Me.User.Identity.Name
            Me.lblTimeStamp.Text = Now.ToString
            ' The URL path becomes the report name that VistaReporte uses to find the saved column
            ' layout, so the layout is stored per page path.
            Me.txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString
            Me.txtIDCompania.Text = CType(Session("Cia"), String)
            Me.txtNombreCompania.Text = CType(Session("CiaDesc"), String)

            ' Presets the state filter to the enum's only value and shows its name. The user can
            ' still change or clear the ID.
            Me.txtIDEstadoInventario.Text = CType(EstadoInventario.AjusteInventarioTerminado, String)
            Me.txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(CType(Me.txtIDEstadoInventario.Text.Trim, Integer), EntidadC_Class.Entidad.EstadoInventario)
        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call Me.AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Depends on DataGrid binding order: the header resets the three totals to "0", each data and
    ''' alternating row adds to them through CeldaGrid, and the footer writes them out.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Dim Opcion As String


        Select Case e.Item.ItemType
            Case ListItemType.Header
                Me.txtTotalCantidadS.Text = CStr(0)
                Me.txtTotalCantidadC.Text = CStr(0)
                Me.txtTotalCantidad.Text = CStr(0)
            Case ListItemType.Item, ListItemType.AlternatingItem
                Call Me.CeldaGrid(e)
            Case ListItemType.Footer
                ' Label placement follows the grouping. For location grouping the count goes in
                ' column 0; for product grouping it goes in column 6 because VistaGrid hides
                ' columns 0 to 5.
                Opcion = Me.rblOpcion.SelectedValue
                Select Case Opcion
                    Case inv_InventarioCiclicoH.Opcion.AgrupadoUbicacion
                        e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
                        ' The "Total: " label is added only when at least one of the three
                        ' quantity cells reports itself visible.
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Then
                            e.Item.Cells(6).Text = "Total: "
                        End If
                    Case inv_InventarioCiclicoH.Opcion.AgrupadoProducto
                        e.Item.Cells(6).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
                        If e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Then
                            e.Item.Cells(7).Text = "Total: "
                        End If
                    Case Else
                        Exit Select
                End Select

                ' muestra el total
                e.Item.Cells(11).Text = CStr(Math.Round(CDbl(Me.txtTotalCantidadS.Text), nDECIMALES))
                ' All three totals are written in every mode. A total that the current rblOpcion1
                ' option does not accumulate stays at 0.
                e.Item.Cells(12).Text = CStr(Math.Round(CDbl(Me.txtTotalCantidadC.Text), nDECIMALES))
                e.Item.Cells(13).Text = CStr(Math.Round(CDbl(Me.txtTotalCantidad.Text), nDECIMALES))
        End Select

    End Sub

    ''' <summary>
    ''' Changing the grouping re-runs the whole filter path, including name lookups and date checks,
    ''' rather than only re-sorting.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        Me.AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Changing the quantity view also re-runs the full filter, because each option uses a
    ''' different query method.
    ''' </summary>
    Private Sub rblOpcion1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion1.SelectedIndexChanged
        Me.AplicaFiltro()
    End Sub


End Class
