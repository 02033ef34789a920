''' <summary>
''' Shows a sortable, filterable and optionally paged grid of document output configuration rows for
''' the company held in Session("Cia"), after checking the user's access. Page_Load runs
''' ValidaPermisos on every request; on the first request it fills the search dropdown, restores
''' saved search and paging settings, and binds the grid. Sorting, filtering, paging and the paging
''' checkbox all end in one of the two refreshGrid overloads, which query
''' ConfiguracionDocumentoSalida_Class and rebind DGDatos. The sort column and direction are kept in
''' ViewState, and lblSort holds the last clicked sort expression, so later postbacks keep the
''' chosen order.
''' </summary>
Public Class ConfiguracionDoctoSalida
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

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

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim BD As New ConfiguracionDocumentoSalida_Class    'Acceso a la Clase que contiene la capa de Datos.
        Dim DS As DataSet           'Dataset que contendrá los valores obtenidos de la base.

        ' The default order applies only until a column header has been clicked. lblSort takes
        ' this compound list so that the first header click never matches it and always sorts
        ' ascending.
        BD.CampoOrdena = "CS.IDBodega, CS.IDCompania, CS.IDTipoSalida, Entidad, Campo"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = BD.CampoOrdena
        BD.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            BD.CampoOrdena = CStr(ViewState("CampoOrdena"))
            BD.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        BD.IDCompania = Session("Cia")
        ' A blank or all-space box trims to "", which VB treats as equal to Nothing, so the
        ' unfiltered query runs. Otherwise the search column is taken by the dropdown's
        ' SelectedIndex, not its value.
        If Trim(txtBusqueda.Text) = Nothing Then
            DS = BD.Selecciona()
        Else
            BD.CampoBusca = BD.ComboSeleccion(ddlBusqueda.SelectedIndex)
            BD.ValorBusca = Trim(txtBusqueda.Text)
            DS = BD.SeleccionaBusca()
        End If
        If BD.Err Then
            DisplayError(Me, BD.ErrorStr, False)
        Else
            DGDatos.DataSource = DS

            ' If binding throws, the page index is reset to 0 and the grid is bound again. This
            ' covers a stored page index beyond the new page count, for example page 3 when a
            ' filter now leaves one page. If the second bind also throws, Finally still runs and
            ' the exception propagates.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = Nothing
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Paging state is saved only when rows are shown; an empty result clears the grid
                ' instead.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        BD = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim BD As New ConfiguracionDocumentoSalida_Class    'Acceso a la Clase que contiene la capa de Datos.
        Dim DS As DataSet           'Dataset que contendrá los valores obtenidos de la base.

        ' These three sort keys are qualified with the CS alias; any other key is passed to the
        ' query unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                BD.CampoOrdena = "CS.IDBodega"
            Case "IDCompania"
                BD.CampoOrdena = "CS.IDCompania"
            Case "IDTipoSalida"
                BD.CampoOrdena = "CS.IDTipoSalida"
            Case Else
                BD.CampoOrdena = _CampoOrdena
        End Select
        ' Clicking the same column twice toggles the direction. Clicking IDBodega gives lblSort
        ' "IDBodega" and ASC; clicking it again clears lblSort and gives DESC; a third click gives
        ' ASC again. The comparison uses the raw sort expression, not the mapped column.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing  ' vbNullString
            BD.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            BD.TipoOrdena = "ASC"
        End If
        ' Saving the mapped column and direction lets the parameterless refreshGrid reuse this
        ' order after paging or filtering.
        ViewState("CampoOrdena") = BD.CampoOrdena
        ViewState("TipoOrdena") = BD.TipoOrdena
        BD.IDCompania = Session("Cia")
        If Trim(txtBusqueda.Text) = Nothing Then
            DS = BD.Selecciona()
        Else
            BD.CampoBusca = BD.ComboSeleccion(ddlBusqueda.SelectedIndex)
            BD.ValorBusca = Trim(txtBusqueda.Text)
            DS = BD.SeleccionaBusca()
        End If
        If BD.Err Then
            DisplayError(Me, BD.ErrorStr, False)
        Else
            DGDatos.DataSource = DS
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = Nothing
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
        BD = Nothing
    End Sub

    Private Sub InicializaPaginacion()

        ' Saved paging settings for this user and page path are applied to the checkbox first, and
        ' AllowPaging then follows the checkbox.
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim BD As New ConfiguracionDocumentoSalida_Class    'Acceso a la Clase que contiene la capa de Datos.

        ' If the dropdown cannot be filled, the error is shown and saved search and paging
        ' settings are not restored.
        BD.ComboBusqueda(ddlBusqueda)
        If BD.Err Then
            DisplayError(Me, BD.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        BD = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim sec As New Seguridad_Class                    'Permite controlar la Seguridad.

        'Si se hace un Postback limpiamos la cookie que indica en que página se inicio la navegación.
        If Page.IsPostBack Then
            sec.EliminaCookie(Page)
        End If

        Const PageID = 52
        ' If access fails, the user is redirected, and Response.Redirect ends the response, so no
        ' grid code runs. If access passes, the extra argument 2 decides whether the add button is
        ' shown.
        If Not (sec.Valida(User.Identity.Name, Session("Rol"), 1, 5, PageID)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = sec.Valida(User.Identity.Name, Session("Rol"), 1, 5, PageID, 2)
        End If
        sec = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' The user name must be in lblUsuario before the grid setup, because every
            ' saved-settings call uses it as a key. The label keeps its text across postbacks
            ' through view state.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True. It is given the dropdown's
        ' SelectedValue, while refreshGrid reads SelectedIndex.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid binds the data. Paging also keeps the last
        ' column sort.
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
        ' AllowPaging must be set before refreshGrid binds, and the bind may fall back to page 0.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' The footer is bound after every item row, so Items.Count is the number of rows on the
        ' current page. The footer needs at least two cells.
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

End Class
