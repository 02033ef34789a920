' Shows shipment-detail rows for one warehouse and company in a sortable, optionally paged
' DataGrid, narrowed by shipment, picking and loading state and by a free-text search. On the
' first request Page_Load checks access, then Inicializa fills the filter text boxes from the
' query string or, when IDBodega is absent, from values saved per user and page path. refreshGrid
' sets the sort on a new DetalleEmbarque_Class, and Grid chooses the query and binds it. The text
' boxes and view state carry the filters and sort across postbacks, and every grid event ends in
' refreshGrid. Each bind that returns rows saves the filters through EscribeValores, so a later
' visit without parameters restores them.
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoEmbarqueDet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Numeric shipment-state ids as they appear in txtIDEstadoEmbarque; the page treats only
    ''' Surtiendo (4) and SurtidoCargandoListoCierre (6) specially, as the states that also carry
    ''' picking and loading filters.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
        EnTransito = 8
        EntregaConfirmada = 9
        CanceladoPorDevolucion = 10
    End Enum
    ''' <summary>
    ''' Picking-state ids held in txtIDEstadoSurtido; Grid tests only Surtiendo (5) and Surtido (6).
    ''' </summary>
    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum
    ''' <summary>
    ''' Loading-state ids held in txtIDEstadoCarga; Grid tests PorCargar (1) and Cargado (3).
    ''' </summary>
    Private Enum EstadoCarga
        PorCargar = 1
        EnProceso = 2
        Cargado = 3
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The txtID* boxes keep the active filter ids between postbacks, since only the first request
    ''' reads the query string or the saved values.
    ''' </summary>
    Protected WithEvents txtIDEstadoEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreEstadoSurtido As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoSurtido As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCarga As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Variables PC"
    ''' <summary>
    ''' Saves the current filter ids under keys made of the user name plus this page's path plus a
    ''' field suffix; ObtieneValores reads the same keys back. Grid calls it only after a bind that
    ''' showed rows, so an empty result leaves the last useful filters stored.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _Variables As New VariablesPC_Class

        _Variables.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", Me.txtIDBodega.Text)
        _Variables.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania", Me.txtIDCompania.Text)

        _Variables.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoEmbarque", Me.txtIDEstadoEmbarque.Text)
        _Variables.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoSurtido", Me.txtIDEstadoSurtido.Text)
        _Variables.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCarga", Me.txtIDEstadoCarga.Text)

        ' A write failure only shows a message; the page keeps working.
        If _Variables.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

#End Region

