' Serves a filtered, sortable and pageable grid of containers for one warehouse and company, drawn
' either from current stock (Conjunto_Class) or from transaction history (HistTransConjunto_Class)
' depending on ddlTipo. On first load Page_Load checks access, records the user and the page path,
' and restores the filter values saved for that user and page, rebinding if a warehouse was saved.
' Every later action (filter button, sort, page change, paging toggle, type change) goes through
' AplicaFiltro. AplicaFiltro fills the lookup names and chooses Conjunto or Historico, which set
' the sort and hand off to Grid or GridHistorico to copy the filters, query and bind. After a bind
' that yields rows, the filters, column layout and paging flag are saved back, and ItemDataBound
' sums the quantity column into the footer.
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoContenedor
    Inherits System.Web.UI.Page

    Protected WithEvents txtIDPasillo As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the page's URL path, set on first load; VistaReporte uses it as the report name when
    ''' loading the user's column layout.
    ''' </summary>
    Protected WithEvents txtNombreReporte As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled by VistaReporte, together with txtNombreColumnas, only when the user has no saved
    ''' column layout; it receives the indexes of the grid's visible columns.
    ''' </summary>
    Protected WithEvents txtPosiciones As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreColumnas As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDContenedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlTipo As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Remembers the field of the last ascending sort, or is empty after a descending one; Conjunto
    ''' and Historico compare the requested field against it to toggle the direction.
    ''' </summary>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the signed-in user name and is the user key for every saved filter and paging value,
    ''' so it must be set before Inicializa runs.
    ''' </summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConjunto As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdContenedor As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdOrigen As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDestino As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdConfiguracion As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtDocumentoReferencia As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdDocumentoReferencia As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDDocumentoIngreso As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Running total of the quantity column for the rows bound so far; reset on the header, added
    ''' to for each item and written into the footer.
    ''' </summary>
    Protected WithEvents txtTotalCantidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteProveedor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLoteFabricante As Global.System.Web.UI.WebControls.TextBox

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Enum Tipo
        Vigente
        Histórico
    End Enum

    ''' <summary>
    ''' Applies the user's saved column layout for this report: each stored row gives a column
    ''' position and a Visible flag, and only the text "SI" shows the column. When nothing is
    ''' stored, the grid keeps its declared visibility and the current visible columns are written
    ''' to txtPosiciones and txtNombreColumnas instead.
    ''' </summary>
    Private Sub VistaReporte()
        Dim _VistaReporte As New VistaReporte_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim n As Integer = 0

        _VistaReporte.IDUsuario = User.Identity.Name.Trim
        _VistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        ds = _VistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not _VistaReporte.Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Rows are read by the counter n rather than through dr; both advance one row per
                ' pass, so row n is the current row. Each stored Posicion must be a valid column
                ' index of DGDatos.
                For Each dr In dt.Rows
                    _VistaReporte.Posicion = CInt(dt.Rows(n)("Posicion"))
                    _VistaReporte.Visible = CStr(dt.Rows(n)("Visible"))

                    If _VistaReporte.Visible = "SI" Then
                        DGDatos.Columns(_VistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(_VistaReporte.Posicion).Visible = False
                    End If

                    n += 1
                Next
            Else
                txtPosiciones.Text = Nothing
                txtNombreColumnas.Text = Nothing
                ' For example, with columns 0, 2 and 5 visible, the indexes 0, 2 and 5 and their
                ' trimmed header texts are appended in that order, each through ConcatenaCadena
                ' with a comma separator.
                For n = 0 To DGDatos.Columns.Count - 1
                    If DGDatos.Columns(n).Visible = True Then
                        txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(n), ",")
                        txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(n).HeaderText.Trim, ",")
                    End If
                Next
            End If
        Else
            Common_Class.DisplayError(Me, _VistaReporte.ErrorStr)
        End If

        If (Not ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
        If (Not dt Is Nothing) Then
            dt.Dispose()
            dt = Nothing
        End If
        _VistaReporte = Nothing
    End Sub
#Region " Funciones del Usuario "
    ''' <summary>
    ''' Saves each ID filter through VariablesPC_Class under the user name and a key made of the
    ''' page path plus the field name, such as the path followed by ".IDBodega"; ObtieneValores
    ''' reads back the same keys. The lot and aisle boxes are not among the saved keys.
    ''' </summary>
    Private Sub EscribeValores()
        Dim _VariablesPC As New VariablesPC_Class

        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto", txtIDConjunto.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto", txtIDProducto.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDContenedor", txtIDContenedor.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion", txtIDUbicacion.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDOrigen", txtIDOrigen.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDestino", txtIDDestino.Text)
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso", txtIDDocumentoIngreso.Text)

        ' The type is stored as the list index, not its text, and is restored through
        ' SelectedIndex.
        _VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Tipo", CStr(ddlTipo.SelectedIndex))

        ' Only the Err state left after the last write is checked, and any failure shows one
        ' generic message.
        If _VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

    ''' <summary>
    ''' Copies the filter boxes into the history query, runs the grouped-by-container query and
    ''' binds the result to DGDatos. Warehouse and company are always set through CLng, so both
    ''' boxes must hold numbers; AplicaFiltro calls this only when the warehouse box is not empty.
    ''' Each optional filter is set only when its box is not empty, otherwise the property is left
    ''' unset.
    ''' </summary>
    Private Sub GridHistorico(ByVal _HistTransConjunto As HistTransConjunto_Class)
        Dim ds As DataSet

        _HistTransConjunto.IDBodega = CLng(txtIDBodega.Text)
        _HistTransConjunto.IDCompania = CLng(txtIDCompania.Text)

        If txtIDConjunto.Text <> Nothing Then
            _HistTransConjunto.IDConjunto = txtIDConjunto.Text.Trim
        End If

        If txtIDProducto.Text <> Nothing Then
            _HistTransConjunto.IDProducto = Trim(txtIDProducto.Text)
        End If

        If txtIDContenedor.Text <> Nothing Then
            _HistTransConjunto.IDContenedor = txtIDContenedor.Text.Trim
        End If

        If txtIDUbicacion.Text <> Nothing Then
            ' Location is the only optional filter converted to a number, so it must be numeric
            ' when given.
            _HistTransConjunto.IDUbicacion = CLng(txtIDUbicacion.Text)
        End If

        If txtIDOrigen.Text <> Nothing Then
            _HistTransConjunto.IDOrigen = txtIDOrigen.Text.Trim
        End If

        If txtIDDestino.Text <> Nothing Then
            _HistTransConjunto.IDDestino = txtIDDestino.Text.Trim
        End If

        If txtIDDocumentoIngreso.Text <> Nothing Then
            _HistTransConjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        End If

        If txtLoteProveedor.Text <> Nothing Then
            _HistTransConjunto.LoteProveedor = Trim(txtLoteProveedor.Text)
        End If

        If txtLoteFabricante.Text <> Nothing Then
            _HistTransConjunto.LoteFabricante = Trim(txtLoteFabricante.Text)
        End If

        ds = _HistTransConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.CreaConjuntoXAgrupadoContenedor)

        If Not _HistTransConjunto.Err Then
            DGDatos.DataSource = ds
            ' DataBind can throw when CurrentPageIndex is past the page count of the new result,
            ' for example after a narrower filter; the Catch resets to the first page and binds
            ' again.
            Try
                chkPaginacion.Enabled = True
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch Ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Runs whether or not the first bind failed. With rows, the filters, column layout
                ' and paging flag are saved; with none, the grid is bound to nothing so it shows
                ' empty rather than earlier data.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    VistaReporte()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        Else
            Common_Class.DisplayError(Me, _HistTransConjunto.ErrorStr)
        End If
        If (Not ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Default history view: sorts ascending by IDConjunto and records that field in lblSort, so a
    ''' following click on the IDConjunto header sorts descending.
    ''' </summary>
    Private Sub Historico()
        Dim _HistTransConjunto As New HistTransConjunto_Class()

        _HistTransConjunto.CampoOrdena = "IDConjunto"
        lblSort.Text = _HistTransConjunto.CampoOrdena
        _HistTransConjunto.TipoOrdena = "ASC"

        GridHistorico(_HistTransConjunto)

        _HistTransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Maps a grid sort expression to the history query's prefixed column (HTC.), passing any
    ''' unlisted expression through unchanged. Example: lblSort is "IDConjunto"; clicking Cantidad
    ''' gives HTC.Cantidad ASC and lblSort "Cantidad"; clicking Cantidad again gives DESC and an
    ''' empty label; a third click returns to ASC.
    ''' </summary>
    Private Sub Historico(ByVal _CampoOrdena As String)
        Dim _HistTransConjunto As New HistTransConjunto_Class()

        Select Case _CampoOrdena
            Case "IDConjunto"
                _HistTransConjunto.CampoOrdena = "HTC.IDConjunto"
            Case "IDDocumentoIngreso"
                _HistTransConjunto.CampoOrdena = "HTC.IDDocumentoIngreso"
            Case "IDProducto"
                _HistTransConjunto.CampoOrdena = "HTC.IDProducto"
            Case "IDEstadoCalidad"
                _HistTransConjunto.CampoOrdena = "HTC.IDEstadoCalidad"
            Case "Cantidad"
                _HistTransConjunto.CampoOrdena = "HTC.Cantidad"
            Case "IDUbicacion"
                _HistTransConjunto.CampoOrdena = "HTC.IDUbicacion"
            Case Else
                _HistTransConjunto.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort keeps the unprefixed expression, so the comparison is made on the grid's own
        ' sort names, not on the mapped columns.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _HistTransConjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _HistTransConjunto.TipoOrdena = "ASC"
        End If

        GridHistorico(_HistTransConjunto)

        _HistTransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Same flow as GridHistorico but for current stock: copies the filters into Conjunto_Class,
    ''' runs the pallets grouped-by-container query and binds it, with the same retry on a bad page
    ''' index and the same save-or-clear step afterwards. Unlike the history path it also filters by
    ''' aisle.
    ''' </summary>
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)

        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        _Conjunto.IDCompania = CLng(txtIDCompania.Text)
        If txtIDConjunto.Text <> Nothing Then
            _Conjunto.IDConjunto = txtIDConjunto.Text.Trim
        End If

        If txtIDProducto.Text <> Nothing Then
            _Conjunto.IDProducto = Trim(txtIDProducto.Text)
        End If

        If txtIDContenedor.Text <> Nothing Then
            _Conjunto.IDContenedor = txtIDContenedor.Text.Trim
        End If

        If txtIDUbicacion.Text <> Nothing Then
            _Conjunto.IDUbicacion = CLng(txtIDUbicacion.Text)
        End If

        If txtIDOrigen.Text <> Nothing Then
            _Conjunto.IDOrigen = txtIDOrigen.Text.Trim
        End If

        If txtIDDestino.Text <> Nothing Then
            _Conjunto.IDDestino = txtIDDestino.Text.Trim
        End If

        If txtIDDocumentoIngreso.Text <> Nothing Then
            _Conjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        End If

        If txtLoteProveedor.Text <> Nothing Then
            _Conjunto.LoteProveedor = Trim(txtLoteProveedor.Text)
        End If

        If txtLoteFabricante.Text <> Nothing Then
            _Conjunto.LoteFabricante = Trim(txtLoteFabricante.Text)
        End If
        If txtIDPasillo.Text <> Nothing Then
            _Conjunto.IDPasillo = txtIDPasillo.Text.Trim
        End If

        Dim ds As DataSet
        ds = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXAgrupadoContenedor)

        If Not _Conjunto.Err Then
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch Ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Saving only after a non-empty result means a filter that finds nothing leaves
                ' the previously saved values in place.
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                    VistaReporte()
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        Else
            Common_Class.DisplayError(Me, _Conjunto.ErrorStr)
        End If

        If (Not ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Default current-stock view, sorted ascending by IDContenedor, which is recorded in lblSort
    ''' so the next click on that header sorts descending.
    ''' </summary>
    Private Sub Conjunto()

        Dim _Conjunto As New Conjunto_Class()

        _Conjunto.CampoOrdena = "IDContenedor"
        lblSort.Text = _Conjunto.CampoOrdena
        _Conjunto.TipoOrdena = "ASC"

        Grid(_Conjunto)

        _Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Same mapping and ASC/DESC toggle as Historico(String), with the C. prefix; Cantidad has no
    ''' entry here, so it passes through unprefixed like any unlisted expression.
    ''' </summary>
    Private Sub Conjunto(ByVal _CampoOrdena As String)

        Dim _Conjunto As New Conjunto_Class()

        Select Case _CampoOrdena
            Case "IDConjunto"
                _Conjunto.CampoOrdena = "C.IDConjunto"
            Case "IDDocumentoIngreso"
                _Conjunto.CampoOrdena = "C.IDDocumentoIngreso"
            Case "IDProducto"
                _Conjunto.CampoOrdena = "C.IDProducto"
            Case "IDEstadoCalidad"
                _Conjunto.CampoOrdena = "C.IDEstadoCalidad"
            Case "IDUbicacion"
                _Conjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                _Conjunto.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Conjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Conjunto.TipoOrdena = "ASC"
        End If

        Grid(_Conjunto)

        _Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Adds the quantity in cell 5 of a bound row to txtTotalCantidad, rounding both the running
    ''' total and the cell to nDECIMALES before adding. Empty cells render as "&amp;nbsp;" and are
    ''' skipped so CDbl never receives that text. Example: total "10.5" and cell "2.25" give "12.75"
    ''' when nDECIMALES is at least 2.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        If e.Item.Cells(5).Text <> "&nbsp;" Then
            txtTotalCantidad.Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(5).Text), nDECIMALES))
        End If
    End Sub
    ''' <summary>
    ''' Entry point for every rebind. Without a warehouse it only clears the warehouse name and
    ''' leaves the grid as it is. Otherwise it refreshes the lookup names, then takes the
    ''' current-stock path when ddlTipo shows "Vigente" and the history path for any other value; a
    ''' sort expression selects the overload that toggles direction, and none selects the default
    ''' sort.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

            If txtIDProducto.Text <> Nothing Then
                ' The product name lookup also needs the company, which Inicializa loads from the
                ' session before any call here.
                txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), Trim(txtIDProducto.Text))
            Else
                txtNombreProducto.Text = Nothing
            End If

            If txtIDOrigen.Text <> Nothing Then
                txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
            Else
                txtNombreOrigen.Text = Nothing
            End If

            If txtIDDestino.Text <> Nothing Then
                txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
            Else
                txtNombreDestino.Text = Nothing
            End If

            If ddlTipo.SelectedValue = "Vigente" Then
                If _CampoOrdena = Nothing Then
                    Conjunto()
                Else
                    Conjunto(_CampoOrdena)
                End If
            Else
                If _CampoOrdena = Nothing Then
                    Historico()
                Else
                    Historico(_CampoOrdena)
                End If
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Restores the saved filters for this user and page. The warehouse is read first and acts as
    ''' the gate: only when one was saved are the other IDs and the type restored and the grid
    ''' bound. The company is not read back here; it comes from the session in Inicializa.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _VariablesPC As New VariablesPC_Class

        txtIDBodega.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        If txtIDBodega.Text <> Nothing Then
            txtIDConjunto.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDConjunto")
            txtIDProducto.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProducto")
            txtIDContenedor.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDContenedor")
            txtIDUbicacion.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDUbicacion")
            txtIDOrigen.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDOrigen")
            txtIDDestino.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDestino")
            txtIDDocumentoIngreso.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoIngreso")

            ' The saved Tipo is the index written by EscribeValores and goes through CInt, so it
            ' must be numeric and a valid index into ddlTipo's items.
            ddlTipo.SelectedIndex = CInt(_VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Tipo"))

            AplicaFiltro()
        End If

        _VariablesPC = Nothing
    End Sub
    ''' <summary>
    ''' Calls Common_Class.IniciaPaginacion with the user, page path and check box, then mirrors the
    ''' check box state into AllowPaging before any bind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' Order matters: paging is set before any bind, the "Vigente" item exists before the saved
    ''' type index is applied, and the company is loaded from the session before ObtieneValores may
    ''' reach Grid, which converts txtIDCompania with CLng.
    ''' </summary>
    Private Sub Inicializa()

        InicializaPaginacion()
        ddlTipo.Items.Add("Vigente")

        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))

        ObtieneValores()
    End Sub
    ''' <summary>
    ''' On postbacks Seguridad.EliminaCookie is called first; then Seguridad.Valida checks the user
    ''' and session role with the fixed arguments 1, 4 and 44, and a failed check redirects to the
    ''' invalid-access page. Response.Redirect with a single argument ends the current response, so
    ''' nothing after it runs.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 44) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub
