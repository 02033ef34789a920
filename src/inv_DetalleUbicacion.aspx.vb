' Lists inventory locations in the DGDatos grid. The rows are filtered by values saved for the
' current user under the inventory monitoring page, and by an inventory-state code taken from the
' query string. On the first request Page_Load checks permissions, fills the hidden text boxes
' through Inicializa and ObtieneValores, and binds through refreshGrid. Sorting, paging and the
' paging checkbox rebind through one of the two refreshGrid overloads. The column-sort overload
' saves the sort field and direction in ViewState, and the no-argument overload reuses them. The
' state code chooses the status list sent to the query, the query option, and which of grid
' columns 17 to 20 are shown.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class inv_DetalleUbicacion
    Inherits System.Web.UI.Page

#Region " Variables"
    ''' <summary>
    ''' The underlying integer values are what reach the query. Concatenating a member with &amp;
    ''' produces its number, so ObtieneListaEstadoInventario builds lists such as "2,6" from these
    ''' members.
    ''' </summary>
    Public Enum EstadoInventario
        SinContar = -1
        Todas = 0
        PrimerConteo = 1
        SegundoConteo = 2
        TercerConteo = 3
        CuartoConteo = 4
        PrimerConteoEnProceso = 5
        SegundoConteoEnProceso = 6
        TercerConteoEnProceso = 7
        CuartoConteoEnProceso = 8
        Inventariada = 10
        EnProcesoAjuste = 11
        Ajustada = 12
    End Enum

    ''' <summary>
    ''' Both values are always sent together as the usage filter, giving the list "1,2".
    ''' </summary>
    Private Enum UsoUbicacion
        AlmacenGeneral = 1
        SurtidoFijo = 2
    End Enum
#End Region

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración. 
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " Private Sub vistaGrid"
    ''' <summary>
    ''' Every call first shows all four columns 17 to 20 and then hides those after the selected
    ''' count. State 1 leaves only column 17, state 2 leaves 17 and 18, and state 3 leaves 17 to 19.
    ''' State 4, and any other value such as 0, -1 or 10, leaves all four visible. The reset at the
    ''' start is needed because the grid's column visibility persists across postbacks.
    ''' </summary>
    Private Sub vistaGrid(ByVal iEstadoInventario As Integer)
        Dim iColumna As Integer
        For iColumna = 17 To 20
            DGDatos.Columns(iColumna).Visible = True
        Next
        Select Case iEstadoInventario
            Case EstadoInventario.PrimerConteo
                DGDatos.Columns(18).Visible = False
                DGDatos.Columns(19).Visible = False
                DGDatos.Columns(20).Visible = False
            Case EstadoInventario.SegundoConteo
                DGDatos.Columns(19).Visible = False
                DGDatos.Columns(20).Visible = False
            Case EstadoInventario.TercerConteo
                DGDatos.Columns(20).Visible = False
            Case EstadoInventario.CuartoConteo
        End Select
    End Sub
#End Region

