' Reserves, releases or assigns a warehouse location for a container and its pallets (conjuntos),
' running every read and write through the command of a caller-supplied transaction object. Each
' public entry point checks its arguments, stores them in private state and walks the container's
' pallets, applying one per-pallet action chosen by the Tipo enum. Assignment first loads the
' container and reads the location uses configured for its type. For general storage it then tries
' each priority-ordered coordinate range and each free, unlocked location in that range until a
' capacity check accepts one and marks it. Every pallet is then moved to that location, logged as
' a transaction and its task set to await confirmation. Failures are carried in _Err and _ErrorStr
' and end each loop at the first error, while _Procesa and _Rollback wrap commit and rollback on
' the same transaction object.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web

''' <summary>
''' State set by one public call stays in the fields below until the next call on the same instance.
''' IDUbicacion is 0 when no location was chosen.
''' </summary>
Public Class UbicaContenedor_Class
    Inherits ErrorGenerica_Class

#Region " Variables Locales "

    ''' <summary>
    ''' Holds the container loaded by _DatosContenedor and the Comando that every helper copies, so
    ''' all child objects share the transaction's command. _AsignaUbicacion replaces it with a new
    ''' instance when it finishes, which also clears IDContenedor.
    ''' </summary>
    Private _Contenedor As New Contenedor_Class

    ''' <summary>
    ''' Compared with a task's IDUsuario when reserving or releasing a pallet, and written to each
    ''' transaction record.
    ''' </summary>
    Private _IDUsuario As String
    ''' <summary>
    ''' Set to TipoTransaccion.AsignaUbicacion (3) only by _AsignaUbicacion and copied into each
    ''' TransConjunto record.
    ''' </summary>
    Private _IDTipoTransaccion As Integer
    Private _IDRol As Integer
    ''' <summary>
    ''' Chosen location ID, reset to 0 at the start of each search. Every search loop stops as soon
    ''' as it is positive.
    ''' </summary>
    Private _IDUbicacion As Long

    ''' <summary>
    ''' The coordinates from here through _NombreUbicacion are copied from _Ubicacion by
    ''' _Coordenadas after any successful state change, so they can describe a candidate that
    ''' _ComparaConjunto then rejects.
    ''' </summary>
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer

    Private _PosX As Integer
    Private _PosY As Integer
    Private _NombreUbicacion As String

    ''' <summary>
    ''' Declared without a type, so it is an Object and cmd, commit, rollback, Err and ErrorStr are
    ''' resolved late-bound at run time.
    ''' </summary>
    Private _TransaccionDB
    ''' <summary>
    ''' The range being searched right now, copied from the priority-ordered array one element at a
    ''' time.
    ''' </summary>
    Private _RangoUbicacion As Rango
    ''' <summary>
    ''' The candidate location being examined; the counters and the state update read its IDBodega,
    ''' IDUbicacion, IDTipoUbicacion and Capacidad.
    ''' </summary>
    Private _Ubicacion As Localidad

#End Region

