' Lists non-working dates in a DataGrid with optional search, column sorting and paging. Page_Load
' checks permissions on every request. Only on the first request does it record the user name,
' prepare the search dropdown and paging, and bind the grid. Sort, filter, page and
' paging-checkbox events each lead into one of the two refreshGrid overloads, which query
' FechaNoLaborable_Class and rebind. The chosen sort field and direction are kept in ViewState
' between postbacks, and lblSort holds the field whose next header click sorts descending.
Option Explicit On


Public Class FechaNoLaborable
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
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

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the last column sort (ascending by IDFechaNoLaborable until one is chosen) and stores
    ''' IDFechaNoLaborable in lblSort while no column sort was chosen, so a first click on that column's header then sorts it
    ''' descending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim DocumentType As New FechaNoLaborable_Class
        Dim DS As DataSet


        ' Defaults are set first and then replaced by the ViewState values, so paging, filtering
        ' and the paging checkbox all keep the order the last header click chose.
        DocumentType.CampoOrdena = "IDFechaNoLaborable"
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = DocumentType.CampoOrdena
            DocumentType.TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                DocumentType.CampoOrdena = CStr(ViewState("CampoOrdena"))
                DocumentType.TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If

                ' In Visual Basic a trimmed blank box equals Nothing, so empty or all-space text
                ' lists every row through Selecciona. Otherwise ComboSeleccion maps the dropdown
                ' position to a field, and the trimmed text is the value SeleccionaBusca matches.
                If Trim(txtBusqueda.Text) = Nothing Then
                    DS = DocumentType.Selecciona(False)
                Else
                    DocumentType.CampoBusca = DocumentType.ComboSeleccion(ddlBusqueda.SelectedIndex)
                    DocumentType.ValorBusca = Trim(txtBusqueda.Text)
                    DS = DocumentType.SeleccionaBusca(False)
                End If

                ' On a failed query the error is shown and binding is skipped, so the grid keeps
                ' what it rendered before.
                If DocumentType.Err Then
                    Common_Class.DisplayError(Me, DocumentType.ErrorStr)
                    GoTo HandleExit
                End If

                DGDatos.DataSource = DS

                Try
                    Try
                        chkPaginacion.Enabled = True
                        DGDatos.DataBind()
                        Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

                    Catch ex As Exception
                        'Quitando la referencia recupera un estado inicial del grid
                        DGDatos.CurrentPageIndex = 0
                        ' Rebinding from page zero recovers when the stored page index no longer
                        ' exists, for example page 3 kept after a search shrinks the result to one
                        ' page.
                        DGDatos.DataBind()
                        Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    End Try
                Finally

                    ' The Finally runs whether or not a bind failed. With rows, the paging choice
                    ' is written for this user and page. With none, the grid is bound to Nothing
                    ' so stale rows are not kept.
                    If DGDatos.Items.Count > 0 Then
                        Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try


HandleExit:
        DocumentType = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click by toggling against lblSort. Trace: lblSort starts as
    ''' IDFechaNoLaborable, so clicking that header gives DESC and clears lblSort. Clicking it again
    ''' gives ASC and stores it back, and a different header always starts ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim DocumentType As New FechaNoLaborable_Class
        Dim DS As DataSet


        DocumentType.CampoOrdena = _CampoOrdena

            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = Nothing
                DocumentType.TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                DocumentType.TipoOrdena = "ASC"
            End If
            ' Saving both values lets the parameterless refreshGrid reapply this order on later
            ' refreshes.
            ViewState("CampoOrdena") = DocumentType.CampoOrdena
            ViewState("TipoOrdena") = DocumentType.TipoOrdena

                If Trim(txtBusqueda.Text) = Nothing Then
                    DS = DocumentType.Selecciona(False)
                Else
                    DocumentType.CampoBusca = DocumentType.ComboSeleccion(ddlBusqueda.SelectedIndex)
                    DocumentType.ValorBusca = Trim(txtBusqueda.Text)
                    DS = DocumentType.SeleccionaBusca(False)
                End If

                If DocumentType.Err Then
                    Common_Class.DisplayError(Me, DocumentType.ErrorStr)
                    GoTo HandleExit
                End If

                DGDatos.DataSource = DS

                Try
                    Try
                        chkPaginacion.Enabled = True
                        DGDatos.DataBind()
                        Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

                    Catch ex As Exception
                        'Quitando la referencia recupera un estado inicial del grid
                        DGDatos.CurrentPageIndex = 0
                        DGDatos.DataBind()
                        Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                    End Try
                Finally

                    If DGDatos.Items.Count > 0 Then
                        Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try


HandleExit:
        DocumentType = Nothing
    End Sub

    ''' <summary>
    ''' Reads the stored paging choice into chkPaginacion through IniciaPaginacion and sets DataGrid
    ''' paging to match, so the first bind already obeys it.
    ''' </summary>
    Private Sub InicializaPaginacion()

        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' Fills the search dropdown, then passes it and the search box to IniciaBusqueda with the user
    ''' name and page path, then sets paging. A dropdown error skips both steps.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim DocumentType As New FechaNoLaborable_Class

        DocumentType.ComboBusqueda(ddlBusqueda)

        If DocumentType.Err Then
            Common_Class.DisplayError(Me, DocumentType.ErrorStr)
            GoTo HandleExit
        End If

        Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

        InicializaPaginacion()

HandleExit:
        DocumentType = Nothing
    End Sub

    ''' <summary>
    ''' A user failing the base Valida check is redirected. Otherwise cmdAlta shows only when the
    ''' same check with the extra argument 2 passes. On postbacks EliminaCookie runs before the
    ''' checks.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seg As New Seguridad_Class

        If Page.IsPostBack Then
            seg.EliminaCookie(Page)
        End If

        If Not seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 124) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = seg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 124, 2)
        End If

        seg = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario must be filled before IniciaCamposGrid and refreshGrid, because their
    ''' Common_Class calls read the user name from it.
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
    ''' The grid is refreshed only when EscribeBusqueda returns True; otherwise the old listing
    ''' stays.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If

    End Sub

    ''' <summary>
    ''' The new index is set before refreshGrid because the rebind reads CurrentPageIndex to pick
    ''' the rows shown.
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
    ''' Applies the checkbox to AllowPaging and rebinds at once, switching between pages and one
    ''' full list.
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
    ''' The footer is bound after all data rows, so Items.Count holds the rows on the current page,
    ''' which is less than the total when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()

        End Select

    End Sub
End Class
