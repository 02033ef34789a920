''' <summary>
''' Shows the rows of one of three lookup tables, chosen by the Entidad query value, in a grid that
''' can be sorted, paged and filtered by a search. On the first request it checks permissions,
''' stores the table name in labels, prepares the search combo, key field, titles and paging, and
''' fills the grid. Later postbacks for sorting, paging, filtering or the paging checkbox each fill
''' it again. Each fill builds a new data object through Clase from lblNombreTabla, so that label,
''' lblNombreCampo, lblSort and the sort values in ViewState carry the state between requests.
''' </summary>
Public Class EntidadABCStr
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Any table name other than the three listed falls through the Select, and the function then
    ''' returns Nothing.
    ''' </summary>
    Private Function Clase()
        Select Case lblNombreTabla.Text
            Case "EstadoCalidad"
                Return New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)
            Case "CentroCosto"
                Return New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.CentroCosto)
            Case "Filial"
                Return New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.Filial)
        End Select

    End Function
    ''' <summary>
    ''' Fills the grid again and keeps the current sort. It starts from the table's key field in
    ''' ascending order, and a field and direction stored in ViewState by refreshGrid(String)
    ''' replace that default.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objGrid
        Dim _ds As DataSet

        objGrid = Clase()
        '---- Inicializa el grid
        objGrid.CampoOrdena = lblNombreCampo.Text
        ' lblSort gets the key field only until a sort has been stored. A first click on the key
        ' column then counts as a repeat click and sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objGrid.CampoOrdena
        objGrid.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objGrid.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objGrid.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' An empty or blank search box reads the whole table. Otherwise ComboSeleccion maps the
        ' index selected in ddlBusqueda to the column that is searched for the trimmed text.
        If Trim(txtBusqueda.Text) = Nothing Then
            _ds = objGrid.Selecciona(True)
        Else
            objGrid.CampoBusca = objGrid.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objGrid.ValorBusca = Trim(txtBusqueda.Text)
            _ds = objGrid.SeleccionaBusca(True)
        End If


        ' On a data error only the message is shown, and the grid keeps what it already shows.
        If objGrid.Err Then
            DisplayError(Me, objGrid.ErrorStr, False)
        Else
            DGDatos.DataSource = _ds
            ' Binding throws when CurrentPageIndex is past the last page of a smaller result, for
            ' example after a filter. The Catch goes back to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch errGrid As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' When rows are present, the paging choice is saved for this user and page path.
                ' An empty result is bound again with no source.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        objGrid = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. A new field sorts ascending. Clicking the same field again sorts it
    ''' descending and clears lblSort, so a third click is ascending again. Example: Nombre gives
    ''' ASC, then DESC, then ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objGrid
        Dim _ds As DataSet

        objGrid = Clase()

        ' The sort expression "ID" stands for the table's own key column, named in lblNombreCampo.
        If _CampoOrdena = "ID" Then
            _CampoOrdena = lblNombreCampo.Text
        End If

        objGrid.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objGrid.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objGrid.TipoOrdena = "ASC"
        End If
        ' Storing the field and direction here lets later refreshes from paging, filtering or the
        ' checkbox keep this order.
        ViewState("CampoOrdena") = objGrid.CampoOrdena
        ViewState("TipoOrdena") = objGrid.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            _ds = objGrid.Selecciona(True)
        Else
            objGrid.CampoBusca = objGrid.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objGrid.ValorBusca = Trim(txtBusqueda.Text)
            _ds = objGrid.SeleccionaBusca(True)
        End If

        If objGrid.Err Then
            DisplayError(Me, objGrid.ErrorStr, False)
        Else
            DGDatos.DataSource = _ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch errGrid As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objGrid = Nothing
    End Sub
    ''' <summary>
    ''' Any other table name leaves both labels unchanged.
    ''' </summary>
    Private Sub ObtieneTitulo()
        Select Case lblNombreTabla.Text
            Case "EstadoCalidad"
                lblTitulo.Text = "Estados Calidad"
                lblSubtitulo.Text = "Estado Calidad"
            Case "CentroCosto"
                lblTitulo.Text = "Centros de Costo"
                lblSubtitulo.Text = "Centro Costo"
            Case "Filial"
                lblTitulo.Text = "Filiales"
                lblSubtitulo.Text = "Filial"
        End Select
    End Sub

    ''' <summary>
    ''' This key field is the default sort column and takes the place of the "ID" sort expression.
    ''' </summary>
    Private Sub ObtieneCampo()
        Select Case lblNombreTabla.Text
            Case "EstadoCalidad"
                lblNombreCampo.Text = "IDEstadoCalidad"
            Case "CentroCosto"
                lblNombreCampo.Text = "IDCentroCosto"
            Case "Filial"
                lblNombreCampo.Text = "IDFilial"

        End Select
    End Sub

    ''' <summary>
    ''' Restores this user's saved paging choice into chkPaginacion, then turns grid paging on or
    ''' off to match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Call IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If


    End Sub
    ''' <summary>
    ''' The combo is filled before the error check, but the saved search and paging are restored
    ''' only when the entity object reports no error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _grid
        _grid = Clase()
        _grid.ComboBusqueda(ddlBusqueda)
        'Obtiene el nombre del campo de la tabla seleccionada
        ObtieneCampo()
        ObtieneTitulo()

        If _grid.Err Then
            DisplayError(Me, _grid.ErrorStr, False)
        Else
            Call IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)

            ' Inicializa la paginacion
            Call InicializaPaginacion()
        End If

        _grid = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim Nivel1 As Integer
        Dim Nivel2 As Integer

        Dim objSeg As New Seguridad_Class
        ' objSeg.EliminaCookie runs on postbacks only, before validation.
        If Page.IsPostBack Then
            objSeg.EliminaCookie(Page)
        End If

        ' All three entities map to levels 5 and 101. An unknown entity leaves both at zero.
        Select Case Page.Request.QueryString.Get("Entidad")
            Case "EstadoCalidad"
                Nivel1 = 5 : Nivel2 = 101
            Case "CentroCosto"
                Nivel1 = 5 : Nivel2 = 101
            Case "Filial"
                Nivel1 = 5 : Nivel2 = 101
        End Select

        If Not objSeg.Valida(User.Identity.Name, Session.Item("Rol"), TipoAplicacion.LORSANIX, Nivel1, Nivel2) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button is shown only when the user also has write permission at the same
            ' levels.
            cmdAlta.Visible = objSeg.Valida(User.Identity.Name, Session.Item("Rol"), TipoAplicacion.LORSANIX, Nivel1, Nivel2, TipoPermiso.Escritura)
        End If

        objSeg = Nothing
    End Sub
    ''' <summary>
    ''' Permissions are checked on every request. The grid is set up only on the first request, and
    ''' only when Entidad is not "0".
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Call ValidaPermisos()

        If Not Page.IsPostBack Then
            If Page.Request.QueryString.Get("Entidad") <> "0" Then
                lblUsuario.Text = User.Identity.Name
                'Se carga el nombre de la tabla seleccionada
                txtNombreTabla.Text = Page.Request.QueryString.Get("Entidad")
                lblNombreTabla.Text = txtNombreTabla.Text

                Call IniciaCamposGrid()
                Call refreshGrid()
            End If
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is filled again only when EscribeBusqueda returns True after saving the chosen
        ' column and text.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            Call refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid binds the grid.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) <> Nothing Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' refreshGrid then saves the checkbox state, but only if the result has rows.
        Call refreshGrid()

    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' When the footer is bound, DGDatos.Items holds only the rows already bound. With paging
        ' on, that is the count on the current page, not the table total.
        If e.Item.ItemType = System.Web.UI.WebControls.ListItemType.Footer Then
            e.Item.Cells(0).Text = "Registros:"
            e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End If
    End Sub
End Class
