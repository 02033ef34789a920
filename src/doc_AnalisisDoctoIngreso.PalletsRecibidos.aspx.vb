Imports System.Web.UI.WebControls

Partial Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills the count cells of one destination row. Cell 9 gets pallets, cell 10 pallets in
    ''' containers, cell 11 their sum, cell 12 the container count, and cell 13 cells 9 + 12.
    ''' Returns True while the row is not fully calculated.
    ''' </summary>
    Private Function AgrupadoDestino2(ByVal Conjunto As Conjunto_Class, ByVal e As DataGridItemEventArgs) As Boolean
        Dim dSinEntrada, dTotalEnEntrada, dTotalPallet As Double
        Dim dSinContenedor, dTotalContenedor As Double
        Dim bSinCalcular As Boolean = True

        'Si trae algo en el destino
        If e.Item.Cells(5).Text <> "&nbsp;" Then
            Conjunto.IDDestino = e.Item.Cells(5).Text
            'Obtiene el total de Pallet
            dSinEntrada = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino _
                            , Conjunto_Class.TipoCuenta.CuentaPallet)
            ' Each count runs only if the previous one succeeded. After a failure the earlier
            ' cells keep their values, the later ones stay unset, and the function returns True.
            If Not Conjunto.Err Then
                ' CStr and the later CDbl both use the current culture, so the number written here
                ' reads back the same within one request.
                e.Item.Cells(9).Text = CStr(dSinEntrada)
                ''Obtiene la cantidad en entrada de este conjunto
                dTotalEnEntrada = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestino _
                                    , Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(dTotalEnEntrada)
                    ' Example: 4 pallets plus 2 in containers gives 6 in cell 11.
                    dTotalPallet = dSinEntrada + dTotalEnEntrada
                    e.Item.Cells(11).Text = CStr(dTotalPallet)

                    ''Obtiene la cantidad sin entrada de este conjunto
                    dSinContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestino _
                                    , Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(dSinContenedor)

                        ''Obtiene el total en entrada de este conjunto
                        dTotalContenedor = dSinEntrada + dSinContenedor
                        e.Item.Cells(13).Text = CStr(dTotalContenedor)

                        ' The only place the result becomes False, reached only when all three
                        ' counts succeed.
                        bSinCalcular = False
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
            'Si el campo del destino esta en blanco se dejan los campos en cero
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        ' The blank-key branch shows zeros but still returns True, so the row is left out of the
        ' grand totals.
        Return bSinCalcular

    End Function

    ''' <summary>
    ''' Same cell layout and return rule as AgrupadoDestino2, keyed on the product in cell 7.
    ''' </summary>
    Private Function AgrupadoProducto2(ByVal Conjunto As Conjunto_Class, ByVal e As DataGridItemEventArgs) As Boolean
        Dim dSinEntrada, dTotalEnEntrada As Double
        Dim dSinContenedor, dTotalPallet, dTotalContenedor As Double
        Dim bSinCalcular As Boolean = True

        If e.Item.Cells(7).Text <> "&nbsp;" Then
            ' CLng throws on non-numeric text, so txtIDCompania must hold a number whenever it is
            ' not empty. Like CuentaConjuntos2, this line skips that assignment when the box is
            ' empty.
            If txtIDCompania.Text <> Nothing Then Conjunto.IDCompania = CLng(txtIDCompania.Text)
            Conjunto.IDProducto = e.Item.Cells(7).Text
            'Obtiene el total de Pallet
            dSinEntrada = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto _
                            , Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = CStr(dSinEntrada)
                ''Obtiene la cantidad en entrada de este conjunto
                dTotalEnEntrada = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoProducto _
                                    , Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(dTotalEnEntrada)
                    dTotalPallet = dSinEntrada + dTotalEnEntrada
                    e.Item.Cells(11).Text = CStr(dTotalPallet)

                    ''Obtiene la cantidad sin entrada de este conjunto
                    dSinContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoProducto _
                                    , Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(dSinContenedor)

                        ''Obtiene el total en entrada de este conjunto
                        dTotalContenedor = dSinEntrada + dSinContenedor
                        e.Item.Cells(13).Text = CStr(dTotalContenedor)

                        bSinCalcular = False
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
            'Si el campo del producto esta en blanco se dejan los campos en cero
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        Return bSinCalcular

    End Function

    ''' <summary>
    ''' Same cell layout and return rule, keyed on origin in cell 3 and product in cell 7.
    ''' </summary>
    Private Function AgrupadoOrigenProducto2(ByVal Conjunto As Conjunto_Class, ByVal e As DataGridItemEventArgs) As Boolean
        Dim dSinEntrada, dTotalEnEntrada, dTotalPallet As Double
        Dim dSinContenedor, dTotalContenedor As Double
        Dim bSinCalcular As Boolean = True

        ''Revisa que tenga origen y producto
        If e.Item.Cells(3).Text <> "&nbsp;" And e.Item.Cells(7).Text <> "&nbsp;" Then
            Conjunto.IDOrigen = e.Item.Cells(3).Text
            If txtIDCompania.Text <> Nothing Then Conjunto.IDCompania = CLng(txtIDCompania.Text)
            Conjunto.IDProducto = e.Item.Cells(7).Text
            'Obtiene el total de Pallet
            dSinEntrada = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto _
                            , Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = CStr(dSinEntrada)
                ''Obtiene la cantidad en entrada de este conjunto
                dTotalEnEntrada = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoOrigenProducto _
                                    , Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(dTotalEnEntrada)
                    dTotalPallet = dSinEntrada + dTotalEnEntrada
                    e.Item.Cells(11).Text = CStr(dTotalPallet)

                    ''Obtiene la cantidad sin entrada de este conjunto
                    dSinContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoOrigenProducto _
                                    , Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(dSinContenedor)

                        ''Obtiene el total en entrada de este conjunto
                        dTotalContenedor = dSinEntrada + dSinContenedor
                        e.Item.Cells(13).Text = CStr(dTotalContenedor)

                        bSinCalcular = False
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
            'Si no hay origen o producto se dejan los campos en cero
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        Return bSinCalcular

    End Function

    ''' <summary>
    ''' Same cell layout and return rule, keyed on destination in cell 5 and product in cell 7.
    ''' </summary>
    Private Function AgrupadoDestinoProducto2(ByVal Conjunto As Conjunto_Class, ByVal e As DataGridItemEventArgs) As Boolean
        Dim dSinEntrada, dTotalEnEntrada, dTotalPallet As Double
        Dim dSinContenedor, dTotalContenedor As Double
        Dim bSinCalcular As Boolean = True

        ''Revisa que tenga destino y producto
        If e.Item.Cells(5).Text <> "&nbsp;" And e.Item.Cells(7).Text <> "&nbsp;" Then
            Conjunto.IDDestino = e.Item.Cells(5).Text
            If txtIDCompania.Text <> Nothing Then Conjunto.IDCompania = CLng(txtIDCompania.Text)
            Conjunto.IDProducto = e.Item.Cells(7).Text
            'Obtiene el total de Pallet
            dSinEntrada = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto _
                            , Conjunto_Class.TipoCuenta.CuentaPallet)
            If Not Conjunto.Err Then
                e.Item.Cells(9).Text = CStr(dSinEntrada)
                ''Obtiene la cantidad en entrada de este conjunto
                dTotalEnEntrada = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaConjuntosAgrupadoDestinoProducto _
                                    , Conjunto_Class.TipoCuenta.CuentaPalletEnContenedor)
                If Not Conjunto.Err Then
                    e.Item.Cells(10).Text = CStr(dTotalEnEntrada)
                    dTotalPallet = dSinEntrada + dTotalEnEntrada
                    e.Item.Cells(11).Text = CStr(dTotalPallet)

                    ''Obtiene la cantidad sin entrada de este conjunto
                    dSinContenedor = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaContenedoresAgrupadoDestinoProducto _
                                    , Conjunto_Class.TipoCuenta.CuentaPallet)
                    If Not Conjunto.Err Then
                        e.Item.Cells(12).Text = CStr(dSinContenedor)

                        ''Obtiene el total en entrada de este conjunto
                        dTotalContenedor = dSinEntrada + dSinContenedor
                        e.Item.Cells(13).Text = CStr(dTotalContenedor)

                        bSinCalcular = False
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
            'Si no hay destino o producto se dejan los campos en cero
            e.Item.Cells(9).Text = CStr(0)
            e.Item.Cells(10).Text = CStr(0)
            e.Item.Cells(11).Text = CStr(0)
            e.Item.Cells(12).Text = CStr(0)
            e.Item.Cells(13).Text = CStr(0)
        End If
        Return bSinCalcular

    End Function

    ''' <summary>
    ''' Builds a fresh Conjunto for each row so one row's keys are never carried into the next. If
    ''' rblOpcion2 matches no Case, bSinCalcular keeps its default of False, and the caller then
    ''' treats the row as calculated.
    ''' </summary>
    Private Function CuentaConjuntos2(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim bSinCalcular As Boolean

        ' Comparing a String with Nothing treats Nothing as "", so each filter is set only when
        ' its box is not empty.
        If txtIDBodega.Text <> Nothing Then Conjunto.IDBodega = CLng(txtIDBodega.Text)
        If txtIDCompania.Text <> Nothing Then Conjunto.IDCompania = CLng(txtIDCompania.Text)
        ' CDate parses using the current culture and throws on text it cannot read as a date.
        If txtFechaInicial.Text <> Nothing Then Conjunto.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        ' Moves the bound to midnight after the entered day. An entered date of the 15th is sent
        ' as the 16th at 00:00, so every time on the 15th falls before it.
        If txtFechaFinal.Text <> Nothing Then Conjunto.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))
        Conjunto.TipoConsulta = Conjunto_Class.ConsultaCantidad.CantidadRecibida

        ''Depende de la opcion que se elija en el datagrid1 siempre se calculara la cantidad, origen
        ''contenedor o producto respectivamente
        Select Case rblOpcion2.SelectedValue
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto
                bSinCalcular = AgrupadoDocumentoIngreso2(Conjunto, e)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle
                bSinCalcular = AgrupadoDetalleIngreso2(Conjunto, e)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen ''Seleccione el tipo de origen
                bSinCalcular = AgrupadoOrigen2(Conjunto, e)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino ''Seleccione el tipo de destino
                bSinCalcular = AgrupadoDestino2(Conjunto, e)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto ''Seleccione el tipo de producto
                bSinCalcular = AgrupadoProducto2(Conjunto, e)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto  ''Seleccione el tipo de producto
                bSinCalcular = AgrupadoOrigenProducto2(Conjunto, e)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto  ''Seleccione el tipo de producto
                bSinCalcular = AgrupadoDestinoProducto2(Conjunto, e)

        End Select

        Conjunto = Nothing
        Return bSinCalcular

    End Function

    Private Sub CeldaGrid2(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' Totals grow only when both calls return False. For the grouping functions here, False
        ' means all three counts for the row succeeded. Rows left at zero because a key is blank,
        ' and rows where a count failed, add nothing.
        If Not CuentaConjuntos2(e) Then
            If Not CuentaConjuntos2H(e) Then
                ' DataGrid writes "&nbsp;" for an empty cell, and CDbl cannot parse it. Such cells
                ' are skipped.
                If e.Item.Cells(9).Text <> "&nbsp;" Then
                    ' The running total is kept as text and parsed back with CDbl, so the total
                    ' text boxes must hold a number before the first row. Both sides are rounded
                    ' before adding: with nDECIMALES = 2, "3.456" + "1.004" becomes 3.46 + 1.00 =
                    ' 4.46.
                    Me.txtTotalPalletSinContenedor.Text = CStr(Math.Round(CDbl(Me.txtTotalPalletSinContenedor.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES))
                End If
                If e.Item.Cells(10).Text <> "&nbsp;" Then
                    Me.txtTotalPalletEnContenedor.Text = CStr(Math.Round(CDbl(Me.txtTotalPalletEnContenedor.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES))
                End If
                If e.Item.Cells(11).Text <> "&nbsp;" Then
                    Me.txtTotalPallet.Text = CStr(Math.Round(CDbl(Me.txtTotalPallet.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES))
                End If
                If e.Item.Cells(12).Text <> "&nbsp;" Then
                    Me.txtTotalContenedor.Text = CStr(Math.Round(CDbl(Me.txtTotalContenedor.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES))
                End If
                If e.Item.Cells(13).Text <> "&nbsp;" Then
                    Me.txtTotalPalletContenedor.Text = CStr(Math.Round(CDbl(Me.txtTotalPalletContenedor.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES))
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Shows only the key and description columns 0 to 8 that match the chosen grouping. The count
    ''' columns 9 to 13 are not touched. The indexes must stay aligned with the cells read by the
    ''' grouping functions: 3 for origin, 5 for destination, 7 for product.
    ''' </summary>
    Private Sub VistaGrid2()
        Select Case rblOpcion2.SelectedValue
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto ''Seleccione Si se agrupa documento
                Me.DGDatos2.Columns(0).Visible = True   ''IDDocumentoIngreso
                Me.DGDatos2.Columns(1).Visible = True   ''IDBodega
                Me.DGDatos2.Columns(2).Visible = False  ''Linea
                Me.DGDatos2.Columns(3).Visible = True   ''IDOrigen
                Me.DGDatos2.Columns(4).Visible = True   ''Descripcion
                Me.DGDatos2.Columns(5).Visible = True   ''IDDestino
                Me.DGDatos2.Columns(6).Visible = True   ''CuentaDestino
                Me.DGDatos2.Columns(7).Visible = False  ''IDProducto
                Me.DGDatos2.Columns(8).Visible = False  ''Producto

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle ''Seleccione Si se agrupa detalle
                Me.DGDatos2.Columns(0).Visible = True   ''IDDocumentoIngreso
                Me.DGDatos2.Columns(1).Visible = True   ''IDBodega
                Me.DGDatos2.Columns(2).Visible = True  ''Linea
                Me.DGDatos2.Columns(3).Visible = True   ''IDOrigen
                Me.DGDatos2.Columns(4).Visible = True   ''Descripcion
                Me.DGDatos2.Columns(5).Visible = True   ''IDDestino
                Me.DGDatos2.Columns(6).Visible = True   ''CuentaDestino
                Me.DGDatos2.Columns(7).Visible = True   ''IDProducto
                Me.DGDatos2.Columns(8).Visible = True   ''Producto

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen ''Seleccione el tipo de origen
                Me.DGDatos2.Columns(0).Visible = False  ''IDDocumentoIngreso
                Me.DGDatos2.Columns(1).Visible = False  ''IDBodega
                Me.DGDatos2.Columns(2).Visible = False  ''Linea
                Me.DGDatos2.Columns(3).Visible = True   ''IDOrigen
                Me.DGDatos2.Columns(4).Visible = True   ''Descripcion
                Me.DGDatos2.Columns(5).Visible = False  ''IDDestino
                Me.DGDatos2.Columns(6).Visible = False  ''CuentaDestino
                Me.DGDatos2.Columns(7).Visible = False  ''IDProducto
                Me.DGDatos2.Columns(8).Visible = False  ''Producto

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino ''Seleccione el tipo de destino
                Me.DGDatos2.Columns(0).Visible = False  ''IDDocumentoIngreso
                Me.DGDatos2.Columns(1).Visible = False  ''IDBodega
                Me.DGDatos2.Columns(2).Visible = False  ''Linea
                Me.DGDatos2.Columns(3).Visible = False   ''IDOrigen
                Me.DGDatos2.Columns(4).Visible = False   ''Descripcion
                Me.DGDatos2.Columns(5).Visible = True   ''IDDestino
                Me.DGDatos2.Columns(6).Visible = True   ''CuentaDestino
                Me.DGDatos2.Columns(7).Visible = False  ''IDProducto
                Me.DGDatos2.Columns(8).Visible = False  ''Producto

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto ''Seleccione el tipo de producto
                Me.DGDatos2.Columns(0).Visible = False  ''IDDocumentoIngreso
                Me.DGDatos2.Columns(1).Visible = False  ''IDBodega
                Me.DGDatos2.Columns(2).Visible = False  ''Linea
                Me.DGDatos2.Columns(3).Visible = False   ''IDOrigen
                Me.DGDatos2.Columns(4).Visible = False   ''Descripcion
                Me.DGDatos2.Columns(5).Visible = False   ''IDDestino
                Me.DGDatos2.Columns(6).Visible = False   ''CuentaDestino
                Me.DGDatos2.Columns(7).Visible = True  ''IDProducto
                Me.DGDatos2.Columns(8).Visible = True   ''Producto

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto ''Seleccione el tipo de producto
                Me.DGDatos2.Columns(0).Visible = False  ''IDDocumentoIngreso
                Me.DGDatos2.Columns(1).Visible = False  ''IDBodega
                Me.DGDatos2.Columns(2).Visible = False  ''Linea
                Me.DGDatos2.Columns(3).Visible = True   ''IDOrigen
                Me.DGDatos2.Columns(4).Visible = True   ''Descripcion
                Me.DGDatos2.Columns(5).Visible = False   ''IDDestino
                Me.DGDatos2.Columns(6).Visible = False   ''CuentaDestino
                Me.DGDatos2.Columns(7).Visible = True  ''IDProducto
                Me.DGDatos2.Columns(8).Visible = True   ''Producto

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto ''Seleccione el tipo de producto
                Me.DGDatos2.Columns(0).Visible = False  ''IDDocumentoIngreso
                Me.DGDatos2.Columns(1).Visible = False  ''IDBodega
                Me.DGDatos2.Columns(2).Visible = False  ''Linea
                Me.DGDatos2.Columns(3).Visible = False   ''IDOrigen
                Me.DGDatos2.Columns(4).Visible = False   ''Descripcion
                Me.DGDatos2.Columns(5).Visible = True   ''IDDestino
                Me.DGDatos2.Columns(6).Visible = True   ''CuentaDestino
                Me.DGDatos2.Columns(7).Visible = True  ''IDProducto
                Me.DGDatos2.Columns(8).Visible = True   ''Producto
        End Select

    End Sub

    ''' <summary>
    ''' Loads the second grid for the option chosen in rblOpcion2. The sort key listed last must be
    ''' the one the option groups by.
    ''' </summary>
    Private Sub refreshGrid2(ByVal DocumentoIngreso As DocumentoIngreso_Class)

        DocumentoIngreso.TipoConsulta = DocumentoIngreso_Class.ConsultaCantidad.CantidadRecibida

        ''Depende de la opcion que se elija en el datagrid1 siempre se vera la cantidad, origen
        ''contenedor o producto respectivamente
        Select Case rblOpcion2.SelectedValue
            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto ''Seleccione Si se agrupa documento
                ''Si se elige agrupado docto, el ultimo campo a ordenar debe ser el IDDocumentoIngreso
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
                Me.DGDatos2.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle ''Seleccione Si se agrupa Detalle
                ' Detail rows are sorted by document and then line, so lines of one document stay
                ' together.
                DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso, DetI.IDDetalleIngreso, DI.IDOrigen, DI.IDDestino, DetI.IDProducto"
                Me.DGDatos2.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen ''Seleccione el tipo de Origen
                ''El ultimo campo que agrupa en esta consulta debe ser IDOrigen
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
                Me.DGDatos2.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino ''Seleccione el tipo de destino
                ''El ultimo campo que agrupa en esta consulta debe ser IDDestino
                DocumentoIngreso.CampoOrdena = "DI.IDDestino"
                Me.DGDatos2.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto ''Seleccione el tipo de producto
                ''El ultimo campo que agrupa en esta consulta debe ser IDProducto
                DocumentoIngreso.CampoOrdena = "DetI.IDProducto"
                Me.DGDatos2.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto ''Seleccione el tipo de producto
                ''El ultimo campo que agrupa en esta consulta debe ser IDProducto
                DocumentoIngreso.CampoOrdena = "DI.IDOrigen, DetI.IDProducto"
                Me.DGDatos2.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto)

            Case DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto ''Seleccione el tipo de producto
                ''El ultimo campo que agrupa en esta consulta debe ser IDProducto
                DocumentoIngreso.CampoOrdena = "DI.IDDestino, DetI.IDProducto"
                Me.DGDatos2.DataSource = DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto)

        End Select
        ' Err is checked once, after whichever Selecciona call ran. rblOpcion2 is re-enabled only
        ' on success.
        If Not DocumentoIngreso.Err Then
            Me.rblOpcion2.Enabled = True
            Me.DGDatos2.DataBind()
            ' Column visibility changes only when rows came back. An empty result keeps the
            ' previous layout.
            If DGDatos2.Items.Count > 0 Then
                VistaGrid2()
            Else
                ''Se limpia la seleccion en caso de que no hayan datos cuando se presiona el boton OK
                Me.DGDatos2.DataSource = Nothing
                Me.DGDatos2.DataBind()
            End If
        Else
            Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the grid together with its option label, list and filter button, so the
    ''' filter is never offered without the grid.
    ''' </summary>
    Private Sub GridVisible2()

        If Me.chkVisible2.Checked Then
            Me.DGDatos2.Visible = True
            Me.lblOpcion2.Visible = True
            Me.rblOpcion2.Visible = True
            Me.cmdAplicaFiltro2.Visible = True
        Else
            Me.DGDatos2.Visible = False
            Me.lblOpcion2.Visible = False
            Me.rblOpcion2.Visible = False
            Me.cmdAplicaFiltro2.Visible = False
        End If

    End Sub

End Class
