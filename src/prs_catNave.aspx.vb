Public Class Nave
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

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        '
        '   Protocolo para desplegar un grid simple, con ordenamiento y pagina
        '
        '   Crea un objeto de la clase de acceso a datos e invoca al control de excepciones.
        Dim oNave As New Nave_Class       '1.1

        ' lblSort takes this two-column default, which matches no column's SortExpression, so the
        ' first click on any column sorts ascending.
        oNave.CampoOrdena = "N.IDBodega, IDNave"          '1.2
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oNave.CampoOrdena
        oNave.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oNave.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oNave.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Obtiene los datos
        Dim ds As DataSet
        ' Comparing a String to Nothing in VB treats Nothing as "". Blank or whitespace-only text
        ' means no search.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = oNave.Selecciona(False) '1.3.1
        Else
            oNave.CampoBusca = oNave.ComboSeleccion(ddlBusqueda.SelectedIndex, False)   '1.3.1
            oNave.ValorBusca = Trim(txtBusqueda.Text)
            ds = oNave.SeleccionaBusca(False) '1.3.3
        End If

        ' Valida errores
        If oNave.Err Then
            DisplayError(Me, oNave.ErrorStr, False)

        Else
            ' Publica el grid
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch excpt As Exception
                ' DataBind throws when CurrentPageIndex is past the last page, for example after a
                ' search returns fewer rows. Go back to the first page and bind again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Finally also runs if the retry in Catch fails. Paging settings are saved only
                ' when the grid shows at least one row.
                If DGDatos.Items.Count > 0 Then
                    '                   1.4
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    ' With no rows, the grid is rebound with no source.
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        'Libera la memoria
        oNave = Nothing

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        '
        '   Protocolo para desplegar un grid simple, con ordenamiento y pagina
        '
        '   Crea un objeto de la clase de acceso a datos e invoca al control de excepciones.
        Dim oNave As New Nave_Class       '1.1

        ' These two names get the N. alias prefix. Any other SortExpression goes to the query
        ' unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                oNave.CampoOrdena = "N.IDBodega"
            Case "Nombre"
                oNave.CampoOrdena = "N.Nombre"
            Case Else
                oNave.CampoOrdena = _CampoOrdena
        End Select

        ' A second click on the same column sorts descending and clears lblSort, so a third click
        ' sorts ascending again. lblSort holds the raw SortExpression, not the prefixed column.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oNave.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oNave.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = oNave.CampoOrdena
        ViewState("TipoOrdena") = oNave.TipoOrdena

        ' Obtiene los datos
        Dim ds As DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = oNave.Selecciona(False) '1.3.2
        Else
            oNave.CampoBusca = oNave.ComboSeleccion(ddlBusqueda.SelectedIndex, False)      '1.3.1
            oNave.ValorBusca = Trim(txtBusqueda.Text)
            ds = oNave.SeleccionaBusca(False) '1.3.3
        End If

        ' Valida errores
        If oNave.Err Then
            DisplayError(Me, oNave.ErrorStr, False)

        Else
            ' Publica el grid
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch excpt As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    '                   1.4
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        'Libera la memoria
        oNave = Nothing

    End Sub

    Private Sub InicializaPaginacion()
        '
        '   1) El CurrentPageIndex del grid
        '   2) El check de paginación
        '
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        '
        '   Cambia las caracteristicas de los campos del Grid
        '
        Dim oNave As New Nave_Class    '1.1

        oNave.ComboBusqueda(ddlBusqueda, False)
        '   Valida errores
        If oNave.Err Then
            DisplayError(Me, oNave.ErrorStr, False)
        Else
            ' The combo must be filled first so the saved search field can be selected in it.
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            ' Paging is restored before the first refreshGrid so the first bind uses the saved
            ' page and mode.
            InicializaPaginacion()
        End If

        'Libera la memoria
        oNave = Nothing

    End Sub

    Private Sub ValidaPermisos()
        '
        '   Verifica permisos del usuario para poder accesar la página
        '
        Dim oSecurity As New Seguridad_Class   '1.1

        ' Si los permisos se cambiaron en la página de Permisos, entonces recarga la valida
        If Me.Page.IsPostBack Then
            oSecurity.EliminaCookie(Me.Page)
        End If

        ' This runs on every request, postbacks included, so grid events are also checked.
        ' Response.Redirect ends the request here.
        If Not oSecurity.Valida(User.Identity.Name, Session("Rol"), Sistema, _
                                MenuSistema.Administracion_Seccion, MenuSeccion.Administracion_Naves) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Only users with Alta permission see the add button. It is re-checked on every
            ' request.
            cmdAlta.Visible = oSecurity.Valida(User.Identity.Name, Session("Rol"), Sistema, _
                                MenuSistema.Administracion_Seccion, MenuSeccion.Administracion_Naves, Permiso.Alta)
        End If
        oSecurity = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '       Valida el acceso
        '
        ValidaPermisos()
        '
        '       Despliega Pagina
        '
        If Not Page.IsPostBack Then         ' Valida ViewState
            ' Every saved search and paging setting is keyed on this label. It must be set before
            ' IniciaCamposGrid and is kept in ViewState on postbacks.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()    '   1.5
            refreshGrid()         '   1.1
        End If

    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when the search was saved.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding or the grid stays on the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' refreshGrid() without arguments keeps the last column sort, so the new page follows
        ' it (IDBodega, IDNave until one is chosen).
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
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        ' Rebinding here also keeps the last column sort.
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' Cuando se trata del grid footer (último renglón en el grid), entonces el renglón
        ' de footer se usa para mostrar el total de registros
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound on the current page, so with paging on this is
                ' the page's row count.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

End Class
