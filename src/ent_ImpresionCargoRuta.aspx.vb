' Lists the income documents of one warehouse in a sortable, optionally paged DataGrid, behind a
' permission check run on every request. On first load it fills the search combo, restores the
' warehouse ID saved for this user and page, and binds the grid. Every later action (sort, page
' change, filter button, paging checkbox) funnels through AplicaFiltro, which looks up the
' warehouse name and calls one of the two refreshGrid overloads. State between postbacks lives in
' the controls: lblUsuario holds the user name that keys every saved value, and lblSort holds the
' column last sorted ascending.
Imports System.Web.UI.WebControls

Public Class ent_ImpresionCargoRuta
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere la llamada a esta función.
        '
        InitializeComponent()
    End Sub

#End Region

    ' Sub rutine to write form values
    Private Sub EscribeValores()
        Dim vp As New VariablesPC_Class
        ' The key is the page path plus ".IDBodega" for the user in lblUsuario; ObtieneValores
        ' reads the same key, so both must build it identically.
        vp.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega", txtIDBodega.Text)
        If vp.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ' Refresh Datagrid
    Private Overloads Sub refreshGrid()
        ' Default-order bind: ascending by IDDocumentoIngreso, with that field stored in lblSort
        ' so a later click on the same column sorts descending.
        Dim cs As New DocumentoIngreso_Class
        Dim DSBandejas As DataSet

        ' Set parameters
        cs.CampoOrdena = "IDDocumentoIngreso"
        lblSort.Text = cs.CampoOrdena
        cs.TipoOrdena = "ASC"
        cs.IDBodega = txtIDBodega.Text
        cs.IDCompania = Session("Cia")

        'cargar valores desde busquedas
        If Trim(txtBusqueda.Text) = Nothing Then
            DSBandejas = cs.Selecciona()
        Else
            ' A blank or whitespace-only search box takes the unfiltered branch above; otherwise
            ' ComboSeleccion turns the dropdown's selected index into the field to search on.
            cs.CampoBusca = cs.ComboSeleccion(ddlBusqueda.SelectedIndex)
            cs.ValorBusca = Trim(txtBusqueda.Text)
            DSBandejas = cs.SeleccionaBusca
        End If

        If cs.Err Then
            Common_Class.DisplayError(Me, cs.ErrorStr, False)
        Else
            DGDatos.DataSource = DSBandejas
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Catch ex As Exception
                ' Binding throws when CurrentPageIndex no longer exists, for example viewing page
                ' 4 after a filter cuts the result to 2 pages; resetting to page 0 and rebinding
                ' recovers.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Finally
                ' Runs even after a failed retry. The warehouse ID is saved only when rows were
                ' shown; an empty result rebinds to nothing so no stale rows remain.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        If (Not DSBandejas Is Nothing) Then
            DSBandejas.Dispose()
            DSBandejas = Nothing
        End If
        cs = Nothing
    End Sub

    ''' <summary>
    ''' Sort-on-click bind. IDBodega, IDTipoIngreso and IDOrigen get the DI. prefix; any other
    ''' expression is passed through unchanged.
    ''' </summary>
    Private Overloads Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim cs As New DocumentoIngreso_Class
        Dim DSBandejas As DataSet
        Select Case _CampoOrdena
            Case "IDBodega"
                cs.CampoOrdena = "DI.IDBodega"

            Case "IDTipoIngreso"
                cs.CampoOrdena = "DI.IDTipoIngreso"

            Case "IDOrigen"
                cs.CampoOrdena = "DI.IDOrigen"
            Case Else
                cs.CampoOrdena = _CampoOrdena

        End Select
        ' Toggle: clicking IDOrigen after the default bind gives ASC and lblSort "IDOrigen";
        ' clicking it again gives DESC and clears lblSort; a third click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            cs.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            cs.TipoOrdena = "ASC"
        End If
        cs.IDBodega = txtIDBodega.Text
        cs.IDCompania = Session("Cia")

        'cargar valores desde busquedas
        If Trim(txtBusqueda.Text) = Nothing Then
            DSBandejas = cs.Selecciona()
        Else
            cs.CampoBusca = cs.ComboSeleccion(ddlBusqueda.SelectedIndex)
            cs.ValorBusca = Trim(txtBusqueda.Text)
            DSBandejas = cs.SeleccionaBusca
        End If

        If cs.Err Then
            Common_Class.DisplayError(Me, cs.ErrorStr, False)
        Else
            DGDatos.DataSource = DSBandejas
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        cs = Nothing
        If (Not DSBandejas Is Nothing) Then
            DSBandejas.Dispose()
            DSBandejas = Nothing
        End If
    End Sub

    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        ' With no warehouse ID only the name is cleared, and the grid keeps whatever it last
        ' showed.
        If Not txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim cb As New DocumentoIngreso_Class
        ' Saved search settings for this user and page are restored only if the combo itself
        ' loaded without error.
        cb.ComboBusqueda(ddlBusqueda)
        If cb.Err Then
            Common_Class.DisplayError(Me, cb.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
        End If
        cb = Nothing
    End Sub

    Private Sub ObtieneValores()
        Dim vps As New VariablesPC_Class
        txtIDBodega.Text = vps.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        vps = Nothing
    End Sub

    Private Sub InicializaForma()
        ' The ID must be restored first, because AplicaFiltro does nothing to the grid without
        ' one.
        ObtieneValores()
        AplicaFiltro()
    End Sub

    Private Sub ValidaPermisos()
        Dim cls As New Seguridad_Class
        If (Me.Page.IsPostBack) Then
            cls.EliminaCookie(Me.Page)
        End If
        ' Valida gets the user, the session role and four fixed numbers. On failure
        ' Response.Redirect ends the request by default, so the first-load setup in Page_Load does
        ' not run.
        If Not cls.Valida(Me.User.Identity.Name, Session("Rol"), 1, 2, 31, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        cls = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not (Me.Page.IsPostBack) Then
            ' Set only on first load; view state carries it through postbacks, and every saved
            ' value and search is keyed by it.
            lblUsuario.Text = Me.User.Identity.Name
            IniciaCamposGrid()
            InicializaForma()
        End If
    End Sub

    ' Presenta los datos en pantalla
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Passing the sort expression makes AplicaFiltro take the sorting overload of refreshGrid.
        AplicaFiltro(e.SortExpression)
    End Sub

    ' Presenta los datos en pantalla
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before rebinding. Because AplicaFiltro is called with no sort
        ' field, the rows return to the default ascending IDDocumentoIngreso order.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so this counts the rows on the current
                ' page, not every matching record.
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The chosen field and text are saved for this user and page, and the grid is refreshed
        ' only when that save reports success.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            AplicaFiltro()
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' A rebind is needed for the new AllowPaging setting to change what is shown.
        AplicaFiltro()
    End Sub

End Class
