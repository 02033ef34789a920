''' <summary>
''' Shows an acknowledgment-of-receipt report for one income document named in the query string, in
''' a DataGrid with a per-user column layout and footer totals. Permissions are checked on every
''' request. On the first request the page fills the header fields from the document, finds a
''' reception (current table first, then the historical one) and binds the grid; changing the
''' reception in the drop-down rebinds only the grid. Text boxes carry state between steps:
''' txtVigente picks the current or historical query, txtIDRecepcion holds the chosen reception, and
''' the txtTotal boxes gather column sums while rows bind. Column numbers 9 to 14 and the saved view
''' positions must match the grid's column layout.
''' </summary>
Public Class ent_ReporteAcuseReciboXDocto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms necesita esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Compared with the numeric "Tipo" query-string value in refreshGrid: 0 selects the
    ''' per-reception queries, and any other number selects the total query.
    ''' </summary>
    Private Enum Tipo
        PorRecibo = 0
        PorTotalidad = 1
    End Enum
    ''' <summary>
    ''' Reads the saved view rows for the current user and report name, which Page_Load sets to the
    ''' page path, and shows or hides each grid column by its stored position. When no view is
    ''' saved, it instead fills txtPosiciones and txtNombreColumnas through ConcatenaCadena with a
    ''' comma separator, using every column index and header text in grid order.
    ''' </summary>
    Private Sub VistaReporte()
        Dim ovdsReporte As Data.DataSet
        Dim otblReporte As Data.DataTable
        Dim orowReporte As Data.DataRow
        Dim oReporte As New VistaReporte_Class
        Dim i As Integer = 0

        oReporte.IDUsuario = User.Identity.Name.Trim
        oReporte.NombreReporte = txtNombreReporte.Text.Trim

        ovdsReporte = oReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        ' Runs before DataBind, so each user's saved visibility is set on the columns before the
        ' grid binds.
        If Not oReporte.Err Then
            '	Se obtiene la información
            otblReporte = ovdsReporte.Tables(0)

            '	Revisa que el comando halla tenido datos
            If otblReporte.Rows.Count > 0 Then
                '	si hubiera registros carga los controles
                For Each orowReporte In otblReporte.Rows
                    ' Posicion is used directly as an index into DGDatos.Columns, so stored
                    ' positions must lie between 0 and the grid's column count minus one.
                    oReporte.Posicion = CInt(otblReporte.Rows(i).Item("Posicion"))
                    oReporte.Visible = CStr(otblReporte.Rows(i).Item("Visible"))
                    ' Only the exact text "SI" shows a column; any other value, including "si" or
                    ' "NO", hides it.
                    If oReporte.Visible = "SI" Then
                        DGDatos.Columns(oReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(oReporte.Posicion).Visible = False
                    End If
                    i += 1
                Next
            Else
                '	No se hay ningun registro con esa vista
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                ' Every column is listed, visible or not, so the two lists keep the grid's full
                ' order.
                For i = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(i), ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim, ",")
                Next
            End If
        Else
            Common_Class.DisplayError(Me, oReporte.ErrorStr, False)
        End If

        '	Limpia el objeto
        oReporte = Nothing

        ' The dataset and table are disposed once the view has been applied; nothing from them is
        ' kept for later postbacks.
        If Not ovdsReporte Is Nothing Then
            ovdsReporte.Dispose()
            ovdsReporte = Nothing
        End If

        If Not otblReporte Is Nothing Then
            otblReporte.Dispose()
            otblReporte = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Loads the report rows for the document in the query string and binds them. Tipo 0 with
    ''' txtVigente "SI" runs the current-reception query. Tipo 0 with any other txtVigente runs the
    ''' historical query for the reception chosen in ddlIDRecepcion. Any other Tipo runs the total
    ''' query. RecepcionDoctoIngreso must already have set txtVigente and the drop-down.
    ''' </summary>
    Private Sub refreshGrid()
        Dim ovds As Data.DataSet
        Dim ods As New DocumentoIngreso_Class

        ods.IDDocumentoIngreso = Me.Page.Request.QueryString.Get("IDDocumento").Trim

        ' Both IDDocumento and Tipo must be present in the query string, because their values are
        ' trimmed before use. A value of "1" converts to 1 and takes the total branch.
        If CDbl(Me.Page.Request.QueryString.Get("Tipo").Trim) = Tipo.PorRecibo Then  'Por Recibo
            If txtVigente.Text = "SI" Then
                ovds = ods.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaAcuseReciboVigente)
            Else
                ' Only the historical query takes its reception id from the drop-down.
                ods.IDRecepcionTransporte = ddlIDRecepcion.SelectedValue
                ovds = ods.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaAcuseReciboHistorico)
            End If
        Else    'Por Totalidad
            ovds = ods.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaAcuseReciboTotal)
        End If

        If ods.Err Then
            Common_Class.DisplayError(Me, ods.ErrorStr, False)
        Else
            ' VistaReporte must run before DataBind because the footer handler reads the
            ' visibility of Columns(9) to (14) while the grid binds.
            cmdConfiguracion.Disabled = False
            VistaReporte()
            DGDatos.DataSource = ovds
            DGDatos.DataBind()
        End If

        ' The timestamp is refreshed even when the query fails.
        lblTimeStamp.Text = Now.ToString

        '	Libera los recursos
        ods = Nothing
        If Not ovds Is Nothing Then
            ovds.Dispose()
            ovds = Nothing
        End If
    End Sub

    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' An empty DataGrid cell renders as "&nbsp;", so the check skips blank values before CDbl.
        ' Totals live in text boxes and build up row by row. Each addend is rounded to nDECIMALES
        ' before adding; with nDECIMALES at 2, a running 3.14 plus a cell of 2.718 gives 3.14 +
        ' 2.72 = 5.86. Cells 9 to 14 must match the grid's column order.
        If e.Item.Cells(9).Text <> "&nbsp;" Then
            ' The Double sum is turned back into text with the current culture, and CDbl reads it
            ' the same way on the next row; any non-blank cell must therefore be numeric.
            txtTotalCantidadImportada.Text = System.Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        End If
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            txtTotalCantidadPedida.Text = System.Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            txtTotalCantidadRecibida.Text = System.Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If
        If e.Item.Cells(12).Text <> "&nbsp;" Then
            txtTotalCantidadAduana.Text = System.Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)
        End If
        If e.Item.Cells(13).Text <> "&nbsp;" Then
            txtTotalPeso.Text = System.Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)
        End If
        If e.Item.Cells(14).Text <> "&nbsp;" Then
            txtTotalVolumen.Text = System.Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + System.Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES)
        End If

    End Sub

    ''' <summary>
    ''' Reads FechaHoraMaximoRecibo for the document in txtIDDocumento into txtFechaRecibo. On error
    ''' the box keeps its previous text.
    ''' </summary>
    Private Sub TransDetalleIngreso()
        Dim oTrans As New TransDetalleIngreso_Class
        Dim cstrFechaSalida As String

        oTrans.IDDocumentoIngreso = txtIDDocumento.Text.Trim
        cstrFechaSalida = oTrans.FechaHoraMaximoRecibo

        If oTrans.Err Then
            Common_Class.DisplayError(Me, oTrans.ErrorStr, False)
        Else
            txtFechaRecibo.Text = cstrFechaSalida
        End If
        oTrans = Nothing

    End Sub

    ''' <summary>
    ''' Fallback for documents with no current reception rows. It counts the historical rows, and
    ''' only when there are any does it order them by IDRecepcionTransporte descending before
    ''' selecting. It then marks txtVigente "NO", copies the loaded reception id, fills and selects
    ''' the drop-down, and loads the receipt date. With zero rows nothing on the page changes.
    ''' </summary>
    Private Sub HistRecepcionDoctoIngreso()

        Dim ocolHistRecepcionDoctoIngresos As New HistRecepcionDoctoIngreso_Class
        Dim cdblCantidadRegistros As Double

        ocolHistRecepcionDoctoIngresos.IDDocumentoIngreso = txtIDDocumento.Text.Trim

        '   Cuenta los documentos existentes
        cdblCantidadRegistros = ocolHistRecepcionDoctoIngresos.CuentaPorCondicion(HistRecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorDoctoIngreso)

        If ocolHistRecepcionDoctoIngresos.Err Then
            Common_Class.DisplayError(Me, ocolHistRecepcionDoctoIngresos.ErrorStr, False)
        Else
            '   Si hay documentos, toma la última recepción
            If cdblCantidadRegistros > 0 Then
                ocolHistRecepcionDoctoIngresos.CampoOrdena = "IDRecepcionTransporte"
                ocolHistRecepcionDoctoIngresos.TipoOrdena = "Desc"
                ocolHistRecepcionDoctoIngresos.SeleccionaProceso(HistRecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
                If ocolHistRecepcionDoctoIngresos.Err Then
                    Common_Class.DisplayError(Me, ocolHistRecepcionDoctoIngresos.ErrorStr, False)
                Else
                    '   Proceso para llenar el combo de recepciones
                    txtVigente.Text = "NO"
                    ' The id is stored before the combo is filled so it can be selected once the
                    ' list exists.
                    txtIDRecepcion.Text = ocolHistRecepcionDoctoIngresos.IDRecepcionTransporte
                    ocolHistRecepcionDoctoIngresos.CargaComboDB(ddlIDRecepcion)
                    If ocolHistRecepcionDoctoIngresos.Err Then
                        Common_Class.DisplayError(Me, ocolHistRecepcionDoctoIngresos.ErrorStr, False)
                    Else
                        ' The selected value must be one of the items CargaComboDB loaded; a
                        ' DropDownList rejects a value that is not in its list.
                        ddlIDRecepcion.SelectedValue = txtIDRecepcion.Text.Trim
                        TransDetalleIngreso()
                    End If
                End If
            End If
        End If

        ocolHistRecepcionDoctoIngresos = Nothing

    End Sub

    ''' <summary>
    ''' Chooses the reception to show. If the current reception table has rows for the document,
    ''' they are used and txtVigente becomes "SI". Otherwise HistRecepcionDoctoIngreso is used.
    ''' refreshGrid later reads txtVigente to choose its query.
    ''' </summary>
    Private Sub RecepcionDoctoIngreso()
        Dim ocolRecepcionDoctoIngresos As New RecepcionDoctoIngreso_Class
        Dim cdblCantidadRegistros As Double

        ocolRecepcionDoctoIngresos.IDDocumentoIngreso = txtIDDocumento.Text.Trim

        '   Cuenta los documentos existentes
        cdblCantidadRegistros = ocolRecepcionDoctoIngresos.CuentaPorCondicion(RecepcionDoctoIngreso_Class.OpcionCuenta.CuentaPorDoctoIngreso)

        If ocolRecepcionDoctoIngresos.Err Then
            Common_Class.DisplayError(Me, ocolRecepcionDoctoIngresos.ErrorStr, False)
        Else
            '   Si hay documentos, toma la última recepción
            If cdblCantidadRegistros > 0 Then
                ' Unlike the historical path, no sort order is set before this select.
                ocolRecepcionDoctoIngresos.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
                If ocolRecepcionDoctoIngresos.Err Then
                    Common_Class.DisplayError(Me, ocolRecepcionDoctoIngresos.ErrorStr, False)
                Else
                    '   Proceso para llenar el combo de recepciones
                    txtVigente.Text = "SI"
                    txtIDRecepcion.Text = ocolRecepcionDoctoIngresos.IDRecepcionTransporte
                    ocolRecepcionDoctoIngresos.CargaComboDB(ddlIDRecepcion)
                    If ocolRecepcionDoctoIngresos.Err Then
                        Common_Class.DisplayError(Me, ocolRecepcionDoctoIngresos.ErrorStr, False)
                    Else
                        ddlIDRecepcion.SelectedValue = txtIDRecepcion.Text.Trim
                        TransDetalleIngreso()
                    End If
                End If
            Else
                '   Si no, toma la última recepción de la tabla histórica de recepciones
                HistRecepcionDoctoIngreso()
            End If
        End If

        ocolRecepcionDoctoIngresos = Nothing
    End Sub

    ''' <summary>
    ''' Loads the document by its IDDocumento key and copies its warehouse, company, reference,
    ''' origin and destination into the header boxes. Origin and destination names are looked up by
    ''' id through readIndex. Reception loading runs only after a successful document load, because
    ''' RecepcionDoctoIngreso reads the txtIDDocumento value set here.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oDocumentoIngreso As New DocumentoIngreso_Class

        oDocumentoIngreso.IDDocumentoIngreso = Me.Page.Request.QueryString.Get("IDDocumento").Trim
        oDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If oDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, oDocumentoIngreso.ErrorStr, False)
        Else
            txtIDBodega.Text = oDocumentoIngreso.IDBodega
            txtNombreBodega.Text = oDocumentoIngreso.NombreBodega
            txtCompaniaID.Text = oDocumentoIngreso.IDCompania
            txtCompaniaDesc.Text = oDocumentoIngreso.NombreCompania
            txtIDDocumento.Text = oDocumentoIngreso.IDDocumentoIngreso
            txtDocumentoReferencia.Text = oDocumentoIngreso.DocumentoReferencia
            txtIDOrigen.Text = oDocumentoIngreso.IDOrigen
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
            txtIDDestino.Text = oDocumentoIngreso.IDDestino
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)

            '	Carga la recepción
            RecepcionDoctoIngreso()

        End If
        oDocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' The order matters: IniciaCamposGrid sets txtVigente and the selected reception that
    ''' refreshGrid then reads.
    ''' </summary>
    Private Sub Inicializa()
        IniciaCamposGrid()
        refreshGrid()
    End Sub


    ''' <summary>
    ''' On postbacks EliminaCookie runs first. Valida then checks the user name and session role
    ''' with the fixed arguments 1, 2, 31 and 5, and a rejected user is redirected to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As Seguridad_Class

        oSeguridad = New Seguridad_Class

        If Me.Page.IsPostBack = True Then
            oSeguridad.EliminaCookie(Me.Page)
        End If
        ' If Session("Rol") holds nothing, CInt turns it into a role of 0.
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 31, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        oSeguridad = Nothing
    End Sub


    ''' <summary>
    ''' Permission checks run on every request before anything else. The header and grid are loaded
    ''' only on the first request; later rebinds come from the drop-down handler.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página

        '   Función preliminar para validar al usuario
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The page path becomes the report name, so the saved column view is keyed by user and
            ' page path.
            txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString
            Inicializa()
        End If

    End Sub

    ''' <summary>
    ''' The header is bound before any data row, so resetting the totals to 0 there makes each bind
    ''' start from zero. Data and alternating rows add their values through CeldaGrid, and the
    ''' footer writes the row count and the rounded totals.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case Web.UI.WebControls.ListItemType.Header
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0
            Case Web.UI.WebControls.ListItemType.Item
                CeldaGrid(e)
            Case Web.UI.WebControls.ListItemType.AlternatingItem
                CeldaGrid(e)
            Case Web.UI.WebControls.ListItemType.Footer
                ' Items holds only data rows, so 12 bound rows show "Registros: 12".
                e.Item.Cells(5).Text = "Registros: " & DGDatos.Items.Count.ToString
                ' The "Total: " label appears only when at least one of the six total columns is
                ' visible.
                If DGDatos.Columns(9).Visible Or DGDatos.Columns(10).Visible Or DGDatos.Columns(11).Visible Or DGDatos.Columns(12).Visible Or DGDatos.Columns(13).Visible Or DGDatos.Columns(14).Visible Then
                    e.Item.Cells(6).Text = "Total: "
                End If
                e.Item.Cells(9).Text = System.Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES)
                e.Item.Cells(10).Text = System.Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES)
                e.Item.Cells(11).Text = System.Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES)
                e.Item.Cells(12).Text = System.Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES)
                e.Item.Cells(13).Text = System.Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES)
                e.Item.Cells(14).Text = System.Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES)
        End Select
    End Sub

    ''' <summary>
    ''' Only the grid is rebuilt here. The header fields and txtVigente keep their first-load
    ''' values, so the current or historical choice made then still applies.
    ''' </summary>
    Private Sub ddlIDRecepcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlIDRecepcion.SelectedIndexChanged
        refreshGrid()
    End Sub
End Class
