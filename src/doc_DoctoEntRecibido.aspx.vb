' Builds a filtered, grouped report of received entry documents. The filter button and both radio
' lists call AplicaFiltro, which refreshes the description boxes; VerificaFecha then checks the
' dates and calls refreshGrid, which queries DocumentoIngreso_Class and binds DGDatos. Binding
' raises DGDatos_ItemDataBound, and seven total text boxes act as shared accumulators through it:
' the header zeroes them, CeldaGrid adds each row to them, and the footer shows them. After
' binding, VistaReporte applies the user's saved column visibility and VistaGrid then sets the
' columns for the selected grouping. Page_Load checks permissions on every request.
Imports System.Drawing.Color
Imports System.Drawing.Font
Imports System.Drawing.FontStyle

Partial Public Class doc_DoctoEntRecibido
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    Private Enum ConsultaCantidad
        Todos = 0
        CantidadRecibida = 1
    End Enum

    ''' <summary>
    ''' The values 1 to 7 match the rblOpcion cases handled by VistaGrid, refreshGrid and the grid
    ''' footer, one per grouping of the result.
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

    '''<summary>
    '''Determina si el usuario tiene permiso para visualizar la columna
    ''' </summary>
    ''' <param name="Posicion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function VistaColumnaReporte(ByVal Posicion As Integer) As Boolean
        ' The three properties set below form the lookup for the count that uses CuentaPorLlave:
        ' user name, report name (the page path that Page_Load stores in txtNombreReporte) and
        ' column position.
        Dim objVistaReporte As New VistaReporte_Class

        objVistaReporte.IDUsuario = User.Identity.Name.Trim
        objVistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        objVistaReporte.Posicion = Posicion


        ' A count above zero means a saved setting exists for this position. Zero means none, and
        ' the column then defaults to visible.
        Dim retVal As Long = CLng(objVistaReporte.CuentaPorCondicion(VistaReporte_Class.OpcionCuenta.CuentaPorLlave))

        If Not objVistaReporte.Err Then
            If retVal > 0 Then
                ' SeleccionaProceso loads the stored record into the object, so its Visible
                ' property can be read below.
                objVistaReporte.SeleccionaProceso()
                If Not objVistaReporte.Err Then
                    ' Only the exact text "NO" hides the column. Any other stored value shows it.
                    If objVistaReporte.Visible = "NO" Then
                        VistaColumnaReporte = False
                    Else
                        VistaColumnaReporte = True
                    End If
                Else
                    ' On an error the message is shown and no value is assigned, so the function
                    ' returns False, the Boolean default, and the caller hides the column.
                    Common_Class.DisplayError(Me, objVistaReporte.ErrorStr, False)
                End If
            Else
                VistaColumnaReporte = True
            End If
        Else
            ' The count failed, so the message is shown and the function returns False, hiding the
            ' column.
            Common_Class.DisplayError(Me, objVistaReporte.ErrorStr, False)
        End If
        objVistaReporte = Nothing
    End Function

    ''' <summary>
    ''' Despliega los items configurados para el usuario
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VistaGrid()
        ' SelectedValue is a string matched against integer cases, and a value outside 1 to 7
        ' leaves every column unchanged. refreshGrid calls this after VistaReporte, so these
        ' assignments override the user's saved visibility for columns 0 to 10. Saved settings
        ' therefore last only for columns 11 and up, plus column 10 under grouping 5.
        Select Case rblOpcion.SelectedValue
            Case 1
                ' Grouping by document shows the document-level columns and hides Folio and the
                ' product columns 7 to 10.
                DGDatos.Columns(0).Visible = True 'Items
                DGDatos.Columns(1).Visible = True 'Docto
                DGDatos.Columns(2).Visible = False 'Folio
                DGDatos.Columns(3).Visible = True 'TipoDocto
                DGDatos.Columns(4).Visible = True 'Referencia
                DGDatos.Columns(5).Visible = True 'Origen
                DGDatos.Columns(6).Visible = True 'Destino
                DGDatos.Columns(7).Visible = False 'SKU
                DGDatos.Columns(8).Visible = False 'Descripcion
                DGDatos.Columns(9).Visible = False 'Descripcion2
                DGDatos.Columns(10).Visible = False 'Cantidad
            Case 2
                ' Showing all items reveals every column from 0 to 9; only column 10 is hidden.
                DGDatos.Columns(0).Visible = True 'Items
                DGDatos.Columns(1).Visible = True 'Docto
                DGDatos.Columns(2).Visible = True 'Folio
                DGDatos.Columns(3).Visible = True 'TipoDocto
                DGDatos.Columns(4).Visible = True 'Referencia
                DGDatos.Columns(5).Visible = True 'Origen
                DGDatos.Columns(6).Visible = True 'Destino
                DGDatos.Columns(7).Visible = True 'SKU
                DGDatos.Columns(8).Visible = True 'Descripcion
                DGDatos.Columns(9).Visible = True 'Descripcion2
                DGDatos.Columns(10).Visible = False 'Cantidad
            Case 3
                ' Only columns 3 and 4 stay visible among 0 to 10. The footer for this grouping
                ' writes its record count and "Total: " label into those two cells.
                DGDatos.Columns(0).Visible = False 'Items
                DGDatos.Columns(1).Visible = False 'Docto
                DGDatos.Columns(2).Visible = False 'Folio
                DGDatos.Columns(3).Visible = True 'TipoDocto
                DGDatos.Columns(4).Visible = True 'Referencia
                DGDatos.Columns(5).Visible = False 'Origen
                DGDatos.Columns(6).Visible = False 'Destino
                DGDatos.Columns(7).Visible = False 'SKU
                DGDatos.Columns(8).Visible = False 'Descripcion
                DGDatos.Columns(9).Visible = False 'Descripcion2
                DGDatos.Columns(10).Visible = False 'Cantidad
            Case 4
                ' Only columns 5 and 6 remain, matching the footer cells used for the destination
                ' grouping.
                DGDatos.Columns(0).Visible = False 'Items
                DGDatos.Columns(1).Visible = False 'Docto
                DGDatos.Columns(2).Visible = False 'Folio
                DGDatos.Columns(3).Visible = False 'TipoDocto
                DGDatos.Columns(4).Visible = False 'Referencia
                DGDatos.Columns(5).Visible = True 'Origen
                DGDatos.Columns(6).Visible = True 'Destino
                DGDatos.Columns(7).Visible = False 'SKU
                DGDatos.Columns(8).Visible = False 'Descripcion
                DGDatos.Columns(9).Visible = False 'Descripcion2
                DGDatos.Columns(10).Visible = False 'Cantidad
            Case 5
                ' Product grouping keeps columns 8 and 9, which the footer uses for its count and
                ' label.
                DGDatos.Columns(0).Visible = False 'Items
                DGDatos.Columns(1).Visible = False 'Docto
                DGDatos.Columns(2).Visible = False 'Folio
                DGDatos.Columns(3).Visible = False 'TipoDocto
                DGDatos.Columns(4).Visible = False 'Referencia
                DGDatos.Columns(5).Visible = False 'Origen
                DGDatos.Columns(6).Visible = False 'Destino
                DGDatos.Columns(7).Visible = False 'SKU
                DGDatos.Columns(8).Visible = True 'Descripcion
                DGDatos.Columns(9).Visible = True 'Descripcion2
                ' This is the only case that consults the user's saved setting for column 10,
                ' through VistaColumnaReporte. Every other case hides that column outright.
                DGDatos.Columns(10).Visible = VistaColumnaReporte(10) 'Cantidad
            Case 6
                ' Origin-plus-product grouping shows columns 3, 4, 8 and 9. The footer labels go
                ' into cells 3 and 4.
                DGDatos.Columns(0).Visible = False 'Items
                DGDatos.Columns(1).Visible = False 'Docto
                DGDatos.Columns(2).Visible = False 'Folio
                DGDatos.Columns(3).Visible = True 'TipoDocto
                DGDatos.Columns(4).Visible = True 'Referencia
                DGDatos.Columns(5).Visible = False 'Origen
                DGDatos.Columns(6).Visible = False 'Destino
                DGDatos.Columns(7).Visible = False 'SKU
                DGDatos.Columns(8).Visible = True 'Descripcion
                DGDatos.Columns(9).Visible = True 'Descripcion2
                DGDatos.Columns(10).Visible = False 'Cantidad
            Case 7
                ' Destination-plus-product grouping shows columns 5, 6, 8 and 9. The footer labels
                ' go into cells 5 and 6.
                DGDatos.Columns(0).Visible = False 'Items
                DGDatos.Columns(1).Visible = False 'Docto
                DGDatos.Columns(2).Visible = False 'Folio
                DGDatos.Columns(3).Visible = False 'TipoDocto
                DGDatos.Columns(4).Visible = False 'Referencia
                DGDatos.Columns(5).Visible = True 'Origen
                DGDatos.Columns(6).Visible = True 'Destino
                DGDatos.Columns(7).Visible = False 'SKU
                DGDatos.Columns(8).Visible = True 'Descripcion
                DGDatos.Columns(9).Visible = True 'Descripcion2
                DGDatos.Columns(10).Visible = False 'Cantidad
        End Select
    End Sub

    ''' <summary>
    ''' Despliega las columnas del reporte configuradas para el usuario.
    ''' </summary>
    ''' <remarks>
    ''' Crea el archivo que contiene la configuracion del reporte
    ''' </remarks>
    Private Sub VistaReporte()
        ' Reads every saved column setting for this user and page path. If settings exist, it sets
        ' column visibility from them. If none exist, it leaves visibility alone and lists all
        ' columns in two text boxes instead.
        Dim objVistaReporte As New VistaReporte_Class
        Dim dsReporte As DataSet
        Dim dtReporte As DataTable
        Dim i As Integer = 0

        objVistaReporte.IDUsuario = User.Identity.Name.Trim
        objVistaReporte.NombreReporte = txtNombreReporte.Text.Trim

        dsReporte = objVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not objVistaReporte.Err Then
            dtReporte = dsReporte.Tables(0)
            If dtReporte.Rows.Count > 0 Then
                ' The loop reads rows through the counter i rather than dr. Both refer to the same
                ' row because i starts at 0 and rises by one per iteration.
                For Each dr As DataRow In dtReporte.Rows
                    objVistaReporte.Posicion = CInt(dtReporte.Rows(i).Item("Posicion"))
                    objVistaReporte.Visible = CStr(dtReporte.Rows(i).Item("Visible"))
                    ' Only the exact text "SI" shows the column, and any other value hides it.
                    ' This is the reverse of VistaColumnaReporte, where only "NO" hides.
                    If objVistaReporte.Visible = "SI" Then
                        ' Posicion is used directly as a column index. A stored position above
                        ' DGDatos.Columns.Count - 1 raises an out-of-range exception.
                        DGDatos.Columns(objVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(objVistaReporte.Posicion).Visible = False
                    End If
                    i += 1
                Next
            Else
                ' Both boxes are cleared first so the lists start empty. Then each column's index
                ' and trimmed header text are appended through ConcatenaCadena with "," as
                ' separator, giving two parallel lists in column order.
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                For i = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(i), ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim, ",")
                Next
            End If
        Else
            ' If the settings query fails, the error is shown and column visibility is left
            ' unchanged.
            Common_Class.DisplayError(Me, objVistaReporte.ErrorStr, False)
        End If
        objVistaReporte = Nothing
    End Sub

    Private Sub refreshGrid()
        ' Copies the page filters into the query object. Only non-empty boxes set a property, so
        ' unset filters keep whatever values DocumentoIngreso_Class starts with.
        Dim objDocumntoIngreso As New DocumentoIngreso_Class


        ' The warehouse id is always set. AplicaFiltro reaches this only when txtIDBodega is not
        ' empty, but CLng still raises an exception on non-numeric text.
        objDocumntoIngreso.IDBodega = CLng(txtIDBodega.Text)
        ' The company comes from the session key "Cia", the same key VerificaFecha and
        ' AplicaFiltro use for product lookups.
        objDocumntoIngreso.IDCompania = CLng(Session.Item("Cia"))
        If txtIDProducto.Text <> Nothing Then
            objDocumntoIngreso.IDProducto = txtIDProducto.Text.Trim
        End If
        If txtIDOrigen.Text <> Nothing Then
            objDocumntoIngreso.IDOrigen = txtIDOrigen.Text.Trim
        End If
        If txtIDDestino.Text <> Nothing Then
            objDocumntoIngreso.IDDestino = txtIDDestino.Text.Trim
        End If
        If txtFechaInicial.Text <> Nothing Then
            objDocumntoIngreso.FechaInicial = CDate(txtFechaInicial.Text.Trim)
        End If
        If txtFechaFinal.Text <> Nothing Then
            ' The upper bound is one day after the entered final date. CDate yields midnight, so a
            ' final day of the 10th is sent as midnight of the 11th, which lies after every time
            ' on the 10th.
            objDocumntoIngreso.FechaFinal = DateAdd(DateInterval.Day, 1, CDate(txtFechaFinal.Text.Trim))
        End If
        If txtIDTipoProducto.Text <> Nothing Then
            ' These category ids are converted with CInt, so each box must hold an integer when it
            ' is not empty.
            objDocumntoIngreso.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        End If
        If txtIDDivisionProducto.Text <> Nothing Then
            objDocumntoIngreso.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        End If
        If txtIDGrupoProducto.Text <> Nothing Then
            objDocumntoIngreso.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        End If
        If txtIDFamiliaProducto.Text <> Nothing Then
            objDocumntoIngreso.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        End If
        If txtIDLineaVenta.Text <> Nothing Then
            objDocumntoIngreso.IDLineaVenta = CInt(txtIDLineaVenta.Text)
        End If

        ' Sorting is always ascending. CampoOrdena, chosen per grouping below, names the sort
        ' columns.
        objDocumntoIngreso.TipoOrdena = "Asc"

        ' An rblOpcion1 value other than 0 or 1 leaves TipoConsulta unset.
        Select Case rblOpcion1.SelectedValue
            Case 0
                objDocumntoIngreso.TipoConsulta = ConsultaCantidad.Todos
            Case 1
                objDocumntoIngreso.TipoConsulta = ConsultaCantidad.CantidadRecibida
        End Select

        ' Each grouping pairs a sort field list with its matching query option. A value outside 1
        ' to 7 assigns no data source at all.
        Select Case rblOpcion.SelectedValue
            Case 1
                objDocumntoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
                DGDatos.DataSource = objDocumntoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDocto)
            Case 2
                ' The detail grouping sorts by document, original invoice, detail line, origin,
                ' destination and product, so lines of one document stay together.
                objDocumntoIngreso.CampoOrdena = "DI.IDDocumentoIngreso, DetI.FacturaOriginal, DetI.IDDetalleIngreso, DI.IDOrigen, DI.IDDestino, DetI.IDProducto"
                DGDatos.DataSource = objDocumntoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosDetalleAgrupadoDetalle)
            Case 3
                objDocumntoIngreso.CampoOrdena = "DI.IDOrigen"
                DGDatos.DataSource = objDocumntoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigen)
            Case 4
                objDocumntoIngreso.CampoOrdena = "DI.IDDestino"
                DGDatos.DataSource = objDocumntoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestino)
            Case 5
                objDocumntoIngreso.CampoOrdena = "DetI.IDProducto"
                DGDatos.DataSource = objDocumntoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoProducto)
            Case 6
                objDocumntoIngreso.CampoOrdena = "DI.IDOrigen, DetI.IDProducto"
                DGDatos.DataSource = objDocumntoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoOrigenProducto)
            Case 7
                objDocumntoIngreso.CampoOrdena = "DI.IDDestino, DetI.IDProducto"
                DGDatos.DataSource = objDocumntoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaTotalDoctosAgrupadoDestinoProducto)
        End Select

        ' Err reflects the Selecciona call above. Only on success are both option lists and the
        ' configuration button enabled and the grid bound.
        If Not objDocumntoIngreso.Err Then
            rblOpcion.Enabled = True
            rblOpcion1.Enabled = True
            cmdConfiguracion.Disabled = False
            ' DataBind raises DGDatos_ItemDataBound for the header, each row and the footer. The
            ' totals are therefore recomputed before the visibility code below runs.
            DGDatos.DataBind()
            ' With no rows, VistaReporte and VistaGrid are skipped, so column visibility stays as
            ' it was.
            If DGDatos.Items.Count > 0 Then
                'Verifica si el reporte fue configurado por el usuario 
                VistaReporte()
                'Despliega los items asignados al usuario
                VistaGrid()
            End If
        Else
            ' On a query error only the message is shown; the grid is not rebound and the
            ' timestamp below is still updated.
            Common_Class.DisplayError(Me, objDocumntoIngreso.ErrorStr, False)
        End If

        'Despliega la hora en que se refresco la informacion en pantalla
        lblTimeStamp.Text = Now.ToString

        objDocumntoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Adds this row's cells 10 to 16 into the seven total boxes. Both the running total and the
    ''' cell value are rounded to nDECIMALES before summing, and a cell showing "&amp;nbsp;" (the
    ''' grid's text for an empty value) is skipped. For example, if nDECIMALES is 2, a running total
    ''' of 1.5 and a cell of 2.346 give 3.85.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        'Acumula totales
        If e.Item.Cells(10).Text <> "&nbsp;" Then 'Campo de Cantidad Disponible
            ' CDbl on the box text depends on the header case having set it to "0" earlier in the
            ' same binding pass.
            txtTotalCantidadDisponible.Text = CStr(Math.Round(CDbl(txtTotalCantidadDisponible.Text), nDECIMALES) + _
                                                Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES))
        End If
        If e.Item.Cells(11).Text <> "&nbsp;" Then 'Campo de Cantidad Importada
            txtTotalCantidadImportada.Text = CStr(Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + _
                                                  Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES))
        End If
        If e.Item.Cells(12).Text <> "&nbsp;" Then 'Campo de Cantidad Pedida
            txtTotalCantidadPedida.Text = CStr(Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + _
                                               Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES))
        End If
        If e.Item.Cells(13).Text <> "&nbsp;" Then 'Campo de Cantidad Recibida
            txtTotalCantidadRecibida.Text = CStr(Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + _
                                                 Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES))
        End If
        If e.Item.Cells(14).Text <> "&nbsp;" Then 'Campo de Cantidad Aduana
            txtTotalCantidadAduana.Text = CStr(Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + _
                                               Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES))
        End If
        If e.Item.Cells(15).Text <> "&nbsp;" Then 'Campo de Peso
            txtTotalPeso.Text = CStr(Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + _
                                           Math.Round(CDbl(e.Item.Cells(15).Text), nDECIMALES))
        End If
        ' Weight and volume accumulate exactly like the quantities, into txtTotalPeso and
        ' txtTotalVolumen.
        If e.Item.Cells(16).Text <> "&nbsp;" Then 'Campo de volumen
            txtTotalVolumen.Text = CStr(Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + _
                                         Math.Round(CDbl(e.Item.Cells(16).Text), nDECIMALES))
        End If

    End Sub


    ''' <summary>
    ''' Verifica que las fechas sean correctas
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VerificaFecha()

        Dim sFechaFinal As Date
        Dim bFechaInicial As Boolean = True
        Dim bFechaFinal As Boolean = True


        ' The product name is refreshed here as well, so it is current even when date validation
        ' stops the query.
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(Session.Item("Cia")), txtIDProducto.Text.Trim)
        End If

        ' An empty date stays valid, so only dates that were entered are format-checked.
        If txtFechaInicial.Text <> Nothing Then
            bFechaInicial = ValidaFecha(txtFechaInicial.Text.Trim)
        End If

        If txtFechaFinal.Text <> Nothing Then
            bFechaFinal = ValidaFecha(txtFechaFinal.Text.Trim)
        End If

        ' Checks run in a fixed order: initial format, then final format, then the pair, and each
        ' call shows at most one message. A query runs only when both dates are empty, or both are
        ' present with the initial date not after the final date.
        If bFechaInicial = True Then
            If bFechaFinal = True Then
                If txtFechaInicial.Text <> Nothing And txtFechaFinal.Text <> Nothing Then
                    Dim sFechaInicial As Date = ConvierteFecha(txtFechaInicial.Text.Trim)
                    sFechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)
                    ' Equal dates pass, so a single-day range is allowed. refreshGrid then moves
                    ' the end bound one day later.
                    If sFechaInicial <= sFechaFinal Then
                        refreshGrid()
                    Else
                        Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                    End If
                ElseIf txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
                    refreshGrid()
                ElseIf txtFechaInicial.Text <> Nothing And txtFechaFinal.Text = Nothing Then
                    Common_Class.DisplayError(Me, "Falta la fecha final", False)
                Else
                    Common_Class.DisplayError(Me, "Falta la fecha inicial", False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
        End If
    End Sub

    ''' <summary>
    ''' Aplica el filtro y actualiza lo descripciones de las llaves
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AplicaFiltro()
        ' A warehouse id is required; without it the grid is emptied and no query runs. With it,
        ' each id box updates its matching name box (or clears it when empty), and then
        ' VerificaFecha validates the dates and queries.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

            If txtIDOrigen.Text <> Nothing Then
                txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
            Else
                txtNombreOrigen.Text = Nothing
            End If

            If txtIDDestino.Text <> Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If

            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(CLng(Session.Item("Cia")), Trim(txtIDProducto.Text))
            Else
                txtNombreProducto.Text = Nothing
            End If

            If txtIDTipoProducto.Text <> Nothing Then
                txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(txtIDTipoProducto.Text))
            Else
                txtNombreTipo.Text = Nothing
            End If

            If txtIDDivisionProducto.Text <> Nothing Then
                ' Division, group, family and sales line all use one lookup,
                ' EntidadABC_Class.readIndex, distinguished by its Entidad argument.
                txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(txtIDDivisionProducto.Text), EntidadABC_Class.Entidad.DivisionProducto)
            Else
                txtNombreDivision.Text = Nothing
            End If

            If txtIDGrupoProducto.Text <> Nothing Then
                txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(txtIDGrupoProducto.Text), EntidadABC_Class.Entidad.GrupoProducto)
            Else
                txtNombreGrupo.Text = Nothing
            End If

            If txtIDFamiliaProducto.Text <> Nothing Then
                txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(txtIDFamiliaProducto.Text), EntidadABC_Class.Entidad.FamiliaProducto)
            Else
                txtNombreFamilia.Text = Nothing
            End If

            If txtIDLineaVenta.Text <> Nothing Then
                txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)
            Else
                txtNombreLineaVenta.Text = Nothing
            End If

            ' Descriptions are refreshed before validation, so they update even when a date
            ' message stops the query.
            VerificaFecha()
        Else
            ' Binding to Nothing removes the rows left from a previous query.
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
        End If


    End Sub

    ''' <summary>
    ''' Page_Load calls this at the start of every request, so it runs before any control event
    ''' handler can query.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If

        ' Access requires the user name, together with the session "Rol" value, to pass the menu
        ' check for this documents option. Response.Redirect ends the response, so on failure the
        ' rest of Page_Load and any event handlers do not run.
        If Not objSeguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), Seguridad_Class.Entidad.Menu, Seguridad_Class.Modulo.Documentos, Seguridad_Class.Opcion.EntradasRecibidas) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeguridad = Nothing
    End Sub

    '1.0.2
    ''' <summary>
    '''     Evento Load de la Forma doc_DoctoEntRecibido
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        ' Setup happens only on the first request. Later postbacks depend on the controls keeping
        ' these values.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString
            ' The request path becomes the report name. VistaReporte and VistaColumnaReporte use
            ' it as part of the key for the user's column settings.
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString

            ' The company id and description are copied from the session keys "Cia" and "CiaDesc"
            ' for display.
            txtIDCompania.Text = CStr(Session.Item("Cia"))
            txtNombreCompania.Text = CStr(Session.Item("CiaDesc"))
        End If

    End Sub

    ''' <summary>
    ''' The filter button and both radio lists all route to AplicaFiltro. Changing the grouping or
    ''' quantity option therefore reruns the full lookup, validation and query.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Aplica el filtro
        AplicaFiltro()
    End Sub


    ''' <summary>
    ''' Calcula los totales de cada uno de los campos seleccionados
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' One binding pass fires the header first, then each Item and AlternatingItem, then the
        ' footer. The totals are reset, accumulated and written in that order, and every rebind
        ' restarts them from zero.
        Select Case e.Item.ItemType
            Case ListItemType.Header
                ' Assigning the integer 0 stores the text "0", which CeldaGrid and the footer
                ' later parse with CDbl.
                txtTotalCantidadDisponible.Text = 0
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0
            ' Both Item and AlternatingItem rows accumulate. Other item types, such as selected,
            ' edit, separator or pager, are not added to the totals.
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                ' The footer puts the record count in the first column VistaGrid shows for the
                ' grouping and the "Total: " label in the next one. For example, grouping 3 uses
                ' cells 3 and 4. The label is written only when any of cells 10 to 16 is visible.
                Select Case rblOpcion.SelectedValue
                    Case 1 ' Agrupa por documento
                        e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(10).Visible Or _
                           e.Item.Cells(11).Visible Or _
                           e.Item.Cells(12).Visible Or _
                           e.Item.Cells(13).Visible Or _
                           e.Item.Cells(14).Visible Or _
                           e.Item.Cells(15).Visible Or _
                           e.Item.Cells(16).Visible Then
                            e.Item.Cells(1).Text = "Total: "
                        End If
                    Case 2 'Mostrar todos los items
                        e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(10).Visible Or _
                           e.Item.Cells(11).Visible Or _
                           e.Item.Cells(12).Visible Or _
                           e.Item.Cells(13).Visible Or _
                           e.Item.Cells(14).Visible Or _
                           e.Item.Cells(15).Visible Or _
                           e.Item.Cells(16).Visible Then
                            e.Item.Cells(1).Text = "Total: "
                        End If
                    Case 3 ' Agrupa por origen
                        e.Item.Cells(3).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(10).Visible Or _
                           e.Item.Cells(11).Visible Or _
                           e.Item.Cells(12).Visible Or _
                           e.Item.Cells(13).Visible Or _
                           e.Item.Cells(14).Visible Or _
                           e.Item.Cells(15).Visible Or _
                           e.Item.Cells(16).Visible Then
                            e.Item.Cells(4).Text = "Total: "
                        End If
                    Case 4 ' Agrupa por destino
                        e.Item.Cells(5).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(10).Visible Or _
                           e.Item.Cells(11).Visible Or _
                           e.Item.Cells(12).Visible Or _
                           e.Item.Cells(13).Visible Or _
                           e.Item.Cells(14).Visible Or _
                           e.Item.Cells(15).Visible Or _
                           e.Item.Cells(16).Visible Then
                            e.Item.Cells(6).Text = "Total: "
                        End If
                    Case 5 ' Agrupa por producto
                        e.Item.Cells(8).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(10).Visible Or _
                           e.Item.Cells(11).Visible Or _
                           e.Item.Cells(12).Visible Or _
                           e.Item.Cells(13).Visible Or _
                           e.Item.Cells(14).Visible Or _
                           e.Item.Cells(15).Visible Or _
                           e.Item.Cells(16).Visible Then
                            e.Item.Cells(9).Text = "Total: "
                        End If

                    Case 6 ' Agrupa por origen y producto
                        e.Item.Cells(3).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(10).Visible Or _
                           e.Item.Cells(11).Visible Or _
                           e.Item.Cells(12).Visible Or _
                           e.Item.Cells(13).Visible Or _
                           e.Item.Cells(14).Visible Or _
                           e.Item.Cells(15).Visible Or _
                           e.Item.Cells(16).Visible Then
                            e.Item.Cells(4).Text = "Total: "
                        End If
                    Case 7 ' Agrupa por destino y producto
                        e.Item.Cells(5).Text = "Registros: " & DGDatos.Items.Count.ToString
                        If e.Item.Cells(10).Visible Or _
                           e.Item.Cells(11).Visible Or _
                           e.Item.Cells(12).Visible Or _
                           e.Item.Cells(13).Visible Or _
                           e.Item.Cells(14).Visible Or _
                           e.Item.Cells(15).Visible Or _
                           e.Item.Cells(16).Visible Then
                            e.Item.Cells(6).Text = "Total: "
                        End If
                End Select

                'Campos a totalizar
                e.Item.Cells(10).Text = CStr(Math.Round(CDbl(txtTotalCantidadDisponible.Text), nDECIMALES)) 'Cantidad Disponible
                ' Like cell 10 just before it, each total cell from 11 to 16 is overwritten with
                ' its box rounded to nDECIMALES for every grouping, whether or not its column is
                ' visible.
                e.Item.Cells(11).Text = CStr(Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES)) 'Cantidad Importada
                e.Item.Cells(12).Text = CStr(Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES)) 'Cantidad Pedida
                e.Item.Cells(13).Text = CStr(Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES)) 'Cantidad Recibida
                e.Item.Cells(14).Text = CStr(Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES)) 'Cantidad Aduana
                e.Item.Cells(15).Text = CStr(Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES)) 'Peso
                e.Item.Cells(16).Text = CStr(Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES)) 'volumen
        End Select
    End Sub

    ''' <summary>
    ''' Changing the grouping re-queries through AplicaFiltro, and VistaGrid then shows the columns
    ''' for the new grouping.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        AplicaFiltro()
    End Sub


    ''' <summary>
    ''' Changing the quantity option re-queries with a different TipoConsulta, chosen in
    ''' refreshGrid.
    ''' </summary>
    Private Sub rblOpcion1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion1.SelectedIndexChanged
        AplicaFiltro()
    End Sub
End Class
