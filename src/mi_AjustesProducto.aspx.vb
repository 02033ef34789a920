' Runs a web page that lets a user search warehouse stock by product, pick rows into a selection
' kept in session state, and then lower the chosen quantities through inventory adjustments. The
' search path is AplicaFiltro, which checks warehouse permission and fills the name labels, then
' refreshGrid, which sets filter and sort options, then Grid, which loads and binds DGDatos.
' Picked rows live in the session table "ProductosAjustar", whose layout and composite key come
' from CreaTabla and which DGDatos1 displays. Ajustar walks DGDatos1 inside a single database
' transaction, spreading each requested quantity over pallets through AjustaProducto and
' AjustaConjunto, and commits only when every row succeeds. After a commit, the internal movement
' document is sent out through Interfaz and the selection is emptied.
Imports System.Web.UI.WebControls

Public Class mi_AjustesProducto
    Inherits System.Web.UI.Page

    Private Enum ClaseMotivoAjuste
        Ajuste = 1
        ConsumoInterno = 2
    End Enum

    ''' <summary>
    ''' FiltroAsignado casts the radio list's selected value to Integer and compares it with these
    ''' numbers, so the list item values must be 1, 2 and 3; any other value matches no case and
    ''' leaves both assigned flags at whatever they held before.
    ''' </summary>
    Private Enum OpcionAsignado
        TodosProductos = 1
        ConAsignado = 2
        SinAsignado = 3
    End Enum

    Private Enum OpcionInventario
        TodosProductos = 1
        ConInventario = 2
        SinInventario = 3
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Declaración de marcador de posición del Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Only assigns the query result as the data source; binding happens later in Grid, and only
    ''' after Err has been checked.
    ''' </summary>
    Private Sub FiltroIngresadosAlgunaVez(ByVal InventarioBodega As InventarioBodega_Class)
        DGDatos.DataSource = InventarioBodega.Selecciona(InventarioBodega_Class.TipoConsulta.ProductoEdoCalidadSinUbicAnden)
    End Sub

    ''' <summary>
    ''' Fixes the query to products with available quantity, whatever the page controls show.
    ''' </summary>
    Private Sub FiltroDisponible(ByVal InventarioBodega As InventarioBodega_Class)
        InventarioBodega.ConDisponible = True
        InventarioBodega.SinDisponible = False
    End Sub

    ''' <summary>
    ''' Maps the three radio options onto two flags: "all" clears both, and each of the other two
    ''' sets exactly one, so both flags are never True together.
    ''' </summary>
    Private Sub FiltroAsignado(ByVal InventarioBodega As InventarioBodega_Class)
        Select Case CInt(rblOpcionAsignado.SelectedValue)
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

    ''' <summary>
    ''' Like FiltroDisponible, this fixes the inventory flags and ignores the page controls.
    ''' </summary>
    Private Sub FiltroInventario(ByVal InventarioBodega As InventarioBodega_Class)
        InventarioBodega.ConInventario = True
        InventarioBodega.SinInventario = False
    End Sub

    ''' <summary>
    ''' Copies the search boxes onto the query object and binds the result grid. A blank box leaves
    ''' its property untouched, so that criterion does not narrow the query. Company and user are
    ''' always set, and CLng on txtIDCompania throws if that box is empty.
    ''' </summary>
    Private Sub Grid(ByVal InventarioBodega As InventarioBodega_Class)
        InventarioBodega.IDCompania = CLng(txtIDCompania.Text)
        InventarioBodega.IDUsuario = User.Identity.Name
        If Trim(txtBodegaID.Text) <> Nothing Then
            InventarioBodega.IDBodega = CLng(txtBodegaID.Text)
        End If
        If txtIDTipoProducto.Text <> Nothing Then
            InventarioBodega.IDTipoProducto = CInt(txtIDTipoProducto.Text)
        End If
        If txtIDDivisionProducto.Text <> Nothing Then
            InventarioBodega.IDDivisionProducto = CInt(txtIDDivisionProducto.Text)
        End If
        If txtIDGrupoProducto.Text <> Nothing Then
            InventarioBodega.IDGrupoProducto = CInt(txtIDGrupoProducto.Text)
        End If
        If txtIDFamiliaProducto.Text <> Nothing Then
            InventarioBodega.IDFamiliaProducto = CInt(txtIDFamiliaProducto.Text)
        End If
        If txtIDLineaVenta.Text <> Nothing Then
            InventarioBodega.IDLineaVenta = CInt(txtIDLineaVenta.Text)
        End If
        If txtIDEstadoCalidad.Text <> Nothing Then
            ' Quality state codes are trimmed and upper-cased, so "a " and "A" both query as "A".
            InventarioBodega.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
        End If
        If txtIDProducto.Text <> Nothing Then
            InventarioBodega.IDProducto = Trim(txtIDProducto.Text)
        End If
        ' The currently selected products travel with the query as the parenthesised list built
        ' from DGDatos1, so DGDatos1 must already be bound with the latest selection before this
        ' runs.
        InventarioBodega.lstProductosSel = GeneraListaProductosSel()
        '-----------------------------------------------------------
        FiltroIngresadosAlgunaVez(InventarioBodega)
        If Not InventarioBodega.Err Then
            rblOpcionAsignado.Enabled = True
            DGDatos.DataBind()
            ' When the query returns no rows the grid is bound again with no source, so it renders
            ' empty instead of keeping the earlier rows.
            If DGDatos.Items.Count <= 0 Then
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        Else
            Common_Class.DisplayError(Me, InventarioBodega.ErrorStr)
        End If
    End Sub

    ''' <summary>
    ''' Builds a query with the default sort and any sort saved in ViewState. This runs on every
    ''' filter refresh that is not triggered by a column-header click.
    ''' </summary>
    Private Sub refreshGrid()
        Dim InventarioBodega As New InventarioBodega_Class

        FiltroInventario(InventarioBodega)
        FiltroAsignado(InventarioBodega)
        FiltroDisponible(InventarioBodega)
        '--------------------------------------------------------------
        InventarioBodega.CampoOrdena = "v.IDBodega, B.Nombre, v.IDCompania, v.IDProducto, IDEstadoCalidad"
        ' lblSort holds the last clicked column for the toggle in the other overload; it is seeded
        ' with the default sort string only while no sort has been saved in ViewState.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = InventarioBodega.CampoOrdena
        InventarioBodega.TipoOrdena = "ASC"
        ' A saved sort replaces the default one, so a column chosen earlier survives later filter
        ' changes and postbacks.
        If ViewState("CampoOrdena") IsNot Nothing Then
            InventarioBodega.CampoOrdena = CStr(ViewState("CampoOrdena"))
            InventarioBodega.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(InventarioBodega)
        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. Short sort expressions are mapped to the qualified columns the query
    ''' expects, and any other expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim InventarioBodega As New InventarioBodega_Class

        Select Case _CampoOrdena
            Case "IDBodega"
                InventarioBodega.CampoOrdena = "v.IDBodega"
            Case "Nombre"
                InventarioBodega.CampoOrdena = "B.Nombre"
            Case "IDProducto"
                InventarioBodega.CampoOrdena = "v.IDProducto"
            Case "IDEstadoCalidad"
                InventarioBodega.CampoOrdena = "IDEstadoCalidad"
            Case Else
                InventarioBodega.CampoOrdena = _CampoOrdena
        End Select
        ' Toggles the direction. Clicking "Nombre" sets lblSort to "Nombre" with ASC; clicking it
        ' again gives DESC and clears lblSort; a third click matches nothing and returns to ASC.
        ' lblSort keeps the unmapped expression, while ViewState keeps the mapped column.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            InventarioBodega.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            InventarioBodega.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = InventarioBodega.CampoOrdena
        ViewState("TipoOrdena") = InventarioBodega.TipoOrdena
        Grid(InventarioBodega)
        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Clamps negative inventory, assigned and available values to 0 in the displayed cell and adds
    ''' each rounded value to its running total box. "&amp;nbsp;" is what a DataGrid cell shows when
    ''' its value is empty, and such cells are skipped. For example, a row showing -2, 5 and 3
    ''' displays 0, 5 and 3, and adds 0, 5 and 3 to the totals.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            If CInt(e.Item.Cells(6).Text) < 0 Then e.Item.Cells(6).Text = CStr(0)
            txtTotalInventario.Text = Math.Round(CDbl(txtTotalInventario.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)
        End If
        If e.Item.Cells(7).Text <> "&nbsp;" Then
            If CInt(e.Item.Cells(7).Text) < 0 Then e.Item.Cells(7).Text = CStr(0)
            txtTotalAsignado.Text = Math.Round(CDbl(txtTotalAsignado.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(7).Text), nDECIMALES)
        End If
        If e.Item.Cells(8).Text <> "&nbsp;" Then
            If CInt(e.Item.Cells(8).Text) < 0 Then e.Item.Cells(8).Text = CStr(0)
            txtTotalDisponible.Text = Math.Round(CDbl(txtTotalDisponible.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(8).Text), nDECIMALES)
        End If
    End Sub

    ''' <summary>
    ''' Entry point for every search refresh. When a warehouse is typed it must first pass the
    ''' permission check; a blank warehouse needs no check and clears its description. When the
    ''' check fails, the grid is emptied and the error is shown instead of running the query.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        Dim strError As String

        If Trim(txtBodegaID.Text) <> Nothing Then
            strError = ValidaPermisoBodega(txtBodegaID.Text, CLng(Session("Cia")), User.Identity.Name)
            If strError = Nothing Then
                txtBodegaDesc.Text = Bodega_Class.readIndex(txtBodegaID.Text)
            End If
        Else
            strError = Nothing
            txtBodegaDesc.Text = Nothing
        End If
        ' Each non-empty ID box has its display name looked up again, so the labels always match
        ' what was searched; an empty box clears its label.
        If txtIDTipoProducto.Text <> Nothing Then
            txtNombreTipo.Text = TipoProducto_Class.readIndex(CInt(txtIDTipoProducto.Text))
        Else
            txtNombreTipo.Text = Nothing
        End If
        If txtIDDivisionProducto.Text <> Nothing Then
            txtNombreDivision.Text = EntidadABC_Class.readIndex(CInt(txtIDDivisionProducto.Text), EntidadABC_Class.Entidad.DivisionProducto)
        Else
            txtNombreDivision.Text = Nothing
        End If
        If txtIDGrupoProducto.Text <> Nothing Then
            txtNombreGrupo.Text = EntidadABC_Class.readIndex(CInt(txtIDGrupoProducto.Text), EntidadABC_Class.Entidad.GrupoProducto)
        Else
            txtNombreGrupo.Text = Nothing
        End If
        If txtIDFamiliaProducto.Text <> Nothing Then
            txtNombreFamilia.Text = EntidadABC_Class.readIndex(CInt(txtIDFamiliaProducto.Text), EntidadABC_Class.Entidad.FamiliaProducto)
        Else
            txtNombreFamilia.Text = Nothing
        End If
        If txtIDLineaVenta.Text <> Nothing Then
            txtNombreLineaVenta.Text = EntidadABC_Class.readIndex(CInt(txtIDLineaVenta.Text), EntidadABC_Class.Entidad.LineaVenta)
        Else
            txtNombreLineaVenta.Text = Nothing
        End If
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If txtIDEstadoCalidad.Text <> Nothing Then
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            txtNombreEstadoCalidad.Text = Nothing
        End If
        If txtIDProducto.Text <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), Trim(txtIDProducto.Text))
        Else
            txtNombreProducto.Text = Nothing
        End If
        ' The motive name is looked up together with the class chosen in the dropdown, so the same
        ' motive ID can resolve to different names under different classes.
        If txtIDMotivoAjuste.Text <> Nothing Then
            txtNombreMotivoAjuste.Text = MotivoAjuste_Class.readIndex(CInt(Trim(txtIDMotivoAjuste.Text)), CInt(ddlClaseMotivoAjuste.SelectedValue))
        Else
            txtNombreMotivoAjuste.Text = Nothing
        End If
        If strError = Nothing Then
            ' A sort expression means a header click, which goes to the toggling overload; any
            ' other caller keeps the saved sort.
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, strError)
        End If
    End Sub

    ''' <summary>
    ''' Checks on every request whether the user's session role may use this page, and redirects to
    ''' the invalid-access page when it may not. On postbacks, EliminaCookie runs before the check.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        If Not Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 64, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Loads the motive-class dropdown; a load error is shown but the page still continues.
    ''' </summary>
    Private Sub LlenaCombo()
        Dim Entidad As New EntidadC_Class(EntidadC_Class.Entidad.ClaseMotivoAjuste)

        Entidad.CargaComboDB(ddlClaseMotivoAjuste)
        If Entidad.Err Then
            Common_Class.DisplayError(Me, Entidad.ErrorStr)
        End If
        Entidad = Nothing
    End Sub

    ''' <summary>
    ''' Defines the session selection table. Warehouse, product and quality state together form the
    ''' primary key, so the same product in the same state and warehouse can be picked only once.
    ''' AgregaSeleccion fills columns by position 0 to 8, so their order here must not change.
    ''' </summary>
    Private Function CreaTabla() As DataTable
        Dim objTable As DataTable = New DataTable
        Dim objColumn As DataColumn
        Dim objPK(3) As DataColumn

        objColumn = New DataColumn("IDBodega", GetType(System.Int64))
        objTable.Columns.Add(objColumn)
        objPK(0) = objColumn

        objColumn = New DataColumn("NombreBodega", GetType(System.String))
        objTable.Columns.Add(objColumn)
        objColumn = New DataColumn("IDProducto", GetType(System.String))
        objTable.Columns.Add(objColumn)
        objPK(1) = objColumn

        objColumn = New DataColumn("NombreProducto", GetType(System.String))
        objTable.Columns.Add(objColumn)
        objColumn = New DataColumn("IDEstadoCalidad", GetType(System.String))
        objTable.Columns.Add(objColumn)
        objPK(2) = objColumn

        objColumn = New DataColumn("NombreEstadoCalidad", GetType(System.String))
        objTable.Columns.Add(objColumn)
        objColumn = New DataColumn("Inventario", GetType(System.Double))
        objTable.Columns.Add(objColumn)
        objColumn = New DataColumn("Asignado", GetType(System.Double))
        objTable.Columns.Add(objColumn)
        objColumn = New DataColumn("Disponible", GetType(System.Double))
        objTable.Columns.Add(objColumn)

        objTable.PrimaryKey = objPK
        Return objTable
    End Function

    ''' <summary>
    ''' Appends one picked row to the session table, rebinds DGDatos1 and returns True. A row whose
    ''' key is already present makes Rows.Add throw, which the outer handler turns into False plus a
    ''' shown error, and cmdSelecciona then stops adding further rows.
    ''' </summary>
    Private Function AgregaSeleccion(ByVal _IDBodega As Long, ByVal _NombreBodega As String, _
                                     ByVal _IDProducto As String, ByVal _NombreProducto As String, _
                                     ByVal _IDEstadoCalidad As String, ByVal _NombreEstadoCalidad As String, _
                                     ByVal _Inventario As Double, ByVal _Asignado As Double, _
                                     ByVal _Disponible As Double) As Boolean
        Dim myTable As DataTable

        myTable = CreaTabla()
        ' The session table replaces the fresh one, so the new row goes into the selection that
        ' InicioGrid created; if the session entry is empty, NewRow throws and the outer handler
        ' returns False.
        myTable = Session("ProductosAjustar")
        Try
            Dim objRow As DataRow

            objRow = myTable.NewRow
            objRow(0) = _IDBodega
            objRow(1) = _NombreBodega
            objRow(2) = _IDProducto
            objRow(3) = _NombreProducto
            objRow(4) = _IDEstadoCalidad
            objRow(5) = _NombreEstadoCalidad
            objRow(6) = _Inventario
            objRow(7) = _Asignado
            objRow(8) = _Disponible
            myTable.Rows.Add(objRow)
            Dim dtView As New DataView(myTable)
            Try
                DGDatos1.DataSource = dtView
                DGDatos1.DataBind()
                AgregaSeleccion = True
            Catch ex As Exception
                AgregaSeleccion = False
                Common_Class.DisplayError(Me, ex.Message)
            Finally
                ' The table is written back to the session even when binding fails, so the added
                ' row is kept either way.
                Session("ProductosAjustar") = myTable
                dtView = Nothing
            End Try
        Catch ex As Exception
            AgregaSeleccion = False
            Common_Class.DisplayError(Me, ex.Message)
        Finally
            myTable = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Starts an empty selection. Page_Load calls it on the first request and Ajustar calls it
    ''' after a committed adjustment.
    ''' </summary>
    Private Sub InicioGrid()
        Dim myTable As DataTable

        Session("ProductosAjustar") = Nothing
        myTable = CreaTabla()
        Session("ProductosAjustar") = myTable
    End Sub

    ''' <summary>
    ''' Removes one row from the session selection by its composite key. The key values must be
    ''' given in CreaTabla's key order: warehouse, product, quality state. When the key is not
    ''' found, the full key is shown in the error and False is returned, which stops
    ''' cmdDesSelecciona's loop.
    ''' </summary>
    Private Function EliminaSeleccion(ByVal _IDBodega As Long, ByVal _IDProducto As String, ByVal _IDEstadoCalidad As String) As Boolean
        Dim myTable As DataTable
        Dim strPK(2) As Object
        Dim objRows As DataRowCollection
        Dim objRow As DataRow

        myTable = CreaTabla()
        myTable = Session("ProductosAjustar")
        objRows = myTable.Rows
        strPK(0) = _IDBodega
        strPK(1) = _IDProducto
        strPK(2) = _IDEstadoCalidad
        If objRows.Contains(strPK) = True Then
            Try
                objRow = objRows.Find(strPK)
                myTable.Rows.Remove(objRow)
                EliminaSeleccion = True
            Catch ex As Exception
                EliminaSeleccion = False
                Common_Class.DisplayError(Me, ex.Message)
            Finally
                Session("ProductosAjustar") = myTable
                myTable = Nothing
            End Try
        Else
            EliminaSeleccion = False
            Common_Class.DisplayError(Me, "No existe el IDBodega,IDProducto,IDEstadoCalidad " & _IDBodega.ToString & "," & _IDProducto & "," & _IDEstadoCalidad)
        End If
    End Function

    ''' <summary>
    ''' Rebinds DGDatos1 from the session selection; an empty selection is bound again with no
    ''' source so the grid shows no rows.
    ''' </summary>
    Private Sub ActualizaProductosSeleccionados()
        Dim Table As DataTable

        Table = CreaTabla()
        Table = Session("ProductosAjustar")
        Dim dtView As New DataView(Table)
        Try
            DGDatos1.DataSource = dtView
            DGDatos1.DataBind()
            If DGDatos1.Items.Count <= 0 Then
                DGDatos1.DataSource = Nothing
                DGDatos1.DataBind()
            End If
        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message)
        Finally
            Session("ProductosAjustar") = Table
            dtView = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Joins the product codes shown in DGDatos1 into a parenthesised, comma-separated list. With
    ''' rows P1 and P2 the result is "(P1,P2)"; with no rows it is Nothing, which Grid passes on as
    ''' is. A product picked in two warehouses appears twice.
    ''' </summary>
    Private Function GeneraListaProductosSel() As String
        Dim intTotales, intIndx As Long
        Dim strCadena, strProducto As String
        '-------------------------------------------------
        intTotales = DGDatos1.Items.Count
        If DGDatos1.Items.Count > 0 Then
            strCadena = Nothing
            For intIndx = 0 To intTotales - 1
                strProducto = DGDatos1.Items(intIndx).Cells(2).Text
                If strCadena = Nothing Then
                    strCadena = strProducto
                Else
                    strCadena = strCadena & "," & strProducto
                End If
            Next
            strCadena = "(" & strCadena & ")"
        Else
            strCadena = Nothing
        End If
        Return strCadena
    End Function

    ''' <summary>
    ''' Sends the committed internal movement document through the export interface. If the error
    ''' text contains one of three messages (system busy, deadlock, timeout), it waits 2 seconds and
    ''' tries again, up to five more times, stopping at the first success. Any other error ends the
    ''' retries at once.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim Interfaz As New Interfaz_Class
        Dim I As Integer = 0

        Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno)
        If Interfaz.Err Then
            ' Worst case is six calls and about 10 seconds of waiting before the last error is
            ' shown.
            For I = 0 To 5 - 1
                If InStr(Interfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or _
                    InStr(Interfaz.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or _
                    InStr(Interfaz.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                    System.Threading.Thread.Sleep(2000)
                    Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno)
                    If Not Interfaz.Err Then
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
        End If
        If Interfaz.Err Then
            Common_Class.DisplayError(Me, Interfaz.ErrorStr)
        End If
        Interfaz = Nothing
    End Sub

    ''' <summary>
    ''' Adjusts one pallet by the given quantity inside the shared transaction, taking the motive,
    ''' class, cost center, affiliate, role and note from the page. On success it returns True and
    ''' passes back the document ID that Ajuste_Class holds after the call, so the next call reuses
    ''' it and all pallets of one run land in one document.
    ''' </summary>
    Private Function AjustaConjunto(ByVal IDConjunto As String, ByVal CantidadAAjustar As Double, _
                                    ByRef IDDocumentoMovimientoInterno As String, ByRef InicioTransaccion As String, _
                                    ByVal FinTransaccion As String, ByRef TransaccionDB As Object) As Boolean
        Dim Ajuste As New Ajuste_Class
        Dim Usuario As String = User.Identity.Name
        Dim IDMotivoAjuste As Integer = CInt(txtIDMotivoAjuste.Text)
        Dim IDClaseMotivoAjuste As Integer = CInt(ddlClaseMotivoAjuste.SelectedValue)
        Dim IDCentroCosto As String = txtIDCentroCosto.Text.Trim
        Dim IDFilial As String = txtIDFilial.Text.Trim
        ' This value is fixed at -1 for every adjustment made by this page.
        Dim IndicaSumaResta As Integer = -1
        Dim IDTipoRol As Integer = CInt(Session("Rol"))
        Dim Observacion As String = BuscaEliminaCadena("'", txtObservacion.Text.Trim)

        Ajuste.IDDocumentoMovimientoInterno = IDDocumentoMovimientoInterno
        ' The note is cut to its first 200 characters; for example, a 250-character note keeps
        ' only characters 1 to 200.
        If txtObservacion.Text.Trim <> Nothing Then
            Observacion = Mid(Observacion, 1, 200)
        End If
        Ajuste.AjustaConjunto(IDConjunto, Usuario, IDMotivoAjuste, IDClaseMotivoAjuste, _
            IndicaSumaResta, CantidadAAjustar, IDTipoRol, Observacion, InicioTransaccion, _
            FinTransaccion, TransaccionDB, IDCentroCosto, IDFilial)
        If Not Ajuste.Err Then
            IDDocumentoMovimientoInterno = Ajuste.IDDocumentoMovimientoInterno
            AjustaConjunto = True
            ' After a successful adjustment the start marker is set to "NO" for all later calls in
            ' the same run, whatever Ajuste_Class left in it.
            InicioTransaccion = "NO"
        Else
            AjustaConjunto = False
            Common_Class.DisplayError(Me, Ajuste.ErrorStr)
        End If
        Ajuste = Nothing
    End Function

    Private Function AjustaProducto(ByVal IDBodega As Long, ByVal IDCompania As Long, ByVal IDProducto As String, _
                                    ByVal IDEstadoCalidad As String, ByVal CantidadAAjustar As Double, _
                                    ByRef IDDocumentoMovimientoInterno As String, ByRef InicioTransaccion As String, _
                                    ByVal FinTransaccion As String, ByRef TransaccionDB As Object) As Boolean
        'Recibe la CantidadAAjustar del producto y descuenta de los pallets disponibles hasta que el
        'total pedido se reduzca a cero por Ajuste.
        'Algoritmo:
        '   Segun el producto, bodega, cia seleccione los pallet
        '   para este producto que tengan disponible para disminuir el total pedido a ajustar,
        '   ejecute el ajuste del pallet por la cantidad requerida para completar el total pedido.
        '   Si se ajusto al menos la cantidad ordenada a ajustar termina el proceso de ajuste del
        '   total de unidades.
        Dim Conjunto As New Conjunto_Class
        Dim myDS As DataSet
        Dim myTable As DataTable
        Dim lngIndx, lngTotal As Long
        Dim strIDConjunto As String
        Dim dblDisponible As Double
        Dim dblCantidadAAjustar As Double
        Dim strMsg As String
        Dim blnOK As Boolean
        ' Remaining quantity still to adjust. It is reduced by each pallet's share, and it ends
        ' the loop once it reaches 0.
        Dim dblCantidadResidual_WIP As Double = CantidadAAjustar

        Conjunto.IDBodega = IDBodega
        Conjunto.IDCompania = IDCompania
        Conjunto.IDProducto = IDProducto
        Conjunto.IDEstadoCalidad = IDEstadoCalidad
        ' A typed location limits the pallet query to that location.
        If txtIDUbicacion.Text <> Nothing Then
            Conjunto.IDUbicacion = CLng(txtIDUbicacion.Text)
        End If
        ' The pallet query runs on the transaction's command, in the same transaction as the
        ' adjustments.
        Conjunto.Comando = TransaccionDB.Cmd
        myDS = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionDisponibleAjustar)
        If Not Conjunto.Err Then
            myTable = myDS.Tables(0)
            If myTable.Rows.Count > 0 Then
                lngTotal = myTable.Rows.Count
                lngIndx = 0
                blnOK = True
                ' Worked example: 10 units requested with pallets of 4, 3 and 8 available. The
                ' first pallet takes 4 (6 left), the second takes 3 (3 left), and the third has
                ' more than 3, so it takes only 3 and the loop ends with 0 left. A failed pallet
                ' adjustment also ends the loop.
                While lngIndx < lngTotal And blnOK = True And dblCantidadResidual_WIP > 0
                    With myTable.Rows(lngIndx)
                        strIDConjunto = CStr(.Item("IDConjunto"))
                        dblDisponible = CDbl(.Item("Cantidad"))
                        dblDisponible = Math.Round(dblDisponible, nDECIMALES)
                        If dblDisponible > Math.Round(dblCantidadResidual_WIP, nDECIMALES) Then
                            dblCantidadAAjustar = Math.Round(dblCantidadResidual_WIP, nDECIMALES)
                        Else
                            dblCantidadAAjustar = dblDisponible
                        End If
                        blnOK = AjustaConjunto(strIDConjunto, dblCantidadAAjustar, IDDocumentoMovimientoInterno, InicioTransaccion, FinTransaccion, TransaccionDB)
                        dblCantidadResidual_WIP = dblCantidadResidual_WIP - dblCantidadAAjustar
                    End With
                    lngIndx = lngIndx + 1
                End While
                ' If the pallets run out first, for example 10 requested against 4 and 1
                ' available, 5 units are left over and the whole product fails, which rolls back
                ' the run.
                If blnOK = True And Math.Round(dblCantidadResidual_WIP, nDECIMALES) > 0 Then
                    blnOK = False
                    strMsg = "No se puede ajustar el IDProducto,IDBodega,IDCompania,IDEstadoCalidad "
                    strMsg = strMsg & IDProducto & "," & IDBodega.ToString & "," & IDCompania.ToString & "," & IDEstadoCalidad & ". "
                    strMsg = strMsg & "La cantidad a ajustar excede la cantidad disponible en los pallets"
                    Common_Class.DisplayError(Me, strMsg)
                End If
            Else
                blnOK = False
                strMsg = "No se puede ajustar el IDProducto,IDBodega,IDCompania,IDEstadoCalidad "
                strMsg = strMsg & IDProducto & "," & IDBodega.ToString & "," & IDCompania.ToString & "," & IDEstadoCalidad & ". "
                strMsg = strMsg & "No existen pallets disponibles para ser ajustados"
                Common_Class.DisplayError(Me, strMsg)
            End If
        Else
            blnOK = False
            strMsg = "No se puede ajustar el IDProducto,IDBodega,IDCompania,IDEstadoCalidad "
            strMsg = strMsg & IDProducto & "," & IDBodega.ToString & "," & IDCompania.ToString & "," & IDEstadoCalidad & ". "
            strMsg = strMsg & Conjunto.ErrorStr
            Common_Class.DisplayError(Me, strMsg)
        End If

        ' Both the data set and its table are released on every path, including errors.
        If Not myDS Is Nothing Then
            myDS.Dispose()
            myDS = Nothing
        End If

        If Not myTable Is Nothing Then
            myTable.Dispose()
            myTable = Nothing
        End If
        AjustaProducto = blnOK
    End Function

    ''' <summary>
    ''' Rolls back the shared transaction and ignores any error while doing so. It never assigns a
    ''' result, so it returns Nothing, which becomes False when Ajustar stores it in its Boolean
    ''' flag.
    ''' </summary>
    Private Function Rollback(ByVal TransaccionDB As Object)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception
            'No Hay error
        End Try
    End Function

    ''' <summary>
    ''' Commits the shared transaction; when the commit throws, the error text is taken from the
    ''' transaction object and False is returned.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB As Object) As Boolean
        Try
            TransaccionDB.commit()
            Procesa = True
        Catch ex As Exception
            Procesa = False
            Common_Class.DisplayError(Me, TransaccionDB.ErrorStr)
        End Try
    End Function

    ''' <summary>
    ''' Adjusts every row of DGDatos1 as one unit of work. Permissions are checked first for all
    ''' rows, then one transaction is opened and rows are processed until one fails. Only when all
    ''' succeed is the transaction committed; the export, the emptying of the selection and the
    ''' success message happen only after a commit.
    ''' </summary>
    Private Sub Ajustar()
        Dim lngTotalProductos, lngIndx, lngBodega, lngIDCompania As Long
        Dim strIndProducto, strIDEstadoCalidad, strCantidadAAjustar As String
        Dim strIDDocumentoMovimientoInterno, strInicioTransaccion, strFinTransaccion As String
        Dim TransaccionDB As Object
        Dim blnTransaccionOK As Boolean = True
        Dim strError As String

        strInicioTransaccion = "NO"
        strFinTransaccion = "NO"

        lngTotalProductos = CLng(DGDatos1.Items.Count)
        ' Each selected row is adjusted in its own warehouse, so the permission is checked for each.
        For lngIndx = 0 To lngTotalProductos - 1
            strError = ValidaPermisoBodega(CLng(DGDatos1.Items(lngIndx).Cells(0).Text), CLng(Session("Cia")), User.Identity.Name)
            If strError <> Nothing Then
                Common_Class.DisplayError(Me, strError)
                Exit Sub
            End If
        Next

        lngIndx = 0
        lngIDCompania = CLng(Session("Cia"))
        ' A single transaction object is shared by every row and pallet of this run.
        TransaccionDB = TipoTransaccionDB("strConnSQL")
        While lngIndx < lngTotalProductos And blnTransaccionOK = True
            lngBodega = CLng(DGDatos1.Items(lngIndx).Cells(0).Text)
            strIndProducto = DGDatos1.Items(lngIndx).Cells(2).Text
            strIDEstadoCalidad = DGDatos1.Items(lngIndx).Cells(4).Text
            ' The quantity is read from the text box inside the tenth cell; non-numeric input
            ' fails the whole run instead of skipping that row.
            strCantidadAAjustar = CType(DGDatos1.Items(lngIndx).Cells(9).Controls(1), TextBox).Text
            If IsNumeric(strCantidadAAjustar) Then
                blnTransaccionOK = AjustaProducto(lngBodega, lngIDCompania, strIndProducto, _
                            strIDEstadoCalidad, CDbl(strCantidadAAjustar), strIDDocumentoMovimientoInterno, _
                            strInicioTransaccion, strFinTransaccion, TransaccionDB)
            Else
                blnTransaccionOK = False
                Common_Class.DisplayError(Me, "Cantidad a ajustar no valida para el IDProducto " & strIndProducto)
            End If
            lngIndx = lngIndx + 1
        End While
        If blnTransaccionOK = True Then
            blnTransaccionOK = Procesa(TransaccionDB)
        Else
            blnTransaccionOK = Rollback(TransaccionDB)
        End If

        If blnTransaccionOK = True Then
            Call Interfaz(strIDDocumentoMovimientoInterno)
            InicioGrid()
            ActualizaProductosSeleccionados()
            Common_Class.DisplayMsg(Me, "Ajuste de pallet", "Ajuste completado con exito con el documento interno: " & strIDDocumentoMovimientoInterno)
        End If
        ' The search grid is refreshed on every outcome, so available quantities reflect any
        ' committed change.
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Loads the typed motive under the class chosen in the dropdown, and returns True only when
    ''' the class the load leaves on the object still equals the dropdown value. Load errors and
    ''' class mismatches are shown to the user. CInt throws if the motive box is empty or not
    ''' numeric.
    ''' </summary>
    Private Function ValidaMotivoAjuste() As Boolean
        Dim MotivoAjuste As New MotivoAjuste_Class

        ValidaMotivoAjuste = False
        MotivoAjuste.IDMotivoAjuste = CInt(txtIDMotivoAjuste.Text)
        MotivoAjuste.IDClaseMotivoAjuste = CInt(ddlClaseMotivoAjuste.SelectedValue)
        MotivoAjuste.SeleccionaProceso()
        If Not MotivoAjuste.Err Then
            If MotivoAjuste.IDClaseMotivoAjuste = CDbl(ddlClaseMotivoAjuste.SelectedValue) Then
                ValidaMotivoAjuste = True
            Else
                Common_Class.DisplayError(Me, "El motivo de ajuste no corresponde a la clase de ajuste seleccionada")
            End If
        Else
            Common_Class.DisplayError(Me, MotivoAjuste.ErrorStr)
        End If
        MotivoAjuste = Nothing
    End Function

    ''' <summary>
    ''' Returns True for every input; the only thing that can stop the adjustment here is CDbl
    ''' throwing on a non-numeric dropdown value.
    ''' </summary>
    Private Function ValidaCentroCosto() As Boolean
        Dim ID As Double = CDbl(ddlClaseMotivoAjuste.SelectedValue)

        ValidaCentroCosto = True

    End Function

    ''' <summary>
    ''' Same behaviour as ValidaCentroCosto: the result is always True.
    ''' </summary>
    Private Function ValidaFilial() As Boolean
        Dim ID As Double = CDbl(ddlClaseMotivoAjuste.SelectedValue)

        ValidaFilial = True

    End Function

    ''' <summary>
    ''' Permissions are checked on every request. Defaults are set only on the first load: company
    ''' from the session, quality state "A" with its name, the class dropdown, and an empty
    ''' selection table.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
            txtIDEstadoCalidad.Text = "A"
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
            LlenaCombo()
            InicioGrid()
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Re-runs the current search with the saved sort.
    ''' </summary>
    Private Sub chkUbicacionAnden_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Re-runs the search so the assigned filter from FiltroAsignado takes effect.
    ''' </summary>
    Private Sub rblOpcionAsignado_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Motive IDs are looked up per class, so changing the class clears the typed motive and its
    ''' name.
    ''' </summary>
    Private Sub ddlClaseMotivoAjuste_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlClaseMotivoAjuste.SelectedIndexChanged
        txtIDMotivoAjuste.Text = Nothing
        txtNombreMotivoAjuste.Text = Nothing
    End Sub

    ''' <summary>
    ''' Copies every checked search row into the session selection. The checkbox is the second
    ''' control in the last column, and cells 0 to 8 are read in CreaTabla's column order. The loop
    ''' stops at the first row that cannot be added, and the search is re-run afterwards so the grid
    ''' reflects the new selection.
    ''' </summary>
    Private Sub cmdSelecciona_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelecciona.ServerClick
        Dim intTotales, intIndx, lngBodega As Long
        Dim strProducto, strDescripcion, strNombreProducto, strIDEstadoCalidad, strNombreEstadoCalidad As String
        Dim dblInventario, dblAsignado, dblDisponible As Double
        Dim blnSeleccionoUno As Boolean = False

        intTotales = DGDatos.Items.Count
        For intIndx = 0 To intTotales - 1
            If CType(DGDatos.Items(intIndx).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                blnSeleccionoUno = True
                lngBodega = CLng(DGDatos.Items(intIndx).Cells(0).Text)
                strDescripcion = DGDatos.Items(intIndx).Cells(1).Text
                strProducto = DGDatos.Items(intIndx).Cells(2).Text
                strNombreProducto = DGDatos.Items(intIndx).Cells(3).Text
                strIDEstadoCalidad = DGDatos.Items(intIndx).Cells(4).Text
                strNombreEstadoCalidad = DGDatos.Items(intIndx).Cells(5).Text
                ' These cell texts are converted to Double implicitly; a blank cell shown as
                ' "&nbsp;" would throw here.
                dblInventario = DGDatos.Items(intIndx).Cells(6).Text
                dblAsignado = DGDatos.Items(intIndx).Cells(7).Text
                dblDisponible = DGDatos.Items(intIndx).Cells(8).Text
                If Not AgregaSeleccion(lngBodega, strDescripcion, strProducto, _
                        strNombreProducto, strIDEstadoCalidad, _
                        strNombreEstadoCalidad, dblInventario, dblAsignado, dblDisponible) Then
                    Exit For
                End If
            End If
        Next
        If blnSeleccionoUno = False Then
            Common_Class.DisplayMsg(Me, "Ajuste por producto", "Seleccionar al menos un producto")
        End If
        ' AgregaSeleccion has already rebound DGDatos1, so the product list sent with this query
        ' includes the rows just picked.
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Clears the selection before leaving, so a later visit does not see the old picks.
    ''' </summary>
    Private Sub cmdRegresar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegresar.ServerClick
        Session("ProductosAjustar") = Nothing
        Response.Redirect("/LORSANIX/Index.aspx")
    End Sub

    ''' <summary>
    ''' Removes every checked row from the session selection, stopping at the first key that cannot
    ''' be removed. DGDatos1 is rebound only when something was checked, and the search is then
    ''' refreshed with the new product list.
    ''' </summary>
    Private Sub cmdDesSelecciona_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDesSelecciona.ServerClick
        Dim intTotales, intIndx, lngBodega As Long
        Dim strIDProducto, strIDEstadoCalidad As String
        Dim blnSeleccionoUno As Boolean = False

        intTotales = DGDatos1.Items.Count
        For intIndx = 0 To intTotales - 1
            If CType(DGDatos1.Items(intIndx).Cells(DGDatos1.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                blnSeleccionoUno = True
                lngBodega = CLng(DGDatos1.Items(intIndx).Cells(0).Text)
                strIDProducto = DGDatos1.Items(intIndx).Cells(2).Text
                strIDEstadoCalidad = DGDatos1.Items(intIndx).Cells(4).Text
                If Not EliminaSeleccion(lngBodega, strIDProducto, strIDEstadoCalidad) Then
                    Exit For
                End If
            End If
        Next
        If blnSeleccionoUno = False Then
            Common_Class.DisplayMsg(Me, "Ajuste por producto", "Seleccionar al menos un producto")
        Else
            ActualizaProductosSeleccionados()
        End If
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer is bound after all item rows, so Items.Count here is the number of rows shown.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: "
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: "
                e.Item.Cells(1).Text = DGDatos1.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' The grid's sort expression goes through AplicaFiltro so the permission check and name
    ''' lookups run before the toggling sort.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The adjustment runs only if motive, cost center and affiliate validations all pass, in that
    ''' order; the first failure stops the chain.
    ''' </summary>
    Private Sub cmdAjustar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAjustar.ServerClick
        If ValidaMotivoAjuste() Then
            If ValidaCentroCosto() Then
                If ValidaFilial() Then
                    Ajustar()
                End If
            End If
        End If
    End Sub

End Class
