' Lists the shipments awaiting closure for one warehouse and lets the user sort and page them.
' Page_Load checks permissions, and on the first request it sets the user label, sets a default
' sort and loads the warehouse taken from the query string. The sort, paging, checkbox and accept
' handlers each change some state and then call refreshGrid. refreshGrid re-runs the query from
' the warehouse textbox, the session company and the field and direction held in lblSort. lblSort
' therefore carries the sort order between requests.
Imports System.Data.SqlClient

Public Class sld_CierreEmbarques
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodegaID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub refreshGrid()
        Dim _Detalle As New DetalleEmbarque_Class
        Dim _res As DataSet

        _Detalle.IDBodega = CLng(txtBodegaID.Text)
        _Detalle.IDCompania = CLng(Session("Cia"))
        _Detalle.IDUsuario = User.Identity.Name
        ' The sort field is the text before the first space, so "DE.IDEmbarque ASC" gives
        ' "DE.IDEmbarque". lblSort must always hold "field DIRECTION", or Mid gets a negative
        ' length.
        _Detalle.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        ' The direction is ASC if "ASC" appears anywhere in lblSort, and DESC otherwise.
        _Detalle.TipoOrdena = CStr(IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC"))
        _Detalle.CierraEmbarqueAutomatico = "NO"

        _res = _Detalle.Selecciona(DetalleEmbarque_Class.TipoConsulta.PorCerrar)
        If _Detalle.Err Then
            Common_Class.DisplayError(Me, _Detalle.ErrorStr, False)
        Else
            DGDatos.DataSource = _res

            ' If binding fails, for example because the current page index is past the pages of
            ' the new result, the grid goes back to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If

        ' This runs on both the error and success paths, after any binding is done.
        If Not _res Is Nothing Then
            _res.Dispose()
            _res = Nothing
        End If

    End Sub

    Private Sub OrdenaGrid(ByVal _Sort As String)
        Dim _expr As String

        ' InStr matches a substring. Sorting again on the field already in lblSort flips its
        ' direction, so "DE.IDEmbarque ASC" becomes "DE.IDEmbarque DESC". Any other field starts
        ' ascending.
        If InStr(lblSort.Text, _Sort) > 0 Then
            If InStr(lblSort.Text, " ASC") > 0 Then
                _expr = _Sort & " DESC"
            Else
                _expr = _Sort & " ASC"
            End If
        Else
            _expr = _Sort & " ASC"
        End If

        lblSort.Text = _expr

        refreshGrid()
    End Sub

    Private Sub InicializaForma()
        txtBodegaID.Text = Page.Request.QueryString.Get("BodegaID")

        ' With no BodegaID in the query string, no query runs and the grid stays empty.
        If txtBodegaID.Text = Nothing Then
            Exit Sub
        End If
        txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))
        refreshGrid()
    End Sub

    Private Sub ValidaPermisos()
        Dim _Permisos As New Seguridad_Class

        If Page.IsPostBack Then
            _Permisos.EliminaCookie(Page)
        End If

        ' Access is checked against the user, the session role and fixed numeric arguments. On
        ' failure the user is redirected and the rest of the page is not processed.
        If Not _Permisos.Valida(CStr(User.Identity.Name), _
                                CInt(Session("Rol")), _
                                1, _
                                1, _
                                7, _
                                5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        _Permisos = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' This default keeps the "field DIRECTION" form that refreshGrid needs.
            lblSort.Text = "DE.IDEmbarque ASC"

            InicializaForma()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        OrdenaGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound on the current page, so with paging on this
                ' shows the page's count, not the total.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' The warehouse ID typed by the user is read again, so the description and the grid follow
        ' any change.
        txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(txtBodegaID.Text))
        refreshGrid()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before refreshGrid, because refreshGrid binds the grid.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Paging is switched to match the checkbox, then the grid is rebound so the change shows.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub
End Class
