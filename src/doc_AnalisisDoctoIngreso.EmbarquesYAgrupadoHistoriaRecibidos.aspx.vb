' Shows the rows returned by DetalleEmbarque_Class.Selecciona in DGDatos3, grouped one of six ways
' chosen in rblOpcion3. It also adds pallet and container counts to grouped history rows.
' VerificaFecha3 checks the two date boxes and only then calls refreshGrid3, which queries with
' the optional warehouse, company and date filters, binds the grid and lets VistaGrid3 pick the
' columns for that grouping. CeldaGrid3 works on one row's event data and adds its quantity cell
' to a running total kept as text in txtTotalEmbarques or txtTotalCantidad. The three functions
' ending in 2H each take a row and a reused HistTransConjunto_Class, set its key from the row's
' cells, and add three counts into cells 9 to 13. The value of rblOpcion3 drives everything: the
' query type, sort field, visible columns and summed cell all follow it.
Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Adds one row's quantity cell to a running total, picking the cell that VistaGrid3 leaves
    ''' visible for the grouping: cell 11 for groupings 1 to 3, cell 8 for 4, and cell 10 for 5 and
    ''' 6. SelectedValue is a string, which VB converts to compare with the numeric cases. CDbl of
    ''' the total box needs numeric text, so that box must already hold a number before the first
    ''' row is added.
    ''' </summary>
    Private Sub CeldaGrid3(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Select Case rblOpcion3.SelectedValue

            Case 1 'Agrupado por documento de ingreso
                ' A DataGrid renders an empty cell as "&nbsp;", which would not convert to a
                ' number, so such rows are skipped. Both the running total and the cell are
                ' rounded to nDECIMALES before adding. With 2 decimals, a total of 10.5 and a
                ' cell of 2.3333 give 12.83.
                If e.Item.Cells(11).Text <> "&nbsp;" Then txtTotalEmbarques.Text = Math.Round(CDbl(txtTotalEmbarques.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)

            ' Same sum on cell 11 as grouping 1; only the query and the visible columns differ.
            Case 2 'Agrupado por origen
                If e.Item.Cells(11).Text <> "&nbsp;" Then txtTotalEmbarques.Text = Math.Round(CDbl(txtTotalEmbarques.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)

            Case 3 'Agrupado por detalle de ingreso
                If e.Item.Cells(11).Text <> "&nbsp;" Then txtTotalEmbarques.Text = Math.Round(CDbl(txtTotalEmbarques.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)

            ' The product grouping totals quantity rather than shipments. Cell 8 goes into
            ' txtTotalCantidad, so with the box at 0 and at least one decimal, rows of 5 and 7.5
            ' give 12.5.
            Case 4 'Agrupado por producto
                If e.Item.Cells(8).Text <> "&nbsp;" Then txtTotalCantidad.Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(8).Text), nDECIMALES)

            ' Groupings 5 and 6 sum cell 10, because VistaGrid3 hides cells 8 and 11 for them.
            Case 5 'Agrupado por conjunto o serie
                If e.Item.Cells(10).Text <> "&nbsp;" Then txtTotalCantidad.Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)

            Case 6 'Agrupado por contenedor-pallet-casa o caja
                If e.Item.Cells(10).Text <> "&nbsp;" Then txtTotalCantidad.Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)

            ' Any other value adds nothing, so both totals keep their current text.
            Case Else

        End Select

    End Sub
    ''' <summary>
    ''' Sets the visibility of all twelve columns, 0 to 11, in every case, so switching grouping
    ''' never leaves a column showing from the previous one. A value outside 1 to 6 matches no case
    ''' and leaves the columns as they were.
    ''' </summary>
    Private Sub VistaGrid3()
        ' Detail grows with the case. Grouping 2 shows only columns 2, 3 and 11. Grouping 1 adds
        ' columns 0 and 1, and grouping 3 adds 4 and 5. Grouping 4 shows 0 to 8. Groupings 5 and 6
        ' show 0 to 7 plus 9 and 10.
        Select Case rblOpcion3.SelectedValue

            Case 1 'Agrupado por documento de ingreso.
                DGDatos3.Columns(0).Visible = True
                DGDatos3.Columns(1).Visible = True
                DGDatos3.Columns(2).Visible = True
                DGDatos3.Columns(3).Visible = True
                DGDatos3.Columns(4).Visible = False
                DGDatos3.Columns(5).Visible = False
                DGDatos3.Columns(6).Visible = False
                DGDatos3.Columns(7).Visible = False
                DGDatos3.Columns(8).Visible = False
                DGDatos3.Columns(9).Visible = False
                DGDatos3.Columns(10).Visible = False
                DGDatos3.Columns(11).Visible = True

            Case 2 'Agrupado por origen.
                DGDatos3.Columns(0).Visible = False
                DGDatos3.Columns(1).Visible = False
                DGDatos3.Columns(2).Visible = True
                DGDatos3.Columns(3).Visible = True
                DGDatos3.Columns(4).Visible = False
                DGDatos3.Columns(5).Visible = False
                DGDatos3.Columns(6).Visible = False
                DGDatos3.Columns(7).Visible = False
                DGDatos3.Columns(8).Visible = False
                DGDatos3.Columns(9).Visible = False
                DGDatos3.Columns(10).Visible = False
                DGDatos3.Columns(11).Visible = True

            Case 3 'Agrupado por detalle de ingreso.
                DGDatos3.Columns(0).Visible = True
                DGDatos3.Columns(1).Visible = True
                DGDatos3.Columns(2).Visible = True
                DGDatos3.Columns(3).Visible = True
                DGDatos3.Columns(4).Visible = True
                DGDatos3.Columns(5).Visible = True
                DGDatos3.Columns(6).Visible = False
                DGDatos3.Columns(7).Visible = False
                DGDatos3.Columns(8).Visible = False
                DGDatos3.Columns(9).Visible = False
                DGDatos3.Columns(10).Visible = False
                DGDatos3.Columns(11).Visible = True

            Case 4 'Agrupado por producto.
                DGDatos3.Columns(0).Visible = True
                DGDatos3.Columns(1).Visible = True
                DGDatos3.Columns(2).Visible = True
                DGDatos3.Columns(3).Visible = True
                DGDatos3.Columns(4).Visible = True
                DGDatos3.Columns(5).Visible = True
                DGDatos3.Columns(6).Visible = True
                DGDatos3.Columns(7).Visible = True
                DGDatos3.Columns(8).Visible = True
                DGDatos3.Columns(9).Visible = False
                DGDatos3.Columns(10).Visible = False
                DGDatos3.Columns(11).Visible = False

            Case 5 'Agrupado por conjunto
                DGDatos3.Columns(0).Visible = True
                DGDatos3.Columns(1).Visible = True
                DGDatos3.Columns(2).Visible = True
                DGDatos3.Columns(3).Visible = True
                DGDatos3.Columns(4).Visible = True
                DGDatos3.Columns(5).Visible = True
                DGDatos3.Columns(6).Visible = True
                DGDatos3.Columns(7).Visible = True
                DGDatos3.Columns(8).Visible = False
                DGDatos3.Columns(9).Visible = True
                DGDatos3.Columns(10).Visible = True
                DGDatos3.Columns(11).Visible = False

            Case 6 'Agrupado por contenedor
                DGDatos3.Columns(0).Visible = True
                DGDatos3.Columns(1).Visible = True
                DGDatos3.Columns(2).Visible = True
                DGDatos3.Columns(3).Visible = True
                DGDatos3.Columns(4).Visible = True
                DGDatos3.Columns(5).Visible = True
                DGDatos3.Columns(6).Visible = True
                DGDatos3.Columns(7).Visible = True
                DGDatos3.Columns(8).Visible = False
                DGDatos3.Columns(9).Visible = True
                DGDatos3.Columns(10).Visible = True
                DGDatos3.Columns(11).Visible = False

        End Select
    End Sub
    ''' <summary>
    ''' Runs the query for the chosen grouping and binds the result to DGDatos3. Each filter is
    ''' passed only when its box is not empty, since VB treats an empty string as equal to Nothing.
    ''' An empty box leaves that property of DetalleEmbarque_Class unset.
    ''' </summary>
    Private Sub refreshGrid3()
        Dim DetalleEmbarque As New DetalleEmbarque_Class
        ' Ascending on DS.IDDestino is only the starting sort field; each grouping from 1 to 6
        ' overwrites it below.
        DetalleEmbarque.TipoOrdena = "Asc"
        DetalleEmbarque.CampoOrdena = "DS.IDDestino"

        If txtIDBodega.Text <> Nothing Then DetalleEmbarque.IDBodega = txtIDBodega.Text
        If txtIDCompania.Text <> Nothing Then DetalleEmbarque.IDCompania = txtIDCompania.Text
        ' CDate parses with the server's current culture. When this runs through VerificaFecha3,
        ' the text has already passed ValidaFecha.
        If txtFechaSurtidoInicial.Text <> Nothing Then DetalleEmbarque.FechaInicial = CDate(txtFechaSurtidoInicial.Text.Trim)
        ' The final date is sent one day later, so a final date of 31 March goes to the query as 1
        ' April. Times during the chosen final day then lie before that bound.
        If txtFechaSurtidoFinal.Text <> Nothing Then DetalleEmbarque.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaSurtidoFinal.Text.Trim))

        ' Each grouping sets its own query type and sort field. Groupings 1 and 2 sort on DS
        ' columns, and groupings 3 to 6 sort on DetS.IDDocumentoSalida.
        Select Case rblOpcion3.SelectedValue

            Case 1 'Agrupado por documento de ingreso
                DetalleEmbarque.CampoOrdena = "DS.IDDocumentoSalida"
                DGDatos3.DataSource = DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.AgrupadoPorDocumento)

            Case 2 'Agrupado por origen
                DetalleEmbarque.CampoOrdena = "DS.IDDestino"
                DGDatos3.DataSource = DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.AgrupadoPorDestino)

            Case 3 'Agrupado por detalle de ingreso
                DetalleEmbarque.CampoOrdena = "DetS.IDDocumentoSalida"
                DGDatos3.DataSource = DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.AgrupadoPorEmbarque)

            Case 4 'Agrupado por producto
                DetalleEmbarque.CampoOrdena = "DetS.IDDocumentoSalida"
                DGDatos3.DataSource = DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.AgrupadoPorProducto)

            Case 5 'Agrupado por conjunto
                DetalleEmbarque.CampoOrdena = "DetS.IDDocumentoSalida"
                DGDatos3.DataSource = DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.AgrupadoPorConjunto)

            Case 6 'Agrupado por contenedor
                DetalleEmbarque.CampoOrdena = "DetS.IDDocumentoSalida"
                DGDatos3.DataSource = DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.AgrupadoPorContenedor)
        End Select

        ' The grid is bound only when the query reported no error. On error, its current content
        ' stays and ErrorStr is shown instead.
        If Not DetalleEmbarque.Err Then
            rblOpcion3.Enabled = True
            DGDatos3.DataBind()

            ' VistaGrid3 runs only when rows came back. With no rows, the grid is rebound to
            ' Nothing, which clears it.
            If DGDatos3.Items.Count > 0 Then
                VistaGrid3()
            Else
                DGDatos3.DataSource = Nothing
                DGDatos3.DataBind()
            End If
        Else
            Common_Class.DisplayError(Me, DetalleEmbarque.ErrorStr, False)
        End If

        DetalleEmbarque = Nothing
    End Sub


    ''' <summary>
    ''' Calls refreshGrid3 in only two cases: both date boxes are empty, or both are valid and the
    ''' initial date is not after the final one. Every other case shows exactly one error message
    ''' and leaves the grid untouched.
    ''' </summary>
    Private Sub VerificaFecha3()
        Dim bProcedeInicial As Boolean = True
        Dim bProcedeFinal As Boolean = True
        Dim dFechaInicial As DateTime
        Dim dFechaFinal As DateTime

        'Validación del formato de fecha 
        If txtFechaSurtidoInicial.Text <> Nothing Then bProcedeInicial = ValidaFecha(txtFechaSurtidoInicial.Text.Trim)
        If txtFechaSurtidoFinal.Text <> Nothing Then bProcedeFinal = ValidaFecha(txtFechaSurtidoFinal.Text.Trim)

        ' Format checks come first, and the initial date is checked before the final one. A bad
        ' initial date is therefore reported even when the final date is also bad or missing.
        If bProcedeInicial Then
            If bProcedeFinal Then
                ' The order test compares ConvierteFecha values, while refreshGrid3 parses the
                ' same text again with CDate. Equal dates pass, so the same day in both boxes
                ' queries just that day.
                If txtFechaSurtidoInicial.Text <> Nothing And txtFechaSurtidoFinal.Text <> Nothing Then
                    dFechaInicial = ConvierteFecha(txtFechaSurtidoInicial.Text.Trim)
                    dFechaFinal = ConvierteFecha(txtFechaSurtidoFinal.Text.Trim)

                    If dFechaInicial <= dFechaFinal Then
                        refreshGrid3()
                    Else 'FechaInicial > FechaFinal
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                Else
                    ' Both boxes empty means no date filter, and refreshGrid3 then sends no dates.
                    If txtFechaSurtidoInicial.Text = Nothing And txtFechaSurtidoFinal.Text = Nothing Then
                        'No hubieron fechas
                        refreshGrid3()
                    Else
                        ' With exactly one date given, the message names the missing one; an
                        ' initial date alone gives the message about the final date.
                        If txtFechaSurtidoInicial.Text <> Nothing And txtFechaSurtidoFinal.Text = Nothing Then
                            Common_Class.DisplayError(Me, "Falta la fecha surtido final", False)
                        Else
                            Common_Class.DisplayError(Me, "Falta la fecha surtido inicial", False)
                        End If
                    End If
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha surtido final es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha surtido inicial es incorrecto", False)
        End If

    End Sub
    ''' <summary>
    ''' Shows or hides the grid together with its grouping label, option list and filter button,
    ''' following chkVisible3.
    ''' </summary>
    Private Sub GridVisible3()
        If chkVisible3.Checked = True Then
            DGDatos3.Visible = True
            lblOpcion3.Visible = True
            rblOpcion3.Visible = True
            cmdAplicaFiltro3.Visible = True
        Else
            DGDatos3.Visible = False
            lblOpcion3.Visible = False
            rblOpcion3.Visible = False
            cmdAplicaFiltro3.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Adds three HistTransConjunto_Class counts for the key in cell 0 into cells 9 to 13 of the
    ''' row. The passed object is reused, and its IDDocumentoIngreso is overwritten for each row
    ''' before counting. Returns False only when all three counts succeed; a failed count returns
    ''' True.
    ''' </summary>
    Private Function AgrupadoDocumentoIngreso2H(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim bCopiaDetail As Boolean = True
        Dim nPalletDocto As Double
        Dim nPalletCajasDocto As Double
        Dim nTotalPalletDocto As Double
        Dim nContenedorPalletDocto As Double
        Dim nTotalDocto As Double
        ' An empty key ("&nbsp;") adds 0 to each count cell and still returns True.
        If e.Item.Cells(0).Text <> "&nbsp;" Then
            HistTransConjunto.IDDocumentoIngreso = e.Item.Cells(0).Text
            nPalletDocto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
            ' The += lines mix a String and a Double, so VB converts the cell text to Double, adds
            ' numerically and stores the sum back as text. A cell showing 3 with 4 pallets becomes
            ' 7, and the cell must hold numeric text.
            If Not HistTransConjunto.Err Then
                'Palets para piso
                e.Item.Cells(9).Text += nPalletDocto

                ' Each count is checked through Err before the next one runs. A failure shows
                ' ErrorStr and skips the remaining counts, but cells already written keep the
                ' values added to them.
                nPalletCajasDocto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not HistTransConjunto.Err Then
                    'Palets para caja
                    e.Item.Cells(10).Text += nPalletCajasDocto

                    ' Cell 11 gets floor pallets plus pallets in containers, so 4 and 2 add 6.
                    nTotalPalletDocto = nPalletDocto + nPalletCajasDocto
                    'Total de palets
                    e.Item.Cells(11).Text += nTotalPalletDocto

                    nContenedorPalletDocto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDocto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
                    If Not HistTransConjunto.Err Then
                        'Contenedores
                        e.Item.Cells(12).Text += nContenedorPalletDocto

                        ' Cell 13 adds floor pallets and containers, not pallets in containers.
                        ' With 4 floor pallets, 2 in containers and 1 container, cell 11 gains 6
                        ' and cell 13 gains 5.
                        nTotalDocto = nPalletDocto + nContenedorPalletDocto
                        'Total pallets
                        e.Item.Cells(13).Text += nTotalDocto

                        ' Reached only after all three counts came back without error.
                        bCopiaDetail = False
                    Else
                        Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Palets para piso
            e.Item.Cells(9).Text += 0

            'Palets para caja
            e.Item.Cells(10).Text += 0

            'Total de palets
            e.Item.Cells(11).Text += 0

            'Contenedores
            e.Item.Cells(12).Text += 0

            'Total pallets
            e.Item.Cells(13).Text += 0
        End If
        Return bCopiaDetail

    End Function
    ''' <summary>
    ''' Same counting as AgrupadoDocumentoIngreso2H, but keyed by cell 0 together with cell 2 and
    ''' using the Detalle count options. Both cells must be non-empty, otherwise the row only gets 0
    ''' added to cells 9 to 13 and True is returned.
    ''' </summary>
    Private Function AgrupadoDetalleIngreso2H(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim bCopiaDetail As Boolean = True
        Dim nPalletDetalleIngreso As Double
        Dim nPalletCajasDetalleIngreso As Double
        Dim nTotalPalletDetalleIngreso As Double
        Dim nContenedorPalletDetalleIngreso As Double
        Dim nTotalDetalleIngreso As Double

        If e.Item.Cells(0).Text <> "&nbsp;" And e.Item.Cells(2).Text <> "&nbsp;" Then
            HistTransConjunto.IDDocumentoIngreso = e.Item.Cells(0).Text
            ' CInt needs cell 2 to hold whole-number text.
            HistTransConjunto.IDDetalleIngreso = CInt(e.Item.Cells(2).Text)
            nPalletDetalleIngreso = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
            If Not HistTransConjunto.Err Then
                'Palets para piso
                e.Item.Cells(9).Text += nPalletDetalleIngreso

                ' As above, each count runs only if the previous one left Err false, and a failure
                ' stops the rest after showing ErrorStr.
                nPalletCajasDetalleIngreso = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not HistTransConjunto.Err Then
                    'Palets para caja
                    e.Item.Cells(10).Text += nPalletCajasDetalleIngreso

                    nTotalPalletDetalleIngreso = nPalletDetalleIngreso + nPalletCajasDetalleIngreso
                    'Total de palets
                    e.Item.Cells(11).Text += nTotalPalletDetalleIngreso

                    nContenedorPalletDetalleIngreso = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDetalle, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
                    If Not HistTransConjunto.Err Then
                        'Contenedores
                        e.Item.Cells(12).Text += nContenedorPalletDetalleIngreso

                        ' As in the document grouping, cell 13 sums floor pallets and containers
                        ' only.
                        nTotalDetalleIngreso = nPalletDetalleIngreso + nContenedorPalletDetalleIngreso
                        'Total pallets
                        e.Item.Cells(13).Text += nTotalDetalleIngreso

                        bCopiaDetail = False
                    Else
                        Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Palets para piso
            e.Item.Cells(9).Text += 0

            'Palets para caja
            e.Item.Cells(10).Text += 0

            'Total de palets
            e.Item.Cells(11).Text += 0

            'Contenedores
            e.Item.Cells(12).Text += 0

            'Total pallets
            e.Item.Cells(13).Text += 0
        End If
        Return bCopiaDetail

    End Function
    ''' <summary>
    ''' Same counting keyed only by cell 3, which is set as IDOrigen, using the Origen count
    ''' options. It returns False only when all three counts succeed.
    ''' </summary>
    Private Function AgrupadoOrigen2H(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim bCopiaDetail As Boolean = True
        Dim nPalletOrigen As Double
        Dim nPalletCajasOrigen As Double
        Dim nTotalPalletOrigen As Double
        Dim nContenedorPalletOrigen As Double
        Dim nTotalOrigen As Double
        ' An empty origin cell adds 0 to cells 9 to 13 and returns True, as the other two
        ' functions do.
        If e.Item.Cells(3).Text <> "&nbsp;" Then
            HistTransConjunto.IDOrigen = e.Item.Cells(3).Text
            nPalletOrigen = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
            If Not HistTransConjunto.Err Then
                'Palets para piso
                e.Item.Cells(9).Text += nPalletOrigen

                nPalletCajasOrigen = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not HistTransConjunto.Err Then
                    'Palets para caja
                    e.Item.Cells(10).Text += nPalletCajasOrigen

                    nTotalPalletOrigen = nPalletOrigen + nPalletCajasOrigen
                    'Total de palets
                    e.Item.Cells(11).Text += nTotalPalletOrigen

                    nContenedorPalletOrigen = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigen, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
                    If Not HistTransConjunto.Err Then
                        'Contenedores
                        e.Item.Cells(12).Text += nContenedorPalletOrigen

                        nTotalOrigen = nPalletOrigen + nContenedorPalletOrigen
                        'Total pallets
                        e.Item.Cells(13).Text += nTotalOrigen

                        bCopiaDetail = False
                    Else
                        Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Palets para piso
            e.Item.Cells(9).Text += 0

            'Palets para caja
            e.Item.Cells(10).Text += 0

            'Total de palets
            e.Item.Cells(11).Text += 0

            'Contenedores
            e.Item.Cells(12).Text += 0

            'Total pallets
            e.Item.Cells(13).Text += 0
        End If
        Return bCopiaDetail

    End Function
End Class
