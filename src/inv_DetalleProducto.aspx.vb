' Shows, for one warehouse location, a grid that compares counted and system quantities and labels
' each row with an inventory adjustment action. On the first request, Page_Load checks permissions
' and records the user name. It then runs Inicializa, which reads the warehouse and company from
' values stored per user and the location and inventory state from the query string, and fills the
' location header fields. Every request rebinds the grid through refreshGrid, which builds a query
' object whose sort column and direction persist in ViewState and hands it to Grid. While binding,
' ItemDataBound classifies each row from its quantity cells. The paging choice is exchanged with
' Common_Class under the user name and page path.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class inv_DetalleProducto
    Inherits System.Web.UI.Page

    Protected WithEvents txtUrl As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' These text boxes carry the numeric keys that later steps convert with CLng or CInt, so they
    ''' must hold numeric text once Inicializa has run.
    ''' </summary>
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUsoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUsoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents Button3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUbicacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        ' * CODEGEN: This method call is required by the Web Form Designer
        ' *  Do not modify it using the Code Editor.
        InitializeComponent()
        '
    End Sub
#Region "Constructores"
    ''' <summary>
    ''' Numeric codes written into grid cell 7 by DGDatosCalculoCeldas, next to the readable label
    ''' in cell 8.
    ''' </summary>
    Private Enum TipoAccion
        NingunaAccion = 0
        AjusteMenos = 1
        AjusteCero = 2
        AjusteMas = 3
        CreacionPallet = 4
    End Enum
