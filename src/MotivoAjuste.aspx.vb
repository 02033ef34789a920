' Lists the adjustment-reason catalogue in a sortable, optionally paged DataGrid with a saved
' search filter. Each request first passes ValidaPermisos; on the first request Page_Load stores
' the user name in lblUsuario, fills the search combo, restores paging and binds the grid. Every
' refresh builds a MotivoAjuste_Class with a sort field and direction, then hands it to Grid,
' which chooses a plain or filtered query from txtBusqueda. The active sort is kept in ViewState
' ("CampoOrdena", "TipoOrdena") and lblSort, so paging, filter and paging-toggle postbacks keep
' the user's chosen order.
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.UI.HtmlControls


Public Class MotivoAjuste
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
    ''' Loads every row when the trimmed search text is blank; otherwise it sends the selected
    ''' search field and the text to SeleccionaBusca. On a data error nothing is rebound, so the
    ''' grid keeps whatever it showed before.
    ''' </summary>
    Private Sub Grid(ByVal _MotivoAjuste As MotivoAjuste_Class)
        Dim _MotivoAjustes As Data.DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            _MotivoAjustes = _MotivoAjuste.Selecciona(False)
        Else
            _MotivoAjuste.CampoBusca = ddlBusqueda.SelectedValue
            _MotivoAjuste.ValorBusca = Trim(txtBusqueda.Text)
            _MotivoAjustes = _MotivoAjuste.SeleccionaBusca(False)
        End If

        If _MotivoAjuste.Err Then
            DisplayError(Me, _MotivoAjuste.ErrorStr, False)
        Else
            DGDatos.DataSource = _MotivoAjustes

            ' A failed bind is retried from page 0, because a DataGrid rejects a CurrentPageIndex
            ' past the last page of new data, for example being on page 3 when a filter leaves
            ' only one page.
            Try
                ' En caso de que javascript este apagado o no exista
                ' se obliga a mostrar solo los primeros registros
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                DGDatos.DataBind()
            Finally
                ' With rows, the paging choice is saved for this user and page; with none, the
                ' source is cleared and rebound so the grid shows no stale rows.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Without a sort in ViewState, it sorts by IDMotivoAjuste ascending and records that key in
    ''' lblSort, so a first click on that column sorts it descending. Once a header has been
    ''' clicked, it reuses the stored field and direction.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _MotivoAjuste As New MotivoAjuste_Class

        _MotivoAjuste.CampoOrdena = "IDMotivoAjuste"

        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _MotivoAjuste.CampoOrdena
        _MotivoAjuste.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _MotivoAjuste.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _MotivoAjuste.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_MotivoAjuste)

        _MotivoAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Maps the grid's sort expression to a query column and toggles the direction. lblSort holds
    ''' the unmapped name, while ViewState holds the mapped column. For example, clicking Nombre
    ''' after the first load gives "Nombre" ASC, a second click gives DESC and clears lblSort, and a
    ''' third click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _MotivoAjuste As New MotivoAjuste_Class

        Select Case _CampoOrdena
            Case "Nombre"
                _MotivoAjuste.CampoOrdena = "MA.Nombre"
            Case "IDClaseMotivoAjuste"
                _MotivoAjuste.CampoOrdena = "MA.IDClaseMotivoAjuste"
            Case "ClaseMotivoAjuste"
                _MotivoAjuste.CampoOrdena = "CMA.Nombre"
            Case Else
                ' Any unknown expression is replaced with the id key, so it toggles against the
                ' same lblSort value as the default sort.
                _CampoOrdena = "IDMotivoAjuste"
                _MotivoAjuste.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _MotivoAjuste.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _MotivoAjuste.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _MotivoAjuste.CampoOrdena
        ViewState("TipoOrdena") = _MotivoAjuste.TipoOrdena

        Grid(_MotivoAjuste)

        _MotivoAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Lets IniciaPaginacion set chkPaginacion for this user and page, then mirrors the checkbox
    ''' into AllowPaging before the first bind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The search combo is filled before IniciaBusqueda receives it and txtBusqueda. If loading the
    ''' combo fails, neither the search setup nor the paging setup runs.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _MotivoAjuste As New MotivoAjuste_Class

        _MotivoAjuste.ComboBusqueda(ddlBusqueda, False)
        If _MotivoAjuste.Err Then
            DisplayError(Me, _MotivoAjuste.ErrorStr, False)
        Else
            ' Para traer la opcion de busqueda
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If

        _MotivoAjuste = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request before any other Page_Load work, so a user without access is
    ''' redirected before the grid is built. The extra last argument decides only whether the add
    ''' button is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        ' Valida si el usuario puede ver esta página
        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Valida si el usuario puede dar de alta
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 48, 2)
        End If
        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()
        ' lblUsuario is set only here and kept across postbacks through the label's view state.
        ' Every search and paging helper uses it as the user key.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Graba los valores de la búsqueda
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            ' Refresca el grid
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshing, because Grid binds with whatever
        ' CurrentPageIndex is current.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' AllowPaging is updated before the rebind, and Grid then saves the new checkbox state when
    ''' the result has rows.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count here is the number of rows on the
    ''' current page, not the total when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
