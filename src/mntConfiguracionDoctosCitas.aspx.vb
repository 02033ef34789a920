' Lists the document-for-appointment configuration rows of the session's company in a DataGrid,
' with search, column sorting and optional paging. Page_Load checks permissions on every request.
' On the first request it fills the search combo, restores the user's saved search and paging
' settings, and binds the grid. Sort, filter, page and paging-checkbox events all rebind through
' one of the two refreshGrid overloads. The sort overload stores the chosen column and direction
' in ViewState so the parameterless overload reuses them, and lblSort remembers the last ascending
' column so that a repeated click reverses the order.
Imports System.Data.SqlClient
Public Class ConfiguracionDoctoCita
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
    ''' Holds the sort expression last applied ascending, and is empty after a descending sort;
    ''' refreshGrid(String) compares it with each new sort request.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the signed-in user name, which is the key for the saved search and paging settings of
    ''' this page.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    'El Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Procedimientos"

    ''' <summary>
    ''' Paging, filtering and the paging checkbox all rebind through this overload, which keeps
    ''' the last column sort (the default order until one is chosen).
    ''' </summary>
    Private Sub refreshGrid()
        Dim lcConfiguracionDocCita As New ConfiguracionDocumentoCita_Class
        With lcConfiguracionDocCita
            Dim ds As DataSet

            ' This default multi-column order is used until a column sort is stored in ViewState.
            ' Because lblSort then holds this whole string, it never equals a single column's
            ' SortExpression, so the first header click always sorts ascending.
            .CampoOrdena = "CDC.IDBodega, CDC.IDCompania, CDC.IDTipoRecepcion, Entidad, Campo"
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If

            .IDCompania = CLng(Session.Item("Cia"))

            ' A blank or whitespace-only search text loads every row. Otherwise ComboSeleccion
            ' maps the combo's selected index to the field to search.
            If Trim(txtBusqueda.Text) = vbNullString Then
                ds = .Selecciona()
            Else
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(txtBusqueda.Text)
                ds = .SeleccionaBusca()
            End If

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = ds
                ' DataBind throws when CurrentPageIndex is past the last page, for example after a
                ' filter shrinks the result. The catch resets to page 0 and binds again.
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch exdg As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Finally
                    ' With rows shown, the paging checkbox state is saved for this user and page.
                    ' With none, the grid is unbound so it renders empty.
                    If DGDatos.Items.Count > 0 Then
                        Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try
            End If
        End With
        lcConfiguracionDocCita = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim lcConfiguracionDocCita As New ConfiguracionDocumentoCita_Class
        With lcConfiguracionDocCita
            Dim ds As DataSet

            ' The three key columns are qualified with the CDC alias, and any other expression
            ' passes through unchanged; for example "IDBodega" becomes "CDC.IDBodega" while
            ' "Entidad" stays as is.
            Select Case _CampoOrdena
                Case "IDBodega"
                    .CampoOrdena = "CDC.IDBodega"
                Case "IDCompania"
                    .CampoOrdena = "CDC.IDCompania"
                Case "IDTipoRecepcion"
                    .CampoOrdena = "CDC.IDTipoRecepcion"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select

            ' Toggle: clicking "Entidad" once gives ASC and lblSort="Entidad"; a second click
            ' gives DESC and clears lblSort; a third click gives ASC again.
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = vbNullString
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ' The qualified expression and direction are stored so that later paging, filtering
            ' and checkbox rebinds keep this order.
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena

            .IDCompania = CLng(Session.Item("Cia"))

            If Trim(txtBusqueda.Text) = vbNullString Then
                ds = .Selecciona()
            Else
                .CampoBusca = .ComboSeleccion(ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(txtBusqueda.Text)
                ds = .SeleccionaBusca()
            End If

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                DGDatos.DataSource = ds
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Catch exdg As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
                Finally
                    If DGDatos.Items.Count > 0 Then
                        Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                    Else
                        DGDatos.DataSource = Nothing
                        DGDatos.DataBind()
                    End If
                End Try
            End If
        End With
        lcConfiguracionDocCita = Nothing
    End Sub

    ''' <summary>
    ''' Restores the saved paging choice into the checkbox, then mirrors it into AllowPaging before
    ''' the first bind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim lcConfiguracionDocCita As New ConfiguracionDocumentoCita_Class
        With lcConfiguracionDocCita
            ' Fills the search combo. Saved search values and paging are restored only if this
            ' succeeds, because IniciaBusqueda needs the combo's items.
            .ComboBusqueda(ddlBusqueda)

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
                InicializaPaginacion()
            End If
        End With
        lcConfiguracionDocCita = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim lcValida As New Seguridad_Class
        With lcValida
            ' On postbacks the cookie is removed before permissions are checked again.
            If Page.IsPostBack = True Then
                .EliminaCookie(Page)
            End If

            ' A user who fails the base check is redirected. Otherwise the same check with the
            ' extra argument 2 decides whether the add button is shown.
            If .Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 198) = False Then
                Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Else
                cmdAlta.Visible = .Valida(User.Identity.Name, CInt(Session("Rol")), 1, 5, 198, 2)
            End If
        End With
        lcValida = Nothing
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Only the first request loads the grid. Postbacks rely on ViewState and rebind only
        ' through the event handlers below.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The search is saved first, and the grid is reloaded only when EscribeBusqueda returns
        ' True.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the grid would render the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is turned off while a search term is present and turned back on when the box is
    ''' blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' AllowPaging is set before refreshGrid so the bind uses the new mode; refreshGrid then saves
    ''' the checkbox state.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        With e
            Select Case .Item.ItemType
                ' The footer is bound after all items, so Items.Count is the number of rows on the
                ' current page, not the total when paging is on.
                Case ListItemType.Footer
                    .Item.Cells(0).Text = "Registros:"
                    .Item.Cells(1).Text = DGDatos.Items.Count.ToString
            End Select

        End With
    End Sub

End Class
