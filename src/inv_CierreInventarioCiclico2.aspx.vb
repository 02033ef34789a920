' Lists warehouse locations whose cyclic inventory is in the ready-for-adjustment state, narrowed
' by the coordinate and entry-type filters, and closes the cyclic inventory of each location the
' user ticks. Page_Load checks permissions and, on the first request, fills the filters from the
' query string and runs AplicaFiltro. AplicaFiltro resolves display names, binds the grid through
' refreshGrid and then, when an entry type is set, lets ConfiguracionIngreso decide whether each
' row's checkbox should be re-evaluated. The helper subs report failures through the shared _Err
' and _ErrorStr fields rather than return values, so callers must read those fields right after
' each call. The sort column and direction persist in ViewState, and lblSort remembers the last
' clicked column so that a repeated click reverses the order.
Imports System.Math
Imports LORSANIX.General_Module
Imports System.Web.UI.WebControls

Public Class inv_CierreInventarioCiclico2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Error flag and message filled by ConfiguracionIngreso and UbicacionProductoInventarioSis and
    ''' read by their callers; a new page instance starts each request with False.
    ''' </summary>
    Private _Err As Boolean
    Private _ErrorStr As String
    ''' <summary>
    ''' Inventory state that both the grid query and the per-location difference query filter on.
    ''' </summary>
    Enum EstadoInventario As Integer
        InventariadaListaParaAjuste = 10
    End Enum

    ''' <summary>
    ''' bandera and listaProductos collect the products whose PasilloSurtido was not created, and
    ''' the locations where preparing it threw, across every location closed in one postback. They
    ''' start over on each request and are cleared again after the message is shown.
    ''' </summary>
    Private bandera As Boolean = False
    Private listaProductos As String = ""
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        ' Builds the grid from the stored sort (or the default bodega/location order) and
        ' whichever filter boxes are filled, without changing the sort direction.
        Dim objUbicacionInventario As UbicacionInventario_Class
        Dim dtsDatos As DataSet

        objUbicacionInventario = New UbicacionInventario_Class
        With objUbicacionInventario
            .CampoOrdena = "U.IDBodega, U.IDUbicacion"
            ' lblSort gets the default sort text only before any column has been clicked, so the
            ' toggle in the other overload starts from a known value.
            If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            .IDBodega = txtIDBodega.Text
            .IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste
            ' Only filled boxes become filters; Nave, Area and Sector go through CLng, so
            ' non-numeric text there throws instead of filtering.
            If txtIDNave.Text <> Nothing Then
                .IDNave = CLng(txtIDNave.Text)
            End If
            If txtIDArea.Text <> Nothing Then
                .IDArea = CLng(txtIDArea.Text)
            End If
            If txtIDSector.Text <> Nothing Then
                .IDSector = CLng(txtIDSector.Text)
            End If
            If txtIDPasillo.Text <> Nothing Then
                .IDPasillo = txtIDPasillo.Text.Trim
            End If
            If txtIDLado.Text <> Nothing Then
                .IDLado = txtIDLado.Text.Trim
            End If
            If txtIDUbicacion.Text <> Nothing Then
                .IDUbicacion = txtIDUbicacion.Text
            End If
            dtsDatos = .Selecciona(UbicacionInventario_Class.OpcionConsulta.ListaParaAjuste)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                With DGDatos
                    .DataSource = dtsDatos
                    With chkPaginacion
                        ' A DataGrid throws when CurrentPageIndex is past the last page, which can
                        ' happen after a filter shrinks the result; the catch returns to the first
                        ' page and binds again.
                        Try
                            .Enabled = True
                            DGDatos.DataBind()
                        Catch ex As Exception
                            DGDatos.CurrentPageIndex = 0
                            DGDatos.DataBind()
                        End Try
                    End With
                End With
            End If
        End With
        objUbicacionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Binds the grid sorted by a clicked column and stores that sort in ViewState so later calls
    ''' to refreshGrid() keep it.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objUbicacionInventario As UbicacionInventario_Class
        Dim dtsDatos As DataSet

        objUbicacionInventario = New UbicacionInventario_Class
        With objUbicacionInventario
            'Se necesita identificar el campo clave a ordenar
            Select Case _CampoOrdena
                Case "IDBodega"
                    .CampoOrdena = "U.IDBodega"
                Case "IDUbicacion"
                    .CampoOrdena = "U.IDUbicacion"
                Case "IDNave"
                    .CampoOrdena = "U.IDNave"
                Case "IDArea"
                    .CampoOrdena = "U.IDArea"
                Case "IDSector"
                    .CampoOrdena = "U.IDSector"
                Case "IDPasillo"
                    .CampoOrdena = "U.IDPasillo"
                Case "IDLado"
                    .CampoOrdena = "U.IDLado"
                Case "IDUsoUbicacion"
                    .CampoOrdena = "U.IDUsoUbicacion"
                Case "IDTipoUbicacion"
                    .CampoOrdena = "U.IDTipoUbicacion"
                Case "IDEstadoUbicacion"
                    .CampoOrdena = "U.IDEstadoUbicacion"
                Case Else
                    .CampoOrdena = _CampoOrdena
            End Select
            ' Click toggle: first click on IDNave sets lblSort to "IDNave" with ASC; a second
            ' click matches lblSort, gives DESC and clears lblSort, so a third click is ASC again.
            If _CampoOrdena = lblSort.Text Then
                lblSort.Text = vbNullString
                .TipoOrdena = "DESC"
            Else
                lblSort.Text = _CampoOrdena
                .TipoOrdena = "ASC"
            End If
            ViewState("CampoOrdena") = .CampoOrdena
            ViewState("TipoOrdena") = .TipoOrdena
            .IDBodega = txtIDBodega.Text
            .IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste
            If txtIDNave.Text <> Nothing Then
                .IDNave = CLng(txtIDNave.Text)
            End If
            If txtIDArea.Text <> Nothing Then
                .IDArea = CLng(txtIDArea.Text)
            End If
            If txtIDSector.Text <> Nothing Then
                .IDSector = CLng(txtIDSector.Text)
            End If
            If txtIDPasillo.Text <> Nothing Then
                .IDPasillo = txtIDPasillo.Text.Trim
            End If
            If txtIDLado.Text <> Nothing Then
                .IDLado = txtIDLado.Text.Trim
            End If
            If txtIDUbicacion.Text <> Nothing Then
                .IDUbicacion = txtIDUbicacion.Text
            End If
            dtsDatos = .Selecciona(UbicacionInventario_Class.OpcionConsulta.ListaParaAjuste)
            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr)
            Else
                With DGDatos
                    .DataSource = dtsDatos
                    With chkPaginacion
                        Try
                            .Enabled = True
                            DGDatos.DataBind()
                        Catch ex As Exception
                            DGDatos.CurrentPageIndex = 0
                            DGDatos.DataBind()
                        End Try
                    End With
                End With
            End If
        End With
        objUbicacionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Closes one location, then tries to prepare dynamic picking for its products. Returns False
    ''' only when the close reports Err or throws. Anything thrown while preparing picking, with
    ''' PickingDinamico "SI", is added to the picking warning list, and the close is still reported
    ''' as successful.
    ''' </summary>
    Private Function CierreInventarioCiclico(ByVal _IDUbicacion As Long) As Boolean
        Dim objInventario As Inventario_Class
        Dim _IDBodega, _IDCompania As Long
        Dim _Usuario As String
        Dim _Rol As Integer
        Dim _IDTipoIngreso As Integer
        Dim _IDOrigen As String

        objInventario = New Inventario_Class

        CierreInventarioCiclico = False
        _IDBodega = txtIDBodega.Text
        _IDCompania = txtIDCompania.Text
        _Usuario = lblUsuario.Text.Trim
        ' Bodega, compañía and entry type are converted implicitly from the text boxes;
        ' non-numeric text throws here and ends up in the outer catch, which shows the message and
        ' returns False.
        _Rol = Session("Rol")
        _IDTipoIngreso = txtIDTipoIngreso.Text
        _IDOrigen = txtIDOrigen.Text.Trim

        Dim dtsConjunto As DataSet = Nothing
        Dim objDBNew As DBNew_Class = New DBNew_Class
        Dim strSQL As String = Nothing
        Dim Conjunto As Conjunto_Class = New Conjunto_Class
        Dim objPS As PasilloSurtido_Class = New PasilloSurtido_Class
        Dim _PickingDinamico As String = Nothing
        Dim _PickingDinamicoSector As Integer = 0, _IDSector As Integer = 0

        Try
            With objInventario
                ' Once this close succeeds, nothing that follows can make the function return
                ' False; only the outer catch can still do that.
                .CierraInventarioCiclicoPorUbicacion(_IDBodega, _IDCompania, _Usuario, _Rol, _IDTipoIngreso, _IDOrigen, _IDUbicacion)
                If .Err Then
                    Common_Class.DisplayError(Me, .ErrorStr)
                    Return False
                End If

                ' Picking preparation has its own handler so that its failures only add to the
                ' warning list instead of undoing the reported success of the close.
                Try
                    ' Three separate single-value lookups: the warehouse/company dynamic picking
                    ' switch, the sector it is limited to, and the sector of this location.
                    _PickingDinamico = objDBNew.ObtienePrimerDato("SELECT PickingDinamico FROM ConfiguracionBodegaCompania WHERE IDBodega = '" & _IDBodega & "' AND IDCompania = '" & _IDCompania & "'")
                    _PickingDinamicoSector = objDBNew.ObtienePrimerDato("SELECT PickingDinamicoSector FROM ConfiguracionBodegaCompania WHERE IDBodega = '" & _IDBodega & "' AND IDCompania = '" & _IDCompania & "'")
                    _IDSector = objDBNew.ObtienePrimerDato("SELECT IDSector FROM Ubicacion WHERE IDBodega = '" & _IDBodega & "' AND IDUbicacion = '" & _IDUbicacion & "'")

                    If _PickingDinamico = "SI" Then
                        strSQL = "SELECT DISTINCT IDProducto FROM Conjunto"
                        strSQL = strSQL & " WHERE IDUbicacion = '" & _IDUbicacion & "'"
                        strSQL = strSQL & " AND IDCompania = '" & _IDCompania & "'"
                        strSQL = strSQL & " AND IDBodega = '" & _IDBodega & "'"
                        dtsConjunto = objDBNew.ObtienConsulta(strSQL)
                        ' A location with no products in Conjunto closes without any picking work.
                        If dtsConjunto.Tables(0).Rows.Count > 0 Then
                            'Grabación de Nuevo Pasillo Surtido
                            objPS.IDBodega = _IDBodega
                            objPS.IDCompania = _IDCompania
                            objPS.IDUbicacion = _IDUbicacion

                            ' With a configured sector, only locations in that sector are
                            ' prepared; e.g. PickingDinamicoSector 3 with the location in sector 5
                            ' matches neither branch, so nothing is prepared and nothing is
                            ' reported.
                            If _PickingDinamicoSector > 0 And _IDSector = _PickingDinamicoSector Then
                                'PERMITIR DESDE UBICACION HASTA LA CAPA DEFINIDA EN PICKING DINAMICO SECTOR
                                For Each rowQ As DataRow In dtsConjunto.Tables(0).Rows
                                    ' The same PasilloSurtido object is reused for every product;
                                    ' only IDProducto changes, while bodega, company and location
                                    ' stay as set above.
                                    objPS.IDProducto = rowQ("IDProducto").ToString
                                    If objPS.PickingDinamico = False Then
                                        bandera = True
                                        listaProductos &= rowQ("IDProducto").ToString & ", "
                                    End If
                                Next
                            ElseIf _PickingDinamicoSector = 0 Then
                                'PERMITIR PICKING DINAMICO A TODOS
                                For Each rowQ As DataRow In dtsConjunto.Tables(0).Rows
                                    objPS.IDProducto = rowQ("IDProducto").ToString
                                    If objPS.PickingDinamico = False Then
                                        bandera = True
                                        listaProductos &= rowQ("IDProducto").ToString & ", "
                                    End If
                                Next
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' A failure before _PickingDinamico was read leaves it Nothing, so such an
                    ' exception is silently dropped rather than listed.
                    If _PickingDinamico = "SI" Then
                        bandera = True
                        listaProductos &= "Ubicacion " & _IDUbicacion.ToString & " (" & ex.Message & "), "
                    End If
                End Try

                ' Reached only after the close reported no Err, whether or not picking preparation
                ' worked.
                CierreInventarioCiclico = True
            End With
        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message)
        Finally
            objInventario = Nothing
            objDBNew = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decides whether one location's checkbox may be used by comparing system quantities with the
    ''' cyclic count; it reports through _Err and _ErrorStr and changes only the checkbox passed in.
    ''' </summary>
    Private Sub UbicacionProductoInventarioSis(ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal objChk As CheckBox, ByVal _UbicacionProductoInventarioSis As UbicacionProductoInventarioSis_Class)
        Dim dtsDatos As DataSet
        Dim dtbDatos As DataTable
        Dim intCuenta As Integer = 0
        Dim QSis As Double
        Dim QC1 As Double
        Dim QC2 As Double

        With _UbicacionProductoInventarioSis
            .IDBodega = _IDBodega
            .IDUbicacion = _IDUbicacion
            ' A location without system records clears the error state and leaves the checkbox as
            ' it was.
            QSis = .CuentaPorCondicion(UbicacionProductoInventarioSis_Class.OpcionCuenta.PorUbicacion)
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
                Exit Sub
            End If
            .IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste
            If QSis > 0 Then
                ' The difference query takes the entry type straight from the text box and depends
                ' on the inventory state set just above.
                dtsDatos = .Selecciona(UbicacionProductoInventarioSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclico, txtIDTipoIngreso.Text)
                If .Err Then
                    _Err = .Err
                    _ErrorStr = .ErrorStr
                    Exit Sub
                End If
                _Err = False
                _ErrorStr = Nothing
                'Criterio para revisar existencia de diferencia
                dtbDatos = dtsDatos.Tables(0)
                With dtbDatos
                    If .Rows.Count > 0 Then
                        ' intCuenta walks the rows in step with the For Each; every row overwrites
                        ' objChk.Enabled, so when a location has several products the last row
                        ' decides.
                        For Each dtrDatos As DataRow In .Rows
                            QSis = .Rows(intCuenta).Item("CantidadSis")
                            QC1 = .Rows(intCuenta).Item("CantidadCC")
                            QC2 = .Rows(intCuenta).Item("Diferencia")
                            ' Only a negative difference with a zero system or count quantity
                            ' disables the box; e.g. Sis 10, CC 0, Diferencia -10 disables, while
                            ' Sis 10, CC 4, Diferencia -6 enables.
                            If QC2 = 0 Then
                                'En este caso la cantidad en el sistema es igual a la cantidad registrada en conteo ciclico.
                                objChk.Enabled = True
                            ElseIf QC2 > 0 Then
                                'En este caso la cantidad registrada en conteo ciclico es superior a la cantidad del sistema.
                                If QSis > 0 And QC1 > 0 Then
                                    objChk.Enabled = True
                                Else
                                    objChk.Enabled = True
                                End If
                            Else
                                'En este caso la cantidad registrada en conteo ciclico es inferior a la cantidad del sistema.
                                If QSis > 0 And QC1 > 0 Then
                                    objChk.Enabled = True
                                Else
                                    objChk.Enabled = False
                                End If
                            End If
                            intCuenta += 1
                        Next
                    Else
                        ' System records exist but the difference query returned none: reported as
                        ' an error, which stops the loop in RevisaIngresaProducto.
                        _Err = True
                        _ErrorStr = "Falta información en la entidad _UbicacionProductoInventarioSis para el IDBodega " & _UbicacionProductoInventarioSis.IDBodega.ToString & " IDUbicacion " & _UbicacionProductoInventarioSis.IDUbicacion.ToString
                        Exit Sub
                    End If
                End With
            Else
                _Err = False
                _ErrorStr = Nothing
                Exit Sub
            End If
        End With
    End Sub

    ''' <summary>
    ''' Re-evaluates the checkbox of every grid row currently shown, stopping at the first location
    ''' that reports an error; rows after it keep their previous state.
    ''' </summary>
    Private Sub RevisaIngresaProducto()
        Dim _Del As Long
        Dim _Al As Long
        Dim objUbicacionProductoInventarioSis As UbicacionProductoInventarioSis_Class
        Dim objChk As CheckBox
        Dim _IDBodega As Long
        Dim _IDUbicacion As Long

        objUbicacionProductoInventarioSis = New UbicacionProductoInventarioSis_Class
        With objUbicacionProductoInventarioSis
            _Del = 0
            ' DGDatos.Items holds only the rows of the current page, so with paging on the other
            ' pages are not checked.
            _Al = DGDatos.Items.Count - 1
            For _Cont As Long = _Del To _Al
                ' Column layout the loop relies on: the checkbox is the second control of the last
                ' column, the bodega is cell 0 and the location is cell 3.
                objChk = CType(DGDatos.Items(_Cont).Cells((DGDatos.Columns.Count - 1)).Controls(1), CheckBox)
                _IDBodega = DGDatos.Items(_Cont).Cells(0).Text
                _IDUbicacion = DGDatos.Items(_Cont).Cells(3).Text
                UbicacionProductoInventarioSis(_IDBodega, _IDUbicacion, objChk, objUbicacionProductoInventarioSis)
                If _Err Then
                    Exit For
                End If
            Next
        End With
        objUbicacionProductoInventarioSis = Nothing
    End Sub

    ''' <summary>
    ''' Loads the entry configuration for this warehouse, company and entry type; rows are
    ''' re-checked only when at least one Solicita setting is "SI", otherwise the checkboxes keep
    ''' their current state.
    ''' </summary>
    Private Sub ConfiguracionIngreso()
        Dim objConfiguracionIngreso As ConfiguracionIngreso_Class
        objConfiguracionIngreso = New ConfiguracionIngreso_Class
        With objConfiguracionIngreso
            .IDBodega = txtIDBodega.Text
            .IDCompania = txtIDCompania.Text
            .IDTipoIngreso = txtIDTipoIngreso.Text
            .SeleccionaProceso()
            If .Err Then
                _Err = .Err
                _ErrorStr = .ErrorStr
            Else
                If .SolicitaEstadoCalidad = "SI" Or .SolicitaTipoContenedor = "SI" Or .SolicitaArmado = "SI" Or _
                    .SolicitaLoteFabricante = "SI" Or .SolicitaLoteProveedor = "SI" Or _
                    .SolicitaFacturaOriginal = "SI" Or .SolicitaFechaCaducidad = "SI" Or .SolicitaObservacion = "SI" Then
                    RevisaIngresaProducto()
                End If
            End If
        End With
        objConfiguracionIngreso = Nothing
    End Sub

    Private Sub LimpiaCoordenadas()
        txtIDNaveU.Text = Nothing
        txtIDAreaU.Text = Nothing
        txtIDSectorU.Text = Nothing
        txtIDPasilloU.Text = Nothing
        txtIDLadoU.Text = Nothing
        txtPosX.Text = Nothing
        txtPosY.Text = Nothing
        txtCapacidad.Text = Nothing
    End Sub

    ''' <summary>
    ''' Copies the coordinates and capacity of the location in txtIDUbicacion into the read-only
    ''' fields, or shows the lookup error.
    ''' </summary>
    Private Sub Coordenadas()
        Dim objUbicacion As Ubicacion_Class
        objUbicacion = New Ubicacion_Class()
        With objUbicacion
            .IDBodega = CLng(txtIDBodega.Text)
            .IDUbicacion = txtIDUbicacion.Text
            .SeleccionaProceso()
            If Not .Err Then
                txtIDNaveU.Text = .IDNave
                txtIDAreaU.Text = .IDArea
                txtIDSectorU.Text = .IDSector
                txtIDPasilloU.Text = .IDPasillo
                txtIDLadoU.Text = .IDLado
                txtPosX.Text = .PosX
                txtPosY.Text = .PosY
                txtCapacidad.Text = .Capacidad
            Else
                Common_Class.DisplayError(Me, .ErrorStr)
            End If
        End With
        objUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes the filter display names and the grid, then re-evaluates the row checkboxes; a
    ''' non-empty _CampoOrdena means a column header was clicked and switches the sort.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        If txtIDNave.Text <> Nothing Then
            txtNombreNave.Text = Nave_Class.readIndex(txtIDBodega.Text, txtIDNave.Text)
        Else
            txtNombreNave.Text = Nothing
        End If
        If txtIDArea.Text <> Nothing Then
            txtNombreArea.Text = Area_Class.readIndex(txtIDBodega.Text, SSi(txtIDNave.Text, Nothing, txtIDNave.Text), txtIDArea.Text)
        Else
            txtNombreArea.Text = Nothing
        End If
        If txtIDSector.Text <> Nothing Then
            txtNombreSector.Text = Sector_Class.readIndex(txtIDBodega.Text, SSi(txtIDNave.Text, Nothing, txtIDNave.Text), SSi(txtIDArea.Text, Nothing, txtIDArea.Text), txtIDSector.Text)
        Else
            txtNombreSector.Text = Nothing
        End If
        If txtIDPasillo.Text <> Nothing Then
            txtNombrePasillo.Text = Pasillo_Class.readIndex(txtIDBodega.Text, SSi(txtIDNave.Text, Nothing, txtIDNave.Text), SSi(txtIDArea.Text, Nothing, txtIDArea.Text), SSi(txtIDSector.Text, Nothing, txtIDSector.Text), txtIDPasillo.Text.Trim)
        Else
            txtNombrePasillo.Text = Nothing
        End If
        If txtIDUbicacion.Text <> Nothing Then
            Coordenadas()
        Else
            LimpiaCoordenadas()
        End If
        If txtIDTipoIngreso.Text <> vbNullString Then
            txtNombreTipoIngreso.Text = EntidadABC_Class.readIndex(txtIDTipoIngreso.Text, EntidadABC_Class.Entidad.TipoIngreso)
        Else
            txtNombreTipoIngreso.Text = Nothing
        End If
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        Else
            txtNombreOrigen.Text = Nothing
        End If
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If
        ' Must run after the grid is bound, because the checkbox checks read the rows in
        ' DGDatos.Items.
        If txtIDTipoIngreso.Text <> vbNullString Then
            Me.ConfiguracionIngreso()
            If _Err Then
                Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", _ErrorStr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The company comes from the session and every other filter from the query string; without an
    ''' IDBodega the remaining filters are not read and the grid is not bound.
    ''' </summary>
    Private Sub InicializaForma()
        'Seccion de la ubicacion
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text <> vbNullString Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
            txtIDNave.Text = Me.Page.Request.QueryString.Get("IDNave")
            txtIDArea.Text = Me.Page.Request.QueryString.Get("IDArea")
            txtIDSector.Text = Me.Page.Request.QueryString.Get("IDSector")
            txtIDPasillo.Text = Me.Page.Request.QueryString.Get("IDPasillo")
            txtIDLado.Text = Me.Page.Request.QueryString.Get("IDLado")
            txtIDUbicacion.Text = Me.Page.Request.QueryString.Get("IDUbicacion")
            If txtIDUbicacion.Text <> vbNullString Then
                Coordenadas()
            End If
            'Seccion de encabezado del documento
            txtIDTipoIngreso.Text = Me.Page.Request.QueryString.Get("IDTipoIngreso")
            txtIDOrigen.Text = Me.Page.Request.QueryString.Get("IDOrigen")
            AplicaFiltro()
        End If
    End Sub
    ''' <summary>
    ''' Permission check run on every request; a user who fails it is redirected, and the
    ''' single-argument Response.Redirect ends the rest of the page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As Seguridad_Class
        objSeguridad = New Seguridad_Class
        If Me.Page.IsPostBack Then
            objSeguridad.EliminaCookie(Me.Page)
        End If
        If objSeguridad.Valida(User.Identity.Name, Session("Rol"), ModulosLM.Operaciones, ObjetoLM.Documentos_CierreInventarioCiclico, 9) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
        End If
        ' Re-attached on each request so the header checkbox calls the client-side SelectAll with
        ' its rendered ClientID.
        CType(FindControl("chkAsigAll"), CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" & CType(FindControl("chkAsigAll"), CheckBox).ClientID & "')")
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index has to be set before AplicaFiltro binds, or the grid would stay on the
    ''' old page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer is bound after the item rows, so the count is the number of rows on the current
    ''' page, not the full result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(4).Text = "Registros:"
                e.Item.Cells(5).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Switching paging only takes effect on the next bind, which AplicaFiltro performs.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Closes the cyclic inventory of every row whose checkbox is both enabled and ticked, in grid
    ''' order, then rebinds and reports the result.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim objChk As CheckBox
        Dim _CantidadAsList As Long = DGDatos.Items.Count
        Dim Contador As Long
        Dim _IDUbicacion As Long
        Dim _Marcado As Boolean = False
        Dim _CierreInventario As Boolean = False

        ' Re-running ConfiguracionIngreso re-evaluates the checkbox Enabled state on this postback
        ' before the loop reads it; without an entry type nothing is closed.
        If txtIDTipoIngreso.Text <> Nothing Then
            Me.ConfiguracionIngreso()
        Else
            _Err = True
            _ErrorStr = "Capturar el tipo de ingreso"
        End If
        If _Err = False Then
            For Contador = 0 To _CantidadAsList - 1
                objChk = CType(DGDatos.Items(Contador).Cells((DGDatos.Columns.Count - 1)).Controls(1), CheckBox)
                If objChk.Enabled AndAlso objChk.Checked Then
                    _Marcado = True
                    _IDUbicacion = DGDatos.Items(Contador).Cells(3).Text
                    _CierreInventario = CierreInventarioCiclico(_IDUbicacion)

                    ' The first failed close ends the loop; locations already closed stay closed,
                    ' and the error was already shown by CierreInventarioCiclico, so no further
                    ' message is added below.
                    If Not _CierreInventario Then
                        Exit For
                    Else
                        _CierreInventario = True
                    End If
                End If
            Next
            If _Marcado = True Then
                ' Only a successful last close leads to the rebind and success message; when a
                ' close failed, the grid is left as it was.
                If _CierreInventario Then
                    ' Rebinds with the last column sort and the current filters.
                    refreshGrid()
                    If bandera Then
                        Dim mensaje As String = " No se pudo crear el PasilloSurtido del o los productos: " & vbCrLf & listaProductos
                        Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", "Cierre de inventario ciclico completado con exito." & vbCrLf & mensaje)
                        mensaje = Nothing
                        bandera = False
                        listaProductos = ""
                    Else
                        Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", "Cierre de inventario ciclico completado con exito")
                    End If
                End If
            Else
                Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", "Seleccionar al menos una ubicacion")
            End If
        Else
            Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", _ErrorStr)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim objInventario As New Inventario_Class
        With objInventario
            .InterfazDocumentoIngreso("D20091117000050")
        End With
    End Sub
End Class