#End Region
#Region "Procedimientos"
    ''' <summary>
    ''' Copies the warehouse and location keys from the text boxes onto the query object, runs the
    ''' DiferenciaSistemaConteoCiclico query and binds the result; CLng throws if either box is
    ''' empty or non-numeric.
    ''' </summary>
    Private Sub Grid(ByVal _UbicacionProductoInventarioSis As UbicacionProductoInventarioSis_Class)
        _UbicacionProductoInventarioSis.IDBodega = CLng(txtIDBodega.Text.Trim())
        _UbicacionProductoInventarioSis.IDUbicacion = CLng(txtIDUbicacion.Text.Trim())

        Dim _Ds As DataSet = _UbicacionProductoInventarioSis.Selecciona(UbicacionProductoInventarioSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclico, Nothing)
        If Not _UbicacionProductoInventarioSis.Err Then
            DGDatos.DataSource = _Ds

            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()
            Catch ex As Exception
                ' Hubo error por el index de la página, 
                ' regreso a la primera y presento de nuevo
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Si se requierio regrear a la primera página
                ' es que la última se fue a cero registros por 
                ' la eliminación de una pieza,  lo escribo .

                If DGDatos.Items.Count > 0 Then
                    ' Records the paging choice under the same user name and page path that
                    ' InicializaPaginacion passes.
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    ' With no rows, the data source is cleared and bound again so the grid renders
                    ' empty.
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        Else
            ' On a query error the grid is not rebound and the error text is shown instead.
            Common_Class.DisplayError(Me, _UbicacionProductoInventarioSis.ErrorStr, False)
        End If
    End Sub
    ''' <summary>
    ''' Default sort is "IDCompania, IDProducto" ascending, unless ViewState holds a column chosen
    ''' earlier by a header click. lblSort is only reset when ViewState has no sort, so the toggle
    ''' state from refreshGrid(String) survives paging and postbacks.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Datos As New UbicacionProductoInventarioSis_Class
        _Datos.CampoOrdena = "IDCompania, IDProducto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Datos.CampoOrdena
        _Datos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Datos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Datos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_Datos)
        _Datos = Nothing
    End Sub
    ''' <summary>
    ''' Toggles direction on repeated clicks of one column. Example: lblSort holds "IDCompania,
    ''' IDProducto" and the user clicks "IDProducto", so the sort is ASC and lblSort becomes
    ''' "IDProducto". A second click matches lblSort, so the sort is DESC and lblSort is cleared,
    ''' and a third click is ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Datos As New UbicacionProductoInventarioSis_Class

        Select Case _CampoOrdena
            Case "IDProducto"
                _Datos.CampoOrdena = "IDProducto"
            Case Else
                _Datos.CampoOrdena = _CampoOrdena
        End Select


        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Datos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Datos.TipoOrdena = "ASC"
        End If
        ' Saved so that later parameterless refreshGrid calls from paging or the checkbox keep
        ' this order.
        ViewState("CampoOrdena") = _Datos.CampoOrdena
        ViewState("TipoOrdena") = _Datos.TipoOrdena
        Grid(_Datos)
        _Datos = Nothing
    End Sub
    ''' <summary>
    ''' Loads the location by warehouse and location id and copies its fields into the header. The
    ''' two name fields are looked up from the ids just written, so those ids must convert with
    ''' CInt.
    ''' </summary>
    Private Sub Ubicacion()
        Dim _Datos As New Ubicacion_Class

        _Datos.IDBodega = CLng(txtIDBodega.Text)
        _Datos.IDUbicacion = CLng(txtIDUbicacion.Text)

        _Datos.SeleccionaProceso()

        If Not _Datos.Err Then
            txtIDUsoUbicacion.Text = _Datos.IDUsoUbicacion
            txtNombreUsoUbicacion.Text = EntidadC_Class.readIndex(CInt(txtIDUsoUbicacion.Text), EntidadC_Class.Entidad.UsoUbicacion)
            txtIDTipoUbicacion.Text = _Datos.IDTipoUbicacion
            txtNombreTipoUbicacion.Text = EntidadC_Class.readIndex(CInt(txtIDTipoUbicacion.Text), EntidadC_Class.Entidad.TipoUbicacion)
            txtIDNave.Text = _Datos.IDNave
            txtIDArea.Text = _Datos.IDArea
            txtIDSector.Text = _Datos.IDSector
            txtIDPasillo.Text = _Datos.IDPasillo
            txtIDLado.Text = _Datos.IDLado
            txtPosX.Text = _Datos.PosX
            txtPosY.Text = _Datos.PosY
            txtCapacidad.Text = _Datos.Capacidad
        Else
            Common_Class.DisplayError(Me, _Datos.ErrorStr, False)
        End If

        _Datos = Nothing
    End Sub
    ''' <summary>
    ''' Cells 4, 5 and 6 hold the two quantities and their difference, and must parse with CDbl. A
    ''' zero difference means no action. A positive difference gives "Ajuste a menos" when both
    ''' quantities are above zero, otherwise "Ajuste a cero". A negative difference gives "Ajuste a
    ''' más" when both are above zero, otherwise "Creación pallet". Example: 10, 4, 6 gives code 1,
    ''' orange; 0, 5, -5 gives code 4, dark cyan.
    ''' </summary>
    Private Sub DGDatosCalculoCeldas(ByVal e As DataGridItemEventArgs)
        ' Formateo de cantidades
        Dim NumeroAld As Double = CDbl(e.Item.Cells(4).Text)
        Dim NumeroSis As Double = CDbl(e.Item.Cells(5).Text)
        Dim NumeroDif As Double = CDbl(e.Item.Cells(6).Text)

        If NumeroDif = 0 Then
            e.Item.Cells(7).Text = TipoAccion.NingunaAccion
            e.Item.Cells(8).Text = "Ninguna acción"
        ElseIf NumeroDif > 0 Then
            If NumeroAld > 0 And NumeroSis > 0 Then
                e.Item.Cells(7).Text = TipoAccion.AjusteMenos
                e.Item.Cells(8).Text = "Ajuste a menos"
                e.Item.Cells(8).ForeColor = Drawing.Color.Orange
            Else
                e.Item.Cells(7).Text = TipoAccion.AjusteCero
                e.Item.Cells(8).Text = "Ajuste a cero"
                e.Item.Cells(8).ForeColor = Drawing.Color.Red
            End If
        Else
            If NumeroAld > 0 And NumeroSis > 0 Then
                e.Item.Cells(7).Text = TipoAccion.AjusteMas
                e.Item.Cells(8).Text = "Ajuste a más"
                e.Item.Cells(8).ForeColor = Drawing.Color.Blue
            Else
                e.Item.Cells(7).Text = TipoAccion.CreacionPallet
                e.Item.Cells(8).Text = "Creación pallet"
                e.Item.Cells(8).ForeColor = Drawing.Color.DarkCyan
            End If
        End If

        ' The difference cell itself turns red when negative and blue when positive; zero keeps
        ' the default color.
        If NumeroDif < 0 Then
            e.Item.Cells(6).ForeColor = Drawing.Color.Red
        ElseIf NumeroDif > 0 Then
            e.Item.Cells(6).ForeColor = Drawing.Color.Blue
        End If
    End Sub
    ''' <summary>
    ''' Warehouse and company come from VariablesPC_Class, keyed by the user name and a key string
    ''' tied to the inventory monitoring page, so lblUsuario must be set first, as Page_Load does.
    ''' </summary>
    Private Sub ObtieneValores()

        Dim _Datos As New VariablesPC_Class
        txtIDBodega.Text = _Datos.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDBodega")
        txtIDCompania.Text = _Datos.ObtieneValor(lblUsuario.Text, "/LORSANIX/Inventario/inv_MonitoreoInventario.aspx.IDCompania")

        txtIDEstadoInventario.Text = Page.Request.QueryString.Get("IDEstadoInventario")
        txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")

        _Datos = Nothing

    End Sub
    ''' <summary>
    ''' Lets Common_Class set the checkbox for this user and page, then mirrors its state onto the
    ''' grid's AllowPaging.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    ''' <summary>
    ''' Paging is set up first, then the keys are read, because the bodega, company and location
    ''' lookups below depend on those keys.
    ''' </summary>
    Private Sub Inicializa()

        InicializaPaginacion()
        ObtieneValores()
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        ' AndAlso keeps CDbl from running on empty text; an empty or non-positive state id yields
        ' "Sin contar".
        If txtIDEstadoInventario.Text <> Nothing AndAlso CDbl(txtIDEstadoInventario.Text) > 0 Then
            txtNombreEstadoInventario.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoInventario.Text), EntidadC_Class.Entidad.EstadoInventario)
        ElseIf txtIDEstadoInventario.Text <> Nothing AndAlso CDbl(txtIDEstadoInventario.Text) > 0 Then
            txtNombreEstadoInventario.Text = "Todos los estados"
        Else
            txtNombreEstadoInventario.Text = "Sin contar"
        End If
        Ubicacion()
    End Sub
    ''' <summary>
    ''' On postbacks a cookie is removed through Seguridad_Class. Any request where Valida fails for
    ''' the user name, the session role and the values 1, 2 and 9 is redirected to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Datos As New Seguridad_Class

        If Page.IsPostBack Then _Datos.EliminaCookie(Page)

        If Not _Datos.Valida(User.Identity.Name, Session("Rol"), 1, 2, 9) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        _Datos = Nothing
    End Sub

#End Region
#Region "Eventos de la pagína"
    ''' <summary>
    ''' Permissions are checked on every request, and the header is filled only on the first. The
    ''' grid is rebound here on every request as well, so postback handlers that change sort, page
    ''' or paging rebind it again afterwards.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
        End If

        refreshGrid()

    End Sub
#Region "Eventos de formularios"
    ''' <summary>
    ''' The header's sort expression becomes the column for the toggle logic in refreshGrid(String).
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before rebinding; if it is out of range, Grid's catch falls back to
        ' page 0.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.AlternatingItem, ListItemType.Item
                DGDatosCalculoCeldas(e)
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count here is the number of
                ' rows shown on the current page.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
    ''' <summary>
    ''' Applies the new paging choice and rebinds; when rows exist, Grid then records the choice
    ''' through EscribePaginacion.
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
#End Region
End Class
