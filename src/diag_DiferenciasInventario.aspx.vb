Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Public Class diag_DiferenciasInventario
Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(byVal sender As System.Object, byVal e As System.EventArgs) Handles MyBase.Init
        '
        ' CODEGEN : El Diseñador de Web Forms requiere esta llamada.
        '
        InitializeComponent()

    End Sub


    Private Sub refreshGrid()

        Dim l_InventarioBodega_Class As New InventarioBodega_Class
        Dim l_DataSet As DataSet

        ' lblSort gets the compound default, so the next column header click sorts ascending.
        l_InventarioBodega_Class.CampoOrdena = "IDBodega, IDCompania, IDProducto, IDEstadoCalidad"
        lblSort.Text = l_InventarioBodega_Class.CampoOrdena
        l_InventarioBodega_Class.TipoOrdena = "ASC"
        If Not IsNumeric(txtIDBodega.Text) Then
            Common_Class.DisplayError(Me, "La bodega debe ser numerica", False)
            Exit Sub
        End If
        ' El ID de la Bodega debe venir del grid.
        l_InventarioBodega_Class.IDBodega = CInt(CLng(txtIDBodega.Text))
        ' El ID de la Compania debe venir del grid.
        l_InventarioBodega_Class.IDCompania = CInt(CLng(Session("Cia")))

        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        l_DataSet = l_InventarioBodega_Class.Selecciona(InventarioBodega_Class.TipoConsulta.DiferenciaInventarioBodega)
        If l_InventarioBodega_Class.Err Then
            Common_Class.DisplayError(Me, l_InventarioBodega_Class.ErrorStr, False)
        Else
            DGDatos.DataSource = l_DataSet
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch Exp As Exception
                ' Error typically thrown here when a change in sorting order
                '  causes the current page index to be more than the new total
                '  number of pages.  When this happens we reset the current
                '  page to 0 and display the first page of the new sort order.
                DGDatos.CurrentPageIndex = 0
                ' Only one retry on page 0 is made; if this bind also fails the exception
                ' propagates.
                DGDatos.DataBind()
            End Try
        End If
        l_InventarioBodega_Class = Nothing

        ' The timestamp is set even when the query reported an error.
        lblTimeStamp.Text = Now.ToString


    End Sub


    Private Sub refreshGrid(byVal _CampoOrdena As String)

        Dim l_InventarioBodega_Class As New InventarioBodega_Class
        Dim l_DataSet As DataSet

        l_InventarioBodega_Class.CampoOrdena = _CampoOrdena

        ' Clicking the column that was last sorted ascending sorts it descending and clears
        ' lblSort, so a third click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            l_InventarioBodega_Class.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            l_InventarioBodega_Class.TipoOrdena = "ASC"
        End If

        ' El ID de la Bodega debe venir del grid.
        l_InventarioBodega_Class.IDBodega = CInt(CLng(txtIDBodega.Text))
        ' El ID de la Compania debe venir del grid.
        l_InventarioBodega_Class.IDCompania = CInt(CLng(Session("Cia")))

        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        l_DataSet = l_InventarioBodega_Class.Selecciona(InventarioBodega_Class.TipoConsulta.DiferenciaInventarioBodega)
        If l_InventarioBodega_Class.Err Then
            Common_Class.DisplayError(Me, l_InventarioBodega_Class.ErrorStr, False)
        Else
            DGDatos.DataSource = l_DataSet
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch Exp As Exception
                ' Error typically thrown here when a change in sorting order
                '  causes the current page index to be more than the new total
                '  number of pages.  When this happens we reset the current
                '  page to 0 and display the first page of the new sort order.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        l_InventarioBodega_Class = Nothing

        lblTimeStamp.Text = Now.ToString


    End Sub


    Private Sub ValidaPermisos()
        Dim l_Seguridad_Class As New Seguridad_Class
        ' Verificar si el Usuario tiene permisos
        If Page.IsPostBack = True Then
            l_Seguridad_Class.EliminaCookie(Page)
        End If
        IF (l_Seguridad_Class.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 52) = FALSE) THEN
            ' Redirect ends the response here, so nothing after it runs for a user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        l_Seguridad_Class = Nothing
    End Sub


    Private Sub Page_Load(byVal sender As System.Object, byVal e As System.EventArgs) Handles MyBase.Load

        ' Permissions are checked on every request, postbacks included, before anything else on
        ' the page runs.
        ValidaPermisos()
        ' Inicializar Objetos.
        If Page.IsPostBack = False Then

            ' Los siguientes datos deben venir de la forma llamante.
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = CStr(Session("Cia"))
            txtNombreCompania.Text = CStr(Session("CiaDesc"))
        End IF

    End Sub

    ' Esta rutina procesa la llamada para desplegar la informacion en el control DataGrid
    Private Sub cmdAplicaFiltro_ServerClick(byVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' Desplegar informacion en el control.
        refreshGrid()

    End Sub


    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand

        ' Desplegar informacion en el control.
        refreshGrid(e.SortExpression)

    End Sub

    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' Desplegar informacion en el control.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Paging re-queries with the default four-field ascending order, so a column sort chosen
        ' earlier is not kept.
        refreshGrid()

    End Sub


    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        ' Header and any other item types are left unchanged.
        Select Case e.Item.ItemType
            Case ListItemType.Item
                ' Columns from index 7 to the last must hold numeric text, or CDbl throws; zero is
                ' shown in blue.
                For k As Integer = 7 To (DGDatos.Columns.Count - 1)
                    if (CDbl(e.Item.Cells(k).Text) < 0) then
                        e.Item.Cells(k).ForeColor = Color.Red
                    else
                        e.Item.Cells(k).ForeColor = Color.Blue
                    end if
                Next

            Case ListItemType.AlternatingItem
                For k As Integer = 7 To (DGDatos.Columns.Count - 1)
                    if (CDbl(e.Item.Cells(k).Text) < 0) then
                        e.Item.Cells(k).ForeColor = Color.Red
                    else
                        e.Item.Cells(k).ForeColor = Color.Blue
                    end if
                Next

            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                ' The footer is bound after the rows, so this counts only the rows on the current
                ' page when paging is on, not every record returned.
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub


    Private Sub chkPaginacion_CheckedChanged(byVal sender As System.Object, byVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' The new AllowPaging value only takes effect when the grid is bound again.
        refreshGrid()
    End Sub

End Class
