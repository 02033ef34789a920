' Code-behind for a page that lists transport types in a DataGrid, with search, column sorting,
' optional paging and a row count in the footer. Page_Load checks permissions on every request; on
' the first request it restores the user's saved search and paging settings and then binds the
' grid. Sort, page, filter and paging events all go through the refreshGrid overloads into Grid,
' which queries TipoTransporte_Class and binds the result. The sort column and direction live in
' ViewState, so rebinds after paging or filtering keep the user's sort.
Imports System.Data
Imports Common_Class
Imports Seguridad_Class

Public Class TipoTransporte
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression of the last ascending sort, or is empty after a descending
    ''' one, so that a second click on the same header reverses the order.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the login name on the first request; it is the key used to save and restore the
    ''' search and paging preferences.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        ' Inicialice la página con el código de usuario
        InitializeComponent()
    End Sub

#End Region


#Region "Funciones/Subrutinas locales"
    Private Sub Grid(ByVal _TipoTransporte As TipoTransporte_Class)

        Dim DSTipoTransporte As DataSet
        ' A blank search box lists every row; otherwise the column is taken by the dropdown's
        ' index, not its value.
        If Trim(txtBusqueda.Text) = vbNullString Then
            DSTipoTransporte = _TipoTransporte.Selecciona()
        Else
            _TipoTransporte.CampoBusca = _TipoTransporte.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _TipoTransporte.ValorBusca = Trim(txtBusqueda.Text)
            DSTipoTransporte = _TipoTransporte.SeleccionaBusca()
        End If
        If _TipoTransporte.Err Then
            DisplayError(Me, _TipoTransporte.ErrorStr)
        Else
            DGDatos.DataSource = DSTipoTransporte
            ' Binding can fail when the stored page index is past the new page count, for example
            ' after a filter shrinks the result. In that case it goes back to the first page and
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
                ' Paging state is saved only when rows were shown; an empty result rebinds to
                ' Nothing so that no stale rows stay on the grid.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)

                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Keeps the last column sort (ascending by IDTipoTransporte until one is chosen) and resets
    ''' lblSort until a column sort is chosen, so paging, filtering or toggling paging keeps any column sort the user chose.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _TipoTransporte As New TipoTransporte_Class
        '    Inicializamos los campos first time

        _TipoTransporte.CampoOrdena = "IDTipoTransporte"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _TipoTransporte.CampoOrdena
        _TipoTransporte.TipoOrdena = "ASC"
        ' A sort chosen earlier overrides the default, so paging, filtering or toggling paging
        ' keeps the user's column and direction.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _TipoTransporte.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _TipoTransporte.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_TipoTransporte)
        _TipoTransporte = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _TipoTransporte As New TipoTransporte_Class

        '    Inicializamos los campos first time

        Select Case _CampoOrdena
            Case "Nombre"
                _TipoTransporte.CampoOrdena = "T.Nombre"
            Case "IDClaseTipoTransporte"
                _TipoTransporte.CampoOrdena = "T.IDClaseTipoTransporte"
            Case "NombreClase"
                _TipoTransporte.CampoOrdena = "C.Nombre"
            Case Else
                _TipoTransporte.CampoOrdena = _CampoOrdena
        End Select

        ' The comparison uses the raw expression, not the mapped one. Example: clicking Nombre
        ' gives ASC and lblSort "Nombre"; a second click gives DESC and clears lblSort; a third
        ' gives ASC again.
        If (_CampoOrdena = lblSort.Text) Then
            lblSort.Text = vbNullString
            _TipoTransporte.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _TipoTransporte.TipoOrdena = "ASC"
        End If
        ' The mapped column is stored, so the parameterless refreshGrid can reuse it directly.
        ViewState("CampoOrdena") = _TipoTransporte.CampoOrdena
        ViewState("TipoOrdena") = _TipoTransporte.TipoOrdena

        Grid(_TipoTransporte)
        _TipoTransporte = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        'iniciaPaginacion obtiene el estado de la paginación y habilita (deshabilita) la paginación del grid
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)

        ' Paging follows the checkbox as restored from the user's saved setting.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Must run before the first refreshGrid, because Grid reads the search dropdown and text box
    ''' that this fills. If the dropdown cannot be loaded, search and paging are not restored.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _TipoTransporte As New TipoTransporte_Class

        _TipoTransporte.ComboBusqueda(ddlBusqueda)
        If _TipoTransporte.Err Then
            DisplayError(Me, _TipoTransporte.ErrorStr)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        _TipoTransporte = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _permiso As New Seguridad_Class

        ' On a postback the security cookie is removed before the permission checks below run
        ' again.
        If Me.Page.IsPostBack Then
            _permiso.EliminaCookie(Me.Page)
        End If

        ' Permiso Modulo Personal
        If Not _permiso.Valida(Me.User.Identity.Name, Session("Rol"), Seguridad_Class.Aplicativos.COMUNES, Seguridad_Class.Modulos.PERSONAL, Seguridad_Class.Opcion.TIPOTRANSPORTE) Then
            ' Response.Redirect with a single argument ends the response, so no later code runs
            ' for a user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' SOLO PUEDE ENTRAR A LA PAGINA PERO NO REGISTRAR NI BORRAR
            cmdAlta.Visible = _permiso.Valida(Me.User.Identity.Name, Session("Rol"), Seguridad_Class.Aplicativos.COMUNES, Seguridad_Class.Modulos.PERSONAL, Seguridad_Class.Opcion.TIPOTRANSPORTE, Seguridad_Class.Permiso.ALTAS)
        End If

        _permiso = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Postbacks do not rebind here; only the event handlers below call refreshGrid.
        If Not Page.IsPostBack Then
            ' fijamos el login
            lblUsuario.Text = Me.User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only if the search was saved. The saved value is the dropdown's
        ' SelectedValue, while Grid uses its SelectedIndex.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding; the stored sort is kept.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is switched on only while the search box is empty.
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Rebinding also lets Grid save the new paging choice when there are rows.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                'En este apartado capturamos el registro en FooterTemplate
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so this count is the number of rows on
                ' the page being shown, not the total when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
End Class
