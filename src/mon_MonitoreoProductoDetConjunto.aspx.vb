''' <summary>
''' Shows the transaction rows for one conjunto in the DGDatos grid, taken either from current
''' transactions (TransConjunto_Class) or from history (HistTransConjunto_Class). On the first
''' request, Inicializa copies the query-string filters into text boxes, because every later
''' postback reads its filters from those boxes. The number in txtTipo chooses the data source, and
''' txtIDConjunto is the only filter passed to either query. lblSort holds the last ascending sort
''' column, so that sorting, paging and the paging checkbox can all rebuild the grid through
''' refreshGrid. The permission check runs on every request, before anything else.
''' </summary>
Public Class mon_MonitoreoProductoDetConjunto
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDefinicionAlmacenaje As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDefinicionAlmacenaje As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDConjunto As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtIDGrupoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProd As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoProd As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLinVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDivisionProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDFamiliaProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The values are compared with CInt(txtTipo.Text): TransConjunto is 0 and HistTransConjunto is
    ''' 1. refreshGrid sends 0 to the transaction queries and any other integer to the history
    ''' queries.
    ''' </summary>
    Private Enum Tipo
        TransConjunto
        HistTransConjunto
    End Enum

#Region " Metodos Generador por WebForm_GenerationClass.vb "

    '''
    '''Procedimiento de Historico
    '''
    Private Sub Historico()

        ' The default history load sorts ascending by HTC.IDConjunto. It also writes "IDConjunto"
        ' into lblSort, so a later click on that column's header counts as a repeat and flips the
        ' order to descending.
        Dim HTr As New HistTransConjunto_Class
        Dim Dt As DataSet


        'Campo Ordenamiento
        HTr.CampoOrdena = "HTC.IDConjunto"
        lblSort.Text = "IDConjunto"
        HTr.TipoOrdena = "ASC"
        HTr.IDConjunto = txtIDConjunto.Text.Trim

        ' Selecciona returns the DataSet. Its failure is reported through Err and ErrorStr rather
        ' than by an exception, so Err must be checked before the result is used.
        Dt = HTr.Selecciona()
        If HTr.Err Then
            Common_Class.DisplayError(Me, HTr.ErrorStr, False)
        Else
            '    Grid
            DGDatos.DataSource = Dt

            ' Binding can throw when CurrentPageIndex is past the last page of the new result, for
            ' example after a page change followed by a smaller result. The catch resets to the
            ' first page and binds again, and that second bind is not guarded.
            Try
                ' The paging checkbox is switched on only on the success path, after a query has
                ' returned without Err.
                Me.chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch Ex As Exception
                ' Llego al final de las paginas que se pueden mostrar
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If
        HTr = Nothing
        ' Dt is released only when the query produced one. The grid has already built its items
        ' during DataBind.
        If Not Dt Is Nothing Then
            Dt.Dispose() : Dt = Nothing
        End If

    End Sub

    ''' Procedimiento de Historico con Parámetro para el ordenamiento de las columnas
    Private Sub Historico(ByVal _CampoOrdena As String)
        ' Sort-aware history load. It is called only from refreshGrid(String) with the grid's
        ' SortExpression.
        Dim HTr As New HistTransConjunto_Class
        Dim Dt As DataSet

        'Campo Ordenamiento
        Select Case _CampoOrdena
            ' The four known sort expressions are prefixed with the HTC alias. Any other
            ' expression goes through unchanged as the ORDER column.
            Case Is = "IDConjunto" : HTr.CampoOrdena = "HTC.IDConjunto"
            Case Is = "IDTipoTransaccion" : HTr.CampoOrdena = "HTC.IDTipoTransaccion"
            Case Is = "IDProducto" : HTr.CampoOrdena = "HTC.IDProducto"
            Case Is = "IDUbicacion" : HTr.CampoOrdena = "HTC.IDUbicacion"
            Case Else : HTr.CampoOrdena = _CampoOrdena
        End Select

        ' Sorting on the column stored in lblSort gives DESC and clears lblSort, so a third click
        ' gives ASC again. For example, after a default load lblSort is "IDConjunto": clicking
        ' IDProducto gives ASC and stores "IDProducto", clicking IDProducto again gives DESC and
        ' clears the label, and clicking it once more gives ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            HTr.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            HTr.TipoOrdena = "ASC"
        End If

        'Condiciones Segun Filtros
        HTr.IDConjunto = txtIDConjunto.Text.Trim

        Dt = HTr.Selecciona()
        If HTr.Err Then
            Common_Class.DisplayError(Me, HTr.ErrorStr, False)
        Else
            '    Grid
            DGDatos.DataSource = Dt
            Try
                Me.chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch Ex As Exception
                ' Llego al final de las paginas que se pueden mostrar 
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If
        HTr = Nothing
        If Not Dt Is Nothing Then
            Dt.Dispose() : Dt = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Same flow as Historico, but it queries TransConjunto_Class with the TC alias and uses the
    ''' same default ascending IDConjunto order.
    ''' </summary>
    Private Sub Transaccion()

        Dim Tr As New TransConjunto_Class
        Dim Dt As DataSet


        'Campo Ordenamiento
        Tr.CampoOrdena = "TC.IDConjunto"
        lblSort.Text = "IDConjunto"
        Tr.TipoOrdena = "ASC"
        'Condiciones Segun Filtros

        Tr.IDConjunto = txtIDConjunto.Text.Trim

        Dt = Tr.Selecciona()
        If Tr.Err Then
            Common_Class.DisplayError(Me, Tr.ErrorStr, False)
        Else
            '    Grid
            DGDatos.DataSource = Dt

            Try
                Me.chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch Ex As Exception
                ' Llego al final de las paginas que se pueden mostrar
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If
        Tr = Nothing
        If Not Dt Is Nothing Then
            Dt.Dispose() : Dt = Nothing
        End If

    End Sub

    ''' Procedimiento de Transacción con Parámetro para el ordenamiento de las columnas
    Private Sub Transaccion(ByVal _CampoOrdena As String)
        Dim Tr As New TransConjunto_Class
        Dim Dt As DataSet

        'Campo Ordenamiento
        Select Case _CampoOrdena
            ' Same mapping as the history version, with the TC alias in place of HTC. Unknown
            ' expressions still go through as given.
            Case Is = "IDConjunto" : Tr.CampoOrdena = "TC.IDConjunto"
            Case Is = "IDTipoTransaccion" : Tr.CampoOrdena = "TC.IDTipoTransaccion"
            Case Is = "IDProducto" : Tr.CampoOrdena = "TC.IDProducto"
            Case Is = "IDUbicacion" : Tr.CampoOrdena = "TC.IDUbicacion"
            Case Else : Tr.CampoOrdena = _CampoOrdena
        End Select

        ' Same toggle rule as in Historico, and it shares lblSort with it, because only one source
        ' is shown for each page load.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Tr.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Tr.TipoOrdena = "ASC"
        End If

        'Condiciones Segun Filtros

        Tr.IDConjunto = txtIDConjunto.Text.Trim

        Dt = Tr.Selecciona()
        If Tr.Err Then
            Common_Class.DisplayError(Me, Tr.ErrorStr, False)
        Else
            '    Grid 
            DGDatos.DataSource = Dt
            Try
                Me.chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch Ex As Exception
                ' Llego al final de las paginas que se pueden mostrar 
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

        End If
        Tr = Nothing
        If Not Dt Is Nothing Then
            Dt.Dispose() : Dt = Nothing
        End If
    End Sub

#End Region

#Region " Metodos "
    '''
    ''' Refresca Grid
    '''
    Private Sub refreshGrid()

        ' txtTipo must hold an integer for CInt, so the Tipo query-string parameter decides which
        ' query every refresh uses.
        If CInt(txtTipo.Text) = Tipo.TransConjunto Then
            Transaccion()
        Else
            Historico()
        End If
    End Sub

    '''     Refresca Grid con campos de Ordenamiento
    '''     _CampoOrdena = Campos por los que se Ordena
    '''
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        ' Sorted variant, reached only from the grid's SortCommand. It applies the same source
        ' choice as refreshGrid().
        If CInt(txtTipo.Text) = Tipo.TransConjunto Then
            Transaccion(_CampoOrdena)
        Else
            Historico(_CampoOrdena)
        End If
    End Sub



    '''procedimiento de Inicialización
    Private Sub Inicializa()

        ' Each ID comes from the query string, and its display name is looked up with that class's
        ' readIndex. A key missing from the query string leaves the box empty.
        Me.txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text)
        Me.txtIDCompania.Text = Me.Page.Request.QueryString.Get("IDCompania")
        Me.txtNombreCompania.Text = Compania_Class.readIndex(Me.txtIDCompania.Text)
        Me.txtIDProducto.Text = Me.Page.Request.QueryString.Get("IDProducto")
        ' The product name lookup needs both the company ID and the trimmed product ID, so the
        ' company box must be filled first, which happens two lines above.
        Me.txtNombreProducto.Text = Producto_Class.readIndex(Me.txtIDCompania.Text, Me.txtIDProducto.Text.Trim)
        Me.txtIDTipoProducto.Text = Me.Page.Request.QueryString.Get("IDTipoProducto")
        Me.txtNombreTipoProducto.Text = TipoProducto_Class.readIndex(Me.txtIDTipoProducto.Text)
        Me.txtIDLineaVenta.Text = Me.Page.Request.QueryString.Get("IDLineaVenta")
        Me.txtNombreLineaVenta.Text = EntidadC_Class.readIndex(Me.txtIDLineaVenta.Text, EntidadC_Class.Entidad.CondicionIngreso)
        Me.txtIDDefinicionAlmacenaje.Text = Me.Page.Request.QueryString.Get("IDDefinicionAlmacenaje")
        Me.txtNombreDefinicionAlmacenaje.Text = DefinicionAlmacenaje_Class.readIndex(Me.txtIDDefinicionAlmacenaje.Text)
        ' txtIDConjunto is the filter that all four query methods read, trimmed, on every refresh.
        Me.txtIDConjunto.Text = Me.Page.Request.QueryString.Get("IDConjunto")
        ' These IDs are only stored on the page; no code in this class reads them again.
        Me.txtIDProd.Text = Me.Page.Request.QueryString.Get("IDProd")
        Me.txtIDTipoProd.Text = Me.Page.Request.QueryString.Get("IDTipoProd")
        Me.txtIDDivisionProducto.Text = Me.Page.Request.QueryString.Get("IDDivisionProducto")
        Me.txtIDGrupoProducto.Text = Me.Page.Request.QueryString.Get("IDGrupoProducto")
        Me.txtIDFamiliaProducto.Text = Me.Page.Request.QueryString.Get("IDFamiliaProducto")
        Me.txtIDLinVenta.Text = Me.Page.Request.QueryString.Get("IDLinVenta")
        ' Sets the source choice that refreshGrid reads, so it must be filled before the first
        ' refreshGrid call.
        Me.txtTipo.Text = Me.Page.Request.QueryString.Get("Tipo")
    End Sub

    '''procedimiento que valida los permisos
    Private Sub ValidaPermisos()
        ' On postbacks it first removes a cookie through EliminaCookie. It then checks the user
        ' name and the session "Rol" against the fixed arguments 1, 4 and 43, and redirects to the
        ' invalid-access page if Valida returns false.
        With New Seguridad_Class
            If Me.Page.IsPostBack Then .EliminaCookie(Me.Page)
            If Not .Valida(User.Identity.Name(), Session("Rol"), 1, 4, 43) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End With
    End Sub

    ''' procedimiento de carga
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Control de Accesos
        ValidaPermisos()

        ' Carga Primera vez el Formulario
        If Not Me.Page.IsPostBack Then
            ' The order here matters: Inicializa fills txtTipo and txtIDConjunto, which
            ' refreshGrid needs, and the conjunto box length is set only after that.
            Me.lblUsuario.Text = User.Identity.Name
            ' Inicializacion de Variables
            Inicializa()
            '    Actualiza Grid
            refreshGrid()
            'Longitud en Características del Conjunto
            Common_Class.LongitudTextConjunto(Session("Cia"), Me.txtIDConjunto)
        End If
    End Sub

#End Region

#Region " Eventos del DataGrid "
    ''' <summary>
    ''' The column's SortExpression goes straight to the sorted refresh, where it is either mapped
    ''' to an aliased column or used as given.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index must be set before rebinding. refreshGrid() with no argument reapplies
    ''' the default ascending IDConjunto order and resets lblSort.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after all data items, so Items.Count is final at that point. With paging
    ''' on, it counts only the rows on the current page. Cells 1 and 2 must exist in the footer row.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub


    '''
    ''' Control del DGDatos
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged

        ' AllowPaging follows the checkbox. The grid is then requeried, because rows are not kept
        ' between postbacks.
        If Not Me.chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()

    End Sub

#End Region

End Class