#Region " Enumeraciones "

    ''' <summary>
    ''' Chooses which per-pallet action _DatosConjuntoEnContenedor runs for each IDConjunto of the
    ''' container.
    ''' </summary>
    Private Enum Tipo
        ApartadoContenedor = 0
        UbicacionContenedor = 1
        RechazoApartadoContenedor = 2
    End Enum

    Private Enum TipoTransaccion
        'AsignaUbicacion 
        AsignaUbicacion = 3
    End Enum

    ''' <summary>
    ''' These values are compared with and written to ConjuntoTarea.IDEstadoTarea. Reserving moves a
    ''' task from 1 or 4 to 5, releasing moves 5 back to 1, and assigning sets 4.
    ''' </summary>
    Private Enum EstadoTarea
        PorProcesarPorColaDePeticiones = 1     'PorProcesarPorColaDePeticiones 
        PorEjecutarPorUsuario = 4        'PorEjecutarPorUsuario
        EnProcesoUsuario = 5        'EnProcesoUsuario
    End Enum

    ''' <summary>
    ''' Type 2 is written when a pallet is reserved or released, and type 3 after a location is
    ''' assigned. Types 3 and 6 together form the list counted as tasks already headed to a
    ''' location.
    ''' </summary>
    Private Enum TipoTarea
        'Traspaso
        Traspaso = 6
        ''' <summary>
        ''' Written by both reservation and release, so release keeps the task type and only changes
        ''' its state and user.
        ''' </summary>
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum

    ''' <summary>
    ''' Only this use value triggers a search in _RecorreUsoUbicacion; rows with any other use are
    ''' passed over.
    ''' </summary>
    Private Enum UsoUbicacion
        'AlmacenGeneral
        AlmacenGeneral = 1
    End Enum

    ''' <summary>
    ''' Candidate locations are queried with this lock value only.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum

    ''' <summary>
    ''' Libre is also the state required when querying candidates, so a location marked Ocupado
    ''' drops out of later searches.
    ''' </summary>
    Private Enum EstadoUbicacion
        Libre = 1
        Ocupado = 2
    End Enum

    ''' <summary>
    ''' Simple goes to _RevisaSimple and the other four share _RevisaNoSimple. Any other value
    ''' leaves the candidate unchosen, so the search moves to the next row.
    ''' </summary>
    Private Enum TipoUbicacion
        Simple = 1
        Multiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5
    End Enum

#End Region

#Region "Estructura"

    ''' <summary>
    ''' A rectangle of positions within one nave, area, sector, aisle and side, from PosXI,PosYI to
    ''' PosXF,PosYF, used as the filter for the candidate query.
    ''' </summary>
    Private Structure Rango
        Dim IDNave As Integer
        Dim IDArea As Integer
        Dim IDSector As Integer
        Dim IDPasillo As String
        Dim IDLado As Integer
        Dim PosXI As Integer
        Dim PosYI As Integer
        Dim PosXF As Integer
        Dim PosYF As Integer

        ''' <summary>
        ''' Assigning Nothing sets each Integer to 0 and IDPasillo to a null string.
        ''' </summary>
        Public Sub Reinicia()
            IDNave = Nothing
            IDArea = Nothing
            IDSector = Nothing
            IDPasillo = Nothing
            IDLado = Nothing
            PosXI = Nothing
            PosYI = Nothing
            PosXF = Nothing
            PosYF = Nothing
        End Sub

        ''' <summary>
        ''' Copies one row of range configuration that _DatosRangoTipoContenedor has loaded into the
        ''' RangoTipoContenedor object.
        ''' </summary>
        Public Sub AsignaTipoContenedor(ByVal RangoTipoContenedor As RangoTipoContenedor_Class)
            IDNave = RangoTipoContenedor.IDNave
            IDArea = RangoTipoContenedor.IDArea
            IDSector = RangoTipoContenedor.IDSector
            IDPasillo = RangoTipoContenedor.IDPasillo
            IDLado = RangoTipoContenedor.IDLado
            PosXI = RangoTipoContenedor.PosXI
            PosYI = RangoTipoContenedor.PosYI
            PosXF = RangoTipoContenedor.PosXF
            PosYF = RangoTipoContenedor.PosYF
        End Sub

        Public Sub AsignaDeArreglo(ByVal Rango As Rango)
            IDNave = Rango.IDNave
            IDArea = Rango.IDArea
            IDSector = Rango.IDSector
            IDPasillo = Rango.IDPasillo
            IDLado = Rango.IDLado
            PosXI = Rango.PosXI
            PosYI = Rango.PosYI
            PosXF = Rango.PosXF
            PosYF = Rango.PosYF
        End Sub

    End Structure

    ''' <summary>
    ''' Snapshot of one candidate location row, filled by Asigna from the reused query object.
    ''' </summary>
    Private Structure Localidad
        Dim IDBodega As Integer
        Dim IDUbicacion As Integer
        Dim IDNave As Integer
        Dim IDArea As Integer
        Dim IDSector As Integer
        Dim IDPasillo As String
        Dim IDLado As Integer
        Dim IDBloqueo As Integer
        Dim IDUsoUbicacion As Integer
        Dim IDTipoUbicacion As Integer
        Dim PosX As Integer
        Dim PosY As Integer
        Dim NombreUbicacion As String
        Dim Capacidad As Integer

        Public Sub Reinicia()
            IDBodega = Nothing
            IDUbicacion = Nothing
            IDNave = Nothing
            IDArea = Nothing
            IDSector = Nothing
            IDPasillo = Nothing
            IDLado = Nothing
            IDBloqueo = Nothing
            IDUsoUbicacion = Nothing
            IDTipoUbicacion = Nothing
            PosX = Nothing
            PosY = Nothing
            NombreUbicacion = Nothing
            Capacidad = Nothing
        End Sub

        ''' <summary>
        ''' Overwrites every field, so the Reinicia call made before it changes nothing the later
        ''' code reads.
        ''' </summary>
        Public Sub Asigna(ByVal Ubicacion As Ubicacion_Class)
            IDBodega = Ubicacion.IDBodega
            IDUbicacion = Ubicacion.IDUbicacion
            IDNave = Ubicacion.IDNave
            IDArea = Ubicacion.IDArea
            IDSector = Ubicacion.IDSector
            IDPasillo = Ubicacion.IDPasillo
            IDLado = Ubicacion.IDLado
            IDBloqueo = Ubicacion.IDBloqueo
            IDUsoUbicacion = Ubicacion.IDUsoUbicacion
            IDTipoUbicacion = Ubicacion.IDTipoUbicacion
            PosX = Ubicacion.PosX
            PosY = Ubicacion.PosY
            NombreUbicacion = Ubicacion.NombreUbicacion
            Capacidad = Ubicacion.Capacidad
        End Sub

    End Structure

#End Region

#Region " Propiedades Privadas "
    ''' <summary>
    ''' Stored in _Contenedor rather than in a field of its own, so it is lost when _AsignaUbicacion
    ''' replaces _Contenedor.
    ''' </summary>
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

    ''' <summary>
    ''' Set by the public methods from their ByRef argument; its cmd becomes _Contenedor.Comando
    ''' before any data access.
    ''' </summary>
    Private Property TransaccionDB() As Object
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property
#End Region

#Region " Propiedades Publicas "

    Public ReadOnly Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
    End Property

    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property

    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property

    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property

    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property

    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property

    Public ReadOnly Property PosX() As Integer
        Get
            Return _PosX
        End Get
    End Property

    Public ReadOnly Property PosY() As Integer
        Get
            Return _PosY
        End Get
    End Property

    Public ReadOnly Property NombreUbicacion() As String
        Get
            Return _NombreUbicacion
        End Get
    End Property

#End Region

#Region " Métodos "

    ''' <summary>
    ''' Rolls back and copies the transaction's error only when the rollback itself fails; otherwise
    ''' the current _Err and _ErrorStr stay as they were.
    ''' </summary>
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr()
        End If
    End Sub

    ''' <summary>
    ''' With no prior error it commits, and a successful commit clears the message. A failed commit
    ''' records the commit error and then rolls back, and a failed rollback overwrites that with the
    ''' rollback error. With a prior error it only rolls back, keeping the original message unless
    ''' the rollback also fails.
    ''' </summary>
    Private Sub _Procesa()
        If _Err = False Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr()
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr()
                End If
            End If
        Else
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets type, destination, state and user, then saves through Modifica. Success clears any
    ''' earlier message, so a caller must check _Err right after this call.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iTipoTarea As Integer, ByVal iEstadoTarea As Integer, ByVal sIDUsuario As String, ByVal iUbicacion As Integer)
        ConjuntoTarea.IDTipoTarea = iTipoTarea
        ConjuntoTarea.IDUbicacionFinal = iUbicacion
        ConjuntoTarea.IDEstadoTarea = iEstadoTarea
        ConjuntoTarea.IDUsuario = sIDUsuario
        ConjuntoTarea.Modifica()
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Publishes the candidate's coordinates. This also sets _IDUbicacion, which _ComparaConjunto
    ''' may clear again afterwards.
    ''' </summary>
    Private Sub _Coordenadas()
        _IDUbicacion = _Ubicacion.IDUbicacion
        _IDNave = _Ubicacion.IDNave
        _IDArea = _Ubicacion.IDArea
        _IDSector = _Ubicacion.IDSector
        _IDPasillo = _Ubicacion.IDPasillo
        _IDLado = _Ubicacion.IDLado
        _PosX = _Ubicacion.PosX
        _PosY = _Ubicacion.PosY
        _NombreUbicacion = _Ubicacion.NombreUbicacion
    End Sub

    ''' <summary>
    ''' Uses a new Ubicacion_Class on the shared command, keyed by bodega and location, and changes
    ''' only the state field. On success _Coordenadas runs, so _IDUbicacion becomes the candidate's
    ''' ID at once.
    ''' </summary>
    Private Sub _ModificaEstadoUbicacion(ByVal iIDEstadoUbicacion As Integer)
        With New Ubicacion_Class
            .Comando = _Contenedor.Comando
            .IDBodega = _Ubicacion.IDBodega
            .IDUbicacion = _Ubicacion.IDUbicacion
            .IDEstadoUbicacion = iIDEstadoUbicacion
            .Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)
            If .Err = False Then
                _Err = False
                _ErrorStr = Nothing
                _Coordenadas()
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
    End Sub

    ''' <summary>
    ''' Lists every pallet of the container and runs the action chosen by iTipo on each, stopping at
    ''' the first one that sets the error flag. A container with no pallets is an error.
    ''' </summary>
    Private Sub _DatosConjuntoEnContenedor(ByVal iTipo As Tipo)

        Dim oConjunto As New Conjunto_Class
        Dim oData As DataSet
        Dim dtConjunto As DataTable
        Dim sIDConjunto As String
        Dim iFila As Integer = 0

        oConjunto.Comando = _Contenedor.Comando
        oConjunto.IDContenedor = IDContenedor
        oData = oConjunto.SeleccionaBuscaGeneral(False)

        If oConjunto.Err = False Then
            dtConjunto = oData.Tables(0)
            If dtConjunto.Rows.Count > 0 Then
                For Each oFila As DataRow In dtConjunto.Rows
                    ' iFila advances in step with the For Each so the same row is read by index.
                    sIDConjunto = dtConjunto.Rows(iFila).Item("IDConjunto")
                    Select Case iTipo
                        Case Tipo.ApartadoContenedor
                            _ApartaDatosConjuntoTarea(sIDConjunto)
                        Case Tipo.UbicacionContenedor
                            _AsignacionUbicacion(sIDConjunto)
                        Case Tipo.RechazoApartadoContenedor
                            _RechazaDatosConjuntoTarea(sIDConjunto)
                    End Select
                    ' Changes made to earlier pallets are not undone here; they stay in the
                    ' transaction until _Procesa or _Rollback runs.
                    If Err = True Then Exit For
                    iFila += 1
                Next
            Else
                _Err = True
                _ErrorStr = "El contenedor no tiene asociado ningun pallet"
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        ' Either object is Nothing when the query failed, hence the checks before Dispose.
        If Not oData Is Nothing Then
            oData.Dispose()
            oData = Nothing
        End If
        If Not dtConjunto Is Nothing Then
            dtConjunto.Dispose()
            dtConjunto = Nothing
        End If
        oConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Adds the pending tasks plus 1 for the incoming container to the stored pallets and compares
    ''' the total with Capacidad. For example, with capacity 4, 2 stored and 1 pending gives 4, so
    ''' the location is marked Ocupado and kept. 1 stored and 1 pending gives 3, so it stays Libre
    ''' and is kept. 3 stored and 1 pending gives 5, so it is marked Ocupado and rejected.
    ''' </summary>
    Protected Sub _ComparaConjunto(ByVal NumeroConjuntos As Integer, ByVal NumeroConjuntosTarea As Integer)
        NumeroConjuntos += (NumeroConjuntosTarea + 1)
        If NumeroConjuntos = _Ubicacion.Capacidad Then
            _ModificaEstadoUbicacion(EstadoUbicacion.Ocupado)
            If _Err = False Then
                _IDUbicacion = _Ubicacion.IDUbicacion
            End If
        ElseIf NumeroConjuntos < _Ubicacion.Capacidad Then
            _ModificaEstadoUbicacion(EstadoUbicacion.Libre)
            If _Err = False Then
                _IDUbicacion = _Ubicacion.IDUbicacion
            End If
        Else
            ' An over-full candidate is still marked Ocupado before _IDUbicacion is cleared, so
            ' the search moves on and later searches skip this location.
            _ModificaEstadoUbicacion(EstadoUbicacion.Ocupado)
            If _Err = False Then
                _IDUbicacion = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts the pallets stored at the candidate and then the tasks headed to it. The comparison
    ''' runs only when both counts succeed, because each count sets _Err itself.
    ''' </summary>
    Private Sub _RevisaNoSimple()
        Dim ExistenRegistros As Boolean
        Dim iNumeroConjuntos As Integer
        Dim iNumeroConjuntosTarea As Integer

        iNumeroConjuntos = _CuentaConjuntoPorUbicacionEnDestino()
        If _Err = False Then
            ExistenRegistros = True
            If _Err = False Then
                If ExistenRegistros = True Then
                    iNumeroConjuntosTarea = _CuentaConjuntoTareaPorUbicacionEnDestino()
                    If _Err = False Then
                        ExistenRegistros = True
                        If _Err = False Then
                            If ExistenRegistros = True Then
                                _ComparaConjunto(iNumeroConjuntos, iNumeroConjuntosTarea)
                            Else
                                _IDUbicacion = Nothing
                            End If
                        End If
                    End If
                Else
                    _IDUbicacion = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the tasks whose destination is this location and whose type is 3 or 6, counted by two
    ''' options: by location and type, and by location, type and container. On a failed count it
    ''' returns 0 with _Err set, so callers must test _Err before trusting the number.
    ''' </summary>
    Private Function _CuentaConjuntoTareaPorUbicacionEnDestino() As Integer
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim iCuentaConjuntoTarea As Long = Nothing
        Dim iCuentaConjuntoTareaContenedor As Long = Nothing
        Dim iCuentaConjunto As Integer
        oConjuntoTarea.Comando = _Contenedor.Comando
        oConjuntoTarea.IDBodega = _Ubicacion.IDBodega
        oConjuntoTarea.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ' Concatenating the enum values gives the string "3,6".
        oConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        iCuentaConjuntoTarea = oConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTarea)
        If oConjuntoTarea.Err = False Then
            iCuentaConjuntoTareaContenedor = oConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTareaContenedor)
            If oConjuntoTarea.Err = False Then
                iCuentaConjunto = iCuentaConjuntoTarea + iCuentaConjuntoTareaContenedor
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oConjuntoTarea.Err
                _ErrorStr = oConjuntoTarea.ErrorStr
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If
        oConjuntoTarea = Nothing
        Return iCuentaConjunto
    End Function

    ''' <summary>
    ''' Adds the stored pallets found by location to those found by location and container, with the
    ''' same 0-on-error contract as the task count.
    ''' </summary>
    Private Function _CuentaConjuntoPorUbicacionEnDestino() As Integer
        Dim oConjunto As New Conjunto_Class
        Dim iCuentaConjunto As Long = Nothing
        Dim iCuentaConjuntoContenedor As Long = Nothing
        Dim iCuentaTotalConjunto As Integer
        oConjunto.Comando = _Contenedor.Comando
        oConjunto.IDBodega = _Ubicacion.IDBodega
        oConjunto.IDUbicacion = _Ubicacion.IDUbicacion
        iCuentaConjunto = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If oConjunto.Err = False Then
            iCuentaConjuntoContenedor = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
            If oConjunto.Err = False Then
                iCuentaTotalConjunto = iCuentaConjunto + iCuentaConjuntoContenedor
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oConjunto.Err
                _ErrorStr = oConjunto.ErrorStr
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If
        oConjunto = Nothing
        Return iCuentaTotalConjunto
    End Function

    ''' <summary>
    ''' A Simple location is accepted only when both counts are 0, and it is then marked Ocupado at
    ''' once. For example, 0 pallets and 1 pending task rejects it.
    ''' </summary>
    Private Sub _RevisaSimple()
        Dim iNumeroConjuntos As Integer
        Dim iNumeroConjuntosTarea As Integer = Nothing
        iNumeroConjuntos = _CuentaConjuntoPorUbicacionEnDestino()
        If _Err = False Then
            If iNumeroConjuntos = 0 Then
                iNumeroConjuntosTarea = _CuentaConjuntoTareaPorUbicacionEnDestino()
                ' When the task count fails, _IDUbicacion is cleared and _Err stays set, so the
                ' row loop in _UbicacionEnRango stops.
                If _Err = False AndAlso iNumeroConjuntosTarea = 0 Then
                    _ModificaEstadoUbicacion(EstadoUbicacion.Ocupado)
                    If _Err = False Then
                        _IDUbicacion = _Ubicacion.IDUbicacion
                    End If
                Else
                    _IDUbicacion = Nothing
                End If
            Else
                _IDUbicacion = Nothing
            End If
        End If
    End Sub

    Private Sub _RevisaUbicacion()
        Select Case _Ubicacion.IDTipoUbicacion
            Case TipoUbicacion.Simple
                _RevisaSimple()
            Case TipoUbicacion.Multiple
                _RevisaNoSimple()
            Case TipoUbicacion.Fila
                _RevisaNoSimple()
            Case TipoUbicacion.Fondo
                _RevisaNoSimple()
            Case TipoUbicacion.Tunel
                _RevisaNoSimple()
        End Select
    End Sub

    ''' <summary>
    ''' Queries the free, unlocked locations of the current range for the given use, then checks
    ''' each row in the returned order until one is accepted or an error occurs.
    ''' </summary>
    Private Sub _UbicacionEnRango(ByVal iIDUsoUbicacion As Integer)

        Dim oUbicacion As New Ubicacion_Class
        Dim oVariables As New VariablesRF_Class
        Dim oUbicacionData As DataSet
        Dim dtUbicacion As DataTable
        Dim iFila As Integer = 0

        oUbicacion.Comando = _Contenedor.Comando
        oUbicacion.IDBodega = _Contenedor.IDBodega
        oUbicacion.IDNave = _RangoUbicacion.IDNave
        oUbicacion.IDArea = _RangoUbicacion.IDArea
        oUbicacion.IDSector = _RangoUbicacion.IDSector
        oUbicacion.IDPasillo = _RangoUbicacion.IDPasillo
        oUbicacion.IDLado = _RangoUbicacion.IDLado
        oUbicacion.IDBloqueo = Bloqueo.SinBloqueo
        oUbicacion.IDUsoUbicacion = iIDUsoUbicacion
        ' Leaving the type unset means Simple and non-simple locations come back together, each
        ' checked by its own rule.
        oUbicacion.IDTipoUbicacion = Nothing
        oUbicacion.IDEstadoUbicacion = EstadoUbicacion.Libre
        oUbicacion.PosXI = _RangoUbicacion.PosXI
        oUbicacion.PosXF = _RangoUbicacion.PosXF
        oUbicacion.PosYI = _RangoUbicacion.PosYI
        oUbicacion.PosYF = _RangoUbicacion.PosYF
        ' The value stored for this user under the key "IDUbicacion" is passed to the query as is.
        oUbicacion.IDUbicacion = oVariables.ObtieneValor(IDUsuario, "IDUbicacion")
        oUbicacionData = oUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.AlmacenGeneral)

        If oUbicacion.Err = False Then
            dtUbicacion = oUbicacionData.Tables(0)
            If dtUbicacion.Rows.Count > 0 Then
                For Each oFila As DataRow In dtUbicacion.Rows
                    ' Each row is first copied into the reused query object and then into
                    ' _Ubicacion, which the check methods read.
                    oUbicacion.IDBodega = dtUbicacion.Rows(iFila).Item("IDBodega")
                    oUbicacion.IDUbicacion = dtUbicacion.Rows(iFila).Item("IDUbicacion")
                    oUbicacion.IDNave = dtUbicacion.Rows(iFila).Item("IDNave")
                    oUbicacion.IDArea = dtUbicacion.Rows(iFila).Item("IDArea")
                    oUbicacion.IDSector = dtUbicacion.Rows(iFila).Item("IDSector")
                    oUbicacion.IDPasillo = dtUbicacion.Rows(iFila).Item("IDPasillo")
                    oUbicacion.IDLado = dtUbicacion.Rows(iFila).Item("IDLado")
                    oUbicacion.IDBloqueo = dtUbicacion.Rows(iFila).Item("IDBloqueo")
                    oUbicacion.IDUsoUbicacion = dtUbicacion.Rows(iFila).Item("IDUsoUbicacion")
                    oUbicacion.IDTipoUbicacion = dtUbicacion.Rows(iFila).Item("IDTipoUbicacion")
                    oUbicacion.PosX = dtUbicacion.Rows(iFila).Item("PosX")
                    oUbicacion.PosY = dtUbicacion.Rows(iFila).Item("PosY")
                    oUbicacion.Capacidad = dtUbicacion.Rows(iFila).Item("Capacidad")
                    ' A DBNull name becomes Nothing instead of being assigned as DBNull.
                    oUbicacion.NombreUbicacion = IIf(dtUbicacion.Rows(iFila).IsNull("NombreUbicacion"), Nothing, dtUbicacion.Rows(iFila).Item("NombreUbicacion"))
                    _Ubicacion.Reinicia()
                    _Ubicacion.Asigna(oUbicacion)
                    _RevisaUbicacion()
                    If _Err = True Then Exit For
                    ' A positive _IDUbicacion means the candidate was accepted and already had its
                    ' state written.
                    If _IDUbicacion > 0 Then Exit For
                    iFila += 1
                Next
            End If
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If

        If Not oUbicacionData Is Nothing Then
            oUbicacionData.Dispose()
            oUbicacionData = Nothing
        End If

        If Not dtUbicacion Is Nothing Then
            dtUbicacion.Dispose()
            dtUbicacion = Nothing
        End If

        oVariables = Nothing
        oUbicacion = Nothing

    End Sub

    ''' <summary>
    ''' Tries the ranges in array order, which is priority order, and stops at the first error or
    ''' the first accepted location.
    ''' </summary>
    Private Sub _UbicacionAlmacenGeneral(ByVal iIDUsoUbicacion As Integer, ByVal ArregloRangoUbicacion As Rango())
        Dim i As Integer
        For i = 0 To ArregloRangoUbicacion.Length - 1
            _RangoUbicacion.Reinicia()
            _RangoUbicacion.AsignaDeArreglo(ArregloRangoUbicacion(i))
            _UbicacionEnRango(iIDUsoUbicacion)
            If _Err = True Then Exit For
            If _IDUbicacion > 0 Then Exit For
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the ByRef array with one Rango per configuration row. For example, three rows grow
    ''' it through ReDim Preserve to indices 0, 1 and 2, giving a length of 3. With no rows it sets
    ''' an error and the caller's single default element is left untouched.
    ''' </summary>
    Private Sub _DatosRangoTipoContenedor(ByRef ArregloRangoTipoContenedor As Rango())

        Dim oRangoTipoContenedor As New RangoTipoContenedor_Class
        Dim oRangoTipoContenedorData As DataSet
        Dim dtRangoTipoContenedor As DataTable
        Dim i As Integer = 0

        oRangoTipoContenedor.IDBodega = _Contenedor.IDBodega
        oRangoTipoContenedor.IDCompania = _Contenedor.IDCompania
        oRangoTipoContenedor.IDTipoContenedor = _Contenedor.IDTipoContenedor
        ' Ordering by Prioridad ascending within the fixed key fields makes the array order the
        ' order in which ranges are searched.
        oRangoTipoContenedor.CampoOrdena = "IDBodega, IDCompania, IDTipoContenedor, Prioridad"
        oRangoTipoContenedor.TipoOrdena = "ASC"
        oRangoTipoContenedorData = oRangoTipoContenedor.SeleccionaBuscaGeneral()

        If oRangoTipoContenedor.Err = False Then
            dtRangoTipoContenedor = oRangoTipoContenedorData.Tables(0)
            If dtRangoTipoContenedor.Rows.Count > 0 Then
                ' Resets the array to one element before filling, so no entries from an earlier
                ' call remain.
                ReDim ArregloRangoTipoContenedor(0)
                For Each oFila As DataRow In dtRangoTipoContenedor.Rows
                    oRangoTipoContenedor.IDNave = dtRangoTipoContenedor.Rows(i).Item("IDNave")
                    oRangoTipoContenedor.IDArea = dtRangoTipoContenedor.Rows(i).Item("IDArea")
                    oRangoTipoContenedor.IDSector = dtRangoTipoContenedor.Rows(i).Item("IDSector")
                    oRangoTipoContenedor.IDPasillo = dtRangoTipoContenedor.Rows(i).Item("IDPasillo")
                    oRangoTipoContenedor.IDLado = dtRangoTipoContenedor.Rows(i).Item("IDLado")
                    oRangoTipoContenedor.PosXI = dtRangoTipoContenedor.Rows(i).Item("PosXI")
                    oRangoTipoContenedor.PosYI = dtRangoTipoContenedor.Rows(i).Item("PosYI")
                    oRangoTipoContenedor.PosXF = dtRangoTipoContenedor.Rows(i).Item("PosXF")
                    oRangoTipoContenedor.PosYF = dtRangoTipoContenedor.Rows(i).Item("PosYF")
                    ReDim Preserve ArregloRangoTipoContenedor(i)
                    ArregloRangoTipoContenedor(i).Reinicia()
                    ArregloRangoTipoContenedor(i).AsignaTipoContenedor(oRangoTipoContenedor)
                    i += 1
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RangoTipoContenedor para la IDBodega " & oRangoTipoContenedor.IDBodega.ToString() & " IDCompania " & oRangoTipoContenedor.IDCompania.ToString() & " IDTipoContenedor " & oRangoTipoContenedor.IDTipoContenedor.ToString()
            End If
        Else
            _Err = oRangoTipoContenedor.Err
            _ErrorStr = oRangoTipoContenedor.ErrorStr
        End If

        If Not oRangoTipoContenedorData Is Nothing Then
            oRangoTipoContenedorData.Dispose()
            oRangoTipoContenedorData = Nothing
        End If

        If Not dtRangoTipoContenedor Is Nothing Then
            dtRangoTipoContenedor.Dispose()
            dtRangoTipoContenedor = Nothing
        End If

        oRangoTipoContenedor = Nothing

    End Sub

    ''' <summary>
    ''' Loads the ranges configured for the container type and searches them only when loading
    ''' succeeded.
    ''' </summary>
    Private Sub _AlmacenGeneral(ByVal iIDUsoUbicacion As Integer)
        Dim ArregloRangoTipoContenedor(0) As Rango
        _DatosRangoTipoContenedor(ArregloRangoTipoContenedor)
        If _Err = False Then _UbicacionAlmacenGeneral(iIDUsoUbicacion, ArregloRangoTipoContenedor)
    End Sub

    ''' <summary>
    ''' A task in state 4 or 1 is reserved for the current user: type 2, state 5, destination
    ''' unchanged. If it is already in state 5 for the same user the call succeeds without writing,
    ''' and for another user it fails. Any other state is an error.
    ''' </summary>
    Private Sub _ApartaDatosConjuntoTarea(ByVal sIDConjunto As String)
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        oConjuntoTarea.Comando = _Contenedor.Comando
        oConjuntoTarea.IDConjunto = sIDConjunto
        oConjuntoTarea.SeleccionaProceso()
        If oConjuntoTarea.Err = False Then
            If oConjuntoTarea.IDEstadoTarea = EstadoTarea.PorEjecutarPorUsuario Or oConjuntoTarea.IDEstadoTarea = EstadoTarea.PorProcesarPorColaDePeticiones Then
                _ModificaConjuntoTarea(oConjuntoTarea, TipoTarea.PorAsignarUbicacion, EstadoTarea.EnProcesoUsuario, IDUsuario, oConjuntoTarea.IDUbicacionFinal)
            ElseIf oConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                If oConjuntoTarea.IDUsuario = IDUsuario Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & sIDConjunto & " lo esta procesando el usuario " & oConjuntoTarea.IDUsuario
                End If
            Else
                _Err = True
                ' ToString on the enum value gives its name, not the number 1.
                _ErrorStr = "El conjunto " & sIDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.PorProcesarPorColaDePeticiones.ToString()
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If
        oConjuntoTarea = Nothing
    End Sub

    ''' <summary>
    ''' The pallets are listed by IDContenedor alone; the container record itself is not loaded on
    ''' this path.
    ''' </summary>
    Private Sub _ApartaContenedor()
        _Contenedor.Comando = TransaccionDB.cmd
        _DatosConjuntoEnContenedor(Tipo.ApartadoContenedor)
    End Sub

    ''' <summary>
    ''' After a pallet is placed, its task becomes type 3 in state 4 with _IDUbicacion as the final
    ''' destination.
    ''' </summary>
    Private Sub _DatosConjuntoTarea(ByVal sIDConjunto As String)
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        ' Left as Nothing, so the saved task carries no user.
        Dim iIDUsuario As String = Nothing
        oConjuntoTarea.Comando = _Contenedor.Comando
        oConjuntoTarea.IDConjunto = sIDConjunto
        oConjuntoTarea.SeleccionaProceso()
        If oConjuntoTarea.Err = False Then
            _ModificaConjuntoTarea(oConjuntoTarea, TipoTarea.PorConfirmarUbicacion, EstadoTarea.PorEjecutarPorUsuario, iIDUsuario, _IDUbicacion)
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If
        oConjuntoTarea = Nothing
    End Sub

    ''' <summary>
    ''' Logs the pallet as it is after its location change, stamped with the current time, user,
    ''' role, transaction type 3 and the chosen location. Document, detail and equipment fields are
    ''' left empty.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal Conjunto As Conjunto_Class)
        With New TransConjunto_Class
            .Comando = _Contenedor.Comando
            .CopiaConjunto(Conjunto)
            .FechaHora = Date.Now
            .IDUsuario = IDUsuario
            .IDTipoTransaccion = IDTipoTransaccion
            .IDDocumentoMovimientoInterno = Nothing
            .IDDocumentoSalida = Nothing
            .IDDetalleSalida = Nothing
            .IDSubdetalleSalida = Nothing
            .IDUbicacion = _IDUbicacion
            .IDRol = IDRol
            .IDEquipo = Nothing
            .Agrega()
            If .Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reads the pallet by key, writes the chosen location, logs the transaction and updates the
    ''' task, in that order. It stops at the first failure, so a pallet can be moved without its log
    ''' or task change if a later step fails.
    ''' </summary>
    Private Sub _AsignacionUbicacion(ByVal sIDConjunto As String)
        Dim oConjunto As New Conjunto_Class
        oConjunto.Comando = _Contenedor.Comando
        oConjunto.IDConjunto = sIDConjunto
        oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If oConjunto.Err = False Then
            oConjunto.IDUbicacion = _IDUbicacion
            oConjunto.Modifica()
            If oConjunto.Err = False Then
                _AgregaTransConjunto(oConjunto)
                If _Err = False Then
                    _DatosConjuntoTarea(oConjunto.IDConjunto)
                End If
            Else
                _Err = oConjunto.Err
                _ErrorStr = oConjunto.ErrorStr
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If
        oConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Only general storage (use 1) is searched; any other use returns with _Err and _IDUbicacion
    ''' unchanged.
    ''' </summary>
    Private Sub _RecorreUsoUbicacion(ByVal iIDUsoUbicacion As Integer)
        If iIDUsoUbicacion = UsoUbicacion.AlmacenGeneral Then
            _AlmacenGeneral(iIDUsoUbicacion)
        End If
    End Sub

    ''' <summary>
    ''' Finds a location for the container by walking its configured uses in the order returned;
    ''' only AlmacenGeneral is searched. _IDUbicacion starts at 0.
    ''' </summary>
    Private Sub _DatosConfiguracionContenedorUbica()
        ' Reads the container's configured uses and gives up with a message when all of them are
        ' tried and none yields a location.
        Dim oConfiguracionContenedorUbica As New ConfiguracionContenedorUbica_Class
        Dim oVariables As New VariablesRF_Class
        Dim oConfiguracionContenedorUbicaData As DataSet
        Dim dtConfiguracionContenedorUbica As DataTable
        Dim i As Integer = 0

        _IDUbicacion = Nothing

        oConfiguracionContenedorUbica.IDBodega = _Contenedor.IDBodega
        oConfiguracionContenedorUbica.IDCompania = _Contenedor.IDCompania
        oConfiguracionContenedorUbica.IDTipoContenedor = _Contenedor.IDTipoContenedor
        ' Each row supplies one IDUsoUbicacion, tried in the order the query returns them.
        oConfiguracionContenedorUbicaData = oConfiguracionContenedorUbica.Selecciona(0)

        If oConfiguracionContenedorUbica.Err = False Then
            dtConfiguracionContenedorUbica = oConfiguracionContenedorUbicaData.Tables(0)
            If dtConfiguracionContenedorUbica.Rows.Count > 0 Then
                For Each oFila As DataRow In dtConfiguracionContenedorUbica.Rows
                    oConfiguracionContenedorUbica.IDUsoUbicacion = dtConfiguracionContenedorUbica.Rows(i).Item("IDUsoUbicacion")
                    _RecorreUsoUbicacion(oConfiguracionContenedorUbica.IDUsoUbicacion)
                    If _Err = True Then Exit For
                    If _IDUbicacion > 0 Then Exit For
                    i += 1
                Next
                ' Reached after the loop, so the error here means every configured use was tried
                ' without finding a free location.
                If _Err = False And _IDUbicacion = Nothing Then
                    _Err = True
                    _ErrorStr = "No hay ubicaciones disponibles. Puede ser que el almacen este lleno o los valores tanto en RangoTipoContenedor o ConfiguracionContenedorUbica no sean los correctos"
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionContenedorUbica para el IDBodega " & oConfiguracionContenedorUbica.IDBodega.ToString() & " IDCompania " & oConfiguracionContenedorUbica.IDCompania.ToString() & " IDTipoContenedor " & oConfiguracionContenedorUbica.IDTipoContenedor.ToString()
            End If
        Else
            _Err = oConfiguracionContenedorUbica.Err
            _ErrorStr = oConfiguracionContenedorUbica.ErrorStr
        End If

        If Not oConfiguracionContenedorUbicaData Is Nothing Then
            oConfiguracionContenedorUbicaData.Dispose()
            oConfiguracionContenedorUbicaData = Nothing
        End If

        If Not dtConfiguracionContenedorUbica Is Nothing Then
            dtConfiguracionContenedorUbica.Dispose()
            dtConfiguracionContenedorUbica = Nothing
        End If

        oConfiguracionContenedorUbica = Nothing

    End Sub

    ''' <summary>
    ''' Loads the container by ID into _Contenedor, which supplies IDBodega, IDCompania and
    ''' IDTipoContenedor to the configuration and range queries.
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
    ''' Runs the assignment in order: load the container, find and mark a location, then move each
    ''' pallet there. Each step runs only when the one before left no error.
    ''' </summary>
    Private Sub _AsignaUbicacion()
        _IDUbicacion = Nothing
        IDTipoTransaccion = TipoTransaccion.AsignaUbicacion
        _Contenedor.Comando = TransaccionDB.cmd
        _DatosContenedor()
        If _Err = False Then
            _DatosConfiguracionContenedorUbica()
            If _Err = False Then
                _DatosConjuntoEnContenedor(Tipo.UbicacionContenedor)
            End If
        End If
        ' Clears the loaded container and its command even after a failure, so the next call
        ' starts from empty state.
        _Contenedor = New Contenedor_Class
    End Sub

    ''' <summary>
    ''' Releases a reservation only when the task is in state 5 for the same user. It goes back to
    ''' state 1 with type 2, no user and its destination unchanged, and any other state or user is
    ''' an error.
    ''' </summary>
    Private Sub _RechazaDatosConjuntoTarea(ByVal sIDConjunto As String)
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim iIDUsuario As String = Nothing
        oConjuntoTarea.Comando = _Contenedor.Comando
        oConjuntoTarea.IDConjunto = sIDConjunto
        oConjuntoTarea.SeleccionaProceso()
        If oConjuntoTarea.Err = False Then
            If oConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                If oConjuntoTarea.IDUsuario = IDUsuario Then
                    _ModificaConjuntoTarea(oConjuntoTarea, TipoTarea.PorAsignarUbicacion, EstadoTarea.PorProcesarPorColaDePeticiones, iIDUsuario, oConjuntoTarea.IDUbicacionFinal)
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & sIDConjunto & " lo esta procesando el usuario " & oConjuntoTarea.IDUsuario
                End If
            Else
                _Err = True
                _ErrorStr = "El conjunto " & sIDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.EnProcesoUsuario.ToString()
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If
        oConjuntoTarea = Nothing
    End Sub

    ''' <summary>
    ''' Sets the shared command and lists the container's pallets to release each one.
    ''' </summary>
    Private Sub _RechazaContenedor()
        _Contenedor.Comando = TransaccionDB.cmd
        _DatosConjuntoEnContenedor(Tipo.RechazoApartadoContenedor)
    End Sub

    ''' <summary>
    ''' Every check overwrites _ErrorStr, so only the last failing check's message remains. For
    ''' example, a missing container and a missing user together report "Falta el IDUsuario".
    ''' </summary>
    Public Sub ApartaContenedorParaUbica(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByRef oTransaccionDB As Object)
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
        If oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If _Err = False Then
            Me.IDContenedor = sIDContenedor
            Me.IDUsuario = sIDUsuario
            Me.TransaccionDB = oTransaccionDB
            _ApartaContenedor()
        End If
    End Sub

    ''' <summary>
    ''' Also requires a non-zero role, which goes into each transaction record. The chosen location
    ''' is read afterwards through the IDUbicacion property.
    ''' </summary>
    Public Sub AsignaUbicacion(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByVal iIDRol As Integer, ByRef oTransaccionDB As Object)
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
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If _Err = False Then
            Me.IDContenedor = sIDContenedor
            Me.IDUsuario = sIDUsuario
            Me.IDRol = iIDRol
            Me.TransaccionDB = oTransaccionDB
            _AsignaUbicacion()
        End If
    End Sub

    ''' <summary>
    ''' Only the container and user are checked here before the release runs on the transaction
    ''' passed in.
    ''' </summary>
    Public Sub RechazaContenedorParaUbica(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByRef oTransaccionDB As Object)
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
        If _Err = False Then
            Me.IDContenedor = sIDContenedor
            Me.IDUsuario = sIDUsuario
            Me.TransaccionDB = oTransaccionDB
            _RechazaContenedor()
        End If
    End Sub

    ''' <summary>
    ''' Fields start at their defaults, with a new empty Contenedor_Class and IDUbicacion at 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

End Class
