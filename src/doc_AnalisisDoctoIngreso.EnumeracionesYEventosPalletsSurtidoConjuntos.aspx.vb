' Drives result grids 5 to 8 of the page and names the grid selectors and grouping options they
' use. For each grid, the ItemDataBound handler zeroes a set of total text boxes at the header and
' passes each data row to that grid's CeldaGrid routine. At the footer it writes the record count
' and a "Total: " label into the columns that match the grouping chosen in that grid's radio list,
' then copies the text-box totals into the footer, rounded to nDECIMALES. Changing the grouping or
' clicking the filter button calls AplicaFiltro with the grid's RecuperaDatos value. Toggling the
' visibility check box calls Common_Class.EscribeVisible and then the grid's GridVisible routine.
' The total text boxes are shared state between the header, row and footer steps, so their
' contents only make sense within one bind pass.
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports LORSANIX.General_Module

Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Selector passed to AplicaFiltro to say which grid a request concerns. Each GridN value is
    ''' one more than the digit in its name (Grid5 = 6, Grid8 = 9), so any code that maps these
    ''' values to DGDatos controls by number must allow for that offset.
    ''' </summary>
    Private Enum RecuperaDatos
        Todos = 0
        Grid = 1
        Grid1 = 2
        Grid2 = 3
        Grid3 = 4
        Grid4 = 5
        Grid5 = 6
        Grid6 = 7
        Grid7 = 8
        Grid8 = 9
    End Enum

    ''' <summary>
    ''' Grouping choices compared against rblOpcionN.SelectedValue in every footer below, so the
    ''' radio items must carry these numbers as their values. If a SelectedValue matches no Case,
    ''' the footer gets no labels, but the totals are still written.
    ''' </summary>
    Private Enum Opcion
        AgrupadoDocto = 1
        AgrupadoDetalle = 2
        AgrupadoOrigen = 3
        AgrupadoDestino = 4
        AgrupadoProducto = 5
        AgrupadoOrigenProducto = 6
        AgrupadoDestinoProducto = 7
    End Enum

    ''' <summary>
    ''' Separate numbering from Opcion: only AgrupadoDocto shares the value 1. AgrupadoDestino is 3
    ''' here but 4 in Opcion, so values cannot be passed between these enums.
    ''' </summary>
    Private Enum Opcion1
        AgrupadoDocto = 1
        AgrupadoOrigen = 2
        AgrupadoDestino = 3
        AgrupadoDistribucionIngreso = 4
    End Enum

    ''' <summary>
    ''' Another independent numbering: here AgrupadoDestino is 2, so a value taken from Opcion or
    ''' Opcion1 means something else in this enum.
    ''' </summary>
    Private Enum Opcion3
        AgrupadoDocto = 1
        AgrupadoDestino = 2
        AgrupadoEmbarque = 3
        AgrupadoPorProducto = 4
        AgrupadoPorConjunto = 5
        AgrupadoPorContenedor = 6
    End Enum

    Private Enum ConsultaCantidad
        Todos = 0
        CantidadRecibida = 1
    End Enum

    ''' <summary>
    ''' DataGrid raises this event for the header first, then for each row, then for the footer.
    ''' Zeroing at the header therefore means the footer reads only what CeldaGrid5 left in the text
    ''' boxes during this bind.
    ''' </summary>
    Private Sub DGDatos5_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos5.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header       'Si es la cabecera del grid
                ' The zeros are stored as the text "0", so the CDbl calls at the footer still
                ' parse when no data rows were bound, and the footer then shows 0 in every total.
                txtTotalPalletSinContenedorH.Text = 0
                txtTotalPalletEnContenedorH.Text = 0
                txtTotalPalletH.Text = 0
                txtTotalContenedorH.Text = 0
                txtTotalPalletContenedorH.Text = 0

            Case ListItemType.Item, ListItemType.AlternatingItem
                ' Both plain and alternating rows get the same treatment; the whole event args
                ' object is handed on, so CeldaGrid5 sees the row's cells and its data item.
                CeldaGrid5(e)

            Case ListItemType.Footer
                ' The grouping decides where the labels go: they sit in the first grouping column
                ' for that option. For example, AgrupadoOrigen (3) puts "Registros" in cell 3 and
                ' "Total: " in cell 4. Origen and OrigenProducto share cells 3/4, and Destino and
                ' DestinoProducto share cells 5/6.
                Select Case rblOpcion5.SelectedValue
                    Case Opcion.AgrupadoDocto  'Agrupado por Docto
                        ' Items holds only data rows, never the header or footer, so 12 bound rows
                        ' give "Registros: 12".
                        e.Item.Cells(0).Text = "Registros: " & DGDatos5.Items.Count.ToString()
                        ' The "Total: " label appears only when at least one of total columns 9 to
                        ' 11 is visible. Columns 12 and 13 are not part of this test. Or evaluates
                        ' every operand, which costs nothing here because they are only property
                        ' reads.
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDetalle  'Agrupado por detalle
                        e.Item.Cells(0).Text = "Registros: " & DGDatos5.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoOrigen 'Agrupado por Origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos5.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDestino  'Agrupado por Destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos5.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoProducto 'Agrupado por Producto
                        e.Item.Cells(7).Text = "Registros: " & DGDatos5.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(8).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoOrigenProducto  'Agrupado por Origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos5.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDestinoProducto  'Agrupado por Destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos5.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                End Select

                ' Runs after the grouping switch, so these cells are filled whatever the option.
                ' CDbl parses the text with the current culture, and Math.Round then trims it. For
                ' example, 3.14159 with nDECIMALES = 2 shows 3.14. The Double result is turned
                ' back into text by the assignment.
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalPalletSinContenedorH.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalPalletEnContenedorH.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalPalletH.Text), nDECIMALES)
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalContenedorH.Text), nDECIMALES)
                e.Item.Cells(13).Text = Math.Round(CDbl(txtTotalPalletContenedorH.Text), nDECIMALES)

        End Select
    End Sub

    ''' <summary>
    ''' A new grouping moves the footer labels to other columns, so the grid goes back through
    ''' AplicaFiltro with the Grid5 selector rather than being left as bound.
    ''' </summary>
    Private Sub rblOpcion5_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion5.SelectedIndexChanged
        AplicaFiltro(RecuperaDatos.Grid5)
    End Sub

    Private Sub chkVisible5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible5.CheckedChanged
        ' Passes the user label, the page path and the new check state, keyed by "5". The path
        ' separates pages and the key separates this grid from grids 6 to 8 on the same page.
        ' GridVisible5 runs only after this call returns.
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkVisible5.Checked, "5")
        GridVisible5()
    End Sub

    Private Sub cmdAplicaFiltro5_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro5.ServerClick
        ' The filter button takes the same route as a grouping change, so both leave grid 5 in the
        ' same state.
        AplicaFiltro(RecuperaDatos.Grid5)
    End Sub

    ''' <summary>
    ''' Same header, row, footer pattern as DGDatos5, but with four totals held in the DI/I text
    ''' boxes and a derived percentage in cell 13.
    ''' </summary>
    Private Sub DGDatos6_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos6.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header       'Si es la cabecera del grid
                ' These four boxes are reset at each header, so totals from an earlier bind never
                ' carry into this footer.
                txtTotalCantidadAduanaDI.Text = 0
                txtTotalCantidadSurtidaDI.Text = 0
                txtTotalPesoI.Text = 0
                txtTotalVolumenI.Text = 0

            Case ListItemType.Item, ListItemType.AlternatingItem
                ' CeldaGrid6 is the only row step between the header reset and the footer read of
                ' the four boxes.
                CeldaGrid6(e)

            Case ListItemType.Footer
                ' Label placement follows the same option-to-cell mapping as grid 5. For example,
                ' AgrupadoProducto (5) writes to cells 7 and 8.
                Select Case rblOpcion6.SelectedValue
                    Case Opcion.AgrupadoDocto  'Agrupado por Docto
                        e.Item.Cells(0).Text = "Registros: " & DGDatos6.Items.Count.ToString()
                        ' Here the visibility test covers four total columns, 9 to 12, matching
                        ' the four totals written below.
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDetalle  'Agrupado por detalle
                        e.Item.Cells(0).Text = "Registros: " & DGDatos6.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoOrigen 'Agrupado por Origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos6.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDestino  'Agrupado por Destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos6.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoProducto 'Agrupado por Producto
                        e.Item.Cells(7).Text = "Registros: " & DGDatos6.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Then
                            e.Item.Cells(8).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoOrigenProducto  'Agrupado por Origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos6.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDestinoProducto  'Agrupado por Destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos6.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                End Select

                ' These rounded texts are what the percentage below parses back, so nDECIMALES
                ' also limits the precision of that ratio.
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalCantidadAduanaDI.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalCantidadSurtidaDI.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalPesoI.Text), nDECIMALES)
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalVolumenI.Text), nDECIMALES)

                ' The percentage is computed from the already rounded footer text, not from the
                ' raw sums. If either cell holds "&nbsp;", or the first total is zero, 0 is shown
                ' instead.
                If e.Item.Cells(9).Text <> "&nbsp;" Then
                    If e.Item.Cells(10).Text <> "&nbsp;" AndAlso CType(e.Item.Cells(9).Text, Double) <> 0 Then
                        ' Worked example: cell 9 "200" and cell 10 "150" give 150 / 200 * 100 =
                        ' 75. The ratio is always rounded to 2 places, not nDECIMALES, so 1
                        ' against 3 shows 33.33.
                        e.Item.Cells(13).Text = Math.Round((CType(e.Item.Cells(10).Text, Double) / CType(e.Item.Cells(9).Text, Double)) * 100, 2)
                    Else
                        e.Item.Cells(13).Text = 0
                    End If
                Else
                    e.Item.Cells(13).Text = 0
                End If

        End Select
    End Sub

    ''' <summary>
    ''' As with grid 5, changing the grouping goes back through AplicaFiltro so the labels land in
    ''' the columns of the new option.
    ''' </summary>
    Private Sub rblOpcion6_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion6.SelectedIndexChanged
        AplicaFiltro(RecuperaDatos.Grid6)
    End Sub

    Private Sub chkVisible6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible6.CheckedChanged
        ' Same call as grid 5, with key "6" so this grid's setting is kept apart from the others
        ' on the page.
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkVisible6.Checked, "6")
        GridVisible6()
    End Sub

    Private Sub cmdAplicaFiltro6_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro6.ServerClick
        ' Same route as the grouping change for grid 6.
        AplicaFiltro(RecuperaDatos.Grid6)
    End Sub

    ''' <summary>
    ''' Lighter variant with three totals in the V text boxes, written to cells 9 to 11 only. Cells
    ''' 12 and 13 are left as bound.
    ''' </summary>
    Private Sub DGDatos7_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos7.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header       'Si es la cabecera del grid
                ' The reset makes the three sums start from "0" on every bind, including one with
                ' no rows.
                txtTotalCantidadV.Text = 0
                txtTotalPesoV.Text = 0
                txtTotalVolumenV.Text = 0

            Case ListItemType.Item, ListItemType.AlternatingItem
                ' CeldaGrid7 is the only row step between the header reset and the footer read.
                CeldaGrid7(e)

            Case ListItemType.Footer
                ' Same option-to-cell mapping as grids 5 and 6. For example, AgrupadoDestino (4)
                ' writes "Registros" to cell 5 and "Total: " to cell 6.
                Select Case rblOpcion7.SelectedValue
                    Case Opcion.AgrupadoDocto  'Agrupado por Docto
                        e.Item.Cells(0).Text = "Registros: " & DGDatos7.Items.Count.ToString()
                        ' The test covers exactly the three total columns this grid fills.
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDetalle  'Agrupado por detalle
                        e.Item.Cells(0).Text = "Registros: " & DGDatos7.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoOrigen 'Agrupado por Origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos7.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDestino  'Agrupado por Destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos7.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoProducto 'Agrupado por Producto
                        e.Item.Cells(7).Text = "Registros: " & DGDatos7.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(8).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoOrigenProducto  'Agrupado por Origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos7.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDestinoProducto  'Agrupado por Destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos7.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                End Select

                ' Each total is parsed with CDbl and rounded to nDECIMALES, as in the other
                ' footers.
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalCantidadV.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalPesoV.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalVolumenV.Text), nDECIMALES)

        End Select
    End Sub

    ''' <summary>
    ''' Routes a grouping change through AplicaFiltro with the Grid7 selector (value 8).
    ''' </summary>
    Private Sub rblOpcion7_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion7.SelectedIndexChanged
        AplicaFiltro(RecuperaDatos.Grid7)
    End Sub

    Private Sub chkVisible7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible7.CheckedChanged
        ' Key "7" keeps this grid's visibility state apart from grids 5, 6 and 8.
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkVisible7.Checked, "7")
        GridVisible7()
    End Sub

    Private Sub cmdAplicaFiltro7_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro7.ServerClick
        ' Same route as the grouping change for grid 7.
        AplicaFiltro(RecuperaDatos.Grid7)
    End Sub

    ''' <summary>
    ''' The Handles clause, not the method name, attaches this to DGDatos8. It mirrors DGDatos5
    ''' column for column, but uses the V text boxes, so the two grids never share totals.
    ''' </summary>
    Private Sub DGDatos8_ItemDataBound1(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos8.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header       'Si es la cabecera del grid
                ' Five boxes are zeroed here, one for each footer cell from 9 to 13.
                txtTotalPalletSinContenedorV.Text = 0
                txtTotalPalletEnContenedorV.Text = 0
                txtTotalPalletV.Text = 0
                txtTotalContenedorV.Text = 0
                txtTotalPalletContenedorV.Text = 0

            Case ListItemType.Item, ListItemType.AlternatingItem
                ' CeldaGrid8 is the only row step between this reset and the footer read.
                CeldaGrid8(e)

            Case ListItemType.Footer
                ' Uses the same option-to-cell mapping as grid 5. For example,
                ' AgrupadoOrigenProducto (6) writes to cells 3 and 4.
                Select Case rblOpcion8.SelectedValue
                    Case Opcion.AgrupadoDocto  'Agrupado por Docto
                        e.Item.Cells(0).Text = "Registros: " & DGDatos8.Items.Count.ToString()
                        ' As in grid 5, only columns 9 to 11 decide whether "Total: " is shown.
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDetalle  'Agrupado por detalle
                        e.Item.Cells(0).Text = "Registros: " & DGDatos8.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoOrigen 'Agrupado por Origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos8.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDestino  'Agrupado por Destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos8.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoProducto 'Agrupado por Producto
                        e.Item.Cells(7).Text = "Registros: " & DGDatos8.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(8).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoOrigenProducto  'Agrupado por Origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos8.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case Opcion.AgrupadoDestinoProducto  'Agrupado por Destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos8.Items.Count.ToString()
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                End Select

                ' Fills all five footer totals, rounded to nDECIMALES, whatever the selected
                ' grouping.
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalPalletSinContenedorV.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalPalletEnContenedorV.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalPalletV.Text), nDECIMALES)
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalContenedorV.Text), nDECIMALES)
                e.Item.Cells(13).Text = Math.Round(CDbl(txtTotalPalletContenedorV.Text), nDECIMALES)

        End Select
    End Sub

    Private Sub rblOpcion8_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion8.SelectedIndexChanged
        ' Grid8 has the value 9 in RecuperaDatos, one above the control's digit.
        AplicaFiltro(RecuperaDatos.Grid8)
    End Sub

    Private Sub chkVisible8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible8.CheckedChanged
        ' Key "8" separates this grid's visibility state from the other grids on the same page
        ' path.
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkVisible8.Checked, "8")
        GridVisible8()
    End Sub

    Private Sub cmdAplicaFiltro8_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro8.ServerClick
        ' Same route as the grouping change for grid 8.
        AplicaFiltro(RecuperaDatos.Grid8)
    End Sub

End Class
