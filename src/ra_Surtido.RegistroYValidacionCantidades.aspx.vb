' Validates and records how much product an operator takes for a warehouse task, and chooses which
' form to show next. The validation and registration methods share the `_DatosSurtir` field.
' Per-user values (task, equipment, role, movement type, lot flags) are read and written through
' `VariablesRF_Class`, keyed by the signed-in user name. `_ValidaDatosSurtido` fills `IDConjunto`,
' `CantidadATomar` and `CantidadTomada` from the form, so it must run before `_ValidaCantidades`
' or `_ValidaCantidadesConPeso` and before either registration method. Every check that fails
' writes its message to `lblErrorMsg` in `PanelError` and returns False.
Imports System.Web.UI.MobileControls

Partial Public Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Web Form Designer Generated Code "

    'Variables de control

#End Region

#Region " Metodos para Surtir "

    ''' <summary>
    ''' Reads equipment, role and movement type from the user variables, works out the master label,
    ''' and calls `ColaTarea_Class.RegistraSurtido`. On success it saves the current location,
    ''' product and company as the "Anterior" values for the next cycle, sets `YaSurtio`, and
    ''' removes `IDConjuntoSel` and `SeparaLoteSurtido`.
    ''' </summary>
    Private Function _RegistraSurtido() As Boolean

        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim ctVariable As New VariablesRF_Class
        Dim lResult As Boolean = False

        ' A new instance replaces the shared field, so `Err` and `ErrorStr` below reflect only
        ' this registration. Other methods, such as `_VerificaEstadoTarea`, later read this same
        ' field.
        _ctColaTarea = New ColaTarea_Class

        _DatosSurtir.IDEquipo = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "IDEquipo"), Integer)

        ' The task id is loaded only while unset (`Nothing` compares equal to the type's default).
        ' A task id already placed on `_DatosSurtir`, for example by `_ValidaDatosSurtido`, is
        ' kept.
        If _DatosSurtir.IDTarea = Nothing Then _DatosSurtir.IDTarea = ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTarea")

        _DatosSurtir.IDRol = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "IDRol"), Integer)

        _DatosSurtir.IDTipoMovimiento = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTipoMovimiento"), Integer)

        ' For movement type 1 the entered pallet becomes the master label and is stored for later
        ' requests. Any other type reuses the master label already stored for the user.
        If _DatosSurtir.IDTipoMovimiento = 1 Then

            _DatosSurtir.EtiquetaMaestra = _DatosSurtir.IDConjunto
            ctVariable.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", _DatosSurtir.IDConjunto)

        Else

            _DatosSurtir.EtiquetaMaestra = ctVariable.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")

        End If

        'Si se solicita lote de surtido, limpia campo de IDTipoLote del detalle de la tarea

        _ctColaTarea.RegistraSurtido(Me.User.Identity.Name, _
                                    _DatosSurtir.IDTarea, _
                                    _DatosSurtir.IDEquipo, _
                                    _DatosSurtir.IDConjunto, _
                                    _DatosSurtir.CantidadTomada, _
                                    _DatosSurtir.EtiquetaMaestra, _
                                    _DatosSurtir.IDRol, _
                                    _DatosSurtir.IDTipoLote, _
                                    _DatosSurtir.Lote)

        ' Any value other than exactly "NO" clears the lot from the task detail. This runs before
        ' `Err` is checked, so it happens even when the registration failed.
        If ctVariable.ObtieneValor(Me.User.Identity.Name, "SeparaLoteSurtido") <> "NO" Then

            _LiberaTipoLoteDeTarea()

        End If

        ' The "Anterior" values are copied from the current variables before `SeparaLoteSurtido`
        ' is removed, so the next cycle can compare against this pick.
        If Not _ctColaTarea.Err Then

            lResult = True

            ctVariable.Escribe(Me.User.Identity.Name, "IDTareaAnterior", _DatosSurtir.IDTarea)
            ctVariable.Escribe(Me.User.Identity.Name, "IDUbicacionAnterior", ctVariable.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
            ctVariable.Escribe(Me.User.Identity.Name, "IDProductoAnterior", ctVariable.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
            ctVariable.Escribe(Me.User.Identity.Name, "IDCompaniaAnterior", ctVariable.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
            ctVariable.Escribe(Me.User.Identity.Name, "YaSurtio", "SI")
            ctVariable.Elimina(Me.User.Identity.Name, "IDConjuntoSel")
            ctVariable.Elimina(Me.User.Identity.Name, "SeparaLoteSurtido")

            _DatosSurtir.IDTareaAnterior = _DatosSurtir.IDTarea

        Else

            ' On failure the user variables are left untouched, so a retry starts from the same
            ' state.
            lblErrorMsg.Text = _ctColaTarea.ErrorStr

        End If

        ctVariable = Nothing
        Return lResult

    End Function

    ''' <summary>
    ''' Puts the task's outstanding quantity into the ByRef parameter. For example, 10 required and
    ''' 4 already picked gives 6. On a lookup error the parameter is left unchanged, the error text
    ''' is shown and the method returns False.
    ''' </summary>
    Private Function _ObtieneCantidadTarea(ByRef _CantidadRequerida As Double) As Boolean

        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ctVariable As New VariablesRF_Class
        Dim ctDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim lResult As Boolean = False

        ' The task id is loaded from the user variables only when `_DatosSurtir` does not already
        ' carry one.
        If _DatosSurtir.IDTarea = Nothing Then _DatosSurtir.IDTarea = ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        ctDetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea

        ctDetalleTareaSurtido.SeleccionaProceso()

        If Not ctDetalleTareaSurtido.Err Then

            _CantidadRequerida = ctDetalleTareaSurtido.CantidadRequerida - ctDetalleTareaSurtido.CantidadSurtida

            lResult = True

        Else

            lblErrorMsg.Text = ctDetalleTareaSurtido.ErrorStr

        End If

        ctDetalleTareaSurtido = Nothing
        ctVariable = Nothing

        Return lResult

    End Function

    ''' <summary>
    ''' Builds a `Conjunto_Class` search from the task detail (warehouse, company, product, quality
    ''' state, lot, container type, units per box, origin location, boxes per set) and asks
    ''' `DisponibleLocalidad` how much is available there. The amount is returned through the ByRef
    ''' parameter.
    ''' </summary>
    Private Function _ObtieneCantidadUbicacion(ByRef _CantidadUbicacion As Double) As Boolean

        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ctVariable As New VariablesRF_Class
        Dim ctDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim ctCriterio As New CriterioSurtido_Class
        Dim ctConjunto As New Conjunto_Class
        Dim lResult As Boolean = False

        If _DatosSurtir.IDTarea = Nothing Then _DatosSurtir.IDTarea = ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        ctDetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea

        ctDetalleTareaSurtido.SeleccionaProceso()

        If Not ctDetalleTareaSurtido.Err Then

            ctConjunto.IDBodega = ctDetalleTareaSurtido.IDBodega
            ctConjunto.IDCompania = ctDetalleTareaSurtido.IDCompania
            ctConjunto.IDProducto = ctDetalleTareaSurtido.IDProducto
            ctConjunto.IDEstadoCalidad = ctDetalleTareaSurtido.IDEstadoCalidad
            ctConjunto.CondicionesBusqueda.Lote = ctDetalleTareaSurtido.Lote
            ctConjunto.CondicionesBusqueda.IDTipoLote = ctDetalleTareaSurtido.IDTipoLote
            ctConjunto.IDTipoContenedor = ctDetalleTareaSurtido.IDTipoContenedor
            ctConjunto.UnidadXCaja = ctDetalleTareaSurtido.UnidadXCaja
            ctConjunto.IDUbicacion = ctDetalleTareaSurtido.IDUbicacionOrigen
            ctConjunto.CajaXConjunto = ctDetalleTareaSurtido.CajaXConjunto

            ctCriterio.IDCompania = ctDetalleTareaSurtido.IDCompania
            ctCriterio.IDProducto = ctDetalleTareaSurtido.IDProducto
            ctCriterio.SeleccionaProceso()

            ' If the criterion lookup fails, the search still runs, just without expiry
            ' conditions.
            If Not ctCriterio.Err Then

                ctConjunto.CondicionesBusqueda.IndicaCaducidad = ctCriterio.AplicaCaducidad
                ctConjunto.CondicionesBusqueda.DiasCaducidad = ctCriterio.DiasCaducidad
                ' The expiry cutoff is now plus `DiasCaducidad` whole days. For example, 30 days
                ' sets the cutoff to this moment 30 days ahead.
                Dim ts As New TimeSpan(ctCriterio.DiasCaducidad, 0, 0, 0)
                ctConjunto.CondicionesBusqueda.FechaCaducidad = Now.Add(ts)

            End If

            _CantidadUbicacion = ctConjunto.DisponibleLocalidad()

            ' Only exactly zero counts as "no product left". Any non-zero amount, including a
            ' negative one, returns True.
            If _CantidadUbicacion <> 0 Then

                lResult = True

            Else

                lblErrorMsg.Text = "Ya no hay producto en la ubicación"

            End If

        Else

            lblErrorMsg.Text = ctDetalleTareaSurtido.ErrorStr

        End If

        ctVariable = Nothing
        ctDetalleTareaSurtido = Nothing
        ctCriterio = Nothing
        ctConjunto = Nothing

        Return lResult

    End Function

    'Validaciones de cantidades hechas por separado
    Private Function _ValidaSurtidoAdicional() As Boolean

        ' Asks the task queue to approve the quantity only when more is taken than was asked for.
        ' Taking the requested amount or less passes at once. A local queue instance is used, so
        ' the shared `_ctColaTarea` is not replaced.
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lResult As Boolean = False
        Dim ctColaTarea As New ColaTarea_Class

        If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar Then

            ctColaTarea.ValidaSurtidoAdicional(_DatosSurtir.IDTarea, _DatosSurtir.CantidadTomada)

            If Not ctColaTarea.Err Then

                lResult = True

            Else

                lblErrorMsg.Text = ctColaTarea.ErrorStr

            End If

        Else

            lResult = True

        End If

        Return lResult

    End Function

    ''' <summary>
    ''' Same checks as `_ValidaCantidades`, except that the task's outstanding quantity is never
    ''' checked. The lot shown on the form is copied into `_DatosSurtir` unless `SeparaLoteSurtido`
    ''' is "NO". Movement type 1 skips every check.
    ''' </summary>
    Private Function _ValidaCantidadesConPeso() As Boolean

        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ctVariable As New VariablesRF_Class
        Dim lCantidadConjunto As Double
        Dim lCantidadUbicacion As Double
        Dim lResult As Boolean

        Dim lblLote As Label = CType(Me.PanelSeleccionProducto.Content.FindControl("lblLote"), Label)
        Dim lblLoteDesc As Label = CType(Me.PanelSeleccionProducto.Content.FindControl("lblLoteDesc"), Label)

        If ctVariable.ObtieneValor(Me.User.Identity.Name, "SeparaLoteSurtido") <> "NO" Then

            _DatosSurtir.IDTipoLote = lblLote.Text
            _DatosSurtir.Lote = lblLoteDesc.Text

        End If

        lResult = False

        _DatosSurtir.IDTipoMovimiento = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTipoMovimiento"), Integer)
        _DatosSurtir.ConPeso = ctVariable.ObtieneValor(Me.User.Identity.Name, "ConPeso")

        If _DatosSurtir.IDTipoMovimiento <> 1 Then

            'Valida que la cantidad tomada no sea mayor a lo existente en el conjunto (pallet), siempre y cuando se ingrese un pallet a surtir
            If _DatosSurtir.IDConjunto <> Nothing Then

                ' `ObtieneCantidadConjuntoRF` writes its own error text into the label. If it
                ' fails, the result stays False and that message is what the user sees.
                If ObtieneCantidadConjuntoRF(_DatosSurtir.IDConjunto, lCantidadConjunto, lblErrorMsg.Text) Then

                    'Si la cantidad tomada es menor a la requerida y No es mayor a lo existente en el conjunto
                    If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= lCantidadConjunto Then

                        lResult = True

                        'Si la cantidad tomada es Mayor a la requerida y No es mayor a lo existente en el conjunto
                    ElseIf _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= lCantidadConjunto Then

                        lResult = True

                    Else

                        lblErrorMsg.Text = "Se intenta surtir mas producto del que tiene el conjunto indicado"

                    End If

                End If

            Else

                ' With no pallet, taking up to the requested amount passes without any lookup.
                ' Taking more is checked against what the location holds. For example, with 5 to
                ' take and 6 available, 6 passes and 7 fails.
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar Then

                    lResult = True

                ElseIf _ObtieneCantidadUbicacion(lCantidadUbicacion) Then

                    If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= lCantidadUbicacion Then

                        lResult = True

                    End If

                End If

                ' This message overwrites any text `_ObtieneCantidadUbicacion` left, such as the
                ' empty-location notice.
                If Not lResult Then

                    lblErrorMsg.Text = "Se intenta surtir mas producto del que existe actualmente en la ubicación"

                End If

            End If

        Else

            lResult = True

        End If

        Return lResult

    End Function

    ''' <summary>
    ''' Like `_ValidaCantidadesConPeso`, but taking more than requested must also stay within the
    ''' task's outstanding quantity. For example, with 5 to take, a pallet of 10 and 6 outstanding,
    ''' taking 8 is rejected and taking 6 passes.
    ''' </summary>
    Private Function _ValidaCantidades() As Boolean

        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ctVariable As New VariablesRF_Class
        Dim lResult As Boolean = False
        Dim lCantidadConjunto As Double
        Dim lCantidadTarea As Double
        Dim lCantidadUbicacion As Double

        Dim lblLote As Label = CType(Me.PanelSeleccionProducto.Content.FindControl("lblLote"), Label)
        Dim lblLoteDesc As Label = CType(Me.PanelSeleccionProducto.Content.FindControl("lblLoteDesc"), Label)

        If ctVariable.ObtieneValor(Me.User.Identity.Name, "SeparaLoteSurtido") <> "NO" Then

            _DatosSurtir.IDTipoLote = lblLote.Text
            _DatosSurtir.Lote = lblLoteDesc.Text

        End If

        _DatosSurtir.IDTipoMovimiento = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTipoMovimiento"), Integer)
        _DatosSurtir.ConPeso = ctVariable.ObtieneValor(Me.User.Identity.Name, "ConPeso")

        If _DatosSurtir.IDTipoMovimiento <> 1 Then

            'Valida que la cantidad tomada no sea mayor a lo existente en el conjunto (pallet), siempre y cuando se ingrese un pallet a surtir
            If _DatosSurtir.IDConjunto <> Nothing Then

                ' `AndAlso` means the task lookup runs only after the pallet lookup succeeds. When
                ' either fails, no new message is written and the label keeps that lookup's own
                ' error.
                If ObtieneCantidadConjuntoRF(_DatosSurtir.IDConjunto, lCantidadConjunto, lblErrorMsg.Text) AndAlso _ObtieneCantidadTarea(lCantidadTarea) Then

                    'Si la cantidad tomada es menor a la requerida y No es mayor a lo existente en el conjunto
                    If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= lCantidadConjunto Then

                        lResult = True

                        'Si la cantidad tomada es Mayor a la requerida y No es mayor a lo existente en el conjunto
                    ElseIf _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= lCantidadConjunto And _DatosSurtir.CantidadTomada <= lCantidadTarea Then

                        lResult = True

                    Else

                        lblErrorMsg.Text = "Se intenta surtir mas producto del que tiene el conjunto o mas de lo que se requiere para la tarea"

                    End If

                End If

            Else

                ' Only quantities above the requested amount trigger the location and task
                ' lookups. Those lookups are chained with `AndAlso` in the same way.
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar Then

                    lResult = True

                ElseIf _ObtieneCantidadUbicacion(lCantidadUbicacion) AndAlso _ObtieneCantidadTarea(lCantidadTarea) Then

                    If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= lCantidadUbicacion And _DatosSurtir.CantidadTomada <= lCantidadTarea Then

                        lResult = True

                    End If

                End If

                ' This message replaces any text left by the location or task lookups.
                If Not lResult Then

                    lblErrorMsg.Text = "Se intenta surtir mas producto del que tiene la ubicación o mas de lo que se requiere para la tarea"

                End If

            End If

        Else

            lResult = True

        End If

        Return lResult

    End Function

    ''' <summary>
    ''' Picks the next form from the task state. A completed task goes through the warehouse and
    ''' label weight/volume checks before `_SurteOtraTarea`. A task with product left opens the
    ''' pallet form or the product-selection form. No product, or a failed task lookup, leads to the
    ''' error form with `FormaActual` "NoHayProductoEnLocalidad".
    ''' </summary>
    Private Sub _VerificaEstadoTarea()

        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ctVariable As New VariablesRF_Class
        Dim ctDetalleTareaSurtido As New DetalleTareaSurtido_Class

        If _DatosSurtir.IDTarea = Nothing Then _DatosSurtir.IDTarea = ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        ctDetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea

        ctDetalleTareaSurtido.SeleccionaProceso()

        If Not ctDetalleTareaSurtido.Err Then

            If ctDetalleTareaSurtido.IDEstadoTarea = EstadoTareaSurtido_Enum.SurtidoCompleto Then

                ' When the warehouse check returns False the next task starts directly. When it
                ' returns True, the label check must also pass, otherwise the error form opens
                ' with "PesoVolumenCompleto".
                If ValidaVolumenOPesoBodega() Then

                    If ValidaVolumenOPesoEtiqueta() Then

                        _SurteOtraTarea()

                    Else

                        ctVariable.Escribe(Me.User.Identity.Name, "FormaActual", "PesoVolumenCompleto")

                        Me.ActiveForm = frmError

                    End If

                Else

                    _SurteOtraTarea()

                End If

            Else

                If _ExisteProductoSurtir() Then

                    ' Reads `DatosSurtido` from the shared `_ctColaTarea` field, so that field
                    ' must already hold populated data at this point.
                    ctVariable.Escribe(Me.User.Identity.Name, "SurtidoConCajas", _ctColaTarea.DatosSurtido.SurtidoConCajas)

                    If _ctColaTarea.DatosSurtido.SurtidoConCajas = "SI" Then

                        ' The pallet form is shown only when both `SurtidoConCajas` and `Pesar`
                        ' are "SI". Every other combination opens product selection.
                        If _ctColaTarea.DatosSurtido.Pesar = "SI" Then

                            ctVariable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaPallet")

                            _ActivafrmSolicitaPallet()

                        Else

                            ctVariable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")

                            _ActivafrmSeleccionProducto()

                        End If

                    Else

                        ctVariable.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")

                        _ActivafrmSeleccionProducto()

                    End If

                Else

                    'Como ya no existe producto en la ubicación, entonces se marca la tarea como surtida de manera automática y se surte otra tarea...

                    'Setea la tarea anterior para poder limpiar el Lote y Caducidad de recepción de la localidad
                    ctVariable.Escribe(Me.User.Identity.Name, "IDTareaAnterior", _DatosSurtir.IDTarea)
                    ' Both the user variable and `_DatosSurtir` get the previous task id, so the
                    ' caller and later requests see the same task.
                    _DatosSurtir.IDTareaAnterior = _DatosSurtir.IDTarea

                    ctVariable.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                    Me.ActiveForm = frmError

                End If

            End If

        Else

            'Como ya no existe producto en la ubicación, entonces se marca la tarea como surtida de manera automática y se surte otra tarea...

            'Setea la tarea anterior para poder limpiar el Lote y Caducidad de recepción de la localidad
            ctVariable.Escribe(Me.User.Identity.Name, "IDTareaAnterior", _DatosSurtir.IDTarea)
            ' A failed task-detail lookup is handled the same way as an empty location.
            _DatosSurtir.IDTareaAnterior = _DatosSurtir.IDTarea

            ctVariable.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
            Me.ActiveForm = frmError

        End If

        ctVariable = Nothing
        ctDetalleTareaSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Differs from `_RegistraSurtido` in four ways. It calls `RegistraSurtidoConPeso`. It loads
    ''' the movement type only when it is unset. It records `IDTareaAnterior` only for movement type
    ''' 1. It also removes `SolicitaLoteSurtido` on success.
    ''' </summary>
    Private Function _RegistraSurtidoConPeso() As Boolean

        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim ctVariable As New VariablesRF_Class
        Dim lResult As Boolean = False

        _ctColaTarea = New ColaTarea_Class

        _DatosSurtir.IDEquipo = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "IDEquipo"), Integer)

        If _DatosSurtir.IDTarea = Nothing Then _DatosSurtir.IDTarea = ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTarea")

        _DatosSurtir.IDRol = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "IDRol"), Integer)

        ' An Integer compared with `Nothing` tests for 0, so a movement type of 0 is reloaded from
        ' the user variables. Any other value set earlier is kept.
        If _DatosSurtir.IDTipoMovimiento = Nothing Then
            _DatosSurtir.IDTipoMovimiento = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTipoMovimiento"), Integer)
        End If

        If _DatosSurtir.IDTipoMovimiento = 1 Then

            _DatosSurtir.EtiquetaMaestra = _DatosSurtir.IDConjunto
            ctVariable.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", _DatosSurtir.IDConjunto)

        Else

            _DatosSurtir.EtiquetaMaestra = ctVariable.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")

        End If

        'Si se solicita lote de surtido, limpia campo de IDTipoLote del detalle de la tarea

        _ctColaTarea.RegistraSurtidoConPeso(Me.User.Identity.Name, _
                                    _DatosSurtir.IDTarea, _
                                    _DatosSurtir.IDEquipo, _
                                    _DatosSurtir.IDConjunto, _
                                    _DatosSurtir.CantidadTomada, _
                                    _DatosSurtir.EtiquetaMaestra, _
                                    _DatosSurtir.IDRol, _
                                    _DatosSurtir.IDTipoLote, _
                                    _DatosSurtir.Lote)

        ' As in `_RegistraSurtido`, the lot is released before the registration error is checked.
        If ctVariable.ObtieneValor(Me.User.Identity.Name, "SeparaLoteSurtido") <> "NO" Then

            _LiberaTipoLoteDeTarea()

        End If

        If Not _ctColaTarea.Err Then

            lResult = True

            If _DatosSurtir.IDTipoMovimiento = 1 Then

                ctVariable.Escribe(Me.User.Identity.Name, "IDTareaAnterior", _DatosSurtir.IDTarea)
                _DatosSurtir.IDTareaAnterior = _DatosSurtir.IDTarea

            End If

            ctVariable.Escribe(Me.User.Identity.Name, "YaSurtio", "SI")
            ctVariable.Escribe(Me.User.Identity.Name, "IDUbicacionAnterior", ctVariable.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
            ctVariable.Escribe(Me.User.Identity.Name, "IDProductoAnterior", ctVariable.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
            ctVariable.Escribe(Me.User.Identity.Name, "IDCompaniaAnterior", ctVariable.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
            ctVariable.Elimina(Me.User.Identity.Name, "IDConjuntoSel")
            ctVariable.Elimina(Me.User.Identity.Name, "SeparaLoteSurtido")
            ctVariable.Elimina(Me.User.Identity.Name, "SolicitaLoteSurtido")

        Else

            lblErrorMsg.Text = _ctColaTarea.ErrorStr

        End If

        ctVariable = Nothing
        Return lResult

    End Function

    'Libera lote de surtido.
    Private Function _LiberaTipoLoteDeTarea() As Boolean

        ' Reloads the task detail, clears its lot type and lot, and saves it through `Modifica`.
        ' `lResult` is never assigned and both callers ignore the return value.
        Dim lResult As Boolean
        Dim ctDetalleTarea As New DetalleTareaSurtido_Class

        ctDetalleTarea.IDTarea = _DatosSurtir.IDTarea
        ctDetalleTarea.SeleccionaProceso()

        ' When the task detail cannot be loaded, nothing is cleared and no message is shown.
        If Not ctDetalleTarea.Err Then

            'Deja sin TipoLote el DetalleTareaSurtido
            ctDetalleTarea.IDTipoLote = Nothing
            ctDetalleTarea.Lote = Nothing
            ctDetalleTarea.Modifica()

        End If

        ctDetalleTarea = Nothing

        Return lResult

    End Function

    ''' <summary>
    ''' Loads the pallet by key and accepts the quantity only if it does not exceed the pallet's
    ''' `Cantidad`. Only an accepted quantity is stored in `_DatosSurtir.CantidadTomada`.
    ''' </summary>
    Private Function _ValidaCantidadConjunto(ByVal _CantidadTomada As Double)

        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ctConjunto As New Conjunto_Class
        Dim lResult As Boolean = False

        ctConjunto.IDConjunto = _DatosSurtir.IDConjunto

        ctConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If Not ctConjunto.Err Then

            If _CantidadTomada <= ctConjunto.Cantidad Then

                lResult = True
                _DatosSurtir.CantidadTomada = _CantidadTomada

            Else

                lblErrorMsg.Text = "La cantidad tomada no puede ser mayor a la cantidad de tarima indicada"

            End If

        Else

            lblErrorMsg.Text = ctConjunto.ErrorStr

        End If

        ctConjunto = Nothing

        Return lResult

    End Function

    ''' <summary>
    ''' Checks three things in order: the lot, then the pallet, then the quantity. Each later check
    ''' runs only while the earlier ones passed, and the pallet and quantity checks apply only when
    ''' their text box is visible. If both boxes are hidden and the lot check is not active, the
    ''' method returns True without changing `_DatosSurtir`.
    ''' </summary>
    Private Function _ValidaDatosSurtido() As Boolean

        Dim txtCantidadConf As TextBox = CType(Me.PanelSeleccionProducto.Content.FindControl("txtCantidadConf"), TextBox)
        Dim lblPalletConf As Label = CType(Me.PanelSeleccionProducto.Content.FindControl("lblPalletConf"), Label)
        Dim txtPalletConf As TextBox = CType(Me.PanelSeleccionProducto.Content.FindControl("txtPalletConf"), TextBox)
        Dim lblErrorMsg As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        'Valida el lote de surtido
        Dim lblLoteDesc As Label = CType(Me.PanelSeleccionProducto.Content.FindControl("lblLoteDesc"), Label)
        Dim txtLote As TextBox = CType(Me.PanelSeleccionProducto.Content.FindControl("txtLote"), TextBox)
        Dim ctVariable As New VariablesRF_Class
        Dim ctColaTarea As New ColaTarea_Class

        Dim lResult As Boolean = True

        If ctVariable.ObtieneValor(Me.User.Identity.Name, "SeparaLoteSurtido") <> "NO" Then

            ' The lot is checked only when `SeparaLoteSurtido` is not "NO" and
            ' `SolicitaLoteSurtido` is "SI". Both sides are trimmed before comparing.
            If ctVariable.ObtieneValor(Me.User.Identity.Name, "SolicitaLoteSurtido") = "SI" Then

                'El lote registrado debe ser el mismo que el requerido
                If txtLote.Text.Trim <> lblLoteDesc.Text.Trim Then

                    lResult = False
                    lblErrorMsg.Text = "El Lote registrado no coincide con el requerido"

                End If

            End If

        End If


        If lResult AndAlso txtPalletConf.Visible Then

            ' In Visual Basic an empty string equals `Nothing`, so a blank or all-space entry
            ' reaches the "no pallet" message.
            If Trim(txtPalletConf.Text) <> Nothing Then

                ' The task id is always reloaded here, replacing whatever `_DatosSurtir` held.
                _DatosSurtir.IDTarea = ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTarea")

                'Conjuntos con Ceros a la izquierda
                If Common_Class.ObtieneSubProyecto(CStr(Session("cia"))) = "smartbox" Then

                    ' Only for the "smartbox" sub-project, entries longer than 12 characters,
                    ' except those of exactly 15, become their last 9 characters padded with "0"
                    ' to 12. For example, "AB123456789012" becomes "456789012000". Entries of 12
                    ' or fewer characters, or exactly 15, are kept as entered.
                    If Len(txtPalletConf.Text) > 12 And Len(txtPalletConf.Text) <> 15 Then

                        txtPalletConf.Text = Right(txtPalletConf.Text, 9).ToString.Trim.PadRight(12, "0"c)

                    End If

                End If

                ' The pallet is stored only after the queue accepts it for this task. Otherwise
                ' the queue's error text is shown.
                If ctColaTarea.ValidaConjuntoSurtido(_DatosSurtir.IDTarea, Trim(txtPalletConf.Text)) Then

                    _DatosSurtir.IDConjunto = Trim(txtPalletConf.Text)

                Else

                    lResult = False
                    lblErrorMsg.Text = ctColaTarea.ErrorStr

                End If

            Else

                lResult = False
                lblErrorMsg.Text = "No ha indicado el pallet a surtir"

            End If

        End If

        If lResult AndAlso txtCantidadConf.Visible Then

            If Trim(txtCantidadConf.Text) <> Nothing Then

                If IsNumeric(Trim(txtCantidadConf.Text)) Then

                    ' `IsNumeric` can accept text containing commas, so any comma is rejected
                    ' here. Only digits and a decimal point get through.
                    If Trim(txtCantidadConf.Text).IndexOf(",") = -1 Then

                        Dim lCantidadTomada As Double = CType(Trim(txtCantidadConf.Text), Double)

                        If lCantidadTomada > 0 Then

                            'Prueba si el código leído es el EAN13, para utilizar la caja y no la pieza.
                            Dim ctProducto As New Producto_Class
                            Dim ctDetSurtido As New DetalleTareaSurtido_Class

                            ctDetSurtido.IDTarea = ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTarea")
                            ctDetSurtido.SeleccionaProceso()

                            ctProducto.IDProducto = ctDetSurtido.IDProducto
                            ctProducto.IDCompania = ctDetSurtido.IDCompania
                            ctProducto.SeleccionaProceso()

                            ' A scanned value equal to the product's numeric EAN13 is counted as a
                            ' quantity of 1 rather than as that huge number.
                            If ctProducto.EAN13 <> Nothing AndAlso IsNumeric(ctProducto.EAN13) Then

                                If CType(ctProducto.EAN13, Double) = lCantidadTomada Then

                                    lCantidadTomada = 1

                                End If

                            End If

                            ctProducto = Nothing
                            ctDetSurtido = Nothing

                            _DatosSurtir.CantidadATomar = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "CantidadATomar"), Double)
                            ' The quantity is rounded to `General_Module.nDECIMALES` places. For
                            ' example, with 2 places 3.456 becomes 3.46.
                            _DatosSurtir.CantidadTomada = Math.Round(lCantidadTomada, General_Module.nDECIMALES)

                        Else

                            ' Zero or a negative number is accepted only when
                            ' `CancelaSurtidoSurtidor` allows it, and then 0 is recorded as taken.
                            ' Otherwise the entry is rejected.
                            Dim ctDesgloseSurtido As New DesgloseDetalleTareaSurtido_Class
                            ctDesgloseSurtido.IDTarea = ctVariable.ObtieneValor(Me.User.Identity.Name, "IDTarea")

                            If ctDesgloseSurtido.CancelaSurtidoSurtidor Then

                                lResult = True
                                _DatosSurtir.CantidadATomar = CType(ctVariable.ObtieneValor(Me.User.Identity.Name, "CantidadATomar"), Double)
                                _DatosSurtir.CantidadTomada = 0

                            Else

                                lResult = False
                                lblErrorMsg.Text = "La cantidad a surtir debe ser mayor a cero"

                            End If

                        End If

                    Else

                        lResult = False
                        lblErrorMsg.Text = "La cantidad a surtir debe ser un valor numérico. Solo se permite numeros y punto"

                    End If

                Else

                    lResult = False
                    lblErrorMsg.Text = "La cantidad a surtir debe ser un valor numérico"

                End If

            Else

                lResult = False
                lblErrorMsg.Text = "No ha indicado la cantidad a surtir"

            End If

        End If

        ctVariable = Nothing
        ctColaTarea = Nothing

        Return lResult

    End Function

#End Region

End Class
