Partial Class doc_AnalisisDoctoIngreso
    Inherits System.Web.UI.Page

#Region "Grid Ordenado"
    '#######################################################################################
    '??????????????????          RServices 7: Grid Ordenado             ??????????????????
    '#######################################################################################
    Private Sub refreshGrid7()
        ' One query object per refresh. Empty filter boxes leave its properties unset.
        Dim Grid As New Conjunto_Class

        'DAtos para la Consulta
        If txtIDBodega.Text <> Nothing Then Grid.IDBodega = CLng(txtIDBodega.Text)
        ' A VB string compared with Nothing equals the empty string, so an empty box leaves the
        ' filter at its default. CLng throws on non-numeric text.
        If txtIDCompania.Text <> Nothing Then Grid.IDCompania = CLng(txtIDCompania.Text)
        If txtIDProducto.Text <> Nothing Then Grid.IDProducto = txtIDProducto.Text.Trim
        If txtIDOrigen.Text <> Nothing Then Grid.IDOrigen = txtIDOrigen.Text.Trim
        If txtIDDestino.Text <> Nothing Then Grid.IDDestino = txtIDDestino.Text.Trim
        If txtFechaInicial.Text <> Nothing Then Grid.FechaInicial = txtFechaInicial.Text.Trim
        ' The end date is moved forward one day. Compared against date-time values, the bound then
        ' reaches past every time on the chosen last day instead of stopping at its midnight.
        ' CDate throws on text that is not a date, while the start date passes through as trimmed
        ' text.
        If txtFechaFinal.Text <> Nothing Then Grid.FechaFinal = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))
        ' These five filters are passed as typed, without the Trim applied to product, origin and
        ' destination.
        If txtIDTipoProducto.Text <> Nothing Then Grid.IDTipoProducto = txtIDTipoProducto.Text
        If txtIDDivisionProducto.Text <> Nothing Then Grid.IDDivisionProducto = txtIDDivisionProducto.Text
        If txtIDGrupoProducto.Text <> Nothing Then Grid.IDGrupoProducto = txtIDGrupoProducto.Text
        If txtIDFamiliaProducto.Text <> Nothing Then Grid.IDFamiliaProducto = txtIDFamiliaProducto.Text
        If txtIDLineaVenta.Text <> Nothing Then Grid.IDLineaVenta = txtIDLineaVenta.Text
        Grid.TipoOrdena = "Asc"
        Grid.TipoConsulta = 1

        'Muestra Grid segun la Opcion
        Select Case rblOpcion7.SelectedValue
            Case 1 'Agrupado por Documento
                ' Each sort string is paired with the query option in the same case. The DI and
                ' DetI prefixes have to exist in that query, so changing one side of a pair means
                ' checking the other.
                Grid.CampoOrdena = "DI.IDDocumentoIngreso"
                ' The data source is assigned before Grid.Err is checked. It is bound only when no
                ' error occurred.
                DGDatos7.DataSource = Grid.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDocto)
            Case 2 'Agrupado por Detalle
                Grid.CampoOrdena = "DI.IDDocumentoIngreso, DetI.IDDetalleIngreso, DI.IDOrigen, DI.IDDestino, DetI.IDProducto"
                DGDatos7.DataSource = Grid.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFDetalleAgrupadoDetalle)
            Case 3 'Agrupado por Origen
                Grid.CampoOrdena = "DI.IDOrigen"
                DGDatos7.DataSource = Grid.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigen)
            Case 4 'Agrupado por Destino
                Grid.CampoOrdena = "DI.IDDestino"
                DGDatos7.DataSource = Grid.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestino)
            Case 5 'Agrupado por Producto
                Grid.CampoOrdena = "DetI.IDProducto"
                DGDatos7.DataSource = Grid.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoProducto)
            Case 6 'Agrupado por Origen y Producto
                Grid.CampoOrdena = "DI.IDOrigen, DetI.IDProducto"
                DGDatos7.DataSource = Grid.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoOrigenProducto)
            Case 7 'Agrupado por Destino y Producto
                Grid.CampoOrdena = "DI.IDDestino, DetI.IDProducto"
                DGDatos7.DataSource = Grid.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTotalDoctosSFAgrupadoDestinoProducto)
        End Select

        'Verifica Error de la Consulta
        If Not (Grid.Err) Then

            'Habilita Boton
            rblOpcion7.Enabled = True
            ' This is set through Disabled rather than Enabled, unlike rblOpcion7 above.
            cmdConfiguracion7.Disabled = False

            'Enlaza Grid
            DGDatos7.DataBind()

            'Muestra vista de reporte
            If DGDatos7.Items.Count > 0 Then

                'Oculta Control
                VistaReporte7()
                'Muestra Control
                VistaGrid7()
            Else
                'Limpia grid
                DGDatos7.DataSource = Nothing
                ' Binding to Nothing renders the grid with no rows. The view switch above runs
                ' only when rows exist.
                DGDatos7.DataBind()
            End If
        Else
            ' On error the grid is not bound, so it keeps whatever was rendered before.
            Common_Class.DisplayError(Me, Grid.ErrorStr, False)
        End If

        'Destruye Conjunto
        Grid = Nothing
    End Sub

    '==============================================================================================
    '======================  Procedimiento para agregar Grid a la Tabla Principal =================
    '==============================================================================================
    Private Sub GridVisible7()
        ' All five controls follow the one checkbox together.
        If chkVisible7.Checked Then
            DGDatos7.Visible = True
            lblOpcion7.Visible = True
            rblOpcion7.Visible = True
            cmdAplicaFiltro7.Visible = True
            cmdConfiguracion7.Visible = True
        Else
            DGDatos7.Visible = False
            lblOpcion7.Visible = False
            rblOpcion7.Visible = False
            cmdAplicaFiltro7.Visible = False
            cmdConfiguracion7.Visible = False
        End If
    End Sub
