' Lists shipment details pending release for one warehouse in a DataGrid that can be sorted and
' paged. On the first request it checks permissions, sets the default sort, reads the warehouse ID
' from the query string and, if one is given, shows the warehouse description and binds the grid.
' Every later action (accept, sort, page change, paging toggle) ends in refreshGrid. refreshGrid
' builds the query from txtBodegaID, the session company, the user name and the sort stored in
' lblSort. lblSort keeps the sort state across postbacks as "field direction".
Imports System.Web.UI.WebControls

Public Class sld_LiberacionEmbarques
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Holds the current sort as a field name, one space, then ASC or DESC, because refreshGrid
    ''' splits that text at the first space.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBodegaID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    '----------------------------------------------------------------------------------------------------
    Private Sub refreshGrid()
        Dim ds As DataSet
        Dim cls As New DetalleEmbarque_Class

        cls.IDBodega = txtBodegaID.Text
        cls.IDCompania = Session("Cia")
        cls.IDUsuario = User.Identity.Name
        ' Takes the text before the first space, so "DE.IDEmbarque ASC" gives "DE.IDEmbarque".
        ' With no space, InStr returns 0 and Mid gets a length of -1, which raises an exception.
        cls.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        ' The direction is ASC if "ASC" appears anywhere in the label, otherwise DESC.
        cls.TipoOrdena = IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC")
        ds = cls.Selecciona(DetalleEmbarque_Class.TipoConsulta.PorLiberar)
        ' On error the grid is not rebound, so it keeps whatever it showed before.
        If cls.Err Then
            Common_Class.DisplayError(Me, cls.ErrorStr, False)
        Else
            DGDatos.DataSource() = ds
            ' Binding fails if CurrentPageIndex is beyond the last page of the new result, for
            ' example after switching to a warehouse with fewer rows. The catch resets to the
            ' first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    Private Sub OrdenaGrid(ByVal _Sort As String)
        Dim sNewSort As String

        ' Sorting the same field again flips its direction, while a different field starts
        ' ascending. For example, "DE.IDEmbarque ASC" sorted by DE.IDEmbarque becomes
        ' "DE.IDEmbarque DESC". The test is a substring match, so a field name contained in the
        ' current text also counts as the same field.
        If (InStr(lblSort.Text, _Sort) > 0) Then
            If (InStr(lblSort.Text, " ASC") > 0) Then
                sNewSort = _Sort + " DESC"
            Else
                sNewSort = _Sort + " ASC"
            End If
        Else
            sNewSort = _Sort + " ASC"
        End If
        lblSort.Text = sNewSort
        refreshGrid()
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub InicializaForma()
        txtBodegaID.Text = Page.Request.QueryString.Get("BodegaID")
        ' In VB an empty string equals Nothing, so a missing or empty BodegaID takes the else
        ' branch. In that case the grid stays unbound and the ID defaults to 1.
        If txtBodegaID.Text <> Nothing Then
            txtBodegaDesc.Text = Bodega_Class.readIndex(txtBodegaID.Text)
            refreshGrid()
        Else
            txtBodegaID.Text = 1
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub ValidaPermisos()
        Dim DP As Seguridad_Class = New Seguridad_Class

        ' On every postback the cookie is removed before permissions are checked again.
        If Page.IsPostBack Then
            DP.EliminaCookie(Page)
        End If
        ' If validation fails, the user is redirected to the invalid-access page.
        If Not DP.Valida(User.Identity.Name, Session("Rol"), 1, 1, 6, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        DP = Nothing
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Initialization runs only on the first request. After that, the controls carry the
        ' warehouse, sort and user through view state.
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            lblSort.Text = "DE.IDEmbarque ASC"
            InicializaForma()
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        OrdenaGrid(e.SortExpression)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items holds only the rows bound for the current page, so with paging on the
                ' footer shows the count for that page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Accept looks up the description for whatever ID is now typed in and runs the query
        ' again.
        txtBodegaDesc.Text = Bodega_Class.readIndex(txtBodegaID.Text)
        refreshGrid()
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before the refresh so the bind shows that page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Rebinding is needed so the grid applies the new AllowPaging setting.
        refreshGrid()
    End Sub

End Class
