' Shows destination and container-type records in a DataGrid, with text search, column sorting
' that flips between ascending and descending, and optional paging. Page_Load checks permissions
' on every request; on the first load it also fills the search controls, sets up paging and binds
' the grid. Events then call one of the two refreshGrid overloads. Sort state carries across
' postbacks in lblSort, which holds the last field sorted ascending and is empty after a
' descending sort, and in ViewState("CampoOrdena"), which holds the active field. lblUsuario holds
' the user name that is passed, with the page path, to the search and paging helpers.
Imports System.Web.UI.WebControls

Public Class DestinoTipoContenedor
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Rutinas_Propias"
    ''' <summary>
    ''' Rebinds with the default two-column ascending order, applying the search text when there is
    ''' any.
    ''' </summary>
    Private Sub refreshGrid()
        Dim obj As New DestinoTipoContenedor_Class
        Dim objRes As DataSet
        obj.CampoOrdena = "DT.IDDestino, DT.IDTipoContenedor"
        lblSort.Text = obj.CampoOrdena
        ' Clearing the stored field makes a later page change fall back to this default order
        ' rather than to an earlier column sort.
        ViewState("CampoOrdena") = Nothing
        obj.TipoOrdena = "ASC"
        If Trim(txtBusqueda.Text) = vbNullString Then
            objRes = obj.Selecciona()
        Else
            ' The search field comes from the dropdown's selected index through ComboSeleccion.
            obj.CampoBusca = obj.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            obj.ValorBusca = Trim(txtBusqueda.Text)
            objRes = obj.SeleccionaBusca
        End If
        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = objRes
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                ' Runs when the first bind fails, for example when CurrentPageIndex is past the
                ' last page of a smaller result. It retries from page 0.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' With at least one row, the current paging choice is passed on. With none, the
                ' grid is bound to Nothing so that it renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by the clicked column. Repeated clicks on the same column alternate the direction by
    ''' comparing it with lblSort.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim obj As New DestinoTipoContenedor_Class
        Dim objRes As DataSet

        ' The two known columns are prefixed with the DT alias. Any other sort expression is used
        ' unchanged.
        Select Case _CampoOrdena
            Case "IDDestino"
                obj.CampoOrdena = " DT.IDDestino"
            Case "IDTipoContenedor"
                obj.CampoOrdena = " DT.IDTipoContenedor"
            Case Else
                obj.CampoOrdena = _CampoOrdena
        End Select

        ' Trace: after refreshGrid(), lblSort holds the default order text, so a click on
        ' "IDDestino" sorts ASC and stores "IDDestino". A second click matches, so it sorts DESC
        ' and clears lblSort. A third click sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing 'El siguiente click no ordenara por el mismo campo; dara la vuelta(DESC)
            obj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            obj.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _CampoOrdena

        If Trim(txtBusqueda.Text) = vbNullString Then
            objRes = obj.Selecciona()
        Else
            obj.CampoBusca = obj.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            obj.ValorBusca = Trim(txtBusqueda.Text)
            objRes = obj.SeleccionaBusca
        End If
        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        Else
            DGDatos.DataSource = objRes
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
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        obj = Nothing
    End Sub

    ''' <summary>
    ''' AllowPaging follows the checkbox state as it stands after IniciaPaginacion.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' If filling the search dropdown reports an error, search and paging setup are skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim obj As New DestinoTipoContenedor_Class
        obj.ComboBusqueda(ddlBusqueda)
        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        obj = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim objSeg As New Seguridad_Class
        If Page.IsPostBack Then
            ' On postbacks EliminaCookie is called before the permission check.
            objSeg.EliminaCookie(Page)
        End If
        ' A failed check redirects away, so nothing after this line runs for that user.
        If objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 84) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' A second check with one extra argument decides whether the add button is shown.
            cmdAlta.Visible = objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 84, 2)
        End If
        objSeg = Nothing
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            ' Must be set before IniciaCamposGrid and refreshGrid, which pass lblUsuario.Text to
            ' the helpers.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Rebinding on another page must keep the same sort direction. refreshGrid(campo) flips the
    ''' direction whenever lblSort equals campo, so lblSort is first set to the opposite of what it
    ''' implies.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Dim campo As String = CType(ViewState("CampoOrdena"), String)
        If campo Is Nothing Then
            refreshGrid()
        Else
            'Se prepara lblSort para que refreshGrid conserve la misma direccion de orden
            If lblSort.Text = campo Then
                ' lblSort equal to campo means the last sort was ASC. Clearing it makes
                ' refreshGrid choose ASC again.
                lblSort.Text = Nothing
            Else
                ' An empty lblSort means the last sort was DESC. Setting it to campo makes
                ' refreshGrid choose DESC again.
                lblSort.Text = campo
            End If
            refreshGrid(campo)
        End If
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Paging is turned off while there is search text and turned on when the box is blank.
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Calls the parameterless overload, so any column sort returns to the default order.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the rows, so Items.Count gives the number of rows on
                ' the current page, not the whole result set when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
