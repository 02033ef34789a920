' Code-behind for a product list page that shows the current company's products in a sortable,
' pageable grid with an optional one-field search. Page_Load checks permissions on every request,
' and on the first request it loads the search and paging settings and then fills the grid. Later
' postbacks rebind only through the sort, page, filter and paging-checkbox handlers, which all end
' in one of the two refreshGrid overloads. Sort column and direction persist across postbacks in
' ViewState, and lblUsuario.Text holds the user name that keys the stored search and paging
' settings.
Imports System.Data.SqlClient

Public Class Producto

    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid using the sort saved in ViewState, or "P.IDCompania, IDProducto" ascending
    ''' when nothing has been saved yet.
    ''' </summary>
    Private Sub refreshGrid()

        Dim Producto As New Producto_Class

        Producto.CampoOrdena = "P.IDCompania, IDProducto"

        ' lblSort is seeded only when no sort was saved, so a column sort chosen by the user is
        ' not overwritten by paging or filtering.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Producto.CampoOrdena

        Producto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Producto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Producto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Producto.IDCompania = Session("Cia")

        Dim rsData As DataSet

        ' Blank or whitespace-only search text loads every product; otherwise the dropdown's
        ' selected index picks the field to filter on.
        If Trim(txtBusqueda.Text) = Nothing Then
            rsData = Producto.Selecciona(False)
        Else
            Producto.CampoBusca = Producto.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Producto.ValorBusca = Trim(txtBusqueda.Text)
            rsData = Producto.SeleccionaBusca(False)
        End If

        If Not Producto.Err Then

            DGDatos.DataSource = rsData

            ' If DataBind throws, for example on page 3 when a new filter leaves only one page,
            ' the catch moves back to page 0 and binds again.
            Try

                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch objException As Exception

                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Finally

                ' Runs whether or not binding failed; an empty result rebinds with no source so no
                ' stale rows remain.
                If DGDatos.Items.Count > 0 Then
                    'Siempre y cuando existan datos
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try

        Else
            DisplayError(Me, Producto.ErrorStr, False)
        End If

        Producto = Nothing

    End Sub

    ''' <summary>
    ''' Applies a new sort from a column header; known expressions get the "P." prefix and anything
    ''' else is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim Producto As New Producto_Class

        Select Case _CampoOrdena
            Case "IDCompania"
                Producto.CampoOrdena = "P.IDCompania"
            Case "Nombre"
                Producto.CampoOrdena = "P.Nombre"
            Case "IDTipoProducto"
                Producto.CampoOrdena = "P.IDTipoProducto"
            Case "IDUnidadProducto"
                Producto.CampoOrdena = "P.IDUnidadProducto"
            Case "IDDefinicionAlmacenaje"
                Producto.CampoOrdena = "P.IDDefinicionAlmacenaje"
            Case Else
                Producto.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice toggles the order. For example, "Nombre" sorts ascending
        ' and stores "Nombre"; clicking it again sorts descending and clears the label, so a third
        ' click is ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing 'Cambia el tipo de organización
            Producto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Producto.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless refreshGrid keeps this order when the user pages or filters
        ' later.
        ViewState("CampoOrdena") = Producto.CampoOrdena
        ViewState("TipoOrdena") = Producto.TipoOrdena

        Producto.IDCompania = Session("Cia")

        Dim rsData As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            rsData = Producto.Selecciona(False)
        Else
            Producto.CampoBusca = Producto.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            Producto.ValorBusca = Trim(txtBusqueda.Text)
            rsData = Producto.SeleccionaBusca(False)
        End If

        If Not Producto.Err Then

            DGDatos.DataSource = rsData

            Try

                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch objException As Exception

                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Finally

                If DGDatos.Items.Count > 0 Then
                    'Siempre y cuando existan datos
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try

        Else
            DisplayError(Me, Producto.ErrorStr, False)
        End If

        Producto = Nothing

    End Sub

    ''' <summary>
    ''' The checkbox state is set by IniciaPaginacion for this user and page path, and grid paging
    ''' then follows that state.
    ''' </summary>
    Private Sub InicializaPaginacion()

        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' The dropdown must be filled before IniciaBusqueda sets the search controls; if filling
    ''' fails, search and paging are not initialised.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim Producto As New Producto_Class

        Producto.ComboBusqueda(ddlBusqueda, False)

        If Producto.Err = True Then

            DisplayError(Me, Producto.ErrorStr, False)

        Else

            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()

        End If

        Producto = Nothing

    End Sub

    ''' <summary>
    ''' On postback, security cookies are removed before permissions are checked.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Seguridad As New Seguridad_Class

        'Si esta página fue llamada con POST, limpia los causes de todas las páginas menos el menú
        If Page.IsPostBack = True Then

            'Elimina todos los links de seguridad menos el menu
            Seguridad.EliminaCookie(Me.Page)

        End If

        ' A failed check redirects away, which ends the response. Otherwise the same check with
        ' the extra argument 2 decides whether cmdAlta is shown.
        If Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 80) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 80, 2)
        End If

        Seguridad = Nothing

    End Sub

    ''' <summary>
    ''' Permissions are checked before any data is loaded, on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ValidaPermisos()

        If Page.IsPostBack = False Then
            ' The user name must be set before IniciaCamposGrid and refreshGrid run, because the
            ' search and paging helpers read it from this label.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        Else
            'No ocupa posback
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The grid is refreshed only when EscribeBusqueda returns True for the chosen field and
        ' text.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid, because binding uses CurrentPageIndex.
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

        ' Paging follows the checkbox, and the grid is rebound at once so the change shows on this
        ' postback.
        If chkPaginacion.Checked = False Then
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
                ' The footer is bound after the data rows, so this count covers only the rows on
                ' the current page when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub
End Class
