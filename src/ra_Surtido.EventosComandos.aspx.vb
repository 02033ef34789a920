' Handles the button and list-command events of a mobile RF picking page. Together they move the
' operator through screens for dock, destination, equipment, station, task, location, product,
' quantity and dock confirmation. Most handlers first check with _ValidaForma that the postback
' belongs to the expected form. They then run that step's validation helpers and either open the
' next form through an _Activafrm method or show frmError. Progress is stored per user in
' VariablesRF_Class, keyed by the login name, mainly as FormaActual and FormaAnterior, so later
' handlers and the error screen know which step the operator is on. Task data is shared between
' handlers through the _DatosSurtir and _ctColaTarea fields.
Imports LORSANIX.WMS_Module
Imports LORSANIX.Radio_WMS_Module
Imports LORSANIX.General_Module
Imports LORSANIX.GeneralRF_Module

Imports System.Web.UI.MobileControls
Imports LORSANIX.VariablesRF_Class
Imports LORSANIX.DBNew_Class


Imports LORSANIX.Contenedor_Class
Imports LORSANIX.Producto_Class
Imports System.Web

Partial Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage
#Region "Botones"
    ''' <summary>
    ''' Starts the view path: the dock must pass both the form check and the view-specific dock
    ''' check before the destination view opens. Unlike the picking handlers, this path writes no
    ''' FormaActual.
    ''' </summary>
    Sub cmdVista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class
        If _ValidaForma("frmSeleccionAnden") = True Then
            If _ValidaAndenParaVista() = True Then
                _ActivafrmSeleccionDestinoVista()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Hides the task list panel; the action is chosen only by the key string passed to
    ''' MuestrOcultaControles, so the text must match a key it handles.
    ''' </summary>
    Sub cmdRegresar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _MuestraOcultaPanel As String

        _MuestraOcultaPanel = "OcultaListaTareas"
        MuestrOcultaControles(_MuestraOcultaPanel)
    End Sub
    ''' <summary>
    ''' Counterpart of cmdRegresar_Click: the same helper with the key that shows the task list.
    ''' </summary>
    Sub cmdVistaTareas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _MuestraOcultaPanel As String

        _MuestraOcultaPanel = "MuestraListaTareas"
        MuestrOcultaControles(_MuestraOcultaPanel)
    End Sub
    ''' <summary>
    ''' Continues only when nothing is waiting to be reprocessed. Val turns a blank or non-numeric
    ''' count into 0. For example, reprocess count "0" with picking count "3" sets FormaActual to
    ''' NoHayProductoEnLocalidad and picks another task, while reprocess count "2" shows the
    ''' continue notice instead. When both counts are 0 the handler changes nothing.
    ''' </summary>
    Sub cmdContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _ColaTareaValidado As String
        Dim _MuestraOcultaPanel As String

        ' Read before the branch, although it is used only when no reprocessing is pending.
        _ColaTareaValidado = ValidaEstadoTareas("ValidaTareasSurtido")

        If Val(ValidaEstadoTareas("ValidaTareasReprocesar")) = 0 Then
            If Val(_ColaTareaValidado) > 0 Then
                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                _SurteOtraTarea()
            End If
        Else
            _MuestraOcultaPanel = "MuestraAvisoContinuar"
            MuestrOcultaControles(_MuestraOcultaPanel)
        End If
    End Sub
    ''' <summary>
    ''' If this user's YaSurtio value is "SI", the dock confirmation form opens and nothing is
    ''' released. Otherwise the RF equipment is released and TipoProceso picks the restart screen:
    ''' "Emb" goes to dock selection, "Doc" to document entry, and any other value, including an
    ''' empty one, goes back through _goBack.
    ''' </summary>
    Sub cmdLlevaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _TipoProceso As String

        _DatosSurtir.YaSurtio = _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "YaSurtio")

        If _DatosSurtir.YaSurtio = "SI" Then
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
            _ActivafrmConfirmacionAnden()
            Exit Sub
        End If

        ' Reached only when YaSurtio is not "SI", so equipment is kept while a dock confirmation
        ' is pending.
        LiberaEquipoRF(Me.User.Identity.Name)
        _TipoProceso = _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
        If _TipoProceso = "Emb" Then
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            _ActivafrmSeleccionAnden()
            Exit Sub
        End If

        If _TipoProceso = "Doc" Then
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaDocumento")
            _ActivafrmSolicitaDocumento()
            Exit Sub
        End If

        _goBack()
    End Sub
    ''' <summary>
    ''' Same checks as cmdVista_Click, but a valid dock opens the sorter view instead of the
    ''' destination view.
    ''' </summary>
    Sub cmdVistaSorter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If _ValidaForma("frmSeleccionAnden") = True Then
            If _ValidaAndenParaVista() = True Then
                _ActivafrmSeleccionSorterVista()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Runs when the station view list shows an item's commands. The IndexOf check adds the select
    ''' command only once, because this event can fire many times on the same list and a second Add
    ''' would list the command twice.
    ''' </summary>
    Sub addCommandEstaciones(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olEstaciones As ObjectList

        olEstaciones = PanelSeleccionEstacionVista.Content.FindControl("olEstacionesVista")
        If olEstaciones.Commands.IndexOf(cmdSelEstacionVista.Name) = -1 Then olEstaciones.Commands.Add(cmdSelEstacionVista)
    End Sub
    ''' <summary>
    ''' Only the "Seleccionar" command acts. It copies field index 0 of the chosen row into the
    ''' document text box before _ValidaDocumento and _HayDestinos run. A valid document with
    ''' destinations sets FormaActual to frmSeleccionaDestino.
    ''' </summary>
    Sub olVistaDocumentos_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim _txtIDDocumento As TextBox
        Dim _VariablesRF_Class As New VariablesRF_Class

        _txtIDDocumento = PanelSolicitaDocumento.Content.FindControl("txtIDDocumento")
        If e.CommandName = "Seleccionar" Then
            _txtIDDocumento.Text = e.ListItem.Item(0)


            If _ValidaDocumento() = True Then
                If _HayDestinos() = True Then
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaDestino")
                    _ActivafrmSeleccionaDestino()
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        End If
        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' Same add-once guard as the other list handlers, applied to the document view list.
    ''' </summary>
    Sub addCommandVistaDocumentos(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olEstaciones As ObjectList

        olEstaciones = PnlVistaDocumento.Content.FindControl("olVistaDocumentos")
        If olEstaciones.Commands.IndexOf(cmdSelVistaDocumento.Name) = -1 Then olEstaciones.Commands.Add(cmdSelVistaDocumento)
    End Sub
    ''' <summary>
    ''' Last step of the view path: field index 1 of the chosen row is the station id. It is kept
    ''' both in _DatosSurtir and as the user's IDEstacion before the detail form opens.
    ''' </summary>
    Sub olEstacionesVista_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            _DatosSurtir.IDEstacion = e.ListItem.Item(1)
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "IDEstacion", _DatosSurtir.IDEstacion.ToString)
            _ActivafrmDetalleSurtido()
        End If
        _VariablesRF_Class = Nothing
    End Sub

    ''' <summary>
    ''' Same add-once guard, applied to the destination view list.
    ''' </summary>
    Sub addCommandVista(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olDestinosVista As ObjectList

        olDestinosVista = PanelSeleccionDestinoVista.Content.FindControl("olDestinosVista")
        If olDestinosVista.Commands.IndexOf(cmdSelDestinosVista.Name) = -1 Then olDestinosVista.Commands.Add(cmdSelDestinosVista)
    End Sub
    ''' <summary>
    ''' Field index 4 of a destination row is taken as SecuenciaCarga. The view path then moves to
    ''' the station view without touching FormaActual.
    ''' </summary>
    Sub olDestinosVista_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            _DatosSurtir.SecuenciaCarga = e.ListItem.Item(4)
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "SecuenciaCarga", _DatosSurtir.SecuenciaCarga.ToString)
            _ActivafrmSeleccionEstacionVista()
        End If
        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' Same add-once guard, applied to the picking destination list.
    ''' </summary>
    Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olDestinos As ObjectList

        olDestinos = PanelSeleccionaDestino.Content.FindControl("olDestinos")
        If olDestinos.Commands.IndexOf(cmdSelDestinos.Name) = -1 Then olDestinos.Commands.Add(cmdSelDestinos)
    End Sub
    ''' <summary>
    ''' Uses the same column as the view list (index 4), but on the picking path. FormaActual
    ''' becomes frmSeleccionEquipo, so the equipment step is expected next.
    ''' </summary>
    Sub olDestinos_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            _DatosSurtir.SecuenciaCarga = e.ListItem.Item(4)
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "SecuenciaCarga", _DatosSurtir.SecuenciaCarga.ToString)
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
            _ActivafrmSeleccionEquipo()
        End If
        _VariablesRF_Class = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' Thin wrapper that opens a form by name through _ActivaForma.
    ''' </summary>
    Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub
    ''' <summary>
    ''' When no tasks are waiting to be picked (count 0 after Val) and the current form is the
    ''' NoHayProductoEnLocalidad marker, the task is released for processing and the reprocessing
    ''' form opens. That marker is written by the location, product, continue and cancel-close
    ''' handlers. If the release fails, the error form stays. Every other case goes to _errorResume.
    ''' </summary>
    Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _ColaTareaValidado As String

        _ColaTareaValidado = ValidaEstadoTareas("ValidaTareasPorSurtir")

        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _FormaActual As String

        _FormaActual = _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "FormaActual")
        If Val(_ColaTareaValidado) = 0 And _
            _FormaActual = "NoHayProductoEnLocalidad" Then


            If _LiberaTareaParaProcesar() = True Then
                _ActivafrmTareasReprocesando()
            Else
                ActiveForm = frmError
            End If
            ' Exit keeps _errorResume from running after the release path.
            Exit Sub
        End If

        _errorResume()
    End Sub
    ''' <summary>
    ''' Leaves this page for the index page and opens its automatic-task submenu.
    ''' </summary>
    Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub
    ''' <summary>
    ''' EtiquetaMaestra is read before any validation or registration. The picking list for that
    ''' label is produced only after the product is registered at the dock and the next task has
    ''' started.
    ''' </summary>
    Sub cmdConfirmaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _EtiquetaMaestra As String = Nothing

        _EtiquetaMaestra = _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")

        If _ValidaForma("frmConfirmacionAnden") = True Then


            If _ValidaAndenDestino() = True Then

                ' Runs before registration, and its outcome is not checked here.
                ActualizaAnden()

                If _RegistraProductoEnAnden() = True Then
                    _SurteOtraTarea()
                    ' In VB, comparing a String with Nothing using <> treats an empty string as
                    ' Nothing, so a blank label also skips the list.
                    If _EtiquetaMaestra <> Nothing Then
                        ListaDeSurtido(_EtiquetaMaestra)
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
    ''' Builds the picking list for a master label. The company comes from Session("Cia") and the
    ''' user from the login name. The warehouse is the first row the query returns for that user;
    ''' single quotes in the login name are doubled so the name stays one SQL literal. The two
    ''' trailing 1 arguments are passed through as they are.
    ''' </summary>
    Private Sub ListaDeSurtido(ByVal EtiquetaMaestra As String)
        Dim _GeneraEtiquetas As New GeneraEtiqueta_Class
        Dim _DBNew_Class As New DBNew_Class
        Dim _IDBodega As Long
        Dim _IDCompania As Long = Session("Cia")
        Dim _IDUsuario As String = Me.User.Identity.Name

        _IDBodega = _DBNew_Class.ObtienePrimerDato("SELECT TOP 1 IDBodega FROM UsuarioBodegaCompania(NOLOCK)" & _
                                                   "WHERE IDUsuario='" & Replace(Me.User.Identity.Name, "'", "''") & "'")

        _GeneraEtiquetas.ListaDesurtido(_IDBodega, _IDCompania, _IDUsuario, EtiquetaMaestra, 1, 1)

        ' The database helper is disposed once the label call has returned.
        _DBNew_Class.Dispose()
        _GeneraEtiquetas = Nothing
    End Sub

    ''' <summary>
    ''' Only moves to the close confirmation form; the task itself is closed later, in
    ''' cmdAceptaCierre_Click.
    ''' </summary>
    Sub cmdCierraSurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") = True Then
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaCierreTarea")
            _ActivafrmConfirmaCierreTarea()
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' A confirmed close moves straight on to the next task; a failed close shows frmError.
    ''' </summary>
    Sub cmdAceptaCierre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If _ValidaForma("frmConfirmaCierreTarea") = True Then
            If _CierraTarea() = True Then
                _SurteOtraTarea()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Backs out of closing. If product remains, selection resumes. Otherwise the current task id
    ''' is kept as IDTareaAnterior, both in the user store and in _DatosSurtir. FormaActual then
    ''' becomes NoHayProductoEnLocalidad, so accepting the error screen can take the release path in
    ''' cmdErrorAceptar_Click.
    ''' </summary>
    Sub cmdCancelaCierre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class


        If _ValidaForma("frmConfirmaCierreTarea") = True Then

            If _ExisteProductoSurtir() = True Then
                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivafrmSeleccionProducto()

            Else
                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "IDTareaAnterior", _DatosSurtir.IDTarea)
                _DatosSurtir.IDTareaAnterior = _DatosSurtir.IDTarea
                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                ActiveForm = frmError
            End If

        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' Accepts a picked quantity. The session value cmdAceptaSurtido marks a run in progress. If it
    ''' is already set when the handler starts, the dock confirmation form opens and no validation
    ''' or registration runs. Finally clears it on every exit, including the Exit Sub lines and
    ''' exceptions.
    ''' </summary>
    Sub cmdAceptaSurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF_Class As New VariablesRF_Class
        Dim _NumeroConjuntosSurtidos As Integer

        Try
            If Session("cmdAceptaSurtido") = Nothing Then
                Session("cmdAceptaSurtido") = "1"

                If _ValidaForma("frmSeleccionProducto") = True Then
                    If _ValidaDatosSurtido() = True Then
                        If _ValidaCantidades() = True Then
                            ' A taken quantity of 0 closes the task instead of registering stock,
                            ' except for movement type 1. For example, quantity 0 with
                            ' IDTipoMovimiento 2 closes the task, while quantity 0 with type 1
                            ' still goes to _RegistraSurtido.
                            If _DatosSurtir.CantidadTomada = 0 And _DatosSurtir.IDTipoMovimiento <> 1 Then
                                If _CierraTarea() = True Then
                                    ' When the warehouse check is False, the next task starts
                                    ' without testing the label. When it is True, a False label
                                    ' check writes PesoVolumenCompleto as FormaActual and shows
                                    ' the error form.
                                    If ValidaVolumenOPesoBodega() = True Then
                                        If ValidaVolumenOPesoEtiqueta() Then
                                            _SurteOtraTarea()
                                        Else
                                            VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "PesoVolumenCompleto")
                                            ActiveForm = frmError
                                        End If
                                    Else
                                        _SurteOtraTarea()
                                    End If
                                Else
                                    ActiveForm = frmError
                                End If
                                Exit Sub
                            Else
                                If _RegistraSurtido() = True Then
                                    ' Movement type 1 counts picked sets in the user store. With
                                    ' NumeroContenedores 3, successive picks raise
                                    ' NumeroConjuntosSurtidos to 1, 2, then 3. Only the third
                                    ' equals the container count and opens dock confirmation; the
                                    ' others pick another task.
                                    If _DatosSurtir.IDTipoMovimiento = 1 Then
                                        _NumeroConjuntosSurtidos = VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, _
                                                                                                  "NumeroConjuntosSurtidos")
                                        _NumeroConjuntosSurtidos = _NumeroConjuntosSurtidos + 1
                                        VariablesRF_Class.Escribe(Me.User.Identity.Name, "NumeroConjuntosSurtidos", _
                                                                  _NumeroConjuntosSurtidos)

                                        ' A non-numeric NumeroContenedores makes CInt throw, and
                                        ' the Catch below shows that on the error form.
                                        If CInt(VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "NumeroContenedores")) = _
                                            _NumeroConjuntosSurtidos Then
                                            VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
                                            _ActivafrmConfirmacionAnden()
                                        Else
                                            _SurteOtraTarea()
                                        End If


                                    Else
                                        ' Same capacity sequence as the zero-quantity branch
                                        ' above, applied after a registered pick of any movement
                                        ' type other than 1.
                                        If ValidaVolumenOPesoBodega() = True Then
                                            If ValidaVolumenOPesoEtiqueta() Then
                                                _SurteOtraTarea()
                                            Else
                                                VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "PesoVolumenCompleto")
                                                ActiveForm = frmError
                                            End If
                                        Else
                                            _SurteOtraTarea()
                                        End If
                                    End If
                                Else
                                    ActiveForm = frmError
                                End If
                                Exit Sub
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
                _ActivafrmConfirmacionAnden()
            End If

        Catch ex As Exception
            ' Any exception in the chain puts its message on the error label and shows frmError.
            CType(PanelError.Content.FindControl("lblErrorMsg"), Label).Text = ex.Message
            ActiveForm = frmError
        Finally
            VariablesRF_Class = Nothing
            ' Cleared on every exit path so a later click runs the full checks again.
            Session("cmdAceptaSurtido") = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Weighed variant of accepting a pick, with weight-aware quantity checks and an extra-pick
    ''' check, registered through _RegistraSurtidoConPeso. Movement type 1 goes straight to dock
    ''' confirmation without the set counting in cmdAceptaSurtido_Click; other types go to
    ''' _VerificaEstadoTarea. It has no session guard.
    ''' </summary>
    Sub cmdAceptaSurtidoConPeso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class
        If _ValidaForma("frmSeleccionProducto") = True Then
            If _ValidaDatosSurtido() = True Then
                If _ValidaCantidadesConPeso() = True Then
                    If _ValidaSurtidoAdicional() = True Then
                        If _RegistraSurtidoConPeso() = True Then
                            If _DatosSurtir.IDTipoMovimiento = 1 Then
                                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
                                _ActivafrmConfirmacionAnden()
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
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' Releases the location held in the user's warehouse, drops IDUbicacionAnterior and sets
    ''' FormaActual to frmLocalidadInicial before branching. The branch tests the Valor property of
    ''' the same instance after ConfirmaUbicacionSurtido is read. "NO" hands off to
    ''' cmdCancelaUbicacion_Click, which asks whether to leave picking; any other value reopens the
    ''' initial location form.
    ''' </summary>
    Sub cmdCancelaSurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim Mensaje As String

        If _ValidaForma("frmSeleccionProducto") = True Then

            LiberaUbicacion(_VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "IDBodega"), _
                                _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

            _VariablesRF_Class.Elimina(Me.User.Identity.Name, "IDUbicacionAnterior")
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")

            Mensaje = _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "ConfirmaUbicacionSurtido")
            If _VariablesRF_Class.Valor = "NO" Then
                cmdCancelaUbicacion_Click(sender, e)
            Else
                _ActivafrmLocalidadInicial()
            End If
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' FormaAnterior, written by the cancel handlers before frmConfirmaSalirSurtido opens, chooses
    ''' the argument. Leaving from the initial location gives "NO"; leaving from product validation,
    ''' product selection or pallet entry gives "SI". A FormaAnterior value not listed matches no
    ''' Case, and nothing happens.
    ''' </summary>
    Sub cmdAceptaSalirSurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _FormaAnterior As String

        If _ValidaForma("frmConfirmaSalirSurtido") = True Then

            _FormaAnterior = _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "FormaAnterior")

            Select Case _FormaAnterior
                Case "frmLocalidadInicial"
                    _CancelaSurtido("NO")
                Case "frmValidaProducto"
                    _CancelaSurtido("SI")
                Case "frmSeleccionProducto"
                    _CancelaSurtido("SI")
                Case "frmSolicitaPallet"
                    _CancelaSurtido("SI")
            End Select
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' Declines leaving: reopens the form named by FormaAnterior and writes it back as FormaActual,
    ''' so both values again point to the same step. A value not listed does nothing.
    ''' </summary>
    Sub cmdCancelaSalirSurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _FormaAnterior As String

        If _ValidaForma("frmConfirmaSalirSurtido") = True Then
            _FormaAnterior = _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "FormaAnterior")
            Select Case _FormaAnterior
                Case "frmLocalidadInicial"
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                    _ActivafrmLocalidadInicial()
                Case "frmValidaProducto"
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmValidaProducto")
                    _ActivafrmValidaProducto()
                Case "frmSeleccionProducto"
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivafrmSeleccionProducto()

                Case "frmSolicitaPallet"
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaPallet")
                    _ActivafrmSolicitaPallet()
            End Select
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' ValidaProductoRF receives the scanned text and the error label's text. On rejection,
    ''' IDProducto is blanked before the error form. An accepted product with nothing left to pick
    ''' writes the NoHayProductoEnLocalidad marker instead.
    ''' </summary>
    Sub cmdAceptaValProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Label As Label
        Dim _txtValProducto As TextBox
        Dim _VariablesRF_Class As New VariablesRF_Class

        _Label = PanelError.Content.FindControl("lblErrorMsg")
        _txtValProducto = PanelValidaProducto.Content.FindControl("txtValProducto")

        If _ValidaForma("frmValidaProducto") = True Then
            If ValidaProductoRF(Me.User.Identity.Name, _txtValProducto.Text, _Label.Text) = True Then
                If _ExisteProductoSurtir() = True Then
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivafrmSeleccionProducto()
                Else
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                    ActiveForm = frmError
                End If
            Else
                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "IDProducto", "")
                ActiveForm = frmError
            End If

        Else
            ActiveForm = frmError
        End If
        _VariablesRF_Class = Nothing

    End Sub
    ''' <summary>
    ''' Records frmValidaProducto as FormaAnterior, so the exit handlers either cancel with "SI" or
    ''' return to this form.
    ''' </summary>
    Sub cmdCancelaValProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Label As Label
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _ColaTarea_Class As New ColaTarea_Class
        _Label = PanelError.Content.FindControl("lblErrorMsg")


        If _ValidaForma("frmValidaProducto") = True Then
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmValidaProducto")
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirSurtido")

            ActiveForm = frmConfirmaSalirSurtido
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' When _VerificarProducto is True, the product must be scanned next. Otherwise, if product
    ''' remains, _ctColaTarea's picking data chooses the form: box picking with weighing asks for a
    ''' pallet, and any other combination goes to product selection. If no product remains, the
    ''' NoHayProductoEnLocalidad marker is written.
    ''' </summary>
    Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Label As Label
        Dim _txtLocalidadConfirma As TextBox
        Dim _VariablesRF_Class As New VariablesRF_Class

        _Label = PanelError.Content.FindControl("lblErrorMsg")
        _txtLocalidadConfirma = PanelLocalidadInicial.Content.FindControl("txtLocalidadConfirma")
        If _ValidaForma("frmLocalidadInicial") = True Then

            If ValidaUbicacionApartaRF(Me.User.Identity.Name, _txtLocalidadConfirma.Text, _Label.Text) = True Then
                If _VerificarProducto() = True Then
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmValidaProducto")
                    _ActivafrmValidaProducto()
                Else
                    If _ExisteProductoSurtir() = True Then
                        If _ctColaTarea.DatosSurtido.SurtidoConCajas = "SI" Then
                            If _ctColaTarea.DatosSurtido.Pesar = "SI" Then
                                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaPallet")
                                _ActivafrmSolicitaPallet()
                            Else
                                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                                _ActivafrmSeleccionProducto()
                            End If

                        Else
                            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                            _ActivafrmSeleccionProducto()
                        End If
                    Else
                        _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                        ActiveForm = frmError
                    End If
                End If
            Else
                ' A rejected location entered as "-1" also writes the marker, so accepting the
                ' error screen can release the task in cmdErrorAceptar_Click. Any other rejection
                ' just shows the error.
                If _txtLocalidadConfirma.Text = "-1" Then
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayProductoEnLocalidad")
                    ActiveForm = frmError
                Else
                    ActiveForm = frmError
                End If
            End If

        Else
            ActiveForm = frmError
        End If
        _VariablesRF_Class = Nothing

    End Sub
    ''' <summary>
    ''' Same as cancelling product validation, but with frmLocalidadInicial as FormaAnterior, which
    ''' the exit handler later cancels with "NO".
    ''' </summary>
    Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Label As Label
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _ColaTarea_Class As New ColaTarea_Class
        _Label = PanelError.Content.FindControl("lblErrorMsg")


        If _ValidaForma("frmLocalidadInicial") = True Then

            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmLocalidadInicial")
            _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirSurtido")

            ActiveForm = frmConfirmaSalirSurtido
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub

    ''' <summary>
    ''' Once the master label is valid, picking starts at the initial location form.
    ''' </summary>
    Sub cmdAceptaEtiquetaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class


        If _ValidaForma("frmEtiquetaMaestra") = True Then
            If _ValidaEtiqueta() = True Then
                _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmLocalidadInicial")
                _ActivafrmLocalidadInicial()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' The task id is read from the user store. RF equipment is released and the page goes back
    ''' only when LiberaTarea reports no error; otherwise ErrorStr is shown on the error label.
    ''' </summary>
    Sub cmdCancelaEtiquetaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Label As Label
        Dim _VariablesRF_Class As New VariablesRF_Class
        Dim _ColaTarea_Class As New ColaTarea_Class
        _Label = PanelError.Content.FindControl("lblErrorMsg")


        If _ValidaForma("frmEtiquetaMaestra") = True Then
            _DatosSurtir.IDTarea = _VariablesRF_Class.ObtieneValor(Me.User.Identity.Name, "IDTarea")
            _ColaTarea_Class.LiberaTarea(_DatosSurtir.IDTarea)
            If _ColaTarea_Class.Err = False Then
                LiberaEquipoRF(Me.User.Identity.Name)
                _goBack()
            Else
                _Label.Text = _ColaTarea_Class.ErrorStr
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
        _ColaTarea_Class = Nothing

    End Sub
    ''' <summary>
    ''' Station path into picking: the station, then the starting location, must validate before a
    ''' task is fetched. With no task, the NoHayTareas marker is written for the error form.
    ''' </summary>
    Sub cmdAceptaEstacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _txtEstacion As TextBox
        Dim _Label As Label
        Dim _VariablesRF_Class As New VariablesRF_Class

        _txtEstacion = PanelSeleccionEstacion.Content.FindControl("txtEstacion")
        _Label = PanelError.Content.FindControl("lblErrorMsg")


        If _ValidaForma("frmSeleccionEstacion") = True Then
            If ValidaEstacionRF(Me.User.Identity.Name, _txtEstacion.Text, _Label.Text) = True Then
                If ValidaUbicacionInicio() = True Then
                    If _ObtieneTareaSurtir() = True Then
                        _SurteTarea()
                    Else
                        _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayTareas")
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
        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' Releases the RF equipment before returning, unlike the equipment and dock cancels.
    ''' </summary>
    Sub cmdCancelaEstacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If _ValidaForma("frmSeleccionEstacion") = True Then
            LiberaEquipoRF(Me.User.Identity.Name)
            _goBack()

        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' When SurtidoPorEstacionRF is True, the station form comes next and cmdAceptaEstacion_Click
    ''' fetches the task. Otherwise the task is fetched here, with the same NoHayTareas marker when
    ''' none exists.
    ''' </summary>
    Sub cmdAceptaEquipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _txtEquipoID As TextBox
        Dim _Label As Label
        Dim _VariablesRF_Class As New VariablesRF_Class

        _txtEquipoID = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        _Label = PanelError.Content.FindControl("lblErrorMsg")


        If _ValidaForma("frmSeleccionEquipo") = True Then

            If ValidaEquipoApartaRF(Me.User.Identity.Name, _txtEquipoID.Text, _Label.Text) = True Then
                If SurtidoPorEstacionRF(Me.User.Identity.Name) = True Then
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEstacion")
                    _ActivafrmSeleccionEstacion()
                Else
                    If _ObtieneTareaSurtir() = True Then
                        _SurteTarea()
                    Else
                        _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "NoHayTareas")
                        ActiveForm = frmError
                    End If
                End If

            Else
                ActiveForm = frmError
            End If

        Else
            ActiveForm = frmError
        End If
        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' Goes back without releasing the equipment.
    ''' </summary>
    Sub cmdCancelaEquipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSeleccionEquipo") = True Then
            _goBack()

        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' A valid dock with destinations leads to destination selection. Its list command then sets
    ''' SecuenciaCarga and moves on to equipment.
    ''' </summary>
    Sub cmdAceptaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If _ValidaForma("frmSeleccionAnden") = True Then

            If _ValidaAnden() = True Then
                If _HayDestinos() = True Then
                    _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaDestino")
                    _ActivafrmSeleccionaDestino()
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        _VariablesRF_Class = Nothing
    End Sub
    ''' <summary>
    ''' Goes back without releasing equipment or changing FormaActual.
    ''' </summary>
    Sub cmdCancelaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class

        If _ValidaForma("frmSeleccionAnden") = True Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Returns from the change-location form to product selection; no form check is made here.
    ''' </summary>
    Sub cmdCancelaCambioUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF_Class As New VariablesRF_Class


        _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        _ActivafrmSeleccionProducto()
    End Sub
    ''' <summary>
    ''' Opens the change-location form with an empty location box and records it as FormaActual; no
    ''' form check is made first.
    ''' </summary>
    Sub cmdCambiaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim _txtIDUbicacionCambia As TextBox
        Dim _VariablesRF_Class As New VariablesRF_Class

        _txtIDUbicacionCambia = PanelCambiaUbicacion.Content.FindControl("txtIDUbicacionCambia")

        _VariablesRF_Class.Escribe(Me.User.Identity.Name, "FormaActual", "frmCambiaUbicacion")
        _txtIDUbicacionCambia.Text = Nothing

        ActiveForm = frmCambiaUbicacion
    End Sub

End Class
