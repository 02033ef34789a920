' Page that receives one goods-receipt line, split into distribution rows by IDDestino: it lists
' the pending rows, lets the user edit each row's quantity, and on accept records each row as a
' receipt, with optional automatic verification, placement and confirmation. Every setting comes
' from per-user stored values read through VariablesPC_Class.ObtieneValor; InicializaForma copies
' the keys into text boxes on first load, and later methods read them back from there. Listing
' runs refreshGrid, then Grid, then DataBind (ItemDataBound builds the footer totals), then
' RecorreGrid, with the sort state kept in ViewState and lblSort. Accepting runs RecibePartidaDI,
' which calls ControlaRecibePartidaDI for each row, which calls TipoIngresoDI and one of three
' branch methods on Ingreso_Class. Those methods set IDTipoTransaccion for EtiquetaDetalle and the
' success message, processing stops at the first failed row, and the window is then closed unless
' a redirect to the weight page ends the response first.
Partial Public Class ent_RecepcionPartidaDI
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    'required by the Web Form Designer
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' RecibePartidaDI compares the value in txtIDNivelImpresionEtiqueta with Ninguna (1); when
    ''' they are equal, no labels are generated after a successful receipt.
    ''' </summary>
    Private Enum NivelImpresionEtiqueta
        Ninguna = 1
    End Enum

    ''' <summary>
    ''' The same value does two jobs: it selects the success text in Mensaje, and it is passed to
    ''' GeneraEtiqueta_Class.DetalleIngreso as the transaction type.
    ''' </summary>
    Private Enum TipoTransaccion As Integer
        CreaConjunto = 1
        VerificaConjunto = 2
        AsignaUbicacion = 3
        ConfirmaUbicacion = 4
    End Enum

    ''' <summary>
    ''' Set by the branch methods during the accept request and read later in that same request by
    ''' EtiquetaDetalle. It is a plain page field, not kept in ViewState, so it holds only the value
    ''' from the last row processed in the current postback.
    ''' </summary>
    Private IDTipoTransaccion As Integer

    ''' <summary>
    ''' Fills each row's editable quantity box (the control at index 1 in the last column's cell)
    ''' with requested minus received, cells 4 and 5, and writes the rounded sum to
    ''' txtTotalCantidad. For example, rows 10/4 and 5/1.5 give 6 and 3.5, so the total is 9.5. It
    ''' must run after DataBind, because the rows and their text boxes only exist once binding is
    ''' done.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim n As Long
        Dim _CantidadSurtimiento As Double
        Dim _CantidadSurtimientoDet As Double
        Dim _Reasignacion As Double
        Dim _Resultado As Double
        Dim _SumaResultado As Double = 0.0#

        ' Items holds only data rows; the header and footer are not in it, so the loop covers
        ' exactly the bound records.
        For n = 0 To DGDatos.Items.Count - 1
            'obtener parametros del grid
            _CantidadSurtimiento = CDbl(DGDatos.Items(n).Cells(4).Text)
            ' DataGrid renders an empty bound value as "&nbsp;", so that text means no quantity
            ' and is read as 0.
            If DGDatos.Items(n).Cells(5).Text = "&nbsp;" Then
                _CantidadSurtimientoDet = 0.0#
            Else
                _CantidadSurtimientoDet = CDbl(DGDatos.Items(n).Cells(5).Text)
            End If
            If DGDatos.Items(n).Cells(6).Text = "&nbsp;" Then
                _Reasignacion = 0.0#
            Else
                _Reasignacion = CDbl(DGDatos.Items(n).Cells(6).Text)
            End If

            'logica de inventarios
            _Resultado = _CantidadSurtimiento - _CantidadSurtimientoDet

            'muestra resultado
            CType(Me.DGDatos.Items(n).Cells(DGDatos.Columns.Count - 1).Controls(1), TextBox).Text = CStr(_Resultado)

            'totaliza
            _SumaResultado = _SumaResultado + _Resultado
        Next n
        ' Only the total is rounded to nDECIMALES places; each per-row value is written unrounded.
        Me.txtTotalCantidad.Text = CStr(Math.Round(_SumaResultado, nDECIMALES))
    End Sub

    ''' <summary>
    ''' Loads the rows still pending receipt for the document, detail and warehouse held in the
    ''' page's text boxes, using the sort already set on the class by the caller. On error it shows
    ''' the message and leaves the grid as it was.
    ''' </summary>
    Private Sub Grid(ByVal _DistribucionIngreso As DistribucionIngreso_Class)
        Dim _ds As DataSet = Nothing

        'campos a obtener
        _DistribucionIngreso.IDDocumentoIngreso = Me.txtDocto.Text.Trim
        ' CLng throws if the text box is empty or not numeric, so InicializaForma must have filled
        ' these boxes before any grid refresh.
        _DistribucionIngreso.IDDetalleIngreso = CLng(Me.txtIDDetalleIngreso.Text)
        _DistribucionIngreso.IDBodega = CLng(Me.txtIDBodega.Text)

        'traer info
        _ds = _DistribucionIngreso.Selecciona(DistribucionIngreso_Class.OpcionConsulta.SeleccionaPorRecibir)
        ' Err and ErrorStr are how DistribucionIngreso_Class reports failure; no exception is
        ' expected from Selecciona.
        If _DistribucionIngreso.Err Then
            Call Common_Class.DisplayError(Me, _DistribucionIngreso.ErrorStr)
        Else
            ' DataBind raises ItemDataBound for the header, each row and the footer, in that
            ' order, so the totals are reset, accumulated and written before RecorreGrid runs.
            Me.DGDatos.DataSource = _ds
            Me.DGDatos.DataBind()
            RecorreGrid()
        End If
        ' The DataSet is released only after binding has finished; by then the grid items already
        ' hold their cell text.
        If Not (_ds Is Nothing) Then
            _ds.Dispose()
            _ds = Nothing
        End If
    End Sub

    'inicializar grid
    Private Sub refreshGrid()
        'instancia clase
        Dim _DistribucionIngreso As New DistribucionIngreso_Class

        'default de ordenamiento
        _DistribucionIngreso.CampoOrdena = "Din.IDDocumentoIngreso,Din.IDDetalleIngreso,Din.IDDestino,Din.IDBodega"
        ' lblSort holds the last sort expression that was requested. With no saved sort, it is
        ' seeded with the default list so the first refresh has a reference value for the toggle
        ' in refreshGrid(String).
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _DistribucionIngreso.CampoOrdena
        _DistribucionIngreso.TipoOrdena = "ASC"
        ' ViewState keeps the last chosen field and direction across postbacks, so a parameterless
        ' refresh repeats the user's sort.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DistribucionIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DistribucionIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'manda a traer informacion
        Call Grid(_DistribucionIngreso)

        'limpia recursos
        _DistribucionIngreso = Nothing
    End Sub

    'ordenamiento
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        'instancia clase
        Dim _DistribucionIngreso As New DistribucionIngreso_Class

        'cambia cadena para ordenamiento
        Select Case _CampoOrdena
            ' Known column keys map to their table-qualified names. The lblSort comparison below
            ' still uses the raw key, not the mapped field.
            Case "IDDestino"
                _DistribucionIngreso.CampoOrdena = "DIn.IDDestino"
            Case "CantidadPedida"
                _DistribucionIngreso.CampoOrdena = "DIn.CantidadPedida"
            Case "CantidadRecibida"
                _DistribucionIngreso.CampoOrdena = "DIn.CantidadRecibida"
            Case "CantidadAduana"
                _DistribucionIngreso.CampoOrdena = "DIn.CantidadAduana"
            ' Any other sort expression is used as given only if it is a comma-separated list of
            ' identifiers made of letters, digits, underscores, dots and brackets. For example,
            ' "Din.IDBodega, Din.IDDestino" passes, while anything containing spaces inside a
            ' name, quotes, parentheses or semicolons falls back to the default order.
            Case Else
                If Not String.IsNullOrEmpty(_CampoOrdena) AndAlso _
                    System.Text.RegularExpressions.Regex.IsMatch(_CampoOrdena, _
                    "^[A-Za-z_\[][\w.\[\]]*(\s*,\s*[A-Za-z_\[][\w.\[\]]*)*$") Then
                    _DistribucionIngreso.CampoOrdena = _CampoOrdena
                Else
                    _DistribucionIngreso.CampoOrdena = "Din.IDDocumentoIngreso,Din.IDDetalleIngreso,Din.IDDestino,Din.IDBodega"
                End If
        End Select
        ' A repeated click on the same column flips the direction. For example, clicking
        ' CantidadPedida gives ASC and stores the key in lblSort, a second click matches it and
        ' gives DESC while clearing lblSort, and a third click gives ASC again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _DistribucionIngreso.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _DistribucionIngreso.TipoOrdena = "ASC"
        End If
        ' The resolved field and direction are saved so that later parameterless refreshes keep
        ' this order.
        ViewState("CampoOrdena") = _DistribucionIngreso.CampoOrdena
        ViewState("TipoOrdena") = _DistribucionIngreso.TipoOrdena

        'manda a traer informacion
        Call Grid(_DistribucionIngreso)

        'limpia recursos
        _DistribucionIngreso = Nothing
    End Sub

    'procesa transaccion para cada celda
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Adds this row's requested, received and customs quantities (cells 4, 5, 6) to running
        ' totals kept as text in the page's text boxes, which the header case resets to 0. For
        ' example, a total of "10" plus a cell of "2.5" becomes "12.5". An empty cell leaves its
        ' total unchanged.
        Dim _dCantidadPedida As Double
        Dim _dCantidadRecibida As Double
        Dim _dCantidadAduana As Double

        'acumula totales
        If e.Item.Cells(4).Text <> "&nbsp;" Then
            ' Both the running total and the cell value are rounded before adding, so each step
            ' stays at nDECIMALES places.
            _dCantidadPedida = Math.Round(CDbl(Me.txtCantidadPedida.Text), nDECIMALES) _
            + Math.Round(CDbl(e.Item.Cells(4).Text), nDECIMALES)
            Me.txtCantidadPedida.Text = CStr(_dCantidadPedida)
        End If
        If e.Item.Cells(5).Text <> "&nbsp;" Then
            _dCantidadRecibida = Math.Round(CDbl(Me.txtCantidadRecibida.Text), nDECIMALES) _
            + Math.Round(CDbl(e.Item.Cells(5).Text), nDECIMALES)
            Me.txtCantidadRecibida.Text = CStr(_dCantidadRecibida)
        End If
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            _dCantidadAduana = Math.Round(CDbl(Me.txtCantidadAduana.Text), nDECIMALES) _
            + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)
            Me.txtCantidadAduana.Text = CStr(_dCantidadAduana)
        End If
    End Sub

    'genera los campos necesarios
    Private Sub EtiquetaDetalle()
        ' Generates labels for the receipt detail just recorded. The keys come from the page's
        ' text boxes, and the transaction type is the one set by the last branch method that ran
        ' in this request.
        Dim _VariablesPC As VariablesPC_Class = New VariablesPC_Class
        Dim _GeneraEtiqueta As GeneraEtiqueta_Class = New GeneraEtiqueta_Class
        Dim _IDBodega As Long = CLng((Me.txtIDBodega.Text))
        Dim _IDCompania As Long = CLng((Me.txtIDCompania.Text))
        Dim _IDTipoIngreso As Integer = CInt((Me.txtIDTipoIngreso.Text))
        Dim _IDDocumentoIngreso As String = Me.txtDocto.Text.Trim
        Dim _IDDetalleIngreso As Integer = CInt((Me.txtIDDetalleIngreso.Text))
        Dim _IDUsuario As String = Me.User.Identity.Name
        Dim _IDNivelImpresionEtiqueta As Integer = CInt((Me.txtIDNivelImpresionEtiqueta.Text))
        ' User.Identity.Name is the signed-in user, not the stored IDUsuario setting that
        ' ControlaRecibePartidaDI uses for the receipt itself.
        _GeneraEtiqueta.DetalleIngreso(_IDBodega, _IDCompania, _IDTipoIngreso, _IDDocumentoIngreso, _IDDetalleIngreso, _IDUsuario, Me.IDTipoTransaccion, _IDNivelImpresionEtiqueta)
        ' A label failure is only shown to the user; the receipt already recorded is kept, and the
        ' window is still closed by the caller.
        If _GeneraEtiqueta.Err Then
            Call Common_Class.DisplayError(Me, _GeneraEtiqueta.ErrorStr)
        End If
        _VariablesPC = Nothing
        _GeneraEtiqueta = Nothing
    End Sub

    ''' <summary>
    ''' Shows the success text for the deepest step that was completed automatically. Values outside
    ''' the four TipoTransaccion members show nothing.
    ''' </summary>
    Private Sub Mensaje(ByVal _TipoMensaje As Integer)
        Select Case _TipoMensaje
            Case TipoTransaccion.CreaConjunto
                Common_Class.DisplayMsg(Me, "Recibo de producto", _
                    "Ingreso de producto terminado con exito")
            Case TipoTransaccion.VerificaConjunto
                Common_Class.DisplayMsg(Me, "Recibo de producto", _
                    "Ingreso y verificacion de producto terminado con exito")
            Case TipoTransaccion.AsignaUbicacion
                Common_Class.DisplayMsg(Me, "Recibo de producto", _
                    "Ingreso, verificacion y ubicacion de producto terminado con exito")
            Case TipoTransaccion.ConfirmaUbicacion
                Common_Class.DisplayMsg(Me, "Recibo de producto", _
                    "Ingreso, verificacion y arrastre de producto terminado con exito")
        End Select
    End Sub

    'verifica, ubica y confirma
    Private Sub VerificaUbicaConfirmaDI(ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, _
        ByVal _IDUsuario As String, _
        ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, _
        ByVal _IDArmado As Integer, _
        ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, _
        ByVal _FechaFactura As Date, _
        ByVal _FechaCaducidad As Date, _
        ByVal _Observacion As String, _
        ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, _
        ByVal _IDDestino As String, _
        ByVal _PesarProducto As String, _
        ByVal _Pesar As String, _
        ByVal _CajaXConjunto As Integer, _
        ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, _
        ByRef _TipoMensaje As Integer)
        'si no pide peso...
        If _PesarProducto = "NO" Then
            ' Reached when both automatic verification and automatic placement are "SI" and
            ' confirmation is not "NO". If either weight option is "NO", the detail is created
            ' with verification, placement and confirmation in one call.
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma( _
                _IDDocumentoIngreso, _
                _IDDetalleIngreso, _
                _IDBodega, _
                _IDUsuario, _
                _IDTipoContenedor, _
                _IDEstadoCalidad, _
                _IDArmado, _
                _IDUbicacion, _
                _LoteFabricante, _
                _LoteProveedor, _
                _FacturaOriginal, _
                _NumeroPartidaOriginal, _
                _FechaFactura, _
                _FechaCaducidad, _
                _Observacion, _
                "", "", _
                _Cantidad, _
                _IDRol, _
                _IDNivelImpresionEtiqueta, _
                Nothing, _
                _IDDestino, _
                _CajaXConjunto, _
                _UnidadXCaja)
            ' Both the ByRef result, which the caller uses for the message, and the page field,
            ' which EtiquetaDetalle uses, must be set, because each serves a different consumer.
            _TipoMensaje = TipoTransaccion.ConfirmaUbicacion
            Me.IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
            Return
        End If

        'si se va a pesar...
        If _Pesar = "NO" Then
            ' Same call as the branch above; the weight checks make the full call whenever either
            ' option is "NO".
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma( _
                _IDDocumentoIngreso, _
                _IDDetalleIngreso, _
                _IDBodega, _
                _IDUsuario, _
                _IDTipoContenedor, _
                _IDEstadoCalidad, _
                _IDArmado, _
                _IDUbicacion, _
                _LoteFabricante, _
                _LoteProveedor, _
                _FacturaOriginal, _
                _NumeroPartidaOriginal, _
                _FechaFactura, _
                _FechaCaducidad, _
                _Observacion, _
                "", "", _
                _Cantidad, _
                _IDRol, _
                _IDNivelImpresionEtiqueta, _
                Nothing, _
                _IDDestino, _
                _CajaXConjunto, _
                _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.ConfirmaUbicacion
            Me.IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
            Return
        End If

        ' When neither weight option is "NO", only the plain detail is created. With both set to
        ' "SI", ControlaRecibePartidaDI then redirects to the weight page, so the later steps are
        ' left to that page.
        _Ingreso.CreaIngresoDetalle( _
            _IDDocumentoIngreso, _
            _IDDetalleIngreso, _
            _IDBodega, _
            _IDUsuario, _
            _IDTipoContenedor, _
            _IDEstadoCalidad, _
            _IDArmado, _
            _IDUbicacion, _
            _LoteFabricante, _
            _LoteProveedor, _
            _FacturaOriginal, _
            _NumeroPartidaOriginal, _
            _FechaFactura, _
            _FechaCaducidad, _
            _Observacion, _
            "", "", _
            _Cantidad, _
            _IDRol, _
            _IDNivelImpresionEtiqueta, _
            Nothing, _
            _IDDestino, _
            _CajaXConjunto, _
            _UnidadXCaja)
        ' CreaConjunto signals that only the basic entry exists, so the message and labels reflect
        ' an unverified, unplaced receipt.
        _TipoMensaje = TipoTransaccion.CreaConjunto
        Me.IDTipoTransaccion = TipoTransaccion.CreaConjunto
    End Sub

    'verifica y ubica
    Private Sub VerificaUbicaDI(ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, _
        ByVal _IDUsuario As String, _
        ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, _
        ByVal _IDArmado As Integer, _
        ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, _
        ByVal _FechaFactura As Date, _
        ByVal _FechaCaducidad As Date, _
        ByVal _Observacion As String, _
        ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, _
        ByVal _IDDestino As String, _
        ByVal _PesarProducto As String, _
        ByVal _Pesar As String, _
        ByVal _CajaXConjunto As Integer, _
        ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, _
        ByRef _TipoMensaje As Integer)
        'si no pide peso...
        If _PesarProducto = "NO" Then
            ' Reached with automatic verification and placement but with confirmation set to "NO".
            ' Either weight option being "NO" allows verification and placement to be done in one
            ' call.
            _Ingreso.CreaIngresoDetalleConVerificaUbica( _
                _IDDocumentoIngreso, _
                _IDDetalleIngreso, _
                _IDBodega, _
                _IDUsuario, _
                _IDTipoContenedor, _
                _IDEstadoCalidad, _
                _IDArmado, _
                _IDUbicacion, _
                _LoteFabricante, _
                _LoteProveedor, _
                _FacturaOriginal, _
                _NumeroPartidaOriginal, _
                _FechaFactura, _
                _FechaCaducidad, _
                _Observacion, _
                "", "", _
                _Cantidad, _
                _IDRol, _
                _IDNivelImpresionEtiqueta, _
                Nothing, _
                _IDDestino, _
                _CajaXConjunto, _
                _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.AsignaUbicacion
            ' AsignaUbicacion marks a receipt that was verified and placed but not confirmed.
            Me.IDTipoTransaccion = TipoTransaccion.AsignaUbicacion
            Return
        End If

        'si pide el peso del producto
        If _Pesar = "NO" Then
            ' This call is the same as the one above; a "NO" in either weight setting leads here.
            _Ingreso.CreaIngresoDetalleConVerificaUbica( _
                _IDDocumentoIngreso, _
                _IDDetalleIngreso, _
                _IDBodega, _
                _IDUsuario, _
                _IDTipoContenedor, _
                _IDEstadoCalidad, _
                _IDArmado, _
                _IDUbicacion, _
                _LoteFabricante, _
                _LoteProveedor, _
                _FacturaOriginal, _
                _NumeroPartidaOriginal, _
                _FechaFactura, _
                _FechaCaducidad, _
                _Observacion, _
                "", "", _
                _Cantidad, _
                _IDRol, _
                _IDNivelImpresionEtiqueta, _
                Nothing, _
                _IDDestino, _
                _CajaXConjunto, _
                _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.AsignaUbicacion
            Me.IDTipoTransaccion = TipoTransaccion.AsignaUbicacion
            Return
        End If

        'graba ingreso
        _Ingreso.CreaIngresoDetalle( _
            _IDDocumentoIngreso, _
            _IDDetalleIngreso, _
            _IDBodega, _
            _IDUsuario, _
            _IDTipoContenedor, _
            _IDEstadoCalidad, _
            _IDArmado, _
            _IDUbicacion, _
            _LoteFabricante, _
            _LoteProveedor, _
            _FacturaOriginal, _
            _NumeroPartidaOriginal, _
            _FechaFactura, _
            _FechaCaducidad, _
            _Observacion, _
            "", "", _
            _Cantidad, _
            _IDRol, _
            _IDNivelImpresionEtiqueta, _
            Nothing, _
            _IDDestino, _
            _CajaXConjunto, _
            _UnidadXCaja)
        ' With weighing pending, only the entry is created, and the message type falls back to
        ' CreaConjunto.
        _TipoMensaje = TipoTransaccion.CreaConjunto
        Me.IDTipoTransaccion = TipoTransaccion.CreaConjunto
    End Sub

    'verifica
    Private Sub VerificaNoUbicaDI(ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, _
        ByVal _IDUsuario As String, _
        ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, _
        ByVal _IDArmado As Integer, _
        ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, _
        ByVal _FechaFactura As Date, _
        ByVal _FechaCaducidad As Date, _
        ByVal _Observacion As String, _
        ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, _
        ByVal _IDDestino As String, _
        ByVal _PesarProducto As String, _
        ByVal _Pesar As String, _
        ByVal _CajaXConjunto As Integer, _
        ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, _
        ByRef _TipoMensaje As Integer)

        'si no pide peso...
        If _PesarProducto = "NO" Then
            ' Reached with automatic verification but no automatic placement. Either weight option
            ' being "NO" lets the entry be created and verified together.
            _Ingreso.CreaIngresoDetalleConVerifica( _
                _IDDocumentoIngreso, _
                _IDDetalleIngreso, _
                _IDBodega, _
                _IDUsuario, _
                _IDTipoContenedor, _
                _IDEstadoCalidad, _
                _IDArmado, _
                _IDUbicacion, _
                _LoteFabricante, _
                _LoteProveedor, _
                _FacturaOriginal, _
                _NumeroPartidaOriginal, _
                _FechaFactura, _
                _FechaCaducidad, _
                _Observacion, _
                "", "", _
                _Cantidad, _
                _IDRol, _
                _IDNivelImpresionEtiqueta, _
                Nothing, _
                _IDDestino, _
                _CajaXConjunto, _
                _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.VerificaConjunto
            ' VerificaConjunto marks a receipt that was verified but not placed.
            Me.IDTipoTransaccion = TipoTransaccion.VerificaConjunto
            Return
        End If
        'si pede el peso del producto
        If _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerifica( _
                _IDDocumentoIngreso, _
                _IDDetalleIngreso, _
                _IDBodega, _
                _IDUsuario, _
                _IDTipoContenedor, _
                _IDEstadoCalidad, _
                _IDArmado, _
                _IDUbicacion, _
                _LoteFabricante, _
                _LoteProveedor, _
                _FacturaOriginal, _
                _NumeroPartidaOriginal, _
                _FechaFactura, _
                _FechaCaducidad, _
                _Observacion, _
                "", "", _
                _Cantidad, _
                _IDRol, _
                _IDNivelImpresionEtiqueta, _
                Nothing, _
                _IDDestino, _
                _CajaXConjunto, _
                _UnidadXCaja)
            ' This call and this result are the same as the branch above.
            _TipoMensaje = TipoTransaccion.VerificaConjunto
            Me.IDTipoTransaccion = TipoTransaccion.VerificaConjunto
            Return
        End If

        'graba ingreso
        _Ingreso.CreaIngresoDetalle( _
            _IDDocumentoIngreso, _
            _IDDetalleIngreso, _
            _IDBodega, _
            _IDUsuario, _
            _IDTipoContenedor, _
            _IDEstadoCalidad, _
            _IDArmado, _
            _IDUbicacion, _
            _LoteFabricante, _
            _LoteProveedor, _
            _FacturaOriginal, _
            _NumeroPartidaOriginal, _
            _FechaFactura, _
            _FechaCaducidad, _
            _Observacion, _
            "", "", _
            _Cantidad, _
            _IDRol, _
            _IDNivelImpresionEtiqueta, _
            Nothing, _
            _IDDestino, _
            _CajaXConjunto, _
            _UnidadXCaja)
        ' When both weight options are other than "NO", only the entry is created and verification
        ' is left pending.
        _TipoMensaje = TipoTransaccion.CreaConjunto
        Me.IDTipoTransaccion = TipoTransaccion.CreaConjunto
    End Sub

    ''' <summary>
    ''' Chooses which Ingreso_Class operation records one row, from the three automatic-step
    ''' settings. "NO" for verification means the plain entry; "SI" with placement "NO" means
    ''' verification only; "SI" with "SI" means placement, plus confirmation unless confirmation is
    ''' "NO". These settings are compared as exact uppercase text, so a verification value other
    ''' than "SI" or "NO" matches no branch and records nothing.
    ''' </summary>
    Private Sub TipoIngresoDI(ByVal _IDDocumentoIngreso As String, _
        ByVal _IDDetalleIngreso As Integer, _
        ByVal _IDBodega As Long, _
        ByVal _IDUsuario As String, _
        ByVal _IDTipoContenedor As Integer, _
        ByVal _IDEstadoCalidad As String, _
        ByVal _IDArmado As Integer, _
        ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _FacturaOriginal As String, _
        ByVal _NumeroPartidaOriginal As Integer, _
        ByVal _FechaFactura As Date, _
        ByVal _FechaCaducidad As Date, _
        ByVal _Observacion As String, _
        ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, _
        ByVal _IDNivelImpresionEtiqueta As Integer, _
        ByVal _IDDestino As String, _
        ByVal _PesarProducto As String, _
        ByVal _Pesar As String, _
        ByVal _CajaXConjunto As Integer, _
        ByVal _UnidadXCaja As Double, _
        ByVal _VerificacionAutomatica As String, _
        ByVal _UbicacionAutomatica As String, _
        ByVal _ConfirmacionAutomatica As String, _
        ByVal _Ingreso As Ingreso_Class, _
        ByRef _TipoMensaje As Integer)
        'si la verificacion no es automatica...
        If _VerificacionAutomatica = "NO" Then
            ' The plain entry leaves every later step to be done by hand, so the message type is
            ' CreaConjunto.
            _Ingreso.CreaIngresoDetalle( _
                _IDDocumentoIngreso, _
                _IDDetalleIngreso, _
                _IDBodega, _
                _IDUsuario, _
                _IDTipoContenedor, _
                _IDEstadoCalidad, _
                _IDArmado, _
                _IDUbicacion, _
                _LoteFabricante, _
                _LoteProveedor, _
                _FacturaOriginal, _
                _NumeroPartidaOriginal, _
                _FechaFactura, _
                _FechaCaducidad, _
                _Observacion, _
                "", "", _
                _Cantidad, _
                _IDRol, _
                _IDNivelImpresionEtiqueta, _
                Nothing, _
                _IDDestino, _
                _CajaXConjunto, _
                _UnidadXCaja)
            _TipoMensaje = TipoTransaccion.CreaConjunto
            Me.IDTipoTransaccion = TipoTransaccion.CreaConjunto
        End If

        'verifica
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "NO" Then
            ' All inputs pass through unchanged; the branch method only adds the weight checks and
            ' sets the message type through the ByRef argument.
            Call VerificaNoUbicaDI(_IDDocumentoIngreso, _
                _IDDetalleIngreso, _
                _IDBodega, _
                _IDUsuario, _
                _IDTipoContenedor, _
                _IDEstadoCalidad, _
                _IDArmado, _
                _IDUbicacion, _
                _LoteFabricante, _
                _LoteProveedor, _
                _FacturaOriginal, _
                _NumeroPartidaOriginal, _
                _FechaFactura, _
                _FechaCaducidad, _
                _Observacion, _
                _Cantidad, _
                _IDRol, _
                _IDNivelImpresionEtiqueta, _
                _IDDestino, _
                _PesarProducto, _
                _Pesar, _
                _CajaXConjunto, _
                _UnidadXCaja, _
                _Ingreso, _
                _TipoMensaje)
        End If

        'verifica y ubica
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "SI" Then
            ' Confirmation is tested only after verification and placement are both automatic. A
            ' value of "NO" stops the automatic steps at placement, and any other value includes
            ' confirmation.
            If _ConfirmacionAutomatica = "NO" Then
                Call VerificaUbicaDI(_IDDocumentoIngreso, _
                    _IDDetalleIngreso, _
                    _IDBodega, _
                    _IDUsuario, _
                    _IDTipoContenedor, _
                    _IDEstadoCalidad, _
                    _IDArmado, _
                    _IDUbicacion, _
                    _LoteFabricante, _
                    _LoteProveedor, _
                    _FacturaOriginal, _
                    _NumeroPartidaOriginal, _
                    _FechaFactura, _
                    _FechaCaducidad, _
                    _Observacion, _
                    _Cantidad, _
                    _IDRol, _
                    _IDNivelImpresionEtiqueta, _
                    _IDDestino, _
                    _PesarProducto, _
                    _Pesar, _
                    _CajaXConjunto, _
                    _UnidadXCaja, _
                    _Ingreso, _
                    _TipoMensaje)
            Else
                ' The ByRef _TipoMensaje is filled by the branch method and read by
                ' ControlaRecibePartidaDI after this returns.
                Call VerificaUbicaConfirmaDI(_IDDocumentoIngreso, _
                    _IDDetalleIngreso, _
                    _IDBodega, _
                    _IDUsuario, _
                    _IDTipoContenedor, _
                    _IDEstadoCalidad, _
                    _IDArmado, _
                    _IDUbicacion, _
                    _LoteFabricante, _
                    _LoteProveedor, _
                    _FacturaOriginal, _
                    _NumeroPartidaOriginal, _
                    _FechaFactura, _
                    _FechaCaducidad, _
                    _Observacion, _
                    _Cantidad, _
                    _IDRol, _
                    _IDNivelImpresionEtiqueta, _
                    _IDDestino, _
                    _PesarProducto, _
                    _Pesar, _
                    _CajaXConjunto, _
                    _UnidadXCaja, _
                    _Ingreso, _
                    _TipoMensaje)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records one grid row as a receipt and returns True when it succeeded, which tells
    ''' RecibePartidaDI whether to carry on with the next row. Apart from the destination, lots and
    ''' quantity taken from the row, every value comes from the stored settings of the user whose ID
    ''' is itself read from the settings. One new Ingreso_Class is used per row, so its Err flag
    ''' reflects only this row.
    ''' </summary>
    Private Function ControlaRecibePartidaDI(ByVal _IDDestino As String, _
        ByVal _LoteFabricante As String, _
        ByVal _LoteProveedor As String, _
        ByVal _Cantidad As Double) As Boolean
        Dim _VariablesPC As VariablesPC_Class = New VariablesPC_Class
        Dim _Ingreso As Ingreso_Class = New Ingreso_Class
        Dim _IDDocumentoIngreso As String
        Dim _IDDetalleIngreso As Integer
        Dim _IDBodega As Long
        Dim _IDUsuario As String
        Dim _IDTipoContenedor As Integer
        Dim _IDEstadoCalidad As String
        Dim _IDArmado As Integer
        Dim _CajaXConjunto As Integer
        Dim _UnidadXCaja As Double
        Dim _IDUbicacion As Long
        Dim _FacturaOriginal As String
        Dim _NumeroPartidaOriginal As Integer
        Dim _FechaFactura As Date = Nothing
        Dim _FechaCaducidad As Date = Nothing
        Dim _Observacion As String
        Dim _IDRol As Integer
        ' CInt throws if the stored print level was not a whole number, before anything is
        ' recorded.
        Dim _IDNivelImpresionEtiqueta As Integer = CInt(Me.txtIDNivelImpresionEtiqueta.Text)
        Dim _PesarProducto As String
        Dim _Pesar As String
        Dim _VerificacionAutomatica As String
        Dim _UbicacionAutomatica As String
        Dim _ConfirmacionAutomatica As String
        Dim _TipoMensaje As Integer
        ' Starts as False, so an Ingreso error makes the function return False and the row loop
        ' stops.
        Dim _MuestraMensaje As Boolean = False

        'toma los valores del registro
        _IDDocumentoIngreso = Me.txtDocto.Text.Trim
        ' These keys come from the text boxes that InicializaForma filled, so they match the rows
        ' the grid listed.
        _IDDetalleIngreso = CInt(Me.txtIDDetalleIngreso.Text)
        _IDBodega = CLng(Me.txtIDBodega.Text)
        _IDUsuario = Me.User.Identity.Name

        'obtiene parametros
        _IDUsuario = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDUsuario").Trim
        ' The stored IDUsuario replaces the signed-in name before this point, so this and every
        ' following setting is looked up under that stored value.
        _IDTipoContenedor = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDTipoContenedor")
        _IDEstadoCalidad = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDEstadoCalidad").Trim.ToUpper
        ' Container assembly mode. "SI" reads a fixed IDArmado, while "NO" and "VARIABLE" use -1.
        ' "IGUALCANTIDAD" also makes the whole quantity into boxes of one unit: a row of 12 gives
        ' CajaXConjunto 12 and UnidadXCaja 1, so the stored defaults below are skipped.
        Select Case _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.SolicitaArmado")
            Case "SI"
                _IDArmado = _VariablesPC.ObtieneValor(_IDUsuario, _
                    "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDArmado")
            Case "NO"
                _IDArmado = -1
            Case "VARIABLE"
                _IDArmado = -1
            Case "IGUALCANTIDAD"
                _IDArmado = -1
                ' CInt rounds to the nearest whole number, with halves going to the even value. A
                ' row of 0.4 gives 0, which then falls back to the stored CajaXConjunto below.
                _CajaXConjunto = CInt(_Cantidad)
                _UnidadXCaja = 1
        End Select
        ' Zero is the default when IGUALCANTIDAD did not set a value, so the stored box count is
        ' used only in that case.
        If _CajaXConjunto = 0 Then
            _CajaXConjunto = _VariablesPC.ObtieneValor(_IDUsuario, _
                "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.CajaXConjunto")
        End If
        ' The stored units-per-box value is used when the mode above did not fix it at 1.
        If _UnidadXCaja = 0 Then
            _UnidadXCaja = _VariablesPC.ObtieneValor(_IDUsuario, _
                "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.UnidadXCaja")
        End If
        _IDUbicacion = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDUbicacion")

        'obtiene lote fabricante
        If _LoteFabricante = Nothing Then
            ' A lot from the grid row takes priority. String comparison with Nothing also matches
            ' an empty string, so an empty lot falls back to the stored default as well.
            _LoteFabricante = _VariablesPC.ObtieneValor(_IDUsuario, _
                "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.LoteFabricante").Trim
        End If

        'obtiene lote proveedor
        If _LoteProveedor = Nothing Then
            _LoteProveedor = _VariablesPC.ObtieneValor(_IDUsuario, _
                "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.LoteProveedor").Trim
        End If

        'obtiene valores default
        _FacturaOriginal = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FacturaOriginal").Trim
        ' The stored value is read twice and passed to SSi together with Nothing to produce the
        ' integer line number.
        _NumeroPartidaOriginal = SSi( _
            _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.NumeroPartidaOriginal"), Nothing, _
            _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.NumeroPartidaOriginal"))

        'obtiene fecha de factura
        If _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaFactura") <> _FechaFactura Then
            ' The date stays at the Date default unless the stored value differs from it, and only
            ' then is the text converted with ConvierteFecha. The same rule applies to the expiry
            ' date below.
            _FechaFactura = ConvierteFecha( _
                _VariablesPC.ObtieneValor(_IDUsuario, _
                "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaFactura"))
        End If

        'obtiene fecha de caducidad
        If _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaCaducidad") <> _FechaCaducidad Then
            _FechaCaducidad = ConvierteFecha( _
                _VariablesPC.ObtieneValor(_IDUsuario, _
                "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaCaducidad"))
        End If

        ' Mid keeps at most the first 200 characters of the trimmed note.
        _Observacion = Mid(_VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Observacion").Trim, 1, 200)
        _IDRol = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDRol")

        'obtiene opciones default
        _PesarProducto = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.PesarProducto").Trim
        _Pesar = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Pesar").Trim
        _VerificacionAutomatica = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.VerificacionAutomatica").Trim
        _UbicacionAutomatica = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.UbicacionAutomatica").Trim
        _ConfirmacionAutomatica = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.ConfirmacionAutomatica").Trim

        'graba conjunto
        Call TipoIngresoDI(_IDDocumentoIngreso, _
            _IDDetalleIngreso, _
            _IDBodega, _
            _IDUsuario, _
            _IDTipoContenedor, _
            _IDEstadoCalidad, _
            _IDArmado, _
            _IDUbicacion, _
            _LoteFabricante, _
            _LoteProveedor, _
            _FacturaOriginal, _
            _NumeroPartidaOriginal, _
            _FechaFactura, _
            _FechaCaducidad, _
            _Observacion, _
            _Cantidad, _
            _IDRol, _
            _IDNivelImpresionEtiqueta, _
            _IDDestino, _
            _PesarProducto, _
            _Pesar, _
            _CajaXConjunto, _
            _UnidadXCaja, _
            _VerificacionAutomatica, _
            _UbicacionAutomatica, _
            _ConfirmacionAutomatica, _
            _Ingreso, _
            _TipoMensaje)
        ' Err is checked once, after whichever Ingreso_Class call ran, so one test covers every
        ' branch.
        If Not _Ingreso.Err Then
            ' When both weight options are "SI", the branch methods created only the plain entry,
            ' so Response.Redirect sends the user to the weight page for this document and detail,
            ' starting with IDConjunto 0. Redirect ends the response, so the remaining rows, label
            ' printing and window closing in RecibePartidaDI do not run.
            _MuestraMensaje = True

            'si se pesan las unidades...
            If _PesarProducto = "SI" Then
                'si pesa el conjunto...
                If _Pesar = "SI" Then
                    'redirecciona a obtencion del peso del conjunto
                    Me.Response.Redirect("/LORSANIX/Entradas/ent_RecepcionPartidaPeso.aspx?IDDocto=" _
                        & Trim(Me.txtDocto.Text) _
                        & "&IDDetalleIngreso=" & CLng((Me.txtIDDetalleIngreso.Text)) _
                        & "&IDConjunto=0" _
                        & "&Ingreso=SI")
                Else
                    Call Mensaje(_TipoMensaje)
                End If
            Else
                Call Mensaje(_TipoMensaje)
            End If
        Else
            ' The error text from Ingreso_Class is shown, and the False result stops the remaining
            ' rows.
            Call Common_Class.DisplayError(Me, _Ingreso.ErrorStr)
        End If

        'libera recursos
        _Ingreso = Nothing
        _VariablesPC = Nothing

        'fin de la funcion
        Return _MuestraMensaje
    End Function

    ''' <summary>
    ''' Records every grid row in order, using the quantity as currently shown in each row's text
    ''' box, which the user may have changed. Rows with a quantity of 0 or less are skipped but
    ''' count as success. Labels are generated only if every row succeeded, and with no rows at all
    ''' nothing is generated, because the flag stays False.
    ''' </summary>
    Private Sub RecibePartidaDI()
        Dim _n As Long = Me.DGDatos.Items.Count
        Dim _i As Long
        Dim _IDDestino As String
        Dim _LoteFabricante As String = Nothing
        Dim _LoteProveedor As String = Nothing
        Dim _Cantidad As Double
        Dim _IDNivelImpresionEtiqueta As Integer = CInt((Me.txtIDNivelImpresionEtiqueta.Text))
        Dim _MuestraMensaje As Boolean = False

        'para cada elemento del grid
        For _i = 0 To _n - 1
            ' Cell 0 carries the destination key, and cells 2 and 3 carry the maker and supplier
            ' lots.
            _IDDestino = Me.DGDatos.Items(_i).Cells(0).Text

            'lotes
            _LoteFabricante = Nothing
            _LoteProveedor = Nothing
            ' An empty lot stays Nothing so that ControlaRecibePartidaDI uses the stored default
            ' lot.
            If Me.DGDatos.Items(_i).Cells(2).Text <> "&nbsp;" Then
                _LoteFabricante = Me.DGDatos.Items(_i).Cells(2).Text
            End If
            If Me.DGDatos.Items(_i).Cells(3).Text <> "&nbsp;" Then
                _LoteProveedor = Me.DGDatos.Items(_i).Cells(3).Text
            End If

            'cantidad
            _Cantidad = CDbl((CType(Me.DGDatos.Items(_i).Cells(Me.DGDatos.Columns.Count - 1).Controls(1), TextBox).Text))

            ' CDbl on the text box throws if the user typed a value that is not a number.
            If _Cantidad > 0.0 Then
                _MuestraMensaje = ControlaRecibePartidaDI(_IDDestino, _
                    _LoteFabricante, _
                    _LoteProveedor, _
                    _Cantidad)
            Else
                ' A skipped row does not count as a failure, so the loop continues.
                _MuestraMensaje = True
            End If
            ' Rows before the failing one stay recorded; processing simply stops at the first row
            ' that fails.
            If Not _MuestraMensaje Then
                Exit For
            End If
        Next _i

        'mensaje para imprimir etiqueta
        If _MuestraMensaje Then
            ' EtiquetaDetalle uses the transaction type of the last row processed.
            If _IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                Call EtiquetaDetalle()
            End If
        End If

        'cierra ventana
        Call Common_Class.closeWindow(Me)
    End Sub

    ''' <summary>
    ''' Fills the page's key and description boxes from the signed-in user's stored values, then
    ''' lists the rows. Grid, EtiquetaDetalle and the receipt methods all read these boxes, so this
    ''' must run before any of them.
    ''' </summary>
    Private Sub InicializaForma()
        Dim _VariablesPC As VariablesPC_Class = New VariablesPC_Class
        Dim _IDUsuario As String = Me.User.Identity.Name

        'toma los valores de IDBodega e IDTipoContenedor
        'obtiene parametros
        Me.txtIDBodega.Text = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDBodega")
        'nombre de la bodega
        Me.txtNombreBodega.Text = Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))

        ' The document number is stored untrimmed here; the methods that read it trim it
        ' themselves.
        Me.txtDocto.Text = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDDocumentoIngreso")
        Me.txtIDTipoIngreso.Text = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDTipoIngreso")
        Me.txtIDDetalleIngreso.Text = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDDetalleIngreso")
        Me.txtIDCompania.Text = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDCompania")
        Me.txtProductoID.Text = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDProducto").Trim
        ' CLng throws if the stored company ID is not numeric, which stops initialization before
        ' the grid is loaded.
        Me.txtProductoDesc.Text = Producto_Class.readIndex(CLng(Me.txtIDCompania.Text), _
            Me.txtProductoID.Text.Trim)
        Me.txtCantidad.Text = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Cantidad")
        Me.txtIDNivelImpresionEtiqueta.Text = _VariablesPC.ObtieneValor(_IDUsuario, _
            "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDNivelImpresionEtiqueta")

        'despliega las cajas a recibir
        Call refreshGrid()

        'libera recursos
        _VariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. On postbacks it first removes a cookie through Seguridad_Class, then
    ''' checks the user's session role against the fixed numeric arguments, and sends users without
    ''' access to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As Seguridad_Class = New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        'si tiene permiso en la funcion menuentradas
        If Not _Seguridad.Valida(Me.User.Identity.Name, CInt(Session("Rol")), 1, 2, 15, 5) Then
            ' Response.Redirect ends the response here, so Page_Load does not continue for a user
            ' without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        'libera recursos
        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked before anything else. Initialization and grid loading happen only on
    ''' the first request, so on a postback the grid is not rebound and keeps the quantities the
    ''' user edited for cmdAceptar to read.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'valida permisos del usuario
        Call ValidaPermisos()

        If Not Page.IsPostBack Then

            'inicializa la forma
            Call InicializaForma()
        End If
    End Sub

    ''' <summary>
    ''' SortExpression is the column's sort key, which refreshGrid(String) maps, validates and
    ''' toggles.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        'refresca el grid
        Call refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Builds the footer totals while DataBind runs; the header, item and footer events arrive in
    ''' that order.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            ' Resetting at the header keeps totals from a previous binding from being carried into
            ' this one.
            Case ListItemType.Header
                Me.txtCantidadPedida.Text = CStr(0)
                Me.txtCantidadRecibida.Text = CStr(0)
                Me.txtCantidadAduana.Text = CStr(0)
                Me.txtTotalCantidad.Text = CStr(0)
            ' Only data rows are added; the header, footer and separator rows are skipped.
            Case ListItemType.Item, ListItemType.AlternatingItem
                Call CeldaGrid(e)
            Case ListItemType.Footer
                'muestra el numero de registros en el footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer shows the number of data rows and the rounded totals collected by
                ' CeldaGrid.
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
                e.Item.Cells(4).Text = _
                    CStr(Math.Round(CDbl(Me.txtCantidadPedida.Text), nDECIMALES))
                e.Item.Cells(5).Text = _
                    CStr(Math.Round(CDbl(Me.txtCantidadRecibida.Text), nDECIMALES))
                e.Item.Cells(6).Text = _
                    CStr(Math.Round(CDbl(Me.txtCantidadAduana.Text), nDECIMALES))
        End Select
    End Sub

    ''' <summary>
    ''' Server-side click of the accept button; it starts recording all rows.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Call RecibePartidaDI()
    End Sub

End Class
