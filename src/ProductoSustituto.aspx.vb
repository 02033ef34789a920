' Lists substitute-product rows for the session's company in a DataGrid, with optional search
' filtering, header sorting and a user-controlled paging switch. On first load the page checks
' permissions, prepares the search dropdown and paging state keyed by the user name and page path,
' then binds the grid. Both refreshGrid overloads query ProductoSustituto_Class the same way. The
' one taking a sort expression records the chosen order in ViewState, and the parameterless one
' replays it. lblSort holds the last ascending header expression and drives the
' ascending/descending toggle.
Option Explicit On 

Public Class ProductoSustituto
	Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

	'El Diseñador de Web Forms requiere esta llamada.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()

	End Sub

	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
		'No la modifique con el editor de código.
		InitializeComponent()
	End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid in the last column sort (the default order until one is chosen). Page
    ''' changes, filtering and the paging switch all come here, so any header sort is kept.
    ''' </summary>
    Private Sub refreshGrid()
        Dim GralDB As New ProductoSustituto_Class
        ' Default order used until ViewState holds a header sort, which replaces it below.
        GralDB.CampoOrdena = "PS.IDDestino, PS.IDCompania, PS.IDProductoBase, PS.IDProductoSustituto"
        ' This combined string never equals a single header's sort expression, so the next header
        ' click sorts ascending while no column sort was chosen.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = GralDB.CampoOrdena
        GralDB.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            GralDB.CampoOrdena = CStr(ViewState("CampoOrdena"))
            GralDB.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        GralDB.IDCompania = Session("Cia")
        Dim rsDatos As DataSet
        ' VB treats Nothing as an empty string in this comparison, so blank or whitespace-only
        ' search text selects the unfiltered query.
        If Trim(txtBusqueda.Text) = Nothing Then
            rsDatos = GralDB.Selecciona()
        Else
            ' ComboSeleccion maps the dropdown's selected index to a search field, so the dropdown
            ' order must match what ComboBusqueda loaded into it.
            GralDB.CampoBusca = GralDB.ComboSeleccion(ddlBusqueda.SelectedIndex)
            GralDB.ValorBusca = Trim(txtBusqueda.Text)
            rsDatos = GralDB.SeleccionaBusca()
        End If
        ' On a data error only the message is shown and the grid is not rebound.
        If GralDB.Err Then
            Common_Class.DisplayError(Me, GralDB.ErrorStr, False)
        Else
            DGDatos.DataSource = rsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                ' If binding throws, for example when a narrower result leaves CurrentPageIndex
                ' past the last page, the grid goes back to page 0 and binds again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' With no rows the grid is rebound to Nothing instead of an empty DataSet, and the
                ' paging choice is saved only when rows were shown.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        GralDB = Nothing
    End Sub

    ''' <summary>
    ''' Clicking the same header twice in a row sorts descending and clears lblSort, so a third
    ''' click sorts ascending again. For example, IDDestino gives ASC, then DESC, then ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim GralDB As New ProductoSustituto_Class
        Dim rsDatos As DataSet
        ' IDDestino and IDCompania are qualified with the PS alias used in the default order, and
        ' any other expression passes through unchanged.
        Select Case _CampoOrdena
            Case "IDDestino"
                GralDB.CampoOrdena = "PS.IDDestino"
            Case "IDCompania"
                GralDB.CampoOrdena = "PS.IDCompania"
            Case Else
                GralDB.CampoOrdena = _CampoOrdena
        End Select
        ' Compares the raw header expression, not the qualified field now held in CampoOrdena.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            GralDB.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            GralDB.TipoOrdena = "ASC"
        End If
        ' Stored so that the parameterless refreshGrid replays this order on later page changes,
        ' filters and paging toggles.
        ViewState("CampoOrdena") = GralDB.CampoOrdena
        ViewState("TipoOrdena") = GralDB.TipoOrdena
        GralDB.IDCompania = Session("Cia")
        If Trim(txtBusqueda.Text) = Nothing Then
            rsDatos = GralDB.Selecciona()
        Else
            GralDB.CampoBusca = GralDB.ComboSeleccion(ddlBusqueda.SelectedIndex)
            GralDB.ValorBusca = Trim(txtBusqueda.Text)
            rsDatos = GralDB.SeleccionaBusca()
        End If
        If GralDB.Err Then
            Common_Class.DisplayError(Me, GralDB.ErrorStr, False)
        Else
            DGDatos.DataSource = rsDatos
            ' Uses the same bind, retry-at-page-0 and empty-grid handling as refreshGrid().
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        GralDB = Nothing
    End Sub

    ''' <summary>
    ''' Once IniciaPaginacion has set up the checkbox for this user and page path, AllowPaging
    ''' follows the checkbox state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The saved search and paging state are applied only when the dropdown loads without error.
    ''' Both calls key on lblUsuario.Text, so it must be set first.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim GralDB As New ProductoSustituto_Class
        GralDB.ComboBusqueda(ddlBusqueda)
        If GralDB.Err Then
            Common_Class.DisplayError(Me, GralDB.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        GralDB = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, and on postbacks a cookie is removed first. If the first check fails,
    ''' the user is redirected. A second check with an extra argument decides whether cmdAlta is
    ''' shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Permisos As New Seguridad_Class
        If Me.Page.IsPostBack Then
            Permisos.EliminaCookie(Me.Page)
        End If
        If Not Permisos.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 82) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAlta.Visible = Permisos.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 82, 2)
        End If
        Permisos = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            ' Set before IniciaCamposGrid because the search and paging setup read the user name
            ' from this label.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid refreshes only when EscribeBusqueda reports success for the chosen field and
        ' text.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshGrid binds, and the stored sort stays in effect.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Turns paging off while search text is present and back on when it is blank. Unlike the other
    ''' handlers, it does not rebind.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Paging is set before the rebind so the grid shows the new setting at once.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' When the footer binds, Items holds only the rows on the current page, so with
                ' paging on this count is the page's rows, not the total.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
