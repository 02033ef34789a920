' Lists destination records in a sortable, searchable DataGrid that can be paged, and checks
' access on every request. Page_Load checks permissions first. On the first request it stores the
' user name, restores the saved search and paging settings, and binds the grid. Both refreshGrid
' overloads query Destino_Class using the current sort, search field and search text, bind the
' result, and save the paging choice under the user name and page path. The sort state is kept in
' two places: ViewState holds the qualified column and its direction, and lblSort holds the raw
' expression last clicked.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Destino
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression last clicked, or empty after a descending sort, so a repeat
    ''' click on a column can be told apart from a click on a new one.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Carries the user name across postbacks and is the key for every search and paging preference
    ''' call, so it must be set before IniciaCamposGrid runs.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones Grid"

    Private Sub refreshGrid()
        Dim o_Destino As Destino_Class
        Dim ds As DataSet

        o_Destino = New Destino_Class
        ' This overload keeps the last column sort (IDDestino ascending until one is chosen), so
        ' paging, filtering and toggling paging keep it.
        o_Destino.CampoOrdena = "IDDestino"
        ' Seeding lblSort with IDDestino makes a first click on that column compare equal in the
        ' sorting overload, so it sorts descending straight away.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = o_Destino.CampoOrdena
        o_Destino.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            o_Destino.CampoOrdena = CStr(ViewState("CampoOrdena"))
            o_Destino.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = o_Destino.Selecciona(False)
        Else
            ' ComboSeleccion turns the selected combo index into the field to search, and the
            ' trimmed text becomes the value searched for.
            o_Destino.CampoBusca = o_Destino.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            o_Destino.ValorBusca = Trim(txtBusqueda.Text)
            ds = o_Destino.SeleccionaBusca(False)
        End If
        ' On a query error nothing is bound and no paging preference is written.
        If o_Destino.Err Then
            DisplayError(Me, o_Destino.ErrorStr, False)
            Exit Sub
        End If
        DGDatos.DataSource = ds
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch
            ' DataBind throws when CurrentPageIndex is past the last page. For example, a filter
            ' may cut the rows from 30 to 5 while page 3 is shown, so binding is retried from the
            ' first page.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            ' The paging choice is saved only when rows were bound. An empty result clears the
            ' source and rebinds, so no stale rows remain.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
        o_Destino = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim o_Destino As Destino_Class
        Dim ds As DataSet

        o_Destino = New Destino_Class

        ' These four grid sort expressions are mapped to D.-qualified names, and any other
        ' expression is passed through unchanged.
        Select Case _CampoOrdena
            Case "Nombre"
                o_Destino.CampoOrdena = "D.Nombre"
            Case "IDTipoDestino"
                o_Destino.CampoOrdena = "D.IDTipoDestino"
            Case "IDPrioridad"
                o_Destino.CampoOrdena = "D.IDPrioridad"
            Case "IDZona"
                o_Destino.CampoOrdena = "D.IDZona"
            Case Else
                o_Destino.CampoOrdena = _CampoOrdena
        End Select

        ' Example: after an ascending sort, lblSort holds Nombre. Clicking Nombre again matches,
        ' sorts DESC and clears lblSort, so a third click sorts ASC again. A different column
        ' always starts ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            o_Destino.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            o_Destino.TipoOrdena = "ASC"
        End If
        ' The parameterless refreshGrid reuses these values on paging, filtering and paging
        ' toggles, while lblSort keeps the unqualified expression used for the comparison above.
        ViewState("CampoOrdena") = o_Destino.CampoOrdena
        ViewState("TipoOrdena") = o_Destino.TipoOrdena
        If Trim(txtBusqueda.Text) = vbNullString Then
            ds = o_Destino.Selecciona(False)
        Else
            o_Destino.CampoBusca = o_Destino.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            o_Destino.ValorBusca = Trim(txtBusqueda.Text)
            ds = o_Destino.SeleccionaBusca(False)
        End If
        If o_Destino.Err Then
            DisplayError(Me, o_Destino.ErrorStr, False)
            Exit Sub
        End If
        DGDatos.DataSource = ds
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Catch
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
        Finally
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try

        o_Destino = Nothing

    End Sub

#End Region

#Region "Funciones Publicas"

    Private Sub InicializaPaginacion()
        ' IniciaPaginacion is given the checkbox itself, and AllowPaging then follows its Checked
        ' state.
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim o_Destino As Destino_Class

        o_Destino = New Destino_Class
        ' The combo is filled before IniciaBusqueda restores the saved field and text into it. On
        ' error, neither the search nor the paging settings are restored.
        o_Destino.ComboBusqueda(ddlBusqueda, False)
        If o_Destino.Err Then
            DisplayError(Me, o_Destino.ErrorStr, False)
            Exit Sub
        End If
        IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        InicializaPaginacion()
        o_Destino = Nothing

    End Sub

#End Region

#Region "Funciones Formulario"

    Private Sub ValidaPermisos()
        Dim o_Seguridad As Seguridad_Class

        o_Seguridad = New Seguridad_Class
        ' The check runs on every request, but only postbacks call EliminaCookie before it.
        If Page.IsPostBack Then
            o_Seguridad.EliminaCookie(Page)
        End If
        'Alta de Usuarios
        If o_Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 45) = False Then
            ' Failing the first check redirects away. Passing it still hides cmdAlta unless the
            ' check with the extra argument also passes.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = o_Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 45, 2)
        End If

        o_Seguridad = Nothing
    End Sub

#End Region

#Region "Rutinas del Formulario"

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        ' Later requests rely on ViewState and rebind only through the event handlers below.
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
        ' The grid is rebound only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The index is set before rebinding, and refreshGrid falls back to page 0 if it turns out
        ' to be out of range.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is allowed only while the search box is empty or holds only whitespace.
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' After the rebind, the new choice is saved through EscribePaginacion when rows exist.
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
                ' The footer is bound after the items, so Items.Count is the number of rows on the
                ' current page, not the total when paging is on.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

#End Region

End Class
