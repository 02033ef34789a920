' Runs a handheld wizard that adjusts the quantity of one pallet. The pallet can be set to zero,
' raised by an amount, or lowered by an amount. The user's progress is kept in the per-user store
' of VariablesRF_Class rather than in the page. "FormaActual" names the panel to show, and keys
' such as "IDConjunto", "Cantidad", "IDTipoAjuste", "CantidadAjustar" and "Observacion" carry data
' between steps. The order of steps is pallet, type, quantity, reason, confirmation, then the
' adjustment itself. The chosen type and reason arrive as query-string values that Page_Load
' copies into the store. ActivaForma hides every panel and then shows the one named, and each
' button handler writes the next "FormaActual" before calling it.
Imports System.Web

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Color

Public Class ra_AjusteDePallet
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Compared with the "URL" value in the user's store, so that a user whose store points to
    ''' another page is redirected there instead of starting this wizard.
    ''' </summary>
    Public _URLActual As String = "/LORSANIX/Radio/MovimientoInterno/ra_AjusteDePallet.aspx"

    'Rutinas para validar la información 
    Private Function _validaPallet() As Boolean
        Dim CNEstadoPallet As Conjunto_Class = New Conjunto_Class
        Dim vrf As VariablesRF_Class = New VariablesRF_Class
        Dim Ds As DataSet

        CNEstadoPallet.IDCompania = CInt(vrf.ObtieneValor(User.Identity.Name, "IDCia"))
        CNEstadoPallet.IDBodega = CInt(vrf.ObtieneValor(User.Identity.Name, "IDBodega"))
        CNEstadoPallet.IDConjunto = txtPallet.Text

        CNEstadoPallet.CampoOrdena = "IDConjunto"
        CNEstadoPallet.TipoOrdena = "ASC"

        Ds = CNEstadoPallet.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaSinMovimientoPendiente)

        ' A query error is reported through ErrorStr and stops the check before Ds is read.
        If (CNEstadoPallet.Err) Then
            Me.LblMensaje.Text = CNEstadoPallet.ErrorStr
            Return (False)
        End If

        If (Ds.Tables(0).Rows.Count > 0) Then

            vrf.Escribe(User.Identity.Name, "IDConjunto", CStr((Ds.Tables(0).Rows(0).Item("IDConjunto"))))
            vrf.Escribe(User.Identity.Name, "Producto", CStr(Ds.Tables(0).Rows(0).Item("IDProducto") & " " & Ds.Tables(0).Rows(0).Item("NombreProducto")))
            vrf.Escribe(User.Identity.Name, "Cantidad", CStr(Ds.Tables(0).Rows(0).Item("Cantidad")))
            vrf.Escribe(User.Identity.Name, "EstadoCalidad", CStr(Ds.Tables(0).Rows(0).Item("IDEstadoCalidad") & " " & Ds.Tables(0).Rows(0).Item("NombreEstadoCalidad")))

            Return (True)
        Else

            Me.LblMensaje.Text = "Pallet no disponible"
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Checks the typed amount against the adjustment type in the query string, using the current
    ''' quantity held in LblCantidad. For raise and lower it also stores the confirmation text that
    ''' ActivaForma("frmConfirma") shows. A type outside 1 to 3 leaves valido at its default False.
    ''' </summary>
    Private Function _validaCantidad() As Boolean
        Dim valido As Boolean
        Dim _varFecha As VariablesRF_Class = New VariablesRF_Class
        Dim cantidadFinal As Double

        Dim mensajeConfirmacion As String

        Dim tipoAjuste As String = Request.QueryString("IDTipoAjuste")

        'validar por tipo de ajuste 
        If tipoAjuste = CStr(1) Then '1 = setear a cero
            'validar que la cantidad que ingrese = cero
            If CDbl(txtCantidad.Text) <> 0 Then 'falso
                valido = False
            Else
                valido = True
            End If


        ElseIf tipoAjuste = CStr(2) Then 'Ajuste a mas

            ' Example: current 40 and typed 10 give a result of 50. A raise has no upper limit
            ' here.
            cantidadFinal = CDbl(txtCantidad.Text) + CDbl(LblCantidad.Text)
            mensajeConfirmacion = "¿Desea ajustar el pallet " & _varFecha.ObtieneValor(User.Identity.Name, "IDConjunto") & _
            " a mas " & txtCantidad.Text & " dando como cantidad resultante " & cantidadFinal & " ?"


            valido = True

        ElseIf tipoAjuste = CStr(3) Then 'Ajuste a menos

            ' Example: current 40 and typed 10 give 30, which is accepted. Typing 40 gives 0 and
            ' typing 50 gives -10, and both are rejected by the check below because the result
            ' must stay above zero.
            cantidadFinal = (CDbl(LblCantidad.Text) - CDbl(txtCantidad.Text))

            If (cantidadFinal > 0) Then
                'establecer mensaje de confirmación 
                mensajeConfirmacion = "¿Desea ajustar el pallet " & _varFecha.ObtieneValor(User.Identity.Name, "IDConjunto") & _
                " a menos " & txtCantidad.Text & " dando como cantidad resultante " & cantidadFinal & " ?"
                valido = True
            Else
                Me.LblMensaje.Text = "La cantidad a ajustar no puede ser igual o mayor a la cantidad disponible"
                Return (False)
            End If

        End If

        ' With VB string comparison an empty string also equals Nothing, so the store is written
        ' only when one of the raise or lower branches built a message.
        If mensajeConfirmacion <> Nothing Then
            _varFecha.Escribe(User.Identity.Name, "MensajeConfirmacion", mensajeConfirmacion)
        End If

        Return (valido)

    End Function

    ''' <summary>
    ''' For raise and lower, reloads the pallet by key and checks its picking criteria. When the
    ''' product is picked in boxes ("SI"), the resulting quantity must be a whole number of
    ''' UnidadXCaja. _CantidadAjustar is signed, because the caller negates it for lowering.
    ''' Example: quantity 48 and 12 per box, so -6 gives 42 Mod 12 = 6, which is rejected, while -12
    ''' gives 36, which passes. Any lookup error puts its ErrorStr in LblMensaje and returns False.
    ''' </summary>
    Private Function ValidaUnidadProducto(ByRef _IDConjunto As String, ByRef _CantidadAjustar As Double) As Boolean
        Dim oCnConjunto As Conjunto_Class = New Conjunto_Class
        Dim oCnCriterioSurtido As CriterioSurtido_Class = New CriterioSurtido_Class
        Dim oCnProducto As Producto_Class = New Producto_Class
        Dim _Mensaje As String
        Dim _IDTipoAjuste As Integer = CInt(Request.QueryString("IDTipoAjuste"))
        ValidaUnidadProducto = False
        If _IDTipoAjuste <> 1 Then
            oCnConjunto.IDConjunto = _IDConjunto
            oCnConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If Not oCnConjunto.Err Then
                oCnCriterioSurtido.IDCompania = oCnConjunto.IDCompania
                oCnCriterioSurtido.IDProducto = oCnConjunto.IDProducto
                oCnCriterioSurtido.SeleccionaProceso()
                If Not oCnCriterioSurtido.Err Then
                    If oCnCriterioSurtido.SurtidoConCajas = "SI" Then
                        oCnProducto.IDCompania = oCnConjunto.IDCompania
                        oCnProducto.IDProducto = oCnConjunto.IDProducto
                        ' The product is loaded only to name its output unit of measure in the
                        ' rejection message.
                        oCnProducto.SeleccionaProceso()
                        If Not oCnProducto.Err Then
                            If (oCnConjunto.Cantidad + _CantidadAjustar) Mod oCnConjunto.UnidadXCaja > 0 Then
                                _Mensaje = "La unidad de surtido del producto del pallet es " & oCnProducto.IDUnidadMedidaSalida & " de "
                                _Mensaje = _Mensaje & oCnConjunto.UnidadXCaja.ToString & " unidades. "
                                _Mensaje = _Mensaje & "La cantidad resultante para el ajuste del conjunto debe ser multiplos de la unidad de medida"
                                Me.LblMensaje.Text = _Mensaje
                            Else
                                ValidaUnidadProducto = True
                            End If
                        Else
                            Me.LblMensaje.Text = oCnProducto.ErrorStr
                        End If
                    Else
                        ValidaUnidadProducto = True
                    End If
                Else
                    Me.LblMensaje.Text = oCnCriterioSurtido.ErrorStr
                End If
            Else
                Me.LblMensaje.Text = oCnConjunto.ErrorStr
            End If
        Else
            ValidaUnidadProducto = True
        End If
        oCnConjunto = Nothing
        oCnCriterioSurtido = Nothing
        oCnProducto = Nothing
    End Function

    ''' <summary>
    ''' Deletes every stored value for the user before redirecting, so the next visit to this page
    ''' starts again at the pallet step.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim x As New VariablesRF_Class
        x.IDUsuario = User.Identity.Name
        x.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/Lorsanix/Radio/ra_Index.aspx")
    End Sub

    ''' <summary>
    ''' Sends the adjustment document through the internal-movement export. Only errors whose text
    ''' says the system is busy, deadlocked or timed out are retried. Each retry waits 2 seconds,
    ''' and there are at most 5 retries after the first call. Any other error ends the loop at once.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim cs As Interfaz_Class = New Interfaz_Class

        Dim intentos As Integer = 0

        ' The adjustment is already recorded when this runs. A failure that remains after the
        ' retries is added to the message shown to the operator.
        cs.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _
        _IDDocumentoMovimientoInterno, Nothing)
        If cs.Err Then

            'Repetimos la llamada a la interfaz hasta por 5 veces
            Do While intentos < 5
                If InStr(cs.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 _
                Or InStr(cs.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 _
                Or InStr(cs.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then

                    Threading.Thread.Sleep(2000)

                    cs.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _
                    _IDDocumentoMovimientoInterno, Nothing)

                    If Not (cs.Err) Then
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
                intentos = intentos + 1
            Loop
        End If
        If cs.Err Then
            ' Appended rather than assigned, so the success text set by Ajustar stays in front of
            ' the export error.
            Me.LblMensaje.Text &= ". Error en la exportacion del documento: " & cs.ErrorStr
        End If
        cs = Nothing
    End Sub 'Interfaz
    ''' <summary>
    ''' Records the adjustment with Ajuste_Class. The page's type code is translated into the
    ''' TipoDeAjuste value, while the original code is also passed unchanged.
    ''' </summary>
    Private Sub Ajustar(ByRef _IDConjunto As String, ByRef _CantidadAjustar As Double, ByRef _Observacion As String)
        Dim vrf As VariablesRF_Class = New VariablesRF_Class
        Dim cn As Ajuste_Class = New Ajuste_Class
        Dim _IDUsuario As String = User.Identity.Name 'Si sacamos el usuario
        'de Identity, no vale la pena leerlo de sesion
        Dim _IDMotivoAjuste As Integer = CInt(vrf.ObtieneValor(User.Identity.Name, "IDMotivoAjuste"))
        Dim _FolioEntrada As String = Nothing
        Dim _DetalleLote1 As String = Nothing
        Dim _IDTipoAjuste As Integer = CInt(vrf.ObtieneValor(User.Identity.Name, "IDTipoAjuste"))
        Dim _IDRol As Integer = CInt(vrf.ObtieneValor(User.Identity.Name, "IDRol"))

        ' Mapping used here: 2 (raise) becomes 1, 3 (lower) becomes -1, and 1 (zero) becomes 0.
        ' The raw value read again in the call below keeps the original 1 to 3 code.
        Select Case _IDTipoAjuste
            Case 2
                _IDTipoAjuste = 1
            Case 3
                _IDTipoAjuste = -1
            Case 1
                _IDTipoAjuste = 0
        End Select


        cn.AjustaConjunto(_IDConjunto, _
        _IDUsuario, _
        _IDMotivoAjuste, _
        CInt(vrf.ObtieneValor(User.Identity.Name, "IDTipoAjuste")), _
        CType(_IDTipoAjuste, Ajuste_Class.TipoDeAjuste), _
        _CantidadAjustar, _
        _IDRol, _
        _Observacion, _
        _FolioEntrada, _
        _DetalleLote1)
        If Not (cn.Err) Then

            ' On success the wizard is rewound to the pallet step. Clearing "IDConjunto" also
            ' stops Page_Load from reapplying the type and reason still present in the query
            ' string.
            vrf.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaPallet")
            vrf.Escribe(User.Identity.Name, "IDConjunto", vbNullString)
            txtPallet.Text = Nothing
            txtObservacion.Text = Nothing
            Me.LblMensaje.Text = "Ajuste completado con exito con el documento interno: " & cn.IDDocumentoMovimientoInterno

            ' Export runs only after the adjustment succeeds, and its failure does not undo the
            ' adjustment.
            Me.Interfaz(cn.IDDocumentoMovimientoInterno)
            ActivaForma("frmMensaje")
        Else
            ' On failure "FormaActual" stays at the confirmation step, so accepting the message
            ' returns the user there.
            Me.LblMensaje.Text = cn.ErrorStr
            ActivaForma("frmMensaje")
        End If

        cn = Nothing
        vrf = Nothing

    End Sub

    ''' <summary>
    ''' Does the same as _MenuPrincipal: it clears the user's stored values and returns to the index
    ''' page. cmdAceptarMensaje calls it when the stored form is "Menu".
    ''' </summary>
    Private Sub _goBack()
        Dim vrf As VariablesRF_Class = New VariablesRF_Class
        vrf.IDUsuario = User.Identity.Name
        vrf.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        Response.Redirect("/LORSANIX/Radio/ra_Index.aspx")
    End Sub

    ''' <summary>
    ''' Fills the reason list from MotivoAjuste_Class, sorted by name, and shows its panel. The
    ''' reason chosen there comes back as the IDMotivoAjuste query value.
    ''' </summary>
    Private Sub _MuestraMotivosDeAjuste()
        Dim cn As MotivoAjuste_Class = New MotivoAjuste_Class
        Dim ds As DataSet

        cn.CampoOrdena = "MA.Nombre"
        cn.TipoOrdena = "ASC"

        ds = cn.Selecciona(False)

        dlMotivoAjuste.DataSource = ds
        dlMotivoAjuste.DataBind()

        frmMotivoAjuste.Visible = True

        ds = Nothing
        cn = Nothing

    End Sub

    ''' <summary>
    ''' Builds the three adjustment types as a constant SQL union, so no table is read. The IDs 1, 2
    ''' and 3 must match the codes tested in _validaCantidad, _SolicitaCantidad, Ajustar and
    ''' cmdAceptarConfirma.
    ''' </summary>
    Private Sub _MuestraTiposDeAjuste()
        Dim cnDBNew = New DBNew_Class
        Dim ds As DataSet
        Dim sel As String

        sel = "select 1 as 'ID', 'Ajuste a Cero' " & _
        " as 'Tipo'"

        sel = sel & " union select 2, 'Ajuste a Mas'"
        sel = sel & "  union select 3,  'Ajuste a Menos'"

        ds = cnDBNew.ObtienConsulta(sel)

        dlTipoAjuste.DataSource = ds
        dlTipoAjuste.DataBind()

    End Sub

    Private Sub _SolicitaTipoAjuste()

        _MuestraTiposDeAjuste()

        frmSolicitaTipoAjuste.Visible = True
    End Sub

    ''' <summary>
    ''' Shows the quantity panel. The type labels come from the query string, and the pallet details
    ''' come from the values stored by _validaPallet. LblCantidad is filled here and read back by
    ''' _validaCantidad on the next postback.
    ''' </summary>
    Private Sub _SolicitaCantidad()
        Dim vrf As VariablesRF_Class = New VariablesRF_Class
        Dim _tipoAjuste As String = Request.QueryString("IDTipoAjuste")

        Select Case _tipoAjuste
            Case CStr(1)
                LblTipoAjuste.Text = "Ajuste a cero"
                LblTipoAjuste2.Text = "Ajuste a cero"
                LblTipoAjuste3.Text = "Ajuste a cero"
            Case CStr(2)
                LblTipoAjuste.Text = "Ajuste a mas"
                LblTipoAjuste2.Text = "Ajuste a mas"
                LblTipoAjuste3.Text = "Ajuste a mas"
            Case CStr(3)
                LblTipoAjuste.Text = "Ajuste a menos"
                LblTipoAjuste2.Text = "Ajuste a menos"
                LblTipoAjuste3.Text = "Ajuste a menos"
        End Select

        LblPallet.Text = vrf.ObtieneValor(User.Identity.Name, "IDConjunto")
        LblCantidad.Text = vrf.ObtieneValor(User.Identity.Name, "Cantidad")
        LblEstadoCalidad.Text = vrf.ObtieneValor(User.Identity.Name, "EstadoCalidad")
        lblProducto.Text = vrf.ObtieneValor(User.Identity.Name, "Producto")

        vrf.Escribe(User.Identity.Name, "FormaActual", "frmCantidad")

        SetFocus(txtCantidad)
        vrf = Nothing

        frmCantidad.Visible = True

    End Sub

    Private Sub _Oculta()
        frmMotivoAjuste.Visible = False
        frmSolicitaPallet.Visible = False
        frmSolicitaTipoAjuste.Visible = False
        frmMensaje.Visible = False
        frmCantidad.Visible = False
        frmConfirma.Visible = False
    End Sub

    ''' <summary>
    ''' Every panel is hidden first, so at most one is visible afterwards. A name not listed below
    ''' leaves the page with no panel shown.
    ''' </summary>
    Private Sub ActivaForma(ByVal _forma As String)

        Dim vrf As VariablesRF_Class = New VariablesRF_Class

        _Oculta()
        Select Case _forma
            Case "frmSolicitaPallet"
                Me.SetFocus(txtPallet)
                frmSolicitaPallet.Visible = True
            Case "frmSolicitaTipoAjuste"
                _SolicitaTipoAjuste()
            Case "frmMensaje"
                frmMensaje.Visible = True
            Case "frmCantidad"
                _SolicitaCantidad()
            Case "frmMotivoAjuste"
                _MuestraMotivosDeAjuste()
            Case "frmConfirma"
                ' Zero adjustments never pass through the quantity panel, where the observation is
                ' normally typed, so the confirmation panel offers its own observation box.
                If vrf.ObtieneValor(User.Identity.Name, "IDTipoAjuste") = "1" Then
                    txtObservacionAjusteACero.Visible = True
                    lblObservacionAjusteACero.Visible = True
                End If
                lblConfirmacion.Text = vrf.ObtieneValor(User.Identity.Name, "MensajeConfirmacion")
                frmConfirma.Visible = True
            Case "frmMenu"
                Me._MenuPrincipal()
        End Select
        vrf = Nothing
    End Sub

    ''' <summary>
    ''' Runs before any button handler. When a pallet is already stored and the query string carries
    ''' a non-zero type, it records the type and moves "FormaActual" forward. A reason in the query
    ''' string leads to confirmation. Without a reason, zero adjustments go to the reason list and
    ''' the other types go to the quantity panel.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim vrf As VariablesRF_Class = New VariablesRF_Class
        Dim _IDTipoAjuste As Integer = CInt(Request.QueryString("IDTipoAjuste"))

        If vrf.ObtieneValor(User.Identity.Name, "IDConjunto") <> Nothing Then
            ' _IDTipoAjuste is an Integer, so this compares against 0, and an absent type is
            ' converted to 0 by CInt.
            If _IDTipoAjuste <> Nothing Then
                vrf.Escribe(User.Identity.Name, "IDTipoAjuste", CStr(_IDTipoAjuste))
                If Request.QueryString("IDMotivoAjuste") <> Nothing Then

                    'se hace asi debido a que en caso de venir vacia se va ajustar a
                    'cero el pallet desde el IDConjunto se consulta al especialista
                    If _IDTipoAjuste = 1 Then
                        Dim mensajeConfirmacion As String
                        mensajeConfirmacion = "¿Desea ajustar el pallet " & vrf.ObtieneValor(User.Identity.Name, "IDConjunto") & " a cero?"
                        vrf.Escribe(User.Identity.Name, "MensajeConfirmacion", mensajeConfirmacion)
                    End If

                    vrf.Escribe(User.Identity.Name, "FormaActual", "frmConfirma")
                    vrf.Escribe(User.Identity.Name, "IDMotivoAjuste", Request.QueryString("IDMotivoAjuste"))

                ElseIf _IDTipoAjuste = 1 Then

                    ' Zero adjustments store 0 as the amount because they skip the quantity step.
                    ' cmdAceptarConfirma replaces it with the pallet's full quantity.
                    vrf.Escribe(User.Identity.Name, "CantidadAjustar", CStr(0))
                    vrf.Escribe(User.Identity.Name, "FormaActual", "frmMotivoAjuste")

                Else
                    vrf.Escribe(User.Identity.Name, "FormaActual", "frmCantidad")
                End If
            End If
        End If

        ' The redirect check and the restoring of the stored panel run only on the first request.
        ' On postbacks the button handlers choose the panel.
        If Not Page.IsPostBack Then

            Dim URLActual As String

            'Obtención de la forma de la cual se está solicitando la información

            URLActual = vrf.ObtieneValor(User.Identity.Name, "URL")
            If Not (URLActual = Nothing) Then
                If URLActual <> _URLActual Then
                    Response.Redirect(vrf.Valor)
                End If
            End If

            vrf.Escribe(User.Identity.Name, "URL", _URLActual)

            'Establecimiento de la forma actual
            vrf.SeleccionaProceso(User.Identity.Name, "FormaActual")

            ' No stored form means a fresh start, which is allowed only when usuarioBodegaRF
            ' accepts the user. It may also write into LblMensaje.
            If vrf.Err Then
                If usuarioBodegaRF(User.Identity.Name, Session("Rol"), LblMensaje.Text) Then
                    vrf.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaPallet")
                    ActivaForma("frmSolicitaPallet")
                End If
            Else
                ActivaForma(vrf.Valor)
            End If
        End If
        vrf = Nothing
    End Sub


    Protected Sub cmdAceptarPallet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarPallet.Click
        Dim vrf As VariablesRF_Class = New VariablesRF_Class

        ' An empty pallet box and a failed validation both end on the message panel with the
        ' reason in LblMensaje, and "FormaActual" stays at the pallet step.
        If txtPallet.Text <> Nothing Then
            If (_validaPallet()) = True Then
                vrf.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaTipoAjuste")

                _MuestraTiposDeAjuste()
                ActivaForma("frmSolicitaTipoAjuste")

            Else    'Error en la validación
                ActivaForma("frmMensaje")
            End If
        Else
            Me.LblMensaje.Text = "Debe Ingresar un numero de pallet"
            ActivaForma("frmMensaje")
        End If
        vrf = Nothing
    End Sub

    ''' <summary>
    ''' Returns from the message panel to whatever "FormaActual" holds. If the stored URL belongs to
    ''' another page, it redirects there instead.
    ''' </summary>
    Private Sub cmdAceptarMensaje_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarMensaje.Click
        Dim vrf As VariablesRF_Class = New VariablesRF_Class
        Dim URLActual As String

        URLActual = vrf.ObtieneValor(User.Identity.Name, "URL")

        If URLActual = _URLActual Then
            vrf.SeleccionaProceso(User.Identity.Name, "FormaActual")

            If vrf.Valor = "Menu" Then
                _goBack()
            Else
                ActivaForma(vrf.Valor)
            End If
        Else
            Response.Redirect(URLActual)
        End If
        vrf = Nothing
    End Sub

    ''' <summary>
    ''' Each cancel button below writes the previous step into the store and then reopens it from
    ''' there, so the stored step and the shown panel stay in agreement.
    ''' </summary>
    Private Sub cmdCancelarTipoAjuste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarTipoAjuste.Click
        Dim vrf As VariablesRF_Class = New VariablesRF_Class


        vrf.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaPallet")
        ActivaForma(vrf.ObtieneValor(User.Identity.Name, "FormaActual"))
        vrf = Nothing


    End Sub

    Protected Sub cmdCancelarMotivoAjuste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarMotivoAjuste.Click
        Dim vrf As VariablesRF_Class = New VariablesRF_Class

        vrf.Escribe(User.Identity.Name, "FormaActual", "frmCantidad")
        ActivaForma(vrf.ObtieneValor(User.Identity.Name, "FormaActual"))
        vrf = Nothing
    End Sub

    ''' <summary>
    ''' When the company setting EdicionTraspaso is "OB", an observation is required. LblMensaje
    ''' also serves as the error flag: it is cleared only when the check passes, and the quantity is
    ''' processed only while it is empty.
    ''' </summary>
    Protected Sub cmdAceptarCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarCantidad.Click
        Dim vrf As VariablesRF_Class = New VariablesRF_Class
        'Obtenemos si la observación es obligatoria o no


        Dim _ConfiguracionCompania As New ConfiguracionCompania_Class
        _ConfiguracionCompania.IDCompania = Session("Cia")
        _ConfiguracionCompania.SeleccionaProceso()
        If Not _ConfiguracionCompania.Err Then
            If _ConfiguracionCompania.EdicionTraspaso = "OB" And txtObservacion.Text = Nothing Then
                LblMensaje.Text = "La observación no puede quedar vacía"
                ActivaForma("frmMensaje")
            Else
                LblMensaje.Text = ""
            End If

        Else
            LblMensaje.Text = _ConfiguracionCompania.ErrorStr
            ActivaForma("frmMensaje")
        End If


        ' An empty quantity box makes no change and shows no message.
        If (txtCantidad.Text <> Nothing) And (LblMensaje.Text = Nothing) Then
            If IsNumeric(txtCantidad.Text) Then
                If (_validaCantidad()) = True Then


                    vrf.Escribe(User.Identity.Name, "FormaActual", "frmMotivoAjuste")

                    ' Apostrophes are removed from the values before they are written to the
                    ' store.
                    vrf.Escribe(User.Identity.Name, "CantidadAjustar", txtCantidad.Text.Replace("'", ""))

                    vrf.Escribe(User.Identity.Name, "Observacion", txtObservacion.Text.Replace("'", ""))

                    ActivaForma("frmMotivoAjuste")
                Else
                    ActivaForma("frmMensaje")
                End If

            Else
                Me.LblMensaje.Text = "Cantidad no valida"
                ActivaForma("frmMensaje")
            End If
        End If

        _ConfiguracionCompania = Nothing

        vrf = Nothing

    End Sub

    Protected Sub cmdCancelarCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarCantidad.Click
        Dim vrf As VariablesRF_Class = New VariablesRF_Class

        vrf.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaTipoAjuste")
        ActivaForma(vrf.ObtieneValor(User.Identity.Name, "FormaActual"))
        vrf = Nothing
    End Sub

    Protected Sub cmdCancelarConfirma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarConfirma.Click
        Dim vrf As VariablesRF_Class = New VariablesRF_Class

        vrf.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaTipoAjuste")
        ActivaForma(vrf.ObtieneValor(User.Identity.Name, "FormaActual"))
        vrf = Nothing
    End Sub

    ''' <summary>
    ''' Rechecks the required observation, then builds the signed amount from the stored type. Raise
    ''' keeps the typed amount, lower negates it, and zero uses the pallet's whole stored quantity.
    ''' Raise and lower must also pass ValidaUnidadProducto before Ajustar runs. A type outside 1 to
    ''' 3 leaves _Valido False and shows the message panel.
    ''' </summary>
    Private Sub cmdAceptarConfirma_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarConfirma.Click

        Dim _Valido As Boolean = False
        Dim _IDTipoAjuste As Integer
        Dim _IDConjunto As String
        Dim _cant As Double
        Dim _vrf As New VariablesRF_Class
        Dim _Observacion As String
        Dim _Configuracion As New ConfiguracionCompania_Class

        ' The zero-adjustment box is made visible only by ActivaForma for type 1, so its
        ' visibility decides where the observation comes from.
        If txtObservacionAjusteACero.Visible = True Then
            _Observacion = txtObservacionAjusteACero.Text.Replace("'", "")
        Else
            _Observacion = _vrf.ObtieneValor(User.Identity.Name, "Observacion")
        End If


        _Configuracion.IDCompania = Session("Cia")
        _Configuracion.SeleccionaProceso()
        If Not _Configuracion.Err Then
            If _Configuracion.EdicionTraspaso = "OB" And _Observacion = Nothing Then
                LblMensaje.Text = "La observación no puede quedar vacía"
                ActivaForma("frmMensaje")
            Else
                LblMensaje.Text = ""
            End If

        Else
            LblMensaje.Text = _Configuracion.ErrorStr
            ActivaForma("frmMensaje")
        End If

        If LblMensaje.Text = Nothing Then
            _IDConjunto = _vrf.ObtieneValor(User.Identity.Name, "IDConjunto")
            _cant = CDbl(_vrf.ObtieneValor(User.Identity.Name, "CantidadAjustar"))
            _IDTipoAjuste = CInt(_vrf.ObtieneValor(User.Identity.Name, "IDTipoAjuste"))

            If txtObservacionAjusteACero.Visible = True Then
                _Observacion = txtObservacionAjusteACero.Text.Replace("'", "")
            Else
                _Observacion = _vrf.ObtieneValor(User.Identity.Name, "Observacion")
            End If

            Select Case _IDTipoAjuste
                Case 2
                    _Valido = Me.ValidaUnidadProducto(_IDConjunto, _cant)
                Case 3
                    _cant = _cant * -1
                    _Valido = Me.ValidaUnidadProducto(_IDConjunto, _cant)
                Case 1
                    ' The whole current quantity is passed as the amount for a zero adjustment,
                    ' with no box-multiple check.
                    _cant = CDbl(_vrf.ObtieneValor(User.Identity.Name, "Cantidad"))
                    _Valido = True
            End Select

            If _Valido Then
                Me.Ajustar(_IDConjunto, _cant, _Observacion)
            Else
                ActivaForma("frmMensaje")
            End If
        End If
        _vrf = Nothing
        _Configuracion = Nothing
    End Sub

    ''' <summary>
    ''' Leaving from the pallet step goes through _MenuPrincipal, which clears the user's stored
    ''' values and redirects to the index page.
    ''' </summary>
    Private Sub cmdCancelarPallet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarPallet.Click
        ActivaForma("frmMenu")

    End Sub

End Class
