' Lists a company's products in a sortable, optionally paged DataGrid, filtered by product type,
' division, group, family, sales line and product ID. Page_Load checks permissions on every
' request. On the first request only, Inicializa seeds the filters from the session and query
' string. The filter button, column sorting, page changes and the paging checkbox all go through
' AplicaFiltro, which shows the names for the entered IDs and then calls one of the two
' refreshGrid overloads to query and bind. Sort field and direction persist across postbacks in
' ViewState, while lblSort holds the last clicked sort expression so that a second click on the
' same column reverses the order.
Option Explicit On 

Imports Microsoft.VisualBasic
Imports iTextSharp.text
Imports iTextSharp.text.pdf


Imports System.Drawing.Printing
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing.Color

Public Class mon_MonitoreoProducto
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds either the unmapped sort expression of the last ascending column click or the default
    ''' sort string; refreshGrid(String) compares against it to choose ascending or descending.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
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
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Company filter, filled from the session on first load and passed to both product queries and
    ''' to the product name lookup.
    ''' </summary>
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Switches DGDatos.AllowPaging on and off; both refreshGrid overloads set it enabled before
    ''' binding.
    ''' </summary>
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlTipo As System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Keeps the ddlTipo index as text, "0" for Vigente and "1" for Histórico.
    ''' </summary>
    Protected WithEvents txtTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub



    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The values equal the ddlTipo item indexes because Inicializa adds the items in this same
    ''' order.
    ''' </summary>
    Private Enum Tipo As Integer
        Vigente = 0
        Histórico = 1
    End Enum

    ''' <summary>
    ''' Binds the grid with the current filters, in the last column sort (company and then product
    ''' ascending until one is chosen).
    ''' </summary>
    Private Sub refreshGrid()
        Dim o_Producto As New Producto_Class

        Dim ds As DataSet

        ' This default order applies until a column sort has written CampoOrdena to ViewState;
        ' after that, every rebind uses the stored field and direction.
        o_Producto.CampoOrdena = "P.IDCompania, P.IDProducto"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = o_Producto.CampoOrdena
        o_Producto.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            o_Producto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            o_Producto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' The warehouse name is refreshed for display; the product query receives the company and
        ' the non-empty filters below.
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        o_Producto.IDCompania = txtIDCompania.Text
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)

        ' Comparing a String with Nothing in VB treats Nothing as an empty string, so an empty
        ' text box leaves that filter unset on the query object.
        If txtIDTipoProducto.Text <> Nothing Then o_Producto.IDTipoProducto = txtIDTipoProducto.Text
        If txtIDDivisionProducto.Text <> Nothing Then o_Producto.IDDivisionProducto = txtIDDivisionProducto.Text
        If txtIDGrupoProducto.Text <> Nothing Then o_Producto.IDGrupoProducto = txtIDGrupoProducto.Text
        If txtIDFamiliaProducto.Text <> Nothing Then o_Producto.IDFamiliaProducto = txtIDFamiliaProducto.Text
        If txtIDLineaVenta.Text <> Nothing Then o_Producto.IDLineaVenta = txtIDLineaVenta.Text
        If txtIDProducto.Text <> Nothing Then o_Producto.IDProducto = Trim(txtIDProducto.Text)

        ds = o_Producto.SeleccionaBuscaGeneral(False)

        ' On a failed query the message is shown and no bind happens.
        If o_Producto.Err Then
            Common_Class.DisplayError(Me, o_Producto.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try

                chkPaginacion.Enabled = True
                ' A DataGrid throws when CurrentPageIndex is not below the new page count. For
                ' example, page 3 may be current while a narrower filter returns rows for a single
                ' page; the catch handles that case.
                DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)

            Catch ex As Exception
                ' Returning to the first page lets the rebind succeed against the smaller result.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' This runs after either path; an empty result is bound again as Nothing so that
                ' no stale rows remain.
                If DGDatos.Items.Count <= 0 Then
                    'excepcion de algun tipo
                    DGDatos.DataSource = Nothing     'limpiando el datagrid
                    DGDatos.DataBind()
                End If
            End Try
        End If

        ' The data set is no longer needed once the grid has bound its rows, so it is released
        ' here.
        o_Producto = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If


    End Sub

    'Por campo de ordenamiento
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oProducto As New Producto_Class

        Dim ds As DataSet
        'mapeando...
        Select Case _CampoOrdena
            Case "Nombre" : oProducto.CampoOrdena = "P.Nombre"
            Case "IDTipoProducto" : oProducto.CampoOrdena = "P.IDTipoProducto"
            Case "IDLineaVenta" : oProducto.CampoOrdena = "P.IDLineaVenta"
            Case Else : oProducto.CampoOrdena = _CampoOrdena
        End Select
        ' Clicking the same column as last time sorts descending and clears lblSort, so a third
        ' click matches nothing and sorts ascending again. Example: Nombre gives P.Nombre ASC,
        ' Nombre again gives P.Nombre DESC, and Nombre once more gives ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oProducto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oProducto.TipoOrdena = "ASC"
        End If
        ' These are stored so that paging, the checkbox and the filter button, which all call
        ' refreshGrid without a field, keep this order.
        ViewState("CampoOrdena") = oProducto.CampoOrdena
        ViewState("TipoOrdena") = oProducto.TipoOrdena
        ' From here the steps match refreshGrid(): warehouse and company names, non-empty filters,
        ' query, bind with page-index recovery, then disposal.
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        oProducto.IDCompania = txtIDCompania.Text
        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)

        If txtIDTipoProducto.Text <> Nothing Then oProducto.IDTipoProducto = txtIDTipoProducto.Text
        If txtIDDivisionProducto.Text <> Nothing Then oProducto.IDDivisionProducto = txtIDDivisionProducto.Text
        If txtIDGrupoProducto.Text <> Nothing Then oProducto.IDGrupoProducto = txtIDGrupoProducto.Text
        If txtIDFamiliaProducto.Text <> Nothing Then oProducto.IDFamiliaProducto = txtIDFamiliaProducto.Text
        If txtIDLineaVenta.Text <> Nothing Then oProducto.IDLineaVenta = txtIDLineaVenta.Text
        If txtIDProducto.Text <> Nothing Then oProducto.IDProducto = Trim(txtIDProducto.Text)

        ds = oProducto.SeleccionaBuscaGeneral(False)

        If oProducto.Err Then
            Common_Class.DisplayError(Me, oProducto.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count <= 0 Then
                    'excepcion de algun tipo
                    DGDatos.DataSource = Nothing     'limpiando el datagrid
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oProducto = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' Each name box is filled from its ID or cleared when the ID is empty. The first
        ' non-numeric ID stops the remaining lookups, so later name boxes keep their previous
        ' text.
        Try
        If txtIDTipoProducto.Text <> Nothing Then
            ' A non-empty ID must be numeric, since CInt throws on other text; the catch below
            ' reports it and leaves the grid as it is.
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(General_Module.SSi(txtIDTipoProducto.Text, Nothing, txtIDTipoProducto.Text)))
        Else
            txtNombreTipo.Text = Nothing
        End If
        If txtIDDivisionProducto.Text <> Nothing Then
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(General_Module.SSi(txtIDDivisionProducto.Text, Nothing, txtIDDivisionProducto.Text)), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            txtNombreDivision.Text = Nothing
        End If
        If txtIDGrupoProducto.Text <> Nothing Then
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(General_Module.SSi(txtIDGrupoProducto.Text, Nothing, txtIDGrupoProducto.Text)), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            txtNombreGrupo.Text = Nothing
        End If
        If txtIDFamiliaProducto.Text <> Nothing Then
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(General_Module.SSi(txtIDFamiliaProducto.Text, Nothing, txtIDFamiliaProducto.Text)), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            txtNombreFamilia.Text = Nothing
        End If
        If txtIDLineaVenta.Text <> Nothing Then
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(General_Module.SSi(txtIDLineaVenta.Text, Nothing, txtIDLineaVenta.Text)), EntidadABC_Class.Entidad.LineaVenta)
        Else
            txtNombreLineaVenta.Text = Nothing
        End If
        Catch ex As InvalidCastException
            Common_Class.DisplayError(Me, "El ID debe ser numérico.", False)
            Exit Sub
        Catch ex As OverflowException
            Common_Class.DisplayError(Me, "El ID debe ser numérico.", False)
            Exit Sub
        End Try
        ' The product name is looked up by company and trimmed ID, the same trimming that
        ' refreshGrid applies to the product filter.
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        ' Without a sort expression the grid keeps the last column sort, and lblSort is reset to the
        ' default order while no column sort was chosen.
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If
    End Sub

    ''' <summary>
    ''' Runs only on the first request; the ddlTipo items and text box values set here survive
    ''' postbacks through view state.
    ''' </summary>
    Private Sub Inicializa()

        ddlTipo.Items.Add("Vigente")
        ddlTipo.Items.Add("Histórico")
        txtTipo.Text = Tipo.Vigente

        ' Company ID and description come straight from the session rather than from a lookup.
        txtIDCompania.Text = Session.Item("Cia")
        txtNombreCompania.Text = Session.Item("CiaDesc")

        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ' Only a caller that passes a warehouse in the query string gets its filters restored and
        ' the grid bound at once; otherwise the grid stays empty until the filter is applied.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

            txtIDProducto.Text = Page.Request.QueryString.Get("IDProd")
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)

            txtIDTipoProducto.Text = Me.Page.Request.QueryString.Get("IDTipoProd")
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(General_Module.SSi(txtIDTipoProducto.Text, Nothing, txtIDTipoProducto.Text)))
            txtIDDivisionProducto.Text = Me.Page.Request.QueryString.Get("IDDivisionProducto")
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(General_Module.SSi(txtIDDivisionProducto.Text, Nothing, txtIDDivisionProducto.Text)), EntidadABC_Class.Entidad.DivisionProducto)
            txtIDGrupoProducto.Text = Me.Page.Request.QueryString.Get("IDGrupoProducto")
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(General_Module.SSi(txtIDGrupoProducto.Text, Nothing, txtIDGrupoProducto.Text)), EntidadABC_Class.Entidad.GrupoProducto)
            txtIDFamiliaProducto.Text = Me.Page.Request.QueryString.Get("IDFamiliaProducto")
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(General_Module.SSi(txtIDFamiliaProducto.Text, Nothing, txtIDFamiliaProducto.Text)), EntidadABC_Class.Entidad.FamiliaProducto)
            txtIDLineaVenta.Text = Me.Page.Request.QueryString.Get("IDLinVenta")
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(General_Module.SSi(txtIDLineaVenta.Text, Nothing, txtIDLineaVenta.Text)), EntidadABC_Class.Entidad.LineaVenta)
            ' The Tipo parameter is taken as an index into ddlTipo: 0 for Vigente, 1 for
            ' Histórico.
            ddlTipo.SelectedIndex = Page.Request.QueryString.Get("Tipo")

            ' This is the first bind; no ViewState sort exists yet, so it uses the default company
            ' and product order and sets lblSort to it.
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Called at the start of every request, so access is checked again on postbacks as well as on
    ''' the first load.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class
        ' revisa si se invoca cmdBuscar u otras opciones de menu
        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        ' 1 para clientes, 4 para producto
        If Not oSeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 4, 43) Then
            ' Response.Redirect with only a URL ends the current response, so the rest of
            ' Page_Load and any event handler do not run for a user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' On postbacks the filter boxes and grid keep their values from view state, and the event
        ' handlers rebind as needed.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            Inicializa()
        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub


    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The clicked column's sort expression reaches refreshGrid(String), which maps it and
        ' toggles the direction.
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The page index must be set before rebinding. AplicaFiltro is called without a sort
        ' expression, so paging rebinds with the last column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Fills the footer with a row count; other item types are left as bound.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        'objeto que se hace databound
        Select Case e.Item.ItemType
            Case ListItemType.Footer 'si es el footer
                ' The footer binds after the data items, so Items.Count is the number of rows on
                ' the current page, not the whole result, when paging is on. The footer needs at
                ' least three cells.
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging changes before the rebind, so this bind already shows all rows or a single
        ' page.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub


    ''' <summary>
    ''' Only records the choice in txtTipo; the index is stored directly because the Tipo values
    ''' equal the item indexes.
    ''' </summary>
    Private Sub ddlTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlTipo.SelectedIndexChanged
        'Vigente = 0
        'Histórico = 1
        txtTipo.Text = ddlTipo.SelectedIndex
    End Sub


End Class
