' Lists submodule records in a sortable, filterable and optionally paged DataGrid, after checking
' the user's consultation rights on every request. The first load fills the search combo, restores
' search and paging settings for the user and page path, and binds the grid. Sort, filter, paging
' and page-change events all rebuild a SubModulo_Class and pass it to Grid, which picks a plain or
' filtered query and binds the result. The sort column and direction are kept in ViewState and
' lblSort between postbacks.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class SubModulo
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones de ayuda"
    ''' <summary>
    ''' Uses an unfiltered select when the search box is blank or only spaces; otherwise it maps the
    ''' combo's selected index to a search field and runs the filtered select.
    ''' </summary>
    Private Sub Grid(ByVal _Submodulo As SubModulo_Class)
        Dim _Datos As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            _Datos = _Submodulo.Selecciona(True)
        Else
            _Submodulo.CampoBusca = _Submodulo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _Submodulo.ValorBusca = Trim(txtBusqueda.Text)
            _Datos = _Submodulo.SeleccionaBusca(True)
        End If

        ' A query error is shown and the grid keeps its previous binding.
        If _Submodulo.Err Then
            DisplayError(Me, _Submodulo.ErrorStr)
            Exit Sub
        End If

        DGDatos.DataSource = _Datos
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch ex As Exception
            ' Rebinding from page 0 covers a current page index that no longer exists, such as
            ' page 5 after a filter leaves two pages.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging choice is saved for the user and page path only when rows came back; an
            ' empty result clears the grid instead.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
    End Sub

    Private Sub refreshGrid()
        Dim _Submodulo As New SubModulo_Class

        ' The default is a three-column order; lblSort gets that whole string only when no column
        ' sort is stored yet, so a later header click never matches it and sorts ascending.
        _Submodulo.CampoOrdena = "SM.IDSistema, SM.IDModulo, SM.IDSubModulo"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Submodulo.CampoOrdena
        _Submodulo.TipoOrdena = "ASC"
        ' A stored column sort replaces the default, so rebinding after a filter or page change
        ' keeps the user's ordering.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Submodulo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Submodulo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_Submodulo)

        _Submodulo = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Submodulo As New SubModulo_Class

        ' Known header expressions are given the SM alias; any other expression is passed to the
        ' query unchanged.
        Select Case _CampoOrdena
            Case "IDSistema"
                _Submodulo.CampoOrdena = "SM.IDSistema"
            Case "Nombre"
                _Submodulo.CampoOrdena = "SM.Nombre"
            Case "IDModulo"
                _Submodulo.CampoOrdena = "SM.IDModulo"
            Case "IDSubModulo"
                _Submodulo.CampoOrdena = "SM.IDSubModulo"
            Case "IDEstadoSeguridad"
                _Submodulo.CampoOrdena = "SM.IDEstadoSeguridad"
            Case Else
                _Submodulo.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort toggles direction: clicking Nombre sets lblSort to Nombre and sorts ASC, a
        ' second click matches, clears lblSort and sorts DESC, and a third sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Submodulo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Submodulo.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _Submodulo.CampoOrdena
        ViewState("TipoOrdena") = _Submodulo.TipoOrdena

        Grid(_Submodulo)

        _Submodulo = Nothing
    End Sub

    ''' <summary>
    ''' Passes the user name, page path and checkbox to IniciaPaginacion, then applies the
    ''' checkbox's Checked state to AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion)

        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim _Submodulo As New SubModulo_Class

        ' If the search combo can't be filled, the stored search and paging settings are not
        ' restored.
        _Submodulo.ComboBusqueda(ddlBusqueda)
        If _Submodulo.Err Then
            DisplayError(Me, _Submodulo.ErrorStr)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        _Submodulo = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' The cookie is removed on postbacks only, before the rights check runs.
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        ' A failed check for consultation of submodules redirects, and Response.Redirect ends the
        ' response, so no grid code runs.
        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.TipoSeguridad.Comercio, Seguridad_Class.TipoOperacion.Consulta, Seguridad_Class.TiposAdministracion.SubModulo) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The rights check runs on every request; setup and the first binding run only on the
        ' initial GET.
        ValidaPermisos()

        If Not Page.IsPostBack Then
            ' lblUsuario keeps the user name across postbacks as the key for saved search and
            ' paging settings.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

#Region "Control de Eventos"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Paging, filtering and toggling paging rebind with the last column sort, so any column sort
        ' is kept.
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging must be set before refreshGrid binds, so the new setting takes effect on
        ' this postback.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound so far, so with paging on this is the count on
                ' the current page, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
#End Region
End Class
