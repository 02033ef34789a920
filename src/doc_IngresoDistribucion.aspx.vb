''' <summary>
''' Lets a user list, add, change and delete the distribution rows of one detail line of an inbound
''' document. The document ID and detail ID arrive in the query string, and InicializaForma loads
''' the header and detail values into display fields. The grid lists the distribution rows for that
''' document and detail pair. Selecting a grid row loads it into the edit fields through
''' refreshCampos, and the grid's SelectedIndex is the shared state that makes Agrega and
''' AsignaPropiedades choose between insert (-1) and modify. The sort column and direction survive
''' postbacks in ViewState and lblSort, and column totals are summed in text boxes during
''' ItemDataBound before being written to the footer.
''' </summary>
Public Class doc_IngresoDistribucion
    Inherits System.Web.UI.Page

#Region " Codigo generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocto As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The three total boxes work as running sums: ItemDataBound sets them to 0 on the header,
    ''' CeldaGrid adds each row into them, and the footer shows the rounded result.
    ''' </summary>
    Protected WithEvents txtTotalCantidadRecibida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadAduana As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoIngresoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProductoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtProductoDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEdoIngresoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtEdoIngresoDesc As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the detail ID as text; Grid and AsignaPropiedades convert it with CInt, so it must
    ''' stay numeric.
    ''' </summary>
    Protected WithEvents txtDetalleIngreso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadPedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the last sort expression applied ascending; sorting by the same expression again
    ''' switches to DESC and clears it.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the user name on the first request; the paging preference is read and saved under
    ''' this name and the page path.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtTotalCantidadPedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNuevo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtCantidadRecibida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCantidadAduana As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDestino As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The fields ending in DI, together with the destination, warehouse, lot and quantity boxes,
    ''' are the edit fields for one distribution row; txtCantidadPedida shows the detail line's
    ''' ordered quantity.
    ''' </summary>
    Protected WithEvents txtCantidadPedidaDI As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodegaDI As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteProveedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteFabricante As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Se debe modificar utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Metodos para el Manejo de la Forma "

    ''' <summary>
    ''' Filters by the current document and detail, runs the query with the sort already set on the
    ''' entity, and binds the result; on a query error it shows the message and leaves the grid
    ''' unchanged.
    ''' </summary>
    Private Sub Grid(ByVal _DistribucionIngreso As DistribucionIngreso_Class)
        Dim oDataSet As DataSet

        _DistribucionIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)
        ' CInt throws if the text is not numeric; InicializaForma fills it from the query string.
        _DistribucionIngreso.IDDetalleIngreso = CInt(txtDetalleIngreso.Text)
        oDataSet = _DistribucionIngreso.SeleccionaBuscaGeneral()

        If _DistribucionIngreso.Err Then
            DisplayError(Me, _DistribucionIngreso.ErrorStr)
        Else
            'Con ésta instucción la consula se ejecuta y se envia el resultado al Grid
            DGDatos.DataSource = oDataSet
            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                'Usually happens when delete leaves one page and page count is lower
                DGDatos.CurrentPageIndex = 0
                ' Rebinding from page 0 shows the first page of the shorter result instead of
                ' failing on the old page index.
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Runs after either bind path: with rows, the user's paging choice is saved; with
                ' none, the grid is cleared and no preference is written.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If

        ' The dataset is only needed for binding; it can be Nothing here when the query failed.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Default order is ascending over the four key columns, unless refreshGrid(String) stored a
    ''' sort in ViewState; that keeps the user's chosen order through paging, edits and deletes.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DistribucionIngreso As New DistribucionIngreso_Class

        _DistribucionIngreso.CampoOrdena = "Din.IDDocumentoIngreso,Din.IDDetalleIngreso,Din.IDDestino,Din.IDBodega"
        _DistribucionIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DistribucionIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DistribucionIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_DistribucionIngreso)
        _DistribucionIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Turns a grid sort expression into a qualified column; unknown expressions pass through
    ''' unchanged. Example: first click on CantidadPedida gives DIn.CantidadPedida ASC and lblSort =
    ''' CantidadPedida; a second click gives DESC and clears lblSort; a third gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DistribucionIngreso As New DistribucionIngreso_Class
        Dim oDataSet As DataSet

        Select Case (_CampoOrdena)
            Case ("IDBodega")
                _DistribucionIngreso.CampoOrdena = "DIn.IDBodega"
            Case ("IDDestino")
                _DistribucionIngreso.CampoOrdena = "DIn.IDDestino"
            Case ("LoteFabricante")
                _DistribucionIngreso.CampoOrdena = "DIn.LoteFabricante"
            Case ("LoteProveedor")
                _DistribucionIngreso.CampoOrdena = "DIn.LoteProveedor"
            Case ("CantidadPedida")
                _DistribucionIngreso.CampoOrdena = "DIn.CantidadPedida"
            Case ("CantidadRecibida")
                _DistribucionIngreso.CampoOrdena = "DIn.CantidadRecibida"
            Case ("CantidadAduana")
                _DistribucionIngreso.CampoOrdena = "DIn.CantidadAduana"
            Case Else
                _DistribucionIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' Compares the raw expression, not the mapped column, with the one stored in lblSort.
        If (_CampoOrdena = lblSort.Text) Then
            lblSort.Text = Nothing
            _DistribucionIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DistribucionIngreso.TipoOrdena = "ASC"
        End If
        ' Stores the mapped column so the parameterless refreshGrid reapplies it on later
        ' postbacks.
        ViewState("CampoOrdena") = _DistribucionIngreso.CampoOrdena
        ViewState("TipoOrdena") = _DistribucionIngreso.TipoOrdena

        Grid(_DistribucionIngreso)
        _DistribucionIngreso = Nothing

        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Adds cells 8, 9 and 10 of a data row to the running totals. A DataGrid renders empty or null
    ''' values as the non-breaking-space entity, so those cells are skipped. Each term is rounded to
    ''' nDECIMALES before adding; with 2 decimals, a total of 1.5 plus a cell of 2.333 gives 3.83.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        If (e.Item.Cells(8).Text <> "&nbsp;") Then
            txtTotalCantidadPedida.Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(8).Text), nDECIMALES)
        End If

        If (e.Item.Cells(9).Text <> "&nbsp;") Then
            txtTotalCantidadRecibida.Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        End If

        If (e.Item.Cells(10).Text <> "&nbsp;") Then
            txtTotalCantidadAduana.Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If
    End Sub

    Private Sub InicializaPaginacion()
        'Esta función busca en la sección Application la paginación y coloca el estado correspondiente en el Grid.
        'Si no encuentra la paginación crea la sección. En el fondo el web. config tiene la respuesta
        'Antes de llamar a esta función es necesario obtener el nombre del usuario. Se sugiere usar lblUsuario
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion)
        ' AllowPaging follows the checkbox state that IniciaPaginacion has just set.
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Requires IDDocumentoIngreso in the query string, since Trim on a missing value throws.
    ''' InicializaPaginacion runs first and needs lblUsuario, which Page_Load sets before calling
    ''' here. resetCampos calls this again on postbacks, which works because the query string stays
    ''' in the page URL.
    ''' </summary>
    Private Sub InicializaForma()
        Dim _Documento As New DocumentoIngreso_Class
        Dim _DetalleIngreso As New DetalleIngreso_Class

        'Ésta instrucción es para que el grid se dibuje de acuerdo con la configurción del usuario
        InicializaPaginacion()

        txtDocto.Text = Page.Request.QueryString.Get("IDDocumentoIngreso").Trim
        txtDetalleIngreso.Text = CInt(Page.Request.QueryString.Get("DetalleID"))

        _Documento.IDDocumentoIngreso = txtDocto.Text.Trim
        _Documento.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        ' On either load error the method exits before filling the fields, so they keep their
        ' earlier values and txtUrl is not rebuilt.
        If _Documento.Err Then
            DisplayError(Me, _Documento.ErrorStr)
            Exit Sub
        End If

        _DetalleIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        _DetalleIngreso.IDDetalleIngreso = CInt(txtDetalleIngreso.Text)
        _DetalleIngreso.SeleccionaProceso()
        If _DetalleIngreso.Err Then
            DisplayError(Me, _DetalleIngreso.ErrorStr)
            Exit Sub
        End If

        txtBodegaID.Text = _Documento.IDBodega
        txtNombreBodega.Text = _Documento.NombreBodega
        txtCompaniaID.Text = _Documento.IDCompania
        txtCompaniaDesc.Text = _Documento.NombreCompania
        txtTipoIngresoID.Text = _Documento.IDTipoIngreso
        txtNombreTipoIngreso.Text = _Documento.NombreTipoIngreso

        txtProductoID.Text = _DetalleIngreso.IDProducto
        txtProductoDesc.Text = _DetalleIngreso.NombreProducto
        txtEdoIngresoID.Text = _DetalleIngreso.IDEstadoIngreso
        txtEdoIngresoDesc.Text = _DetalleIngreso.NombreEstadoIngreso
        txtCantidadPedida.Text = _DetalleIngreso.CantidadPedida

        ' Return address is the Url parameter plus the document ID; with Url=x.aspx and document
        ' A1 it becomes x.aspx?IDDocumentoIngreso=A1.
        txtUrl.Text = Page.Request.QueryString.Get("Url") + "?IDDocumentoIngreso=" + Trim(txtDocto.Text)

        _DetalleIngreso = Nothing
        _Documento = Nothing

    End Sub

    ''' <summary>
    ''' Returns the form to add mode: clears the edit fields, unlocks the key fields that a
    ''' selection locked, drops the selection so the next accept inserts, and disables delete. The
    ''' received and customs boxes are not cleared, but AsignaPropiedades ignores them while nothing
    ''' is selected.
    ''' </summary>
    Private Sub resetCampos()

        txtIDDestino.Text = Nothing
        txtNombreDestino.Text = Nothing
        txtIDBodega.Text = Nothing
        txtNombreBodegaDI.Text = Nothing
        txtLoteFabricante.Text = Nothing
        txtLoteProveedor.Text = Nothing
        txtCantidadPedidaDI.Text = Nothing

        Editable(txtIDDestino)
        Editable(txtIDBodega)

        Me.DGDatos.SelectedIndex = -1
        Me.cmdAceptar.Value = "Aceptar"
        Me.cmdBorrar.Disabled = True
        InicializaForma()
    End Sub

    ''' <summary>
    ''' Builds the key from the selected row's cells 0 (destination) and 3 (warehouse), so a
    ''' selection is required; cmdBorrar is enabled only after refreshCampos succeeds.
    ''' </summary>
    Private Sub Elimina()

        Dim _Distribucion As New DistribucionIngreso_Class

        _Distribucion.IDDocumentoIngreso = Trim(Me.txtDocto.Text)
        _Distribucion.IDDetalleIngreso = Trim(Me.txtDetalleIngreso.Text)
        _Distribucion.IDDestino = Me.DGDatos.SelectedItem.Cells(0).Text.Trim
        _Distribucion.IDBodega = Me.DGDatos.SelectedItem.Cells(3).Text

        _Distribucion.Elimina()
        If _Distribucion.Err Then
            DisplayError(Me, _Distribucion.ErrorStr)
            Exit Sub
        Else
            ' resetCampos runs before refreshGrid so the grid rebinds with no selected index
            ' pointing at the deleted row.
            resetCampos()
            refreshGrid()
            DisplayMsg(Me, "Elimina", "Información eliminada")
        End If
        _Distribucion = Nothing
    End Sub

    ''' <summary>
    ''' Copies the form into the entity. CLng and CDbl throw on an empty or non-numeric warehouse ID
    ''' or ordered quantity. New rows start with received and customs quantities of 0; a
    ''' modification sends the values refreshCampos loaded.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _DistribucionIngreso As DistribucionIngreso_Class)

        _DistribucionIngreso.IDDocumentoIngreso = Trim(Me.txtDocto.Text)
        _DistribucionIngreso.IDDetalleIngreso = CInt(Me.txtDetalleIngreso.Text)
        _DistribucionIngreso.IDBodega = CLng(Me.txtIDBodega.Text)
        _DistribucionIngreso.IDDestino = Me.txtIDDestino.Text.Trim
        _DistribucionIngreso.LoteFabricante = Me.txtLoteFabricante.Text.Trim
        _DistribucionIngreso.LoteProveedor = Me.txtLoteProveedor.Text.Trim
        _DistribucionIngreso.CantidadPedida = CDbl(Me.txtCantidadPedidaDI.Text)
        If (Me.DGDatos.SelectedIndex <> -1) Then
            _DistribucionIngreso.CantidadRecibida = CDbl(Me.txtCantidadRecibida.Text)
            _DistribucionIngreso.CantidadAduana = CDbl(Me.txtCantidadAduana.Text)
        Else
            _DistribucionIngreso.CantidadRecibida = 0
            _DistribucionIngreso.CantidadAduana = 0
        End If

    End Sub

    ''' <summary>
    ''' Inserts when no row is selected and otherwise modifies. After an insert the form is cleared
    ''' for the next entry; after a modify the selection and fields stay and a message is shown.
    ''' Both paths rebind the grid.
    ''' </summary>
    Private Sub Agrega()

        Dim _DistribucionIngreso As New DistribucionIngreso_Class

        AsignaPropiedades(_DistribucionIngreso)

        If (Me.DGDatos.SelectedIndex = -1) Then
            _DistribucionIngreso.Agrega()
        Else
            Dim _Seguridad As New Seguridad_Class
            ' Checked again here because cmdAceptar is also visible to users who pass only the add
            ' check in ValidaPermisos. Response.Redirect ends the request, so Modifica is not
            ' reached when this fails.
            If (Not _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13, 9)) Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            End If
            _Seguridad = Nothing
            _DistribucionIngreso.Modifica()
        End If

        If _DistribucionIngreso.Err Then
            DisplayError(Me, _DistribucionIngreso.ErrorStr)
        Else
            If (Me.DGDatos.SelectedIndex <> -1) Then
                DisplayMsg(Me, "Modifica", "Información modificada")
            Else
                resetCampos()
            End If
            refreshGrid()
        End If

        _DistribucionIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Reloads the selected row from the data layer by its four key parts instead of reading grid
    ''' cells. The fields are filled, including the received and customs quantities, and delete is
    ''' enabled only when the load succeeds.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _DistribucionIngreso As New DistribucionIngreso_Class
        Dim _Fecha As Date = Nothing

        _DistribucionIngreso.IDDocumentoIngreso = Trim(Me.txtDocto.Text)
        _DistribucionIngreso.IDDetalleIngreso = Trim(Me.txtDetalleIngreso.Text)
        _DistribucionIngreso.IDDestino = Me.DGDatos.SelectedItem.Cells(0).Text.Trim
        _DistribucionIngreso.IDBodega = Me.DGDatos.SelectedItem.Cells(3).Text
        _DistribucionIngreso.SeleccionaProceso()
        If _DistribucionIngreso.Err Then
            DisplayError(Me, _DistribucionIngreso.ErrorStr)
        Else
            Me.txtIDDestino.Text = _DistribucionIngreso.IDDestino
            Me.txtNombreDestino.Text = _DistribucionIngreso.NombreDestino
            Me.txtIDBodega.Text = _DistribucionIngreso.IDBodega
            Me.txtNombreBodegaDI.Text = _DistribucionIngreso.NombreBodega
            Me.txtLoteFabricante.Text = _DistribucionIngreso.LoteFabricante
            Me.txtLoteProveedor.Text = _DistribucionIngreso.LoteProveedor
            Me.txtCantidadPedidaDI.Text = _DistribucionIngreso.CantidadPedida
            Me.txtCantidadRecibida.Text = _DistribucionIngreso.CantidadRecibida
            Me.txtCantidadAduana.Text = _DistribucionIngreso.CantidadAduana
            Me.cmdBorrar.Disabled = False
        End If
        _DistribucionIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request before any other work. It redirects users who fail the base check and
    ''' hides the add, accept and delete buttons according to the narrower checks.
    ''' </summary>
    Private Sub ValidaPermisos()
        'Esta funcionalidad siempre va al inicio porque manda llamar a prs_invalidAccess si el usuario no tiene permisos
        Dim _Seguridad As New Seguridad_Class

        If (Page.IsPostBack) Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        'Esta instrucción Sólo se requiere sin el usuario tiene permiso de ver la pantalla
        If (Not _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Si el usuario no puede agregar
            Me.cmdNuevo.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13, 7)
            'Si el usuario no puede modificar
            Me.cmdAceptar.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13, 9) Or Me.cmdNuevo.Visible
            'Si el usuario no puede borrar
            Me.cmdBorrar.Visible = _Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 13, 8)
        End If

        _Seguridad = Nothing
    End Sub

