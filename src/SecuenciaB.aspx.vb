''' <summary>
''' Shows one sequence table in a data grid, picking it from the Entidad query-string value, which
''' is kept in lblNombreTabla and read back on postbacks to build a matching SecuenciaB_Class
''' through Clase. Page_Load checks permissions on every request and, on the first request only,
''' sets up the search dropdown, title and paging before the first bind. Filter clicks, column
''' sorts, page changes and paging toggles lead to one of the two refreshGrid overloads, which read
''' from the entity class and rebind DGDatos. Sort column and direction persist across postbacks in
''' ViewState and lblSort.
''' </summary>
Public Class SecuenciaB
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Rutinas Generales"

    ''' <summary>
    ''' The result is declared without a type, so it is an Object and every member used on it is
    ''' bound only at run time; any table name other than the two listed leaves it Nothing.
    ''' </summary>
    Private Function Clase()
        Clase = Nothing
        Select Case lblNombreTabla.Text
            Case Is = "SecuenciaEtiquetaMaestra"
                Clase = New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra)

            Case Is = "SecuenciaBitacora"
                Clase = New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaBitacora)

        End Select
    End Function

    ''' <summary>
    ''' Keeps the last column sort on every call (S.IDBodega ascending until one is chosen), so
    ''' paging, filtering or toggling paging keeps any column sort chosen in the grid.
    ''' </summary>
    Private Sub refreshGrid()

        Dim x
        x = Clase()

        ' Default order is S.IDBodega ascending; lblSort receives that name only while no sort has
        ' been chosen yet.
        x.CampoOrdena = "S.IDBodega"

        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = x.CampoOrdena 'guarda última columna ordenada.
        x.TipoOrdena = "ASC"
        ' After a header sort, ViewState holds the resolved column and direction, and they replace
        ' the default here.
        If ViewState("CampoOrdena") IsNot Nothing Then
            x.CampoOrdena = CStr(ViewState("CampoOrdena"))
            x.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Dim dts As DataSet

        ' Trim of blank or all-space text gives an empty string, which equals Nothing in a VB
        ' string comparison, so such text takes the unfiltered path.
        If Trim(txtBusqueda.Text) = Nothing Then 'si no esta buscando

            dts = x.Selecciona
        Else
            ' The search field is taken by the dropdown's position, not its value, so this depends
            ' on ddlBusqueda's items staying in the order ComboSeleccion expects.
            x.CampoBusca = x.ComboSeleccion(ddlBusqueda.SelectedIndex)
            x.ValorBusca = Trim(txtBusqueda.Text)
            dts = x.SeleccionaBusca
        End If

        ' On a data error the grid keeps its previous binding and EscribePaginacion is not
        ' reached.
        If x.Err Then
            DisplayError(Me, x.ErrorStr)
            Exit Sub
        End If


        DGDatos.DataSource = dts
        Try
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                'Si no pudiera hacer el Bind, porque el número de página es mayor al cambio
                'de tamaño de la página (explicación abajo, en evento DGDatos_PageIndexChanged)
                'entonces pone en cero la página.
            Catch es As Exception
                ' Example: the grid is on page index 5 and a new filter or page size leaves only
                ' two pages, so the first DataBind throws; resetting to index 0 lets the retry
                ' show the first page.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                ''''''''''''''''''''''  fin de lo nuevo
            End Try

        Finally
            ' Runs after either bind attempt; EscribePaginacion is called only when rows are
            ' shown, and an empty result is rebound with no source.
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
            Else 'si no hay registros hay que mostrarlo así.
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If

        End Try

        x = Nothing
    End Sub

    ''' <summary>
    ''' Called from a column sort: IDBodega and IDPeriodoSecuencia become their S.-qualified names,
    ''' other expressions pass through unchanged. Example: the first click on a column stores it in
    ''' lblSort and sorts ASC; a second click on it matches, clears lblSort and sorts DESC; a third
    ''' click sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim x
        x = Clase()


        Select Case _CampoOrdena
            Case "IDBodega"
                x.CampoOrdena = "S.IDBodega"

            Case "IDPeriodoSecuencia"
                x.CampoOrdena = "S.IDPeriodoSecuencia"

            Case Else
                x.CampoOrdena = _CampoOrdena

        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            x.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            x.TipoOrdena = "ASC"
        End If
        ' Saving these lets the parameterless refreshGrid keep this order on later paging,
        ' filtering and paging-toggle postbacks.
        ViewState("CampoOrdena") = x.CampoOrdena
        ViewState("TipoOrdena") = x.TipoOrdena

        ' From here on, the search, error handling and rebind steps match the parameterless
        ' refreshGrid.
        Dim dts As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then 'si no esta buscando

            dts = x.Selecciona
        Else
            x.CampoBusca = x.ComboSeleccion(ddlBusqueda.SelectedIndex)
            x.ValorBusca = Trim(txtBusqueda.Text)
            dts = x.SeleccionaBusca
        End If

        If x.Err Then
            DisplayError(Me, x.ErrorStr)
            Exit Sub
        End If

        DGDatos.DataSource = dts
        Try
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                'Si no pudiera hacer el Bind, porque el número de página es mayor al cambio
                'de tamaño de la página (explicación abajo, en evento DGDatos_PageIndexChanged)
                'entonces pone en cero la página.
            Catch es As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                ''''''''''''''''''''''  fin de lo nuevo
            End Try


        Finally
            If DGDatos.Items.Count > 0 Then
                EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
            Else 'si no hay registros hay que mostrarlo así.
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If

        End Try

        x = Nothing
    End Sub

    ''' <summary>
    ''' Only the two known table names set the headings; any other name leaves the labels unchanged.
    ''' </summary>
    Private Sub ObtieneTitulo()
        Select Case lblNombreTabla.Text
            Case Is = "SecuenciaEtiquetaMaestra"

                lblTitulo.Text = "Secuencias de etiqueta maestra"
                lblSubtitulo.Text = "Secuencia Etiqueta Maestra"
            Case Is = "SecuenciaBitacora"
                lblTitulo.Text = "Secuencias de bitácoras"
                lblSubtitulo.Text = "Secuencia Bitácora"
        End Select
    End Sub

    ''' <summary>
    ''' IniciaPaginacion receives chkPaginacion first, and the grid's AllowPaging then follows the
    ''' checkbox's resulting state.
    ''' </summary>
    Private Sub InicializaPaginacion()

        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False

        Else
            DGDatos.AllowPaging = True

        End If

    End Sub

    ''' <summary>
    ''' The dropdown is filled before IniciaBusqueda receives it and before the first refresh; on an
    ''' entity error the message is shown and search and paging setup are skipped.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim entidadB
        entidadB = Clase()

        entidadB.ComboBusqueda(ddlBusqueda)

        ObtieneTitulo()

        If entidadB.Err Then
            DisplayError(Me, entidadB.ErrorStr)
            Exit Sub
        Else

            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)


            InicializaPaginacion()

        End If

        entidadB = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request before the grid is touched. Both known tables use the same values; for
    ''' any other Entidad, val and opc keep their Integer default of 0. Failing the first check
    ''' redirects away; passing it shows cmdAlta only if the second check, with an extra argument of
    ''' 2, also passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeg As New Seguridad_Class

        If Page.IsPostBack Then
            objSeg.EliminaCookie(Page)
        End If

        Dim val As Integer
        Dim opc As Integer

        Select Case Request.QueryString.Get("Entidad")
            Case Is = "SecuenciaEtiquetaMaestra"
                val = 5
                opc = 69
            Case Is = "SecuenciaBitacora"
                val = 5
                opc = 69
        End Select

        If Not objSeg.Valida(User.Identity.Name, Session.Item("Rol"), 1, val, opc) Then 'acceso
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = (objSeg.Valida(User.Identity.Name, Session.Item("Rol"), 1, val, opc, 2)) 'agregar registro

        End If

        objSeg = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Setup and the first bind run only on the first request and only when Entidad is not "0"; a
    ''' missing Entidad is not equal to "0" and still proceeds. Copying the name into lblNombreTabla
    ''' lets later postbacks, which skip this block, still build the right class through Clase.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Not Page.IsPostBack Then
            If Not Request.QueryString.Get("Entidad") = "0" Then
                lblUsuario.Text = User.Identity.Name
                txtNombreTabla.Text = Request.QueryString.Get("Entidad")
                lblNombreTabla.Text = txtNombreTabla.Text
                IniciaCamposGrid()
                refreshGrid()
            End If
        End If

    End Sub

    ''' <summary>
    ''' For the start-date field the text must pass General_Module.ValidaFecha first; in every case
    ''' the grid refreshes only when EscribeBusqueda returns True. The field is checked here by
    ''' SelectedValue, while refreshGrid picks it by SelectedIndex.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        If ddlBusqueda.SelectedValue = "FechaInicioSecuencia" Then

            If General_Module.ValidaFecha(txtBusqueda.Text.Trim) Then
                If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
                    refreshGrid()
                End If

            Else
                DisplayError(Me, "El formato de la fecha de inicio de secuencia es incorrecta")

            End If

        Else

            If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
                refreshGrid()
            End If
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index must be set before refreshGrid binds; if it no longer fits the data,
    ''' refreshGrid falls back to page 0.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' AllowPaging is set before the rebind, so the refresh binds with the new setting and passes
    ''' the new checked state to EscribePaginacion when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False

        Else
            DGDatos.AllowPaging = True

        End If

        refreshGrid()

    End Sub

    ''' <summary>
    ''' The footer is built after the item rows, so DGDatos.Items holds only the current page's
    ''' rows; e.g. 23 rows at 10 per page shows 3 on the last page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"

                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select
    End Sub

End Class
