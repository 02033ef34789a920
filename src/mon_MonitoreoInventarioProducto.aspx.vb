' Lists warehouse inventory by product and quality state in a DataGrid, filtered by warehouse,
' product, quality state and product classification IDs. On the first request, Page_Load checks
' access and Inicializa fills the filters from the query string, binding the grid only when a
' warehouse, product or quality filter is present. Each later postback (filter button, column
' sort, paging, paging toggle, option change) goes through AplicaFiltro, which refreshes display
' names, checks warehouse permission and calls one of the two refreshGrid overloads. txtTipo
' carries the chosen query option (1 to 3) between postbacks and chooses both the query kind and
' the column prefixes used for sorting, while ViewState and lblSort carry the sort state.
Imports System.Web.UI.WebControls

Public Class mon_MonitoreoInventarioProducto
    Inherits System.Web.UI.Page

#Region " TIPOS DE DATOS "
    ''' <summary>
    ''' Values 1 to 3 match the numbers read from txtTipo, so setting rblOpcion from this enum keeps
    ''' the list and txtTipo in step.
    ''' </summary>
    Private Enum Opcion
        TodosProductos = 1
        ProductosSinUbicacionAnden = 2
        ProductosEnUbicacionAnden = 3
    End Enum
#End Region

#Region " WebForm Designer "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds either the last clicked sort expression, the default key list written by
    ''' refreshGrid(), or nothing after a descending sort; the sort overload compares against it to
    ''' decide the direction.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdEstadoCalidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents rblOpcion As System.Web.UI.WebControls.RadioButtonList
    ''' <summary>
    ''' Holds the current option number as text, and both refreshGrid overloads select their query
    ''' from this value rather than from rblOpcion.
    ''' </summary>
    Protected WithEvents txtTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDivisionProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreDivision As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDGrupoProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreGrupo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDFamiliaProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreFamilia As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreLineaVenta As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDivision As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFamilia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLinea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " METODOS Y FUNCIONES "
    ''' <summary>
    ''' Saves each filter under a key built from the page's absolute path plus a suffix, scoped to
    ''' the user name in lblUsuario, so lblUsuario must already be set. The error flag is checked
    ''' once after all writes, so a single message covers any failed write.
    ''' </summary>
    Private Sub EscribeValores()

        Dim VariablesPC As New VariablesPC_Class
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtIDBodega.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDCompania", txtIDCompania.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProductoFiltro", txtIDProducto.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDEstadoCalidadFiltro", txtIDEstadoCalidad.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDTipoProducto", txtIDTipoProducto.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDivisionProducto", txtIDDivisionProducto.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDGrupoProducto", txtIDGrupoProducto.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDFamiliaProducto", txtIDFamiliaProducto.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDLineaVenta", txtIDLineaVenta.Text)
        VariablesPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".Opcion", rblOpcion.SelectedValue)

        If VariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If


    End Sub
    ''' <summary>
    ''' Binds the grid with the current filters and the default sort key list for the chosen option;
    ''' a column sort goes through the other overload instead.
    ''' </summary>
    Private Sub refreshGrid()

        Dim ds As DataSet
        Dim Detalle As New InventarioBodega_Class

        Detalle.CampoOrdena = "IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad"
        ' lblSort gets the default list only while no column sort has been stored, which makes the
        ' next click on any column sort ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Detalle.CampoOrdena

        Detalle.TipoOrdena = "ASC"
        ' ViewState is written only by the sort overload, so these values exist only after the
        ' user has clicked a column header.
        If ViewState("CampoOrdena") IsNot Nothing Then
            Detalle.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Detalle.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' The grid query always uses the session company, not the company shown in txtIDCompania.
        Detalle.IDCompania = CLng(Session("Cia"))

        Detalle.IDUsuario = User.Identity.Name

        ' In VB, comparing a string with Nothing treats Nothing as an empty string, so an empty
        ' box means no filter and leaves the property unset; a filled ID box must hold a number or
        ' CLng and CInt raise an exception.
        If Trim(txtIDBodega.Text) <> Nothing Then Detalle.IDBodega = CLng(txtIDBodega.Text)
        If txtIDProducto.Text <> Nothing Then Detalle.IDProducto = Trim(txtIDProducto.Text)
        If txtIDEstadoCalidad.Text <> Nothing Then Detalle.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper

        If txtIDTipoProducto.Text <> Nothing Then Detalle.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        If txtIDDivisionProducto.Text <> Nothing Then Detalle.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        If txtIDGrupoProducto.Text <> Nothing Then Detalle.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        If txtIDFamiliaProducto.Text <> Nothing Then Detalle.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        If txtIDLineaVenta.Text <> Nothing Then Detalle.IDLineaVenta = CInt(txtIDLineaVenta.Text)

        ' An empty or non-numeric option falls back to option 1 and selects the matching list
        ' item, so the Select Case below always gets a number.
        If Not IsNumeric(txtTipo.Text) Then
            txtTipo.Text = "1"
            rblOpcion.SelectedValue = Opcion.TodosProductos

        End If
        ' Each case replaces CampoOrdena with its option's default key list, so after a column
        ' sort only the stored direction from ViewState reaches the query. Example: after sorting
        ' by IDProducto descending, paging re-queries with the full default list in descending
        ' order.
        Select Case CInt(txtTipo.Text) 'rblOpcion.SelectedValue
            Case 1
                Detalle.CampoOrdena = "IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad"
                ds = Detalle.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadConUbicAnden)

            Case 2
                Detalle.CampoOrdena = "v.IDBodega, v.IDCompania, v.IDProducto, IDEstadoCalidad"
                ds = Detalle.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadSinUbicAnden)

            Case 3
                Detalle.CampoOrdena = "C.IDBodega, C.IDCompania, C.IDProducto, C.IDEstadoCalidad"
                ds = Detalle.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadEnUbicAnden)
        End Select

        ' After this line lblSort holds the default list, which no grid sort expression matches,
        ' so the next column click sorts ascending.
        lblSort.Text = Detalle.CampoOrdena

        ' If txtTipo held a number outside 1 to 3, no query ran and ds stays Nothing.
        If Detalle.Err Then
            Common_Class.DisplayError(Me, Detalle.ErrorStr)
        Else
            DGDatos.DataSource = ds
            ' DataBind throws when CurrentPageIndex is past the last page of the new result, such
            ' as after a filter shrinks the row count; the catch rebinds from the first page.
            Try
                rblOpcion.Enabled = True
                chkPaginacion.Enabled = True

                Me.DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' Rebinding with no source clears an empty grid whichever path ran before.
                If Me.DGDatos.Items.Count <= 0 Then
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        Detalle = Nothing
        ' The grid has already copied its rows during DataBind, so the DataSet can be released
        ' here.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sorts by the grid column named in the sort expression, mapping it to the table alias that
    ''' the chosen option's query uses (IB, v or C). Option 2 uses unprefixed names for the product
    ''' and quality columns. An unknown expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim ds As DataSet
        Dim Detalle As New InventarioBodega_Class

        Select Case _CampoOrdena

            Case "IDBodega"
                Select Case CInt(txtTipo.Text)
                    Case 1
                        Detalle.CampoOrdena = "IB.IDBodega"
                    Case 2
                        Detalle.CampoOrdena = "v.IDBodega"
                    Case 3
                        Detalle.CampoOrdena = "C.IDBodega"
                End Select
            Case "NombreB"
                Detalle.CampoOrdena = "B.Nombre"
            Case "IDProducto"
                Select Case CInt(txtTipo.Text)
                    Case 1
                        Detalle.CampoOrdena = "IB.IDProducto"
                    Case 2
                        Detalle.CampoOrdena = "v.IDProducto"
                    Case 3
                        Detalle.CampoOrdena = "C.IDProducto"
                End Select
            Case "Producto"
                Select Case CInt(txtTipo.Text)
                    Case 1
                        Detalle.CampoOrdena = "P.Nombre"
                    Case 2
                        Detalle.CampoOrdena = "NombreP"
                    Case 3
                        Detalle.CampoOrdena = "P.Nombre"
                End Select
            Case "IDEstadoCalidad"
                Select Case CInt(txtTipo.Text)
                    Case 1
                        Detalle.CampoOrdena = "IB.IDEstadoCalidad"
                    Case 2
                        Detalle.CampoOrdena = "IDEstadoCalidad"
                    Case 3
                        Detalle.CampoOrdena = "C.IDEstadoCalidad"
                End Select
            Case "EstadoCalidad"
                Select Case CInt(txtTipo.Text)
                    Case 1
                        Detalle.CampoOrdena = "EC.Nombre"
                    Case 2
                        Detalle.CampoOrdena = "NombreEC"
                    Case 3
                        Detalle.CampoOrdena = "EC.Nombre"
                End Select
            Case Else
                Detalle.CampoOrdena = _CampoOrdena
        End Select

        ' Toggles direction per column. Example: clicking IDProducto with lblSort empty sorts
        ' ascending and stores IDProducto in lblSort; clicking it again matches, sorts descending
        ' and clears lblSort; a third click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Detalle.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Detalle.TipoOrdena = "ASC"
        End If
        ' Stores the mapped column name, not the grid expression, so refreshGrid() can reuse the
        ' direction on later postbacks.
        ViewState("CampoOrdena") = Detalle.CampoOrdena
        ViewState("TipoOrdena") = Detalle.TipoOrdena


        Detalle.IDCompania = CLng(Session("Cia"))
        Detalle.IDUsuario = User.Identity.Name


        ' Same filter rules as the other overload: empty boxes add no filter and filled ID boxes
        ' must be numeric.
        If txtIDBodega.Text.Trim <> Nothing Then Detalle.IDBodega = CLng(txtIDBodega.Text)
        If txtIDProducto.Text <> Nothing Then Detalle.IDProducto = Trim(txtIDProducto.Text)
        If txtIDEstadoCalidad.Text <> Nothing Then Detalle.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper

        If txtIDTipoProducto.Text <> Nothing Then Detalle.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        If txtIDDivisionProducto.Text <> Nothing Then Detalle.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        If txtIDGrupoProducto.Text <> Nothing Then Detalle.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        If txtIDFamiliaProducto.Text <> Nothing Then Detalle.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        If txtIDLineaVenta.Text <> Nothing Then Detalle.IDLineaVenta = CInt(txtIDLineaVenta.Text)

        ' Unlike refreshGrid(), CampoOrdena is not reset here, so the mapped column reaches the
        ' query; txtTipo must already be numeric because this overload does not default it.
        Select Case CInt(txtTipo.Text)
            Case 1
                ds = Detalle.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadConUbicAnden)

            Case 2
                ds = Detalle.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadSinUbicAnden)

            Case 3
                ds = Detalle.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadEnUbicAnden)
        End Select


        If Detalle.Err Then
            Common_Class.DisplayError(Me, Detalle.ErrorStr)
        Else
            DGDatos.DataSource = ds
            Try
                rblOpcion.Enabled = True
                chkPaginacion.Enabled = True

                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count <= 0 Then
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        Detalle = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Runs on every postback that rebinds the grid. A warehouse ID is checked for permission
    ''' before anything is queried; product and quality names are refreshed whether or not that
    ''' check passes.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        Dim Err As String

        If Trim(txtIDBodega.Text) <> Nothing Then
            Err = ValidaPermisoBodega(txtIDBodega.Text, Session("Cia"), User.Identity.Name)

            If Err = Nothing Then
                txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            End If
        Else
            ' Without a warehouse filter there is nothing to check, so Err is cleared and the grid
            ' is refreshed for all permitted warehouses.
            Err = Nothing
            txtNombreBodega.Text = Nothing
        End If

        If txtIDProducto.Text <> Nothing Then
            ' The product name lookup uses the company shown in txtIDCompania, while the grid
            ' query uses the session company.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, Trim(txtIDProducto.Text))
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDEstadoCalidad.Text <> Nothing Then
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            txtNombreEstadoCalidad.Text = Nothing
        End If

        ' A failed warehouse check clears the grid and shows the message instead of querying, so
        ' no rows are shown from a warehouse the user may not see.
        If Err = Nothing Then
            ' A missing sort expression means a filter, paging or option postback, which keeps the
            ' default key list; a grid header click passes its expression to the sorting overload.
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
            Common_Class.DisplayError(Me, Err)
        End If
    End Sub
    ''' <summary>
    ''' Reads stored filter values back into the boxes, using the page path and the user in
    ''' lblUsuario as the key, so it must run after lblUsuario is set.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim Variablespc As New VariablesPC_Class
        txtIDBodega.Text = Variablespc.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        txtIDTipoProducto.Text = Variablespc.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDTipoProducto")
        txtIDDivisionProducto.Text = Variablespc.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDivisionProducto")
        txtIDGrupoProducto.Text = Variablespc.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDGrupoProducto")
        txtIDFamiliaProducto.Text = Variablespc.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDFamiliaProducto")
        txtIDLineaVenta.Text = Variablespc.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDLinVenta")
        txtIDProducto.Text = Variablespc.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDProd")

        Variablespc = Nothing
    End Sub
    Private Sub Inicializa()
        ' txtTipo takes the list's initial selection here. When Tipo selects an option further
        ' down, txtTipo is updated to match it.
        txtTipo.Text = rblOpcion.SelectedValue

        Dim Err As String = Nothing

        ' Each filter is preset from a query-string parameter, and its display name is looked up
        ' only when a value is present.
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        If Trim(txtIDBodega.Text) <> Nothing Then
            Err = ValidaPermisoBodega(txtIDBodega.Text, Session("Cia"), User.Identity.Name)

            If Err = Nothing Then
                txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            End If
        End If

        ' Without an IDCompania parameter the company falls back to the session's company ID and
        ' description.
        txtIDCompania.Text = Me.Page.Request.QueryString.Get("IDCompania")
        If txtIDCompania.Text <> Nothing Then
            txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        Else
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
        End If

        txtIDProducto.Text = Me.Page.Request.QueryString.Get("IDProd")
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        txtIDEstadoCalidad.Text = Me.Page.Request.QueryString.Get("IDEdoCalidad")
        If txtIDEstadoCalidad.Text <> Nothing Then
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            txtNombreEstadoCalidad.Text = Nothing
        End If

        ' A missing Tipo converts to 0, giving index -1 and no selection, so txtTipo keeps the
        ' value set at the top. Example: Tipo=3 selects the third item and copies its value into
        ' txtTipo.
        rblOpcion.SelectedIndex = CInt(Me.Page.Request.QueryString.Get("Tipo")) - 1
        If rblOpcion.SelectedIndex >= 0 Then txtTipo.Text = rblOpcion.SelectedValue
        ' On the first request the grid is bound only when a warehouse, product or quality filter
        ' arrived; otherwise the page opens empty until the user applies a filter.
        If txtIDBodega.Text <> Nothing Or txtIDProducto.Text <> Nothing Or txtIDEstadoCalidad.Text <> Nothing Then
            If Err = Nothing Then
                refreshGrid()
            Else
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
                Common_Class.DisplayError(Me, Err)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on every request before any data is read. If the check fails, the user is redirected to
    ''' the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Not Seguridad.Valida(Me.User.Identity.Name, Session("Rol"), 1, 4, 42) Then
            Me.Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub
#End Region

#Region " PROCEDIMIENTOS DE EVENTOS "
    ''' <summary>
    ''' Access is validated on every request, while lblUsuario and the filters are set only on the
    ''' first request; on postbacks they keep their values from view state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        If Me.Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' The clicked column's SortExpression goes to the sorting overload through AplicaFiltro, so
    ''' filters and warehouse permission are checked again.
    ''' </summary>
    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub
    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page is bound through refreshGrid(), which keeps the last column sort, because no
        ' sort expression is passed here.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' Switches grid paging to match the checkbox, then rebinds so the change shows at once.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' txtTipo is updated before rebinding because the refreshGrid overloads read the option from
    ''' it; the rebind uses the new option's default sort.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        txtTipo.Text = rblOpcion.SelectedValue
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count here is the number of rows on the
    ''' current page, not the total when paging is on.
    ''' </summary>
    Private Sub dgDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub
#End Region

End Class
