''' <summary>
''' An ASP.NET page that lists transport appointments for a warehouse, with optional filters for
''' reception type, appointment status and day. Every request first checks permissions; the first
''' request then loads the session's company and, when a warehouse is already filled in, applies the
''' filter. Later requests rebuild the grid only from the filter button, sort links, page links or
''' the paging checkbox. Each of these goes through AplicaFiltro, which fills the name boxes,
''' requires the warehouse/company settings to allow appointments, and then calls a refreshGrid
''' overload that hands the query to Grid. The sort column and direction are kept in ViewState and
''' lblSort so that paging keeps the last order.
''' </summary>
Public Class cit_CitaTransporte
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub EscribeValores()
        Dim var As New VariablesPC_Class

        ' Each value is stored for the current user under a key made of the page path plus the
        ' field name. Err is checked only once, after all four writes.
        var.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", Me.txtIDBodega.Text)
        var.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDTipoRecepcion", Me.txtIDTipoRecepcion.Text)
        var.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCita", Me.txtIDEstadoCita.Text)
        var.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".FechaCita", Me.txtFechaCita.Text)

        If var.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    Private Sub Grid(ByVal _Cita As CitaTransporte_Class)
        ' This is converted without an empty check because callers reach Grid only when
        ' txtIDBodega is non-empty. Non-numeric text makes CType throw. In VB, a string compared
        ' with Nothing is compared with "", so the checks below skip empty boxes.
        _Cita.IDBodega = CType(Me.txtIDBodega.Text, Long)
        If Me.txtIDTipoRecepcion.Text <> Nothing Then _Cita.IDTipoRecepcion = CType(Me.txtIDTipoRecepcion.Text, Integer)
        If Me.txtIDEstadoCita.Text <> Nothing Then _Cita.IDEstadoCita = CType(Me.txtIDEstadoCita.Text, Long)

        If Me.txtFechaCita.Text <> Nothing Then
            ' One entered day becomes a range from 0:00:00 to 23:59:59 of that same day, so every
            ' appointment on that date matches.
            _Cita.FechaHoraInicio = AgregaHoraAFecha(General_Module.ConvierteFecha(Me.txtFechaCita.Text.Trim), 0, 0, 0)
            _Cita.FechaHoraFin = AgregaHoraAFecha(General_Module.ConvierteFecha(Me.txtFechaCita.Text.Trim), 23, 59, 59)
        End If

        Dim ds As DataSet = _Cita.SeleccionaBuscaGeneral()
        If _Cita.Err Then
            Common_Class.DisplayError(Me, _Cita.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' If binding fails, for example because the current page index is past the new page
            ' count, the grid goes back to page 0 and binds again.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' Filter values and the paging choice are saved only when the result has rows. An
                ' empty result clears the grid instead.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    Common_Class.EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
    End Sub
    Private Sub refreshGrid()
        Dim _Cita As New CitaTransporte_Class

        _Cita.CampoOrdena = "IDCitaTransporte"
        ' On the first request the label is set to the default column, so the first click on
        ' IDCitaTransporte sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _Cita.CampoOrdena
        _Cita.TipoOrdena = "ASC"
        ' Paging and filter calls reuse the last sort stored in ViewState, so the order stays the
        ' same between pages.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Cita.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Cita.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_Cita)

        _Cita = Nothing
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Cita As New CitaTransporte_Class

        ' Two grid sort expressions are turned into table-qualified columns. Any other expression
        ' is passed through unchanged.
        Select Case _CampoOrdena
            Case "IDEstadoCita"
                _Cita.CampoOrdena = "C.IDEstadoCita"
            Case "EstadoCita"
                _Cita.CampoOrdena = "EC.Nombre"
            Case Else
                _Cita.CampoOrdena = _CampoOrdena
        End Select
        ' Clicking the same column again toggles the order. For example, clicking EstadoCita sets
        ' lblSort to EstadoCita and sorts ascending by EC.Nombre. A second click clears lblSort
        ' and sorts descending, and a third click sorts ascending again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _Cita.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _Cita.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _Cita.CampoOrdena
        ViewState("TipoOrdena") = _Cita.TipoOrdena
        Grid(_Cita)

        _Cita = Nothing
    End Sub
    ''' <summary>
    ''' Returns True only when AplicaModuloCitas is exactly "SI". On an error or any other value, it
    ''' disables cmdAlta and shows a message, and the caller does not refresh the grid.
    ''' </summary>
    Private Function ConfiguracionBodegaCompania() As Boolean
        Dim cBC As New ConfiguracionBodegaCompania_Class
        Dim resultado As Boolean = False

        cBC.IDBodega = CType(Me.txtIDBodega.Text, Long)
        cBC.IDCompania = CType(Me.txtIDCompania.Text, Long)

        cBC.SeleccionaProceso()
        If cBC.Err Then
            Me.cmdAlta.Disabled = True
            Common_Class.DisplayError(Me, cBC.ErrorStr, False)
        Else
            If cBC.AplicaModuloCitas = "SI" Then
                resultado = True
            Else
                Me.cmdAlta.Disabled = True
                Common_Class.DisplayError(Me, "Para esta bodega/compania no aplica modulo de citas", False)
            End If
        End If

        cBC = Nothing
        Return resultado
    End Function
    ''' <summary>
    ''' Without a warehouse ID, only the warehouse name is cleared and the grid is not rebound.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If Me.txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(CType(Me.txtIDBodega.Text, Long))
            If Me.txtIDTipoRecepcion.Text <> Nothing Then
                Me.txtNombreTipoRecepcion.Text = EntidadC_Class.readIndex(CType(Me.txtIDTipoRecepcion.Text, Integer), EntidadC_Class.Entidad.TipoRecepcion)
            Else
                Me.txtNombreTipoRecepcion.Text = Nothing
            End If
            If Me.txtIDEstadoCita.Text <> Nothing Then
                Me.txtNombreEstadoCita.Text = EntidadC_Class.readIndex(CType(Me.txtIDEstadoCita.Text, Integer), EntidadC_Class.Entidad.EstadoCita)
            End If

            ' A non-empty sort expression comes from a sort click. Paging, checkbox and filter
            ' calls pass nothing, so the stored sort is kept.
            If Me.ConfiguracionBodegaCompania() Then
                If _CampoOrdena = Nothing Then
                    refreshGrid()
                Else
                    refreshGrid(_CampoOrdena)
                End If
            End If
        Else
            Me.txtNombreBodega.Text = Nothing
        End If
    End Sub
    Private Function VerificaCita() As Boolean
        Dim c As New Cita_Class
        Dim resultado As Boolean = False

        ' With no warehouse, the check passes at once. AplicaFiltro then only clears the warehouse
        ' name.
        If Me.txtIDBodega.Text = Nothing Then Return True
        c.RevisaCita(CType(Me.txtIDBodega.Text, Long), Me.lblUsuario.Text)
        If c.Err Then
            Common_Class.DisplayError(Me, c.ErrorStr, False)
        Else
            resultado = True
        End If

        c = Nothing
        Return resultado
    End Function
    Private Sub ObtieneValores()
        Dim var As New VariablesPC_Class
    End Sub
    Private Sub InicializaPaginacion()
        ' After IniciaPaginacion has had the chance to set chkPaginacion for this user and page,
        ' AllowPaging is made to match the checkbox.
        Common_Class.IniciaPaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion, Nothing)
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub Inicializa()
        ' The company comes from the "Cia" session item. ConfiguracionBodegaCompania later reads
        ' it back from this text box.
        Me.txtIDCompania.Text = CType(Session.Item("Cia"), String)
        Me.txtNombreCompania.Text = Compania_Class.readIndex(CType(Me.txtIDCompania.Text, Long))

        ObtieneValores()
        If Me.txtIDBodega.Text <> Nothing Then
            AplicaFiltro()
        End If
    End Sub
    Private Sub ValidaPermisos()
        Dim p As New Seguridad_Class

        If Me.Page.IsPostBack Then
            ' On postbacks, EliminaCookie is called before permissions are validated again.
            p.EliminaCookie(Me.Page)
        End If

        ' Response.Redirect ends the response, so a user who fails validation never reaches the
        ' rest of Page_Load.
        If Not p.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 13) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The same check with one extra argument decides whether cmdAlta is shown.
            Me.cmdAlta.Visible = p.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 13, 2)
        End If

        p = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' Permissions are checked on every request, before any data is loaded.
        ValidaPermisos()

        If Not IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            InicializaPaginacion()
            ' The first request loads the company and applies the filter here; postbacks leave
            ' binding to the sort, paging and filter handlers.
            Inicializa()
        End If
    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index is set before AplicaFiltro rebinds the grid.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count gives the rows on the
                ' current page, not the full result.
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The date format is checked only when a date was entered. In both branches, VerificaCita
        ' must succeed before the filter runs.
        If Me.txtFechaCita.Text <> Nothing Then
            If ValidaFecha(Me.txtFechaCita.Text.Trim) Then
                If VerificaCita() Then
                    AplicaFiltro()
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de cita es incorrecto", False)
            End If
        Else
            If VerificaCita() Then
                AplicaFiltro()
            End If
        End If
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' The page index is not reset here. If it no longer fits the data, Grid's catch block
        ' binds the grid again from page 0.
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub
    Private Sub cmdAnden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
