' Reserves, confirms or releases the storage location of every pallet set held in a container,
' working inside a database transaction that the caller passes in and owns. Each public method
' validates its arguments, stores them in private fields, and points the container's command at
' the transaction's cmd. It then walks the container's sets through _DatosConjuntoEnContenedor,
' which sends each set to the reserve, confirm or reject routine. Errors travel through the
' inherited _Err/_ErrorStr pair: each step sets them and the next step runs only while _Err is
' False. _Procesa and _Rollback end that transaction on a commit or rollback.
Option Strict Off
Option Explicit On
Public Class ConfirmaUbicaContenedor_Class
    Inherits ErrorGenerica_Class

#Region "Declaracion de Variables"

    ''' <summary>
    ''' Selects which per-set routine _DatosConjuntoEnContenedor calls for each set in the
    ''' container.
    ''' </summary>
    Private Enum Tipo
        ApartadoContenedor = 0
        ConfirmaUbicacionContenedor = 1
        RechazoApartadoContenedor = 2
    End Enum

    ''' <summary>
    ''' Location kinds read from Ubicacion_Class.IDTipoUbicacion; _PosicionConjunto uses them to
    ''' choose how a set's position is derived.
    ''' </summary>
    Private Enum TipoUbicacion
        Simple = 1
        Multiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5
    End Enum

    Private Enum TipoTransaccion
        ConfirmaUbicacion = 4
    End Enum

    ''' <summary>
    ''' Task type and state values are compared with, and written into, ConjuntoTarea_Class fields,
    ''' so the numbers must match the IDs those records hold.
    ''' </summary>
    Private Enum TipoTarea
        PorConfirmarUbicacion = 3
    End Enum

    Private Enum EstadoTarea
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5
    End Enum

    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum

    Private _Contenedor As New Contenedor_Class
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer
    Private _IDRol As Integer
    Private _IDEquipo As Integer
    ''' <summary>
    ''' Late-bound transaction object (Option Strict Off); the code uses its cmd, commit, rollback,
    ''' Err and ErrorStr members.
    ''' </summary>
    Private _TransaccionDB As Object
    ''' <summary>
    ''' Position chosen for the first set confirmed by this instance; while it is nonzero every
    ''' later set reuses it, so all sets of one container share a position.
    ''' </summary>
    Private _PosicionUltima As Long
#End Region

