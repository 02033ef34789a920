''' <summary>
''' Drives an outbound document through the shipment workflow from one page: stock assignment,
''' shipment creation, release to a dock, picking and closing, each step enabled by a SI/NO setting
''' from the picking configuration. The accept button loads that configuration, and ControlaSalida
''' chooses where to start from whether a shipment is selected in ddlIDEmbarque and from its state
''' in txtIDEstadoEmbarque, so each click resumes from where the shipment stands. Steps that write
''' share one transaction object and two SI/NO flags passed ByRef. Procesa commits at the end of a
''' chain and Rollback undoes it on failure. Page_Load must run InicializaForma first, because later
''' methods read warehouse, company, exit type and destination from the text boxes it fills.
''' </summary>
Public Class sld_SurtidoDocumentoSalidaDet
    Inherits System.Web.UI.Page

#Region "Enumeradores"

    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum

    ''' <summary>
    ''' Cargado has the value 3 that ValidaEmbarque requires of IDEstadoCarga before a shipment that
    ''' loads a truck may close.
    ''' </summary>
    Private Enum EstadoCarga
        PorCargar = 1
        EnProceso = 2
        Cargado = 3
    End Enum

    ''' <summary>
    ''' These values are compared as integers with txtIDEstadoEmbarque in ControlaSalida, and 6 is
    ''' the literal ValidaEmbarque checks for. FinalizaProceso also accepts 0, which is outside this
    ''' enum, to mean that only the grid needs reloading.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
    End Enum

#End Region

#Region "Variables"

#Region "CreaEmbarque"

#End Region

#End Region

#Region " Windows Form Designer generated code "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Procesa_Click"

    ''' <summary>
    ''' Undoes the shared transaction after a failed step. Any exception is swallowed, so a call
    ''' made while the object is still Nothing (the late-bound call throws) has no visible effect.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB As Object)
        Try
            TransaccionDB.rollback()
        Catch EI As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Commits the transaction built up by a chain of steps. The result is decided in Finally from
    ''' TransaccionDB.Err alone: when it is set, the transaction is rolled back and its ErrorStr
    ''' shown. Callers only move on to FinalizaProceso when this returns True.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB As Object) As Boolean
        Procesa = False
        Try
            TransaccionDB.commit()
        Catch EI As Exception
            ' A commit exception is reported here, but the returned value still comes from the Err
            ' check in Finally.
            DisplayError(Me, EI.Message)
        Finally
            If TransaccionDB.Err Then
                Rollback(TransaccionDB)
                DisplayError(Me, TransaccionDB.ErrorStr)
            Else
                Procesa = True
            End If
        End Try
    End Function

#End Region

#Region "InterfazTelnevex"

    ''' <summary>
    ''' Passes the shipment to Interfaz_Class.InterfazPredeterminada with the
    ''' DocumentoSalidaExportacion exchange type. FinalizaProceso calls it only for Cerrado, so it
    ''' runs once after each successful close commit.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim TelnevexLib As New Interfaz_Class

        TelnevexLib.OpcionExportacionEmbarque = 2
        TelnevexLib.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, _IDEmbarque, _IDDetalleEmbarque)
    End Sub

#End Region

#Region "FinalizaProceso"

    ''' <summary>
    ''' Refreshes the page according to the state a chain reached, then always shows _Mensaje, so a
    ''' chain that calls this twice shows two messages. State 0 reloads only the grid, and Creado
    ''' and Empacando reload nothing. The other states reload the shipment dropdown and the grid.
    ''' For Cerrado the export runs before the reload and cmdAceptar is disabled, since
    ''' ControlaSalida has no step for a closed shipment.
    ''' </summary>
    Private Sub FinalizaProceso(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal iEstadoEmbarque As EstadoEmbarque, ByVal _Mensaje As String)
        Select Case iEstadoEmbarque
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

            Case EstadoEmbarque.SurtidoCargandoListoCierre
                CargaCombo()
                refreshGrid()
            Case EstadoEmbarque.Cerrado
                Interfaz(_IDEmbarque, _IDDetalleEmbarque)
                cmdAceptar.Disabled = True
                CargaCombo()
                refreshGrid()
        End Select
        DisplayMsg(Me, "Surtido de documento", _Mensaje)
    End Sub

#End Region

#Region "SurtidoParcial"