#Region " Private Sub refreshGrid"
    ''' <summary>
    ''' Rebinds with the sort remembered in ViewState, or with the default bodega/ubicacion
    ''' ascending order if no header sort has happened yet. Page_Load, paging and the paging
    ''' checkbox all call this overload.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objUbicacionInventario As New UbicacionInventario_Class
        Dim dstDatos As DataSet
        objUbicacionInventario.CampoOrdena = "U.IDBodega, U.IDUbicacion"
        ' lblSort is given the default field only before any header sort exists. The column-sort
        ' overload compares against it to decide the direction.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objUbicacionInventario.CampoOrdena
        objUbicacionInventario.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objUbicacionInventario.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objUbicacionInventario.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' txtIDBodega and txtIDEstadoInventario must hold numbers. CLng and CInt throw on empty or
        ' non-numeric text, while the optional filters below are skipped when empty.
        objUbicacionInventario.IDBodega = CLng(txtIDBodega.Text)
        objUbicacionInventario.ListaEstadoInventario = ObtieneListaEstadoInventario(CInt(txtIDEstadoInventario.Text))
        ' In VB a string compared with Nothing also matches "", so an empty text box adds no
        ' filter.
        If txtIDUbicacion.Text <> Nothing Then objUbicacionInventario.IDUbicacion = CLng(txtIDUbicacion.Text)
        If txtIDNave.Text <> Nothing Then objUbicacionInventario.IDNave = CLng(txtIDNave.Text)
        If txtIDArea.Text <> Nothing Then objUbicacionInventario.IDArea = CLng(txtIDArea.Text)
        If txtIDSector.Text <> Nothing Then objUbicacionInventario.IDSector = CLng(txtIDSector.Text)
        ' The aisle filter is read again from the user's stored values on each refresh rather than
        ' from txtIDPasillo, and it is trimmed before use.
        Dim sIDPasillo As String = ObtieneIDPasillo()
        If sIDPasillo <> Nothing Then objUbicacionInventario.IDPasillo = sIDPasillo.Trim
        If txtIDLado.Text <> Nothing Then objUbicacionInventario.IDLado = CInt(txtIDLado.Text.Trim)
        objUbicacionInventario.ListaUsoUbicacion = UsoUbicacion.AlmacenGeneral & "," & UsoUbicacion.SurtidoFijo
        ' Todas, CuartoConteo, Inventariada and Ajustada all use the fourth-count query, and
        ' SinContar uses the uncounted query. Any other code, such as 5, matches no case and
        ' leaves dstDatos as Nothing.
        Select Case CInt(txtIDEstadoInventario.Text)
            Case EstadoInventario.Todas
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.PrimerConteo
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo1)
            Case EstadoInventario.SegundoConteo
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo2)
            Case EstadoInventario.TercerConteo
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo3)
            Case EstadoInventario.CuartoConteo
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.Inventariada
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.Ajustada
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.SinContar
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.SinInventario)
        End Select
        ' When the query object's Err flag is set, its ErrorStr is displayed and the grid keeps
        ' its previous binding.
        If objUbicacionInventario.Err Then
            Common_Class.DisplayError(Me, objUbicacionInventario.ErrorStr, False)
        Else
            DGDatos.DataSource = dstDatos
            ' DataBind can throw when CurrentPageIndex is past the new page count, for example
            ' after a filter shrinks the result. The catch retries from page 0, and if that second
            ' bind also throws the exception leaves the method after the Finally block runs.
            Try
                chkPaginacion.Enabled = True
                vistaGrid(CInt(txtIDEstadoInventario.Text))
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                vistaGrid(CInt(txtIDEstadoInventario.Text))
                DGDatos.DataBind()
            Finally
                ' The stored paging preference is written only when rows were bound. An empty
                ' result is rebound to Nothing so that no stale rows remain.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objUbicacionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. _CampoOrdena is the column's SortExpression, and the known names are
    ''' mapped to U.-qualified fields. Any other value is accepted only if it exactly matches some
    ''' column's SortExpression; otherwise the default order is used.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objUbicacionInventario As New UbicacionInventario_Class
        Dim dstDatos As DataSet
        Select Case _CampoOrdena
            Case "IDBodega"
                objUbicacionInventario.CampoOrdena = "U.IDBodega"
            Case "IDUbicacion"
                objUbicacionInventario.CampoOrdena = "U.IDUbicacion"
            Case "IDNave"
                objUbicacionInventario.CampoOrdena = "U.IDNave"
            Case "IDArea"
                objUbicacionInventario.CampoOrdena = "U.IDArea"
            Case "IDSector"
                objUbicacionInventario.CampoOrdena = "U.IDSector"
            Case "IDPasillo"
                objUbicacionInventario.CampoOrdena = "U.IDPasillo"
            Case "IDLado"
                objUbicacionInventario.CampoOrdena = "U.IDLado"
            Case "IDUsoUbicacion"
                objUbicacionInventario.CampoOrdena = "U.IDUsoUbicacion"
            Case "IDTipoUbicacion"
                objUbicacionInventario.CampoOrdena = "U.IDTipoUbicacion"
            Case "IDEstadoUbicacion"
                objUbicacionInventario.CampoOrdena = "U.IDEstadoUbicacion"
            Case Else
                If EsCampoOrdenaDeColumna(_CampoOrdena) Then
                    objUbicacionInventario.CampoOrdena = _CampoOrdena
                Else
                    objUbicacionInventario.CampoOrdena = "U.IDBodega, U.IDUbicacion"
                End If
        End Select
        ' lblSort holds the raw expression of the last ascending click. For example, clicking
        ' IDNave once sorts ASC and stores "IDNave". A second click matches it, so the sort
        ' becomes DESC and the label is cleared. A third click therefore sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objUbicacionInventario.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objUbicacionInventario.TipoOrdena = "ASC"
        End If
        ' The mapped field and direction are saved here, not the raw expression. Later no-argument
        ' refreshes from paging or the checkbox then keep this sort.
        ViewState("CampoOrdena") = objUbicacionInventario.CampoOrdena
        ViewState("TipoOrdena") = objUbicacionInventario.TipoOrdena
        objUbicacionInventario.IDBodega = CLng(txtIDBodega.Text)
        objUbicacionInventario.ListaEstadoInventario = ObtieneListaEstadoInventario(CInt(txtIDEstadoInventario.Text))
        If txtIDUbicacion.Text <> Nothing Then objUbicacionInventario.IDUbicacion = CLng(txtIDUbicacion.Text)
        If txtIDNave.Text <> Nothing Then objUbicacionInventario.IDNave = CLng(txtIDNave.Text)
        If txtIDArea.Text <> Nothing Then objUbicacionInventario.IDArea = CLng(txtIDArea.Text)
        If txtIDSector.Text <> Nothing Then objUbicacionInventario.IDSector = CLng(txtIDSector.Text)
        Dim sIDPasillo As String = ObtieneIDPasillo()
        If sIDPasillo <> Nothing Then objUbicacionInventario.IDPasillo = sIDPasillo.Trim
        If txtIDLado.Text <> Nothing Then objUbicacionInventario.IDLado = CInt(txtIDLado.Text.Trim)
        objUbicacionInventario.ListaUsoUbicacion = UsoUbicacion.AlmacenGeneral & "," & UsoUbicacion.SurtidoFijo
        Select Case CInt(txtIDEstadoInventario.Text)
            Case EstadoInventario.Todas
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.PrimerConteo
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo1)
            Case EstadoInventario.SegundoConteo
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo2)
            Case EstadoInventario.TercerConteo
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo3)
            Case EstadoInventario.CuartoConteo
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.Inventariada
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.Ajustada
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.InventarioConteo4)
            Case EstadoInventario.SinContar
                dstDatos = objUbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.SinInventario)
        End Select
        If objUbicacionInventario.Err Then
            Common_Class.DisplayError(Me, objUbicacionInventario.ErrorStr, False)
        Else
            DGDatos.DataSource = dstDatos
            ' The same page-index recovery as the no-argument refresh: an out-of-range
            ' CurrentPageIndex makes DataBind throw, and the catch retries from page 0.
            Try
                chkPaginacion.Enabled = True
                vistaGrid(CInt(txtIDEstadoInventario.Text))
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                vistaGrid(CInt(txtIDEstadoInventario.Text))
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objUbicacionInventario = Nothing
    End Sub
