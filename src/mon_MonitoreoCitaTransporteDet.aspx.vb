' Lists the transaction history of transport appointments for one warehouse and company in a
' DataGrid, with an optional search field and an optional appointment-state filter. Page_Load
' checks permissions on every request. On the first request it takes the warehouse, company and
' state IDs from the query string, or from values saved earlier for the same user and page, and
' then runs AplicaFiltro to query and bind the grid. Sorting, paging, the paging check box and the
' filter button all run AplicaFiltro again. The IDs sit in the text boxes between postbacks, and
' lblSort holds the column that is sorted ascending.
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient


Public Class mon_MonitoreoCitaTransporteDet
    Inherits System.Web.UI.Page

#Region "Enumeraciones"

    Private Enum EstadoCita
        Programada = 1
        CumplidaATiempo = 2
        CumplidaTarde = 3
        Incumplida = 4
    End Enum

    Private Enum TipoTransaccion
        CumplidaATiempo = 45
        CumplidaTarde = 46
    End Enum

#End Region

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Must hold numeric text before any query runs, because both query overloads convert it with
    ''' CType(..., Long).
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the sort expression last applied in ascending order. A descending sort clears it, so
    ''' clicking the same header a third time sorts ascending again.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the login name on the first request. Every saved page value and saved search setting
    ''' is keyed by this user name.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDEstadoCita As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCita As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Saves the three current IDs for this user under keys made from the page path plus a suffix.
    ''' For example, the path /mon/p.aspx gives the key "/mon/p.aspx.IDBodega". ObtieneValores later
    ''' reads the same keys, so a visit without query parameters reopens the last warehouse, company
    ''' and state that returned rows.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _VariablesPC As New VariablesPC_Class
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCita", txtIDEstadoCita.Text)
        ' Err is checked only once, after all three writes, so one message covers a failure in any
        ' of them.
        If _VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Default query, used on the first load, on page changes, on the paging toggle and by the
    ''' filter button. It always orders by IDCitaTransporte ascending and records that column in
    ''' lblSort, so a later click on that header sorts it descending.
    ''' </summary>
    Private Sub HistTransCitaTransporte()
        Dim _MyHistTransCitaTransporte As New HistTransCitaTransporte_Class
        Dim _MyDataSet As DataSet

        '****************************************************************************
        'Inicializa propiedades
        '****************************************************************************
        _MyHistTransCitaTransporte.CampoOrdena = "IDCitaTransporte"
        lblSort.Text = _MyHistTransCitaTransporte.CampoOrdena
        _MyHistTransCitaTransporte.TipoOrdena = "ASC"
        _MyHistTransCitaTransporte.IDBodega = CType(txtIDBodega.Text, Long)
        _MyHistTransCitaTransporte.IDCompania = CType(txtIDCompania.Text, Long)

        '****************************************************************************
        'Opcion de la busqueda
        '****************************************************************************
        If Trim(txtBusqueda.Text) <> Nothing Then
            ' ComboSeleccion turns the selected dropdown position into a field name using the
            ' "Monitoreo" list, the same list IniciaCamposGrid loads into ddlBusqueda, so the
            ' positions match.
            _MyHistTransCitaTransporte.CampoBusca = _MyHistTransCitaTransporte.ComboSeleccion(ddlBusqueda.SelectedIndex, "Monitoreo")
            _MyHistTransCitaTransporte.ValorBusca = Trim(txtBusqueda.Text)
        End If

        '****************************************************************************
        'Filtra por Estado de la Cita
        '****************************************************************************
        If CInt(SSi(txtIDEstadoCita.Text, Nothing, txtIDEstadoCita.Text)) > 0 Then
            _MyHistTransCitaTransporte.IDEstadoCita = txtIDEstadoCita.Text
        End If
        _MyDataSet = _MyHistTransCitaTransporte.Selecciona(HistTransCitaTransporte_Class.OpcionConsulta.SeleccionaEnEstadoCita)

        ' On a query error the grid keeps its previous data and only the message is shown.
        If _MyHistTransCitaTransporte.Err Then
            Common_Class.DisplayError(Me, _MyHistTransCitaTransporte.ErrorStr, False)
        Else
            DGDatos.DataSource = _MyDataSet
            ' The outer Try exists for its Finally. The inner Try retries the bind when the first
            ' DataBind fails. For example, if the grid was on page 3 and a new filter returns one
            ' page, the stale CurrentPageIndex makes the DataGrid throw. The catch resets the grid
            ' to page 0 and binds again. RevisaTamanoGrid gets the paging check box and the grid
            ' after each bind.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' This runs whether or not the retry succeeded. If rows are shown, the current IDs
                ' are saved for later visits. If there are none, binding Nothing clears the grid
                ' so no stale rows stay on screen.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        _MyHistTransCitaTransporte = Nothing
        ' The DataSet is disposed only after binding, because DataBind reads from it.
        If Not _MyDataSet Is Nothing Then
            _MyDataSet.Dispose()
            _MyDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sort overload, called with the DataGrid's sort expression. IDCitaTransporte and IDAnden are
    ''' passed to the query with the CT prefix; any other expression is passed unchanged.
    ''' </summary>
    Private Sub HistTransCitaTransporte(ByVal _CampoOrdena As String)
        Dim _MyHistTransCitaTransporte As New HistTransCitaTransporte_Class
        Dim _MyDataSet As DataSet

        '****************************************************************************
        'Inicializa propiedades
        '****************************************************************************
        Select Case _CampoOrdena
            Case "IDCitaTransporte"
                _MyHistTransCitaTransporte.CampoOrdena = "CT.IDCitaTransporte"
            Case "IDAnden"
                _MyHistTransCitaTransporte.CampoOrdena = "CT.IDAnden"
            Case Else
                _MyHistTransCitaTransporte.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort keeps the unprefixed expression, so it can be compared with the next header
        ' click. Example: lblSort holds "IDCitaTransporte" and the user clicks IDAnden, giving ASC
        ' with lblSort set to "IDAnden". A second click gives DESC and clears lblSort. A third
        ' click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _MyHistTransCitaTransporte.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _MyHistTransCitaTransporte.TipoOrdena = "ASC"
        End If
        ' The same warehouse, company, search and state rules as the default overload apply here,
        ' so a sort never widens or narrows the rows shown.
        _MyHistTransCitaTransporte.IDBodega = CType(txtIDBodega.Text, Long)
        _MyHistTransCitaTransporte.IDCompania = CType(txtIDCompania.Text, Long)

        '****************************************************************************
        'Opcion de la busqueda
        '****************************************************************************
        If Trim(txtBusqueda.Text) <> Nothing Then
            _MyHistTransCitaTransporte.CampoBusca = _MyHistTransCitaTransporte.ComboSeleccion(ddlBusqueda.SelectedIndex, "General")
            _MyHistTransCitaTransporte.ValorBusca = Trim(txtBusqueda.Text)
        End If

        '****************************************************************************
        'Filtra por Estado de la Cita
        '****************************************************************************
        If CInt(SSi(txtIDEstadoCita.Text, Nothing, txtIDEstadoCita.Text)) > 0 Then
            _MyHistTransCitaTransporte.IDEstadoCita = txtIDEstadoCita.Text
        End If
        _MyDataSet = _MyHistTransCitaTransporte.Selecciona(HistTransCitaTransporte_Class.OpcionConsulta.SeleccionaEnEstadoCita)


        If _MyHistTransCitaTransporte.Err Then
            Common_Class.DisplayError(Me, _MyHistTransCitaTransporte.ErrorStr, False)
        Else
            ' The bind, page-reset retry and empty-result handling below behave the same as in the
            ' default overload.
            DGDatos.DataSource = _MyDataSet
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        _MyHistTransCitaTransporte = Nothing
        If Not _MyDataSet Is Nothing Then
            _MyDataSet.Dispose()
            _MyDataSet = Nothing
        End If
    End Sub

    Private Sub CitaTransporte()
        Dim _MyCitaTransporte As New CitaTransporte_Class
        Dim _MyDataSet As DataSet

        '****************************************************************************
        'Inicializa propiedades
        '****************************************************************************
        _MyCitaTransporte.CampoOrdena = "IDCitaTransporte"
        lblSort.Text = _MyCitaTransporte.CampoOrdena
        _MyCitaTransporte.TipoOrdena = "ASC"
        _MyCitaTransporte.IDBodega = CType(txtIDBodega.Text, Long)
        _MyCitaTransporte.IDCompania = CType(txtIDCompania.Text, Long)

        '****************************************************************************
        'Opcion de la busqueda
        '****************************************************************************
        If Trim(txtBusqueda.Text) <> Nothing Then
            _MyCitaTransporte.CampoBusca = _MyCitaTransporte.ComboSeleccion(ddlBusqueda.SelectedIndex, "Monitoreo")
            _MyCitaTransporte.ValorBusca = Trim(txtBusqueda.Text)
        End If

        '****************************************************************************
        'Filtra por Estado de la Cita
        '****************************************************************************
        If CInt(SSi(txtIDEstadoCita.Text, Nothing, txtIDEstadoCita.Text)) > 0 Then
            _MyCitaTransporte.IDEstadoCita = txtIDEstadoCita.Text
        End If
        _MyDataSet = _MyCitaTransporte.Selecciona(CitaTransporte_Class.OpcionConsulta.SeleccionaEnEstadoCita)

        If _MyCitaTransporte.Err Then
            Common_Class.DisplayError(Me, _MyCitaTransporte.ErrorStr, False)
        Else
            DGDatos.DataSource = _MyDataSet
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        _MyCitaTransporte = Nothing
        If Not _MyDataSet Is Nothing Then
            _MyDataSet.Dispose()
            _MyDataSet = Nothing
        End If
    End Sub

    Private Sub CitaTransporte(ByVal _CampoOrdena As String)
        Dim _MyCitaTransporte As New CitaTransporte_Class
        Dim _MyDataSet As DataSet

        '****************************************************************************
        'Inicializa propiedades
        '****************************************************************************
        Select Case _CampoOrdena
            Case "IDCitaTransporte"
                _MyCitaTransporte.CampoOrdena = "CT.IDCitaTransporte"
            Case "IDAnden"
                _MyCitaTransporte.CampoOrdena = "CT.IDAnden"
            Case Else
                _MyCitaTransporte.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _MyCitaTransporte.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _MyCitaTransporte.TipoOrdena = "ASC"
        End If
        _MyCitaTransporte.IDBodega = CType(txtIDBodega.Text, Long)
        _MyCitaTransporte.IDCompania = CType(txtIDCompania.Text, Long)

        '****************************************************************************
        'Opcion de la busqueda
        '****************************************************************************
        If Trim(txtBusqueda.Text) <> Nothing Then
            _MyCitaTransporte.CampoBusca = _MyCitaTransporte.ComboSeleccion(ddlBusqueda.SelectedIndex, "General")
            _MyCitaTransporte.ValorBusca = Trim(txtBusqueda.Text)
        End If

        '****************************************************************************
        'Filtra por Estado de la Cita
        '****************************************************************************
        If CInt(SSi(txtIDEstadoCita.Text, Nothing, txtIDEstadoCita.Text)) > 0 Then
            _MyCitaTransporte.IDEstadoCita = txtIDEstadoCita.Text
        End If
        _MyDataSet = _MyCitaTransporte.Selecciona(CitaTransporte_Class.OpcionConsulta.SeleccionaEnEstadoCita)

        If _MyCitaTransporte.Err Then
            Common_Class.DisplayError(Me, _MyCitaTransporte.ErrorStr, False)
        Else
            DGDatos.DataSource = _MyDataSet
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        _MyCitaTransporte = Nothing
        If Not _MyDataSet Is Nothing Then
            _MyDataSet.Dispose()
            _MyDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Single entry point for every refresh. A missing or empty sort expression counts as Nothing
    ''' in VB and selects the default ascending query; any other value goes to the sort overload,
    ''' which toggles the direction.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If _CampoOrdena = Nothing Then HistTransCitaTransporte() Else HistTransCitaTransporte(_CampoOrdena)
    End Sub


    ''' <summary>
    ''' Restores the IDs saved by EscribeValores for this user and page path and looks up their
    ''' display names. lblUsuario must already hold the user name, because it is part of every key.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _VariablesPC As New VariablesPC_Class

        '****************************************************************************
        'Lee Valores de Persisten
        '****************************************************************************
        txtIDBodega.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtIDCompania.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)

        txtIDEstadoCita.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCita")
        ' A state ID above 0 shows that state's name from EstadoCita. Otherwise the box shows the
        ' all-states label, which matches the query skipping the state filter.
        If txtIDEstadoCita.Text > 0 Then
            txtNombreEstadoCita.Text = EntidadC_Class.readIndex(txtIDEstadoCita.Text, EntidadC_Class.Entidad.EstadoCita)
        Else
            txtNombreEstadoCita.Text = "Todos los estados"
        End If
        _VariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' Fills ddlBusqueda with the "Monitoreo" search fields, then restores this user's last search
    ''' for the page. That search is saved by EscribeBusqueda in the filter button handler, under
    ''' the same user and page path.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        '****************************************************************************
        'Carga combo de Busquedas
        '****************************************************************************
        Dim _MyCitaTransporte As New CitaTransporte_Class

        _MyCitaTransporte.ComboBusqueda(ddlBusqueda, "Monitoreo")
        If _MyCitaTransporte.Err Then
            ' If the dropdown cannot be loaded, no saved search is restored, so the search box
            ' stays as rendered.
            Common_Class.DisplayError(Me, _MyCitaTransporte.ErrorStr, False)
        Else
            '***********************************************************************
            'Inicia los controles sobre columnas del DataGrid
            '***********************************************************************
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        End If
        _MyCitaTransporte = Nothing
    End Sub

    ''' <summary>
    ''' The query parameter IDBodega decides where the starting values come from. When it is
    ''' present, company and state come from the query string too. When it is absent, all three come
    ''' from the values saved for this user. The search fields are prepared first, so the restored
    ''' search is in place before AplicaFiltro runs.
    ''' </summary>
    Private Sub Inicializa()
        '-------------------------------------------------------------------------------
        'Inicializa los campos de búsqueda
        '-------------------------------------------------------------------------------
        IniciaCamposGrid()

        '****************************************************************************
        'Lee los parametros de la llamada a la pagina
        '****************************************************************************
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            txtIDCompania.Text = Me.Page.Request.QueryString.Get("IDCompania")
            txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)

            ' A state parameter equal to 0 is stored as 0, which later means all states. Any other
            ' value is copied as given.
            txtIDEstadoCita.Text = IIf(Me.Page.Request.QueryString.Get("IDEstadoCita") = 0, 0, Me.Page.Request.QueryString.Get("IDEstadoCita"))
            If txtIDEstadoCita.Text > 0 Then
                txtNombreEstadoCita.Text = EntidadC_Class.readIndex(txtIDEstadoCita.Text, EntidadC_Class.Entidad.EstadoCita)
            Else
                txtNombreEstadoCita.Text = "Todos los estados"
            End If
        Else
            ObtieneValores()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, before any data is read. On postbacks EliminaCookie is called first.
    ''' Valida then checks the user name and the session role against the listed codes. If it fails,
    ''' the user is redirected to the invalid-access page and Response.Redirect ends the request, so
    ''' nothing after it runs.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Security_Class As New Seguridad_Class
        '***********************************************************************
        'Valida la lista que aparece abajo se cumpla
        '***********************************************************************
        '1-. Operador de Menu
        '1-. Agente
        '4-. Administrador de Sistema
        '***********************************************************************
        If Me.Page.IsPostBack = True Then
            _Security_Class.EliminaCookie(Me.Page)
        End If
        If Not _Security_Class.Valida(User.Identity.Name, Session("Rol"), 1, 4, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        _Security_Class = Nothing
    End Sub
    ''' <summary>
    ''' The order matters: permissions first, then, on the first request only, the user name, then
    ''' the initial values, then the first query. On postbacks the text boxes keep their values in
    ''' view state, and the grid is rebound only by the event handlers below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*******************************************************************************
        ' Cada vez que se carga la página se validan los permisos
        '*******************************************************************************
        ValidaPermisos()

        '*******************************************************************************
        ' Si la página se carga por primera vez
        '*******************************************************************************
        If Me.Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name

            '*****************************************************************************
            ' Inicializa la forma
            '*****************************************************************************
            Inicializa()

            '*****************************************************************************
            'Aplica los filtros de la página
            '*****************************************************************************
            AplicaFiltro()
        End If
    End Sub
    ''' <summary>
    ''' Passes the clicked column's sort expression on, so the ascending/descending toggle in the
    ''' sort overload applies.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index must be set before rebinding. AplicaFiltro then calls the default
    ''' overload, so the page is drawn in IDCitaTransporte ascending order.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer is created after the data rows, so Items.Count is the number of rows on the page
    ''' being shown. For example, a page of 10 rows shows "Registros: 10", not the total for the
    ''' query.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' AllowPaging changes nothing on screen until the grid is bound again, which is why the data
    ''' is queried again right after it is set.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The search field and text are saved for this user and page first. The grid is queried again
    ''' only when EscribeBusqueda returns True, so a failed save leaves the current rows shown.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            AplicaFiltro()
        End If
    End Sub

End Class
