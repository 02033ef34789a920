' Web Forms page that lists the locations of one warehouse whose inventory state is
' InventariadaListaParaAjuste and closes the cyclic count of the ones the user ticks. Filter ids
' arrive on the query string on the first request. Every later filter, sort, paging or
' paging-checkbox change goes through AplicaFiltro, which fills the description boxes, rebinds
' DGDatos through a refreshGrid overload and then, when an entry type is given, runs
' ConfiguracionIngreso to enable or disable each row's checkbox from the product quantities. The
' sort column and direction persist in ViewState between postbacks. The page fields _Err and
' _ErrorStr carry failures from the helpers back to the caller that shows them. cmdAceptar repeats
' the configuration check, then calls the business-layer close for each checked and enabled row,
' stopping at the first failure.
Option Strict On
Option Explicit On

Imports DataAccess
Imports System.Web.UI.Page
Imports Procesos.ProcesosClass
Imports Procesos.Consultas
Imports Talmetor.FN.Release.Inventario
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class inv_CierreInventarioCiclico
    Inherits System.Web.UI.Page

    'Estados de Inventario
    Public Enum EstadoInventario
        ''' <summary>
        ''' Passed as IDEstadoInventario to both the location query and the product-difference
        ''' query, so only rows in this state are listed and checked.
        ''' </summary>
        InventariadaListaParaAjuste = 10
    End Enum

    Protected WithEvents txtIDBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDNave As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreNave As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDArea As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreArea As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSector As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreSector As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasillo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombrePasillo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLado As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The boxes ending in U show the coordinates of the location typed in txtIDUbicacion;
    ''' Coordenadas fills them and LimpiaCoordenadas empties them.
    ''' </summary>
    Protected WithEvents txtIDNaveU As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAreaU As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDSectorU As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDPasilloU As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDLadoU As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosX As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosY As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCapacidad As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression of the last ascending header click, or the default order
    ''' string; refreshGrid(String) compares against it to decide the direction.
    ''' </summary>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set once on the first request from the signed-in user name and read back by
    ''' CierreInventarioCiclico on later postbacks through the label's kept state.
    ''' </summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdNave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdArea As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdSector As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdPasillo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLado As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdUbicacion As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoIngreso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOrigen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoIngreso As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdOrigen As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    Private designerPlaceholderDeclaration As System.Object

    'Control Interno
    Dim _Err As Boolean
    ''' <summary>
    ''' Page-level error state shared by ConfiguracionIngreso, RevisaIngresaProducto and the
    ''' per-location check. It starts False on each request because a new page instance serves it,
    ''' and callers read it right after the helper returns.
    ''' </summary>
    Dim _ErrorStr As String

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " "

    ''' <summary>
    ''' Rebinds the grid with the current filter, reusing the sort stored in ViewState. With no
    ''' stored sort it orders by warehouse then location and seeds lblSort with that string, so the
    ''' first header click never matches it and starts ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim UbicacionInventario As New UbicacionInventario_Class
        Dim rDatos As DataSet

        'Construye Orden por Defecto
        UbicacionInventario.CampoOrdena = "U.IDBodega, U.IDUbicacion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = UbicacionInventario.CampoOrdena
        UbicacionInventario.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            UbicacionInventario.CampoOrdena = CStr(ViewState("CampoOrdena"))
            UbicacionInventario.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' txtIDBodega must hold a number; no check runs before the conversion.
        UbicacionInventario.IDBodega = CLng(txtIDBodega.Text)
        UbicacionInventario.IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste
        ' Comparing with Nothing also treats an empty box as unset, so only filled boxes narrow
        ' the query; a non-numeric entry fails in the conversion.
        If txtIDNave.Text <> Nothing Then UbicacionInventario.IDNave = CInt(CLng(txtIDNave.Text))
        If txtIDArea.Text <> Nothing Then UbicacionInventario.IDArea = CInt(CLng(txtIDArea.Text))
        If txtIDSector.Text <> Nothing Then UbicacionInventario.IDSector = CInt(CLng(txtIDSector.Text))
        If txtIDPasillo.Text <> Nothing Then UbicacionInventario.IDPasillo = txtIDPasillo.Text.Trim
        If txtIDLado.Text <> Nothing Then UbicacionInventario.IDLado = CInt(txtIDLado.Text.Trim)
        If txtIDUbicacion.Text <> Nothing Then UbicacionInventario.IDUbicacion = CLng(txtIDUbicacion.Text)

        ' On a failed query the grid keeps its previous binding and only the error is shown.
        rDatos = UbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.ListaParaAjuste)
        If UbicacionInventario.Err Then
            Common_Class.DisplayError(Me, UbicacionInventario.ErrorStr, False)
        Else
            DGDatos.DataSource = rDatos
            ' DataBind throws when CurrentPageIndex lies beyond the pages of the new result. For
            ' example, page 3 is selected and a narrower filter now yields one page; the catch
            ' returns to the first page and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        UbicacionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Same query as refreshGrid(), but driven by a header click. It maps the clicked column to its
    ''' U-qualified name, flips the direction when the same column is clicked twice, and stores both
    ''' in ViewState so later rebinds without an argument keep this order.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim UbicacionInventario As New UbicacionInventario_Class
        Dim rDatos As DataSet

        'Trata de ordenar el campo solicitado a las tablas relacionadas
        Select Case _CampoOrdena
            Case "IDBodega" : UbicacionInventario.CampoOrdena = "U.IDBodega"
            Case "IDUbicacion" : UbicacionInventario.CampoOrdena = "U.IDUbicacion"
            Case "IDNave" : UbicacionInventario.CampoOrdena = "U.IDNave"
            Case "IDArea" : UbicacionInventario.CampoOrdena = "U.IDArea"
            Case "IDSector" : UbicacionInventario.CampoOrdena = "U.IDSector"
            Case "IDPasillo" : UbicacionInventario.CampoOrdena = "U.IDPasillo"
            Case "IDLado" : UbicacionInventario.CampoOrdena = "U.IDLado"
            Case "IDUsoUbicacion" : UbicacionInventario.CampoOrdena = "U.IDUsoUbicacion"
            Case "IDTipoUbicacion" : UbicacionInventario.CampoOrdena = "U.IDTipoUbicacion"
            Case "IDEstadoUbicacion" : UbicacionInventario.CampoOrdena = "U.IDEstadoUbicacion"
            ' Any other expression is passed to the query unchanged.
            Case Else : UbicacionInventario.CampoOrdena = _CampoOrdena
        End Select

        'Determina el Orden de acuerdo a los Click en la malla
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            UbicacionInventario.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            UbicacionInventario.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = UbicacionInventario.CampoOrdena
        ViewState("TipoOrdena") = UbicacionInventario.TipoOrdena
        UbicacionInventario.IDBodega = CLng(txtIDBodega.Text)
        UbicacionInventario.IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste

        ' Same filter mapping as refreshGrid(); both overloads must stay in step for a sorted view
        ' to show the same rows.
        If txtIDNave.Text <> Nothing Then UbicacionInventario.IDNave = CInt(CLng(txtIDNave.Text))
        If txtIDArea.Text <> Nothing Then UbicacionInventario.IDArea = CInt(CLng(txtIDArea.Text))
        If txtIDSector.Text <> Nothing Then UbicacionInventario.IDSector = CInt(CLng(txtIDSector.Text))
        If txtIDPasillo.Text <> Nothing Then UbicacionInventario.IDPasillo = txtIDPasillo.Text.Trim
        If txtIDLado.Text <> Nothing Then UbicacionInventario.IDLado = CInt(txtIDLado.Text.Trim)
        If txtIDUbicacion.Text <> Nothing Then UbicacionInventario.IDUbicacion = CLng(txtIDUbicacion.Text)

        'Consulta
        rDatos = UbicacionInventario.Selecciona(UbicacionInventario_Class.OpcionConsulta.ListaParaAjuste)
        If UbicacionInventario.Err Then
            Common_Class.DisplayError(Me, UbicacionInventario.ErrorStr, False)
        Else
            DGDatos.DataSource = rDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        UbicacionInventario = Nothing
    End Sub

    ''' <summary>
    ''' Closes one location's cyclic count through Inventario_Class, using the warehouse, company,
    ''' user, role from Session, entry type and origin on the form. It returns False and shows the
    ''' business error on failure, so cmdAceptar can stop its loop.
    ''' </summary>
    Private Function CierreInventarioCiclico(ByVal _IDUbicacion As Long) As Boolean
        Dim CierraBL As New Inventario_Class
        Dim _IDBodega As Long
        Dim _IDCompania As Long
        Dim _Usuario As String
        Dim _IDRol As Integer
        Dim _IDTipoIngreso As Integer
        Dim _IDOrigen As String

        'Complementa la información
        _IDBodega = CLng(txtIDBodega.Text)
        _IDCompania = CLng(txtIDCompania.Text)
        _Usuario = lblUsuario.Text.Trim
        _IDRol = CInt(Session("Rol"))
        ' txtIDTipoIngreso must be numeric here; cmdAceptar reaches this only after
        ' ConfiguracionIngreso has already converted the same box.
        _IDTipoIngreso = CInt(txtIDTipoIngreso.Text)
        _IDOrigen = txtIDOrigen.Text.Trim

        CierraBL.CierraInventarioCiclicoPorUbicacion(_IDBodega, _IDCompania, _Usuario, _IDRol, _IDTipoIngreso, _IDOrigen, _IDUbicacion)

        If CierraBL.Err Then
            Common_Class.DisplayError(Me, CierraBL.ErrorStr, False)
            CierreInventarioCiclico = False
        Else
            'Ok
            CierreInventarioCiclico = True
        End If

    End Function

    ''' <summary>
    ''' Decides whether one grid row's checkbox may be used, from the system and cyclic-count
    ''' quantities of the products in that location. It reports through _Err and _ErrorStr instead
    ''' of a return value, and leaves the checkbox untouched when a query fails.
    ''' </summary>
    Private Sub UbicacionProductoInventarioSis(ByVal _IDBodega As Long, ByVal _IDUbicacion As Long, ByVal objChk As CheckBox, ByVal _UbicacionProductoInventarioSis As UbicacionProductoInventarioSis_Class)
        Dim i As Integer = 0
        Dim rDatos As DataSet
        Dim rowDatos As DataRow
        Dim rTabla As DataTable
        Dim CantidadSis As Double, CantidadCC As Double, Diferencia As Double

        'Depurara primero si la Bodega no tiene mas producto
        _UbicacionProductoInventarioSis.IDBodega = _IDBodega
        _UbicacionProductoInventarioSis.IDUbicacion = _IDUbicacion
        ' A zero count skips the difference query, clears the error state and leaves the checkbox
        ' as it is.
        Dim Cuenta As Double = _UbicacionProductoInventarioSis.CuentaPorCondicion(UbicacionProductoInventarioSis_Class.OpcionCuenta.PorUbicacion)
        If _UbicacionProductoInventarioSis.Err Then
            '--------------
            '- Error
            '--------------
            _Err = _UbicacionProductoInventarioSis.Err
            _ErrorStr = _UbicacionProductoInventarioSis.ErrorStr
            Exit Sub
        End If

        'Si existe producto, completa la condición para crear la consulta
        _UbicacionProductoInventarioSis.IDEstadoInventario = EstadoInventario.InventariadaListaParaAjuste

        If Cuenta > 0 Then
            '--------------
            '- Consulta
            '--------------
            rDatos = _UbicacionProductoInventarioSis.Selecciona(UbicacionProductoInventarioSis_Class.OpcionConsulta.DiferenciaSistemaConteoCiclico, Nothing)
            If _UbicacionProductoInventarioSis.Err Then
                '--------------
                '- Error
                '--------------
                _Err = _UbicacionProductoInventarioSis.Err
                _ErrorStr = _UbicacionProductoInventarioSis.ErrorStr
                Exit Sub
            Else
                '--------------
                '- Limpia Error
                '--------------
                _Err = False
                _ErrorStr = Nothing

                '--------------
                '- Lee valores
                '--------------
                rTabla = rDatos.Tables(0)
                ' A positive count with no difference rows is treated as missing data and reported
                ' as an error naming the warehouse and location.
                If rTabla.Rows.Count > 0 Then
                    ' Rows are read through the counter i, which advances in step with the loop.
                    ' Each row overwrites objChk.Enabled, so with several products the last row's
                    ' case decides.
                    For Each rowDatos In rTabla.Rows
                        CantidadSis = CDbl(rTabla.Rows(i).Item("CantidadSis"))
                        CantidadCC = CDbl(rTabla.Rows(i).Item("CantidadCC"))
                        Diferencia = CDbl(rTabla.Rows(i).Item("Diferencia"))

                        ' Zero and positive differences always enable the checkbox; a negative one
                        ' enables it only when both quantities are above zero. Example: Diferencia
                        ' -4 with CantidadSis 0 and CantidadCC 4 disables it, while -4 with 6 and
                        ' 10 enables it.
                        If Diferencia = 0.0 Then
                            '----------------------------------
                            '- Todo esta cuadrado, mostrar
                            '- No necesita ajuste
                            '----------------------------------
                            objChk.Enabled = True
                        ElseIf Diferencia > 0.0 Then
                            '-------------------------------------------
                            '- la Diferencia esta arriba que lo del 
                            '- conteo ciclico, hay faltante en almacen
                            '-------------------------------------------
                            If CantidadSis > 0.0 And CantidadCC > 0.0 Then
                                objChk.Enabled = True
                            Else
                                '-----------------------------------------
                                '- Los que se vaciaran no necesita ajuste
                                '- pero si deben cerrarse
                                '-------------------------------------------
                                objChk.Enabled = True
                            End If

                        Else
                            '-------------------------------------------
                            '- la Diferencia esta abajo que lo del 
                            '- conteo ciclico, hay sobrante en almacen 
                            '-------------------------------------------
                            If CantidadSis > 0.0 And CantidadCC > 0.0 Then
                                objChk.Enabled = True
                            Else
                                objChk.Enabled = False
                            End If
                        End If

                        i += 1
                    Next
                Else
                    '--------------
                    '- Error
                    '--------------
                    _Err = True
                    _ErrorStr = "Falta información en la entidad _UbicacionProductoInventarioSis para el IDBodega " + _UbicacionProductoInventarioSis.IDBodega.ToString + " IDUbicacion " + _UbicacionProductoInventarioSis.IDUbicacion.ToString
                    Exit Sub
                End If
            End If
        Else
            '--------------
            '- Limpia  Error
            '--------------
            _Err = False
            _ErrorStr = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Walks the grid rows currently bound (with paging on, only the shown page) and checks each
    ''' location with one shared UbicacionProductoInventarioSis_Class instance, stopping at the
    ''' first row that sets _Err. The warehouse comes from cell 0 and the location from cell 3. The
    ''' checkbox is the second child control of the last column's cell, so the grid markup must keep
    ''' these positions.
    ''' </summary>
    Private Sub RevisaIngresaProducto()
        Dim _UbicacionProductoInventarioSis As New UbicacionProductoInventarioSis_Class
        Dim objChk As CheckBox
        Dim _IDBodega As Long
        Dim _IDUbicacion As Long
        Dim i As Long = DGDatos.Items.Count - 1
        Dim j As Long = 0

        While j <= i
            objChk = CType(DGDatos.Items(CInt(j)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox)
            _IDBodega = CLng(DGDatos.Items(CInt(j)).Cells(0).Text)
            _IDUbicacion = CLng(DGDatos.Items(CInt(j)).Cells(3).Text)
            UbicacionProductoInventarioSis(_IDBodega, _IDUbicacion, objChk, _UbicacionProductoInventarioSis)
            If _Err Then
                Exit While
            End If
            j += 1
        End While

        _UbicacionProductoInventarioSis = Nothing
    End Sub

    ''' <summary>
    ''' Loads the entry configuration for the warehouse, company and entry type. Only when at least
    ''' one of its Solicita flags equals "SI" does it recheck every row's checkbox; otherwise the
    ''' checkboxes keep the state the grid already holds. Errors go to _Err and _ErrorStr for the
    ''' caller to show.
    ''' </summary>
    Private Sub ConfiguracionIngreso()
        Dim ConfiguracionIngresoBL As New ConfiguracionIngreso_Class
        'Complementa datos
        ConfiguracionIngresoBL.IDBodega = CLng(txtIDBodega.Text)
        ConfiguracionIngresoBL.IDCompania = CLng(txtIDCompania.Text)
        ConfiguracionIngresoBL.IDTipoIngreso = CInt(txtIDTipoIngreso.Text)
        ConfiguracionIngresoBL.SeleccionaProceso()

        If ConfiguracionIngresoBL.Err Then
            _Err = ConfiguracionIngresoBL.Err
            _ErrorStr = ConfiguracionIngresoBL.ErrorStr
        Else
            'continua solo si el id esta marcada con solicitar estado calidad
            If ConfiguracionIngresoBL.SolicitaEstadoCalidad = "SI" Or ConfiguracionIngresoBL.SolicitaTipoContenedor = "SI" Or ConfiguracionIngresoBL.SolicitaArmado = "SI" Or ConfiguracionIngresoBL.SolicitaLoteFabricante = "SI" Or ConfiguracionIngresoBL.SolicitaLoteProveedor = "SI" Or ConfiguracionIngresoBL.SolicitaFacturaOriginal = "SI" Or ConfiguracionIngresoBL.SolicitaFechaCaducidad = "SI" Or ConfiguracionIngresoBL.SolicitaObservacion = "SI" Then
                RevisaIngresaProducto()
            End If
        End If

        ConfiguracionIngresoBL = Nothing
    End Sub

    ''' <summary>
    ''' Empties the coordinate boxes when no location is filtered, so stale coordinates from an
    ''' earlier filter do not remain.
    ''' </summary>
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
    ''' Fills the coordinate boxes from the record of txtIDUbicacion in the current warehouse, or
    ''' shows the lookup error and leaves the boxes as they were.
    ''' </summary>
    Private Sub Coordenadas()
        Dim Ubicacion As New Ubicacion_Class

        Ubicacion.IDBodega = CInt(CLng(txtIDBodega.Text))
        Ubicacion.IDUbicacion = CLng(txtIDUbicacion.Text)
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            txtIDNaveU.Text = CStr(Ubicacion.IDNave)
            txtIDAreaU.Text = CStr(Ubicacion.IDArea)
            txtIDSectorU.Text = CStr(Ubicacion.IDSector)
            txtIDPasilloU.Text = Ubicacion.IDPasillo
            txtIDLadoU.Text = CStr(Ubicacion.IDLado)
            txtPosX.Text = CStr(Ubicacion.PosX)
            txtPosY.Text = CStr(Ubicacion.PosY)
            txtCapacidad.Text = CStr(Ubicacion.Capacidad)
        Else
            Common_Class.DisplayError(Me, Ubicacion.ErrorStr, False)
        End If

        Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Central refresh path for filter, sort, paging and the paging checkbox. It redraws every
    ''' description from its id, then rebinds the grid, and only afterwards runs
    ''' ConfiguracionIngreso, which needs the freshly bound rows and their checkboxes. A sort
    ''' expression goes to the toggling overload; without one the stored ViewState sort is reused.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        'Descripciones
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        If txtIDNave.Text <> Nothing Then
            txtNombreNave.Text = Nave_Class.readIndex(CLng(txtIDBodega.Text), CLng(txtIDNave.Text))
        Else
            txtNombreNave.Text = Nothing
        End If
        If txtIDArea.Text <> Nothing Then
            ' Each lower level is looked up together with the ids of the levels above it as
            ' entered, so a name depends on the boxes above it.
            txtNombreArea.Text = Area_Class.readIndex(CLng(txtIDBodega.Text), CLng(General_Module.SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(txtIDArea.Text))
        Else
            txtNombreArea.Text = Nothing
        End If
        If txtIDSector.Text <> Nothing Then
            txtNombreSector.Text = Sector_Class.readIndex(CLng(txtIDBodega.Text), CLng(General_Module.SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(General_Module.SSi(txtIDArea.Text, Nothing, txtIDArea.Text)), CLng(txtIDSector.Text))
        Else
            txtNombreSector.Text = Nothing
        End If
        If txtIDPasillo.Text <> Nothing Then
            txtNombrePasillo.Text = Pasillo_Class.readIndex(CLng(txtIDBodega.Text), CLng(General_Module.SSi(txtIDNave.Text, Nothing, txtIDNave.Text)), CLng(General_Module.SSi(txtIDArea.Text, Nothing, txtIDArea.Text)), CLng(General_Module.SSi(txtIDSector.Text, Nothing, txtIDSector.Text)), txtIDPasillo.Text.Trim)
        Else
            txtNombrePasillo.Text = Nothing
        End If
        If txtIDUbicacion.Text <> Nothing Then
            Coordenadas()
        Else
            LimpiaCoordenadas()
        End If
        If txtIDTipoIngreso.Text <> Nothing Then
            txtNombreTipoIngreso.Text = EntidadABC_Class.readIndex(CInt(txtIDTipoIngreso.Text), EntidadABC_Class.Entidad.TipoIngreso)
        Else
            txtNombreTipoIngreso.Text = Nothing
        End If
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        Else
            txtNombreOrigen.Text = Nothing
        End If

        'Muestra Contenido
        If _CampoOrdena = Nothing Then
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

        'Permite Ingreso
        If txtIDTipoIngreso.Text <> Nothing Then
            ConfiguracionIngreso()
            If _Err Then Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", _ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Setup for the first request: the company comes from Session and the filter ids from the
    ''' query string. Nothing is filtered or bound unless IDBodega is present, since every later
    ''' step converts the warehouse id.
    ''' </summary>
    Private Sub InicializaForma()
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        txtIDBodega.Text = Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text <> Nothing Then
            'Descripciones Bodega
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            'Filtro
            txtIDNave.Text = Request.QueryString.Get("IDNave")
            txtIDArea.Text = Request.QueryString.Get("IDArea")
            txtIDSector.Text = Request.QueryString.Get("IDSector")
            txtIDPasillo.Text = Request.QueryString.Get("IDPasillo")
            txtIDLado.Text = Request.QueryString.Get("IDLado")
            txtIDUbicacion.Text = Request.QueryString.Get("IDUbicacion")
            ' Coordenadas runs again inside AplicaFiltro below, so the boxes end with the values
            ' of that second lookup.
            If txtIDUbicacion.Text <> Nothing Then Coordenadas()
            txtIDTipoIngreso.Text = Request.QueryString.Get("IDTipoIngreso")
            txtIDOrigen.Text = Request.QueryString.Get("IDOrigen")
            AplicaFiltro()
        End If
    End Sub

#End Region

#Region "Seguridad"

    ''' <summary>
    ''' Checks the user's access through Seguridad_Class with fixed module, program and permission
    ''' codes and the role in Session. On denial, Response.Redirect ends the request, so no other
    ''' handler of this page runs afterwards.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        Const _Mod As Integer = 1
        Const _Prog As Integer = 2
        Const _Perm As Integer = 9

        'Basado en la premisa de si puede Agregar es que tiene acceso a la pagina
        If Me.Page.IsPostBack = True Then Seguridad.EliminaCookie(Me.Page)
        If Seguridad.Valida(CStr(User.Identity.Name), CInt(Session("Rol")), _Mod, _Prog, _Perm) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing
    End Sub

#End Region

#Region " "

    ''' <summary>
    ''' Security runs on every request before anything else. The form is built only on the first
    ''' request; later requests rely on the controls' kept state.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Not Me.Page.IsPostBack Then
            lblUsuario.Text = CStr(User.Identity.Name)
            InicializaForma()
        End If

        ' Wires the select-all checkbox to the client SelectAll function on every request;
        ' DirectCast fails if the markup has no control named chkAsigAll.
        DirectCast(Me.FindControl("chkAsigAll"), CheckBox).Attributes.Add("onclick", "javascript:SelectAll('" & DirectCast(Me.FindControl("chkAsigAll"), CheckBox).ClientID & "')")
    End Sub

    ''' <summary>
    ''' Applies the current filter boxes and keeps the stored sort.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The header's expression reaches refreshGrid(String), which toggles the direction.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding. AplicaFiltro without an argument keeps the
        ' last column sort, so a header sort is kept across pages.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Footer cells 4 and 5 get a caption and the count of items already bound. The footer is
    ''' created after the rows, so with paging on this is the number of rows on the shown page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(4).Text = "Registros:"
                e.Item.Cells(5).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' When paging is switched back on, the grid resumes at its kept CurrentPageIndex, which
    ''' refreshGrid resets to 0 if it is out of range.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            ' Rebinding here also keeps the last column sort.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Closes the checked locations. The configuration check runs first so each checkbox's Enabled
    ''' state reflects the current entry type. A missing entry type stops with a message before any
    ''' row is read.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim objChk As CheckBox
        Dim NumRowGrid As Long = DGDatos.Items.Count
        Dim i As Long
        Dim j As Long
        Dim bSelected As Boolean = False
        Dim wok As Boolean = False

        'Refesca Configuracion de Ingreso
        If txtIDTipoIngreso.Text <> Nothing Then
            ConfiguracionIngreso()
        Else
            _Err = True
            _ErrorStr = "Capturar el tipo de ingreso"
        End If
        If Not _Err Then
            '-------------------------------------------------------------------
            'Valida Los Checks, si existe alguno diferente de vacio hay accion
            '-------------------------------------------------------------------
            For j = 0 To NumRowGrid - 1
                objChk = CType(DGDatos.Items(CInt(j)).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox)
                If objChk.Enabled Then
                    If objChk.Checked Then
                        bSelected = True
                        '---------------------------------
                        'Procesa el Ejerce de acuerdo a
                        'la presentación en el Grid
                        '---------------------------------
                        i = CLng(DGDatos.Items(CInt(j)).Cells(3).Text)
                        wok = CierreInventarioCiclico(i)
                        If Not wok Then
                            ' The loop stops at the first failed close. Locations closed before it
                            ' are not reversed here, and wok stays False.
                            Exit For
                        Else
                            wok = True
                        End If
                    End If
                End If
            Next

            If bSelected = True Then
                ' The grid is refreshed and the success message shown only when every selected
                ' location closed. The refresh keeps the last column sort.
                If wok Then
                    'Muestra lo que hay 
                    refreshGrid()
                    'Mensaje de Exitoso
                    Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", "Cierre de inventario ciclico completado con exito", False)
                End If
            Else
                ' Reached when no enabled row was checked, including when every checkbox is
                ' disabled.
                Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", "Seleccionar al menos una ubicacion", False)
            End If
        Else
            Common_Class.DisplayMsg(Me, "Cierre Inventario Ciclico", _ErrorStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Calls InterfazDocumentoIngreso with a fixed identifier; nothing from the page or the grid is
    ''' used.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim BL As New Inventario_Class

        BL.InterfazDocumentoIngreso("D20091117000050")
    End Sub

#End Region

End Class
