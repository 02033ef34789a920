' Handles the binding and control events of four DataGrids, DGDatos1 to DGDatos4, each paired with
' a grouping option list, a visibility checkbox and a filter button. For each grid, the header row
' zeroes a set of total text boxes, each data row goes to that grid's CeldaGrid routine, and the
' footer reads the boxes back, rounds them to nDECIMALES places and writes them into fixed footer
' cells. The selected rblOpcion value decides which footer cells get the record count and the
' "Total:" label. Option changes and filter clicks both go through AplicaFiltro, and checkbox
' changes store the preference before applying it.
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Web.Security
Imports System.Web.UI
Imports System.Math
Imports System.Web


Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

#Region "EVENTOS"


#Region "Grid1"

    ''' <summary>
    ''' The txtTotal text boxes are the state shared across one binding pass. The DataGrid raises
    ''' the header event before any data row and the footer event after the last one, so the footer
    ''' sees whatever the boxes hold after every CeldaGrid1 call.
    ''' </summary>
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound

        Select Case e.Item.ItemType
            ' Zeroing here starts each binding pass from clean totals, so a rebind after a
            ' postback does not add to the previous pass's values.
            Case ListItemType.Header
                txtTotalDocumentos.Text = 0
                txtTotalPendientes.Text = 0
                txtTotalRecibidosParcial.Text = 0
                txtTotalRecibidos.Text = 0
            Case ListItemType.Item
                ' Normal and alternating rows go through the same routine, so per-row handling
                ' does not depend on row striping.
                CeldaGrid1(e)
            Case ListItemType.AlternatingItem
                CeldaGrid1(e)
            Case ListItemType.Footer

                ' The selected grouping value only moves where the count and label go: cells 0/1
                ' for option 1, 2/3 for option 2, and 4/5 for option 3. Option 4 writes the count
                ' into cell 4 and never writes the label.
                Select Case rblOpcion1.SelectedValue      'Agrupamiento       cells(0)=No. Registros     cells(1)=Total             cells(2)=No.Registros       cells(3)=Total


                    Case 1

                        ' At footer time, Items holds every data row created in this pass, so the
                        ' count is the number of rows bound now.
                        e.Item.Cells(0).Text = "Registros: " & DGDatos1.Items.Count.ToString
                        ' The "Total: " label is written only when at least one of the four total
                        ' columns, 6 to 9, is visible, so it never labels an empty footer.
                        If e.Item.Cells(6).Visible = True Or e.Item.Cells(7).Visible = True Or e.Item.Cells(8).Visible = True Or e.Item.Cells(9).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case 2

                        e.Item.Cells(2).Text = "Registros: " & DGDatos1.Items.Count.ToString
                        If e.Item.Cells(6).Visible = True Or e.Item.Cells(7).Visible = True Or e.Item.Cells(8).Visible = True Or e.Item.Cells(9).Visible = True Then
                            e.Item.Cells(3).Text = "Total: "
                        End If

                    Case 3

                        e.Item.Cells(4).Text = "Registros: " & DGDatos1.Items.Count.ToString
                        If e.Item.Cells(6).Visible = True Or e.Item.Cells(7).Visible = True Or e.Item.Cells(8).Visible = True Or e.Item.Cells(9).Visible = True Then
                            e.Item.Cells(5).Text = "Total: "
                        End If

                    Case 4

                        e.Item.Cells(4).Text = "Registros: " & DGDatos1.Items.Count.ToString

                End Select

                ' Option 4 skips all footer totals and the percentage, leaving those footer cells
                ' as the grid renders them by default.
                If CDbl(rblOpcion1.SelectedValue) <> 4 Then
                    ' Math.Round with a digit count rounds midpoints to even. The Double is turned
                    ' into the cell's string by implicit conversion, so its format follows the
                    ' current culture.
                    e.Item.Cells(6).Text = Math.Round(CDbl(txtTotalDocumentos.Text), nDECIMALES)
                    e.Item.Cells(7).Text = Math.Round(CDbl(txtTotalPendientes.Text), nDECIMALES)
                    e.Item.Cells(8).Text = Math.Round(CDbl(txtTotalRecibidosParcial.Text), nDECIMALES)
                    e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalRecibidos.Text), nDECIMALES)
                    ' The percentage is computed from the footer texts just written, not from the
                    ' text boxes, so it uses the rounded totals. A zero or "&nbsp;" document total
                    ' gives 0 instead of dividing by zero.
                    If e.Item.Cells(6).Text <> "&nbsp;" AndAlso CDbl(e.Item.Cells(6).Text) <> 0 Then
                        If e.Item.Cells(8).Text <> "&nbsp;" And e.Item.Cells(9).Text <> "&nbsp;" Then
                            ' The sum of cells 8 and 9 is taken as a share of cell 6. For example,
                            ' a document total of 200 with 30 in cell 8 and 50 in cell 9 gives (30
                            ' + 50) / 200 × 100 = 40.
                            e.Item.Cells(10).Text = Math.Round(((CDbl(e.Item.Cells(8).Text) + CDbl(e.Item.Cells(9).Text)) / CDbl(e.Item.Cells(6).Text)) * 100, 2)
                        Else
                            ' If either part is "&nbsp;", the percentage falls back to 0 rather
                            ' than converting an HTML space.
                            e.Item.Cells(10).Text = 0
                        End If
                    Else
                        e.Item.Cells(10).Text = 0
                    End If
                End If

        End Select
    End Sub


    ''' <summary>
    ''' Changing the grouping goes through the same AplicaFiltro call as the filter button, so both
    ''' produce the same refresh of grid 1.
    ''' </summary>
    Private Sub rblOpcion1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion1.SelectedIndexChanged
        AplicaFiltro(RecuperaDatos.Grid1)
    End Sub

    Private Sub chkVisible1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible1.CheckedChanged
        ' The preference is saved first, keyed by the user label, this page's path and the grid
        ' number "1". GridVisible1 then applies it in the same request.
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkVisible1.Checked, "1")
        GridVisible1()
    End Sub


    ''' <summary>
    ''' This shares the path with the option change. The RecuperaDatos value picks which grid
    ''' AplicaFiltro works on.
    ''' </summary>
    Private Sub cmdAplicaFiltro1_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAplicaFiltro1.ServerClick
        AplicaFiltro(RecuperaDatos.Grid1)
    End Sub

#End Region

#Region "Grid2"

    ''' <summary>
    ''' Same header, row and footer order as grid 1. Here five total boxes feed footer cells 9 to
    ''' 13, and there is no percentage column.
    ''' </summary>
    Private Sub DGDatos2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos2.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Header

                ' Each pass starts from zero. Without this reset, the pallet and container totals
                ' from an earlier bind would carry into the footer.
                txtTotalPalletSinContenedor.Text = 0
                txtTotalPalletEnContenedor.Text = 0
                txtTotalPallet.Text = 0
                txtTotalContenedor.Text = 0
                txtTotalPalletContenedor.Text = 0

            Case ListItemType.Item

                CeldaGrid2(e)

            Case ListItemType.AlternatingItem

                CeldaGrid2(e)
            Case ListItemType.Footer


                ' Options 2 and 6 place the count and label in the same cells as options 1 and 3,
                ' and options 5 and 7 share cells with option 4. The label appears only when one
                ' of total columns 9 to 11 is visible; columns 12 and 13 are not checked.
                Select Case rblOpcion2.SelectedValue

                    Case 1
                        e.Item.Cells(0).Text = "Registros: " & DGDatos2.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case 2

                        e.Item.Cells(0).Text = "Registros: " & DGDatos2.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case 3

                        e.Item.Cells(3).Text = "Registros: " & DGDatos2.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case 4

                        e.Item.Cells(5).Text = "Registros: " & DGDatos2.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                    Case 5

                        e.Item.Cells(7).Text = "Registros: " & DGDatos2.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(8).Text = "Total: "
                        End If

                    Case 6

                        e.Item.Cells(3).Text = "Registros: " & DGDatos2.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case 7

                        e.Item.Cells(5).Text = "Registros: " & DGDatos2.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                End Select

                ' All five totals are written for every grouping option, unlike grid 1, which
                ' skips them for option 4.
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalPalletSinContenedor.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalPalletEnContenedor.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalPallet.Text), nDECIMALES)
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalContenedor.Text), nDECIMALES)
                e.Item.Cells(13).Text = Math.Round(CDbl(txtTotalPalletContenedor.Text), nDECIMALES)
        End Select

    End Sub


    ''' <summary>
    ''' Grid 2 option change, same route as its filter button.
    ''' </summary>
    Private Sub rblOpcion2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion2.SelectedIndexChanged
        AplicaFiltro(RecuperaDatos.Grid2)
    End Sub

    Private Sub chkVisible2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible2.CheckedChanged
        ' The preference is stored under grid number "2" before GridVisible2 applies it.
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkVisible2.Checked, "2")
        GridVisible2()
    End Sub


    ''' <summary>
    ''' Same AplicaFiltro route as the option change, targeting grid 2.
    ''' </summary>
    Private Sub cmdAplicaFiltro2_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAplicaFiltro2.ServerClick
        AplicaFiltro(RecuperaDatos.Grid2)
    End Sub

#End Region

#Region "Grid3"

    ''' <summary>
    ''' Grid 3 keeps only two totals. Which one reaches the footer, and in which cell, depends on
    ''' the grouping option.
    ''' </summary>
    Private Sub DGDatos3_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos3.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Header
                ' Both boxes are zeroed here, although any one footer uses only one of them.
                txtTotalCantidad.Text = 0
                txtTotalEmbarques.Text = 0
            Case ListItemType.Item
                CeldaGrid3(e)
            Case ListItemType.AlternatingItem
                CeldaGrid3(e)
            Case ListItemType.Footer

                ' The "Total: " label always goes into cell 3, without the visibility check the
                ' other grids use. Only option 2 moves the count, to cell 2.
                Select Case rblOpcion3.SelectedValue

                    Case 1

                        e.Item.Cells(0).Text = "Registros: " & DGDatos3.Items.Count.ToString
                        e.Item.Cells(3).Text = "Total: "

                    Case 2

                        e.Item.Cells(2).Text = "Registros: " & DGDatos3.Items.Count.ToString
                        e.Item.Cells(3).Text = "Total: "

                    Case 3

                        e.Item.Cells(0).Text = "Registros: " & DGDatos3.Items.Count.ToString
                        e.Item.Cells(3).Text = "Total: "

                    Case 4

                        e.Item.Cells(0).Text = "Registros: " & DGDatos3.Items.Count.ToString
                        e.Item.Cells(3).Text = "Total: "

                    Case 5

                        e.Item.Cells(0).Text = "Registros: " & DGDatos3.Items.Count.ToString
                        e.Item.Cells(3).Text = "Total: "

                    Case 6

                        e.Item.Cells(0).Text = "Registros: " & DGDatos3.Items.Count.ToString
                        e.Item.Cells(3).Text = "Total: "

                End Select


                ' Options 1 to 3 show the shipment total in cell 11. Options 4 to 6 show the
                ' quantity total, in cell 8 for option 4 and cell 10 for options 5 and 6. Any
                ' other value leaves every total cell unwritten.
                Select Case rblOpcion3.SelectedValue      'Agrupamiento

                    Case 1

                        e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalEmbarques.Text), nDECIMALES)

                    Case 2

                        e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalEmbarques.Text), nDECIMALES)

                    Case 3

                        e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalEmbarques.Text), nDECIMALES)

                    Case 4

                        e.Item.Cells(8).Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES)

                    Case 5

                        ' This renames column 9 in the column definitions while the footer is
                        ' being bound. The header row for this pass was already created and bound
                        ' earlier in the same pass.
                        DGDatos3.Columns(9).HeaderText = "Pallet"
                        e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES)

                    Case 6

                        ' Option 6 gives the same column a combined caption. Options 5 and 6
                        ' differ only in this caption.
                        DGDatos3.Columns(9).HeaderText = "Pallet/ Contenedor"
                        e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES)

                End Select

        End Select

    End Sub


    Private Sub rblOpcion3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion3.SelectedIndexChanged
        ' Grid 3 option change, handled the same way as its filter button.
        AplicaFiltro(RecuperaDatos.Grid3)
    End Sub

    Private Sub chkVisible3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible3.CheckedChanged
        ' The preference is stored under grid number "3" before GridVisible3 applies it.
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkVisible3.Checked, "3")
        GridVisible3()
    End Sub


    Private Sub cmdAplicaFiltro3_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAplicaFiltro3.ServerClick
        ' Grid 3 filter button, same AplicaFiltro route.
        AplicaFiltro(RecuperaDatos.Grid3)
    End Sub

#End Region

#Region "Grid4"

    ''' <summary>
    ''' Grid 4 keeps eight totals for footer cells 9 to 16, plus a percentage in cell 17 derived
    ''' from two of them.
    ''' </summary>
    Private Sub DGDatos4_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos4.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Header
                ' All eight boxes are reset so that the per-row calls of this pass start from
                ' zero.
                txtTotalCantidadImportadaS.Text = 0
                txtTotalCantidadRequerida.Text = 0
                txtTotalCantidadAsignada.Text = 0
                txtTotalCantidadSurtida.Text = 0
                txtTotalCantidadCargada.Text = 0
                txtTotalCantidadPorSurtir.Text = 0
                txtTotalPesoS.Text = 0
                txtTotalVolumenS.Text = 0
            Case ListItemType.Item
                CeldaGrid4(e)
            Case ListItemType.AlternatingItem
                CeldaGrid4(e)
            Case ListItemType.Footer

                Select Case rblOpcion4.SelectedValue

                    Case 1
                        e.Item.Cells(0).Text = "Registros: " & DGDatos4.Items.Count.ToString
                        ' The label is written only if any of the eight total columns, 9 to 16, is
                        ' visible. Options 1 and 2, 3 and 6, and 4 and 7 share the same count and
                        ' label cells.
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case 2
                        e.Item.Cells(0).Text = "Registros: " & DGDatos4.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(1).Text = "Total: "
                        End If

                    Case 3

                        e.Item.Cells(3).Text = "Registros: " & DGDatos4.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case 4

                        e.Item.Cells(5).Text = "Registros: " & DGDatos4.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                    Case 5

                        e.Item.Cells(7).Text = "Registros: " & DGDatos4.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(8).Text = "Total: "
                        End If

                    Case 6

                        e.Item.Cells(3).Text = "Registros: " & DGDatos4.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(4).Text = "Total: "
                        End If

                    Case 7

                        e.Item.Cells(5).Text = "Registros: " & DGDatos4.Items.Count.ToString
                        If e.Item.Cells(9).Visible = True Or e.Item.Cells(10).Visible = True Or e.Item.Cells(11).Visible = True Or e.Item.Cells(12).Visible = True Or e.Item.Cells(13).Visible = True Or e.Item.Cells(14).Visible = True Or e.Item.Cells(15).Visible = True Or e.Item.Cells(16).Visible = True Then
                            e.Item.Cells(6).Text = "Total: "
                        End If

                End Select

                ' All eight totals are written whatever the grouping value, each rounded to
                ' nDECIMALES.
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalCantidadImportadaS.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalCantidadRequerida.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalCantidadAsignada.Text), nDECIMALES)
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalCantidadSurtida.Text), nDECIMALES)
                e.Item.Cells(13).Text = Math.Round(CDbl(txtTotalCantidadCargada.Text), nDECIMALES)
                e.Item.Cells(14).Text = Math.Round(CDbl(txtTotalCantidadPorSurtir.Text), nDECIMALES)
                e.Item.Cells(15).Text = Math.Round(CDbl(txtTotalPesoS.Text), nDECIMALES)
                e.Item.Cells(16).Text = Math.Round(CDbl(txtTotalVolumenS.Text), nDECIMALES)
                ' The percentage uses the rounded footer texts. A zero or "&nbsp;" value in cell
                ' 10 yields 0 instead of dividing by zero.
                If e.Item.Cells(10).Text <> "&nbsp;" AndAlso CDbl(e.Item.Cells(10).Text) <> 0 Then
                    If e.Item.Cells(12).Text <> "&nbsp;" Then
                        ' Cell 12 as a share of cell 10, to two decimals. For example, 90 over 120
                        ' gives 90 / 120 × 100 = 75.
                        e.Item.Cells(17).Text = Math.Round(CDbl(e.Item.Cells(12).Text) / CDbl(e.Item.Cells(10).Text) * 100, 2)
                    Else
                        e.Item.Cells(17).Text = 0
                    End If
                Else
                    e.Item.Cells(17).Text = 0
                End If
        End Select

    End Sub


    Private Sub rblOpcion4_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion4.SelectedIndexChanged
        ' Grid 4 option change, same route as its filter button.
        AplicaFiltro(RecuperaDatos.Grid4)
    End Sub

    Private Sub chkVisible4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVisible4.CheckedChanged
        ' The preference is stored under grid number "4" before GridVisible4 applies it.
        Common_Class.EscribeVisible(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkVisible4.Checked, "4")
        GridVisible4()
    End Sub


    Private Sub cmdAplicaFiltro4_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAplicaFiltro4.ServerClick
        ' Grid 4 filter button, same AplicaFiltro route as the option change.
        AplicaFiltro(RecuperaDatos.Grid4)
    End Sub

#End Region


#End Region

End Class
