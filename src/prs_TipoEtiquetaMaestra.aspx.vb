''' <summary>
''' Lists master label types in a DataGrid with optional search, column sorting and paging.
''' Page_Load checks permissions on every request, and only on the first request fills the search
''' combo, restores the saved search and paging settings, then loads the grid. Each later refresh
''' (sort, page change, filter, paging toggle) builds a new TipoEtiquetaMaestra_Class, sets its sort
''' column and direction, and passes it to Grid, which picks a plain or filtered query and binds the
''' result. The current sort is kept across postbacks in ViewState("CampoOrdena") and
''' ViewState("TipoOrdena"), while lblSort holds the last ascending sort expression so that a
''' repeated click on a column reverses it.
''' </summary>
Public Class TipoEtiquetaMaestra
    Inherits System.Web.UI.Page
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Runs the filtered query only when the search box has non-blank text, using the combo's
    ''' selected field and the trimmed text; otherwise it runs the unfiltered query. On an error
    ''' flag it only shows the error, so the grid keeps whatever it showed before.
    ''' </summary>
    Private Sub Grid(ByVal _TipoEtiquetaMaestra As TipoEtiquetaMaestra_Class)
        Dim ds As DataSet

        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = _TipoEtiquetaMaestra.Selecciona(False)
        Else
            _TipoEtiquetaMaestra.CampoBusca = ddlBusqueda.SelectedValue
            _TipoEtiquetaMaestra.ValorBusca = Trim(txtBusqueda.Text)
            ds = _TipoEtiquetaMaestra.SeleccionaBusca()
        End If

        If _TipoEtiquetaMaestra.Err Then

            DisplayError(Me, _TipoEtiquetaMaestra.ErrorStr, False)

        Else
            DGDatos.DataSource = ds

            ' If the first bind throws, the catch rebinds from page 0, which covers a kept page
            ' index beyond the new row count, such as page 3 after a filter leaves one page.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Finally

                ' The paging preference is saved only when rows were bound; an empty result is
                ' rebound with no data source so the grid shows no rows.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _TipoEtiquetaMaestra As New TipoEtiquetaMaestra_Class

        ' Grid sort expressions are mapped to the columns they sort by. Any other expression is
        ' passed through unchanged.
        Select Case _CampoOrdena

            Case "Nombre"
                _TipoEtiquetaMaestra.CampoOrdena = "Nombre"

            Case "IDClaseTipoEtiquetaMaestra"
                _TipoEtiquetaMaestra.CampoOrdena = "T.IDClaseTipoEtiquetaMaestra"

            Case "NombreClase"
                _TipoEtiquetaMaestra.CampoOrdena = "C.Nombre"

            Case Else
                _TipoEtiquetaMaestra.CampoOrdena = _CampoOrdena

        End Select

        ' Clicking column A gives ASC and stores A in lblSort; clicking A again gives DESC and
        ' clears lblSort; a third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            _TipoEtiquetaMaestra.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _TipoEtiquetaMaestra.TipoOrdena = "ASC"
        End If
        ' The mapped column, not the grid's sort expression, is stored, so the parameterless
        ' refreshGrid reuses it unchanged.
        ViewState("CampoOrdena") = _TipoEtiquetaMaestra.CampoOrdena
        ViewState("TipoOrdena") = _TipoEtiquetaMaestra.TipoOrdena

        Grid(_TipoEtiquetaMaestra)

        _TipoEtiquetaMaestra = Nothing
    End Sub

    ''' <summary>
    ''' Defaults to IDTipoEtiquetaMaestra ascending. When no sort is saved, lblSort is set to that
    ''' name, so a first click on a column with that sort expression sorts it descending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _TipoEtiquetaMaestra As New TipoEtiquetaMaestra_Class

        _TipoEtiquetaMaestra.CampoOrdena = "IDTipoEtiquetaMaestra"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _TipoEtiquetaMaestra.CampoOrdena
        _TipoEtiquetaMaestra.TipoOrdena = "ASC"
        ' CampoOrdena and TipoOrdena are always written to ViewState together, so when the first
        ' is present the second is too.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _TipoEtiquetaMaestra.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _TipoEtiquetaMaestra.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_TipoEtiquetaMaestra)

        _TipoEtiquetaMaestra = Nothing

    End Sub

    ''' <summary>
    ''' The paging checkbox is first restored from the saved preference, and the grid's AllowPaging
    ''' then follows it.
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
    ''' The search combo must be filled before IniciaBusqueda restores the saved search into it. If
    ''' filling fails, neither the search nor the paging settings are restored.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _TipoEtiquetaMaestra As New TipoEtiquetaMaestra_Class

        _TipoEtiquetaMaestra.ComboBusqueda(ddlBusqueda, False)

        If _TipoEtiquetaMaestra.Err Then
            DisplayError(Me, _TipoEtiquetaMaestra.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If

        _TipoEtiquetaMaestra = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As Seguridad_Class

        _Seguridad = New Seguridad_Class

        ' On postbacks the cookie is removed before validation runs.
        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        ' Users without access to this form are redirected away; otherwise the add button shows
        ' only when the Alta operation is also allowed.
        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, TypeOfForm.Formulario_de_Tipos_de_Etiquetas_Maestras) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, TypeOfForm.Formulario_de_Tipos_de_Etiquetas_Maestras, TypeOfOperation.Alta)
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included. Initial loading runs once,
    ''' since the controls keep their state across postbacks afterwards.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding. refreshGrid() also keeps the last column
        ' sort, so a column sort is kept on paging, filtering or toggling paging.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If vbNullString = Trim(txtBusqueda.Text) Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    ''' <summary>
    ''' The current page index is kept when paging is turned on again; if it is now out of range,
    ''' Grid's catch resets it to 0.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows shown, so with paging on, the footer counts the rows
                ' on the current page, not the whole result.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
