' Serves a page that lists product stock by warehouse and quality state for the session's company,
' filtered by warehouse, product hierarchy, product and quality state. The apply button, each
' radio list change and a column sort all go through AplicaFiltro, which checks warehouse
' permission, fills in the names for the entered IDs and then calls one of the two refreshGrid
' overloads. Those build an InventarioBodega_Class, set its Con/Sin flags and sort order, and pass
' it to Grid or GridLoteProveedor, which pick a query type from the radio lists and bind the
' result. The column sort survives postbacks in ViewState and lblSort, and ItemDataBound sums
' three quantity columns into the total text boxes as rows bind.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Public Class inv_ExistenciaProdEdoCal
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents txtBodegaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Main result grid. Its cells 6, 7 and 8 feed the inventory, assigned and available totals in
    ''' CeldaGrid, and its SortCommand is the only way a column sort reaches refreshGrid.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Grid for the lot/supplier report. Only GridLoteProveedor binds it, and Page_Load hides it
    ''' again on every request.
    ''' </summary>
    Protected WithEvents DGDatosLote As System.Web.UI.WebControls.DataGrid
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdEstadoCalidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents rblOpcion As System.Web.UI.WebControls.RadioButtonList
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
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdDivision As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdGrupo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFamilia As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLinea As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents rblOpcionVista As System.Web.UI.WebControls.RadioButtonList
    ''' <summary>
    ''' The three total boxes double as running accumulators. ItemDataBound resets them to 0 on the
    ''' header row and adds to them row by row, so their text has to stay numeric between rows.
    ''' </summary>
    Protected WithEvents txtTotalInventario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalAsignado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalDisponible As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Holds the raw sort expression of the last column click, or the compound default order list.
    ''' refreshGrid(String) compares against it to decide between ASC and DESC.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents rblOpcionInventario As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rblOpcionAsignado As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents rblOpcionDisponible As System.Web.UI.WebControls.RadioButtonList

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Enums "
    ''' <summary>
    ''' Each enum's values have to equal the Value of the matching radio list items, because every
    ''' use converts SelectedValue with CInt and compares it with these members.
    ''' </summary>
    Private Enum Opcion
        TodosProductos = 1
        ProductosSinUbicacionAnden = 2
        ProductosEnUbicacionAnden = 3
        LoteProveedor = 4
    End Enum

    Private Enum OpcionVista
        SoloProductosIngresadoAlgunaVez = 1
        TodosProductos = 2
    End Enum

    Private Enum OpcionInventario
        TodosProductos = 1
        ConInventario = 2
        SinInventario = 3
    End Enum

    Private Enum OpcionAsignado
        TodosProductos = 1
        ConAsignado = 2
        SinAsignado = 3
    End Enum

    Private Enum OpcionDisponible
        TodosProductos = 1
        ConDisponible = 2
        SinDisponible = 3
    End Enum
#End Region

