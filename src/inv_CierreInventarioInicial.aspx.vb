' Shows the initial inventory records of one warehouse and company in a grid and lets a permitted
' user close that initial inventory. Page_Load checks permissions on every request, and on the
' first request it fills the fields from the query string and session and binds the grid. The
' filter button recounts the matching locations and then rebinds the grid. The accept button
' closes the inventory only when the warehouse has at least one pallet. The sort order chosen in
' the grid is kept in ViewState, so each later rebind reuses it.
Option Strict On

Imports System.Web.UI.WebControls

Public Class inv_CierreInventarioInicial
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' SurtidoFijo takes 2 and Anden takes 3 implicitly. Ubicaciones sends 1, 2 and 4, which leaves
    ''' Anden out of the location count.
    ''' </summary>
    Private Enum UsoUbicacion
        AlmacenGeneral = 1
        SurtidoFijo
        Anden
        Presurtido = 4
    End Enum

    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalUbicaciones As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreTipoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoIngreso As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreDestino As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdOrigen As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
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

    ''' <summary>
    ''' Rebinds the grid using the sort saved in ViewState by the sorting overload, or IDConjunto
    ''' ASC when none is saved. CLng throws if the warehouse or company text is empty or not
    ''' numeric. On error the grid keeps its previous binding.
    ''' </summary>
    Private Sub refreshGrid()
        Dim InventarioInicial As New InventarioInicial_Class()

        InventarioInicial.IDBodega = CLng(txtIDBodega.Text)
        InventarioInicial.IDCompania = CLng(txtIDCompania.Text)
        InventarioInicial.CampoOrdena = "IDConjunto"
        InventarioInicial.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            InventarioInicial.CampoOrdena = CStr(ViewState("CampoOrdena"))
            InventarioInicial.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Dim ds As DataSet = InventarioInicial.Selecciona(InventarioInicial_Class.OpcionConsulta.CierreInventario)
        If InventarioInicial.Err Then
            Common_Class.DisplayError(Me, InventarioInicial.ErrorStr)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        End If
        InventarioInicial = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. IDProducto and IDUbicacion are mapped to their C.-prefixed column
    ''' names, and any other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim InventarioInicial As New InventarioInicial_Class()
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case "IDProducto"
                InventarioInicial.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                InventarioInicial.CampoOrdena = "C.IDUbicacion"
            Case Else
                InventarioInicial.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the last column sorted ascending. For example, a first click on IDProducto
        ' gives ASC and sets lblSort, a second click gives DESC and clears lblSort, and a third
        ' click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            InventarioInicial.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            InventarioInicial.TipoOrdena = "ASC"
        End If
        ' The mapped name (for example C.IDProducto) is saved, so the parameterless refreshGrid
        ' keeps this order after a filter or a close.
        ViewState("CampoOrdena") = InventarioInicial.CampoOrdena
        ViewState("TipoOrdena") = InventarioInicial.TipoOrdena
        InventarioInicial.IDBodega = CLng(txtIDBodega.Text)
        InventarioInicial.IDCompania = CLng(txtIDCompania.Text)
        ds = InventarioInicial.Selecciona(InventarioInicial_Class.OpcionConsulta.CierreInventario)
        If InventarioInicial.Err Then
            Common_Class.DisplayError(Me, InventarioInicial.ErrorStr)
        Else
            DGDatos.DataSource = ds
            DGDatos.DataBind()
        End If
        InventarioInicial = Nothing
    End Sub

    ''' <summary>
    ''' Counts the warehouse locations whose use is in the list. The grid is rebound only when that
    ''' count succeeds.
    ''' </summary>
    Private Sub Ubicaciones()
        Dim Ubi As New Ubicacion_Class
        Dim TotalUbicaciones As Long

        Ubi.IDBodega = CInt(CLng(txtIDBodega.Text))
        ' Builds the text "1,2,4" from the enum values.
        Ubi.ListaUsoUbicacion = CInt(UsoUbicacion.AlmacenGeneral) & "," & CInt(UsoUbicacion.SurtidoFijo) & "," & CInt(UsoUbicacion.Presurtido)
        TotalUbicaciones = CLng(Ubi.CuentaPorCondicion(Ubicacion_Class.OpcionCuenta.CuentaPorUsoUbicacion))
        If Ubi.Err Then
            Common_Class.DisplayError(Me, Ubi.ErrorStr)
        Else
            txtTotalUbicaciones.Text = CStr(TotalUbicaciones)
            refreshGrid()
        End If
        Ubi = Nothing
    End Sub

    ''' <summary>
    ''' Passes the warehouse, company, displayed user name, session role, entry type and trimmed
    ''' origin. CInt needs a numeric entry-type text, or it throws. On success the grid is rebound
    ''' before the message is shown.
    ''' </summary>
    Private Sub CierreInventarioInicial()
        Dim Inventario As New Inventario_Class()

        Inventario.CierraInventarioInicial(CLng(txtIDBodega.Text), CLng(txtIDCompania.Text), lblUsuario.Text.Trim, CInt(Session("Rol")), CInt(txtIDTipoIngreso.Text), txtIDOrigen.Text.Trim)

        If Not Inventario.Err Then
            refreshGrid()
            Common_Class.DisplayMsg(Me, "Cierre de inventario inicial", "Cierre de inventario inicial completado con exito")
        Else
            Common_Class.DisplayError(Me, Inventario.ErrorStr)
        End If
        Inventario = Nothing
    End Sub

    ''' <summary>
    ''' Guards the close by counting pallets for the warehouse alone, not the company. A count of
    ''' zero shows a message, and nothing is closed.
    ''' </summary>
    Private Sub Cierre()
        Dim objInventario As New InventarioInicial_Class
        Dim cPallets As Long

        objInventario.IDBodega = CLng(txtIDBodega.Text)
        cPallets = CLng(objInventario.CuentaPorCondicion(InventarioInicial_Class.OpcionCuenta.CuentaPorBodega))
        If Not objInventario.Err Then
            If cPallets > 0 Then
                CierreInventarioInicial()
            Else
                Common_Class.DisplayError(Me, "No puede cerrarse el inventario inicial porque no hay pallets existentes")
            End If
        Else
            Common_Class.DisplayError(Me, objInventario.ErrorStr)
        End If
        objInventario = Nothing
    End Sub

    ''' <summary>
    ''' In VB, comparing a string with Nothing treats an empty string as Nothing, so a missing or
    ''' empty query value skips the lookup. The grid is bound only when a warehouse is given.
    ''' TotalUbicaciones is copied as it stands from the query string.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            refreshGrid()
        End If

        txtIDTipoIngreso.Text = Page.Request.QueryString.Get("IDTipoIngreso")
        If txtIDTipoIngreso.Text <> Nothing Then
            txtNombreTipoIngreso.Text = EntidadABC_Class.readIndex(CInt(txtIDTipoIngreso.Text), EntidadABC_Class.Entidad.TipoIngreso)
        End If

        txtIDOrigen.Text = Page.Request.QueryString.Get("IDOrigen")
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        End If

        txtTotalUbicaciones.Text = Page.Request.QueryString.Get("TotalUbicaciones")
    End Sub

    ''' <summary>
    ''' Runs before any other work on every request.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        ' On postbacks the cookie is removed before validation.
        If Page.IsPostBack Then objSeguridad.EliminaCookie(Page)
        ' Failing the check with arguments 1, 2, 7 sends the user to the invalid-access page.
        If Not objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 7) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The accept button shows only when the check with the extra argument 5 also passes.
            cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 7, 5)
        End If
        objSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Later postbacks rely on the field values restored from ViewState instead of the query
    ''' string.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the displayed names, then recounts the locations, which also rebinds the grid.
    ''' CLng throws if the warehouse field is empty.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        If txtIDTipoIngreso.Text <> Nothing Then
            txtNombreTipoIngreso.Text = EntidadABC_Class.readIndex(CInt(txtIDTipoIngreso.Text), EntidadABC_Class.Entidad.TipoIngreso)
        End If
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        End If
        Ubicaciones()
    End Sub

    ''' <summary>
    ''' Refreshes the entry-type and origin names but not the warehouse name, then runs the guarded
    ''' close.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        If txtIDTipoIngreso.Text <> Nothing Then
            txtNombreTipoIngreso.Text = EntidadABC_Class.readIndex(CInt(txtIDTipoIngreso.Text), EntidadABC_Class.Entidad.TipoIngreso)
        End If
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        End If
        Cierre()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The footer is bound after the data rows, so Items.Count there equals the number of rows
    ''' shown.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
