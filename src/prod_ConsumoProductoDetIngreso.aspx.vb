' Lists the incoming-document detail lines for one product in one warehouse and totals their
' quantity columns. Page_Load checks permissions on every request. On the first request Inicializa
' fills the filter boxes and calls refreshGrid. Both refreshGrid overloads build a
' DetalleIngreso_Class query from those boxes and bind DGDatos. The chosen sort field and
' direction live in ViewState, so paging, changing the option and toggling paging all reuse them.
' During binding, ItemDataBound sums the quantity columns into the total text boxes and writes
' those sums into the footer.
Option Explicit On
Imports System.Web.UI.WebControls

Partial Public Class prod_ConsumoProductoDetIngreso
    Inherits System.Web.UI.Page

#Region " Control Generated Code "

    'This call is required by the ASP.NET Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Declaraciones"
    Private Enum Opcion
        Todos = 1
        EnPerido = 2
    End Enum
#End Region

#Region "Procedimientos Generales"
    ''' <summary>
    ''' Rebinds with the sort saved in ViewState, or with DI.IDDocumentoIngreso ascending when none
    ''' is saved. In that case lblSort is primed with "IDDocumentoIngreso", so a first click on that
    ''' header sorts it descending in the other overload.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oConsultas As New LORSANIX.DetalleIngreso_Class
        oConsultas.CampoOrdena = "DI.IDDocumentoIngreso"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = "IDDocumentoIngreso"
        oConsultas.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oConsultas.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oConsultas.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        'Criterios de Filtrado
        oConsultas.IDBodega = txtIDBodega.Text
        oConsultas.IDCompania = txtIDCompania.Text
        oConsultas.IDProducto = txtIDProducto.Text.Trim()
        oConsultas.FechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim())
        oConsultas.FechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim())
        ' IDOrigen is assigned only when the box is non-blank; a blank box leaves the query
        ' object's own value.
        If txtIDOrigen.Text.Trim() <> vbNullString Then oConsultas.IDOrigen = txtIDOrigen.Text.Trim()
        If CInt(rblOpcion.SelectedValue) = Opcion.Todos Then
            DGDatos.DataSource = oConsultas.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPorProducto)
        Else
            DGDatos.DataSource = oConsultas.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPorProductoFecha)
        End If
        'Aqui se controla la excepcion
        If oConsultas.Err Then
            ' On a query error the grid is not rebound, so it keeps its previous rows.
            Common_Class.DisplayError(Me, oConsultas.ErrorStr, False)
        Else
            ' DataGrid throws when CurrentPageIndex is beyond the pages of the new result, so the
            ' catch resets to page 0 and binds again. A second failure is not caught.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch eX As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        oConsultas = Nothing
    End Sub

    ''' <summary>
    ''' Maps grid sort expressions to table-qualified columns and passes any other expression
    ''' through unchanged. lblSort holds the column last sorted ascending. For example, clicking
    ''' "Nombre" gives O.Nombre ASC and sets lblSort to "Nombre". Clicking it again gives DESC and
    ''' clears lblSort, so a third click sorts ascending again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oConsultas As New LORSANIX.DetalleIngreso_Class
        Select Case _CampoOrdena
            Case "IDDocumentoIngreso" : oConsultas.CampoOrdena = "DI.IDDocumentoIngreso"
            Case "IDOrigen" : oConsultas.CampoOrdena = "D.IDOrigen"
            Case "Nombre" : oConsultas.CampoOrdena = "O.Nombre"
            Case Else : oConsultas.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            oConsultas.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oConsultas.TipoOrdena = "ASC"
        End If
        ' The mapped form, such as "O.Nombre", is stored, and the no-argument overload uses it
        ' verbatim.
        ViewState("CampoOrdena") = oConsultas.CampoOrdena
        ViewState("TipoOrdena") = oConsultas.TipoOrdena
        'Criterios de Filtrado
        oConsultas.IDBodega = txtIDBodega.Text
        oConsultas.IDCompania = txtIDCompania.Text
        oConsultas.IDProducto = txtIDProducto.Text.Trim()
        oConsultas.FechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim())
        oConsultas.FechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim())
        If txtIDOrigen.Text.Trim() <> vbNullString Then oConsultas.IDOrigen = txtIDOrigen.Text.Trim()
        If CInt(rblOpcion.SelectedValue) = Opcion.Todos Then
            DGDatos.DataSource = oConsultas.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPorProducto)
        Else
            DGDatos.DataSource = oConsultas.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPorProductoFecha)
        End If
        'Aqui se controla la excepcion
        If oConsultas.Err Then
            Common_Class.DisplayError(Me, oConsultas.ErrorStr, False)
        Else
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch eX As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        oConsultas = Nothing
    End Sub

    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Cells 6 to 9 depend on the column order in the grid markup. Cell 6 has no "&nbsp;"
        ' check, so it must always hold a number.
        txtTotalPedida.Text = CDbl(txtTotalPedida.Text) + CDbl(e.Item.Cells(6).Text)
        ' An empty or null cell renders as "&nbsp;" and would fail CDbl, so those cells are
        ' skipped.
        If e.Item.Cells(7).Text <> "&nbsp;" Then txtTotalRecibida.Text = CDbl(txtTotalRecibida.Text) + CDbl(e.Item.Cells(7).Text)
        If e.Item.Cells(8).Text <> "&nbsp;" Then txtTotalAduana.Text = CDbl(txtTotalAduana.Text) + CDbl(e.Item.Cells(8).Text)
        If e.Item.Cells(9).Text <> "&nbsp;" Then txtTotalPorRecibir.Text = CDbl(txtTotalPorRecibir.Text) + CDbl(e.Item.Cells(9).Text)
    End Sub

    ''' <summary>
    ''' Shows or hides only the date filter labels and boxes.
    ''' </summary>
    Private Sub MuestraOculta(ByVal bVisible As Boolean)
        lblFechaInicial.Visible = bVisible
        txtFechaInicial.Visible = bVisible
        lblFechaFinal.Visible = bVisible
        txtFechaFinal.Visible = bVisible
    End Sub

    ''' <summary>
    ''' Warehouse and product come from the query string. Company, dates and origin are read from
    ''' values saved for the user in lblUsuario under the prod_ConsumoProducto.aspx keys, so
    ''' lblUsuario must be set first, as Page_Load does. Each name box is filled by looking up its
    ''' ID.
    ''' </summary>
    Private Sub Inicializa()
        Dim oVariables As New VariablesPC_Class
        'Datos de la Empresa
        '-------------------
        'Obtenemos los parametros de la QueryString
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtIDCompania.Text = oVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
        txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim())
        txtFechaInicial.Text = oVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.FechaInicial")
        txtFechaFinal.Text = oVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.FechaFinal")
        txtIDOrigen.Text = oVariables.ObtieneValor(lblUsuario.Text, "/LORSANIX/Reportes/prod_ConsumoProducto.aspx.IDOrigen")
        ' The date fields always start hidden, whatever rblOpcion's initial selection is.
        MuestraOculta(False)
        refreshGrid()
        oVariables = Nothing
    End Sub

    ''' <summary>
    ''' On postbacks a cookie is removed through EliminaCookie before validation. A user who fails
    ''' Valida is redirected away from the page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New LORSANIX.Seguridad_Class()
        If Page.IsPostBack Then oSeguridad.EliminaCookie(Me.Page)
        If Not (oSeguridad.Valida(User.Identity.Name, (Session("Rol")), 1, 4, 35)) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        oSeguridad = Nothing
    End Sub
#End Region

#Region "Procedimientos para el DataGrid"
    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index must be set before rebinding so that the bind shows that page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' Paging reloads with the last column sort (DI.IDDocumentoIngreso ascending until one is chosen).
        refreshGrid()
    End Sub
#End Region

#Region "Procedimientos Generador por La Forma"
    ''' <summary>
    ''' Permissions are checked on postbacks too. lblUsuario is set only on the first load and then
    ''' persists across postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub

    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        ' The string SelectedValue is compared with the enum through implicit conversion, unlike
        ' the CInt in refreshGrid.
        If rblOpcion.SelectedValue = Opcion.Todos Then
            MuestraOculta(False)
        Else
            MuestraOculta(True)
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The header event fires before any row, so the totals are zeroed there. Each Item and
    ''' AlternatingItem row then adds to them, and the footer writes them out. For example, rows
    ''' with 5 and 2.5 in cell 6 take txtTotalPedida from 0 to 5 to 7.5, and the footer shows
    ''' Math.Round(7.5, nDECIMALES).
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalPedida.Text = 0
                txtTotalRecibida.Text = 0
                txtTotalAduana.Text = 0
                txtTotalPorRecibir.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The count covers only the rows bound so far, which with paging means the current
                ' page. The totals therefore cover that page as well.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                e.Item.Cells(5).Text = "Total:"
                e.Item.Cells(6).Text = Math.Round(CDec(txtTotalPedida.Text), nDECIMALES)
                e.Item.Cells(7).Text = Math.Round(CDec(txtTotalRecibida.Text), nDECIMALES)
                e.Item.Cells(8).Text = Math.Round(CDec(txtTotalAduana.Text), nDECIMALES)
                e.Item.Cells(9).Text = Math.Round(CDec(txtTotalPorRecibir.Text), nDECIMALES)
        End Select
    End Sub

    ''' <summary>
    ''' Sets AllowPaging from the box, then rebinds so the change takes effect. chkPaginacion is
    ''' enabled only after a successful bind in refreshGrid.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not (chkPaginacion.Checked) Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

#End Region

End Class