#Region " Methods "
#Region " Filters "
    ''' <summary>
    ''' Picks the query for the view where rblOpcionVista is not SoloProductosIngresadoAlgunaVez.
    ''' The result is assigned to DGDatos.DataSource but not bound, because Grid decides whether to
    ''' bind.
    ''' </summary>
    Private Sub FiltroNuncaIngresados(ByVal InventarioBodega As InventarioBodega_Class)
        Select Case CInt(Me.rblOpcion.SelectedValue)
            Case Opcion.TodosProductos
                Me.DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoMasProductoEdoCalidadConUbicAnden)

            Case Opcion.ProductosSinUbicacionAnden
                Me.DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoMasProductoEdoCalidadSinUbicAnden)

            Case Opcion.ProductosEnUbicacionAnden
                Me.DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoMasProductoEdoCalidadEnUbicAnden)

            ' Both views use the same lot/supplier query type. Grid then leaves it unbound, since
            ' this report is shown by GridLoteProveedor in DGDatosLote.
            Case Opcion.LoteProveedor
                Me.DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReportePorLoteProveedor)
        End Select
    End Sub

    ''' <summary>
    ''' Counterpart of FiltroNuncaIngresados for the SoloProductosIngresadoAlgunaVez view, with one
    ''' query type per rblOpcion value.
    ''' </summary>
    Private Sub FiltroIngresadosAlgunaVez(ByVal InventarioBodega As InventarioBodega_Class)
        Select Case CInt(Me.rblOpcion.SelectedValue)
            Case Opcion.TodosProductos
                Me.DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadConUbicAnden)

            Case Opcion.ProductosSinUbicacionAnden
                Me.DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadSinUbicAnden)

            Case Opcion.ProductosEnUbicacionAnden
                Me.DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadEnUbicAnden)

            Case Opcion.LoteProveedor
                Me.DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReportePorLoteProveedor)
        End Select

    End Sub

    ''' <summary>
    ''' Turns the available-quantity radio choice into the pair of flags on the business object. At
    ''' most one of ConDisponible and SinDisponible is ever True, and both False means no
    ''' restriction. FiltroAsignado and FiltroInventario follow the same pattern.
    ''' </summary>
    Private Sub FiltroDisponible(ByVal InventarioBodega As InventarioBodega_Class)
        Select Case CInt(Me.rblOpcionDisponible.SelectedValue)
            Case OpcionDisponible.TodosProductos
                InventarioBodega.ConDisponible = False
                InventarioBodega.SinDisponible = False

            Case OpcionDisponible.ConDisponible
                InventarioBodega.ConDisponible = True
                InventarioBodega.SinDisponible = False

            Case OpcionDisponible.SinDisponible
                InventarioBodega.ConDisponible = False
                InventarioBodega.SinDisponible = True
        End Select
    End Sub

    Private Sub FiltroAsignado(ByVal InventarioBodega As InventarioBodega_Class)
        Select Case CInt(Me.rblOpcionAsignado.SelectedValue)
            Case OpcionAsignado.TodosProductos
                InventarioBodega.ConAsignado = False
                InventarioBodega.SinAsignado = False

            Case OpcionAsignado.ConAsignado
                InventarioBodega.ConAsignado = True
                InventarioBodega.SinAsignado = False

            Case OpcionAsignado.SinAsignado
                InventarioBodega.ConAsignado = False
                InventarioBodega.SinAsignado = True
        End Select
    End Sub

    Private Sub FiltroInventario(ByVal InventarioBodega As InventarioBodega_Class)
        Select Case CInt(Me.rblOpcionInventario.SelectedValue)
            Case OpcionInventario.TodosProductos
                InventarioBodega.ConInventario = False
                InventarioBodega.SinInventario = False

            Case OpcionInventario.ConInventario
                InventarioBodega.ConInventario = True
                InventarioBodega.SinInventario = False

            Case OpcionInventario.SinInventario
                InventarioBodega.ConInventario = False
                InventarioBodega.SinInventario = True
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Copies the company, user and every non-blank filter ID onto the object, lets the
    ''' view-specific filter method choose and run the query, and binds DGDatos only when the object
    ''' reports no error. Blank boxes leave the object's own values for those IDs untouched.
    ''' </summary>
    Private Sub Grid(ByVal InventarioBodega As InventarioBodega_Class)
        InventarioBodega.IDCompania = CLng(Me.txtIDCompania.Text)
        InventarioBodega.IDUsuario = Me.User.Identity.Name

        If Trim(Me.txtBodegaID.Text) <> Nothing Then
            InventarioBodega.IDBodega = CLng(Me.txtBodegaID.Text)
        End If

        If Me.txtIDTipoProducto.Text <> Nothing Then
            InventarioBodega.IDTipoProducto = CInt(Me.txtIDTipoProducto.Text)
        End If
        If Me.txtIDDivisionProducto.Text <> Nothing Then
            InventarioBodega.IDDivisionProducto = CInt(Me.txtIDDivisionProducto.Text)
        End If
        If Me.txtIDGrupoProducto.Text <> Nothing Then
            InventarioBodega.IDGrupoProducto = CInt(Me.txtIDGrupoProducto.Text)
        End If
        If Me.txtIDFamiliaProducto.Text <> Nothing Then
            InventarioBodega.IDFamiliaProducto = CInt(Me.txtIDFamiliaProducto.Text)
        End If
        If Me.txtIDLineaVenta.Text <> Nothing Then
            InventarioBodega.IDLineaVenta = CInt(Me.txtIDLineaVenta.Text)
        End If

        If Me.txtIDEstadoCalidad.Text <> Nothing Then
            ' The quality state code is trimmed and upper-cased before it is passed on, so a typed
            ' "a " becomes "A".
            InventarioBodega.IDEstadoCalidad = Me.txtIDEstadoCalidad.Text.Trim.ToUpper
        End If

        If Me.txtIDProducto.Text <> Nothing Then
            InventarioBodega.IDProducto = Trim(Me.txtIDProducto.Text)
        End If

        ' The filter method has to run after all the IDs above are set, because it calls
        ' Selecciona, which uses them.
        If CInt(Me.rblOpcionVista.SelectedValue) = OpcionVista.SoloProductosIngresadoAlgunaVez Then
            FiltroIngresadosAlgunaVez(InventarioBodega)
        Else
            FiltroNuncaIngresados(InventarioBodega)
        End If

        ' The radio lists are enabled again only after a query that succeeded. After an error the
        ' message is shown and the grid keeps whatever it bound before.
        If InventarioBodega.Err = False Then
            Me.rblOpcionVista.Enabled = True
            Me.rblOpcion.Enabled = True

            Me.rblOpcionInventario.Enabled = True
            Me.rblOpcionAsignado.Enabled = True
            Me.rblOpcionDisponible.Enabled = True

            ' The lot/supplier option is not bound here. refreshGrid() sends it to
            ' GridLoteProveedor, which binds DGDatosLote instead.
            If CDbl(Me.rblOpcion.SelectedValue) <> Opcion.LoteProveedor Then
                Me.DGDatos.DataBind()

                ' An empty result is bound again with no data source, so the grid renders with no
                ' result at all rather than with an empty bound set.
                If Me.DGDatos.Items.Count <= 0 Then
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End If
        Else
            Common_Class.DisplayError(Me, InventarioBodega.ErrorStr, False)
        End If

        Me.lblTimeStamp.Text = Now.ToString
    End Sub

    ''' <summary>
    ''' Binds the lot/supplier report. Only the company, user, warehouse, quality state and product
    ''' filters apply, because the hierarchy IDs are not copied onto the object here.
    ''' </summary>
    Private Sub GridLoteProveedor(ByVal InventarioBodega As InventarioBodega_Class)
        InventarioBodega.IDCompania = CLng(Me.txtIDCompania.Text)
        InventarioBodega.IDUsuario = Me.User.Identity.Name

        If Trim(Me.txtBodegaID.Text) <> Nothing Then
            InventarioBodega.IDBodega = CLng(Me.txtBodegaID.Text)
        End If

        If Me.txtIDEstadoCalidad.Text <> Nothing Then
            InventarioBodega.IDEstadoCalidad = Me.txtIDEstadoCalidad.Text.Trim.ToUpper
        End If

        If Me.txtIDProducto.Text <> Nothing Then
            InventarioBodega.IDProducto = Trim(Me.txtIDProducto.Text)
        End If

        Me.DGDatosLote.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ReportePorLoteProveedor)
        ' This runs after Page_Load has shown DGDatos and hidden DGDatosLote, so switching the two
        ' here decides what this response shows.
        Me.DGDatosLote.Visible = True
        Me.DGDatos.Visible = False
        Me.DGDatosLote.DataBind()
        Me.lblTimeStamp.Text = Now.ToString
    End Sub

    ''' <summary>
    ''' Full refresh. The Con/Sin flags have to be set before the order list is chosen, because the
    ''' compound condition below reads them. Each branch pairs a set of column prefixes with the
    ''' query that Grid picks for the same view and option.
    ''' </summary>
    Private Sub refreshGrid()
        Dim InventarioBodega As New InventarioBodega_Class
        FiltroInventario(InventarioBodega)
        FiltroAsignado(InventarioBodega)
        FiltroDisponible(InventarioBodega)

        'orderby
        If CInt(Me.rblOpcionVista.SelectedValue) = OpcionVista.SoloProductosIngresadoAlgunaVez Then
            Select Case CInt(Me.rblOpcion.SelectedValue)
                Case Opcion.TodosProductos
                    InventarioBodega.CampoOrdena = "IB.IDBodega, B.Nombre, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad"

                Case Opcion.ProductosSinUbicacionAnden
                    InventarioBodega.CampoOrdena = "v.IDBodega, B.Nombre, v.IDCompania, v.IDProducto, IDEstadoCalidad"

                Case Opcion.ProductosEnUbicacionAnden
                    InventarioBodega.CampoOrdena = "C.IDBodega, B.Nombre, C.IDCompania, C.IDProducto, C.IDEstadoCalidad"

                Case Opcion.LoteProveedor
                    InventarioBodega.CampoOrdena = "C.IDBodega"

            End Select
        Else
            Select Case CInt(Me.rblOpcion.SelectedValue)
                Case Opcion.TodosProductos
                    Select Case CInt(Me.rblOpcionInventario.SelectedValue)
                        Case OpcionInventario.TodosProductos
                            ' The B/P order list is used when no quantity filter is active or when
                            ' any "Sin" flag is set. Otherwise the IB list is used. For example,
                            ' with inventory on all and assigned on ConAsignado, only ConAsignado
                            ' is True, so both halves are False and the IB list is chosen.
                            If (InventarioBodega.ConInventario = False And InventarioBodega.SinInventario = False _
                                   And InventarioBodega.ConAsignado = False And InventarioBodega.SinAsignado = False _
                                   And InventarioBodega.ConDisponible = False And InventarioBodega.SinDisponible = False) _
                                   Or (InventarioBodega.SinInventario = True Or InventarioBodega.SinAsignado = True _
                                   Or InventarioBodega.SinDisponible = True) Then
                                InventarioBodega.CampoOrdena = "B.IDBodega, B.Nombre, P.IDCompania, P.IDProducto, IB.IDEstadoCalidad"
                            Else
                                InventarioBodega.CampoOrdena = "IB.IDBodega, B.Nombre, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad"
                            End If

                        Case OpcionInventario.ConInventario
                            InventarioBodega.CampoOrdena = "IB.IDBodega, B.Nombre, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad"

                        Case OpcionInventario.SinInventario
                            InventarioBodega.CampoOrdena = "B.IDBodega, B.Nombre, P.IDCompania, P.IDProducto, IB.IDEstadoCalidad"

                        Case Opcion.LoteProveedor
                            InventarioBodega.CampoOrdena = "C.IDBodega"
                    End Select

                Case Opcion.ProductosSinUbicacionAnden
                    Select Case CInt(Me.rblOpcionAsignado.SelectedValue)
                        Case OpcionAsignado.TodosProductos
                            If (InventarioBodega.ConInventario = False And InventarioBodega.SinInventario = False _
                                   And InventarioBodega.ConAsignado = False And InventarioBodega.SinAsignado = False _
                                   And InventarioBodega.ConDisponible = False And InventarioBodega.SinDisponible = False) _
                                   Or (InventarioBodega.SinInventario = True Or InventarioBodega.SinAsignado = True _
                                   Or InventarioBodega.SinDisponible = True) Then
                                InventarioBodega.CampoOrdena = "B.IDBodega, B.Nombre, P.IDCompania, P.IDProducto, IDEstadoCalidad"
                            Else
                                InventarioBodega.CampoOrdena = "v.IDBodega, B.Nombre, v.IDCompania, v.IDProducto, IDEstadoCalidad"
                            End If

                        Case OpcionAsignado.ConAsignado
                            InventarioBodega.CampoOrdena = "v.IDBodega, B.Nombre, v.IDCompania, v.IDProducto, IDEstadoCalidad"

                        Case OpcionAsignado.SinAsignado
                            InventarioBodega.CampoOrdena = "B.IDBodega, B.Nombre, P.IDCompania, P.IDProducto, IDEstadoCalidad"
                    End Select

                Case Opcion.ProductosEnUbicacionAnden
                    Select Case CInt(Me.rblOpcionDisponible.SelectedValue)
                        Case OpcionDisponible.TodosProductos
                            If (InventarioBodega.ConInventario = False And InventarioBodega.SinInventario = False _
                                   And InventarioBodega.ConAsignado = False And InventarioBodega.SinAsignado = False _
                                   And InventarioBodega.ConDisponible = False And InventarioBodega.SinDisponible = False) _
                                   Or (InventarioBodega.SinInventario = True Or InventarioBodega.SinAsignado = True _
                                   Or InventarioBodega.SinDisponible = True) Then
                                InventarioBodega.CampoOrdena = "B.IDBodega, B.Nombre, P.IDCompania, P.IDProducto, C.IDEstadoCalidad"
                            Else
                                InventarioBodega.CampoOrdena = "C.IDBodega, B.Nombre, C.IDCompania, C.IDProducto, C.IDEstadoCalidad"
                            End If

                        Case OpcionDisponible.ConDisponible
                            InventarioBodega.CampoOrdena = "C.IDBodega, B.Nombre, C.IDCompania, C.IDProducto, C.IDEstadoCalidad"

                        Case OpcionDisponible.SinDisponible
                            InventarioBodega.CampoOrdena = "B.IDBodega, B.Nombre, P.IDCompania, P.IDProducto, C.IDEstadoCalidad"
                    End Select
            End Select
        End If
        ' lblSort receives the compound list only when no column sort has been stored yet. A
        ' stored column sort keeps its raw expression in lblSort, so the next click on that column
        ' still toggles.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = InventarioBodega.CampoOrdena

        ' A full refresh sorts ascending until a column sort is chosen, then keeps that sort.
        ' Descending order is reached only through the column toggle in refreshGrid with a sort
        ' expression.
        InventarioBodega.TipoOrdena = "ASC"
        ' A stored column sort overrides the default order list and direction computed above.
        ' Because of this, pressing apply or changing a filter keeps the last column sort.
        If ViewState("CampoOrdena") IsNot Nothing Then
            InventarioBodega.CampoOrdena = CStr(ViewState("CampoOrdena"))
            InventarioBodega.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Only this overload routes the lot/supplier option to GridLoteProveedor. The column-sort
        ' overload always calls Grid.
        If CDbl(Me.rblOpcion.SelectedValue) = Opcion.LoteProveedor Then
            GridLoteProveedor(InventarioBodega)
        Else
            Grid(InventarioBodega)
        End If
        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Column sort. It maps the DataGrid sort expression to a prefixed field for the current view
    ''' and option, toggles the direction, and stores both in ViewState for later full refreshes.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim InventarioBodega As New InventarioBodega_Class
        FiltroInventario(InventarioBodega)
        FiltroAsignado(InventarioBodega)
        FiltroDisponible(InventarioBodega)

        ' The prefix depends on the query chosen by the same radio lists. For example, sorting
        ' "IDProducto" in the SoloProductosIngresadoAlgunaVez view with ProductosEnUbicacionAnden
        ' gives "C.IDProducto", and in the other view it gives "P.IDProducto".
        Select Case _CampoOrdena
            Case "IDBodega"
                If CInt(Me.rblOpcionVista.SelectedValue) = OpcionVista.SoloProductosIngresadoAlgunaVez Then
                    Select Case CInt(Me.rblOpcion.SelectedValue)
                        Case Opcion.TodosProductos
                            InventarioBodega.CampoOrdena = "IB.IDBodega"
                        Case Opcion.ProductosSinUbicacionAnden
                            InventarioBodega.CampoOrdena = "v.IDBodega"
                        Case Opcion.ProductosEnUbicacionAnden
                            InventarioBodega.CampoOrdena = "C.IDBodega"
                        Case Opcion.LoteProveedor
                            InventarioBodega.CampoOrdena = "C.IDBodega"
                    End Select
                Else
                    InventarioBodega.CampoOrdena = "B.IDBodega"
                End If

            Case "Nombre"
                InventarioBodega.CampoOrdena = "B.Nombre"

            Case "IDProducto"
                If CInt(Me.rblOpcionVista.SelectedValue) = OpcionVista.SoloProductosIngresadoAlgunaVez Then
                    Select Case CInt(Me.rblOpcion.SelectedValue)
                        Case Opcion.TodosProductos
                            InventarioBodega.CampoOrdena = "IB.IDProducto"
                        Case Opcion.ProductosSinUbicacionAnden
                            InventarioBodega.CampoOrdena = "v.IDProducto"
                        Case Opcion.ProductosEnUbicacionAnden
                            InventarioBodega.CampoOrdena = "C.IDProducto"
                        Case Opcion.LoteProveedor
                            InventarioBodega.CampoOrdena = "C.IDBodega"
                    End Select
                Else
                    InventarioBodega.CampoOrdena = "P.IDProducto"
                End If

            Case "IDEstadoCalidad"
                Select Case CInt(Me.rblOpcion.SelectedValue)
                    Case Opcion.TodosProductos
                        InventarioBodega.CampoOrdena = "IB.IDEstadoCalidad"
                    Case Opcion.ProductosSinUbicacionAnden
                        InventarioBodega.CampoOrdena = "IDEstadoCalidad"
                    Case Opcion.ProductosEnUbicacionAnden
                        InventarioBodega.CampoOrdena = "C.IDEstadoCalidad"
                    Case Opcion.LoteProveedor
                        InventarioBodega.CampoOrdena = "C.IDBodega"
                End Select

            ' Any other sort expression is passed on unchanged as the order field.
            Case Else
                InventarioBodega.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column again flips the order. The first click sorts ASC and remembers
        ' the expression. The second click matches it, sorts DESC and clears the memory, so a
        ' third click sorts ASC again. After a full refresh with no column sort chosen lblSort holds a compound order list
        ' that no column expression equals, so the next column click always starts ASC.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            InventarioBodega.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            InventarioBodega.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the mapped field, while lblSort keeps the raw expression. After sorting
        ' by "Nombre", ViewState holds "B.Nombre" and lblSort holds "Nombre".
        ViewState("CampoOrdena") = InventarioBodega.CampoOrdena
        ViewState("TipoOrdena") = InventarioBodega.TipoOrdena

        Grid(InventarioBodega)
        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Adds one data row's cells 6, 7 and 8 to the inventory, assigned and available totals. It
    ''' relies on the header row having reset the total boxes to 0 first.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' DataGrid renders an empty or null bound cell as "&nbsp;", so those cells are skipped and
        ' add nothing to the totals. A negative quantity is shown as zero and adds zero. The cell
        ' text is replaced before it is summed, so the figure displayed and the figure totalled
        ' always agree.
        If e.Item.Cells.Item(6).Text <> "&nbsp;" Then
            If CDbl(e.Item.Cells.Item(6).Text) < 0 Then
                e.Item.Cells.Item(6).Text = 0
            End If
            ' Both the running total and the cell are rounded to nDECIMALES before they are added,
            ' and the sum is stored back as text. For example, a total of "10" plus a cell of "5"
            ' stores "15".
            Me.txtTotalInventario.Text = Math.Round(CDbl(Me.txtTotalInventario.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells.Item(6).Text), nDECIMALES)
        End If
        If e.Item.Cells.Item(7).Text <> "&nbsp;" Then
            If CDbl(e.Item.Cells.Item(7).Text) < 0 Then
                e.Item.Cells.Item(7).Text = 0
            End If
            Me.txtTotalAsignado.Text = Math.Round(CDbl(Me.txtTotalAsignado.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells.Item(7).Text), nDECIMALES)
        End If
        If e.Item.Cells.Item(8).Text <> "&nbsp;" Then
            If CDbl(e.Item.Cells.Item(8).Text) < 0 Then
                e.Item.Cells.Item(8).Text = 0
            End If
            Me.txtTotalDisponible.Text = Math.Round(CDbl(Me.txtTotalDisponible.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells.Item(8).Text), nDECIMALES)
        End If
    End Sub

    ''' <summary>
    ''' Shared entry for every refresh. Only a failed warehouse permission check stops the grid from
    ''' refreshing. The name lookups run first, so the description boxes match the IDs even when an
    ''' error is then shown.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        Dim msg_error As String

        If Trim(Me.txtBodegaID.Text) <> Nothing Then
            ' The check uses the session company, not txtIDCompania. An empty result means access
            ' is allowed, and only then is the warehouse description filled in.
            msg_error = General_Module.ValidaPermisoBodega(CLng(Me.txtBodegaID.Text), CLng(Me.Session("Cia")), Me.User.Identity.Name)
            If msg_error = Nothing Then
                Me.txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(Me.txtBodegaID.Text))
            End If
        Else
            ' With no warehouse entered there is nothing to check, so the refresh proceeds and the
            ' description is cleared.
            msg_error = Nothing
            Me.txtBodegaDesc.Text = Nothing
        End If

        If Me.txtIDTipoProducto.Text <> Nothing Then
            Me.txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(Me.txtIDTipoProducto.Text))
        Else
            Me.txtNombreTipo.Text = Nothing
        End If

        If Me.txtIDDivisionProducto.Text <> Nothing Then
            Me.txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDDivisionProducto.Text), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            Me.txtNombreDivision.Text = Nothing
        End If

        If Me.txtIDGrupoProducto.Text <> Nothing Then
            Me.txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDGrupoProducto.Text), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            Me.txtNombreGrupo.Text = Nothing
        End If

        If Me.txtIDFamiliaProducto.Text <> Nothing Then
            Me.txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDFamiliaProducto.Text), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            Me.txtNombreFamilia.Text = Nothing
        End If

        If Me.txtIDLineaVenta.Text <> Nothing Then
            Me.txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)
        Else
            Me.txtNombreLineaVenta.Text = Nothing
        End If

        If Me.txtIDProducto.Text <> Nothing Then
            Me.txtNombreProducto.Text = Producto_Class.readIndex(CLng(Me.txtIDCompania.Text), Me.txtIDProducto.Text.Trim)
        Else
            Me.txtNombreProducto.Text = Nothing
        End If

        If Me.txtIDEstadoCalidad.Text <> Nothing Then
            Me.txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(Me.txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            Me.txtNombreEstadoCalidad.Text = Nothing
        End If

        If Me.txtIDProducto.Text <> Nothing Then
            Me.txtNombreProducto.Text = Producto_Class.readIndex(CLng(Me.txtIDCompania.Text), Trim(Me.txtIDProducto.Text))
        Else
            Me.txtNombreProducto.Text = Nothing
        End If

        If msg_error = Nothing Then
            ' With no sort expression the last column sort is kept (the full default ordering until one
            ' is chosen). With one, only that column is used.
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            ' On a permission failure the main grid is cleared before the message is shown, so no
            ' stale rows stay visible.
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
            Common_Class.DisplayError(Me, msg_error, False)
        End If
    End Sub

    ''' <summary>
    ''' Runs at the start of every load. On a postback it first calls EliminaCookie, and any user
    ''' who fails Valida for the session role is redirected away before the page does anything else.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As Seguridad_Class = New Seguridad_Class

        If Me.Page.IsPostBack = True Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Seguridad.Valida(Me.User.Identity.Name, CInt(Me.Session("Rol")), 1, 4, 13) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub

#End Region

#Region " Events "

#Region " Page "
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Only the first request seeds the company from the session and preselects quality state
        ' "A" with its name. Postbacks keep whatever the user has entered.
        If Not (Me.Page.IsPostBack) Then
            Me.lblTimeStamp.Text = Now.ToString
            Me.txtIDCompania.Text = Me.Session.Item("Cia")
            Me.txtNombreCompania.Text = Me.Session.Item("CiaDesc")

            Me.txtIDEstadoCalidad.Text = "A"
            Me.txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(Me.txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)

        End If
        ' Reset on every request, so the lot grid shows only when GridLoteProveedor runs later in
        ' the same request.
        Me.DGDatos.Visible = True
        Me.DGDatosLote.Visible = False
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub
#End Region

#Region " DataGrid "
    ''' <summary>
    ''' The grid's sort expression goes through AplicaFiltro, so a sort also re-checks the warehouse
    ''' and refreshes the names before refreshGrid(String) toggles the direction.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' DataGrid raises the header before any data row and the footer after all of them. The
        ' totals therefore restart at 0 on each bind and are complete when the footer writes them.
        If e.Item.ItemType = ListItemType.Header Then
            Me.txtTotalInventario.Text = 0
            Me.txtTotalAsignado.Text = 0
            Me.txtTotalDisponible.Text = 0
        ElseIf e.Item.ItemType = ListItemType.Item Then
            CeldaGrid(e)
        ElseIf e.Item.ItemType = ListItemType.AlternatingItem Then
            CeldaGrid(e)
        ElseIf e.Item.ItemType = ListItemType.Footer Then
            e.Item.Cells(0).Text = "Registros:"
            ' When the footer binds, Items holds every data row bound in this pass, so this is the
            ' row count the totals cover.
            e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
            e.Item.Cells(2).Text = "Total: "
            e.Item.Cells(6).Text = Math.Round(CDbl(Me.txtTotalInventario.Text), nDECIMALES)
            e.Item.Cells(7).Text = Math.Round(CDbl(Me.txtTotalAsignado.Text), nDECIMALES)
            e.Item.Cells(8).Text = Math.Round(CDbl(Me.txtTotalDisponible.Text), nDECIMALES)
        End If
    End Sub
#End Region

#Region " RadioButtonList "
    Private Sub chkUbicacionAnden_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Each radio list change runs a full refresh with no sort expression, so a stored column sort
    ''' and its direction are kept.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        AplicaFiltro()
    End Sub

    Private Sub rblOpcionVista_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcionVista.SelectedIndexChanged
        AplicaFiltro()
    End Sub

    Private Sub rblOpcionInventario_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcionInventario.SelectedIndexChanged
        AplicaFiltro()
    End Sub

    Private Sub rblOpcionAsignado_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcionAsignado.SelectedIndexChanged
        AplicaFiltro()
    End Sub

    Private Sub rblOpcionDisponible_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rblOpcionDisponible.SelectedIndexChanged
        AplicaFiltro()
    End Sub
#End Region

#End Region

End Class
