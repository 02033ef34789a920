' Drives the dock picking screens of a mobile page. Loader methods read the user's stored context
' through VariablesRF_Class, keyed by the login name, then query shipment, task and station data,
' bind it to ObjectList controls and set a counter field such as _nDestinos, _nProductos or
' _nEstaciones. The matching _Activafrm methods call a loader and switch ActiveForm to the list
' form when the counter is positive, or to frmError otherwise, recording the next form under
' "FormaActual". Loaders report failures in lblErrorMsg. Command handlers first confirm with
' _ValidaForma that the posted form is the expected one, then chain validation, registration and
' navigation helpers; values stored by earlier steps under keys like IDEmbarque and SecuenciaCarga
' are what later steps read back.
Partial Public Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Resolves the user's warehouse and dock, finds the most recent shipment on that dock and
    ''' binds its lines (product, required, picked, sorter and confirmed quantities, interface
    ''' state) to olSorterVista. _nDestinos ends as the number of lines, or 0 on any failure, and
    ''' _ActivafrmSeleccionSorterVista uses it to choose the next form.
    ''' </summary>
    Private Sub _CargaSorterVista()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim StrSQL As String
        Dim DB As DBNew_Class
        Dim Query As DataSet
        Dim txtAndenID As System.Web.UI.MobileControls.TextBox
        Dim olSorterVista As System.Web.UI.MobileControls.ObjectList
        Dim trsVariables As New VariablesRF_Class
        Dim trsEmb As New DetalleEmbarque_Class
        Dim trsDatosSalida As New DetalleSalida_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        txtAndenID = Me.PanelSeleccionAnden.Content.FindControl("txtAndenID")
        olSorterVista = Me.PanelSeleccionSorterVista.Content.FindControl("olSorterVista")
        ' Reset first so that each failure path below leaves the count at 0 and the caller shows
        ' frmError.
        _nDestinos = 0
        ' The warehouse is always re-read from the stored user values.
        _DatosSurtir.IDBodega = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDBodega")

        ' The dock keeps an in-memory value set earlier, for example by _ValidaAndenParaVista, and
        ' falls back to the stored value only when it is 0.
        If _DatosSurtir.IDAnden = 0 Then
            _DatosSurtir.IDAnden = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDAnden")
        End If

        trsEmb.IDBodega = _DatosSurtir.IDBodega
        trsEmb.IDAnden = _DatosSurtir.IDAnden
        ' Loads the most recent shipment on the dock into trsEmb; its IDEmbarque and
        ' IDDetalleEmbarque feed the query and the stored values below.
        trsEmb.SeleccionaProceso(DetalleEmbarque_Class.TipoConsulta.MasRecienteEnAnden)
        If Not trsEmb.Err Then
            DB = New DBNew_Class

            ' Lines are matched to products by barcode, Embarque.CodigoDeBarras against the
            ' product's DUN14, through an inner join, so a line whose barcode has no product is
            ' left out of both the list and the count. NOLOCK reads without taking shared locks.
            StrSQL = "  SELECT P.IDProducto,E.CantidadRequerida,E.CantidadSurtida,E.CantidadSorter,E.CantidadConfirmada,E.IDEstadoInterfaz"
            StrSQL = StrSQL & " FROM Embarque E(NOLOCK)"
            StrSQL = StrSQL & "   INNER JOIN GALVAREL..Producto P(NOLOCK)ON P.DUN14=E.CodigoDeBarras"
            ' _TextoSQL doubles single quotes so the ID stays inside the string literal.
            StrSQL = StrSQL & " WHERE E.IDEmbarque='" & _TextoSQL(trsEmb.IDEmbarque) & "'"

            ' Selects the connection named strConnInterfaz for this query.
            DB.TipoDB = "strConnInterfaz"
            Query = DB.ObtienConsulta(StrSQL)

            ' A result with no tables is treated as a query failure, distinct from an empty table,
            ' which means the shipment has no lines to show.
            If Query.Tables.Count > 0 Then
                _nDestinos = Query.Tables(0).Rows.Count
                If _nDestinos > 0 Then
                    ' The shipment IDs are stored only when there is something to show;
                    ' _ActivafrmSeleccionaDestino, _CargaDetalleSurtido and
                    ' _CargaEstacionesSurtido later read them back under these keys.
                    trsVariables.Escribe(Me.User.Identity.Name, "IDEmbarque", trsEmb.IDEmbarque)
                    trsVariables.Escribe(Me.User.Identity.Name, "IDDetalleEmbarque", trsEmb.IDDetalleEmbarque.ToString)

                    ' Binding the whole DataSet makes the list use its first table.
                    olSorterVista.DataSource = Query
                    olSorterVista.DataBind()
                Else
                    lblErrorMsg.Text = "No existen destinos por visualizar en el anden"
                End If
            Else
                lblErrorMsg.Text = "Error al obtener la informacion del Sorter"
            End If
        Else
            lblErrorMsg.Text = "No existe registrado algun embarque para el anden indicado"
        End If

        ' Query stays Nothing when the shipment lookup failed, so it is disposed only when a query
        ' ran.
        If Not Query Is Nothing Then
            Query.Dispose()
            Query = Nothing
        End If

        DB = Nothing
        trsVariables = Nothing
        trsEmb = Nothing
    End Sub
    ''' <summary>
    ''' Reloads destinations through _CargaDestinos and reports whether _nDestinos is nonzero
    ''' afterwards; cmdAceptaDocumento_Click uses the result to choose between destination selection
    ''' and frmError.
    ''' </summary>
    Private Function _HayDestinos() As Boolean

        Call _CargaDestinos()
        If _nDestinos <> 0 Then
            _HayDestinos = True
        Else
            _HayDestinos = False
        End If

    End Function
    ''' <summary>
    ''' Restores the shipment IDs from stored values when the in-memory ones are empty, then
    ''' branches on SurtidoDestinoAutomatico of the shipment line. When it returns True,
    ''' frmSeleccionaDestino is shown, and destinations are reloaded first if none are counted. When
    ''' it returns False, the load sequence comes from _AsignaDestinoAutomatico and the flow moves
    ''' on to equipment selection. In both branches an empty result records "Menu" as the current
    ''' form and shows frmError.
    ''' </summary>
    Private Sub _ActivafrmSeleccionaDestino()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim intSecuenciaCarga As Integer
        Dim trsVariables As New VariablesRF_Class
        Dim trsDetEmb As DetalleEmbarque_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        ' Values already present in _DatosSurtir win; the stored ones, written by
        ' _CargaSorterVista or earlier steps, are used only while the field is still empty or 0.
        If _DatosSurtir.IDEmbarque = Nothing Then
            _DatosSurtir.IDEmbarque = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
        End If

        If _DatosSurtir.IDDetalleEmbarque = 0 Then
            _DatosSurtir.IDDetalleEmbarque = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDDetalleEmbarque")
        End If

        trsDetEmb = New DetalleEmbarque_Class
        trsDetEmb.IDEmbarque = _DatosSurtir.IDEmbarque
        trsDetEmb.IDDetalleEmbarque = _DatosSurtir.IDDetalleEmbarque

        ' Si no hay configuración de surtido especial, verificamos si hay detalletarea de surtido 
        If trsDetEmb.SurtidoDestinoAutomatico() Then
            ' _nDestinos may already be set, for example by _HayDestinos just before this call
            ' from cmdAceptaDocumento_Click, so destinations are reloaded only when it is 0.
            If _nDestinos > 0 Then
                ActiveForm = frmSeleccionaDestino
            Else
                Call _CargaDestinos()
                If _nDestinos > 0 Then
                    ActiveForm = frmSeleccionaDestino
                Else
                    ' No destinations remain even after the reload, so the user's current form
                    ' becomes "Menu" and the error form shows this message.
                    lblErrorMsg.Text = "Ya no existen destinos por surtir en el anden."
                    trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                    ActiveForm = frmError
                End If
            End If
        Else
            ' En caso de no ser necesario seleccionar un destino, Se asigna el destino de forma automatica
            intSecuenciaCarga = _AsignaDestinoAutomatico()
            ' The sequence is kept in _DatosSurtir even when it is 0 or negative; only a positive
            ' value counts as an assigned destination.
            _DatosSurtir.SecuenciaCarga = intSecuenciaCarga

            If intSecuenciaCarga > 0 Then
                ' Stored so that later steps such as _CargaDetalleSurtido and
                ' _CargaEstacionesSurtido can read the sequence back under the key SecuenciaCarga.
                trsVariables.Escribe(Me.User.Identity.Name, "SecuenciaCarga", intSecuenciaCarga.ToString)
                trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEquipo")

                ' FormaActual is written before this call, so _ActivafrmSeleccionEquipo starts
                ' with the stored state already pointing at equipment selection.
                _ActivafrmSeleccionEquipo()
            Else
                lblErrorMsg.Text = "Ya no existen destinos por surtir en el anden."
                trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                ActiveForm = frmError
            End If

        End If
    End Sub
    ''' <summary>
    ''' Accepts the dock typed in txtAndenID when it is non-blank and numeric, stores it both for
    ''' the user and in _DatosSurtir, and returns True. Otherwise it leaves an error message and
    ''' returns False. For input " 12 ", the trimmed "12" is what gets stored.
    ''' </summary>
    Private Function _ValidaAndenParaVista() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim txtAndenID As System.Web.UI.MobileControls.TextBox
        Dim trsVariables As New VariablesRF_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        txtAndenID = Me.PanelSeleccionAnden.Content.FindControl("txtAndenID")
        _ValidaAndenParaVista = False

        ' Trim of an empty box gives "", which VB string comparison treats as equal to Nothing, so
        ' blank or all-space input takes the "not indicated" branch.
        If Trim(txtAndenID.Text) <> Nothing Then
            ' Non-numeric text such as "A3" is rejected here with its own message.
            If IsNumeric(Trim(txtAndenID.Text)) = True Then
                trsVariables.Escribe(Me.User.Identity.Name, "IDAnden", Trim(txtAndenID.Text))
                ' Also set in memory, so _CargaSorterVista, which reads the stored dock only when
                ' IDAnden is 0, uses this value.
                _DatosSurtir.IDAnden = Trim(txtAndenID.Text)
                _ValidaAndenParaVista = True
            Else
                lblErrorMsg.Text = "El anden debe ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "No se ha indicado el anden"
        End If

        trsVariables = Nothing

    End Function
    ''' <summary>
    ''' Loads the destination view through _CargaDestinosVista and decides by _nDestinos afterwards;
    ''' with no destinations, dock selection is recorded as the current form before frmError is
    ''' shown.
    ''' </summary>
    Private Sub _ActivafrmSeleccionDestinoVista()
        Dim trsVariables As New VariablesRF_Class

        Call _CargaDestinosVista()

        If _nDestinos > 0 Then
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionDestinoVista")
            ActiveForm = frmSeleccionDestinoVista
        Else
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            ActiveForm = frmError
        End If

    End Sub
    ''' <summary>
    ''' Same pattern for the sorter view: _CargaSorterVista sets _nDestinos to the shipment's line
    ''' count and leaves its own error text when that count is 0.
    ''' </summary>
    Private Sub _ActivafrmSeleccionSorterVista()
        Dim trsVariables As New VariablesRF_Class

        Call _CargaSorterVista()

        If _nDestinos > 0 Then
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionSorterVista")
            ActiveForm = frmSeleccionSorterVista
        Else
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            ActiveForm = frmError
        End If


    End Sub
    ''' <summary>
    ''' Builds the pick task list for the shipment, shipment line, load sequence and station, all
    ''' read from stored user values, and binds it to olProductos; _nProductos gets the row count,
    ''' or 0 on error.
    ''' </summary>
    Private Sub _CargaDetalleSurtido()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim olProductos As System.Web.UI.MobileControls.ObjectList
        Dim trsTareaSurtido As New DetalleTareaSurtido_Class
        Dim trsVariables As New VariablesRF_Class
        Dim dsProductos As DataSet

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        olProductos = Me.PanelDetalleSurtido.Content.FindControl("olProductos")
        _nProductos = 0

        trsTareaSurtido.IDEmbarque = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
        trsTareaSurtido.IDDetalleEmbarque = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDDetalleEmbarque")
        trsTareaSurtido.SecuenciaCarga = trsVariables.ObtieneValor(Me.User.Identity.Name, "SecuenciaCarga")
        trsTareaSurtido.IDEstacion = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDEstacion")

        ' A station ID above 0 narrows the query to that station (TareasEmbarqueSecEst); otherwise
        ' the query by shipment and sequence only (TareasEmbarqueSecuencia) is used.
        If trsTareaSurtido.IDEstacion > 0 Then
            dsProductos = trsTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasEmbarqueSecEst)
        Else
            dsProductos = trsTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasEmbarqueSecuencia)
        End If

        ' Err is checked before the DataSet is touched; an error and an empty result both show the
        ' same message.
        If Not trsTareaSurtido.Err Then
            _nProductos = dsProductos.Tables(0).Rows.Count

            If _nProductos > 0 Then
                olProductos.DataSource = dsProductos
                olProductos.DataBind()
            Else
                lblErrorMsg.Text = "No existen tareas en el anden y la estación indicados"
            End If
        Else
            lblErrorMsg.Text = "No existen tareas en el anden y la estación indicados"
        End If

        trsVariables = Nothing
        trsTareaSurtido = Nothing

        If Not dsProductos Is Nothing Then
            dsProductos.Dispose()
            dsProductos = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Shows the task detail when _CargaDetalleSurtido found rows; otherwise station selection is
    ''' recorded as the current form and frmError is shown.
    ''' </summary>
    Private Sub _ActivafrmDetalleSurtido()
        Dim trsVariables As New VariablesRF_Class

        Call _CargaDetalleSurtido()
        If _nProductos > 0 Then
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmDetalleSurtido")
            ActiveForm = frmDetalleSurtido
        Else
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEstacionVista")
            ActiveForm = frmError
        End If

    End Sub
    ''' <summary>
    ''' Lists the stations that hold tasks for the stored shipment, shipment line, load sequence and
    ''' warehouse, binds them to olEstacionesVista and sets _nEstaciones to the row count, or 0 on
    ''' error.
    ''' </summary>
    Private Sub _CargaEstacionesSurtido()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim olEstacionesVista As System.Web.UI.MobileControls.ObjectList
        Dim trsTareaSurtido As New DetalleTareaSurtido_Class
        Dim trsVariables As New VariablesRF_Class
        Dim dsEstaciones As DataSet

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        olEstacionesVista = Me.PanelSeleccionEstacionVista.Content.FindControl("olEstacionesVista")
        _nEstaciones = 0

        trsTareaSurtido.IDEmbarque = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
        trsTareaSurtido.IDDetalleEmbarque = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDDetalleEmbarque")
        trsTareaSurtido.SecuenciaCarga = trsVariables.ObtieneValor(Me.User.Identity.Name, "SecuenciaCarga")
        trsTareaSurtido.IDBodega = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDBodega")

        dsEstaciones = trsTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.EstacionesEmbarqueSecuencia)

        If Not trsTareaSurtido.Err Then
            _nEstaciones = dsEstaciones.Tables(0).Rows.Count

            If _nEstaciones > 0 Then
                olEstacionesVista.DataSource = dsEstaciones
                olEstacionesVista.DataBind()
            Else
                lblErrorMsg.Text = "No existen estaciones para el anden y el destino indicados"
            End If
        Else
            lblErrorMsg.Text = "No existen estaciones para el anden y el destino indicados"
        End If

        trsVariables = Nothing

        If Not dsEstaciones Is Nothing Then
            dsEstaciones.Dispose()
            dsEstaciones = Nothing
        End If
    End Sub

    ''' <summary>
    ''' On an empty station list, the current form falls back to destination view selection, the
    ''' same screen CmdCancelarEstaciones_Click returns to.
    ''' </summary>
    Private Sub _ActivafrmSeleccionEstacionVista()
        Dim trsVariables As New VariablesRF_Class

        Call _CargaEstacionesSurtido()
        If _nEstaciones > 0 Then
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEstacionVista")
            ActiveForm = frmSeleccionEstacionVista
        Else
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionDestinoVista")
            ActiveForm = frmError
        End If

    End Sub
    ''' <summary>
    ''' Handles a case or package pick without weight. After the form data validates, quantities are
    ''' converted and checked. A pick with nothing taken and a movement type other than 1 only
    ''' closes the task; any other pick is registered. Type 1 then continues to dock confirmation,
    ''' while other types check warehouse and label capacity before moving to another task. Each
    ''' failed step shows frmError with whatever message that step left.
    ''' </summary>
    Private Sub AceptaSurtidoCjaPqtSinPeso()
        Dim trsVariables As New VariablesRF_Class

        If _ValidaDatosSurtido() Then

            ' Runs before _ValidaCantidades so the checks see the converted quantities.
            Call _ConvierteCantidadAPzas()
            If _ValidaCantidades() Then
                ' Verificamos si el surtido se hara desde picking, en ese caso, solo cerramos el detalletarea
                If _DatosSurtir.CantidadTomada = 0 And _DatosSurtir.IDTipoMovimiento <> 1 Then
                    If _CierraTarea() Then
                        ' When ValidaVolumenOPesoBodega is False, the label check is skipped and
                        ' the user moves straight to another task. "PesoVolumenCompleto" is stored
                        ' and frmError shown only when the warehouse check passes and the label
                        ' check fails.
                        If ValidaVolumenOPesoBodega() Then
                            If ValidaVolumenOPesoEtiqueta() = True Then
                                _SurteOtraTarea()
                            Else
                                trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "PesoVolumenCompleto")
                                ActiveForm = frmError
                            End If
                        Else
                            _SurteOtraTarea()
                        End If
                    Else
                        ActiveForm = frmError
                    End If

                    ' Exit Sub keeps this path from also registering a pick below.
                    Exit Sub
                End If

                ' Si el procesamiento es desde el surtidor hacia el pasillo, se maneja diferente

                If _RegistraSurtido() Then
                    ' Si el tipomovimiento del detalletarea es 2, no cerramos la tarea, 
                    ' Hay que seguir surtiendo el mismo producto
                    If _DatosSurtir.IDTipoMovimiento = 1 Then
                        ' Movement type 1 goes to dock confirmation instead of another task; the
                        ' current form is stored before the form is activated.
                        trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
                        Call _ActivafrmConfirmacionAnden()
                    Else
                        ' Same capacity check as in the zero-quantity branch above.
                        If ValidaVolumenOPesoBodega() Then
                            If ValidaVolumenOPesoEtiqueta() = True Then
                                _SurteOtraTarea()
                            Else
                                trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "PesoVolumenCompleto")
                                ActiveForm = frmError
                            End If
                        Else
                            _SurteOtraTarea()
                        End If

                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If

        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Weighted variant of the case or package pick. After the conversion it uses the weight-aware
    ''' quantity check plus _ValidaSurtidoAdicional and registers through _RegistraSurtidoConPeso.
    ''' For movement types other than 1 it hands off to _VerificaEstadoTarea instead of the capacity
    ''' checks used without weight.
    ''' </summary>
    Private Sub AceptaSurtidoCjaPqtConPeso()
        Dim trsVariables As New VariablesRF_Class

        If _ValidaDatosSurtido() Then
            Call _ConvierteCantidadAPzas()

            If _ValidaCantidadesConPeso() Then
                If _ValidaSurtidoAdicional() Then
                    If _RegistraSurtidoConPeso() Then
                        ' Si el tipomovimiento del detalletarea es 2, no cerramos la tarea, 
                        ' Hay que seguir surtiendo el mismo producto
                        If _DatosSurtir.IDTipoMovimiento = 1 Then
                            ' Type 1 stores dock confirmation as the current form before
                            ' activating it, as in the unweighted path.
                            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
                            Call _ActivafrmConfirmacionAnden()
                        Else
                            _VerificaEstadoTarea()
                        End If
                    Else
                        ActiveForm = frmError
                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Checks the start location typed on the station panel. A blank box is accepted with priority
    ''' 0. A numeric value is looked up as a picking aisle in the user's warehouse, and the aisle's
    ''' Prioridad is stored as PrioridadPasilloSurtido, or 0 when no row matches. Only a lookup
    ''' error or non-numeric text makes it return False.
    ''' </summary>
    Private Function ValidaUbicacionInicio() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim txtIDUbicacioninicio As System.Web.UI.MobileControls.TextBox
        Dim trsVariables As New VariablesRF_Class
        Dim prsPasilloSurtido As New PasilloSurtido_Class
        Dim dsPasillos As DataSet
        Dim dtPasillos As DataTable
        Dim EstacionUbicacion As New EstacionUbicacion_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        txtIDUbicacioninicio = Me.PanelSeleccionEstacion.Content.FindControl("txtIDUbicacionInicio")
        ValidaUbicacionInicio = False

        If Trim(txtIDUbicacioninicio.Text) <> Nothing Then
            If IsNumeric(Trim(txtIDUbicacioninicio.Text)) = True Then

                prsPasilloSurtido.IDBodega = CLng(trsVariables.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                prsPasilloSurtido.IDUbicacion = Trim(txtIDUbicacioninicio.Text)
                dsPasillos = prsPasilloSurtido.SeleccionaBuscaGeneral()

                If Not prsPasilloSurtido.Err Then
                    dtPasillos = dsPasillos.Tables(0)
                    ' An empty result is still accepted with priority 0, so only Err causes a
                    ' rejection here.
                    If dtPasillos.Rows.Count > 0 Then
                        ValidaUbicacionInicio = True
                        ' If the search returns several aisles, only the first row's Prioridad is
                        ' kept.
                        trsVariables.Escribe(Me.User.Identity.Name, "PrioridadPasilloSurtido", dtPasillos.Rows(0)("Prioridad"))
                    Else
                        trsVariables.Escribe(Me.User.Identity.Name, "PrioridadPasilloSurtido", 0)
                        ValidaUbicacionInicio = True
                    End If
                Else
                    lblErrorMsg.Text = "La ubicación de inicio indicada no es de pasillo de surtido o no existe"
                End If

            Else
                lblErrorMsg.Text = "El valor de la ubicación de inicio debe ser un valor numerico"
            End If
        Else
            ' Para codigos en los que no se requiere ubicacion de inicio

            trsVariables.Escribe(Me.User.Identity.Name, "PrioridadPasilloSurtido", 0)

            ' Blank input is not an error: the function returns True with priority 0 already
            ' stored.
            ValidaUbicacionInicio = True
        End If

        prsPasilloSurtido = Nothing
        trsVariables = Nothing

        If dsPasillos IsNot Nothing Then
            dsPasillos.Dispose()
            dsPasillos = Nothing
        End If

        ' dtPasillos is the first table of dsPasillos and is disposed along with it.
        If dtPasillos IsNot Nothing Then
            dtPasillos.Dispose()
            dtPasillos = Nothing
        End If


    End Function
    ''' <summary>
    ''' For the user's open pick records (IDEstadoRegistroSurtido 1) on the stored shipment, looks
    ''' up each record's dock location in UbicacionAnden and writes it as the IDUbicacion of the
    ''' record's Conjunto. Returns Nothing when there are no records or when all updates run, and
    ''' "Error al actualizar anden" when any step throws.
    ''' </summary>
    Private Function ActualizaAnden() As String
        Dim trsVariables As New VariablesRF_Class
        Dim msgError As String

        Dim IDEmbarque As String
        Dim SqlString As String
        Dim TempTable As DataTable
        Dim Indice As Integer
        Dim trsDB As New DBNew_Class
        Dim UbicacionId As String = Nothing

        IDEmbarque = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")
        Try
            SqlString = "  SELECT IDConjunto, IDAnden"
            SqlString = SqlString & " FROM RegistroSurtido (NOLOCK)"
            SqlString = SqlString & " WHERE IDEmbarque='" & _TextoSQL(IDEmbarque) & "' and IDEstadoRegistroSurtido=1 and IDUsuario='" & _TextoSQL(Me.User.Identity.Name) & "'"

            ' Tables(0) expects the query to return a table; if it does not, the exception is
            ' caught below and reported as the dock error.
            TempTable = trsDB.ObtienConsulta(SqlString).Tables(0)

            If TempTable.Rows.Count > 0 Then
                For Indice = 0 To TempTable.Rows.Count - 1
                    ' The dock location is fetched per record, so two records on the same dock run
                    ' the same lookup twice.
                    SqlString = "Select IDUbicacion from UbicacionAnden Where IDAnden='" & _TextoSQL(TempTable.Rows(Indice).Item("IDAnden")) & "'"
                    UbicacionId = trsDB.ObtienePrimerDato(SqlString)

                    SqlString = " Update Conjunto Set IDUbicacion='" & _TextoSQL(UbicacionId) & "' where IDConjunto='" & _TextoSQL(TempTable.Rows(Indice).Item("IDConjunto")) & "'"
                    trsDB.EjecutaQuery(SqlString)
                Next
                ' A String local starts as Nothing, so the zero-row case also returns Nothing.
                msgError = Nothing
            End If

        Catch ex As Exception
            msgError = "Error al actualizar anden"
        End Try

        Return msgError
    End Function


    ''' <summary>
    ''' Shows the reprocessing warning with the task-list, continue and take-to-dock commands and
    ''' hides the back command. This is the same control state that MuestrOcultaControles sets for
    ''' "OcultaListaTareas", except that the visibility of olTareasReprocesando is left unchanged.
    ''' </summary>
    Private Sub _ActivafrmTareasReprocesando()
        Dim olTareasReprocesando As System.Web.UI.MobileControls.ObjectList
        Dim olMensaje As System.Web.UI.MobileControls.Label
        Dim cmdContinuar, cmdVistaTareas, cmdRegresar, cmdLlevaAnden As System.Web.UI.MobileControls.Command
        Dim trsVariables As New VariablesRF_Class

        olMensaje = Me.PanelTareasReprocesando.Content.FindControl("lblMsgSurtidoReproceso")
        cmdVistaTareas = Me.PanelTareasReprocesando.Content.FindControl("cmdVistaTareas")
        cmdRegresar = Me.PanelTareasReprocesando.Content.FindControl("cmdRegresar")
        cmdContinuar = Me.PanelTareasReprocesando.Content.FindControl("cmdContinuar")
        cmdLlevaAnden = Me.PanelTareasReprocesando.Content.FindControl("cmdLlevaAnden")
        olTareasReprocesando = Me.PanelTareasReprocesando.Content.FindControl("olTareasReprocesando")

        olMensaje.Text = "Existen tareas por surtir, se encuentran reprocesando"

        cmdRegresar.Visible = False
        cmdVistaTareas.Visible = True
        cmdContinuar.Visible = True
        cmdLlevaAnden.Visible = True
        olMensaje.Visible = True

        trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmTareasReprocesando")
        ActiveForm = frmTareasReprocesando

    End Sub

    ''' <summary>
    ''' Switches the reprocessing panel between its modes. "MuestraListaTareas" lists the shipment's
    ''' tasks in state 1 or 3 with back as the only command, "OcultaListaTareas" restores the
    ''' warning view, and "MuestraAvisoContinuar" shows the request-queue notice. Any other value
    ''' finds the controls but changes nothing.
    ''' </summary>
    Private Sub MuestrOcultaControles(ByVal Opcion As String)
        Dim cmdContinuar, cmdVistaTareas, cmdRegresar, cmdLlevaAnden As System.Web.UI.MobileControls.Command
        Dim olTareasReprocesando As System.Web.UI.MobileControls.ObjectList
        Dim olMensaje As System.Web.UI.MobileControls.Label
        Dim TareasReprocesando As DataSet = New DataSet
        Dim trsDB As New DBNew_Class
        Dim trsvariables As New VariablesRF_Class
        Dim strSQL, IDEmbarque As String

        cmdVistaTareas = Me.PanelTareasReprocesando.Content.FindControl("cmdVistaTareas")
        cmdRegresar = Me.PanelTareasReprocesando.Content.FindControl("cmdRegresar")
        cmdContinuar = Me.PanelTareasReprocesando.Content.FindControl("cmdContinuar")
        cmdLlevaAnden = Me.PanelTareasReprocesando.Content.FindControl("cmdLlevaAnden")
        olTareasReprocesando = Me.PanelTareasReprocesando.Content.FindControl("olTareasReprocesando")
        olMensaje = Me.PanelTareasReprocesando.Content.FindControl("lblMsgSurtidoReproceso")

        Select Case Opcion
            Case "MuestraListaTareas"
                IDEmbarque = trsvariables.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")

                cmdRegresar.Visible = True

                cmdVistaTareas.Visible = False
                cmdContinuar.Visible = False
                cmdLlevaAnden.Visible = False
                olMensaje.Visible = False

                ' Tasks are joined to Tarea and kept only when both tables hold the same state, so
                ' a task whose detail and header states differ is not listed.
                strSQL = "SELECT DTS.IDTarea, DTS.IDProducto, DTS.CantidadRequerida, T.Mensaje " & _
                            "FROM DetalleTareaSurtido AS DTS " & _
                            "INNER JOIN Tarea T ON T.IDTarea = DTS.IDTarea " & _
                            "WHERE DTS.IDEstadoTarea = T.IDEstadoTarea AND " & _
                                "DTS.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "' " & _
                                "AND DTS.IDEstadoTarea IN (1,3) "

                TareasReprocesando = trsDB.ObtienConsulta(strSQL)

                ' Tables(0) is read only after the Nothing check; an empty list is replaced by a
                ' message saying the reprocessed tasks are waiting for the user.
                If Not TareasReprocesando Is Nothing AndAlso TareasReprocesando.Tables(0).Rows.Count > 0 Then
                    olTareasReprocesando.DataSource = TareasReprocesando
                    olTareasReprocesando.DataBind()

                    olTareasReprocesando.Visible = True
                Else
                    olMensaje.Text = "Las tareas reprocesadas estan pendientes de ejecutar por usuario"
                    olMensaje.Visible = True
                End If

            Case "OcultaListaTareas"
                cmdRegresar.Visible = False
                olTareasReprocesando.Visible = False

                cmdVistaTareas.Visible = True
                cmdContinuar.Visible = True
                cmdLlevaAnden.Visible = True
                olMensaje.Text = "Existen tareas por surtir, se encuentran reprocesando"
                olMensaje.Visible = True

            Case "MuestraAvisoContinuar"
                cmdRegresar.Visible = True
                cmdVistaTareas.Visible = False
                cmdContinuar.Visible = False
                cmdLlevaAnden.Visible = False
                olMensaje.Text = "Existen tareas por procesar por cola de peticiones"
                olMensaje.Visible = True

        End Select

    End Sub

    ''' <summary>
    ''' Returns, as text, a count of the stored shipment's tasks for the chosen check: state 4 or 5
    ''' with a matching header state, state 1, or CantidadSurtida still NULL. An unknown option
    ''' leaves the result Nothing.
    ''' </summary>
    Private Function ValidaEstadoTareas(ByVal OpcionValidar As String) As String
        Dim strSQL As String
        Dim trsDB As New DBNew_Class
        Dim trsVariables As New VariablesRF_Class
        Dim IDEmbarque As String

        IDEmbarque = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDEmbarque")

        Select Case OpcionValidar
            Case "ValidaTareasSurtido"
                strSQL = "SELECT COUNT(DTS.IDTarea) " & _
                            "FROM DetalleTareaSurtido AS DTS " & _
                            "INNER JOIN Tarea T ON T.IDTarea = DTS.IDTarea " & _
                            "WHERE DTS.IDEstadoTarea = T.IDEstadoTarea AND " & _
                                "DTS.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "' " & _
                                "AND DTS.IDEstadoTarea IN (4,5)"

                ValidaEstadoTareas = trsDB.ObtienePrimerDato(strSQL)
            Case "ValidaTareasReprocesar"
                strSQL = "SELECT COUNT(IDTarea) FROM DetalleTareaSurtido " & _
                            "WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "' AND IDEstadotarea = 1"

                ValidaEstadoTareas = trsDB.ObtienePrimerDato(strSQL)
            Case "ValidaTareasPorSurtir"
                strSQL = "SELECT COUNT(IDTarea) FROM DetalleTareaSurtido " & _
                            "WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "' AND CantidadSurtida IS NULL"

                ValidaEstadoTareas = trsDB.ObtienePrimerDato(strSQL)
        End Select
    End Function

    ''' <summary>
    ''' Turns a value into text for a SQL string literal by doubling each single quote, so 12'A
    ''' becomes 12''A; Nothing and DBNull both become an empty string.
    ''' </summary>
    Private Shared Function _TextoSQL(ByVal Valor As Object) As String
        If Valor Is Nothing OrElse TypeOf Valor Is DBNull Then
            Return String.Empty
        End If
        Return Convert.ToString(Valor).Replace("'", "''")
    End Function

#Region "Comandos"

    Sub cmdConfirmaUbicacionEmpaque_Click(ByVal sender As Object, ByVal e As EventArgs)

        _UbicaEmpaquePorConfiguracionSurtido()

    End Sub
    Sub cmdVistaDocumento_Click(ByVal sender As Object, ByVal e As EventArgs)

        _ActivafrmVistaDocumento()

    End Sub

    ''' <summary>
    ''' Routes the case or package pick by the stored ConPeso flag: only the exact text "SI" selects
    ''' the weighted path, and any other value, including an empty one, selects the unweighted path.
    ''' </summary>
    Sub cmdAceptaSurtidoCjaPqt_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsVariables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            If trsVariables.ObtieneValor(Me.User.Identity.Name, "ConPeso") = "SI" Then
                Call AceptaSurtidoCjaPqtConPeso()
            Else
                Call AceptaSurtidoCjaPqtSinPeso()
            End If
        Else
            ActiveForm = frmError
        End If

        trsVariables = Nothing

    End Sub
    ''' <summary>
    ''' After the pallet validates, the product form is shown only if _ExisteProductoSurtir
    ''' succeeds; otherwise "NoHayProductoEnLocalidad" is recorded as the current form and frmError
    ''' is shown.
    ''' </summary>
    Sub cmdAceptaPallet_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsVariables As New VariablesRF_Class

        If _ValidaForma("frmSolicitaPallet") Then

            If _ValidaPallet() Then
                If _ExisteProductoSurtir() Then
                    trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    Call _ActivafrmSeleccionProducto()
                Else
                    trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        trsVariables = Nothing
    End Sub
    ''' <summary>
    ''' Records the pallet form as the previous form before asking the user to confirm leaving the
    ''' picking flow.
    ''' </summary>
    Sub cmdCancelaPallet_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsVariables As New VariablesRF_Class

        If _ValidaForma("frmSolicitaPallet") Then
            trsVariables.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmSolicitaPallet")
            trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirSurtido")
            ActiveForm = frmConfirmaSalirSurtido
        Else
            ActiveForm = frmError
        End If

        trsVariables = Nothing
    End Sub
    ''' <summary>
    ''' The task ID is read before the form check. Cancellation goes through CancelaSurtidoSurtidor,
    ''' and only when that succeeds is the task closed and another task offered.
    ''' </summary>
    Sub cmdCancelaTarea_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim trsDetTar As New DesgloseDetalleTareaSurtido_Class
        Dim trsVariables As New VariablesRF_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        trsDetTar.IDTarea = trsVariables.ObtieneValor(Me.User.Identity.Name, "IDTarea")

        If _ValidaForma("frmSeleccionProducto") Then
            ' When cancelling is refused the message is shown on the error screen.
            If trsDetTar.CancelaSurtidoSurtidor() Then
                'Actualizamos el estado de detalleembarque
                If _CierraTarea() Then
                    ' Runs only after _CierraTarea succeeded; a failed close shows frmError with
                    ' its message.
                    _SurteOtraTarea()

                Else
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = "No se tiene permiso para cancelar la tarea"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        trsDetTar = Nothing

    End Sub
    ''' <summary>
    ''' A valid document leads to destination selection only when _HayDestinos finds destinations;
    ''' that reload leaves _nDestinos set, so _ActivafrmSeleccionaDestino does not load them again.
    ''' </summary>
    Sub cmdAceptaDocumento_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsVariables As New VariablesRF_Class

        If _ValidaForma("frmSolicitaDocumento") Then

            If _ValidaDocumento() Then

                If _HayDestinos() Then
                    trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaDestino")
                    Call _ActivafrmSeleccionaDestino()
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        trsVariables = Nothing

    End Sub
    Sub cmdCancelaDocumento_Click(ByVal sender As Object, ByVal e As EventArgs)

        If _ValidaForma("frmSolicitaDocumento") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If

    End Sub
    ''' <summary>
    ''' Cancelling station selection returns to the destination view, which reloads the
    ''' destinations.
    ''' </summary>
    Sub CmdCancelarEstaciones_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsVariables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionEstacionVista") Then
            _ActivafrmSeleccionDestinoVista()
        Else
            ActiveForm = frmError
        End If
        trsVariables = Nothing

    End Sub

    ''' <summary>
    ''' Cancelling the task detail goes back one step to station selection and reloads the station
    ''' list.
    ''' </summary>
    Sub cmdCancelarDetSurt_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim trsvariables As New VariablesRF_Class

        If _ValidaForma("frmDetalleSurtido") Then

            Call _ActivafrmSeleccionEstacionVista()
        Else
            ActiveForm = frmError
        End If
        trsvariables = Nothing

    End Sub
    ''' <summary>
    ''' Validates against frmSeleccionSorterVista, like CmdCancelarVistaSorter_Click, and returns to
    ''' dock selection in the same way.
    ''' </summary>
    Sub CmdCancelarVista_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsvariables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionSorterVista") Then
            trsvariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            Call _ActivafrmSeleccionAnden()
        Else
            ActiveForm = frmError
        End If
        trsvariables = Nothing

    End Sub
    Sub CmdCancelarVistaSorter_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsvariables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionSorterVista") Then
            trsvariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            Call _ActivafrmSeleccionAnden()
        Else
            ActiveForm = frmError
        End If
        trsvariables = Nothing

    End Sub
    ''' <summary>
    ''' Returns to document entry without a _ValidaForma check, unlike the other cancel handlers
    ''' here.
    ''' </summary>
    Sub CmdCancelarVistaDocumentos_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsvariables As New VariablesRF_Class

        trsvariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaDocumento")
        Call _ActivafrmSolicitaDocumento()

        trsvariables = Nothing
    End Sub
    ''' <summary>
    ''' Where to go back depends on the stored TipoProceso: "Emb" returns to dock selection, "Doc"
    ''' to document entry, and any other value, including an empty one, calls _goBack.
    ''' </summary>
    Sub cmdCancelarDestino_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim trsVariables As New VariablesRF_Class

        If _ValidaForma("frmSeleccionaDestino") Then
            Select Case trsVariables.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
                Case "Emb"
                    trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                    Call _ActivafrmSeleccionAnden()
                Case "Doc"
                    trsVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaDocumento")
                    Call _ActivafrmSolicitaDocumento()
                Case Else
                    Call _goBack()
            End Select
        Else
            ActiveForm = frmError
        End If

        trsVariables = Nothing
    End Sub


#End Region

End Class
