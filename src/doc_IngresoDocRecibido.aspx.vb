''' <summary>
''' Shows one received entry document: header fields come from DocumentoIngreso_Class, keyed by the
''' IDDocumentoIngreso query value, and two DataGrids list its rows. DGDatos lists
''' DetalleIngresoRecibido_Class rows and DGDatos1 lists TransDetalleIngreso_Class rows, and each
''' grid has its own sort state, paging checkbox and footer totals. On the first load the page
''' checks permissions, fills the header and then binds both grids. A postback only rebinds the grid
''' whose event fired. Each grid's ItemDataBound sums its totals into text boxes: the header resets
''' them, each data row adds to them and the footer prints them.
''' </summary>
Public Class doc_IngresoDocRecibido
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Filled by InicializaForma with a URL that carries the incoming query values and the
    ''' document's numeric ids.
    ''' </summary>
    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoIngresoID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoIngreso As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtTotalCantidadPedida through txtTotalVolumen are running sums for DGDatos: reset on its
    ''' header, added to by CeldaGrid, read by its footer.
    ''' </summary>
    Protected WithEvents txtTotalCantidadRecibida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadAduana As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalPeso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalVolumen As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Running sums for DGDatos1, handled the same way by DGDatos1_ItemDataBound and CeldaGrid1.
    ''' </summary>
    Protected WithEvents txtTotalCantidadRecibidaDet As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadAduanaDet As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DGDatos1 As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds DGDatos' last ascending sort column; the label keeps it across postbacks, as
    ''' ViewState("Sort1") does for DGDatos1.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the user name on first load and passed with the page path to every Common_Class
    ''' paging call, so paging preferences are kept per user and page.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtTotalCantidadPedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkPaginacion1 As System.Web.UI.WebControls.CheckBox

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada al método.
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Propiedades y Metodos Generador "
#Region "GRID"

#Region "grid TransDetalleIngreso_Class"
    ''' <summary>
    ''' Binds DGDatos1 to the rows of the document in txtDocto, so InicializaForma must have filled
    ''' txtDocto first. On an error the message is shown and the grid is not bound.
    ''' </summary>
    Private Sub Grid1(ByVal _TransDetalleIngreso As TransDetalleIngreso_Class)
        Dim dsDatos As DataSet

        _TransDetalleIngreso.IDDocumentoIngreso = Trim(txtDocto.Text)

        dsDatos = _TransDetalleIngreso.SeleccionaBuscaGeneral

        If _TransDetalleIngreso.Err Then
            Call Common_Class.DisplayError(Me, _TransDetalleIngreso.ErrorStr)
        Else
            DGDatos1.DataSource = dsDatos
            ' A DataBind failure, commonly a CurrentPageIndex past the last page after the row
            ' count shrinks, is retried once from page 0.
            Try
                chkPaginacion1.Enabled = True
                DGDatos1.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos1)
            Catch ex As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos1)
            Finally
                ' The paging preference is saved under the "1" key, separate from DGDatos, and
                ' only when rows were bound. An empty result rebinds with no source.
                If DGDatos1.Items.Count() > 0 Then
                    Call Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion1.Checked, "1")
                Else
                    DGDatos1.DataSource = Nothing
                    DGDatos1.DataBind()
                End If
            End Try
        End If
        If (Not dsDatos Is Nothing) Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' This is the default order, by document and detail id, until a column sort is chosen. Page
    ''' changes and paging toggles call it too, and keep the sort the user chose.
    ''' </summary>
    Private Sub refreshGrid1()
        Dim oDatos As New TransDetalleIngreso_Class

        With oDatos
            .CampoOrdena = "IDDocumentoIngreso, IDDetalleIngreso"
            .TipoOrdena = "ASC"
            ' ViewState("CampoOrdena1") is written only by the overload below, so its value
            ' replaces the default order once the user has sorted.
            If ViewState("CampoOrdena1") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena1"))
                .TipoOrdena = CStr(ViewState("TipoOrdena1"))
            End If
        End With

        Call Grid1(oDatos)
        oDatos = Nothing
    End Sub
    ''' <summary>
    ''' Three sort expressions become TDI-qualified column names; any other expression is used
    ''' unchanged. Example: clicking IDProducto and then IDUsuario sorts by TDI.IDUsuario ASC,
    ''' because Sort1 then holds IDProducto.
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)
        Dim oDatos As New TransDetalleIngreso_Class

        Select Case _CampoOrdena
            Case "IDProducto"
                oDatos.CampoOrdena = "TDI.IDProducto"
            Case "IDUsuario"
                oDatos.CampoOrdena = "TDI.IDUsuario"
            Case "IDTipoTransaccion"
                oDatos.CampoOrdena = "TDI.IDTipoTransaccion"
            Case Else
                oDatos.CampoOrdena = _CampoOrdena
        End Select

        ' A second click on the same column sorts DESC and clears the saved column, so a third
        ' click sorts ASC again. ViewState("Sort1") holds the last ascending column of this grid.
        If (_CampoOrdena = CStr(ViewState("Sort1"))) Then
            ViewState("Sort1") = Nothing
            oDatos.TipoOrdena = "DESC"
        Else
            ViewState("Sort1") = _CampoOrdena
            oDatos.TipoOrdena = "ASC"
        End If
        ' Keeps the resolved column and direction so later page changes and paging toggles,
        ' through refreshGrid1(), keep this order.
        ViewState("CampoOrdena1") = oDatos.CampoOrdena
        ViewState("TipoOrdena1") = oDatos.TipoOrdena

        Call Grid1(oDatos)
        oDatos = Nothing
    End Sub
