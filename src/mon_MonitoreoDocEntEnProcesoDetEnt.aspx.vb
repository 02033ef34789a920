''' <summary>
''' Shows the detail lines of one inbound document in the DGDatos grid, with per-row maximum receipt
''' times, column totals and a footer. On first load the page checks permissions, reads the stored
''' filters and document state, then binds the grid. Every refresh goes through Grid, which picks a
''' query from the document state, the selected option and whether the document has a distribution.
''' The hidden text boxes filled at load time carry that state across postbacks, so Inicializa must
''' run before the first refresh. During binding, ItemDataBound keeps running totals in other hidden
''' text boxes and writes them into the footer.
''' </summary>
Public Class mon_MonitoreoDocEntEnProcesoDetEnt
    Inherits System.Web.UI.Page

#Region " Codigo generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: la siguiente declaración de marcador de posición es necesaria para el Diseñador de Web Forms.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Numbered from 0, which lines up with the state filter values that Grid derives from Opcion.
    ''' </summary>
    Public Enum TipoConsulta
        TotalDoctos = 0
        DoctosPorRecibir = 1
        DoctosRecibidoParcial = 2
        DoctosRecibidos = 3
    End Enum

    ''' <summary>
    ''' These values are the rblOpcion item values; Grid subtracts one from each to get the
    ''' detail-state filter 0 to 3.
    ''' </summary>
    Private Enum Opcion
        TodosDetalles = 1
        DetallesPorRecibir = 2
        DetallesRecibidosParcial = 3
        DetallesRecibidos = 4
    End Enum

    ''' <summary>
    ''' The numbers 1 to 3 match the literal document states that Grid's Select Case tests.
    ''' </summary>
    Private Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum

    ''' <summary>
    ''' Applies the user's saved column layout for this report, keyed by user name and the page path
    ''' stored in txtNombreReporte. Grid calls it only after a bind that produced rows.
    ''' </summary>
    Private Sub VistaReporte()
    Dim _VistaReporte As New VistaReporte_Class
    Dim _Dataset As DataSet
    Dim _Row As DataRow
    Dim _Table As DataTable
    Dim _conta As Integer = 0

        _VistaReporte.IDUsuario = User.Identity.Name.Trim
        _VistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        _Dataset = _VistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If _VistaReporte.Err Then
            Common_Class.DisplayError(Me, _VistaReporte.ErrorStr, False)
        Else
            _Table = _Dataset.Tables(0)

            ' Each saved row gives a column index and a "SI"/other flag. Only the listed columns
            ' are changed; any others keep their markup visibility.
            If _Table.Rows.Count > 0 Then
                For Each _Row In _Table.Rows
                    ' _conta runs alongside the For Each, so row _conta is the same row as _Row.
                    _VistaReporte.Posicion = CInt(_Table.Rows(_conta).Item("Posicion"))
                    _VistaReporte.Visible = CStr(_Table.Rows(_conta).Item("Visible"))

                    'Se modifica las columnas del reporte de acuerdo al resultado de la consulta
                    If _VistaReporte.Visible = "SI" Then
                        DGDatos.Columns(_VistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(_VistaReporte.Posicion).Visible = False
                    End If
                    _conta = _conta + 1
                Next

            Else
                'Si no hay registro crea uno con las opciones por default
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                ' With no saved layout, the currently visible columns are recorded instead. For
                ' example, if columns 0 and 2 are visible, txtPosiciones receives "0" and "2", and
                ' txtNombreColumnas receives their header texts, each joined by ConcatenaCadena
                ' with a comma separator.
                For _conta = 0 To DGDatos.Columns.Count - 1
                    If DGDatos.Columns(_conta).Visible = True Then
                        txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(_conta), ",")
                        txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(_conta).HeaderText.Trim, ",")
                    End If
                Next
            End If
        End If

        'Libera memoria
        _VistaReporte = Nothing
        If Not (_Dataset Is Nothing) Then
            _Dataset.Dispose()
            _Dataset = Nothing
        End If

        If Not (_Table Is Nothing) Then
            _Table.Dispose()
            _Table = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Fills the query object with the document id and filters, picks the query by document state,
    ''' binds the grid, then applies the layout and saves the paging choice. Any state other than 0
    ''' to 3 leaves _Dataset as Nothing, which binds an empty grid.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleIngreso As DetalleIngreso_Class)
    Dim _Dataset As DataSet

        _DetalleIngreso.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim

        Select Case CInt(txtIDEstadoIngreso.Text)
            ' States 0 and 2 let the user filter details. For example, option
            ' DetallesRecibidosParcial (3) sends IDEstadoIngreso 2.
            Case 0
                rblOpcion.Enabled = True
                Select Case CInt(rblOpcion.SelectedValue)
                    Case Opcion.TodosDetalles
                        _DetalleIngreso.IDEstadoIngreso = Opcion.TodosDetalles - 1
                    Case Opcion.DetallesPorRecibir
                        _DetalleIngreso.IDEstadoIngreso = Opcion.DetallesPorRecibir - 1
                    Case Opcion.DetallesRecibidosParcial
                        _DetalleIngreso.IDEstadoIngreso = Opcion.DetallesRecibidosParcial - 1
                    Case Opcion.DetallesRecibidos
                        _DetalleIngreso.IDEstadoIngreso = Opcion.DetallesRecibidos - 1
                End Select

                ' With no distribution ("NO") or no destination filter, the plain state query is
                ' used. Only when both exist are destination and warehouse added. CLng here
                ' requires txtIDBodega to hold numeric text.
                If txtDistribucionIngreso.Text = "NO" Then
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
                ElseIf txtIDDestino.Text = Nothing Then
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
                Else
                    _DetalleIngreso.IDDestino = txtIDDestino.Text.Trim
                    _DetalleIngreso.IDBodega = CLng(txtIDBodega.Text.Trim)
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngresoDI)
                End If

            ' States 1 and 3 ignore rblOpcion. Without a distribution they run the parameterless
            ' Selecciona.
            Case 1
                If txtDistribucionIngreso.Text = "NO" Then
                    _Dataset = _DetalleIngreso.Selecciona()
                ElseIf txtIDDestino.Text = Nothing Then
                    ' No IDEstadoIngreso is set in this branch, so the query sees whatever the
                    ' object already holds.
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
                Else
                    _DetalleIngreso.IDDestino = txtIDDestino.Text.Trim
                    _DetalleIngreso.IDBodega = CLng(txtIDBodega.Text.Trim)
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngresoDI)
                End If

            Case 2
                rblOpcion.Enabled = True
                Select Case CInt(rblOpcion.SelectedValue)
                    Case Opcion.TodosDetalles
                        _DetalleIngreso.IDEstadoIngreso = Opcion.TodosDetalles - 1
                    Case Opcion.DetallesPorRecibir
                        _DetalleIngreso.IDEstadoIngreso = Opcion.DetallesPorRecibir - 1
                    Case Opcion.DetallesRecibidosParcial
                        _DetalleIngreso.IDEstadoIngreso = Opcion.DetallesRecibidosParcial - 1
                    Case Opcion.DetallesRecibidos
                        _DetalleIngreso.IDEstadoIngreso = Opcion.DetallesRecibidos - 1
                End Select

                If txtDistribucionIngreso.Text = "NO" Then
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
                ElseIf txtIDDestino.Text = Nothing Then
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
                Else
                    _DetalleIngreso.IDDestino = txtIDDestino.Text.Trim
                    _DetalleIngreso.IDBodega = CLng(txtIDBodega.Text.Trim)
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngresoDI)
                End If

            Case 3
                If txtDistribucionIngreso.Text = "NO" Then
                    _Dataset = _DetalleIngreso.Selecciona()
                ElseIf txtIDDestino.Text = Nothing Then
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngreso)
                Else
                    _DetalleIngreso.IDDestino = txtIDDestino.Text.Trim
                    _DetalleIngreso.IDBodega = CLng(txtIDBodega.Text.Trim)
                    _Dataset = _DetalleIngreso.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaEstadoIngresoDI)
                End If
        End Select

        If _DetalleIngreso.Err Then
            Common_Class.DisplayError(Me, _DetalleIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = _Dataset

            ' The paging checkbox and configuration button are enabled before binding. If binding
            ' fails, they stay enabled and the grid is rebound from page 0.
            Try
                chkPaginacion.Enabled = True
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
            Catch ex As Exception
                ' DataGrid throws when CurrentPageIndex is beyond the pages of the new result, for
                ' example after a filter shrinks it. Resetting to the first page makes the second
                ' bind succeed.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Items.Count counts only the rows on the current page, so zero means the result
                ' was empty.
                If DGDatos.Items.Count > 0 Then
                    Call VistaReporte()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    ' Rebinding to Nothing clears the grid, so no leftover header or footer is
                    ' shown.
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        'Libera memoria
        If Not (_Dataset Is Nothing) Then
            _Dataset.Dispose()
            _Dataset = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Builds the sort from ViewState when a column sort was chosen earlier; otherwise it sorts by
    ''' document and detail id ascending.
    ''' </summary>
    Private Sub refreshGrid()
    Dim _DetalleIngreso As New DetalleIngreso_Class

        _DetalleIngreso.CampoOrdena = "DI.IDDocumentoIngreso, DI.IDDetalleIngreso"
        ' lblSort gets the default only on the first refresh, so clicking a column whose
        ' expression matches the default sorts it descending first.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DetalleIngreso.CampoOrdena
        _DetalleIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Call Grid(_DetalleIngreso)

        _DetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. It maps the two shown sort expressions to DI-qualified fields and
    ''' passes any other expression through unchanged, then toggles the direction.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
    Dim _DetalleIngreso As New DetalleIngreso_Class
    Dim _Dataset As DataSet

        Select Case _CampoOrdena
            Case "IDProducto"
                _DetalleIngreso.CampoOrdena = "DI.IDProducto"
            Case "IDEstadoIngreso"
                _DetalleIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case Else
                _DetalleIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression last sorted ascending. Clicking "IDProducto" gives ASC
        ' and sets lblSort. A second click gives DESC and clears lblSort, so a third click is ASC
        ' again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleIngreso.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the mapped field and direction, which the parameterless refreshGrid
        ' reuses.
        ViewState("CampoOrdena") = _DetalleIngreso.CampoOrdena
        ViewState("TipoOrdena") = _DetalleIngreso.TipoOrdena

        Call Grid(_DetalleIngreso)

        _DetalleIngreso = Nothing

        'Libera memoria
        If Not (_Dataset Is Nothing) Then
            _Dataset.Dispose()
            _Dataset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs once for each data row during binding. It fills the receipt-time column and adds the
    ''' row's numeric cells to the running totals.
    ''' </summary>
    Private Sub TransDetalleIngreso(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
    Dim _TransDetalleIngreso As New TransDetalleIngreso_Class
    Dim _IDDetalleIngreso As Integer
    Dim _FechaHoraMaximo As String

        ' Cell 1 must hold the integer detail id, or CInt throws during binding.
        _IDDetalleIngreso = CInt(e.Item.Cells(1).Text)
        _TransDetalleIngreso.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        _TransDetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso

        ' The maximum receipt date and time is read as a property. Err is checked afterwards, so a
        ' failure skips both cell 11 and this row's totals.
        _FechaHoraMaximo = _TransDetalleIngreso.FechaHoraMaximoRecibo

        If _TransDetalleIngreso.Err Then
            Call Common_Class.DisplayError(Me, _TransDetalleIngreso.ErrorStr, False)
        Else
            ' The totals are kept as text and converted back on each row. For example, a running
            ' "3" plus a cell "4" becomes "7".
            e.Item.Cells(11).Text = _FechaHoraMaximo

            ' DataGrid renders an empty or null cell as "&nbsp;", which CDbl cannot parse, so such
            ' cells are skipped. Both sides are rounded to nDECIMALES before adding, and the
            ' running sum is kept as text between rows.
            If e.Item.Cells(12).Text <> "&nbsp;" Then txtTotalCantidadImportada.Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)
            If e.Item.Cells(13).Text <> "&nbsp;" Then txtTotalCantidadPedida.Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)
            If e.Item.Cells(14).Text <> "&nbsp;" Then txtTotalCantidadRecibida.Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES)
            If e.Item.Cells(15).Text <> "&nbsp;" Then txtTotalCantidadAduana.Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(15).Text), nDECIMALES)
            If e.Item.Cells(16).Text <> "&nbsp;" Then txtTotalPeso.Text = Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(16).Text), nDECIMALES)
            If e.Item.Cells(17).Text <> "&nbsp;" Then txtTotalVolumen.Text = Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(17).Text), nDECIMALES)
        End If

        _TransDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Called for both Item and AlternatingItem, so every data row passes through
    ''' TransDetalleIngreso.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        Call TransDetalleIngreso(e)

    End Sub

    ''' <summary>
    ''' Counts distribution records for the document and sets txtDistribucionIngreso to "SI" when
    ''' there are any, else "NO".
    ''' </summary>
    Private Sub DistribucionIngreso()
    Dim _Distribucion As New DistribucionIngreso_Class
    Dim _Cuenta As Long

        _Distribucion.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        _Cuenta = CLng(_Distribucion.CuentaPorCondicion(DistribucionIngreso_Class.OpcionCuenta.CuentaDocumentoIngreso))

        ' On error the text box stays unchanged. While it is empty, Grid skips its "NO" branch and
        ' decides by the destination filter.
        If _Distribucion.Err Then
            Common_Class.DisplayError(Me, _Distribucion.ErrorStr, False)
        ElseIf _Cuenta > 0 Then
            txtDistribucionIngreso.Text = "SI"
        Else
            txtDistribucionIngreso.Text = "NO"
        End If

        _Distribucion = Nothing

    End Sub

    ''' <summary>
    ''' Loads the document by key and copies its type, reference and state into hidden fields that
    ''' Grid and Inicializa read.
    ''' </summary>
    Private Sub DocumentoIngreso()
    Dim _Docto As New DocumentoIngreso_Class

        _Docto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        _Docto.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If _Docto.Err Then
            Common_Class.DisplayError(Me, _Docto.ErrorStr, False)
        Else
            txtTipoIngresoID.Text = CStr(_Docto.IDTipoIngreso)
            txtDocumentoReferencia.Text = _Docto.DocumentoReferencia
            txtIDEstadoIngreso.Text = CStr(_Docto.IDEstadoIngreso)
            ' The distribution check runs only after a successful load, so txtDistribucionIngreso
            ' is set only for a document that exists.
            Call DistribucionIngreso()
        End If

        _Docto = Nothing

    End Sub

    ''' <summary>
    ''' Reads the filters saved for this user under keys prefixed with the form name from the query
    ''' string. For example, NombreForma "X" reads "X.IDBodega". It also reads the document id and
    ''' return values from the query string.
    ''' </summary>
    Private Sub ObtieneValores()
    Dim _VariablesPC As New VariablesPC_Class

        txtIDBodega.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDBodega")
        txtIDCompania.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDCompania")
        txtFechaInicial.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".FechaInicial")
        txtFechaFinal.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".FechaFinal")
        txtIDOrigen.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDOrigen")
        txtIDDestino.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDDestino")
        txtIDDocumentoIngreso.Text = Me.Page.Request.QueryString.Get("IDDocumentoIngreso")
        txtUrlOrigen.Text = Me.Page.Request.QueryString.Get("UrlOrigen")
        txtNombreForma.Text = Me.Page.Request.QueryString.Get("NombreForma")
        ' Builds the link back to the document-level monitoring page, passing on the state filter,
        ' origin page and form name.
        txtURL.Text = "/LORSANIX/Monitoreo/mon_MonitoreoDocEntEnProcesoDocEnt.aspx?IDEstadoIngreso=" & Me.Page.Request.QueryString.Get("IDEstadoIngreso") & "&UrlOrigen=" & txtUrlOrigen.Text & "&NombreForma=" & txtNombreForma.Text
        _VariablesPC = Nothing

    End Sub

    ''' <summary>
    ''' IniciaPaginacion receives the checkbox for this user and page. AllowPaging then follows the
    ''' checkbox's Checked value.
    ''' </summary>
    Private Sub InicializaPaginacion()

        Call Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then DGDatos.AllowPaging = False _
        Else : DGDatos.AllowPaging = True

    End Sub

    ''' <summary>
    ''' Order matters: filters and the document id must be loaded before the names are looked up and
    ''' before Grid runs.
    ''' </summary>
    Private Sub Inicializa()

        Call InicializaPaginacion()
        Call ObtieneValores()
        ' Both ids come from saved filters and must be numeric text, or CLng throws.
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        If txtIDDocumentoIngreso.Text <> Nothing Then Call DocumentoIngreso()

        If CDbl(txtIDEstadoIngreso.Text) > 0 Then txtNombreEstadoIngreso.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoIngreso.Text), EntidadC_Class.Entidad.EstadoIngreso) _
        Else : txtNombreEstadoIngreso.Text = "Todos los estados"

        If txtIDOrigen.Text <> Nothing Then txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        If txtIDDestino.Text <> Nothing Then txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)

    End Sub

    ''' <summary>
    ''' Runs on every request, before any other page logic.
    ''' </summary>
    Private Sub ValidaPermisos()
    Dim _Seguridad As New Seguridad_Class


        ' The cookie is removed on postbacks only.
        If Me.Page.IsPostBack Then _Seguridad.EliminaCookie(Me.Page)

        ' A missing Session("Rol") converts to 0 through CInt. A failed check redirects to the
        ' invalid-access page, and Response.Redirect ends the request.
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 46) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing

    End Sub

    ''' <summary>
    ''' All setup happens only on the first request. Postbacks rely on the hidden fields and
    ''' ViewState kept from that request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Call ValidaPermisos()

        If Not (Me.Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString

            Call Inicializa()
            Call refreshGrid()

        End If
    End Sub

    ''' <summary>
    ''' Sorting always goes through the overload that toggles the direction and stores it.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Page changes, paging toggles and option changes call the parameterless refreshGrid,
        ' which keeps the last column sort.
        Call refreshGrid()
    End Sub

    ''' <summary>
    ''' Header, data rows and footer bind in that order, which lets the header reset totals, the
    ''' rows add to them and the footer show them.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            ' Resetting here makes each bind start from zero, including the retry bind in Grid's
            ' Catch.
            Case ListItemType.Header
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0

            Case ListItemType.Item
                Call CeldaGrid(e)

            Case ListItemType.AlternatingItem
                Call CeldaGrid(e)

            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: "
                ' Shows the number of rows on the current page, not in the whole result.
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString

                ' The "Total:" label appears only if at least one total cell is visible. The
                ' totals themselves are written whether or not they are visible.
                If e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Or e.Item.Cells(15).Visible Or e.Item.Cells(16).Visible Or e.Item.Cells(17).Visible Then e.Item.Cells(3).Text = "Total: "
                e.Item.Cells(12).Text = CStr(Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES))
                e.Item.Cells(13).Text = CStr(Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES))
                e.Item.Cells(14).Text = CStr(Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES))
                e.Item.Cells(15).Text = CStr(Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES))
                e.Item.Cells(16).Text = CStr(Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES))
                e.Item.Cells(17).Text = CStr(Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES))
        End Select
    End Sub

    ''' <summary>
    ''' Changing paging rebinds through Grid, which stores the new choice with EscribePaginacion.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then DGDatos.AllowPaging = False _
        Else : DGDatos.AllowPaging = True

        Call refreshGrid()
    End Sub

    ''' <summary>
    ''' The option only affects the query for document states 0 and 2.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        Call refreshGrid()
    End Sub

End Class
