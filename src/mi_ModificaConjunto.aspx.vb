''' <summary>
''' Lists a warehouse's pallet records that have no pending movement, filtered and sorted on the
''' page, and applies one set of edits to every checked row. Page_Load checks permissions on every
''' request and, on first load, fills the filters from the query string and binds the grid through
''' Recupera and refreshGrid. The edit button runs EditarConCheck, which calls EdicionChk once per
''' checked row. When the container type changes, EdicionChk creates an internal movement document,
''' logs extra transactions, adjusts warehouse inventory and exports the document. The helpers
''' report failure through the shared _Err and _ErrorStr fields, and the sort order is kept in
''' ViewState and lblSort across postbacks.
''' </summary>
Public Class mi_ModificaConjunto
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Shared error flag. _AgregaDocumentoMovimientoInterno, Interfaz and _ModificaInventarioBodega
    ''' set it, and EdicionChk reads it. EdicionChk resets it at the start of each row so that an
    ''' earlier row's failure does not carry over.
    ''' </summary>
    Protected _Err As Boolean
    Protected _ErrorStr As String

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds a filter from the non-empty filter boxes, sorts by the column stored in ViewState
    ''' (IDConjunto ascending if none), and binds the matching pallets without pending movement to
    ''' the grid.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Conjunto As New Conjunto_Class
        Dim _Dataset As DataSet

        ' CLng fails on an empty warehouse box; Recupera returns before calling this when that box
        ' is empty.
        _Conjunto.IDBodega = CLng(txtIDBodega.Text)

        ' In VB, a string compared with Nothing is treated as compared with an empty string, so an
        ' empty box adds no filter.
        If txtIDConjunto.Text <> Nothing Then _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        If txtDocumentoIngreso.Text <> Nothing Then _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        If txtIDProducto.Text <> Nothing Then
            _Conjunto.IDProducto = txtIDProducto.Text.Trim
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDUbicacion.Text <> Nothing Then _Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        If txtLoteInterno.Text <> Nothing Then _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)

        _Conjunto.IDCompania = CLng(txtIDCompania.Text)

        _Conjunto.CampoOrdena = "IDConjunto"
        _Conjunto.TipoOrdena = "ASC"
        ' Once a header has been clicked, refreshes after filtering or editing keep that column
        ' and direction.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Conjunto.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Conjunto.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        _Dataset = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        ' On a query error the grid is not rebound, so it keeps showing its previous rows.
        If _Conjunto.Err Then

            DisplayError(Me, _Conjunto.ErrorStr, False)

        Else

            DGDatos.DataSource = _Dataset
            DGDatos.DataBind()

        End If

        _Conjunto = Nothing

        ' DataBind has already built the grid items from the dataset, so it can be released here.
        If Not _Dataset Is Nothing Then
            _Dataset.Dispose()
            _Dataset = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Header-click variant. It works out the sort column and direction, stores them for later
    ''' refreshes, then runs the same filtered query as the parameterless overload.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Conjunto As New Conjunto_Class
        Dim _Dataset As DataSet

        ' IDProducto and IDUbicacion are passed to the query qualified as C.IDProducto and
        ' C.IDUbicacion; every other sort expression is passed unchanged.
        Select Case _CampoOrdena
            Case "IDProducto"
                _Conjunto.CampoOrdena = "C.IDProducto"
            Case "IDUbicacion"
                _Conjunto.CampoOrdena = "C.IDUbicacion"
            Case Else
                _Conjunto.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort remembers the last column sorted ascending. Clicking IDProducto gives ASC and
        ' sets lblSort to IDProducto. A second click gives DESC and clears lblSort, so a third
        ' click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Conjunto.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Conjunto.TipoOrdena = "ASC"
        End If
        ' The stored value is the mapped name, e.g. C.IDProducto, which the parameterless overload
        ' passes straight to the query.
        ViewState("CampoOrdena") = _Conjunto.CampoOrdena
        ViewState("TipoOrdena") = _Conjunto.TipoOrdena

        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        If txtIDConjunto.Text <> Nothing Then _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        If txtDocumentoIngreso.Text <> Nothing Then _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        If txtIDProducto.Text <> Nothing Then
            _Conjunto.IDProducto = txtIDProducto.Text.Trim
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If
        If txtIDUbicacion.Text <> Nothing Then _Conjunto.IDUbicacion = CInt(txtIDUbicacion.Text)
        If txtLoteInterno.Text <> Nothing Then _Conjunto.LoteInterno = Trim(txtLoteInterno.Text)

        _Conjunto.IDCompania = CLng(txtIDCompania.Text)

        _Dataset = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        If _Conjunto.Err Then

            DisplayError(Me, _Conjunto.ErrorStr, False)

        Else

            DGDatos.DataSource = _Dataset
            DGDatos.DataBind()

        End If

        _Conjunto = Nothing

        If Not _Dataset Is Nothing Then
            _Dataset.Dispose()
            _Dataset = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reloads the grid from the current filters. It clears the manufacturer lot box and the grid
    ''' selection first, and does nothing more when no warehouse is set.
    ''' </summary>
    Private Sub Recupera()
        txtLoteFabricante.Text = Nothing
        DGDatos.SelectedIndex = -1

        If txtIDBodega.Text = Nothing Then Exit Sub
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        If txtIDProducto.Text.Trim <> Nothing Then
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
        Else
            txtNombreProducto.Text = Nothing
        End If

        refreshGrid()

    End Sub

    ''' <summary>
    ''' Applies the entered edit fields to the pallet whose ID is in txtIDConjuntoEditar. The return
    ''' value first holds the error state and is negated at the end, so True means success, which
    ''' EditarConCheck uses to decide whether to continue.
    ''' </summary>
    Private Function EdicionChk() As Boolean
        Dim _Conjunto As New Conjunto_Class
        Dim _TransConjunto As New TransConjunto_Class
        Dim _IDConjunto As String
        Dim _Usuario As String
        Dim _IDBodega As Long
        Dim _IDRol As Integer
        Dim _IDTipoContenedorViejo As Long
        Dim _IDDocumentoMovimientoInterno As String

        _IDConjunto = txtIDConjuntoEditar.Text.Trim

        _Usuario = User.Identity.Name
        _IDBodega = CLng(txtIDBodega.Text)
        _IDRol = CInt(Session("Rol"))
        _IDTipoContenedorViejo = 0
        _IDDocumentoMovimientoInterno = Nothing

        _Err = False

        _Conjunto.IDConjunto = _IDConjunto
        ' Loads the stored record by key, so fields the user left empty keep their saved values
        ' when Modifica writes the record back.
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        ' Dates overwrite the stored value only when the box parses as a date; any other text is
        ' ignored.
        If IsDate(txtFechaCaducidad.Text) Then _Conjunto.FechaCaducidad = CDate(txtFechaCaducidad.Text)
        If IsDate(txtFechaFabricacion.Text) Then _Conjunto.FechaFabricacion = CDate(txtFechaFabricacion.Text)
        If txtLoteProveedor.Text <> Nothing Then _Conjunto.LoteProveedor = txtLoteProveedor.Text.Trim
        If txtLoteFabricante.Text <> Nothing Then _Conjunto.LoteFabricante = txtLoteFabricante.Text.Trim
        If txtFacturaOriginal.Text <> Nothing Then _Conjunto.FacturaOriginal = txtFacturaOriginal.Text.Trim
        If txtIDRecepcionTransporte.Text <> Nothing Then _Conjunto.IDRecepcionTransporte = txtIDRecepcionTransporte.Text.Trim
        If txtDestinoID.Text <> Nothing Then _Conjunto.IDDestino = txtDestinoID.Text.Trim

        ' Keeps the stored container type before overwriting it, so a real change can be detected.
        ' It stays 0 when no new type was entered.
        If txtIDTipoContenedor.Text <> Nothing Then
            _IDTipoContenedorViejo = _Conjunto.IDTipoContenedor
            _Conjunto.IDTipoContenedor = CInt(txtIDTipoContenedor.Text)
        End If

        If txtNota1.Text <> Nothing Then _Conjunto.Nota1 = txtNota1.Text
        If txtNota2.Text <> Nothing Then _Conjunto.Nota2 = txtNota2.Text

        ' Example: a stored type of 3 with 5 entered creates a movement document, while 3 entered
        ' again does not. On failure the helper sets _Err, which stops the save below.
        If txtIDTipoContenedor.Text <> Nothing And _IDTipoContenedorViejo <> _Conjunto.IDTipoContenedor Then
            ' Entra, si fue seleccionado un nuevo contenedor
            ' y si estaban distintos (porque a veces se selecciona el mismo despues de todo)
            _IDDocumentoMovimientoInterno = _AgregaDocumentoMovimientoInterno(_Conjunto)
        End If

        If Not _Err Then

            ' The transaction copies the pallet after the edits have been applied, so it logs the
            ' new values.
            _TransConjunto.CopiaConjunto(_Conjunto)

            _TransConjunto.FechaHora = Date.Now
            _TransConjunto.IDUsuario = User.Identity.Name
            _TransConjunto.IDTipoTransaccion = 65
            _TransConjunto.IDRol = CInt(Session("Rol"))

            ' The transaction is tied to the movement document only when one was created for a
            ' container change.
            If _IDDocumentoMovimientoInterno <> Nothing Then
                _TransConjunto.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
            End If

            _Conjunto.Modifica()
            ' The transaction is written only after the pallet update succeeded.
            If Not _Conjunto.Err Then _TransConjunto.Agrega()

            EdicionChk = _Conjunto.Err

            If Not _Conjunto.Err Then

                ' For a container change, two extra transactions are logged: type 69 with the old
                ' container and type 70 with the new one. Inventory is then adjusted, and the
                ' document is exported only if that adjustment succeeded.
                If txtIDTipoContenedor.Text <> Nothing And _IDTipoContenedorViejo <> _Conjunto.IDTipoContenedor Then
                    _TransConjunto.IDTipoContenedor = CInt(_IDTipoContenedorViejo)
                    _TransConjunto.IDTipoTransaccion = 69
                    _TransConjunto.Agrega()
                    _TransConjunto.IDTipoContenedor = _Conjunto.IDTipoContenedor
                    _TransConjunto.IDTipoTransaccion = 70
                    _TransConjunto.Agrega()
                    _ModificaInventarioBodega(_Conjunto, _IDTipoContenedorViejo)
                    If Not _Err And _IDDocumentoMovimientoInterno <> Nothing Then
                        Interfaz(_IDDocumentoMovimientoInterno)
                    End If
                    ' The pallet and its transactions are already saved by this point, so an
                    ' inventory or export error is reported and the row counts as failed, which
                    ' stops the loop in EditarConCheck.
                    If _Err Then
                        DisplayError(Me, _ErrorStr, False)
                        EdicionChk = True
                    End If
                End If

            Else
                DisplayError(Me, _Conjunto.ErrorStr, False)
            End If

        Else
            DisplayError(Me, _ErrorStr, False)
            EdicionChk = True
        End If

        _Conjunto = Nothing

        ' Turns the error flag into the success result that callers expect.
        EdicionChk = Not EdicionChk

    End Function

    ''' <summary>
    ''' Takes the next internal-movement number from the sequence for the pallet's warehouse and
    ''' company and saves a document header that names the pallet in its note. It returns the new
    ''' ID, or Nothing with _Err and _ErrorStr set when either step fails.
    ''' </summary>
    Private Function _AgregaDocumentoMovimientoInterno(ByVal _conjunto As Conjunto_Class) As String
        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaMovimientoInterno)
        Dim _DocumentoMovimientoInterno As New DocumentoMovimientoInterno_Class

        _Secuencia.IDBodega = _conjunto.IDBodega
        _Secuencia.IDCompania = _conjunto.IDCompania

        _DocumentoMovimientoInterno.IDDocumentoMovimientoInterno = _Secuencia.GeneraSecuencia()

        If Not _Secuencia.Err Then
            _DocumentoMovimientoInterno.IDBodega = _conjunto.IDBodega
            _DocumentoMovimientoInterno.IDCompania = _conjunto.IDCompania
            _DocumentoMovimientoInterno.IDMotivoControlCalidad = 0
            _DocumentoMovimientoInterno.FechaDocumento = Date.Now
            _DocumentoMovimientoInterno.Observacion = "Ajuste por edición de pallet: " & _conjunto.IDConjunto
            _DocumentoMovimientoInterno.Nota1 = Nothing
            _DocumentoMovimientoInterno.Nota2 = Nothing

            _DocumentoMovimientoInterno.Agrega()

            If Not _DocumentoMovimientoInterno.Err Then
                _AgregaDocumentoMovimientoInterno = _DocumentoMovimientoInterno.IDDocumentoMovimientoInterno
            Else
                _Err = _DocumentoMovimientoInterno.Err
                _ErrorStr = _DocumentoMovimientoInterno.ErrorStr
                _AgregaDocumentoMovimientoInterno = Nothing
            End If

        Else
            _Err = _Secuencia.Err
            _ErrorStr = _Secuencia.ErrorStr
            _AgregaDocumentoMovimientoInterno = Nothing
        End If

        _Secuencia = Nothing
        _DocumentoMovimientoInterno = Nothing
    End Function

    ''' <summary>
    ''' Exports the movement document. If the first attempt fails with a busy, deadlock or timeout
    ''' message, it waits 2 seconds and retries, up to 5 more times. Any other error ends the
    ''' retries at once, and a final failure is copied into _Err and _ErrorStr.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim _Interfaz As New Interfaz_Class
        Dim _ContadorIntentos As Integer

        _ContadorIntentos = 0

        _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)

        If _Interfaz.Err Then
            Do While _ContadorIntentos < 5
                ' CompareMethod.Text makes these message checks case-insensitive, so only these
                ' three transient-looking errors are retried.
                If InStr(_Interfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or _
                    InStr(_Interfaz.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or _
                    InStr(_Interfaz.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then

                    System.Threading.Thread.Sleep(2000)

                    _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)

                    If Not _Interfaz.Err Then
                        Exit Do
                    End If

                Else
                    Exit Do
                End If

                _ContadorIntentos = _ContadorIntentos + 1
            Loop
        End If

        If _Interfaz.Err Then
            _Err = True
            _ErrorStr = _Interfaz.ErrorStr
        End If

        _Interfaz = Nothing
    End Sub

    ''' <summary>
    ''' Moves the pallet's quantity in warehouse inventory from the old container type to the new
    ''' one, but only when the product's criteria say container type applies; otherwise it does
    ''' nothing and returns 0. The return value is the count of existing rows matching the new key,
    ''' and the caller ignores it.
    ''' </summary>
    Private Function _ModificaInventarioBodega(ByRef _Conjunto As Conjunto_Class, ByRef _IDTipoContenedorViejo As Long) As Double
        Dim _InventarioBodega As New InventarioBodega_Class
        Dim _Criterio As New CriterioSurtido_Class

        ' Starts clear so that _Err reflects only this adjustment.
        _Err = False
        _ErrorStr = Nothing

        _Criterio.IDCompania = _Conjunto.IDCompania
        _Criterio.IDProducto = _Conjunto.IDProducto

        _Criterio.SeleccionaProceso()

        If Not _Criterio.Err Then
            If _Criterio.AplicaTipoContenedor = "SI" Then

                _InventarioBodega.IDBodega = _Conjunto.IDBodega
                _InventarioBodega.IDCompania = _Conjunto.IDCompania
                _InventarioBodega.IDProducto = _Conjunto.IDProducto
                _InventarioBodega.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
                _InventarioBodega.IDTipoContenedor = _Conjunto.IDTipoContenedor

                ' The inventory key uses the pallet's own internal lot only when lots apply and
                ' the lot type is LoteInterno; otherwise all such stock falls under GENERICO.
                If _Criterio.AplicaLote = "SI" And _Criterio.IDTipoLote = "LoteInterno" Then
                    _InventarioBodega.LoteInterno = _Conjunto.LoteInterno
                Else
                    _InventarioBodega.LoteInterno = "GENERICO"
                End If

                If _Criterio.AplicaArmado = "SI" Then
                    _InventarioBodega.CajaXConjunto = _Conjunto.CajaXConjunto
                    _InventarioBodega.UnidadXCaja = _Conjunto.UnidadXCaja
                Else
                    ' When assembly does not apply, -1 is used for both per-pallet fields in the
                    ' key instead of the pallet's values.
                    _InventarioBodega.CajaXConjunto = -1
                    _InventarioBodega.UnidadXCaja = -1.0
                End If

                _ModificaInventarioBodega = _InventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorLlave)

                ' If a row already exists for the new key, its inventory is modified with the
                ' pallet quantity; otherwise a new row is added with that quantity and nothing
                ' assigned.
                If _ModificaInventarioBodega > 0.0 Then
                    _InventarioBodega.Inventario = _Conjunto.Cantidad
                    _InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
                Else
                    _InventarioBodega.Asignado = 0.0
                    _InventarioBodega.Inventario = _Conjunto.Cantidad
                    _InventarioBodega.Agrega()
                End If

                If Not _InventarioBodega.Err Then
                    ' The row for the old container type is then modified with the quantity
                    ' negated; a pallet of 40 passes -40.
                    _InventarioBodega.IDTipoContenedor = CInt(_IDTipoContenedorViejo)
                    _InventarioBodega.Inventario = (_Conjunto.Cantidad * -1.0)
                    _InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)

                    If _InventarioBodega.Err Then
                        _Err = _InventarioBodega.Err
                        _ErrorStr = _InventarioBodega.ErrorStr
                    End If

                Else
                    _Err = _InventarioBodega.Err
                    _ErrorStr = _InventarioBodega.ErrorStr
                End If

            End If

        Else
            _Err = _Criterio.Err
            _ErrorStr = _Criterio.ErrorStr
        End If

        _InventarioBodega = Nothing
        _Criterio = Nothing
    End Function

    ''' <summary>
    ''' Takes the company from the session, and the warehouse and filter values from the query
    ''' string. Without an IDBodega parameter the grid stays empty.
    ''' </summary>
    Private Sub InicializaForma()

        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))

        ' Warehouse and filters come from the URL, so a link can open the page already filtered.
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")

        If txtIDBodega.Text <> Nothing Then

            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            txtIDConjunto.Text = Me.Page.Request.QueryString.Get("IDConjuntoFiltro")
            txtDocumentoIngreso.Text = Me.Page.Request.QueryString.Get("DocumentoIngreso")
            txtIDProducto.Text = Me.Page.Request.QueryString.Get("IDProducto")
            If txtIDProducto.Text <> Nothing Then
                txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtIDProducto.Text.Trim)
            End If
            txtIDUbicacion.Text = Me.Page.Request.QueryString.Get("IDUbicacion")
            txtLoteInterno.Text = Me.Page.Request.QueryString.Get("LoteInterno")

            Recupera()

        End If

    End Sub

    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' On postbacks a security cookie is removed before the permission check.
        If Page.IsPostBack Then _Seguridad.EliminaCookie(Page)

        ' Users who fail the role check for this page are redirected to the invalid-access page.
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 10, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request, postbacks included; setup and the first grid load
    ''' happen only on the first request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Introducir aquí el código de usuario para inicializar la página
        ValidaPermisos()

        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name

            InicializaForma()

            LongitudTextConjunto(Session("Cia"), txtIDConjunto)

            ' The select-all checkbox calls the client function SelectAll with its own client ID.
            CType(FindControl("chkAsigAll"), CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" & CType(FindControl("chkAsigAll"), CheckBox).ClientID & "')")

            ' The edit button disables itself on click to block a second submit. Because a
            ' disabled button does not post itself, the explicit postback reference still raises
            ' its server click.
            cmdEditar.Attributes.Add("onclick", " this.disabled = true; " & ClientScript.GetPostBackEventReference(cmdEditar, ""))

        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Recupera()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Choosing a grid row enables the edit button and stores that row's first-cell ID.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged

        Me.cmdEditar.Disabled = False
        Me.txtIDConjuntoEditar.Text = Me.DGDatos.SelectedItem.Cells(0).Text

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        ' By the time the footer is bound, all data items exist, so Items.Count is the number of
        ' rows shown.
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
        End Select

    End Sub

    Private Sub cmdEditar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEditar.ServerClick

        ' Rejects the click when no edit field has input, counting dates only when they parse,
        ' because EdicionChk would then save the record unchanged.
        If txtIDTipoContenedor.Text = Nothing And txtNota1.Text = Nothing And txtNota2.Text = Nothing And Not IsDate(txtFechaCaducidad.Text) And Not IsDate(txtFechaFabricacion.Text) And txtLoteProveedor.Text = Nothing And txtLoteFabricante.Text = Nothing And txtDestinoID.Text = Nothing And txtFacturaOriginal.Text = Nothing And txtIDRecepcionTransporte.Text = Nothing Then
            DisplayError(Me, "No hay datos para modificar.", False)
            Exit Sub
        End If

        EditarConCheck()

        ' Unchecks the select-all box after the run.
        chkAsigAll.Checked = False

    End Sub

    ''' <summary>
    ''' Runs EdicionChk for each row whose checkbox, in the grid's last column, is ticked, passing
    ''' the ID through txtIDConjuntoEditar. It stops at the first failure, leaving earlier rows
    ''' saved. It refreshes and shows a success message only if every checked row succeeded.
    ''' </summary>
    Private Sub EditarConCheck()
        Dim _row As Long, _Count As Long, _Edita As Boolean, _Continua As Boolean

        _Count = DGDatos.Items.Count
        _Edita = False
        _Continua = True

        For _row = 0 To _Count - 1

            If CType(DGDatos.Items(CInt(_row)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox).Checked Then
                _Edita = True

                Me.txtIDConjuntoEditar.Text = DGDatos.Items(CInt(_row)).Cells(0).Text

                _Continua = EdicionChk()

                ' EdicionChk has already shown its own error, so only the loop needs to stop.
                If Not _Continua Then
                    _Continua = False
                    Exit For
                End If
            End If

        Next

        If _Edita Then

            If _Continua Then
                Recupera()
                DisplayMsg(Me, "Editar pallet", "Edicion completado con exito", False)
            End If

        Else
            DisplayMsg(Me, "Editar pallet", "Seleccionar al menos un pallet a modificar", False)
        End If

        ' Cleared so that a later single-row selection does not reuse the last edited ID.
        Me.txtIDConjuntoEditar.Text = Nothing

    End Sub

End Class
