''' <summary>
''' Maintains the detail lines of one inbound document, identified by the query string or, failing
''' that, by a per-user stored value, and lets the user add, modify and delete them against a
''' DataGrid. On the first request Page_Load checks permissions, fills the header fields through
''' InicializaForma, applies the per-field configuration through IniciaCamposGrid and binds the grid
''' through refreshGrid. Selecting a row switches to modify mode: the configuration is reapplied
''' with its Modificable flag and refreshCampos loads that row into the text boxes. Aceptar then
''' saves through Agrega, which inserts or updates depending on DGDatos.SelectedIndex, the single
''' switch between add and modify used throughout the page. The chosen sort order lives in ViewState
''' and lblSort, so every later refresh keeps it.
''' </summary>
Public Class ent_CreaIngresoDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtDocto As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled from the document header by InicializaForma and read by IniciaCamposGrid to pick the
    ''' field configuration, and by cmdRecibe, which converts it with CLng.
    ''' </summary>
    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoIngresoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoIngreso As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the product of the line being edited; AsignaPropiedades trims it before it is saved.
    ''' </summary>
    Protected WithEvents txtProductoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProductoDesc As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Shows the line state; for a new line InicializaForma always sets it to
    ''' EstadoIngreso.PorRecibir.
    ''' </summary>
    Protected WithEvents txtEdoIngresoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEdoIngresoDesc As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Line number of the detail: MaxDetalle suggests the next free value in add mode, and it is
    ''' locked while a row is selected so an update cannot change the key; AsignaPropiedades
    ''' converts it with CLng, so it must hold a number.
    ''' </summary>
    Protected WithEvents txtDetalleIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLoteFabricante As System.Web.UI.WebControls.Label
    Protected WithEvents txtLoteFabricante As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblLoteProveedor As System.Web.UI.WebControls.Label
    Protected WithEvents txtLoteProveedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFacturaOriginal As System.Web.UI.WebControls.Label
    Protected WithEvents txtFacturaOriginal As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNumeroPartidaOriginal As System.Web.UI.WebControls.Label
    Protected WithEvents txtNumeroPartidaOriginal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCosto As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblObservacion As System.Web.UI.WebControls.Label
    Protected WithEvents txtObs As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Cell 0 of each row holds IDDetalleIngreso, which Elimina and refreshCampos read from the
    ''' selected item to locate the record.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Remembers the last sort expression clicked, so a second click on the same column can flip
    ''' the direction to descending.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the signed-in user name, which is the owner key for the values written by
    ''' EscribeValores and read by ObtieneValores.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNuevo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRecibe As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtCantidadImportada As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadRecibida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadAduana As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaCaducidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFechaCaducidad As System.Web.UI.WebControls.Label
    Protected WithEvents txtCantidadPedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblCosto As System.Web.UI.WebControls.Label
    Protected WithEvents txtFechaFactura As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblFechaFactura As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Toggles grid paging; refreshGrid re-enables it on every bind.
    ''' </summary>
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    'Se declara los estados posibles de un documento de Ingreso
    Private Enum EstadoIngreso
        ''' <summary>
        ''' New lines are always saved with this state, and the form shows it while adding.
        ''' </summary>
        PorRecibir = 1 'Recepcion Completa (Importado)
        RecibidoParcial = 2 'Recepcion Parcial
        ''' <summary>
        ''' When the header is already in this state, adding a line moves it back to RecibidoParcial
        ''' (see DocumentoIngreso).
        ''' </summary>
        Recibido = 3 'Recepcion Terminada (Recibido)
    End Enum

    ''' <summary>
    ''' Tells IniciaCamposGrid whether to apply the Editable flag and default values (Agrega) or
    ''' only the Modificable flag (Modifica).
    ''' </summary>
    Private Enum TipoInicia
        Agrega = 0
        Modifica = 1
    End Enum

    ''' <summary>
    ''' Persists the current document id for this user, so a later request without the query string
    ''' can recover it through ObtieneValores.
    ''' </summary>
    Private Sub EscribeValores()

        Dim VariablesPC As New VariablesPC_Class
        ' The key is the page path plus ".IDDocumento"; for a path "/a/p.aspx" the key is
        ' "/a/p.aspx.IDDocumento", which ObtieneValores must build identically.
        Call VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDocumento", txtDocto.Text)
        If VariablesPC.Err() Then
            Call Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the grid with the lines of the current document, using the default order or the
    ''' order last chosen through the sort overload.
    ''' </summary>
    Private Sub refreshGrid()

        Dim oDsDetalleIngreso As System.Data.DataSet
        Dim DetalleIngreso As New DetalleIngreso_Class

        DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        DetalleIngreso.CampoOrdena = "IDDocumentoIngreso, IDDetalleIngreso"
        DetalleIngreso.TipoOrdena = "ASC"
        ' ViewState is set only by refreshGrid(String), so after the first header click every
        ' paging, save or delete refresh keeps the user's order and direction.
        If ViewState("CampoOrdena") IsNot Nothing Then
            DetalleIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            DetalleIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        oDsDetalleIngreso = DetalleIngreso.Selecciona()
        If DetalleIngreso.Err() Then
            Call Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
        Else

            DGDatos.DataSource = oDsDetalleIngreso
            ' If binding fails, for example because CurrentPageIndex points past the last page
            ' after rows were removed, the grid falls back to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch Exc As Exception

                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()

            End Try

            ' The document id is persisted only when the current page has rows; an empty result is
            ' rebound with no source so the grid renders empty.
            If DGDatos.Items.Count > 0 Then
                Call EscribeValores()
            Else

                DGDatos.DataSource = Nothing
                DGDatos.DataBind()

            End If

        End If

        DetalleIngreso = Nothing

        ' The dataset is released whether or not the query failed; it stays Nothing if Selecciona
        ' returned nothing.
        If Not oDsDetalleIngreso Is Nothing Then
            oDsDetalleIngreso.Dispose()
            oDsDetalleIngreso = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the grid sorted by the clicked column, toggling direction on repeated clicks and
    ''' saving the choice for later refreshes.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim oDsDetalleIngreso As System.Data.DataSet
        Dim DetalleIngreso As New DetalleIngreso_Class

        ' The product column is qualified with the alias "DI" before it is passed on; every other
        ' sort expression is used as given.
        Select Case _CampoOrdena
            Case "IDProducto"
                DetalleIngreso.CampoOrdena = "DI.IDProducto"
            Case Else
                DetalleIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' The raw expression, not the mapped one, is kept in lblSort: clicking IDProducto once
        ' gives DI.IDProducto ASC and stores "IDProducto"; a second click matches, clears lblSort
        ' and gives DESC; a third click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            DetalleIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            DetalleIngreso.TipoOrdena = "ASC"
        End If
        ' Stores the mapped column and direction so that the parameterless refreshGrid reuses
        ' them.
        ViewState("CampoOrdena") = DetalleIngreso.CampoOrdena
        ViewState("TipoOrdena") = DetalleIngreso.TipoOrdena

        DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        oDsDetalleIngreso = DetalleIngreso.Selecciona()
        If DetalleIngreso.Err() Then
            Call Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
        Else

            DGDatos.DataSource = oDsDetalleIngreso
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch Exc As Exception

                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()

            End Try

            If DGDatos.Items.Count > 0 Then
                Call EscribeValores()
            Else

                DGDatos.DataSource = Nothing
                DGDatos.DataBind()

            End If

        End If

        DetalleIngreso = Nothing

        If Not oDsDetalleIngreso Is Nothing Then
            oDsDetalleIngreso.Dispose()
            oDsDetalleIngreso = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Suggests the next line number as the highest existing one plus one; for example, Maximo
    ''' returning 4 puts 5 in txtDetalleIngreso, and on error the field is left unchanged.
    ''' </summary>
    Private Sub MaxDetalle()

        Dim lngMaxID As Long
        Dim DetalleIngreso As New DetalleIngreso_Class

        DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        lngMaxID = DetalleIngreso.Maximo()
        If Not DetalleIngreso.Err() Then
            txtDetalleIngreso.Text = lngMaxID + 1
        Else
            Call Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
        End If

        DetalleIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Reads back the document id saved by EscribeValores for the same user and page path.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim VariablesPC As New VariablesPC_Class

        txtDocto.Text = VariablesPC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDocumento")
        VariablesPC = Nothing

    End Sub

    ''' <summary>
    ''' Fills the header fields for the current document, shows the PorRecibir state and suggests
    ''' the next line number; resetCampos calls it as well, so clearing the form also restores these
    ''' values.
    ''' </summary>
    Private Sub InicializaForma()

        Dim DocumentoIngreso As New DocumentoIngreso_Class

        'Cuando se presiona aceptar, automaticamente carga los datos de la pagina anterior (Factura de Entrada) por el query string
        'Pero si refresca la pagina da click derecho y refresh, entra y no toma en cuenta los valores del query string
        'Es por eso que se escribio esta linea de codigo.
        txtDocto.Text = Trim(Page.Request.QueryString.Get("IDDocumentoIngreso"))
        ' A missing or blank query string value falls back to the stored per-user value, so
        ' lblUsuario must already be set before this runs.
        If txtDocto.Text.Trim = Nothing Then Call ObtieneValores()

        ' The local variable declared above shares its name with the DocumentoIngreso function,
        ' which it hides within this method.
        DocumentoIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If DocumentoIngreso.Err() Then
            Call Common_Class.DisplayError(Me, DocumentoIngreso.ErrorStr, False)
        Else

            txtDocto.Text = DocumentoIngreso.IDDocumentoIngreso
            txtBodegaID.Text = DocumentoIngreso.IDBodega
            txtNombreBodega.Text = DocumentoIngreso.NombreBodega
            txtCompaniaID.Text = DocumentoIngreso.IDCompania
            txtCompaniaDesc.Text = DocumentoIngreso.NombreCompania
            txtTipoIngresoID.Text = DocumentoIngreso.IDTipoIngreso
            txtNombreTipoIngreso.Text = DocumentoIngreso.NombreTipoIngreso

            ' The displayed state always matches the value AsignaPropiedades writes for new lines.
            txtEdoIngresoID.Text = EstadoIngreso.PorRecibir
            txtEdoIngresoDesc.Text = EntidadC_Class.readIndex(EstadoIngreso.PorRecibir, EntidadC_Class.Entidad.EstadoIngreso)

            Call MaxDetalle()

        End If

        DocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Clears every line field and returns the page to add mode; the header fields and the
    ''' suggested line number are then reloaded by InicializaForma.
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

        ' The line number is editable again because add mode needs a new key.
        Call Common_Class.Editable(txtDetalleIngreso)

        ' A SelectedIndex of -1 is what Agrega and AsignaPropiedades test to take the insert path,
        ' so this must be reset before the next save.
        DGDatos.SelectedIndex = -1
        cmdAceptar.Value = "Aceptar"
        ' Borrar stays disabled until refreshCampos loads a selected row.
        cmdBorrar.Disabled = True

        'Regresa todas los campos a su estado original
        Call InicializaForma()

    End Sub

    ''' <summary>
    ''' Deletes the selected line, then clears the form and rebinds the grid; a row must be
    ''' selected, since the key comes from the selected item.
    ''' </summary>
    Private Sub Elimina()

        Dim DetalleIngreso As New DetalleIngreso_Class

        DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        ' The line key is read from the first grid cell, not from txtDetalleIngreso.
        DetalleIngreso.IDDetalleIngreso = CLng(DGDatos.SelectedItem.Cells(0).Text)
        DetalleIngreso.Elimina()
        If DetalleIngreso.Err() Then
            Call Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
        Else

            ' Resetting first clears the selection, so the refresh that follows and the next save
            ' run in add mode.
            Call resetCampos()
            Call refreshGrid()

            Call Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)

        End If

        DetalleIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Copies the form into the given detail object, for both insert and update.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _DetalleIngreso As DetalleIngreso_Class)

        _DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        ' CLng throws if txtDetalleIngreso is empty or not numeric.
        _DetalleIngreso.IDDetalleIngreso = CLng(txtDetalleIngreso.Text)
        _DetalleIngreso.IDCompania = txtCompaniaID.Text
        _DetalleIngreso.IDProducto = Trim(txtProductoID.Text)
        ' Every save writes PorRecibir as the line state, regardless of the state shown in the
        ' form.
        _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir
        _DetalleIngreso.LoteFabricante = Trim(txtLoteFabricante.Text)
        _DetalleIngreso.LoteProveedor = Trim(txtLoteProveedor.Text)
        _DetalleIngreso.FacturaOriginal = Trim(txtFacturaOriginal.Text)
        _DetalleIngreso.NumeroPartidaOriginal = SSi(txtNumeroPartidaOriginal.Text, Nothing, txtNumeroPartidaOriginal.Text)
        ' Dates are assigned only when text was entered, so empty date fields leave the object's
        ' defaults untouched; the formats have already been checked by cmdAceptar_ServerClick.
        If txtFechaFactura.Text <> Nothing Then _DetalleIngreso.FechaFactura = ConvierteFecha(txtFechaFactura.Text)
        If txtFechaCaducidad.Text <> Nothing Then _DetalleIngreso.FechaCaducidad = ConvierteFecha(txtFechaCaducidad.Text)
        _DetalleIngreso.CantidadPedida = txtCantidadPedida.Text
        _DetalleIngreso.Costo = SSi(txtCosto.Text, Nothing, txtCosto.Text)
        _DetalleIngreso.Observacion = BuscaEliminaCadena("'", txtObs.Text.Trim)
        _DetalleIngreso.Nota1 = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        _DetalleIngreso.Nota2 = BuscaEliminaCadena("'", txtNota2.Text.Trim)

        'Caso Agrega/ Actualiza la cantidad aduana
        If DGDatos.SelectedIndex <> -1 Then
            ' Received and customs quantities come from the form only when a row is selected; a
            ' new line always starts with all three quantities at zero, so only the requested
            ' quantity is captured on add.
            _DetalleIngreso.CantidadImportada = txtCantidadImportada.Text
            _DetalleIngreso.CantidadRecibida = txtCantidadRecibida.Text
            _DetalleIngreso.CantidadAduana = txtCantidadAduana.Text
        Else
            'Caso Agrega
            _DetalleIngreso.CantidadImportada = 0
            _DetalleIngreso.CantidadRecibida = 0
            _DetalleIngreso.CantidadAduana = 0
        End If

    End Sub

    ''' <summary>
    ''' Reloads the document header, moves it from Recibido back to RecibidoParcial when needed, and
    ''' saves it; it returns True only when the save succeeds and shows the error otherwise.
    ''' </summary>
    Private Function DocumentoIngreso() As Boolean
        Dim oDocumentoIngreso As New DocumentoIngreso_Class

        oDocumentoIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        oDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If oDocumentoIngreso.Err() Then
            Call Common_Class.DisplayError(Me, oDocumentoIngreso.ErrorStr, False)
            Return False
        Else
            ' A header at Recibido (3) becomes RecibidoParcial (2) once a new line is added;
            ' headers at PorRecibir (1) or RecibidoParcial (2) are saved unchanged.
            If oDocumentoIngreso.IDEstadoIngreso = EstadoIngreso.Recibido Then
                oDocumentoIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
            End If
            ' Modifica runs even when the state did not change.
            oDocumentoIngreso.Modifica()
            If Not oDocumentoIngreso.Err() Then
                Return True
            Else
                Call Common_Class.DisplayError(Me, oDocumentoIngreso.ErrorStr, False)
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Saves the form as a new line when no row is selected, or as an update of the selected row
    ''' otherwise, then rebinds the grid.
    ''' </summary>
    Private Sub Agrega()

        Dim DetalleIngreso As New DetalleIngreso_Class

        Call AsignaPropiedades(DetalleIngreso)

        If DGDatos.SelectedIndex = -1 Then

            ' After a successful insert only the line number is refreshed by MaxDetalle; the other
            ' fields keep their values for the next entry.
            DetalleIngreso.Agrega()

            If DetalleIngreso.Err() = False Then
                ' A header update failure shows its own message, but the inserted detail line is
                ' kept.
                If DocumentoIngreso() = True Then
                    Call MaxDetalle()
                End If
            End If

        Else
            DetalleIngreso.Modifica()
        End If

        ' This checks only the detail insert or update, not the header save done by
        ' DocumentoIngreso.
        If DetalleIngreso.Err() Then

            Call Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)

        Else

            ' Only updates show a confirmation; inserts rely on the refreshed grid.
            If DGDatos.SelectedIndex <> -1 Then
                Call Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)
            End If

            Call refreshGrid()

        End If

        DetalleIngreso = Nothing


    End Sub

    ''' <summary>
    ''' Loads the selected row into the form, showing zero numbers and unset dates as empty fields,
    ''' and enables Borrar.
    ''' </summary>
    Private Sub refreshCampos()

        Dim DetalleIngreso As New DetalleIngreso_Class
        ' A DateTime set to Nothing is DateTime.MinValue, which is used as the marker for an unset
        ' date.
        Dim dtNull As DateTime = Nothing

        DetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        DetalleIngreso.IDDetalleIngreso = CLng(DGDatos.SelectedItem.Cells(0).Text)
        DetalleIngreso.SeleccionaProceso()
        If DetalleIngreso.Err() Then
            Call Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
        Else

            txtDetalleIngreso.Text = DetalleIngreso.IDDetalleIngreso
            txtProductoID.Text = DetalleIngreso.IDProducto
            txtProductoDesc.Text = DetalleIngreso.NombreProducto
            txtEdoIngresoID.Text = DetalleIngreso.IDEstadoIngreso
            txtEdoIngresoDesc.Text = DetalleIngreso.NombreEstadoIngreso
            txtLoteFabricante.Text = DetalleIngreso.LoteFabricante
            txtLoteProveedor.Text = DetalleIngreso.LoteProveedor
            txtFacturaOriginal.Text = DetalleIngreso.FacturaOriginal
            ' IIf evaluates both branches, so ConvierteFecha on the following lines runs even for
            ' an unset date before its result is discarded.
            txtNumeroPartidaOriginal.Text = IIf(DetalleIngreso.NumeroPartidaOriginal = 0, Nothing, DetalleIngreso.NumeroPartidaOriginal)
            txtFechaFactura.Text = IIf(DetalleIngreso.FechaFactura = dtNull, Nothing, ConvierteFecha(DetalleIngreso.FechaFactura))
            txtFechaCaducidad.Text = IIf(DetalleIngreso.FechaCaducidad = dtNull, Nothing, ConvierteFecha(DetalleIngreso.FechaCaducidad))
            txtCantidadImportada.Text = DetalleIngreso.CantidadImportada
            txtCantidadPedida.Text = DetalleIngreso.CantidadPedida
            txtCantidadRecibida.Text = DetalleIngreso.CantidadRecibida
            txtCantidadAduana.Text = DetalleIngreso.CantidadAduana

            ' A cost of 0 is shown as blank, so saving an untouched blank cost goes back through
            ' SSi rather than writing a typed zero.
            txtCosto.Text = IIf(DetalleIngreso.Costo = 0, Nothing, DetalleIngreso.Costo)
            txtObs.Text = DetalleIngreso.Observacion
            txtNota1.Text = DetalleIngreso.Nota1
            txtNota2.Text = DetalleIngreso.Nota2

            cmdBorrar.Disabled = False

        End If

        DetalleIngreso = Nothing


    End Sub

    ''' <summary>
    ''' Builds a date from a default such as "Hoy,30,Dia", read with ObtieneSubCadena as a
    ''' condition, a count and a time unit; that example gives today plus 30 days.
    ''' </summary>
    Private Function ValorDefaultFecha(ByVal ValorDefault As String) As DateTime
        Dim Condicion As String
        Dim Num As String
        Dim UnidadTiempo As String
        Dim DateTemp As DateTime = Nothing

        ' If any of the three parts is empty, the method returns DateTime.MinValue.
        Condicion = ObtieneSubCadena(ValorDefault, ",")
        If Condicion <> Nothing Then
            Num = ObtieneSubCadena(ValorDefault, ",")
            If Num <> Nothing Then
                UnidadTiempo = ObtieneSubCadena(ValorDefault, ",")
                If UnidadTiempo <> Nothing Then
                    ' Only "Hoy" sets a base date; any other condition leaves DateTemp at
                    ' DateTime.MinValue, and the offset is added to that.
                    Select Case Condicion
                        Case "Hoy"
                            DateTemp = Date.Today
                    End Select
                    Select Case UnidadTiempo
                        Case "Dia"
                            ' CDbl throws if the count is not numeric; an unknown unit leaves the
                            ' base date unchanged.
                            DateTemp = DateAdd(DateInterval.Day, CDbl(Num), DateTemp)
                        Case "Mes"
                            ' DateAdd clamps to the end of the month, so 31 January plus 1 month
                            ' gives the last day of February.
                            DateTemp = DateAdd(DateInterval.Month, CDbl(Num), DateTemp)
                        Case "Anio"
                            DateTemp = DateAdd(DateInterval.Year, CDbl(Num), DateTemp)
                    End Select
                End If
            End If
        End If

        Return DateTemp

    End Function

    ''' <summary>
    ''' Puts the configured default value into the text box named by Campo; names not listed here
    ''' are ignored.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class)
        Dim str As String

        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "LoteFabricante"
                ' A default of "NULL" is first copied as text, then replaced by empty by the next
                ' line; any other value passes through unchanged.
                txtLoteFabricante.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtLoteFabricante.Text = "NULL" Then txtLoteFabricante.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

            Case "LoteProveedor"
                txtLoteProveedor.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtLoteProveedor.Text = "NULL" Then txtLoteProveedor.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

            Case "FacturaOriginal"
                txtFacturaOriginal.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtFacturaOriginal.Text = "NULL" Then txtFacturaOriginal.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

            Case "NumeroPartidaOriginal"
                txtNumeroPartidaOriginal.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtNumeroPartidaOriginal.Text = "NULL" Then txtNumeroPartidaOriginal.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

            Case "FechaFactura"
                str = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

                If str = "NULL" Then str = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                ' An empty date default leaves the field untouched and ends the method.
                If str = Nothing Then Exit Sub
                ' The DateTime result is converted to text using the current culture.
                txtFechaFactura.Text = ValorDefaultFecha(str)

            Case "FechaCaducidad"
                str = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If str = "NULL" Then str = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If str = Nothing Then Exit Sub
                txtFechaCaducidad.Text = ValorDefaultFecha(str)

            Case "Costo"
                txtCosto.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtCosto.Text = "NULL" Then txtCosto.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtObs.Text = "NULL" Then txtObs.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtNota1.Text = "NULL" Then txtNota1.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                If txtNota2.Text = "NULL" Then txtNota2.Text = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)

        End Select

    End Sub

    ''' <summary>
    ''' Maps a configured field name to its text box and makes it editable or read-only through
    ''' Common_Class.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class, ByVal bEditable As Boolean)

        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "LoteFabricante"
                If bEditable = True Then
                    Call Common_Class.Editable(txtLoteFabricante)
                Else
                    Call Common_Class.NoEditable(txtLoteFabricante)
                End If

            Case "LoteProveedor"
                If bEditable = True Then
                    Call Common_Class.Editable(txtLoteProveedor)
                Else
                    Call Common_Class.NoEditable(txtLoteProveedor)
                End If

            Case "FacturaOriginal"
                If bEditable = True Then
                    Call Common_Class.Editable(txtFacturaOriginal)
                Else
                    Call Common_Class.NoEditable(txtFacturaOriginal)
                End If

            Case "NumeroPartidaOriginal"
                If bEditable = True Then
                    Call Common_Class.Editable(txtNumeroPartidaOriginal)
                Else
                    Call Common_Class.NoEditable(txtNumeroPartidaOriginal)
                End If

            Case "FechaFactura"
                If bEditable = True Then
                    Call Common_Class.Editable(txtFechaFactura)
                Else
                    Call Common_Class.NoEditable(txtFechaFactura)
                End If

            Case "FechaCaducidad"
                If bEditable = True Then
                    Call Common_Class.Editable(txtFechaCaducidad)
                Else
                    Call Common_Class.NoEditable(txtFechaCaducidad)
                End If

            Case "Costo"
                If bEditable = True Then
                    Call Common_Class.Editable(txtCosto)
                Else
                    Call Common_Class.NoEditable(txtCosto)
                End If

            Case "Observacion"
                If bEditable = True Then
                    Call Common_Class.Editable(txtObs)
                Else
                    Call Common_Class.NoEditable(txtObs)
                End If

            Case "Nota1"
                If bEditable = True Then
                    Call Common_Class.Editable(txtNota1)
                Else
                    Call Common_Class.NoEditable(txtNota1)
                End If

            Case "Nota2"
                If bEditable = True Then
                    Call Common_Class.Editable(txtNota2)
                Else
                    Call Common_Class.NoEditable(txtNota2)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Shows or hides the label and input for a configured field.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class, ByVal bVisible As Boolean)

        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "LoteFabricante"
                lblLoteFabricante.Visible = bVisible
                txtLoteFabricante.Visible = bVisible

            Case "LoteProveedor"
                lblLoteProveedor.Visible = bVisible
                txtLoteProveedor.Visible = bVisible

            Case "FacturaOriginal"
                lblFacturaOriginal.Visible = bVisible
                txtFacturaOriginal.Visible = bVisible

            Case "NumeroPartidaOriginal"
                lblNumeroPartidaOriginal.Visible = bVisible
                ' Unlike the lot, invoice, observation and note fields, these four inputs stay
                ' visible and are only shrunk, so they are still rendered on the page.
                If bVisible = True Then
                    Call Common_Class.CambioTamano(txtNumeroPartidaOriginal, 22, 50)
                Else
                    Call Common_Class.CambioTamano(txtNumeroPartidaOriginal, 1, 1)
                End If

            Case "FechaFactura"
                lblFechaFactura.Visible = bVisible
                If bVisible = True Then
                    Call Common_Class.CambioTamano(txtFechaFactura, 22, 70)
                Else
                    Call Common_Class.CambioTamano(txtFechaFactura, 1, 1)
                End If

            Case "FechaCaducidad"
                lblFechaCaducidad.Visible = bVisible
                If bVisible = True Then
                    Call Common_Class.CambioTamano(txtFechaCaducidad, 22, 70)
                Else
                    Call Common_Class.CambioTamano(txtFechaCaducidad, 1, 1)
                End If

            Case "Costo"
                lblCosto.Visible = bVisible
                If bVisible = True Then
                    Call Common_Class.CambioTamano(txtCosto, 22, 50)
                Else
                    Call Common_Class.CambioTamano(txtCosto, 1, 1)
                End If

            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible

            Case "Nota1"
                lblNota1.Visible = bVisible
                txtNota1.Visible = bVisible

            Case "Nota2"
                lblNota2.Visible = bVisible
                txtNota2.Visible = bVisible

        End Select

    End Sub

    ''' <summary>
    ''' Applies the stored field configuration for this warehouse, the session company, the entry
    ''' type and the entity "DetalleIngreso": each row sets one field's visibility, its editability
    ''' and, in add mode, its default value.
    ''' </summary>
    Private Sub IniciaCamposGrid(ByVal iTipoInicia As Integer)

        Dim row As Integer
        Dim dsConfiguracionDocumentoIngreso As System.Data.DataSet
        Dim dtConfiguracionDocumentoIngreso As DataTable = Nothing
        Dim dwConfiguracionDocumentoIngreso As DataRow
        Dim ConfiguracionDocumentoIngreso As New ConfiguracionDocumentoIngreso_Class

        row = 0

        ConfiguracionDocumentoIngreso.IDBodega = txtBodegaID.Text
        ' The company comes from Session("Cia"), not from txtCompaniaID, so the header company
        ' does not affect which configuration is used.
        ConfiguracionDocumentoIngreso.IDCompania = Session("Cia")
        ConfiguracionDocumentoIngreso.IDTipoIngreso = txtTipoIngresoID.Text
        ConfiguracionDocumentoIngreso.Entidad = "DetalleIngreso"
        ' txtBodegaID and txtTipoIngresoID must already be filled by InicializaForma, or no
        ' configuration rows will match.
        dsConfiguracionDocumentoIngreso = ConfiguracionDocumentoIngreso.SeleccionaBuscaGeneral()
        If ConfiguracionDocumentoIngreso.Err() Then
            Call Common_Class.DisplayError(Me, ConfiguracionDocumentoIngreso.ErrorStr, False)
        Else

            dtConfiguracionDocumentoIngreso = dsConfiguracionDocumentoIngreso.Tables.Item(0)
            If dtConfiguracionDocumentoIngreso.Rows.Count > 0 Then 'No hay configuracion de campos, se toman los que estaban abierto hasta el momento
                ' The loop reads through the row counter rather than the loop variable; both walk
                ' the same rows in the same order.
                For Each dwConfiguracionDocumentoIngreso In dtConfiguracionDocumentoIngreso.Rows

                    ConfiguracionDocumentoIngreso.Campo = dtConfiguracionDocumentoIngreso.Rows(row).Item("Campo")
                    ConfiguracionDocumentoIngreso.Visible = dtConfiguracionDocumentoIngreso.Rows(row).Item("Visible")
                    ConfiguracionDocumentoIngreso.Editable = dtConfiguracionDocumentoIngreso.Rows(row).Item("Editable")
                    ConfiguracionDocumentoIngreso.Modificable = dtConfiguracionDocumentoIngreso.Rows(row).Item("Modificable")
                    ' A database null becomes Nothing, which makes the default-value check below
                    ' skip the field.
                    ConfiguracionDocumentoIngreso.ValorDefault = IIf(dtConfiguracionDocumentoIngreso.Rows(row).IsNull("ValorDefault"), Nothing, dtConfiguracionDocumentoIngreso.Rows(row).Item("ValorDefault"))

                    ' The comparison is exact: only "SI" shows a field, and any other value hides
                    ' it.
                    If ConfiguracionDocumentoIngreso.Visible = "SI" Then
                        Call VisibleCamposGrid(ConfiguracionDocumentoIngreso, True)

                        If iTipoInicia = TipoInicia.Agrega Then 'AGREGA
                            ' Only "NO" locks a field; any other value leaves it editable.
                            If ConfiguracionDocumentoIngreso.Editable = "NO" Then 'TOMA LOS VALORES DE NO EDITABLE CUANDO ES MODO AGREGA
                                Call EditableCamposGrid(ConfiguracionDocumentoIngreso, False)
                            Else 'TOMA LOS VALORES DE EDITABLE
                                Call EditableCamposGrid(ConfiguracionDocumentoIngreso, True)
                            End If

                            ' Defaults are applied only in add mode, so modify mode never
                            ' overwrites the values refreshCampos loads.
                            If ConfiguracionDocumentoIngreso.ValorDefault <> Nothing Then
                                Call ValorCamposGrid(ConfiguracionDocumentoIngreso)
                            End If

                        Else 'MODIFICA
                            If ConfiguracionDocumentoIngreso.Modificable = "NO" Then
                                Call EditableCamposGrid(ConfiguracionDocumentoIngreso, False)
                            Else
                                Call EditableCamposGrid(ConfiguracionDocumentoIngreso, True)
                            End If
                        End If

                    Else
                        Call VisibleCamposGrid(ConfiguracionDocumentoIngreso, False)
                    End If

                    row = row + 1

                Next
            End If

        End If

        ConfiguracionDocumentoIngreso = Nothing

        'Causa problemas en ShowModal Dialog en la pagina de EntradaConsulta. No borrar.
        If Not dsConfiguracionDocumentoIngreso Is Nothing Then
            dsConfiguracionDocumentoIngreso.Dispose()
            dsConfiguracionDocumentoIngreso = Nothing
        End If
        ' The table belongs to the dataset disposed just above and is disposed as well.
        If Not dtConfiguracionDocumentoIngreso Is Nothing Then
            dtConfiguracionDocumentoIngreso.Dispose()
            dtConfiguracionDocumentoIngreso = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request: it redirects users without page access and sets the button visibility
    ''' from further permission checks.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Seg As New Seguridad_Class

        If Page.IsPostBack Then _
            Seg.EliminaCookie(Page)

        'userID, Rol, App, Niv1
        If Not Seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 13) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdNuevo.Visible = Seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 36, 7)
            ' Aceptar is shown for users with its own permission or whenever Nuevo is visible.
            cmdAceptar.Visible = Seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 36, 9) Or cmdNuevo.Visible
            cmdBorrar.Visible = Seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 36, 8)
            cmdRecibe.Visible = Seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 36, 5)
        End If

        Seg = Nothing

    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, while the form is set up only on the first one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call ValidaPermisos()

        If Page.IsPostBack = False Then

            ' The user name must be set before InicializaForma, because ObtieneValores keys the
            ' stored document id on it.
            lblUsuario.Text = User.Identity.Name
            Call InicializaForma()
            ' Must follow InicializaForma, which fills the warehouse and entry type the
            ' configuration lookup needs.
            Call IniciaCamposGrid(TipoInicia.Agrega)
            Call refreshGrid()

            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtLoteFabricante)

        End If

    End Sub

    ''' <summary>
    ''' Validates any dates entered and saves only when both are valid; empty dates are accepted,
    ''' and the invoice date is checked first, so when both are wrong only its message appears.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick

        Dim bFechaFacturaValido As Boolean = True
        Dim bFechaCaducidadValido As Boolean = True

        If txtFechaFactura.Text <> Nothing Then
            bFechaFacturaValido = ValidaFecha(txtFechaFactura.Text.Trim)
        End If

        If txtFechaCaducidad.Text <> Nothing Then
            bFechaCaducidadValido = ValidaFecha(txtFechaCaducidad.Text.Trim)
        End If

        If bFechaFacturaValido = True Then
            If bFechaCaducidadValido = True Then
                Call Agrega()
            Else
                Call Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecto", False)
            End If
        Else
            Call Common_Class.DisplayError(Me, "El formato de la fecha de la factura es incorrecto", False)
        End If

    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick

        Call Elimina()

    End Sub

    ''' <summary>
    ''' Reapplies the add-mode field configuration, then clears the form and suggests a new line
    ''' number.
    ''' </summary>
    Private Sub cmdNuevo_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.ServerClick

        Call IniciaCamposGrid(TipoInicia.Agrega)
        Call resetCampos()

    End Sub

    ''' <summary>
    ''' Enters modify mode for the clicked row: the line number is locked, the modify configuration
    ''' is applied, and the row values are loaded last so nothing overwrites them.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged

        cmdAceptar.Value = "Modificar"
        Call Common_Class.NoEditable(txtDetalleIngreso)
        Call IniciaCamposGrid(TipoInicia.Modifica)
        Call refreshCampos()

    End Sub

    ''' <summary>
    ''' Changing page clears the selection through resetCampos, so a save after paging inserts
    ''' instead of updating a row that is no longer displayed.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call resetCampos()
        Call refreshGrid()

    End Sub

    ''' <summary>
    ''' Sort clicks go to the overload, which toggles the direction and remembers it.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        Call refreshGrid(e.SortExpression)

    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count here is the number of rows on the
    ''' current page, not the total for the document.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

    ''' <summary>
    ''' Opens the reception page for this document, passing the warehouse and entry type as numbers
    ''' and this page as the return address; CLng and CInt throw if those fields are empty.
    ''' </summary>
    Private Sub cmdRecibe_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRecibe.ServerClick

        Dim strURL As String = "/LORSANIX/Entradas/ent_CreaIngresoDet.aspx"
        Response.Redirect("/LORSANIX/Entradas/ent_RecepcionDocto.aspx?IDDocumentoIngreso=" & Trim(txtDocto.Text) & "&BodegaID=" & CLng(txtBodegaID.Text) & "&TipoIngresoID=" & CInt(txtTipoIngresoID.Text) & "&Url=" & strURL)

    End Sub

    ''' <summary>
    ''' Turns paging on or off to match the check box and rebinds so the change shows at once.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        Call refreshGrid()

    End Sub
End Class
