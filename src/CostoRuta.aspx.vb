' Lists route cost records in a DataGrid, with column sorting, a text filter on a chosen field,
' optional paging and a footer record count. Every request first checks permissions. The first
' request then loads the user name, the search combo and saved preferences before binding the
' grid, and postbacks rebind only through event handlers. Sort state lives in ViewState and
' lblSort, so the parameterless refreshGrid reuses whatever the sorting overload last stored. Both
' overloads query through CostoRuta_Class and go back to grid page zero when binding throws.
Option Strict Off
Option Explicit On

Imports System.Web.UI.WebControls

Public Class CostoRuta
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds with the stored sort, or with the default order when nothing is stored yet. The
    ''' default goes into lblSort but not into ViewState, so each call keeps using it until a column
    ''' header is clicked.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objDetPermiso As New CostoRuta_Class
        Dim dsDatos As DataSet

        If ViewState("CampoOrdena") Is Nothing Then
            objDetPermiso.CampoOrdena = "CR.IDCostoRuta, CR.IDRuta"
            lblSort.Text = objDetPermiso.CampoOrdena
            objDetPermiso.TipoOrdena = "ASC"
        Else
            objDetPermiso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objDetPermiso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of blank or whitespace-only text gives an empty string, which VB treats as equal to
        ' Nothing, so such input takes the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = objDetPermiso.Selecciona()
        Else
            ' The field searched comes from the combo's selected index mapped by ComboSeleccion,
            ' not from the item's value.
            objDetPermiso.CampoBusca = objDetPermiso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objDetPermiso.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objDetPermiso.SeleccionaBusca()
        End If
        If objDetPermiso.Err Then
            Common_Class.DisplayError(Me, objDetPermiso.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception
                'si hay error es porque la página en la que estaba posicionado ya no existe; así que regresa a la página cero
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Runs after either bind path. When rows exist, the paging checkbox state is saved
                ' for this user and page path. When there are none, binding Nothing leaves an
                ' empty grid.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        objDetPermiso = Nothing
    End Sub
    ''' <summary>
    ''' Sorts by a clicked column expression, toggling direction on repeated clicks, then rebinds
    ''' exactly as the parameterless overload does.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objDetPermiso As New CostoRuta_Class
        Dim dsDatos As DataSet

        ' Two header expressions are remapped. "IDRuta" sorts by CR.IDCostoRuta and "IDDestino" by
        ' CR.IDRuta. Any other expression is used unchanged as the sort field.
        Select Case _CampoOrdena
            Case "IDRuta"
                objDetPermiso.CampoOrdena = "CR.IDCostoRuta"

            Case "IDDestino"
                objDetPermiso.CampoOrdena = "CR.IDRuta"

            Case Else
                objDetPermiso.CampoOrdena = _CampoOrdena

        End Select

        ' lblSort holds the expression last sorted ascending. For example, clicking IDRuta sorts
        ' ASC and sets lblSort to "IDRuta". A second click sorts DESC and clears lblSort, and a
        ' third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objDetPermiso.TipoOrdena = "DESC"
            ViewState("TipoOrdena") = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objDetPermiso.TipoOrdena = "ASC"
            ViewState("TipoOrdena") = "ASC"
        End If
        ' The mapped field is stored, not the header expression, so the parameterless refreshGrid
        ' can apply it directly.
        ViewState("CampoOrdena") = objDetPermiso.CampoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = objDetPermiso.Selecciona()
        Else
            objDetPermiso.CampoBusca = objDetPermiso.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objDetPermiso.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objDetPermiso.SeleccionaBusca()
        End If

        If objDetPermiso.Err Then
            Common_Class.DisplayError(Me, objDetPermiso.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                'si hay error es porque la página en la que estaba posicionado ya no existe; así que regresa a la página cero
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If

        objDetPermiso = Nothing
    End Sub
    ''' <summary>
    ''' Loads the saved paging preference into the checkbox, then makes the grid's AllowPaging match
    ''' it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' Fills the search combo. The saved search and paging are restored only when that step reports
    ''' no error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objDetPermiso As New CostoRuta_Class

        objDetPermiso.ComboBusqueda(ddlBusqueda)

        If objDetPermiso.Err Then
            Common_Class.DisplayError(Me, objDetPermiso.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        objDetPermiso = Nothing

    End Sub
    Private Sub ValidaPermisos()
        Dim objSeg As New Seguridad_Class

        ' On postbacks the cookie is removed before validation runs.
        If Page.IsPostBack Then
            objSeg.EliminaCookie(Page)
        End If

        ' A failed access check redirects away. Otherwise the same check with an extra argument of
        ' 2 decides whether cmdAlta is shown.
        If Not objSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 181) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = objSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 181, 2)
        End If

        objSeg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Initialization and the first bind happen only on the first request. Later refreshes come
        ' from the sort, filter, page and checkbox handlers.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid refreshes only when saving the search criteria returns True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, because refreshGrid changes the page index
        ' only when binding fails.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    ''' <summary>
    ''' Turns paging off while search text is present and back on when the box is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    ''' <summary>
    ''' AllowPaging must be updated before the rebind so the grid binds with the new paging mode.
    ''' The rebind also saves the new checkbox state.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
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
                ' When the footer binds, Items holds the rows already bound, so the count is the
                ' rows shown on the current page, not the total for the query.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
