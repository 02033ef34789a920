' Lists product types in a sortable, pageable and filterable DataGrid, and checks that the user
' may see the page. Page_Load runs ValidaPermisos on every request. On the first request it fills
' the search combo, restores the saved search and paging settings for the user and page path, then
' binds the grid. Sort, page, filter and paging events all rebind through one of the two
' refreshGrid overloads. The chosen sort column and direction are kept in ViewState, so later
' rebinds reuse them.
Imports System.Web.UI.WebControls
Public Class TipoProducto
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Default load: keeps the last column sort (IDTipoProducto ascending until one is chosen),
    ''' so paging or filtering keeps any column sort the user chose.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Tipo As New TipoProducto_Class

        _Tipo.CampoOrdena = "IDTipoProducto"
        ' lblSort gets the default column only when no sort is stored, so a first header click on
        ' IDTipoProducto toggles it to DESC.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Tipo.CampoOrdena

        _Tipo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Tipo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Tipo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If


        Dim _Dataset As DataSet

        ' Comparing with Nothing treats Nothing as an empty string, so blank or whitespace-only
        ' text loads the unfiltered list.
        If Trim(txtBusqueda.Text) = Nothing Then
            _Dataset = _Tipo.Selecciona(False)
        Else
            ' The search column comes from the dropdown's position, not from its text.
            _Tipo.CampoBusca = _Tipo.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            _Tipo.ValorBusca = Trim(txtBusqueda.Text)

            _Dataset = _Tipo.SeleccionaBusca(False)
        End If

        If _Tipo.Err Then
            'hubo un error
            DisplayError(Me, _Tipo.ErrorStr, False)
        Else
            'vació correcto
            DGDatos.DataSource = _Dataset
            ' DataBind can throw when CurrentPageIndex is past the last page, for example after a
            ' filter returns fewer rows. The Catch sends the grid back to page 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' The paging choice is saved only when rows were shown. An empty result is rebound
                ' with no source so the grid clears.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        _Tipo = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. It maps the raw sort expression to the column name the data class
    ''' orders by, toggles the direction and stores both in ViewState.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Tipo As New TipoProducto_Class


        ' Both Nombre and NombreClase map to a Nombre column, so the T. and C. prefixes keep them
        ' apart. Any other expression passes through unchanged.
        Select Case _CampoOrdena
            Case "Nombre"
                _Tipo.CampoOrdena = "T.Nombre"
            Case "IDClaseTipoProducto"
                _Tipo.CampoOrdena = "T.IDClaseTipoProducto"
            Case "NombreClase"
                _Tipo.CampoOrdena = "C.Nombre"
            Case Else
                _Tipo.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression of the last ascending sort. For example, clicking
        ' Nombre gives ASC and lblSort becomes "Nombre". A second click gives DESC and clears
        ' lblSort, so a third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Tipo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Tipo.TipoOrdena = "ASC"
        End If
        ' This stores the mapped column, such as "T.Nombre", which the parameterless refreshGrid
        ' reuses when paging or filtering.
        ViewState("CampoOrdena") = _Tipo.CampoOrdena
        ViewState("TipoOrdena") = _Tipo.TipoOrdena

        Dim _Dataset As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            _Dataset = _Tipo.Selecciona(False)
        Else
            _Tipo.CampoBusca = _Tipo.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            _Tipo.ValorBusca = Trim(txtBusqueda.Text)

            _Dataset = _Tipo.SeleccionaBusca(False)
        End If

        If _Tipo.Err Then
            'hubo un error
            DisplayError(Me, _Tipo.ErrorStr, False)
        Else
            'vació correcto
            DGDatos.DataSource = _Dataset
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        _Tipo = Nothing
    End Sub

    ''' <summary>
    ''' Restores the saved paging checkbox for this user and page, then makes the grid's paging
    ''' follow it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The saved search and paging are restored only when the search combo loaded without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _Usr As New TipoProducto_Class
        _Usr.ComboBusqueda(ddlBusqueda, False)
        If _Usr.Err Then
            DisplayError(Me, _Usr.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            'para definir el tamaño de la grid
            InicializaPaginacion()
        End If
        _Usr = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Sec As New Seguridad_Class

        If Page.IsPostBack = True Then
            _Sec.EliminaCookie(Page)
        End If

        ' The user is sent to the invalid-access page unless Valida succeeds. Otherwise the add
        ' button appears only with the Alta permission.
        If _Sec.Valida(Page.User.Identity.Name, Session("Rol"), 1, 5, 70) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = _Sec.Valida(Page.User.Identity.Name, Session("Rol"), 1, 5, 70, Permisos.Alta)
        End If

        _Sec = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' lblUsuario is filled first because it keys the saved search and paging settings. These
        ' are restored before the first bind so the query uses them.
        If Page.IsPostBack = False Then
            lblUsuario.Text = Page.User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid is rebound only when EscribeBusqueda returns True.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If EscribeBusqueda(lblUsuario.Text, Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' The new page index must be set before rebinding. The parameterless overload keeps the stored
    ''' sort.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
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
    ''' The rebind that follows saves the new paging choice through EscribePaginacion.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so this count is the number of rows on
                ' the current page, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select
    End Sub

End Class
