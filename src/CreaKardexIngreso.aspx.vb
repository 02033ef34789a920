' Code-behind for a page that lists CreaKardexIngreso records of the session's company in a
' DataGrid, with an optional search filter, column sorting and a paging switch. Page_Load checks
' permissions on every request. On the first request only, it fills the search combo, sets up
' paging and binds the grid with the default sort. The sort, page, filter and checkbox events all
' end in one of the two refreshGrid overloads. Sort direction is carried across postbacks in
' lblSort.Text, and the last clicked column in ViewState("Ordena").
Imports System.Web.UI.WebControls

Public Class CreaKardexIngreso
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Its text is the sort state: it equals the last sorted column while ascending, and is emptied
    ''' when that column is sorted descending.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the signed-in user name, which is passed with the page path to the search and paging
    ''' helpers.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'El Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar ni mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Binds the grid with the default four-column ascending sort and clears ViewState("Ordena"),
    ''' so later page changes also use this default order.
    ''' </summary>
    Private Sub refreshGrid()
        'limpiamos cosas
        Dim ds As DataSet
        Dim ckiData As New CreaKardexIngreso_Class

        'establecemos el sort
        ckiData.CampoOrdena = "CKI.IDBodega, CKI.IDCompania, CKI.IDTipoIngreso, CKI.IDTipoTransaccion"
        lblSort.Text = ckiData.CampoOrdena
        ViewState("Ordena") = Nothing
        ckiData.TipoOrdena = "ASC"
        ckiData.IDCompania = Session("Cia")

        'traemos la info
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = ckiData.Selecciona
        Else
            ' The search column is picked by the combo's position, so ComboSeleccion must use the
            ' same order in which ComboBusqueda filled ddlBusqueda.
            ckiData.CampoBusca = ckiData.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ckiData.ValorBusca = Trim(txtBusqueda.Text)
            ds = ckiData.SeleccionaBusca
        End If

        If ckiData.Err Then
            DisplayError(Me, ckiData.ErrorStr, False)
        Else
            'refresh grid
            DGDatos.DataSource = ds

            ' DataBind can throw when CurrentPageIndex is past the last page, for example after a
            ' filter shrinks the result, so the catch rebinds from page 0.
            Try
                'Checamos si la tabla esta vacia, si si, puede ser por los filtros
                'ponemos el valor de CurrentPageIndex a 0 para que no truene el sistema
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows were shown. An empty result is rebound
                ' with no source so the grid renders empty.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ckiData = Nothing
    End Sub

    ''' <summary>
    ''' Toggles direction on repeated clicks of the same column. First click on IDBodega: lblSort
    ''' holds the default expression, so ASC and lblSort becomes "IDBodega". Second click: the
    ''' values match, so DESC and lblSort is emptied. A third click gives ASC again. Unknown
    ''' expressions are passed through unchanged as the sort field.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        'limpiamos cosas
        Dim ds As DataSet
        Dim ckiData As New CreaKardexIngreso_Class

        'establecemos el sort
        Select Case _CampoOrdena
            Case "IDBodega"
                ckiData.CampoOrdena = "CKI.IDBodega"
            Case "IDCompania"
                ckiData.CampoOrdena = "CKI.IDCompania"
            Case "IDTipoIngreso"
                ckiData.CampoOrdena = "CKI.IDTipoIngreso"
            Case "IDTipoTransaccion"
                ckiData.CampoOrdena = "CKI.IDTipoTransaccion"
            Case Else
                ckiData.CampoOrdena = _CampoOrdena
        End Select

        ' Keeps the raw column name, not the CKI-prefixed one, for DGDatos_PageIndexChanged to
        ' replay.
        ViewState("Ordena") = _CampoOrdena
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ckiData.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ckiData.TipoOrdena = "ASC"
        End If
        ckiData.IDCompania = Session("Cia")

        'traemos la info
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = ckiData.Selecciona
        Else
            ckiData.CampoBusca = ckiData.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ckiData.ValorBusca = Trim(txtBusqueda.Text)
            ds = ckiData.SeleccionaBusca
        End If

        If ckiData.Err Then
            DisplayError(Me, ckiData.ErrorStr, False)
        Else
            'refresh grid
            DGDatos.DataSource = ds

            Try
                'Checamos si la tabla esta vacia, si si, puede ser por los filtros
                'ponemos el valor de CurrentPageIndex a 0 para que no truene el sistema
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ckiData = Nothing
    End Sub

    ''' <summary>
    ''' The grid's AllowPaging follows the checkbox state that IniciaPaginacion leaves behind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Search and paging setup run only if the combo filled without error.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim supBusqueda As New CreaKardexIngreso_Class

        supBusqueda.ComboBusqueda(ddlBusqueda)

        If supBusqueda.Err Then
            DisplayError(Me, supBusqueda.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        supBusqueda = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request before any grid work. If Valida fails, Response.Redirect ends the
    ''' page. Otherwise, the extra argument 2 in a second Valida call decides whether cmdAlta is
    ''' shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim ckiSecurity As New Seguridad_Class
        ' On postbacks, EliminaCookie is called before the access checks.
        If Page.IsPostBack Then
            ckiSecurity.EliminaCookie(Page)
        End If

        If Not ckiSecurity.Valida(User.Identity.Name, Session("Rol"), 1, 5, 191) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = ckiSecurity.Valida(User.Identity.Name, Session("Rol"), 1, 5, 191, 2)
        End If
        ckiSecurity = Nothing
    End Sub

    ''' <summary>
    ''' The search and paging setup and the first bind happen only on the initial GET. On postbacks,
    ''' the grid state comes from the event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True. The rebind resets the sort
        ' to the default.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then refreshGrid()
    End Sub

    ''' <summary>
    ''' Replays the stored sort without flipping its direction. lblSort is flipped beforehand so
    ''' that the toggle in refreshGrid flips it back. Example: lblSort="IDBodega" (ascending) is
    ''' emptied, then refreshGrid sees a mismatch, so it sorts ASC and restores "IDBodega".
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        If ViewState("Ordena") Is Nothing Then
            refreshGrid()
        Else
            Dim campo As String = CStr(ViewState("Ordena"))
            If lblSort.Text = campo Then lblSort.Text = Nothing Else lblSort.Text = campo
            refreshGrid(campo)
        End If
    End Sub

    ''' <summary>
    ''' Paging is turned off while a search value is present, so all matches show on one page.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Rebinding through refreshGrid() also drops any column sort back to the default.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' DataGrid builds the footer after the data rows, so Items.Count here is the number of rows on
    ''' the current page, not the whole result when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
