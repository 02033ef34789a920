' Shows a sortable, filterable and optionally paged grid of rows returned by UbicacionAnden_Class.
' Page_Load checks permissions on every request, and on first load fills the search dropdown,
' restores the user's saved search and paging settings, then binds. Header sort, page change,
' filter and paging-checkbox events all end in one of the two refreshGrid overloads. The overload
' taking a column writes the sort column and direction to ViewState and toggles lblSort. The
' parameterless overload reads those values back, so later rebinds keep the chosen order.
Partial Public Class UbicacionAnden
    Inherits System.Web.UI.Page

#Region   "Web Form Designer Generated Code"

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds using the sort stored in ViewState, or the three-column ascending default when no
    ''' header has been clicked yet.
    ''' </summary>
    Private Sub refreshGrid()

        Dim objBuscaDatos As New UbicacionAnden_Class
        Dim dsDatos As DataSet

        objBuscaDatos.CampoOrdena = "UA.IDBodega, UA.IDUbicacion, UA.IDAnden"
        ' lblSort receives the whole default string, so a first header click such as "IDBodega"
        ' does not match it and starts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objBuscaDatos.CampoOrdena
        objBuscaDatos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objBuscaDatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objBuscaDatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' In VB, comparing a string with Nothing treats Nothing as "", so a blank or
        ' whitespace-only box loads every row instead of searching.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = objBuscaDatos.Selecciona()
        Else
            ' The search column comes from the dropdown's index, not its value, so the dropdown
            ' order must match what ComboSeleccion expects.
            objBuscaDatos.CampoBusca = objBuscaDatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objBuscaDatos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objBuscaDatos.SeleccionaBusca()
        End If

        If objBuscaDatos.Err Then
            DisplayError(Me, objBuscaDatos.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            ' A DataGrid throws when CurrentPageIndex is past the last page, for example after a
            ' filter shrinks the result; the catch resets to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Runs after either bind path. The paging choice is saved only when rows are
                ' shown; an empty result is rebound to Nothing.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        objBuscaDatos = Nothing

    End Sub

    ''' <summary>
    ''' Maps a header sort expression to a qualified column and toggles direction. Unknown
    ''' expressions pass through unchanged. Example: clicking "IDNave" sets lblSort to "IDNave" and
    ''' stores "U.IDNave"/"ASC". A second click matches lblSort, clears it and stores DESC. A third
    ''' click gives ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim objBuscaDatos As New UbicacionAnden_Class
        Dim dsDatos As DataSet

        Select Case _CampoOrdena
            Case "IDBodega"
                objBuscaDatos.CampoOrdena = "UA.IDBodega"
            Case "IDUbicacion"
                objBuscaDatos.CampoOrdena = "UA.IDUbicacion"
            Case "IDNave"
                objBuscaDatos.CampoOrdena = "U.IDNave"
            Case "IDArea"
                objBuscaDatos.CampoOrdena = "U.IDArea"
            Case "IDSector"
                objBuscaDatos.CampoOrdena = "U.IDSector"
            Case "IDPasillo"
                objBuscaDatos.CampoOrdena = "U.IDPasillo"
            Case "IDLado"
                objBuscaDatos.CampoOrdena = "U.IDLado"
            Case "IDAnden"
                objBuscaDatos.CampoOrdena = "UA.IDAnden"
            Case Else
                objBuscaDatos.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objBuscaDatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objBuscaDatos.TipoOrdena = "ASC"
        End If
        ' Saved so that paging, filtering and the checkbox, which call the parameterless overload,
        ' keep this order.
        ViewState("CampoOrdena") = objBuscaDatos.CampoOrdena
        ViewState("TipoOrdena") = objBuscaDatos.TipoOrdena
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = objBuscaDatos.Selecciona()
        Else
            objBuscaDatos.CampoBusca = objBuscaDatos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objBuscaDatos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = objBuscaDatos.SeleccionaBusca()
        End If

        If objBuscaDatos.Err Then
            DisplayError(Me, objBuscaDatos.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        objBuscaDatos = Nothing

    End Sub

    ''' <summary>
    ''' Loads the saved paging preference for this user and page path into the checkbox, then
    ''' mirrors it onto AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()

        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' Saved search and paging state are restored only when the dropdown was filled without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim objBuscaDatos As New UbicacionAnden_Class

        objBuscaDatos.ComboBusqueda(ddlBusqueda)
        If objBuscaDatos.Err Then
            DisplayError(Me, objBuscaDatos.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        objBuscaDatos = Nothing

    End Sub

    ''' <summary>
    ''' On postback, EliminaCookie runs before the access checks. The same arguments gate page
    ''' access, and the extra final argument decides whether cmdAlta is shown.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim objSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If
        ' Response.Redirect with one argument ends the response, so nothing after it runs for a
        ' user without access.
        If Not objSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 95) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = objSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 95, 2)
        End If

        objSeguridad = Nothing

    End Sub

    ''' <summary>
    ''' Initial setup and binding happen only on the first request; postbacks rely on ViewState and
    ''' the event handlers below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid() keeps the last column sort, so a sort picked from a header is kept
        ' across pages.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Turns paging off while a search value is present and back on when the box is blank; the grid
    ''' is not rebound here.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' AllowPaging is set before rebinding so the bind uses the new mode; refreshGrid then saves
    ''' the checkbox state when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count counts only the rows bound on this
    ''' page, not the whole result when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select

    End Sub

End Class
