' Lists a warehouse's outgoing documents in a sortable, optionally paged DataGrid, filtered by
' warehouse, an optional dock and a chosen search field and value, using the
' SeleccionaDocumentosSinEmbarqueSinCerrarConAnden query. Permissions are checked on every
' request. The first load restores the search, paging and warehouse choices saved for the user and
' page path, then shows the grid. Sorting, paging, the filter button and the paging checkbox all
' go through AplicaFiltro, then refreshGrid, which sets the sort order, then Grid, which applies
' the filters, queries and binds. The current sort is kept in ViewState and lblSort between
' postbacks.
Imports System.Web.UI.WebControls

Partial Public Class sld_CierreSurtidoPorTraspaso
    Inherits System.Web.UI.Page

#Region " Metodos Generador por WebClassGen "
    
    'NOTA: el Diseñador de Web Forms requiere la presente llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Saves the warehouse id under the key page path plus ".IDBodega" for the user in lblUsuario.
    ''' ObtieneValores reads the same key, so the next first load reopens on this warehouse.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _VariablesPC As New VariablesPC_Class

        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtBodegaID.Text)
        If _VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    ''' <summary>
    ''' The caller has already set the sort on the object. This method adds the warehouse, company,
    ''' dock and search filters, runs the query and binds the result.
    ''' </summary>
    Private Sub Grid(ByVal _DocumentoSalida As DocumentoSalida_Class)
        Dim _DSDatos As DataSet

        'configuracion de los filtros
        '*filtro bodega 
        _DocumentoSalida.IDBodega = txtBodegaID.Text
        _DocumentoSalida.IDCompania = Session("Cia")
        ' In VB a string compared with Nothing is compared with "", so an empty dock box means no
        ' dock filter. The dock description and filter are then cleared so an earlier dock does
        ' not remain.
        If txtAndenID.Text <> Nothing Then
            _DocumentoSalida.IDAnden = txtAndenID.Text
            txtAndenDesc.Text = Anden_Class.readIndex(txtBodegaID.Text, txtAndenID.Text)
        Else
            txtAndenDesc.Text = Nothing
            _DocumentoSalida.IDAnden = Nothing
        End If
        '*resto de filtros
        If Trim(txtBusqueda.Text) <> Nothing Then
            ' The selected index of ddlBusqueda picks the column to search through ComboSeleccion.
            ' The search is applied only when the trimmed text is not empty.
            _DocumentoSalida.CampoBusca = _DocumentoSalida.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _DocumentoSalida.ValorBusca = Trim(txtBusqueda.Text)
        End If
        'en esta consulta no se filtra por estado 

        'seleccion de los datos 
        _DSDatos = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosSinEmbarqueSinCerrarConAnden)
        If (_DocumentoSalida.Err) Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = _DSDatos
            ' DataBind throws when CurrentPageIndex is past the last page of the new result, for
            ' example when page 3 is kept after a filter leaves only one page. The handler goes
            ' back to the first page and binds again.
            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Runs after the Try or the Catch. Warehouse and paging choices are saved only
                ' when rows are shown. An empty result is unbound so that no stale rows stay
                ' visible.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        If _DSDatos IsNot Nothing Then
            _DSDatos.Dispose()
            _DSDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Uses the sort saved in ViewState if there is one, or else DS.IDDocumentoSalida ascending.
    ''' Before any column is clicked, lblSort is set to DS.IDDocumentoSalida, so a click on a column
    ''' whose sort expression is DS.IDDocumentoSalida sorts it descending first.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DocumentoSalida As DocumentoSalida_Class

        _DocumentoSalida = New DocumentoSalida_Class
        _DocumentoSalida.CampoOrdena = "DS.IDDocumentoSalida"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DocumentoSalida.CampoOrdena
        _DocumentoSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DocumentoSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DocumentoSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_DocumentoSalida)
        _DocumentoSalida = Nothing
    End Sub
    ''' <summary>
    ''' Three short sort expressions are turned into DS-qualified columns and the others are used as
    ''' given. Clicking the same column toggles the order: IDBodega gives ASC and sets lblSort to
    ''' "IDBodega", a second click gives DESC and clears lblSort, and a third gives ASC again. The
    ''' result is stored in ViewState so later pages and filters keep it.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DocumentoSalida As DocumentoSalida_Class
        Dim _DSDatos As DataSet

        _DocumentoSalida = New DocumentoSalida_Class

        'ordenamiento
        Select Case _CampoOrdena
            Case "IDBodega"
                _DocumentoSalida.CampoOrdena = "DS.IDBodega"
            Case "IDTipoSalida"
                _DocumentoSalida.CampoOrdena = "DS.IDTipoSalida"
            Case "IDDestino"
                _DocumentoSalida.CampoOrdena = "DS.IDDestino"
            Case Else
                _DocumentoSalida.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DocumentoSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DocumentoSalida.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _DocumentoSalida.CampoOrdena
        ViewState("TipoOrdena") = _DocumentoSalida.TipoOrdena

        'muestra el grid 
        Grid(_DocumentoSalida)
        _DocumentoSalida = Nothing

        If _DSDatos IsNot Nothing Then
            _DSDatos.Dispose()
            _DSDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Restores the saved paging choice into the checkbox, then sets the grid's paging to match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' Search and paging settings are restored only if the search combo loaded without an error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        'carga de combos
        Dim _DocumentoSalida As DocumentoSalida_Class = New DocumentoSalida_Class
        _DocumentoSalida.ComboBusqueda(ddlBusqueda)
        If _DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        _DocumentoSalida = Nothing
    End Sub
    '**************************************************************************************************************************************
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        ' Without a warehouse id the grid is not queried and stays as it was. Only the description
        ' is cleared.
        If txtBodegaID.Text <> Nothing Then
            txtBodegaDesc.Text = Bodega_Class.readIndex(txtBodegaID.Text)

            ' No column argument means keep the stored or default sort. A column argument means
            ' apply the toggle logic of the other overload.
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            txtBodegaDesc.Text = Nothing
        End If
    End Sub
    Private Sub ObtieneValores()
        Dim _VariablesPC As New VariablesPC_Class

        txtBodegaID.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        ' A warehouse saved for the page takes priority. The warehouse in the session is used only
        ' when nothing is saved.
        If txtBodegaID.Text = Nothing AndAlso Not Session("Bodega") = Nothing Then
            txtBodegaID.Text = Session("Bodega")
            txtBodegaDesc.Text = Session("BodegaDesc")
        End If

        _VariablesPC = Nothing
    End Sub
    Private Sub InicializaForma()
        ObtieneValores()
        AplicaFiltro()
    End Sub
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' On postbacks the cookie is removed before validation runs again. If read permission is
        ' refused, the request is redirected to the invalid-access page.
        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.Objeto.OpcionMenu, Seguridad_Class.Permiso.Leer, 56) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' lblUsuario must be set before IniciaCamposGrid and InicializaForma, because both key
        ' saved settings on it.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' Shows the first value of the LicContrato app setting after decrypting it.
            lblLicencia.Text = StringCrypto.DecryptString(CType(System.Configuration.ConfigurationSettings.AppSettings.GetValues("LicContrato").GetValue(0), String))
            IniciaCamposGrid()
            InicializaForma()
        End If
    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page is set before requerying; AplicaFiltro with no argument rebinds in the
        ' last column sort (ascending by document id until one is chosen).
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer binds after the data rows, so Items.Count is the number of rows on
                ' the current page, not the total when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Paging mode is set before the requery so the bind uses it. Grid saves the choice only if
        ' rows come back.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()
    End Sub
End Class
