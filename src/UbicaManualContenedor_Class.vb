''' <summary>
''' Chooses a storage location for a container inside a database transaction supplied by the caller,
''' then gives each conjunto of that container the new location. AsignaUbicacion validates its
''' inputs and runs _AsignaUbicacion. That method loads the container, walks its placement
''' configuration and the prioritised coordinate ranges for its type, and tests free, unblocked
''' locations until one has room. The accepted location's state is written, and each conjunto gets
''' the location, a history row and an updated task. All helpers share _Contenedor.Comando (taken
''' from TransaccionDB.cmd), _Err/_ErrorStr, _Ubicacion and _IDUbicacion, and each step runs only if
''' the previous one left _Err False.
''' </summary>
Public Class UbicaManualContenedor_Class
    Inherits ErrorGenerica_Class

#Region " Definiciones "

    ''' <summary>
    ''' Selects what _DatosConjuntoEnContenedor does with each conjunto; only UbicacionContenedor
    ''' leads to _AsignacionUbicacion.
    ''' </summary>
    Private Enum Tipo
        ApartadoContenedor
        UbicacionContenedor
        RechazoApartadoContenedor

    End Enum

    ''' <summary>
    ''' Code stored in IDTipoTransaccion and written into each TransConjunto history row.
    ''' </summary>
    Private Enum TipoTransaccion

        AsignaUbicacion = 3

    End Enum

    ''' <summary>
    ''' Compared with IDTipoUbicacion of a candidate location: Simple gets the empty-location test,
    ''' and the other four share the capacity test in _RevisaNoSimple.
    ''' </summary>
    Private Enum TipoUbicacion

        Simple = 1
        Multiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5

    End Enum

    ''' <summary>
    ''' Only AlmacenGeneral is handled by _RecorreUsoUbicacion; other uses read from configuration
    ''' are passed over.
    ''' </summary>
    Private Enum UsoUbicacion

        AlmacenGeneral = 1

    End Enum

    ''' <summary>
    ''' Written to a location by _ModificaEstadoUbicacion, and also used as a filter so the search
    ''' lists only Libre locations.
    ''' </summary>
    Private Enum EstadoUbicacion

        Libre = 1
        Ocupado = 2

    End Enum

    ''' <summary>
    ''' Search filter: only locations with this blocking value are listed.
    ''' </summary>
    Private Enum Bloqueo

        SinBloqueo = 1

    End Enum

    ''' <summary>
    ''' PorConfirmarUbicacion and Traspaso are the task types counted as pending arrivals at a
    ''' location; PorConfirmarUbicacion is also set on each conjunto's task after assignment.
    ''' </summary>
    Private Enum TipoTarea

        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
        Traspaso = 6

    End Enum

    ''' <summary>
    ''' Only PorEjecutarPorUsuario is used here, set on the task after the location is assigned.
    ''' </summary>
    Private Enum EstadoTarea

        PorProcesarPorColaDePeticiones = 1
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5

    End Enum

    ''' <summary>
    ''' Working copy of the container; its Comando is the transaction command every helper copies,
    ''' and _AsignaUbicacion replaces the object when done so no loaded data carries into the next
    ''' call.
    ''' </summary>
    Private _Contenedor As New Contenedor_Class
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer
    Private _IDRol As Integer

    ''' <summary>
    ''' Search result: 0 means none yet, every search loop stops as soon as it becomes positive, and
    ''' it is the location written into each conjunto, history row and task.
    ''' </summary>
    Private _IDUbicacion As Long
    ''' <summary>
    ''' These coordinates are filled by _Coordenadas whenever a location's state is changed
    ''' successfully, so they describe the last location touched, which may be one later rejected
    ''' for being over capacity.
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
    ''' Late-bound transaction object; commit, rollback, cmd, Err and ErrorStr are resolved at run
    ''' time, so any object exposing those members fits.
    ''' </summary>
    Private _TransaccionDB As Object
    ''' <summary>
    ''' Search window from one RangoTipoContenedor row: fixed nave, area, sector, pasillo and lado
    ''' plus start (I) and end (F) X/Y bounds passed to the location query.
    ''' </summary>
    Private Structure Rango

        Public IDNave As Integer
        Public IDArea As Integer
        Public IDSector As Integer
        Public IDPasillo As String
        Public IDLado As Integer
        Public PosXI As Integer
        Public PosYI As Integer
        Public PosXF As Integer
        Public PosYF As Integer

        ''' <summary>
        ''' Clears every field so no value of the previous range survives when the next one is
        ''' copied in.
        ''' </summary>
        Sub Reinicia()

            IDNave = 0
            IDArea = 0
            IDSector = 0
            IDPasillo = Nothing
            IDLado = 0
            PosXI = 0
            PosYI = 0
            PosXF = 0
            PosYF = 0

        End Sub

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

        ''' <summary>
        ''' Copies one range from the array built by _DatosRangoTipoContenedor into _RangoUbicacion.
        ''' </summary>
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
    ''' Range currently searched by _UbicacionEnRango; _UbicacionAlmacenGeneral reloads it before
    ''' each call.
    ''' </summary>
    Private _RangoUbicacion As Rango

    ''' <summary>
    ''' Snapshot of the candidate location under test; the counting helpers,
    ''' _ModificaEstadoUbicacion and _Coordenadas all read it, so it must be loaded before
    ''' _RevisaUbicacion runs.
    ''' </summary>
    Private Structure Localidad

        Public IDBodega As Integer
        Public IDUbicacion As Integer
        Public IDNave As Integer
        Public IDArea As Integer
        Public IDSector As Integer
        Public IDPasillo As String
        Public IDLado As Integer
        Public IDBloqueo As Integer
        Public IDUsoUbicacion As Integer
        Public IDTipoUbicacion As Integer
        Public PosX As Integer
        Public PosY As Integer
        Public Capacidad As Integer
        Public NombreUbicacion As String

        ''' <summary>
        ''' Called before Asigna so each candidate starts from a blank record.
        ''' </summary>
        Sub Reinicia()

            IDBodega = 0
            IDUbicacion = 0
            IDNave = 0
            IDArea = 0
            IDSector = 0
            IDPasillo = Nothing
            IDLado = 0
            IDBloqueo = 0
            IDUsoUbicacion = 0
            IDTipoUbicacion = 0
            PosX = 0
            PosY = 0
            Capacidad = 0
            NombreUbicacion = Nothing

        End Sub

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
            Capacidad = Ubicacion.Capacidad
            NombreUbicacion = Ubicacion.NombreUbicacion

        End Sub

    End Structure
    Private _Ubicacion As Localidad

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Kept inside _Contenedor rather than in its own field, so replacing _Contenedor also clears
    ''' it.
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

    ''' <summary>
    ''' Set to TipoTransaccion.AsignaUbicacion by _AsignaUbicacion and copied into each history row.
    ''' </summary>
    Private Property IDTipoTransaccion() As Integer

        Get

            Return _IDTipoTransaccion

        End Get

        Set(ByVal Value As Integer)

            _IDTipoTransaccion = Value

        End Set

    End Property

    ''' <summary>
    ''' Set by AsignaUbicacion and recorded on each history row.
    ''' </summary>
    Private Property IDRol() As Integer

        Get

            Return _IDRol

        End Get

        Set(ByVal Value As Integer)

            _IDRol = Value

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

    ''' <summary>
    ''' Callers can preset this, but _AsignaUbicacion resets it to 0 before searching.
    ''' </summary>
    Public Property IDUbicacion() As Long

        Get

            Return _IDUbicacion

        End Get

        Set(ByVal Value As Long)

            _IDUbicacion = Value

        End Set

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

#End Region


#Region " Metodos Privados de Transaccion "

    ''' <summary>
    ''' Rolls back and overwrites the stored error only when the rollback itself fails, so an
    ''' earlier error message survives a clean rollback.
    ''' </summary>
    Private Sub _Rollback()

        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Ends the transaction according to the current error state. With no error it commits; a
    ''' failed commit is recorded and followed by a rollback. With an error it rolls back. A
    ''' rollback failure replaces whatever error was stored.
    ''' </summary>
    Private Sub _Procesa()

        If _Err = False Then

            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr

                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If

        Else

            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If

        End If

    End Sub

