''' <summary>
''' Web Forms page that lists records from PDF1_Class in the DataGrid DGDatos, with column sorting,
''' an optional search filter and switchable paging. Page_Load checks permissions on every request.
''' On the first request it stores the user name in lblUsuario, fills the search combo, restores
''' saved search and paging settings, and binds the grid. Both refreshGrid overloads share the sort
''' state: lblSort holds the last clicked sort expression, and ViewState holds the mapped field and
''' direction. Later postbacks reuse that state, so sorting, paging, filtering and the paging
''' checkbox all rebind through the same fetch-and-bind path.
''' </summary>
Public Class PDFCab
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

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
    ''' Rebinds using the sort saved in ViewState, or IDPDF ascending when none is saved yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Obj As New PDF1_Class
        Dim ds As DataSet

        Obj.CampoOrdena = "IDPDF"
        ' On the first bind lblSort is seeded with IDPDF, so a first click on the IDPDF header
        ' matches it and sorts descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Obj.CampoOrdena
        Obj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Obj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Obj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Comparing a string to Nothing treats Nothing as an empty string, so blank or
        ' whitespace-only search text fetches all rows unfiltered.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = Obj.Selecciona
        Else
            ' The search field comes from the combo's selected index through ComboSeleccion, not
            ' from the item's text.
            Obj.CampoBusca = Obj.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Obj.ValorBusca = Trim(txtBusqueda.Text)
            ds = Obj.SeleccionaBusca
        End If
        If Obj.Err Then
            DisplayError(Me, Obj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' filter shrinks the result. The Catch resets to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch exp As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The current page's row count is only passed on to EscribePaginacion when the
                ' grid is not empty. An empty result is rebound with no source instead.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Obj = Nothing
    End Sub

    ''' <summary>
    ''' Column-sort overload. Each click on the same column flips the direction: with lblSort
    ''' "Nombre", clicking Nombre gives DESC and clears lblSort, and clicking again gives ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Obj As New PDF1_Class
        Dim ds As DataSet

        ' Sort expressions are mapped to table-qualified fields. lblSort keeps the raw expression,
        ' while ViewState keeps the mapped field that the parameterless overload reuses.
        Select Case (_CampoOrdena)
            Case "Nombre"
                Obj.CampoOrdena = "P.Nombre"
            Case "IDTipoEtiqueta"
                Obj.CampoOrdena = "E.IDTipoEtiqueta"
            Case "NombreTipoEtiqueta"
                Obj.CampoOrdena = "T.Nombre"
            Case Else
                Obj.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Obj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Obj.TipoOrdena = "ASC"
        End If
        ' Saving both values lets later paging and filter postbacks repeat this sort.
        ViewState("CampoOrdena") = Obj.CampoOrdena
        ViewState("TipoOrdena") = Obj.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = Obj.Selecciona
        Else
            Obj.CampoBusca = Obj.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Obj.ValorBusca = Trim(txtBusqueda.Text)
            ds = Obj.SeleccionaBusca
        End If
        If Obj.Err Then
            DisplayError(Me, Obj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch exp As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Obj = Nothing
    End Sub

    ''' <summary>
    ''' After IniciaPaginacion sets the checkbox, grid paging follows its checked state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim Obj As New PDF1_Class
        ' Fills the search combo. Search and paging settings are only restored when this succeeds.
        Call Obj.ComboBusqueda(ddlBusqueda, False)
        If Obj.Err Then
            DisplayError(Me, Obj.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If
        Obj = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim Seg As New Seguridad_Class
        ' On postback, EliminaCookie is called before permissions are validated.
        If Page.IsPostBack Then
            Seg.EliminaCookie(Page)
        End If
        ' Access fails by redirecting away. Otherwise the same check with an extra argument
        ' decides whether cmdAlta is shown.
        If Seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 203) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 203, 2)
        End If
        Seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' The grid is built only on the first request; postbacks rely on event handlers to rebind.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True for the chosen field and
        ' text.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid without an argument keeps the last column sort, so a page change keeps any
        ' column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Switching paging on or off takes effect at once by rebinding with the current sort and
    ''' filter.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Dim ItemType As ListItemType = e.Item.ItemType
        ' The footer is bound after the data rows, so Items.Count is final here. With paging on,
        ' it counts only the rows on the current page.
        If ItemType = ListItemType.Footer Then
            e.Item.Cells(0).Text = "Registros:"
            e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End If
    End Sub
End Class
