' Fills two grids on a document-intake analysis page. refreshGrid6 loads DGDatos6 from a
' DocumentoIngreso_Class query, picking the query by the grouping chosen in rblOpcion6.
' CuentaConjuntos5 works on one row of another grid: it builds a HistTransConjunto_Class from the
' warehouse, company and date textboxes, then passes it to one of seven helpers chosen by
' rblOpcion5. Each helper copies that row's key cells (0, 2, 3, 5 or 7) into the object, runs
' three counts in a fixed order, and writes the counts and two sums into cells 9 through 13. A
' helper returns True when a key is blank or a count fails, and False only after all three counts
' succeed.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Binds DGDatos6 using a DocumentoIngreso_Class that the caller has already set up. Each
    ''' option sets CampoOrdena and a matching query option together, so a new grouping needs both.
    ''' </summary>
    Private Sub refreshGrid6(ByVal DocumentoIngreso As DocumentoIngreso_Class)

        ' TipoConsulta is 1 for every grouping, the same value CuentaConjuntos5 gives its
        ' HistTransConjunto_Class.
        DocumentoIngreso.TipoConsulta = 1

        ' SelectedValue is a string that VB converts for each numeric Case. A number outside 1–7
        ' matches no case, so no query runs and DataSource is not assigned here.
        Select Case rblOpcion6.SelectedValue

            Case 1 'Agrupa Por Documento

                ' Each case sets CampoOrdena on the same object just before calling Selecciona.
                ' The columns come from the DI and DetI aliases and name the grouping's key
                ' fields.
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
                DGDatos6.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto)

            Case 2 'Agrupa Por Detalle

                ' Only the detail grouping lists five columns: the document and detail ids first,
                ' then origin, destination and product.
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso, DetI.IDDetalleIngreso, DI.IDOrigen, DI.IDDestino, DetI.IDProducto"
                DGDatos6.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle)

            Case 3 'Agrupa por Origen

                DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
                ' Options 3 to 7 pair a single key, or a key plus product, with the query option
                ' of the same name.
                DGDatos6.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen)

            Case 4 'Agrupa por Destino

                DocumentoIngreso.CampoOrdena = "DI.IDDestino"
                DGDatos6.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino)

            Case 5 'Agrupa por Producto

                DocumentoIngreso.CampoOrdena = "DetI.IDProducto"
                DGDatos6.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto)

            Case 6 'Agrupa por Origen Producto

                DocumentoIngreso.CampoOrdena = "DI.IDOrigen, DetI.IDProducto"
                DGDatos6.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto)

            Case 7 'Agrupa por Destino Producto

                DocumentoIngreso.CampoOrdena = "DI.IDDestino, DetI.IDProducto"
                DGDatos6.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto)

        End Select


        ' Err is read after the Select. If no case matched, it holds whatever state the object had
        ' before this call.
        If Not DocumentoIngreso.Err Then

            ' The option list is re-enabled only after a query without error. A failed query
            ' leaves its Enabled state unchanged.
            rblOpcion6.Enabled = True

            ' DataBind must run before the count below, because Items is filled only by binding.
            DGDatos6.DataBind()

            ' Only a grid that received rows goes on to VistaGrid6.
            If DGDatos6.Items.Count > 0 Then
                VistaGrid6()
            Else
                ' An empty result is rebound with Nothing, so the grid shows no rows instead of
                ' the empty source.
                DGDatos6.DataSource = Nothing

                DGDatos6.DataBind()

            End If

        Else
            ' On failure the grid is not rebound and keeps its previous rows. The message goes
            ' through Common_Class.DisplayError with False as its third argument.
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)

        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the grid, its label, its option list and its filter button together from
    ''' chkVisible6, so the grouping controls never appear without the grid.
    ''' </summary>
    Private Sub GridVisible6()
        If chkVisible6.Checked Then
            DGDatos6.Visible = True
            lblOpcion6.Visible = True
            rblOpcion6.Visible = True
            cmdAplicaFiltro6.Visible = True
        Else
            DGDatos6.Visible = False
            lblOpcion6.Visible = False
            rblOpcion6.Visible = False
            cmdAplicaFiltro6.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Grouping by document: the counts are keyed by the document id in cell 0. Returns True for a
    ''' blank key or a failed count, and False only when all five result cells were written from
    ''' queries.
    ''' </summary>
    Private Function AgrupadoDocumentoIngreso5(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim ExitProc As Boolean = True
        Dim lCuentaPalletDevWMS As Double
        Dim lCuentaContenedorDevWMS As Double
        Dim lTotalDevWMS As Double
        Dim lCuentaPalletDevOtro As Double
        Dim lCuentaContenedorDevOtro As Double
        Dim lTotalDevOtro As Double

        ' The DataGrid renders an empty or null bound value as "&nbsp;", so this compares against
        ' the rendered text, not against an empty string. A blank key skips the queries and writes
        ' zeros, yet the function still returns True.
        If e.Item.Cells(0).Text <> "&nbsp;" Then

            ' The rendered cell text is assigned straight to the filter property, so the key is
            ' exactly what the grid shows.
            HistTransConjunto.IDDocumentoIngreso = e.Item.Cells(0).Text
            ' First count: pallets under the document option. The object carries its own error
            ' state, so Err is checked after every call before the next one runs.
            lCuentaPalletDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

            If Not HistTransConjunto.Err Then


                ' The Double count becomes cell text through VB's implicit conversion; for
                ' example, 4 is written as "4".
                e.Item.Cells(9).Text = lCuentaPalletDevWMS


                ' Second count keeps the same option and switches the count type to
                ' CuentaPalletEnContenedor.
                lCuentaContenedorDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)

                If Not HistTransConjunto.Err Then

                    e.Item.Cells(10).Text = lCuentaContenedorDevWMS

                    ' Cell 11 is cell 9 plus cell 10. For example, 4 pallets plus 2 in containers
                    ' gives 6.
                    lTotalDevWMS = lCuentaPalletDevWMS + lCuentaContenedorDevWMS

                    e.Item.Cells(11).Text = lTotalDevWMS

                    ' Third count changes the option to CuentaContenedoresAgrupadoDocto and goes
                    ' back to the CuentaPallet type.
                    lCuentaPalletDevOtro = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDocto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

                    If Not HistTransConjunto.Err Then

                        e.Item.Cells(12).Text = lCuentaPalletDevOtro

                        ' Cell 13 adds the first count to the third, not cell 11 to the third.
                        ' With counts 4, 2 and 3, cell 11 shows 6 and cell 13 shows 4 + 3 = 7.
                        lTotalDevOtro = lCuentaPalletDevWMS + lCuentaPalletDevOtro

                        e.Item.Cells(13).Text = lTotalDevOtro

                        ' Reached only after all three counts succeed. Every other path leaves the
                        ' initial True.
                        ExitProc = False

                    Else
                        ' A failure at any step stops the later counts. Cells already written keep
                        ' their new values, and the rest keep the text they were bound with.
                        Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)

                    End If

                Else
                    Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)

                End If
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)

            End If
        Else
            ' Blank key: all five result cells show 0 in place of their bound text, and no query
            ' runs.
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0
        End If

        ' The result is returned by assigning to the function name.
        AgrupadoDocumentoIngreso5 = ExitProc

    End Function

    ''' <summary>
    ''' Grouping by detail: needs both the document id in cell 0 and the detail id in cell 2. If
    ''' either cell is blank, the row gets zeros and the function returns True.
    ''' </summary>
    Private Function AgrupadoDetalleIngreso5(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim ExitProc As Boolean = True
        Dim lCuentaPalletDevWMS As Double
        Dim lCuentaContenedorDevWMS As Double
        Dim lTotalDevWMS As Double
        Dim lCuentaPalletDevOtro As Double
        Dim lCuentaContenedorDevOtro As Double
        Dim lTotalDevOtro As Double

        ' VB's And evaluates both comparisons. Each one only reads cell text, so evaluating both
        ' has no side effect.
        If e.Item.Cells(0).Text <> "&nbsp;" And e.Item.Cells(2).Text <> "&nbsp;" Then

            ' Both keys are set before the first count, and the same pair serves all three counts.
            HistTransConjunto.IDDocumentoIngreso = e.Item.Cells(0).Text
            HistTransConjunto.IDDetalleIngreso = e.Item.Cells(2).Text
            ' Runs the same three steps with the detail options: pallets, then pallets in
            ' containers, then the CuentaContenedores option.
            lCuentaPalletDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

            If Not HistTransConjunto.Err Then

                e.Item.Cells(9).Text = lCuentaPalletDevWMS

                lCuentaContenedorDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)

                If Not HistTransConjunto.Err Then

                    e.Item.Cells(10).Text = lCuentaContenedorDevWMS

                    lTotalDevWMS = lCuentaPalletDevWMS + lCuentaContenedorDevWMS

                    e.Item.Cells(11).Text = lTotalDevWMS

                    lCuentaPalletDevOtro = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDetalle, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

                    If Not HistTransConjunto.Err Then

                        e.Item.Cells(12).Text = lCuentaPalletDevOtro

                        ' As in the other helpers, cell 13 adds cell 9 to cell 12 and leaves out
                        ' cell 10.
                        lTotalDevOtro = lCuentaPalletDevWMS + lCuentaPalletDevOtro

                        e.Item.Cells(13).Text = lTotalDevOtro

                        ExitProc = False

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
            ' Either key blank: the five result cells show 0 and no count is attempted.
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0

        End If

        AgrupadoDetalleIngreso5 = ExitProc

    End Function

    ''' <summary>
    ''' Grouping by origin: keys on cell 3 alone. The document and detail cells are not read.
    ''' </summary>
    Private Function AgrupadoOrigen5(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim ExitProc As Boolean = True
        Dim lCuentaPalletDevWMS As Double
        Dim lCuentaContenedorDevWMS As Double
        Dim lTotalDevWMS As Double
        Dim lCuentaPalletDevOtro As Double
        Dim lCuentaContenedorDevOtro As Double
        Dim lTotalDevOtro As Double

        If e.Item.Cells(3).Text <> "&nbsp;" Then

            ' Only IDOrigen is set. Document and detail keys stay unset because this object was
            ' created new for the row.
            HistTransConjunto.IDOrigen = e.Item.Cells(3).Text
            lCuentaPalletDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

            If Not HistTransConjunto.Err Then

                e.Item.Cells(9).Text = lCuentaPalletDevWMS

                lCuentaContenedorDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)

                If Not HistTransConjunto.Err Then

                    e.Item.Cells(10).Text = lCuentaContenedorDevWMS

                    lTotalDevWMS = lCuentaPalletDevWMS + lCuentaContenedorDevWMS

                    e.Item.Cells(11).Text = lTotalDevWMS

                    ' The third count uses the origin variant of the CuentaContenedores option.
                    lCuentaPalletDevOtro = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigen, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

                    If Not HistTransConjunto.Err Then

                        e.Item.Cells(12).Text = lCuentaPalletDevOtro

                        ' For example, 5 pallets, 1 in a container and 2 from the third count give
                        ' cell 11 = 6 and cell 13 = 7.
                        lTotalDevOtro = lCuentaPalletDevWMS + lCuentaPalletDevOtro

                        e.Item.Cells(13).Text = lTotalDevOtro

                        ExitProc = False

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
            ' Blank origin: zeros in cells 9 through 13, and the function returns True.
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0
        End If

        AgrupadoOrigen5 = ExitProc

    End Function

    ''' <summary>
    ''' Grouping by destination: keys on the destination in cell 5. Otherwise it runs the same three
    ''' counts and the same cell layout as the other helpers.
    ''' </summary>
    Private Function AgrupadoDestino5(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim ExitProc As Boolean = True
        Dim lCuentaPalletDevWMS As Double
        Dim lCuentaContenedorDevWMS As Double
        Dim lTotalDevWMS As Double
        Dim lCuentaPalletDevOtro As Double
        Dim lCuentaContenedorDevOtro As Double
        Dim lTotalDevOtro As Double

        If e.Item.Cells(5).Text <> "&nbsp;" Then

            ' Only IDDestino is set. The origin and product filters stay unset on this object.
            HistTransConjunto.IDDestino = e.Item.Cells(5).Text
            lCuentaPalletDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

            If Not HistTransConjunto.Err Then

                e.Item.Cells(9).Text = lCuentaPalletDevWMS


                lCuentaContenedorDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)

                If Not HistTransConjunto.Err Then

                    e.Item.Cells(10).Text = lCuentaContenedorDevWMS

                    lTotalDevWMS = lCuentaPalletDevWMS + lCuentaContenedorDevWMS

                    e.Item.Cells(11).Text = lTotalDevWMS

                    ' The third count uses the destination variant of the CuentaContenedores
                    ' option.
                    lCuentaPalletDevOtro = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestino, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

                    If Not HistTransConjunto.Err Then

                        e.Item.Cells(12).Text = lCuentaPalletDevOtro

                        lTotalDevOtro = lCuentaPalletDevWMS + lCuentaPalletDevOtro

                        e.Item.Cells(13).Text = lTotalDevOtro

                        ExitProc = False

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
            ' Blank destination: the row shows zeros, and the function returns True with no error
            ' shown.
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0
        End If

        AgrupadoDestino5 = ExitProc

    End Function

    ''' <summary>
    ''' Same flow keyed by the product id in cell 7.
    ''' </summary>
    Private Function AgrupadoProducto5(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim ExitProc As Boolean = True
        Dim lCuentaPalletDevWMS As Double
        Dim lCuentaContenedorDevWMS As Double
        Dim lTotalDevWMS As Double
        Dim lCuentaPalletDevOtro As Double
        Dim lCuentaContenedorDevOtro As Double
        Dim lTotalDevOtro As Double

        If e.Item.Cells(7).Text <> "&nbsp;" Then

            ' Only IDProducto is set, so the counts cover every document, origin and destination
            ' for the product, within the page filters.
            HistTransConjunto.IDProducto = e.Item.Cells(7).Text

            lCuentaPalletDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

            If Not HistTransConjunto.Err Then

                e.Item.Cells(9).Text = lCuentaPalletDevWMS

                lCuentaContenedorDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)

                If Not HistTransConjunto.Err Then

                    e.Item.Cells(10).Text = lCuentaContenedorDevWMS

                    lTotalDevWMS = lCuentaPalletDevWMS + lCuentaContenedorDevWMS

                    e.Item.Cells(11).Text = lTotalDevWMS

                    ' The third count uses the product variant of the CuentaContenedores option.
                    lCuentaPalletDevOtro = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

                    If Not HistTransConjunto.Err Then

                        e.Item.Cells(12).Text = lCuentaPalletDevOtro

                        lTotalDevOtro = lCuentaPalletDevWMS + lCuentaPalletDevOtro

                        e.Item.Cells(13).Text = lTotalDevOtro

                        ExitProc = False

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
            ' Blank product cell: cells 9 through 13 are set to 0.
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0
        End If

        AgrupadoProducto5 = ExitProc

    End Function

    ''' <summary>
    ''' Same flow keyed by the origin in cell 3 and the product in cell 7.
    ''' </summary>
    Private Function AgrupadoOrigenProducto5(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim ExitProc As Boolean = True
        Dim lCuentaPalletDevWMS As Double
        Dim lCuentaContenedorDevWMS As Double
        Dim lTotalDevWMS As Double
        Dim lCuentaPalletDevOtro As Double
        Dim lCuentaContenedorDevOtro As Double
        Dim lTotalDevOtro As Double

        ' Both the origin and product cells must be filled, or else the row gets zeros.
        If e.Item.Cells(3).Text <> "&nbsp;" And e.Item.Cells(7).Text <> "&nbsp;" Then

            ' Both keys are set before the first count, and the three counts share them.
            HistTransConjunto.IDOrigen = e.Item.Cells(3).Text
            HistTransConjunto.IDProducto = e.Item.Cells(7).Text

            lCuentaPalletDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

            If Not HistTransConjunto.Err Then

                e.Item.Cells(9).Text = lCuentaPalletDevWMS

                lCuentaContenedorDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)

                If Not HistTransConjunto.Err Then

                    e.Item.Cells(10).Text = lCuentaContenedorDevWMS

                    lTotalDevWMS = lCuentaPalletDevWMS + lCuentaContenedorDevWMS

                    e.Item.Cells(11).Text = lTotalDevWMS

                    ' The third count uses the origin-product variant of the CuentaContenedores
                    ' option.
                    lCuentaPalletDevOtro = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

                    If Not HistTransConjunto.Err Then

                        e.Item.Cells(12).Text = lCuentaPalletDevOtro

                        ' Cell 13 is again cell 9 plus cell 12.
                        lTotalDevOtro = lCuentaPalletDevWMS + lCuentaPalletDevOtro

                        e.Item.Cells(13).Text = lTotalDevOtro

                        ExitProc = False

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
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0
        End If

        AgrupadoOrigenProducto5 = ExitProc

    End Function

    ''' <summary>
    ''' Same flow keyed by the destination in cell 5 and the product in cell 7.
    ''' </summary>
    Private Function AgrupadoDestinoProducto5(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim ExitProc As Boolean = True
        Dim lCuentaPalletDevWMS As Double
        Dim lCuentaContenedorDevWMS As Double
        Dim lTotalDevWMS As Double
        Dim lCuentaPalletDevOtro As Double
        Dim lCuentaContenedorDevOtro As Double
        Dim lTotalDevOtro As Double

        ' Needs both the destination in cell 5 and the product in cell 7.
        If e.Item.Cells(5).Text <> "&nbsp;" And e.Item.Cells(7).Text <> "&nbsp;" Then

            ' Both keys are set before the first count, and the three counts share them.
            HistTransConjunto.IDDestino = e.Item.Cells(5).Text
            HistTransConjunto.IDProducto = e.Item.Cells(7).Text

            lCuentaPalletDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

            If Not HistTransConjunto.Err Then

                e.Item.Cells(9).Text = lCuentaPalletDevWMS

                lCuentaContenedorDevWMS = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)

                If Not HistTransConjunto.Err Then

                    e.Item.Cells(10).Text = lCuentaContenedorDevWMS

                    lTotalDevWMS = lCuentaPalletDevWMS + lCuentaContenedorDevWMS

                    e.Item.Cells(11).Text = lTotalDevWMS

                    ' The third count uses the destination-product variant of the
                    ' CuentaContenedores option.
                    lCuentaPalletDevOtro = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)

                    If Not HistTransConjunto.Err Then

                        e.Item.Cells(12).Text = lCuentaPalletDevOtro

                        lTotalDevOtro = lCuentaPalletDevWMS + lCuentaPalletDevOtro

                        e.Item.Cells(13).Text = lTotalDevOtro

                        ExitProc = False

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
            ' Either key blank: zeros in all five result cells.
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0
        End If

        ' Same return rule as the other helpers: False only after all three counts succeed.
        AgrupadoDestinoProducto5 = ExitProc

    End Function

    ''' <summary>
    ''' Builds a new HistTransConjunto_Class on every call, so filters and keys set for one row
    ''' never carry into the next. The page filters are set first, and then the chosen helper adds
    ''' the row keys and runs the counts.
    ''' </summary>
    Private Function CuentaConjuntos5(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim HistTransConjunto As New HistTransConjunto_Class
        Dim ExitProc As Boolean

        ' A filter is set only when its textbox has text, because VB treats a comparison with
        ' Nothing as a comparison with an empty string. CLng needs the text to be numeric.
        If txtIDBodega.Text <> Nothing Then
            HistTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        End If


        If txtIDCompania.Text <> Nothing Then
            HistTransConjunto.IDCompania = CLng(txtIDCompania.Text)
        End If

        ' The start date is passed on as trimmed text without conversion, while the end date below
        ' is converted to a Date.
        If txtFechaInicial.Text <> Nothing Then
            HistTransConjunto.FechaInicial = txtFechaInicial.Text.Trim
        End If

        If txtFechaFinal.Text <> Nothing Then
            ' CDate parses the trimmed text under the current culture, and DateAdd adds one day.
            ' So the stored end bound is the day after the entered date, at the time CDate
            ' produced.
            HistTransConjunto.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))
        End If

        ' Matches the TipoConsulta value that refreshGrid6 uses.
        HistTransConjunto.TipoConsulta = 1

        ' rblOpcion5 uses the same numbers 1–7 for the same groupings as rblOpcion6 in
        ' refreshGrid6.
        Select Case rblOpcion5.SelectedValue

            Case 1 'Agrupa Por Documento

                ' Every helper reads its keys from fixed cell positions, so the grid's column
                ' order must match those positions.
                ExitProc = AgrupadoDocumentoIngreso5(HistTransConjunto, e)

            Case 2 'Agrupa Por Detalle

                ExitProc = AgrupadoDetalleIngreso5(HistTransConjunto, e)

            Case 3 'Agrupado por Origen

                ExitProc = AgrupadoOrigen5(HistTransConjunto, e)

            Case 4 'Agrupa por Destino

                ExitProc = AgrupadoDestino5(HistTransConjunto, e)

            Case 5 'Agrupa por Producto

                ExitProc = AgrupadoProducto5(HistTransConjunto, e)

            Case 6 'Agrupa por Origen Producto

                ExitProc = AgrupadoOrigenProducto5(HistTransConjunto, e)

            Case 7 'Agrupa por Destino Producto

                ExitProc = AgrupadoDestinoProducto5(HistTransConjunto, e)

        End Select

        ' Drops the reference once the helper has returned. No helper keeps the object.
        HistTransConjunto = Nothing

        ' When SelectedValue matches no case, ExitProc keeps its Boolean default of False, the
        ' same value a helper returns after full success.
        CuentaConjuntos5 = ExitProc

    End Function

End Class