#End Region


#Region " Metodos Privados "

    ''' <summary>
    ''' Writes type, destination, state and user into an already loaded task and saves it; _Err
    ''' mirrors the save result.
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
    ''' Publishes the candidate in _Ubicacion as the result: _IDUbicacion plus the read-only
    ''' coordinate properties.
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
    ''' Changes only the state of the location in _Ubicacion, using a separate Ubicacion_Class on
    ''' the shared command so the change joins the caller's transaction. On success _Coordenadas
    ''' copies the location into the result fields, though callers may still reset _IDUbicacion
    ''' afterwards.
    ''' </summary>
    Private Sub _ModificaEstadoUbicacion(ByVal iIDEstadoUbicacion As Integer)

        Dim UbicacionNueva As New Ubicacion_Class

        UbicacionNueva.Comando = _Contenedor.Comando
        UbicacionNueva.IDBodega = _Ubicacion.IDBodega
        UbicacionNueva.IDUbicacion = _Ubicacion.IDUbicacion

        UbicacionNueva.IDEstadoUbicacion = iIDEstadoUbicacion

        UbicacionNueva.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)
        If UbicacionNueva.Err = False Then
            _Err = False
            _ErrorStr = Nothing

            _Coordenadas()

        Else
            _Err = UbicacionNueva.Err
            _ErrorStr = UbicacionNueva.ErrorStr
        End If

        UbicacionNueva = Nothing

    End Sub

    ''' <summary>
    ''' Lists the conjuntos registered to the container and, for UbicacionContenedor, assigns each
    ''' the chosen location in row order. A container with no conjuntos is reported as an error.
    ''' </summary>
    Private Sub _DatosConjuntoEnContenedor(ByVal iTipo As Tipo)

        Dim Conjunto As New Conjunto_Class

        Dim boDatos As DataSet

        Dim TablaDatos As DataTable
        Dim Renglon As DataRow
        Dim iRenglon As Integer = 0
        Dim sIDConjunto As String

        Conjunto.Comando = _Contenedor.Comando

        Conjunto.IDContenedor = IDContenedor

        boDatos = Conjunto.SeleccionaBuscaGeneral(False)
        If Conjunto.Err = False Then

            TablaDatos = boDatos.Tables(0)
            If TablaDatos.Rows.Count > 0 Then

                For Each Renglon In TablaDatos.Rows

                    ' iRenglon advances in step with the For Each, so Rows(iRenglon) is the same
                    ' row as Renglon.
                    sIDConjunto = TablaDatos.Rows(iRenglon)("IDConjunto")
                    Select Case iTipo

                        Case Tipo.UbicacionContenedor

                            _AsignacionUbicacion(sIDConjunto)

                        Case Tipo.ApartadoContenedor

                        Case Tipo.RechazoApartadoContenedor

                    End Select

                    ' Stops at the first conjunto whose update failed; conjuntos already updated
                    ' keep their changes within the transaction.
                    If Err = True Then
                        Exit For
                    End If

                    iRenglon = iRenglon + 1

                Next

            Else

                _Err = True
                _ErrorStr = "El contenedor no tiene asociado ningun pallet"

            End If

        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        ' The guards are needed because after a failed query boDatos and TablaDatos were never
        ' assigned and are still Nothing.
        If boDatos Is Nothing = False Then
            boDatos.Dispose()
            boDatos = Nothing
        End If
        If TablaDatos Is Nothing = False Then
            TablaDatos.Dispose()
            TablaDatos = Nothing
        End If
        Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Adds the pending-task count plus one to the stored count and compares the sum with capacity.
    ''' With Capacidad 4: 2 stored + 1 pending + 1 = 4 marks the location Ocupado and accepts it. 1
    ''' + 1 + 1 = 3 keeps it Libre and accepts it. 3 + 1 + 1 = 5 marks it Ocupado but leaves
    ''' _IDUbicacion at 0, so the search moves on.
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
            _ModificaEstadoUbicacion(EstadoUbicacion.Ocupado)
            If _Err = False Then
                _IDUbicacion = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Capacity test for Multiple, Fila, Fondo and Tunel locations: counts conjuntos already stored
    ''' and those in pending tasks aimed at the location, then lets _ComparaConjunto decide. If
    ''' either count fails, _Err stays set and nothing is compared.
    ''' </summary>
    Private Sub _RevisaNoSimple()

        Dim iNumeroConjuntos As Integer
        Dim iNumeroConjuntosTarea As Integer
        Dim bComparaConjunto As Boolean

        iNumeroConjuntos = _CuentaConjuntoPorUbicacionEnDestino()
        If _Err = False Then

            bComparaConjunto = True
            If _Err = False Then

                If bComparaConjunto = True Then
                    iNumeroConjuntosTarea = _CuentaConjuntoTareaPorUbicacionEnDestino()
                    If _Err = False Then

                        bComparaConjunto = True
                        If _Err = False Then

                            If bComparaConjunto = True Then
                                _ComparaConjunto(iNumeroConjuntos, iNumeroConjuntosTarea)
                            Else
                                _IDUbicacion = 0
                            End If
                        End If
                    End If
                Else
                    _IDUbicacion = 0
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Counts pending tasks whose final location is the candidate, for types PorConfirmarUbicacion
    ''' and Traspaso; the list string is built from the enum values, giving "3,6". Two count options
    ''' are summed. On failure it returns 0 with _Err set, so callers check _Err before trusting the
    ''' number.
    ''' </summary>
    Private Function _CuentaConjuntoTareaPorUbicacionEnDestino() As Integer

        Dim iCantidadTotal As Integer
        Dim ConjuntoTarea As New ConjuntoTarea_Class

        Dim lCantidad As Long = 0
        Dim lCantidadProceso As Long = 0

        ConjuntoTarea.Comando = _Contenedor.Comando
        ConjuntoTarea.IDBodega = _Ubicacion.IDBodega
        ConjuntoTarea.IDUbicacionFinal = _Ubicacion.IDUbicacion
        ConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso

        lCantidad = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTarea)
        If ConjuntoTarea.Err = False Then

            lCantidadProceso = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTareaContenedor)
            If ConjuntoTarea.Err = False Then

                ' The Long sum is narrowed implicitly to Integer.
                iCantidadTotal = lCantidad + lCantidadProceso
                _Err = False
                _ErrorStr = Nothing

            Else
                _Err = ConjuntoTarea.Err
                _ErrorStr = ConjuntoTarea.ErrorStr
            End If

        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

        ConjuntoTarea = Nothing
        Return iCantidadTotal

    End Function

    ''' <summary>
    ''' Same pattern for conjuntos already recorded at the candidate: two pallet counts are summed,
    ''' and it returns 0 with _Err set on failure.
    ''' </summary>
    Private Function _CuentaConjuntoPorUbicacionEnDestino() As Integer

        Dim iCantidadTotal As Integer
        Dim Conjunto As New Conjunto_Class

        Dim lCantidad As Long = 0
        Dim lCantidadProceso As Long = 0

        Conjunto.Comando = _Contenedor.Comando
        Conjunto.IDBodega = _Ubicacion.IDBodega
        Conjunto.IDUbicacion = _Ubicacion.IDUbicacion

        lCantidad = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Conjunto.Err = False Then

            lCantidadProceso = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
            If Conjunto.Err = False Then

                iCantidadTotal = lCantidad + lCantidadProceso
                _Err = False
                _ErrorStr = Nothing

            Else
                _Err = Conjunto.Err
                _ErrorStr = Conjunto.ErrorStr
            End If

        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing
        Return iCantidadTotal

    End Function

    ''' <summary>
    ''' A Simple location is accepted only when it holds nothing and no pending task targets it; it
    ''' is then marked Ocupado at once. Any nonzero count leaves _IDUbicacion at 0 so the next
    ''' candidate is tried.
    ''' </summary>
    Private Sub _RevisaSimple()

        Dim iNumeroConjuntos As Integer

        iNumeroConjuntos = _CuentaConjuntoPorUbicacionEnDestino()
        If _Err = False Then

            If iNumeroConjuntos = 0 Then

                iNumeroConjuntos = _CuentaConjuntoTareaPorUbicacionEnDestino()
                ' If the count failed, control reaches the else branch with _Err still True, which
                ' ends the caller's loop.
                If _Err = False AndAlso iNumeroConjuntos = 0 Then

                    _ModificaEstadoUbicacion(EstadoUbicacion.Ocupado)
                    If _Err = False Then
                        _IDUbicacion = _Ubicacion.IDUbicacion
                    End If

                Else
                    _IDUbicacion = 0
                End If

            Else
                _IDUbicacion = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' A type outside the five listed matches no case, so the candidate is skipped with
    ''' _IDUbicacion still 0.
    ''' </summary>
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
    ''' Queries locations in the current range that belong to the container's bodega and are
    ''' unblocked, of the given use and Libre, of any location type. It tests them in returned order
    ''' until one is accepted or an error occurs.
    ''' </summary>
    Private Sub _UbicacionEnRango(ByVal iIDUsoUbicacion As Integer)

        Dim Ubicacion As New Ubicacion_Class

        Dim boDatos As DataSet

        Dim TablaDatos As DataTable
        Dim Renglon As DataRow
        Dim iRenglon As Integer = 0

        Ubicacion.Comando = _Contenedor.Comando
        Ubicacion.IDBodega = _Contenedor.IDBodega
        Ubicacion.IDNave = _RangoUbicacion.IDNave
        Ubicacion.IDArea = _RangoUbicacion.IDArea
        Ubicacion.IDSector = _RangoUbicacion.IDSector
        Ubicacion.IDPasillo = _RangoUbicacion.IDPasillo
        Ubicacion.IDLado = _RangoUbicacion.IDLado

        Ubicacion.IDBloqueo = Bloqueo.SinBloqueo
        Ubicacion.IDUsoUbicacion = iIDUsoUbicacion
        Ubicacion.IDTipoUbicacion = Nothing
        Ubicacion.IDEstadoUbicacion = EstadoUbicacion.Libre

        Ubicacion.PosXI = _RangoUbicacion.PosXI
        Ubicacion.PosXF = _RangoUbicacion.PosXF
        Ubicacion.PosYI = _RangoUbicacion.PosYI
        Ubicacion.PosYF = _RangoUbicacion.PosYF

        boDatos = Ubicacion.Selecciona(Ubicacion_Class.OpcionConsulta.AlmacenGeneral)
        If Ubicacion.Err = False Then

            TablaDatos = boDatos.Tables(0)
            If TablaDatos.Rows.Count > 0 Then

                For Each Renglon In TablaDatos.Rows

                    ' The same Ubicacion object is reused as a row buffer, then copied into
                    ' _Ubicacion, which the check helpers read.
                    Ubicacion.IDBodega = TablaDatos.Rows(iRenglon)("IDBodega")
                    Ubicacion.IDUbicacion = TablaDatos.Rows(iRenglon)("IDUbicacion")
                    Ubicacion.IDNave = TablaDatos.Rows(iRenglon)("IDNave")
                    Ubicacion.IDArea = TablaDatos.Rows(iRenglon)("IDArea")
                    Ubicacion.IDSector = TablaDatos.Rows(iRenglon)("IDSector")
                    Ubicacion.IDPasillo = TablaDatos.Rows(iRenglon)("IDPasillo")
                    Ubicacion.IDLado = TablaDatos.Rows(iRenglon)("IDLado")
                    Ubicacion.IDBloqueo = TablaDatos.Rows(iRenglon)("IDBloqueo")
                    Ubicacion.IDUsoUbicacion = TablaDatos.Rows(iRenglon)("IDUsoUbicacion")
                    Ubicacion.IDTipoUbicacion = TablaDatos.Rows(iRenglon)("IDTipoUbicacion")
                    Ubicacion.PosX = TablaDatos.Rows(iRenglon)("PosX")
                    Ubicacion.PosY = TablaDatos.Rows(iRenglon)("PosY")
                    Ubicacion.Capacidad = TablaDatos.Rows(iRenglon)("Capacidad")
                    ' A null NombreUbicacion is stored as Nothing instead of DBNull.
                    Ubicacion.NombreUbicacion = IIf(TablaDatos.Rows(iRenglon).IsNull("NombreUbicacion"), Nothing, TablaDatos.Rows(iRenglon)("NombreUbicacion"))

                    _Ubicacion.Reinicia()
                    _Ubicacion.Asigna(Ubicacion)

                    _RevisaUbicacion()
                    If _Err = True Then
                        Exit For
                    End If
                    ' A positive _IDUbicacion means the candidate was accepted, so the remaining
                    ' rows are not examined.
                    If _IDUbicacion > 0 Then
                        Exit For
                    End If
                    iRenglon = iRenglon + 1

                Next

            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If

        If boDatos Is Nothing = False Then
            boDatos.Dispose()
            boDatos = Nothing
        End If
        If TablaDatos Is Nothing = False Then
            TablaDatos.Dispose()
            TablaDatos = Nothing
        End If
        Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' Tries the ranges in array order, which is ascending Prioridad from
    ''' _DatosRangoTipoContenedor, and stops at the first accepted location or error.
    ''' </summary>
    Private Sub _UbicacionAlmacenGeneral(ByVal iIDUsoUbicacion As Integer, ByVal ArregloRangoUbicacion() As Rango)

        Dim iAreglo As Integer

        For iAreglo = 0 To ArregloRangoUbicacion.Length - 1 Step 1

            _RangoUbicacion.Reinicia()
            _RangoUbicacion.AsignaDeArreglo(ArregloRangoUbicacion(iAreglo))

            _UbicacionEnRango(iIDUsoUbicacion)
            If _Err = True Or _IDUbicacion > 0 Then
                Exit For
            End If

        Next iAreglo

    End Sub

    ''' <summary>
    ''' Fills the caller's array with every range row for the container's bodega, company and type,
    ''' sorted so lower Prioridad comes first. With no rows it reports an error naming the three
    ''' keys.
    ''' </summary>
    Private Sub _DatosRangoTipoContenedor(ByRef ArregloRangoTipoContenedor() As Rango)

        Dim RangoTipoContenedor As New RangoTipoContenedor_Class

        Dim boDatos As DataSet

        Dim TablaDatos As DataTable
        Dim Renglon As DataRow
        Dim iRenglon As Integer = 0

        RangoTipoContenedor.IDBodega = _Contenedor.IDBodega
        RangoTipoContenedor.IDCompania = _Contenedor.IDCompania
        RangoTipoContenedor.IDTipoContenedor = _Contenedor.IDTipoContenedor

        RangoTipoContenedor.CampoOrdena = "IDBodega, IDCompania, IDTipoContenedor, Prioridad"
        RangoTipoContenedor.TipoOrdena = "ASC"

        boDatos = RangoTipoContenedor.SeleccionaBuscaGeneral()
        If RangoTipoContenedor.Err = False Then

            TablaDatos = boDatos.Tables(0)
            If TablaDatos.Rows.Count > 0 Then

                ReDim ArregloRangoTipoContenedor(0)
                For Each Renglon In TablaDatos.Rows

                    RangoTipoContenedor.IDNave = TablaDatos.Rows(iRenglon)("IDNave")
                    RangoTipoContenedor.IDArea = TablaDatos.Rows(iRenglon)("IDArea")
                    RangoTipoContenedor.IDSector = TablaDatos.Rows(iRenglon)("IDSector")
                    RangoTipoContenedor.IDPasillo = TablaDatos.Rows(iRenglon)("IDPasillo")
                    RangoTipoContenedor.IDLado = TablaDatos.Rows(iRenglon)("IDLado")
                    RangoTipoContenedor.PosXI = TablaDatos.Rows(iRenglon)("PosXI")
                    RangoTipoContenedor.PosYI = TablaDatos.Rows(iRenglon)("PosYI")
                    RangoTipoContenedor.PosXF = TablaDatos.Rows(iRenglon)("PosXF")
                    RangoTipoContenedor.PosYF = TablaDatos.Rows(iRenglon)("PosYF")

                    ' Grows the array one slot per row while keeping earlier ranges: with three
                    ' rows it ends with indexes 0 to 2.
                    ReDim Preserve ArregloRangoTipoContenedor(iRenglon)

                    ArregloRangoTipoContenedor(iRenglon).Reinicia()
                    ArregloRangoTipoContenedor(iRenglon).AsignaTipoContenedor(RangoTipoContenedor)

                    iRenglon = iRenglon + 1

                Next

            Else

                _Err = True
                _ErrorStr = "Falta información en la entidad RangoTipoContenedor para la IDBodega " & RangoTipoContenedor.IDBodega.ToString & " IDCompania " & RangoTipoContenedor.IDCompania.ToString & " IDTipoContenedor " & RangoTipoContenedor.IDTipoContenedor.ToString

            End If

        Else
            _Err = RangoTipoContenedor.Err
            _ErrorStr = RangoTipoContenedor.ErrorStr
        End If

        If boDatos Is Nothing = False Then
            boDatos.Dispose()
            boDatos = Nothing
        End If
        If TablaDatos Is Nothing = False Then
            TablaDatos.Dispose()
            TablaDatos = Nothing
        End If
        RangoTipoContenedor = Nothing

    End Sub

    Private Sub _AlmacenGeneral(ByVal iIDUsoUbicacion As Integer)

        ' Declared with one element so the array is not Nothing before _DatosRangoTipoContenedor
        ' replaces it.
        Dim ArregloRangoTipoContenedor(0) As Rango

        _DatosRangoTipoContenedor(ArregloRangoTipoContenedor)
        If _Err = False Then
            _UbicacionAlmacenGeneral(iIDUsoUbicacion, ArregloRangoTipoContenedor)
        End If

    End Sub

    ''' <summary>
    ''' Loads the conjunto's task and moves it to PorConfirmarUbicacion and PorEjecutarPorUsuario,
    ''' with the chosen location as destination and Nothing as user.
    ''' </summary>
    Private Sub _DatosConjuntoTarea(ByVal sIDConjunto As String)

        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim sIDUsuario As String = Nothing

        ConjuntoTarea.Comando = _Contenedor.Comando
        ConjuntoTarea.IDConjunto = sIDConjunto

        ConjuntoTarea.SeleccionaProceso()
        If ConjuntoTarea.Err = False Then

            _ModificaConjuntoTarea(ConjuntoTarea, TipoTarea.PorConfirmarUbicacion, EstadoTarea.PorEjecutarPorUsuario, sIDUsuario, _IDUbicacion)

        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

        ConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Writes a history row from the conjunto's current data. It is stamped with the current time,
    ''' the caller's user and role, the IDTipoTransaccion set by _AsignaUbicacion and the chosen
    ''' location; document and equipment fields are left empty or 0.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal Conjunto As Conjunto_Class)

        Dim TransConjunto As New TransConjunto_Class

        TransConjunto.Comando = _Contenedor.Comando

        TransConjunto.CopiaConjunto(Conjunto)
        TransConjunto.FechaHora = Date.Now
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.IDTipoTransaccion = IDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = 0
        TransConjunto.IDSubdetalleSalida = 0
        TransConjunto.IDUbicacion = _IDUbicacion
        TransConjunto.IDRol = IDRol
        TransConjunto.IDEquipo = 0

        TransConjunto.Agrega()
        If TransConjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing

        Else
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If

        TransConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Per-conjunto assignment: load by key, set the location and save, then write history, then
    ''' update the task. Each step runs only when the previous one succeeded, all on the shared
    ''' command.
    ''' </summary>
    Private Sub _AsignacionUbicacion(ByVal sIDConjunto As String)

        Dim Conjunto As New Conjunto_Class

        Conjunto.Comando = _Contenedor.Comando
        Conjunto.IDConjunto = sIDConjunto

        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Conjunto.Err = False Then

            Conjunto.IDUbicacion = _IDUbicacion
            Conjunto.Modifica()
            If Conjunto.Err = False Then

                _AgregaTransConjunto(Conjunto)
                If _Err = False Then

                    _DatosConjuntoTarea(Conjunto.IDConjunto)

                End If

            Else
                _Err = Conjunto.Err
                _ErrorStr = Conjunto.ErrorStr
            End If

        Else
            _Err = Conjunto.Err
            _ErrorStr = Conjunto.ErrorStr
        End If

        Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' Only AlmacenGeneral has a search; any other use does nothing, leaving _IDUbicacion at 0 so
    ''' the caller reads the next configuration row.
    ''' </summary>
    Private Sub _RecorreUsoUbicacion(ByVal iIDUsoUbicacion As Integer)

        If iIDUsoUbicacion = UsoUbicacion.AlmacenGeneral Then

            _AlmacenGeneral(iIDUsoUbicacion)

        End If

    End Sub

    ''' <summary>
    ''' Reads the placement configuration for the container's bodega, company and type and tries
    ''' each use in returned order until a location is found. No rows, and rows that yield no
    ''' location, end in two different errors.
    ''' </summary>
    Private Sub _DatosConfiguracionContenedorUbica()

        Dim ConfiguracionContenedorUbica As New ConfiguracionContenedorUbica_Class

        Dim boDatos As DataSet

        Dim TablaDatos As DataTable
        Dim Renglon As DataRow
        Dim iRenglon As Integer = 0

        ConfiguracionContenedorUbica.IDBodega = _Contenedor.IDBodega
        ConfiguracionContenedorUbica.IDCompania = _Contenedor.IDCompania
        ConfiguracionContenedorUbica.IDTipoContenedor = _Contenedor.IDTipoContenedor

        boDatos = ConfiguracionContenedorUbica.Selecciona(0)
        If ConfiguracionContenedorUbica.Err = False Then

            TablaDatos = boDatos.Tables(0)
            If TablaDatos.Rows.Count > 0 Then

                For Each Renglon In TablaDatos.Rows

                    ConfiguracionContenedorUbica.IDUsoUbicacion = TablaDatos.Rows(iRenglon)("IDUsoUbicacion")

                    _RecorreUsoUbicacion(ConfiguracionContenedorUbica.IDUsoUbicacion)
                    If _Err = True Then
                        Exit For
                    End If
                    If _IDUbicacion > 0 Then
                        Exit For
                    End If
                    iRenglon = iRenglon + 1

                Next


                ' Reached with no error and no location only after every configuration row was
                ' tried.
                If _Err = False And _IDUbicacion = 0 Then

                    _Err = True
                    _ErrorStr = "No hay ubicaciones disponibles. Puede ser que el almacen este lleno o los valores tanto en RangoTipoContenedor o ConfiguracionContenedorUbica no sean los correctos"

                End If

            Else

                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionContenedorUbica para el IDBodega " & ConfiguracionContenedorUbica.IDBodega.ToString & " IDCompania " & ConfiguracionContenedorUbica.IDCompania.ToString & " IDTipoContenedor " & ConfiguracionContenedorUbica.IDTipoContenedor.ToString

            End If

        Else
            _Err = ConfiguracionContenedorUbica.Err
            _ErrorStr = ConfiguracionContenedorUbica.ErrorStr
        End If

        If boDatos Is Nothing = False Then
            boDatos.Dispose()
            boDatos = Nothing
        End If
        If TablaDatos Is Nothing = False Then
            TablaDatos.Dispose()
            TablaDatos = Nothing
        End If
        ConfiguracionContenedorUbica = Nothing

    End Sub

    ''' <summary>
    ''' Loads the container's data into _Contenedor; the bodega, company and type read by later
    ''' steps come from here.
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
    ''' Runs the whole assignment on the caller's transaction command; it neither commits nor rolls
    ''' back.
    ''' </summary>
    Private Sub _AsignaUbicacion()

        ' Nothing is 0 for a Long, so the search loops, which stop when this is positive, begin
        ' fresh.
        _IDUbicacion = Nothing
        IDTipoTransaccion = TipoTransaccion.AsignaUbicacion
        ' Must come before any helper runs, since each one copies _Contenedor.Comando.
        _Contenedor.Comando = TransaccionDB.cmd
        _DatosContenedor()
        If _Err = False Then

            _DatosConfiguracionContenedorUbica()
            If _Err = False Then

                ' Runs only after a location was found, because a failed search sets _Err.
                _DatosConjuntoEnContenedor(Tipo.UbicacionContenedor)

            End If

        End If
        ' Replaces the container object whether or not the call failed, which also clears
        ' IDContenedor and the command reference.
        _Contenedor = New Contenedor_Class

    End Sub

