Imports System.Web.UI.WebControls

Public Class ConfiguracionBodega
    Inherits System.Web.UI.Page

#Region " Code generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    'Declaración de marcador de posición requerida por el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    'Grid
    Private Sub Grid(ByVal _ConfiguracionBodega As ConfiguracionBodega_Class)
        Dim sValor As String
        Dim ds As DataSet

        sValor = Trim(txtBusqueda.Text)

        ' Nothing compares equal to an empty string here, so text of only spaces also means no
        ' filter.
        If sValor = Nothing Then                'No hay filtros
            ds = _ConfiguracionBodega.Selecciona
        Else                                    'Hay filtros
            _ConfiguracionBodega.CampoBusca = ddlBusqueda.SelectedValue
            _ConfiguracionBodega.ValorBusca = Trim(txtBusqueda.Text)
            ds = _ConfiguracionBodega.SeleccionaBusca
        End If
        ' Checked after either query; on error the grid keeps its previous binding and nothing is
        ' saved.
        If _ConfiguracionBodega.Err Then
            DisplayError(Me, _ConfiguracionBodega.ErrorStr, False)
            Exit Sub
        End If

        DGDatos.DataSource = ds

        ' Binding throws when CurrentPageIndex is past the last page, e.g. page 4 stays selected
        ' after a filter leaves 12 rows in pages of 10. The catch then rebinds from page 0.
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging choice is saved only when rows were shown; an empty result unbinds the
            ' grid instead.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
    End Sub

    'refreshGrid: esta función despliega el grid
    Private Sub refreshGrid()
        Dim _ConfiguracionBodega As New ConfiguracionBodega_Class

        ' lblSort gets the "IDBodega" sort expression, so the first click on that column after this
        ' is DESC.
        _ConfiguracionBodega.CampoOrdena = "CB.IDBodega"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDBodega"
        _ConfiguracionBodega.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _ConfiguracionBodega.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _ConfiguracionBodega.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_ConfiguracionBodega)
        _ConfiguracionBodega = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _ConfiguracionBodega As New ConfiguracionBodega_Class

        Select Case _CampoOrdena
            Case "IDBodega"                                             'Aquí va en nombre del campo que se va a utilizar para ordenar
                _ConfiguracionBodega.CampoOrdena = "CB.IDBodega"        'Aquí va en nombre completo del campo
            Case Else
                _ConfiguracionBodega.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the last sort expression. A second click on the same column sorts DESC and
        ' clears it, so a third click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _ConfiguracionBodega.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _ConfiguracionBodega.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _ConfiguracionBodega.CampoOrdena
        ViewState("TipoOrdena") = _ConfiguracionBodega.TipoOrdena
        Grid(_ConfiguracionBodega)
        _ConfiguracionBodega = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        'CheckBox
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim _ConfiguracionBodega As New ConfiguracionBodega_Class
        '--------------------------
        'Combo Busqueda
        '--------------------------
        _ConfiguracionBodega.ComboBusqueda(ddlBusqueda)
        If _ConfiguracionBodega.Err Then
            DisplayError(Me, _ConfiguracionBodega.ErrorStr, False)
        Else

            '--------------------------
            'TextBox de busqueda
            '--------------------------
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            '--------------------------
            'CheckBox de paginacion
            '--------------------------
            InicializaPaginacion()
        End If
        _ConfiguracionBodega = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        '-------------------------------
        'Quitamos la cookie y el link correspondiente
        '-------------------------------
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        '-------------------------------
        'Revisamos la validez del acceso
        '-------------------------------
        If _Seguridad.Valida(User.Identity.Name(), Session("Rol"), 1, 5, 201) Then
            ' The same check with one more argument, 2, only decides whether the add button shows.
            If _Seguridad.Valida(User.Identity.Name(), Session("Rol"), 1, 5, 201, 2) Then
                cmdAlta.Visible = True
            Else
                cmdAlta.Visible = False
            End If
        Else
            ' The default redirect ends the response, so a rejected user never reaches the grid
            ' code.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        _Seguridad = Nothing
    End Sub

    'Page Load: procedimiento habitual
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs on every request, before any grid or event code.
        ValidaPermisos()
        If Not Page.IsPostBack Then         'Carga inicial
            '--------------------
            'Guardamos el usuario en un objeto visible
            '--------------------
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            ' The saved filter and paging are already loaded at this point, so the first bind uses
            ' them.
            refreshGrid()
        End If
    End Sub

    'Grid--Sort Command
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    'Boton Aplica Filtro
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        '--------------------
        'Registramos los valores de búsqueda en la BD
        '--------------------
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            ' The grid is redrawn only if the search values were saved.
            refreshGrid()                   'Si ejecuta la búsqueda correctamente, entonces continuamos
        End If
    End Sub

    'Grid--paging
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Set before refreshing because Grid binds using CurrentPageIndex. refreshGrid() also
        ' keeps the last column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    'txtBusqueda
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            ' AllowPaging must be set before the rebind for the change to show.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        '-----------------
        'Para mostrar el total de partidas
        '-----------------
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the item rows, so this counts the rows on the current
                ' page when paging is on, not the total.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
