' Lists the entry documents for the transport reception at a chosen warehouse and dock. A row can
' be acted on only when the yard rules allow it. Page_Load checks permissions; on first load it
' restores the user's last warehouse and dock and binds the grid, and after that the filter
' button, sorting, paging and the paging checkbox each rebind through refreshGrid. Every rebind
' first runs Recepcion, which puts the dock's reception id in txtIDRecepcion and, through
' ConfiguracionBodegaCompania, the yard-module flag in txtAplicaModuloPatios; row binding then
' reads both. Errors pass through _Err and _ErrorStr, which those helpers set and refreshGrid
' reads right after.
#Region "Imports"
Imports System.Web.UI.WebControls
Imports System.Data

#End Region

Public Class ent_CreaIngresoDetEnAnden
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

    ''' <summary>
    ''' Set by Recepcion and ConfiguracionBodegaCompania and read by refreshGrid right after them;
    ''' each request gets a new page instance, so it starts at False.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String

#Region "Estados de recepcion"
    ''' <summary>
    ''' Only reception state 2 is named here; VerificaConfirmacionAnden compares the reception's
    ''' state against it.
    ''' </summary>
    Private Enum EstadoRecepcion
        ConfirmacionAnden = 2
    End Enum
#End Region

#Region "Metodos"
    ''' <summary>
    ''' Saves the warehouse and dock for each user under keys made of the page path plus a suffix,
    ''' so ObtieneValores can restore them on the next first visit. refreshGrid calls it only when
    ''' the grid has rows, so a dock with no results is not remembered.
    ''' </summary>
    Private Sub EscribeValores()
        'Inicio Escribe variables por usuario
        Dim oVariable As New VariablesPC_Class
        oVariable.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtIDBodega.Text)
        oVariable.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDAnden", txtIDAnden.Text)
        If oVariable.Err Then
            Common_Class.DisplayError(Me.Page, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub
    ''' <summary>
    ''' Runs for each data row that reaches it and reloads the reception by txtIDRecepcion every
    ''' time. The row's first cell is enabled only when the lookup succeeds and the state equals
    ''' ConfirmacionAnden; any lookup error disables it.
    ''' </summary>
    Private Sub VerificaConfirmacionAnden(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim oRecepcion As New RecepcionTransporte_Class
        oRecepcion.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        oRecepcion.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If oRecepcion.Err Then
            e.Item.Cells(0).Enabled = False
            Common_Class.DisplayError(Me.Page, oRecepcion.ErrorStr)
        Else
            If oRecepcion.IDEstadoRecepcion = EstadoRecepcion.ConfirmacionAnden Then
                e.Item.Cells(0).Enabled = True
            Else
                e.Item.Cells(0).Enabled = False
            End If
        End If
        oRecepcion = Nothing
    End Sub
    ''' <summary>
    ''' With the yard module on ("SI" in txtAplicaModuloPatios), a row whose column 10 holds "SI"
    ''' also needs the reception state check. Any other value there, or the module off, enables the
    ''' first cell outright. The comparisons are exact, so "si" counts as off.
    ''' </summary>
    Private Sub VerificaModuloPatios(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If txtAplicaModuloPatios.Text = "SI" Then
            'Si el modulo de patios esta activo
            If e.Item.Cells(10).Text = "SI" Then
                VerificaConfirmacionAnden(e)
            Else
                'El equipo no tiene cita 
                'puede inresarse
                e.Item.Cells(0).Enabled = True
            End If
        Else
            e.Item.Cells(0).Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Takes the company from session "Cia". On error it only sets _Err and _ErrorStr and leaves
    ''' txtAplicaModuloPatios with its previous value.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()
        Dim oConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class
        With oConfiguracionBodegaCompania
            .IDBodega = txtIDBodega.Text
            .IDCompania = Session("Cia")
            .SeleccionaProceso()
        End With
        If oConfiguracionBodegaCompania.Err Then
            _Err = oConfiguracionBodegaCompania.Err
            _ErrorStr = oConfiguracionBodegaCompania.ErrorStr
        Else
            txtAplicaModuloPatios.Text = oConfiguracionBodegaCompania.AplicaModuloPatios
        End If
        oConfiguracionBodegaCompania = Nothing
    End Sub
    ''' <summary>
    ''' Counts the receptions on the dock first and selects only when the count is above zero, so an
    ''' empty dock gets its own message instead of a select error. On success it clears _Err before
    ''' calling ConfiguracionBodegaCompania, so a configuration error is what refreshGrid sees.
    ''' Example: warehouse "abc" stops at the numeric check with _Err True, while warehouse "3" with
    ''' a count of 0 ends with the no-documents message.
    ''' </summary>
    Private Sub Recepcion()
        Dim oRecepcion As New RecepcionTransporte_Class
        Dim lCount As Long
        If Not IsNumeric(txtIDBodega.Text) Then
            _Err = True
            _ErrorStr = "El identificador de bodega no es valido"
            Exit Sub
        End If
        With oRecepcion
            ' CDbl throws on an empty or non-numeric warehouse id, so those are rejected above
            ' with a message.
            .IDBodega = CDbl(txtIDBodega.Text)
            .IDAnden = txtIDAnden.Text
            lCount = .CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            ElseIf lCount > 0 Then
                .SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                If .Err Then
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                Else
                    _Err = False
                    _ErrorStr = Nothing
                    txtIDRecepcion.Text = .IDRecepcionTransporte
                    ConfiguracionBodegaCompania()
                End If
            Else
                _Err = True
                _ErrorStr = "No hay documento(s) asociado(s) al anden seleccionado"
            End If
        End With
        oRecepcion = Nothing
    End Sub
    ''' <summary>
    ''' Rebinds with the sort saved in view state. Recepcion runs first so txtIDRecepcion and the
    ''' yard flag are current before rows bind and VerificaModuloPatios reads them.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oDoctoIngreso As New RecepcionDoctoIngreso_Class
        Recepcion()
        Dim oDataSet As DataSet = Nothing
        If Not _Err Then
            With oDoctoIngreso
                ' Paging, filtering and the paging checkbox all come through here, so they keep
                ' the last column sort (this column ASC until one is chosen) and set lblSort to this column while no column sort was chosen.
                .CampoOrdena = "RDI.IDDocumentoIngreso"
                If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
                .TipoOrdena = "ASC"
                If ViewState("CampoOrdena") IsNot Nothing Then
                    .CampoOrdena = CStr(ViewState("CampoOrdena"))
                    .TipoOrdena = CStr(ViewState("TipoOrdena"))
                End If
                .IDRecepcionTransporte = txtIDRecepcion.Text.Trim
                ' An empty search box lists by reception. Otherwise the search field comes from
                ' the ddlBusqueda index, and a different query option is used.
                If Trim(txtBusqueda.Text) = vbNullString Then
                    oDataSet = .Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)
                Else
                    .CampoBusca = .ComboSeleccion(RecepcionDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso, ddlBusqueda.SelectedIndex)
                    .ValorBusca = Trim(txtBusqueda.Text)
                    oDataSet = .SeleccionaBusca(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionPendientes)
                End If
            End With
            If oDoctoIngreso.Err Then
                Common_Class.DisplayError(Me.Page, oDoctoIngreso.ErrorStr)
            Else
                Me.DGDatos.DataSource = oDataSet
                ' DataBind throws when CurrentPageIndex is past the last page of the new data, for
                ' example page 5 kept after a filter that returns one page. The catch then resets
                ' to the first page and binds again.
                Try
                    Me.chkPaginacion.Enabled = True
                    Me.DGDatos.DataBind()
                Catch oExcep As Exception
                    Me.DGDatos.CurrentPageIndex = 0
                    Me.DGDatos.DataBind()
                End Try
                ' An empty result is rebound to Nothing, and the saved warehouse and dock stay
                ' unchanged.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End If
        Else
            ' When Recepcion failed, the grid is emptied so rows from an earlier dock don't stay
            ' on screen beside the error.
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
            Common_Class.DisplayError(Me.Page, _ErrorStr)
        End If
        oDoctoIngreso = Nothing
        ' The grid items were built during DataBind, so the data set is disposed here.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Handles a header click. Known column names map to DI-prefixed fields, and others pass
    ''' through as given. Clicking the same column again toggles the order: the first click stores
    ''' it in lblSort and sorts ASC, the second finds a match, clears lblSort and sorts DESC, and a
    ''' third goes back to ASC. Example: while lblSort still holds the default
    ''' "RDI.IDDocumentoIngreso", a first click with that same sort expression sorts DESC at once.
    ''' The chosen field and order go to view state so refreshGrid() keeps them.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDataSet As DataSet = Nothing
        Dim oDoctoIngreso As New RecepcionDoctoIngreso_Class
        Recepcion()
        If Not _Err Then
            With oDoctoIngreso
                Select Case _CampoOrdena
                    Case "IDBodega"
                        .CampoOrdena = "DI.IDBodega"
                    Case "IDTipoIngreso"
                        .CampoOrdena = "DI.IDTipoIngreso"
                    Case "IDEstadoIngreso"
                        .CampoOrdena = "DI.IDEstadoIngreso"
                    Case "IDOrigen"
                        .CampoOrdena = "DI.IDOrigen"
                    Case Else
                        .CampoOrdena = _CampoOrdena
                End Select
                If _CampoOrdena = lblSort.Text Then
                    lblSort.Text = Nothing
                    .TipoOrdena = "DESC"
                Else
                    lblSort.Text = _CampoOrdena
                    .TipoOrdena = "ASC"
                End If
                ViewState("CampoOrdena") = .CampoOrdena
                ViewState("TipoOrdena") = .TipoOrdena
                .IDRecepcionTransporte = txtIDRecepcion.Text.Trim
                If Trim(txtBusqueda.Text) = vbNullString Then
                    oDataSet = .Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)
                Else
                    .CampoBusca = .ComboSeleccion(RecepcionDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso, ddlBusqueda.SelectedIndex)
                    .ValorBusca = Trim(txtBusqueda.Text)
                    oDataSet = .SeleccionaBusca(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionPendientes)
                End If
            End With
            If oDoctoIngreso.Err Then
                Common_Class.DisplayError(Me.Page, oDoctoIngreso.ErrorStr)
            Else
                Me.DGDatos.DataSource = oDataSet
                Try
                    Me.chkPaginacion.Enabled = True
                    Me.DGDatos.DataBind()
                Catch oExcep As Exception
                    Me.DGDatos.CurrentPageIndex = 0
                    Me.DGDatos.DataBind()
                End Try
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End If
        Else
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
            Common_Class.DisplayError(Me.Page, _ErrorStr)
        End If
        oDoctoIngreso = Nothing
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Reads back what EscribeValores stored for the user in lblUsuario, so lblUsuario must be set
    ''' before this runs.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim oVariable As New VariablesPC_Class

        txtIDBodega.Text = oVariable.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        txtIDAnden.Text = oVariable.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDAnden")
        oVariable = Nothing
    End Sub
    ''' <summary>
    ''' Fills the search list first; if that fails, nothing is restored or bound. On first load the
    ''' grid binds only when both the warehouse and the dock come back non-empty.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oCriterios As New RecepcionDoctoIngreso_Class
        oCriterios.ComboBusqueda(RecepcionDoctoIngreso_Class.TipoComboBusqueda.DocumentoIngreso, ddlBusqueda)
        If oCriterios.Err Then
            Common_Class.DisplayError(Me.Page, oCriterios.ErrorStr)
        Else
            ObtieneValores()
            If txtIDBodega.Text <> vbNullString And txtIDAnden.Text <> vbNullString Then
                txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
                txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)
                refreshGrid()
            End If
        End If
        oCriterios = Nothing
    End Sub
    ''' <summary>
    ''' On postback the security cookie is removed before validation. A failed check redirects, and
    ''' Response.Redirect ends the response, so the rest of Page_Load does not run.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        If Not (oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 36)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub
#End Region

#Region "Eventos de la forma"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' First request only. lblUsuario keeps the user name in view state across postbacks, where
        ' the event handlers rebind the grid instead of Page_Load.
        If Not IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
        End If
    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid binds, because DataBind reads
        ' CurrentPageIndex.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' Data rows and alternating rows get the same yard check; the header and other item types
        ' are left alone.
        Select Case e.Item.ItemType
            Case ListItemType.Item
                VerificaModuloPatios(e)
            Case ListItemType.AlternatingItem
                VerificaModuloPatios(e)
            Case ListItemType.Footer
                ' The footer binds after the data rows, so Items.Count here is the number of rows
                ' on the current page, not the total.
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
    ''' <summary>
    ''' Looks up names for the warehouse and dock typed in the boxes, then rebinds; Recepcion inside
    ''' refreshGrid rejects a non-numeric warehouse.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)
        refreshGrid()
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging must change before refreshGrid binds. With paging off, all rows show on one
        ' page.
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
#End Region

End Class