#End Region

#Region " Eventos del Sistema "
    ''' <summary>
    ''' Checks permissions on every request. The rest runs only on first load, and the user name and
    ''' page path are set before Inicializa because the restore, the paging setup and the column
    ''' layout all key on them.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtNombreReporte.Text = Me.Page.Request.Url.AbsolutePath.ToString

            Inicializa()

            ' Both the set box and the container box are passed to
            ' Common_Class.LongitudTextConjunto together with the session company.
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDContenedor)
        End If
    End Sub

    ''' <summary>
    ''' Rebinds with the default sort, so any column sort chosen earlier is dropped.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Passes the clicked column's sort expression, so Conjunto or Historico toggle the direction
    ''' against lblSort.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The grid's data is not kept across postbacks, so after moving to the new page the query runs
    ''' again; it uses the default sort since no expression is passed.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex

        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Builds the footer during binding: the header resets the total to 0, each item and
    ''' alternating item adds its quantity, and the footer receives the row count and the rounded
    ''' total. Both the count and the total cover only the rows bound on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidad.Text = CStr(0)
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                ' The "Total:" caption in cell 2 is written only when quantity column 5 is
                ' visible, but the total is always written into cell 5.
                If e.Item.Cells(5).Visible = True Then
                    e.Item.Cells(2).Text = "Total: "
                End If
                e.Item.Cells(5).Text = CStr(Math.Round(CDbl(txtTotalCantidad.Text), nDECIMALES))
        End Select
    End Sub

    ''' <summary>
    ''' Applies the new paging choice to AllowPaging and rebinds; the saved paging flag is updated
    ''' after the bind only when rows come back.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Switching between current stock and history rebinds from the other source with its default
    ''' sort.
    ''' </summary>
    Private Sub ddlTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlTipo.SelectedIndexChanged
        AplicaFiltro()
    End Sub
#End Region


End Class
