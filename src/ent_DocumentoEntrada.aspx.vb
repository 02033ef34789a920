' Lists the pending entry documents of one warehouse for the session's company in a sortable,
' searchable, optionally paged DataGrid. Page_Load checks permissions, and on the first request
' restores the warehouse this user last used on this page, then queries only if one was stored.
' The filter button, paging, the paging checkbox and column sorting all go through AplicaFiltro.
' AplicaFiltro refreshes the warehouse name and calls a refreshGrid overload, which reads the
' warehouse-company configuration, sets the sort and hands off to Grid for the query and binding.
' As each row binds, its first cell is enabled or disabled according to the yard-module setting
' and the transport reception state.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class ent_DocumentoEntrada
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Error flag and message are set only by ConfiguracionBodegaCompania. Each request gets a new
    ''' page instance, so they start False, and nothing clears them later in the same request.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

    ''' <summary>
    ''' Reception state that, when it equals the IDEstadoRecepcion loaded in
    ''' VerificaConfirmacionAnden, enables a row's first cell.
    ''' </summary>
    Private Enum EstadoRecepcion
        ConfirmacionAnden = 2
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' Saves the warehouse under the user name plus this page's path and ".IDBodega", the same key
    ''' ObtieneValores reads, so it is remembered per user and page. Grid calls this only when the
    ''' bind produced rows.
    ''' </summary>
    Private Sub EscribeValores()

        Dim _VC As New VariablesPC_Class

        _VC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)

        If _VC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Loads the transport reception whose key is in cell 12 and enables cell 0 only when its state
    ''' is ConfirmacionAnden. A lookup error disables the cell and shows the message, and this can
    ''' happen once per row.
    ''' </summary>
    Private Sub VerificaConfirmacionAnden(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        Dim _RecepcionTransporte As New RecepcionTransporte_Class
        _RecepcionTransporte.IDRecepcionTransporte = e.Item.Cells(12).Text
        _RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If _RecepcionTransporte.Err Then
            e.Item.Cells(0).Enabled = False
            Common_Class.DisplayError(Me, _RecepcionTransporte.ErrorStr, False)
        Else
            If _RecepcionTransporte.IDEstadoRecepcion = EstadoRecepcion.ConfirmacionAnden Then
                e.Item.Cells(0).Enabled = True
            Else
                e.Item.Cells(0).Enabled = False
            End If
        End If

        _RecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Cell 0 stays enabled unless the yard module applies to this warehouse and the row's cell 10
    ''' is "SI". txtAplicaModuloPatios must already be filled by ConfiguracionBodegaCompania, which
    ''' both refreshGrid overloads call before binding.
    ''' </summary>
    Private Sub VerificaModuloPatios(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        If txtAplicaModuloPatios.Text = "SI" Then
            If e.Item.Cells(10).Text = "SI" Then
                VerificaConfirmacionAnden(e)
            Else
                e.Item.Cells(0).Enabled = True
            End If
        Else
            e.Item.Cells(0).Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' On failure the error is stored in _Err and _ErrorStr so the caller shows it instead of
    ''' binding, and txtAplicaModuloPatios keeps its previous value.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()

        Dim _ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        _ConfiguracionBodegaCompania.IDBodega = txtIDBodega.Text
        _ConfiguracionBodegaCompania.IDCompania = Session("Cia")
        _ConfiguracionBodegaCompania.SeleccionaProceso()
        If _ConfiguracionBodegaCompania.Err Then
            _Err = _ConfiguracionBodegaCompania.Err
            _ErrorStr = _ConfiguracionBodegaCompania.ErrorStr
        Else
            txtAplicaModuloPatios.Text = _ConfiguracionBodegaCompania.AplicaModuloPatios
        End If
        _ConfiguracionBodegaCompania = Nothing

    End Sub

    Private Sub Grid(ByVal _DocumentoIngreso As DocumentoIngreso_Class)

        _DocumentoIngreso.IDBodega = txtIDBodega.Text
        _DocumentoIngreso.IDCompania = Session("Cia")
        Dim ds As DataSet
        ' A blank or whitespace-only search box lists every pending document. Otherwise the search
        ' field is chosen by the dropdown's selected index, and the trimmed text is the value.
        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = _DocumentoIngreso.Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConAnden)
        Else
            _DocumentoIngreso.CampoBusca = _DocumentoIngreso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _DocumentoIngreso.ValorBusca = Trim(txtBusqueda.Text)
            ds = _DocumentoIngreso.SeleccionaBusca(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConAnden)
        End If
        If _DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' If the first bind throws, for example because the current page index is past the
            ' last page of a smaller result, the grid goes back to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' This runs after either bind. With rows, the warehouse is persisted; with none,
                ' the grid is bound to Nothing so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        'Limpia de la memoria la variable DataSet
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    Private Sub refreshGrid()

        Dim _DocumentoIngreso As New DocumentoIngreso_Class
        ConfiguracionBodegaCompania()
        If Not _Err Then
            ' Paging, Apply Filter and the paging checkbox all come here, so each one keeps the
            ' last column sort (IDDocumentoIngreso ascending until one is chosen).
            _DocumentoIngreso.CampoOrdena = "DI.IDDocumentoIngreso"
            ' The label gets the default expression only while no sort has been chosen, because
            ' refreshGrid(String) compares against it to pick the direction.
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DocumentoIngreso.CampoOrdena
            _DocumentoIngreso.TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                _DocumentoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
                _DocumentoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            Grid(_DocumentoIngreso)
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If
        _DocumentoIngreso = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim ds As DataSet
        Dim _DocumentoIngreso As New DocumentoIngreso_Class
        ConfiguracionBodegaCompania()
        If Not _Err Then
            ' Four column names get the DI. prefix; any other sort expression is used as given.
            Select Case _CampoOrdena
                Case "IDBodega"
                    _DocumentoIngreso.CampoOrdena = "DI.IDBodega"
                Case "IDTipoIngreso"
                    _DocumentoIngreso.CampoOrdena = "DI.IDTipoIngreso"
                Case "IDEstadoIngreso"
                    _DocumentoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
                Case "IDOrigen"
                    _DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
                Case Else
                    _DocumentoIngreso.CampoOrdena = _CampoOrdena
            End Select

            ' lblSort holds the raw expression of the last ascending sort, so clicks alternate.
            ' First click on IDBodega: the label differs, so the sort is ASC and the label becomes
            ' IDBodega. Second click: the label matches, so the sort is DESC and the label is
            ' cleared. Third click: ASC again.
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                _DocumentoIngreso.TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                _DocumentoIngreso.TipoOrdena = "ASC"
            End If
            ' Saved so that refreshGrid() keeps this column and direction on later paging,
            ' filtering and paging toggles.
            ViewState("CampoOrdena") = _DocumentoIngreso.CampoOrdena
            ViewState("TipoOrdena") = _DocumentoIngreso.TipoOrdena
            Grid(_DocumentoIngreso)
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

        _DocumentoIngreso = Nothing

        'Limpia de la memoria la variable DataSet
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Restores the warehouse stored by EscribeValores for this user and page. The result can be
    ''' empty, and then the first load runs no query.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim _VC As New VariablesPC_Class

        'IDBodega
        txtIDBodega.Text = _VC.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")

        _VC = Nothing

    End Sub

    ''' <summary>
    ''' Updates the warehouse name shown beside the id, then reloads. With a Nothing or empty sort
    ''' expression the saved sort is reused; otherwise the given column toggles the sort.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        If Not txtIDBodega.Text = vbNullString Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If

        If _CampoOrdena = vbNullString Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

    End Sub

    ''' <summary>
    ''' Fills the search dropdown first. Only if that succeeds does it restore the saved warehouse
    ''' and run the first query.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim _DocumentoIngreso As New DocumentoIngreso_Class
        _DocumentoIngreso.ComboBusqueda(ddlBusqueda)
        If _DocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, _DocumentoIngreso.ErrorStr, False)
        Else
            ObtieneValores()

            If Not txtIDBodega.Text = vbNullString Then
                'Consulto por primera vez
                AplicaFiltro()
            End If
        End If

        _DocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' On postbacks the security cookie is removed before validation. Users who fail Valida for
    ''' their name and session role are redirected to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()

        'Valida si tiene accesos
        Dim _CajaSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            _CajaSeguridad.EliminaCookie(Page)
        End If
        If Not _CajaSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 15, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        _CajaSeguridad = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        'Introduzca aquí el código de usuario para inicializar la página

        If Not Page.IsPostBack Then
            ' Kept in a label because the saved page variables are keyed by this name.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        AplicaFiltro(e.SortExpression)

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' The new index must be set before rebinding; the rebind reapplies the saved sort and the
        ' current search.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        ' Header and pager items are skipped; only data rows get the enablement check.
        Select Case e.Item.ItemType
            Case ListItemType.Item
                VerificaModuloPatios(e)
            Case ListItemType.AlternatingItem
                VerificaModuloPatios(e)
            Case ListItemType.Footer
                ' The footer binds after all data rows, so Items.Count is the number of rows on
                ' the current page, not the size of the whole result.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        AplicaFiltro()

    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' Toggling paging rebinds with the current filter and sort, and Grid then passes
        ' chkPaginacion to RevisaTamanoGrid after the bind.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()

    End Sub

End Class