#Region "Procedimientos de Datos"
    ''' <summary>
    ''' Copies the filters from the text boxes onto the caller's DetalleEmbarque_Class, which
    ''' already carries the sort, picks one of five query types, and binds the result to DGDatos.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleEmbarque As DetalleEmbarque_Class)
        Dim _tDataSet As DataSet
        Dim _IDEstadoEmbarque As Integer
        Dim _IDEstadoSurtido As Integer
        Dim _IDEstadoCarga As Integer

        ' The text-box values go through SSi and CInt; text that CInt cannot convert raises an
        ' exception here, before any query runs.
        _IDEstadoEmbarque = CInt(SSi(Me.txtIDEstadoEmbarque.Text, Nothing, Me.txtIDEstadoEmbarque.Text))
        _IDEstadoSurtido = CInt(SSi(Me.txtIDEstadoSurtido.Text, Nothing, Me.txtIDEstadoSurtido.Text))
        _IDEstadoCarga = CInt(SSi(Me.txtIDEstadoCarga.Text, Nothing, Me.txtIDEstadoCarga.Text))

        ' IDBodega and IDCompania must hold numbers; CLng throws on empty or non-numeric text.
        _DetalleEmbarque.IDBodega = CLng(Me.txtIDBodega.Text)
        _DetalleEmbarque.IDCompania = CLng(Me.txtIDCompania.Text)

        ' A search term is sent only when the box has non-blank text; the field is found from the
        ' dropdown position under the "Monitoreo" list that IniciaCamposGrid loaded.
        If Trim(Me.txtBusqueda.Text) <> Nothing Then
            _DetalleEmbarque.CampoBusca = _DetalleEmbarque.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, "Monitoreo")
            _DetalleEmbarque.ValorBusca = Trim(Me.txtBusqueda.Text)
        End If

        ' A shipment state of 0 means all states and selects the general report query below.
        If _IDEstadoEmbarque > 0 Then
            _DetalleEmbarque.IDEstadoEmbarque = _IDEstadoEmbarque
            ' Picking and loading filters apply only to states 4 and 6. Example: state 6, picking
            ' 6, loading 3 gives EnSurtidoCargadoListoCierre. State 6, picking 6, loading 2 fails
            ' this test and falls to the combined SICC query, as does any state 4 whose picking
            ' state is not 5.
            If _IDEstadoEmbarque = EstadoEmbarque.Surtiendo Or _IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre Then
                _DetalleEmbarque.IDEstadoSurtido = _IDEstadoSurtido
                _DetalleEmbarque.IDEstadoCarga = _IDEstadoCarga
                If _IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre And _IDEstadoSurtido = EstadoSurtido.Surtido And (_IDEstadoCarga = EstadoCarga.PorCargar Or _IDEstadoCarga = EstadoCarga.Cargado) Then
                    If _IDEstadoCarga = EstadoCarga.PorCargar Then
                        _tDataSet = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.EnSurtidoPorCargar)
                    Else
                        _tDataSet = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.EnSurtidoCargadoListoCierre)
                    End If
                ElseIf _IDEstadoEmbarque = EstadoEmbarque.Surtiendo And _IDEstadoSurtido = EstadoSurtido.Surtiendo Then
                    _tDataSet = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.EnEstadoEmbarque)
                Else
                    _tDataSet = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.EnEdoEmbarqueEdoSurtidoEdoCargaSICC)
                End If
            Else
                ' Any other specific state filters by shipment state alone.
                _tDataSet = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.EnEstadoEmbarque)
            End If
        Else
            _tDataSet = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.ReporteEmbarque)
        End If
        ' On a query error the grid keeps its previous contents and only the message is shown.
        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            DGDatos.DataSource = _tDataSet
            ' When a narrower result has fewer pages than CurrentPageIndex, DataGrid throws on
            ' DataBind; the catch returns to the first page and binds again.
            Try
                Me.chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Items counts the rows on the page shown. With rows, the filters are saved;
                ' without rows, the grid is rebound to no source so nothing stale stays visible.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If Not _tDataSet Is Nothing Then
            _tDataSet.Dispose()
            _tDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Refresh without a new sort column: uses the sort in view state when one exists, otherwise
    ''' the default of embarque id then detail id, ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        _DetalleEmbarque.CampoOrdena = "DE.IDEmbarque, DE.IDDetalleEmbarque"
        ' On the first refresh lblSort is set to the default expression, which no column's sort
        ' expression equals, so the first header click sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DetalleEmbarque.CampoOrdena
        _DetalleEmbarque.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleEmbarque.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleEmbarque.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_DetalleEmbarque)

        _DetalleEmbarque = Nothing
    End Sub
    ''' <summary>
    ''' Handles a header click: maps three column names to their DE-qualified forms, passes any
    ''' other expression through, and toggles direction.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim tDataSet As DataSet
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        Select Case _CampoOrdena
            Case "IDEmbarque"
                _DetalleEmbarque.CampoOrdena = "DE.IDEmbarque"
            Case "IDAnden"
                _DetalleEmbarque.CampoOrdena = "DE.IDAnden"
            Case "Observacion"
                _DetalleEmbarque.CampoOrdena = "DE.Observacion"
            Case Else
                _DetalleEmbarque.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last column sorted ascending. Example: clicking IDEmbarque stores
        ' "IDEmbarque" and sorts ASC; clicking it again clears the label and sorts DESC; a third
        ' click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleEmbarque.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleEmbarque.TipoOrdena = "ASC"
        End If
        ' Storing the sort in view state lets later paging, filtering and paging-toggle refreshes
        ' keep it.
        ViewState("CampoOrdena") = _DetalleEmbarque.CampoOrdena
        ViewState("TipoOrdena") = _DetalleEmbarque.TipoOrdena

        Grid(_DetalleEmbarque)

        _DetalleEmbarque = Nothing

        If Not tDataSet Is Nothing Then
            tDataSet.Dispose()
            tDataSet = Nothing
        End If
    End Sub
#End Region

#Region "Inicializar"

    ''' <summary>
    ''' Restores the filters saved by EscribeValores for this user and page, used when the page
    ''' opens without IDBodega in the query string.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _Variables As New VariablesPC_Class

        Me.txtIDBodega.Text = _Variables.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        ' Bodega and company names are looked up from the restored ids, so a numeric saved id is
        ' required here.
        Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))

        Me.txtIDCompania.Text = _Variables.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania")
        Me.txtNombreCompania.Text = Compania_Class.readIndex(CLng(Me.txtIDCompania.Text))

        Me.txtIDEstadoEmbarque.Text = _Variables.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoEmbarque")
        ' Picking and loading ids are restored only for shipment states 4 and 6, matching the
        ' states where Grid uses them; an empty saved value leaves its name box untouched.
        If CDbl(Me.txtIDEstadoEmbarque.Text) > 0 Then
            Me.txtNombreEstadoEmbarque.Text = EntidadC_Class.readIndex(CInt(Me.txtIDEstadoEmbarque.Text), EntidadC_Class.Entidad.EstadoEmbarque)
            If CInt(Me.txtIDEstadoEmbarque.Text) = EstadoEmbarque.Surtiendo Or CInt(Me.txtIDEstadoEmbarque.Text) = EstadoEmbarque.SurtidoCargandoListoCierre Then
                Me.txtIDEstadoSurtido.Text = _Variables.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoSurtido")
                If Me.txtIDEstadoSurtido.Text <> Nothing Then
                    Me.txtNombreEstadoSurtido.Text = EntidadC_Class.readIndex(CInt(Me.txtIDEstadoSurtido.Text), EntidadC_Class.Entidad.EstadoSurtido)
                End If
                Me.txtIDEstadoCarga.Text = _Variables.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCarga")
                If Me.txtIDEstadoCarga.Text <> Nothing Then
                    Me.txtNombreEstadoCarga.Text = EntidadC_Class.readIndex(CInt(Me.txtIDEstadoCarga.Text), EntidadC_Class.Entidad.EstadoCarga)
                End If
            End If
        Else
            ' A zero shipment state is shown as all states, and Grid then runs the general report.
            Me.txtNombreEstadoEmbarque.Text = "Todos los estados"
        End If

        _Variables = Nothing
    End Sub
    ''' <summary>
    ''' Fills the search dropdown from the "Monitoreo" field list, then restores the user's last
    ''' search choice and text for this page; the restore is skipped if loading the list failed.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        _DetalleEmbarque.ComboBusqueda(Me.ddlBusqueda, "Monitoreo")
        If _DetalleEmbarque.Err Then
            Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
        End If

        _DetalleEmbarque = Nothing
    End Sub
    ''' <summary>
    ''' Restores the user's paging preference into chkPaginacion and mirrors it onto
    ''' DGDatos.AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()

        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)

        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' Paging and search controls are set up first, then the filters; the presence of IDBodega in
    ''' the query string decides whether all filters come from the URL or from saved values.
    ''' </summary>
    Private Sub Inicializa()
        InicializaPaginacion()
        IniciaCamposGrid()

        Me.txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        If Me.txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))


            ' IDCompania is read only when IDBodega is present and must then also be numeric.
            Me.txtIDCompania.Text = Me.Page.Request.QueryString.Get("IDCompania")
            Me.txtNombreCompania.Text = Compania_Class.readIndex(CLng(Me.txtIDCompania.Text))

            ' When the shipment state converts to 0, "0" is stored, which the test below shows as
            ' all states.
            Me.txtIDEstadoEmbarque.Text = CStr(IIf(CDbl(Me.Page.Request.QueryString.Get("IDEstadoEmbarque")) = Nothing, 0, Me.Page.Request.QueryString.Get("IDEstadoEmbarque")))
            If CDbl(Me.txtIDEstadoEmbarque.Text) > 0 Then
                Me.txtNombreEstadoEmbarque.Text = EntidadC_Class.readIndex(CInt(Me.txtIDEstadoEmbarque.Text), EntidadC_Class.Entidad.EstadoEmbarque)
                If CInt(Me.txtIDEstadoEmbarque.Text) = EstadoEmbarque.Surtiendo Or CInt(Me.txtIDEstadoEmbarque.Text) = EstadoEmbarque.SurtidoCargandoListoCierre Then
                    ' A picking or loading state that converts to 0 is stored as empty text, so
                    ' its name lookup is skipped.
                    Me.txtIDEstadoSurtido.Text = CStr(IIf(CDbl(Me.Page.Request.QueryString.Get("IDEstadoSurtido")) = Nothing, Nothing, Me.Page.Request.QueryString.Get("IDEstadoSurtido")))
                    If Me.txtIDEstadoSurtido.Text <> Nothing Then
                        Me.txtNombreEstadoSurtido.Text = EntidadC_Class.readIndex(CInt(Me.txtIDEstadoSurtido.Text), EntidadC_Class.Entidad.EstadoSurtido)
                    End If
                    Me.txtIDEstadoCarga.Text = CStr(IIf(CDbl(Me.Page.Request.QueryString.Get("IDEstadoCarga")) = Nothing, Nothing, Me.Page.Request.QueryString.Get("IDEstadoCarga")))
                    If Me.txtIDEstadoCarga.Text <> Nothing Then
                        Me.txtNombreEstadoCarga.Text = EntidadC_Class.readIndex(CInt(Me.txtIDEstadoCarga.Text), EntidadC_Class.Entidad.EstadoCarga)
                    End If
                End If
            Else
                Me.txtNombreEstadoEmbarque.Text = "Todos los estados"
            End If

        Else
            ObtieneValores()
        End If

    End Sub

