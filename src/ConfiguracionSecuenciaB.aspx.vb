Public Class ConfiguracionSecuenciaB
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

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim oDatos As New ConfiguracionSecuenciaB_Class
        Dim dsDatos As DataSet

        ' This default key never equals a single column's sort expression, so the first click
        ' on any column sorts ascending.
        oDatos.CampoOrdena = "CS.IDBodega, CS.IDTipoSecuenciaB"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oDatos.CampoOrdena
        oDatos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oDatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oDatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of an empty or blank box gives "", which equals Nothing in a VB string
        ' comparison, so whitespace-only input loads the unfiltered list.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = oDatos.Selecciona
        Else
            ' The search field is picked by the combo's position, so the combo order must
            ' match what ComboSeleccion expects.
            oDatos.CampoBusca = oDatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oDatos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = oDatos.SeleccionaBusca
        End If

        If oDatos.Err Then
            DisplayError(Me, oDatos.ErrorStr, False)
        Else
            'asignalo al grid
            DGDatos.DataSource = dsDatos
            Try
                ' DataBind throws when CurrentPageIndex is past the last page, for example
                ' after a search leaves fewer rows; the catch then rebinds from page 0.
                chkPaginacion.Enabled = True
                ' Try binding the data to the server and catch any page index out of range exceptions
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch exh As Exception
                'Se movió a la primera página
                DGDatos.CurrentPageIndex = 0
                'vuelve a hacer el Bind
                DGDatos.DataBind()
                'Inicializa el DropDownList para la paginación
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows were bound. An empty result is
                ' rebound with no source so the grid shows no stale rows.
                If DGDatos.Items.Count > 0 Then
                    Call EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()

                End If

            End Try

        End If


        oDatos = Nothing
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDatos As New ConfiguracionSecuenciaB_Class
        Dim dsDatos As DataSet

        'Estos campos deben llevar los nombres exactos de las tablas referidas en la vista SQL
        '(no necesariamente deben ser los mismos nombres de los controles de la forma aspx)
        'Revisa la propiedad SortExpression de las columnas en el DataGrid
        Select Case _CampoOrdena
            Case "IDBodega"
                oDatos.CampoOrdena = "CS.IDBodega"
            Case "IDTipoSecuenciaB"
                oDatos.CampoOrdena = "CS.IDTipoSecuenciaB"
            Case Else
                ' Any other sort expression goes to the query unchanged as the sort field.
                oDatos.CampoOrdena = _CampoOrdena
        End Select

        'Probablemente no necesites modificar la siguiente línea!
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oDatos.TipoOrdena = "DESC"

        Else
            lblSort.Text = _CampoOrdena
            oDatos.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = oDatos.CampoOrdena
        ViewState("TipoOrdena") = oDatos.TipoOrdena

        'Obtener
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = oDatos.Selecciona
        Else
            oDatos.CampoBusca = oDatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            oDatos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = oDatos.SeleccionaBusca
        End If

        If oDatos.Err Then
            DisplayError(Me, oDatos.ErrorStr, False)  'modificación hecha el 2008.04.29
        Else
            'asignalo al grid
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                ' Try binding the data to the server and catch any page index out of range exceptions
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch exh As Exception
                'Se movió a la primera página
                DGDatos.CurrentPageIndex = 0
                'vuelve a hacer el Bind
                DGDatos.DataBind()
                'Inicializa el DropDownList para la paginación
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Call EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If

        oDatos = Nothing

    End Sub

    Private Sub InicializaPaginacion()
        Call IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        ' AllowPaging follows the checkbox state restored by IniciaPaginacion.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ' 2008.04.09 personalización de datasets
    Private Sub IniciaCamposGrid()
        Dim oDatos As New ConfiguracionSecuenciaB_Class
        ' The search combo is filled before the saved search settings are applied to it.
        Call oDatos.ComboBusqueda(ddlBusqueda)
        If oDatos.Err Then
            DisplayError(Me, oDatos.ErrorStr, False)  'modificado 2008.04.29
        Else
            Call IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            ' Codigo para DataGrid
            InicializaPaginacion()
        End If
        oDatos = Nothing
    End Sub

    Private Sub ValidaPermisos()
        'DR1040801A
        'Consulta/Edicion
        Dim seguridad As New Seguridad_Class
        ' On a postback the cookie is removed before the rights check runs again.
        If Me.Page.IsPostBack Then
            seguridad.EliminaCookie(Me.Page)
        End If
        ' The five-argument call decides whether the page may be viewed at all. The call with
        ' the extra 2 only decides whether the add button shows.
        If seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 226) Then
            cmdAlta.Visible = seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 226, 2)
        Else
            ' Response.Redirect(url) ends the response, so Page_Load does not go on to load
            ' data for a denied user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Rights are checked on every request, postbacks included, before any data is loaded.
        Call ValidaPermisos()
        If Not Page.IsPostBack Then     'Cargar la página por primera vez
            ' The label keeps the user name across postbacks, and the saved search and paging
            ' settings are keyed on it with the page path.
            lblUsuario.Text = User.Identity.Name
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            Call refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' The plain overload keeps the last column sort, so changing pages does not drop a
        ' column sort.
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
        ' AllowPaging is set before the refresh so the new bind uses it.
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
                e.Item.Cells(0).Text = "Registros:"
                ' At footer time Items holds only the rows bound on this page, so with paging
                ' on this is the page's count, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
