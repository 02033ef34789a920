' Fills the count columns 9 to 13 of a DataGrid row with pallet and container counts, handling one
' row per DataGridItemEventArgs and keying each row by the text of one or two cells (0 document, 2
' detail line, 3 origin, 5 destination, 7 product). The functions ending in 2 take a
' Conjunto_Class and overwrite the five cells, while those ending in 2H take a
' HistTransConjunto_Class and add their counts to the numbers the cells already hold.
' CuentaConjuntos2H builds the HistTransConjunto_Class filter from the page's text boxes and
' chooses the 2H function from the value picked in rblOpcion2. Every grouping function sets its
' key properties on the object it receives, then makes three CuentaPorCondicion calls in a fixed
' order, checking Err after each one and stopping at the first failure.
Imports System.Web.UI.WebControls

Partial Public Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Adds destination-grouped history counts to cells 9 to 13 of the row keyed by cell 5. Cell 9
    ''' gets pallets, 10 gets pallets held in containers, 11 the sum of those two, 12 containers,
    ''' and 13 pallets plus containers. It returns False only when all three counts succeed, and
    ''' True for a blank key or when any call sets Err. Example: cells reading 4, 1, 5, 2, 6, with
    ''' counts of 3 pallets, 2 in containers and 1 container, become 7, 3, 10, 3, 10.
    ''' </summary>
    Private Function AgrupadoDestino2H(ByVal HistTransConjunto As HistTransConjunto_Class _
                               , ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean

        Dim Item As DataGridItem
        Dim Ok As Boolean = True
        Dim CuentaConjuntosAgrupadoDestino As Double
        Dim CuentaConjuntosAgrupadoDestino_ContenidoEnContenedor As Double
        Dim CuentaConjuntosAgrupadoDestino_Total As Double
        Dim CuentaContenedoresAgrupadoDestino As Double
        Dim CuentaContenedoresAgrupadoDestino_Total As Double

        Item = e.Item

        ' A blank bound DataGrid cell reads as "&nbsp;", not as an empty string.
        If Item.Cells(5).Text <> "&nbsp;" Then
            ' The same object serves all three counts below, so this destination filters each of
            ' them, together with whatever bodega, company and date filters CuentaConjuntos2H set.
            HistTransConjunto.IDDestino = Item.Cells(5).Text

            CuentaConjuntosAgrupadoDestino = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
            ' If this first call fails, cells 9 to 13 keep their values. A failure on a later call
            ' leaves the cells already written holding their new sums and the remaining cells
            ' untouched.
            If Not HistTransConjunto.Err Then
                ' The cell must already hold numeric text, because CDbl raises on anything else,
                ' including a blank "&nbsp;". The count is added, and the Double is written back
                ' as text in the current culture's format.
                Item.Cells(9).Text = CDbl(Item.Cells(9).Text) + CuentaConjuntosAgrupadoDestino

                CuentaConjuntosAgrupadoDestino_ContenidoEnContenedor = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not HistTransConjunto.Err Then
                    Item.Cells(10).Text = CDbl(Item.Cells(10).Text) + CuentaConjuntosAgrupadoDestino_ContenidoEnContenedor

                    ' The sum uses the two counts just fetched, not the text of cells 9 and 10, so
                    ' cell 11 grows by this row's history counts alone, whatever the cells held
                    ' before.
                    CuentaConjuntosAgrupadoDestino_Total = CuentaConjuntosAgrupadoDestino + CuentaConjuntosAgrupadoDestino_ContenidoEnContenedor
                    Item.Cells(11).Text = CDbl(Item.Cells(11).Text) + CuentaConjuntosAgrupadoDestino_Total

                    CuentaContenedoresAgrupadoDestino = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestino, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
                    If Not HistTransConjunto.Err Then
                        Item.Cells(12).Text = CDbl(Item.Cells(12).Text) + CuentaContenedoresAgrupadoDestino

                        ' Cell 13 adds loose pallets to containers; the pallets held in containers
                        ' (cell 10) are not part of this total.
                        CuentaContenedoresAgrupadoDestino_Total = CuentaConjuntosAgrupadoDestino + CuentaContenedoresAgrupadoDestino
                        Item.Cells(13).Text = CDbl(Item.Cells(13).Text) + CuentaContenedoresAgrupadoDestino_Total

                        ' This is reached only after all three counts succeed, and it is the one
                        ' place Ok becomes False.
                        Ok = False

                    Else
                        Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
                    End If
                Else
                    Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
                End If
            Else
                ' Each error branch shows the object's ErrorStr on this page and leaves Ok True.
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            ' With no destination in the row, nothing is counted. Each cell is still run through
            ' CDbl and written back, so its text must be numeric and is reformatted (for example
            ' "05" becomes "5").
            Item.Cells(9).Text = CDbl(Item.Cells(9).Text) + 0.0
            Item.Cells(10).Text = CDbl(Item.Cells(10).Text) + 0.0
            Item.Cells(11).Text = CDbl(Item.Cells(11).Text) + 0.0
            Item.Cells(12).Text = CDbl(Item.Cells(12).Text) + 0.0
            Item.Cells(13).Text = CDbl(Item.Cells(13).Text) + 0.0
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Works like AgrupadoDestino2H, but keys the row by the product in cell 7, uses the
    ''' product-grouped count options, and resets IDCompania from txtIDCompania before counting. The
    ''' return value follows the same rule: False only after all three counts succeed.
    ''' </summary>
    Private Function AgrupadoProducto2H(ByVal HistTransConjunto As HistTransConjunto_Class _
                               , ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean

        Dim Item As DataGridItem
        Dim Ok As Boolean = True
        Dim CuentaConjuntosAgrupadoProducto As Double
        Dim CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor As Double
        Dim CuentaConjuntosAgrupadoProducto_Total As Double
        Dim CuentaContenedoresAgrupadoProducto As Double
        Dim CuentaContenedoresAgrupadoProducto_Total As Double

        Item = e.Item

        If Item.Cells(7).Text <> "&nbsp;" Then
            ' The company is set again from the text box on every row, only when the box has text,
            ' as in CuentaConjuntos2H. CLng raises an error if the text is not numeric.
            If txtIDCompania.Text <> Nothing Then
                HistTransConjunto.IDCompania = CLng(txtIDCompania.Text)
            End If
            ' The product is passed as the cell's text with no conversion, so it reaches the
            ' object exactly as the grid shows it.
            HistTransConjunto.IDProducto = Item.Cells(7).Text

            CuentaConjuntosAgrupadoProducto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
            If Not HistTransConjunto.Err Then
                ' From here on, the cell roles, sums and partial-update behaviour when Err is set
                ' midway match AgrupadoDestino2H.
                Item.Cells(9).Text = CDbl(Item.Cells(9).Text) + CuentaConjuntosAgrupadoProducto

                CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not HistTransConjunto.Err Then
                    Item.Cells(10).Text = CDbl(Item.Cells(10).Text) + CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor

                    CuentaConjuntosAgrupadoProducto_Total = CuentaConjuntosAgrupadoProducto + CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor
                    Item.Cells(11).Text = CDbl(Item.Cells(11).Text) + CuentaConjuntosAgrupadoProducto_Total

                    CuentaContenedoresAgrupadoProducto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
                    If Not HistTransConjunto.Err Then
                        Item.Cells(12).Text = CDbl(Item.Cells(12).Text) + CuentaContenedoresAgrupadoProducto

                        ' As in the other functions, cell 13 combines loose pallets with
                        ' containers and leaves out the pallets held in containers.
                        CuentaContenedoresAgrupadoProducto_Total = CuentaConjuntosAgrupadoProducto + CuentaContenedoresAgrupadoProducto
                        Item.Cells(13).Text = CDbl(Item.Cells(13).Text) + CuentaContenedoresAgrupadoProducto_Total

                        Ok = False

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
            ' A blank product cell skips all counting, but CDbl still parses each cell, so
            ' non-numeric text in cells 9 to 13 raises here.
            Item.Cells(9).Text = CDbl(Item.Cells(9).Text) + 0.0
            Item.Cells(10).Text = CDbl(Item.Cells(10).Text) + 0.0
            Item.Cells(11).Text = CDbl(Item.Cells(11).Text) + 0.0
            Item.Cells(12).Text = CDbl(Item.Cells(12).Text) + 0.0
            Item.Cells(13).Text = CDbl(Item.Cells(13).Text) + 0.0
        End If

        Return Ok
    End Function


    ''' <summary>
    ''' Keys the row by both origin (cell 3) and product (cell 7) and adds the origin-and-product
    ''' counts to cells 9 to 13. If either key cell is blank, no count runs and the cells are only
    ''' reparsed and rewritten.
    ''' </summary>
    Private Function AgrupadoOrigenProducto2H(ByVal HistTransConjunto As HistTransConjunto_Class _
                               , ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        Dim Item As DataGridItem
        Dim Ok As Boolean = True
        Dim CuentaConjuntosAgrupadoProducto As Double
        Dim CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor As Double
        Dim CuentaConjuntosAgrupadoProducto_Total As Double
        Dim CuentaContenedoresAgrupadoProducto As Double
        Dim CuentaContenedoresAgrupadoProducto_Total As Double

        Item = e.Item

        ' And evaluates both comparisons, and both must hold, so a row missing either key gets no
        ' counts.
        If Item.Cells(3).Text <> "&nbsp;" And Item.Cells(7).Text <> "&nbsp;" Then
            HistTransConjunto.IDOrigen = Item.Cells(3).Text
            If txtIDCompania.Text <> Nothing Then
                HistTransConjunto.IDCompania = CLng(txtIDCompania.Text)
            End If
            HistTransConjunto.IDProducto = Item.Cells(7).Text

            ' The OrigenProducto options are used for the pallet counts and the container count
            ' alike, so origin, product and company must all be set on the object before the first
            ' call.
            CuentaConjuntosAgrupadoProducto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
            If Not HistTransConjunto.Err Then
                Item.Cells(9).Text = CDbl(Item.Cells(9).Text) + CuentaConjuntosAgrupadoProducto

                CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not HistTransConjunto.Err Then
                    Item.Cells(10).Text = CDbl(Item.Cells(10).Text) + CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor

                    CuentaConjuntosAgrupadoProducto_Total = CuentaConjuntosAgrupadoProducto + CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor
                    Item.Cells(11).Text = CDbl(Item.Cells(11).Text) + CuentaConjuntosAgrupadoProducto_Total

                    CuentaContenedoresAgrupadoProducto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
                    If Not HistTransConjunto.Err Then
                        Item.Cells(12).Text = CDbl(Item.Cells(12).Text) + CuentaContenedoresAgrupadoProducto

                        CuentaContenedoresAgrupadoProducto_Total = CuentaConjuntosAgrupadoProducto + CuentaContenedoresAgrupadoProducto
                        ' Example: 3 pallets and 1 container add 4 to cell 13, whatever the
                        ' contained-pallet count was.
                        Item.Cells(13).Text = CDbl(Item.Cells(13).Text) + CuentaContenedoresAgrupadoProducto_Total

                        Ok = False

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
            ' The blank-key path gives the same result as adding zero counts, apart from the text
            ' being reformatted through CDbl.
            Item.Cells(9).Text = CDbl(Item.Cells(9).Text) + 0.0
            Item.Cells(10).Text = CDbl(Item.Cells(10).Text) + 0.0
            Item.Cells(11).Text = CDbl(Item.Cells(11).Text) + 0.0
            Item.Cells(12).Text = CDbl(Item.Cells(12).Text) + 0.0
            Item.Cells(13).Text = CDbl(Item.Cells(13).Text) + 0.0
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Keys the row by destination (cell 5) and product (cell 7) and adds the
    ''' destination-and-product counts to cells 9 to 13, in the same order and with the same return
    ''' rule as AgrupadoDestino2H. A blank in either key cell skips all counting.
    ''' </summary>
    Private Function AgrupadoDestinoProducto2H(ByVal HistTransConjunto As HistTransConjunto_Class _
                               , ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean

        Dim Item As DataGridItem
        Dim Ok As Boolean = True
        Dim CuentaConjuntosAgrupadoProducto As Double
        Dim CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor As Double
        Dim CuentaConjuntosAgrupadoProducto_Total As Double
        Dim CuentaContenedoresAgrupadoProducto As Double
        Dim CuentaContenedoresAgrupadoProducto_Total As Double

        Item = e.Item

        If Item.Cells(5).Text <> "&nbsp;" And Item.Cells(7).Text <> "&nbsp;" Then
            HistTransConjunto.IDDestino = Item.Cells(5).Text
            ' The company is set again from the text box, as in the other product-grouped
            ' functions; an empty box leaves whatever CuentaConjuntos2H assigned.
            If txtIDCompania.Text <> Nothing Then
                HistTransConjunto.IDCompania = CLng(txtIDCompania.Text)
            End If
            HistTransConjunto.IDProducto = Item.Cells(7).Text

            CuentaConjuntosAgrupadoProducto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
            If Not HistTransConjunto.Err Then
                Item.Cells(9).Text = CDbl(Item.Cells(9).Text) + CuentaConjuntosAgrupadoProducto

                CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not HistTransConjunto.Err Then
                    Item.Cells(10).Text = CDbl(Item.Cells(10).Text) + CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor

                    CuentaConjuntosAgrupadoProducto_Total = CuentaConjuntosAgrupadoProducto + CuentaConjuntosAgrupadoProducto_ContenidoEnContenedor
                    Item.Cells(11).Text = CDbl(Item.Cells(11).Text) + CuentaConjuntosAgrupadoProducto_Total

                    ' The container count uses the DestinoProducto container option with
                    ' TipoCuenta.CuentaPallet, matching the pattern of the other grouping
                    ' functions.
                    CuentaContenedoresAgrupadoProducto = HistTransConjunto.CuentaPorCondicion(HistTransConjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto, HistTransConjunto_Class.TipoCuenta.CuentaPallet)
                    If Not HistTransConjunto.Err Then
                        Item.Cells(12).Text = CDbl(Item.Cells(12).Text) + CuentaContenedoresAgrupadoProducto

                        CuentaContenedoresAgrupadoProducto_Total = CuentaConjuntosAgrupadoProducto + CuentaContenedoresAgrupadoProducto
                        Item.Cells(13).Text = CDbl(Item.Cells(13).Text) + CuentaContenedoresAgrupadoProducto_Total

                        Ok = False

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
            ' Cells 9 to 13 must already hold numeric text even on this path, because each is
            ' parsed before being written back.
            Item.Cells(9).Text = CDbl(Item.Cells(9).Text) + 0.0
            Item.Cells(10).Text = CDbl(Item.Cells(10).Text) + 0.0
            Item.Cells(11).Text = CDbl(Item.Cells(11).Text) + 0.0
            Item.Cells(12).Text = CDbl(Item.Cells(12).Text) + 0.0
            Item.Cells(13).Text = CDbl(Item.Cells(13).Text) + 0.0
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Builds a fresh HistTransConjunto_Class for one grid row, loads the filters typed on the
    ''' page, and passes the object and the row to the 2H function for the option chosen in
    ''' rblOpcion2, returning that function's result. Each text box is applied only when it holds
    ''' text, so an empty box leaves the object's own default for that filter. CLng and CDate raise
    ''' on text they cannot convert.
    ''' </summary>
    Private Function CuentaConjuntos2H(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean

        Dim HistTransConjunto As HistTransConjunto_Class
        ' Ok has no initial value, so it stays False when rblOpcion2 holds a value outside 1 to 7
        ' and no function runs.
        Dim Ok As Boolean

        HistTransConjunto = New HistTransConjunto_Class

        If txtIDBodega.Text <> Nothing Then
            HistTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        End If
        If txtIDCompania.Text <> Nothing Then
            HistTransConjunto.IDCompania = CLng(txtIDCompania.Text)
        End If
        If txtFechaInicial.Text <> Nothing Then
            ' Trim removes surrounding spaces before CDate parses the date in the current culture.
            HistTransConjunto.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        End If
        If txtFechaFinal.Text <> Nothing Then
            ' The end date is moved one day forward: a typed day D becomes midnight at the start
            ' of D+1, which lies after every time of day on D.
            HistTransConjunto.FechaFinal = DateAdd(DateInterval.Day, 1.0, CDate(txtFechaFinal.Text.Trim))
        End If

        HistTransConjunto.TipoConsulta = 1

        ' SelectedValue is a string that Select Case converts to compare with the numeric cases.
        ' Options 4 to 7 key rows by destination, product, origin plus product, and destination
        ' plus product.
        Select Case rblOpcion2.SelectedValue
            Case 1
                Ok = AgrupadoDocumentoIngreso2H(HistTransConjunto, e)
            Case 2
                Ok = AgrupadoDetalleIngreso2H(HistTransConjunto, e)
            Case 3
                Ok = AgrupadoOrigen2H(HistTransConjunto, e)
            Case 4
                Ok = AgrupadoDestino2H(HistTransConjunto, e)
            Case 5
                Ok = AgrupadoProducto2H(HistTransConjunto, e)
            Case 6
                Ok = AgrupadoOrigenProducto2H(HistTransConjunto, e)
            Case 7
                Ok = AgrupadoDestinoProducto2H(HistTransConjunto, e)
        End Select

        ' Dropping the reference ends this row's use of the object; the next call starts from a
        ' new one, so keys set for one row never carry into another.
        HistTransConjunto = Nothing

        Return Ok
    End Function

    ''' <summary>
    ''' Counts by the document in cell 0 using a Conjunto_Class and writes the results straight into
    ''' cells 9 to 13, replacing what they held. Unlike the 2H functions, it reads nothing from
    ''' those cells, so they need not be numeric beforehand. The order of the three counts, the Err
    ''' checks and the return rule match AgrupadoDestino2H. Example: 3 pallets, 2 in containers and
    ''' 1 container give 3, 2, 5, 1, 4.
    ''' </summary>
    Private Function AgrupadoDocumentoIngreso2(ByVal Conjunto As Conjunto_Class _
                           , ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean

        Dim Item As DataGridItem
        Dim Ok As Boolean = True
        Dim CuentaConjuntosAgrupadoDocto As Double
        Dim CuentaConjuntosAgrupadoDocto_ContenidoEnContenedor As Double
        Dim CuentaConjuntosAgrupadoDocto_Total As Double
        Dim CuentaContenedoresAgrupadoDocto As Double
        Dim CuentaContenedoresAgrupadoDocto_Total As Double

        Item = e.Item
        If Item.Cells(0).Text <> "&nbsp;" Then
            ' The document key is the cell's text as shown in the grid; the three counts below all
            ' run against it.
            Conjunto.IDDocumentoIngreso = Item.Cells(0).Text

            CuentaConjuntosAgrupadoDocto = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                ' A plain assignment, so any earlier value in the cell is lost rather than added
                ' to.
                Item.Cells(9).Text = CuentaConjuntosAgrupadoDocto

                CuentaConjuntosAgrupadoDocto_ContenidoEnContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDocto, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    Item.Cells(10).Text = CuentaConjuntosAgrupadoDocto_ContenidoEnContenedor

                    ' Example: 3 loose pallets and 2 held in containers put 5 in cell 11.
                    CuentaConjuntosAgrupadoDocto_Total = CuentaConjuntosAgrupadoDocto + CuentaConjuntosAgrupadoDocto_ContenidoEnContenedor
                    Item.Cells(11).Text = CuentaConjuntosAgrupadoDocto_Total

                    CuentaContenedoresAgrupadoDocto = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDocto, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        Item.Cells(12).Text = CuentaContenedoresAgrupadoDocto

                        CuentaContenedoresAgrupadoDocto_Total = CuentaConjuntosAgrupadoDocto + CuentaContenedoresAgrupadoDocto
                        ' Cell 13 is loose pallets plus containers; with 3 pallets and 1
                        ' container, it reads 4.
                        Item.Cells(13).Text = CuentaContenedoresAgrupadoDocto_Total

                        Ok = False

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
            ' A blank document cell writes the Integer 0, which becomes the text "0" in each count
            ' cell, so the cells always end up holding numeric text.
            Item.Cells(9).Text = 0
            Item.Cells(10).Text = 0
            Item.Cells(11).Text = 0
            Item.Cells(12).Text = 0
            Item.Cells(13).Text = 0
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Counts by document (cell 0) together with its detail line (cell 2) and overwrites cells 9 to
    ''' 13 in the same order as AgrupadoDocumentoIngreso2. Both key cells must be non-blank;
    ''' otherwise all five cells are set to 0.
    ''' </summary>
    Private Function AgrupadoDetalleIngreso2(ByVal Conjunto As Conjunto_Class _
                           , ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean

        Dim Item As DataGridItem
        Dim CuentaConjuntosAgrupadoDetalle As Double
        Dim CuentaConjuntosAgrupadoDetalle_ContenidoEnContenedor As Double
        Dim CuentaConjuntosAgrupadoDetalle_Total As Double
        Dim CuentaContenedoresAgrupadoDetalle As Double
        Dim CuentaContenedoresAgrupadoDetalle_Total As Double
        Dim Ok As Boolean = True

        Item = e.Item
        If Item.Cells(0).Text <> "&nbsp;" And Item.Cells(2).Text <> "&nbsp;" Then
            Conjunto.IDDocumentoIngreso = Item.Cells(0).Text
            ' CInt raises on non-numeric text and rounds a fractional value to the nearest even
            ' integer, so "2.5" becomes 2 and "3.5" becomes 4.
            Conjunto.IDDetalleIngreso = CInt(Item.Cells(2).Text)

            ' Both keys are set before the first call, because every count below filters by the
            ' document and the detail line together.
            CuentaConjuntosAgrupadoDetalle = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, Conjunto_Class.TipoCuenta.CuentaPallet)

            If Not Conjunto.Err Then
                Item.Cells(9).Text = CuentaConjuntosAgrupadoDetalle

                CuentaConjuntosAgrupadoDetalle_ContenidoEnContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDetalle, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    Item.Cells(10).Text = CuentaConjuntosAgrupadoDetalle_ContenidoEnContenedor

                    CuentaConjuntosAgrupadoDetalle_Total = CuentaConjuntosAgrupadoDetalle + CuentaConjuntosAgrupadoDetalle_ContenidoEnContenedor

                    Item.Cells(11).Text = CuentaConjuntosAgrupadoDetalle_Total

                    ' If this call fails, cells 9 to 11 already hold this row's new values while
                    ' cells 12 and 13 keep what they had.
                    CuentaContenedoresAgrupadoDetalle = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDetalle, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        Item.Cells(12).Text = CuentaContenedoresAgrupadoDetalle

                        CuentaContenedoresAgrupadoDetalle_Total = CuentaConjuntosAgrupadoDetalle + CuentaContenedoresAgrupadoDetalle
                        Item.Cells(13).Text = CuentaContenedoresAgrupadoDetalle_Total

                        ' Ok becomes False only here, after all three counts have been written.
                        Ok = False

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
            Item.Cells(9).Text = 0
            Item.Cells(10).Text = 0
            Item.Cells(11).Text = 0
            Item.Cells(12).Text = 0
            Item.Cells(13).Text = 0
        End If

        Return Ok
    End Function

    ''' <summary>
    ''' Counts by the origin in cell 3 and overwrites cells 9 to 13, following the same three-call
    ''' chain, cell roles and return rule as AgrupadoDocumentoIngreso2.
    ''' </summary>
    Private Function AgrupadoOrigen2(ByVal Conjunto As Conjunto_Class _
                           , ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean

        Dim Item As DataGridItem
        Dim Ok As Boolean = True
        Dim CuentaConjuntosAgrupadoOrigen As Double
        Dim CuentaConjuntosAgrupadoOrigen_ContenidoEnContenedor As Double
        Dim CuentaConjuntosAgrupadoOrigen_Total As Double
        Dim CuentaContenedoresAgrupadoOrigen As Double
        Dim CuentaContenedoresAgrupadoOrigen_Total As Double

        Item = e.Item
        If Item.Cells(3).Text <> "&nbsp;" Then
            ' Only the origin is set here; any other property already on the Conjunto_Class object
            ' stays as the caller left it.
            Conjunto.IDOrigen = Item.Cells(3).Text

            CuentaConjuntosAgrupadoOrigen = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                Item.Cells(9).Text = CuentaConjuntosAgrupadoOrigen

                CuentaConjuntosAgrupadoOrigen_ContenidoEnContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigen, Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    Item.Cells(10).Text = CuentaConjuntosAgrupadoOrigen_ContenidoEnContenedor

                    ' The total is built from the two fetched counts, so with 4 pallets and 0 in
                    ' containers, cell 11 reads 4.
                    CuentaConjuntosAgrupadoOrigen_Total = CuentaConjuntosAgrupadoOrigen + CuentaConjuntosAgrupadoOrigen_ContenidoEnContenedor
                    Item.Cells(11).Text = CuentaConjuntosAgrupadoOrigen_Total

                    CuentaContenedoresAgrupadoOrigen = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigen, Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        Item.Cells(12).Text = CuentaContenedoresAgrupadoOrigen

                        CuentaContenedoresAgrupadoOrigen_Total = CuentaConjuntosAgrupadoOrigen + CuentaContenedoresAgrupadoOrigen
                        Item.Cells(13).Text = CuentaContenedoresAgrupadoOrigen_Total

                        Ok = False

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
            ' A blank origin cell gives zeros in all five count cells, the same as a row whose
            ' counts all come back 0.
            Item.Cells(9).Text = 0
            Item.Cells(10).Text = 0
            Item.Cells(11).Text = 0
            Item.Cells(12).Text = 0
            Item.Cells(13).Text = 0
        End If

        Return Ok
    End Function

End Class
