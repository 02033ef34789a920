' Lists user-role pairs in a DataGrid with sorting, a search filter and optional paging. Page_Load
' checks permissions on every request and, on the first request only, fills the search combo,
' restores the saved search and paging settings, then binds the grid. Both refreshGrid overloads
' build a UsuarioRol_Class query object, run a plain or filtered selection depending on the search
' box, and bind the result. The one-argument overload also toggles the sort direction and keeps
' field and direction in ViewState, so later paging, filter and checkbox postbacks reuse that
' order. Query errors are shown through Common_Class.DisplayError and the grid is not rebound.
Imports System.Web.UI.WebControls

Partial Public Class UsuarioRol
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    '      No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " Métodos para Trabajar con la Grid "

    ''' <summary>
    ''' Uses the sort saved in ViewState, or "UR.IDUsuario, UR.IDRol" ascending when none is saved;
    ''' lblSort is set to that default only in the second case.
    ''' </summary>
    Private Sub refreshGrid()
        Dim lcObj As New UsuarioRol_Class
        Dim lcDS As DataSet

        lcObj.CampoOrdena = "UR.IDUsuario, UR.IDRol"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = lcObj.CampoOrdena
        lcObj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            lcObj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            lcObj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of a blank or whitespace-only box gives "", which VB treats as equal to Nothing, so
        ' such input runs the unfiltered selection.
        If Trim(txtBusqueda.Text) = Nothing then
            lcDS=lcObj.Selecciona()
        Else
            ' The search column is picked by dropdown index, so the dropdown's item order must
            ' match what ComboSeleccion expects.
            lcObj.CampoBusca = lcObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            lcObj.ValorBusca = Trim(txtBusqueda.Text)
            lcDS=lcObj.SeleccionaBusca()
        End If
	    If lcObj.Err Then
            Common_Class.DisplayError(Me, lcObj.ErrorStr, False)
        Else
            DGDatos.DataSource = lcDS
            ' If binding throws, for example because CurrentPageIndex is past the last page of a
            ' smaller result, the bind is retried from the first page.
            Try
                chkPaginacion.Enabled=True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion,Common_Class.TipoPaginacionMinima.PaginacionMinima1,dgdatos)
            Catch
                DGDatos.CurrentPageIndex=0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion,Common_Class.TipoPaginacionMinima.PaginacionMinima1,dgdatos)
            Finally
                ' The paging preference is written only when rows came back; an empty result
                ' rebinds to Nothing so the grid shows no stale rows.
                If Me.DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        lcObj = Nothing
    End Sub

    ''' <summary>
    ''' Known column names are mapped to their "UR."-prefixed form and any other expression passes
    ''' through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim lcObj As New UsuarioRol_Class
        Dim lcDS As DataSet

        Select Case _CampoOrdena
            Case "IDUsuario"
                lcObj.CampoOrdena = "UR.IDUsuario"
            Case "IDRol"
                lcObj.CampoOrdena = "UR.IDRol"
            Case Else
                lcObj.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort keeps the last expression sorted ascending. Clicking "IDRol" three times gives
        ' ASC with lblSort "IDRol", then DESC with lblSort cleared, then ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            lcObj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            lcObj.TipoOrdena = "ASC"
        End If
        ' Saved so that the parameterless refreshGrid, used by paging and filtering, keeps this
        ' order.
        ViewState("CampoOrdena") = lcObj.CampoOrdena
        ViewState("TipoOrdena") = lcObj.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            lcDS=lcObj.Selecciona()
        Else
            lcObj.CampoBusca = lcObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            lcObj.ValorBusca = Trim(txtBusqueda.Text)
            lcDS=lcObj.SeleccionaBusca()
        End If
	    If lcObj.Err Then
            Common_Class.DisplayError(Me, lcObj.ErrorStr, False)
        Else
            DGDatos.DataSource=lcDS
            Try
                chkPaginacion.Enabled=True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion,Common_Class.TipoPaginacionMinima.PaginacionMinima1,dgdatos)
            Catch
                DGDatos.CurrentPageIndex=0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion,Common_Class.TipoPaginacionMinima.PaginacionMinima1,dgdatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If
        lcObj = Nothing
    End Sub

    ''' <summary>
    ''' Paging on the grid follows the checkbox state that IniciaPaginacion restores.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text,Page.Request.Url.AbsolutePath.ToString(),chkPaginacion,Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The stored search and paging settings are restored only when the combo loads without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim lcObj As New UsuarioRol_Class

        lcObj.ComboBusqueda(ddlBusqueda)
        If lcObj.Err Then
            Common_Class.DisplayError(Me, lcObj.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text,Page.Request.Url.AbsolutePath.ToString(),ddlBusqueda,txtBusqueda)
            InicializaPaginacion()
        End If

        lcObj = Nothing

    End Sub

    ''' <summary>
    ''' The cookie is removed on postbacks before validation. A failed check with arguments 1, 6, 8
    ''' redirects away, and a second check with an extra 2 decides whether cmdAlta is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeg As New Seguridad_Class
        If Page.IsPostBack then oSeg.EliminaCookie(Page)

	    ' An empty Session("Rol") converts to 0 through CInt.
	    If Not oSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 8) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = oSeg.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, 8,2)
        End If
	    oSeg = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Permissions are checked on every request, while the grid setup and first bind happen only on
    ''' the initial load.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Me.IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

#Region " Eventos DataGrid "

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text,Page.Request.Url.AbsolutePath.ToString(),ddlBusqueda.SelectedValue,txtBusqueda.Text) Then refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding, and the sort saved in ViewState still
        ' applies.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

#End Region

    ''' <summary>
    ''' A blank search enables paging and any search text disables it.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' refreshGrid runs after AllowPaging changes so the bind uses the new setting.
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
                'Propiedad para poner un total de registros en el pie de página
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound on the current page, so with paging on this
                ' shows that page's row count, not the full result size.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
