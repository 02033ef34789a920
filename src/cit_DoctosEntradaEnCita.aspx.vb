' Shows the pending entry documents linked to one transport appointment in a sortable, pageable
' grid, and decides for each row whether its first cell is enabled. On first load the appointment
' id comes from the query string or from the per-user page variable saved earlier. The appointment
' record then fills the warehouse, company, receipt type and dock boxes, and AplicaFiltro resolves
' display names before calling one of the refreshGrid overloads. Each refresh first runs
' ValidaCita, which chains configuration and dock checks through the shared _Err and _ErrorStr
' fields. Sorting, paging, the filter button and the paging checkbox all lead back to
' AplicaFiltro.
Imports System.Data
Imports System.Web.UI.WebControls

Public Class cit_DoctosEntradaEnCita
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método
    'que se debe mantener en la página obligatoriamente.
    'No se debe modificar con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Error flag and message shared by the lookup helpers and read by their callers right after
    ''' each call. Some paths leave them unchanged, so a value can carry over from an earlier step
    ''' in the same request.
    ''' </summary>
    Dim _Err As Boolean
    Dim _ErrorStr As String

#Region " Procedimientos y funciones web generadas por el diseñador "
    ''' <summary>
    ''' Stores the appointment id for the user in lblUsuario under the page path plus
    ''' ".IDCitaTransporte". ObtieneValores reads back this same key when the page opens without a
    ''' query string.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Variables As New VariablesPC_Class
        Variables.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCitaTransporte", txtIDCitaTransporte.Text)
        If Variables.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub
    ''' <summary>
    ''' Looks up the reception whose id is in txtIDRecepcion. The row's first cell is enabled only
    ''' when that reception is in the dock-confirmation state (2). A lookup error disables the cell
    ''' and shows the message.
    ''' </summary>
    Private Sub VerificaConfirmacionAnden(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim RecepcionTransporte As New RecepcionTransporte_Class

        RecepcionTransporte.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If RecepcionTransporte.Err Then
            e.Item.Cells(0).Enabled = False
            Common_Class.DisplayError(Me, RecepcionTransporte.ErrorStr, False)
        Else
            If (RecepcionTransporte.IDEstadoRecepcion = EstadoRecepcion.ConfirmacionAnden) Then
                e.Item.Cells(0).Enabled = True
            Else
                e.Item.Cells(0).Enabled = False
            End If
        End If

        RecepcionTransporte = Nothing
    End Sub
    ''' <summary>
    ''' Counts the receptions for the appointment and, if there is at least one, copies the selected
    ''' reception id into txtIDRecepcion. When the count is zero, neither the textbox nor _Err and
    ''' _ErrorStr are touched, so the caller sees whatever values were there before.
    ''' </summary>
    Private Sub RecepcionTransporte()
        Dim RecepcionTransporte As New RecepcionTransporte_Class
        Dim _Cont As Long

        RecepcionTransporte.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        _Cont = RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorCita)
        If (RecepcionTransporte.Err) Then
            _Err = RecepcionTransporte.Err
            _ErrorStr = RecepcionTransporte.ErrorStr
        ElseIf (_Cont > 0) Then
            RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCita)
            If (RecepcionTransporte.Err) Then
                _Err = RecepcionTransporte.Err
                _ErrorStr = RecepcionTransporte.ErrorStr
            Else
                _Err = False
                _ErrorStr = Nothing
                txtIDRecepcion.Text = RecepcionTransporte.IDRecepcionTransporte
            End If
        End If

        RecepcionTransporte = Nothing
    End Sub
    ''' <summary>
    ''' The row state depends on three checks. With no dock assigned, the first cell is disabled.
    ''' With the yard module off, or column 10 not "SI", the cell is enabled. Otherwise the
    ''' reception must exist and be at dock confirmation. In that last case a count and a select run
    ''' for every bound row, and an error or a missing reception leaves the cell as the grid
    ''' rendered it.
    ''' </summary>
    Private Sub VerificaModuloPatios(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If (txtIDAnden.Text <> Nothing) Then
            If (txtAplicaModuloPatios.Text = "SI") Then
                ' Column 10 is read by position, so reordering the grid's columns changes which
                ' value this test sees.
                If (e.Item.Cells(10).Text = "SI") Then
                    Call RecepcionTransporte()
                    If (_Err = False) Then
                        If (txtIDRecepcion.Text <> Nothing) Then
                            Call VerificaConfirmacionAnden(e)
                        End If
                    End If
                Else
                    e.Item.Cells(0).Enabled = True
                End If
            Else
                e.Item.Cells(0).Enabled = True
            End If
        Else
            e.Item.Cells(0).Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Reads the dock for the current warehouse and accepts it only in state 1. For an occupied
    ''' dock it clears the dock boxes and displays the message but does not set _Err, so refreshGrid
    ''' still goes on to load the grid. CLng throws if either textbox holds non-numeric text.
    ''' </summary>
    Private Sub VerificaAnden()
        Dim Anden As New Anden_Class

        Anden.IDBodega = CLng(txtIDBodega.Text)
        Anden.IDAnden = CLng(txtIDAnden.Text)
        Anden.SeleccionaProceso()
        If Anden.Err Then
            _Err = Anden.Err
            _ErrorStr = Anden.ErrorStr
        Else
            If (Anden.IDEstadoAnden = EstadoAnden.Libre) Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _ErrorStr = "El anden " & txtIDAnden.Text.ToString & " se encuentra ocupado"
                txtIDAnden.Text = Nothing
                txtNombreAnden.Text = Nothing
                Common_Class.DisplayError(Me, _ErrorStr, False)
            End If
        End If

        Anden = Nothing
    End Sub
    ''' <summary>
    ''' If the appointment already has a reception, the dock is locked: the textbox becomes
    ''' non-editable and the dock picker button is hidden. With no reception, the dock must instead
    ''' pass the free-dock check in VerificaAnden.
    ''' </summary>
    Private Sub ValidaAnden()
        Dim RecepcionTransporte As New RecepcionTransporte_Class
        Dim _Cont As Long

        RecepcionTransporte.IDCitaTransporte = txtIDCitaTransporte.Text.Trim
        _Cont = RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorCita)
        If (RecepcionTransporte.Err) Then
            _Err = RecepcionTransporte.Err
            _ErrorStr = RecepcionTransporte.ErrorStr
        ElseIf (_Cont > 0) Then
            RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXCita)
            If (RecepcionTransporte.Err) Then
                _Err = RecepcionTransporte.Err
                _ErrorStr = RecepcionTransporte.ErrorStr
            Else
                _Err = False
                _ErrorStr = Nothing

                Common_Class.NoEditable(txtIDAnden)
                cmdAnden.Visible = False
            End If
        Else
            Call VerificaAnden()
        End If

        RecepcionTransporte = Nothing
    End Sub
    ''' <summary>
    ''' Copies IngresoIncumplida for the warehouse, company and receipt type. A lookup error is only
    ''' displayed, not written to _Err, so ValidaCita continues with the flag left by
    ''' ConfiguracionBodegaCompania.
    ''' </summary>
    Private Sub ConfiguracionCita()
        Dim ConfiguracionCita As New ConfiguracionCita_Class

        ConfiguracionCita.IDBodega = txtIDBodega.Text
        ConfiguracionCita.IDCompania = txtIDCompania.Text
        ConfiguracionCita.IDTipoRecepcion = CLng(txtIDTipoRecepcion.Text)
        ConfiguracionCita.SeleccionaProceso()
        If ConfiguracionCita.Err Then
            Common_Class.DisplayError(Me, ConfiguracionCita.ErrorStr, False)
        Else
            txtIngresoIncumplida.Text = ConfiguracionCita.IngresoIncumplida
        End If

        ConfiguracionCita = Nothing
    End Sub
    ''' <summary>
    ''' Loads the warehouse-company settings. AplicaModuloPatios from these settings picks the query
    ''' in refreshGrid and turns on the per-row yard checks in VerificaModuloPatios.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()
        Dim ConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        ConfiguracionBodegaCompania.IDBodega = txtIDBodega.Text
        ConfiguracionBodegaCompania.IDCompania = txtIDCompania.Text
        ConfiguracionBodegaCompania.SeleccionaProceso()
        If ConfiguracionBodegaCompania.Err Then
            _Err = ConfiguracionBodegaCompania.Err
            _ErrorStr = ConfiguracionBodegaCompania.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing
            txtAplicaModuloPatios.Text = ConfiguracionBodegaCompania.AplicaModuloPatios
        End If

        ConfiguracionBodegaCompania = Nothing
    End Sub
    ''' <summary>
    ''' The order matters: txtAplicaModuloPatios must be filled before the grid query and row
    ''' binding read it. The dock checks run only when the appointment has a dock.
    ''' </summary>
    Private Sub ValidaCita()
        Call ConfiguracionBodegaCompania()
        If (_Err = False) Then
            Call ConfiguracionCita()
            If (_Err = False) Then
                If (txtIDAnden.Text <> Nothing) Then
                    Call ValidaAnden()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads the grid with the sort order kept in ViewState. Any validation error empties the
    ''' grid and shows the message.
    ''' </summary>
    Private Sub refreshGrid()
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim dsDatos As DataSet

        Call ValidaCita()
        If (_Err = False) Then
            With DocumentoIngreso
                ' Each call without a column keeps the last column sort (IDDocumentoIngreso ASC until one
                ' is chosen), and until then lblSort records IDDocumentoIngreso so the next click on that column gives DESC.
                .CampoOrdena = "DI.IDDocumentoIngreso"
                If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
                .TipoOrdena = "ASC"
                If ViewState("CampoOrdena") IsNot Nothing Then
                    .CampoOrdena = CStr(ViewState("CampoOrdena"))
                    .TipoOrdena = CStr(ViewState("TipoOrdena"))
                End If
                .IDCitaTransporte = txtIDCitaTransporte.Text.Trim
                ' Only the exact text "NO" selects the plain appointment query. Any other value,
                ' empty included, uses the dock and yard query.
                If (txtAplicaModuloPatios.Text = "NO") Then
                    dsDatos = .Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConCita)
                Else
                    dsDatos = .Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConAndenConModCitaConModPatio)
                End If
                If .Err Then
                    Common_Class.DisplayError(Me, .ErrorStr, False)
                Else
                    DGDatos.DataSource = dsDatos
                    ' If binding fails, for example because the current page index is past the end
                    ' of a shorter result, binding is retried from page 0.
                    Try
                        chkPaginacion.Enabled = True
                        DGDatos.DataBind()
                        Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    Catch ex As Exception
                        DGDatos.CurrentPageIndex = 0
                        DGDatos.DataBind()
                        Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    Finally
                        ' Page variables and paging choice are saved only when rows came back. An
                        ' empty result rebinds the grid with no source.
                        If (DGDatos.Items.Count > 0) Then
                            Call EscribeValores()
                            Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                        Else
                            DGDatos.DataSource = Nothing
                            DGDatos.DataBind()
                        End If
                    End Try
                End If
            End With
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

        DocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Sorts by a clicked column. Four known expressions get the "DI." prefix and any other
    ''' expression passes through unchanged. lblSort keeps the raw expression, so clicks on one
    ''' column alternate the order. For example, "IDBodega" clicked once gives ASC and lblSort
    ''' "IDBodega"; clicked again gives DESC and clears lblSort; a third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim dsDatos As DataSet

        Call ValidaCita()
        If (_Err = False) Then
            Select Case _CampoOrdena
                Case "IDBodega"
                    DocumentoIngreso.CampoOrdena = "DI.IDBodega"
                Case "IDTipoIngreso"
                    DocumentoIngreso.CampoOrdena = "DI.IDTipoIngreso"
                Case "IDEstadoIngreso"
                    DocumentoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
                Case "IDOrigen"
                    DocumentoIngreso.CampoOrdena = "DI.IDOrigen"
                Case Else
                    DocumentoIngreso.CampoOrdena = _CampoOrdena
            End Select
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                DocumentoIngreso.TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                DocumentoIngreso.TipoOrdena = "ASC"
            End If
            ' Keeps the prefixed column and direction so that later page changes and plain
            ' refreshes reuse this order.
            ViewState("CampoOrdena") = DocumentoIngreso.CampoOrdena
            ViewState("TipoOrdena") = DocumentoIngreso.TipoOrdena

            With DocumentoIngreso
                .IDCitaTransporte = txtIDCitaTransporte.Text.Trim
                If (txtAplicaModuloPatios.Text = "NO") Then
                    dsDatos = .Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConCita)
                Else
                    dsDatos = .Selecciona(DocumentoIngreso_Class.OpcionConsulta.SeleccionaPendientesConAndenConModCitaConModPatio)
                End If
                If .Err Then
                    Common_Class.DisplayError(Me, .ErrorStr, False)
                Else
                    DGDatos.DataSource = dsDatos
                    Try
                        chkPaginacion.Enabled = True
                        DGDatos.DataBind()
                        Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    Catch ex As Exception
                        DGDatos.CurrentPageIndex = 0
                        DGDatos.DataBind()
                        Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    End Try
                    ' Same empty-result handling as the other overload, but here it runs after the
                    ' Try block instead of in a Finally.
                    If (DGDatos.Items.Count > 0) Then
                        Call EscribeValores()
                        Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End If
            End With
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If

        DocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Fills the name boxes from the id boxes, clearing a name when its id is empty. The dock name
    ''' lookup needs the warehouse id as well as the dock id.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If (txtIDBodega.Text <> Nothing) Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If
        If (txtIDCompania.Text <> Nothing) Then
            txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        Else
            txtNombreCompania.Text = Nothing
        End If
        If (txtIDAnden.Text <> Nothing) Then
            txtNombreAnden.Text = Anden_Class.readIndex(txtIDBodega.Text, txtIDAnden.Text)
        Else
            txtNombreAnden.Text = Nothing
        End If
        ' An empty sort expression also matches Nothing here and keeps the last column sort.
        If _CampoOrdena = Nothing Then
            Call refreshGrid()
        Else
            Call refreshGrid(_CampoOrdena)
        End If
    End Sub
    ''' <summary>
    ''' Loads the appointment into the id boxes. Zero ids for transport type and dock become empty
    ''' text, so the later "&lt;&gt; Nothing" tests treat them as absent.
    ''' </summary>
    Private Sub DatosCitaTransporte()
        Dim CitaTransporte As New CitaTransporte_Class

        CitaTransporte.IDCitaTransporte = txtIDCitaTransporte.Text
        CitaTransporte.SeleccionaProceso(CitaTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If (CitaTransporte.Err) Then
            _Err = CitaTransporte.Err
            _ErrorStr = CitaTransporte.ErrorStr
        Else
            _Err = False
            _ErrorStr = Nothing

            txtIDBodega.Text = CitaTransporte.IDBodega
            txtIDCompania.Text = CitaTransporte.IDCompania
            txtIDTipoRecepcion.Text = CitaTransporte.IDTipoRecepcion
            txtIDEstadoCita.Text = CitaTransporte.IDEstadoCita
            ' For example, IDAnden = 0 leaves txtIDAnden empty. ValidaCita then skips the dock
            ' checks and every row's first cell is disabled.
            txtIDTipoTransporte.Text = IIf(CitaTransporte.IDTipoTransporte = 0, Nothing, CitaTransporte.IDTipoTransporte)
            txtIDAnden.Text = IIf(CitaTransporte.IDAnden = 0, Nothing, CitaTransporte.IDAnden)
        End If

        CitaTransporte = Nothing
    End Sub
    Private Sub ObtieneValores()
        Dim Variables As New VariablesPC_Class

        txtIDCitaTransporte.Text = Variables.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCitaTransporte")

        Variables = Nothing
    End Sub
    ''' <summary>
    ''' A non-empty query string value wins over the saved value. An empty query string value
    ''' compares equal to Nothing, so the saved value is used instead.
    ''' </summary>
    Private Sub Inicializa()
        If (Page.Request.QueryString.Get("IDCitaTransporte") = Nothing) Then
            Call ObtieneValores()
        Else
            txtIDCitaTransporte.Text = Page.Request.QueryString.Get("IDCitaTransporte").Trim
        End If

        Call DatosCitaTransporte()
        If (_Err = False) Then
            Call AplicaFiltro()
        Else
            Common_Class.DisplayError(Me, _ErrorStr, False)
        End If
    End Sub
    ''' <summary>
    ''' On a postback a cookie is removed through Seguridad before the access check. A failed check
    ''' redirects to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        End If
        If Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 2, 15, 5) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Seguridad = Nothing
    End Sub
#End Region

#Region " Página "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        ' Only the first request records the user name and initializes the page. Postbacks rely on
        ' the textbox values kept across requests.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call Inicializa()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call AplicaFiltro(e.SortExpression)
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before AplicaFiltro rebinds the grid.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call AplicaFiltro()
    End Sub
    ''' <summary>
    ''' Data rows get their enable check. The footer shows how many rows are on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Item
                Call VerificaModuloPatios(e)
                Exit Select
            Case ListItemType.AlternatingItem
                Call VerificaModuloPatios(e)
                Exit Select
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
                Exit Select
        End Select
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call AplicaFiltro()
    End Sub
    ''' <summary>
    ''' Switches paging to match the checkbox, then reloads the grid.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If (chkPaginacion.Checked = False) Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        Call AplicaFiltro()
    End Sub
#End Region

    ''' <summary>
    ''' Only the dock state this page compares against.
    ''' </summary>
    Private Enum EstadoAnden
        Libre = 1
    End Enum
    ''' <summary>
    ''' Only the reception state this page compares against.
    ''' </summary>
    Private Enum EstadoRecepcion
        ConfirmacionAnden = 2
    End Enum
End Class
