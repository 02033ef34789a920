' Lists product units in a DataGrid with search, header sorting, optional paging and permission
' checks. Page_Load checks permissions on every request, and on the first request it fills the
' search combo and paging checkbox and then binds the grid. Sort, page, filter and paging-checkbox
' events all end in one of the two refreshGrid overloads, which query UnidadProducto_Class either
' in full or by a chosen field and value. The sort column and direction are kept in ViewState, and
' lblSort holds the last sorted column so that a repeated header click can flip the order.
' lblUsuario carries the user name that the search and paging helpers receive on postbacks.
Imports LORSANIX.User_Class
Imports LORSANIX.UnidadProducto_Class
Imports LORSANIX.Common_Class
Imports LORSANIX.Seguridad_Class

Public Class UnidadProducto
    Inherits System.Web.UI.Page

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

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " MIS CÓDIGOS "
    '*************************************************************
    '*Descripcion: Carga datos en el DataGrid
    '*************************************************************
    Private Sub refreshGrid()
        ' Rebinds the grid with the sort saved in ViewState, or IDUnidadProducto ascending when no
        ' header has been clicked yet, so paging and filtering keep the current order.
        Dim oUnidadProducto_Class As New UnidadProducto_Class
        Dim ds As DataSet

        With oUnidadProducto_Class
            .CampoOrdena = "IDUnidadProducto"
            ' lblSort is primed only while no header sort is stored, so a first click on the
            ' IDUnidadProducto header already matches it and sorts descending.
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            ' Blank or whitespace-only search text runs the unfiltered query; otherwise the search
            ' field is taken from the class by the combo's selected index.
            If Trim(txtBusqueda.Text) = vbNullString Then
                ds = .Selecciona()
            Else
                .CampoBusca = .ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(txtBusqueda.Text)
                ds = .SeleccionaBusca()
            End If

            ' On a query error nothing is rebound, so the grid keeps whatever it showed before.
            If .Err Then
                DisplayError(Me, .ErrorStr)
            Else
                DGDatos.DataSource = ds
                ' DataBind throws when CurrentPageIndex lies past the last page of a smaller
                ' result, for example after a filter cuts the rows; the catch returns to page 0
                ' and binds again.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch oErr As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Finally
                    ' The paging choice is written only when rows were bound; an empty result is
                    ' rebound to Nothing so that no stale rows remain.
                    If DGDatos.Items.Count > 0 Then
                        EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try
            End If
        End With
        oUnidadProducto_Class = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a header's sort expression; every Select branch assigns the expression unchanged,
    ''' so any column name reaches the query as given.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oUnidadProducto_Class As New UnidadProducto_Class
        Dim ds As DataSet

        With oUnidadProducto_Class
            Select Case _CampoOrdena
                Case "IDUnidadMedidaIngreso"
                    .CampoOrdena = "IDUnidadMedidaIngreso"
                Case "NombreIngreso"
                    .CampoOrdena = "NombreIngreso"
                Case "IDUnidadMedidaSalida"
                    .CampoOrdena = "IDUnidadMedidaSalida"
                Case "NombreSalida"
                    .CampoOrdena = "NombreSalida"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select

            ' A repeated click on the same column sorts descending and clears lblSort, so the next
            ' click sorts ascending again. Example: clicking NombreIngreso gives ASC and sets
            ' lblSort to it, a second click gives DESC and empties lblSort, and a third gives ASC.
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = vbNullString
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' Saved so that the parameterless refreshGrid, used by paging, filtering and the
            ' checkbox, keeps this order.
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena

            If Trim(txtBusqueda.Text) = vbNullString Then
                ds = .Selecciona()
            Else
                .CampoBusca = .ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(txtBusqueda.Text)
                ds = .SeleccionaBusca()
            End If
            If .Err Then
                DisplayError(Me, .ErrorStr)
            Else
                DGDatos.DataSource = ds
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch oErr As Exception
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
        End With
        oUnidadProducto_Class = Nothing
    End Sub

    '*************************************************************
    '*Descripcion: Inicia los parametros de Paginacion en el Sistema
    '*************************************************************
    Private Sub InicializaPaginacion()
        ' AllowPaging follows the checkbox state after IniciaPaginacion has been given the
        ' checkbox.
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim oUnidadProducto_Class As New UnidadProducto_Class
        With oUnidadProducto_Class
            ' If filling the search combo fails, the search and paging setup is skipped and only
            ' the error is shown.
            .ComboBusqueda(ddlBusqueda)
            If .Err Then
                DisplayError(Me, .ErrorStr)
            Else
                IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
                InicializaPaginacion()
            End If
        End With
        oUnidadProducto_Class = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        ' On postbacks EliminaCookie is called before the access check.
        If Page.IsPostBack Then oSeguridad.EliminaCookie(Page)
        '1) 1.0 = Administracion de Producto y Personal
        '1) 5.0 = Catalogos
        If oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 76) = False Then
            ' Failing the check for module 1, section 5, option 76 sends the user to the
            ' invalid-access page; Response.Redirect ends the request, so Page_Load does no more.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The same check with the extra argument 2 decides whether the add button is shown.
            cmdAlta.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 76, 2)
        End If

        oSeguridad = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '------- EN ESTA SECCION SE VALIDA LOS PERMISOS DE USUARIO -------------------
        ValidaPermisos()
        'NOTA: Es importante validar si no es PostBack para no generar un overhead
        '      en el sistema. Solo se inicializan las páginas una sola vez
        If Page.IsPostBack = False Then
            ' Set only on the first request; later handlers read the user name from this label,
            ' not from User.Identity.Name.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

#Region "Encabezados Dinamicos"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The sort expression of the clicked header goes to the overload that toggles the
        ' direction and stores it in ViewState.
        refreshGrid(e.SortExpression)
    End Sub
#End Region
#Region "Busqueda"
    '*************************************************************
    '*Descripcion: Trae a memoria la informacion de busqueda
    '*************************************************************
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid without an argument keeps the last column sort, so changing
        ' page keeps any header sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
#End Region
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging must change before the refresh so that the new bind uses the chosen mode,
        ' and refreshGrid then passes the checkbox value to EscribePaginacion.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' Only the footer is changed; the other item types have no handling.
        Select Case e.Item.ItemType
            Case ListItemType.Header

            Case ListItemType.Item, ListItemType.AlternatingItem

            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after every data item, so this count covers the items bound
                ' on the current page. With paging on, it is the number of rows on that page, not
                ' the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
            Case ListItemType.Pager

            Case ListItemType.EditItem

        End Select
    End Sub

End Class
