' Serves a permission-checked page that lists the rows returned by Conjunto_Class.Selecciona with
' the SeleccionaConMovimientoPendiente option. The rows are filtered by the session company, a
' required warehouse ID and optional ID text boxes. On the first request, Page_Load stores the
' user name and page path in controls, and Inicializa restores the filters last saved for that
' user and path; when a warehouse was saved, it runs AplicaFiltro. AplicaFiltro fills the display
' names and calls a refreshGrid overload, which queries, binds the grid and, when rows return,
' saves the filters and applies stored column visibility. Every grid and button event re-enters
' through AplicaFiltro, and the chosen sort is carried between postbacks in ViewState.
Imports Microsoft.VisualBasic
Imports System.Data
Imports LORSANIX.General_Module
Imports LORSANIX.Common_Class

Partial Class mon_MonitoreoConjuntoTarea
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Loads the column settings saved for the current user and the report name in
    ''' txtNombreReporte, which Page_Load sets to the page path. Each returned row sets the
    ''' visibility of the grid column at its Posicion index, and only the text "SI" makes it
    ''' visible. When nothing is saved, it instead writes the indexes and trimmed headers of the
    ''' currently visible columns into txtPosiciones and txtNombreColumnas, joined by
    ''' ConcatenaCadena with "," as separator.
    ''' </summary>
    Private Sub VistaReporte()
        Dim CR As New VistaReporte_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim fila As Integer = 0

        CR.IDUsuario = User.Identity.Name.Trim
        CR.NombreReporte = txtNombreReporte.Text.Trim
        ds = CR.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If CR.Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    ' Rows are read through the fila counter, which advances at the end of each
                    ' pass so it stays on the same row as the For Each.
                    CR.Posicion = dt.Rows(fila)("Posicion")
                    CR.Visible = dt.Rows(fila)("Visible")
                    If CR.Visible = "SI" Then
                        ' Posicion is used directly as a column index, so a stored value outside 0
                        ' to Columns.Count - 1 throws here.
                        DGDatos.Columns(CR.Posicion).Visible = True
                    Else
                        DGDatos.Columns(CR.Posicion).Visible = False
                    End If
                    fila += 1
                Next
            Else
                'Cuando no existe un registro en la base de datos
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                ' fila is reused here as a column index, restarting at 0.
                For fila = 0 To DGDatos.Columns.Count - 1
                    If DGDatos.Columns(fila).Visible = True Then
                        txtPosiciones.Text = LORSANIX.General_Module.ConcatenaCadena(txtPosiciones.Text, fila, ",")
                        txtNombreColumnas.Text = LORSANIX.General_Module.ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(fila).HeaderText.Trim, ",")
                    End If
                Next
            End If
        Else
            ' On a query error the grid columns keep their current visibility.
            Common_Class.DisplayError(Me, CR.ErrorStr, False)
        End If
        CR = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Saves each filter box for the user in lblUsuario under a key made of the request path plus a
    ''' field suffix, the same keys ObtieneValores reads back. For example, path /a/Monitoreo.aspx
    ''' stores the warehouse under "/a/Monitoreo.aspx.IDBodega". IDCompania is saved, but
    ''' ObtieneValores does not read it back. P.Err is checked once, after all nine writes.
    ''' </summary>
    Private Sub EscribeValores()
        Dim P As New VariablesPC_Class

        ''Para escribir los valores de las variables
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDContenedor", txtIDContenedor.Text)
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDOrigen", txtIDOrigen.Text)
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino", txtIDDestino.Text)
        P.Escribe(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso", txtIDDocumentoIngreso.Text)

        If P.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Runs the query with the current filters and binds the grid, keeping any stored sort.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Cj As New Conjunto_Class
        Dim ds As DataSet

        ' The default order is IDConjunto ascending. Paging and filtering keep any sort
        ' chosen from a header.
        Cj.CampoOrdena = "C.IDConjunto"
        ' lblSort gets the default field only while no header sort is stored; the sorting overload
        ' compares the next header expression with lblSort.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Cj.CampoOrdena
        Cj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Cj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Cj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' CLng throws on an empty or non-numeric box; AplicaFiltro calls this only when the
        ' warehouse box has text.
        Cj.IDBodega = CLng(txtIDBodega.Text)
        Cj.IDCompania = CLng(txtIDCompania.Text)
        ' A VB string compared with Nothing is compared with the empty string, so each optional
        ' filter is set on Cj only when its box has text.
        If txtIDConjunto.Text <> Nothing Then Cj.IDConjunto = txtIDConjunto.Text.Trim()
        If txtIDProducto.Text <> Nothing Then Cj.IDProducto = Trim(txtIDProducto.Text)
        If txtIDContenedor.Text <> Nothing Then Cj.IDContenedor = txtIDContenedor.Text.Trim()
        If txtIDUbicacion.Text <> Nothing Then Cj.IDUbicacion = txtIDUbicacion.Text
        If txtIDOrigen.Text <> Nothing Then Cj.IDOrigen = txtIDOrigen.Text.Trim()
        If txtIDDestino.Text <> Nothing Then Cj.IDDestino = txtIDDestino.Text.Trim()
        If txtIDDocumentoIngreso.Text <> Nothing Then Cj.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim()
        ds = Cj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaConMovimientoPendiente)
        If Cj.Err Then
            Common_Class.DisplayError(Me, Cj.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' DataGrid throws when CurrentPageIndex lies beyond the pages of the new data, so the
            ' catch returns to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The Finally runs after either bind. With rows, the filters are saved and column
                ' visibility applied, so a filter that finds nothing is not saved. With no rows,
                ' binding to Nothing clears the grid.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Cj = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Maps four known grid sort expressions to qualified column names and passes any other
    ''' expression through unchanged. Repeating the expression held in lblSort sorts DESC and clears
    ''' lblSort, so a third click returns to ASC. For example, clicking IDProducto gives
    ''' C.IDProducto ASC with lblSort "IDProducto"; the next click gives DESC with lblSort empty.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Cj As New Conjunto_Class
        Dim ds As DataSet
        Select Case _CampoOrdena
            Case "IDConjunto"
                Cj.CampoOrdena = "C.IDConjunto"
            Case "IDProducto"
                Cj.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                Cj.CampoOrdena = "C.IDUbicacion"
            Case "IDTipoTarea"
                Cj.CampoOrdena = "CT.IDTipoTarea"
            Case Else
                Cj.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Cj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Cj.TipoOrdena = "ASC"
        End If
        ' Stored so that later paging, filtering or toggle calls, which use the no-argument
        ' overload, keep this order.
        ViewState("CampoOrdena") = Cj.CampoOrdena
        ViewState("TipoOrdena") = Cj.TipoOrdena
        Cj.IDBodega = CLng(txtIDBodega.Text)
        Cj.IDCompania = CLng(txtIDCompania.Text)
        If txtIDConjunto.Text <> Nothing Then Cj.IDConjunto = txtIDConjunto.Text.Trim()
        If txtIDProducto.Text <> Nothing Then Cj.IDProducto = Trim(txtIDProducto.Text)
        If txtIDContenedor.Text <> Nothing Then Cj.IDContenedor = txtIDContenedor.Text.Trim()
        If txtIDUbicacion.Text <> Nothing Then Cj.IDUbicacion = txtIDUbicacion.Text
        If txtIDOrigen.Text <> Nothing Then Cj.IDOrigen = txtIDOrigen.Text.Trim()
        If txtIDDestino.Text <> Nothing Then Cj.IDDestino = txtIDDestino.Text.Trim()
        If txtIDDocumentoIngreso.Text <> Nothing Then Cj.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim()
        ds = Cj.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaConMovimientoPendiente)
        If Cj.Err Then
            Common_Class.DisplayError(Me, Cj.ErrorStr, False)
        Else

            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                ' Same recovery as in the no-argument overload: return to the first page and bind
                ' again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Cj = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' With an empty warehouse box, only the warehouse name is cleared and no query runs. Otherwise
    ''' the warehouse, product, origin and destination names are refreshed through readIndex, and
    ''' then the grid is queried. The default Nothing equals the empty string, so an empty sort
    ''' expression selects the overload that keeps the stored sort.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, Trim(txtIDProducto.Text))
            Else
                txtNombreProducto.Text = Nothing
            End If
            If txtIDOrigen.Text <> Nothing Then
                txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim())
            Else
                txtNombreOrigen.Text = Nothing
            End If
            If txtIDDestino.Text <> Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim())
            Else
                txtNombreDestino.Text = Nothing
            End If
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Restores the other filters and queries only when a warehouse value was saved for this user
    ''' and page; otherwise the boxes are left as they are.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim P As New VariablesPC_Class
        ''Para obtener los valores de las variables
        txtIDBodega.Text = P.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")

        If txtIDBodega.Text <> Nothing Then
            txtIDConjunto.Text = P.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
            txtIDProducto.Text = P.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
            txtIDContenedor.Text = P.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDContenedor")
            txtIDUbicacion.Text = P.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
            txtIDOrigen.Text = P.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDOrigen")
            txtIDDestino.Text = P.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
            txtIDDocumentoIngreso.Text = P.ObtieneValor(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso")
            AplicaFiltro()
        End If

        P = Nothing
    End Sub

    ''' <summary>
    ''' The company must be set before ObtieneValores, because AplicaFiltro and refreshGrid read
    ''' txtIDCompania.
    ''' </summary>
    Private Sub Inicializa()
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        ObtieneValores()
    End Sub

    ''' <summary>
    ''' On postbacks a cookie is removed before validation. If Valida rejects the user name and
    ''' session role for the given arguments, the request is redirected. Response.Redirect with one
    ''' argument ends the response, so the rest of Page_Load does not run.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim V As New Seguridad_Class
        If Page.IsPostBack Then
            V.EliminaCookie(Me.Page)
        End If
        If Not V.Valida(User.Identity.Name, Session("Rol"), 1, 4, 45) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        V = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. On the first request, lblUsuario and
    ''' txtNombreReporte must be filled before Inicializa, because the saved-filter keys use
    ''' lblUsuario and VistaReporte uses txtNombreReporte.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ValidaPermisos()

        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name()
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            Inicializa()
            LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The header's sort expression reaches the sorting overload of refreshGrid through
    ''' AplicaFiltro.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before AplicaFiltro so that the rebind shows that page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                ' Items holds only the rows bound so far, so with paging on this shows the current
                ' page's row count, not the total.
                e.Item.Cells(0).Text = "Registros: " + DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Only AllowPaging changes here; AplicaFiltro then rebinds so the grid shows either all
        ' rows or one page.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub
End Class
