' Builds two report grids over intake documents: DGDatos shows quantities, weight and volume, and
' DGDatos1 shows document counts by reception state. For each grid, refreshGrid or refresGrid1
' sets a sort field from the grouping picked in rblOpcion or rblOpcion1, queries
' DocumentoIngreso_Class, binds the result, and then sets which columns show for that grouping.
' CeldaGrid and CeldaGrid1 work on one bound item at a time. They fill in derived cells and add
' the item's values into the page's total text boxes, so those boxes are running totals shared
' across every item. For DGDatos, saved per-user column choices from VistaReporte_Class are
' applied before the grouping layout. DocumentoSalida copies the page's filter text boxes into a
' DocumentoSalida_Class.
Imports System.Data
Imports System.Data.SqlClient
Imports WMSBusinessLayer
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.Web.UI

Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

#Region "Metodos"
    ''' <summary>
    ''' Works on one DGDatos1 item. Each total box must already hold numeric text before binding
    ''' starts, because CDbl is applied to it; nothing here resets the totals, so they keep growing
    ''' with every item passed in.
    ''' </summary>
    Private Sub CeldaGrid1(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' A DataGrid renders an empty bound cell as "&nbsp;", so both that and an empty string
        ' mean no value in cell 4.
        If e.Item.Cells(4).Text = "&nbsp;" Or e.Item.Cells(4).Text = "" Then
            ' The destination text in cell 5 is replaced whenever cell 4 has no value, whatever
            ' cell 5 held before.
            e.Item.Cells(5).Text = "Sin Destino o Multiples Destinos"
        End If
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            ' Both the current total and the cell are rounded to nDECIMALES before adding, and the
            ' sum goes back into Text through implicit conversion. With nDECIMALES = 2, a total of
            ' 10.5 plus a cell of 3.456 gives 10.5 + 3.46 = 13.96.
            txtTotalDocumentos.Text = Math.Round(CDbl(txtTotalDocumentos.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)
        End If
        If e.Item.Cells(7).Text <> "&nbsp;" Then
            txtTotalPendientes.Text = Math.Round(CDbl(txtTotalPendientes.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(7).Text), nDECIMALES)
        End If
        If e.Item.Cells(8).Text <> "&nbsp;" Then
            txtTotalRecibidosParcial.Text = Math.Round(CDbl(txtTotalRecibidosParcial.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(8).Text), nDECIMALES)
        End If
        If e.Item.Cells(9).Text <> "&nbsp;" Then
            txtTotalRecibidos.Text = Math.Round(CDbl(txtTotalRecibidos.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        End If
        ' AndAlso keeps CDbl away from "&nbsp;" and skips the division when cell 6 is zero, in
        ' which case cell 10 shows 0.
        If e.Item.Cells(6).Text <> "&nbsp;" AndAlso CDbl(e.Item.Cells(6).Text) <> 0 Then
            If e.Item.Cells(8).Text <> "&nbsp;" And e.Item.Cells(9).Text <> "&nbsp;" Then
                ' Cell 10 is (cell 8 + cell 9) / cell 6 as a percentage to two decimals. For
                ' example, 30 and 20 over 200 give (30 + 20) / 200 * 100 = 25.
                e.Item.Cells(10).Text = Math.Round((CDbl(e.Item.Cells(8).Text) + CDbl(e.Item.Cells(9).Text)) / CDbl(e.Item.Cells(6).Text) * 100, 2)
            Else
                ' If either of the two summed cells is empty, the percentage is shown as 0 rather
                ' than computed from the other cell alone.
                e.Item.Cells(10).Text = CStr(0)
            End If
        Else
            e.Item.Cells(10).Text = CStr(0)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides DGDatos1 columns 0–5 for the grouping chosen in rblOpcion1. Options 3 and 4
    ''' give the same layout. Any other value leaves the columns as they were.
    ''' </summary>
    Private Sub VistaGrid1()

        Select Case Me.rblOpcion1.SelectedValue
            Case CStr(1) 'Agrupado Por Documento
                DGDatos1.Columns(0).Visible = True 'Sucursal
                DGDatos1.Columns(1).Visible = True 'Division
                DGDatos1.Columns(2).Visible = True 'Documento Comercial/fiscal
                DGDatos1.Columns(3).Visible = True 'Serie de Documento Comercial/Fiscal
                DGDatos1.Columns(4).Visible = True 'Tipo de Documento
                DGDatos1.Columns(5).Visible = True 'Destino
            Case CStr(2) 'Agrupado Por Origen
                DGDatos1.Columns(0).Visible = False 'Sucursal
                DGDatos1.Columns(1).Visible = False 'Division
                DGDatos1.Columns(2).Visible = True 'Documento Comercial/fiscal
                DGDatos1.Columns(3).Visible = True 'Serie de Documento Comercial/fiscal
                DGDatos1.Columns(4).Visible = False 'Tipo de Documento
                DGDatos1.Columns(5).Visible = False 'Destino
            Case CStr(3) 'Agrupado Por Destino
                DGDatos1.Columns(0).Visible = False 'Sucursal
                DGDatos1.Columns(1).Visible = False 'Division
                DGDatos1.Columns(2).Visible = False 'Documento Comercial/fiscal
                DGDatos1.Columns(3).Visible = False 'Serie de Documento Comercial/fiscal
                DGDatos1.Columns(4).Visible = True 'Tipo de Documento
                DGDatos1.Columns(5).Visible = True 'Destino 
            Case CStr(4) 'Agrupado por Distribucion Ingreso
                DGDatos1.Columns(0).Visible = False 'Sucursal
                DGDatos1.Columns(1).Visible = False 'Division
                DGDatos1.Columns(2).Visible = False 'Documento Comercial/fiscal
                DGDatos1.Columns(3).Visible = False 'Serie de Documento Comercial/fiscal
                DGDatos1.Columns(4).Visible = True 'Tipo de Documento
                DGDatos1.Columns(5).Visible = True 'Destino
        End Select
    End Sub

    ''' <summary>
    ''' Grouping options 3 and 4 sort on the same field but call different query options. If
    ''' rblOpcion1 has no matching value, no data source is set before the error check and bind.
    ''' </summary>
    Private Sub refresGrid1(ByVal DocumentoIngreso As DocumentoIngreso_Class)

        Select Case Me.rblOpcion1.SelectedValue
            Case CStr(1) 'Agrupado Por Documento
                DocumentoIngreso.CampoOrdena = "vDIAD.IDDocumentoIngreso"
                Me.DGDatos1.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDocto)
            Case CStr(2) 'Agrupado Por Origen
                DocumentoIngreso.CampoOrdena = "vDIAD.IDOrigen"
                Me.DGDatos1.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoOrigen)
            Case CStr(3) 'Agrupado Por Destino
                DocumentoIngreso.CampoOrdena = "vDIAD.IDDestino"
                Me.DGDatos1.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDestino)
            Case CStr(4) 'Agrupado por Distribucion Ingreso
                DocumentoIngreso.CampoOrdena = "vDIAD.IDDestino"
                Me.DGDatos1.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaCuentaDoctosAgrupadoDistribucionIngreso)
        End Select

        ' The Err flag is read after the Select, so an error from whichever query ran stops the
        ' bind and is shown on the page.
        If Not DocumentoIngreso.Err Then
            Me.rblOpcion1.Enabled = True
            Me.DGDatos1.DataBind()
            If DGDatos1.Items.Count > 0 Then
                ' Column layout is set only when rows came back. An empty result leaves earlier
                ' visibility untouched.
                Me.VistaGrid1()
            Else
                ' On an empty result the data source is set to Nothing and the grid is bound
                ' again, so the grid holds no source.
                Me.DGDatos1.DataSource = Nothing
                Me.DGDatos1.DataBind()
            End If
        Else
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the counts grid together with its option label, option list and filter
    ''' button, following chkVisible1.
    ''' </summary>
    Private Sub GridVisible1()
        If Me.chkVisible1.Checked Then
            Me.DGDatos1.Visible = True
            Me.lblOpcion1.Visible = True
            Me.rblOpcion1.Visible = True
            Me.cmdAplicaFiltro1.Visible = True
        Else
            Me.DGDatos1.Visible = False
            Me.lblOpcion1.Visible = False
            Me.rblOpcion1.Visible = False
            Me.cmdAplicaFiltro1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Per-item handler for DGDatos. It uses the same running-total scheme as CeldaGrid1, with
    ''' cells 9–13, 15 and 16 added into their total boxes. It also derives cells 14 and 17 from
    ''' cells 11 and 13.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.Cells(9).Text <> "&nbsp;" Then
            Me.txtTotalCantidadDisponible.Text = Math.Round(CDbl(Me.txtTotalCantidadDisponible.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        End If
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            Me.txtTotalCantidadImportada.Text = Math.Round(CDbl(Me.txtTotalCantidadImportada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            Me.txtTotalCantidadPedida.Text = Math.Round(CDbl(Me.txtTotalCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If
        If e.Item.Cells(12).Text <> "&nbsp;" Then
            Me.txtTotalCantidadRecibida.Text = Math.Round(CDbl(Me.txtTotalCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)
        End If
        If e.Item.Cells(13).Text <> "&nbsp;" Then
            Me.txtTotalCantidadAduana.Text = Math.Round(CDbl(Me.txtTotalCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)
        End If
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            ' Cell 14 is the rounded quantity in cell 11 minus the rounded cell 13, where an empty
            ' cell 13 counts as 0.0. For example, 100 - 40 = 60.
            e.Item.Cells(14).Text = Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES) - If(e.Item.Cells(13).Text <> "&nbsp;", Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES), 0.0)
        Else
            ' If cell 11 is empty, cell 14 is set to 0 so that the check below always finds a
            ' number.
            e.Item.Cells(14).Text = CStr(0)
        End If
        ' Cell 14 has always been written just above, so this test always passes and every item
        ' adds to txtTotalCantidadPorRecibir.
        If e.Item.Cells(14).Text <> "&nbsp;" Then
            Me.txtTotalCantidadPorRecibir.Text = Math.Round(CDbl(Me.txtTotalCantidadPorRecibir.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES)
        End If
        If e.Item.Cells(15).Text <> "&nbsp;" Then
            Me.txtTotalPeso.Text = Math.Round(CDbl(Me.txtTotalPeso.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(15).Text), nDECIMALES)
        End If
        If e.Item.Cells(16).Text <> "&nbsp;" Then
            Me.txtTotalVolumen.Text = Math.Round(CDbl(Me.txtTotalVolumen.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(16).Text), nDECIMALES)
        End If

        ' The percentage in cell 17 is computed only when cell 11 is present and non-zero;
        ' otherwise it is 0. For example, cell 13 = 40 and cell 11 = 100 give 40 / 100 * 100 = 40.
        If e.Item.Cells(11).Text <> "&nbsp;" AndAlso CDbl(e.Item.Cells(11).Text) <> 0 Then
            If e.Item.Cells(13).Text <> "&nbsp;" Then
                e.Item.Cells(17).Text = Math.Round(CDbl(e.Item.Cells(13).Text) / CDbl(e.Item.Cells(11).Text) * 100, 2)
            Else
                e.Item.Cells(17).Text = CStr(0)
            End If
        Else
            e.Item.Cells(17).Text = CStr(0)
        End If
    End Sub

    ''' <summary>
    ''' Looks up the saved visibility for one column position, keyed by the current user and the
    ''' report name in txtNombreReporte. With no saved entry the column is visible. With an entry,
    ''' only "NO" hides it. On either error path the error is shown and the function falls through
    ''' without a Return, so VB gives back False and the column is hidden.
    ''' </summary>
    Private Function VistaColumnaReporte(ByVal Posicion As Integer) As Boolean
        Dim VistaReporte As New VistaReporte_Class
        Dim cuenta As Long

        VistaReporte.IDUsuario = User.Identity.Name.Trim
        VistaReporte.NombreReporte = Me.txtNombreReporte.Text.Trim
        VistaReporte.Posicion = Posicion
        cuenta = VistaReporte.CuentaPorCondicion(VistaReporte_Class.OpcionCuenta.CuentaPorLlave)
        If Not VistaReporte.Err Then
            If cuenta > 0 Then
                VistaReporte.SeleccionaProceso()
                If Not VistaReporte.Err Then
                    If VistaReporte.Visible = "NO" Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Common_Class.DisplayError(Me, VistaReporte.ErrorStr, False)
                End If
            Else
                Return True
            End If
        Else
            Common_Class.DisplayError(Me, VistaReporte.ErrorStr, False)
        End If
        VistaReporte = Nothing
    End Function

    ''' <summary>
    ''' Sets DGDatos columns 0–9 for each of the seven groupings. Because this runs after
    ''' VistaReporte, the saved per-user settings for these ten columns are replaced here. Those
    ''' settings survive only for columns above 9, and for column 9 under option 5, which asks
    ''' VistaColumnaReporte.
    ''' </summary>
    Private Sub VistaGrid()

        Select Case Me.rblOpcion.SelectedValue
            Case CStr(1) ' Total de Doctos Agrupado por Docto
                DGDatos.Columns(0).Visible = True 'Sucursal
                DGDatos.Columns(1).Visible = True  'Division
                DGDatos.Columns(2).Visible = False 'Documento Interno
                DGDatos.Columns(3).Visible = True 'Sucursal
                DGDatos.Columns(4).Visible = True 'Documento Comercial
                DGDatos.Columns(5).Visible = True 'Serie Documento
                DGDatos.Columns(6).Visible = True 'Tipo de Documento
                DGDatos.Columns(7).Visible = False 'Origen
                DGDatos.Columns(8).Visible = False 'Destino
                DGDatos.Columns(9).Visible = False 'Producto
            Case CStr(2) ' Total de Doctos Agrupado por Detalle
                DGDatos.Columns(0).Visible = True 'Sucursal
                DGDatos.Columns(1).Visible = True  'Division
                DGDatos.Columns(2).Visible = True 'Documento Interno
                DGDatos.Columns(3).Visible = True 'Sucursal
                DGDatos.Columns(4).Visible = True 'Documento Comercial
                DGDatos.Columns(5).Visible = True 'Serie Documento
                DGDatos.Columns(6).Visible = True 'Tipo de Documento
                DGDatos.Columns(7).Visible = True 'Origen
                DGDatos.Columns(8).Visible = True 'Destino
                DGDatos.Columns(9).Visible = False 'Producto
            Case CStr(3) 'Total de Doctos Agrupado por Origen
                DGDatos.Columns(0).Visible = False 'Sucursal
                DGDatos.Columns(1).Visible = False  'Division
                DGDatos.Columns(2).Visible = False 'Documento Interno
                DGDatos.Columns(3).Visible = True 'Sucursal
                DGDatos.Columns(4).Visible = True 'Documento Comercial
                DGDatos.Columns(5).Visible = False 'Serie Documento
                DGDatos.Columns(6).Visible = False 'Tipo de Documento
                DGDatos.Columns(7).Visible = False 'Origen
                DGDatos.Columns(8).Visible = False 'Destino
                DGDatos.Columns(9).Visible = False 'Producto
            Case CStr(4) 'Total de Doctos Agrupado por Destino
                DGDatos.Columns(0).Visible = False 'Sucursal
                DGDatos.Columns(1).Visible = False  'Division
                DGDatos.Columns(2).Visible = False 'Documento Interno
                DGDatos.Columns(3).Visible = False 'Sucursal
                DGDatos.Columns(4).Visible = False 'Documento Comercial
                DGDatos.Columns(5).Visible = True 'Serie Documento
                DGDatos.Columns(6).Visible = True 'Tipo de Documento
                DGDatos.Columns(7).Visible = False 'Origen
                DGDatos.Columns(8).Visible = False 'Destino
                DGDatos.Columns(9).Visible = False 'Producto
            Case CStr(5) 'Total de Doctos Agrupado por Producto
                DGDatos.Columns(0).Visible = False 'Sucursal
                DGDatos.Columns(1).Visible = False  'Division
                DGDatos.Columns(2).Visible = False 'Documento Interno
                DGDatos.Columns(3).Visible = False 'Sucursal
                DGDatos.Columns(4).Visible = False 'Documento Comercial
                DGDatos.Columns(5).Visible = False 'Serie Documento
                DGDatos.Columns(6).Visible = False 'Tipo de Documento
                DGDatos.Columns(7).Visible = True 'Origen
                DGDatos.Columns(8).Visible = True 'Destino
                ' Only in the product grouping does the product column follow the user's saved
                ' choice instead of a fixed value.
                DGDatos.Columns(9).Visible = VistaColumnaReporte(9) 'Producto
            Case CStr(6) 'Total de Doctos Agrupado por Origen Producto
                DGDatos.Columns(0).Visible = False 'Sucursal
                DGDatos.Columns(1).Visible = False 'Division
                DGDatos.Columns(2).Visible = False 'Documento Interno
                DGDatos.Columns(3).Visible = True 'Sucursal
                DGDatos.Columns(4).Visible = True 'Documento Comercial
                DGDatos.Columns(5).Visible = False 'Serie Documento
                DGDatos.Columns(6).Visible = False 'Tipo de Documento
                DGDatos.Columns(7).Visible = True 'Origen
                DGDatos.Columns(8).Visible = True 'Destino
                DGDatos.Columns(9).Visible = False 'Producto
            Case CStr(7) 'Total de Doctos Agrupado por Destino/Producto
                DGDatos.Columns(0).Visible = False 'Sucursal
                DGDatos.Columns(1).Visible = False 'Division
                DGDatos.Columns(2).Visible = False 'Documento Interno
                DGDatos.Columns(3).Visible = False 'Sucursal
                DGDatos.Columns(4).Visible = False 'Documento Comercial
                DGDatos.Columns(5).Visible = True 'Serie Documento
                DGDatos.Columns(6).Visible = True 'Tipo de Documento
                DGDatos.Columns(7).Visible = True 'Origen
                DGDatos.Columns(8).Visible = True 'Destino
                DGDatos.Columns(9).Visible = False 'Producto
        End Select
    End Sub

    ''' <summary>
    ''' Applies every saved column setting for the current user and report to DGDatos. Each row's
    ''' Posicion must be a valid column index, and "SI" shows the column while any other value hides
    ''' it.
    ''' </summary>
    Private Sub VistaReporte()
        Dim VistaReporte As New VistaReporte_Class
        Dim ds As DataSet
        Dim tbl As DataTable
        Dim row As System.Data.DataRow
        Dim ii As Integer = 0

        VistaReporte.IDUsuario = User.Identity.Name.Trim
        VistaReporte.NombreReporte = Me.txtNombreReporte.Text.Trim
        ds = VistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not VistaReporte.Err Then

            tbl = ds.Tables(0)
            If tbl.Rows.Count > 0 Then
                For Each row In tbl.Rows
                    ' The counter ii moves in step with the For Each, so tbl.Rows(ii) is the same
                    ' row as row.
                    VistaReporte.Posicion = CInt(tbl.Rows(ii)("Posicion"))
                    VistaReporte.Visible = CStr(tbl.Rows(ii)("Visible"))
                    If VistaReporte.Visible = "SI" Then
                        Me.DGDatos.Columns(VistaReporte.Posicion).Visible = True
                    Else
                        Me.DGDatos.Columns(VistaReporte.Posicion).Visible = False
                    End If
                    ii = ii + 1
                Next
            Else
                ' With no saved settings, every column index and trimmed header text is appended
                ' to txtPosiciones and txtNombreColumnas through ConcatenaCadena with a comma
                ' separator. Column visibility is not changed in this case.
                For ii = 0 To Me.DGDatos.Columns.Count - 1
                    Me.txtPosiciones.Text = ConcatenaCadena(Me.txtPosiciones.Text, CStr(ii), ",")
                    Me.txtNombreColumnas.Text = ConcatenaCadena(Me.txtNombreColumnas.Text, Me.DGDatos.Columns(ii).HeaderText.Trim, ",")
                Next
            End If
        Else
            Common_Class.DisplayError(Me, VistaReporte.ErrorStr, False)
        End If
        VistaReporte = Nothing
    End Sub

    ''' <summary>
    ''' TipoConsulta is set to 1 before any query. CampoOrdena may list several fields, separated by
    ''' commas, for the groupings that combine keys.
    ''' </summary>
    Private Sub refreshGrid(ByVal DocumentoIngreso As DocumentoIngreso_Class)
        DocumentoIngreso.TipoConsulta = 1

        Select Case Me.rblOpcion.SelectedValue
            Case CStr(1) 'Total de Doctos Agrupado por Docto
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
                Me.DGDatos.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto)
            Case CStr(2) 'Total de Doctos Agrupado por Detalle
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso, DetI.IDDetalleIngreso, DI.IDOrigen, DI.IDDestino, DetI.IDProducto"
                Me.DGDatos.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle)
            Case CStr(3) 'Total de Doctos Agrupado por Origen
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
                Me.DGDatos.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen)
            Case CStr(4) 'Total de Doctos Agrupado por Destino
                DocumentoIngreso.CampoOrdena = "DI.IDDestino"
                Me.DGDatos.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino)
            Case CStr(5) 'Total de Doctos Agrupado por Producto
                DocumentoIngreso.CampoOrdena = "DetI.IDProducto"
                Me.DGDatos.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto)
            Case CStr(6) 'Total de Doctos Agrupado por Origen/Producto
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen, DetI.IDProducto"
                Me.DGDatos.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto)
            Case CStr(7) 'Total de Doctos Agrupado por Destino/Producto
                DocumentoIngreso.CampoOrdena = "DI.IDDestino, DetI.IDProducto"
                Me.DGDatos.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto)
        End Select

        If Not DocumentoIngreso.Err Then
            Me.rblOpcion.Enabled = True
            ' The configuration button is enabled only after a query without errors.
            Me.cmdConfiguracion.Disabled = False
            Me.DGDatos.DataBind()
            If DGDatos.Items.Count > 0 Then
                ' The order of these calls matters: saved user settings are applied first, and
                ' VistaGrid then sets the grouping layout on top of them.
                VistaReporte()
                VistaGrid()
            Else
                ' As with the counts grid, an empty result is rebound with no data source.
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
            End If
        Else
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the quantities grid with its label, option list, filter button and
    ''' configuration button, following chkVisible.
    ''' </summary>
    Private Sub GridVisible()
        If Me.chkVisible.Checked Then
            Me.DGDatos.Visible = True
            Me.lblOpcion.Visible = True
            Me.rblOpcion.Visible = True
            Me.cmdAplicaFiltro.Visible = True
            Me.cmdConfiguracion.Visible = True
        Else
            Me.DGDatos.Visible = False
            Me.lblOpcion.Visible = False
            Me.rblOpcion.Visible = False
            Me.cmdAplicaFiltro.Visible = False
            Me.cmdConfiguracion.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Copies each filter text box into the DocumentoSalida_Class. In VB, comparing a string to
    ''' Nothing treats Nothing as "", so empty boxes are skipped and those properties keep whatever
    ''' value the object already had. Numeric and date boxes go through CLng, CInt or CDate, which
    ''' throw if the text does not convert.
    ''' </summary>
    Private Sub DocumentoSalida(ByVal DocumentoSalida As DocumentoSalida_Class)
        If Me.txtIDBodega.Text <> Nothing Then DocumentoSalida.IDBodega = CLng(Me.txtIDBodega.Text)
        If Me.txtIDCompania.Text <> Nothing Then DocumentoSalida.IDCompania = CLng(Me.txtIDCompania.Text)
        If Me.txtIDProducto.Text <> Nothing Then DocumentoSalida.IDProducto = Me.txtIDProducto.Text.Trim
        If Me.txtIDOrigen.Text <> Nothing Then DocumentoSalida.IDOrigen = Me.txtIDOrigen.Text.Trim
        If Me.txtIDDestino.Text <> Nothing Then DocumentoSalida.IDDestino = Me.txtIDDestino.Text.Trim
        If Me.txtFechaInicial.Text <> Nothing Then DocumentoSalida.FechaInicial = CDate(Me.txtFechaInicial.Text.Trim)
        ' The end date is moved forward one day with DateAdd, so a final date D is passed as D +
        ' 1.
        If Me.txtFechaFinal.Text <> Nothing Then DocumentoSalida.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(Me.txtFechaFinal.Text.Trim))
        If Me.txtIDTipoProducto.Text <> Nothing Then DocumentoSalida.IDTipoProducto = CInt(Me.txtIDTipoProducto.Text)
        If Me.txtIDDivisionProducto.Text <> Nothing Then DocumentoSalida.IDDivisionProducto = CInt(Me.txtIDDivisionProducto.Text)
        If Me.txtIDGrupoProducto.Text <> Nothing Then DocumentoSalida.IDGrupoProducto = CInt(Me.txtIDGrupoProducto.Text)
        If Me.txtIDFamiliaProducto.Text <> Nothing Then DocumentoSalida.IDFamiliaProducto = CInt(Me.txtIDFamiliaProducto.Text)
        If Me.txtIDLineaVenta.Text <> Nothing Then DocumentoSalida.IDLineaVenta = CInt(Me.txtIDLineaVenta.Text)

        ' The sort direction is always set to ascending, whatever the filters are.
        DocumentoSalida.TipoOrdena = "Asc"
    End Sub


#End Region

End Class