#Region "Declaracion de Propiedades"

    Private Property IDContenedor() As String
        Get
            Return _Contenedor.IDContenedor
        End Get
        Set(ByVal Value As String)
            _Contenedor.IDContenedor = Value
        End Set
    End Property

    Private Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Private Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

    Private Property IDRol() As Integer
        Get
            Return _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property

    Private Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
        End Set
    End Property

    Private Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Rolls back and copies the transaction's error into this object only when the rollback itself
    ''' fails; an earlier error in _Err is otherwise kept.
    ''' </summary>
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = CType(TransaccionDB.Err, Boolean)
            _ErrorStr = CType(TransaccionDB.ErrorStr, String)
        End If
    End Sub

    ''' <summary>
    ''' Ends the transaction. With no prior error it commits; if the commit fails, it records that
    ''' error and rolls back, and a failing rollback overwrites the message. With a prior error it
    ''' rolls back and keeps the original message unless the rollback fails.
    ''' </summary>
    Private Sub _Procesa()
        If Not _Err Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                Exit Sub
            Else
                _Err = CType(TransaccionDB.Err, Boolean)
                _ErrorStr = CType(TransaccionDB.ErrorStr, String)
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = CType(TransaccionDB.Err, Boolean)
                    _ErrorStr = CType(TransaccionDB.ErrorStr, String)
                    Exit Sub
                End If
            End If
        Else
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = CType(TransaccionDB.Err, Boolean)
                _ErrorStr = CType(TransaccionDB.ErrorStr, String)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the new task type, state and owner into an already loaded task and persists it,
    ''' copying its error result into this object.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iTipoTarea As Integer, ByVal iEstadoTarea As Integer, ByVal sIDUsuario As String)
        ConjuntoTarea.IDTipoTarea = iTipoTarea
        ConjuntoTarea.IDEstadoTarea = iEstadoTarea
        ConjuntoTarea.IDUsuario = sIDUsuario
        ConjuntoTarea.Modifica()
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Loads every set whose IDContenedor matches and runs the routine for iTipo on each one,
    ''' reading IDConjunto by a counter kept in step with the For Each. A container with no sets is
    ''' an error. The loop exits as soon as Err reports an error, so sets after the failing one are
    ''' left as they were. Both the DataSet and the table are disposed whatever the outcome.
    ''' </summary>
    Private Sub _DatosConjuntoEnContenedor(ByVal iTipo As Tipo)

        Dim Conjunto As New Conjunto_Class
        Dim DSConjunto As DataSet
        Dim DTConjunto As DataTable = Nothing
        Dim i As Integer = 0
        Dim sIDConjunto As String

        Conjunto.Comando = _Contenedor.Comando
        Conjunto.IDContenedor = IDContenedor

        DSConjunto = Conjunto.SeleccionaBuscaGeneral(False)
        If Conjunto.Err = False Then
            DTConjunto = DSConjunto.Tables(0)
            If DTConjunto.Rows.Count > 0 Then
                For Each DRConjunto As DataRow In DTConjunto.Rows
                    sIDConjunto = DTConjunto.Rows(i).Item("IDConjunto")
                    Select Case iTipo
                        Case Tipo.ApartadoContenedor
                            Call _ApartaDatosConjuntoTarea(sIDConjunto)
                        Case Tipo.ConfirmaUbicacionContenedor
                            Call _ConfirmaAsignacionUbicacion(sIDConjunto)
                        Case Tipo.RechazoApartadoContenedor
                            Call _RechazaDatosConjuntoTarea(sIDConjunto)
                    End Select
                    If Err Then
                        Exit For
                    End If
                    i = i + 1
                Next DRConjunto
            Else
                _Err = True
                _ErrorStr = "El contenedor no tiene asociado ningun pallet"
            End If
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        If Not (DSConjunto Is Nothing) Then DSConjunto.Dispose()
        DSConjunto = Nothing
        If Not (DTConjunto Is Nothing) Then DTConjunto.Dispose()
        DTConjunto = Nothing

        Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Reserves a set's task for the current user. State 4 becomes type 3, state 5 and owner
    ''' IDUsuario. A set already in state 5 for the same user counts as success, so repeating the
    ''' call is harmless. Another owner, or any other state, is an error naming that user or the
    ''' expected state name.
    ''' </summary>
    Private Sub _ApartaDatosConjuntoTarea(ByVal sIDConjunto As String)
        Dim ConjuntoTarea As New ConjuntoTarea_Class

        ConjuntoTarea.Comando = _Contenedor.Comando
        ConjuntoTarea.IDConjunto = sIDConjunto
        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then
            If ConjuntoTarea.IDEstadoTarea = EstadoTarea.PorEjecutarPorUsuario Then
                ' Enum arguments convert to Integer implicitly under Option Strict Off.
                Call _ModificaConjuntoTarea(ConjuntoTarea, TipoTarea.PorConfirmarUbicacion, EstadoTarea.EnProcesoUsuario, IDUsuario)
            ElseIf ConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                If ConjuntoTarea.IDUsuario = IDUsuario Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & sIDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                End If
            Else
                _Err = True
                _ErrorStr = "El conjunto " & sIDConjunto & " no se encuentra en un estado de tarea " & CType(EstadoTarea.PorEjecutarPorUsuario, EstadoTarea).ToString()
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

        ConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Every set lookup and update after this line uses the caller's transaction command.
    ''' </summary>
    Private Sub _ApartaContenedor()
        _Contenedor.Comando = TransaccionDB.cmd
        Call _DatosConjuntoEnContenedor(Tipo.ApartadoContenedor)
    End Sub

    ''' <summary>
    ''' Writes a history record for the set: copies the set's current data (already carrying its new
    ''' position), then stamps the local time, user, transaction type, role and device. Outbound
    ''' document fields are cleared and detail IDs set to 0, because this movement belongs to no
    ''' outbound document.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal Conjunto As Conjunto_Class)
        Dim TransConjunto As New TransConjunto_Class

        TransConjunto.Comando = _Contenedor.Comando
        TransConjunto.CopiaConjunto(Conjunto)

        With TransConjunto
            .FechaHora = Date.Now
            .IDUsuario = IDUsuario
            .IDTipoTransaccion = IDTipoTransaccion
            .IDDocumentoMovimientoInterno = Nothing
            .IDDocumentoSalida = Nothing
            .IDDetalleSalida = 0
            .IDSubdetalleSalida = 0
            .IDRol = IDRol
            .IDEquipo = IDEquipo
            .Agrega()
            If .Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With

        TransConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Saves the computed position on the set and reports the result of the save.
    ''' </summary>
    Private Sub AsignaPosicion(ByVal Conjunto As Conjunto_Class, ByVal iPosicion As Integer)
        Conjunto.Posicion = iPosicion
        Conjunto.Modifica()
        If Conjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            Exit Sub
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Asks Conjunto_Class for the highest pallet position in the location. On error it returns the
    ''' Integer default 0 and sets _Err.
    ''' </summary>
    Private Function _MaximaPosicion(ByVal lIDUbicacion As Long) As Integer
        Dim Conjunto As New Conjunto_Class
        Dim iMaximaPosicion As Integer

        Conjunto.Comando = _Contenedor.Comando
        Conjunto.IDBodega = _Contenedor.IDBodega
        Conjunto.IDUbicacion = lIDUbicacion

        iMaximaPosicion = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.MaximaPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not Conjunto.Err Then
            _MaximaPosicion = iMaximaPosicion
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing

        _MaximaPosicion = _MaximaPosicion

    End Function

    ''' <summary>
    ''' Counts pallets already placed by location and position in the given location; on error it
    ''' returns 0 and sets _Err.
    ''' </summary>
    Private Function _CuentaConfirmadas(ByVal lIDUbicacion As Long) As Integer
        Dim Conjunto As New Conjunto_Class
        Dim iCuentaConfirmadas As Integer

        Conjunto.Comando = _Contenedor.Comando
        Conjunto.IDBodega = _Contenedor.IDBodega
        Conjunto.IDUbicacion = lIDUbicacion

        iCuentaConfirmadas = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not Conjunto.Err Then
            _CuentaConfirmadas = iCuentaConfirmadas
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing

        _CuentaConfirmadas = _CuentaConfirmadas

    End Function

    ''' <summary>
    ''' Derives the set's slot from the location kind. Simple and Multiple always give 1. Fila and
    ''' Fondo fill from the back: capacity 5 with 2 pallets counted gives 5 - 2 = 3. Tunel appends
    ''' after the highest slot: a maximum of 4 gives 5. An unlisted kind leaves 0, so
    ''' _ConfirmaAsignacionUbicacion computes the position again for the next set.
    ''' </summary>
    Private Function _PosicionConjunto(ByVal Conjunto As Conjunto_Class, ByVal iIDTipoUbicacion As Integer, ByVal iCapacidad As Integer) As Integer
        Dim iPosicion As Integer
        Dim iCuentaConfirmadas As Integer

        Select Case iIDTipoUbicacion
            Case TipoUbicacion.Simple
                iPosicion = 1
            Case TipoUbicacion.Multiple
                iPosicion = 1
            Case TipoUbicacion.Fila
                iCuentaConfirmadas = _CuentaConfirmadas(Conjunto.IDUbicacion)
                iPosicion = iCapacidad - iCuentaConfirmadas
            Case TipoUbicacion.Fondo
                iCuentaConfirmadas = _CuentaConfirmadas(Conjunto.IDUbicacion)
                iPosicion = iCapacidad - iCuentaConfirmadas
            Case TipoUbicacion.Tunel
                iPosicion = _MaximaPosicion(Conjunto.IDUbicacion) + 1
        End Select

        _PosicionConjunto = iPosicion

    End Function

    ''' <summary>
    ''' Removes the set's task record; a confirmed set no longer has a pending task.
    ''' </summary>
    Private Sub _EliminaConjuntoTarea(ByVal sIDConjunto As String)
        Dim ConjuntoTarea As New ConjuntoTarea_Class

        ConjuntoTarea.Comando = _Contenedor.Comando
        ConjuntoTarea.IDConjunto = sIDConjunto
        ConjuntoTarea.Elimina()
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

        ConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Returns the location kind and capacity through the ByRef parameters, but only when the
    ''' lookup succeeds. Only a location whose IDBloqueo equals SinBloqueo (1) passes; any other
    ''' lock value is reported as a blocked location.
    ''' </summary>
    Private Sub _DatosUbicacion(ByVal lIDUbicacion As Long, ByRef iIDTipoUbicacion As Integer, ByRef iCapacidad As Integer)
        Dim Ubicacion As New Ubicacion_Class

        Ubicacion.IDBodega = _Contenedor.IDBodega
        Ubicacion.IDUbicacion = lIDUbicacion
        Ubicacion.SeleccionaProceso()
        If Ubicacion.Err = False Then
            iIDTipoUbicacion = Ubicacion.IDTipoUbicacion
            iCapacidad = Ubicacion.Capacidad
            If Ubicacion.IDBloqueo = Bloqueo.SinBloqueo Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "La ubicacion a confirmar se encuentra bloqueada"
            End If

        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If

        Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' Confirms one set in its assigned location: load the set by key, check the location is
    ''' unlocked, delete its task, fix its position, save it and log the transaction. Each step runs
    ''' only if the previous one left _Err False, so a failure stops the chain where it occurred.
    ''' </summary>
    Private Sub _ConfirmaAsignacionUbicacion(ByVal sIDConjunto As String)
        Dim Conjunto As New Conjunto_Class
        Dim iIDTipoUbicacion As Integer
        Dim iCapacidad As Integer
        Dim iPosicion As Integer

        Conjunto.Comando = _Contenedor.Comando
        Conjunto.IDConjunto = sIDConjunto

        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Conjunto.Err = False Then

            Call _DatosUbicacion(Conjunto.IDUbicacion, iIDTipoUbicacion, iCapacidad)
            If Not _Err Then
                Call _EliminaConjuntoTarea(Conjunto.IDConjunto)
                If Not _Err Then
                    ' The first set computes the position and caches it; later sets in the same
                    ' container copy it rather than counting again, so they are not shifted by the
                    ' sets already confirmed here.
                    If _PosicionUltima = 0 Then
                        iPosicion = _PosicionConjunto(Conjunto, iIDTipoUbicacion, iCapacidad)
                        _PosicionUltima = iPosicion
                    Else
                        iPosicion = _PosicionUltima
                    End If
                    ' Catches errors raised by the count queries inside _PosicionConjunto before
                    ' the position is saved.
                    If Not _Err Then
                        Call AsignaPosicion(Conjunto, iPosicion)
                        If Not _Err Then
                            Call _AgregaTransConjunto(Conjunto)
                        End If
                    End If
                End If
            End If
        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Loads the container's record, including IDBodega, which the location and count queries need
    ''' later.
    ''' </summary>
    Private Sub _DatosContenedor()
        _Contenedor.IDContenedor = IDContenedor
        _Contenedor.SeleccionaProceso()
        If _Contenedor.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Contenedor.Err
            _ErrorStr = _Contenedor.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Sets transaction type 4 for the history records, loads the container, then switches its
    ''' command to the caller's transaction before confirming each set.
    ''' </summary>
    Private Sub _ConfirmaUbicacion()
        Me.IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
        Call _DatosContenedor()
        If Not _Err Then
            _Contenedor.Comando = TransaccionDB.cmd
            Call _DatosConjuntoEnContenedor(Tipo.ConfirmaUbicacionContenedor)
        End If
        ' Releases the container. After this, any call on the same instance that reads
        ' IDContenedor or _Contenedor.Comando hits Nothing, so each confirmation needs a fresh
        ' instance.
        _Contenedor = Nothing
    End Sub

    ''' <summary>
    ''' Releases a reservation. Only a task in state 5 owned by the current user goes back to state
    ''' 4, with its owner set to Nothing so any user can take it. Any other owner or state is an
    ''' error naming that user or the expected state.
    ''' </summary>
    Private Sub _RechazaDatosConjuntoTarea(ByVal sIDConjunto As String)
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim sIDUsuario As String = Nothing

        ConjuntoTarea.Comando = _Contenedor.Comando
        ConjuntoTarea.IDConjunto = sIDConjunto
        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then
            If ConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                If ConjuntoTarea.IDUsuario = IDUsuario Then
                    Call _ModificaConjuntoTarea(ConjuntoTarea, TipoTarea.PorConfirmarUbicacion, EstadoTarea.PorEjecutarPorUsuario, sIDUsuario)
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & sIDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                End If
            Else
                _Err = True
                _ErrorStr = "El conjunto " & sIDConjunto & " no se encuentra en un estado de tarea " & CType(EstadoTarea.EnProcesoUsuario, EstadoTarea).ToString()
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

        ConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Same setup as _ApartaContenedor, but each set is released rather than reserved.
    ''' </summary>
    Private Sub _RechazaContenedor()
        _Contenedor.Comando = TransaccionDB.cmd
        Call _DatosConjuntoEnContenedor(Tipo.RechazoApartadoContenedor)
    End Sub

    ''' <summary>
    ''' Entry point for reserving a container. Each failed check overwrites _ErrorStr, so with both
    ''' IDs missing the message is "Falta el IDUsuario". The caller still owns the transaction and
    ''' must end it.
    ''' </summary>
    Public Sub ApartaContenedorParaConfirmaUbica(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByRef oTransaccionDB As Object)
        _Err = False
        _ErrorStr = Nothing
        If sIDContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDContenedor"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If Not _Err Then
            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario
            TransaccionDB = oTransaccionDB
            Call _ApartaContenedor()
        End If
    End Sub

    ''' <summary>
    ''' Entry point for confirming a container's location. iIDRol = Nothing compares with 0, so a
    ''' role of 0 is rejected. Checks run in order and the last failing one sets the message.
    ''' iIDEquipo defaults to 0 and is copied into every history record.
    ''' </summary>
    Public Sub ConfirmaUbicacion(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByVal iIDRol As Integer, ByRef oTransaccionDB As Object, Optional ByVal iIDEquipo As Integer = 0)
        _Err = False
        _ErrorStr = Nothing
        If sIDContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDContenedor"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If Not _Err Then
            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            TransaccionDB = oTransaccionDB
            IDEquipo = iIDEquipo
            Call _ConfirmaUbicacion()
        End If
    End Sub

    ''' <summary>
    ''' Entry point for releasing a reservation. It uses the same checks as reserving, and only the
    ''' owning user can release each set.
    ''' </summary>
    Public Sub RechazaConjuntoParaConfirmaUbica(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByRef oTransaccionDB As Object)
        _Err = False
        _ErrorStr = Nothing
        If sIDContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDContenedor"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If Not _Err Then
            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario
            TransaccionDB = oTransaccionDB
            Call _RechazaContenedor()
        End If
    End Sub

End Class
