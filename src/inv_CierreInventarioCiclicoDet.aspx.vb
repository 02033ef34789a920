' Web Forms page for one warehouse location named in the query string. It lists, per product, the
' counted stock, the system stock and their difference for a cyclic inventory, and proposes an
' adjustment action for each row. On first load it checks permissions, fills the header fields
' from the query string and a location lookup, then binds the grid. Sorting, paging and the paging
' checkbox rebind through refreshGrid. Every data row passes through DGDatosCalculoCeldas during
' binding, and rows with a zero difference not yet at status 12 are sent to the inventory close
' right then, so each bind can write to the inventory.
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class inv_CierreInventarioCiclicoDet
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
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

#End Region

#Region " Globales "
    ''' <summary>
    ''' Ordinal values 0 to 4 follow the same order and labels as the action codes
    ''' DGDatosCalculoCeldas writes into cell 11.
    ''' </summary>
    Private Enum TipoAccion
        NingunaAccion
        AjusteMenos
        AjusteCero
        AjusteMas
        CreacionPallet
    End Enum
#End Region

#Region " Metodos "
    ''' <summary>
    ''' Filters the query by the header's warehouse and location and asks for the
    ''' system-versus-cycle-count difference for the header's entry type. On a query error the grid
    ''' keeps whatever it showed before. Binding raises ItemDataBound for each row, which is where
    ''' the per-row classification and closing happen.
    ''' </summary>
    Private Sub Grid(ByVal _UbicacionProductoInventarioSis As UbicacionProductoInventarioSis_Class)
        _UbicacionProductoInventarioSis.IDBodega = txtIDBodega.Text.Trim
        _UbicacionProductoInventarioSis.IDUbicacion = txtIDUbicacion.Text.Trim
        Dim ds As DataSet = _UbicacionProductoInventarioSis.Selecciona(UbicacionProductoInventarioSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclico, txtIDTipoIngreso.Text)

        If _UbicacionProductoInventarioSis.Err Then
            Common_Class.DisplayError(Me, _UbicacionProductoInventarioSis.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                ' Checkbox is enabled only once a query has succeeded.
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As System.Exception 'Si datos me lanza System.Web.HttpException, obligo a volver a la primera página
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                'Si no tiene ítems, enlazo vacio (Para tener el cuadro vacio)
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebinds with the stored sort. If none is stored, it uses IDCompania, IDProducto ascending
    ''' and copies that text into lblSort. That text matches no single column, so the first click on
    ''' any header sorts ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim UbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class
        UbicacionProductoInventarioSis.CampoOrdena = "IDCompania, IDProducto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = UbicacionProductoInventarioSis.CampoOrdena
        UbicacionProductoInventarioSis.TipoOrdena = "ASC"
        ' A stored column sort overrides the default, so paging and the paging checkbox keep the
        ' user's order.
        If ViewState("CampoOrdena") IsNot Nothing Then
            UbicacionProductoInventarioSis.CampoOrdena = CStr(ViewState("CampoOrdena"))
            UbicacionProductoInventarioSis.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(UbicacionProductoInventarioSis)
        UbicacionProductoInventarioSis = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim UbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class

        Select Case _CampoOrdena
            Case "IDProducto"
                UbicacionProductoInventarioSis.CampoOrdena = "IDProducto"
            Case Else
                UbicacionProductoInventarioSis.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column toggles direction. For example, clicking IDProducto three times
        ' gives ASC (lblSort becomes "IDProducto"), then DESC (lblSort cleared), then ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            UbicacionProductoInventarioSis.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            UbicacionProductoInventarioSis.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless refreshGrid reuses this column and direction on later
        ' postbacks.
        ViewState("CampoOrdena") = UbicacionProductoInventarioSis.CampoOrdena
        ViewState("TipoOrdena") = UbicacionProductoInventarioSis.TipoOrdena

        Grid(UbicacionProductoInventarioSis)
        UbicacionProductoInventarioSis = Nothing
    End Sub

    ''' <summary>
    ''' Loads the location by warehouse and location id and shows its use, type, layout position and
    ''' capacity, resolving names through EntidadC_Class. CLng throws if txtIDBodega is empty or not
    ''' numeric. On a lookup error the fields keep their previous text.
    ''' </summary>
    Private Sub Ubicacion()
        Dim _Ubicacion As New Ubicacion_Class
        _Ubicacion.IDBodega = CLng(txtIDBodega.Text)
        _Ubicacion.IDUbicacion = txtIDUbicacion.Text
        _Ubicacion.SeleccionaProceso()

        If Not _Ubicacion.Err Then
            txtIDUsoUbicacion.Text = _Ubicacion.IDUsoUbicacion
            txtNombreUsoUbicacion.Text = EntidadC_Class.readIndex(txtIDUsoUbicacion.Text, EntidadC_Class.Entidad.UsoUbicacion)
            txtIDTipoUbicacion.Text = _Ubicacion.IDTipoUbicacion
            txtNombreTipoUbicacion.Text = EntidadC_Class.readIndex(txtIDTipoUbicacion.Text, EntidadC_Class.Entidad.TipoUbicacion)
            txtIDNaveU.Text = _Ubicacion.IDNave
            txtIDAreaU.Text = _Ubicacion.IDArea
            txtIDSectorU.Text = _Ubicacion.IDSector
            txtIDPasilloU.Text = _Ubicacion.IDPasillo
            txtIDLadoU.Text = _Ubicacion.IDLado
            txtPosX.Text = _Ubicacion.PosX
            txtPosY.Text = _Ubicacion.PosY
            txtCapacidad.Text = _Ubicacion.Capacidad
        Else
            Common_Class.DisplayError(Me, _Ubicacion.ErrorStr, False)
        End If

        _Ubicacion = Nothing
    End Sub

#End Region

#Region "Eventos Celdas"
    ''' <summary>
    ''' Reads the row by fixed cell positions: 0 is the product, 8 the pallet, 9 the supplier lot,
    ''' 10 the expiry date and 11 the action code. It is called only for zero-difference rows after
    ''' cell 11 was set to 0, so Existencia is always 0 here. The implicit text conversions throw on
    ''' non-numeric cells.
    ''' </summary>
    Private Sub CierraInventarioCiclicoPorUbicacionProducto(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        Dim Inventario As New Inventario_Class
        Dim IDBodega As Long = txtIDBodega.Text
        Dim IDCompania As Long = txtIDCompania.Text
        Dim Usuario As String = User.Identity.Name
        Dim Rol As Integer = Session("Rol")
        Dim IDTipoIngreso As Integer = txtIDTipoIngreso.Text
        Dim IDOrigen As String = txtIDOrigen.Text.Trim
        Dim IDUbicacion As Long = txtIDUbicacion.Text
        Dim IDProducto As String = e.Item.Cells(0).Text.Trim
        Dim Existencia As Integer = e.Item.Cells(11).Text
        ' DataGrid renders an empty cell as "&nbsp;", so that text means no value.
        Dim NumeroPallet As String = IIf(e.Item.Cells(8).Text = "&nbsp;", Nothing, e.Item.Cells(8).Text)
        Dim LoteProveedor As String = IIf(e.Item.Cells(9).Text = "&nbsp;", Nothing, e.Item.Cells(9).Text)
        ' An empty cell yields Nothing, which converts to Date's default value. A filled cell is
        ' parsed as a date and throws if it cannot be.
        Dim FechaVencimiento As Date = IIf(e.Item.Cells(10).Text = "&nbsp;", Nothing, e.Item.Cells(10).Text)

        Inventario.CierraInventarioCiclicoPorUbicacionProducto(IDBodega, IDCompania, Usuario, Rol, IDTipoIngreso, IDOrigen, IDUbicacion, IDProducto, Existencia, NumeroPallet, LoteProveedor, FechaVencimiento, Nothing, Nothing, Date.MinValue)

        ' Success changes only the rendered status and description cells of this row.
        If Not Inventario.Err Then
            e.Item.Cells(3).Text = "12" 'Ajuste IC Pickeado correctamente
            e.Item.Cells(4).Text = "Ajuste inventario terminado"
        Else
            Common_Class.DisplayError(Me, Inventario.ErrorStr, False)
        End If

        Inventario = Nothing
    End Sub
#End Region

#Region " Eventos Grilla"
    ''' <summary>
    ''' Runs on every bind; rows with no difference are closed only while their status is not
    ''' already 12.
    ''' </summary>
    Private Sub DGDatosCalculoCeldas(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Cells 5, 6 and 7 are converted from their display text. An empty cell ("&nbsp;") or
        ' non-numeric text throws during binding.
        Dim ex As Double = e.Item.Cells(5).Text
        Dim sis As Double = e.Item.Cells(6).Text
        Dim dif As Double = e.Item.Cells(7).Text

        ' The action code depends on the sign of dif and on whether both ex and sis are positive.
        ' For example, ex=3, sis=5, dif=2 gives 1 "Ajuste a menos". ex=0, sis=5, dif=5 gives 2.
        ' ex=6, sis=2, dif=-4 gives 3. sis=0, dif=-4 gives 4.
        If dif = 0 Then
            e.Item.Cells(11).Text = 0
            e.Item.Cells(12).Text = "Ninguna acción"
            ' The status check keeps a row that already reads 12 from being closed again on each
            ' rebind.
            If e.Item.Cells(3).Text.Trim <> "12" Then
                CierraInventarioCiclicoPorUbicacionProducto(e)
            End If
        ElseIf dif > 0 Then
            If ex > 0 And sis > 0 Then
                e.Item.Cells(11).Text = 1
                e.Item.Cells(12).Text = "Ajuste a menos"
                e.Item.Cells(12).ForeColor = Color.Orange
            Else
                e.Item.Cells(11).Text = 2
                e.Item.Cells(12).Text = "Ajuste a cero"
                e.Item.Cells(12).ForeColor = Color.Red
            End If
        Else
            If ex > 0 And sis > 0 Then
                e.Item.Cells(11).Text = 3
                e.Item.Cells(12).Text = "Ajuste a más"
                e.Item.Cells(12).ForeColor = Color.Blue
            Else
                e.Item.Cells(11).Text = 4
                e.Item.Cells(12).Text = "Creación pallet"
                e.Item.Cells(12).ForeColor = Color.DarkCyan
            End If
        End If

        ' A zero difference keeps the grid's default colour.
        If dif < 0 Then
            e.Item.Cells(7).ForeColor = Color.Red
        ElseIf dif > 0 Then
            e.Item.Cells(7).ForeColor = Color.Blue
        End If

    End Sub

#End Region

#Region " Page_Init"
    ''' <summary>
    ''' Copies the location filter from the query string into the header fields and resolves display
    ''' names. A missing key leaves its field empty. Ubicacion runs last because it needs
    ''' txtIDBodega and txtIDUbicacion already filled.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        txtIDCompania.Text = Me.Page.Request.QueryString.Get("IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
        txtIDUbicacion.Text = Me.Page.Request.QueryString.Get("IDUbicacion")
        txtIDNave.Text = Me.Page.Request.QueryString.Get("IDNave")
        txtIDArea.Text = Me.Page.Request.QueryString.Get("IDArea")
        txtIDSector.Text = Me.Page.Request.QueryString.Get("IDSector")
        txtIDPasillo.Text = Me.Page.Request.QueryString.Get("IDPasillo")
        txtIDLado.Text = Me.Page.Request.QueryString.Get("IDLado")
        txtIDTipoIngreso.Text = Me.Page.Request.QueryString.Get("IDTipoIngreso")
        txtNombreTipoIngreso.Text = EntidadABC_Class.readIndex(txtIDTipoIngreso.Text, EntidadABC_Class.Entidad.TipoIngreso)
        txtIDOrigen.Text = Me.Page.Request.QueryString.Get("IDOrigen")
        txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)

        Ubicacion()
    End Sub

#End Region

#Region " Validacion de permisos"
    ''' <summary>
    ''' Runs on every load, before any grid work. On a postback the cookie handled by
    ''' Seguridad_Class is removed before validation. A failed check redirects, and
    ''' Response.Redirect(url) ends the response, so the rest of the page cycle does not run.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, FormularioEnum.inv_CierreInventarioCiclicoDet) Then 'Tipo Aplicación Windows
            Me.Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing
    End Sub
#End Region

#Region " Page_Load"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos() 'Activar esta línea al habilitar Seguridad.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            ' Runs only on the first request; sort, page and paging handlers bind the grid on
            ' postbacks.
            refreshGrid()
        End If
    End Sub

#End Region

#Region " Eventos DataGrid"
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' refreshGrid() keeps the last column sort, so a page change keeps any column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Plain and alternating rows share the same calculation; header rows are left as bound.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        'Calculando los totalizadores de las columnas de la grilla
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem
                DGDatosCalculoCeldas(e)
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                ' The footer binds after the data rows, so this counts only the rows on the
                ' current page, not the whole result.
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
            Case ListItemType.Item
                DGDatosCalculoCeldas(e)
        End Select
    End Sub
#End Region

#Region " Eventos Objetos"
    ''' <summary>
    ''' With paging off, every row binds at once, so every zero-difference row not yet at status 12
    ''' is sent to the close in a single postback.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

#End Region

End Class
