' Monitors transport appointments in three linked grids: the first lists rows for the chosen
' warehouse, company, date range and reception type; selecting one copies its first cell into
' txtOrigenID and loads the second grid; selecting a row there copies its first cell into
' txtIDCitaTransporte and loads the third. Each Grid routine reads the filter textboxes afresh
' into a new CitaTransporte_Class, so every postback queries from the current inputs. Sort field
' and direction persist in ViewState and lblSort. Permissions are checked on every request, and
' the first grid reloads only after the warehouse/company configuration check passes.
Imports System.Web.UI.WebControls

Public Class cit_MonitoreoCita
    Inherits System.Web.UI.Page

#Region " Codigo generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Saves the warehouse and reception type per user in lblUsuario, keyed by the page path plus a
    ''' suffix; Err is checked once, after both writes.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _VariablesPC As New VariablesPC_Class
        _VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDTipoRecepcion", txtIDTipoRecepcion.Text)
        If _VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

    ''' <summary>
    ''' The query object arrives from refreshGrid already carrying the sort field and direction.
    ''' CLng throws on an empty or non-numeric warehouse or company, so callers must ensure both are
    ''' filled; optional filters are set only when present, leaving the class defaults otherwise.
    ''' </summary>
    Private Sub Grid(ByVal _Cita As CitaTransporte_Class)
        Dim _Datos As DataSet
        _Cita.IDBodega = CLng(txtIDBodega.Text)
        _Cita.IDCompania = CLng(txtIDCompania.Text)
        If txtOrigenID.Text <> Nothing Then
            _Cita.IDOrigen = txtOrigenID.Text
        End If
        ' A date that IsDate rejects is ignored rather than reported, so the query runs without
        ' that bound.
        If IsDate(txtFechaInicio.Text.Trim) Then
            _Cita.FechaHoraInicio = General_Module.ConvierteFecha(txtFechaInicio.Text.Trim)
        End If
        If IsDate(txtFechaFinal.Text.Trim) Then
            _Cita.FechaHoraFin = General_Module.ConvierteFecha(txtFechaFinal.Text.Trim)
        End If
        If txtIDTipoRecepcion.Text <> Nothing Then
            _Cita.IDTipoRecepcion = txtIDTipoRecepcion.Text
        End If

        ' On a query error the message is shown and the grids keep their previous binding; the
        ' dependent grids are not refreshed either.
        _Datos = _Cita.SeleccionaMonitoreoCitasOrigen()
        If _Cita.Err Then
            Common_Class.DisplayError(Me, _Cita.ErrorStr)
            Exit Sub
        End If
        Me.DGDatos1.DataSource = _Datos
        ' DataBind throws when CurrentPageIndex lies past the new page count, for example page 3
        ' kept while a narrower filter yields only 2 pages; the Catch resets to the first page and
        ' binds again.
        Try
            chkPaginacion1.Enabled = True
            Me.DGDatos1.DataBind()
        Catch ex As Exception
            Me.DGDatos1.CurrentPageIndex = 0
            Me.DGDatos1.DataBind()
        Finally
            ' Filters are saved only when rows came back; with none, the grid is rebound to
            ' Nothing so it renders empty instead of stale data.
            If Me.DGDatos1.Items.Count > 0 Then
                EscribeValores()
            Else
                Me.DGDatos1.DataSource = Nothing
                Me.DGDatos1.DataBind()
            End If
        End Try
        ' Selections held in the hidden ID textboxes survive a filter change, so the lower grids
        ' reload against the new filters.
        If txtOrigenID.Text <> Nothing Then
            Grid2()
        End If
        If txtIDCitaTransporte.Text <> Nothing Then
            Grid3()
        End If
    End Sub

    ''' <summary>
    ''' Builds its own query object with no sort set, so this grid uses the class's default order;
    ''' the filters match Grid plus the selected origin.
    ''' </summary>
    Private Sub Grid2()
        Dim _Datos As DataSet
        Dim _Cita As New CitaTransporte_Class

        _Cita.IDBodega = CLng(txtIDBodega.Text)
        _Cita.IDCompania = CLng(txtIDCompania.Text)
        If txtOrigenID.Text <> Nothing Then
            _Cita.IDOrigen = txtOrigenID.Text
        End If
        If IsDate(txtFechaInicio.Text.Trim) Then
            _Cita.FechaHoraInicio = General_Module.ConvierteFecha(txtFechaInicio.Text.Trim)
        End If
        If IsDate(txtFechaFinal.Text.Trim) Then
            _Cita.FechaHoraFin = General_Module.ConvierteFecha(txtFechaFinal.Text.Trim)
        End If
        If txtIDTipoRecepcion.Text <> Nothing Then
            _Cita.IDTipoRecepcion = txtIDTipoRecepcion.Text
        End If

        _Datos = _Cita.SeleccionaMonitoreoCitasOrigenCita()
        If _Cita.Err Then
            Common_Class.DisplayError(Me, _Cita.ErrorStr)
            Exit Sub
        End If
        Me.DGDatos2.DataSource = _Datos
        Try
            ' The third grid is emptied whenever this one reloads so it never shows documents from
            ' an earlier appointment; when called from Grid, Grid3 rebinds it afterwards if an
            ' appointment ID is still stored.
            Me.DGDatos3.Dispose()
            Me.DGDatos3.DataSource = Nothing
            Me.DGDatos3.DataBind()
            chkPaginacion2.Enabled = True
            Me.DGDatos2.DataBind()
        Catch ex As Exception
            Me.DGDatos2.CurrentPageIndex = 0
            Me.DGDatos2.DataBind()
        Finally
            If Me.DGDatos2.Items.Count > 0 Then
                EscribeValores()
            Else
                Me.DGDatos2.DataSource = Nothing
                Me.DGDatos2.DataBind()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same filters as Grid2 plus the selected appointment ID.
    ''' </summary>
    Private Sub Grid3()
        Dim _Datos As DataSet
        Dim _Cita As New CitaTransporte_Class

        _Cita.IDBodega = CLng(txtIDBodega.Text)
        _Cita.IDCompania = CLng(txtIDCompania.Text)
        If txtOrigenID.Text <> Nothing Then
            _Cita.IDOrigen = txtOrigenID.Text
        End If
        If IsDate(txtFechaInicio.Text.Trim) Then
            _Cita.FechaHoraInicio = General_Module.ConvierteFecha(txtFechaInicio.Text.Trim)
        End If
        If IsDate(txtFechaFinal.Text.Trim) Then
            _Cita.FechaHoraFin = General_Module.ConvierteFecha(txtFechaFinal.Text.Trim)
        End If
        If txtIDTipoRecepcion.Text <> Nothing Then
            _Cita.IDTipoRecepcion = txtIDTipoRecepcion.Text
        End If
        If txtIDCitaTransporte.Text <> Nothing Then
            _Cita.IDCitaTransporte = txtIDCitaTransporte.Text
        End If

        _Datos = _Cita.SeleccionaMonitoreoCitasOrigenCitaDocumento()
        If _Cita.Err Then
            Common_Class.DisplayError(Me, _Cita.ErrorStr)
            Exit Sub
        End If
        Me.DGDatos3.DataSource = _Datos
        Try
            chkPaginacion3.Enabled = True
            Me.DGDatos3.DataBind()
        Catch ex As Exception
            Me.DGDatos3.CurrentPageIndex = 0
            Me.DGDatos3.DataBind()
        Finally
            If Me.DGDatos3.Items.Count > 0 Then
                EscribeValores()
            Else
                Me.DGDatos3.DataSource = Nothing
                Me.DGDatos3.DataBind()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Defaults to IDCitaTransporte ascending unless ViewState holds a sort from an earlier column
    ''' click, which is then reused with its direction; lblSort is seeded only when ViewState has no
    ''' sort.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Cita As New CitaTransporte_Class
        _Cita.CampoOrdena = "IDCitaTransporte"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _Cita.CampoOrdena
        _Cita.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Cita.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Cita.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_Cita)
        _Cita = Nothing
    End Sub

    ''' <summary>
    ''' Two column names map to qualified expressions and any other passes through unchanged;
    ''' ViewState stores the mapped expression while lblSort stores the raw name.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Cita As New CitaTransporte_Class

        Select Case _CampoOrdena
            Case "IDEstadoCita"
                _Cita.CampoOrdena = "C.IDEstadoCita"
            Case "EstadoCita"
                _Cita.CampoOrdena = "EC.Nombre"
            Case Else
                _Cita.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the column last sorted ascending. Example: lblSort is "IDCitaTransporte"
        ' and "EstadoCita" arrives, so ASC and lblSort becomes "EstadoCita"; the same column again
        ' gives DESC and clears lblSort, and a third time gives ASC.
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
    ''' Returns True only when the configuration loads without error and AplicaModuloCitas equals
    ''' "SI" exactly; otherwise nothing reloads, and on a "not SI" value the add button is also
    ''' disabled.
    ''' </summary>
    Private Function ConfiguracionBodegaCompania() As Boolean
        Dim _ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        Dim _Status As Boolean = False

        _ConfiguracionBodegaCompania.IDBodega = txtIDBodega.Text
        _ConfiguracionBodegaCompania.IDCompania = txtIDCompania.Text
        _ConfiguracionBodegaCompania.SeleccionaProceso()
        If _ConfiguracionBodegaCompania.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionBodegaCompania.ErrorStr)
        Else
            If _ConfiguracionBodegaCompania.AplicaModuloCitas = "SI" Then
                _Status = True
            Else
                cmdAlta.Disabled = True
                Common_Class.DisplayError(Me, "Para esta bodega/compania no aplica modulo de citas")
            End If
        End If
        _ConfiguracionBodegaCompania = Nothing
        Return _Status
    End Function

    ''' <summary>
    ''' Single reload entry point for the filter button, paging and pagination checkboxes: it
    ''' refreshes the display names, runs the configuration check, then rebuilds the grids. With an
    ''' empty warehouse only the name is cleared and no grid is touched.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            If txtIDTipoRecepcion.Text <> Nothing Then
                txtNombreTipoRecepcion.Text = EntidadC_Class.readIndex(txtIDTipoRecepcion.Text, EntidadC_Class.Entidad.TipoRecepcion)
            Else
                txtNombreTipoRecepcion.Text = Nothing
            End If
            If ConfiguracionBodegaCompania() Then
                ' With no sort field, the last column sort is kept and any sort toggle state is
                ' reset.
                If _CampoOrdena = Nothing Then
                    refreshGrid()
                Else
                    refreshGrid(_CampoOrdena)
                End If
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub

    ''' <summary>
    ''' True when RevisaCita leaves Err unset; on error the message is shown and False returned.
    ''' </summary>
    Private Function VerificaCita() As Boolean
        Dim _Cita As New Cita_Class
        Dim _Status As Boolean = False

        _Cita.RevisaCita(txtIDBodega.Text, lblUsuario.Text)
        If _Cita.Err Then
            Common_Class.DisplayError(Me, _Cita.ErrorStr)
        Else
            _Status = True
        End If
        _Cita = Nothing
        Return _Status
    End Function

    Private Sub ObtieneValores()

    End Sub

    ''' <summary>
    ''' Hands the user, page path and chkPaginacion1 to Common_Class.IniciaPaginacion, then copies
    ''' that checkbox's state onto the second grid's AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.chkPaginacion1)
        If chkPaginacion1.Checked Then
            Me.DGDatos2.AllowPaging = True
        Else
            Me.DGDatos2.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on the first request only; the company comes from Session("Cia"), and the grids load
    ''' only if the warehouse box already holds a value.
    ''' </summary>
    Private Sub Inicializa()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        ObtieneValores()
        If txtIDBodega.Text <> Nothing Then
            AplicaFiltro()
        End If
    End Sub

    ''' <summary>
    ''' On postback the cookie is removed before validation; a failed check redirects, which ends
    ''' the request before any grid work.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 13) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are validated on every request before anything else; the user name goes into
    ''' lblUsuario only on the first request and is carried in view state afterwards, where it keys
    ''' saved values and pagination.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub


#Region " Aplica Filtro"

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

#End Region

#Region " Datos "

    ''' <summary>
    ''' The new index is set before reloading so the Catch in Grid can still reset it if the
    ''' filtered result has fewer pages.
    ''' </summary>
    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        Me.DGDatos1.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Items holds only the rows rendered on the current page, so with paging on the footer count
    ''' is per page, not the total.
    ''' </summary>
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " & Me.DGDatos1.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Only the second grid is reloaded here; the first keeps its binding and selection.
    ''' </summary>
    Private Sub DGDatos1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos1.SelectedIndexChanged
        txtOrigenID.Text = Me.DGDatos1.SelectedItem.Cells(0).Text
        Grid2()
    End Sub

    ''' <summary>
    ''' Toggling paging takes effect on the next bind, so the reload is required to show the change.
    ''' </summary>
    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        If chkPaginacion1.Checked Then
            Me.DGDatos1.AllowPaging = True
        Else
            Me.DGDatos1.AllowPaging = False
        End If
        ' Reloading through AplicaFiltro also keeps the last column sort.
        AplicaFiltro()
    End Sub

#End Region

#Region " Datos2 "

    ''' <summary>
    ''' Reloads only the second grid, keeping the first grid's binding; the third grid is emptied by
    ''' Grid2.
    ''' </summary>
    Private Sub DGDatos2_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos2.PageIndexChanged
        Me.DGDatos2.CurrentPageIndex = e.NewPageIndex
        Grid2()
    End Sub

    ''' <summary>
    ''' Footer count covers the current page only, as in the first grid.
    ''' </summary>
    Private Sub DGDatos2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos2.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " & Me.DGDatos2.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Stores the appointment ID so later filter reloads through Grid also refresh the third grid.
    ''' </summary>
    Private Sub DGDatos2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos2.SelectedIndexChanged
        txtIDCitaTransporte.Text = Me.DGDatos2.SelectedItem.Cells(0).Text
        Grid3()
    End Sub

    ''' <summary>
    ''' Reloads through AplicaFiltro, which rebuilds all three grids, not just this one.
    ''' </summary>
    Private Sub chkPaginacion2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion2.CheckedChanged
        If chkPaginacion2.Checked Then
            Me.DGDatos2.AllowPaging = True
        Else
            Me.DGDatos2.AllowPaging = False
        End If
        AplicaFiltro()
    End Sub

#End Region

#Region " Datos3 "

    Private Sub DGDatos3_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos3.SortCommand
    End Sub

    ''' <summary>
    ''' Reloads only the third grid with the current filters and stored appointment ID.
    ''' </summary>
    Private Sub DGDatos3_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos3.PageIndexChanged
        Me.DGDatos3.CurrentPageIndex = e.NewPageIndex
        Grid3()
    End Sub

    ''' <summary>
    ''' Footer count covers the current page only.
    ''' </summary>
    Private Sub DGDatos3_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos3.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " & Me.DGDatos3.Items.Count.ToString
        End Select
    End Sub

    Private Sub DGDatos3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos3.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Reloads through AplicaFiltro, so all three grids rebind with the new paging setting.
    ''' </summary>
    Private Sub chkPaginacion3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion3.CheckedChanged
        If chkPaginacion3.Checked Then
            Me.DGDatos3.AllowPaging = True
        Else
            Me.DGDatos3.AllowPaging = False
        End If
        AplicaFiltro()
    End Sub

#End Region

End Class