#End Region

#Region "Celdas"
    '#######################################################################################
    '??????????????          RServices 6: Carga Celda del Grid Ordenado         ??????????
    '#######################################################################################
    '==============================================================================================
    '======================================  Agrupado Documento  ==================================
    '==============================================================================================
    Private Function AgrupadoDocumentoIngreso6(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        ' Fills cells 10 to 12 (delivered quantity, weight, volume) for a row grouped by document,
        ' keyed on the ID in cell 0. A DataGrid renders an empty bound value as "&nbsp;", so that
        ' text, not an empty string, marks a missing key.
        Dim rCantidad As Double
        ' True means failure. It becomes False only when the count runs without error. An empty
        ' key also leaves it True, so CeldaGrid6 adds nothing to the totals for that row and
        ' leaves cell 13 as bound, even though zeros are written to cells 10 to 12.
        Dim Errr As Boolean = True

        'Valida que ID del Origen no esta Vacio
        If e.Item.Cells(0).Text <> "&nbsp;" Then

            'Recupera Datos
            HistTransConjunto.IDDocumentoIngreso = e.Item.Cells(0).Text

            'Obtiene Cuenta
            rCantidad = HistTransConjunto.CuentaPorCondicionPesoVolumen(HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoDocto)

            'Verifica que no exista error en el proceso y asigna valor
            If Not (HistTransConjunto.Err) Then

                'Asigna Valor
                e.Item.Cells(10).Text = rCantidad

                'Peso y el Volumen
                e.Item.Cells(11).Text = HistTransConjunto.Peso
                ' Weight and volume are read after the count call, from the same object that ran
                ' it.
                e.Item.Cells(12).Text = HistTransConjunto.Volumen

                'Actualiza error
                Errr = False
            Else
                ' On error, cells 10 to 12 keep their bound text and the message is shown once for
                ' each row that fails.
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Si esta vacio                    
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0 'Peso
            e.Item.Cells(12).Text = 0 'Volumen
        End If

        'Regresa valor
        Return Errr
    End Function

    '==============================================================================================
    '======================================   Agrupado Detalle   ==================================
    '==============================================================================================
    Private Function AgrupadoDetalleIngreso6(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim rCantidad As Double
        Dim Errr As Boolean = True '' Verdadero

        'Valida que ID del Origen no esta Vacio
        If e.Item.Cells(0).Text <> "&nbsp;" And e.Item.Cells(2).Text <> "&nbsp;" Then

            'Recupera Datos
            HistTransConjunto.IDDocumentoIngreso = e.Item.Cells(0).Text
            ' The detail ID comes from cell 2. Both it and the document ID must be present.
            HistTransConjunto.IDDetalleIngreso = e.Item.Cells(2).Text

            'Obtiene Cuenta
            rCantidad = HistTransConjunto.CuentaPorCondicionPesoVolumen(HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoDetalle)

            'Verifica que no exista error en el proceso y asigna valor
            If Not (HistTransConjunto.Err) Then

                'Asigna Valor
                e.Item.Cells(10).Text = rCantidad

                'Peso y el Volumen
                e.Item.Cells(11).Text = HistTransConjunto.Peso
                e.Item.Cells(12).Text = HistTransConjunto.Volumen

                'Actualiza error
                Errr = False
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Si esta vacio                    
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0 'Peso
            e.Item.Cells(12).Text = 0 'Volumen
        End If

        'Regresa valor
        Return Errr
    End Function

    '==============================================================================================
    '=======================================  Agrupado  Origen  ===================================
    '==============================================================================================
    Private Function AgrupadoOrigen6(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim rCantidad As Double
        Dim Errr As Boolean = True

        'Valida que ID del Origen no esta Vacio
        If e.Item.Cells(3).Text <> "&nbsp;" Then

            'Recupera Datos
            HistTransConjunto.IDOrigen = e.Item.Cells(3).Text

            'Obtiene Cuenta
            rCantidad = HistTransConjunto.CuentaPorCondicionPesoVolumen(HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoOrigen)

            'Verifica que no exista error en el proceso y asigna valor
            If Not (HistTransConjunto.Err) Then

                'Asigna Valor
                e.Item.Cells(10).Text = rCantidad 'Cantidad

                'Peso y el Volumen
                e.Item.Cells(11).Text = HistTransConjunto.Peso
                e.Item.Cells(12).Text = HistTransConjunto.Volumen

                'Actualiza error
                Errr = False
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Si esta vacio                    
            e.Item.Cells(10).Text = 0 'Cantidad
            e.Item.Cells(11).Text = 0 'Peso
            e.Item.Cells(12).Text = 0 'Volumen
        End If

        'Regresa valor
        Return Errr
    End Function

    '==============================================================================================
    '=======================================  Agrupado  Destino  ==================================
    '==============================================================================================
    Private Function AgrupadoDestino6(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim rCantidad As Double
        Dim Errr As Boolean = True

        'Valida que ID del Origen no esta Vacio
        If e.Item.Cells(5).Text <> "&nbsp;" Then

            'Recupera Datos
            HistTransConjunto.IDDestino = e.Item.Cells(5).Text

            'Obtiene Cuenta
            rCantidad = HistTransConjunto.CuentaPorCondicionPesoVolumen(HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoDestino)

            'Verifica que no exista error en el proceso y asigna valor
            If Not (HistTransConjunto.Err) Then

                'Asigna Valor
                e.Item.Cells(10).Text = rCantidad 'Cantidad

                'Peso y el Volumen
                e.Item.Cells(11).Text = HistTransConjunto.Peso
                e.Item.Cells(12).Text = HistTransConjunto.Volumen

                'Actualiza error
                Errr = False
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Si esta vacio                    
            e.Item.Cells(10).Text = 0 'Cantidad
            e.Item.Cells(11).Text = 0 'Peso
            e.Item.Cells(12).Text = 0 'Volumen
        End If

        'Regresa valor
        Return Errr
    End Function

    '==============================================================================================
    '=======================================  Agrupado  Producto  =================================
    '==============================================================================================
    Private Function AgrupadoProducto6(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        ' Keyed on the product in cell 7. The company filter is already set by CuentaConjuntos6.
        Dim rCantidad As Double
        Dim Errr As Boolean = True '' Verdadero

        'Valida que ID del Origen no esta Vacio
        If e.Item.Cells(7).Text <> "&nbsp;" Then

            'Recupera Datos
            ' Cell 7 holds the product key for the three groupings that involve product.
            HistTransConjunto.IDProducto = e.Item.Cells(7).Text

            'Obtiene Cuenta
            rCantidad = HistTransConjunto.CuentaPorCondicionPesoVolumen(HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoProducto)

            'Verifica que no exista error en el proceso y asigna valor
            If Not (HistTransConjunto.Err) Then

                'Asigna Valor
                e.Item.Cells(10).Text = rCantidad

                'Peso y el Volumen
                e.Item.Cells(11).Text = HistTransConjunto.Peso
                e.Item.Cells(12).Text = HistTransConjunto.Volumen

                'Actualiza error
                Errr = False
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Si esta vacio                    
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0 'Peso
            e.Item.Cells(12).Text = 0 'Volumen
        End If

        'Regresa valor
        Return Errr
    End Function

    '==============================================================================================
    '====================================  Agrupado Origen Producto  ==============================
    '==============================================================================================
    Private Function AgrupadoOrigenProducto6(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim rCantidad As Double
        Dim Errr As Boolean = True '' Verdadero

        'Valida que ID del Origen no esta Vacio
        If e.Item.Cells(3).Text <> "&nbsp;" And e.Item.Cells(7).Text <> "&nbsp;" Then

            'Recupera Datos
            HistTransConjunto.IDOrigen = e.Item.Cells(3).Text
            ' Origin comes from cell 3 and product from cell 7. Both must be present.
            HistTransConjunto.IDProducto = e.Item.Cells(7).Text

            'Obtiene Cuenta
            rCantidad = HistTransConjunto.CuentaPorCondicionPesoVolumen(HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoOrigenProducto)

            'Verifica que no exista error en el proceso y asigna valor
            If Not (HistTransConjunto.Err) Then

                'Asigna Valor
                e.Item.Cells(10).Text = rCantidad

                'Peso y el Volumen
                e.Item.Cells(11).Text = HistTransConjunto.Peso
                e.Item.Cells(12).Text = HistTransConjunto.Volumen

                'Actualiza error
                Errr = False
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Si esta vacio                    
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0 'Peso
            e.Item.Cells(12).Text = 0 'Volumen
        End If

        'Regresa valor
        Return Errr
    End Function

    '==============================================================================================
    '====================================  Agrupado Destino Producto  =============================
    '==============================================================================================
    Private Function AgrupadoDestinoProducto6(ByVal HistTransConjunto As HistTransConjunto_Class, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        Dim rCantidad As Double
        Dim Errr As Boolean = True

        'Valida que ID del Origen no esta Vacio
        If e.Item.Cells(5).Text <> "&nbsp;" And e.Item.Cells(7).Text <> "&nbsp;" Then

            'Recupera Datos
            HistTransConjunto.IDDestino = e.Item.Cells(5).Text
            ' Destination comes from cell 5 and product from cell 7. Both must be present.
            HistTransConjunto.IDProducto = e.Item.Cells(7).Text

            'Obtiene Cuenta
            rCantidad = HistTransConjunto.CuentaPorCondicionPesoVolumen(HistTransConjunto_Class.OpcionCuenta.CuentaCantidadAgrupadoDestinoProducto)

            'Verifica que no exista error en el proceso y asigna valor
            If Not (HistTransConjunto.Err) Then

                'Asigna Valor
                e.Item.Cells(10).Text = rCantidad

                'Peso y el Volumen
                e.Item.Cells(11).Text = HistTransConjunto.Peso
                e.Item.Cells(12).Text = HistTransConjunto.Volumen

                'Actualiza error
                Errr = False
            Else
                Common_Class.DisplayError(Me, HistTransConjunto.ErrorStr, False)
            End If
        Else
            'Si esta vacio                    
            e.Item.Cells(10).Text = 0
            e.Item.Cells(11).Text = 0 'Peso
            e.Item.Cells(12).Text = 0 'Volumen
        End If

        'Regresa valor
        Return Errr
    End Function

    '==============================================================================================
    '=======================================  Cuenta Conjunto ====================================
    '==============================================================================================
    Private Function CuentaConjuntos6(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean
        ' A new instance is created for each row, so key values set for one row never carry over
        ' into the count for the next.
        Dim HistTransConjunto As New HistTransConjunto_Class
        ' Starts as False. If rblOpcion6 holds a value outside 1 to 7, no case runs and the row
        ' counts as a success, so CeldaGrid6 adds up whatever cells 9 to 12 already hold.
        Dim Errr As Boolean

        'Obtiene Parametros de BUsqueda
        If txtIDBodega.Text <> Nothing Then HistTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        If txtIDCompania.Text <> Nothing Then HistTransConjunto.IDCompania = CLng(txtIDCompania.Text)
        If txtFechaInicial.Text <> Nothing Then HistTransConjunto.FechaInicial = txtFechaInicial.Text.Trim
        If txtFechaFinal.Text <> Nothing Then HistTransConjunto.FechaFinal = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))
        ' Uses the same TipoConsulta as the grid query.
        HistTransConjunto.TipoConsulta = 1

        'Se elige el tipo de agrupado para la cuenta
        Select Case rblOpcion6.SelectedValue
            ' The grouping here follows rblOpcion6. The key cells that each Agrupado function
            ' reads must match the columns of the query chosen by the same option.
            Case 1 'Agrupado por Documento
                Errr = AgrupadoDocumentoIngreso6(HistTransConjunto, e)
            Case 2 'Agrupado por Detalle
                Errr = AgrupadoDetalleIngreso6(HistTransConjunto, e)
            Case 3 'Agrupado por Origen
                Errr = AgrupadoOrigen6(HistTransConjunto, e)
            Case 4 'Agrupado por Destino
                Errr = AgrupadoDestino6(HistTransConjunto, e)
            Case 5 'Agrupado por Producto
                Errr = AgrupadoProducto6(HistTransConjunto, e)
            Case 6 'Agrupado por Origen y Producto
                Errr = AgrupadoOrigenProducto6(HistTransConjunto, e)
            Case 7 'Agrupado por Destino y Producto
                Errr = AgrupadoDestinoProducto6(HistTransConjunto, e)
        End Select

        'Destruye objeto
        HistTransConjunto = Nothing

        'Regresa Valores:
        Return Errr
    End Function

    '=========================================================================================
    '     Proceso: Llena Celdas numericas en el Grid
    '=========================================================================================
    Private Function CeldaGrid6(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) As Boolean

        'Obtiene Totales
        If Not (CuentaConjuntos6(e)) Then

            'Totales de cantidades
            If e.Item.Cells(9).Text <> "&nbsp;" Then txtTotalCantidadAduanaDI.Text = Math.Round(CDbl(txtTotalCantidadAduanaDI.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
            ' Running totals live in the textbox text. Each row is rounded to nDECIMALES before it
            ' is added. With nDECIMALES = 2, a total of 10.5 plus a row of 3.456 gives 10.5 + 3.46
            ' = 13.96. The total boxes must already hold numeric text, because CDbl throws on an
            ' empty string.
            If e.Item.Cells(10).Text <> "&nbsp;" Then txtTotalCantidadSurtidaDI.Text = Math.Round(CDbl(txtTotalCantidadSurtidaDI.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)

            'Totales el Peso y del volumen
            If e.Item.Cells(11).Text <> "&nbsp;" Then txtTotalPesoI.Text = Math.Round(CDbl(txtTotalPesoI.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
            If e.Item.Cells(12).Text <> "&nbsp;" Then txtTotalVolumenI.Text = Math.Round(CDbl(txtTotalVolumenI.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)

            'Calcula Importe
            If e.Item.Cells(9).Text <> "&nbsp;" AndAlso CDbl(e.Item.Cells(9).Text) <> 0 Then
                ' A missing delivered or declared quantity, or a declared quantity of zero, shows
                ' 0 rather than a percentage.
                If e.Item.Cells(10).Text <> "&nbsp;" Then
                    ' Delivered as a percentage of declared, to two places. For example, 150
                    ' delivered of 200 declared gives 75.
                    e.Item.Cells(13).Text = Math.Round(CDbl(e.Item.Cells(10).Text) / CDbl(e.Item.Cells(9).Text) * 100, 2)
                Else
                    e.Item.Cells(13).Text = 0
                End If
            Else
                e.Item.Cells(13).Text = 0
            End If

        End If
    End Function

    '=============================================================================
    '             Visualiza Grid 
    '=============================================================================
    Private Sub VistaGrid6()

        ' Only the key columns 0 to 8 are switched here. Columns 0 and 1 are the document, 2 the
        ' detail, 3 and 4 origin, 5 and 6 destination, 7 and 8 product. Columns 9 onward are never
        ' touched and keep their markup setting. The cases match the option values used in
        ' CuentaConjuntos6.
        Select Case rblOpcion6.SelectedValue
            ' The document grouping also shows origin and destination, but hides the detail and
            ' product.
            Case 1 'Agrupado por Documento
                DGDatos6.Columns(0).Visible = True
                DGDatos6.Columns(1).Visible = True
                DGDatos6.Columns(2).Visible = False
                DGDatos6.Columns(3).Visible = True
                DGDatos6.Columns(4).Visible = True
                DGDatos6.Columns(5).Visible = True
                DGDatos6.Columns(6).Visible = True
                DGDatos6.Columns(7).Visible = False
                DGDatos6.Columns(8).Visible = False
            ' Detail is the only grouping that shows column 2 and the only one that shows every
            ' key column.
            Case 2 'Agrupado por Detalle
                DGDatos6.Columns(0).Visible = True
                DGDatos6.Columns(1).Visible = True
                DGDatos6.Columns(2).Visible = True
                DGDatos6.Columns(3).Visible = True
                DGDatos6.Columns(4).Visible = True
                DGDatos6.Columns(5).Visible = True
                DGDatos6.Columns(6).Visible = True
                DGDatos6.Columns(7).Visible = True
                DGDatos6.Columns(8).Visible = True
            Case 3 'Agrupado por Origen
                DGDatos6.Columns(0).Visible = False
                DGDatos6.Columns(1).Visible = False
                DGDatos6.Columns(2).Visible = False
                DGDatos6.Columns(3).Visible = True
                DGDatos6.Columns(4).Visible = True
                DGDatos6.Columns(5).Visible = False
                DGDatos6.Columns(6).Visible = False
                DGDatos6.Columns(7).Visible = False
                DGDatos6.Columns(8).Visible = False
            Case 4 'Agrupado por Destino
                DGDatos6.Columns(0).Visible = False
                DGDatos6.Columns(1).Visible = False
                DGDatos6.Columns(2).Visible = False
                DGDatos6.Columns(3).Visible = False
                DGDatos6.Columns(4).Visible = False
                DGDatos6.Columns(5).Visible = True
                DGDatos6.Columns(6).Visible = True
                DGDatos6.Columns(7).Visible = False
                DGDatos6.Columns(8).Visible = False
            Case 5 'Agrupado por Producto
                DGDatos6.Columns(0).Visible = False
                DGDatos6.Columns(1).Visible = False
                DGDatos6.Columns(2).Visible = False
                DGDatos6.Columns(3).Visible = False
                DGDatos6.Columns(4).Visible = False
                DGDatos6.Columns(5).Visible = False
                DGDatos6.Columns(6).Visible = False
                DGDatos6.Columns(7).Visible = True
                DGDatos6.Columns(8).Visible = True
            Case 6 'Agrupado por Origen y Producto
                DGDatos6.Columns(0).Visible = False
                DGDatos6.Columns(1).Visible = False
                DGDatos6.Columns(2).Visible = False
                DGDatos6.Columns(3).Visible = True
                DGDatos6.Columns(4).Visible = True
                DGDatos6.Columns(5).Visible = False
                DGDatos6.Columns(6).Visible = False
                DGDatos6.Columns(7).Visible = True
                DGDatos6.Columns(8).Visible = True
            Case 7 'Agrupado por Destino y Producto
                DGDatos6.Columns(0).Visible = False
                DGDatos6.Columns(1).Visible = False
                DGDatos6.Columns(2).Visible = False
                DGDatos6.Columns(3).Visible = False
                DGDatos6.Columns(4).Visible = False
                DGDatos6.Columns(5).Visible = True
                DGDatos6.Columns(6).Visible = True
                DGDatos6.Columns(7).Visible = True
                DGDatos6.Columns(8).Visible = True
        End Select
    End Sub
#End Region

End Class
