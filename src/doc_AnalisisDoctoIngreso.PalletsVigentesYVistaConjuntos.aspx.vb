' Fills in and totals the inventory counts for grid DGDatos8, and manages the column layouts for
' DGDatos8 and DGDatos7. For one DGDatos8 row, CeldaGrid8 calls CuentaConjuntos8, which builds a
' Conjunto_Class filter from the page's warehouse, company and date boxes. That function hands the
' filter to the grouping routine chosen by rblOpcion8, which writes counts into cells 9 to 13.
' CeldaGrid8 then adds those cells to running totals held in page text boxes. refreshGrid8 picks
' the query and sort order from the same option and binds the grid, VistaGrid8 and VistaGrid7 show
' the columns that match a grouping, and VistaReporte7 applies a user's saved column visibility to
' DGDatos7.
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.xml
Imports System.Web
Imports System.Math

Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills cells 9 to 13 of one origin-and-product row using three counting queries, with origin
    ''' taken from cell 3 and product from cell 7. Returns True on failure, so CeldaGrid8 skips the
    ''' row. Each query checks Conjunto.Err, and the first failure shows its message and stops,
    ''' leaving the later cells as bound. Example: 12 pallets, 5 pallets in containers and 2
    ''' containers give cell 11 = 17 and cell 13 = 14.
    ''' </summary>
    Private Function AgrupadoOrigenProducto8(ByVal Conjunto As Conjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim nPallets As Double
        Dim nPalletsEnContenedor As Double
        Dim nPalletsTotal As Double
        Dim nContenedores As Double
        Dim nPalletsContenedor As Double
        Dim Err As Boolean = True

        ' The DataGrid renders an empty bound value as "&nbsp;", so this tests for a missing
        ' origin or product. Such rows get zeros in cells 9 to 13 but keep Err True, so CeldaGrid8
        ' leaves them out of the totals.
        If e.Item.Cells(3).Text <> "&nbsp;" And e.Item.Cells(7).Text <> "&nbsp;" Then
            '---------------------- Pallets Totales ---------------------
            Conjunto.IDOrigen = e.Item.Cells(3).Text
            Conjunto.IDProducto = e.Item.Cells(7).Text
            ' The same Conjunto instance carries the origin and product filter into all three
            ' queries, so these two assignments must come before the first count.
            nPallets = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = nPallets
                '------------------- Pallets en contenedor ------------
                nPalletsEnContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = nPalletsEnContenedor
                    '------------------- Pallets Total --------------------
                    nPalletsTotal = nPallets + nPalletsEnContenedor
                    ' Cell 11 adds the two pallet counts (loose and in containers).
                    e.Item.Cells(11).Text = nPalletsTotal
                    '------------------- Contenedores ------------
                    nContenedores = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = nContenedores
                        '------------------- Contenedores ------------
                        nPalletsContenedor = nPallets + nContenedores
                        ' Cell 13 adds the loose-pallet count from cell 9 to the container count
                        ' from cell 12, not to cell 11.
                        e.Item.Cells(13).Text = nPalletsContenedor
                        ' Err turns False only after all three queries succeed, and this is the
                        ' only place it does.
                        Err = False
                    Else
                        Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
            End If
        Else
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0
        End If
        ' True means either a query failed or the origin or product was empty.
        Return Err
    End Function

    ''' <summary>
    ''' Works like AgrupadoOrigenProducto8, but the first key is the destination from cell 5 and the
    ''' filter is set through IDDestino. Rows missing a destination or product get zeros and still
    ''' return True, so they add nothing to the totals.
    ''' </summary>
    Private Function AgrupadoDestinoProducto8(ByVal Conjunto As Conjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim nPallets As Double
        Dim nPalletsEnContenedor As Double
        Dim nPalletsTotal As Double
        Dim nContenedores As Double
        Dim nPalletsContenedor As Double
        Dim Err As Boolean = True

        ' An empty bound value appears as "&nbsp;", and either key missing routes the row to the
        ' zero branch.
        If e.Item.Cells(5).Text <> "&nbsp;" And e.Item.Cells(7).Text <> "&nbsp;" Then
            '---------------------- Pallets Totales ---------------------
            Conjunto.IDDestino = e.Item.Cells(5).Text
            Conjunto.IDProducto = e.Item.Cells(7).Text
            nPallets = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = nPallets
                '------------------- Pallets en contenedor ------------
                nPalletsEnContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = nPalletsEnContenedor
                    '------------------- Pallets Total --------------------
                    nPalletsTotal = nPallets + nPalletsEnContenedor
                    e.Item.Cells(11).Text = nPalletsTotal
                    '------------------- Contenedores ------------
                    nContenedores = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = nContenedores
                        '------------------- Contenedores ------------
                        nPalletsContenedor = nPallets + nContenedores
                        e.Item.Cells(13).Text = nPalletsContenedor
                        Err = False
                    Else
                        Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
                End If
            Else
                Common_Class.DisplayError(Me, Conjunto.ErrorStr, False)
            End If
        Else
            e.Item.Cells(9).Text = 0
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = 0
            e.Item.Cells(13).Text = 0
        End If
        Return Err
    End Function

    ''' <summary>
    ''' Builds a fresh Conjunto_Class for each row from the page's filter boxes and passes it to the
    ''' grouping routine chosen by rblOpcion8. Returns that routine's failure flag.
    ''' </summary>
    Private Function CuentaConjuntos8(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim Err As Boolean
        Dim Conjunto As New Conjunto_Class

        ' CLng raises an exception on non-numeric text, so these boxes must hold whole numbers or
        ' be empty. Empty boxes leave the property unset.
        If Not txtIDBodega.Text = Nothing Then Conjunto.IDBodega = CLng(txtIDBodega.Text)
        If Not txtIDCompania.Text = Nothing Then Conjunto.IDCompania = CLng(txtIDCompania.Text)
        ' The start date is passed as trimmed text, while the end date below goes through CDate.
        If Not txtFechaInicial.Text = Nothing Then Conjunto.FechaInicial = txtFechaInicial.Text.Trim
        ' The end date is moved one day later, so a typed end date D reaches the filter as D plus
        ' one day.
        If Not txtFechaFinal.Text = Nothing Then Conjunto.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))

        Conjunto.TipoConsulta = 1

        ' When no case matches, Err keeps its default False, so CeldaGrid8 goes on to add whatever
        ' cells 9 to 13 hold.
        Select Case rblOpcion8.SelectedValue
            Case 1 'Agrupa Doctos Ingreso

                Err = AgrupadoDocumentoIngreso8(Conjunto, e)

            Case 2 'Agrupa Doctos y Detalle Ingreso

                Err = AgrupadoDetalleIngreso8(Conjunto, e)

            Case 3 'Agrupa doctos por origen(punto de partida a un punto de embarque el producto)

                Err = AgrupadoOrigen8(Conjunto, e)

            Case 4 'Agrupa doctos por destino(punto de partida a un punto de embarque el producto)

                Err = AgrupadoDestino8(Conjunto, e)

            Case 5 ' Agrupa doctos por producto
                Err = AgrupadoProducto8(Conjunto, e)

            Case 6 'Agrupado por Origen - Producto
                Err = AgrupadoOrigenProducto8(Conjunto, e)

            Case 7 'Agrupado por Destino - Producto
                Err = AgrupadoDestinoProducto8(Conjunto, e)
        End Select

        ' Only the local reference is cleared, and the count values were already written to the
        ' row's cells.
        Conjunto = Nothing
        Return Err

    End Function

    ''' <summary>
    ''' Adds one DGDatos8 row's cells 9 to 13 to the running totals, or does nothing when the count
    ''' step reports failure. Both the stored total and the cell are rounded to nDECIMALES before
    ''' adding, and the sum is written back as text. Example with nDECIMALES = 2: total 3.456
    ''' becomes 3.46, cell 1.234 becomes 1.23, and the new total is 4.69.
    ''' </summary>
    Private Sub CeldaGrid8(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        If CuentaConjuntos8(e) = True Then Exit Sub

        ' CDbl raises an exception on non-numeric text, so each total box must already hold a
        ' number when the first row arrives.
        If e.Item.Cells(9).Text <> "&nbsp;" Then txtTotalPalletSinContenedorV.Text = Round(CDbl(txtTotalPalletSinContenedorV.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        If e.Item.Cells(10).Text <> "&nbsp;" Then txtTotalPalletEnContenedorV.Text = Round(CDbl(txtTotalPalletEnContenedorV.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        If e.Item.Cells(11).Text <> "&nbsp;" Then txtTotalPalletV.Text = Round(CDbl(txtTotalPalletV.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        If e.Item.Cells(12).Text <> "&nbsp;" Then txtTotalContenedorV.Text = Round(CDbl(txtTotalContenedorV.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)
        If e.Item.Cells(13).Text <> "&nbsp;" Then txtTotalPalletContenedorV.Text = Round(CDbl(txtTotalPalletContenedorV.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)

    End Sub
    ''' <summary>
    ''' Shows the identifying columns for the chosen grouping and leaves columns 9 and above
    ''' unchanged. Columns 3 and 4 go with origin groupings, 5 and 6 with destination, and 7 and 8
    ''' with product. Column 2 is shown only for option 2, and options 1 and 2 also show 0 and 1.
    ''' The ID cells 3, 5 and 7 are the ones the grouping routines read.
    ''' </summary>
    Private Sub VistaGrid8()
        Select Case rblOpcion8.SelectedValue
            Case 1
                DGDatos8.Columns(0).Visible = True
                DGDatos8.Columns(1).Visible = True
                DGDatos8.Columns(2).Visible = False
                DGDatos8.Columns(3).Visible = True
                DGDatos8.Columns(4).Visible = True
                DGDatos8.Columns(5).Visible = True
                DGDatos8.Columns(6).Visible = True
                DGDatos8.Columns(7).Visible = False
                DGDatos8.Columns(8).Visible = False
            Case 2
                DGDatos8.Columns(0).Visible = True
                DGDatos8.Columns(1).Visible = True
                DGDatos8.Columns(2).Visible = True
                DGDatos8.Columns(3).Visible = True
                DGDatos8.Columns(4).Visible = True
                DGDatos8.Columns(5).Visible = True
                DGDatos8.Columns(6).Visible = True
                DGDatos8.Columns(7).Visible = True
                DGDatos8.Columns(8).Visible = True
            Case 3
                DGDatos8.Columns(0).Visible = False
                DGDatos8.Columns(1).Visible = False
                DGDatos8.Columns(2).Visible = False
                DGDatos8.Columns(3).Visible = True
                DGDatos8.Columns(4).Visible = True
                DGDatos8.Columns(5).Visible = False
                DGDatos8.Columns(6).Visible = False
                DGDatos8.Columns(7).Visible = False
                DGDatos8.Columns(8).Visible = False
            Case 4
                DGDatos8.Columns(0).Visible = False
                DGDatos8.Columns(1).Visible = False
                DGDatos8.Columns(2).Visible = False
                DGDatos8.Columns(3).Visible = False
                DGDatos8.Columns(4).Visible = False
                DGDatos8.Columns(5).Visible = True
                DGDatos8.Columns(6).Visible = True
                DGDatos8.Columns(7).Visible = False
                DGDatos8.Columns(8).Visible = False
            Case 5
                DGDatos8.Columns(0).Visible = False
                DGDatos8.Columns(1).Visible = False
                DGDatos8.Columns(2).Visible = False
                DGDatos8.Columns(3).Visible = False
                DGDatos8.Columns(4).Visible = False
                DGDatos8.Columns(5).Visible = False
                DGDatos8.Columns(6).Visible = False
                DGDatos8.Columns(7).Visible = True
                DGDatos8.Columns(8).Visible = True
            Case 6
                DGDatos8.Columns(0).Visible = False
                DGDatos8.Columns(1).Visible = False
                DGDatos8.Columns(2).Visible = False
                DGDatos8.Columns(3).Visible = True
                DGDatos8.Columns(4).Visible = True
                DGDatos8.Columns(5).Visible = False
                DGDatos8.Columns(6).Visible = False
                DGDatos8.Columns(7).Visible = True
                DGDatos8.Columns(8).Visible = True
            Case 7
                DGDatos8.Columns(0).Visible = False
                DGDatos8.Columns(1).Visible = False
                DGDatos8.Columns(2).Visible = False
                DGDatos8.Columns(3).Visible = False
                DGDatos8.Columns(4).Visible = False
                DGDatos8.Columns(5).Visible = True
                DGDatos8.Columns(6).Visible = True
                DGDatos8.Columns(7).Visible = True
                DGDatos8.Columns(8).Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Chooses the sort fields and selection option from rblOpcion8, binds DGDatos8, and then
    ''' adjusts its columns. Each CampoOrdena string lists the same fields as the grouping it pairs
    ''' with, for example "DI.IDOrigen, DetI.IDProducto" for option 6.
    ''' </summary>
    Private Sub refreshGrid8(ByVal DocumentoIngreso As DocumentoIngreso_Class)
        '--------- Se define tipo de consulta para documentos de ingreso
        DocumentoIngreso.TipoConsulta = 1
        Select Case (rblOpcion8.SelectedValue)
            Case 1 'Agrupa Doctos Ingreso
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
                DGDatos8.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto)
            Case 2 'Agrupa Doctos y Detalle Ingreso
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso, DetI.IDDetalleIngreso, DI.IDOrigen, DI.IDDestino, DetI.IDProducto"
                DGDatos8.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle)
            Case 3 'Agrupa doctos por origen(punto de partida a un punto de embarque el producto)
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
                DGDatos8.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen)
            Case 4 'Agrupa doctos por destino(punto de partida a un punto de embarque el producto)
                DocumentoIngreso.CampoOrdena = "DI.IDDestino"
                DGDatos8.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino)
            Case 5 'Agrupa doctos por producto
                DocumentoIngreso.CampoOrdena = "DetI.IDProducto"
                DGDatos8.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto)
            Case 6 'Agrupado por Origen - Producto
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen, DetI.IDProducto"
                DGDatos8.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto)
            Case 7 'Agrupado por Destino - Producto
                DocumentoIngreso.CampoOrdena = "DI.IDDestino, DetI.IDProducto"
                DGDatos8.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto)
        End Select
        ' If the selection reports an error, the grid is not rebound and only the message is
        ' shown.
        If Not DocumentoIngreso.Err Then
            'Se habilita el control rblOpcion8 para que pueda cambiarse el encabezado
            rblOpcion8.Enabled = True
            DGDatos8.DataBind()
            ' VistaGrid8 runs only when rows came back. An empty result is rebound with no source,
            ' which clears the grid.
            If DGDatos8.Items.Count > 0 Then
                VistaGrid8()
            Else
                DGDatos8.DataSource = Nothing
                DGDatos8.DataBind()
            End If
        Else
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the grid together with its option label, option list and filter button, all
    ''' following the checkbox.
    ''' </summary>
    Private Sub GridVisible8()
        If chkVisible8.Checked = True Then
            DGDatos8.Visible = True
            lblOpcion8.Visible = True
            rblOpcion8.Visible = True
            cmdAplicaFiltro8.Visible = True
        Else
            DGDatos8.Visible = False
            lblOpcion8.Visible = False
            rblOpcion8.Visible = False
            cmdAplicaFiltro8.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Adds one DGDatos7 row's cells 9, 10 and 11 to the quantity, weight and volume totals. It
    ''' uses the same rounding as CeldaGrid8: both values are rounded to nDECIMALES before the sum
    ''' is written back. Unlike CeldaGrid8, there is no count step and no failure check before
    ''' adding.
    ''' </summary>
    Private Sub CeldaGrid7(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        '-------------------------- Facturable --------------------------------------
        If e.Item.Cells(9).Text <> "&nbsp;" Then txtTotalCantidadV.Text = Round(CDbl(txtTotalCantidadV.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        If e.Item.Cells(10).Text <> "&nbsp;" Then txtTotalPesoV.Text = Round(CDbl(txtTotalPesoV.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        If e.Item.Cells(11).Text <> "&nbsp;" Then txtTotalVolumenV.Text = Round(CDbl(txtTotalVolumenV.Text), nDECIMALES) + Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)

    End Sub
    ''' <summary>
    ''' Applies the same per-option layout to DGDatos7 as VistaGrid8 does to DGDatos8. Both methods
    ''' must change together if the column order changes.
    ''' </summary>
    Private Sub VistaGrid7()
        Select Case rblOpcion7.SelectedValue
            Case 1
                DGDatos7.Columns(0).Visible = True
                DGDatos7.Columns(1).Visible = True
                DGDatos7.Columns(2).Visible = False
                DGDatos7.Columns(3).Visible = True
                DGDatos7.Columns(4).Visible = True
                DGDatos7.Columns(5).Visible = True
                DGDatos7.Columns(6).Visible = True
                DGDatos7.Columns(7).Visible = False
                DGDatos7.Columns(8).Visible = False
            Case 2
                DGDatos7.Columns(0).Visible = True
                DGDatos7.Columns(1).Visible = True
                DGDatos7.Columns(2).Visible = True
                DGDatos7.Columns(3).Visible = True
                DGDatos7.Columns(4).Visible = True
                DGDatos7.Columns(5).Visible = True
                DGDatos7.Columns(6).Visible = True
                DGDatos7.Columns(7).Visible = True
                DGDatos7.Columns(8).Visible = True
            Case 3
                DGDatos7.Columns(0).Visible = False
                DGDatos7.Columns(1).Visible = False
                DGDatos7.Columns(2).Visible = False
                DGDatos7.Columns(3).Visible = True
                DGDatos7.Columns(4).Visible = True
                DGDatos7.Columns(5).Visible = False
                DGDatos7.Columns(6).Visible = False
                DGDatos7.Columns(7).Visible = False
                DGDatos7.Columns(8).Visible = False
            Case 4
                DGDatos7.Columns(0).Visible = False
                DGDatos7.Columns(1).Visible = False
                DGDatos7.Columns(2).Visible = False
                DGDatos7.Columns(3).Visible = False
                DGDatos7.Columns(4).Visible = False
                DGDatos7.Columns(5).Visible = True
                DGDatos7.Columns(6).Visible = True
                DGDatos7.Columns(7).Visible = False
                DGDatos7.Columns(8).Visible = False
            Case 5
                DGDatos7.Columns(0).Visible = False
                DGDatos7.Columns(1).Visible = False
                DGDatos7.Columns(2).Visible = False
                DGDatos7.Columns(3).Visible = False
                DGDatos7.Columns(4).Visible = False
                DGDatos7.Columns(5).Visible = False
                DGDatos7.Columns(6).Visible = False
                DGDatos7.Columns(7).Visible = True
                DGDatos7.Columns(8).Visible = True
            Case 6
                DGDatos7.Columns(0).Visible = False
                DGDatos7.Columns(1).Visible = False
                DGDatos7.Columns(2).Visible = False
                DGDatos7.Columns(3).Visible = True
                DGDatos7.Columns(4).Visible = True
                DGDatos7.Columns(5).Visible = False
                DGDatos7.Columns(6).Visible = False
                DGDatos7.Columns(7).Visible = True
                DGDatos7.Columns(8).Visible = True
            Case 7
                DGDatos7.Columns(0).Visible = False
                DGDatos7.Columns(1).Visible = False
                DGDatos7.Columns(2).Visible = False
                DGDatos7.Columns(3).Visible = False
                DGDatos7.Columns(4).Visible = False
                DGDatos7.Columns(5).Visible = True
                DGDatos7.Columns(6).Visible = True
                DGDatos7.Columns(7).Visible = True
                DGDatos7.Columns(8).Visible = True
        End Select
    End Sub



    ''' <summary>
    ''' Loads the saved column settings for the signed-in user and the report name in
    ''' txtNombreReporte7, then applies them to DGDatos7. When nothing is saved, it instead collects
    ''' every column index and header into txtPosiciones7 and txtNombreColumnas7 through
    ''' ConcatenaCadena with a comma separator. Those boxes are not cleared here, so the lists build
    ''' on whatever text they already hold.
    ''' </summary>
    Private Sub VistaReporte7()
        Dim VistaReporte As New VistaReporte_Class
        Dim Ds As DataSet
        Dim Dt As DataTable
        Dim iIndex As Integer
        Dim Dr As DataRow
        Dim nColumn As Integer

        iIndex = 0

        ' The lookup key is the trimmed authenticated user name plus the trimmed report name.
        VistaReporte.IDUsuario = User.Identity.Name.Trim
        VistaReporte.NombreReporte = txtNombreReporte7.Text.Trim

        Ds = VistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not VistaReporte.Err Then
            Dt = Ds.Tables(0)

            If Dt.Rows.Count > 0 Then

                ' iIndex advances once per pass, so Dt.Rows(iIndex) is the same row as Dr. Each
                ' row's Posicion is used directly as an index into DGDatos7.Columns, and a value
                ' outside 0 to Count-1 raises an exception.
                For Each Dr In Dt.Rows
                    VistaReporte.Posicion = Dt.Rows(iIndex).Item("Posicion")
                    VistaReporte.Visible = Dt.Rows(iIndex).Item("Visible")
                    ' Only the exact text "SI" shows a column. Any other value hides it.
                    If VistaReporte.Visible = "SI" Then
                        DGDatos7.Columns(VistaReporte.Posicion).Visible = True
                    Else
                        DGDatos7.Columns(VistaReporte.Posicion).Visible = False
                    End If
                    iIndex = iIndex + 1
                Next
            Else
                ' Columns are visited in grid order, so the nth entry in the positions list
                ' matches the nth header in the names list.
                For nColumn = 0 To DGDatos7.Columns.Count - 1
                    txtPosiciones7.Text = ConcatenaCadena(txtPosiciones7.Text, CStr(nColumn), ",")
                    txtNombreColumnas7.Text = ConcatenaCadena(txtNombreColumnas7.Text, DGDatos7.Columns(nColumn).HeaderText.Trim, ",")
                Next
            End If
        Else
            ' On a lookup error, the column visibility is left as it was.
            Common_Class.DisplayError(Me, VistaReporte.ErrorStr, False)
        End If

        VistaReporte = Nothing

    End Sub

End Class
