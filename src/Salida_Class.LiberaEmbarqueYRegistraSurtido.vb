' Private steps for two jobs on a shipment: releasing one shipment detail for picking, and
' validating and recording a picker's pick. The release path runs in a fixed order: dock location
' lookup, detail load and update, consolidated sequence, _Liberacion, AndenLE and
' UnidadTransporteLE, all sharing TransaccionDB.cmd, and each step runs only if the previous one
' left Err false. The pick path chains data checks, quantity checks, the over-pick check, pick
' registration and dock placement in the same all-or-stop style. The shared _Err/_ErrorStr pair
' carries every outcome, so any step can overwrite what an earlier one reported. The ColaTarea
' calls that register picks retry on busy or deadlock messages with ten-second pauses.
Imports Microsoft.VisualBasic
Imports System.Data
Imports LORSANIX.General_Module
Partial Public Class Salida_Class
    Inherits ErrorGenerica_Class

#Region "Métodos privados"

    ''' <summary>
    ''' Calls DetalleSalida's SecuenciaCargaConsolidado update only when the loaded grouping type is
    ''' 1. For any other type it does nothing and leaves _Err as the previous step set it.
    ''' </summary>
    Private Sub _AsignaSecuencia()
        Dim DetalleSalida As DetalleSalida_Class

        DetalleSalida = New DetalleSalida_Class
        ' Uses the open transaction's command, so the sequence update commits or rolls back
        ' together with the rest of the release.
        DetalleSalida.Comando = TransaccionDB.cmd
        DetalleSalida.IDEmbarque = DetalleEmbarque.IDEmbarque
        DetalleSalida.IDDetalleEmbarque = CInt(DetalleEmbarque.IDDetalleEmbarque)
        ' IDTipoAgrupacion is only valid here because _DatosDetalleEmbarqueLE copied it from the
        ' database into Me.DetalleEmbarque earlier in the chain.
        If DetalleEmbarque.IDTipoAgrupacion = 1 Then
            DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.SecuenciaCargaConsolidado)
            If Not DetalleSalida.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DetalleSalida.Err
                _ErrorStr = DetalleSalida.ErrorStr
            End If
        End If
        DetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Writes the requested warehouse, dock and location onto the detail that was just loaded, then
    ''' saves it with Modifica. Every other loaded value stays as stored.
    ''' </summary>
    Private Sub _ModificaDetalleEmbarqueLE(ByVal _DetalleEmbarque As DetalleEmbarque_Class)
        _DetalleEmbarque.IDBodega = DetalleEmbarque.IDBodega
        _DetalleEmbarque.IDAnden = DetalleEmbarque.IDAnden
        _DetalleEmbarque.IDUbicacion = DetalleEmbarque.IDUbicacion
        ' A zero transport type or unit means "keep what is stored". For example, IDTipoTransporte
        ' 0 with a stored value of 3 saves 3, while 5 overwrites it with 5.
        If DetalleEmbarque.IDTipoTransporte <> 0 Then
            _DetalleEmbarque.IDTipoTransporte = DetalleEmbarque.IDTipoTransporte
        End If
        If DetalleEmbarque.IDUnidadTransporte <> 0 Then
            _DetalleEmbarque.IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte
        End If
        ' Called from _DatosDetalleEmbarqueLE on the same transaction command, so this save is
        ' part of the release transaction.
        _DetalleEmbarque.Modifica()
        If Not _DetalleEmbarque.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DetalleEmbarque.Err
            _ErrorStr = _DetalleEmbarque.ErrorStr
        End If
        _DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Loads the stored detail, rejects it if it is already in state 4, and otherwise pulls stored
    ''' values into the request object and saves the requested dock and transport values.
    ''' </summary>
    Private Sub _DatosDetalleEmbarqueLE()
        ' This local hides the DetalleEmbarque field, so the field is reached through Me. below.
        ' Mixing the two up would compare the request with itself.
        Dim DetalleEmbarque As DetalleEmbarque_Class

        DetalleEmbarque = New DetalleEmbarque_Class
        DetalleEmbarque.Comando = TransaccionDB.Cmd
        ' Only the two keys come from the request. Everything else on the local object is filled
        ' by SeleccionaProceso.
        DetalleEmbarque.IDEmbarque = Me.DetalleEmbarque.IDEmbarque
        DetalleEmbarque.IDDetalleEmbarque = Me.DetalleEmbarque.IDDetalleEmbarque
        DetalleEmbarque.SeleccionaProceso()
        If Not DetalleEmbarque.Err Then
            ' This check reads the state just loaded, before the loaded values are copied into
            ' the field below. Only state 4 is rejected.
            If DetalleEmbarque.IDEstadoEmbarque = 4 Then
                _Err = True
                _ErrorStr = "El embarque " & Me.DetalleEmbarque.IDEmbarque & " ya se encuentra surtiendo"
            Else
                _Err = False
                _ErrorStr = Nothing
                ' Copies state, grouping type and sequence type back into the request so later
                ' steps such as _AsignaSecuencia see the stored values.
                Me.DetalleEmbarque.IDEstadoEmbarque = DetalleEmbarque.IDEstadoEmbarque
                Me.DetalleEmbarque.IDTipoAgrupacion = DetalleEmbarque.IDTipoAgrupacion
                Me.DetalleEmbarque.IDTipoSecuenciaCarga = DetalleEmbarque.IDTipoSecuenciaCarga
                ' Keeps the dock and transport unit as stored before _ModificaDetalleEmbarqueLE
                ' overwrites them with the requested ones.
                _IDAnden = DetalleEmbarque.IDAnden
                _IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte
                ' Se modifica el embarque y el detalle del embarque a estado liberado surtido
                _ModificaDetalleEmbarqueLE(DetalleEmbarque)
            End If
        Else
            _Err = DetalleEmbarque.Err
            _ErrorStr = DetalleEmbarque.ErrorStr
        End If
        DetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Finds the location tied to the requested warehouse and dock and stores it in
    ''' DetalleEmbarque.IDUbicacion. It must run before _ModificaDetalleEmbarqueLE, which copies
    ''' that value into the saved detail.
    ''' </summary>
    Private Sub _DatosUbicacionAnden()
        Dim BodegaAnden As UbicacionAnden_Class
        Dim rs As DataSet

        BodegaAnden = New UbicacionAnden_Class
        BodegaAnden.Comando = TransaccionDB.cmd
        BodegaAnden.IDBodega = CInt(DetalleEmbarque.IDBodega)
        BodegaAnden.IDAnden = DetalleEmbarque.IDAnden
        ' The search uses the shared transaction command, so it reads data inside the current
        ' transaction.
        rs = BodegaAnden.SeleccionaBuscaGeneral()
        If Not BodegaAnden.Err Then
            If rs.Tables(0).Rows.Count > 0 Then
                _Err = False
                _ErrorStr = Nothing
                ' When several rows match, only the first row of the UbicacionAnden table is used.
                ' The row count is checked on table 0, so both are expected to be the same table.
                DetalleEmbarque.IDUbicacion = CLng(rs.Tables("UbicacionAnden").Rows(0)("IDUbicacion"))
            Else
                ' An empty result is treated as a configuration error, and the release stops
                ' before any shipment row is modified.
                _Err = True
                _ErrorStr = "Falta ubicacion en la bodega " & DetalleEmbarque.IDBodega.ToString() & ", anden " & DetalleEmbarque.IDAnden.ToString()
            End If
        Else
            _Err = BodegaAnden.Err
            _ErrorStr = BodegaAnden.ErrorStr
        End If
        ' rs is disposed only when the search returned a DataSet.
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        BodegaAnden = Nothing
    End Sub

    ''' <summary>
    ''' Runs the whole release chain, opening the transaction first if this call starts it. Each
    ''' later step runs only when Err is still false, so the first failure skips the rest.
    ''' </summary>
    Private Sub _LiberaEmbarque()

        ' With InicioTransaccion other than "SI", the caller must already have set TransaccionDB,
        ' because every step uses its command.
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        ' Dock location comes first because its result is written into the detail saved by
        ' _DatosDetalleEmbarqueLE.
        _DatosUbicacionAnden()
        If Not Err Then
            ' Se modifica el embarque y el detalle del embarque a estado liberado surtido
            _DatosDetalleEmbarqueLE()
            If Not Err Then
                ' Se asigna la secuencia si el tipo de secuencia es CONSOLIDADO
                _AsignaSecuencia()
                If Not Err Then
                    _Liberacion()
                    If Not Err Then
                        AndenLE()
                        If Not Err Then
                            UnidadTransporteLE()
                        End If
                    End If
                End If
            End If
        End If
        ' When this call ends the transaction, _Procesa runs whatever _Err holds. Otherwise the
        ' transaction stays open for the caller and is rolled back only on error.
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same chain as the parameterless overload, but the steps run only when FinTransaccion is
    ''' "NO". A call with FinTransaccion "SI" only finishes the transaction through _Procesa, so a
    ''' caller can do the work and close the transaction in separate calls.
    ''' </summary>
    Private Sub _LiberaEmbarque(ByVal bTransaccionIntermedia As Boolean)
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        ' If FinTransaccion is neither "NO" nor "SI", no step runs and only a pending _Err
        ' triggers the rollback.
        If FinTransaccion = "NO" Then
            _DatosUbicacionAnden()
            If Not Err Then
                ' Se modifica el embarque y el detalle del embarque a estado liberado surtido
                _DatosDetalleEmbarqueLE()
                If Not Err Then
                    ' Se asigna la secuencia si el tipo de secuencia es CONSOLIDADO
                    _AsignaSecuencia()
                    If Not Err Then
                        _Liberacion()
                        If Not Err Then
                            AndenLE()
                            If Not Err Then
                                UnidadTransporteLE()
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the given semaphore value on the system configuration record with ID 1. It assigns no
    ''' Comando, unlike the release steps that use TransaccionDB.cmd.
    ''' </summary>
    Private Sub CambioSemaforo(ByVal iSemaforo As Salida_Class.Semaforo)
        Dim ConfigSistema As ConfiguracionSistema_Class

        ConfigSistema = New ConfiguracionSistema_Class
        ConfigSistema.IDSistema = 1
        ConfigSistema.SemaforoProcesadorAutomatico = iSemaforo
        ConfigSistema.Modifica(ConfiguracionSistema_Class.TipoModificacion.SemaforoProcesadorAutomatico)
        If Not ConfigSistema.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConfigSistema.Err
            _ErrorStr = ConfigSistema.ErrorStr
        End If
        ConfigSistema = Nothing
    End Sub

    ''' <summary>
    ''' Runs the task processor for the current shipment and detail, turning any exception into _Err
    ''' and the exception message.
    ''' </summary>
    Private Sub EjecutaProcesador()
        Dim ColaTareas As ColaTarea_Class

        ColaTareas = New ColaTarea_Class

        ' InicializaDecimales is called before the processor on every run.
        InicializaDecimales()
        Try

            ' On success, _Err is not reset here, so the caller sees whatever value it had before.
            ColaTareas.ProcesaTareas(DetalleEmbarque.IDEmbarque, DetalleEmbarque.IDDetalleEmbarque)
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the count of detail tasks still to pick for this shipment and detail
    ''' is nonzero. A count error returns False and leaves the counting error in _Err.
    ''' </summary>
    Private Function _ValidaEjecutaProcesadorAutomatico() As Boolean
        Dim DetalleTareaSurtido As DetalleTareaSurtido_Class
        Dim TotalRegistros As Double
        Dim BEjecutaProcesador As Boolean

        DetalleTareaSurtido = New DetalleTareaSurtido_Class
        BEjecutaProcesador = False
        DetalleTareaSurtido.IDEmbarque = DetalleEmbarque.IDEmbarque
        DetalleTareaSurtido.IDDetalleEmbarque = DetalleEmbarque.IDDetalleEmbarque
        ' The count is a Double, so a result of 0 means nothing is pending. For example, 3 pending
        ' rows give True.
        TotalRegistros = DetalleTareaSurtido.CuentaPorCondicion(DetalleTareaSurtido_Class.OpcionCuenta.CuentaDetalleTareaPorSurtirPorEmbarqueB)

        If Not DetalleTareaSurtido.Err Then
            If TotalRegistros = 0 Then
                BEjecutaProcesador = False      ' No hay acciones
            Else
                BEjecutaProcesador = True       ' Si se ejecuta el procesador automatico
            End If
        Else            ' Sucedio un error al contar, no se puede asegurar si hay acciones pendientes
            _Err = DetalleTareaSurtido.Err
            _ErrorStr = DetalleTareaSurtido.ErrorStr
        End If
        DetalleTareaSurtido = Nothing

        Return BEjecutaProcesador
    End Function

    ''' <summary>
    ''' Runs the task processor for this shipment when picking tasks are pending, after setting the
    ''' configuration semaphore to Siga. Up to 60 attempts are made to change the semaphore, with no
    ''' pause between them.
    ''' </summary>
    Private Sub _ProcesadorAutomatico()
        Dim ConfigSistema As ConfiguracionSistema_Class
        Dim Intentos As Integer
        Dim Reintentos As Integer
        Dim ProcesadorEjecutado As Boolean


        ProcesadorEjecutado = False
        Intentos = 0
        ' Reintentos caps the loop. If ConfigSistema reports an error on every attempt, Intentos
        ' reaches 60 and the "only released" error is set.
        Reintentos = 60
        ConfigSistema = New ConfiguracionSistema_Class

        ' Validamos si el procesador se puede ejecutar 
        ProcesadorEjecutado = _ValidaEjecutaProcesadorAutomatico()

        ' The processor runs only when detail tasks are left to pick for this shipment.
        If ProcesadorEjecutado Then
            Do
                ProcesadorEjecutado = False
                ' This is the ConfiguracionSistema_Class method, not the private CambioSemaforo of
                ' this class. The loop continues only while it reports Err.
                ConfigSistema.CambioSemaforo(ConfiguracionSistema_Class.Semaforo.Siga)
                If Not ConfigSistema.Err Then
                    ' Si cambio el semaforo a 0 debe de ejecutar
                    EjecutaProcesador()
                    ' The processor's error is saved first because CambioSemaforo overwrites _Err
                    ' and _ErrorStr. Without this, a processor failure would be lost when the
                    ' semaphore write succeeds.
                    Dim ErrProcesador As Boolean = _Err
                    Dim ErrorStrProcesador As String = _ErrorStr
                    CambioSemaforo(Salida_Class.Semaforo.Siga)
                    If ErrProcesador Then
                        _Err = True
                        _ErrorStr = ErrorStrProcesador
                    End If
                    ProcesadorEjecutado = True
                    Exit Do
                End If
                ' Reached only when the semaphore change failed, so each retry calls
                ' CambioSemaforo again on the same ConfigSistema object.
                Intentos += 1
            Loop While Intentos < Reintentos
            If Not ProcesadorEjecutado Then
                _Err = True
                _ErrorStr = "No se pudo ejecutar el procesador automático. Intente más tarde. El embarque solo está liberado"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts RF variables for this user named IDEmbarque whose value is this shipment. Zero lets
    ''' the dock move go ahead, and any other count is an error naming the user.
    ''' </summary>
    Private Sub _ValidaLlevaAnden(ByVal _IDUsuario As String, ByVal _IDEmbarque As String)
        Dim VariableRF As VariablesRF_Class
        Dim CantidadUsuariosFirmados As Long

        VariableRF = New VariablesRF_Class
        VariableRF.IDUsuario = _IDUsuario
        VariableRF.NombreVariable = "IDEmbarque"
        VariableRF.Valor = _IDEmbarque
        ' The count comes back as a number and is converted with CLng. A failed count sets _Err
        ' even if VariableRF.Err alone would carry it.
        CantidadUsuariosFirmados = CLng(VariableRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorLlave))
        If Not VariableRF.Err Then
            If CantidadUsuariosFirmados = 0 Then
                ' Llevar producto a anden
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El usuario " & _IDUsuario & " se encuentra firmado en el surtido del embarque " & _IDEmbarque
            End If
        Else
            _Err = True
            _ErrorStr = VariableRF.ErrorStr
        End If
        VariableRF = Nothing
    End Sub

    ''' <summary>
    ''' Sends the pallets waiting to be placed at the dock for one master label, calling
    ''' UbicaSurtidoEnAnden once per user and equipment pair. It stops at the first validation or
    ''' placement error.
    ''' </summary>
    Private Sub _LlevaAnden(ByVal _DatosSurtir As DatosSurtir_Class)
        Dim RegistroSurtido As RegistroSurtido_Class
        Dim ColaTarea As ColaTarea_Class
        Dim rs As DataSet
        Dim Tabla As DataTable
        Dim IDUsuario As String
        Dim IDEquipo As Integer
        Dim Indice As Integer
        Dim i As Integer
        Dim IDBodega As Long
        Dim EtiquetaMaestra As String

        Indice = 0

        IDBodega = _DatosSurtir.IDBodega
        EtiquetaMaestra = _DatosSurtir.EtiquetaMaestra
        RegistroSurtido = New RegistroSurtido_Class
        ColaTarea = New ColaTarea_Class
        RegistroSurtido.EtiquetaMaestra = EtiquetaMaestra
        ' Sorting by user then equipment groups each pair's rows together, so comparing with the
        ' previous row finds each new pair. For example, rows (A,1),(A,1),(B,2) give two placement
        ' calls.
        RegistroSurtido.CampoOrdena = "IDUsuario, IDEquipo"
        RegistroSurtido.TipoOrdena = "ASC"
        rs = RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)
        If Not RegistroSurtido.Err Then
            Tabla = rs.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' Se envia usuario, equipo con tarima del grupo
                For Each dr As DataRow In Tabla.Rows
                    Dim IDUsuarioT As String = CStr(Tabla.Rows(Indice)("IDUsuario"))
                    Dim IDEquipoT As Integer = CInt(Tabla.Rows(Indice)("IDEquipo"))
                    Dim IDUbicacionDestino As Long = CLng(Tabla.Rows(Indice)("IDUbicacionDestino"))
                    Dim IDAnden As Integer = CInt(Tabla.Rows(Indice)("IDAnden"))
                    Dim IDEmbarque As String = CStr(Tabla.Rows(Indice)("IDEmbarque"))
                    ' IDUsuario and IDEquipo hold the last pair handled, so rows that repeat it
                    ' are skipped.
                    If IDUsuarioT <> IDUsuario Or IDEquipoT <> IDEquipo Then
                        _ValidaLlevaAnden(IDUsuarioT, IDEmbarque)       ' Validar que el embarque se haya liberado y lleva andén con ese usuario
                        If Not _Err Then
                            ColaTarea.UbicaSurtidoEnAnden(IDUsuarioT, IDEquipoT, IDBodega, IDUbicacionDestino, IDAnden, EtiquetaMaestra)
                            If Not ColaTarea.Err Then
                                _Err = False
                                _ErrorStr = Nothing
                                ' The pair is recorded only after a successful placement. After a
                                ' failure the loop exits anyway.
                                IDUsuario = IDUsuarioT
                                IDEquipo = IDEquipoT
                            Else
                                _Err = ColaTarea.Err
                                _ErrorStr = ColaTarea.ErrorStr
                            End If
                        End If
                        ' Either a user still signed in on the shipment or a placement failure
                        ' ends the loop, so later pairs are not placed.
                        If _Err Then
                            Exit For
                        End If
                    Else
                        IDUsuario = IDUsuarioT
                        IDEquipo = IDEquipoT
                    End If
                    Indice += 1
                Next
            End If
        Else
            _Err = RegistroSurtido.Err
            _ErrorStr = RegistroSurtido.ErrorStr
        End If
        ColaTarea = Nothing
        RegistroSurtido = Nothing
        If Not rs Is Nothing Then
            rs.Dispose()
            rs = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Releases the task through ColaTarea. On success _Err is left unchanged, so an earlier error
    ''' is not cleared.
    ''' </summary>
    Private Sub _LiberaTarea(ByVal _DatosSurtir As DatosSurtir_Class)
        Dim ColaTarea As ColaTarea_Class

        ColaTarea = New ColaTarea_Class
        ColaTarea.LiberaTarea(_DatosSurtir.IDTarea)
        ' Only the failure case writes to _Err and _ErrorStr.
        If ColaTarea.Err Then
            _Err = ColaTarea.Err
            _ErrorStr = ColaTarea.ErrorStr
        End If
        ColaTarea = Nothing
    End Sub

    ''' <summary>
    ''' Sets the pick location's IDBloqueo to 1 through the Bloqueo update. Like _LiberaTarea, it
    ''' only writes _Err on failure.
    ''' </summary>
    Private Sub _LiberaUbicacion(ByVal _DatosSurtir As DatosSurtir_Class)
        Dim Ubicacion As Ubicacion_Class

        Ubicacion = New Ubicacion_Class
        Ubicacion.IDBodega = CInt(_DatosSurtir.IDBodega)
        Ubicacion.IDUbicacion = _DatosSurtir.IDUbicacion
        Ubicacion.IDBloqueo = 1
        Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.Bloqueo)
        If Ubicacion.Err Then
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Reads the pick location and, only when its IDBloqueo is 2, hands it to _LiberaUbicacion. Any
    ''' other value leaves the location untouched.
    ''' </summary>
    Private Sub _RevisaUbicacion(ByVal _DatosSurtir As DatosSurtir_Class)
        Dim Ubicacion As Ubicacion_Class

        Ubicacion = New Ubicacion_Class
        Ubicacion.IDBodega = CInt(_DatosSurtir.IDBodega)
        Ubicacion.IDUbicacion = _DatosSurtir.IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            ' For example, IDBloqueo 1 or 0 skips the update and returns with _Err as it was
            ' before this call.
            If Ubicacion.IDBloqueo = 2 Then
                ' Se libera la ubicacion
                _LiberaUbicacion(_DatosSurtir)
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Registers a weighted pick through ColaTarea, retrying while the error text says the system
    ''' is busy. It returns True only when one of the calls succeeds.
    ''' </summary>
    Private Function _RegistraSurtidoConPeso(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim ColaTarea As ColaTarea_Class
        Dim RegistraSurtido As Boolean
        Dim Intentos As Integer

        ColaTarea = New ColaTarea_Class
        RegistraSurtido = False
        Intentos = 0

        ' For movement type 1, the set ID becomes the master label, so the label sent to ColaTarea
        ' and later to the dock is the set itself.
        If _DatosSurtir.IDTipoMovimiento = 1 Then
            _DatosSurtir.EtiquetaMaestra = _DatosSurtir.IDConjunto
        End If

        ColaTarea.RegistraSurtidoConPeso(_DatosSurtir.IDUsuario, _
                                         _DatosSurtir.IDTarea, _
                                         _DatosSurtir.IDEquipo, _
                                         _DatosSurtir.IDConjunto, _
                                         _DatosSurtir.CantidadTomada, _
                                         _DatosSurtir.EtiquetaMaestra, _
                                         _DatosSurtir.IDRol)
        ' Se intenta registrar al menos 5 veces el surtido, en caso que el pallet este bloqueado
        Do While Intentos < 5
            ' Trace: the first call plus up to five retries, each retry after a ten-second sleep.
            ' If every call reports busy, that is six calls and about fifty seconds before the
            ' loop ends with False.
            If Not ColaTarea.Err Then
                ' Se hizo el surtido sin problemas
                RegistraSurtido = True
                _Err = False
                _ErrorStr = Nothing
                Exit Do
            Else
                ' Only the exact busy text triggers a retry, compared without case. Any other
                ' error is copied to _Err and ends the loop at once.
                If InStr(ColaTarea.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Then
                    ' Se intenta nuevamente el surtido luego de diez segundos
                    Threading.Thread.Sleep(10000)
                    ' A new ColaTarea is created for each retry, so the retry does not see the
                    ' previous call's Err.
                    ColaTarea = Nothing
                    ColaTarea = New ColaTarea_Class
                    ColaTarea.RegistraSurtidoConPeso(_DatosSurtir.IDUsuario, _
                                                     _DatosSurtir.IDTarea, _
                                                     _DatosSurtir.IDEquipo, _
                                                     _DatosSurtir.IDConjunto, _
                                                     _DatosSurtir.CantidadTomada, _
                                                     _DatosSurtir.EtiquetaMaestra, _
                                                     _DatosSurtir.IDRol)

                    If Not ColaTarea.Err Then
                        ' El registro del surtido fue exitoso
                        RegistraSurtido = True
                        _Err = False
                        _ErrorStr = Nothing
                        Exit Do
                    End If
                Else
                    _Err = ColaTarea.Err
                    _ErrorStr = ColaTarea.ErrorStr
                    Exit Do
                End If
            End If
            Intentos += 1
        Loop
        ColaTarea = Nothing
        Return RegistraSurtido
    End Function

    ''' <summary>
    ''' Approves the quantity without calling ColaTarea when the picker took no more than requested.
    ''' Over-picks are approved only if ColaTarea.ValidaSurtidoAdicional reports no error.
    ''' </summary>
    Private Function _ValidaSurtidoAdicional(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim ColaTarea As ColaTarea_Class
        Dim ValidaCantidadSurtido As Boolean

        ColaTarea = New ColaTarea_Class
        ValidaCantidadSurtido = False

        ' For example, CantidadATomar 10 with CantidadTomada 10 passes directly, while 12 is
        ' checked by the task queue with 12.
        If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar Then
            ColaTarea.ValidaSurtidoAdicional(_DatosSurtir.IDTarea, _DatosSurtir.CantidadTomada)
            If Not ColaTarea.Err Then
                ValidaCantidadSurtido = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = ColaTarea.Err
                _ErrorStr = ColaTarea.ErrorStr
            End If
        Else
            ValidaCantidadSurtido = True
            _Err = False
            _ErrorStr = Nothing
        End If
        Return ValidaCantidadSurtido
    End Function

    ''' <summary>
    ''' Checks the taken quantity against the pallet or the location, without the
    ''' remaining-requirement limit that _ValidaCantidades adds. Movement type 1 always passes.
    ''' </summary>
    Private Function _ValidaCantidadesConPeso(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim CantidadData As Boolean
        Dim CantidadUbicacion As Double

        CantidadData = False
        If _DatosSurtir.IDTipoMovimiento <> 1 Then      ' Que no sea un traslado
            ' With a set ID, the two branches below together accept any quantity up to
            ' CantidadTarima. For example, ATomar 10 and Tarima 12 accept 11 but reject 13.
            If _DatosSurtir.IDConjunto <> Nothing Then
                ' Si es tarima o caja capturada desde el la interfase RF
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar And _
                    _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadTarima Then
                    ' This branch does not clear _Err, so an earlier error value stays set even
                    ' though the function returns True.
                    CantidadData = True
                    _Err = False
                    _ErrorStr = Nothing
                ElseIf _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _
                    _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadTarima Then
                    CantidadData = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "Se intenta surtir mas producto del que tiene el conjunto para el producto " & CStr(_DatosSurtir.IDProducto)
                End If
            Else
                ' Se verifica si hay cantidad suficiente en la ubicacion para surtir
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar Then
                    CantidadData = True
                Else
                    ' Location stock is read only for over-picks. For example, ATomar 5, Tomada 8
                    ' and location stock 7 fails, while stock 9 passes.
                    If _ObtieneCantidadUbicacion(_DatosSurtir, CantidadUbicacion) Then
                        If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _
                               _DatosSurtir.CantidadTomada <= CantidadUbicacion Then
                            CantidadData = True
                            _Err = False
                            _ErrorStr = Nothing
                        End If
                    End If
                End If
                ' Covers both a failed stock lookup and too little stock, and replaces any more
                ' specific message _ObtieneCantidadUbicacion set.
                If Not CantidadData Then
                    _Err = True
                    _ErrorStr = "Se intenta surtir mas producto del que tiene la ubicación para el producto " & CStr(_DatosSurtir.IDProducto)
                End If
            End If
        Else            ' Es un traslado
            CantidadData = True
        End If
        Return CantidadData
    End Function

    ''' <summary>
    ''' Runs the weighted pick chain in order: scan data, quantities, over-pick approval, pick
    ''' registration, then dock placement. It returns True only if the dock placement succeeds.
    ''' </summary>
    Private Function _SurtidoProductoConPeso(ByVal _DatosSurtir As DatosSurtir_Class, ByRef _Cantidad As Double) As Boolean
        Dim ValidaDatos As Boolean

        ValidaDatos = False
        ' _Cantidad is passed by reference, so _ValidaDatosSurtido can set the caller's quantity.
        If _ValidaDatosSurtido(_DatosSurtir, _Cantidad) Then                            ' Se validan los datos de la lectura del surtidor
            If _ValidaCantidadesConPeso(_DatosSurtir) Then                              ' Se validan las cantidades a surtir
                If _ValidaSurtidoAdicional(_DatosSurtir) Then                           ' Si se está surtiendo más de lo que se solicito
                    If _RegistraSurtidoConPeso(_DatosSurtir) Then                       ' Se registra el surtido
                        ' Dock placement runs only after a successful registration and uses the
                        ' master label that _RegistraSurtidoConPeso may have replaced with the set
                        ' ID.
                        ValidaDatos = _RegistraProductoEnAnden(_DatosSurtir)        ' Si es un traslado el registro en el anden, la forma como se tomo en la ubicacion origin, es la misma de base
                        ' After placement, the class field _EtiquetaMaestra is copied back into
                        ' the pick data, whatever the placement result.
                        _DatosSurtir.EtiquetaMaestra = _EtiquetaMaestra
                    End If
                Else
                    ValidaDatos = False
                End If
            Else
                ValidaDatos = False
            End If
        Else                                                                            ' Error en los datos para el surtido
            ValidaDatos = False
        End If
        Return ValidaDatos
    End Function

    ''' <summary>
    ''' Places the picked goods at the dock through ColaTarea with the same retry pattern as pick
    ''' registration: up to five retries ten seconds apart. It also retries on deadlock and timeout
    ''' messages, not only the busy text.
    ''' </summary>
    Private Function _RegistraProductoEnAnden(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim ColaTarea As ColaTarea_Class
        Dim Registra As Boolean
        Dim Intentos As Integer

        ColaTarea = New ColaTarea_Class
        Registra = False
        Intentos = 0

        ColaTarea.UbicaSurtidoEnAnden(_DatosSurtir.IDUsuario, _DatosSurtir.IDEquipo, _DatosSurtir.IDBodega, _DatosSurtir.IDUbicacionDestino, _DatosSurtir.IDAnden, _DatosSurtir.EtiquetaMaestra)
        Do While Intentos < 5
            If Not ColaTarea.Err Then
                Registra = True
                _Err = False
                _ErrorStr = Nothing
                Exit Do
            Else        ' Manejo deadlock
                ' The last two texts match SQL Server deadlock and command-timeout messages,
                ' compared without case. Any other error stops the loop and is copied to _Err.
                If InStr(ColaTarea.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or _
                    InStr(ColaTarea.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or _
                    InStr(ColaTarea.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                    ' Se intenta nuevamente el surtido luego de diez segundos
                    Threading.Thread.Sleep(10000)
                    ' A new ColaTarea is created so the retry starts without the failed call's
                    ' error.
                    ColaTarea = Nothing
                    ColaTarea = New ColaTarea_Class
                    ColaTarea.UbicaSurtidoEnAnden(_DatosSurtir.IDUsuario, _DatosSurtir.IDEquipo, _DatosSurtir.IDBodega, _DatosSurtir.IDUbicacionDestino, _DatosSurtir.IDAnden, _DatosSurtir.EtiquetaMaestra)

                    If Not ColaTarea.Err Then
                        ' El registro del surtido fue exitoso
                        Registra = True
                        _Err = False
                        _ErrorStr = Nothing
                        Exit Do
                    End If
                Else
                    _Err = ColaTarea.Err
                    _ErrorStr = ColaTarea.ErrorStr
                    Exit Do
                End If
            End If
            Intentos += 1
        Loop
        ColaTarea = Nothing
        Return Registra
    End Function

    ''' <summary>
    ''' Same as _RegistraSurtidoConPeso but calls ColaTarea.RegistraSurtido. It retries only on the
    ''' busy text, up to five times with ten-second pauses.
    ''' </summary>
    Private Function _RegistraSurtido(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim ColaTarea As ColaTarea_Class
        Dim RegistraSurtido As Boolean
        Dim Intentos As Integer

        ColaTarea = New ColaTarea_Class
        RegistraSurtido = False
        Intentos = 0

        ' Movement type 1 sends the set ID as the master label, as in the weighted version.
        If _DatosSurtir.IDTipoMovimiento = 1 Then
            _DatosSurtir.EtiquetaMaestra = _DatosSurtir.IDConjunto
        End If

        ColaTarea.RegistraSurtido(_DatosSurtir.IDUsuario, _
                                  _DatosSurtir.IDTarea, _
                                  _DatosSurtir.IDEquipo, _
                                  _DatosSurtir.IDConjunto, _
                                  _DatosSurtir.CantidadTomada, _
                                  _DatosSurtir.EtiquetaMaestra, _
                                  _DatosSurtir.IDRol)
        ' Se intenta registrar al menos 5 veces el surtido, en caso que el pallet este bloqueado
        Do While Intentos < 5
            If Not ColaTarea.Err Then
                ' Se hizo el surtido sin problemas
                RegistraSurtido = True
                _Err = False
                _ErrorStr = Nothing
                Exit Do
            Else
                ' A deadlock or timeout message is not retried here, unlike
                ' _RegistraProductoEnAnden. It goes straight to _Err.
                If InStr(ColaTarea.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Then
                    ' Se intenta nuevamente el surtido luego de diez segundos
                    Threading.Thread.Sleep(10000)
                    ColaTarea = Nothing
                    ColaTarea = New ColaTarea_Class
                    ColaTarea.RegistraSurtido(_DatosSurtir.IDUsuario, _
                                              _DatosSurtir.IDTarea, _
                                              _DatosSurtir.IDEquipo, _
                                              _DatosSurtir.IDConjunto, _
                                              _DatosSurtir.CantidadTomada, _
                                              _DatosSurtir.EtiquetaMaestra, _
                                              _DatosSurtir.IDRol)

                    If Not ColaTarea.Err Then
                        ' El registro del surtido fue exitoso
                        RegistraSurtido = True
                        _Err = False
                        _ErrorStr = Nothing
                        Exit Do
                    End If
                Else
                    _Err = ColaTarea.Err
                    _ErrorStr = ColaTarea.ErrorStr
                    Exit Do
                End If
            End If
            Intentos += 1
        Loop
        ColaTarea = Nothing
        Return RegistraSurtido
    End Function

    ''' <summary>
    ''' Cancels the task and then sets the origin location's IDBloqueo to 1. It returns True only
    ''' when both succeed.
    ''' </summary>
    Private Function _CierraTarea(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim ColaTarea As ColaTarea_Class
        Dim Ubicacion As Ubicacion_Class
        Dim TareaCancelada As Boolean

        ColaTarea = New ColaTarea_Class
        Ubicacion = New Ubicacion_Class
        TareaCancelada = False

        ColaTarea.CancelaTarea(_DatosSurtir.IDTarea)
        If Not ColaTarea.Err Then
            Ubicacion.IDBodega = CInt(_DatosSurtir.IDBodega)
            Ubicacion.IDUbicacion = _DatosSurtir.IDUbicacion
            Ubicacion.IDBloqueo = 1
            ' If the location update fails, the task stays cancelled and the function returns
            ' False with the location error.
            Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.Bloqueo)
            If Not Ubicacion.Err Then
                ' Termina con efectividad la cancelacion de la tarea
                TareaCancelada = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = Ubicacion.Err
                _ErrorStr = Ubicacion.ErrorStr
            End If
        Else
            _Err = ColaTarea.Err
            _ErrorStr = ColaTarea.ErrorStr
        End If
        Ubicacion = Nothing
        ColaTarea = Nothing
        Return TareaCancelada
    End Function

    ''' <summary>
    ''' Computes the stock available at the task's origin location for the same product, quality
    ''' state, lot and container layout, applying the product's expiry criteria. It returns False
    ''' with an error when that stock is zero.
    ''' </summary>
    Private Function _ObtieneCantidadUbicacion(ByVal _DatosSurtir As DatosSurtir_Class, ByRef _CantidadUbicacion As Double) As Boolean
        Dim DetalleTareaSurtido As DetalleTareaSurtido_Class
        Dim CriterioSurtido As CriterioSurtido_Class
        Dim Conjunto As Conjunto_Class
        Dim Vida As TimeSpan
        Dim CantidadDisponible As Boolean

        DetalleTareaSurtido = New DetalleTareaSurtido_Class
        CriterioSurtido = New CriterioSurtido_Class
        Conjunto = New Conjunto_Class
        CantidadDisponible = False

        ' Everything below is read from the stored task, not from _DatosSurtir, except the task
        ' ID.
        DetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
        DetalleTareaSurtido.SeleccionaProceso()
        If Not DetalleTareaSurtido.Err Then
            Conjunto.IDBodega = CInt(DetalleTareaSurtido.IDBodega)
            Conjunto.IDCompania = CInt(DetalleTareaSurtido.IDCompania)
            Conjunto.IDProducto = DetalleTareaSurtido.IDProducto
            Conjunto.IDEstadoCalidad = DetalleTareaSurtido.IDEstadoCalidad
            Conjunto.CondicionesBusqueda.Lote = DetalleTareaSurtido.Lote
            Conjunto.CondicionesBusqueda.IDTipoLote = DetalleTareaSurtido.IDTipoLote
            Conjunto.IDTipoContenedor = DetalleTareaSurtido.IDTipoContenedor
            Conjunto.UnidadXCaja = DetalleTareaSurtido.UnidadXCaja
            Conjunto.IDUbicacion = DetalleTareaSurtido.IDUbicacionOrigen
            Conjunto.CajaXConjunto = CInt(DetalleTareaSurtido.CajaXConjunto)

            CriterioSurtido.IDCompania = DetalleTareaSurtido.IDCompania
            CriterioSurtido.IDProducto = DetalleTareaSurtido.IDProducto
            ' The pick criteria are looked up by company and product from the task, and they
            ' control whether expiry applies and how many days ahead.
            CriterioSurtido.SeleccionaProceso()
            If Not CriterioSurtido.Err Then
                Conjunto.CondicionesBusqueda.IndicaCaducidad = CriterioSurtido.AplicaCaducidad
                Conjunto.CondicionesBusqueda.DiasCaducidad = CriterioSurtido.DiasCaducidad
                ' For example, DiasCaducidad 30 gives an expiry cutoff 30 days after the current
                ' time.
                Vida = New TimeSpan(CriterioSurtido.DiasCaducidad, 0, 0, 0)
                Conjunto.CondicionesBusqueda.FechaCaducidad = Now.Add(Vida)

                _CantidadUbicacion = Conjunto.DisponibleLocalidad      ' Se obtiene la cantidad disponible en la ubicacion

                ' Comparing a Double with Nothing compares with 0, so zero stock is reported as no
                ' product at the location.
                If _CantidadUbicacion <> Nothing Then
                    CantidadDisponible = True
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "Ya no hay producto en la ubicación"
                End If
            Else
                _Err = CriterioSurtido.Err
                _ErrorStr = CriterioSurtido.ErrorStr
            End If
        Else
            _Err = DetalleTareaSurtido.Err
            _ErrorStr = DetalleTareaSurtido.ErrorStr
        End If
        Conjunto = Nothing
        CriterioSurtido = Nothing
        DetalleTareaSurtido = Nothing
        Return CantidadDisponible
    End Function

    ''' <summary>
    ''' Returns the quantity still required on the task, computed as required minus already picked.
    ''' For example, 20 required and 15 picked give 5.
    ''' </summary>
    Private Function _ObtieneCantidadTarea(ByVal _DatosSurtir As DatosSurtir_Class, ByRef _CantidadRequerida As Double) As Boolean
        Dim DetalleTareaSurtido As DetalleTareaSurtido_Class
        Dim CantidadDisponible As Boolean

        DetalleTareaSurtido = New DetalleTareaSurtido_Class
        CantidadDisponible = False

        DetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
        DetalleTareaSurtido.SeleccionaProceso()
        If Not DetalleTareaSurtido.Err Then
            ' No lower bound is applied, so a task that is over-picked yields a negative
            ' remainder.
            _CantidadRequerida = DetalleTareaSurtido.CantidadRequerida - DetalleTareaSurtido.CantidadSurtida
            CantidadDisponible = True
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleTareaSurtido.Err
            _ErrorStr = DetalleTareaSurtido.ErrorStr
        End If
        DetalleTareaSurtido = Nothing
        Return CantidadDisponible
    End Function

    ''' <summary>
    ''' Like _ValidaCantidadesConPeso, but over-picks must also stay within what the task still
    ''' requires. Movement type 1 always passes.
    ''' </summary>
    Private Function _ValidaCantidades(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim CantidadUbicacion As Double
        Dim CantidadRequerida As Double
        Dim CantidadData As Boolean

        CantidadData = False
        If _DatosSurtir.IDTipoMovimiento <> 1 Then
            If _DatosSurtir.IDConjunto <> Nothing Then
                ' Si es tarima o caja capturada desde el la interfase RF
                If _ObtieneCantidadTarea(_DatosSurtir, CantidadRequerida) Then
                    If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar And _
                        _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadTarima Then
                        CantidadData = True
                    ElseIf _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _
                        _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadTarima And _
                        _DatosSurtir.CantidadTomada <= CantidadRequerida Then
                        ' For example, required 20, picked 15 (5 left), ATomar 4 and Tarima 10:
                        ' taking 5 passes, while taking 6 fails because it exceeds the 5 left.
                        CantidadData = True
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "Se intenta surtir mas producto del que tiene el conjunto o mas de lo que se requiere para el producto " & CStr(_DatosSurtir.IDProducto)
                    End If
                End If
            Else
                ' Se verifica si hay cantidad suficiente en la ubicacion para surtir
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar Then
                    CantidadData = True
                Else
                    ' Both the location stock and the task remainder must be readable. For
                    ' example, ATomar 3, stock 10 and 4 left accept 4 and reject 5.
                    If _ObtieneCantidadUbicacion(_DatosSurtir, CantidadUbicacion) Then
                        If _ObtieneCantidadTarea(_DatosSurtir, CantidadRequerida) Then
                            If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _
                                   _DatosSurtir.CantidadTomada <= CantidadUbicacion And _
                                   _DatosSurtir.CantidadTomada <= CantidadRequerida Then
                                CantidadData = True
                                _Err = False
                                _ErrorStr = Nothing
                            End If
                        End If
                    End If
                End If
                If Not CantidadData Then
                    _Err = True
                    _ErrorStr = "Se intenta surtir mas producto del que tiene la ubicación o mas de lo que se requiere para el producto " & CStr(_DatosSurtir.IDProducto)
                End If
            End If
        Else            ' Es un traslado
            CantidadData = True
        End If
        Return CantidadData
    End Function

    ''' <summary>
    ''' Loads the set by its key and stores its quantity in CantidadTarima, which the quantity
    ''' checks use as the pallet limit.
    ''' </summary>
    Private Function _ObtieneCantidadConjunto(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim Conjunto As Conjunto_Class
        Dim CantidadDisponible As Boolean

        Conjunto = New Conjunto_Class
        CantidadDisponible = False

        Conjunto.IDConjunto = _DatosSurtir.IDConjunto
        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not Conjunto.Err Then
            ' This overwrites any CantidadTarima already on the pick data with the stored set
            ' quantity.
            _DatosSurtir.CantidadTarima = Conjunto.Cantidad
            CantidadDisponible = True
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If
        Conjunto = Nothing
        Return CantidadDisponible
    End Function

#End Region

End Class
