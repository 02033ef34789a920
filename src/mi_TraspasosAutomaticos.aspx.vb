' Lets a user pick pallets (conjuntos) or containers in one warehouse that have no pending
' movement, and queue automatic transfer tasks for them to a single destination location. Every
' request first checks permissions. The first request fills the filters from the session and query
' string and loads the grid through Recupera and refreshGrid. Sorting goes through
' refreshGrid(campo), which keeps the chosen column and direction in ViewState so later filter
' refreshes reuse it. The transfer button runs TraspasarConCheck, which deletes and re-adds a task
' (type 6, state Especificada) for each conjunto behind each checked row, then reloads the grid.
#Region "Imports..."

Imports System.Web.UI.WebControls

#End Region


Public Class mi_TraspasosAutomaticos
    Inherits System.Web.UI.Page

#Region "Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' State of the transfer tasks this page creates: ConjuntoTarea_Class._SeleccionaPorTraspasoAutomatico
    ''' hands type-6 tasks in state 4 to the automatic transfer.
    ''' </summary>
    Private Enum EstadoTareas
        Especificada = 4
    End Enum

#Region "Metodos..."

    ''' <summary>
    ''' Reloads the grid from the filter boxes with the last order saved by refreshGrid(campo), or
    ''' IDConjunto ascending when no column has been sorted yet. txtIDBodega and txtIDCompania must
    ''' hold whole numbers or CLng throws. In the code here it is called only from Recupera, which
    ''' returns early on a blank warehouse.
    ''' </summary>
    Private Sub refreshGrid()
        ' *****************************************************************
        ' Sobrecarga
        ' *****************************************************************

        Dim w_Objeto As New Conjunto_Class

        '*** ASIGNA LOS PARAMETROS
        w_Objeto.IDBodega = CLng(txtIDBodega.Text)

        ' In VB a string compared with Nothing is compared as an empty string, so each optional
        ' filter stays unset when its box is blank.
        If txtIDConjunto.Text <> Nothing Then
            w_Objeto.IDConjunto = Trim(txtIDConjunto.Text)
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            w_Objeto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            w_Objeto.IDProducto = txtIDProducto.Text.Trim
            ' The product name is looked up again on every load so it follows the product filter,
            ' and it is cleared when that filter is blank.
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then
            ' The location filter must parse as an Integer for CInt to succeed.
            w_Objeto.IDUbicacion = CInt(txtIDUbicacion.Text)
        End If

        If txtLoteInterno.Text <> Nothing Then
            w_Objeto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        If txtLoteProveedor.Text <> Nothing Then
            w_Objeto.LoteProveedor = Trim(txtLoteProveedor.Text)
        End If

        If txtLoteFabricante.Text <> Nothing Then
            w_Objeto.LoteFabricante = Trim(txtLoteFabricante.Text)
        End If

        w_Objeto.IDCompania = CLng(txtIDCompania.Text)
        w_Objeto.CampoOrdena = "IDConjunto"
        w_Objeto.TipoOrdena = "ASC"
        ' ViewState holds an order only after a header click. Both keys are written together in
        ' refreshGrid(campo), so TipoOrdena is present whenever CampoOrdena is.
        If ViewState("CampoOrdena") IsNot Nothing Then
            w_Objeto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            w_Objeto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim w_DS As DataSet

        ' With the container box checked, the grouped query is used and the grid's key column
        ' holds container ids instead of conjunto ids; TraspasarConCheck reads that column
        ' according to the same checkbox.
        If chkContenedor.Checked Then
            w_DS = w_Objeto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteAgrupadoContenedor)
        Else
            w_DS = w_Objeto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)
        End If

        ' When the query fails, DataBind is skipped and only the error is shown.
        If w_Objeto.Err Then
            Common_Class.DisplayError(Me, w_Objeto.ErrorStr)
        Else
            DGDatos.DataSource = w_DS
            DGDatos.DataBind()
        End If

        w_Objeto = Nothing
        ' The DataSet is disposed only after DataBind has copied its rows into grid items.
        If w_DS IsNot Nothing Then w_DS.Dispose() : w_DS = Nothing
    End Sub
    ''' <summary>
    ''' Runs the same query as refreshGrid(), but driven by a header click: it picks the new order,
    ''' saves it in ViewState, then reloads.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim w_Objeto As New Conjunto_Class
        Dim w_DS As DataSet

        ' IDProducto and IDUbicacion are sent with the prefix C.; any other sort expression is
        ' passed through unchanged.
        Select Case _CampoOrdena
            Case "IDProducto"
                w_Objeto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                w_Objeto.CampoOrdena = "C.IDUbicacion"
            Case Else
                w_Objeto.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort remembers the last column sorted ascending. Example: clicking IDProducto sets
        ' lblSort to IDProducto and sorts ASC. Clicking it again clears lblSort and sorts DESC. A
        ' third click sorts ASC again, because lblSort no longer matches.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            w_Objeto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            w_Objeto.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the mapped name, such as C.IDProducto, while lblSort keeps the raw
        ' expression, so filter refreshes reuse exactly the order sent here.
        ViewState("CampoOrdena") = w_Objeto.CampoOrdena
        ViewState("TipoOrdena") = w_Objeto.TipoOrdena

        w_Objeto.IDBodega = CLng(txtIDBodega.Text)

        If txtIDConjunto.Text <> Nothing Then
            w_Objeto.IDConjunto = Trim(txtIDConjunto.Text)
        End If

        If txtDocumentoIngreso.Text <> Nothing Then
            w_Objeto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        End If

        If txtIDProducto.Text <> Nothing Then
            w_Objeto.IDProducto = txtIDProducto.Text.Trim
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then
            w_Objeto.IDUbicacion = CInt(txtIDUbicacion.Text)
        End If

        If txtLoteInterno.Text <> Nothing Then
            w_Objeto.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        If txtLoteProveedor.Text <> Nothing Then
            w_Objeto.LoteProveedor = Trim(txtLoteProveedor.Text)
        End If

        If txtLoteFabricante.Text <> Nothing Then
            w_Objeto.LoteFabricante = Trim(txtLoteFabricante.Text)
        End If

        w_Objeto.IDCompania = CLng(txtIDCompania.Text)

        If chkContenedor.Checked Then
            w_DS = w_Objeto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendienteAgrupadoContenedor)
        Else
            w_DS = w_Objeto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)
        End If

        If w_Objeto.Err Then
            Common_Class.DisplayError(Me, w_Objeto.ErrorStr)
        Else
            DGDatos.DataSource = w_DS
            DGDatos.DataBind()
        End If

        w_Objeto = Nothing
        If w_DS IsNot Nothing Then w_DS.Dispose() : w_DS = Nothing

    End Sub
    ''' <summary>
    ''' Clears the destination and the grid selection, shows the warehouse name and reloads the
    ''' grid. When no warehouse is set it stops after clearing, so refreshGrid never runs CLng on a
    ''' blank txtIDBodega.
    ''' </summary>
    Private Sub Recupera()
        ' The destination is cleared on every reload, so each transfer batch needs it typed again.
        txtIDUbicacionDestino.Text = Nothing
        DGDatos.SelectedIndex = -1
        If txtIDBodega.Text = Nothing Then Exit Sub
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))

        If txtIDProducto.Text.Trim <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        Call refreshGrid()

    End Sub

    Private Sub Traspasar()
        Dim w_Objeto As New Traspaso_Class
        Dim w_IDConjunto As String
        Dim w_Usuario As String
        Dim w_IDBodega As Long
        Dim w_IDUbicacionDestino As Long
        Dim w_IDRol As Integer

        w_IDConjunto = txtIDConjuntoTraspasar.Text.Trim
        w_Usuario = User.Identity.Name
        w_IDBodega = CLng(txtIDBodega.Text)
        w_IDUbicacionDestino = CLng(txtIDUbicacionDestino.Text)
        w_IDRol = Session("Rol")

        Call w_Objeto.TraspasoInterno(w_IDConjunto,
                             w_Usuario,
                             w_IDBodega,
                             w_IDUbicacionDestino,
                             w_IDRol)

        If Not w_Objeto.Err Then
            Call Recupera()
            Common_Class.DisplayMsg(Me,
                                    "Traspaso de pallet",
                                    "Traspaso completado con exito")
        Else
            Common_Class.DisplayError(Me, w_Objeto.ErrorStr)
        End If

        w_Objeto = Nothing

    End Sub
    Private Function TraspasarChk() As Boolean

        Dim w_Objeto As New Traspaso_Class
        Dim w_IDConjunto As String
        Dim w_Usuario As String
        Dim w_IDBodega As Long
        Dim w_IDUbicacionDestino As Long
        Dim w_IDRol As Integer
        Dim w_Regresa As Boolean

        w_IDConjunto = txtIDConjuntoTraspasar.Text.Trim
        w_Usuario = User.Identity.Name
        w_IDBodega = CLng(txtIDBodega.Text)
        w_IDUbicacionDestino = CLng(txtIDUbicacionDestino.Text)
        w_IDRol = Session("Rol")

        Call w_Objeto.TraspasoInterno(w_IDConjunto,
                             w_Usuario,
                             w_IDBodega,
                             w_IDUbicacionDestino,
                             w_IDRol)

        w_Regresa = w_Objeto.Err
        If w_Objeto.Err Then
            Common_Class.DisplayError(Me, w_Objeto.ErrorStr)
        End If

        w_Objeto = Nothing
        Return Not w_Regresa

    End Function


    ''' <summary>
    ''' Fills the fixed company fields from the session and the filters from the query string. The
    ''' filters and the first grid load happen only when an IDBodega parameter is present; without
    ''' it the grid stays empty.
    ''' </summary>
    Private Sub InicializaForma()
        '*** DATOS FIJOS
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")

        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            txtIDConjunto.Text = Page.Request.QueryString.Get("IDConjuntoFiltro")
            txtDocumentoIngreso.Text = Page.Request.QueryString.Get("DocumentoIngreso")
            txtIDProducto.Text = Page.Request.QueryString.Get("IDProducto")

            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(txtIDCompania.Text, txtIDProducto.Text.Trim)
            End If

            txtIDUbicacion.Text = Page.Request.QueryString.Get("IDUbicacion")
            txtLoteInterno.Text = Page.Request.QueryString.Get("LoteInterno")
            Call Recupera()
        End If

    End Sub
    ''' <summary>
    ''' Runs on every request, before anything else in Page_Load.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim w_Objeto As New Seguridad_Class
        Dim w_Sistema As Integer
        Dim w_Modulo As Integer
        Dim w_Opcion As Integer
        Dim w_Submenu As Integer

        If Page.IsPostBack Then w_Objeto.EliminaCookie(Page)

        ' *******************************************************
        ' Verifica permisos de acceso
        ' *******************************************************
        w_Sistema = 1	'*** Bodegas
        w_Modulo = 2	'*** Operaciones
        w_Opcion = 10	'*** Traspasos automaticos
        w_Submenu = 5	'*** Tareas

        ' Response.Redirect(url) ends the response by default, so a user without access gets no
        ' further page processing.
        If Not w_Objeto.Valida(User.Identity.Name, Session("Rol"), w_Sistema, w_Modulo, w_Opcion, w_Submenu) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        w_Objeto = Nothing

    End Sub

#End Region

#Region "Eventos..."

    ''' <summary>
    ''' Permissions are checked on every request. The field setup and the client script wiring run
    ''' on the first request only.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        Call ValidaPermisos()

        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call InicializaForma()

            Common_Class.LongitudTextConjunto(Session("Cia"), txtIDConjunto)
            ' The header checkbox calls the client SelectAll function, passing its own ClientID.
            CType(FindControl("chkAsigAll"), CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" + CType(FindControl("chkAsigAll"), CheckBox).ClientID + "')")


            ' The button disables itself on click to block a second submission. A disabled button
            ' cannot post itself, so the postback is raised explicitly through the postback
            ' reference script.
            cmdTraspasar.Attributes.Add("onclick", " this.disabled = true; " + ClientScript.GetPostBackEventReference(cmdTraspasar, ""))

        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The toggling between ascending and descending is done in refreshGrid(campo).
        Call refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged

        cmdTraspasar.Disabled = False
        ' Selecting a row enables the transfer button and copies that row's second cell into
        ' txtIDConjuntoTraspasar.
        txtIDConjuntoTraspasar.Text = DGDatos.SelectedItem.Cells(1).Text

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after all data rows, so Items.Count then equals the rows
                ' shown; with 12 rows the footer reads "Registros: 12".
                e.Item.Cells(1).Text = "Registros: " + DGDatos.Items.Count.ToString
        End Select

    End Sub

    Private Sub cmdTraspasar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTraspasar.ServerClick
        Call TraspasarConCheck()
    End Sub

    ''' <summary>
    ''' Validates the destination, then walks every grid row. For each checked row it looks up the
    ''' conjuntos behind it and, one by one, deletes their task and adds a new type-6 task in state
    ''' Especificada from their current location to the destination. The first failing delete,
    ''' failing add or empty lookup stops the whole batch. Tasks already written for earlier rows
    ''' are left in place by this method.
    ''' </summary>
    Private Sub TraspasarConCheck()

        If txtIDUbicacionDestino.Text <> Nothing Then
            ' IsNumeric only checks the text; the text itself is later assigned to
            ' IDUbicacionFinal.
            If IsNumeric(txtIDUbicacionDestino.Text) Then

                Dim w_Objeto As New Conjunto_Class
                Dim w_ObjTarea As New ConjuntoTarea_Class
                Dim w_DT As DataTable
                Dim i As Long
                ' w_Consecutivo indexes w_DT.Rows in step with the For Each loop and is reset
                ' after each checked row, so it always points at the current row.
                Dim w_Consecutivo As Integer = 0
                Dim w_Cantidad As TextBox
                Dim w_SeleccionaçExiste As Boolean = False
                ' Starts True, so with no checked row the outcome is decided only by
                ' w_SeleccionaçExiste.
                Dim w_Proceso As Boolean = True

                For i = 0 To DGDatos.Items.Count - 1
                    ' The selection checkbox is read as the second control in Cells(0); the
                    ' quantity box is found by its id txtGrid.
                    If CType(DGDatos.Items(CInt(i)).Cells(0).Controls(1), CheckBox).Checked Then
                        w_Cantidad = CType(DGDatos.Items(CInt(i)).FindControl("txtGrid"), TextBox)

                        w_SeleccionaçExiste = True
                        txtIDConjuntoTraspasar.Text = DGDatos.Items(CInt(i)).Cells(2).Text

                        If chkContenedor.Checked Then
                            ' In container mode the key cell is used as IDContenedor, so the
                            ' lookup runs by container rather than by conjunto.
                            w_Objeto.IDContenedor = DGDatos.Items(CInt(i)).Cells(2).Text
                        Else
                            w_Objeto.IDConjunto = DGDatos.Items(CInt(i)).Cells(2).Text
                        End If
                        ' The same Conjunto_Class object is reused for every checked row; only the
                        ' key property matching the mode is set each time.
                        w_DT = w_Objeto.SeleccionaBuscaGeneral(False).Tables(0)
                        If w_DT.Rows.Count > 0 Then
                            For Each w_DR As DataRow In w_DT.Rows
                                '*** Elimina
                                w_ObjTarea.IDConjunto = w_DT.Rows(w_Consecutivo).Item("IDConjunto")
                                ' Elimina runs for the conjunto before Agrega. If it fails, the
                                ' batch stops before anything is added for that conjunto.
                                w_ObjTarea.Elimina()
                                If Not w_ObjTarea.Err Then
                                    '*** Asigna la propiedades
                                    w_ObjTarea.IDBodega = w_DT.Rows(w_Consecutivo).Item("IDBodega")
                                    w_ObjTarea.IDCompania = w_DT.Rows(w_Consecutivo).Item("IDCompania")
                                    w_ObjTarea.IDEstadoTarea = EstadoTareas.Especificada
                                    w_ObjTarea.IDUbicacionActual = w_DT.Rows(w_Consecutivo).Item("IDUbicacion")
                                    ' Every task in the batch gets the same destination.
                                    w_ObjTarea.IDUbicacionFinal = txtIDUbicacionDestino.Text

                                    ' A blank quantity box moves each conjunto's full Cantidad. A
                                    ' typed quantity is applied to every conjunto found for that
                                    ' row: a container row returning three conjuntos with 5 typed
                                    ' gives each of the three tasks CantidadTransito 5.
                                    If w_Cantidad.Text = Nothing Then
                                        w_ObjTarea.CantidadTransito = w_DT.Rows(w_Consecutivo).Item("Cantidad")
                                    Else
                                        w_ObjTarea.CantidadTransito = w_Cantidad.Text
                                    End If
                                    w_ObjTarea.IDTipoTarea = 6
                                    w_ObjTarea.Agrega()

                                    If w_ObjTarea.Err Then
                                        Common_Class.DisplayError(Me, w_ObjTarea.ErrorStr)
                                        w_Proceso = False
                                        Exit For
                                    Else
                                        w_Proceso = True
                                    End If
                                Else
                                    Common_Class.DisplayError(Me, w_ObjTarea.ErrorStr)
                                    w_Proceso = False
                                    Exit For
                                End If
                                w_Consecutivo = w_Consecutivo + 1
                            Next
                            w_Consecutivo = 0
                        Else
                            Common_Class.DisplayError(Me, "No hay registros por traspasar.")
                            w_Proceso = False
                        End If
                        ' A failure in the inner loop also ends the outer loop, so later checked
                        ' rows are not processed.
                        If Not w_Proceso Then Exit For

                    End If
                Next

                ' Only a complete batch reloads the grid through Recupera, which also clears the
                ' destination. After a failure the grid and destination stay as they were.
                If w_SeleccionaçExiste Then
                    If w_Proceso Then
                        Call Recupera()
                        Common_Class.DisplayMsg(Me,
                                        "Traspaso de pallet automatico",
                                        "Tareas automaticas, generadas con exito.")

                    End If
                Else
                    Common_Class.DisplayMsg(Me,
                                        "Traspaso de pallet",
                                        "Seleccionar al menos un pallet a traspasar")
                End If

                ' The id box is cleared in every outcome once the destination checks have passed.
                txtIDConjuntoTraspasar.Text = Nothing
                w_Objeto = Nothing
                w_ObjTarea = Nothing
            Else
                Common_Class.DisplayError(Me, "La ubicacaion destino debe de ser numerica.")
            End If
        Else
            Common_Class.DisplayError(Me, "Es necesario indicar la ubicacion destino.")
        End If

    End Sub

#End Region


    ''' <summary>
    ''' Switching mode re-runs the filter only when the grid already shows rows, so its key column
    ''' then matches the new mode.
    ''' </summary>
    Protected Sub chkContenedor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkContenedor.CheckedChanged
        If DGDatos.Items.Count > 0 Then
            Call cmdAplicaFiltro_ServerClick(sender, e)
        End If
    End Sub
End Class