#End Region

#Region "grid DetalleIngresoRecibido_Class"
    ''' <summary>
    ''' Same binding flow as Grid1, but for DGDatos and chkPaginacion.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleIngresoRecibido As DetalleIngresoRecibido_Class)
        Dim dsDatos As DataSet

        _DetalleIngresoRecibido.IDDocumentoIngreso = Trim(txtDocto.Text)

        dsDatos = _DetalleIngresoRecibido.SeleccionaBuscaGeneral

        If _DetalleIngresoRecibido.Err Then
            Call Common_Class.DisplayError(Me, _DetalleIngresoRecibido.ErrorStr)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count() > 0 Then
                    ' No key suffix is passed here, which keeps DGDatos' paging preference apart
                    ' from DGDatos1's "1" key.
                    Call Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If
        If (Not dsDatos Is Nothing) Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The default order is by DIR-qualified document and detail id until refreshGrid(String)
    ''' stores a choice in ViewState.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oDatos As New DetalleIngresoRecibido_Class

        With oDatos
            .CampoOrdena = "DIR.IDDocumentoIngreso, DIR.IDDetalleIngreso"
            .TipoOrdena = "ASC"
            ' A saved column means the user sorted earlier; the saved direction is reused with it.
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
        End With

        Call Grid(oDatos)
        oDatos = Nothing
    End Sub
    ''' <summary>
    ''' Same sort handling as refreshGrid1, but lblSort holds this grid's last ascending column and
    ''' the DI and DIR aliases of this grid's query are used.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDatos As New DetalleIngresoRecibido_Class

        Select Case _CampoOrdena
            Case "IDProducto"
                oDatos.CampoOrdena = "DI.IDProducto"
            Case "IDEstadoCalidad"
                oDatos.CampoOrdena = "DIR.IDEstadoCalidad"
            Case "IDBodega"
                oDatos.CampoOrdena = "DIR.IDBodega"
            Case Else
                oDatos.CampoOrdena = _CampoOrdena
        End Select

        ' Example: a first click on IDBodega sorts DIR.IDBodega ASC and puts IDBodega in lblSort;
        ' a second click sorts DESC and clears lblSort.
        If (_CampoOrdena = lblSort.Text) Then
            lblSort.Text = Nothing
            oDatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oDatos.TipoOrdena = "ASC"
        End If
        ' Stored for refreshGrid(), which page changes and the paging toggle call.
        ViewState("CampoOrdena") = oDatos.CampoOrdena
        ViewState("TipoOrdena") = oDatos.TipoOrdena

        Call Grid(oDatos)
        oDatos = Nothing
    End Sub