#Region "ValidaEmbarque"

    ''' <summary>
    ''' Decides whether a picked shipment may be closed now. A detail whose CargaCamion is NO always
    ''' passes. Otherwise IDEstadoEmbarque must be 6 and IDEstadoCarga must be 3, so state 6 with
    ''' load state 2 fails. On a refusal _Mensaje gets the ready-to-load text, which callers show
    ''' through FinalizaProceso. On a read error _Mensaje is left as it was, so the caller shows the
    ''' earlier step's message.
    ''' </summary>
    Private Function ValidaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _Mensaje As String) As Boolean
        Dim MiEmbarque As New DetalleEmbarque_Class()

        ValidaEmbarque = False

        MiEmbarque.IDEmbarque = _IDEmbarque
        MiEmbarque.IDDetalleEmbarque = _IDDetalleEmbarque
        MiEmbarque.SeleccionaProceso()

        If Not MiEmbarque.Err Then
            If MiEmbarque.CargaCamion = "NO" Then
                ValidaEmbarque = True
            Else
                If MiEmbarque.IDEstadoEmbarque = 6 Then
                    If MiEmbarque.IDEstadoCarga = 3 Then
                        ValidaEmbarque = True
                    Else
                        _Mensaje = "Surtido del embarque " & _IDEmbarque & " completado con exito listo para cargarse"
                    End If
                Else
                    _Mensaje = "Surtido del embarque " & _IDEmbarque & " completado con exito listo para cargarse"
                End If
            End If
        Else
            DisplayError(Me, MiEmbarque.ErrorStr)
        End If
        MiEmbarque = Nothing
    End Function

#End Region

#Region "CierreEmbarque"

    ''' <summary>
    ''' Closes the shipment inside the caller's transaction, with the company and role taken from
    ''' the session and the login from lblUsuario. On success it sets the start flag to NO and the
    ''' end flag to SI and leaves the commit to the caller's Procesa. On failure it shows the error
    ''' and returns False, and the caller calls Rollback.
    ''' </summary>
    Private Function CierreEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _Mensaje As String) As Boolean
        Dim MiSalida As New Salida_Class(Salida_Class.TipoConstructor.CierraEmbarque)
        Dim iIDCompania As Long
        Dim sLogin As String
        Dim iIDRol As Integer

        iIDCompania = CType(Session("Cia"), Long)
        sLogin = Me.lblUsuario.Text.Trim()
        iIDRol = CType(Session("Rol"), Integer)

        CierreEmbarque = False

        MiSalida.CierraEmbarque(_IDEmbarque, CType(_IDDetalleEmbarque, Long), iIDCompania, sLogin, iIDRol, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If Not MiSalida.Err Then
            _InicioTransaccion = "NO"
            _FinTransaccion = "SI"
            _Mensaje = "Cierre del embarque " & _IDEmbarque & " completado con exito"
            CierreEmbarque = True
        Else
            DisplayError(Me, MiSalida.ErrorStr)
        End If
        MiSalida = Nothing
    End Function

#End Region

#Region "SurtidoTareas"

    ''' <summary>
    ''' Returns False when no task is pending at the start. After the first picking pass it counts
    ''' again. If tasks are still pending, a second pass runs, and that pass's result is returned.
    ''' If nothing is left after a first pass without error, it returns True.
    ''' </summary>
    Private Function SurtidoTareas(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer) As Boolean
        Dim MiDetalleTareaSurtido As New DetalleTareaSurtido_Class()
        Dim MiSalida As New Salida_Class(Salida_Class.TipoConstructor.SurtidoTareas)
        Dim iIDBodega As Long
        Dim iIDAnden As Integer
        Dim iIDCompania As Long
        Dim sLogin As String
        Dim iIDRol As Integer
        Dim dCuenta As Double

        ' Warehouse and company come from the boxes filled by InicializaForma. The dock comes from
        ' txtAndenID, which must hold a number for the Integer conversion.
        iIDBodega = Me.txtBodegaID.Text.Trim()
        iIDAnden = CType(Me.txtAndenID.Text.Trim(), Integer)
        iIDCompania = Me.txtCompaniaID.Text.Trim()
        sLogin = Me.lblUsuario.Text.Trim()
        iIDRol = CType(Session("Rol"), Integer)

        SurtidoTareas = False

        MiDetalleTareaSurtido.IDEmbarque = _IDEmbarque
        MiDetalleTareaSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
        ' Counts pending pick tasks for this shipment detail only, because both ids are set on the
        ' counter object first. The same object is reused for the recount after the first pass.
        dCuenta = MiDetalleTareaSurtido.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaDetalleTareaPorSurtirPorEmbarqueB)
        If Not MiDetalleTareaSurtido.Err Then
            If dCuenta > 0 Then
                ' Example: with 6 pending tasks, the first pass leaves 2, the recount sees 2 and a
                ' second pass runs. Had it left 0, the result would be True regardless of this
                ' call's own return value.
                SurtidoTareas = MiSalida.SurtidoTareas(_IDEmbarque, _IDDetalleEmbarque, iIDBodega, iIDAnden, iIDCompania, sLogin, iIDRol)
                ' The recount runs before MiSalida.Err is checked, so it happens even after a
                ' failed pass, although its value is then ignored.
                dCuenta = MiDetalleTareaSurtido.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaDetalleTareaPorSurtirPorEmbarqueB)
                If MiSalida.Err Then
                    DisplayError(Me, MiSalida.ErrorStr)
                    ' An error from the first pass forces False whatever the call returned.
                    SurtidoTareas = False
                ElseIf Not MiDetalleTareaSurtido.Err Then
                    If dCuenta > 0 Then
                        ' Second and last pass. Nothing counts again after it, so its return value
                        ' stands even if tasks remain.
                        SurtidoTareas = MiSalida.SurtidoTareas(_IDEmbarque, _IDDetalleEmbarque, iIDBodega, iIDAnden, iIDCompania, sLogin, iIDRol)
                        If MiSalida.Err Then
                            DisplayError(Me, MiSalida.ErrorStr)
                        End If
                    Else
                        SurtidoTareas = True
                    End If
                Else
                    ' A failed recount leaves the first pass's return value as the result.
                    DisplayError(Me, MiDetalleTareaSurtido.ErrorStr)
                End If
            Else
                SurtidoTareas = False
            End If
        Else
            DisplayError(Me, MiDetalleTareaSurtido.ErrorStr)
        End If

        MiDetalleTareaSurtido = Nothing
        MiSalida = Nothing
    End Function

#End Region

#Region "ProcesadorAutomatico"

    ''' <summary>
    ''' Runs the automatic location processor for the shipment before picking. It has no declared
    ''' return type, so it returns an Object holding a Boolean, which SurtidoEmbarque converts with
    ''' CType. Errors are shown here and give False.
    ''' </summary>
    Private Function ProcesadorAutomatico(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim MiSalida As New Salida_Class(Salida_Class.TipoConstructor.ProcesadorAutomatico)

        ProcesadorAutomatico = False

        MiSalida.ProcesadorAutomatico(_IDEmbarque, _IDDetalleEmbarque)

        If Not MiSalida.Err Then
            ProcesadorAutomatico = True
        Else
            DisplayError(Me, MiSalida.ErrorStr)
        End If
    End Function

#End Region

#Region "VerificaSurtido"

    ''' <summary>
    ''' True only when some tasks are neither cancelled nor finished. Example: 5 tasks with 5
    ''' cancelled or finished gives False, so there is nothing to pick. 5 tasks with 3 done gives
    ''' True. Zero tasks shows an error and gives False. The task count is handed back in
    ''' _TotalTareas.
    ''' </summary>
    Private Function VerificaSurtido(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _TotalTareas As Integer) As Boolean
        Dim MiDetalleTareaSurtido As New DetalleTareaSurtido_Class()
        Dim iTotal As Integer
        Dim iTotalCanceladoTermino As Integer

        VerificaSurtido = False

        MiDetalleTareaSurtido.IDEmbarque = _IDEmbarque
        MiDetalleTareaSurtido.IDDetalleEmbarque = _IDDetalleEmbarque
        iTotal = MiDetalleTareaSurtido.TotalTareasEmbarque()
        ' Handed back before any check, so SurtidoEmbarque can tell zero tasks apart from tasks
        ' that are all cancelled or finished.
        _TotalTareas = iTotal
        ' Queried even when the total is 0. Only the comparison below uses it, and equality means
        ' no task is still open.
        iTotalCanceladoTermino = MiDetalleTareaSurtido.TotalTareasEmbarqueCanTer()
        If iTotal > 0 Then
            If iTotal = iTotalCanceladoTermino Then
                VerificaSurtido = False
            Else
                VerificaSurtido = True
            End If
        Else
            DisplayError(Me, "No existen tareas para el embarque")
        End If
    End Function

#End Region

    ''' <summary>
    ''' Runs the picking chain for one shipment: the open-task check, the automatic processor, then
    ''' the picking passes, each only after the previous one succeeded. None of these steps receive
    ''' the shared transaction object or flags. _Mensaje gets the success text only when all three
    ''' ran. When picking was already complete, _Mensaje stays as the caller passed it.
    ''' </summary>
    Private Function SurtidoEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _Mensaje As String) As Boolean
        Dim iTotalTareas As Integer

        SurtidoEmbarque = False

        SurtidoEmbarque = VerificaSurtido(_IDEmbarque, _IDDetalleEmbarque, iTotalTareas)

        If SurtidoEmbarque Then
            SurtidoEmbarque = CType(ProcesadorAutomatico(_IDEmbarque, _IDDetalleEmbarque), Boolean)
            If SurtidoEmbarque Then
                ' Reached only when the processor succeeded. From here the picking result decides
                ' the whole method.
                SurtidoEmbarque = SurtidoTareas(_IDEmbarque, _IDDetalleEmbarque)
                If SurtidoEmbarque Then
                    _Mensaje = "Surtido del embarque " & _IDEmbarque & " completado con exito"
                End If
            End If
        Else
            ' Nothing left to pick counts as success, so the chain can go on to the close step. A
            ' shipment with no tasks at all (the "no tasks" error) has nothing picked and does not.
            SurtidoEmbarque = iTotalTareas > 0
        End If
    End Function

#End Region

#Region "CierreEmbarque"

#Region "LiberacionEmbarque"

    ''' <summary>
    ''' Releases the shipment to a dock inside the caller's transaction. The warehouse comes from
    ''' txtBodegaID and the dock from txtAndenID, which ObtieneAnden, ObtieneValores or the
    ''' DetalleEmbarque sub fill. A dock value of 0 stops the step with the missing-dock error
    ''' before the release is called. On success the flags become NO and SI, and the message notes
    ''' that picking is still pending.
    ''' </summary>
    Private Function LiberacionEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _Mensaje As String) As Boolean
        Dim MiSalida As New Salida_Class(Salida_Class.TipoConstructor.LiberaEmbarque)
        Dim iIDBodega As Long
        Dim iIDAnden As Integer

        iIDBodega = Me.txtBodegaID.Text.Trim()
        iIDAnden = CType(SSi(Me.txtAndenID.Text, Nothing, Me.txtAndenID.Text), Integer)

        LiberacionEmbarque = False

        If iIDAnden <> 0 Then
            MiSalida.LiberaEmbarque(_IDEmbarque, CType(_IDDetalleEmbarque, Long), iIDBodega, iIDAnden, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

            If Not MiSalida.Err Then
                _InicioTransaccion = "NO"
                _FinTransaccion = "SI"
                _Mensaje = "Liberacion del embarque " & _IDEmbarque & " completado con exito. Falta el surtido del documento"
                LiberacionEmbarque = True
            Else
                DisplayError(Me, MiSalida.ErrorStr)
            End If
        Else
            DisplayError(Me, "Falta el anden")
        End If
        MiSalida = Nothing
    End Function

#End Region

#Region "PorCierreEmbarque"

    ''' <summary>
    ''' Handles a shipment that is already picked. The detail id is always 1, and the start flag is
    ''' a fresh SI. When ValidaEmbarque refuses, the page is refreshed with its ready-to-load
    ''' message instead of closing. When the close fails the transaction is rolled back. When
    ''' Procesa fails it has already rolled back and shown the error, so nothing more happens.
    ''' </summary>
    Private Sub PorCierreEmbarque(ByVal _CierreEmbarque As String)
        Dim svIDEmbarque As Object
        Dim iIDDetalleEmbarque As Integer
        Dim sInicioTransaccion As String
        Dim sFinTransaccion As String
        Dim vTransaccionDB As Object = Nothing
        Dim sMensaje As String = Nothing

        ' ControlaSalida only calls this when the dropdown has a selection.
        svIDEmbarque = Me.ddlIDEmbarque.SelectedValue
        iIDDetalleEmbarque = 1
        sInicioTransaccion = "SI"
        sFinTransaccion = "NO"

        If _CierreEmbarque = "SI" Then
            If ValidaEmbarque(CType(svIDEmbarque, String), iIDDetalleEmbarque, sMensaje) Then
                If CierreEmbarque(svIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, vTransaccionDB, sMensaje) Then
                    If Procesa(vTransaccionDB) Then
                        FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.Cerrado, sMensaje)
                    End If
                Else
                    Rollback(vTransaccionDB)
                End If
            Else
                FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
            End If
        Else
            DisplayMsg(Me, "Surtido de documento", "La configuración de surtido tiene el cierre de embarque con un valor de NO")
        End If
    End Sub

