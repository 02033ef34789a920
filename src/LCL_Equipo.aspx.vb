Imports System.Web.UI.WebControls

Public Class Equipo
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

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

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Realiza el despliegue de el grid considerando el criterio de busqueda
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub refreshGrid()
        Dim dsTemp As DataSet
        Dim Registros As Equipo_Class
        Registros = New Equipo_Class
        ' The parameterless overload keeps the last column sort (E.IDEquipo ascending until one is
        ' chosen) and overwrites lblSort while no column sort was chosen. Paging, filtering and toggling the checkbox keep the sort.
        Registros.CampoOrdena = "E.IDEquipo"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Registros.CampoOrdena
        Registros.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Registros.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Registros.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Comparing to Nothing treats it as an empty string, so a blank or all-space search lists
        ' every record.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsTemp = Registros.Selecciona(False) '   Invoca la funci贸n del componente de comercio
        Else
            ' The field is picked by position, so the dropdown items must stay in the order
            ' ComboSeleccion expects.
            Registros.CampoBusca = Registros.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Registros.ValorBusca = Trim(txtBusqueda.Text)
            dsTemp = Registros.SeleccionaBusca()
        End If
        If Registros.Err Then
            Common_Class.DisplayError(Me, Registros.ErrorStr, False)
        Else
            DGDatos.DataSource = dsTemp
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    ' DataBind throws when CurrentPageIndex points past the last page, for example
                    ' page 4 after a search leaves 12 rows at 10 per page. The retry starts again
                    ' from page 0.
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' This runs even if the retry bind also fails. Paging preference is saved only
                ' when rows are shown; an empty result is rebound to Nothing so the grid renders
                ' empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Registros = Nothing
    End Sub

    ''' <summary>
    ''' Funci贸n que ordena el grid por columna de expresi贸n transferida
    ''' </summary>
    ''' <param name="_CampoOrdena">Columna que se usara para ordenar el grid</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim dsTemp As DataSet
        Dim Registros As Equipo_Class
        Registros = New Equipo_Class
        Select Case _CampoOrdena
            Case "Nombre"
                Registros.CampoOrdena = "E.Nombre"
            Case "IDTipoEquipo"
                Registros.CampoOrdena = "E.IDTipoEquipo"
            Case "IDEstadoEquipo"
                Registros.CampoOrdena = "E.IDEstadoEquipo"
            ' Only these three expressions get the "E." prefix; any other expression is passed to
            ' CampoOrdena unchanged.
            Case Else
                Registros.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw sort expression, not the mapped field. Clicking "Nombre" sorts ASC
        ' and stores it, a second click sorts DESC and clears it, and a third click sorts ASC
        ' again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Registros.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Registros.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = Registros.CampoOrdena
        ViewState("TipoOrdena") = Registros.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            dsTemp = Registros.Selecciona(False) '   Invoca la funci贸n del componente de comercio
        Else
            Registros.CampoBusca = Registros.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Registros.ValorBusca = Trim(txtBusqueda.Text)
            dsTemp = Registros.SeleccionaBusca()
        End If

        If Registros.Err Then
            Common_Class.DisplayError(Me, Registros.ErrorStr, False)
        Else
            DGDatos.DataSource = dsTemp
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Registros = Nothing
    End Sub

    ''' <summary>
    ''' Inicializa la paginación del grid considerando la configuración guardada del usuario.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then DGDatos.AllowPaging = False Else DGDatos.AllowPaging = True
    End Sub


    ''' <summary>
    ''' Inicializa controles y campos generales (Excepto cabeceras de grid).
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub IniciaCamposGrid()
        Dim Registros As Equipo_Class

        Registros = New Equipo_Class

        ' The dropdown must be filled before IniciaBusqueda restores the saved search into it.
        Registros.ComboBusqueda(ddlBusqueda, False)

        If Registros.Err Then
            Common_Class.DisplayError(Me, Registros.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            ' AllowPaging has to be set from the saved preference before the first refreshGrid
            ' binds.
            InicializaPaginacion()
        End If
        Registros = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim seg As Seguridad_Class
        seg = New Seguridad_Class
        ' This runs on every request, postbacks included, before any event handler.
        If Me.Page.IsPostBack Then
            seg.EliminaCookie(Me.Page)
        End If
        ' If Session("Rol") is missing, it converts to 0. Redirect ends the response, so Page_Load
        ' does not go on for a denied user.
        If Not seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 111) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The same check with an extra argument decides only whether the add button is shown.
            cmdAlta.Visible = seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 5, 111, 2)
        End If
        seg = Nothing
    End Sub

    ''' <summary>
    ''' Inicializa los datos generales de la pagina.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            ' This is set once and kept through view state. Search and paging preferences are
            ' stored under this name, so it must be set before IniciaCamposGrid.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Ordena el grid considerando la seleccion del usuario.
    ''' </summary>
    ''' <param name="source">Origen de datos</param>
    ''' <param name="e">DatagridSortCommandEventArgs"</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub DGDatos_SortCommand1(ByVal source As System.Object, ByVal e As DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Ejecuta la funcion de busqueda considerando el criterio de busqueda.
    ''' </summary>
    ''' <param name="sender">Objeto que ejecuta la transaccion</param>
    ''' <param name="e">Argumento del evento"</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when the search criteria were stored successfully.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then refreshGrid()
    End Sub

    ''' <summary>
    ''' Ejecuta la transaccion que posiciona la pagina en el grid.
    ''' </summary>
    ''' <param name="source">Origen de la peticion de cambio de pagina</param>
    ''' <param name="e">Argumento del evento Pagina</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the old page is shown again.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Funcion para habilitar y deshabilitar la paginacion del grid, considerando el criterio de busqueda en por un campo
    ''' </summary>
    ''' <param name="sender">Objeto que manda llamar</param>
    ''' <param name="e">Argumentos del evento</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Funcion que realiza la habilitacion de la funcionalidad de paginacion del grid, cuando se cambia el estado del check.
    ''' </summary>
    ''' <param name="sender">Objeto que representa el check box</param>
    ''' <param name="e">Argumentos del evento</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging changes before the rebind so the new mode takes effect at once.
        If chkPaginacion.Checked = False Then DGDatos.AllowPaging = False Else DGDatos.AllowPaging = True
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Funci贸n que escribe la cantidad de registros que fueron retornados.
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after all items, so this count is complete. With paging on,
                ' it counts only the rows on the current page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