#End Region

#End Region

#Region "Celda"
    ''' <summary>
    ''' Adds cells 7 to 11 of one DGDatos data row to the running totals, so these indexes must
    ''' follow the grid's column order. DataGrid renders an empty cell as "&amp;nbsp;", so those
    ''' cells are skipped. Both the sum so far and the cell are rounded to nDECIMALES before adding.
    ''' Example with nDECIMALES = 2: a total of "1.5" plus a cell of "2.346" gives 1.5 + 2.35 =
    ''' 3.85.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If (e.Item.Cells(7).Text <> "&nbsp;") Then
            txtTotalCantidadPedida.Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(7).Text), nDECIMALES)
        End If

        If (e.Item.Cells(8).Text <> "&nbsp;") Then
            txtTotalCantidadRecibida.Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(8).Text), nDECIMALES)
        End If

        If (e.Item.Cells(9).Text <> "&nbsp;") Then
            txtTotalCantidadAduana.Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        End If

        If (e.Item.Cells(10).Text <> "&nbsp;") Then
            txtTotalPeso.Text = Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If

        If (e.Item.Cells(11).Text <> "&nbsp;") Then
            txtTotalVolumen.Text = Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If
    End Sub
    ''' <summary>
    ''' Same summing for DGDatos1, but only for cells 8 and 9.
    ''' </summary>
    Private Sub CeldaGrid1(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If (e.Item.Cells(8).Text <> "&nbsp;") Then
            txtTotalCantidadRecibidaDet.Text = Math.Round(CDbl(txtTotalCantidadRecibidaDet.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(8).Text), nDECIMALES)
        End If

        If (e.Item.Cells(9).Text <> "&nbsp;") Then
            txtTotalCantidadAduanaDet.Text = Math.Round(CDbl(txtTotalCantidadAduanaDet.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        End If
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Reads the saved preference into chkPaginacion1 under the "1" key, then makes
    ''' DGDatos1.AllowPaging match it.
    ''' </summary>
    Private Sub InicializaPaginacion1()
        Call Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion1, "1")
        If chkPaginacion1.Checked = False Then
            DGDatos1.AllowPaging = False
        Else
            DGDatos1.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Same for DGDatos and chkPaginacion, under the default key.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Call Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    ''' <summary>
    ''' Must run before the grids bind, because Grid and Grid1 read the document id from txtDocto.
    ''' The IDDocumentoIngreso query value must be present, since Trim is called on it directly.
    ''' </summary>
    Private Sub InicializaForma()
        Dim oDocIngreso As New DocumentoIngreso_Class

        Call InicializaPaginacion()
        Call InicializaPaginacion1()

        txtDocto.Text = Page.Request.QueryString.Get("IDDocumentoIngreso").Trim

        oDocIngreso.IDDocumentoIngreso = txtDocto.Text.Trim()

        ' Loads the header by key; its fields are copied only when Err is not set.
        oDocIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If oDocIngreso.Err Then
            Call Common_Class.DisplayError(Me, oDocIngreso.ErrorStr)
        Else
            txtBodegaID.Text = oDocIngreso.IDBodega
            txtNombreBodega.Text = oDocIngreso.NombreBodega
            txtCompaniaID.Text = oDocIngreso.IDCompania
            txtCompaniaDesc.Text = oDocIngreso.NombreCompania
            txtTipoIngresoID.Text = oDocIngreso.IDTipoIngreso
            txtNombreTipoIngreso.Text = oDocIngreso.NombreTipoIngreso
            ' Converting the ids through CLng and CInt turns a value such as "007" into "7". It
            ' also throws if a field is not numeric. The other query values are passed on
            ' unchanged.
            txtUrl.Text = Page.Request.QueryString.Get("Url") & "?IDDocumentoIngreso=" & Trim(txtDocto.Text) & "&BodegaID=" & CStr(CLng(txtBodegaID.Text)) & "&CompaniaID=" & CStr(CLng(txtCompaniaID.Text)) & "&TipoIngresoID=" & CStr(CInt(txtTipoIngresoID.Text)) & "&FechaInicio=" & Page.Request.QueryString.Get("FechaInicio") & "&FechaFin=" & Page.Request.QueryString.Get("FechaFin") & "&Opcion=" & Page.Request.QueryString.Get("Opcion") & "&IDEstadoIngreso=" & Page.Request.QueryString.Get("IDEstadoIngreso") & "&UrlOrigen=" & Page.Request.QueryString.Get("UrlOrigen") & "&NombreForma=" & Page.Request.QueryString.Get("NombreForma")
        End If

        oDocIngreso = Nothing

    End Sub

    ''' <summary>
    ''' On a postback a cookie is removed first. Then the user name and the Session("Rol") role are
    ''' checked with the arguments 1, 2 and 13. If the check fails, Response.Redirect ends the
    ''' request, so Page_Load goes no further.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If
        If Not oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 13) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, before any data is loaded.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()


        ' On a postback the grids are not rebound here; they keep their view state until a grid or
        ' checkbox event rebinds one of them.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call InicializaForma()
            Call refreshGrid()
            Call refreshGrid1()
        End If

    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before rebinding; refreshGrid() keeps the saved sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid()
    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' DataGrid raises Header before the rows and Footer after them. That order is why the
        ' totals reset, then add up, then print correctly. With paging on, the totals and the
        ' count cover only the rows of the current page.
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0

            Case ListItemType.Item, ListItemType.AlternatingItem
                Call CeldaGrid(e)

            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' Items.Count at footer time is the number of data rows bound on this page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()

                ' The "Total: " label shows only when at least one total column is visible.
                If (e.Item.Cells(7).Visible = True) Or (e.Item.Cells(8).Visible = True) Or (e.Item.Cells(9).Visible = True) Or (e.Item.Cells(10).Visible = True) Or (e.Item.Cells(11).Visible = True) Then
                    e.Item.Cells(2).Text = "Total: "
                End If

                e.Item.Cells(7).Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES)
                e.Item.Cells(8).Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES)
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES)
        End Select
    End Sub
    ''' <summary>
    ''' Applies the checkbox to AllowPaging and rebinds. The preference is saved by Grid, through
    ''' EscribePaginacion, when rows are bound.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        Call refreshGrid()
    End Sub

    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        ' Same as DGDatos: set the page, then rebind with the stored order.
        DGDatos1.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid1()
    End Sub
    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        Call refreshGrid1(e.SortExpression)
    End Sub
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadRecibidaDet.Text = 0
                txtTotalCantidadAduanaDet.Text = 0

            Case ListItemType.Item, ListItemType.AlternatingItem
                Call CeldaGrid1(e)

            Case ListItemType.Footer
                ' Unlike DGDatos, the label and the count share cell 0 and the total label goes in
                ' cell 1.
                e.Item.Cells(0).Text = "Registros: " + DGDatos1.Items.Count.ToString()

                If (e.Item.Cells(8).Visible = True) Or (e.Item.Cells(9).Visible = True) Then
                    e.Item.Cells(1).Text = "Total: "
                End If

                ' Prints the sums collected by CeldaGrid1, rounded to nDECIMALES.
                e.Item.Cells(8).Text = Math.Round(CDbl(txtTotalCantidadRecibidaDet.Text), nDECIMALES)
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalCantidadAduanaDet.Text), nDECIMALES)

        End Select
    End Sub
    ''' <summary>
    ''' Toggles paging for DGDatos1 only and rebinds it with its saved sort.
    ''' </summary>
    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        If chkPaginacion1.Checked = False Then
            DGDatos1.AllowPaging = False
        Else
            DGDatos1.AllowPaging = True
        End If
        Call refreshGrid1()
    End Sub
End Class
