' Moves every pallet (conjunto) held in a container to a destination location inside a database
' transaction the caller supplies, and also reserves a container for such a move, or cancels that
' reservation, by creating, claiming or deleting its ConjuntoTarea rows. Each of the three public
' entry points checks its arguments, copies them into private fields and calls
' _DatosConjuntoEnContenedor with a Tipo value. That routine walks the container's pallets and
' sends each one to the reserve, move or reject routine. The pallet being worked on lives in the
' shared _Conjunto object, and helper objects borrow its Comando so their database work runs on
' TransaccionDB's command. Errors from the data objects are copied into the inherited
' _Err/_ErrorStr pair, and each step runs only while _Err is False, so the first failure stops the
' walk; the public methods never commit or roll back, which is left to the caller.
Option Strict Off 
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Imports System.Math

Public Class TraspasoContenedor_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Holds the pallet currently being reserved, moved or rejected. It is reloaded for each pallet
    ''' of the container, and its Comando, taken from TransaccionDB.cmd, is copied into most helper
    ''' objects so they share one command. Until _ModificaConjunto runs, its IDBodega and
    ''' IDUbicacion describe where the pallet is now; after that they describe the destination.
    ''' </summary>
    Private _Conjunto As New Conjunto_Class
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer
    Private _IDRol As Integer
    ''' <summary>
    ''' _IDBodega and _IDUbicacion are the destination warehouse and location, set only by
    ''' TraspasoInterno. The capacity, mixing and range checks all read these, while _Conjunto's own
    ''' warehouse and location describe the pallet itself.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDTipoContenedor As Integer
    Private _IDEstadoArmado As Integer
    ''' <summary>
    ''' Destination use, layout type and capacity, copied from the destination Ubicacion row by
    ''' _ValidaUbicacion. _ValidaTraspaso picks the surtido-fijo or regular path from the use, and
    ''' _PosicionConjunto picks the slot rule from the type. They keep their values across pallets
    ''' and across calls, so pallets that skip validation still use the values read for the first
    ''' pallet.
    ''' </summary>
    Private _IDUsoUbicacion As Integer
    Private _IDTipoUbicacion As Integer
    Private _Capacidad As Integer
    Private _IDDestino As String
    Private _IDContenedor As String
    ''' <summary>
    ''' True only while the last row of the container is being processed. This lets
    ''' _TraspasoConjunto free the origin location once, after every other pallet has been moved.
    ''' </summary>
    Private _UltimoConjunto As Boolean
    ''' <summary>
    ''' Reset to False at the start of each container walk and set True by whichever capacity check
    ''' accepts the destination. _TraspasoConjunto validates only while it is False, so once one
    ''' pallet passes, the remaining pallets of the same container are moved without repeating the
    ''' destination checks.
    ''' </summary>
    Private _UbicacionValida As Boolean
    ''' <summary>
    ''' Late-bound transaction object. With Option Strict Off, its cmd, commit, rollback, Err and
    ''' ErrorStr members are resolved at run time, so an object that lacks one of them fails only
    ''' when that member is first used.
    ''' </summary>
    Private _TransaccionDB As Object
    ''' <summary>
    ''' Working copy of the range that _UbicacionEnRango is testing. _ValidaRangoUbicacion clears it
    ''' and copies in each candidate range in turn.
    ''' </summary>
    Private _RangoUbicacion As Rango
    ''' <summary>
    ''' Compared against the exact literal "NO". That value makes _DatosConjuntoTarea apply the
    ''' general task rules and lets _EliminaConjuntoTarea delete the task. Any other value, Nothing
    ''' included, takes the other branch and leaves the task row in place after a move.
    ''' </summary>
    Private _EsDeReabasto As String
    ''' <summary>
    ''' When True, reserving a pallet that already has a task first rewrites that task to the
    ''' calling user and to EnProcesoUsuario. A Traspaso task held by someone else is therefore
    ''' taken over instead of refused.
    ''' </summary>
    Protected _EsTraspasoAutomatico As Boolean


    ''' <summary>
    ''' Chooses what _DatosConjuntoEnContenedor does with each pallet of the container: reserve it,
    ''' move it, or undo its reservation.
    ''' </summary>
    Private Enum Tipo
        ApartadoContenedor = 0
        TraspasoInterno = 1
        RechazoApartadoContenedor = 2
    End Enum

    ''' <summary>
    ''' Bounds of one location range: nave, area, sector, pasillo, lado and an X/Y window. Because
    ''' it is a Structure, assigning it or passing it ByVal copies every field, so _RangoUbicacion
    ''' can be refilled for each candidate without changing the array it came from.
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

        Public Sub Reinicia()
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

    Private Enum TipoRangoUbicacion
        CriterioAlmacenaje = 1
        Destino = 2
    End Enum

    ''' <summary>
    ''' How a surtido-fijo aisle measures its stock, read from PasilloSurtido.IDTipoReposicion:
    ''' whole pallets, boxes, or units. It decides which total is compared with Minimo plus
    ''' Reordenar.
    ''' </summary>
    Private Enum TipoReposicion
        Conjunto = 1
        Caja = 2
        Unidad = 3
    End Enum

    ''' <summary>
    ''' Values written to Ubicacion.IDEstadoUbicacion. _ValidaUbicacion accepts only a destination
    ''' that is currently Libre, and _UbicacionEnRango searches only Libre locations.
    ''' </summary>
    Private Enum EstadoUbicacion
        Libre = 1
        Ocupado = 2
    End Enum

    Private Enum EstadoArmado
        Completo = 1
        Incompleto = 2
    End Enum

    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum

    ''' <summary>
    ''' Destination location layouts. Simple holds a single pallet and gets its own emptiness check;
    ''' the other four share the mixing and capacity path and differ only in how _PosicionConjunto
    ''' numbers the slot.
    ''' </summary>
    Private Enum TipoUbicacion
        Simple = 1
        Multiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5
    End Enum

    Private Enum UsoUbicacion
        SurtidoFijo = 2
    End Enum

    Private Enum TipoTransaccion
        TraspasoInterno = 11
    End Enum

    ''' <summary>
    ''' Task types. Joined with &amp; and a comma they form the string "3,6" that is passed as
    ''' ListaTipoTarea, so pending-task queries toward the destination cover both
    ''' PorConfirmarUbicacion and Traspaso tasks.
    ''' </summary>
    Private Enum TipoTarea
        PorConfirmarUbicacion = 3
        Surtido_ApartadoXSurtido = 5
        Traspaso = 6
    End Enum

    ''' <summary>
    ''' This is the only task state used here. EstadoTarea.EnProcesoUsuario.ToString yields the name
    ''' "EnProcesoUsuario", not 5, and that name is what the error messages show; the
    ''' TipoTarea.Traspaso.ToString messages likewise show "Traspaso".
    ''' </summary>
    Private Enum EstadoTarea
        EnProcesoUsuario = 5
    End Enum

    Public Property EsDeReabasto() As String
        Get
            Return _EsDeReabasto
        End Get
        Set(ByVal Value As String)
            _EsDeReabasto = Value
        End Set
    End Property

    Public Property EsTraspasoAutomatico() As Boolean
        Get
            Return _EsTraspasoAutomatico
        End Get
        Set(ByVal Value As Boolean)
            _EsTraspasoAutomatico = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes go straight through to _Conjunto, so setting this property chooses which
    ''' pallet the parameterless _DatosConjunto loads next.
    ''' </summary>
    Private Property IDConjunto() As String
        Get
            IDConjunto = _Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            _Conjunto.IDConjunto = Value
        End Set
    End Property

    Private Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Private Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Private Property IDUbicacion() As Long
        Get
            IDUbicacion = _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Private Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property

    Private Property IDTipoTransaccion() As Integer
        Get
            IDTipoTransaccion = _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

    Private Property IDContenedor() As String
        Get
            IDContenedor = _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property

    Private Property TransaccionDB() As Object
        Get
            TransaccionDB = _TransaccionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionDB = Value
        End Set
    End Property

    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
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

    ''' <summary>
    ''' Fetches the container's pallets by IDContenedor and runs the Tipo-specific routine on each,
    ''' in row order. A separate index, iConjunto, advances alongside the For Each so that the
    ''' pallet ID is read from the table by position and the last row can be detected. A container
    ''' with no pallets is an error. The first pallet that fails stops the walk, and writes already
    ''' made for earlier pallets remain inside the caller's transaction.
    ''' </summary>
    Private Sub _DatosConjuntoEnContenedor(ByVal iTipo As Tipo)
        Dim oConjunto As New Conjunto_Class
        Dim dsConjunto As DataSet
        Dim dtbConjunto As DataTable
        Dim iConjunto As Integer = 0
        Dim sIDConjunto As String
        oConjunto.IDContenedor = IDContenedor

        dsConjunto = oConjunto.SeleccionaBuscaGeneral(False)
        If oConjunto.Err = False Then
            dtbConjunto = dsConjunto.Tables(0)
            If dtbConjunto.Rows.Count > 0 Then
                ' Both flags are per container. Clearing _UbicacionValida makes the first pallet
                ' of this call validate the destination again.
                _UltimoConjunto = False
                _UbicacionValida = False
                For Each Renglon As DataRow In dtbConjunto.Rows
                    sIDConjunto = dtbConjunto.Rows(iConjunto)("IDConjunto")
                    ' Example: with three rows iConjunto runs 0, 1, 2, and only at 2 (Count - 1)
                    ' is _UltimoConjunto set.
                    If iConjunto = dtbConjunto.Rows.Count - 1 Then
                        _UltimoConjunto = True
                    End If
                    ' The reserve and reject branches first load the pallet with the transaction
                    ' command, and their task routine runs only if that load succeeded. The move
                    ' branch loads the pallet inside _TraspasoConjunto instead.
                    Select Case iTipo
                        Case Tipo.ApartadoContenedor
                            _DatosConjunto(sIDConjunto)
                            If Err = False Then
                                _ApartaDatosConjuntoTarea()
                            End If
                        Case Tipo.TraspasoInterno
                            _TraspasoConjunto(sIDConjunto)
                        Case Tipo.RechazoApartadoContenedor
                            _DatosConjunto(sIDConjunto)
                            If Err = False Then
                                _RechazaDatosConjuntoTarea()
                            End If
                    End Select
                    If Err = True Then
                        Exit For
                    End If
                    iConjunto = iConjunto + 1
                Next Renglon
            Else
                _Err = True
                _ErrorStr = "El contenedor no tiene asociado ningun pallet"
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        ' The table belongs to the data set. Both are disposed whether the query or the loop
        ' succeeded or not.
        If (dsConjunto Is Nothing) = False Then
            dsConjunto.Dispose()
            dsConjunto = Nothing
        End If
        If (dtbConjunto Is Nothing) = False Then
            dtbConjunto.Dispose()
            dtbConjunto = Nothing
        End If
        oConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Turns an existing task into a Traspaso task with the given state and owner, then saves it.
    ''' _Err is overwritten with the result of the save either way.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iEstadoTarea As Integer, ByVal sIDUsuario As String)

        ConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso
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
    ''' Creates the Traspaso task that marks the loaded pallet as reserved by the caller. The final
    ''' location is 0 because the destination is not known at reservation time. The state is
    ''' EnProcesoUsuario with the caller as owner, which is what _DatosConjuntoTarea later checks
    ''' before a move. _Conjunto must already be loaded.
    ''' </summary>
    Private Sub _AgregaConjuntoTarea()

        Dim oConjuntoTarea As New ConjuntoTarea_Class
        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        oConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso
        oConjuntoTarea.IDBodega = _Conjunto.IDBodega
        oConjuntoTarea.IDUbicacionActual = _Conjunto.IDUbicacion
        oConjuntoTarea.IDUbicacionFinal = 0
        oConjuntoTarea.IDEquipo = 0
        oConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario
        oConjuntoTarea.CantidadTransito = 0
        oConjuntoTarea.IDUsuario = IDUsuario

        oConjuntoTarea.Agrega()

        If oConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Reserves the loaded pallet. With no task row yet, a new Traspaso task is created. Otherwise
    ''' the row is loaded and judged: a Surtido_ApartadoXSurtido task is converted into a Traspaso
    ''' task for the caller; a Traspaso task passes only if it is EnProcesoUsuario and owned by the
    ''' caller; any other type is refused.
    ''' </summary>
    Private Sub _ApartaDatosConjuntoTarea()

        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim conteo As Integer
        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        conteo = oConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)

        If oConjuntoTarea.Err = False Then
            If conteo = 0 Then
                _AgregaConjuntoTarea()
            Else
                oConjuntoTarea.SeleccionaProceso()
                If oConjuntoTarea.Err = False Then
                    ' Automatic mode rewrites the owner and state before the type checks below.
                    ' For a Traspaso task, the state and owner comparisons that follow therefore
                    ' always pass.
                    If Me.EsTraspasoAutomatico = True Then
                        oConjuntoTarea.IDUsuario = IDUsuario
                        oConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario
                        oConjuntoTarea.Modifica()
                    End If
                    ' In automatic mode this check covers the Modifica above. Otherwise it only
                    ' sees the load, which has already succeeded.
                    If oConjuntoTarea.Err = True Then
                        _Err = oConjuntoTarea.Err
                        _ErrorStr = oConjuntoTarea.ErrorStr
                    ElseIf oConjuntoTarea.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                        _ModificaConjuntoTarea(oConjuntoTarea, EstadoTarea.EnProcesoUsuario, IDUsuario)
                    ElseIf oConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso Then
                        If oConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                            If oConjuntoTarea.IDUsuario = IDUsuario Then
                                _Err = False
                                _ErrorStr = Nothing
                            Else
                                _Err = True
                                _ErrorStr = "El conjunto " + _Conjunto.IDConjunto + " lo esta procesando el usuario " + oConjuntoTarea.IDUsuario
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "El conjunto " + _Conjunto.IDConjunto + " no se encuentra en un estado de tarea " + EstadoTarea.EnProcesoUsuario.ToString
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "No hay traspaso porque el pallet " + _Conjunto.IDConjunto + " no se encuentra en conjunto tarea con valor " + TipoTarea.Traspaso.ToString
                    End If
                Else
                    _Err = oConjuntoTarea.Err
                    _ErrorStr = oConjuntoTarea.ErrorStr
                End If
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing

    End Sub

    Private Sub _ApartaContenedor()
        _DatosConjuntoEnContenedor(Tipo.ApartadoContenedor)
    End Sub


    Private Sub _EliminaFila(ByVal Fila As Fila_Class)

        Fila.Elimina()
        If Fila.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Fila.Err
            _ErrorStr = Fila.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Points the Fila object at the row for the pallet's warehouse, location, company and product,
    ''' and returns through dProductos how many such rows exist. The row is loaded only when the
    ''' count is above 0. A count of 0 is not an error and leaves the object unloaded.
    ''' </summary>
    Private Sub _DatosFila(ByRef Fila As Fila_Class, ByRef dProductos As Double)

        Fila.IDBodega = _Conjunto.IDBodega
        Fila.IDUbicacion = _Conjunto.IDUbicacion
        Fila.IDCompania = _Conjunto.IDCompania
        Fila.IDProducto = _Conjunto.IDProducto

        dProductos = Fila.CuentaPorCondicion(Fila_Class.OpcionCuenta.CuentaPorLlave)
        If Fila.Err = False Then
            If dProductos > 0 Then
                Fila.SeleccionaProceso()
                If Fila.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = Fila.Err
                    _ErrorStr = Fila.ErrorStr
                End If
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = Fila.Err
            _ErrorStr = Fila.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Deletes the Fila row for the pallet's product and location when one exists and
    ''' CuentaPorUbicacion counts no pallets at _Conjunto's location. Within _TraspasoConjunto it
    ''' runs after _ModificaConjunto, so that location is already the destination. With no Fila row,
    ''' or with pallets still counted, it only clears the error.
    ''' </summary>
    Private Sub _LiberaFila()

        Dim oFila As New Fila_Class
        Dim dProductos As Double
        Dim dConjuntos As Double

        oFila.Comando = _Conjunto.Comando

        _DatosFila(oFila, dProductos)

        If _Err = False Then
            If dProductos > 0 Then
                dConjuntos = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
                If _Conjunto.Err = False Then
                    If dConjuntos = 0 Then
                        _EliminaFila(oFila)
                    Else
                        _Err = False
                        _ErrorStr = Nothing
                    End If
                Else
                    _Err = _Conjunto.Err
                    _ErrorStr = _Conjunto.ErrorStr
                End If
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        End If
        oFila = Nothing
    End Sub

    ''' <summary>
    ''' Removes the pallet's task after a move, but only when EsDeReabasto is exactly "NO". For any
    ''' other value nothing is deleted and _Err is left as it was.
    ''' </summary>
    Private Sub _EliminaConjuntoTarea()

        Dim oConjuntoTarea As New ConjuntoTarea_Class

        If Me.EsDeReabasto = "NO" Then

            oConjuntoTarea.Comando = _Conjunto.Comando
            oConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
            oConjuntoTarea.Elimina()
            If oConjuntoTarea.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = oConjuntoTarea.Err
                _ErrorStr = oConjuntoTarea.ErrorStr
            End If

        End If

        oConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Writes the movement history row from a copy of _Conjunto. It runs after _ModificaConjunto
    ''' and _PosicionConjunto, so the copy already carries the destination and the slot. The
    ''' timestamp is the local Date.Now, the document and output fields are left empty, and the
    ''' transaction type comes from IDTipoTransaccion, which _TraspasoConjunto sets to
    ''' TraspasoInterno.
    ''' </summary>
    Private Sub _AgregaTransConjunto()

        Dim oTransConjunto As New TransConjunto_Class

        oTransConjunto.Comando = _Conjunto.Comando
        oTransConjunto.CopiaConjunto(_Conjunto)
        oTransConjunto.FechaHora = Date.Now
        oTransConjunto.IDUsuario = IDUsuario
        oTransConjunto.IDTipoTransaccion = IDTipoTransaccion
        oTransConjunto.IDDocumentoMovimientoInterno = Nothing
        oTransConjunto.IDDocumentoSalida = Nothing
        oTransConjunto.IDDetalleSalida = 0
        oTransConjunto.IDSubdetalleSalida = 0
        oTransConjunto.IDRol = IDRol
        oTransConjunto.IDEquipo = 0

        oTransConjunto.Agrega()
        If oTransConjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oTransConjunto.Err
            _ErrorStr = oTransConjunto.ErrorStr
        End If

        oTransConjunto = Nothing

    End Sub

    ''' <summary>
    ''' Stores the computed slot on the pallet and saves it with _Conjunto.Modifica, reporting the
    ''' save result through _Err.
    ''' </summary>
    Private Sub AsignaPosicion(ByVal iPosicion As Integer)

        _Conjunto.Posicion = iPosicion
        _Conjunto.Modifica()
        If _Conjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Asks for the highest Posicion among pallets at _Conjunto's location, which is the
    ''' destination once the pallet has been moved. On failure the function result stays at its
    ''' default of 0 and _Err carries the error, so callers check _Err before using the value.
    ''' </summary>
    Private Function _MaximaPosicion() As Integer

        Dim oConjunto As New Conjunto_Class
        Dim iMaximaPosicion As Integer

        oConjunto.Comando = _Conjunto.Comando
        oConjunto.IDBodega = _Conjunto.IDBodega
        oConjunto.IDUbicacion = _Conjunto.IDUbicacion
        iMaximaPosicion = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.MaximaPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)

        If oConjunto.Err = False Then
            _MaximaPosicion = iMaximaPosicion
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        _MaximaPosicion = _MaximaPosicion

    End Function


    ''' <summary>
    ''' Counts pallets at _Conjunto's location with the CuentaPorUbicacionPosicion option. Like
    ''' _MaximaPosicion, it yields 0 with _Err set on failure.
    ''' </summary>
    Private Function _CuentaConfirmadas() As Integer

        Dim oConjunto As New Conjunto_Class
        Dim iConfirmadas As Integer

        oConjunto.Comando = _Conjunto.Comando
        oConjunto.IDBodega = _Conjunto.IDBodega
        oConjunto.IDUbicacion = _Conjunto.IDUbicacion
        iConfirmadas = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)

        If oConjunto.Err = False Then
            _CuentaConfirmadas = iConfirmadas
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        _CuentaConfirmadas = _CuentaConfirmadas

    End Function


    ''' <summary>
    ''' Computes the pallet's slot from the destination layout and saves it. Example with _Capacidad
    ''' 5: Fila or Fondo with 2 counted gives 5 - 2 + 1 = 4; Tunel with a highest position of 3
    ''' gives 4; Simple and Multiple always get 1. A layout value outside the five cases leaves
    ''' iPosicion at 0, and that 0 is still saved.
    ''' </summary>
    Private Sub _PosicionConjunto()

        Dim iPosicion As Integer
        Dim iContador As Integer

        Select Case _IDTipoUbicacion
            Case TipoUbicacion.Simple, TipoUbicacion.Multiple
                iPosicion = 1
            Case TipoUbicacion.Fila
                iContador = _CuentaConfirmadas()
                iPosicion = _Capacidad - iContador + 1
            Case TipoUbicacion.Fondo
                iContador = _CuentaConfirmadas()
                iPosicion = _Capacidad - iContador + 1
            Case TipoUbicacion.Tunel
                iPosicion = _MaximaPosicion() + 1
        End Select

        If _Err = False Then
            AsignaPosicion(iPosicion)
        End If

    End Sub

    ''' <summary>
    ''' This is the actual move: it repoints the pallet at the destination and saves it. It must run
    ''' before _PosicionConjunto and _AgregaTransConjunto, which read the new location from
    ''' _Conjunto.
    ''' </summary>
    Private Sub _ModificaConjunto()

        _Conjunto.IDUbicacion = IDUbicacion
        _Conjunto.Modifica()
        If _Conjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Changes only the state of a location, through Modifica with
    ''' TipoModificacion.EstadoUbicacion. iIDUbicacion is an Integer while location IDs are held as
    ''' Long, so the value is narrowed implicitly and must fit in Integer.
    ''' </summary>
    Private Sub _ModificaEstadoUbicacion(ByVal lIDBodega As Long, ByVal iIDUbicacion As Integer, ByVal iIDEstadoUbicacion As Integer)

        Dim oUbicacion As New Ubicacion_Class

        oUbicacion.Comando = _Conjunto.Comando
        oUbicacion.IDBodega = lIDBodega
        oUbicacion.IDUbicacion = iIDUbicacion
        oUbicacion.IDEstadoUbicacion = iIDEstadoUbicacion
        oUbicacion.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)
        If oUbicacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If

        oUbicacion = Nothing

    End Sub


    ''' <summary>
    ''' Builds totals for pending tasks aimed at the destination (types 3 and 6). iConjuntos
    ''' receives the number of all such tasks. For each task whose pallet has the same product as
    ''' the moving pallet, it adds one pallet, that pallet's box count and its quantity. When rows
    ''' exist the ByRef totals are added to, not reset, so callers pass fresh zeroed locals. Each
    ''' task's pallet is reloaded by key after Reinicia, so no field of the previous pallet carries
    ''' over.
    ''' </summary>
    Private Sub _ConjuntoCajaUnidadTareaEnDestino(ByRef iConjuntos As Integer, ByRef iConjuntosDelProducto As Integer, ByRef iCajas As Integer, ByRef iUnidades As Integer)

        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim dsConjuntoTarea As DataSet
        Dim dtbConjuntoTarea As DataTable
        Dim iRenglon As Integer = 0
        Dim oConjunto As New Conjunto_Class
        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDBodega = _IDBodega
        oConjuntoTarea.IDUbicacionFinal = _IDUbicacion
        oConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso

        dsConjuntoTarea = oConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacion)
        If oConjuntoTarea.Err = False Then
            dtbConjuntoTarea = dsConjuntoTarea.Tables(0)
            If dtbConjuntoTarea.Rows.Count > 0 Then
                iConjuntos = dtbConjuntoTarea.Rows.Count
                For Each Renglon As DataRow In dtbConjuntoTarea.Rows
                    oConjuntoTarea.IDConjunto = dtbConjuntoTarea.Rows(iRenglon)("IDConjunto")
                    oConjunto.Reinicia()
                    oConjunto.Comando = _Conjunto.Comando
                    oConjunto.IDConjunto = oConjuntoTarea.IDConjunto
                    oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If oConjunto.Err = False Then
                        If _Conjunto.IDProducto = oConjunto.IDProducto Then
                            iConjuntosDelProducto = iConjuntosDelProducto + 1
                            iCajas = iCajas + _CuentaCajas(oConjunto.Cantidad, oConjunto.UnidadXCaja)
                            iUnidades = iUnidades + oConjunto.Cantidad
                        End If
                        ' The index advances only after a successful load. The first pallet that
                        ' cannot be loaded ends the loop, and the totals gathered so far stay in
                        ' the ByRef arguments.
                        iRenglon = iRenglon + 1
                    Else
                        _Err = oConjunto.Err
                        _ErrorStr = oConjunto.ErrorStr
                        Exit For
                    End If
                Next Renglon
            Else
                iConjuntos = 0
                iConjuntosDelProducto = 0
                iCajas = 0
                iUnidades = 0
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing
        oConjunto = Nothing

        If (dsConjuntoTarea Is Nothing) = False Then
            dsConjuntoTarea.Dispose()
            dsConjuntoTarea = Nothing
        End If
        If (dtbConjuntoTarea Is Nothing) = False Then
            dtbConjuntoTarea.Dispose()
            dtbConjuntoTarea = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Builds the same totals for pallets physically stored at the destination, reading them
    ''' straight from the query rows instead of reloading each pallet. Only IDProducto, UnidadXCaja
    ''' and Cantidad are copied per row, which is all that the product comparison and the box count
    ''' need.
    ''' </summary>
    Private Sub _ConjuntoCajaUnidadEnDestino(ByRef iConjuntos As Integer, ByRef iConjuntosDelProducto As Integer, ByRef iCajas As Integer, ByRef iUnidades As Integer)

        Dim oConjunto As New Conjunto_Class
        Dim dsConjunto As DataSet
        Dim dtbConjunto As DataTable
        Dim iRenglon As Integer = 0

        oConjunto.Comando = _Conjunto.Comando
        oConjunto.IDBodega = _IDBodega
        oConjunto.IDUbicacion = _IDUbicacion

        dsConjunto = oConjunto.SeleccionaBuscaGeneral(False)

        If oConjunto.Err = False Then
            dtbConjunto = dsConjunto.Tables(0)
            If dtbConjunto.Rows.Count > 0 Then
                iConjuntos = dtbConjunto.Rows.Count
                For Each Renglon As DataRow In dtbConjunto.Rows
                    oConjunto.IDProducto = dtbConjunto.Rows(iRenglon)("IDProducto")
                    oConjunto.UnidadXCaja = dtbConjunto.Rows(iRenglon)("UnidadXCaja")
                    oConjunto.Cantidad = dtbConjunto.Rows(iRenglon)("Cantidad")
                    If _Conjunto.IDProducto = oConjunto.IDProducto Then
                        iConjuntosDelProducto = iConjuntosDelProducto + 1
                        iCajas = iCajas + _CuentaCajas(oConjunto.Cantidad, oConjunto.UnidadXCaja)
                        iUnidades = iUnidades + oConjunto.Cantidad
                    End If
                    iRenglon = iRenglon + 1
                Next Renglon
            Else
                iConjuntos = 0
                iConjuntosDelProducto = 0
                iCajas = 0
                iUnidades = 0
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If (dsConjunto Is Nothing) = False Then
            dsConjunto.Dispose()
            dsConjunto = Nothing
        End If
        If (dtbConjunto Is Nothing) = False Then
            dtbConjunto.Dispose()
            dtbConjunto = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Capacity check for a non-simple surtido-fijo destination. Stored and pending totals are
    ''' merged and the moving pallet is counted once more, then the aisle's limit and reposition
    ''' type decide the unit. Example: 2 stored pallets and 1 pending give 2 + (1 + 1) = 4 pallets.
    ''' For Caja, 25 stored boxes plus 6 pending boxes plus a moving pallet of 100 units at 12 per
    ''' box (9 boxes) give 40, which passes against Minimo 10 plus Reordenar 30.
    ''' </summary>
    Private Sub _CuentaCajaUnidadSurtidoFijo()

        Dim iConjuntos As Integer
        Dim iConjuntosTarea As Integer
        Dim iConjuntosDelProducto As Integer
        Dim iConjuntosDelProductoTarea As Integer
        Dim iCajas As Integer
        Dim iCajasTarea As Integer
        Dim iUnidades As Integer
        Dim iUnidadesTarea As Integer

        _ConjuntoCajaUnidadEnDestino(iConjuntos, iConjuntosDelProducto, iCajas, iUnidades)

        If _Err = False Then
            _ConjuntoCajaUnidadTareaEnDestino(iConjuntosTarea, iConjuntosDelProductoTarea, iCajasTarea, iUnidadesTarea)
            If _Err = False Then

                iConjuntos = iConjuntos + (iConjuntosTarea + 1)
                iConjuntosDelProducto = iConjuntosDelProducto + (iConjuntosDelProductoTarea + 1)
                iCajas = iCajas + iCajasTarea
                iUnidades = iUnidades + iUnidadesTarea

                Dim dCapacidad As Double
                Dim iIDTipoReposicion As Integer
                _DatosPasilloSurtido(dCapacidad, iIDTipoReposicion)
                If _Err = False Then
                    Select Case iIDTipoReposicion
                        Case TipoReposicion.Conjunto
                            _TraspasaUbicacionSurtidoFijoConjunto(iConjuntos, iConjuntosDelProducto, dCapacidad)
                        Case TipoReposicion.Caja
                            ' Only the Caja and Unidad branches add the moving pallet's own boxes
                            ' or units here, because the pallet counts above already include it.
                            iCajas = iCajas + _CuentaCajas(_Conjunto.Cantidad, _Conjunto.UnidadXCaja)
                            _TraspasaUbicacionSurtidoFijoCajaUnidad(iCajas, dCapacidad)
                        Case TipoReposicion.Unidad
                            iUnidades = iUnidades + _Conjunto.Cantidad
                            _TraspasaUbicacionSurtidoFijoCajaUnidad(iUnidades, dCapacidad)
                    End Select
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Surtido-fijo path for non-simple locations. The moving pallet must be mixable with every
    ''' stored pallet and with every pending task's pallet before capacity is counted. A refusal
    ''' inside the mixing chain already sets _Err with its own message, and the _Err checks here
    ''' pass that message through unchanged.
    ''' </summary>
    Private Sub _RevisaNoSimpleSurtidoFijo(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)

        Dim bMezclaEnDestino As Boolean
        Dim bMezclaConjuntoTareaEnDestino As Boolean

        bMezclaEnDestino = _MezclaConjuntoEnDestino(CriterioAlmacenaje)
        If _Err = False Then
            If bMezclaEnDestino = True Then
                bMezclaConjuntoTareaEnDestino = _MezclaConjuntoTareaEnDestino(CriterioAlmacenaje)
                If _Err = False Then
                    If bMezclaConjuntoTareaEnDestino = True Then
                        _CuentaCajaUnidadSurtidoFijo()
                    Else
                        _Err = True
                        _ErrorStr = "No hay capacidad en la localidad destino"
                    End If
                End If
            Else
                _Err = True
                _ErrorStr = "No hay capacidad en la localidad destino"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies two limits: the location's _Capacidad against all pallets, and the aisle capacity
    ''' against pallets of this product. Example with _Capacidad 4 and an aisle capacity of 5: 4
    ''' pallets in total marks the location Ocupado and 3 leaves it Libre, and 3 pallets of this
    ''' product pass; 5 pallets in total fail before the product limit is checked.
    ''' </summary>
    Private Sub _TraspasaUbicacionSurtidoFijoConjunto(ByVal iConjuntos As Integer, ByVal iConjuntosDelProducto As Integer, ByVal dCapacidad As Double)

        If iConjuntos <= _Capacidad Then
            Dim iEstado As Integer
            If iConjuntos = _Capacidad Then
                iEstado = EstadoUbicacion.Ocupado
            Else
                iEstado = EstadoUbicacion.Libre
            End If

            If iConjuntosDelProducto <= dCapacidad Then
                _UbicacionValida = True
                'Al modificar la ubicacion destino se actualiza el pasillo surtido
                _ModificaEstadoUbicacion(_IDBodega, _IDUbicacion, iEstado)
            Else
                _Err = True
                _ErrorStr = "No hay capacidad en la localidad destino"
            End If
        Else
            _Err = True
            _ErrorStr = "No hay capacidad en la localidad destino"
        End If

    End Sub

    ''' <summary>
    ''' Box- or unit-based limit for surtido-fijo: the total, including the moving pallet, must not
    ''' exceed Minimo plus Reordenar. On success the destination is accepted and its state is
    ''' written as Libre.
    ''' </summary>
    Private Sub _TraspasaUbicacionSurtidoFijoCajaUnidad(ByVal iCantidadTotal As Integer, ByVal dCapacidad As Double)

        If iCantidadTotal <= dCapacidad Then
            Dim iEstado As Integer
            If iCantidadTotal = dCapacidad Then
                iEstado = EstadoUbicacion.Libre
            Else
                iEstado = EstadoUbicacion.Libre
            End If

            _UbicacionValida = True
            _ModificaEstadoUbicacion(IDBodega, IDUbicacion, iEstado)
        Else
            _Err = True
            _ErrorStr = "No hay capacidad en la ubicacion destino"
        End If

    End Sub


    ''' <summary>
    ''' Gets the quantity and units per box of one pending-task pallet of the same company and
    ''' product at the destination. The task query is filtered by product, only the first returned
    ''' row is used, and its pallet is reloaded by key. With no matching task, both outputs are 0.
    ''' </summary>
    Private Sub _CantidadUnidadXCajaConjuntoTareaEnDestino(ByRef dCantidad As Double, ByRef dUnidadXCaja As Double)

        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim dsConjuntoTarea As DataSet
        Dim dtbConjuntoTarea As DataTable
        Dim iRenglon As Integer = 0
        Dim oConjunto As New Conjunto_Class

        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDBodega = IDBodega
        oConjuntoTarea.IDUbicacionFinal = IDUbicacion
        oConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        oConjuntoTarea.IDCompania = _Conjunto.IDCompania
        oConjuntoTarea.IDProducto = _Conjunto.IDProducto

        'LNOTA: Esta variable solo es utilizada para traer el ultimo conjunto tarea con las especificaciones dadas
        'por lo que no puede ser tomada como una forma general
        dsConjuntoTarea = oConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacionProducto)

        If oConjuntoTarea.Err = False Then
            dtbConjuntoTarea = dsConjuntoTarea.Tables(0)
            If dtbConjuntoTarea.Rows.Count > 0 Then
                oConjuntoTarea.IDConjunto = dtbConjuntoTarea.Rows(0)("IDConjunto")
                oConjunto.Comando = _Conjunto.Comando
                oConjunto.IDConjunto = oConjuntoTarea.IDConjunto
                oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If oConjunto.Err = False Then
                    dCantidad = oConjunto.Cantidad
                    dUnidadXCaja = oConjunto.UnidadXCaja
                Else
                    _Err = oConjunto.Err
                    _ErrorStr = oConjunto.ErrorStr
                End If
            Else
                dCantidad = 0
                dUnidadXCaja = 0
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing
        oConjunto = Nothing

        If (dsConjuntoTarea Is Nothing) = False Then
            dsConjuntoTarea.Dispose()
            dsConjuntoTarea = Nothing
        End If
        If (dtbConjuntoTarea Is Nothing) = False Then
            dtbConjuntoTarea.Dispose()
            dtbConjuntoTarea = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Gets the quantity and units per box from the first stored pallet of the same company and
    ''' product at the destination, reading them straight from the row. Both outputs are 0 when no
    ''' such pallet is stored.
    ''' </summary>
    Private Sub _CantidadUnidadXCajaConjuntoEnDestino(ByRef dCantidad As Double, ByRef dUnidadXCaja As Double)

        Dim oConjunto As New Conjunto_Class
        Dim dsConjunto As DataSet
        Dim dtbConjunto As DataTable

        oConjunto.Comando = _Conjunto.Comando
        oConjunto.IDBodega = IDBodega
        oConjunto.IDUbicacion = IDUbicacion
        oConjunto.IDCompania = _Conjunto.IDCompania
        oConjunto.IDProducto = _Conjunto.IDProducto

        'LNOTA: Esta variable solo es utilizada para traer el ultimo conjunto con las especificaciones dadas
        'por lo que no puede ser tomada como una forma general
        dsConjunto = oConjunto.SeleccionaBuscaGeneral(False)

        If oConjunto.Err = False Then
            dtbConjunto = dsConjunto.Tables(0)
            If dtbConjunto.Rows.Count > 0 Then
                oConjunto.Cantidad = dtbConjunto.Rows(0)("Cantidad")
                oConjunto.UnidadXCaja = dtbConjunto.Rows(0)("UnidadXCaja")
                dCantidad = oConjunto.Cantidad
                dUnidadXCaja = oConjunto.UnidadXCaja
            Else
                dCantidad = 0
                dUnidadXCaja = 0
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        If (dsConjunto Is Nothing) = False Then
            dsConjunto.Dispose()
            dsConjunto = Nothing
        End If
        If (dtbConjunto Is Nothing) = False Then
            dtbConjunto.Dispose()
            dtbConjunto = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Adds the pending side for surtido-fijo Caja and Unidad checks. When at least one matching
    ''' task exists, one pallet's quantity is converted to boxes for Caja or used as units for
    ''' Unidad; for example, 30 units at 12 per box give 3 boxes. For Conjunto, or on any error, the
    ''' result stays 0. A fractional unit quantity is narrowed to Integer with banker's rounding, so
    ''' 2.5 becomes 2.
    ''' </summary>
    Private Function _CajasUnidadesConjuntoTareaEnDestino(ByVal iIDTipoReposicion As Integer) As Integer

        Dim iConjuntoTareaEnDestino As Integer
        Dim dCantidad As Double
        Dim dUnidadXCaja As Double

        iConjuntoTareaEnDestino = _CuentaConjuntoTareaPorUbicacionProductoEnDestino()
        If _Err = False Then
            If iConjuntoTareaEnDestino > 0 Then
                _CantidadUnidadXCajaConjuntoTareaEnDestino(dCantidad, dUnidadXCaja)
                If _Err = False Then
                    Select Case iIDTipoReposicion
                        Case TipoReposicion.Caja
                            _CajasUnidadesConjuntoTareaEnDestino = _CuentaCajas(dCantidad, dUnidadXCaja)
                        Case TipoReposicion.Unidad
                            _CajasUnidadesConjuntoTareaEnDestino = dCantidad
                    End Select
                End If
            Else
                _CajasUnidadesConjuntoTareaEnDestino = 0
            End If
        End If

        _CajasUnidadesConjuntoTareaEnDestino = _CajasUnidadesConjuntoTareaEnDestino

    End Function

    ''' <summary>
    ''' Stored-side counterpart of _CajasUnidadesConjuntoTareaEnDestino, based on the first stored
    ''' pallet of the same product. The result is 0 when no such pallet is stored, and also for
    ''' Conjunto reposition.
    ''' </summary>
    Private Function _CajasUnidadesConjuntoEnDestino(ByVal iIDTipoReposicion As Integer) As Integer

        Dim iConjuntoEnDestino As Integer
        Dim dCantidad As Double
        Dim dUnidadXCaja As Double

        iConjuntoEnDestino = _CuentaConjuntoPorUbicacionProductoEnDestino()
        If _Err = False Then
            If iConjuntoEnDestino > 0 Then
                _CantidadUnidadXCajaConjuntoEnDestino(dCantidad, dUnidadXCaja)
                If _Err = False Then
                    Select Case iIDTipoReposicion
                        Case TipoReposicion.Caja
                            _CajasUnidadesConjuntoEnDestino = _CuentaCajas(dCantidad, dUnidadXCaja)
                        Case TipoReposicion.Unidad
                            _CajasUnidadesConjuntoEnDestino = dCantidad
                    End Select
                End If
            Else
                _CajasUnidadesConjuntoEnDestino = 0
            End If
        End If

        _CajasUnidadesConjuntoEnDestino = _CajasUnidadesConjuntoEnDestino

    End Function

    ''' <summary>
    ''' Returns the number of whole boxes a quantity needs. Example: 24 units at 12 per box gives
    ''' Fix(2) = 2 with a remainder of 0, so 2 boxes; 25 units gives 2 plus 1 for the remainder, so
    ''' 3 boxes.
    ''' </summary>
    Private Function _CuentaCajas(ByVal dCantidad As Double, ByVal dUnidadXCaja As Double) As Integer

        _CuentaCajas = 0

        Try
            Dim dCajas As Double = dCantidad / dUnidadXCaja
            dCajas = Fix(dCajas)
            ' The remainder is rounded up, so any fractional remainder adds a box: 24.4 units at
            ' 12 per box gives 3 boxes. With UnidadXCaja 0, Double division
            ' does not throw. Any exception from the conversions is caught below and reported
            ' through _Err, and the result stays 0.
            If CInt(Math.Ceiling(dCantidad Mod dUnidadXCaja)) > 0 Then
                dCajas = dCajas + 1
            End If
            _CuentaCajas = dCajas
        Catch ex As Exception
            ' After a conversion failure, callers see 0 boxes and must check _Err before trusting
            ' their totals.
            _Err = True
            _ErrorStr = ex.Message.ToString
        End Try

        _CuentaCajas = _CuentaCajas

    End Function

    ''' <summary>
    ''' Reads the aisle settings for the destination and product. The capacity it returns is Minimo
    ''' plus Reordenar, for example 10 + 30 = 40, counted in pallets, boxes or units according to
    ''' iIDTipoReposicion.
    ''' </summary>
    Private Sub _DatosPasilloSurtido(ByRef dCapacidad As Double, ByRef iIDTipoReposicion As Integer)

        Dim oPasilloSurtido As New PasilloSurtido_Class

        oPasilloSurtido.IDBodega = _IDBodega
        oPasilloSurtido.IDUbicacion = _IDUbicacion
        oPasilloSurtido.IDCompania = _Conjunto.IDCompania
        oPasilloSurtido.IDProducto = _Conjunto.IDProducto
        oPasilloSurtido.SeleccionaProceso()
        If oPasilloSurtido.Err = False Then
            dCapacidad = oPasilloSurtido.Minimo + oPasilloSurtido.Reordenar
            iIDTipoReposicion = oPasilloSurtido.IDTipoReposicion
        Else
            _Err = oPasilloSurtido.Err
            _ErrorStr = oPasilloSurtido.ErrorStr
        End If

        oPasilloSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Surtido-fijo check for a simple destination. Conjunto reposition falls back to
    ''' _RevisaSimple, so the destination must be empty. Caja and Unidad add the moving pallet's
    ''' boxes or units to one stored pallet's worth and one pending pallet's worth of the same
    ''' product, then compare the sum with the aisle capacity.
    ''' </summary>
    Private Sub _RevisaSimpleSurtidoFijo()

        Dim dCapacidad As Double
        Dim iIDTipoReposicion As Integer
        Dim iCajas As Integer
        Dim iUnidades As Integer

        _DatosPasilloSurtido(dCapacidad, iIDTipoReposicion)
        If _Err = False Then
            Select Case iIDTipoReposicion
                Case TipoReposicion.Conjunto
                    _RevisaSimple()
                Case TipoReposicion.Caja
                    iCajas = _CuentaCajas(_Conjunto.Cantidad, _Conjunto.UnidadXCaja)
                    If _Err = False Then
                        iCajas = iCajas + _CajasUnidadesConjuntoEnDestino(iIDTipoReposicion)
                        If _Err = False Then
                            iCajas = iCajas + _CajasUnidadesConjuntoTareaEnDestino(iIDTipoReposicion)
                            If _Err = False Then
                                _TraspasaUbicacionSurtidoFijoCajaUnidad(iCajas, dCapacidad)
                            End If
                        End If
                    End If
                Case TipoReposicion.Unidad
                    iUnidades = _Conjunto.Cantidad
                    If _Err = False Then
                        iUnidades = iUnidades + _CajasUnidadesConjuntoEnDestino(iIDTipoReposicion)
                        If _Err = False Then
                            iUnidades = iUnidades + _CajasUnidadesConjuntoTareaEnDestino(iIDTipoReposicion)
                            If _Err = False Then
                                _TraspasaUbicacionSurtidoFijoCajaUnidad(iUnidades, dCapacidad)
                            End If
                        End If
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Routes by destination layout. A layout value outside the five cases does nothing, so
    ''' _UbicacionValida stays False and _Err is left unchanged.
    ''' </summary>
    Private Sub _RevisaUbicacionSurtidoFijo(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)

        Select Case _IDTipoUbicacion
            Case TipoUbicacion.Simple
                _RevisaSimpleSurtidoFijo()
            Case TipoUbicacion.Multiple
                _RevisaNoSimpleSurtidoFijo(CriterioAlmacenaje)
            Case TipoUbicacion.Fila
                _RevisaNoSimpleSurtidoFijo(CriterioAlmacenaje)
            Case TipoUbicacion.Fondo
                _RevisaNoSimpleSurtidoFijo(CriterioAlmacenaje)
            Case TipoUbicacion.Tunel
                _RevisaNoSimpleSurtidoFijo(CriterioAlmacenaje)
        End Select

    End Sub

    ''' <summary>
    ''' This mixing rule is shared by all six _Mezclar functions: mixing is allowed when both the
    ''' moving product's criteria and the destination product's criteria are exactly "SI", and
    ''' otherwise only when the compared attribute is equal on both sides. Here the compared
    ''' attribute is the container type.
    ''' </summary>
    Private Function _MezclarTipoContenedor(ByVal MezclarTipoContenedor As String, ByVal MezclarTipoContenedorEnDestino As String, ByVal iTipoContenedor As Integer, ByVal iTipoContenedorEnDestino As Integer) As Boolean

        If MezclarTipoContenedor = "SI" And MezclarTipoContenedorEnDestino = "SI" Then
            _MezclarTipoContenedor = True
        ElseIf iTipoContenedor = iTipoContenedorEnDestino Then
            _MezclarTipoContenedor = True
        Else
            _MezclarTipoContenedor = False
        End If

        _MezclarTipoContenedor = _MezclarTipoContenedor

    End Function

    ''' <summary>
    ''' Quality states are compared as strings. With VB's = operator, Nothing and an empty string
    ''' count as equal.
    ''' </summary>
    Private Function _MezclarEstadoCalidad(ByVal MezclarEstadoCalidad As String, ByVal MezclarEstadoCalidadEnDestino As String, ByVal sEstadoCalidad As String, ByVal sEstadoCalidadEnDestino As String) As Boolean

        If MezclarEstadoCalidad = "SI" And MezclarEstadoCalidadEnDestino = "SI" Then
            _MezclarEstadoCalidad = True
        ElseIf sEstadoCalidad = sEstadoCalidadEnDestino Then
            _MezclarEstadoCalidad = True
        Else
            _MezclarEstadoCalidad = False
        End If

        _MezclarEstadoCalidad = _MezclarEstadoCalidad

    End Function

    ''' <summary>
    ''' Expiry dates are compared as full Date values, so a different time of day also blocks
    ''' mixing.
    ''' </summary>
    Private Function _MezclarCaducidad(ByVal MezclarCaducidad As String, ByVal MezclarCaducidadEnDestino As String, ByVal dFechaCaducidad As Date, ByVal dFechaCaducidadEnDestino As Date) As Boolean

        If MezclarCaducidad = "SI" And MezclarCaducidadEnDestino = "SI" Then
            _MezclarCaducidad = True
        ElseIf dFechaCaducidad = dFechaCaducidadEnDestino Then
            _MezclarCaducidad = True
        Else
            _MezclarCaducidad = False
        End If

        _MezclarCaducidad = _MezclarCaducidad

    End Function

    ''' <summary>
    ''' Both layout values must match: boxes per pallet and units per box.
    ''' </summary>
    Private Function _MezclarArmado(ByVal MezclarArmado As String, ByVal MezclarArmadoEnDestino As String, ByVal iCajaXConjunto As Integer, ByVal iCajaXConjuntoEnDestino As Integer, ByVal dUnidadXCaja As Double, ByVal dUnidadXCajaEnDestino As Double) As Boolean

        If MezclarArmado = "SI" And MezclarArmadoEnDestino = "SI" Then
            _MezclarArmado = True
        ElseIf iCajaXConjunto = iCajaXConjuntoEnDestino And dUnidadXCaja = dUnidadXCajaEnDestino Then
            _MezclarArmado = True
        Else
            _MezclarArmado = False
        End If

        _MezclarArmado = _MezclarArmado

    End Function

    Private Function _MezclarLote(ByVal MezclarLote As String, ByVal MezclarLoteEnDestino As String, ByVal sLoteInterno As String, ByVal sLoteInternoEnDestino As String) As Boolean

        If MezclarLote = "SI" And MezclarLoteEnDestino = "SI" Then
            _MezclarLote = True
        ElseIf sLoteInterno = sLoteInternoEnDestino Then
            _MezclarLote = True
        Else
            _MezclarLote = False
        End If

        _MezclarLote = _MezclarLote

    End Function

    ''' <summary>
    ''' Product IDs are compared as strings, and equal products always pass this step whatever the
    ''' criteria say.
    ''' </summary>
    Private Function _MezclarProducto(ByVal MezclarProducto As String, ByVal MezclarProductoEnDestino As String, ByVal sIDProducto As String, ByVal sIDProductoEnDestino As String) As Boolean

        If MezclarProducto = "SI" And MezclarProductoEnDestino = "SI" Then
            _MezclarProducto = True
        ElseIf sIDProducto = sIDProductoEnDestino Then
            _MezclarProducto = True
        Else
            _MezclarProducto = False
        End If

        _MezclarProducto = _MezclarProducto

    End Function

    ''' <summary>
    ''' Loads the storage criteria for a pallet that is already at, or heading to, the destination.
    ''' It uses that pallet's warehouse, company and product, but the destination's use and type.
    ''' The Integer parameters narrow the caller's values implicitly.
    ''' </summary>
    Private Sub _DatosCriterioAlmacenajeEnDestino(ByRef CriterioAlmacenaje As CriterioAlmacenaje_Class, ByVal iIDBodega As Integer, ByVal iIDCompania As Integer, ByVal iIDUsoUbicacion As Integer, ByVal iIDTipoUbicacion As Integer, ByVal iIDProducto As String)

        CriterioAlmacenaje.IDBodega = iIDBodega
        CriterioAlmacenaje.IDCompania = iIDCompania
        CriterioAlmacenaje.IDUsoUbicacion = iIDUsoUbicacion
        CriterioAlmacenaje.IDTipoUbicacion = iIDTipoUbicacion
        CriterioAlmacenaje.IDProducto = iIDProducto
        CriterioAlmacenaje.SeleccionaProceso()
        If CriterioAlmacenaje.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = CriterioAlmacenaje.Err
            _ErrorStr = CriterioAlmacenaje.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Checks one pending-task pallet against the moving pallet in a fixed order: product, lot,
    ''' layout, expiry, quality state, container type. The first refusal sets _Err with a message
    ''' naming both products and returns False; the result is True only when all six checks pass. If
    ''' the destination criteria cannot be loaded, it returns False with the load error.
    ''' </summary>
    Private Function _RevisaMezclarConjuntoTarea(ByVal CriterioAlmacenaProducto As CriterioAlmacenaje_Class, ByVal ConjuntoTareaEnDestino As Conjunto_Class) As Boolean

        Dim oCriterioAlmacenajeEnDestino As New CriterioAlmacenaje_Class

        _DatosCriterioAlmacenajeEnDestino(oCriterioAlmacenajeEnDestino, ConjuntoTareaEnDestino.IDBodega, ConjuntoTareaEnDestino.IDCompania, _IDUsoUbicacion, _IDTipoUbicacion, ConjuntoTareaEnDestino.IDProducto)
        If _Err = False Then
            _RevisaMezclarConjuntoTarea = _MezclarProducto(CriterioAlmacenaProducto.MezclarProducto, oCriterioAlmacenajeEnDestino.MezclarProducto, _Conjunto.IDProducto, ConjuntoTareaEnDestino.IDProducto)
            If _RevisaMezclarConjuntoTarea = True Then
                _RevisaMezclarConjuntoTarea = _MezclarLote(CriterioAlmacenaProducto.MezclarLote, oCriterioAlmacenajeEnDestino.MezclarLote, _Conjunto.LoteInterno, ConjuntoTareaEnDestino.LoteInterno)
                If _RevisaMezclarConjuntoTarea = True Then
                    _RevisaMezclarConjuntoTarea = _MezclarArmado(CriterioAlmacenaProducto.MezclarArmado, oCriterioAlmacenajeEnDestino.MezclarArmado, _Conjunto.CajaXConjunto, ConjuntoTareaEnDestino.CajaXConjunto, _Conjunto.UnidadXCaja, ConjuntoTareaEnDestino.UnidadXCaja)
                    If _RevisaMezclarConjuntoTarea = True Then
                        _RevisaMezclarConjuntoTarea = _MezclarCaducidad(CriterioAlmacenaProducto.MezclarCaducidad, oCriterioAlmacenajeEnDestino.MezclarCaducidad, _Conjunto.FechaCaducidad, ConjuntoTareaEnDestino.FechaCaducidad)
                        If _RevisaMezclarConjuntoTarea = True Then
                            _RevisaMezclarConjuntoTarea = _MezclarEstadoCalidad(CriterioAlmacenaProducto.MezclarEstadoCalidad, oCriterioAlmacenajeEnDestino.MezclarEstadoCalidad, _Conjunto.IDEstadoCalidad, ConjuntoTareaEnDestino.IDEstadoCalidad)
                            If _RevisaMezclarConjuntoTarea = True Then
                                _RevisaMezclarConjuntoTarea = _MezclarTipoContenedor(CriterioAlmacenaProducto.MezclarTipoContenedor, oCriterioAlmacenajeEnDestino.MezclarTipoContenedor, _Conjunto.IDTipoContenedor, ConjuntoTareaEnDestino.IDTipoContenedor)
                                If _RevisaMezclarConjuntoTarea = True Then
                                    _Err = False
                                    _ErrorStr = Nothing
                                Else
                                    _Err = True
                                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar tipos de contenedor " + _Conjunto.IDProducto + " con " + ConjuntoTareaEnDestino.IDProducto + ")"
                                End If
                            Else
                                _Err = True
                                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad " + _Conjunto.IDProducto + " con " + ConjuntoTareaEnDestino.IDProducto + ")"
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar caducidades " + _Conjunto.IDProducto + " con " + ConjuntoTareaEnDestino.IDProducto + ")"
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar armados " + _Conjunto.IDProducto + " con " + ConjuntoTareaEnDestino.IDProducto + ")"
                    End If
                Else
                    _Err = True
                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes " + _Conjunto.IDProducto + " con " + ConjuntoTareaEnDestino.IDProducto + ")"
                End If
            Else
                _Err = True
                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos " + _Conjunto.IDProducto + " con " + ConjuntoTareaEnDestino.IDProducto + ")"
            End If
        Else
            _RevisaMezclarConjuntoTarea = False
        End If

        oCriterioAlmacenajeEnDestino = Nothing

        _RevisaMezclarConjuntoTarea = _RevisaMezclarConjuntoTarea

    End Function

    ''' <summary>
    ''' Runs the mixing chain against the pallet of every pending task aimed at the destination,
    ''' reloading each pallet by key after Reinicia. It returns False at the first refusal or error.
    ''' No pending tasks means nothing can clash, so the result is True. A failed task query returns
    ''' False with _Err set.
    ''' </summary>
    Private Function _MezclaConjuntoTareaEnDestino(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class) As Boolean

        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim oConjunto As New Conjunto_Class
        Dim dsConjuntoTarea As DataSet
        Dim dtbConjuntoTarea As DataTable
        Dim iRenglon As Integer = 0
        Dim bMezcla As Boolean = False

        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDBodega = _IDBodega
        oConjuntoTarea.IDUbicacionFinal = _IDUbicacion
        oConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso

        dsConjuntoTarea = oConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.PorUbicacion)
        If oConjuntoTarea.Err = False Then
            dtbConjuntoTarea = dsConjuntoTarea.Tables(0)
            If dtbConjuntoTarea.Rows.Count > 0 Then
                For Each Renglon As DataRow In dtbConjuntoTarea.Rows
                    oConjuntoTarea.IDConjunto = dtbConjuntoTarea.Rows(iRenglon)("IDConjunto")
                    oConjunto.Reinicia()
                    oConjunto.Comando = _Conjunto.Comando
                    oConjunto.IDConjunto = oConjuntoTarea.IDConjunto
                    oConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                    If oConjunto.Err = False Then
                        bMezcla = _RevisaMezclarConjuntoTarea(CriterioAlmacenaje, oConjunto)
                        If _Err = True OrElse bMezcla = False Then
                            Exit For
                        End If
                        iRenglon = iRenglon + 1
                    Else
                        _Err = oConjunto.Err
                        _ErrorStr = oConjunto.ErrorStr
                        Exit For
                    End If
                Next Renglon
            Else
                bMezcla = True
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing
        oConjunto = Nothing

        If (dsConjuntoTarea Is Nothing) = False Then
            dsConjuntoTarea.Dispose()
            dsConjuntoTarea = Nothing
        End If
        If (dtbConjuntoTarea Is Nothing) = False Then
            dtbConjuntoTarea.Dispose()
            dtbConjuntoTarea = Nothing
        End If

        Return bMezcla

    End Function

    ''' <summary>
    ''' Stored-pallet version of _RevisaMezclarConjuntoTarea, with the same order of checks and the
    ''' same messages.
    ''' </summary>
    Private Function _RevisaMezclarConjunto(ByVal CriterioAlmacenaProducto As CriterioAlmacenaje_Class, ByVal ConjuntoEnDestino As Conjunto_Class) As Boolean

        Dim oCriterioAlmacenajeEnDestino As New CriterioAlmacenaje_Class

        _DatosCriterioAlmacenajeEnDestino(oCriterioAlmacenajeEnDestino, ConjuntoEnDestino.IDBodega, ConjuntoEnDestino.IDCompania, _IDUsoUbicacion, _IDTipoUbicacion, ConjuntoEnDestino.IDProducto)
        If _Err = False Then
            _RevisaMezclarConjunto = _MezclarProducto(CriterioAlmacenaProducto.MezclarProducto, oCriterioAlmacenajeEnDestino.MezclarProducto, _Conjunto.IDProducto, ConjuntoEnDestino.IDProducto)
            If _RevisaMezclarConjunto = True Then
                _RevisaMezclarConjunto = _MezclarLote(CriterioAlmacenaProducto.MezclarLote, oCriterioAlmacenajeEnDestino.MezclarLote, _Conjunto.LoteInterno, ConjuntoEnDestino.LoteInterno)
                If _RevisaMezclarConjunto = True Then
                    _RevisaMezclarConjunto = _MezclarArmado(CriterioAlmacenaProducto.MezclarArmado, oCriterioAlmacenajeEnDestino.MezclarArmado, _Conjunto.CajaXConjunto, ConjuntoEnDestino.CajaXConjunto, _Conjunto.UnidadXCaja, ConjuntoEnDestino.UnidadXCaja)
                    If _RevisaMezclarConjunto = True Then
                        _RevisaMezclarConjunto = _MezclarCaducidad(CriterioAlmacenaProducto.MezclarCaducidad, oCriterioAlmacenajeEnDestino.MezclarCaducidad, _Conjunto.FechaCaducidad, ConjuntoEnDestino.FechaCaducidad)
                        If _RevisaMezclarConjunto = True Then
                            _RevisaMezclarConjunto = _MezclarEstadoCalidad(CriterioAlmacenaProducto.MezclarEstadoCalidad, oCriterioAlmacenajeEnDestino.MezclarEstadoCalidad, _Conjunto.IDEstadoCalidad, ConjuntoEnDestino.IDEstadoCalidad)
                            If _RevisaMezclarConjunto = True Then
                                _RevisaMezclarConjunto = _MezclarTipoContenedor(CriterioAlmacenaProducto.MezclarTipoContenedor, oCriterioAlmacenajeEnDestino.MezclarTipoContenedor, _Conjunto.IDTipoContenedor, ConjuntoEnDestino.IDTipoContenedor)
                                If _RevisaMezclarConjunto = True Then
                                    _Err = False
                                    _ErrorStr = Nothing
                                Else
                                    _Err = True
                                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar tipos de contenedor " + _Conjunto.IDProducto + " con " + ConjuntoEnDestino.IDProducto + ")"
                                End If
                            Else
                                _Err = True
                                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar estados de calidad " + _Conjunto.IDProducto + " con " + ConjuntoEnDestino.IDProducto + ")"
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar caducidades " + _Conjunto.IDProducto + " con " + ConjuntoEnDestino.IDProducto + ")"
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar armados " + _Conjunto.IDProducto + " con " + ConjuntoEnDestino.IDProducto + ")"
                    End If
                Else
                    _Err = True
                    _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar lotes " + _Conjunto.IDProducto + " con " + ConjuntoEnDestino.IDProducto + ")"
                End If
            Else
                _Err = True
                _ErrorStr = "La ubicación destino no es válida (no se pueden mezclar productos " + _Conjunto.IDProducto + " con " + ConjuntoEnDestino.IDProducto + ")"
            End If
        Else
            _RevisaMezclarConjunto = False
        End If

        oCriterioAlmacenajeEnDestino = Nothing

        _RevisaMezclarConjunto = _RevisaMezclarConjunto

    End Function

    ''' <summary>
    ''' Runs the mixing chain against every pallet stored at the destination. Only the columns the
    ''' chain reads are copied from each row into one reused object, instead of reloading each
    ''' pallet. An empty destination returns True; the first refusal or error stops the scan and
    ''' returns False.
    ''' </summary>
    Private Function _MezclaConjuntoEnDestino(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class) As Boolean

        Dim oConjunto As New Conjunto_Class
        Dim dsConjunto As DataSet
        Dim dtbConjunto As DataTable
        Dim iRenglon As Integer = 0
        Dim bMezcla As Boolean = False

        oConjunto.Comando = _Conjunto.Comando
        oConjunto.IDBodega = IDBodega
        oConjunto.IDUbicacion = IDUbicacion

        dsConjunto = oConjunto.SeleccionaBuscaGeneral(False)

        If oConjunto.Err = False Then
            dtbConjunto = dsConjunto.Tables(0)
            If dtbConjunto.Rows.Count > 0 Then
                For Each Renglon As DataRow In dtbConjunto.Rows
                    oConjunto.IDBodega = dtbConjunto.Rows(iRenglon)("IDBodega")
                    oConjunto.IDCompania = dtbConjunto.Rows(iRenglon)("IDCompania")
                    oConjunto.IDProducto = dtbConjunto.Rows(iRenglon)("IDProducto")
                    oConjunto.LoteInterno = dtbConjunto.Rows(iRenglon)("LoteInterno")
                    oConjunto.CajaXConjunto = dtbConjunto.Rows(iRenglon)("CajaXConjunto")
                    oConjunto.UnidadXCaja = dtbConjunto.Rows(iRenglon)("UnidadXCaja")
                    oConjunto.FechaCaducidad = dtbConjunto.Rows(iRenglon)("FechaCaducidad")
                    oConjunto.IDEstadoCalidad = dtbConjunto.Rows(iRenglon)("IDEstadoCalidad")
                    oConjunto.IDTipoContenedor = dtbConjunto.Rows(iRenglon)("IDTipoContenedor")
                    bMezcla = _RevisaMezclarConjunto(CriterioAlmacenaje, oConjunto)
                    If _Err = True OrElse bMezcla = False Then
                        Exit For
                    End If
                    iRenglon = iRenglon + 1
                Next Renglon
            Else
                bMezcla = True
            End If
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        If (dsConjunto Is Nothing) = False Then
            dsConjunto.Dispose()
            dsConjunto = Nothing
        End If
        If (dtbConjunto Is Nothing) = False Then
            dtbConjunto.Dispose()
            dtbConjunto = Nothing
        End If
        oConjunto = Nothing

        Return bMezcla

    End Function

    ''' <summary>
    ''' Adds the pending tasks plus the moving pallet to the stored count and compares the sum with
    ''' _Capacidad. Example with capacity 3: 1 stored + (1 pending + 1) = 3 is accepted and marks
    ''' the location Ocupado; a sum of 2 is accepted and leaves it Libre; a sum of 4 marks it
    ''' Ocupado and then reports no capacity, so that state write stays in the transaction alongside
    ''' the error. The parameter is ByVal, so the caller's count is unchanged.
    ''' </summary>
    Private Sub _ComparaConjunto(ByVal iNumeroConjuntos As Integer, ByVal iNumeroConjuntosTarea As Integer)

        iNumeroConjuntos = iNumeroConjuntos + (iNumeroConjuntosTarea + 1)
        If iNumeroConjuntos = _Capacidad Then
            _UbicacionValida = True
            _ModificaEstadoUbicacion(IDBodega, IDUbicacion, EstadoUbicacion.Ocupado)
        ElseIf iNumeroConjuntos <= _Capacidad Then
            _UbicacionValida = True
            _ModificaEstadoUbicacion(IDBodega, IDUbicacion, EstadoUbicacion.Libre)
        Else
            _ModificaEstadoUbicacion(IDBodega, IDUbicacion, EstadoUbicacion.Ocupado)
            _Err = True
            _ErrorStr = "No hay capacidad en la localidad destino"
        End If

    End Sub

    ''' <summary>
    ''' Capacity check for non-simple destinations that are not surtido-fijo. It counts stored and
    ''' pending pallets and passes both counts to _ComparaConjunto.
    ''' </summary>
    Private Sub _RevisaNoSimple(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)

        Dim iConjuntosEnDestino As Integer
        Dim iConjuntosTareaEnDestino As Integer
        Dim bMezcla As Boolean

        iConjuntosEnDestino = _CuentaConjuntoPorUbicacionEnDestino()
        If _Err = False Then
            bMezcla = True
            If _Err = False Then
                If bMezcla = True Then
                    iConjuntosTareaEnDestino = _CuentaConjuntoTareaPorUbicacionEnDestino()
                    If _Err = False Then
                        bMezcla = True
                        If _Err = False Then
                            If bMezcla = True Then
                                _ComparaConjunto(iConjuntosEnDestino, iConjuntosTareaEnDestino)
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Counts pending tasks of types 3 and 6 aimed at the destination for the moving pallet's
    ''' company and product. The Long count is narrowed to Integer on return. On failure the result
    ''' is 0 with _Err set.
    ''' </summary>
    Private Function _CuentaConjuntoTareaPorUbicacionProductoEnDestino() As Integer

        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim lConjuntos As Long = 0

        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDBodega = IDBodega
        oConjuntoTarea.IDUbicacionFinal = IDUbicacion
        oConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        oConjuntoTarea.IDCompania = _Conjunto.IDCompania
        oConjuntoTarea.IDProducto = _Conjunto.IDProducto
        lConjuntos = oConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionProductoTipoTarea)
        If oConjuntoTarea.Err = False Then
            _CuentaConjuntoTareaPorUbicacionProductoEnDestino = lConjuntos
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing

        _CuentaConjuntoTareaPorUbicacionProductoEnDestino = _CuentaConjuntoTareaPorUbicacionProductoEnDestino

    End Function

    ''' <summary>
    ''' Pending-task total for the destination across all products: the sum of two counts taken with
    ''' the CuentaPorUbicacionTipoTarea and CuentaPorUbicacionTipoTareaContenedor options. Both
    ''' counts must succeed; otherwise the result is 0 and _Err carries the error of the count that
    ''' failed.
    ''' </summary>
    Private Function _CuentaConjuntoTareaPorUbicacionEnDestino() As Integer

        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim lConjuntos As Long = 0
        Dim lConjuntosContenedor As Long = 0

        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDBodega = IDBodega
        oConjuntoTarea.IDUbicacionFinal = IDUbicacion
        oConjuntoTarea.ListaTipoTarea = TipoTarea.PorConfirmarUbicacion & "," & TipoTarea.Traspaso
        lConjuntos = oConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTarea)
        If oConjuntoTarea.Err = False Then
            lConjuntosContenedor = oConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorUbicacionTipoTareaContenedor)
            If oConjuntoTarea.Err = False Then
                _CuentaConjuntoTareaPorUbicacionEnDestino = lConjuntos + lConjuntosContenedor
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

        _CuentaConjuntoTareaPorUbicacionEnDestino = _CuentaConjuntoTareaPorUbicacionEnDestino

    End Function

    ''' <summary>
    ''' Counts stored pallets of the moving pallet's company and product at the destination, giving
    ''' 0 with _Err set on failure.
    ''' </summary>
    Private Function _CuentaConjuntoPorUbicacionProductoEnDestino() As Integer

        Dim oConjunto As New Conjunto_Class
        Dim lConjuntos As Long = 0

        oConjunto.Comando = _Conjunto.Comando
        oConjunto.IDBodega = IDBodega
        oConjunto.IDUbicacion = IDUbicacion
        oConjunto.IDCompania = _Conjunto.IDCompania
        oConjunto.IDProducto = _Conjunto.IDProducto
        lConjuntos = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionProducto, Conjunto_Class.TipoCuenta.CuentaPallet)
        If oConjunto.Err = False Then
            _CuentaConjuntoPorUbicacionProductoEnDestino = lConjuntos
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oConjunto.Err
            _ErrorStr = oConjunto.ErrorStr
        End If

        oConjunto = Nothing

        _CuentaConjuntoPorUbicacionProductoEnDestino = _CuentaConjuntoPorUbicacionProductoEnDestino

    End Function

    ''' <summary>
    ''' Stored total for the destination across all products: the sum of the CuentaPorUbicacion and
    ''' CuentaPorUbicacionContenedor counts. A failure of either count gives 0 with _Err set.
    ''' </summary>
    Private Function _CuentaConjuntoPorUbicacionEnDestino() As Integer

        Dim oConjunto As New Conjunto_Class
        Dim lConjuntos As Long = 0
        Dim lConjuntosContenedor As Long = 0

        oConjunto.Comando = _Conjunto.Comando
        oConjunto.IDBodega = IDBodega
        oConjunto.IDUbicacion = IDUbicacion
        lConjuntos = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
        If oConjunto.Err = False Then
            lConjuntosContenedor = oConjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionContenedor, Conjunto_Class.TipoCuenta.CuentaPallet)
            If oConjunto.Err = False Then
                _CuentaConjuntoPorUbicacionEnDestino = lConjuntos + lConjuntosContenedor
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

        _CuentaConjuntoPorUbicacionEnDestino = _CuentaConjuntoPorUbicacionEnDestino

    End Function

    ''' <summary>
    ''' A simple location takes one pallet, so both the stored total and the pending-task total must
    ''' be 0. On success the location is accepted and marked Ocupado at once, before the pallet
    ''' itself is moved.
    ''' </summary>
    Private Sub _RevisaSimple()

        Dim iConjuntos As Integer

        iConjuntos = _CuentaConjuntoPorUbicacionEnDestino()
        If _Err = False Then
            If iConjuntos = 0 Then
                iConjuntos = _CuentaConjuntoTareaPorUbicacionEnDestino()
                If _Err = False Then
                    If iConjuntos = 0 Then
                        _UbicacionValida = True
                        _ModificaEstadoUbicacion(IDBodega, IDUbicacion, EstadoUbicacion.Ocupado)
                    Else
                        _Err = True
                        _ErrorStr = "No hay capacidad en la ubicacion destino"
                    End If
                End If
            Else
                _Err = True
                _ErrorStr = "No hay capacidad en la ubicacion destino"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Regular (non-surtido-fijo) routing. Simple gets the emptiness check and the other four
    ''' layouts get the capacity count; an unknown layout does nothing.
    ''' </summary>
    Private Sub _RevisaUbicacion(ByVal CriterioAlmacenaje As CriterioAlmacenaje_Class)

        Select Case _IDTipoUbicacion
            Case TipoUbicacion.Simple
                _RevisaSimple()
            Case TipoUbicacion.Multiple
                _RevisaNoSimple(CriterioAlmacenaje)
            Case TipoUbicacion.Fila
                _RevisaNoSimple(CriterioAlmacenaje)
            Case TipoUbicacion.Fondo
                _RevisaNoSimple(CriterioAlmacenaje)
            Case TipoUbicacion.Tunel
                _RevisaNoSimple(CriterioAlmacenaje)
        End Select

    End Sub

    ''' <summary>
    ''' Loads the storage criteria for the moving pallet's company and product at the destination's
    ''' use and type, then picks the surtido-fijo check or the regular check. It depends on
    ''' _ValidaUbicacion having already filled _IDUsoUbicacion and _IDTipoUbicacion, which is why
    ''' _ValidaUbicacionDestino calls it second.
    ''' </summary>
    Private Sub _ValidaTraspaso()

        Dim oCriterioAlmacenaje As New CriterioAlmacenaje_Class

        oCriterioAlmacenaje.IDBodega = _Conjunto.IDBodega
        oCriterioAlmacenaje.IDCompania = _Conjunto.IDCompania
        oCriterioAlmacenaje.IDUsoUbicacion = _IDUsoUbicacion
        oCriterioAlmacenaje.IDTipoUbicacion = _IDTipoUbicacion
        oCriterioAlmacenaje.IDProducto = _Conjunto.IDProducto
        oCriterioAlmacenaje.SeleccionaProceso()
        If oCriterioAlmacenaje.Err = False Then
            If _IDUsoUbicacion = UsoUbicacion.SurtidoFijo Then
                _RevisaUbicacionSurtidoFijo(oCriterioAlmacenaje)
            Else
                _RevisaUbicacion(oCriterioAlmacenaje)
            End If
        Else
            _Err = oCriterioAlmacenaje.Err
            _ErrorStr = oCriterioAlmacenaje.ErrorStr
        End If

        oCriterioAlmacenaje = Nothing

    End Sub

    ''' <summary>
    ''' For a surtido-fijo destination, the only location-level requirement is that an aisle row
    ''' exists for the destination, company and product. Success just clears the error.
    ''' </summary>
    Private Sub _ValidaPasilloSurtido()

        Dim oPasilloSurtido As New PasilloSurtido_Class

        oPasilloSurtido.IDBodega = IDBodega
        oPasilloSurtido.IDUbicacion = IDUbicacion
        oPasilloSurtido.IDCompania = _Conjunto.IDCompania
        oPasilloSurtido.IDProducto = _Conjunto.IDProducto
        oPasilloSurtido.SeleccionaProceso()
        If oPasilloSurtido.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = oPasilloSurtido.Err
            _ErrorStr = oPasilloSurtido.ErrorStr
        End If

        oPasilloSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Looks for the destination among the free, unblocked locations of the current range, and sets
    ''' bExito True only on a match. When rows exist but none match, _ErrorStr is left holding the
    ''' range message while _Err stays False; _ValidaRangoUbicacion then sets _Err, so that message
    ''' is the one reported. An empty result sets bExito False without changing the message.
    ''' </summary>
    Private Sub _UbicacionEnRango(ByRef bExito As Boolean)

        Dim oUbicacion As New Ubicacion_Class
        Dim dsUbicacion As DataSet
        Dim dtbUbicacion As DataTable
        Dim iRenglon As Integer = 0

        oUbicacion.IDBodega = _Conjunto.IDBodega
        oUbicacion.IDNave = _RangoUbicacion.IDNave
        oUbicacion.IDArea = _RangoUbicacion.IDArea
        oUbicacion.IDSector = _RangoUbicacion.IDSector
        oUbicacion.IDPasillo = _RangoUbicacion.IDPasillo
        oUbicacion.IDLado = _RangoUbicacion.IDLado
        oUbicacion.IDBloqueo = Bloqueo.SinBloqueo
        oUbicacion.IDEstadoUbicacion = EstadoUbicacion.Libre
        oUbicacion.PosXI = _RangoUbicacion.PosXI
        oUbicacion.PosXF = _RangoUbicacion.PosXF
        oUbicacion.PosYI = _RangoUbicacion.PosYI
        oUbicacion.PosYF = _RangoUbicacion.PosYF

        dsUbicacion = oUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.RangoLocalidad)
        If oUbicacion.Err = False Then
            dtbUbicacion = dsUbicacion.Tables(0)
            If dtbUbicacion.Rows.Count > 0 Then
                For Each Renglon As DataRow In dtbUbicacion.Rows
                    oUbicacion.IDUbicacion = dtbUbicacion.Rows(iRenglon)("IDUbicacion")
                    If oUbicacion.IDUbicacion = IDUbicacion Then
                        _Err = False
                        _ErrorStr = Nothing
                        bExito = True
                        Exit For
                    End If
                    _Err = False
                    _ErrorStr = "La ubicacion destino no se encuentra en RangoTipoContenedor"
                    bExito = False
                    iRenglon = iRenglon + 1
                Next Renglon
            Else
                bExito = False
            End If
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
            bExito = False
        End If

        If (dsUbicacion Is Nothing) = False Then
            dsUbicacion.Dispose()
            dsUbicacion = Nothing
        End If
        If (dtbUbicacion Is Nothing) = False Then
            dtbUbicacion.Dispose()
            dtbUbicacion = Nothing
        End If
        oUbicacion = Nothing

    End Sub

    ''' <summary>
    ''' Tries each configured range in the order _DatosRangoTipoContenedor loaded them, and stops at
    ''' the first range containing the destination or at the first error. If no range contains the
    ''' destination, _Err is set, and the message is whatever the last scan left.
    ''' </summary>
    Private Sub _ValidaRangoUbicacion(ByVal ArregloRangoUbicacion() As Rango)

        Dim iRango As Integer
        Dim bExito As Boolean

        For iRango = 0 To ArregloRangoUbicacion.Length - 1
            _RangoUbicacion.Reinicia()
            _RangoUbicacion.AsignaDeArreglo(ArregloRangoUbicacion(iRango))
            _UbicacionEnRango(bExito)
            If _Err = True OrElse bExito = True Then
                Exit For
            End If
        Next iRango

        If bExito = False Then
            _Err = True
        End If

    End Sub

    ''' <summary>
    ''' Loads every range configured for the pallet's warehouse, company and container type into the
    ''' ByRef array, requested with the CampoBusca field list and TipoOrdena "ASC". The array grows
    ''' by one slot per row through ReDim Preserve, so 3 rows fill indices 0 to 2. With no rows, the
    ''' error message lists the filter values.
    ''' </summary>
    Private Sub _DatosRangoTipoContenedor(ByRef ArregloRangoTipoContenedor() As Rango)

        Dim oRangoTipoContenedor As New RangoTipoContenedor_Class
        Dim dsRangoTipoContenedor As DataSet
        Dim dtbRangoTipoContenedor As DataTable
        Dim iRenglon As Integer = 0

        oRangoTipoContenedor.IDBodega = _Conjunto.IDBodega
        oRangoTipoContenedor.IDCompania = _Conjunto.IDCompania
        oRangoTipoContenedor.IDTipoContenedor = _IDTipoContenedor
        oRangoTipoContenedor.CampoBusca = "IDBodega, IDCompania, IDTipoContenedor, IDEstadoCalidad, Prioridad"
        oRangoTipoContenedor.TipoOrdena = "ASC"

        dsRangoTipoContenedor = oRangoTipoContenedor.SeleccionaBuscaGeneral()
        If oRangoTipoContenedor.Err = False Then
            dtbRangoTipoContenedor = dsRangoTipoContenedor.Tables(0)
            If dtbRangoTipoContenedor.Rows.Count > 0 Then
                ReDim ArregloRangoTipoContenedor(0)
                For Each Renglon As DataRow In dtbRangoTipoContenedor.Rows
                    oRangoTipoContenedor.IDNave = dtbRangoTipoContenedor.Rows(iRenglon)("IDNave")
                    oRangoTipoContenedor.IDArea = dtbRangoTipoContenedor.Rows(iRenglon)("IDArea")
                    oRangoTipoContenedor.IDSector = dtbRangoTipoContenedor.Rows(iRenglon)("IDSector")
                    oRangoTipoContenedor.IDPasillo = dtbRangoTipoContenedor.Rows(iRenglon)("IDPasillo")
                    oRangoTipoContenedor.IDLado = dtbRangoTipoContenedor.Rows(iRenglon)("IDLado")
                    oRangoTipoContenedor.PosXI = dtbRangoTipoContenedor.Rows(iRenglon)("PosXI")
                    oRangoTipoContenedor.PosYI = dtbRangoTipoContenedor.Rows(iRenglon)("PosYI")
                    oRangoTipoContenedor.PosXF = dtbRangoTipoContenedor.Rows(iRenglon)("PosXF")
                    oRangoTipoContenedor.PosYF = dtbRangoTipoContenedor.Rows(iRenglon)("PosYF")
                    ReDim Preserve ArregloRangoTipoContenedor(iRenglon)
                    ArregloRangoTipoContenedor(iRenglon).Reinicia()
                    ArregloRangoTipoContenedor(iRenglon).AsignaTipoContenedor(oRangoTipoContenedor)
                    iRenglon = iRenglon + 1
                Next Renglon
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad RangoTipoContenedor para la IDBodega " + oRangoTipoContenedor.IDBodega.ToString + " IDCompania " + oRangoTipoContenedor.IDCompania.ToString + " IDTipoContenedor " + oRangoTipoContenedor.IDTipoContenedor.ToString + " IDNave " + oRangoTipoContenedor.IDNave.ToString + " IDArea " + oRangoTipoContenedor.IDArea.ToString + " IDSector " + oRangoTipoContenedor.IDSector.ToString + " IDPasillo " + oRangoTipoContenedor.IDPasillo + " IDLado " + oRangoTipoContenedor.IDLado.ToString + " PosXI " + oRangoTipoContenedor.PosXI.ToString + " PosYI " + oRangoTipoContenedor.PosYI.ToString + " PosXF " + oRangoTipoContenedor.PosXF.ToString + " PosYF " + oRangoTipoContenedor.PosYF.ToString
            End If
        Else
            _Err = oRangoTipoContenedor.Err
            _ErrorStr = oRangoTipoContenedor.ErrorStr
        End If

        If (dsRangoTipoContenedor Is Nothing) = False Then
            dsRangoTipoContenedor.Dispose()
            dsRangoTipoContenedor = Nothing
        End If
        If (dtbRangoTipoContenedor Is Nothing) = False Then
            dtbRangoTipoContenedor.Dispose()
            dtbRangoTipoContenedor = Nothing
        End If
        oRangoTipoContenedor = Nothing

    End Sub

    ''' <summary>
    ''' A ConfiguracionContenedorUbica row must exist for the container type and the destination's
    ''' use before the ranges are loaded. Only whether it loads without error matters here.
    ''' </summary>
    Private Sub _DatosConfiguracionContenedorUbica(ByRef ArregloRangoTipoContenedor() As Rango)

        Dim oConfiguracionContenedorUbica As New ConfiguracionContenedorUbica_Class

        oConfiguracionContenedorUbica.IDBodega = _Conjunto.IDBodega
        oConfiguracionContenedorUbica.IDCompania = _Conjunto.IDCompania
        oConfiguracionContenedorUbica.IDTipoContenedor = _IDTipoContenedor
        oConfiguracionContenedorUbica.IDUsoUbicacion = _IDUsoUbicacion
        oConfiguracionContenedorUbica.SeleccionaProceso()
        If oConfiguracionContenedorUbica.Err = False Then
            _DatosRangoTipoContenedor(ArregloRangoTipoContenedor)
        Else
            _Err = oConfiguracionContenedorUbica.Err
            _ErrorStr = oConfiguracionContenedorUbica.ErrorStr
        End If

        oConfiguracionContenedorUbica = Nothing

    End Sub

    ''' <summary>
    ''' Reads the container's type into _IDTipoContenedor, which then filters both the configuration
    ''' and the ranges.
    ''' </summary>
    Private Sub _DatosContenedor()

        Dim oContenedor As New Contenedor_Class

        oContenedor.IDContenedor = IDContenedor
        oContenedor.SeleccionaProceso()
        If oContenedor.Err = False Then
            _IDTipoContenedor = oContenedor.IDTipoContenedor
        Else
            _Err = oContenedor.Err
            _ErrorStr = oContenedor.ErrorStr
        End If

        oContenedor = Nothing

    End Sub

    ''' <summary>
    ''' Container-type check for regular destinations: first the container type, then the
    ''' configuration, then range membership, each only if the previous step succeeded. The array
    ''' starts with one default element and is replaced when the ranges are loaded.
    ''' </summary>
    Private Sub _ValidaTipoContenedor()

        Dim ArregloRangoTipoContenedor(0) As Rango

        _DatosContenedor()
        If _Err = False Then
            _DatosConfiguracionContenedorUbica(ArregloRangoTipoContenedor)
            If _Err = False Then
                _ValidaRangoUbicacion(ArregloRangoTipoContenedor)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the destination's use, type and capacity into fields before any check, because the
    ''' capacity and slot steps read them later. The destination must then be Libre, unblocked and
    ''' different from the pallet's current location. A surtido-fijo destination also needs an aisle
    ''' row; any other destination must fall within a range configured for the container type.
    ''' </summary>
    Private Sub _ValidaUbicacion(ByVal Ubicacion As Ubicacion_Class)

        _IDUsoUbicacion = Ubicacion.IDUsoUbicacion
        _IDTipoUbicacion = Ubicacion.IDTipoUbicacion
        _Capacidad = Ubicacion.Capacidad

        If Ubicacion.IDEstadoUbicacion = EstadoUbicacion.Libre Then
            If Ubicacion.IDBloqueo = Bloqueo.SinBloqueo Then
                If _Conjunto.IDUbicacion <> IDUbicacion Then
                    If Ubicacion.IDUsoUbicacion = UsoUbicacion.SurtidoFijo Then
                        _ValidaPasilloSurtido()
                    Else
                        _ValidaTipoContenedor()
                    End If
                Else
                    _Err = True
                    _ErrorStr = "La ubicacion destino es igual a la ubicacion actual"
                End If
            Else
                _Err = True
                _ErrorStr = "La ubicacion destino se encuentra bloqueada"
            End If
        Else
            _Err = True
            _ErrorStr = "La ubicacion destino se encuentra ocupada"
        End If

    End Sub

    ''' <summary>
    ''' Validation runs in two stages: location-level rules in _ValidaUbicacion, then mixing and
    ''' capacity in _ValidaTraspaso. The second stage runs only if the first passed.
    ''' </summary>
    Private Sub _ValidaUbicacionDestino()

        Dim oUbicacion As New Ubicacion_Class

        oUbicacion.IDBodega = IDBodega
        oUbicacion.IDUbicacion = IDUbicacion
        oUbicacion.SeleccionaProceso()
        If oUbicacion.Err = False Then
            _ValidaUbicacion(oUbicacion)
            If _Err = False Then
                _ValidaTraspaso()
            End If
        Else
            _Err = oUbicacion.Err
            _ErrorStr = oUbicacion.ErrorStr
        End If

        oUbicacion = Nothing

    End Sub

    ''' <summary>
    ''' Decides whether the loaded pallet may be moved, given its task row. With no task, the move
    ''' is allowed. When EsDeReabasto is "NO", a Surtido_ApartadoXSurtido task is allowed, and any
    ''' other task must be EnProcesoUsuario and owned by the caller. For any other EsDeReabasto
    ''' value, the task must be a Traspaso task owned by the caller, whatever its state.
    ''' </summary>
    Private Sub _DatosConjuntoTarea()

        Dim oConjuntoTarea As New ConjuntoTarea_Class
        Dim conteo As Integer

        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        conteo = oConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)

        If oConjuntoTarea.Err = False Then
            If conteo = 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                oConjuntoTarea.SeleccionaProceso()
                If oConjuntoTarea.Err = False Then
                    If Me.EsDeReabasto = "NO" Then
                        If oConjuntoTarea.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                            _Err = False
                            _ErrorStr = Nothing
                        ElseIf oConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                            If oConjuntoTarea.IDUsuario = IDUsuario Then
                                _Err = False
                                _ErrorStr = Nothing
                            Else
                                _Err = True
                                _ErrorStr = "El conjunto " + _Conjunto.IDConjunto + " lo esta procesando el usuario " + oConjuntoTarea.IDUsuario
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "No hay traspaso porque el pallet " + _Conjunto.IDConjunto + " esta en movimiento en conjunto tarea"
                        End If
                    Else
                        If oConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso Then
                            If oConjuntoTarea.IDUsuario = IDUsuario Then
                                _Err = False
                                _ErrorStr = Nothing
                            Else
                                _Err = True
                                _ErrorStr = "El conjunto " + _Conjunto.IDConjunto + " lo esta procesando el usuario " + oConjuntoTarea.IDUsuario
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "El conjunto " + _Conjunto.IDConjunto + " no esta en proceso de traspaso"
                        End If
                    End If
                Else
                    _Err = oConjuntoTarea.Err
                    _ErrorStr = oConjuntoTarea.ErrorStr
                End If
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing

    End Sub

    ''' <summary>
    ''' Loads a pallet by key, first pointing _Conjunto at the transaction command. The reserve and
    ''' reject paths use this overload.
    ''' </summary>
    Private Sub _DatosConjunto(ByVal sIDConjunto As String)

        _Conjunto.Comando = TransaccionDB.cmd
        _Conjunto.IDConjunto = sIDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If _Conjunto.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Sets the layout state by exact comparison. Example: 40 boxes per pallet at 12 units each
    ''' gives 480, so a quantity of 480 is Completo and 479 is Incompleto.
    ''' </summary>
    Private Sub _ArmadoConjunto()

        Dim dCantidadArmado As Double = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja

        If _Conjunto.Cantidad = dCantidadArmado Then
            _IDEstadoArmado = EstadoArmado.Completo
        Else
            _IDEstadoArmado = EstadoArmado.Incompleto
        End If

    End Sub

    ''' <summary>
    ''' Move-path loader. It takes the pallet ID already placed through IDConjunto and relies on
    ''' _TraspasoInterno having set _Conjunto.Comando. After loading, the task check must pass
    ''' before the layout state is computed.
    ''' </summary>
    Private Sub _DatosConjunto()

        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If _Conjunto.Err = False Then
            _DatosConjuntoTarea()
            If _Err = False Then
                _ArmadoConjunto()
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Moves one pallet, and the order matters. The pallet is loaded and its task checked. The
    ''' destination is validated only while no earlier pallet of this container has passed. On the
    ''' last pallet the origin location is freed, which must happen before _ModificaConjunto
    ''' overwrites _Conjunto.IDUbicacion. Then the pallet is repointed, slotted and recorded in
    ''' history, its task is deleted and the Fila row is cleaned up. Any failure stops the remaining
    ''' steps.
    ''' </summary>
    Private Sub _TraspasoConjunto(ByVal sIDConjunto As String)

        IDTipoTransaccion = TipoTransaccion.TraspasoInterno
        IDConjunto = sIDConjunto

        _DatosConjunto()
        If _Err = False Then
            If _UbicacionValida = False Then
                _ValidaUbicacionDestino()
            End If
            If _Err = False Then
                If _UltimoConjunto = True Then
                    ' The origin freed here is the last pallet's own current location.
                    _ModificaEstadoUbicacion(_Conjunto.IDBodega, _Conjunto.IDUbicacion, EstadoUbicacion.Libre)
                End If
                If _Err = False Then
                    _ModificaConjunto()
                    If _Err = False Then
                        _PosicionConjunto()
                        If _Err = False Then
                            _AgregaTransConjunto()
                            If _Err = False Then
                                _EliminaConjuntoTarea()
                                If Err = False Then
                                    _LiberaFila()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the transaction command on _Conjunto before the walk, because the move path's
    ''' _DatosConjunto does not set it.
    ''' </summary>
    Private Sub _TraspasoInterno()
        _Conjunto.Comando = TransaccionDB.cmd
        _DatosConjuntoEnContenedor(Tipo.TraspasoInterno)
    End Sub

    ''' <summary>
    ''' Deletes an already loaded task row without any condition, unlike the parameterless overload,
    ''' which depends on EsDeReabasto.
    ''' </summary>
    Private Sub _EliminaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class)

        ConjuntoTarea.Elimina()
        If ConjuntoTarea.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Undoes a reservation. The pallet's task is deleted only if it is a Traspaso task in
    ''' EnProcesoUsuario owned by the caller; any other task is reported with an error and kept.
    ''' </summary>
    Private Sub _RechazaDatosConjuntoTarea()

        Dim oConjuntoTarea As New ConjuntoTarea_Class

        oConjuntoTarea.Comando = _Conjunto.Comando
        oConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        oConjuntoTarea.SeleccionaProceso()
        If oConjuntoTarea.Err = False Then
            If oConjuntoTarea.IDTipoTarea = TipoTarea.Traspaso Then
                If oConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                    If oConjuntoTarea.IDUsuario = IDUsuario Then
                        _EliminaConjuntoTarea(oConjuntoTarea)
                    Else
                        _Err = True
                        _ErrorStr = "El conjunto " + _Conjunto.IDConjunto + " lo esta procesando el usuario " + oConjuntoTarea.IDUsuario
                    End If
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " + _Conjunto.IDConjunto + " no se encuentra en un estado de tarea " + EstadoTarea.EnProcesoUsuario.ToString
                End If
            Else
                _Err = True
                _ErrorStr = "No hay traspaso porque el pallet " + _Conjunto.IDConjunto + " no se encuentra en conjunto tarea con valor " + TipoTarea.Traspaso.ToString
            End If
        Else
            _Err = oConjuntoTarea.Err
            _ErrorStr = oConjuntoTarea.ErrorStr
        End If

        oConjuntoTarea = Nothing

    End Sub

    Private Sub _RechazaContenedor()
        _DatosConjuntoEnContenedor(Tipo.RechazoApartadoContenedor)
    End Sub

    ''' <summary>
    ''' Public entry point that reserves every pallet of a container for the caller. All argument
    ''' checks run, so when several arguments are missing the message of the last failing check is
    ''' kept; for example, with both IDs missing it reports "Falta el IDUsuario". With VB's =
    ''' operator an empty string counts as Nothing, so "" is rejected too.
    ''' </summary>
    Public Sub ApartaContenedorParaTraspaso(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByRef oTransaccionDB As Object)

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
        ' The transaction also counts as missing when its ToString returns Nothing or an empty
        ' string.
        If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then
            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario
            TransaccionDB = oTransaccionDB
            _ApartaContenedor()
        End If

    End Sub

    ''' <summary>
    ''' Public entry point that moves every pallet of a container to lIDBodega and lIDUbicacion.
    ''' Zero numeric IDs count as missing, and, as in the other entry points, the message of the
    ''' last failing check wins. The destination fields stay on the instance after the call.
    ''' </summary>
    Public Sub TraspasoInterno(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByVal lIDBodega As Long, ByVal lIDUbicacion As Long, ByVal iIDRol As Integer, ByRef oTransaccionDB As Object)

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
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then
            IDContenedor = sIDContenedor
            IDUsuario = sIDUsuario
            IDBodega = lIDBodega
            IDUbicacion = lIDUbicacion
            IDRol = iIDRol
            TransaccionDB = oTransaccionDB
            _TraspasoInterno()
        End If

    End Sub

    ''' <summary>
    ''' Public entry point that cancels a container's reservation for the caller. The two IDs are
    ''' checked, and the transaction object is stored as passed before the walk.
    ''' </summary>
    Public Sub RechazaContenedorParaTraspaso(ByVal sIDContenedor As String, ByVal sIDUsuario As String, ByRef oTransaccionDB As Object)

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
            _RechazaContenedor()
        End If

    End Sub

End Class
