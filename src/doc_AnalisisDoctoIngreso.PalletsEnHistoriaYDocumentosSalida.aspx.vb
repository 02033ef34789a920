' Builds two grouped summary grids on the page and keeps running totals for them. DGDatos4 is
' filled from DocumentoSalida_Class and DGDatos5 from DocumentoIngreso_Class. In each case the
' selected value of rblOpcion4 or rblOpcion5 (1 to 7) picks both the query with its sort fields
' and the matching column layout. CeldaGrid4 and CeldaGrid5 take one bound grid item at a time and
' add its cell values into total text boxes, so those boxes must already hold numeric text before
' the first item arrives. The user's saved visibility settings from VistaReporte_Class are applied
' to DGDatos4 first, and the grouping layout is applied after them. GridVisible4 and GridVisible5
' show or hide each grid together with its controls, based on a checkbox.
Imports WmsBusiness
Imports CapaNegocios
Imports CapaNegocios.Common_Class

Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Adds one grid item's quantities, weight and volume into the running totals. Each total is
    ''' read back from its text box and rounded to nDECIMALES, then the cell value, rounded the same
    ''' way, is added to it. For example, with nDECIMALES = 2, a total of "10" and a cell of "2.456"
    ''' become "12.46". An empty total box makes CType to Double throw, so the boxes must be set to
    ''' numeric text before the first item.
    ''' </summary>
    Private Sub CeldaGrid4(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' A DataGrid bound cell shows "&nbsp;" for an empty or null value, so such cells are
        ' skipped rather than parsed as numbers.
        If e.Item.Cells(9).Text <> "&nbsp;" Then
            ' Cell 9 feeds txtTotalCantidadImportadaS. Cells 10 to 13 feed the next four totals in
            ' the same way, one cell per total.
            txtTotalCantidadImportadaS.Text = CType(Math.Round(CType(txtTotalCantidadImportadaS.Text, Double), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES), String)
        End If
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            txtTotalCantidadRequerida.Text = CType(Math.Round(CType(txtTotalCantidadRequerida.Text, Double), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES), String)
        End If
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            txtTotalCantidadAsignada.Text = CType(Math.Round(CType(txtTotalCantidadAsignada.Text, Double), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES), String)
        End If
        If e.Item.Cells(12).Text <> "&nbsp;" Then
            txtTotalCantidadSurtida.Text = CType(Math.Round(CType(txtTotalCantidadSurtida.Text, Double), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES), String)
        End If
        If e.Item.Cells(13).Text <> "&nbsp;" Then
            txtTotalCantidadCargada.Text = CType(Math.Round(CType(txtTotalCantidadCargada.Text, Double), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES), String)
        End If
        ' Cell 14 is derived before it is totalled, so this step must stay above the cell 14 total
        ' below. It is cell 10 minus cell 12, with a blank cell 12 counted as 0. For example, 80
        ' and 60 give 20, and 80 with a blank cell 12 gives 80. A blank cell 10 sets cell 14 to 0.
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            e.Item.Cells(14).Text = CType(Math.Round(CType(e.Item.Cells(10).Text, Double), nDECIMALES) - If(e.Item.Cells(12).Text <> "&nbsp;", Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES), 0.0), String)
        Else
            ' The integer 0 is turned into the text "0" by implicit conversion.
            e.Item.Cells(14).Text = 0
        End If
        ' This adds the derived cell 14 into txtTotalCantidadPorSurtir, so that total reflects the
        ' row after the subtraction above.
        If e.Item.Cells(14).Text <> "&nbsp;" Then
            txtTotalCantidadPorSurtir.Text = CType(Math.Round(CType(txtTotalCantidadPorSurtir.Text, Double), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES), String)
        End If
        ' Cells 15 and 16 feed the weight and volume totals with the same rounding rule.
        If e.Item.Cells(15).Text <> "&nbsp;" Then
            txtTotalPesoS.Text = CType(Math.Round(CType(txtTotalPesoS.Text, Double), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(15).Text), nDECIMALES), String)
        End If
        If e.Item.Cells(16).Text <> "&nbsp;" Then
            txtTotalVolumenS.Text = CType(Math.Round(CType(txtTotalVolumenS.Text, Double), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(16).Text), nDECIMALES), String)
        End If
        ' Cell 17 is cell 12 as a percent of cell 10, always rounded to 2 places whatever
        ' nDECIMALES is. For example, 60 / 80 * 100 gives 75. A blank or zero cell 10, or a blank
        ' cell 12, yields 0.
        If e.Item.Cells(10).Text <> "&nbsp;" AndAlso CDbl(e.Item.Cells(10).Text) <> 0 Then
            If e.Item.Cells(12).Text <> "&nbsp;" Then
                e.Item.Cells(17).Text = CStr(Math.Round(CDbl(e.Item.Cells(12).Text) / CDbl(e.Item.Cells(10).Text) * 100, 2))
            Else
                e.Item.Cells(17).Text = 0
            End If
        Else
            e.Item.Cells(17).Text = 0
        End If

    End Sub

    ''' <summary>
    ''' Adds cells 9 to 13 of one grid item into the five totals ending in "H", with each value
    ''' rounded to nDECIMALES as in CeldaGrid4. An item is left out of all five totals whenever
    ''' CuentaConjuntos5 returns True for it. The total boxes must hold numeric text beforehand,
    ''' because each one is parsed with CDbl.
    ''' </summary>
    Private Sub CeldaGrid5(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        If Not CuentaConjuntos5(e) Then
            ' Each line is a single If: a blank cell ("&nbsp;") skips only its own total and not
            ' the others.
            If e.Item.Cells(9).Text <> "&nbsp;" Then txtTotalPalletSinContenedorH.Text = CType(CType(Math.Round(CDbl(txtTotalPalletSinContenedorH.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES), String), String)
            If e.Item.Cells(10).Text <> "&nbsp;" Then txtTotalPalletEnContenedorH.Text = CType(CType(Math.Round(CDbl(txtTotalPalletEnContenedorH.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES), String), String)
            If e.Item.Cells(11).Text <> "&nbsp;" Then txtTotalPalletH.Text = CType(CType(Math.Round(CDbl(txtTotalPalletH.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES), String), String)
            If e.Item.Cells(12).Text <> "&nbsp;" Then txtTotalContenedorH.Text = CType(CType(Math.Round(CDbl(txtTotalContenedorH.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES), String), String)
            If e.Item.Cells(13).Text <> "&nbsp;" Then txtTotalPalletContenedorH.Text = CType(CType(Math.Round(CDbl(txtTotalPalletContenedorH.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES), String), String)
        End If

    End Sub

    ''' <summary>
    ''' Shows only the key columns that fit the chosen grouping. The pairs line up with the sort
    ''' fields set in refreshGrid5: columns 0-1 go with the document, 2 with the detail, 3-4 with
    ''' origin, 5-6 with destination and 7-8 with product. For example, option 6 (origin and
    ''' product) shows columns 3, 4, 7 and 8. Columns from 9 on are never changed here.
    ''' </summary>
    Private Sub VistaGrid5()

        ' The selected value is text and is compared to the numbers 1 to 7 by implicit conversion.
        ' A number outside that range matches no case and leaves the current visibility as it is.
        Select Case rblOpcion5.SelectedValue
            Case 1
                DGDatos5.Columns(0).Visible = True
                DGDatos5.Columns(1).Visible = True
                DGDatos5.Columns(2).Visible = False
                DGDatos5.Columns(3).Visible = True
                DGDatos5.Columns(4).Visible = True
                DGDatos5.Columns(5).Visible = True
                DGDatos5.Columns(6).Visible = True
                DGDatos5.Columns(7).Visible = False
                DGDatos5.Columns(8).Visible = False
            Case 2
                DGDatos5.Columns(0).Visible = True
                DGDatos5.Columns(1).Visible = True
                DGDatos5.Columns(2).Visible = True
                DGDatos5.Columns(3).Visible = True
                DGDatos5.Columns(4).Visible = True
                DGDatos5.Columns(5).Visible = True
                DGDatos5.Columns(6).Visible = True
                DGDatos5.Columns(7).Visible = True
                DGDatos5.Columns(8).Visible = True
            Case 3
                DGDatos5.Columns(0).Visible = False
                DGDatos5.Columns(1).Visible = False
                DGDatos5.Columns(2).Visible = False
                DGDatos5.Columns(3).Visible = True
                DGDatos5.Columns(4).Visible = True
                DGDatos5.Columns(5).Visible = False
                DGDatos5.Columns(6).Visible = False
                DGDatos5.Columns(7).Visible = False
                DGDatos5.Columns(8).Visible = False
            Case 4
                DGDatos5.Columns(0).Visible = False
                DGDatos5.Columns(1).Visible = False
                DGDatos5.Columns(2).Visible = False
                DGDatos5.Columns(3).Visible = False
                DGDatos5.Columns(4).Visible = False
                DGDatos5.Columns(5).Visible = True
                DGDatos5.Columns(6).Visible = True
                DGDatos5.Columns(7).Visible = False
                DGDatos5.Columns(8).Visible = False
            Case 5
                DGDatos5.Columns(0).Visible = False
                DGDatos5.Columns(1).Visible = False
                DGDatos5.Columns(2).Visible = False
                DGDatos5.Columns(3).Visible = False
                DGDatos5.Columns(4).Visible = False
                DGDatos5.Columns(5).Visible = False
                DGDatos5.Columns(6).Visible = False
                DGDatos5.Columns(7).Visible = True
                DGDatos5.Columns(8).Visible = True
            Case 6
                DGDatos5.Columns(0).Visible = False
                DGDatos5.Columns(1).Visible = False
                DGDatos5.Columns(2).Visible = False
                DGDatos5.Columns(3).Visible = True
                DGDatos5.Columns(4).Visible = True
                DGDatos5.Columns(5).Visible = False
                DGDatos5.Columns(6).Visible = False
                DGDatos5.Columns(7).Visible = True
                DGDatos5.Columns(8).Visible = True
            Case 7
                DGDatos5.Columns(0).Visible = False
                DGDatos5.Columns(1).Visible = False
                DGDatos5.Columns(2).Visible = False
                DGDatos5.Columns(3).Visible = False
                DGDatos5.Columns(4).Visible = False
                DGDatos5.Columns(5).Visible = True
                DGDatos5.Columns(6).Visible = True
                DGDatos5.Columns(7).Visible = True
                DGDatos5.Columns(8).Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Loads DGDatos5 for the grouping in rblOpcion5 and binds it. The sort field string and the
    ''' query option must change together, since each case sets both. On success the layout from
    ''' VistaGrid5 is applied only when rows came back. On error the message from DocumentoIngreso
    ''' is shown and no bind happens.
    ''' </summary>
    Private Sub refreshGrid5(ByVal DocumentoIngreso As DocumentoIngreso_Class)

        DocumentoIngreso.TipoConsulta = 1   '1 FILAS QUE CONFORMAN EL GRID
        ' If the value matches none of the seven cases, no new DataSource is assigned and no query
        ' runs before the Err check.
        Select Case rblOpcion5.SelectedValue
            Case 1
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
                DGDatos5.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto)
            Case 2
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso, DetI.IDDetalleIngreso, DI.IDOrigen, DI.IDDestino, DetI.IDProducto"
                DGDatos5.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle)
            Case 3
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
                DGDatos5.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen)
            Case 4
                DocumentoIngreso.CampoOrdena = "DI.IDDestino"
                DGDatos5.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino)
            Case 5
                DocumentoIngreso.CampoOrdena = "DetI.IDProducto"
                DGDatos5.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto)
            Case 6
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen, DetI.IDProducto"
                DGDatos5.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto)
            Case 7
                DocumentoIngreso.CampoOrdena = "DI.IDDestino, DetI.IDProducto"
                DGDatos5.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto)
        End Select
        ' The DataSource is assigned before Err is checked, but DataBind only runs when the query
        ' reported no error.
        If Not DocumentoIngreso.Err Then
            rblOpcion5.Enabled = True
            DGDatos5.DataBind()
            If DGDatos5.Items.Count > 0 Then
                VistaGrid5()
            Else
                ' With no rows, the source is cleared and bound again, which leaves the grid empty
                ' and its column layout unchanged.
                DGDatos5.DataSource = Nothing   '9-MAYO-2012
                DGDatos5.DataBind()             '9-MAYO-2012
            End If
        Else
            DisplayError(CType(Me, Web.UI.Page), DocumentoIngreso.ErrorStr, False)
        End If

    End Sub

    ''' <summary>
    ''' Shows or hides DGDatos5 together with its option label, option list and filter button, so
    ''' they are always in the same state as the checkbox.
    ''' </summary>
    Private Sub GridVisible5()

        If chkVisible5.Checked Then
            DGDatos5.Visible = True
            lblOpcion5.Visible = True
            rblOpcion5.Visible = True
            cmdAplicaFiltro5.Visible = True
        Else
            DGDatos5.Visible = False
            lblOpcion5.Visible = False
            rblOpcion5.Visible = False
            cmdAplicaFiltro5.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Same layout table as VistaGrid5, applied to DGDatos4. The column pairs match the DS/DetS
    ''' sort fields in refreshGrid4: document, detail, origin, destination and product. Columns from
    ''' 9 on are left as VistaReporte4 set them.
    ''' </summary>
    Private Sub VistaGrid4()

        Select Case rblOpcion4.SelectedValue
            Case 1
                DGDatos4.Columns(0).Visible = True
                DGDatos4.Columns(1).Visible = True
                DGDatos4.Columns(2).Visible = False
                DGDatos4.Columns(3).Visible = True
                DGDatos4.Columns(4).Visible = True
                DGDatos4.Columns(5).Visible = True
                DGDatos4.Columns(6).Visible = True
                DGDatos4.Columns(7).Visible = False
                DGDatos4.Columns(8).Visible = False
            Case 2
                DGDatos4.Columns(0).Visible = True
                DGDatos4.Columns(1).Visible = True
                DGDatos4.Columns(2).Visible = True
                DGDatos4.Columns(3).Visible = True
                DGDatos4.Columns(4).Visible = True
                DGDatos4.Columns(5).Visible = True
                DGDatos4.Columns(6).Visible = True
                DGDatos4.Columns(7).Visible = True
                DGDatos4.Columns(8).Visible = True
            Case 3
                DGDatos4.Columns(0).Visible = False
                DGDatos4.Columns(1).Visible = False
                DGDatos4.Columns(2).Visible = False
                DGDatos4.Columns(3).Visible = True
                DGDatos4.Columns(4).Visible = True
                DGDatos4.Columns(5).Visible = False
                DGDatos4.Columns(6).Visible = False
                DGDatos4.Columns(7).Visible = False
                DGDatos4.Columns(8).Visible = False
            Case 4
                DGDatos4.Columns(0).Visible = False
                DGDatos4.Columns(1).Visible = False
                DGDatos4.Columns(2).Visible = False
                DGDatos4.Columns(3).Visible = False
                DGDatos4.Columns(4).Visible = False
                DGDatos4.Columns(5).Visible = True
                DGDatos4.Columns(6).Visible = True
                DGDatos4.Columns(7).Visible = False
                DGDatos4.Columns(8).Visible = False
            Case 5
                DGDatos4.Columns(0).Visible = False
                DGDatos4.Columns(1).Visible = False
                DGDatos4.Columns(2).Visible = False
                DGDatos4.Columns(3).Visible = False
                DGDatos4.Columns(4).Visible = False
                DGDatos4.Columns(5).Visible = False
                DGDatos4.Columns(6).Visible = False
                DGDatos4.Columns(7).Visible = True
                DGDatos4.Columns(8).Visible = True
            Case 6
                DGDatos4.Columns(0).Visible = False
                DGDatos4.Columns(1).Visible = False
                DGDatos4.Columns(2).Visible = False
                DGDatos4.Columns(3).Visible = True
                DGDatos4.Columns(4).Visible = True
                DGDatos4.Columns(5).Visible = False
                DGDatos4.Columns(6).Visible = False
                DGDatos4.Columns(7).Visible = True
                DGDatos4.Columns(8).Visible = True
            Case 7
                DGDatos4.Columns(0).Visible = False
                DGDatos4.Columns(1).Visible = False
                DGDatos4.Columns(2).Visible = False
                DGDatos4.Columns(3).Visible = False
                DGDatos4.Columns(4).Visible = False
                DGDatos4.Columns(5).Visible = True
                DGDatos4.Columns(6).Visible = True
                DGDatos4.Columns(7).Visible = True
                DGDatos4.Columns(8).Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Applies the column visibility saved for the current user and the report named in
    ''' txtNombreReporte4 to DGDatos4. Each saved row gives a column index (Posicion) and a flag,
    ''' where "SI" shows the column and any other value hides it. A Posicion outside the range of
    ''' DGDatos4.Columns raises an error. When nothing is saved, the column indexes and header texts
    ''' are appended to txtPosiciones4 and txtNombreColumnas4 instead, through ConcatenaCadena with
    ''' a comma separator.
    ''' </summary>
    Private Sub VistaReporte4()

        Dim oVistaReporte As VistaReporte_Class
        Dim ds As Data.DataSet
        Dim dt As Data.DataTable
        ' The counter i serves two loops: first as the row index in the For Each, then as the
        ' column index in the For loop.
        Dim i As Integer = 0

        oVistaReporte = New VistaReporte_Class
        oVistaReporte.IDUsuario = User.Identity.Name.Trim
        oVistaReporte.NombreReporte = txtNombreReporte4.Text.Trim
        ds = oVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not oVistaReporte.Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                For Each dr As Data.DataRow In dt.Rows
                    ' Rows are read through dt.Rows(i) rather than dr. Because i goes up by one on
                    ' each pass, it always points at the same row as dr.
                    oVistaReporte.Posicion = CInt(dt.Rows(i).Item("Posicion"))
                    oVistaReporte.Visible = CStr(dt.Rows(i).Item("Visible"))
                    If oVistaReporte.Visible = "SI" Then
                        DGDatos4.Columns(oVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos4.Columns(oVistaReporte.Posicion).Visible = False
                    End If
                    i += 1
                Next dr
            Else
                ' The lists are added onto whatever text the two boxes already hold, not written
                ' over it.
                For i = 0 To DGDatos4.Columns.Count - 1
                    txtPosiciones4.Text = ConcatenaCadena(txtPosiciones4.Text, CStr(i), ",")
                    txtNombreColumnas4.Text = ConcatenaCadena(txtNombreColumnas4.Text, DGDatos4.Columns.Item(i).HeaderText.Trim, ",")
                Next
            End If
        Else
            DisplayError(CType(Me, Web.UI.Page), oVistaReporte.ErrorStr, False)
        End If
        oVistaReporte = Nothing

    End Sub

    ''' <summary>
    ''' Loads DGDatos4 for the grouping in rblOpcion4, in the same way as refreshGrid5 but from
    ''' DocumentoSalida_Class. It also enables cmdConfiguracion4. When rows come back, VistaReporte4
    ''' runs before VistaGrid4, so the grouping layout wins for columns 0 to 8. For example, a saved
    ''' "SI" for column 2 is still hidden under option 1. Saved settings decide only the columns
    ''' above 8.
    ''' </summary>
    Private Sub refreshGrid4(ByVal DocumentoSalida As DocumentoSalida_Class)

        Select Case rblOpcion4.SelectedValue
            Case 1
                DocumentoSalida.CampoOrdena = "DS.IDDocumentoSalida"
                DGDatos4.DataSource = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDocto)
            Case 2
                DocumentoSalida.CampoOrdena = "DS.IDDocumentoSalida, DetS.IDDetalleSalida, DS.IDOrigen, DS.IDDestino, DetS.IDProducto"
                DGDatos4.DataSource = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle)
            Case 3
                DocumentoSalida.CampoOrdena = "DS.IDOrigen"
                DGDatos4.DataSource = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigen)
            Case 4
                DocumentoSalida.CampoOrdena = "DS.IDDestino"
                DGDatos4.DataSource = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDestino)
            Case 5
                DocumentoSalida.CampoOrdena = "DetS.IDProducto"
                DGDatos4.DataSource = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoProducto)
            Case 6
                DocumentoSalida.CampoOrdena = "DS.IDOrigen, DetS.IDProducto"
                DGDatos4.DataSource = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto)
            Case 7
                DocumentoSalida.CampoOrdena = "DS.IDDestino, DetS.IDProducto"
                DGDatos4.DataSource = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto)
        End Select
        ' On error nothing is bound, and rblOpcion4 and cmdConfiguracion4 keep their earlier
        ' enabled state.
        If Not DocumentoSalida.Err Then
            rblOpcion4.Enabled = True
            cmdConfiguracion4.Disabled = False
            DGDatos4.DataBind()
            If DGDatos4.Items.Count > 0 Then
                VistaReporte4()
                VistaGrid4()
            Else
                ' With no rows, the saved settings and the grouping layout are skipped, and the
                ' grid is bound again to an empty source.
                DGDatos4.DataSource = Nothing   '9-MAYO-2012
                DGDatos4.DataBind()             '9-MAYO-2012
            End If
        Else
            DisplayError(CType(Me, Web.UI.Page), DocumentoSalida.ErrorStr, False)
        End If

    End Sub

    ''' <summary>
    ''' Shows or hides DGDatos4 and all four of its controls together, including cmdConfiguracion4,
    ''' which the DGDatos5 group does not have.
    ''' </summary>
    Private Sub GridVisible4()

        If chkVisible4.Checked Then
            DGDatos4.Visible = True
            lblOpcion4.Visible = True
            rblOpcion4.Visible = True
            cmdAplicaFiltro4.Visible = True
            cmdConfiguracion4.Visible = True
        Else
            DGDatos4.Visible = False
            lblOpcion4.Visible = False
            rblOpcion4.Visible = False
            cmdAplicaFiltro4.Visible = False
            cmdConfiguracion4.Visible = False
        End If

    End Sub

End Class
