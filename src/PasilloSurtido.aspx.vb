''' <summary>
''' Shows the current company's PasilloSurtido records in the DGDatos grid, with search, column
''' sorting and optional paging. Page_Load checks permissions on every request. On the first request
''' only, it fills the search combo, hands the combo, text box and paging checkbox to the shared
''' search and paging helpers, and binds the grid. Later sort, page, filter and checkbox events
''' rebind through the two refreshGrid overloads. The sorting overload saves column and direction in
''' ViewState, and the parameterless one reads them back, so the chosen order survives paging and
''' filtering.
''' </summary>
Public Class PasilloSurtido
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '-----------------------------------------------------------------------------------------------
        '   No modifique el código de inicialización de página con el editor de código.
        '-----------------------------------------------------------------------------------------------
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds with the sort saved in ViewState, or ascending by the default column list when none
    ''' is saved. It runs Selecciona when the search box is blank and otherwise SeleccionaBusca. The
    ''' search field comes from ComboSeleccion at the dropdown's selected index.
    ''' </summary>
    Private Sub refreshGrid()
        Dim RH As New PasilloSurtido_Class
        Dim ds As DataSet
        With RH
            ' lblSort gets the full default list, which no single header expression matches, so
            ' the first click on any header sorts ascending while no column sort was chosen.
            .CampoOrdena = "PS.IDBodega, PS.IDUbicacion, PS.IDCompania, PS.IDProducto"
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            .IDCompania = CLng(Session("Cia"))
            If Trim(txtBusqueda.Text) = vbNullString Then
                ds = .Selecciona()
            Else
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(txtBusqueda.Text)
                ds = .SeleccionaBusca()
            End If
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = ds
                Try
                    ' DataBind fails when CurrentPageIndex is past the new page count, for example
                    ' after a filter shrinks the result, so the catch resets to page 0 and binds
                    ' again.
                    Try
                        chkPaginacion.Enabled = True
                        DGDatos.DataBind()
                        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    Catch exc As Exception
                        DGDatos.CurrentPageIndex = 0
                        DGDatos.DataBind()
                        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    End Try
                Finally
                    ' Finally runs even if the retry bind also throws. Only a grid with rows
                    ' records the paging preference. An empty result clears the data source and
                    ' rebinds so no stale rows remain.
                    If DGDatos.Items.Count > 0 Then
                        EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        DGDatos.DataSource = vbNullString
                        DGDatos.DataBind()
                    End If
                End Try
            End If
        End With
        RH = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a clicked header. Bare column names are mapped to their PS-qualified form, and any
    ''' other expression passes through unchanged. Example: the first click on IDBodega differs from
    ''' lblSort, giving ASC with lblSort set to IDBodega. A second click matches, giving DESC and
    ''' clearing lblSort, so a third click is ASC again. The toggle compares the raw header
    ''' expression, not the mapped one.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim RH As New PasilloSurtido_Class
        Dim ds As DataSet
        With RH
            Select Case _CampoOrdena
                Case "IDBodega"
                    .CampoOrdena = "PS.IDBodega"
                Case "IDUbicacion"
                    .CampoOrdena = "PS.IDUbicacion"
                Case "IDCompania"
                    .CampoOrdena = "PS.IDCompania"
                Case "IDProducto"
                    .CampoOrdena = "PS.IDProducto"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = vbNullString
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' Saving both values lets later paging, filtering and checkbox refreshes keep this
            ' order instead of the default.
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            .IDCompania = CLng(Session("Cia"))
            If Trim(txtBusqueda.Text) = vbNullString Then
                ds = .Selecciona()
            Else
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(txtBusqueda.Text)
                ds = .SeleccionaBusca()
            End If
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = ds
                Try
                    Try
                        chkPaginacion.Enabled = True
                        DGDatos.DataBind()
                        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    Catch exc As Exception
                        DGDatos.CurrentPageIndex = 0
                        DGDatos.DataBind()
                        RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    End Try
                Finally
                    If DGDatos.Items.Count > 0 Then
                        EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        DGDatos.DataSource = vbNullString
                        DGDatos.DataBind()
                    End If
                End Try
            End If
        End With
        RH = Nothing
    End Sub

    ''' <summary>
    ''' The grid's AllowPaging follows the checkbox after IniciaPaginacion has set it, so the first
    ''' bind uses the stored paging choice.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The combo must be filled before IniciaBusqueda works on its selection. If ComboBusqueda
    ''' reports an error, search and paging setup are skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim ObjBase As New PasilloSurtido_Class
        With ObjBase
            .ComboBusqueda(ddlBusqueda)
            If .Err Then
                DisplayError(Me, .ErrorStr, False)
            Else
                IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
                InicializaPaginacion()
            End If
        End With
        ObjBase = Nothing
    End Sub

    ''' <summary>
    ''' On postbacks, a cookie is removed through EliminaCookie before validation. Failing the base
    ''' Valida check redirects away, and Response.Redirect ends the response so Page_Load goes no
    ''' further. The same check with the extra argument decides whether cmdAlta is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class
        If Me.Page.IsPostBack Then seg.EliminaCookie(Me.Page)
        If Not seg.Valida(User.Identity.Name, CInt((Session("Rol"))), 1, 5, 99) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = seg.Valida(User.Identity.Name, CInt((Session("Rol"))), 1, 5, 99, 2)
        End If
        seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Postbacks skip setup and leave rebinding to the event handlers, which rely on ViewState
        ' for grid and label state.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, CStr(ddlBusqueda.SelectedValue), txtBusqueda.Text) Then refreshGrid()
    End Sub

    ''' <summary>
    ''' The new index is set before rebinding. The saved sort still applies because the
    ''' parameterless overload reads it from ViewState.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub


    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then DGDatos.AllowPaging = True Else DGDatos.AllowPaging = False
    End Sub

    ''' <summary>
    ''' AllowPaging must change before the rebind so that the next DataBind pages or shows all rows
    ''' as selected.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the item rows, so Items.Count is the number of rows shown, which
    ''' is only the current page when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
