' Lists RotacionABC records in a DataGrid loaded through LORSANIX.RotacionABC_Class, with an
' optional search on a field picked in a dropdown, sorting by a clicked column, and paging that
' can be switched on or off. On the first request the page checks permissions, fills the search
' dropdown, restores the saved search and paging settings, and binds the grid. Later postbacks
' from the filter button, page links, column headers and the paging checkbox each rebind it
' through one of the two refreshGrid overloads. Sort field and direction persist in ViewState, and
' lblSort holds the column last sorted ascending, so a second click on that column flips it to
' descending.
Imports System.Web.UI.WebControls

Public Class RotacionABC
    Inherits System.Web.UI.Page
#Region " Código generado por el Diseñador de Web Forms "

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

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No debe eliminarse o moverse.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "subs y funciones genericos"
    ''' <summary>
    ''' Paging, filtering and the paging checkbox all use this overload, so they keep the column
    ''' sorted last (IDRotacionABC ascending until one is chosen).
    ''' </summary>
    Private Sub refreshGrid()
        Dim odatos As New LORSANIX.RotacionABC_Class

        odatos.CampoOrdena = "IDRotacionABC"
        ' Only before any sort has been chosen does lblSort get the default field, so a first
        ' click on the IDRotacionABC header counts as a repeat and sorts it DESC.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = odatos.CampoOrdena
        odatos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            odatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            odatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim ds As DataSet

        ' In VB an empty string equals Nothing, so a blank or spaces-only search box loads every
        ' row through Selecciona, and any other text runs SeleccionaBusca on the field picked in
        ' ddlBusqueda.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = odatos.Selecciona(False)
        Else
            odatos.CampoBusca = odatos.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            odatos.ValorBusca = Trim(txtBusqueda.Text)
            ds = odatos.SeleccionaBusca(False)
        End If

        If odatos.Err Then
            DisplayError(Me, odatos.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                ' If the first bind throws, the grid goes back to page 0 and binds again. A likely
                ' cause is a CurrentPageIndex left beyond the page count after a search returns
                ' fewer rows, which DataGrid rejects on bind.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                ' The Finally block runs even when the retry bind throws. If rows were bound, the
                ' paging choice is saved for this user and page path. If none were bound, the grid
                ' is bound to Nothing instead.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath().ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        odatos = Nothing
    End Sub

    ''' <summary>
    ''' Sort overload. It toggles the direction for a column: a first click sorts ASC and stores the
    ''' column in lblSort, a second click sorts DESC and clears lblSort, and a third sorts ASC
    ''' again. The result is written to ViewState so the parameterless overload keeps this order on
    ''' later paging and filtering.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim odatos As New LORSANIX.RotacionABC_Class
        odatos.CampoOrdena = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            odatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            odatos.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = odatos.CampoOrdena
        ViewState("TipoOrdena") = odatos.TipoOrdena

        Dim ds As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = odatos.Selecciona(False)
        Else
            odatos.CampoBusca = odatos.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            odatos.ValorBusca = Trim(txtBusqueda.Text)
            ds = odatos.SeleccionaBusca(False)
        End If

        If odatos.Err Then
            DisplayError(Me, odatos.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                End Try
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath().ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        odatos = Nothing
    End Sub

    Private Sub InicializaPaginacion()
        ' IniciaPaginacion gets chkPaginacion before AllowPaging is read from it, so the grid
        ' follows whatever state the checkbox ends up with.
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath().ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim odatos As New LORSANIX.RotacionABC_Class()
        odatos.ComboBusqueda(ddlBusqueda, False)
        ' The saved search and paging settings are applied only when the dropdown was filled
        ' without error.
        If odatos.Err Then
            DisplayError(Me, odatos.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath().ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        odatos = Nothing
    End Sub

#End Region

#Region "validacion"
    Private Sub ValidaPermisos()
        ' Revisar permiso de acceso a la pagina
        Dim Seguridad As New LORSANIX.Seguridad_Class
        ' On postbacks EliminaCookie runs before access is checked again. CInt of a missing
        ' Session("Rol") gives 0. A failed check redirects away, and cmdAlta is shown only if a
        ' second permission check also passes.
        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")),
                                1, 5, 79) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")),
                                    1, 5, 237, 2)
        End If
        Seguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Setup runs only on the first request. lblUsuario keeps its text across postbacks through
        ' ViewState, and the paging and search helpers use it as the user key.
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

#End Region

#Region "grid"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath().ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before refreshGrid binds, or the old page would be shown
        ' again.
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
        ' AllowPaging is changed before refreshGrid, because the bind reads it to decide between
        ' one page and all rows.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' When the footer is bound, Items holds the rows bound on the current page, so the footer
        ' shows that count rather than the total number of matching records.
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub


#End Region

End Class
