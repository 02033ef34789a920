''' <summary>
''' Lists station–location records in a DataGrid and lets the user search, sort and page through
''' them. Page_Load checks permissions on every request. On the first request it stores the user
''' name, fills the search dropdown, restores the saved search and paging settings, then binds the
''' grid. A column sort goes through refreshGrid(String), which flips between ascending and
''' descending and stores the order in ViewState. Filtering, paging and the paging checkbox call the
''' parameterless refreshGrid, which reads that stored order back so the last sort stays in effect.
''' </summary>
Public Class EstacionUbicacion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression last sorted ascending. It is cleared after a descending sort,
    ''' so this label is what makes repeated clicks on one column alternate.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the signed-in user name. It is passed, together with the page path, to every helper
    ''' that saves or restores the search and paging settings.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Variables "
    Private Sub refreshGrid()
        Dim oDatos As EstacionUbicacion_Class
        Dim dtsDatos As DataSet

        oDatos = New EstacionUbicacion_Class

        ' Paging, filtering and the paging checkbox all use this overload, so they keep the last
        ' column sort (this default order until one is chosen).
        oDatos.CampoOrdena = "EU.IDBodega, EU.IDEstacion, EU.IDUbicacion"

        ' With no sort stored yet, the label takes the default expression, so the next column
        ' click is compared against it.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oDatos.CampoOrdena
        oDatos.TipoOrdena = "ASC"
        ' The stored value is the prefixed field, such as "U.IDNave", not the grid's sort
        ' expression.
        If ViewState("CampoOrdena") IsNot Nothing Then
            oDatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oDatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of blank or whitespace-only text gives "", which VB treats as equal to Nothing, so
        ' the unfiltered query runs.
        If Trim(txtBusqueda.Text) = Nothing Then
            dtsDatos = oDatos.Selecciona()
        Else
            ' The search field is looked up by the dropdown's selected index, not its value, so
            ' the dropdown entries and ComboSeleccion must stay in the same order.
            oDatos.CampoBusca = oDatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oDatos.ValorBusca = Trim(txtBusqueda.Text)
            dtsDatos = oDatos.SeleccionaBusca()
        End If

        If oDatos.Err Then
            DisplayError(Me, oDatos.ErrorStr)
        Else
            DGDatos.DataSource = dtsDatos

            ' DataBind can throw when CurrentPageIndex points past the last page. For example,
            ' with ten rows per page, sitting on page 5 and then filtering down to 12 rows leaves
            ' only 2 pages. The Catch then resets to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Runs whether or not the retry succeeded. The paging choice is saved only when
                ' rows were shown; otherwise the source is removed and the grid is bound empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        oDatos = Nothing
    End Sub

    ''' <summary>
    ''' Called for column sorts. Known sort expressions are mapped to the EU or U prefixed fields,
    ''' and any other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDatos As EstacionUbicacion_Class
        Dim dtsDatos As DataSet

        oDatos = New EstacionUbicacion_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                oDatos.CampoOrdena = "EU.IDBodega"
            Case "IDEstacion"
                oDatos.CampoOrdena = "EU.IDEstacion"
            Case "IDUbicacion"
                oDatos.CampoOrdena = "EU.IDUbicacion"
            Case "IDNave"
                oDatos.CampoOrdena = "U.IDNave"
            Case "IDArea"
                oDatos.CampoOrdena = "U.IDArea"
            Case "IDSector"
                oDatos.CampoOrdena = "U.IDSector"
            Case "IDPasillo"
                oDatos.CampoOrdena = "U.IDPasillo"
            Case "IDLado"
                oDatos.CampoOrdena = "U.IDLado"
            Case Else
                oDatos.CampoOrdena = _CampoOrdena
        End Select

        ' The check compares the raw expression, not the mapped one. For example, clicking IDNave
        ' sets the label and sorts ASC. Clicking it again matches, so the label is cleared and the
        ' sort is DESC. A third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oDatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oDatos.TipoOrdena = "ASC"
        End If
        ' Storing the order lets the parameterless refreshGrid reuse it after paging, filtering or
        ' toggling the checkbox.
        ViewState("CampoOrdena") = oDatos.CampoOrdena
        ViewState("TipoOrdena") = oDatos.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            dtsDatos = oDatos.Selecciona()
        Else
            oDatos.CampoBusca = oDatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oDatos.ValorBusca = Trim(txtBusqueda.Text)
            dtsDatos = oDatos.SeleccionaBusca()
        End If

        If oDatos.Err Then
            DisplayError(Me, oDatos.ErrorStr)
        Else
            DGDatos.DataSource = dtsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        oDatos = Nothing
    End Sub

    ''' <summary>
    ''' Restores the user's saved checkbox state and sets the grid's paging to match it.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, chkPaginacion)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Must run before the first refreshGrid, which reads ddlBusqueda and txtBusqueda. The saved
    ''' search and paging are restored only if the dropdown loaded without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oDatos As EstacionUbicacion_Class

        oDatos = New EstacionUbicacion_Class
        oDatos.ComboBusqueda(ddlBusqueda)

        If oDatos.Err Then
            DisplayError(Me, oDatos.ErrorStr)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        oDatos = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, including postbacks, and removes a cookie first on a postback. A
    ''' failed check redirects the user away. The same check with an extra argument decides whether
    ''' the add button is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oPerm As Seguridad_Class
        oPerm = New Seguridad_Class

        If Me.Page.IsPostBack Then oPerm.EliminaCookie(Me.Page)

        If oPerm.Valida(User.Identity.Name, Session("Rol"), 1, 5, 117) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = oPerm.Valida(User.Identity.Name, Session("Rol"), 1, 5, 117, 2)
        End If
        oPerm = Nothing
    End Sub
#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Setup and the first bind happen once. After that, the event handlers rebind the grid.
        If Not (Me.Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True. It receives the dropdown's
        ' value, while refreshGrid uses its index.
        If EscribeBusqueda(lblUsuario.Text, Me.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, otherwise the grid would show the old page.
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
    ''' The grid is rebound right away, and it keeps the stored sort and the current search text.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after the item rows, so Items.Count gives the rows on the current page.
    ''' For example, it shows 10, not the 37 total records, when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