#End Region

#Region " Funcionalidad Inicial de la Pagina "

    ''' <summary>
    ''' The user name is set before InicializaForma because paging setup reads it. The lot fields
    ''' get their length rule from the company stored in the session.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            refreshGrid()
            LongitudTextConjunto(Session("Cia"), txtLoteProveedor)
            LongitudTextConjunto(Session("Cia"), txtLoteFabricante)
        End If

    End Sub
#End Region

#Region " Funcionalidad de los Controles "

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Call Agrega()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub

    ''' <summary>
    ''' Switches the form back to add mode without saving anything.
    ''' </summary>
    Private Sub cmdNuevo_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.ServerClick
        resetCampos()
    End Sub

    ''' <summary>
    ''' The key fields are locked so a modify cannot change the destination and warehouse that
    ''' identify the row refreshCampos loaded.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        Me.cmdAceptar.Value = "Modificar"
        NoEditable(Me.txtIDDestino)
        NoEditable(Me.txtIDBodega)
        refreshCampos()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        'Esta instrucción deja la paginación para el final. Cualquier falla en código posterior evita la paginación.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        ' The selection is cleared because a selected index refers to a position on the previous
        ' page.
        resetCampos()
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Passes the column's sort expression to refreshGrid(String), which toggles between ASC and
    ''' DESC.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Cuando el usuario quiere ordenar por columna
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Depends on one DataBind raising header, items, then footer in order; with paging on, the
    ''' totals and count cover only the rows on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case (e.Item.ItemType)
            Case (ListItemType.Header)
                Me.txtTotalCantidadPedida.Text = 0
                Me.txtTotalCantidadRecibida.Text = 0
                Me.txtTotalCantidadAduana.Text = 0
            Case ListItemType.Item, ListItemType.AlternatingItem
                CeldaGrid(e) 'Ajusta la celda dependiendo de las propiedades

            Case (ListItemType.Footer)
                e.Item.Cells(1).Text = "Registros:"
                ' Items holds only the data rows bound so far, which is every row on the current
                ' page by the time the footer is bound.
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString()
                e.Item.Cells(5).Text = "Total: "
                e.Item.Cells(8).Text = Math.Round(CDbl(Me.txtTotalCantidadPedida.Text), nDECIMALES)
                e.Item.Cells(9).Text = Math.Round(CDbl(Me.txtTotalCantidadRecibida.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(Me.txtTotalCantidadAduana.Text), nDECIMALES)
        End Select

    End Sub

    ''' <summary>
    ''' Rebinds so the new paging mode takes effect at once; Grid saves the choice when the result
    ''' has rows.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub


#End Region

End Class
