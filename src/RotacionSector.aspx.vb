''' <summary>
''' Shows a grid of records loaded through RotacionSector_Class, with an optional one-field search,
''' sorting by column header and paging that the user can turn on and off. Page_Load checks access
''' rights on every request. On the first request it fills the search combo, restores the user's
''' saved search and paging settings, and binds the grid. Both refreshGrid overloads share the same
''' fetch, bind and recover path. Sort field and direction persist in ViewState, while lblSort
''' remembers the field last sorted ascending so a repeated header click can flip the direction.
''' </summary>
Public Class RotacionSector
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Plain rebind used by first load, paging, filtering and the paging checkbox; it reuses the
    ''' sort stored in ViewState and defaults to IDRotacionABC ascending when no header was clicked
    ''' yet.
    ''' </summary>
    Private Sub refreshGrid()
        Const _Pagina As String = "RotacionSector.aspx.vb -> refreshGrid"
        Dim odatos As New RotacionSector_Class
        Dim oDataSet As DataSet

        ' Every plain refresh, including paging and filtering, keeps the last column sort and stores
        ' IDRotacionABC in lblSort while no column sort was chosen, so the next header click on IDRotacionABC sorts it descending.
        odatos.CampoOrdena = "IDRotacionABC"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = odatos.CampoOrdena
        odatos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            odatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            odatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of blank or whitespace-only text gives an empty string, which VB compares equal to
        ' Nothing, so such input loads the unfiltered set.
        If Trim(txtBusqueda.Text) = Nothing Then
            oDataSet = odatos.Selecciona()
        Else
            ' The search field is taken by the combo's position, not its value, so ComboSeleccion
            ' must list fields in the same order ComboBusqueda filled them.
            odatos.CampoBusca = odatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            odatos.ValorBusca = Trim(txtBusqueda.Text)
            oDataSet = odatos.SeleccionaBusca()
        End If

        ' On a data error the grid is not rebound and keeps whatever it showed before.
        If odatos.Err Then
            DisplayError(Me, odatos.ErrorStr)
        Else
            DGDatos.DataSource = oDataSet
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' Runs even if the retry throws; the paging choice is saved only when rows are
                ' shown, otherwise the grid is cleared so it renders empty rather than with stale
                ' rows.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        odatos = Nothing
    End Sub

    ''' <summary>
    ''' Header-click rebind that toggles direction: clicking field X when lblSort differs gives X
    ''' ascending and sets lblSort to X; clicking X again gives descending and clears lblSort, so a
    ''' third click is ascending again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Const _Pagina As String = "RotacionSector.aspx.vb -> refreshGrid"
        Dim odatos As New RotacionSector_Class
        Dim oDataSet As DataSet

        odatos.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            odatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            odatos.TipoOrdena = "ASC"
        End If
        ' Stored so later plain refreshes from paging or filtering keep this sort.
        ViewState("CampoOrdena") = odatos.CampoOrdena
        ViewState("TipoOrdena") = odatos.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            oDataSet = odatos.Selecciona()
        Else
            odatos.CampoBusca = odatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            odatos.ValorBusca = Trim(txtBusqueda.Text)
            oDataSet = odatos.SeleccionaBusca()
        End If

        If odatos.Err Then
            DisplayError(Me, odatos.ErrorStr)
        Else
            DGDatos.DataSource = oDataSet
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        odatos = Nothing
    End Sub

    ''' <summary>
    ''' Restores the user's saved paging choice into the checkbox, then makes the grid follow it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Const _Pagina As String = "RotacionSector.aspx.vb -> InicializaPaginacion"
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If chkPaginacion.Checked Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' The combo must be filled before IniciaBusqueda restores the saved selection into it; on a
    ''' combo error neither search nor paging is restored.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Const _Pagina As String = "RotacionSector.aspx.vb -> IniciaCamposGrid"
        Dim odatos As New RotacionSector_Class

        odatos.ComboBusqueda(ddlBusqueda)
        If odatos.Err Then
            DisplayError(Me, odatos.ErrorStr)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        odatos = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Const _Pagina As String = "RotacionSector.aspx.vb -> ValidaPermisos"
        Dim oSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        ' Response.Redirect ends the response by default, so a user without access never reaches
        ' grid loading; otherwise the same check with an extra argument of 2 decides whether
        ' cmdAlta is shown.
        If Not oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 79) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 79, 2)
        End If
        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' The access check runs before any grid work on every request. lblUsuario is set only once and
    ''' then survives postbacks, and it keys the stored search and paging settings.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Const _Pagina As String = "RotacionSector.aspx.vb -> Page_Load"

        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Const _Pagina As String = "RotacionSector.aspx.vb -> DGDatos_SortCommand1"
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Const _Pagina As String = "RotacionSector.aspx.vb -> cmdAplicaFiltro_ServerClick"
        ' The grid refreshes only when EscribeBusqueda reports success; refreshGrid reads the
        ' filter again from txtBusqueda.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        Const _Pagina As String = "RotacionSector.aspx.vb -> DGDatos_PageIndexChanged"
        ' Must be set before refreshGrid, which binds using CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Const _Pagina As String = "RotacionSector.aspx.vb -> txtBusqueda_TextChanged"
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        Const _Pagina As String = "RotacionSector.aspx.vb -> chkPaginacion_CheckedChanged"

        ' AllowPaging is changed before the rebind, and refreshGrid then saves the new checkbox
        ' state if any rows are shown.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Const _Pagina As String = "RotacionSector.aspx.vb -> DGDatos_ItemDataBound"

        Select Case e.Item.ItemType
            ' The footer is bound after the data rows, so Items.Count is the number of rows on the
            ' current page, not the total across all pages.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
