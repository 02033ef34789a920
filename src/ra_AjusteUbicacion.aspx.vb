' Drives a four-screen mobile flow that adjusts the inventory held at one warehouse location. The
' user enters a location, picks a class of adjustment reason, then a reason, then a product,
' quantity and remark, and the quantity is applied across the product's sets at that location.
' Progress is kept per user in VariablesRF_Class entries keyed by the user name, chiefly "URL" and
' "FormaActual", which Page_Load, _ValidaForma and _errorResume read to resume a screen or reject
' one. Each screen's handler checks the stored screen first, then writes the values that later
' screens need (IDBodega, IDUbicacion, class, type, reason) before advancing. frmError also serves
' as the result screen, and its accept button returns to whatever screen "FormaActual" then names;
' each set adjusted successfully is followed by an export of its internal movement document
' through Interfaz.
#Region "Imports"
Imports System.Drawing.Color
Imports System.Web.UI
Imports System.Web.UI.MobileControls
Imports System.Data
Imports System.Web.Mail
#End Region

Public Class ra_AjusteUbicacion
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Its values -1, 0 and 1 are the same codes that _AjustaProductoUbicacion chooses for each set
    ''' and that ValidaUnidadProducto multiplies into the quantity as a sign.
    ''' </summary>
    Private Enum TipoAjuste As Integer
        Menos = -1
        Cero = 0
        Mas = 1
    End Enum

    ''' <summary>
    ''' Rebuilt on every request in Page_Load, because addCommandClase and addCommandMotivo add
    ''' these objects to the lists whenever an item's commands are shown, postbacks included.
    ''' </summary>
    Public cmdSelClaseMotivoAjuste As ObjectListCommand
    Public cmdSelMotivoAjuste As ObjectListCommand

    ''' <summary>
    ''' Only the first, non-postback request decides the screen here. On postbacks the active form
    ''' is left as the page restores it, and the command handlers check the stored sequence
    ''' themselves.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim l As New VariablesRF_Class
        cmdSelClaseMotivoAjuste = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelMotivoAjuste = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                '//Determina pantalla activa
                '//Si no hay URL inicial, le asigna una
                l.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If Not l.Err Then
                    ' When the stored URL names a different page, the user is redirected there
                    ' rather than starting this flow.
                    If Not l.Valor = Nothing Then
                        If Not l.Valor = "/LORSANIX/Radio/MovimientoInterno/ra_AjusteUbicacion.aspx" Then
                            RedirectToMobilePage(l.Valor)
                        End If
                    End If
                End If
                ' Recorded before resuming, because _ValidaForma and _errorResume both require the
                ' stored URL to equal this page before they accept or reopen any screen.
                l.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/MovimientoInterno/ra_AjusteUbicacion.aspx")
                ' A stored "FormaActual" means an earlier visit stopped midway, and _ActivaForma
                ' shows that screen again. For example, "frmSelProducto" reopens the product
                ' screen with the location and reasons still stored.
                l.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                If Not l.Err Then
                    _ActivaForma(l.Valor)
                Else
                    '//No hay forma activa, verificar tipo de usuario (Compania o bodega) y activar pantalla apropiada.
                    If _usuarioBodega() = False Then
                        l.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    Else
                        l.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelUbicacion")
                        ActiveForm = frmSelUbicacion
                    End If
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If
        l = Nothing
        ' Applied on every request, postbacks included, to whichever form ended up active.
        AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' Handles the location screen. Each failure leaves "FormaActual" at frmSelUbicacion, so
    ''' accepting the error returns here. The location is stored and the screen advanced only after
    ''' the location lookup, the pallet count and the class list all succeed.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDUbicacion As TextBox = CType(panelSelUbicacion.Content.FindControl("txtIDUbicacion"), TextBox)
        Dim v As New VariablesRF_Class
        Dim u As New Ubicacion_Class

        ' Rejects a post from a screen other than the stored one, such as a page resubmitted after
        ' using the browser controls.
        If _ValidaForma("frmSelUbicacion") = True Then
            If IsNumeric(txtIDUbicacion.Text) Then
                Dim _idBodega As Long = v.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                u.IDBodega = _idBodega
                u.IDUbicacion = txtIDUbicacion.Text.Trim
                ' Looks up the location within the user's stored warehouse; an error from the
                ' lookup is shown with its own text.
                u.SeleccionaProceso()
                If Not u.Err Then
                    If _ConsultaInventarioXUbicacion(_idBodega, txtIDUbicacion.Text.Trim) = True Then
                        If _CargaClaseMotivoAjuste() = True Then
                            ' Written only on this path, so the location that
                            ' cmdAceptaProducto_Click later reads is one that passed both checks.
                            v.Escribe(Me.User.Identity.Name, "IDUbicacion", txtIDUbicacion.Text.Trim)
                            v.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelClaseMotivoAjuste")
                            ActiveForm = frmSelClaseMotivoAjuste
                        Else
                            ActiveForm = frmError
                        End If
                    Else
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = u.ErrorStr
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "La ubicacion debe ser numerica"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        ' Cleared on every path so the field is empty when the location screen is shown again.
        txtIDUbicacion.Text = Nothing

        u = Nothing
        v = Nothing
    End Sub

    ''' <summary>
    ''' Leaving from the first screen discards all of this user's stored values through _goBack.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _goBack()
    End Sub

    ''' <summary>
    ''' Binds the reason classes returned by Selecciona, sorted ascending by ID, to the class list.
    ''' Returns True only when at least one row came back. A missing table and an empty table give
    ''' the same message, and a query error shows its own text.
    ''' </summary>
    Private Function _CargaClaseMotivoAjuste() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim olClaseMotivoAjuste As ObjectList = CType(PanelSelClaseMotivoAjuste.Content.FindControl("olClaseMotivoAjuste"), ObjectList)
        Dim c As New EntidadC_Class(EntidadC_Class.Entidad.ClaseMotivoAjuste)
        Dim ds As DataSet
        Dim _handle As Boolean = False

        c.CampoOrdena = "IDClaseMotivoAjuste"
        c.TipoOrdena = "ASC"
        ds = c.Selecciona(False)

        If Not c.Err Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    olClaseMotivoAjuste.DataSource = ds
                    olClaseMotivoAjuste.DataBind()
                    _handle = True
                Else
                    lblErrorMsg.Text = "No existen clases de motivo ajuste"
                End If
            Else
                lblErrorMsg.Text = "No existen clases de motivo ajuste"
            End If
        Else
            lblErrorMsg.Text = c.ErrorStr
        End If

        c = Nothing
        Return _handle
    End Function

    ''' <summary>
    ''' True only when at least one pallet is counted at the location for the session company. Zero
    ''' pallets gives the empty-location message, and a count error gives its own text. The
    ''' parameters are Long, so the trimmed text passed in is converted on the call.
    ''' </summary>
    Private Function _ConsultaInventarioXUbicacion(ByRef _IDBodega As Long, ByRef _IDUbicacion As Long) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim co As New Conjunto_Class
        Dim _elementos As Double
        Dim _handle As Boolean = False

        co.IDBodega = _IDBodega
        co.IDCompania = CLng(Session("Cia"))
        co.IDUbicacion = _IDUbicacion
        _elementos = co.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not co.Err Then
            If _elementos > 0 Then
                _handle = True
            Else
                lblErrorMsg.Text = "La ubicación no contiene inventario"
            End If
        Else
            lblErrorMsg.Text = co.ErrorStr
        End If
        co = Nothing

        Return _handle
    End Function

    ''' <summary>
    ''' Back to the location screen. The stored IDUbicacion is kept until the next accepted location
    ''' overwrites it.
    ''' </summary>
    Public Sub cmdCancelarClaseMotivoAjuste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim v As New VariablesRF_Class
        v.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelUbicacion")
        ActiveForm = frmSelUbicacion
    End Sub

    ''' <summary>
    ''' ShowItemCommands handler that adds the select command each time a class item's commands are
    ''' shown, so the list can raise olClaseMotivoAjuste_command.
    ''' </summary>
    Public Sub addCommandClase(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olClaseMotivoAjuste As ObjectList = CType(PanelSelClaseMotivoAjuste.Content.FindControl("olClaseMotivoAjuste"), ObjectList)
        olClaseMotivoAjuste.Commands.Add(cmdSelClaseMotivoAjuste)
    End Sub

    ''' <summary>
    ''' Fields 1 and 2 of the chosen item are read as the class ID and the adjustment type. The type
    ''' is stored as is, and _AjustaProductoUbicacion later uses it to decide whether quantity is
    ''' taken off (1) or added (2).
    ''' </summary>
    Public Sub olClaseMotivoAjuste_command(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim v As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            Dim _clase As Integer = Trim(e.ListItem(1))
            ' The reasons are bound first. The class, type and next screen are stored only if at
            ' least one reason exists for the class; otherwise the error screen leads back to this
            ' one.
            If _CargaMotivoAjuste(_clase) = True Then
                v.Escribe(Me.User.Identity.Name, "IDClaseMotivoAjuste", Trim(e.ListItem(1)))
                v.Escribe(Me.User.Identity.Name, "IDTipoAjuste", Trim(e.ListItem(2)))
                v.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelMotivoAjuste")
                ActiveForm = frmSelMotivoAjuste
            Else
                ActiveForm = frmError
            End If
        End If
        v = Nothing
    End Sub

    ''' <summary>
    ''' The argument is the chosen class ID, not a reason ID, and it filters the reasons by
    ''' IDClaseMotivoAjuste. Empty results and query errors are reported the same way as in
    ''' _CargaClaseMotivoAjuste.
    ''' </summary>
    Private Function _CargaMotivoAjuste(ByRef _IDMotivoAjuste As Integer) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim olMotivoAjuste As ObjectList = CType(PanelMotivoAjuste.Content.FindControl("olMotivoAjuste"), ObjectList)
        Dim c As New MotivoAjuste_Class
        Dim ds As DataSet
        Dim _handle As Boolean = False

        c.CampoOrdena = "IDMotivoAjuste"
        c.TipoOrdena = "ASC"
        c.IDClaseMotivoAjuste = _IDMotivoAjuste
        ds = c.Selecciona(False)

        If Not c.Err Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    olMotivoAjuste.DataSource = ds
                    olMotivoAjuste.DataBind()
                    _handle = True
                Else
                    lblErrorMsg.Text = "No existen motivos de ajuste"
                End If
            Else
                lblErrorMsg.Text = "No existen motivos de ajuste"
            End If
        Else
            lblErrorMsg.Text = c.ErrorStr
        End If

        c = Nothing
        Return _handle
    End Function

    Public Sub cmdCancelarMotivoAjuste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim v As New VariablesRF_Class
        v.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelClaseMotivoAjuste")
        ActiveForm = frmSelClaseMotivoAjuste
    End Sub

    ''' <summary>
    ''' Same role as addCommandClase, for the reason list.
    ''' </summary>
    Public Sub addCommandMotivo(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olMotivoAjuste As ObjectList = CType(PanelMotivoAjuste.Content.FindControl("olMotivoAjuste"), ObjectList)
        olMotivoAjuste.Commands.Add(cmdSelMotivoAjuste)
    End Sub

    ''' <summary>
    ''' Field 1 of the chosen reason is stored as its ID, and the flow moves to the product screen.
    ''' </summary>
    Public Sub olMotivoAjuste_command(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim v As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            v.Escribe(Me.User.Identity.Name, "IDMotivoAjuste", Trim(e.ListItem(1)))
            v.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelProducto")
            ActiveForm = frmSelProducto
        End If
        v = Nothing
    End Sub

    ''' <summary>
    ''' Final screen. It reads back everything the earlier screens stored, resolves the typed
    ''' product and applies the adjustment. frmError is shown on every path. On success it carries
    ''' the completion message and "FormaActual" moves to frmSelUbicacion, so accepting it starts a
    ''' new adjustment. On failure "FormaActual" stays frmSelProducto, and accepting returns here.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDProducto As TextBox = CType(panelSelProducto.Content.FindControl("txtIDProducto"), TextBox)
        Dim txtCantidad As TextBox = CType(panelSelProducto.Content.FindControl("txtCantidad"), TextBox)
        Dim txtObservacion As TextBox = CType(panelSelProducto.Content.FindControl("txtObservacion"), TextBox)
        Dim v As New VariablesRF_Class
        Dim p As New Producto_Class
        Dim _idProducto As String = Nothing

        If _ValidaForma("frmSelProducto") = True Then
            If IsNumeric(txtCantidad.Text) Then
                Dim _idBodega As Long = v.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                Dim _idUbicacion As Long = v.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
                Dim _IDTipoAjuste As Integer = CLng(v.ObtieneValor(Me.User.Identity.Name, "IDTipoAjuste"))
                Dim _idMotivoClaseAjuste As Integer = CLng(v.ObtieneValor(Me.User.Identity.Name, "IDClaseMotivoAjuste"))
                Dim _idMotivoAjuste As Integer = CLng(v.ObtieneValor(Me.User.Identity.Name, "IDMotivoAjuste"))

                ' Apostrophes are stripped from the product text before validation, and
                ' _idProducto is what is then passed to the adjustment as the product ID.
                If p.ValidaProducto(Session("Cia"), txtIDProducto.Text.Replace("'", ""), _idProducto, False) = True Then
                    If _AjustaProductoUbicacion(_IDTipoAjuste, _idMotivoClaseAjuste, _idMotivoAjuste, _idBodega, _idUbicacion, _idProducto, txtCantidad.Text, txtObservacion.Text.Replace("'", "")) = True Then
                        ' Success resets only the screen pointer. The stored warehouse, location,
                        ' class, type and reason values remain until they are overwritten or
                        ' deleted by _goBack.
                        v.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelUbicacion")
                        ActiveForm = frmError
                    Else
                        ActiveForm = frmError
                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "La cantidad debe ser numerica"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        ' The product and quantity fields are emptied whatever the outcome.
        txtCantidad.Text = Nothing
        txtIDProducto.Text = Nothing

        v = Nothing
    End Sub

    ''' <summary>
    ''' Back to the reason screen, with "FormaActual" set so that its own buttons pass _ValidaForma.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim v As New VariablesRF_Class
        v.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelMotivoAjuste")
        ActiveForm = frmSelMotivoAjuste
    End Sub

    ''' <summary>
    ''' Exports one internal movement document. Only failures whose text contains the busy, deadlock
    ''' or timeout messages are retried, each after a 2-second pause, up to five more times. That
    ''' makes at most six calls and ten seconds of waiting. Any other error text ends the retries at
    ''' once.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim i As New Interfaz_Class
        Dim c As Integer = 0

        i.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)
        If i.Err = True Then
            While c < 5
                ' InStr with CompareMethod.Text matches each message without regard to case
                ' anywhere in ErrorStr. Or evaluates all three tests.
                If InStr(i.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or InStr(i.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or InStr(i.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                    System.Threading.Thread.Sleep(2000)
                    i.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)
                    If i.Err = False Then
                        Exit While
                    End If
                Else
                    Exit While
                End If
                c = c + 1
            End While
        End If
        ' A failure that remains after the retries is added to the message shown to the user. The
        ' caller has already recorded the adjustment as done.
        If i.Err = True Then
            Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
            lblErrorMsg.Text &= ". Error en la exportacion del documento: " & i.ErrorStr
        End If
        i = Nothing
    End Sub

    ''' <summary>
    ''' Spreads the requested quantity over the product's sets at the location that have no pending
    ''' movement, in the order the query returns them. Type 1 takes quantity off set by set: a set
    ''' no larger than the remainder gets code 0 with its full quantity, and a larger one gets code
    ''' -1 with the remainder. Type 2 adds the whole quantity to the first set only. For example,
    ''' taking 30 from sets of 20 and 15: the first set gets 0 with 20, leaving 10; the second gets
    ''' -1 with 10, leaving -5, and the loop stops.
    ''' </summary>
    Private Function _AjustaProductoUbicacion(ByRef _IDTipoAjuste As Integer, ByRef _IDClaseMotivoAjuste As Integer, ByRef _IDMotivoAjuste As Integer, ByRef _IDBodega As Long, ByRef _IDUbicacion As Long, ByRef _IDProducto As String, ByRef _Cantidad As Double, ByRef _Observacion As String) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim c As New Conjunto_Class
        Dim ds As DataSet
        Dim i As Integer
        Dim _IDConjunto As String
        Dim _cantidadConjunto As Double
        Dim _handle As Boolean
        Dim a As New Ajuste_Class
        Dim _tipoAjuste As Integer
        Dim _cantidadCVRS As Double
        _handle = False

        c.IDBodega = _IDBodega
        c.IDUbicacion = _IDUbicacion
        c.IDProducto = _IDProducto
        ds = c.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)
        If Not c.Err Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    For i = 0 To ds.Tables(0).Rows.Count - 1
                        _IDConjunto = ds.Tables(0).Rows(i)("IDConjunto")
                        _cantidadConjunto = ds.Tables(0).Rows(i)("Cantidad")

                        If _IDTipoAjuste = 1 Then
                            If _Cantidad >= _cantidadConjunto Then
                                _tipoAjuste = 0
                                _cantidadCVRS = _cantidadConjunto
                            ElseIf _Cantidad < _cantidadConjunto Then
                                _tipoAjuste = -1
                                _cantidadCVRS = _Cantidad
                            End If
                        ElseIf _IDTipoAjuste = 2 Then
                            ' Zeroing the request makes the subtraction below negative, so the
                            ' loop ends after this first set.
                            _tipoAjuste = 1
                            _cantidadCVRS = _Cantidad
                            _Cantidad = 0
                        End If

                        ' The remainder is reduced by the set's full quantity before validation,
                        ' so a set that fails ValidaUnidadProducto still counts against the
                        ' request. When the request exceeds all the sets together, the loop ends
                        ' with the rows and the excess is not applied.
                        _Cantidad = _Cantidad - _cantidadConjunto
                        If ValidaUnidadProducto(_tipoAjuste, _IDConjunto, _cantidadCVRS) = True Then
                            ' Each successful set writes its own document number over the message,
                            ' so after several sets only the last document is shown. Interfaz then
                            ' appends any export failure for that document.
                            a.AjustaConjunto(_IDConjunto, Me.User.Identity.Name, _IDMotivoAjuste, _IDClaseMotivoAjuste, _tipoAjuste, _cantidadCVRS, Session("Rol"), _Observacion, Nothing, Nothing)
                            If Not a.Err Then
                                lblErrorMsg.Text = "Ajuste completado con exito con el documento interno: " & a.IDDocumentoMovimientoInterno
                                Interfaz(a.IDDocumentoMovimientoInterno)
                                ' Once set, _handle stays True. A later set that fails still lets
                                ' the call report success, while the message holds that failure's
                                ' text.
                                _handle = True
                            Else
                                lblErrorMsg.Text = a.ErrorStr
                            End If
                        Else
                            ActiveForm = frmError
                        End If

                        ' Stops once the request is used up; with type 2 this happens after the
                        ' first set.
                        If _Cantidad <= 0 Then
                            Exit For
                        End If
                    Next
                Else
                    lblErrorMsg.Text = "No existe inventario para el producto en la ubicacion seleccionada"
                End If
            Else
                lblErrorMsg.Text = "No existe inventario para el producto en la ubicacion seleccionada"
            End If
        Else
            lblErrorMsg.Text = c.ErrorStr
        End If

        c = Nothing
        Return _handle
    End Function

    ''' <summary>
    ''' Checks one set's adjustment against box picking. The set is read by key to get its company,
    ''' product, stored quantity and units per box. The picking criteria for that company and
    ''' product decide whether boxes apply, and the product record is read only to name its output
    ''' unit in the rejection message.
    ''' </summary>
    Private Function ValidaUnidadProducto(ByRef _TipoAjuste As Integer, ByRef _IDConjunto As String, ByRef _Cantidad As Double) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _handle As Boolean = False
        Dim co As New Conjunto_Class
        Dim c As New CriterioSurtido_Class
        Dim p As New Producto_Class

        ' Type 0 skips the box check and always passes.
        If _TipoAjuste <> 0 Then
            co.IDConjunto = _IDConjunto
            co.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If Not co.Err Then
                c.IDCompania = co.IDCompania
                c.IDProducto = co.IDProducto
                c.SeleccionaProceso()
                ' If the picking-criteria lookup fails, False is returned with its error in
                ' lblErrorMsg.
                If Not c.Err Then
                    ' Only the exact text "SI" turns the box rule on; any other value lets the set
                    ' pass.
                    If c.SurtidoConCajas = "SI" Then
                        p.IDCompania = co.IDCompania
                        p.IDProducto = co.IDProducto
                        p.SeleccionaProceso()
                        If Not p.Err Then
                            ' Only for types -1 and 1. The set's stored quantity plus or minus the
                            ' adjustment must be a whole number of boxes. With 12 units per box, a
                            ' set of 10 increased by 10 gives 20 Mod 12 = 8, which is rejected. A
                            ' set of 6 increased by 6 gives 12 Mod 12 = 0, which passes.
                            If (co.Cantidad + _TipoAjuste * _Cantidad) Mod co.UnidadXCaja > 0 Then
                                Dim _observacion As String = "La unidad de surtido del producto del pallet es " & p.IDUnidadMedidaSalida & " de "
                                _observacion = _observacion & co.UnidadXCaja.ToString & " unidades. "
                                _observacion = _observacion & "La cantidad resultante para el ajuste del conjunto debe ser multiplos de la unidad de medida"
                                lblErrorMsg.Text = _observacion
                            Else
                                _handle = True
                            End If
                        Else
                            lblErrorMsg.Text = p.ErrorStr
                        End If
                    Else
                        _handle = True
                    End If
                Else
                    lblErrorMsg.Text = c.ErrorStr
                End If
            Else
                lblErrorMsg.Text = co.ErrorStr
            End If
        Else
            _handle = True
        End If

        co = Nothing
        c = Nothing
        p = Nothing

        Return _handle
    End Function

    ''' <summary>
    ''' Looks up the user's warehouses and succeeds only when there is exactly one, storing it as
    ''' "IDBodega" for the later screens. It also keeps the role in step between the session and the
    ''' stored "IDRol": an empty session role is restored from the stored one, and a present one is
    ''' written back. lblErrorMsg is cleared first, so only this check's message remains.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim c As New UsuarioBodegaCompania_Class
        Dim d As DataSet
        Dim v As New VariablesRF_Class
        Dim u As String = Me.User.Identity.Name
        Dim _Enc As Long = 0
        Dim _handle As Boolean = True

        lblErrorMsg.Text = Nothing
        c.IDUsuario = u
        d = c.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not c.Err Then
            ' Any count other than one, zero included, falls to the multiple-warehouse message.
            If d.Tables(0).Rows.Count = 1 Then
                _Enc = d.Tables(0).Rows(0)("IDBodega")
                v.Escribe(Me.User.Identity.Name, "IDBodega", _Enc.ToString)
                If Session("Rol") = Nothing Then
                    v.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not v.Err Then
                        Session("Rol") = CLng(v.Valor)
                    Else
                        ' With no stored role to restore, the check fails with the session message
                        ' below.
                        _handle = False
                    End If
                Else
                    v.Escribe(Me.User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                If _handle = False Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If

            Else
                _handle = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _handle = False
            lblErrorMsg.Text = c.ErrorStr
        End If

        c = Nothing
        v = Nothing

        ' Disposed only if Selecciona returned a DataSet.
        If Not d Is Nothing Then
            d.Dispose()
            d = Nothing
        End If

        Return _handle
    End Function

    ''' <summary>
    ''' Ends the flow. The user's stored values are deleted by user, so the next visit finds no
    ''' stored screen and Page_Load starts again from the warehouse check. The user is then sent to
    ''' the internal-movement menu.
    ''' </summary>
    Private Sub _goBack()
        Dim v As New VariablesRF_Class
        v.IDUsuario = Me.User.Identity.Name
        v.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=MovInterno")
    End Sub

    '//Activa la pantalla indicada
    Private Sub _ActivaForma(ByVal NombreForma As String)
        ' A name that matches no case leaves ActiveForm as it was.
        Select Case NombreForma
            Case "frmSelUbicacion"
                ActiveForm = frmSelUbicacion
            Case "frmSelClaseMotivoAjuste"
                ActiveForm = frmSelClaseMotivoAjuste
            Case "frmSelMotivoAjuste"
                ActiveForm = frmSelMotivoAjuste
            Case "frmSelProducto"
                ActiveForm = frmSelProducto
            ' Reached when Page_Load stored "Menu" for a user without a single warehouse.
            Case "Menu"
                _goBack()
            Case "frmError"
                ActiveForm = frmError
        End Select
    End Sub

    '//Validar que el usuario tiene acceso al proceso
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        ' Checks the user and session role against the fixed arguments 1, 2, 11 and 5 of
        ' Seguridad_Class.Valida, and records the outcome as "PermisoModulo" SI or NO.
        Dim c As New Seguridad_Class
        Dim l As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim v As New VariablesRF_Class
        Dim _handle As Boolean = False

        If Not c.Valida(Me.User.Identity.Name, Me.Session("Rol"), 1, 2, 11, 5) Then
            l.Text = "No se tiene permiso para accesar a este modulo. "
            ' Page_Load passes True, so only the short message is shown from there; False adds the
            ' role and user to the text.
            If InicioProceso = False Then
                l.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                l.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                l.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            v.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            v.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            _handle = True
        End If

        v = Nothing

        Return _handle
    End Function

    '//Validar que el número de pantalla se encuentre en secuencia.
    'Varible de entrada con el nombre de la forma. Debe coincidir con el nombre de la forma.
    'True si es correcta la secuencia, false en caso contrario.
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        ' True only when the stored URL is this page and the stored "FormaActual" equals the
        ' screen whose button was pressed. For example, pressing accept on a cached location
        ' screen while "frmSelProducto" is stored fails, and the error accept then reopens the
        ' product screen.
        Dim v As New VariablesRF_Class
        Dim l As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _handle As Boolean

        If v.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/MovimientoInterno/ra_AjusteUbicacion.aspx" Then
            v.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If Not _pantalla = v.Valor Then
                l.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _handle = False
            Else
                _handle = True
            End If
        Else
            l.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _handle = False
        End If

        v = Nothing
        Return _handle
    End Function

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' Returns to the menu without deleting the stored values, unlike _goBack.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=MovInterno")
    End Sub

    ''' <summary>
    ''' Resumes after the error screen. When the stored URL is still this page, the stored screen is
    ''' reactivated, which makes "FormaActual" the single switch for where each error leads.
    ''' Otherwise the user is sent to the stored URL.
    ''' </summary>
    Private Sub _errorResume()
        Dim v As New VariablesRF_Class
        Dim i As String
        '//Obtiene la pantalla actual
        i = v.ObtieneValor(Me.User.Identity.Name, "URL")
        If i = "/LORSANIX/Radio/MovimientoInterno/ra_AjusteUbicacion.aspx" Then
            'Obtiene la pantalla a la que debe regresar.
            v.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(v.Valor)
        Else
            RedirectToMobilePage(i)
        End If
        v = Nothing
    End Sub

End Class
