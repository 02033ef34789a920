' An ASP.NET Web Forms page that lists inventory configuration records for the company stored in
' Session("Cia") in a DataGrid, with header sorting, optional paging and a search filter.
' Page_Load checks permissions on every request. On the first request it prepares the search
' dropdown and paging checkbox through shared helpers, then binds the grid. Sort column and
' direction are kept in ViewState, so the parameterless refreshGrid reuses whatever the sort
' overload last stored. Both refreshGrid versions query and bind in the same way, so a change to
' one usually has to be mirrored in the other.
Imports System.Web.UI.WebControls

Public Class ConfiguracionInventario
    Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid with the current sort state, falling back to company, product and inventory
    ''' type ascending when no header has been clicked yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _ConfiguracionInventario As New ConfiguracionInventario_Class
        Dim ds As DataSet

        _ConfiguracionInventario.CampoOrdena = "CI.IDCompania, CI.IDProducto, CI.IDTipoInventario"
        ' lblSort is seeded with the default list only while nothing is saved in ViewState, and
        ' the sort overload compares later header clicks against it.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _ConfiguracionInventario.CampoOrdena
        _ConfiguracionInventario.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _ConfiguracionInventario.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _ConfiguracionInventario.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        _ConfiguracionInventario.IDCompania = CLng(Session("Cia"))

        ' In VB a string compared to Nothing is compared to "", so blank or whitespace-only search
        ' text runs the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = _ConfiguracionInventario.Selecciona()
        Else
            ' The search field is looked up by the dropdown's position, so the dropdown entries
            ' and ComboSeleccion must stay in the same order.
            _ConfiguracionInventario.CampoBusca = _ConfiguracionInventario.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _ConfiguracionInventario.ValorBusca = Trim(txtBusqueda.Text)
            ds = _ConfiguracionInventario.SeleccionaBusca()
        End If

        ' Revisa si regreso error
        If _ConfiguracionInventario.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionInventario.ErrorStr)
        Else
            ' Conexion realizada con exito
            ' Se realiza enlace de datos y se muestra
            DGDatos.DataSource = ds

            ' DataGrid throws when CurrentPageIndex is past the last page, for example after a
            ' filter shrinks the result from five pages to one; the Catch resets to page 0 and
            ' binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Finally
                ' The paging preference is saved only when rows were shown; an empty result is
                ' rebound with no source so the grid is cleared.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)

                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()

                End If

            End Try

        End If
        _ConfiguracionInventario = Nothing

    End Sub

    ''' <summary>
    ''' Handles header clicks: known sort expressions are mapped to their CI-qualified columns, and
    ''' any other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _ConfiguracionInventario As New ConfiguracionInventario_Class
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case "IDCompania"
                _ConfiguracionInventario.CampoOrdena = "CI.IDCompania"
            Case "IDProducto"
                _ConfiguracionInventario.CampoOrdena = "CI.IDProducto"
            Case "IDTipoInventario"
                _ConfiguracionInventario.CampoOrdena = "CI.IDTipoInventario"
            Case Else
                _ConfiguracionInventario.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice flips the order: IDProducto gives ASC and stores
        ' "IDProducto"; a second click clears lblSort and gives DESC; a third gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _ConfiguracionInventario.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _ConfiguracionInventario.TipoOrdena = "ASC"
        End If
        ' Saved so that later paging, filter and checkbox refreshes keep the chosen order.
        ViewState("CampoOrdena") = _ConfiguracionInventario.CampoOrdena
        ViewState("TipoOrdena") = _ConfiguracionInventario.TipoOrdena
        _ConfiguracionInventario.IDCompania = CLng(Session("Cia"))

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = _ConfiguracionInventario.Selecciona()
        Else
            _ConfiguracionInventario.CampoBusca = _ConfiguracionInventario.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _ConfiguracionInventario.ValorBusca = Trim(txtBusqueda.Text)
            ds = _ConfiguracionInventario.SeleccionaBusca()
        End If

        ' Revisa si regreso error
        If _ConfiguracionInventario.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionInventario.ErrorStr)
        Else
            ' Conexion realizada con exito
            ' Se realiza enlace de datos y se muestra
            DGDatos.DataSource = ds

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try

        End If
        _ConfiguracionInventario = Nothing

    End Sub

    ''' <summary>
    ''' The helper sets the checkbox first, and grid paging then follows its state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True

        End If

    End Sub

    ''' <summary>
    ''' The dropdown is filled before IniciaBusqueda receives it, and paging is set up only when
    ''' that fill reported no error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _ConfiguracionInventario As New ConfiguracionInventario_Class

        _ConfiguracionInventario.ComboBusqueda(ddlBusqueda)
        If _ConfiguracionInventario.Err Then
            Common_Class.DisplayError(Me, _ConfiguracionInventario.ErrorStr)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()

        End If
        _ConfiguracionInventario = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request, removing a cookie first on postbacks. Users failing the base check
    ''' are redirected, and the extra argument 2 decides whether the add button is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If
        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 183) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 183, 2)     ' Alta
        End If
        _Seguridad = Nothing

    End Sub

    ''' <summary>
    ''' lblUsuario is filled before the helpers run because they take its text as the user key; the
    ''' label keeps that text across postbacks through ViewState.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()

        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid is refreshed only when the helper accepts and stores the search.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' The new index must be set before refreshGrid, because DataBind reads CurrentPageIndex.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Has no Handles clause. Blank search text turns paging on, and any other text turns it off.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' Grid paging follows the checkbox, then the grid is rebound so the change shows at once.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    ''' <summary>
    ''' The footer is bound after all data rows, so Items.Count here is the number of rows on the
    ''' current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

End Class