#End Region

#Region "PorSurtirEmbarque"

    ''' <summary>
    ''' Handles a released or picking shipment. When picking succeeds and closing is enabled and
    ''' allowed, FinalizaProceso runs twice. The first call uses SurtidoCargandoListoCierre and
    ''' shows the picking message, because ValidaEmbarque leaves it untouched when it passes. The
    ''' second uses Cerrado after the close commits. A refused validation or a disabled close stops
    ''' at the picked state.
    ''' </summary>
    Private Sub PorSurtirEmbarque(ByVal _SurtidoEmbarque As String, ByVal _CierreEmbarque As String)
        Dim svIDEmbarque As Object
        Dim iIDDetalleEmbarque As Integer
        Dim sInicioTransaccion As String
        Dim sFinTransaccion As String
        Dim vTransaccionDB As Object = Nothing
        Dim sMensaje As String = Nothing

        svIDEmbarque = Me.ddlIDEmbarque.SelectedValue
        iIDDetalleEmbarque = 1
        sInicioTransaccion = "SI"
        sFinTransaccion = "NO"

        If _SurtidoEmbarque = "SI" Then
            If SurtidoEmbarque(CType(svIDEmbarque, String), iIDDetalleEmbarque, sMensaje) Then
                If _CierreEmbarque = "SI" Then
                    If ValidaEmbarque(CType(svIDEmbarque, String), iIDDetalleEmbarque, sMensaje) Then
                        FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                        ' CierreEmbarque overwrites sMensaje, so the Cerrado refresh shows the
                        ' close text instead of the picking text.
                        If CierreEmbarque(svIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, vTransaccionDB, sMensaje) Then
                            If Procesa(vTransaccionDB) Then
                                FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.Cerrado, sMensaje)
                            End If
                        Else
                            Rollback(vTransaccionDB)
                        End If
                    Else
                        FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                    End If
                Else
                    FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                End If
            Else
                ' SurtidoEmbarque returned False, so the shipment has no tasks, or the processor or
                ' the picking passes failed or left work pending.
                DisplayMsg(Me, "Surtido de documento", "No se realizo el surtido. Falta procesar ubicaciones el procesador automatico")
            End If
        Else
            DisplayMsg(Me, "Surtido de documento", "La configuración de surtido tiene el surtido de embarque con un valor de NO")
        End If
    End Sub

#End Region

#Region "PorLiberarEmbarque"

    ''' <summary>
    ''' Handles a programmed shipment: the release is committed before picking starts. It then
    ''' follows the same picking and close path as PorSurtirEmbarque, and each stage shows its own
    ''' message through FinalizaProceso. If SurtidoEmbarque returns False, this branch adds no
    ''' message of its own, and only what the helpers displayed reaches the user.
    ''' </summary>
    Private Sub PorLiberarEmbarque(ByVal _LiberacionEmbarque As String, ByVal _SurtidoEmbarque As String, ByVal _CierreEmbarque As String)
        Dim svIDEmbarque As Object
        Dim iIDDetalleEmbarque As Integer
        Dim sInicioTransaccion As String
        Dim sFinTransaccion As String
        Dim vTransaccionDB As Object = Nothing
        Dim sMensaje As String = Nothing

        svIDEmbarque = Me.ddlIDEmbarque.SelectedValue
        iIDDetalleEmbarque = 1
        sInicioTransaccion = "SI"
        sFinTransaccion = "NO"

        If _LiberacionEmbarque = "SI" Then
            If LiberacionEmbarque(CType(svIDEmbarque, String), iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, vTransaccionDB, sMensaje) Then
                If Procesa(vTransaccionDB) Then
                    ' LiberacionEmbarque left the flags at NO and SI. They are reset so the close
                    ' step receives the same values as a fresh chain.
                    sInicioTransaccion = "SI"
                    sFinTransaccion = "NO"
                    If _SurtidoEmbarque = "SI" Then
                        ' Shows the release message and reloads the dropdown before picking runs,
                        ' so the page reflects the released state even if picking then fails.
                        FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.Liberado, sMensaje)
                        If SurtidoEmbarque(CType(svIDEmbarque, String), iIDDetalleEmbarque, sMensaje) Then
                            If _CierreEmbarque = "SI" Then
                                If ValidaEmbarque(CType(svIDEmbarque, String), iIDDetalleEmbarque, sMensaje) Then
                                    FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                                    If CierreEmbarque(svIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, vTransaccionDB, sMensaje) Then
                                        If Procesa(vTransaccionDB) Then
                                            FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.Cerrado, sMensaje)
                                        End If
                                    Else
                                        Rollback(vTransaccionDB)
                                    End If
                                Else
                                    FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                                End If
                            Else
                                FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                            End If
                        End If
                    Else
                        FinalizaProceso(CType(svIDEmbarque, String), iIDDetalleEmbarque, EstadoEmbarque.Liberado, sMensaje)
                    End If
                End If
            Else
                Rollback(vTransaccionDB)
            End If
        Else
            DisplayMsg(Me, "Surtido de documento", "La configuración de surtido tiene la liberacion de embarque con un valor de NO")
        End If
    End Sub

#End Region

#End Region

#Region "AsignaEmbarque"

    ''' <summary>
    ''' Links the outbound document in txtDocto to the shipment and detail, passing the
    ''' _AsignaExistencias setting along. Both flags are left at NO afterwards, unlike the release
    ''' and close steps, which set the end flag to SI. The commit is left to PorCrearSurtido.
    ''' </summary>
    Private Function AsignaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal _AsignaExistencias As String, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim MiSalida As New Salida_Class(Salida_Class.TipoConstructor.AsignaEmbarque)
        Dim sDocumentoSalida As String
        Dim iIDCompania As Long

        sDocumentoSalida = Me.txtDocto.Text.Trim
        iIDCompania = CType(Me.txtCompaniaID.Text.Trim(), Long)

        AsignaEmbarque = False
        MiSalida.AsignaEmbarque(sDocumentoSalida, iIDCompania, _IDEmbarque, CType(_IDDetalleEmbarque, Long), _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If Not MiSalida.Err Then
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            AsignaEmbarque = True
        Else
            DisplayError(Me, MiSalida.ErrorStr)
        End If
        MiSalida = Nothing
    End Function

#End Region

#Region "DetalleEmbarque"

    ''' <summary>
    ''' Creates the detail line for the shipment just built. Its only caller, ArmadoEmbarque,
    ''' receives 1 for the detail id from PorCrearSurtido. The type comes from txtIDTipoEmbarque,
    ''' which ConfiguracionSurtido writes. The empty arguments leave the callee's optional
    ''' parameters at their defaults.
    ''' </summary>
    Private Function DetalleEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim MiSalida As New Salida_Class(Salida_Class.TipoConstructor.DetalleEmbarque)
        Dim iIDTipoEmbarque As Integer
        Dim iIDBodega As Long
        Dim iIDCompania As Long
        Dim iPrioridad As Integer
        Dim sIDDestino As String
        Dim sObs As String
        Dim sNota1 As String
        Dim sNota2 As String

        iIDTipoEmbarque = CType(Me.txtIDTipoEmbarque.Text, Integer)
        iIDBodega = Me.txtBodegaID.Text.Trim()
        iIDCompania = Me.txtCompaniaID.Text.Trim()

        iPrioridad = 2           ' Prioridad Alta

        sIDDestino = txtIDDestino.Text.Trim

        ' The observation is built from the destination id, a space, the result of
        ' Destino_Class.readIndex for that id, and the observation text passed through
        ' BuscaEliminaCadena with an apostrophe. No separator is added before the observation
        ' text. For example, id D7, readIndex giving Norte and text urgente yield D7 Norteurgente.
        sObs = sIDDestino & " " & Destino_Class.readIndex(sIDDestino) & BuscaEliminaCadena("'", Me.txtObs.Text.Trim)
        sNota1 = BuscaEliminaCadena("'", Me.txtNota1.Text.Trim)
        sNota2 = BuscaEliminaCadena("'", Me.txtNota2.Text.Trim)

        DetalleEmbarque = False

        MiSalida.CreaDetalleEmbarque(_IDEmbarque, iIDTipoEmbarque, CType(_IDDetalleEmbarque, Long), iIDBodega, iIDCompania, _InicioTransaccion, _FinTransaccion, _TransaccionDB, iPrioridad,,,,,,,, "NO", "NO", sObs, sNota1, sNota2)

        If Not MiSalida.Err Then
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            DetalleEmbarque = True
        Else
            DisplayError(Me, MiSalida.ErrorStr)
        End If
        MiSalida = Nothing
    End Function

#End Region

#Region "Embarque"

    ''' <summary>
    ''' Creates the shipment header. It receives the flags as AsignaExistencias left them: NO and NO
    ''' after an actual assignment, or the starting SI and NO when that step did no work.
    ''' _IDEmbarque is passed through to CreaEmbarque, and the detail and assignment steps use
    ''' whatever it holds afterwards.
    ''' </summary>
    Private Function Embarque(ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String) As Boolean
        Dim MiSalida As New Salida_Class(Salida_Class.TipoConstructor.Embarque)
        Dim iIDBodega As Long
        Dim iIDCompania As Long
        Dim iIDTipoEmbarque As Integer
        Dim sIDDestino As String
        Dim sObs As String
        Dim sNota1 As String
        Dim sNota2 As String

        iIDBodega = Me.txtBodegaID.Text.Trim()
        iIDCompania = Me.txtCompaniaID.Text.Trim()

        iIDTipoEmbarque = CType(Me.txtIDTipoEmbarque.Text, Integer)

        sIDDestino = txtIDDestino.Text.Trim

        sObs = sIDDestino & " " & Destino_Class.readIndex(sIDDestino) & BuscaEliminaCadena("'", Me.txtObs.Text.Trim)
        sNota1 = BuscaEliminaCadena("'", Me.txtNota1.Text.Trim)
        sNota2 = BuscaEliminaCadena("'", Me.txtNota2.Text.Trim)

        Embarque = False

        MiSalida.CreaEmbarque(iIDBodega, iIDCompania, iIDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque,,, sObs, sNota1, sNota2)

        If Not MiSalida.Err Then
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            Embarque = True
        Else
            DisplayError(Me, MiSalida.ErrorStr)
        End If
        MiSalida = Nothing
    End Function

#End Region

#Region "ArmadoEmbarque"

    ''' <summary>
    ''' Builds a shipment in three steps: header, detail, then the link to the document. Each step
    ''' starts only if the previous one returned True. The first False is returned and the caller
    ''' calls Rollback. The message is set only after all three succeed.
    ''' </summary>
    Private Function ArmadoEmbarque(ByVal _IDDetalleEmbarque As Integer, ByVal _AsignaExistencias As String, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String, ByRef _Mensaje As String) As Boolean
        ArmadoEmbarque = False

        ArmadoEmbarque = Embarque(_InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque)
        If ArmadoEmbarque Then
            ArmadoEmbarque = DetalleEmbarque(_IDEmbarque, _IDDetalleEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            If ArmadoEmbarque Then
                ArmadoEmbarque = AsignaEmbarque(_IDEmbarque, _IDDetalleEmbarque, _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                If ArmadoEmbarque Then
                    _Mensaje = "Armado del documento con el embarque " & _IDEmbarque & " completado con exito"
                End If
            End If
        End If
    End Function

#End Region

#Region "AsignaExistencias"

    ''' <summary>
    ''' Assigns stock to the whole document, but only when no shipment is selected and the
    ''' DoctosFalAsignacion count for this document, warehouse and company is above 0. With a
    ''' shipment selected or a zero count it returns True without database work, and the flags and
    ''' transaction object stay untouched. That is why PorCrearSurtido checks the object for Nothing
    ''' before committing. _Mensaje is never set here.
    ''' </summary>
    Private Function AsignaExistencias(ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _Mensaje As String) As Boolean
        Dim MiDocumentoSalida As New DocumentoSalida_Class
        Dim MiSalida As New Salida_Class(Salida_Class.TipoConstructor.AsignaExistencias)
        Dim iIDBodega As Long
        Dim iIDCompania As Long
        Dim sIDDocumentoSalida As String
        Dim dCuenta As Double

        iIDBodega = CType(Me.txtBodegaID.Text, Long)
        iIDCompania = CType(Me.txtCompaniaID.Text, Long)
        sIDDocumentoSalida = Me.txtDocto.Text.Trim()

        AsignaExistencias = False

        If Me.ddlIDEmbarque.SelectedValue = Nothing Then
            MiDocumentoSalida.IDBodega = iIDBodega
            MiDocumentoSalida.IDCompania = iIDCompania
            MiDocumentoSalida.IDDocumentoSalida = sIDDocumentoSalida

            dCuenta = MiDocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFalAsignacion)

            If Not MiDocumentoSalida.Err Then
                If dCuenta > 0 Then
                    MiSalida.AsignaExistenciasDocumentoCompleto(sIDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                    If Not MiSalida.Err Then
                        _InicioTransaccion = "NO"
                        _FinTransaccion = "NO"
                        AsignaExistencias = True
                    Else
                        DisplayError(Me, MiSalida.ErrorStr)
                    End If
                Else
                    AsignaExistencias = True
                End If
            Else
                DisplayError(Me, MiDocumentoSalida.ErrorStr)
            End If
        Else
            AsignaExistencias = True
        End If

        MiDocumentoSalida = Nothing
        MiSalida = Nothing
    End Function

#End Region

#Region "PorCrearSurtido"

    ''' <summary>
    ''' Runs the chain for a document that has no shipment yet, with each stage gated by its SI/NO
    ''' setting. Assignment, building and release share one transaction object. It is committed
    ''' after the release, or after the build when release is off. Picking receives no transaction,
    ''' and the close gets reset flags for a new one. A failure before the first commit calls
    ''' Rollback on the shared object.
    ''' </summary>
    Private Sub PorCrearSurtido(ByVal _AsignaExistencias As String, ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String, ByVal _SurtidoEmbarque As String, ByVal _CierreEmbarque As String)
        Dim sIDEmbarque As String = Nothing
        Dim iIDDetalleEmbarque As Integer
        Dim sInicioTransaccion As String
        Dim sFinTransaccion As String
        Dim vTransaccionDB As Object = Nothing
        Dim sMensaje As String = Nothing
        Dim bStatus As Boolean = False
        ' Initialized from 0, so it starts False. It turns True only when assignment was enabled
        ' and succeeded, and it decides what happens when shipment building is off.
        Dim bEstadoEmbarque As Boolean = 0

        iIDDetalleEmbarque = 1
        sInicioTransaccion = "SI"
        sFinTransaccion = "NO"

        If _AsignaExistencias = "SI" Then
            bStatus = AsignaExistencias(sInicioTransaccion, sFinTransaccion, vTransaccionDB, sMensaje)
            If bStatus Then
                bEstadoEmbarque = True
            End If
        Else
            bStatus = True        'Si no hay asignacion no hay ningun problema
        End If

        If bStatus Then
            If _ArmadoEmbaque = "SI" Then
                bStatus = ArmadoEmbarque(iIDDetalleEmbarque, _AsignaExistencias, sInicioTransaccion, sFinTransaccion, vTransaccionDB, sIDEmbarque, sMensaje)
                If bStatus Then
                    If _LiberacionEmbarque = "SI" Then
                        bStatus = LiberacionEmbarque(sIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, vTransaccionDB, sMensaje)
                        If bStatus Then
                            If Procesa(vTransaccionDB) Then
                                sInicioTransaccion = "SI"
                                sFinTransaccion = "NO"
                                If _SurtidoEmbarque = "SI" Then
                                    FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Liberado, sMensaje)
                                    bStatus = SurtidoEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje)
                                    If bStatus Then
                                        If _CierreEmbarque = "SI" Then
                                            bStatus = ValidaEmbarque(sIDEmbarque, iIDDetalleEmbarque, sMensaje)
                                            If bStatus Then
                                                FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
                                                bStatus = CierreEmbarque(sIDEmbarque, iIDDetalleEmbarque, sInicioTransaccion, sFinTransaccion, vTransaccionDB, sMensaje)
                                                If bStatus Then
                                                    If Procesa(vTransaccionDB) Then
                                                        FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Cerrado, sMensaje)
                                                    End If
                                                Else
                                                    Rollback(vTransaccionDB)
                                                End If
                                            Else
                                                FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.SurtidoCargandoListoCierre, sMensaje)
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
                            Rollback(vTransaccionDB)
                        End If
                    Else
                        ' Release is off: the assignment and build are committed, and the page
                        ' shows the Programado state, which ControlaSalida later sends to
                        ' PorLiberarEmbarque.
                        If Procesa(vTransaccionDB) Then
                            FinalizaProceso(sIDEmbarque, iIDDetalleEmbarque, EstadoEmbarque.Programado, sMensaje)
                        End If
                    End If
                Else
                    Rollback(vTransaccionDB)
                End If
            Else
                ' Building is off but assignment ran. The commit happens only when a transaction
                ' object exists, since a zero DoctosFalAsignacion count leaves it Nothing.
                ' FinalizaProceso with state 0 then only reloads the grid, and sMensaje is still
                ' Nothing because assignment sets no message.
                If CType(bEstadoEmbarque, Boolean) Then
                    If vTransaccionDB Is Nothing OrElse Procesa(vTransaccionDB) Then
                        FinalizaProceso(Nothing, 0, 0, sMensaje)
                    End If
                Else
                    DisplayMsg(Me, "Surtido de documento", "La configuración de surtido tiene el armado de embarque con un valor de NO")
                End If
            End If
        Else
            ' Assignment failed, so Rollback is called on whatever transaction object it left.
            Rollback(vTransaccionDB)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Chooses the entry point for the current click. An empty SelectedValue compares equal to
    ''' Nothing, so an unselected dropdown starts the new-shipment chain. Otherwise the state
    ''' written by the DetalleEmbarque sub decides: Programado goes to release, Liberado and
    ''' Surtiendo go to picking, and SurtidoCargandoListoCierre goes to close. Creado, Empacando,
    ''' Cerrado and other values do nothing and show no message. For example, state 4 runs
    ''' PorSurtirEmbarque.
    ''' </summary>
    Private Sub ControlaSalida(ByVal _AsignaExistencias As String, ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String, ByVal _SurtidoEmbarque As String, ByVal _CierreEmbarque As String)
        If Me.ddlIDEmbarque.SelectedValue = Nothing Then
            PorCrearSurtido(_AsignaExistencias, _ArmadoEmbaque, _LiberacionEmbarque, _SurtidoEmbarque, _CierreEmbarque)
        Else
            Select Case CType(Me.txtIDEstadoEmbarque.Text, Integer)
                Case EstadoEmbarque.Creado

                Case EstadoEmbarque.Programado
                    PorLiberarEmbarque(_LiberacionEmbarque, _SurtidoEmbarque, _CierreEmbarque)
                Case EstadoEmbarque.Liberado
                    PorSurtirEmbarque(_SurtidoEmbarque, _CierreEmbarque)
                Case EstadoEmbarque.Surtiendo
                    PorSurtirEmbarque(_SurtidoEmbarque, _CierreEmbarque)
                Case EstadoEmbarque.Empacando

                Case EstadoEmbarque.SurtidoCargandoListoCierre
                    PorCierreEmbarque(_CierreEmbarque)
                Case EstadoEmbarque.Cerrado

            End Select
        End If
    End Sub

#Region "ConfiguracionCompania"

    ''' <summary>
    ''' Reads the company configuration and reports its stock-assignment setting through the ByRef
    ''' flag, which is True only for the text SI. On a read error the flag is left unchanged and
    ''' False is returned.
    ''' </summary>
    Private Function ConfiguracionCompania(ByRef bAsignaExistencias As Boolean) As Boolean
        Dim MiConfiguracionCompania As New ConfiguracionCompania_Class()
        Dim iIDCompania As Long

        iIDCompania = CType(Me.txtCompaniaID.Text.Trim(), Long)

        ConfiguracionCompania = False

        MiConfiguracionCompania.IDCompania = iIDCompania
        MiConfiguracionCompania.SeleccionaProceso()
        If Not MiConfiguracionCompania.Err Then
            ConfiguracionCompania = True
            If MiConfiguracionCompania.AsignaExistencias = "SI" Then
                bAsignaExistencias = True
            Else
                bAsignaExistencias = False
            End If
        Else
            DisplayError(Me, MiConfiguracionCompania.ErrorStr)
        End If

        MiConfiguracionCompania = Nothing
    End Function

#End Region

#Region "ConfiguracionSurtido"

    ''' <summary>
    ''' Handles the accept button. It loads the picking configuration for the document's warehouse,
    ''' company and exit type, then starts the workflow with its five SI/NO settings. On a read
    ''' error nothing runs.
    ''' </summary>
    Private Sub ConfiguracionSurtido()
        Dim MiConfiguracionSurtido As New ConfiguracionSurtido_Class()
        Dim iIDBodega As Long
        Dim iIDCompania As Long
        Dim iIDTipoSalida As Integer
        Dim sAsignaExistencias As String
        Dim sArmadoEmbarque As String
        Dim sLiberacionEmbarque As String
        Dim sSurtidoEmbarque As String
        Dim sCierreEmbarque As String

        iIDBodega = CType(Me.txtBodegaID.Text.Trim(), Long)
        iIDCompania = CType(Me.txtCompaniaID.Text.Trim(), Long)
        iIDTipoSalida = CType(Me.txtTipoSalidaID.Text, Integer)

        MiConfiguracionSurtido.IDBodega = iIDBodega
        MiConfiguracionSurtido.IDCompania = iIDCompania
        MiConfiguracionSurtido.IDTipoSalida = iIDTipoSalida

        MiConfiguracionSurtido.SeleccionaProceso()
        If Not MiConfiguracionSurtido.Err Then
            ' Written before the workflow starts, because Embarque and the DetalleEmbarque
            ' function read the shipment type from this box.
            txtIDTipoEmbarque.Text = CType(MiConfiguracionSurtido.IDTipoEmbarque, String)
            sAsignaExistencias = MiConfiguracionSurtido.AsignaExistencias
            sArmadoEmbarque = MiConfiguracionSurtido.ArmadoEmbarque
            sLiberacionEmbarque = MiConfiguracionSurtido.LiberacionEmbarque
            sSurtidoEmbarque = MiConfiguracionSurtido.SurtidoEmbarque
            sCierreEmbarque = MiConfiguracionSurtido.CierreEmbarque

            ControlaSalida(sAsignaExistencias, sArmadoEmbarque, sLiberacionEmbarque, sSurtidoEmbarque, sCierreEmbarque)
        Else
            DisplayError(Me, MiConfiguracionSurtido.ErrorStr)
        End If
        MiConfiguracionSurtido = Nothing
    End Sub

#End Region

#Region "Grid"

#Region "EscribeValores"

    ''' <summary>
    ''' Saves the document, warehouse and dock per user, under keys made of the page path plus a
    ''' suffix, so ObtieneValores can restore the dock on a later load of the same document. Err is
    ''' checked only once, after all three writes.
    ''' </summary>
    Private Sub EscribeValores()
        Dim MiVariablesPC As New VariablesPC_Class()

        MiVariablesPC.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDDocumentoSalida", Me.txtDocto.Text)
        MiVariablesPC.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega", Me.txtBodegaID.Text)
        MiVariablesPC.Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDAnden", Me.txtAndenID.Text)
        If MiVariablesPC.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Loads the document's detail lines using the sort already set on _DetalleSalida, then binds
    ''' them. If binding throws, for instance when the stored page index is past the last page of
    ''' the new data, it retries from page 0. When rows are bound the page values are saved; when
    ''' there are none the grid is cleared.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleSalida As DetalleSalida_Class)
        Dim dtsDatos As DataSet

        _DetalleSalida.IDDocumentoSalida = Trim(Me.txtDocto.Text)
        dtsDatos = _DetalleSalida.Selecciona()
        If Not _DetalleSalida.Err Then
            Me.DGDatos.DataSource = dtsDatos
            Try
                Me.chkPaginacion.Enabled = True

                DGDatos.DataBind()
            Catch exp As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        Else
            DisplayError(Me, _DetalleSalida.ErrorStr)
        End If
        If Not dtsDatos Is Nothing Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
    End Sub

#Region "Refresh"

    ''' <summary>
    ''' The default order is document, detail and subdetail, ascending. A sort chosen earlier and
    ''' kept in ViewState overrides it, so paging and reloads after a step keep the user's order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleSalida As New DetalleSalida_Class()

        _DetalleSalida.CampoOrdena = "IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida"
        _DetalleSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(_DetalleSalida)
        _DetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. Three column names get the DS. prefix, and any other sort expression
    ''' is used as given. lblSort holds the last column sorted ascending. Clicking it again sorts
    ''' descending and clears lblSort, so a third click is ascending again: IDProducto clicked three
    ''' times gives ASC, DESC, ASC. The choice is stored in ViewState for refreshGrid().
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DetalleSalida As New DetalleSalida_Class()

        Select Case _CampoOrdena
            Case "IDDetalleSalida"
                _DetalleSalida.CampoOrdena = "DS.IDDetalleSalida"
            Case "IDSubdetalleSalida"
                _DetalleSalida.CampoOrdena = "DS.IDSubdetalleSalida"
            Case "IDProducto"
                _DetalleSalida.CampoOrdena = "DS.IDProducto"
            Case Else
                _DetalleSalida.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _DetalleSalida.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _DetalleSalida.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _DetalleSalida.CampoOrdena
        ViewState("TipoOrdena") = _DetalleSalida.TipoOrdena
        Grid(_DetalleSalida)
        _DetalleSalida = Nothing
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Puts the configured default into the field's text box. If the text ends up as the literal
    ''' NULL, it is set again through an IIf that turns NULL into Nothing, which empties the box. A
    ''' default of NULL therefore shows empty, and ABC shows ABC. Observacion and Nota1 reach this
    ''' through an empty Then part, while Nota2 uses a plain If. Unknown field names change nothing.
    ''' </summary>
    Private Sub ValorCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                Me.txtObs.Text = CType(IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault), String)
                If Not Me.txtObs.Text = "NULL" Then
                Else
                    Me.txtObs.Text = CType(IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault), String)
                End If
            Case "Nota1"
                Me.txtNota1.Text = CType(IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault), String)
                If Not Me.txtNota1.Text = "NULL" Then
                Else
                    Me.txtNota1.Text = CType(IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault), String)
                End If
            Case "Nota2"
                Me.txtNota2.Text = CType(IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault), String)
                If Me.txtNota2.Text = "NULL" Then
                    Me.txtNota2.Text = CType(IIf(_ConfiguracionDocumentoSalida.ValorDefault = "NULL", Nothing, _ConfiguracionDocumentoSalida.ValorDefault), String)
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Switches a configured field's text box between editable and read-only through Common_Class.
    ''' Names other than Observacion, Nota1 and Nota2 are ignored.
    ''' </summary>
    Private Sub EditableCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bEditable As Boolean)
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                If bEditable Then
                    Common_Class.Editable(Me.txtObs)
                Else
                    Common_Class.NoEditable(Me.txtObs)
                End If
            Case "Nota1"
                If bEditable Then
                    Common_Class.Editable(Me.txtNota1)
                Else
                    Common_Class.NoEditable(Me.txtNota1)
                End If
            Case "Nota2"
                If bEditable Then
                    Common_Class.Editable(Me.txtNota2)
                Else
                    Common_Class.NoEditable(Me.txtNota2)
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides both the label and the text box of a configured field. Other field names are
    ''' ignored.
    ''' </summary>
    Private Sub VisibleCamposGrid(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class, ByVal bVisible As Boolean)
        Select Case _ConfiguracionDocumentoSalida.Campo
            Case "Observacion"
                Me.lblObservacion.Visible = bVisible
                Me.txtObs.Visible = bVisible
            Case "Nota1"
                Me.lblNota1.Visible = bVisible
                Me.txtNota1.Visible = bVisible
            Case "Nota2"
                Me.lblNota2.Visible = bVisible
                Me.txtNota2.Visible = bVisible
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Applies the DetalleSalida field configuration for this warehouse, session company and exit
    ''' type to the observation and note boxes. For each row, Visible SI shows the field. Editable
    ''' NO then makes it read-only and any other value makes it editable, and a non-empty default is
    ''' written. Any other Visible value hides the field. It needs txtBodegaID and txtTipoSalidaID
    ''' filled, so Page_Load runs it after InicializaForma.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim ConfiguracionDocumentoSalidaLbl As New ConfiguracionDocumentoSalida_Class
        Dim dtsConfiguracionDocumentoSalida As DataSet
        Dim dtbConfiguracionDocumentoSalida As DataTable
        Dim iRegistro As Integer = 0

        ConfiguracionDocumentoSalidaLbl.IDBodega = CType(Me.txtBodegaID.Text, Long)
        ConfiguracionDocumentoSalidaLbl.IDCompania = CType(Session("Cia"), Long)
        ConfiguracionDocumentoSalidaLbl.IDTipoSalida = CType(Me.txtTipoSalidaID.Text, Integer)
        ConfiguracionDocumentoSalidaLbl.Entidad = "DetalleSalida"
        dtsConfiguracionDocumentoSalida = ConfiguracionDocumentoSalidaLbl.SeleccionaBuscaGeneral()
        If Not ConfiguracionDocumentoSalidaLbl.Err Then
            dtbConfiguracionDocumentoSalida = dtsConfiguracionDocumentoSalida.Tables(0)
            If dtbConfiguracionDocumentoSalida.Rows.Count > 0 Then
                ' iRegistro follows the loop position, so each row is read by index instead of
                ' through the loop variable. Both refer to the same row.
                For Each dtrConfiguracionDocumentoSalida As DataRow In dtbConfiguracionDocumentoSalida.Rows
                    ConfiguracionDocumentoSalidaLbl.Campo = CType(dtbConfiguracionDocumentoSalida.Rows.Item(iRegistro).Item("Campo"), String)
                    ConfiguracionDocumentoSalidaLbl.Visible = CType(dtbConfiguracionDocumentoSalida.Rows.Item(iRegistro).Item("Visible"), String)
                    ConfiguracionDocumentoSalidaLbl.Editable = CType(dtbConfiguracionDocumentoSalida.Rows.Item(iRegistro).Item("Editable"), String)
                    ConfiguracionDocumentoSalidaLbl.Modificable = CType(dtbConfiguracionDocumentoSalida.Rows.Item(iRegistro).Item("Modificable"), String)
                    ' A database NULL becomes Nothing. The check below skips Nothing and also an
                    ' empty string, because VB compares Nothing equal to an empty string.
                    ConfiguracionDocumentoSalidaLbl.ValorDefault = CType(IIf(dtbConfiguracionDocumentoSalida.Rows.Item(iRegistro).IsNull("ValorDefault"), Nothing, dtbConfiguracionDocumentoSalida.Rows.Item(iRegistro).Item("ValorDefault")), String)

                    If ConfiguracionDocumentoSalidaLbl.Visible = "SI" Then
                        VisibleCamposGrid(ConfiguracionDocumentoSalidaLbl, True)
                        If ConfiguracionDocumentoSalidaLbl.Editable = "NO" Then
                            EditableCamposGrid(ConfiguracionDocumentoSalidaLbl, False)
                        Else
                            EditableCamposGrid(ConfiguracionDocumentoSalidaLbl, True)
                        End If
                        If ConfiguracionDocumentoSalidaLbl.ValorDefault <> Nothing Then
                            ValorCamposGrid(ConfiguracionDocumentoSalidaLbl)
                        End If
                    Else
                        VisibleCamposGrid(ConfiguracionDocumentoSalidaLbl, False)
                    End If

                    iRegistro = iRegistro + 1
                Next
            End If
        Else
            DisplayError(Me, ConfiguracionDocumentoSalidaLbl.ErrorStr)
        End If
        ConfiguracionDocumentoSalidaLbl = Nothing
        If Not dtsConfiguracionDocumentoSalida Is Nothing Then
            dtsConfiguracionDocumentoSalida.Dispose()
            dtsConfiguracionDocumentoSalida = Nothing
        End If
        If Not dtbConfiguracionDocumentoSalida Is Nothing Then
            dtbConfiguracionDocumentoSalida.Dispose()
            dtbConfiguracionDocumentoSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the dock boxes from the Anden_Class count with option AndenLibreParaCargaVirtualSP,
    ''' whose result is taken as a dock id. A result of 0 leaves both dock boxes as they were. The
    ''' description comes from Anden_Class.readIndex.
    ''' </summary>
    Private Sub ObtieneAnden()
        Dim MiAnden As New Anden_Class
        Dim iIDAnden As Long
        ' Se utiliza el procedimiento que obtiene la anden mas vacia y con prioridad

        MiAnden.IDBodega = CType(Me.txtBodegaID.Text, Long)
        MiAnden.IDCompania = CType(Me.txtCompaniaID.Text, Long)
        iIDAnden = CType(MiAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.AndenLibreParaCargaVirtualSP), Long)
        If Not MiAnden.Err Then
            If iIDAnden <> 0 Then
                Me.txtAndenID.Text = CType(iIDAnden, String)
                Me.txtAndenDesc.Text = Anden_Class.readIndex(Me.txtBodegaID.Text, Me.txtAndenID.Text)
            End If
        Else
            DisplayError(Me, MiAnden.ErrorStr)
        End If
        MiAnden = Nothing
    End Sub

    ''' <summary>
    ''' Restores the dock saved by EscribeValores when the saved document id equals the current one
    ''' and a warehouse was saved. An empty saved dock, or a different saved document, asks
    ''' ObtieneAnden for one. For example, a saved document A while showing B picks a fresh dock.
    ''' CargaCombo calls this only when no shipment is selected.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim vIDDocumentoSalida As String
        Dim iIDBodega As Long
        Dim MiVariablesPC As New VariablesPC_Class()

        vIDDocumentoSalida = CType(MiVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDDocumentoSalida"), String)

        iIDBodega = CType(MiVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega"), Long)

        If vIDDocumentoSalida = Me.txtDocto.Text.Trim Then
            ' A saved warehouse of 0 compares equal to Nothing for a Long, so the restore is
            ' skipped.
            If Not iIDBodega = Nothing Then
                Me.txtAndenID.Text = MiVariablesPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDAnden")
                If Me.txtAndenID.Text <> Nothing Then
                    Me.txtAndenDesc.Text = Anden_Class.readIndex(Me.txtBodegaID.Text, Me.txtAndenID.Text)
                Else
                    ObtieneAnden()
                End If
            Else
                ' Esto no debe existir porque se debe escribir un valor en el almacen
            End If
        Else
            ObtieneAnden()
            ' Esto no debe existir porque se debe escribir un valor por default para continuar
        End If
        MiVariablesPC = Nothing
    End Sub

    ''' <summary>
    ''' Reads detail 1 of the selected shipment and copies its dock and state into the page.
    ''' ControlaSalida branches on txtIDEstadoEmbarque, so this must run whenever the dropdown
    ''' selection changes or the dropdown is reloaded.
    ''' </summary>
    Private Sub DetalleEmbarque()
        Dim MiDetalleEmbarque As New DetalleEmbarque_Class
        Dim iIDDetalleEmbarque As Integer = 1

        MiDetalleEmbarque.IDEmbarque = Me.ddlIDEmbarque.SelectedValue
        MiDetalleEmbarque.IDDetalleEmbarque = iIDDetalleEmbarque
        MiDetalleEmbarque.SeleccionaProceso()
        If Not MiDetalleEmbarque.Err Then
            Me.txtAndenID.Text = CType(SSi(CType(MiDetalleEmbarque.IDAnden, String), Nothing, CType(MiDetalleEmbarque.IDAnden, String)), Integer)
            Me.txtIDEstadoEmbarque.Text = CType(MiDetalleEmbarque.IDEstadoEmbarque(), Integer)
            If Me.txtAndenID.Text <> Nothing Then
                Me.txtAndenDesc.Text = Anden_Class.readIndex(Me.txtBodegaID.Text, Me.txtAndenID.Text)
            End If
        Else
            DisplayError(Me, MiDetalleEmbarque.ErrorStr)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the shipment dropdown for the document. With a shipment selected, the
    ''' DetalleEmbarque sub reads its state and dock. With none, ObtieneValores restores or chooses
    ''' a dock for a new shipment. FinalizaProceso calls this after steps, so the next click sees
    ''' the new state.
    ''' </summary>
    Private Sub CargaCombo()
        Dim MiDetalleSalida As New DetalleSalida_Class
        Dim sIDDocumentoSalida As String

        sIDDocumentoSalida = CType(Me.txtDocto.Text.Trim(), String)

        MiDetalleSalida.IDDocumentoSalida = sIDDocumentoSalida
        MiDetalleSalida.CargaEmbarqueComboDB(Me.ddlIDEmbarque)
        If Not MiDetalleSalida.Err Then
            If Me.ddlIDEmbarque.SelectedValue <> Nothing Then
                DetalleEmbarque()
            Else
                ObtieneValores()

            End If
        Else
            DisplayError(Me, MiDetalleSalida.ErrorStr)
        End If
        MiDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Reads the document id from the IDDocumentoSalida query string and loads the document. It
    ''' fills the warehouse, company, exit type and destination boxes that later steps read, then
    ''' loads the dropdown. On a read error the boxes stay empty and the dropdown is not loaded.
    ''' </summary>
    Private Sub InicializaForma()
        Dim MiDocumentoSalida As New DocumentoSalida_Class()
        Dim sIDDocumentoSalida As String

        sIDDocumentoSalida = Me.Page.Request.QueryString.Get("IDDocumentoSalida").Trim()
        Me.txtDocto.Text = sIDDocumentoSalida

        MiDocumentoSalida.IDDocumentoSalida = Me.txtDocto.Text.Trim()
        MiDocumentoSalida.SeleccionaProceso()
        If Not MiDocumentoSalida.Err Then
            Me.txtBodegaID.Text = CType(MiDocumentoSalida.IDBodega, String)
            Me.txtNombreBodega.Text = MiDocumentoSalida.NombreBodega
            Me.txtCompaniaID.Text = CType(MiDocumentoSalida.IDCompania, String)
            Me.txtCompaniaDesc.Text = MiDocumentoSalida.NombreCompania
            Me.txtTipoSalidaID.Text = CType(MiDocumentoSalida.IDTipoSalida, String)
            Me.txtNombreTipoSalida.Text = MiDocumentoSalida.NombreTipoSalida
            Me.txtIDDestino.Text = MiDocumentoSalida.IDDestino
            Me.txtNombreDestino.Text = MiDocumentoSalida.NombreDestino

            CargaCombo()
        Else
            DisplayError(Me, MiDocumentoSalida.ErrorStr)
        End If
        MiDocumentoSalida = Nothing
    End Sub

#Region "ValidaPermisos"

    ''' <summary>
    ''' On a postback the security cookie is removed before the check. Valida is asked for read
    ''' access with the user name and the session role, and a refusal redirects to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim MiSeguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            MiSeguridad.EliminaCookie(Me.Page)
        End If

        If Not MiSeguridad.Valida(CType(User.Identity.Name, String), CType(Session.Item("Rol"), Integer), Rol_Class.TipoRol.Lectura, 2, 53) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        MiSeguridad = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' The permission check runs on every request. On the first load the user label is set first,
    ''' because the per-user saved values and the close step read it. The form is then filled, the
    ''' field configuration applied and the grid bound, in that order, since each step uses boxes
    ''' the one before it wrote.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            Me.lblUsuario.Text = CType(User.Identity.Name, String)
            InicializaForma()
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Each click runs the configured workflow from the shipment's current state.
        ConfiguracionSurtido()
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Set before refreshGrid so Grid binds the requested page, reusing the saved sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                ' Items holds only the data rows of the current page, so with paging on the footer
                ' count is the number of rows on that page.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Turning paging off shows all rows on one page. The grid is rebound either way.
        If Not Me.chkPaginacion.Checked Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub txtAndenID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAndenID.TextChanged
        ' Saves the typed dock at once so ObtieneValores restores it on a later load of this
        ' document, then refreshes its description unless the box is empty.
        EscribeValores()
        If Me.txtAndenID.Text <> Nothing Then
            Me.txtAndenDesc.Text = Anden_Class.readIndex(Me.txtBodegaID.Text, Me.txtAndenID.Text)
        End If
    End Sub

    Private Sub ddlIDEmbarque_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlIDEmbarque.SelectedIndexChanged
        ' Reloads the state and dock of the newly selected shipment, which decide what the next
        ' accept click does.
        DetalleEmbarque()
    End Sub

End Class
