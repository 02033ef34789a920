' Drives the picking workflow of a mobile page. It obtains a task from the queue, validates the
' dock and master label, shows the starting location, validates the product and loads the product
' to pick. Each step switches ActiveForm to the next form, or to frmError with lblErrorMsg filled.
' State passes between postbacks through per-user variables read and written with
' VariablesRF_Class under the signed-in user's name, and through the page fields _DatosSurtir,
' _ctColaTarea and _DetalleTareaSurtido, which several methods reuse when already loaded.
' _ObtieneTareaSurtir must store IDTarea first, since the product, location and picking steps read
' the task id from that stored value; the Boolean validators only set error text and leave the
' form switch to their callers.
Imports System.Web.UI.MobileControls

Partial Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Shows the product to pick for the current task: it makes sure a queue object with the task's
    ''' product assigned exists, then hands the string filled by VerificaSurtido to one of two
    ''' display routines. On a queue error it records NoHayProductoEnLocalidad as the current form
    ''' and shows frmError instead.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim vrVariableRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        ' When _DatosSurtir holds no task id, the id stored by _ObtieneTareaSurtir is used.
        If _DatosSurtir.IDTarea = Nothing Then
            _DatosSurtir.IDTarea = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        ' An existing _ctColaTarea, such as the one _ExisteProductoSurtir builds with the selected
        ' set, is reused as is, so AsignaProductoSurtido runs here only when no queue object is
        ' held.
        If _ctColaTarea Is Nothing Then
            _ctColaTarea = New ColaTarea_Class
            _ctColaTarea.AsignaProductoSurtido(Me.User.Identity.Name, _DatosSurtir.IDTarea)
        End If

        If Not _ctColaTarea.Err Then

            Dim sSurtidoCajaPaquete As String

            VerificaSurtido(sSurtidoCajaPaquete)

            ' Only the exact value "NO" selects the plain display; any other value of
            ' SurtidoConCajas uses the box and package display.
            If _ctColaTarea.DatosSurtido.SurtidoConCajas = "NO" Then
                _MuestraDatosSurtido(sSurtidoCajaPaquete)
            Else
                _MuestraDatosSurtidoCjaPqte(sSurtidoCajaPaquete)
            End If

            Me.ActiveForm = frmSeleccionProducto

        Else
            ' FormaActual is set to NoHayProductoEnLocalidad so the stored current form reflects
            ' the error state rather than the product form.
            vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
            lblErrorMsg.Text = _ctColaTarea.ErrorStr
            Me.ActiveForm = frmError
        End If

        vrVariableRF = Nothing
    End Sub

    ''' <summary>
    ''' Assigns the task's product through a fresh queue object limited to the stored IDConjuntoSel
    ''' and reports whether that succeeded. On success it stores the box-picking, weighing and
    ''' quantity conversion settings for later steps; on failure it only sets the error text, noting
    ''' the task will be reassigned, and leaves the form switch to the caller.
    ''' </summary>
    Private Function _ExisteProductoSurtir() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim vrVariableRF As New VariablesRF_Class
        Dim sIDConjuntoSel As String
        Dim bExiste As Boolean = False

        sIDConjuntoSel = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDConjuntoSel")

        If _DatosSurtir.IDTarea = Nothing Then
            _DatosSurtir.IDTarea = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        ' Always replaces _ctColaTarea, unlike _ActivafrmSeleccionProducto, so the selected set
        ' takes effect and a later _ActivafrmSeleccionProducto reuses this assignment.
        _ctColaTarea = New ColaTarea_Class
        _ctColaTarea.sIDConjunto = sIDConjuntoSel
        _ctColaTarea.AsignaProductoSurtido(Me.User.Identity.Name, _DatosSurtir.IDTarea)

        If Not _ctColaTarea.Err Then

            vrVariableRF.Escribe(Me.User.Identity.Name, "SurtidoConCajas", _ctColaTarea.DatosSurtido.SurtidoConCajas)
            vrVariableRF.Escribe(Me.User.Identity.Name, "Pesar", _ctColaTarea.DatosSurtido.Pesar)
            vrVariableRF.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", _ctColaTarea.DatosSurtido.FactorConversionCantidad)

            bExiste = True

        Else
            lblErrorMsg.Text = _ctColaTarea.ErrorStr & " La tarea se reasignara"
        End If

        vrVariableRF = Nothing

        Return bExiste
    End Function

    ''' <summary>
    ''' Prepares the product validation form for the current task's detail. When the detail's
    ''' product and company match those stored as the previous ones, scanning is skipped and the
    ''' accept handler runs directly; otherwise the product is looked up, its code and name shown,
    ''' and its ids stored for the accept step.
    ''' </summary>
    Private Sub _ActivafrmValidaProducto()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblValProdDesc As Label = PanelValidaProducto.Content.FindControl("lblValProdDesc")
        Dim lblValProdCod As Label = PanelValidaProducto.Content.FindControl("lblValProdCod")
        Dim txtValProducto As TextBox = PanelValidaProducto.Content.FindControl("txtValProducto")
        Dim vrVariableRF As New VariablesRF_Class
        Dim ProductoWM As New Producto_Class
        Dim sIDProd, sIDComp As String
        Dim iIDCompania As Long


        _LimpiaControles("frmValidaProducto")

        If _DatosSurtir.IDTarea = Nothing Then
            _DatosSurtir.IDTarea = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        ' The detail is loaded only when no _DetalleTareaSurtido is held; _VerificarProducto
        ' clears the field, so a call after it loads the detail again.
        If _DetalleTareaSurtido Is Nothing Then

            _DetalleTareaSurtido = New DetalleTareaSurtido_Class
            _DetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
            _DetalleTareaSurtido.SeleccionaProceso()

        End If

        If Not _DetalleTareaSurtido.Err Then

            sIDProd = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDProductoAnterior")

            sIDComp = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDCompaniaAnterior")

            ' The stored company id is converted only when it is not empty, otherwise iIDCompania
            ' keeps its default 0. For example a stored "7" with previous product A1 matches a
            ' detail for company 7 and product A1.
            If sIDComp <> Nothing Then iIDCompania = sIDComp

            If _DetalleTareaSurtido.IDProducto = sIDProd And _DetalleTareaSurtido.IDCompania = iIDCompania Then

                txtValProducto.Text = _DetalleTareaSurtido.IDProducto
                ' Passing Nothing for sender and arguments invokes the accept handler as if the
                ' operator had confirmed the prefilled product code.
                cmdAceptaValProducto_Click(Nothing, Nothing) 'ir a frmSeleccionProducto

            Else

                ProductoWM.IDCompania = _DetalleTareaSurtido.IDCompania
                ProductoWM.IDProducto = _DetalleTareaSurtido.IDProducto
                ProductoWM.SeleccionaProceso()

                If Not ProductoWM.Err Then

                    lblValProdCod.Text = ProductoWM.IDProducto
                    lblValProdDesc.Text = ProductoWM.Nombre
                    vrVariableRF.Escribe(Me.User.Identity.Name, "IDProducto", ProductoWM.IDProducto)
                    vrVariableRF.Escribe(Me.User.Identity.Name, "IDCompania", ProductoWM.IDCompania.ToString)

                    Me.ActiveForm = frmValidaProducto

                Else
                    lblErrorMsg.Text = ProductoWM.ErrorStr
                    Me.ActiveForm = frmError
                End If

            End If

        Else
            lblErrorMsg.Text = _DetalleTareaSurtido.ErrorStr
            Me.ActiveForm = frmError
        End If


        vrVariableRF = Nothing
        ProductoWM = Nothing

    End Sub

    ''' <summary>
    ''' Loads the task detail from the stored IDTarea, then the picking criterion for its company
    ''' and product, and returns True only when VerificaProductoSurtido equals "SI"; an error
    ''' loading either object returns False. The lot separation and lot request flags are stored
    ''' only when the criterion loads.
    ''' </summary>
    Private Function _VerificarProducto() As Boolean
        Dim vrVariablesRF As New VariablesRF_Class
        Dim Criterio As New CriterioSurtido_Class
        Dim lValidacion As Boolean = False


        _DetalleTareaSurtido = New DetalleTareaSurtido_Class
        _DetalleTareaSurtido.IDTarea = vrVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        _DetalleTareaSurtido.SeleccionaProceso()

        If Not _DetalleTareaSurtido.Err Then
            Criterio.IDCompania = _DetalleTareaSurtido.IDCompania
            Criterio.IDProducto = _DetalleTareaSurtido.IDProducto
            Criterio.SeleccionaProceso()
            If Not Criterio.Err Then
                vrVariablesRF.Escribe(Me.User.Identity.Name, "SeparaLoteSurtido", Criterio.SeparaLoteSurtido)
                vrVariablesRF.Escribe(Me.User.Identity.Name, "SolicitaLoteSurtido", Criterio.SolicitaLoteSurtido)
                If Criterio.VerificaProductoSurtido = "SI" Then
                    lValidacion = True
                End If
            End If
        End If
        vrVariablesRF = Nothing
        ' Clearing the field makes _ActivafrmValidaProducto and _ActivafrmLocalidadInicial load
        ' the detail again instead of reusing this instance.
        _DetalleTareaSurtido = Nothing

        Return lValidacion

    End Function

    ''' <summary>
    ''' Accepts the master label typed by the operator for the current shipment and loading
    ''' sequence. The label must pass the queue's check, get a zero count from CuentaPorCondicion,
    ''' and, when ValidaVolumenOPesoBodega holds, be a registered label with a type above 0 that
    ''' still passes ValidaVolumenOPesoEtiqueta. Returns True only when all checks pass; otherwise
    ''' it leaves a message in lblErrorMsg.
    ''' </summary>
    Private Function _ValidaEtiqueta() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtEtiquetaM As TextBox = PanelEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        Dim esValidaEtiqueta As Boolean = False

        Dim vrVariableRF As New VariablesRF_Class
        Dim ColaTarea As New ColaTarea_Class
        Dim EtiquetaMaestra As New EtiquetaMaestra_Class

        ' Blank or spaces-only input is rejected before any stored value is read.
        If Trim(txtEtiquetaM.Text) <> Nothing Then

            _DatosSurtir.IDEmbarque = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
            ' CLng requires the stored detail id to be numeric; a non-numeric value throws rather
            ' than setting an error message.
            _DatosSurtir.IDDetalleEmbarque = CLng(vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDDetalleEmbarque"))
            _DatosSurtir.SecuenciaCarga = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "SecuenciaCarga")

            If ColaTarea.ValidaEtiquetaMaestra(Trim(txtEtiquetaM.Text), _DatosSurtir.IDEmbarque, _DatosSurtir.IDDetalleEmbarque, _DatosSurtir.SecuenciaCarga, Me.User.Identity.Name) Then

                ' The value is written before the usage, volume and type checks run, and is
                ' removed again below when any of them rejects the label.
                vrVariableRF.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))

                vrVariableRF.NombreVariable = "EtiquetaMaestra"
                vrVariableRF.Valor = Trim(txtEtiquetaM.Text)
                vrVariableRF.IDUsuario = Me.User.Identity.Name
                ' The count is filtered by the variable name, value and user set just above; only
                ' a count of 0 lets the label through, and any other count is reported as the
                ' label being in use.
                If vrVariableRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorVariableyValor) = 0 Then

                    ' When ValidaVolumenOPesoBodega is False, the label is accepted here without
                    ' looking it up in EtiquetaMaestra.
                    If Me.ValidaVolumenOPesoBodega Then

                        EtiquetaMaestra.EtiquetaMaestra = Trim(txtEtiquetaM.Text)
                        EtiquetaMaestra.SeleccionaProceso()

                        If Not EtiquetaMaestra.Err Then
                            ' A type id of 0 or less is rejected; only labels with a type are
                            ' checked for remaining volume or weight and have their type stored.
                            If EtiquetaMaestra.IDTipoEtiquetaMaestra > 0 Then

                                vrVariableRF.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))
                                vrVariableRF.Escribe(Me.User.Identity.Name, "IDTipoEtiquetaMaestra", EtiquetaMaestra.IDTipoEtiquetaMaestra.ToString)

                                If Me.ValidaVolumenOPesoEtiqueta Then

                                    esValidaEtiqueta = True

                                Else
                                    lblErrorMsg.Text = "La etiqueta indicada no es valida ya para surtir, ya se encuentra completa en peso o volumen"
                                End If
                            Else
                                lblErrorMsg.Text = "La etiqueta no es valida para este proceso. Debe indicar una etiqueta de un tipo que se pueda cubicar"
                            End If

                        Else
                            lblErrorMsg.Text = "La etiqueta no es valida para el sistema. No se encuentra registrada en EtiquetaMaestra"
                        End If
                    Else
                        esValidaEtiqueta = True
                        vrVariableRF.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))
                    End If
                Else
                    lblErrorMsg.Text = "La etiqueta se encuentra en uso por otro usuario u otro proceso"
                End If
                ' Removing the early write on any rejection keeps a failed label from being taken
                ' as present by _SurteTarea, which checks EtiquetaMaestra to decide whether to ask
                ' for a label.
                If Not esValidaEtiqueta Then vrVariableRF.Elimina(Me.User.Identity.Name, "EtiquetaMaestra")
            Else
                lblErrorMsg.Text = ColaTarea.ErrorStr
            End If

        Else
            lblErrorMsg.Text = "No ha indicado la etiqueta maestra"
        End If
        vrVariableRF = Nothing
        ColaTarea = Nothing
        EtiquetaMaestra = Nothing

        Return esValidaEtiqueta

    End Function

    ''' <summary>
    ''' Prepares the starting location form for the current task detail. For movement type 1 it
    ''' stores the required quantity per location. When the origin equals the stored previous
    ''' location, or the task does not require confirming the location, it prefills the location and
    ''' runs the accept handler directly; otherwise it shows sector, aisle, side, coordinates and
    ''' name and waits for the operator.
    ''' </summary>
    Private Sub _ActivafrmLocalidadInicial()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblSector As Label = PanelLocalidadInicial.Content.FindControl("lblSector")
        Dim lblPasillo As Label = PanelLocalidadInicial.Content.FindControl("lblPasillo")
        Dim lblLado As Label = PanelLocalidadInicial.Content.FindControl("lblLado")
        Dim lblXY As Label = PanelLocalidadInicial.Content.FindControl("lblXY")
        Dim lblNombreUbicacion As Label = PanelLocalidadInicial.Content.FindControl("lblNombreUbicacion")
        Dim txtLocalidadConfirma As TextBox = PanelLocalidadInicial.Content.FindControl("txtLocalidadConfirma")

        Dim vrVariableRF As New VariablesRF_Class
        Dim Ubi As New Ubicacion_Class
        Dim iIDUbicacionAnterior As Long
        Dim dCantidadRequeridaPorUbicacion As Double

        _LimpiaControles("frmLocalidadInicial")

        If _DatosSurtir.IDTarea = Nothing Then
            _DatosSurtir.IDTarea = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If

        If _DetalleTareaSurtido Is Nothing Then
            _DetalleTareaSurtido = New DetalleTareaSurtido_Class
            _DetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
            _DetalleTareaSurtido.SeleccionaProceso()
        End If

        If Not _DetalleTareaSurtido.Err Then

            ' The value stored is what CuentaPorCondicion returns with the
            ' AgrupaTareasPorPalletParaUnaUbicacion option for this detail.
            If _DetalleTareaSurtido.IDTipoMovimiento = 1 Then

                dCantidadRequeridaPorUbicacion = _DetalleTareaSurtido.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.AgrupaTareasPorPalletParaUnaUbicacion)
                vrVariableRF.Escribe(Me.User.Identity.Name, "CantidadRequeridaPorUbicacion", dCantidadRequeridaPorUbicacion)


                'si la cantidad de contenedores es menor a 2, es porque ya no está ubicando más contenedores de la cola,
                'y se asume que la tarea actual es la última que se pasó a la terminal.
                'Entonces se puede olvidar la localidad anterior usada y ahora iniciar la colocacion
                If CInt(vrVariableRF.ObtieneValor(Me.User.Identity.Name, "NumeroContenedores")) < 2 Then

                    'todas las tareas pasadas fueron colocadas, podemos olvidar la ubicacion anterior
                    vrVariableRF.Elimina(Me.User.Identity.Name, "IDUbicacionAnterior")

                End If

            End If


            ' For example, with NumeroContenedores at 1 the previous location was just removed, so
            ' the comparison no longer uses it; with 3 and a stored previous location 120, a task
            ' whose origin is also 120 skips the form.
            iIDUbicacionAnterior = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionAnterior")

            If _DetalleTareaSurtido.IDUbicacionOrigen = iIDUbicacionAnterior Then

                txtLocalidadConfirma.Text = _DetalleTareaSurtido.IDUbicacionOrigen
                ' The location id is stored here because this path skips the lookup branch that
                ' would otherwise store it.
                vrVariableRF.Escribe(Me.User.Identity.Name, "IDUbicacion", _DetalleTareaSurtido.IDUbicacionOrigen)
                'asignaa la tarea anterior la nueva ubicacion de inventario para
                cmdAceptaUbicacion_Click(Nothing, Nothing) 'ir a frmCodProducto

            Else

                Ubi.IDBodega = _DetalleTareaSurtido.IDBodega
                Ubi.IDUbicacion = _DetalleTareaSurtido.IDUbicacionOrigen
                Ubi.SeleccionaProceso()

                If Not Ubi.Err Then

                    lblSector.Text = Ubi.IDSector.ToString
                    lblPasillo.Text = Ubi.IDPasillo
                    lblLado.Text = Ubi.IDLado.ToString
                    lblXY.Text = Ubi.PosX.ToString & ", " & Ubi.PosY.ToString
                    lblNombreUbicacion.Text = Ubi.NombreUbicacion
                    vrVariableRF.Escribe(Me.User.Identity.Name, "IDUbicacion", Ubi.IDUbicacion.ToString)
                    vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")

                    Dim ddts As New DesgloseDetalleTareaSurtido_Class
                    ddts.IDTarea = _DetalleTareaSurtido.IDTarea

                    'si hay verificaciones posteriores a la verificacion del producto
                    If ddts.VerificacionUbicacionSurtido = True Then
                        txtLocalidadConfirma.Text = Nothing
                    Else
                        txtLocalidadConfirma.Text = Ubi.IDUbicacion.ToString
                    End If
                    ' When the task does not require confirming the location, the prefill above is
                    ' overwritten with the origin, NO is stored and the accept handler runs at
                    ' once; otherwise SI is stored and the form waits for the scan.
                    If ddts.ConfirmaUbicacionSurtido = False Then
                        txtLocalidadConfirma.Text = _DetalleTareaSurtido.IDUbicacionOrigen
                        vrVariableRF.Escribe(Me.User.Identity.Name, "ConfirmaUbicacionSurtido", "NO")
                        cmdAceptaUbicacion_Click(Nothing, Nothing) 'ir a frmCodProducto
                    Else
                        vrVariableRF.Escribe(Me.User.Identity.Name, "ConfirmaUbicacionSurtido", "SI")
                        Me.ActiveForm = frmLocalidadInicial
                    End If
                Else
                    lblErrorMsg.Text = Ubi.ErrorStr
                    Me.ActiveForm = frmError
                End If

            End If

        Else
            lblErrorMsg.Text = _DetalleTareaSurtido.ErrorStr
            Me.ActiveForm = frmError
        End If

        vrVariableRF = Nothing
        Ubi = Nothing
    End Sub

    Private Sub _ActivafrmEtiquetaMaestra()
        _LimpiaControles("frmEtiquetaMaestra")
        Me.ActiveForm = frmEtiquetaMaestra
    End Sub

    ''' <summary>
    ''' Loads the task detail again and routes the operator to the starting location. For a movement
    ''' type other than 1, the master label form is shown instead, but only when YaSurtio is "NO"
    ''' and no master label is stored. On a load error the next form is chosen from TipoProceso and
    ''' frmError is shown.
    ''' </summary>
    Private Function _SurteTarea()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim sTipoProceso As String
        Dim vrVariableRF As New VariablesRF_Class

        _DetalleTareaSurtido = New DetalleTareaSurtido_Class
        If _DatosSurtir.IDTarea = Nothing Then
            _DatosSurtir.IDTarea = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")
        End If
        _DetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea

        _DetalleTareaSurtido.SeleccionaProceso()

        If Not _DetalleTareaSurtido.Err Then

            vrVariableRF.Escribe(Me.User.Identity.Name, "IDTipoMovimiento", _DetalleTareaSurtido.IDTipoMovimiento.ToString)
            If _DetalleTareaSurtido.IDTipoMovimiento <> 1 Then


                _DatosSurtir.YaSurtio = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "YaSurtio")
                If _DatosSurtir.YaSurtio = "NO" Then
                    If vrVariableRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra") = Nothing Then
                        'SolicitaEtiqueta
                        'no esta surtiendo con etiquetas
                        'Siempre preguntar por etiqueta maestra
                        'para que pueda ser usada en la colocacion
                        vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmEtiquetaMaestra")
                        _ActivafrmEtiquetaMaestra()
                    Else
                        vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                        _ActivafrmLocalidadInicial()
                    End If
                Else
                    'ya surtio al menos un item de este producto
                    vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                    _ActivafrmLocalidadInicial()
                End If

            Else

                vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                _ActivafrmLocalidadInicial()

            End If

        Else

            ' "Emb" returns to frmSeleccionAnden, "Doc" to frmSolicitaDocumento, and any other
            ' value to Menu; the choice is stored as the current form before frmError is shown.
            sTipoProceso = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")

            If sTipoProceso = "Emb" Then
                vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            ElseIf sTipoProceso = "Doc" Then
                vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaDocumento")
            Else
                vrVariableRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
            End If

            lblErrorMsg.Text = _DetalleTareaSurtido.ErrorStr
            Me.ActiveForm = frmError
        End If

        vrVariableRF = Nothing
    End Function


    ''' <summary>
    ''' Requests the next picking task from the queue for the user's warehouse and equipment,
    ''' passing the previous task. When stored, the station and loading sequence are set on the
    ''' queue object, and the shipment and its detail are passed when picking by shipment. The
    ''' assigned id is stored as IDTarea only when the queue reports no error; otherwise the error
    ''' text is set and False returned.
    ''' </summary>
    Private Function _ObtieneTareaSurtir() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim lEsValida As Boolean
        Dim vrVariableRF As New VariablesRF_Class
        Dim ColaTarea As New ColaTarea_Class

        lEsValida = False
        _DatosSurtir.IDBodega = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _DatosSurtir.IDEquipo = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDEquipo")
        ColaTarea.PrioridadPasilloSurtido = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "PrioridadPasilloSurtido")

        'Permitiendo mezcla de estaciones
        vrVariableRF.SeleccionaProceso(Me.User.Identity.Name, "IDEstacion")
        ' And evaluates both operands, so Valor is compared even after a read error; either an
        ' error or an empty value leaves the station at 0.
        If Not vrVariableRF.Err And vrVariableRF.Valor <> Nothing Then
            _DatosSurtir.IDEstacion = vrVariableRF.Valor
        Else
            _DatosSurtir.IDEstacion = 0
        End If

        vrVariableRF.SeleccionaProceso(Me.User.Identity.Name, "IDTareaAnterior")
        If Not vrVariableRF.Err And vrVariableRF.Valor <> Nothing Then
            _DatosSurtir.IDTareaAnterior = vrVariableRF.Valor
        Else
            _DatosSurtir.IDTareaAnterior = Nothing
        End If

        _DatosSurtir.SurtidoXEmbarque = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "SurtidoXEmbarque")

        ' A station of 0 leaves the queue's IDEstacion unset; for example a stored station 4 is
        ' passed to the queue, while a missing one is not.
        If CInt(_DatosSurtir.IDEstacion) <> 0 Then
            ColaTarea.IDEstacion = _DatosSurtir.IDEstacion
        End If

        vrVariableRF.SeleccionaProceso(Me.User.Identity.Name, "SecuenciaCarga")
        If Not vrVariableRF.Err And vrVariableRF.Valor <> Nothing Then
            _DatosSurtir.SecuenciaCarga = vrVariableRF.Valor
        Else
            _DatosSurtir.SecuenciaCarga = 0
        End If
        If CInt(_DatosSurtir.SecuenciaCarga) <> 0 Then
            ColaTarea.SecuenciaCarga = _DatosSurtir.SecuenciaCarga
        End If

        'Se va a surtir de un embarque
        If _DatosSurtir.SurtidoXEmbarque = "SI" Then
            _DatosSurtir.IDEmbarque = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
            _DatosSurtir.IDDetalleEmbarque = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDDetalleEmbarque")
            ' Only this call passes the shipment and detail ids, read from the values _ValidaAnden
            ' stores.
            _DatosSurtir.IDTarea = ColaTarea.AsignaTareaSurtido(Me.User.Identity.Name, _DatosSurtir.IDBodega, _DatosSurtir.IDEquipo, _DatosSurtir.IDTareaAnterior, _DatosSurtir.IDEmbarque, _DatosSurtir.IDDetalleEmbarque)

        Else  'No va a surtir de un embarque
            _DatosSurtir.IDTarea = ColaTarea.AsignaTareaSurtido(Me.User.Identity.Name, _DatosSurtir.IDBodega, _DatosSurtir.IDEquipo, _DatosSurtir.IDTareaAnterior)

        End If


        ' IDTarea is written only on success, so after a failed assignment the previously stored
        ' task id stays in place.
        If Not ColaTarea.Err Then
            vrVariableRF.Escribe(Me.User.Identity.Name, "IDTarea", _DatosSurtir.IDTarea)
            lEsValida = True
        Else
            lblErrorMsg.Text = ColaTarea.ErrorStr
        End If

        ColaTarea = Nothing
        vrVariableRF = Nothing

        Return lEsValida

    End Function

    ''' <summary>
    ''' Validates the dock number typed by the operator against the queue for the user's warehouse.
    ''' Empty or non-numeric input is rejected with its own message. On success the dock, plus the
    ''' shipment and detail ids held in _DatosSurtir after ValidaAnden, are stored for
    ''' _ObtieneTareaSurtir and _ValidaEtiqueta.
    ''' </summary>
    Private Function _ValidaAnden() As Boolean
        Dim TxtAndenID As TextBox = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim lEsValida As Boolean
        Dim vrVariableRF As New VariablesRF_Class
        Dim ColaTarea As New ColaTarea_Class

        lEsValida = False
        If Trim(TxtAndenID.Text) <> Nothing Then
            If IsNumeric(Trim(TxtAndenID.Text)) = True Then


                _DatosSurtir.IDBodega = vrVariableRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                ' IsNumeric also accepts decimals, which CInt rounds, so "12.7" selects dock 13.
                _DatosSurtir.IDAnden = CInt(Trim(TxtAndenID.Text))
                ColaTarea.ValidaAnden(Me.User.Identity.Name, _DatosSurtir.IDBodega, _DatosSurtir.IDAnden, _DatosSurtir.IDEmbarque, _DatosSurtir.IDDetalleEmbarque)

                If Not ColaTarea.Err Then
                    lEsValida = True
                    vrVariableRF.Escribe(Me.User.Identity.Name, "IDAnden", _DatosSurtir.IDAnden.ToString)
                    vrVariableRF.Escribe(Me.User.Identity.Name, "IDEmbarque", _DatosSurtir.IDEmbarque)
                    vrVariableRF.Escribe(Me.User.Identity.Name, "IDDetalleEmbarque", _DatosSurtir.IDDetalleEmbarque.ToString)
                Else
                    lblErrorMsg.Text = ColaTarea.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "El anden debe ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "No se ha indicado el anden"
        End If

        vrVariableRF = Nothing
        ColaTarea = Nothing

        Return lEsValida

    End Function

End Class