#End Region


#Region " Metodos Publicos "

    ''' <summary>
    ''' Validates and stores the container, user and transaction without touching the database.
    ''' Checks run in sequence and each overwrites _ErrorStr, so with several missing inputs the
    ''' message names the last one: a missing container and transaction gives "Falta el valor de
    ''' TransaccionDB". Comparing a String with Nothing also treats an empty string as missing.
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

            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario
            TransaccionDB = oTransaccionDB

        End If

    End Sub

    ''' <summary>
    ''' Entry point for placement. Validation works as above, and a zero iIDRol or lIDUbicacion
    ''' counts as missing. Only when every check passes are the values stored and _AsignaUbicacion
    ''' run; the outcome is read from _Err/_ErrorStr, IDUbicacion and the coordinate properties.
    ''' </summary>
    Public Sub AsignaUbicacion(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByVal iIDRol As Integer, ByVal lIDUbicacion As Long, ByRef oTransaccionDB As Object)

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
        If lIDUbicacion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then

            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            TransaccionDB = oTransaccionDB

            _AsignaUbicacion()

        End If

    End Sub

    ''' <summary>
    ''' Validates container and user, then stores them with the transaction object. Unlike the other
    ''' entry points, oTransaccionDB is not checked and is stored even when Nothing.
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

            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario

            TransaccionDB = oTransaccionDB

        End If

    End Sub

#End Region

End Class
