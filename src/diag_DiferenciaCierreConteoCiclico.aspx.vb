' Shows a grid of the cycle-count closing differences for the warehouse typed in and the company
' held in the session, with sorting, paging and a paging switch. Both refreshGrid overloads build
' a query object, set IDBodega and IDCompania, call Selecciona, and then either show its ErrorStr
' or bind the returned DataSet. The column sort and its direction are kept in ViewState so that
' the parameterless overload reuses them on later postbacks. Page_Load runs the permission check
' on every request. Row binding colours the numeric cells and writes a record count into the
' footer.
Imports System.Web.UI.WebControls
Public Class diag_DiferenciaCierreConteoCiclico
    Inherits System.Web.UI.Page

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Rebuilds the grid for the filter button, page changes and the paging switch, reusing
    ''' whatever sort is stored in ViewState.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objUbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class
        Dim Ds As DataSet

        ' Paging, the filter and the paging switch keep the last column sort (this default order
        ' until one is chosen) and reset lblSort to this default order while no column sort was chosen.
        objUbicacionProductoInventarioSis.CampoOrdena = "IDBodega, IDCompania, IDUbicacion, IDProducto"
        ' lblSort is what the sort overload compares against, so while it holds this multi-field
        ' default, clicking a single column never counts as a repeat click.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objUbicacionProductoInventarioSis.CampoOrdena
        objUbicacionProductoInventarioSis.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objUbicacionProductoInventarioSis.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objUbicacionProductoInventarioSis.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' The warehouse textbox must hold a number, or a message is shown before any query runs.
        If Not IsNumeric(Me.txtIDBodega.Text) Then
            Common_Class.DisplayError(Me, "La bodega debe ser numerica", False)
            Exit Sub
        End If
        ' IsNumeric also accepts decimals, and CLng rounds them to even: "2.5" gives 2.
        objUbicacionProductoInventarioSis.IDBodega = CLng(Me.txtIDBodega.Text)
        objUbicacionProductoInventarioSis.IDCompania = CLng(Session("Cia"))
        ' Looks up the warehouse name from the entered ID so the name box matches the data being
        ' queried.
        Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        Ds = objUbicacionProductoInventarioSis.Selecciona(UbicacionProductoInventarioSis_Class.OpcionConsulta.DiferenciaCierreConteoCiclico, Nothing)
        ' Selecciona reports failure through the Err flag rather than by throwing, so the grid is
        ' left unbound when a query fails.
        If objUbicacionProductoInventarioSis.Err Then
            Common_Class.DisplayError(Me, objUbicacionProductoInventarioSis.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            ' DataGrid throws on DataBind when CurrentPageIndex is past the last page of the new
            ' result, for example after a filter that returns fewer rows. The catch moves back to
            ' page 0 and binds once more, without a guard.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        objUbicacionProductoInventarioSis = Nothing

        ' Marks when the grid was last queried. It is skipped when the warehouse check fails.
        Me.lblTimeStamp.Text = Now.ToString
    End Sub

    ''' <summary>
    ''' Handles a header click. The same expression clicked twice in a row gives DESC, and the label
    ''' is then cleared. For example, IDProducto gives ASC, then DESC, then ASC again. The result is
    ''' saved in ViewState so that later paging keeps it.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objUbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class
        Dim Ds As DataSet

        objUbicacionProductoInventarioSis.CampoOrdena = _CampoOrdena
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            objUbicacionProductoInventarioSis.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            objUbicacionProductoInventarioSis.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = objUbicacionProductoInventarioSis.CampoOrdena
        ViewState("TipoOrdena") = objUbicacionProductoInventarioSis.TipoOrdena
        objUbicacionProductoInventarioSis.IDBodega = CLng(Me.txtIDBodega.Text)
        objUbicacionProductoInventarioSis.IDCompania = CLng(Session("Cia"))
        Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        Ds = objUbicacionProductoInventarioSis.Selecciona(UbicacionProductoInventarioSis_Class.OpcionConsulta.DiferenciaCierreConteoCiclico, Nothing)
        If objUbicacionProductoInventarioSis.Err Then
            Common_Class.DisplayError(Me, objUbicacionProductoInventarioSis.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        objUbicacionProductoInventarioSis = Nothing

        Me.lblTimeStamp.Text = Now.ToString
    End Sub

    ''' <summary>
    ''' On a postback, the expiry cookie is removed before the check. If Valida fails for the user
    ''' name, the session role and the fixed arguments, the user is redirected to the invalid-access
    ''' page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        'Reinicia la Cookie de Caducidad
        If Me.Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If
        If objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 57) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' Only the first request fills these controls from the session. Postbacks keep their
        ' values through the controls' own state.
        If Not Me.Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name()
            Me.txtIDCompania.Text = Session("Cia")
            Me.txtNombreCompania.Text = Session("CiaDesc")
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, or the grid would redraw the old page.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Dim i As Integer

        Select Case e.Item.ItemType

            Case ListItemType.Item
                ' Cells from column index 6 to the last column are compared as numbers through
                ' late-bound string conversion. "-3" is shown in red, while "0" or "5" is shown in
                ' blue.
                For i = 6 To DGDatos.Columns.Count - 1
                    If e.Item.Cells(i).Text < 0 Then
                        e.Item.Cells(i).ForeColor = System.Drawing.Color.Red
                    Else
                        e.Item.Cells(i).ForeColor = System.Drawing.Color.Blue
                    End If
                Next i

            Case ListItemType.AlternatingItem
                For i = 6 To DGDatos.Columns.Count - 1
                    If e.Item.Cells(i).Text < 0 Then
                        e.Item.Cells(i).ForeColor = System.Drawing.Color.Red
                    Else
                        e.Item.Cells(i).ForeColor = System.Drawing.Color.Blue
                    End If
                Next i

            ' The footer is bound after the rows, so Items.Count is the number of rows on the
            ' current page, not the total when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString

        End Select
    End Sub

    ''' <summary>
    ''' Switches paging on the grid and then re-queries, because the grid's data is not kept between
    ''' postbacks.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

End Class