#End Region

#Region "Aspectos de Acceso"
    ''' <summary>
    ''' Runs on every request, postbacks included, before any event handler; a failed check
    ''' redirects away from the page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        ' The security cookie is removed only on postbacks.
        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 4, 48) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub
#End Region

#Region "Page y Controles"
    ''' <summary>
    ''' Only the first request initializes and binds; on postbacks the event handlers below rebind
    ''' through refreshGrid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name

            Inicializa()
            refreshGrid()

        End If
    End Sub
    ''' <summary>
    ''' The grid's sort expression is passed as the column name that the overload maps and toggles.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index must be set before refreshGrid, since DataBind reads CurrentPageIndex.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' The parameterless refresh keeps the last column sort, so changing the page
        ' keeps any column sort.
        refreshGrid()
    End Sub
    ''' <summary>
    ''' The footer is bound after the data rows, so its count shows the rows on the displayed page,
    ''' not the full result when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub
    ''' <summary>
    ''' Switching paging changes AllowPaging before rebinding, so the grid redraws at once with or
    ''' without pages.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub
    ''' <summary>
    ''' The search choice and text are saved for this user and page first; the grid is rebuilt only
    ''' if EscribeBusqueda returns True, and Grid then reads the same boxes.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If LORSANIX.Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

#End Region


End Class
