' Shows configuration records for the session's company in a DataGrid that can be sorted, paged
' and searched. Every request checks permissions first. The first load restores the user's saved
' search and paging settings and then binds the grid. Both refreshGrid overloads query
' ConfiguracionAndenPatio_Class: the sort comes from view state or from the clicked column,
' results are filtered by Session("Cia"), and Selecciona or SeleccionaBusca runs depending on the
' search text. The sort column and direction stay in ViewState across postbacks, and lblSort
' remembers the last column sorted ascending so that the next click on it reverses the direction.
Imports System.Web.UI.WebControls

Public Class ConfiguracionAndenPatio
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression to compare with the next header click; it is cleared after a
    ''' descending sort.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the user name on first load and kept across postbacks; the search and paging helpers
    ''' receive it along with the page path.
    ''' </summary>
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

#Region " Propiedades de Configuracion "
    ''' <summary>
    ''' Rebinds the grid with the stored sort; used on first load and by the filter button, page
    ''' changes and the paging checkbox.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Catalogo As New ConfiguracionAndenPatio_Class

        ' Until a column is sorted, this stores the full default sort string in lblSort, which never
        ' equals a single column's sort expression, so the first header click sorts ascending. After
        ' that the chosen column and direction, kept in view state, are used for paging and searches.
        If ViewState("CampoOrdena") Is Nothing Then
            Catalogo.CampoOrdena = "CAP.IDBodega, CAP.IDCompania, CAP.IDTipoRecepcion"
            lblSort.Text = Catalogo.CampoOrdena
            Catalogo.TipoOrdena = "ASC"
        Else
            Catalogo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Catalogo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'FILTERS
        Catalogo.IDCompania = CLng(Session("Cia"))
        Dim DS As DataSet
        ' Trim of blank or whitespace-only text gives an empty string, which VB treats as equal to
        ' Nothing, so the unfiltered query runs.
        If Trim(txtBusqueda.Text) = Nothing Then
            DS = Catalogo.Selecciona()
        Else
            ' The search column comes from the dropdown's selected index through ComboSeleccion,
            ' so the dropdown order must line up with the list that method indexes.
            Catalogo.CampoBusca = Catalogo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Catalogo.ValorBusca = Trim(txtBusqueda.Text)
            DS = Catalogo.SeleccionaBusca()
        End If

        'REVISA ERRORES
        If Catalogo.Err = True Then
            DisplayError(Me, Catalogo.ErrorStr, False)
        Else
            'BINDS GRID
            DGDatos.DataSource = DS
            ' If binding fails, the inner Catch rebinds at page 0. This handles a CurrentPageIndex
            ' that is no longer valid, for example page 5 after a search leaves only two pages.
            ' The Finally runs even if the retry throws.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch es As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' Saves the paging choice only when rows were bound; otherwise it clears the
                ' source and rebinds so the grid shows nothing.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        Catalogo = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. Known columns are mapped to their CAP-qualified names, and any other
    ''' expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Catalogo As New ConfiguracionAndenPatio_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                Catalogo.CampoOrdena = "CAP.IDBodega"
            Case "IDCompania"
                Catalogo.CampoOrdena = "CAP.IDCompania"
            Case "IDTipoRecepcion"
                Catalogo.CampoOrdena = "CAP.IDTipoRecepcion"
            Case Else
                Catalogo.CampoOrdena = _CampoOrdena
        End Select

        ' Trace: the first click on IDBodega doesn't match the default string in lblSort, so it
        ' sorts ASC and stores "IDBodega". A second click matches, so it sorts DESC and clears
        ' lblSort. A third click sorts ASC again. The comparison uses the raw expression, not the
        ' qualified name.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Catalogo.TipoOrdena = "DESC"
            ViewState("TipoOrdena") = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Catalogo.TipoOrdena = "ASC"
            ViewState("TipoOrdena") = "ASC"
        End If
        ' Stores the qualified name so the parameterless refreshGrid reuses this sort when paging
        ' or searching.
        ViewState("CampoOrdena") = Catalogo.CampoOrdena

        'FILTERS
        Catalogo.IDCompania = CLng(Session("Cia"))
        Dim DS As DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            DS = Catalogo.Selecciona()
        Else
            Catalogo.CampoBusca = Catalogo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Catalogo.ValorBusca = Trim(txtBusqueda.Text)
            DS = Catalogo.SeleccionaBusca()
        End If

        'REVISA ERRORES
        If Catalogo.Err = True Then
            DisplayError(Me, Catalogo.ErrorStr, False)
        Else
            'BINDS GRID
            DGDatos.DataSource = DS
            ' Same bind, page-zero retry and empty-result handling as the parameterless overload.
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch es As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        Catalogo = Nothing
    End Sub

#End Region

#Region " Grids "
    ''' <summary>
    ''' Restores the saved paging choice into the checkbox and sets AllowPaging to match it before
    ''' the first bind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the search dropdown. The saved search and paging settings are restored only if that
    ''' succeeds, so an error leaves them at their defaults.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim Tabla As New ConfiguracionAndenPatio_Class

        Tabla.ComboBusqueda(ddlBusqueda)
        If Tabla.Err = True Then
            DisplayError(Me, Tabla.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        Tabla = Nothing
    End Sub
#End Region

#Region " Seguridad "
    ''' <summary>
    ''' Runs on every request. On a postback a cookie is removed before the check. A failed check
    ''' redirects; otherwise the add button shows only if the extra permission check passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        If Page.IsPostBack = True Then
            Seguridad.EliminaCookie(Page)
        End If
        If Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 53) = False Then
            ' Response.Redirect with a single argument ends the response, so Page_Load does no
            ' further work.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Revisa alta
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 53, 2)
        End If
        Seguridad = Nothing
    End Sub
#End Region

#Region " Page Load "
    ''' <summary>
    ''' lblUsuario is set before IniciaCamposGrid because the search and paging helpers read it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'VALIDA PERMISOS
        ValidaPermisos()

        'LO QUE SIGUE ES SI ES LA PRIMERA VEZ QUE CARGA LA PAGINA
        If Page.IsPostBack = False Then
            'SAVE STARTING CONFIG
            lblUsuario.Text = User.Identity.Name

            'GRID
            IniciaCamposGrid()

            'STARTS GRID
            refreshGrid()
        End If
    End Sub
#End Region

#Region " Grid Paging/Sort "
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The direction toggle and the view-state update happen inside the overload.
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True after saving the search.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Set before rebinding, because refreshGrid binds at whatever CurrentPageIndex holds.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' A blank search turns paging on, and any search text turns it off.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging must match the checkbox before refreshGrid binds, or the grid would ignore
        ' the new choice.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' The DataGrid binds the footer after its items, so the count covers only the rows shown;
        ' with paging on that is the current page, not the total.
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
#End Region

End Class