#End Region

#Region " Private Sub ObtieneValores"
    ''' <summary>
    ''' Fills the hidden filter boxes from values stored for the user in lblUsuario. Each key is the
    ''' monitoring page path followed by a field name. lblUsuario must already be set, which
    ''' Page_Load ensures before calling Inicializa. The state code alone comes from the query
    ''' string.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim objVariablesPC As New VariablesPC_Class
        txtIDBodega.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDBodega")
        txtIDCompania.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDCompania")
        txtIDEstadoInventario.Text = Me.Page.Request.QueryString.Get("IDEstadoInventario")
        txtIDNave.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDNave")
        txtIDArea.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDArea")
        txtIDSector.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDSector")
        txtIDPasillo.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDPasillo")
        txtIDLado.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDLado")
        txtIDUbicacion.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDUbicacion")
        txtTipoInventario.Text = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.TipoInventario")
        objVariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' Returns the same stored aisle value that ObtieneValores puts into txtIDPasillo, reading it
    ''' fresh on each call.
    ''' </summary>
    Private Function ObtieneIDPasillo() As String
        Dim objVariablesPC As New VariablesPC_Class
        Dim sIDPasillo As String = objVariablesPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDPasillo")
        objVariablesPC = Nothing
        Return sIDPasillo
    End Function

    ''' <summary>
    ''' Pairs each count state with its in-process state, and Ajustada with EnProcesoAjuste. For
    ''' example, 2 gives "2,6", 12 gives "11,12" and 10 gives "10". Todas (0), SinContar (-1) and
    ''' unlisted codes give an empty string.
    ''' </summary>
    Private Function ObtieneListaEstadoInventario(ByVal iEstadoInventario As Integer) As String
        Select Case iEstadoInventario
            Case EstadoInventario.PrimerConteo
                Return EstadoInventario.PrimerConteo & "," & EstadoInventario.PrimerConteoEnProceso
            Case EstadoInventario.SegundoConteo
                Return EstadoInventario.SegundoConteo & "," & EstadoInventario.SegundoConteoEnProceso
            Case EstadoInventario.TercerConteo
                Return EstadoInventario.TercerConteo & "," & EstadoInventario.TercerConteoEnProceso
            Case EstadoInventario.CuartoConteo
                Return EstadoInventario.CuartoConteo & "," & EstadoInventario.CuartoConteoEnProceso
            Case EstadoInventario.Inventariada
                Return CStr(EstadoInventario.Inventariada)
            Case EstadoInventario.Ajustada
                Return EstadoInventario.EnProcesoAjuste & "," & EstadoInventario.Ajustada
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' Matching is exact and case-sensitive against each column's SortExpression, and an empty or
    ''' null expression never matches.
    ''' </summary>
    Private Function EsCampoOrdenaDeColumna(ByVal _CampoOrdena As String) As Boolean
        If String.IsNullOrEmpty(_CampoOrdena) Then Return False
        For Each objColumna As DataGridColumn In DGDatos.Columns
            If objColumna.SortExpression = _CampoOrdena Then Return True
        Next
        Return False
    End Function
