' Shows the reabasto configuration rows in a DataGrid for the signed-in user, with search, column
' sorting and optional paging. Page_Load checks permissions on every request. On the first load it
' also restores the saved search and paging settings, then fills the grid. The sort, page, filter
' and paging-checkbox handlers each build a new ConfiguracionReabasto_Class query object and hand
' it to Grid, which selects and binds the data. The sort column and direction live in ViewState
' across postbacks, and refreshGrid(String) compares against lblSort.Text to toggle the direction.
Imports System.Web.UI.WebControls

Public Class ConfiguracionReabasto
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

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Uses Selecciona when the trimmed search box is empty; otherwise it copies the dropdown field
    ''' and the trimmed text into the query object and calls SeleccionaBusca. On Err it shows
    ''' ErrorStr and leaves the grid unbound.
    ''' </summary>
    Private Sub Grid(ByVal _ConfiguracionReabasto As ConfiguracionReabasto_Class)
        Dim dsDatos As DataSet

        If Trim(txtBusqueda.Text) = "" Then
            dsDatos = _ConfiguracionReabasto.Selecciona()
        Else
            _ConfiguracionReabasto.CampoBusca = ddlBusqueda.SelectedValue
            _ConfiguracionReabasto.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = _ConfiguracionReabasto.SeleccionaBusca()
        End If
        If _ConfiguracionReabasto.Err Then
            DisplayError(Me, _ConfiguracionReabasto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos

            ' If binding throws, for example because CurrentPageIndex is past the last page after
            ' a search shrank the results, the catch resets to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows are shown. An empty result is rebound
                ' with no source so the grid clears.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' With no saved sort it defaults to CR.IDBodega ASC and sets lblSort to "IDBodega", so a first
    ''' click on that header sorts DESC. Saved ViewState values override the defaults, and this
    ''' overload never writes them.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _ConfiguracionReabasto As New ConfiguracionReabasto_Class

        _ConfiguracionReabasto.IDUsuario = User.Identity.Name
        _ConfiguracionReabasto.CampoOrdena = "CR.IDBodega"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDBodega"
        _ConfiguracionReabasto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _ConfiguracionReabasto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _ConfiguracionReabasto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_ConfiguracionReabasto)

        _ConfiguracionReabasto = Nothing
    End Sub

    ''' <summary>
    ''' Known header names map to CR-qualified columns; any other sort expression is passed through
    ''' unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _ConfiguracionReabasto As New ConfiguracionReabasto_Class

        _ConfiguracionReabasto.IDUsuario = User.Identity.Name

        'Recupera el campo por el que se quiere ordenar
        Select Case _CampoOrdena
            Case "IDBodega"
                _ConfiguracionReabasto.CampoOrdena = "CR.IDBodega"
            Case "IDEstacion"
                _ConfiguracionReabasto.CampoOrdena = "CR.IDEstacion"
            Case "IDPrioridadReabasto"
                _ConfiguracionReabasto.CampoOrdena = "CR.IDPrioridadReabasto"
            Case Else
                _ConfiguracionReabasto.CampoOrdena = _CampoOrdena
        End Select

        'Si el campo por el que se quiere ordenar es el mismo
        'que el anterior, entonces se trata de cambiar el sentido de
        'de ordenamiento (ASC a DESC o DESC a ASC). Si el campo es 
        'diferente, se asume un ordenamiento ASC (default)
        If _CampoOrdena = lblSort.Text Then
            ' Clearing the label makes a third click on the same header fall back to ASC. Trace
            ' for IDEstacion: first click gives ASC and label "IDEstacion", the second gives DESC
            ' and an empty label, the third gives ASC again.
            lblSort.Text = Nothing
            _ConfiguracionReabasto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _ConfiguracionReabasto.TipoOrdena = "ASC"
        End If
        ' Saved so that later paging, filtering and checkbox refreshes, which go through
        ' refreshGrid(), keep this order.
        ViewState("CampoOrdena") = _ConfiguracionReabasto.CampoOrdena
        ViewState("TipoOrdena") = _ConfiguracionReabasto.TipoOrdena

        Grid(_ConfiguracionReabasto)

        _ConfiguracionReabasto = Nothing
    End Sub

    ''' <summary>
    ''' IniciaPaginacion sets the checkbox from the setting stored for this user and page path, and
    ''' AllowPaging follows the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The search dropdown is filled before IniciaBusqueda restores the last field and text. Paging
    ''' is initialized only if filling the dropdown did not fail.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _ConfiguracionReabasto As New ConfiguracionReabasto_Class

        _ConfiguracionReabasto.ComboBusqueda(ddlBusqueda)
        If _ConfiguracionReabasto.Err Then
            DisplayError(Me, _ConfiguracionReabasto.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If
        _ConfiguracionReabasto = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If
        ' A failed base check redirects away. Otherwise cmdAlta's visibility comes from a second
        ' check that adds element 2.
        If _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 228) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Validar si el rol (Session("Rol")) tiene asignado el procedimiento (1,5,228), si tiene el elemento(2)
            cmdAlta.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 228, 2)
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            ' lblUsuario's text is the key for the stored search and paging settings used by the
            ' other methods. It is set only on the first load and is kept across postbacks by the
            ' label's view state.
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()

            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda reports True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before refreshing, because Grid binds whichever page
        ' CurrentPageIndex names.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = "" Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' The refresh rebinds at once so the grid reflects the new AllowPaging value, and Grid then
    ''' saves the choice through EscribePaginacion.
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
                ' The footer is bound after the data rows, so Items.Count here counts the rows of
                ' the current page only, not the whole result set.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
End Class
