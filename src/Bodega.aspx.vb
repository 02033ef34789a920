' Lists the records returned by Bodega_Class in the DGDatos grid, with search, column sorting and
' optional paging. Page_Load checks permissions on every request; on the first request it puts the
' user name in lblUsuario, restores that user's saved search and paging settings for this page
' path, and binds the grid. Sort clicks go through refreshGrid with a field, which picks the
' direction and stores field and direction in ViewState. Paging, filter and paging-toggle events
' call the parameterless refreshGrid, which reads that ViewState back. lblUsuario must be filled
' before the saved settings are read or written.
Imports System.Web.UI.WebControls

Public Class Bodega
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'NO se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Picks the sort, runs a plain or filtered query, and on a Bodega_Class error shows it instead
    ''' of binding.
    ''' </summary>
    Private Sub refreshGrid()
        Dim BodegaDatos As New Bodega_Class
        Dim Datos As DataSet

        ' Paging, filtering and toggling paging all come here, so the last column sort is kept;
        ' with none, the order is IDBodega ascending.
        If ViewState("CampoOrdena") Is Nothing Then
            BodegaDatos.CampoOrdena = "IDBodega"
            lblSort.Text = BodegaDatos.CampoOrdena
            BodegaDatos.TipoOrdena = "ASC"
        Else
            BodegaDatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            BodegaDatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of a blank box gives an empty string, which VB treats as equal to Nothing, so
        ' whitespace-only text means no filter.
        If Trim(txtBusqueda.Text) = Nothing Then
            Datos = BodegaDatos.Selecciona
        Else
            ' The search field comes from the dropdown's position, passed through ComboSeleccion,
            ' not from its value.
            BodegaDatos.CampoBusca = BodegaDatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            BodegaDatos.ValorBusca = Trim(txtBusqueda.Text)
            Datos = BodegaDatos.SeleccionaBusca
        End If

        If BodegaDatos.Err Then
            DisplayError(Me, BodegaDatos.ErrorStr)
        Else
            DGDatos.DataSource = Datos
            ' When AllowPaging is on, DataBind throws if CurrentPageIndex is past the last page,
            ' for example after a filter leaves fewer rows. The catch goes back to page 0 and
            ' binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ErrObj As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows are shown; an empty result clears the
                ' grid instead.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        BodegaDatos = Nothing
    End Sub

    ''' <summary>
    ''' lblSort holds the field last sorted ascending. Clicking "Nombre" while it holds "IDBodega"
    ''' gives ASC and stores "Nombre". A second click gives DESC and clears it, and a third gives
    ''' ASC again. Because the default sort puts IDBodega in lblSort, the first click on that column
    ''' sorts it DESC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim BodegaDatos As New Bodega_Class
        Dim Datos As DataSet

        BodegaDatos.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            BodegaDatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            BodegaDatos.TipoOrdena = "ASC"
        End If
        ' Kept so that later paging or filtering through the parameterless refreshGrid uses this
        ' same order.
        ViewState("CampoOrdena") = _CampoOrdena
        ViewState("TipoOrdena") = BodegaDatos.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            Datos = BodegaDatos.Selecciona
        Else
            BodegaDatos.CampoBusca = BodegaDatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            BodegaDatos.ValorBusca = Trim(txtBusqueda.Text)
            Datos = BodegaDatos.SeleccionaBusca
        End If

        If BodegaDatos.Err Then
            DisplayError(Me, BodegaDatos.ErrorStr)
        Else
            DGDatos.DataSource = Datos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ErrObj As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        BodegaDatos = Nothing
    End Sub

    ''' <summary>
    ''' Restores the saved checkbox state for this user and page, then makes AllowPaging match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim Bodega As New Bodega_Class

        ' If filling the search combo fails, the saved search and paging settings are not
        ' restored.
        Bodega.ComboBusqueda(ddlBusqueda)
        If Bodega.Err Then
            DisplayError(Me, Bodega.ErrorStr)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        Bodega = Nothing

    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        ' On postbacks EliminaCookie runs before the access check.
        If Page.IsPostBack = True Then
            Seguridad.EliminaCookie(Page)
        End If

        ' A failed access check leaves the page by redirect. Otherwise the add button is shown
        ' only when the Agregar right also passes.
        If Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 38) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 38, TipoAcceso.Agregar)
        End If

        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Only the first request binds here; postbacks keep the grid through ViewState until an
        ' event rebinds it.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Dim ActualizaDatos As Boolean = True
        ' The grid is rebound only when EscribeBusqueda returns True. It is given SelectedValue,
        ' while refreshGrid reads SelectedIndex.
        ActualizaDatos = EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text)

        If ActualizaDatos = True Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before rebinding; if it is out of range, refreshGrid's catch falls
        ' back to page 0.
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

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' The rebind after this also saves the new choice through EscribePaginacion, provided rows
        ' come back.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count is complete. With paging on, it
    ''' counts only the rows on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
End Class
