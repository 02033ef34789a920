' Edits the detail lines of one inbound document whose key arrives in the query string. On the
' first request it reads the document header, the receiving configuration and the per-field
' configuration, then binds the document's lines to the DGDatos grid. Selecting a grid row loads
' that line into the text boxes. The accept button inserts a new line or updates the selected one.
' Shared state lives in text boxes such as txtDocto, txtBodegaID, txtTipoIngresoID and
' txtDistribucionIngreso, and in ViewState sort keys, so InicializaForma must run before
' IniciaCamposGrid and refreshGrid, which read them; a DGDatos.SelectedIndex of -1 means add mode
' everywhere.
Partial Class doc_IngresoDet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Chooses which configuration rules IniciaCamposGrid applies: Agrega uses the Editable flag
    ''' and fills default values, while Modifica uses the Modificable flag and fills no defaults.
    ''' </summary>
    Private Enum TipoInicia
        Agrega = 0
        Modifica = 1
    End Enum

    ''' <summary>
    ''' The only state value the page assigns by itself; InicializaForma writes it into
    ''' txtEdoIngresoID, and that value is what a newly added line is saved with.
    ''' </summary>
    Private Enum EstadoIngreso
        PorRecibir = 1
    End Enum

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Set only by Agrega when the insert or update reports an error. cmdAceptar_ServerClick reads
    ''' it to skip clearing the form, so the user's input stays after a failed save. The field
    ''' starts as False on each request because ASP.NET creates a new page instance per request.
    ''' </summary>
    Private bErrAgrega As Boolean = False

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Rebinds DGDatos with every line of the document in txtDocto. When a sort has been chosen
    ''' from a column header it is read from ViewState; otherwise the lines are ordered by document
    ''' and line key ascending. On a data error only the message is shown and the grid is not
    ''' rebound.
    ''' </summary>
    Private Sub refreshGrid()

        Dim cDetalleIngreso As New DetalleIngreso_Class
        Dim dsDatos As DataSet

        cDetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        cDetalleIngreso.CampoOrdena = "IDDocumentoIngreso, IDDetalleIngreso"
        cDetalleIngreso.TipoOrdena = "ASC"
        ' refreshGrid(String) always stores field and direction together, so both are read
        ' together here and a header sort survives paging, saves and the paging toggle.
        If ViewState("CampoOrdena") IsNot Nothing Then
            cDetalleIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            cDetalleIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        dsDatos = cDetalleIngreso.Selecciona
        If cDetalleIngreso.Err Then
            Common_Class.DisplayError(Me, cDetalleIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            ' Binding can throw when CurrentPageIndex points past the last page, for example after
            ' deleting the only line on the last page; the catch drops back to page 0 and binds
            ' again.
            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()
            Catch ex As System.Exception
                'si se desprograma la pagina al vacear el datagrid
                DGDatos.CurrentPageIndex = 0

                'Rebinds the data grid.
                DGDatos.DataBind()
            Finally
                'Used to clean view when removing all records from table
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ' The DataSet is released whether the bind succeeded or not; the Nothing check covers the
        ' case where Selecciona returned no DataSet.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        cDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Handles header sorts. The first click on a column sorts ascending and remembers the raw
    ''' expression in lblSort; a second consecutive click on the same column sorts descending and
    ''' clears lblSort, so a third click is ascending again. Example: clicking the product column
    ''' twice sends "DI.IDProducto" with ASC, then "DI.IDProducto" with DESC. The chosen order is
    ''' stored in ViewState for the parameterless refreshGrid.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim cDetalleIngreso As New DetalleIngreso_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            ' The product sort key is sent with the DI prefix; every other sort expression is
            ' passed through unchanged.
            Case "IDProducto"
                cDetalleIngreso.CampoOrdena = "DI.IDProducto"
            Case Else
                cDetalleIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort is compared with the unprefixed expression, so the toggle also works for the
        ' product column.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            cDetalleIngreso.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            cDetalleIngreso.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = cDetalleIngreso.CampoOrdena
        ViewState("TipoOrdena") = cDetalleIngreso.TipoOrdena
        cDetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)

        dsDatos = cDetalleIngreso.Selecciona
        If cDetalleIngreso.Err Then
            Common_Class.DisplayError(Me, cDetalleIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()
            Catch ex As System.Exception
                'si se desprograma la pagina al vacear el datagrid
                DGDatos.CurrentPageIndex = 0

                'Rebinds the data grid.
                DGDatos.DataBind()
            Finally
                'Used to clean view when removing all records from table
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        cDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Adds this row's values in columns 4 to 7 into the four running-total text boxes. The Header
    ''' case of DGDatos_ItemDataBound zeroes those boxes and the Footer case reads them. Empty cells
    ''' render as "&amp;nbsp;" and are skipped. Each addend is rounded to nDECIMALES places before
    ''' it is summed: if nDECIMALES were 2, a total of 1.5 plus a cell of 2.346 would store 1.5 +
    ''' 2.35 = 3.85.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.Cells(4).Text <> "&nbsp;" Then
            txtTotalCantidadImportada.Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(4).Text), nDECIMALES)
        End If
        If e.Item.Cells(5).Text <> "&nbsp;" Then
            txtTotalCantidadPedida.Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(5).Text), nDECIMALES)
        End If
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            txtTotalCantidadRecibida.Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)
        End If
        If e.Item.Cells(7).Text <> "&nbsp;" Then
            txtTotalCantidadAduana.Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(7).Text), nDECIMALES)
        End If
    End Sub

    ''' <summary>
    ''' Shows column 11 in the header, the data rows and the footer only when the configuration
    ''' copied into txtDistribucionIngreso is exactly "SI"; any other value, including empty, hides
    ''' it.
    ''' </summary>
    Private Sub DGDatosCeldas(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        If txtDistribucionIngreso.Text = "SI" Then
            e.Item.Cells(11).Visible = True
        Else
            e.Item.Cells(11).Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Proposes the next line number as the document's current maximum plus one: if the highest
    ''' existing line is 4, the box shows 5. On error the box keeps its earlier value.
    ''' </summary>
    Private Sub MaxDetalle()
        Dim cDetalleIngreso As New DetalleIngreso_Class
        Dim iMaximo As Long

        cDetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        iMaximo = cDetalleIngreso.Maximo
        If cDetalleIngreso.Err Then
            Common_Class.DisplayError(Me, cDetalleIngreso.ErrorStr, False)
        Else
            txtDetalleIngreso.Text = iMaximo + 1
        End If
        cDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Reads the receiving configuration for the warehouse, company and entry type that
    ''' InicializaForma has just written, so it has to run after them. It stores the distribution
    ''' flag that DGDatosCeldas uses and, only on success, proposes the next line number.
    ''' </summary>
    Private Sub ConfiguracionIngreso()
        Dim cConfiguracionIngreso As New ConfiguracionIngreso_Class

        cConfiguracionIngreso.IDBodega = txtBodegaID.Text
        cConfiguracionIngreso.IDCompania = txtCompaniaID.Text
        cConfiguracionIngreso.IDTipoIngreso = txtTipoIngresoID.Text

        cConfiguracionIngreso.SeleccionaProceso()
        If cConfiguracionIngreso.Err Then
            Common_Class.DisplayError(Me, cConfiguracionIngreso.ErrorStr, False)
        Else
            txtDistribucionIngreso.Text = cConfiguracionIngreso.DistribucionIngreso

            MaxDetalle()
        End If
        cConfiguracionIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Loads the document header named by the IDDocumentoIngreso query-string key and copies its
    ''' warehouse, company, entry type and origin into the form. It runs on the first request and
    ''' again from every resetCampos, so these fields are re-read from the database each time. The
    ''' state boxes are always set to PorRecibir; they are not taken from the header.
    ''' </summary>
    Private Sub InicializaForma()
        Dim cDocumentoIngreso As New DocumentoIngreso_Class

        ' The query-string key is the page's only source for the document id; every later lookup
        ' uses txtDocto.
        txtDocto.Text = Page.Request.QueryString.Get("IDDocumentoIngreso").Trim

        cDocumentoIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        cDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If cDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, cDocumentoIngreso.ErrorStr, False)
        Else
            txtBodegaID.Text = cDocumentoIngreso.IDBodega
            txtNombreBodega.Text = cDocumentoIngreso.NombreBodega

            txtCompaniaID.Text = cDocumentoIngreso.IDCompania
            txtCompaniaDesc.Text = cDocumentoIngreso.NombreCompania

            txtTipoIngresoID.Text = cDocumentoIngreso.IDTipoIngreso
            txtNombreTipoIngreso.Text = cDocumentoIngreso.NombreTipoIngreso

            txtEdoIngresoID.Text = EstadoIngreso.PorRecibir
            ' The description is looked up through EntidadC_Class.readIndex for the same fixed
            ' state, so the ID and text shown always agree.
            txtEdoIngresoDesc.Text = EntidadC_Class.readIndex(EstadoIngreso.PorRecibir, EntidadC_Class.Entidad.EstadoIngreso)

            txtIDOrigen.Text = cDocumentoIngreso.IDOrigen

            ' Reached only after a successful header read, so a failed read leaves the
            ' distribution flag and the proposed line number untouched.
            ConfiguracionIngreso()
        End If
        cDocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Returns the form to add mode: clears every line field, makes the line number editable again,
    ''' deselects the grid, relabels the accept button and disables delete. It ends with
    ''' InicializaForma, which re-reads the header and, through ConfiguracionIngreso, refills
    ''' txtDetalleIngreso with the next free number and restores the state fields cleared above.
    ''' </summary>
    Private Sub resetCampos()
        txtDetalleIngreso.Text = Nothing

        txtProductoID.Text = Nothing
        txtProductoDesc.Text = Nothing

        txtEdoIngresoID.Text = Nothing
        txtEdoIngresoDesc.Text = Nothing

        txtLoteFabricante.Text = Nothing
        txtLoteProveedor.Text = Nothing
        txtFacturaOriginal.Text = Nothing
        txtNumeroPartidaOriginal.Text = Nothing

        txtFechaFactura.Text = Nothing
        txtFechaCaducidad.Text = Nothing
        txtCantidadImportada.Text = Nothing
        txtCantidadPedida.Text = Nothing
        txtCantidadRecibida.Text = Nothing
        txtCantidadAduana.Text = Nothing
        txtCosto.Text = Nothing

        txtObs.Text = Nothing
        txtNota1.Text = Nothing
        txtNota2.Text = Nothing

        txtFechaFabricacion.Text = Nothing
        txtCajaXConjunto.Text = Nothing
        txtUnidadXCaja.Text = Nothing

        Common_Class.Editable(txtDetalleIngreso)
        ' A SelectedIndex of -1 is what AsignaPropiedades and Agrega later read as add mode.
        DGDatos.SelectedIndex = -1
        cmdAceptar.Value = "Aceptar"
        cmdBorrar.Disabled = True

        InicializaForma()
    End Sub

    ''' <summary>
    ''' Deletes the selected line, identified by the document id and the line number in the first
    ''' cell of the selected row, so it needs a selected row; cmdBorrar is enabled only after
    ''' refreshCampos has loaded one. On success the form is reset before the grid is rebound, so
    ''' the rebind happens with no selection.
    ''' </summary>
    Private Sub Elimina()
        Dim cDetalleIngreso As New DetalleIngreso_Class

        cDetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        cDetalleIngreso.IDDetalleIngreso = CLng(DGDatos.SelectedItem.Cells(0).Text)

        cDetalleIngreso.Elimina()
        If cDetalleIngreso.Err Then
            Common_Class.DisplayError(Me, cDetalleIngreso.ErrorStr, False)
        Else
            resetCampos()

            refreshGrid()
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", 0)
        End If
        cDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Copies the form into a line object for both insert and update. Optional dates and numbers
    ''' are assigned only when their boxes are not empty, so blank boxes leave the object's own
    ''' defaults. Imported, received and customs quantities come from the form only when a row is
    ''' selected; a new line always saves them as 0, so the ordered quantity is the only quantity
    ''' entered on insert.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _DetalleIngreso As DetalleIngreso_Class)
        _DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        _DetalleIngreso.IDDetalleIngreso = CLng(txtDetalleIngreso.Text)
        _DetalleIngreso.IDCompania = txtCompaniaID.Text
        _DetalleIngreso.IDProducto = Trim(txtProductoID.Text)
        _DetalleIngreso.IDEstadoIngreso = txtEdoIngresoID.Text
        _DetalleIngreso.LoteFabricante = Trim(txtLoteFabricante.Text)
        _DetalleIngreso.LoteProveedor = Trim(txtLoteProveedor.Text)
        _DetalleIngreso.FacturaOriginal = Trim(txtFacturaOriginal.Text)
        _DetalleIngreso.NumeroPartidaOriginal = SSi(txtNumeroPartidaOriginal.Text, Nothing, txtNumeroPartidaOriginal.Text)

        If txtFechaFactura.Text <> Nothing Then _DetalleIngreso.FechaFactura = ConvierteFecha(txtFechaFactura.Text)
        If txtFechaCaducidad.Text <> Nothing Then _DetalleIngreso.FechaCaducidad = ConvierteFecha(txtFechaCaducidad.Text)

        ' The text is assigned without its own check; cmdAceptar_ServerClick has already confirmed
        ' it is numeric before Agrega runs.
        _DetalleIngreso.CantidadPedida = txtCantidadPedida.Text
        _DetalleIngreso.Costo = SSi(txtCosto.Text, Nothing, txtCosto.Text)

        ' Se remplaza la comilla simple por un espacio, ya que en cada campo de captura se puede dar esta
        _DetalleIngreso.Observacion = BuscaEliminaCadena("'", txtObs.Text.Trim)
        _DetalleIngreso.Nota1 = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        _DetalleIngreso.Nota2 = BuscaEliminaCadena("'", txtNota2.Text.Trim)

        If DGDatos.SelectedIndex <> -1 Then
            _DetalleIngreso.CantidadImportada = txtCantidadImportada.Text
            _DetalleIngreso.CantidadRecibida = txtCantidadRecibida.Text
            _DetalleIngreso.CantidadAduana = txtCantidadAduana.Text
        Else
            _DetalleIngreso.CantidadImportada = 0
            _DetalleIngreso.CantidadRecibida = 0
            _DetalleIngreso.CantidadAduana = 0
        End If

        ' For one sub-project the observation is replaced by the selected adjustment reason,
        ' discarding whatever was typed in txtObs; LlenaComboMotivoAjuste fills that list only for
        ' the same sub-project.
        If Common_Class.ObtieneSubProyecto(Session("Cia")) = "welvotor" Then
            _DetalleIngreso.Observacion = ddlIDMotivoAjuste.SelectedValue
        End If

        If txtFechaFabricacion.Text <> Nothing Then
            _DetalleIngreso.FechaFabricacion = ConvierteFecha(txtFechaFabricacion.Text)
        End If

        If txtCajaXConjunto.Text <> Nothing Then
            _DetalleIngreso.CajaXConjunto = CLng(txtCajaXConjunto.Text)
        End If

        If txtUnidadXCaja.Text <> Nothing Then
            _DetalleIngreso.UnidadXCaja = CDbl(txtUnidadXCaja.Text)
        End If
    End Sub

    ''' <summary>
    ''' Inserts when no grid row is selected and updates otherwise. After a successful insert the
    ''' form is reset and the next line number proposed. After either kind of successful save the
    ''' parent document's state is adjusted and the grid rebound. Any failure sets bErrAgrega so the
    ''' caller keeps the form as typed.
    ''' </summary>
    Private Sub Agrega()
        Dim cDetalleIngreso As New DetalleIngreso_Class

        AsignaPropiedades(cDetalleIngreso)

        If DGDatos.SelectedIndex = -1 Then
            cDetalleIngreso.Agrega()

            If Not cDetalleIngreso.Err Then
                resetCampos()
                MaxDetalle()
            End If
        Else
            ' On update, a line in state 3 is saved as state 2; every other state is saved
            ' unchanged.
            If cDetalleIngreso.IDEstadoIngreso = 3 Then
                cDetalleIngreso.IDEstadoIngreso = 2
            End If
            cDetalleIngreso.Modifica()
        End If

        ' One Err check covers both branches; an insert that failed did not reach resetCampos, so
        ' the entered values remain on screen.
        If cDetalleIngreso.Err Then
            bErrAgrega = True
            Common_Class.DisplayError(Me, cDetalleIngreso.ErrorStr, False)
        Else
            ModificaEstadoIngresoDocumentoIngreso(cDetalleIngreso)

            ' True only for updates, because a successful insert has already cleared the selection
            ' through resetCampos.
            If DGDatos.SelectedIndex <> -1 Then
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", 0)
            End If

            refreshGrid()
        End If
        cDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Re-reads the parent document by company and id and, when its state is 3, writes it back as
    ''' 2; any other state is left alone. It runs after every successful line save and matches the
    ''' line-level change made in Agrega.
    ''' </summary>
    Private Sub ModificaEstadoIngresoDocumentoIngreso(ByRef _DetalleIngreso As DetalleIngreso_Class)
        Dim cDocumentoIngreso As New DocumentoIngreso_Class

        cDocumentoIngreso.IDCompania = _DetalleIngreso.IDCompania
        cDocumentoIngreso.IDDocumentoIngreso = _DetalleIngreso.IDDocumentoIngreso

        cDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If cDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, cDocumentoIngreso.ErrorStr, False)
        ElseIf cDocumentoIngreso.IDEstadoIngreso = 3 Then
            cDocumentoIngreso.IDEstadoIngreso = 2
            cDocumentoIngreso.Modifica()
            If cDocumentoIngreso.Err Then
                Common_Class.DisplayError(Me, cDocumentoIngreso.ErrorStr, False)
            End If
        End If

        cDocumentoIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Loads the selected grid line from the database into the form. Zero numbers and the default
    ''' Date appear as empty boxes, the reverse of AsignaPropiedades leaving blank boxes unassigned.
    ''' Delete is enabled only once a line has been read successfully.
    ''' </summary>
    Private Sub refreshCampos()

        Dim cDetalleIngreso As New DetalleIngreso_Class
        ' Holds Date's default value, Date.MinValue, which the comparisons below treat as no date.
        Dim dtFechaNull As Date = Nothing

        cDetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        cDetalleIngreso.IDDetalleIngreso = CLng(DGDatos.SelectedItem.Cells(0).Text)

        cDetalleIngreso.SeleccionaProceso()
        If cDetalleIngreso.Err Then
            Common_Class.DisplayError(Me, cDetalleIngreso.ErrorStr, False)
        Else
            txtDetalleIngreso.Text = cDetalleIngreso.IDDetalleIngreso

            txtProductoID.Text = cDetalleIngreso.IDProducto
            txtProductoDesc.Text = cDetalleIngreso.NombreProducto

            txtEdoIngresoID.Text = cDetalleIngreso.IDEstadoIngreso
            txtEdoIngresoDesc.Text = cDetalleIngreso.NombreEstadoIngreso

            txtLoteFabricante.Text = cDetalleIngreso.LoteFabricante
            txtLoteProveedor.Text = cDetalleIngreso.LoteProveedor
            txtFacturaOriginal.Text = cDetalleIngreso.FacturaOriginal
            ' Example: a line stored with NumeroPartidaOriginal 0 and Costo 0 shows both boxes
            ' blank rather than "0".
            txtNumeroPartidaOriginal.Text = IIf(cDetalleIngreso.NumeroPartidaOriginal = 0, Nothing, cDetalleIngreso.NumeroPartidaOriginal)
            txtFechaFactura.Text = IIf(cDetalleIngreso.FechaFactura = dtFechaNull, Nothing, ConvierteFecha(cDetalleIngreso.FechaFactura))
            txtFechaCaducidad.Text = IIf(cDetalleIngreso.FechaCaducidad = dtFechaNull, Nothing, ConvierteFecha(cDetalleIngreso.FechaCaducidad))
            txtCantidadImportada.Text = cDetalleIngreso.CantidadImportada
            txtCantidadPedida.Text = cDetalleIngreso.CantidadPedida
            txtCantidadRecibida.Text = cDetalleIngreso.CantidadRecibida
            txtCantidadAduana.Text = cDetalleIngreso.CantidadAduana
            txtCosto.Text = IIf(cDetalleIngreso.Costo = 0, Nothing, cDetalleIngreso.Costo)

            txtObs.Text = cDetalleIngreso.Observacion
            txtNota1.Text = cDetalleIngreso.Nota1
            txtNota2.Text = cDetalleIngreso.Nota2

            cmdBorrar.Disabled = False

            txtFechaFabricacion.Text = IIf(cDetalleIngreso.FechaFabricacion = dtFechaNull, Nothing, ConvierteFecha(cDetalleIngreso.FechaFabricacion))
            ' Comparing a number with Nothing compares it with 0, so a stored 0 also shows as
            ' blank.
            txtCajaXConjunto.Text = IIf(cDetalleIngreso.CajaXConjunto = Nothing, Nothing, cDetalleIngreso.CajaXConjunto)
            txtUnidadXCaja.Text = IIf(cDetalleIngreso.UnidadXCaja = Nothing, Nothing, cDetalleIngreso.UnidadXCaja)
        End If

        cDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Builds a date from a configured default made of three comma-separated parts. The first part
    ''' is matched against "Hoy", the second is converted with CDbl as the amount, and the third is
    ''' matched against "Dia", "Mes" or "Anio". When the parts are "Hoy", "30" and "Dia", the result
    ''' is today plus 30 days. If any part comes back empty, the default Date is returned.
    ''' </summary>
    Private Function ValorDefaultFecha(ByVal ValorDefault As String) As Date
        Dim _ValorDefault As String
        Dim _ValorNum As String
        Dim _ValorIntervalo As String
        Dim _Fecha As Date = Nothing

        _ValorDefault = ObtieneSubCadena(ValorDefault, ",")
        'esta validacion es por si ingresa un solo parametro
        If _ValorDefault <> Nothing Then
            _ValorNum = ObtieneSubCadena(ValorDefault, ",")
            If _ValorNum <> Nothing Then
                _ValorIntervalo = ObtieneSubCadena(ValorDefault, ",")
                If _ValorIntervalo <> Nothing Then
                    ' Only "Hoy" sets a base date; any other first part leaves _Fecha at
                    ' Date.MinValue, and the interval is added to that.
                    Select Case _ValorDefault
                        Case "Hoy"
                            _Fecha = Date.Today()
                    End Select
                    ' An unrecognised unit leaves the base date unchanged, so "Hoy,5,Semana"
                    ' returns today.
                    Select Case _ValorIntervalo
                        Case "Dia"
                            _Fecha = DateAdd(DateInterval.Day, CDbl(_ValorNum), _Fecha)
                        Case "Mes"
                            _Fecha = DateAdd(DateInterval.Month, CDbl(_ValorNum), _Fecha)
                        Case "Anio"
                            _Fecha = DateAdd(DateInterval.Year, CDbl(_ValorNum), _Fecha)
                    End Select
                End If
            End If
        End If

        Return _Fecha
    End Function

    ''' <summary>
    ''' Writes one configured default into the form box named by Campo; names not listed here are
    ''' ignored. The text "NULL" means an empty box: it is first copied into the box, matches the
    ''' second test, and is replaced by Nothing. Date fields go through ValorDefaultFecha and are
    ''' written only when a default exists, while the box-count fields are also written only when
    ''' non-empty.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class)
        Dim _Valor As String
        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "LoteFabricante"
                txtLoteFabricante.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtLoteFabricante.Text = "NULL" Then
                    txtLoteFabricante.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "LoteProveedor"
                txtLoteProveedor.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtLoteProveedor.Text = "NULL" Then
                    txtLoteProveedor.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If

            Case "FacturaOriginal"
                txtFacturaOriginal.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtFacturaOriginal.Text = "NULL" Then
                    txtFacturaOriginal.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "NumeroPartidaOriginal"
                txtNumeroPartidaOriginal.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtNumeroPartidaOriginal.Text = "NULL" Then
                    txtNumeroPartidaOriginal.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "FechaFactura"
                _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If _Valor = "NULL" Then
                    _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
                If _Valor <> Nothing Then
                    ' The returned Date becomes text by implicit conversion, so it is shown in the
                    ' current culture's date format.
                    txtFechaFactura.Text = ValorDefaultFecha(_Valor)
                End If
            Case "FechaCaducidad"
                _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If _Valor = "NULL" Then
                    _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
                If _Valor <> Nothing Then
                    txtFechaCaducidad.Text = ValorDefaultFecha(_Valor)
                End If
            Case "Costo"
                txtCosto.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtCosto.Text = "NULL" Then
                    txtCosto.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtObs.Text = "NULL" Then
                    txtObs.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtNota1.Text = "NULL" Then
                    txtNota1.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtNota2.Text = "NULL" Then
                    txtNota2.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
            Case "FechaFabricacion"
                _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If _Valor = "NULL" Then
                    _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
                If _Valor <> Nothing Then
                    txtFechaFabricacion.Text = ValorDefaultFecha(_Valor)
                End If
            Case "CajaXConjunto"
                _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If _Valor = "NULL" Then
                    _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
                If _Valor <> Nothing Then
                    txtCajaXConjunto.Text = _Valor
                End If
            Case "UnidadXCaja"
                _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If _Valor = "NULL" Then
                    _Valor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                End If
                If _Valor <> Nothing Then
                    txtUnidadXCaja.Text = _Valor
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Switches one field between editable and read-only through Common_Class, picked by the
    ''' configured Campo name; it recognises the same names as ValorCamposGrid and
    ''' VisibleCamposGrid.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class, ByVal bEditable As Boolean)
        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "LoteFabricante"
                If bEditable Then
                    Common_Class.Editable(txtLoteFabricante)
                Else
                    Common_Class.NoEditable(txtLoteFabricante)
                End If
            Case "LoteProveedor"
                If bEditable Then
                    Common_Class.Editable(txtLoteProveedor)
                Else
                    Common_Class.NoEditable(txtLoteProveedor)
                End If

            Case "FacturaOriginal"
                If bEditable Then
                    Common_Class.Editable(txtFacturaOriginal)
                Else
                    Common_Class.NoEditable(txtFacturaOriginal)
                End If
            Case "NumeroPartidaOriginal"
                If bEditable Then
                    Common_Class.Editable(txtNumeroPartidaOriginal)
                Else
                    Common_Class.NoEditable(txtNumeroPartidaOriginal)
                End If
            Case "FechaFactura"
                If bEditable Then
                    Common_Class.Editable(txtFechaFactura)
                Else
                    Common_Class.NoEditable(txtFechaFactura)
                End If
            Case "FechaCaducidad"
                If bEditable Then
                    Common_Class.Editable(txtFechaCaducidad)
                Else
                    Common_Class.NoEditable(txtFechaCaducidad)
                End If
            Case "Costo"
                If bEditable Then
                    Common_Class.Editable(txtCosto)
                Else
                    Common_Class.NoEditable(txtCosto)
                End If
            Case "Observacion"
                If bEditable Then
                    Common_Class.Editable(txtObs)
                Else
                    Common_Class.NoEditable(txtObs)
                End If
            Case "Nota1"
                If bEditable Then
                    Common_Class.Editable(txtNota1)
                Else
                    Common_Class.NoEditable(txtNota1)
                End If
            Case "Nota2"
                If bEditable Then
                    Common_Class.Editable(txtNota2)
                Else
                    Common_Class.NoEditable(txtNota2)
                End If
            Case "FechaFabricacion"
                If bEditable Then
                    Common_Class.Editable(txtFechaFabricacion)
                Else
                    Common_Class.NoEditable(txtFechaFabricacion)
                End If
            Case "CajaXConjunto"
                If bEditable Then
                    Common_Class.Editable(txtCajaXConjunto)
                Else
                    Common_Class.NoEditable(txtCajaXConjunto)
                End If
            Case "UnidadXCaja"
                If bEditable Then
                    Common_Class.Editable(txtUnidadXCaja)
                Else
                    Common_Class.NoEditable(txtUnidadXCaja)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides a field's label and box. The line-number, cost and date boxes are never set
    ''' invisible; they are shrunk to 1 by 1 through CambioTamano and restored with the sizes passed
    ''' here when shown. The other boxes use Visible, and a control with Visible set to False is not
    ''' rendered at all, while a shrunken one still renders and posts its value.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class, ByVal bVisible As Boolean)
        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "LoteFabricante"
                Me.lblLoteFabricante.Visible = bVisible
                Me.txtLoteFabricante.Visible = bVisible
            Case "LoteProveedor"
                Me.lblLoteProveedor.Visible = bVisible
                Me.txtLoteProveedor.Visible = bVisible

            Case "FacturaOriginal"
                Me.lblFacturaOriginal.Visible = bVisible
                Me.txtFacturaOriginal.Visible = bVisible
            Case "NumeroPartidaOriginal"
                Me.lblNumeroPartidaOriginal.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(Me.txtNumeroPartidaOriginal, 22, 50)
                Else
                    Common_Class.CambioTamano(Me.txtNumeroPartidaOriginal, 1, 1)
                End If
            Case "FechaFactura"
                Me.lblFechaFactura.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(Me.txtFechaFactura, 22, 70)
                Else
                    Common_Class.CambioTamano(Me.txtFechaFactura, 1, 1)
                End If
            Case "FechaCaducidad"
                Me.lblFechaCaducidad.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(Me.txtFechaCaducidad, 22, 70)
                Else
                    Common_Class.CambioTamano(Me.txtFechaCaducidad, 1, 1)
                End If
            Case "Costo"
                Me.lblCosto.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(Me.txtCosto, 22, 50)
                Else
                    Common_Class.CambioTamano(Me.txtCosto, 1, 1)
                End If
            Case "Observacion"
                Me.lblObservacion.Visible = bVisible
                Me.txtObs.Visible = bVisible
            Case "Nota1"
                Me.lblNota1.Visible = bVisible
                Me.txtNota1.Visible = bVisible
            Case "Nota2"
                Me.lblNota2.Visible = bVisible
                Me.txtNota2.Visible = bVisible
            Case "FechaFabricacion"
                Me.lblFechaFabricacion.Visible = bVisible
                If bVisible Then
                    Common_Class.CambioTamano(Me.txtFechaFabricacion, 22, 70)
                Else
                    Common_Class.CambioTamano(Me.txtFechaFabricacion, 1, 1)
                End If
            Case "CajaXConjunto"
                Me.lblCajaXConjunto.Visible = bVisible
                Me.txtCajaXConjunto.Visible = bVisible
            Case "UnidadXCaja"
                Me.lblUnidadXCaja.Visible = bVisible
                Me.txtUnidadXCaja.Visible = bVisible

        End Select
    End Sub

    ''' <summary>
    ''' Reads the per-field configuration for entity DetalleIngreso, using this warehouse, the
    ''' session company and the entry type, and applies it row by row. Hidden fields are hidden.
    ''' Visible fields take their editability from Editable in add mode or from Modificable in
    ''' modify mode, and receive defaults only in add mode. It must run after InicializaForma has
    ''' filled txtBodegaID and txtTipoIngresoID; fields without a configuration row keep their
    ''' current visibility and editability.
    ''' </summary>
    Private Sub IniciaCamposGrid(ByVal iTipoInicia As Integer)
        Dim cConfiguracionDocumentoIngreso As New ConfiguracionDocumentoIngreso_Class
        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        Dim iContador As Integer = 0

        cConfiguracionDocumentoIngreso.IDBodega = txtBodegaID.Text
        cConfiguracionDocumentoIngreso.IDCompania = Session("Cia")
        cConfiguracionDocumentoIngreso.IDTipoIngreso = txtTipoIngresoID.Text
        cConfiguracionDocumentoIngreso.Entidad = "DetalleIngreso"

        dsDatos = cConfiguracionDocumentoIngreso.SeleccionaBuscaGeneral
        If cConfiguracionDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, cConfiguracionDocumentoIngreso.ErrorStr, False)
        Else
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                For Each row As DataRow In dtDatos.Rows
                    ' Rows are read through iContador, which is incremented at the end of each
                    ' pass, so it always points at the row of the current iteration.
                    cConfiguracionDocumentoIngreso.Campo = dtDatos.Rows(iContador).Item("Campo")
                    cConfiguracionDocumentoIngreso.Visible = dtDatos.Rows(iContador).Item("Visible")
                    cConfiguracionDocumentoIngreso.Editable = dtDatos.Rows(iContador).Item("Editable")
                    cConfiguracionDocumentoIngreso.Modificable = dtDatos.Rows(iContador).Item("Modificable")

                    ' A database NULL default becomes Nothing, so the later check skips
                    ' ValorCamposGrid for that field.
                    cConfiguracionDocumentoIngreso.ValorDefault = IIf(dtDatos.Rows(iContador).IsNull("ValorDefault"), Nothing, dtDatos.Rows(iContador).Item("ValorDefault"))

                    ' Visibility is a text flag; any value other than "SI" hides the field.
                    If cConfiguracionDocumentoIngreso.Visible = "SI" Then
                        VisibleCamposGrid(cConfiguracionDocumentoIngreso, True)

                        Select Case iTipoInicia
                            Case TipoInicia.Agrega
                                ' Only the exact text "NO" locks a field; any other value,
                                ' including empty, leaves it editable. The Modificable test below
                                ' follows the same rule.
                                If cConfiguracionDocumentoIngreso.Editable = "NO" Then
                                    EditableCamposGrid(cConfiguracionDocumentoIngreso, False)
                                Else
                                    EditableCamposGrid(cConfiguracionDocumentoIngreso, True)
                                End If

                                If cConfiguracionDocumentoIngreso.ValorDefault <> Nothing Then
                                    ValorCamposGrid(cConfiguracionDocumentoIngreso)
                                End If

                            Case Else
                                If cConfiguracionDocumentoIngreso.Modificable = "NO" Then
                                    EditableCamposGrid(cConfiguracionDocumentoIngreso, False)
                                Else
                                    EditableCamposGrid(cConfiguracionDocumentoIngreso, True)
                                End If
                        End Select
                    Else
                        VisibleCamposGrid(cConfiguracionDocumentoIngreso, False)
                    End If

                    iContador = iContador + 1
                Next
            End If
        End If
        cConfiguracionDocumentoIngreso = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If
    End Sub

    '' Proceso que genera los permisos de acceso a la página web
    Private Sub ValidaPermisos()
        ' Checks the current user and session role against a fixed set of permission arguments.
        ' Without access the user is redirected to an invalid-access page; otherwise New, Accept
        ' and Delete are shown according to one extra argument each. On postbacks a cookie is
        ' removed through cSeguridad before the check.
        Dim cSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            cSeguridad.EliminaCookie(Page)
        End If

        If cSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdNuevo.Visible = cSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13, 7)
            ' Accept is visible when its own permission or the New permission is granted, so a
            ' user who can add a line can always submit it.
            cmdAceptar.Visible = cSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13, 9) Or cmdNuevo.Visible
            cmdBorrar.Visible = cSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13, 8)
        End If
        cSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Shows the adjustment-reason list and its label, fills the list from MotivoAjuste_Class and
    ''' shows grid column 8. Page_Load calls it only for the same sub-project for which
    ''' AsignaPropiedades copies the selected reason into the observation.
    ''' </summary>
    Private Sub LlenaComboMotivoAjuste()
        Dim cMotivoAjuste As New MotivoAjuste_Class

        ddlIDMotivoAjuste.Visible = True
        lblMotivoAjuste.Visible = True
        cMotivoAjuste.CargaComboDB(ddlIDMotivoAjuste)
        DGDatos.Columns(8).Visible = True
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. Only the first request loads the header, applies
    ''' the add-mode field configuration, binds the grid and sets up the sub-project list; on
    ''' postbacks these controls keep their state through ViewState. InicializaForma must come
    ''' before IniciaCamposGrid and refreshGrid, which read the IDs it writes.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            InicializaForma()
            IniciaCamposGrid(TipoInicia.Agrega)
            refreshGrid()

            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)

            If Common_Class.ObtieneSubProyecto(Session("Cia")) = "welvotor" Then
                LlenaComboMotivoAjuste()
            Else
                ddlIDMotivoAjuste.Visible = False
                lblMotivoAjuste.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates before saving: the ordered quantity and the line number must be numeric, and boxes
    ''' per set and units per box must be numeric or empty. Each non-empty date must pass
    ''' ValidaFecha, tested as invoice, expiry and manufacture dates, and only the first failure is
    ''' reported. After a save with no error it runs the New handler to clear the form and reapply
    ''' the add-mode configuration.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim bFechaDocto As Boolean = True
        Dim bFechaDetalleCaducidad As Boolean = True
        Dim bFechaDetalleFabricacion As Boolean = True

        If IsNumeric(txtCantidadPedida.Text) AndAlso IsNumeric(txtDetalleIngreso.Text) AndAlso (txtCajaXConjunto.Text = Nothing OrElse IsNumeric(txtCajaXConjunto.Text)) AndAlso (txtUnidadXCaja.Text = Nothing OrElse IsNumeric(txtUnidadXCaja.Text)) Then
            If txtFechaFactura.Text <> Nothing Then bFechaDocto = ValidaFecha(txtFechaFactura.Text.Trim)
            If txtFechaCaducidad.Text <> Nothing Then bFechaDetalleCaducidad = ValidaFecha(txtFechaCaducidad.Text.Trim)
            If txtFechaFabricacion.Text <> Nothing Then bFechaDetalleFabricacion = ValidaFecha(txtFechaFabricacion.Text.Trim)

            If bFechaDocto Then
                If bFechaDetalleCaducidad Then
                    If bFechaDetalleFabricacion Then
                        Agrega()

                        ' bErrAgrega is only ever set to True within a request, so this relies on
                        ' each request starting with a new page instance.
                        If Not bErrAgrega Then cmdNuevo_ServerClick(sender, e)
                    Else
                        Common_Class.DisplayError(Me, "El formato de la fecha de fabricacion es incorrecto", False)
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecto", False)
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de la factura es incorrecto", False)
            End If
        Else
            ' The message depends on which check failed. Example: quantity "5" with line number
            ' "abc" gives the message about the line number and box counts, while a non-numeric
            ' quantity gives the quantity message whatever the other fields hold.
            Common_Class.DisplayError(Me, IIf(IsNumeric(txtCantidadPedida.Text), "El detalle, las cajas por conjunto y las unidades por caja deben ser numéricos.", "La cantidad debe ser numérica."), False)
        End If
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' Clears the form and reapplies the add-mode configuration so defaults and editability fit a
    ''' new line; cmdAceptar_ServerClick also calls it after a successful save.
    ''' </summary>
    Private Sub cmdNuevo_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.ServerClick
        resetCampos()
        IniciaCamposGrid(TipoInicia.Agrega)
    End Sub

    ''' <summary>
    ''' Switches to modify mode: relabels the accept button, locks the line number because it
    ''' identifies the line, and applies the Modificable rules. refreshCampos runs last, so the
    ''' stored values replace anything set by the configuration step.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        cmdAceptar.Value = "Modificar"
        Common_Class.NoEditable(txtDetalleIngreso)

        IniciaCamposGrid(TipoInicia.Modifica)
        refreshCampos()
    End Sub

    ''' <summary>
    ''' The form is reset, which clears the selection, before the new page is bound, so no line from
    ''' the previous page stays loaded for editing.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        resetCampos()
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Totals are built during a single bind: the header zeroes the four total boxes, each data row
    ''' adds to them through CeldaGrid, and the footer writes the rounded totals and the row count.
    ''' This depends on the grid raising the header first, then the items, then the footer. With
    ''' paging on, only the current page's rows are bound, so the totals cover that page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0

                DGDatosCeldas(e)
            Case ListItemType.Item, ListItemType.AlternatingItem
                CeldaGrid(e)
                DGDatosCeldas(e)

            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
                e.Item.Cells(3).Text = "Total: "

                e.Item.Cells(4).Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES)
                e.Item.Cells(5).Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES)
                e.Item.Cells(6).Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES)
                e.Item.Cells(7).Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES)

                Me.DGDatosCeldas(e)

        End Select
    End Sub

    ''' <summary>
    ''' Turns paging on or off and rebinds; the sort stored in ViewState is kept because the
    ''' parameterless refreshGrid reads it.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

End Class