#End Region

#Region " Private Sub InicializaPaginacion"
    ''' <summary>
    ''' IniciaPaginacion receives the user, page path and checkbox. Grid paging is then made to
    ''' follow the checkbox, so this must run before the first bind.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
#End Region

#Region " Private Sub Inicializa"
    ''' <summary>
    ''' The order matters. ObtieneValores must fill txtIDBodega and txtIDCompania before their names
    ''' are looked up, and the state code must be normalised before it is turned into a status list.
    ''' </summary>
    Private Sub Inicializa()
        InicializaPaginacion()
        ObtieneValores()
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        txtIDEstadoInventario.Text = Me.Page.Request.QueryString.Get("IDEstadoInventario")
        If txtIDEstadoInventario.Text <> Nothing AndAlso CDbl(txtIDEstadoInventario.Text) > 0 Then
            txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoInventario.Text), EntidadC_Class.Entidad.EstadoInventario)
        ElseIf txtIDEstadoInventario.Text <> Nothing AndAlso CDbl(txtIDEstadoInventario.Text) = 0 Then
            txtNombreEstadoInventario.Text = "Todos los estados"
        Else
            txtNombreEstadoInventario.Text = "Sin contar"
            ' A missing query value becomes "-1", so later CInt calls and refreshGrid select the
            ' uncounted query. For example, no IDEstadoInventario gives "-1" and an empty status
            ' list.
            If txtIDEstadoInventario.Text = Nothing Then txtIDEstadoInventario.Text = CStr(CInt(EstadoInventario.SinContar))
        End If
        txtListaEstadoInventario.Text = ObtieneListaEstadoInventario(CInt(txtIDEstadoInventario.Text))
    End Sub
#End Region

#Region " Private Sub ValidaPermisos"
    ''' <summary>
    ''' Runs on every request, postbacks included, before any grid work. On a postback the security
    ''' cookie is deleted first. A failed check for the user name and the session role redirects to
    ''' the invalid-access page, and a missing Rol converts to 0 through CInt.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If
        If objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 38) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeguridad = Nothing
    End Sub
#End Region

#Region " Private Sub Page_Load"
    ''' <summary>
    ''' Only the first request initialises and binds. Postbacks rely on the grid's view state, and
    ''' their event handlers call refreshGrid themselves.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid()
        End If
    End Sub
#End Region

#Region " Private Sub DGDatos_SortCommand1"
    ''' <summary>
    ''' The header's SortExpression goes to the overload that maps it, toggles the direction and
    ''' saves the result in ViewState.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
#End Region

#Region " Private Sub DGDatos_PageIndexChanged"
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The page index is set before rebinding. The rebind keeps the last column sort, so paging
        ' keeps any header sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
#End Region

#Region " Private Sub DGDatos_ItemDataBound"
    ''' <summary>
    ''' The footer is created after the data rows, so Items.Count here is the number of rows on the
    ''' current page. With paging on, that is not the full result size.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(2).Text = "Registros:"
                e.Item.Cells(3).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
#End Region

#Region " Private Sub chkPaginacion_CheckedChanged"
    ''' <summary>
    ''' Paging is switched on the grid before rebinding. The rebind then saves the new checkbox
    ''' state through EscribePaginacion when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub
#End Region

End Class
