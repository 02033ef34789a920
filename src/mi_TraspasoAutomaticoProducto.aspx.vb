' Lists a warehouse's sets, filtered by the text boxes, and turns the rows the user checks into
' transfer tasks toward one destination location. Page_Load checks permissions first. On the first
' load, InicializaForma reads the filters from the query string and calls Recupera, which binds
' the grid through refreshGrid. Clicking a column header goes through the refreshGrid overload,
' which saves the column and direction in ViewState so every later plain refresh keeps that order.
' The transfer button runs TraspasarConCheck, which adds one ProductoTarea per row of each checked
' set and then reloads the grid through Recupera.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class mi_TraspasoAutomaticoProducto
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Builds a Conjunto_Class query from the filter boxes, using the sort order saved in ViewState
    ''' if there is one, and binds the result to DGDatos.
    ''' </summary>
    Private Sub refreshGrid()
        Dim ConjuntoDatos As New Conjunto_Class
        ' An empty or non-numeric warehouse box makes this conversion throw; Recupera returns
        ' early when the box is empty, before calling here.
        ConjuntoDatos.IDBodega = CType(txtIDBodega.Text, Long)
        ' In VB a string compared with Nothing is equal when it is empty, so each optional filter
        ' is set only when its box has text.
        If Not txtIDConjunto.Text = Nothing Then
            ConjuntoDatos.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If Not txtDocumentoIngreso.Text = Nothing Then
            ConjuntoDatos.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If Not txtIDProducto.Text = Nothing Then
            ConjuntoDatos.IDProducto = txtIDProducto.Text.Trim
            ' The product name is looked up again on every refresh, so it follows whatever product
            ' code is in the box.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If Not txtIDUbicacion.Text = Nothing Then
            ConjuntoDatos.IDUbicacion = txtIDUbicacion.Text
        End If
        If Not txtLoteInterno.Text = Nothing Then
            ConjuntoDatos.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        If Not txtLoteProveedor.Text = Nothing Then
            ConjuntoDatos.LoteProveedor = Trim(txtLoteProveedor.Text)
        End If
        If Not txtLoteFabricante.Text = Nothing Then
            ConjuntoDatos.LoteFabricante = Trim(txtLoteFabricante.Text)
        End If
        ConjuntoDatos.IDCompania = CType(txtIDCompania.Text, Long)
        'Seteo el campo default de ordenación
        ConjuntoDatos.CampoOrdena = "IDConjunto,Cantidad"
        ConjuntoDatos.TipoOrdena = "ASC"
        ' ViewState holds the last column and direction chosen through the sort overload, so
        ' refreshes after filtering or a transfer keep the user's order instead of the default.
        If ViewState("CampoOrdena") IsNot Nothing Then
            ConjuntoDatos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            ConjuntoDatos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim myDataSet As DataSet = ConjuntoDatos.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)
        ' On error the grid is not rebound and keeps its previous rows.
        If ConjuntoDatos.Err Then
            Common_Class.DisplayError(Me, ConjuntoDatos.ErrorStr, False)
        Else
            DGDatos.DataSource = myDataSet
            DGDatos.DataBind()
        End If
        ConjuntoDatos = Nothing
        ' DataBind has already built the grid items, so the data set can be released here.
        If Not myDataSet Is Nothing Then
            myDataSet.Dispose()
            myDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sort handler variant. It maps the grid's sort expression to a query column, toggles the
    ''' direction, saves both in ViewState, and then runs the same filter and bind steps as
    ''' refreshGrid().
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ConjuntoDatos As New Conjunto_Class
        Select Case _CampoOrdena
            Case "IDProducto"
                ' Product and location sort on the columns qualified with C; any other expression
                ' is passed through unchanged.
                ConjuntoDatos.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                ConjuntoDatos.CampoOrdena = "C.IDUbicacion"
            Case Else
                ConjuntoDatos.CampoOrdena = _CampoOrdena
        End Select
        'Controlo el orden
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ConjuntoDatos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ConjuntoDatos.TipoOrdena = "ASC"
        End If
        ' The mapped name is saved, for example C.IDProducto, which is what refreshGrid() then
        ' passes on as is.
        ViewState("CampoOrdena") = ConjuntoDatos.CampoOrdena
        ViewState("TipoOrdena") = ConjuntoDatos.TipoOrdena
        ConjuntoDatos.IDBodega = CType(txtIDBodega.Text, Long)
        If Not txtIDConjunto.Text = Nothing Then
            ConjuntoDatos.IDConjunto = Trim(txtIDConjunto.Text)
        End If
        If Not txtDocumentoIngreso.Text = Nothing Then
            ConjuntoDatos.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If
        If Not txtIDProducto.Text = Nothing Then
            ConjuntoDatos.IDProducto = txtIDProducto.Text.Trim
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If Not txtIDUbicacion.Text = Nothing Then
            ConjuntoDatos.IDUbicacion = txtIDUbicacion.Text
        End If
        If Not txtLoteInterno.Text = Nothing Then
            ConjuntoDatos.LoteInterno = Trim(txtLoteInterno.Text)
        End If
        If Not txtLoteProveedor.Text = Nothing Then
            ConjuntoDatos.LoteProveedor = Trim(txtLoteProveedor.Text)
        End If
        If Not txtLoteFabricante.Text = Nothing Then
            ConjuntoDatos.LoteFabricante = Trim(txtLoteFabricante.Text)
        End If
        ConjuntoDatos.IDCompania = CType(txtIDCompania.Text, Long)

        Dim myDataSet As DataSet = ConjuntoDatos.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If ConjuntoDatos.Err Then
            Common_Class.DisplayError(Me, ConjuntoDatos.ErrorStr, False)
        Else
            DGDatos.DataSource = myDataSet
            DGDatos.DataBind()
        End If
        ConjuntoDatos = Nothing
        If Not myDataSet Is Nothing Then
            myDataSet.Dispose()
            myDataSet = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Clears the destination and the grid selection before reloading, so a reload never leaves a
    ''' stale target or selected row.
    ''' </summary>
    Private Sub Recupera()
        txtIDUbicacionDestino.Text = Nothing
        DGDatos.SelectedIndex = -1
        If txtIDBodega.Text = Nothing Then Exit Sub
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        If Not txtIDProducto.Text.Trim = Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Runs TraspasoInterno for the set in txtIDConjuntoTraspasar, then reloads and confirms on
    ''' success or shows the error.
    ''' </summary>
    Private Sub Traspasar()
        Dim Traspaso As New Traspaso_Class
        Dim _IDConjunto As String = txtIDConjuntoTraspasar.Text.Trim
        Dim _Usuario As String = User.Identity.Name
        ' Implicit conversions from the text boxes throw if the warehouse or destination text is
        ' not numeric.
        Dim _IDBodega As Long = txtIDBodega.Text
        Dim _IDUbicacion As Long = txtIDUbicacionDestino.Text
        Dim _Rol As Integer = Session("Rol")
        Traspaso.TraspasoInterno(_IDConjunto, _Usuario, _IDBodega, _IDUbicacion, _Rol)
        If Not Traspaso.Err Then
            Recupera()
            Common_Class.DisplayMsg(Me, "Traspaso de pallet", "Traspaso completado con exito", False)
        Else
            Common_Class.DisplayError(Me, Traspaso.ErrorStr, False)
        End If
        Traspaso = Nothing
    End Sub

    ''' <summary>
    ''' Same transfer call as Traspasar, but it only reports an error and returns True on success,
    ''' leaving the reload to the caller.
    ''' </summary>
    Private Function TraspasarChk() As Boolean
        Dim Traspaso As New Traspaso_Class
        Dim _IDConjunto As String = txtIDConjuntoTraspasar.Text.Trim
        Dim _Usuario As String = User.Identity.Name
        Dim _IDBodega As Long = txtIDBodega.Text
        Dim _IDUbicacion As Long = txtIDUbicacionDestino.Text
        Dim _Rol As Integer = Session("Rol")
        Traspaso.TraspasoInterno(_IDConjunto, _Usuario, _IDBodega, _IDUbicacion, _Rol)
        ' The error flag is copied before the object is released so it can still be returned.
        Dim Err As Boolean = Traspaso.Err
        If Traspaso.Err Then Common_Class.DisplayError(Me, Traspaso.ErrorStr, False)
        Traspaso = Nothing
        Return Not Err
    End Function

    ''' <summary>
    ''' Sets the company from Session. Only when the query string supplies IDBodega does it load the
    ''' filters for set, entry document, product, location and internal lot, and then load the grid.
    ''' </summary>
    Private Sub InicializaForma()
        'Cargo la compania default
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        'Tomo los valores del combo de bodegas
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        If Not txtIDBodega.Text = Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjuntoFiltro")
            txtDocumentoIngreso.Text = Page.Request.QueryString.Get("DocumentoIngreso")
            txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")
            If Not txtIDProducto.Text = Nothing Then txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
            txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
            txtLoteInterno.Text = Page.Request.QueryString.Get("LoteInterno")
            Recupera()
        End If
    End Sub

    ''' <summary>
    ''' On a postback the cookie is removed through Seguridad.EliminaCookie before the user and
    ''' session role are validated; a failed check redirects to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        If Page.IsPostBack Then Seguridad.EliminaCookie(Page)
        If Not Seguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 10, 5) Then
            ' Response.Redirect with a single argument ends the response, so the lines after it do
            ' not run on a failed check.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()
        ' Setup runs only on the first request; after that, filters and grid state travel in the
        ' page's own state.
        If Not Page.IsPostBack() Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            ' Wires the header checkbox to a client-side SelectAll call that receives the
            ' checkbox's client ID.
            CType(FindControl("chkAsigAll"), CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" + CType(FindControl("chkAsigAll"), CheckBox).ClientID + "')")
            ' The button disables itself on click and then posts back explicitly, because a
            ' disabled button would not submit the form; this blocks double submissions that would
            ' create duplicate tasks.
            cmdTraspasar.Attributes.Add("onclick", " this.disabled = true; " + ClientScript.GetPostBackEventReference(CType(cmdTraspasar, Control), ""))
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Selecting a row enables the transfer button and copies the text of cell 1 into the
    ''' set-to-transfer box.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        cmdTraspasar.Disabled = False
        txtIDConjuntoTraspasar.Text = DGDatos.SelectedItem.Cells(1).Text
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after all data items, so Items.Count here is the number of
                ' rows shown.
                e.Item.Cells(1).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdTraspasar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTraspasar.ServerClick
        TraspasarConCheck()
    End Sub

    ''' <summary>
    ''' Checks the destination, then goes through the grid. For every checked row it fetches that
    ''' set's rows and adds one task per row, stopping at the first failure.
    ''' </summary>
    Private Sub TraspasarConCheck()
        If txtIDUbicacionDestino.Text <> Nothing Then
            If IsNumeric(txtIDUbicacionDestino.Text) Then
                Dim Conjunto As New Conjunto_Class
                Dim Tarea As New ProductoTarea_Class
                Dim Index As Integer = 0
                Dim dr As DataRow
                Dim myDataTable As DataTable
                Dim Cantidad As TextBox
                Dim i As Long
                Dim ErrorFlag As Boolean = False
                Dim RowSeleccionadaFlag As Boolean = False
                For i = 0 To DGDatos.Items.Count - 1
                    ' The row's checkbox is read as the second control of the first cell.
                    If CType(DGDatos.Items(i).Cells(0).Controls(1), CheckBox).Checked Then
                        Cantidad = CType(DGDatos.Items(i).FindControl("txtGrid"), TextBox)
                        RowSeleccionadaFlag = True
                        ' Cell 2 holds the set ID that is used for the lookup.
                        txtIDConjuntoTraspasar.Text = DGDatos.Items(i).Cells(2).Text
                        Conjunto.IDConjunto = DGDatos.Items(i).Cells(2).Text
                        myDataTable = Conjunto.SeleccionaBuscaGeneral(False).Tables(0)
                        If myDataTable.Rows.Count > 0 Then
                            ' Index advances together with the For Each, so Rows.Item(Index) is
                            ' the current row; it is reset after each set so the next set starts
                            ' at its first row.
                            For Each dr In myDataTable.Rows
                                Tarea.IDBodega = CType(myDataTable.Rows.Item(Index).Item("IDBodega"), Integer)
                                Tarea.IDProducto = CType(myDataTable.Rows.Item(Index).Item("IDProducto"), String)
                                Tarea.IDUbicacionActual = CType(myDataTable.Rows.Item(Index).Item("IDUbicacion"), Integer)
                                Tarea.IDUbicacionFinal = CType(txtIDUbicacionDestino.Text, Integer)
                                ' An empty quantity box moves each row's full Cantidad. A typed
                                ' value is applied to every row of the set, so a set of two rows
                                ' with 5 typed gives two tasks of 5 each.
                                If Cantidad.Text = Nothing Then
                                    Tarea.CantidadTransito = CType(myDataTable.Rows.Item(Index).Item("Cantidad"), Double)
                                Else
                                    Tarea.CantidadTransito = CType(Cantidad.Text, Double)
                                End If
                                ' Every task is created with state 1.
                                Tarea.IDEstadoTarea = 1
                                Tarea.Agrega()
                                ' A failed Agrega leaves the inner loop, and ErrorFlag then stops
                                ' the outer loop; tasks already added for earlier rows or sets are
                                ' not removed.
                                If Tarea.Err Then
                                    Common_Class.DisplayError(Me, Tarea.ErrorStr, False)
                                    ErrorFlag = True
                                    Exit For
                                Else
                                    ErrorFlag = False
                                End If
                                Index += 1
                            Next
                            Index = 0
                        Else
                            ' A checked set that returns no rows counts as an error and stops the
                            ' processing.
                            Common_Class.DisplayError(Me, "No hay registros por traspasar.", False)
                            ErrorFlag = True
                        End If
                        If ErrorFlag Then
                            Exit For
                        End If
                    End If
                Next
                ' The grid is reloaded and success is reported only when at least one row was
                ' checked and no error occurred.
                If RowSeleccionadaFlag Then
                    If Not ErrorFlag Then
                        Recupera()
                        Common_Class.DisplayMsg(Me, "Traspaso de producto automatico", "Tareas automaticas, generadas con exito.", False)
                    End If
                Else
                    Common_Class.DisplayMsg(Me, "Traspaso de producto", "Seleccionar al menos un producto a traspasar", False)
                End If
                ' The set box is cleared whatever the outcome, so it never holds a value left over
                ' from this run.
                txtIDConjuntoTraspasar.Text = Nothing
                Conjunto = Nothing
                Tarea = Nothing
            Else
                Common_Class.DisplayError(Me, "La ubicacaion destino debe de ser numerica.", False)
            End If
        Else
            Common_Class.DisplayError(Me, "Es necesario indicar la ubicacion destino.", False)
        End If
    End Sub

End Class
