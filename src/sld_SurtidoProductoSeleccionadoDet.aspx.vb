Imports LORSANIX.Configuracion_Module.Configuracion
Imports LORSANIX.Common_Class
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class sld_SurtidoProductoSeleccionadoDet
    Inherits System.Web.UI.Page

    'Estado del embarque
    Private Enum EstadoEmbarque
        ''' <summary>
        ''' These numbers are compared directly with IDEstadoEmbarque from DetalleEmbarque_Class and
        ''' with the integer in txtIDEstadoEmbarque, so each value must match the state ID the data
        ''' layer stores.
        ''' </summary>
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
    End Enum

    'Estado del surtido
    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum

    'Estado del estado de carga
    Private Enum EstadoCarga
        ''' <summary>
        ''' Compared with DetalleEmbarque_Class.IDEstadoCarga in ValidaEmbarque. Only Cargado (3)
        ''' lets a truck-loading shipment pass validation for closing.
        ''' </summary>
        PorCargar = 1
        EnProceso = 2
        Cargado = 3
    End Enum

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Late-bound call on whatever transaction object the caller holds. Callers use it after any
    ''' failed step so that no partial work from the chain stays in the database.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB)
        TransaccionDB.rollback()
    End Sub

    ''' <summary>
    ''' Commits the shared transaction and reports the result. The commit's own Err flag decides the
    ''' outcome: when it is set, the transaction is rolled back and ErrorStr is shown; otherwise
    ''' True is returned. Callers treat True as the signal to finish the stage and refresh the page.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB) As Boolean
        Dim bProcesa As Object = False

        Try
            ' An exception thrown by the commit is shown here. The Finally block still runs
            ' afterwards and decides the return value from TransaccionDB.Err.
            TransaccionDB.commit()

        Catch ex As Exception
            DisplayError(Me, ex.Message, False)

        Finally
            ' Runs whether or not the commit threw, so the transaction's own error flag, not the
            ' exception, picks between rollback and success.
            If TransaccionDB.Err Then
                Rollback(TransaccionDB)
                DisplayError(Me, TransaccionDB.ErrorStr, False)
            Else
                bProcesa = True
            End If
        End Try


        Return bProcesa
    End Function

    ''' <summary>
    ''' Sends the closed shipment through the default interface as an outbound-document export.
    ''' FinalizaProceso calls it only in the Cerrado case, after the closing transaction has been
    ''' committed.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim oInterfaz As New Interfaz_Class
        oInterfaz.OpcionExportacionEmbarque = InterfazExportacionEmbarque.InterfazExportacionEmbarqueDocumentoSalida

        'Interfaz predeterminada
        oInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, _IDEmbarque, _IDDetalleEmbarque)
    End Sub

    ''' <summary>
    ''' Locks every row on the current grid page after the shipment is closed: the required-quantity
    ''' box in cell 5 becomes read-only and the pick checkbox in the second-to-last column is
    ''' disabled, so no further changes can be submitted.
    ''' </summary>
    Private Sub InhabilitaCantidadRequerida()
        Dim txtCantidadRequerida As TextBox
        Dim ckbSurtir As CheckBox
        Dim lCantidad As Long
        Dim lRegistro As Long

        For lRegistro = 0 To DGDatos.Items.Count - 1
            ' Controls(1) is the text box inside the template cell. The same index is used for the
            ' checkbox below and in RecorreGrid, RecorreSurtido and cmdAceptar, so the column
            ' layout of DGDatos must stay the same for all of them.
            txtCantidadRequerida = CType(DGDatos.Items.Item(lRegistro).Cells(5).Controls(1), TextBox)
            ckbSurtir = CType(DGDatos.Items(lRegistro).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox)

            NoEditable(txtCantidadRequerida)
            ckbSurtir.Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' Updates the page after a stage of the shipment chain and always ends by showing _Mensaje.
    ''' The chain methods call it several times in one request (for example Liberado, then
    ''' SurtidoCargandoListoCierre, then Cerrado), so the user sees the combo and grid reloaded to
    ''' the latest committed state after each stage.
    ''' </summary>
    Private Sub FinalizaProceso(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal iEstadoEmbarque As EstadoEmbarque, ByVal _Mensaje As String)
        Select Case iEstadoEmbarque
            ' State 0 is not an EstadoEmbarque member; this case only reloads the grid without
            ' touching the shipment combo.
            Case 0
                refreshGrid()

            Case EstadoEmbarque.Creado

            Case EstadoEmbarque.Programado
                CargaCombo()
                refreshGrid()

            Case EstadoEmbarque.Liberado
                CargaCombo()
                refreshGrid()

            Case EstadoEmbarque.Surtiendo
                CargaCombo()
                refreshGrid()

            Case EstadoEmbarque.Empacando
                'Procesar embarque

            Case EstadoEmbarque.SurtidoCargandoListoCierre
                CargaCombo()
                refreshGrid()

            ' Closing is the only stage that exports through Interfaz and disables cmdAceptar.
            ' CargaCombo and refreshGrid rebuild the grid rows first, and
            ' InhabilitaCantidadRequerida then locks those freshly bound rows.
            Case EstadoEmbarque.Cerrado
                'Interfaz
                Interfaz(_IDEmbarque, _IDDetalleEmbarque)
                'Inhabilita
                cmdAceptar.Disabled = True

                CargaCombo()
                refreshGrid()

                'caja cantidad requerida
                InhabilitaCantidadRequerida()

        End Select

        ' The message is shown even for Creado and Empacando, which do no other work; with an
        ' empty _Mensaje the dialog still appears.
        DisplayMsg(Me, "Surtido Producto Seleccionado", _Mensaje, False)
    End Sub

    ''' <summary>
    ''' Deletes the link between the equipment in txtIDEquipo and this outbound document, using the
    ''' caller's transaction command so that the delete commits or rolls back together with the
    ''' closing steps. CInt fails if txtIDEquipo is empty, so ObtieneValores must have filled it on
    ''' first load.
    ''' </summary>
    Private Function EquipoDoctoSalida(ByVal _TransaccionDB)
        Dim oEquipoDoctoSalida As New EquipoDoctoSalida_Class
        Dim iIDEquipo As Integer = CInt(txtIDEquipo.Text)
        Dim sIDDocumentoSalida As String = txtDocto.Text.Trim
        Dim bElimina As Boolean = False

        ' Binding Comando to the transaction's cmd is what places the delete inside the shared
        ' transaction rather than running it on its own.
        oEquipoDoctoSalida.Comando = _TransaccionDB.cmd
        oEquipoDoctoSalida.IDEquipo = iIDEquipo
        oEquipoDoctoSalida.IDDocumentoSalida = sIDDocumentoSalida

        'eliminar equipo
        oEquipoDoctoSalida.Elimina()

        If oEquipoDoctoSalida.Err Then
            DisplayError(Me, oEquipoDoctoSalida.ErrorStr, False)
        Else
            bElimina = True
        End If

        Return bElimina
    End Function

    ''' <summary>
    ''' Decides whether the shipment may be closed now. _Mensaje is only written when closing must
    ''' wait, and callers then take the branch that just removes the equipment link.
    ''' </summary>
    Private Function ValidaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _Mensaje As String) As Boolean
        Dim oDetalleEmbarque As New DetalleEmbarque_Class
        Dim bValidaEmbarque As Boolean = False

        oDetalleEmbarque.IDEmbarque = _IDEmbarque
        oDetalleEmbarque.IDDetalleEmbarque = _IDDetalleEmbarque
        'Selecciona proceso
        oDetalleEmbarque.SeleccionaProceso()

        If Not oDetalleEmbarque.Err Then
            ' When no truck loading is configured, the shipment can close as soon as picking is
            ' done, whatever its loading state.
            If oDetalleEmbarque.CargaCamion = "NO" Then
                bValidaEmbarque = True
            Else
                ' With truck loading, closing needs the shipment state to be
                ' SurtidoCargandoListoCierre (6) and the loading state Cargado (3); state 6 with
                ' loading 2, for example, returns False with the "listo para cargarse" message.
                If oDetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre Then
                    If oDetalleEmbarque.IDEstadoCarga = EstadoCarga.Cargado Then
                        bValidaEmbarque = True
                    Else
                        _Mensaje = "Surtido del embarque " & _IDEmbarque & " completado con exito listo para cargarse"
                    End If
                Else
                    _Mensaje = "Surtido del embarque " & _IDEmbarque & " completado con exito listo para cargarse"
                End If
            End If
        Else
            DisplayError(Me, oDetalleEmbarque.ErrorStr, False)
        End If
        oDetalleEmbarque = Nothing


        Return bValidaEmbarque
    End Function

    ''' <summary>
    ''' Closes the shipment through Salida_Class, using the company and role from Session and the
    ''' user from lblUsuario. On success the flags become NO/SI, so this step joins the current
    ''' transaction and marks it as the last step, and the caller then deletes the equipment link
    ''' and commits through Procesa.
    ''' </summary>
    Private Function CierreEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _Mensaje As String) As Boolean
        Dim oSalida As New Salida_Class(Salida_Class.TipoConstructor.CierraEmbarque)
        Dim lIDCompania As Long = CLng(Session("Cia"))
        Dim sUsuario As String = lblUsuario.Text.Trim
        Dim lIDRol As Integer = CInt(Session("Rol"))
        Dim bCSalida As Boolean = False

        'cierra embarque
        oSalida.CierraEmbarque(_IDEmbarque, _IDDetalleEmbarque, lIDCompania, sUsuario, lIDRol, _InicioTransaccion, _FinTransaccion, _TransaccionDB, 0, 0)

        ' On error, the flags and _Mensaje stay unchanged and False is returned, which makes every
        ' caller roll the transaction back.
        If oSalida.Err Then
            DisplayError(Me, oSalida.ErrorStr, False)
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "SI"
            _Mensaje = "Cierre del embarque " & _IDEmbarque & " completado con exito"
            bCSalida = True
        End If
        oSalida = Nothing


        Return bCSalida
    End Function

    ''' <summary>
    ''' Picks the shipment's pending tasks in up to two passes. It counts tasks still to pick; if
    ''' there are none, it returns False. Otherwise it picks, recounts with option B and, if tasks
    ''' remain, picks a second time; if none remain after the first pass, it returns True.
    ''' </summary>
    Private Function SurtidoTareas(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer) As Boolean
        Dim oDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim oSalida As New Salida_Class(Salida_Class.TipoConstructor.SurtidoTareas)
        Dim lIDBodega As Long = CLng(txtBodegaID.Text.Trim)
        Dim iIDAnden As Integer = CInt(txtAndenID.Text.Trim)
        Dim lIDCompania As Long = CLng(txtCompaniaID.Text.Trim)
        Dim sUsuario As String = lblUsuario.Text.Trim
        Dim lIDRol As Integer = CInt(Session("Rol"))
        Dim dCuenta As Double
        Dim bSurtidoTareas As Boolean = False

        oDetalleTareaSurtido.IDEmbarque = _IDEmbarque
        oDetalleTareaSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
        ' The count is returned as a Double, and only its sign is used below: greater than zero
        ' means there is work to pick.
        dCuenta = oDetalleTareaSurtido.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaDetalleTareaPorSurtirPorEmbarque)

        If oDetalleTareaSurtido.Err Then
            DisplayError(Me, oDetalleTareaSurtido.ErrorStr, False)
        Else
            ' Example: 4 pending tasks, first pass succeeds, recount gives 0, so the result is
            ' True. If the recount gives 1, the second pass's return value becomes the result.
            If dCuenta > 0 Then
                'Surtido de tareas
                bSurtidoTareas = oSalida.SurtidoTareas(_IDEmbarque, _IDDetalleEmbarque, lIDBodega, iIDAnden, lIDCompania, sUsuario, lIDRol)
                ' This recount runs even when the first SurtidoTareas call failed; the oSalida.Err
                ' check below still decides first, so a failed first pass returns False.
                dCuenta = oDetalleTareaSurtido.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaDetalleTareaPorSurtirPorEmbarqueB)

                If oSalida.Err Then
                    DisplayError(Me, oSalida.ErrorStr, False)
                    bSurtidoTareas = False
                ElseIf oDetalleTareaSurtido.Err Then
                    DisplayError(Me, oDetalleTareaSurtido.ErrorStr, False)
                Else
                    If dCuenta > 0 Then
                        'Surtido de tareas
                        bSurtidoTareas = oSalida.SurtidoTareas(_IDEmbarque, _IDDetalleEmbarque, lIDBodega, iIDAnden, lIDCompania, sUsuario, lIDRol)

                        If oSalida.Err Then
                            DisplayError(Me, oSalida.ErrorStr, False)
                        End If
                    Else
                        bSurtidoTareas = True
                    End If
                End If
            Else
                ' No pending tasks to pick means this method reports failure, and SurtidoEmbarque
                ' then shows no success message.
                bSurtidoTareas = False
            End If
        End If
        oDetalleTareaSurtido = Nothing
        oSalida = Nothing

        Return bSurtidoTareas
    End Function

    ''' <summary>
    ''' Runs the automatic processor for the shipment. SurtidoEmbarque calls it before task picking
    ''' so that tasks have locations to pick from; its failure stops the picking chain.
    ''' </summary>
    Private Function ProcesadorAutomatico(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim oSalida As New Salida_Class(Salida_Class.TipoConstructor.ProcesadorAutomatico)
        Dim bProcesadorAutomatico As Boolean = False

        'selecciona proceso
        oSalida.ProcesadorAutomatico(_IDEmbarque, _IDDetalleEmbarque)

        If oSalida.Err Then
            DisplayError(Me, oSalida.ErrorStr, False)
        Else
            bProcesadorAutomatico = True
        End If

        Return bProcesadorAutomatico
    End Function

    ''' <summary>
    ''' Reports whether the shipment still has tasks that are not cancelled or finished, and returns
    ''' the total task count through _TotalTareas so that SurtidoEmbarque can tell "nothing left to
    ''' do" apart from "no tasks at all".
    ''' </summary>
    Private Function VerificaSurtido(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _TotalTareas As Integer) As Boolean
        Dim oDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim iTotalTareas As Integer
        Dim iTotalTareasCanTer As Integer
        Dim bValidaSurtido As Boolean = False

        oDetalleTareaSurtido.IDEmbarque = _IDEmbarque
        oDetalleTareaSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
        iTotalTareas = oDetalleTareaSurtido.TotalTareasEmbarque
        _TotalTareas = iTotalTareas
        iTotalTareasCanTer = oDetalleTareaSurtido.TotalTareasEmbarqueCanTer

        ' Example: 5 tasks with 5 cancelled or finished gives False (nothing to pick); 5 with 3
        ' gives True; 0 tasks shows an error and gives False.
        If iTotalTareas > 0 Then
            If iTotalTareas = iTotalTareasCanTer Then
                bValidaSurtido = False
            Else
                bValidaSurtido = True
            End If
        Else
            DisplayError(Me, "No existen tareas para el embarque", False)
        End If

        Return bValidaSurtido
    End Function

    ''' <summary>
    ''' Picking stage of the chain: verify, run the automatic processor, then pick tasks, stopping
    ''' at the first failure. Only the full path sets the success message.
    ''' </summary>
    Private Function SurtidoEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _Mensaje As String) As Boolean
        Dim bSurtidoEmbarque As Boolean = False
        Dim iTotalTareas As Integer

        bSurtidoEmbarque = VerificaSurtido(_IDEmbarque, _IDDetalleEmbarque, iTotalTareas)

        If bSurtidoEmbarque Then
            bSurtidoEmbarque = ProcesadorAutomatico(_IDEmbarque, _IDDetalleEmbarque)

            If bSurtidoEmbarque Then
                bSurtidoEmbarque = SurtidoTareas(_IDEmbarque, _IDDetalleEmbarque)
                If bSurtidoEmbarque Then
                    _Mensaje = "Surtido del embarque " & _IDEmbarque & " completado con exito"
                End If
            End If
        Else
            ' When all tasks are already cancelled or finished, the stage still counts as
            ' successful so that validation and closing can go on; with zero tasks it fails.
            bSurtidoEmbarque = iTotalTareas > 0
        End If


        Return bSurtidoEmbarque
    End Function

    ''' <summary>
    ''' Releases the shipment to the dock in txtAndenID for the warehouse in txtBodegaID. A dock of
    ''' 0 stops the release with "Falta el anden". On success the flags become NO/SI, which makes
    ''' this the step that ends the transaction the caller then commits.
    ''' </summary>
    Private Function LiberacionEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _Mensaje As String) As Boolean
        Dim oSalida As New Salida_Class(Salida_Class.TipoConstructor.LiberaEmbarque)
        Dim lIDBodega As Long = CLng(txtBodegaID.Text.Trim)
        Dim iIDAnden As Integer = SSi(txtAndenID.Text, Nothing, txtAndenID.Text)
        Dim bLEmbarque As Boolean = False

        ' Zero here means no dock was chosen or found, since ObtieneAnden leaves the box unchanged
        ' when no free dock exists.
        If iIDAnden <> 0 Then
            'libera embarque
            oSalida.LiberaEmbarque(_IDEmbarque, _IDDetalleEmbarque, lIDBodega, iIDAnden, _InicioTransaccion, _FinTransaccion, _TransaccionDB, 0, 0)

            If oSalida.Err Then
                DisplayError(Me, oSalida.ErrorStr, False)
            Else
                _InicioTransaccion = "NO"
                _FinTransaccion = "SI"
                _Mensaje = "Liberacion del embarque " & _IDEmbarque & " completado con exito. Falta el surtido del documento"
                bLEmbarque = True
            End If
        Else
            DisplayError(Me, "Falta el anden", False)
        End If
        oSalida = Nothing

        Return bLEmbarque
    End Function

    ''' <summary>
    ''' Handles a shipment already in SurtidoCargandoListoCierre: if it validates, it closes the
    ''' shipment, deletes the equipment link and commits everything in one transaction. Otherwise it
    ''' only deletes the equipment link in a new transaction and shows the message set by
    ''' ValidaEmbarque.
    ''' </summary>
    Private Sub PorCierreEmbarque(ByVal _CierreEmbarque As String)
        Dim sIDEmbarque = ddlIDEmbarque.SelectedValue
        ' Each of the process routines works on detail 1 of the selected shipment;
        ' DetalleEmbarque() reads the same detail number.
        Dim iIDDetalleEmbarque = 1
        Dim sInicioTransaccion As String = "SI"
        Dim sFinTransaccion As String = "NO"
        Dim oTransaccionDB
        Dim sMensaje As String = Nothing

        ' The flags start as SI/NO, and oTransaccionDB holds no object until CierreEmbarque
        ' assigns it through its ByRef parameter.
        If ValidaEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje) Then
            'Procesa cierre de embarque
            If CierreEmbarque(sIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, oTransaccionDB, sMensaje) Then
                If (EquipoDoctoSalida(oTransaccionDB)) Then
                    If Procesa(oTransaccionDB) Then
                        FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Cerrado, sMensaje)
                    Else
                        Rollback(oTransaccionDB)
                    End If
                Else
                    Rollback(oTransaccionDB)
                End If
            Else
                Rollback(oTransaccionDB)
            End If
        Else
            'Elimina equipo
            oTransaccionDB = TipoTransaccionDB("strConnSQL")
            ' This transaction comes from the strConnSQL connection setting rather than from a
            ' Salida_Class step, because no closing work is done on this path.
            If (EquipoDoctoSalida(oTransaccionDB)) Then
                If Procesa(oTransaccionDB) Then
                    FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                Else
                    Rollback(oTransaccionDB)
                End If
            Else
                Rollback(oTransaccionDB)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles a shipment that is Liberado or Surtiendo: picks it if the configuration allows, then
    ''' validates and closes it when closing is enabled. Picking runs outside any transaction; only
    ''' the closing and equipment-link steps share oTransaccionDB.
    ''' </summary>
    Private Sub PorSurtirEmbarque(ByVal _SurtidoEmbarque As String, ByVal _CierreEmbarque As String)
        Dim sIDEmbarque = ddlIDEmbarque.SelectedValue
        Dim iIDDetalleEmbarque = 1
        Dim sInicioTransaccion As String = "SI"
        Dim sFinTransaccion As String = "NO"
        Dim oTransaccionDB
        Dim sMensaje As String = Nothing

        ' The configuration flags are compared with the literal "SI"; any other value, including
        ' Nothing, counts as disabled.
        If _SurtidoEmbarque = "SI" Then
            'surtido embarque
            If SurtidoEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje) Then
                'cierre embarque
                If _CierreEmbarque = "SI" Then
                    'valida embarque
                    If ValidaEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje) Then
                        ' The page is refreshed as ready for closing before the closing
                        ' transaction starts, so the user sees that state even if closing then
                        ' fails.
                        FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                        'Procesa cierre de embarque
                        If CierreEmbarque(sIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, oTransaccionDB, sMensaje) Then
                            If (EquipoDoctoSalida(oTransaccionDB)) Then
                                If Procesa(oTransaccionDB) Then
                                    FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Cerrado, sMensaje)
                                End If
                            Else
                                Rollback(oTransaccionDB)
                            End If
                        Else
                            Rollback(oTransaccionDB)
                        End If
                    Else
                        'Elimina equipo
                        oTransaccionDB = TipoTransaccionDB("strConnSQL")
                        If (EquipoDoctoSalida(oTransaccionDB)) Then
                            If Procesa(oTransaccionDB) Then
                                FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                            End If
                        Else
                            Rollback(oTransaccionDB)
                        End If
                    End If
                Else
                    FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                End If
            Else
                ' Reached when picking failed, including the case where the shipment has no tasks
                ' at all.
                DisplayMsg(Me, "Surtido de documento", "No se realizo el surtido. Falta procesar ubicaciones el procesador automatico", False)
            End If
        Else
            DisplayMsg(Me, "Surtido de documento", "La configuración de surtido tiene el surtido de embarque con un valor de NO", False)
        End If

    End Sub

    ''' <summary>
    ''' Handles a Programado shipment: releases it and commits, then runs the same picking,
    ''' validation and closing chain as PorSurtirEmbarque. Release and close are separate
    ''' transactions, each committed by its own Procesa call.
    ''' </summary>
    Private Sub PorLiberarEmbarque(ByVal _LiberacionEmbarque As String, ByVal _SurtidoEmbarque As String, ByVal _CierreEmbarque As String)
        Dim sIDEmbarque = ddlIDEmbarque.SelectedValue
        Dim iIDDetalleEmbarque = 1
        Dim sInicioTransaccion As String = "SI"
        Dim sFinTransaccion As String = "NO"
        Dim oTransaccionDB
        Dim sMensaje As String = Nothing

        'libera embarque
        If _LiberacionEmbarque = "SI" Then
            ' Release opens the transaction with the initial SI/NO flags; after success it leaves
            ' NO/SI, and Procesa commits it.
            If LiberacionEmbarque(sIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, oTransaccionDB, sMensaje) Then
                If Procesa(oTransaccionDB) Then
                    ' Resetting to SI/NO makes the later CierreEmbarque call start a new
                    ' transaction instead of joining the one already committed.
                    sInicioTransaccion = "SI"
                    sFinTransaccion = "NO"

                    'surtido del embarque
                    If _SurtidoEmbarque = "SI" Then
                        ' Shows the released state before picking begins, because picking can take
                        ' time and may fail on its own.
                        FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Liberado, sMensaje)
                        If SurtidoEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje) Then
                            'cierre del embarque
                            If _CierreEmbarque = "SI" Then
                                'valida embarque
                                If ValidaEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje) Then
                                    FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                                    'Procesa cierre de embarque
                                    If CierreEmbarque(sIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, oTransaccionDB, sMensaje) Then
                                        If (EquipoDoctoSalida(oTransaccionDB)) Then
                                            If Procesa(oTransaccionDB) Then
                                                FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Cerrado, sMensaje)
                                            End If
                                        Else
                                            Rollback(oTransaccionDB)
                                        End If
                                    Else
                                        Rollback(oTransaccionDB)
                                    End If
                                Else
                                    'Elimina equipo
                                    oTransaccionDB = TipoTransaccionDB("strConnSQL")
                                    If (EquipoDoctoSalida(oTransaccionDB)) Then
                                        If Procesa(oTransaccionDB) Then
                                            FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                                        End If
                                    Else
                                        Rollback(oTransaccionDB)
                                    End If
                                End If
                            Else
                                FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                            End If
                        End If
                    Else
                        FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Liberado, sMensaje)
                    End If
                End If
            Else
                ' A failed release is rolled back here; when Procesa itself fails, it has already
                ' rolled back and reported the error.
                Rollback(oTransaccionDB)
            End If
        Else
            DisplayMsg(Me, "Surtido de documento", "La configuración de surtido tiene la liberacion de embarque con un valor de NO", False)
        End If
    End Sub

    ''' <summary>
    ''' Links the outbound document in txtDocto to the new shipment detail inside the open
    ''' transaction. sESelecta is passed as NO. The flags stay NO/NO so that a later step can end
    ''' the transaction.
    ''' </summary>
    Private Function AsignaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim oSalida As New Salida_Class(Salida_Class.TipoConstructor.AsignaEmbarque)
        Dim sIDDocumentoSalida As String = txtDocto.Text.Trim
        Dim lIDCompania As Long = CLng(txtCompaniaID.Text.Trim)
        Dim sESelecta As String = "NO"
        Dim bAEmbarque As Boolean = False

        'asigna documento de salida a detalle de embarque
        oSalida.AsignaEmbarque(sIDDocumentoSalida, lIDCompania, _IDEmbarque, _IDDetalleEmbarque, sESelecta, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If oSalida.Err Then
            DisplayError(Me, oSalida.ErrorStr, False)
        Else
            ' NO/NO means the next step neither starts a new transaction nor closes the current
            ' one.
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            bAEmbarque = True
        End If
        oSalida = Nothing


        Return bAEmbarque
    End Function

    ''' <summary>
    ''' Creates shipment detail _IDDetalleEmbarque inside the transaction opened by Embarque, using
    ''' the warehouse, company, shipment type and destination already loaded into the form, a fixed
    ''' priority of 2 and NO for the two literal flags.
    ''' </summary>
    Private Function DetalleEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim oSalida As New Salida_Class(Salida_Class.TipoConstructor.DetalleEmbarque)
        Dim iIDTipoEmbarque As Integer = CInt(txtIDTipoEmbarque.Text)
        Dim lIDBodega As Long = CLng(txtBodegaID.Text.Trim)
        Dim lIDCompania As Long = CLng(txtCompaniaID.Text.Trim)
        ' Fixed priority for every detail created from this page; no form field feeds it.
        Dim iPrioridadEmbarque As Integer = 2
        Dim sIDDestino As String = txtIDDestino.Text.Trim
        ' The observation is the destination ID, a space, the destination's name from
        ' Destino_Class.readIndex and the observation text, with that text passed through
        ' BuscaEliminaCadena using an apostrophe; Nota1 and Nota2 go through the same call.
        Dim sObservacion As String = sIDDestino & " " & Destino_Class.readIndex(sIDDestino) & BuscaEliminaCadena("'", txtObs.Text.Trim)
        Dim sNota1 As String = BuscaEliminaCadena("'", txtNota1.Text.Trim)
        Dim sNota2 As String = BuscaEliminaCadena("'", txtNota2.Text.Trim)
        Dim bDEmbarque As Boolean = False

        ' The Nothing arguments leave those detail fields unset.
        oSalida.CreaDetalleEmbarque(_IDEmbarque, iIDTipoEmbarque, _IDDetalleEmbarque, lIDBodega, lIDCompania, _InicioTransaccion, _FinTransaccion, _TransaccionDB, iPrioridadEmbarque, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "NO", "NO", sObservacion, sNota1, sNota2)

        If oSalida.Err Then
            DisplayError(Me, oSalida.ErrorStr, False)
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            bDEmbarque = True
        End If
        oSalida = Nothing


        Return bDEmbarque
    End Function

    ''' <summary>
    ''' Creates the shipment header and receives the new shipment ID through _IDEmbarque. This is
    ''' the first step of the build chain, so it gets the caller's SI/NO flags and opens the
    ''' transaction that DetalleEmbarque and AsignaEmbarque then join.
    ''' </summary>
    Private Function Embarque(ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String) As Boolean
        Dim oSalida As New Salida_Class(Salida_Class.TipoConstructor.Embarque)
        Dim lIDBodega As Long = CLng(txtBodegaID.Text.Trim)
        Dim lIDCompania As Long = CLng(txtCompaniaID.Text.Trim)
        Dim iIDTipoEmbarque As Integer = CInt(txtIDTipoEmbarque.Text)
        Dim sIDDestino As String = txtIDDestino.Text.Trim
        Dim sObservacion As String = sIDDestino & " " & Destino_Class.readIndex(sIDDestino) & BuscaEliminaCadena("'", txtObs.Text.Trim)
        Dim bEmbarque As Boolean = False

        'genera embarque
        oSalida.CreaEmbarque(lIDBodega, lIDCompania, iIDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque, Nothing, Nothing, sObservacion, Nothing, Nothing)

        If oSalida.Err Then
            DisplayError(Me, oSalida.ErrorStr, False)
        Else
            ' Leaves the transaction open for the detail and assignment steps that follow.
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            bEmbarque = True
        End If
        oSalida = Nothing


        Return bEmbarque
    End Function

    ''' <summary>
    ''' Builds a shipment for the document in three steps sharing one transaction: header
    ''' (Embarque), detail (DetalleEmbarque), then document assignment (AsignaEmbarque). It stops at
    ''' the first failure, and nothing is committed here; the caller commits or rolls back.
    ''' </summary>
    Private Function ArmadoEmbarque(ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String, ByRef _Mensaje As String) As Boolean
        Dim bArmadoEmbarque As Boolean = False

        bArmadoEmbarque = Embarque(_InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque)

        If bArmadoEmbarque Then
            bArmadoEmbarque = DetalleEmbarque(_IDEmbarque, _IDDetalleEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

            If bArmadoEmbarque Then
                bArmadoEmbarque = AsignaEmbarque(_IDEmbarque, _IDDetalleEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                If bArmadoEmbarque Then
                    _Mensaje = "Armado del documento con el embarque " & _IDEmbarque & " completado con exito"
                End If
            End If
        End If

        Return bArmadoEmbarque
    End Function

    ''' <summary>
    ''' Runs when the document has no shipment yet. It builds one and, depending on the flags,
    ''' releases, picks, validates and closes it. Build and release share one transaction, committed
    ''' once after release (or after build when release is disabled); closing uses a second
    ''' transaction.
    ''' </summary>
    Private Sub PorCrearSurtido(ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String, ByVal _SurtidoEmbarque As String, ByVal _CierreEmbarque As String)
        Dim sIDEmbarque As String = Nothing
        Dim iIDDetalleEmbarque = 1
        Dim sInicioTransaccion As String = "SI"
        Dim sFinTransaccion As String = "NO"
        Dim oTransaccionDB
        Dim sMensaje As String = Nothing

        'Armado del embarque
        If _ArmadoEmbaque = "SI" Then
            ' sIDEmbarque starts as Nothing and is filled by Embarque, so every later step in this
            ' method uses the newly created shipment ID.
            If ArmadoEmbarque(iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, oTransaccionDB, sIDEmbarque, sMensaje) Then
                'libera embarque
                If _LiberacionEmbarque = "SI" Then
                    If LiberacionEmbarque(sIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, oTransaccionDB, sMensaje) Then
                        If Procesa(oTransaccionDB) Then
                            ' Resetting to SI/NO lets the closing step open a fresh transaction
                            ' after the build-and-release transaction has been committed.
                            sInicioTransaccion = "SI"
                            sFinTransaccion = "NO"

                            'surtido del embarque
                            If _SurtidoEmbarque = "SI" Then
                                FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Liberado, sMensaje)
                                If SurtidoEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje) Then
                                    'cierre del embarque
                                    If _CierreEmbarque = "SI" Then
                                        'valida embarque
                                        If ValidaEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje) Then
                                            FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                                            'Procesa cierre de embarque
                                            If CierreEmbarque(sIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, oTransaccionDB, sMensaje) Then
                                                If (EquipoDoctoSalida(oTransaccionDB)) Then
                                                    If Procesa(oTransaccionDB) Then
                                                        FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Cerrado, sMensaje)
                                                    End If
                                                Else
                                                    Rollback(oTransaccionDB)
                                                End If
                                            Else
                                                Rollback(oTransaccionDB)
                                            End If
                                        Else
                                            'Elimina equipo
                                            oTransaccionDB = TipoTransaccionDB("strConnSQL")
                                            If (EquipoDoctoSalida(oTransaccionDB)) Then
                                                If Procesa(oTransaccionDB) Then
                                                    FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                                                End If
                                            Else
                                                Rollback(oTransaccionDB)
                                            End If
                                        End If
                                    Else
                                        FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                                    End If
                                End If
                            Else
                                FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Liberado, sMensaje)
                            End If
                        End If
                    Else
                        Rollback(oTransaccionDB)
                    End If
                Else
                    ' With release disabled, the built shipment is committed on its own and shown
                    ' as Programado; in that state ControlaSalida later sends it to
                    ' PorLiberarEmbarque.
                    If Procesa(oTransaccionDB) Then
                        FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Programado, sMensaje)
                    End If
                End If
            Else
                Rollback(oTransaccionDB)
            End If
        Else
            DisplayMsg(Me, "Surtido de documento", "La configuración de surtido tiene el armado de embarque con un valor de NO", False)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the processing chain from the shipment state. An empty combo means the document has
    ''' no shipment yet, so one is built; otherwise the state loaded into txtIDEstadoEmbarque by
    ''' DetalleEmbarque() decides the chain.
    ''' </summary>
    Private Sub ControlaSalida(ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String, ByVal _SurtidoEmbarque As String, ByVal _CierreEmbarque As String)
        'Control del estado del embarque
        If ddlIDEmbarque.SelectedValue = Nothing Then
            'si nada se ha generado
            PorCrearSurtido(_ArmadoEmbaque, _LiberacionEmbarque, _SurtidoEmbarque, _CierreEmbarque)
        Else
            ' CInt fails if txtIDEstadoEmbarque is empty, so a shipment must have been loaded
            ' through DetalleEmbarque() whenever the combo has a selection. Creado, Empacando and
            ' Cerrado do nothing.
            Select Case CInt(txtIDEstadoEmbarque.Text)
                Case EstadoEmbarque.Creado
                    'No hay nada que hacer
                Case EstadoEmbarque.Programado
                    ' se libera el embarque, surte si es automatico y cierra
                    PorLiberarEmbarque(_LiberacionEmbarque, _SurtidoEmbarque, _CierreEmbarque)
                Case EstadoEmbarque.Liberado
                    'si ya se solicito el embarque, entonces el surtido y el cerrado son los unicos que se ocupan
                    PorSurtirEmbarque(_SurtidoEmbarque, _CierreEmbarque)
                Case EstadoEmbarque.Surtiendo
                    'surtido del embarque
                    PorSurtirEmbarque(_SurtidoEmbarque, _CierreEmbarque)
                Case EstadoEmbarque.Empacando
                    'No handa
                Case EstadoEmbarque.SurtidoCargandoListoCierre
                    PorCierreEmbarque(_CierreEmbarque)
                Case EstadoEmbarque.Cerrado
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads the picking settings for the warehouse, company and outbound type of the document,
    ''' stores the shipment type in txtIDTipoEmbarque for the build steps, and passes the four SI/NO
    ''' stage flags to ControlaSalida. On error, no stage runs.
    ''' </summary>
    Private Sub ConfiguracionSurtido()
        Dim oConfiguracionSurtido As New ConfiguracionSurtido_Class
        Dim lIDBodega As Long = CLng(txtBodegaID.Text.Trim)
        Dim lIDCompania As Long = CLng(txtCompaniaID.Text.Trim)
        Dim iIDTipoSalida As Integer = CInt(txtTipoSalidaID.Text)
        Dim sArmadoEmbarque As String
        Dim sLiberacionEmbarque As String
        Dim sSurtidoEmbarque As String
        Dim sCierreEmbarque As String

        oConfiguracionSurtido.IDBodega = lIDBodega
        oConfiguracionSurtido.IDCompania = lIDCompania
        oConfiguracionSurtido.IDTipoSalida = iIDTipoSalida
        oConfiguracionSurtido.SeleccionaProceso()

        If oConfiguracionSurtido.Err Then
            DisplayError(Me, oConfiguracionSurtido.ErrorStr, False)
        Else
            ' Embarque and DetalleEmbarque read the shipment type from this box, so it must be set
            ' before ControlaSalida runs.
            txtIDTipoEmbarque.Text = oConfiguracionSurtido.IDTipoEmbarque
            sArmadoEmbarque = oConfiguracionSurtido.ArmadoEmbarque
            sLiberacionEmbarque = oConfiguracionSurtido.LiberacionEmbarque
            sSurtidoEmbarque = oConfiguracionSurtido.SurtidoEmbarque
            sCierreEmbarque = oConfiguracionSurtido.CierreEmbarque

            ControlaSalida(sArmadoEmbarque, sLiberacionEmbarque, sSurtidoEmbarque, sCierreEmbarque)
        End If
        oConfiguracionSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Writes the pre-pick quantity of one document detail/subdetail line through the caller's
    ''' transaction command, so all rows of a submission commit together. Returns False after
    ''' showing the error.
    ''' </summary>
    Private Function ModificaDetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDDetalleSalida As Integer, ByVal _IDSubdetalleSalida As Integer, ByVal _CantidadXPresurtir As Double, ByVal _TransaccionDB As Object) As Boolean
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim bModifica As Boolean = False

        ' _TransaccionDB is used late-bound; only its cmd is handed to the data class.
        oDetalleSalida.Comando = _TransaccionDB.cmd
        oDetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
        oDetalleSalida.IDDetalleSalida = _IDDetalleSalida
        oDetalleSalida.IDSubDetalleSalida = _IDSubdetalleSalida
        oDetalleSalida.CantidadXPresurtir = _CantidadXPresurtir
        'modifica detalle salida
        oDetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.CantidadXPresurtir)
        If oDetalleSalida.Err Then
            DisplayError(Me, oDetalleSalida.ErrorStr, False)
        Else
            bModifica = True
        End If
        oDetalleSalida = Nothing


        Return bModifica
    End Function

    ''' <summary>
    ''' Saves the user's picks: for each row on the current grid page it writes the row's base
    ''' quantity when ticked, or 0 when not, all in one transaction. After a successful commit, it
    ''' starts the shipment processing through ConfiguracionSurtido.
    ''' </summary>
    Private Sub RecorreSurtido()
        Dim lTotalRegistros As Long = DGDatos.Items.Count
        Dim lRegistro As Long
        Dim sIDDocumentoSalida As String = txtDocto.Text.Trim
        Dim iIDDetalleSalida As Integer
        Dim iIDSubdetalleSalida As Integer
        Dim dCantidad As Double
        Dim dCantidadXRequerir As Double
        ' One transaction covers every row, so a failure on any row rolls back the rows already
        ' written.
        Dim oTransaccionDB = TipoTransaccionDB("strConnSQL")
        Dim bMdS As Boolean = False
        Dim bProcesa As Boolean

        'recorre datagrid
        For lRegistro = 0 To lTotalRegistros - 1
            'check box
            Dim ckbSurtir As CheckBox = CType(DGDatos.Items(lRegistro).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox)
            ' Cells 0 and 1 hold the detail and subdetail IDs that identify the line to update.
            iIDDetalleSalida = CInt(DGDatos.Items(lRegistro).Cells(0).Text)
            iIDSubDetalleSalida = CInt(DGDatos.Items(lRegistro).Cells(1).Text)
            'cantidad base
            dCantidadXRequerir = CDbl(DGDatos.Items(lRegistro).Cells(4).Text)
            'cantidad requerida
            dCantidad = CDbl(CType(DGDatos.Items(lRegistro).Cells(5).Controls(1), TextBox).Text)

            ' Example: a ticked row with 12 in cell 4 is written as 12 whatever the text box
            ' shows; an unticked row is written as 0.
            If ckbSurtir.Checked Then
                dCantidad = dCantidadXRequerir
            Else
                dCantidad = 0
            End If

            bMdS = ModificaDetalleSalida(sIDDocumentoSalida, iIDDetalleSalida, iIDSubdetalleSalida, dCantidad, oTransaccionDB)

            ' The first failed update ends the loop, and bMdS stays False so that the rollback
            ' below runs.
            If bMdS = False Then
                Exit For
            End If
        Next

        ' With an empty grid the loop never runs, bMdS stays False and the transaction is rolled
        ' back, although cmdAceptar only calls this when at least one row is ticked.
        If bMdS Then
            bProcesa = Procesa(oTransaccionDB)

            If bProcesa Then
                ConfiguracionSurtido()
            End If
        Else
            Rollback(oTransaccionDB)
        End If
    End Sub

    ''' <summary>
    ''' Prepares each bound row after data binding: rows with any quantity already picked are locked
    ''' and shown as ticked, and the required-quantity box is set to base minus pre-picked, locked
    ''' when that is zero.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim lRegistro As Long
        Dim ckbSurtir As CheckBox
        Dim txtCantidadRequerida As TextBox
        Dim dCantidadBase As Double
        Dim dCantidadSurtida As Double
        Dim dCantidadPresurtida As Double

        'recorre datagrid
        For lRegistro = 0 To DGDatos.Items.Count - 1
            txtCantidadRequerida = CType(DGDatos.Items(lRegistro).Cells(5).Controls(1), TextBox)
            ckbSurtir = CType(DGDatos.Items(lRegistro).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox)
            ' Cell 4 is the base quantity, 6 the picked quantity and 7 the pre-picked quantity; an
            ' empty cell renders as "&nbsp;" and is read as 0.
            dCantidadBase = CDbl(DGDatos.Items(lRegistro).Cells(4).Text)

            'cantidad surtida
            If DGDatos.Items(lRegistro).Cells(6).Text = "&nbsp;" Then
                dCantidadSurtida = 0
            Else
                dCantidadSurtida = CDbl(DGDatos.Items(lRegistro).Cells(6).Text)
            End If
            'cantidad surtida inicial
            If dCantidadSurtida > 0 Then
                ' A line that has started picking cannot have its pick changed, so both controls
                ' are locked and the box stays ticked.
                NoEditable(txtCantidadRequerida)
                txtCantidadRequerida.Enabled = False
                ckbSurtir.Enabled = False
                ckbSurtir.Checked = True
            End If

            'cantidad presurtida
            If DGDatos.Items(lRegistro).Cells(7).Text = "&nbsp;" Then
                dCantidadPresurtida = 0
            Else
                dCantidadPresurtida = CDbl(DGDatos.Items(lRegistro).Cells(7).Text)
            End If
            'cantidad requerida
            txtCantidadRequerida.Text = dCantidadBase - dCantidadPresurtida

            ' Example: base 10 and pre-picked 4 show 6 and stay editable; base 10 and pre-picked
            ' 10 show 0 and the line is locked.
            If CDbl(txtCantidadRequerida.Text) = 0 Then
                NoEditable(txtCantidadRequerida)
                txtCantidadRequerida.Enabled = False
                ckbSurtir.Enabled = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stores the document, warehouse and dock for the current user under keys made from this
    ''' page's path plus a field name. ObtieneValores(Boolean) reads them back to restore the dock
    ''' when the same document is reopened.
    ''' </summary>
    Private Sub EscribeValores()
        Dim oVarPC As New VariablesPC_Class

        oVarPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoSalida", txtDocto.Text)
        oVarPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega", txtBodegaID.Text)
        oVarPC.Escribe(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDAnden", txtAndenID.Text)

        If oVarPC.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Loads the document's detail lines with the sort set on _DetalleSalida, binds them to DGDatos
    ''' and, when rows exist, saves the page values and prepares the rows with RecorreGrid.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleSalida As DetalleSalida_Class)
        Dim ds As DataSet

        _DetalleSalida.IDDocumentoSalida = Trim(txtDocto.Text)
        ds = _DetalleSalida.Selecciona()

        If (_DetalleSalida.Err) Then
            'checa error
            DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else
            'Datagrid
            DGDatos.DataSource = ds

            ' DataGrid throws when CurrentPageIndex is past the last page of the new data, so the
            ' retry rebinds from page 0.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Runs after either bind attempt. With no rows, the grid is rebound to Nothing so
                ' that it shows empty rather than stale items.
                If DGDatos.Items.Count > 0 Then
                    'Escribe variables de proceso
                    EscribeValores()
                    RecorreGrid()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebinds with the sort last stored in ViewState, or by document, detail and subdetail
    ''' ascending on a first load. Paging and FinalizaProceso use it so that the user's chosen order
    ''' survives postbacks.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oDetalleSalida As New DetalleSalida_Class

        oDetalleSalida.CampoOrdena = "IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida"
        oDetalleSalida.TipoOrdena = "ASC"
        ' ViewState holds the sort only after refreshGrid(String) has run once in this page's
        ' life.
        If ViewState("CampoOrdena") IsNot Nothing Then
            oDetalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oDetalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'carga grid
        Grid(oDetalleSalida)

        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by the clicked column and toggles direction. lblSort holds the last column sorted
    ''' ascending: the first click sets it and sorts ASC, a second click on the same column clears
    ''' it and sorts DESC, and a third sorts ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oDetalleSalida As New DetalleSalida_Class

        ' These three sort expressions get the DS prefix; any other expression is passed to the
        ' data class unchanged.
        Select Case _CampoOrdena
            Case "IDDetalleSalida"
                oDetalleSalida.CampoOrdena = "DS.IDDetalleSalida"
            Case "IDSubdetalleSalida"
                oDetalleSalida.CampoOrdena = "DS.IDSubdetalleSalida"
            Case "IDProducto"
                oDetalleSalida.CampoOrdena = "DS.IDProducto"
            Case Else
                oDetalleSalida.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oDetalleSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oDetalleSalida.TipoOrdena = "ASC"
        End If
        ' Saving the mapped column and direction lets paging through refreshGrid() keep the same
        ' order.
        ViewState("CampoOrdena") = oDetalleSalida.CampoOrdena
        ViewState("TipoOrdena") = oDetalleSalida.TipoOrdena

        'carga grid
        Grid(oDetalleSalida)

        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Fills Observacion, Nota1 or Nota2 with the configured default value. A default of "NULL"
    ''' clears the box; for example "NULL" first goes into the box and is then replaced by Nothing,
    ''' while "Urgente" stays as it is.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)

        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                txtObs.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                ' The second IIf runs only when the text is "NULL", and in that case the default
                ' is also "NULL", so the box becomes empty.
                If txtObs.Text = "NULL" Then
                    txtObs.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
            Case "Nota1"
                txtNota1.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtNota1.Text = "NULL" Then
                    txtNota1.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
            Case "Nota2"
                txtNota2.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                If txtNota2.Text = "NULL" Then
                    txtNota2.Text = IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes the configured header field editable or read-only through Editable/NoEditable. Campo
    ''' values other than the three names handled here are ignored.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bEditable As Boolean)

        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                If bEditable Then
                    Editable(txtObs)
                Else
                    NoEditable(txtObs)
                End If
            Case "Nota1"
                If bEditable Then
                    Editable(txtNota1)
                Else
                    NoEditable(txtNota1)
                End If
            Case "Nota2"
                If bEditable Then
                    Editable(txtNota2)
                Else
                    NoEditable(txtNota2)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides the label and text box of one configured field together so that they never
    ''' get out of step.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bVisible As Boolean)

        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                lblObservacion.Visible = bVisible
                txtObs.Visible = bVisible
            Case "Nota1"
                lblNota1.Visible = bVisible
                txtNota1.Visible = bVisible
            Case "Nota2"
                lblNota2.Visible = bVisible
                txtNota2.Visible = bVisible
        End Select
    End Sub

    ''' <summary>
    ''' Applies the per-field settings for the DetalleSalida entity, keyed by warehouse, company
    ''' from Session and outbound type. Each row sets visibility, editability and default value for
    ''' one of the header fields. InicializaForma must run first so that txtBodegaID and
    ''' txtTipoSalidaID hold values.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim iCampo As Integer = 0

        oConfiguracionDocumentoSalida.IDBodega = CLng(txtBodegaID.Text)
        oConfiguracionDocumentoSalida.IDCompania = CLng(Session("Cia"))
        oConfiguracionDocumentoSalida.IDTipoSalida = CInt(txtTipoSalidaID.Text)
        ' Only settings for the DetalleSalida entity are read; other entities' rows are not
        ' returned for this page.
        oConfiguracionDocumentoSalida.Entidad = "DetalleSalida"
        ds = oConfiguracionDocumentoSalida.SeleccionaBuscaGeneral()

        If oConfiguracionDocumentoSalida.Err Then
            DisplayError(Me, oConfiguracionDocumentoSalida.ErrorStr, False)
        Else
            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    'lee fila
                    oConfiguracionDocumentoSalida.Campo = CStr(dt.Rows(iCampo).Item("Campo"))
                    oConfiguracionDocumentoSalida.Visible = CStr(dt.Rows(iCampo).Item("Visible"))
                    oConfiguracionDocumentoSalida.Editable = CStr(dt.Rows(iCampo).Item("Editable"))
                    oConfiguracionDocumentoSalida.Modificable = CStr(dt.Rows(iCampo).Item("Modificable"))
                    oConfiguracionDocumentoSalida.ValorDefault = CStr(IIf(dt.Rows(iCampo).IsNull("ValorDefault"), Nothing, dt.Rows(iCampo).Item("ValorDefault")))

                    ' Any Visible value other than "SI" hides the field, and an Editable value of
                    ' anything but "NO" makes it editable.
                    If oConfiguracionDocumentoSalida.Visible = "SI" Then
                        VisibleCamposGrid(oConfiguracionDocumentoSalida, True)
                        If oConfiguracionDocumentoSalida.Editable = "NO" Then
                            EditableCamposGrid(oConfiguracionDocumentoSalida, False)
                        Else
                            EditableCamposGrid(oConfiguracionDocumentoSalida, True)
                        End If
                        ' A null ValorDefault becomes Nothing above, so fields without a default
                        ' keep their current text.
                        If oConfiguracionDocumentoSalida.ValorDefault <> Nothing Then
                            ValorCamposGrid(oConfiguracionDocumentoSalida)
                        End If
                    Else
                        VisibleCamposGrid(oConfiguracionDocumentoSalida, False)
                    End If
                    iCampo += 1
                Next
            End If
        End If

        oConfiguracionDocumentoSalida = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Looks for a free dock for virtual loading in the document's warehouse and company. A nonzero
    ''' result is taken as the dock ID and its description is loaded; zero leaves the dock boxes as
    ''' they are.
    ''' </summary>
    Private Sub ObtieneAnden()
        Dim oAnden As New Anden_Class
        Dim lAnden As Long

        oAnden.IDBodega = CLng(txtBodegaID.Text)
        oAnden.IDCompania = CLng(txtCompaniaID.Text)

        ' The count call with this option returns a dock ID rather than a number of rows, as its
        ' use below shows.
        lAnden = oAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.AndenLibreParaCargaVirtualSP)

        If oAnden.Err Then
            DisplayError(Me, oAnden.ErrorStr, False)
        Else
            If lAnden <> 0 Then
                txtAndenID.Text = lAnden
                txtAndenDesc.Text = Anden_Class.readIndex(CLng(txtBodegaID.Text), CLng(txtAndenID.Text))
            End If
        End If
        oAnden = Nothing
    End Sub

    ''' <summary>
    ''' Restores the dock the user last saved for this page when the saved document matches the one
    ''' shown; otherwise, or when no dock was saved, it looks for a free dock with ObtieneAnden.
    ''' </summary>
    Private Sub ObtieneValores(ByVal bAnden As Boolean)
        Dim oVarPC As New VariablesPC_Class
        Dim sIDDocumentoSalida As String
        Dim lIDBodega As Long

        sIDDocumentoSalida = oVarPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDDocumentoSalida")
        lIDBodega = CLng(oVarPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDBodega"))

        ' Example: saved document equals txtDocto, saved warehouse is nonzero and the saved dock
        ' is empty, so ObtieneAnden runs. With a different saved document, ObtieneAnden runs right
        ' away.
        If sIDDocumentoSalida = txtDocto.Text.Trim Then
            If lIDBodega <> 0 Then
                txtAndenID.Text = oVarPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString & ".IDAnden")
                If txtAndenID.Text <> Nothing Then
                    txtAndenDesc.Text = Anden_Class.readIndex(CLng(txtBodegaID.Text), CLng(txtAndenID.Text))
                Else
                    ObtieneAnden()
                End If
            End If
        Else
            ObtieneAnden()
        End If
        oVarPC = Nothing
    End Sub

    ''' <summary>
    ''' Loads detail 1 of the shipment selected in the combo into the form: detail number, dock and
    ''' shipment state. ControlaSalida reads that state, so this must run whenever the selection
    ''' changes.
    ''' </summary>
    Private Sub DetalleEmbarque()
        Dim oDetalleEmbarque As New DetalleEmbarque_Class
        Dim iIDDetalleEmbarque = 1

        oDetalleEmbarque.IDEmbarque = ddlIDEmbarque.SelectedValue
        oDetalleEmbarque.IDDetalleEmbarque = iIDDetalleEmbarque
        oDetalleEmbarque.SeleccionaProceso()

        If oDetalleEmbarque.Err Then
            DisplayError(Me, oDetalleEmbarque.ErrorStr, False)
        Else
            txtIDDetalleEmbarque.Text = oDetalleEmbarque.IDDetalleEmbarque
            txtAndenID.Text = CInt(SSi(oDetalleEmbarque.IDAnden, Nothing, oDetalleEmbarque.IDAnden))
            ' ControlaSalida converts this text with CInt to pick the processing chain.
            txtIDEstadoEmbarque.Text = oDetalleEmbarque.IDEstadoEmbarque
            If txtAndenID.Text <> Nothing Then
                txtAndenDesc.Text = Anden_Class.readIndex(CLng(txtBodegaID.Text), CLng(txtAndenID.Text))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the shipment combo with the shipments linked to the document. If one is selected, its
    ''' detail and dock are loaded; if not, the dock comes from the saved page values or from a
    ''' free-dock lookup.
    ''' </summary>
    Private Sub CargaCombo()
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim sIDDocumentoSalida As String = txtDocto.Text.Trim

        oDetalleSalida.IDDocumentoSalida = sIDDocumentoSalida
        ' The data class binds the combo directly, so ddlIDEmbarque.SelectedValue reflects its
        ' choice right afterwards.
        oDetalleSalida.CargaEmbarqueComboDB(ddlIDEmbarque)
        If oDetalleSalida.Err Then
            DisplayError(Me, oDetalleSalida.ErrorStr, False)
        Else
            If ddlIDEmbarque.SelectedValue <> Nothing Then
                DetalleEmbarque()
            Else
                ObtieneValores(True)
            End If
        End If
        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Looks up the equipment assigned to the outbound document and shows its ID and name.
    ''' ObtieneValores() uses it when no equipment was stored for the user.
    ''' </summary>
    Private Sub EquipoDoctoSalida()
        Dim oEquipoDoctoSalida As New EquipoDoctoSalida_Class

        oEquipoDoctoSalida.IDDocumentoSalida = txtDocto.Text.Trim
        oEquipoDoctoSalida.SeleccionaProceso(EquipoDoctoSalida_Class.OpcionConsulta.SeleccionaXDoctoSalida)

        If oEquipoDoctoSalida.Err Then
            DisplayError(Me, oEquipoDoctoSalida.ErrorStr, False)
        Else
            txtIDEquipo.Text = oEquipoDoctoSalida.IDEquipo
            txtNombreEquipo.Text = Equipo_Class.readIndex(CInt(txtIDEquipo.Text))
        End If
        oEquipoDoctoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Loads the equipment for the page. It first tries the value stored for the user under a fixed
    ''' page path with an .IDEquipo suffix, not under this page's own path, and falls back to the
    ''' document's assigned equipment when that is empty.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim oVarPC As New VariablesPC_Class

        txtIDEquipo.Text = oVarPC.ObtieneValor(lblUsuario.Text, "/LORSANIX/Salidas/sld_SurtidoProductoSeleccionado.aspx.IDEquipo")

        If txtIDEquipo.Text = Nothing Then
            EquipoDoctoSalida()
        Else
            txtNombreEquipo.Text = Equipo_Class.readIndex(CInt(txtIDEquipo.Text))
        End If
        oVarPC = Nothing
    End Sub

    ''' <summary>
    ''' Builds the header from the IDDocumentoSalida query-string value. The equipment is loaded
    ''' first, then the document's warehouse, company, outbound type and destination. CargaCombo
    ''' runs last because it needs the warehouse and company.
    ''' </summary>
    Private Sub InicializaForma()
        Dim oDocumentoSalida As New DocumentoSalida_Class

        ' Get returns Nothing when the parameter is missing, and Trim then throws, so the page
        ' needs IDDocumentoSalida in its URL.
        txtDocto.Text = Me.Page.Request.QueryString.Get("IDDocumentoSalida").Trim

        'Obtener valores del proceso
        ObtieneValores()

        oDocumentoSalida.IDDocumentoSalida = txtDocto.Text.Trim
        oDocumentoSalida.SeleccionaProceso()

        If oDocumentoSalida.Err Then
            DisplayError(Me, oDocumentoSalida.ErrorStr, False)
        Else
            txtBodegaID.Text = oDocumentoSalida.IDBodega
            txtNombreBodega.Text = oDocumentoSalida.NombreBodega
            txtCompaniaID.Text = oDocumentoSalida.IDCompania
            txtCompaniaDesc.Text = oDocumentoSalida.NombreCompania
            txtTipoSalidaID.Text = oDocumentoSalida.IDTipoSalida
            txtNombreTipoSalida.Text = oDocumentoSalida.NombreTipoSalida
            txtIDDestino.Text = oDocumentoSalida.IDDestino
            txtNombreDestino.Text = oDocumentoSalida.NombreDestino

            ' Runs only when the document loaded, since the shipment, dock and free-dock lookups
            ' all read the warehouse and company boxes filled above.
            CargaCombo()
        End If

        oDocumentoSalida = Nothing
    End Sub

    ''' <summary>
    ''' Checks the user's access with the role from Session and the three fixed numbers passed to
    ''' Seguridad_Class.Valida, and redirects to the invalid-access page when access is denied. On
    ''' postbacks, EliminaCookie runs before the check.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        'revisa permiso
        If oSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 56) = False Then
            ' Response.Redirect with one argument ends the request, so no further page code runs
            ' for a user without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permissions are checked on every request. Form setup runs only on the first load; after
    ''' that, postbacks rely on the controls and ViewState kept from it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'revisa permisos
        ValidaPermisos()
        'revisa si es postback
        If Not Page.IsPostBack Then
            'llena el label con el usuario actual
            lblUsuario.Text = User.Identity.Name

            'Inicializa forma
            InicializaForma()
            ' Must follow InicializaForma, which fills the warehouse and outbound type this method
            ' reads; refreshGrid then needs txtDocto.
            IniciaCamposGrid()
            'carga grid
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Validates the ticked rows before saving: at least one row must be ticked, and the first
    ''' ticked row with a cancellation reason stops the save and is reported with its product and
    ''' reason.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim lTotalRegistros As Long = DGDatos.Items.Count
        Dim lRegistro As Long
        Dim sIDProducto As String
        Dim iIDMotivoCancelacion As Integer
        Dim bRegistro As Boolean = False
        Dim bMotivoCancelacion As Boolean = False

        For lRegistro = 0 To lTotalRegistros - 1
            'check box
            Dim ckbSurtir As CheckBox = CType(DGDatos.Items(lRegistro).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox)
            ' Only ticked rows are checked for a cancellation reason; unticked rows are never
            ' examined.
            If ckbSurtir.Checked Then
                bRegistro = True
                sIDProducto = DGDatos.Items(lRegistro).Cells(2).Text
                ' The last column holds the cancellation reason ID; an empty cell renders as
                ' "&nbsp;" and becomes 0.
                If DGDatos.Items(lRegistro).Cells(DGDatos.Columns.Count - 1).Text = "&nbsp;" Then
                    iIDMotivoCancelacion = 0
                Else
                    iIDMotivoCancelacion = CInt(DGDatos.Items(lRegistro).Cells(DGDatos.Columns.Count - 1).Text)
                End If

                ' Comparing an Integer with Nothing compares it with 0, so this is True only for
                ' rows without a cancellation reason.
                If iIDMotivoCancelacion = Nothing Then
                    bMotivoCancelacion = True
                Else
                    bMotivoCancelacion = False
                End If

                ' Leaving the loop keeps sIDProducto and iIDMotivoCancelacion from the offending
                ' row for the message below.
                If bMotivoCancelacion = False Then
                    Exit For
                End If
            End If
        Next

        ' RecorreSurtido runs only when a row is ticked and no ticked row has a cancellation
        ' reason.
        If bRegistro Then
            If bMotivoCancelacion Then
                'recorre grid
                RecorreSurtido()
            Else
                DisplayMsg(Me, "Surtido Producto Seleccionado", "El detalle de salida del producto " & sIDProducto & " tiene un motivo de cancelacion " & iIDMotivoCancelacion.ToString, False)
            End If
        Else
            DisplayMsg(Me, "Surtido Producto Seleccionado", "Seleccionar al menos un producto", False)
        End If
    End Sub

    ''' <summary>
    ''' The grid is rebound with the stored sort, so RecorreGrid prepares the new page's rows again.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        'refresca grid
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The column's SortExpression goes to refreshGrid(String), which toggles the direction and
    ''' stores it for later paging.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        'Columna ordenada
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Writes a record count into the footer's first two cells while binding.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after the data rows, so Items.Count at this point is the
                ' number of rows on the current page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Saves the dock the user typed so that it can be restored when the same document is reopened,
    ''' then shows its name. CLng fails on non-numeric text in the dock or warehouse box.
    ''' </summary>
    Private Sub txtAndenID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAndenID.TextChanged
        EscribeValores()

        If txtAndenID.Text <> Nothing Then
            txtAndenDesc.Text = Anden_Class.readIndex(CLng(txtBodegaID.Text), CLng(txtAndenID.Text))
        End If
    End Sub

    ''' <summary>
    ''' Reloads the detail, dock and state of the newly selected shipment; ControlaSalida uses that
    ''' state on the next Aceptar.
    ''' </summary>
    Private Sub ddlIDEmbarque_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlIDEmbarque.SelectedIndexChanged
        DetalleEmbarque()
    End Sub
End Class
