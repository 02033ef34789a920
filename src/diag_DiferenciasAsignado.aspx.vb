' Shows a grid of differences from the inventory query on assigned quantities, for the warehouse
' the user types and the company held in session. Both refreshGrid overloads build the query
' object, run it and bind DGDatos. The parameterless one reuses the sort saved in ViewState, while
' the one taking a column toggles the direction and saves it there. The filter button, page
' changes and the paging checkbox call the parameterless overload, and header clicks call the
' other. Every request first passes the permission check in ValidaPermisos, and rows are coloured
' by sign as they bind.
Imports System.Data
Imports System.Drawing
Imports System.Web.UI.WebControls

Partial Class diag_DiferenciasAsignado
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " refreshGrid() "

    ''' <summary>
    ''' Sorts by the default key list unless a header click has stored a column and direction in
    ''' ViewState. lblSort takes the default only in that case, so the next header click has
    ''' something to compare against.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Reporte As New InventarioBodega_Class

        Dim oDS As DataSet

        Reporte.CampoOrdena = "IDBodega, IDCompania, IDProducto, IDEstadoCalidad"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Reporte.CampoOrdena

        Reporte.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Reporte.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Reporte.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' The warehouse must be a number, or a message is shown and the query does not run; the
        ' company is read from the session rather than from txtIDCompania.
        If Not IsNumeric(txtIDBodega.Text) Then
            Common_Class.DisplayError(Me, "La bodega debe ser numerica", False)
            Exit Sub
        End If
        Reporte.IDBodega = CLng(txtIDBodega.Text)
        Reporte.IDCompania = CLng(Session.Item("Cia"))
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        oDS = Reporte.Selecciona(InventarioBodega_Class.TipoConsulta.DiferenciaAsignadoEnInventarioBodega)

        If Reporte.Err Then
            Common_Class.DisplayError(Me, (Reporte.ErrorStr), False)
        Else
            DGDatos.DataSource = oDS
            ' If the current page index is past the last page of the new result, DataBind throws,
            ' and the handler returns to page 0 and binds again. A successful run also enables the
            ' paging checkbox.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        Reporte = Nothing

        lblTimeStamp.Text = System.DateTime.Now.ToString

    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Reporte As New InventarioBodega_Class

        Dim oDS As DataSet

        Reporte.CampoOrdena = _CampoOrdena

        ' Clicking the same header twice gives DESC and clears lblSort, so a third click returns
        ' to ASC. For example, IDProducto clicked once gives ASC, twice gives DESC and three times
        ' gives ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = CType(Nothing, String)
            Reporte.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Reporte.TipoOrdena = "ASC"
        End If
        ' Saved so that later page changes, filter clicks and paging toggles keep this order.
        ViewState("CampoOrdena") = Reporte.CampoOrdena
        ViewState("TipoOrdena") = Reporte.TipoOrdena

        Reporte.IDBodega = CLng(txtIDBodega.Text)
        Reporte.IDCompania = CLng(Session.Item("Cia"))
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        oDS = Reporte.Selecciona(InventarioBodega_Class.TipoConsulta.DiferenciaAsignadoEnInventarioBodega)
        If Reporte.Err Then
            Common_Class.DisplayError(Me, (Reporte.ErrorStr), False)
        Else
            DGDatos.DataSource = oDS

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        Reporte = Nothing

        lblTimeStamp.Text = System.DateTime.Now.ToString

    End Sub

#End Region

#Region " ValidaPermisos "

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        ' On postback the cookie is removed before the rights check runs again.
        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        ' A user whose name and session role fail the check with these fixed arguments is sent to
        ' the access-denied page.
        If Not Seguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 4, 53) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub

#End Region

#Region " Page Load "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs on every request, before anything else on the page.
        ValidaPermisos()

        If Page.IsPostBack = False Then

            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session.Item("Cia")
            txtNombreCompania.Text = Session.Item("CiaDesc")

        End If

    End Sub

#End Region

#Region " cmdAplicaFiltro_ServerClick "

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

#End Region

#Region " dgDatos_SortCommand "

    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

#End Region

#Region " dgDatos_PageIndexChanged "

    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' Set before rebinding so the bind shows the requested page.
        DGDatos.CurrentPageIndex = e.NewPageIndex

        refreshGrid()

    End Sub

#End Region

#Region " DGDatos_ItemDataBound "

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Dim indice As Integer
        Select Case e.Item.ItemType
            Case ListItemType.Item
                ' From column 7 to the last column, negative values turn red and zero or positive
                ' ones turn blue. The cell text is converted to a number for the comparison.
                For indice = 7 To DGDatos.Columns.Count - 1
                    If e.Item.Cells(indice).Text < 0 Then
                        e.Item.Cells(indice).ForeColor = Color.Red
                    Else
                        e.Item.Cells(indice).ForeColor = Color.Blue
                    End If
                Next
            Case ListItemType.AlternatingItem
                For indice = 7 To DGDatos.Columns.Count - 1
                    If e.Item.Cells(indice).Text < 0 Then
                        e.Item.Cells(indice).ForeColor = Color.Red
                    Else
                        e.Item.Cells(indice).ForeColor = Color.Blue
                    End If
                Next
            Case ListItemType.Footer
                ' Items holds only the rows bound for the page being shown, so with paging on the
                ' count covers the current page, not the whole result.
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

#End Region

#Region " chkPaginacion_CheckedChanged "

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Rebinds so the new paging setting takes effect, keeping the saved sort order.
        refreshGrid()
    End Sub

#End Region

End Class
