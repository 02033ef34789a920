''' <summary>
''' Adjusts the quantity of a stock set (conjunto) up, down or to zero inside a database
''' transaction, and also reserves a set for adjustment, or rejects that reservation, through its
''' task record. Public methods validate arguments, copy them into private state, then run a private
''' chain: load the set and check its task and location, check warehouse inventory and location
''' capacity, write an internal movement document and a transaction record, change the warehouse
''' inventory, then modify or retire the set. Every step reports through the inherited _Err and
''' _ErrorStr, later steps are skipped once _Err is True, and _Procesa or _Rollback then ends the
''' transaction unless the caller owns it.
''' </summary>
Public Class Ajuste_Class
    Inherits ErrorGenerica_Class

#Region "Atributos y Propiedades"

    ''' <summary>
    ''' Working set shared by every private step; IDConjunto reads and writes through it, and most
    ''' helper objects borrow its Comando so they run in the same transaction. Public methods set it
    ''' to Nothing when they finish.
    ''' </summary>
    Private _Conjunto As New Conjunto_Class
    ''' <summary>
    ''' Picking criteria of the set's product, filled by _DatosCriterioSurtido; as a structure field
    ''' it is changed in place by Reinicia and AsignaCriterioSurtido, and its flags decide which key
    ''' _DatosInventarioBodega uses.
    ''' </summary>
    Private _CriterioSurtido As CriterioSurtido
    '==================
    Private _IDUsuario As String
    ''' <summary>
    ''' Transaction kind written to TransConjunto, chosen from TipoAjuste by the _AjusteConjunto
    ''' methods: 0 gives AjusteCero, 1 AjusteMas and -1 AjusteMenos.
    ''' </summary>
    Private _IDTipoTransaccion As Integer
    ''' <summary>
    ''' Reason and reason class reach the database only through a new internal movement document
    ''' created in _AgregaDocumentoMovimientoInterno.
    ''' </summary>
    Private _IDMotivoAjuste As Integer
    Private _IDClaseMotivoAjuste As Integer

#Region "Preparado para Multifilial"
    ''' <summary>
    ''' Cost centre and branch go only into a new internal movement document; the overloads without
    ''' these parameters clear them to Nothing.
    ''' </summary>
    Private _IDCentroCosto As String
    Private _IDFilial As String
#End Region

    Private _IDCapacidad As Integer
    ''' <summary>
    ''' Direction of the adjustment: -1 lowers, 1 raises and 0 empties the set. _ControlaAjuste may
    ''' turn -1 into 0 when the whole quantity is removed.
    ''' </summary>
    Private _TipoAjuste As Integer
    ''' <summary>
    ''' Unsigned amount to adjust; the sign is applied separately as TipoAjuste * Cantidad.
    ''' </summary>
    Private _Cantidad As Double
    Private _IDRol As Integer
    Private _Observacion As String
    ''' <summary>
    ''' Internal movement document of the adjustment; when already set,
    ''' _AgregaDocumentoMovimientoInterno keeps it instead of generating a new one, and
    ''' _ExcepcionesAjuste reads it back.
    ''' </summary>
    Private _IDDocumentoMovimientoInterno As String
    ''' <summary>
    ''' Literal "SI"/"NO" flags: InicioTransaccion "SI" makes the class open its own TransaccionDB,
    ''' while FinTransaccion decides whether _AjusteConjunto() works and rolls back on error or only
    ''' commits or rolls back.
    ''' </summary>
    Private _InicioTransaccion As String
    Private _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction object; the code relies on its cmd, commit, rollback, Err and
    ''' ErrorStr members.
    ''' </summary>
    Private _TransaccionDB As Object
    Private _ConexionDB As Object
    ''' <summary>
    ''' True once ConexionDB is assigned; helper objects then get their Conexion set to it before
    ''' reading.
    ''' </summary>
    Private _ConConexion As Boolean

    ''' <summary>
    ''' No backing field of its own: the id is held in _Conjunto, so it goes away when _Conjunto is
    ''' released.
    ''' </summary>
    Private Property IDConjunto() As String
        Get
            Return _Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            _Conjunto.IDConjunto = Value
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
    Private Property IDMotivoAjuste() As Integer
        Get
            Return _IDMotivoAjuste
        End Get
        Set(ByVal Value As Integer)
            _IDMotivoAjuste = Value
        End Set
    End Property
    Public Property IDClaseMotivoAjuste() As Integer
        Get
            Return _IDClaseMotivoAjuste
        End Get
        Set(ByVal Value As Integer)
            _IDClaseMotivoAjuste = Value
        End Set
    End Property
#Region "Preparado para Multifilial"
    Public Property IDCentroCosto() As String
        Get
            Return _IDCentroCosto
        End Get
        Set(ByVal Value As String)
            _IDCentroCosto = Value
        End Set
    End Property
    Public Property IDFilial() As String
        Get
            Return _IDFilial
        End Get
        Set(ByVal Value As String)
            _IDFilial = Value
        End Set
    End Property
#End Region
    Private Property TipoAjuste() As Integer
        Get
            Return _TipoAjuste
        End Get
        Set(ByVal Value As Integer)
            _TipoAjuste = Value
        End Set
    End Property
    ''' <summary>
    ''' Both get and set round to nDECIMALES places, so the stored and the returned value are the
    ''' same rounded number.
    ''' </summary>
    Private Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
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
    Private Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Private Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property
    Private Property FinTransaccion() As String
        Get
            Return _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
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
    ''' Assigning a connection also sets _ConConexion, which nothing else in the class assigns, so
    ''' later reads keep using this connection.
    ''' </summary>
    Private Property ConexionDB() As Object
        Get
            Return _ConexionDB
        End Get
        Set(ByVal Value As Object)
            _ConexionDB = Value
            _ConConexion = True
        End Set
    End Property

    ''' <summary>
    ''' Outgoing-document reference filled only by AjustaConjuntoRemision; _AgregaTransConjunto
    ''' copies it into the transaction record only for AjusteCero, and a new movement document takes
    ''' the document id as DocumentoReferencia.
    ''' </summary>
    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Long
    Private _IDSubDetalleSalida As Long

    Private Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property
    Private Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalida = Value
        End Set
    End Property
    Private Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalida = Value
        End Set
    End Property

    ''' <summary>
    ''' Public so a caller can read the document created by an adjustment, or preset one so the
    ''' adjustment is attached to it.
    ''' </summary>
    Public Property IDDocumentoMovimientoInterno() As String
        Get
            Return _IDDocumentoMovimientoInterno
        End Get
        Set(ByVal Value As String)
            _IDDocumentoMovimientoInterno = Value
        End Set
    End Property


#End Region

#Region "Procedimientos"

#Region "Libera Fila"

#Region "Elimina Fila Vacia"
    ''' <summary>
    ''' Deletes the location row passed in and mirrors its error state into this object.
    ''' </summary>
    Private Sub _EliminaFila(ByVal Fila As Fila_Class)
        Fila.Elimina()
        If Not Fila.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Fila.Err
            _ErrorStr = Fila.ErrorStr
        End If
    End Sub
#End Region

#Region "Valida que no exista conjunto en la fila"
    ''' <summary>
    ''' Keys the row by warehouse, location, company and product of the set and counts matches,
    ''' returning the count in dProductos. The row is loaded only when the count is positive, and a
    ''' zero count is not an error.
    ''' </summary>
    Private Sub _DatosFila(ByRef Fila As Fila_Class, ByRef dProductos As Double)
        Fila.IDBodega = _Conjunto.IDBodega
        Fila.IDUbicacion = _Conjunto.IDUbicacion
        Fila.IDCompania = _Conjunto.IDCompania
        Fila.IDProducto = _Conjunto.IDProducto
        dProductos = Fila.CuentaPorCondicion(Fila_Class.OpcionCuenta.CuentaPorLlave)
        If Not Fila.Err Then
            If dProductos > 0 Then
                Fila.SeleccionaProceso()
                If Not Fila.Err Then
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
#End Region

    ''' <summary>
    ''' Runs after the set is deleted: removes the product's location row only when that row exists
    ''' and no pallet sets remain at the location. Example: one row found and zero pallets counted,
    ''' so the row is deleted; one pallet left keeps it.
    ''' </summary>
    Private Sub _LiberaFila()
        Dim Fila As New Fila_Class
        Dim dProductos As Double
        Dim dConjuntos As Double
        Fila.Comando = _Conjunto.Comando
        Call _DatosFila(Fila, dProductos)
        If Not _Err Then
            If dProductos > 0 Then
                ' Counted through the same command after _EliminaConjunto, so the count is taken
                ' inside the same transaction as the deletion.
                dConjuntos = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)
                If Not _Conjunto.Err Then
                    If dConjuntos = 0 Then
                        Call _EliminaFila(Fila)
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
        Fila = Nothing
    End Sub
#End Region

#Region "Baja Conjunto"
#Region "Elimina Conjunto"
    ''' <summary>
    ''' Deletes the working set row; it runs only after its history copy and task removal succeeded.
    ''' </summary>
    Private Sub _EliminaConjunto()
        _Conjunto.Elimina()
        If Not _Conjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
#End Region

#Region "Elimina Conjunto Tarea"
    ''' <summary>
    ''' Deletes the set's task row when one exists; a missing task is not an error. This overload
    ''' builds its own ConjuntoTarea on the set's command.
    ''' </summary>
    Private Sub _EliminaConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim iCuenta As Double
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        iCuenta = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
        If Not ConjuntoTarea.Err Then
            If iCuenta > 0 Then
                ConjuntoTarea.Elimina()
                If Not ConjuntoTarea.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = ConjuntoTarea.Err
                    _ErrorStr = ConjuntoTarea.ErrorStr
                End If
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
#End Region

#Region "Copia a Hist Transaccion"
    ''' <summary>
    ''' Copies the set's transaction records to history and then deletes them; the delete is skipped
    ''' when the copy fails, so records are removed only after a successful copy.
    ''' </summary>
    Private Sub _CopiaHistTransaccion()
        Dim TransConjunto As New TransConjunto_Class
        TransConjunto.Comando = _Conjunto.Comando
        TransConjunto.IDConjunto = _Conjunto.IDConjunto
        TransConjunto.CopiaAHistorico()
        If Not TransConjunto.Err Then
            TransConjunto.EliminaXConjunto()
            If Not TransConjunto.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransConjunto.Err
                _ErrorStr = TransConjunto.ErrorStr
            End If
        Else
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If
        TransConjunto = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Retires an emptied set in this order: history copy, task removal, set deletion, then
    ''' location row release. _LiberaFila must follow _EliminaConjunto because it counts the pallets
    ''' still at the location.
    ''' </summary>
    Private Sub _BajaConjunto()
        Call _CopiaHistTransaccion()
        If Not _Err Then
            Call _EliminaConjuntoTarea()
            If Not Err Then
                Call _EliminaConjunto()
                If Not Err Then
                    Call _LiberaFila()
                End If
            End If
        End If
    End Sub

#End Region

#Region "Modifica Conjunto"
    ''' <summary>
    ''' Passes the signed change, e.g. TipoAjuste -1 and Cantidad 5 give -5, with the Ajusta
    ''' modification kind.
    ''' </summary>
    Private Sub _ModificaConjunto()
        _Conjunto.Cantidad = TipoAjuste * Cantidad
        _Conjunto.Observacion = Observacion
        _Conjunto.Modifica(Conjunto_Class.TipoModificacion.Ajusta)
        If Not _Conjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
#End Region

#Region "Rollback Transaccion"
    ''' <summary>
    ''' Rolls back and reports only a rollback failure; an earlier _Err and _ErrorStr stay as they
    ''' were when the rollback succeeds.
    ''' </summary>
    Private Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
#End Region
#Region "Procesa Transaccion"
    ''' <summary>
    ''' Commits when no step failed and rolls back otherwise. When the commit fails its error is
    ''' reported and a rollback is attempted; if that also fails, the rollback's error replaces it.
    ''' On the plain rollback path the original error stays unless the rollback itself fails.
    ''' </summary>
    Private Sub _Procesa()
        If Not _Err Then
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

#Region "Ajuste Conjunto"

#Region "Modifica Conjunto Tarea"

#Region "Elimina Conjunto Tarea"
    ''' <summary>
    ''' Overload that deletes an already loaded task, used when rejecting a reservation.
    ''' </summary>
    Private Sub _EliminaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class)
        ConjuntoTarea.Elimina()
        If Not ConjuntoTarea.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Takes over an existing task for adjustment: sets type Ajuste, the given state and user, then
    ''' saves it.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iEstadoTarea As Integer, ByVal sIDUsuario As String)
        ConjuntoTarea.IDTipoTarea = TipoTarea.Ajuste
        ConjuntoTarea.IDEstadoTarea = iEstadoTarea
        ConjuntoTarea.IDUsuario = sIDUsuario
        ConjuntoTarea.Modifica()
        If Not ConjuntoTarea.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub
#End Region

#Region "Agrega Conjunto Tarea"
    ''' <summary>
    ''' Creates the reservation task: type Ajuste, state EnProcesoUsuario, owned by IDUsuario, at
    ''' the set's current location, with final location, equipment and in-transit quantity all 0.
    ''' </summary>
    Private Sub _AgregaConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ConjuntoTarea.IDTipoTarea = TipoTarea.Ajuste
        ConjuntoTarea.IDBodega = _Conjunto.IDBodega
        ConjuntoTarea.IDUbicacionActual = _Conjunto.IDUbicacion
        ConjuntoTarea.IDUbicacionFinal = 0
        ConjuntoTarea.IDEquipo = 0
        ConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario
        ConjuntoTarea.CantidadTransito = 0
        ConjuntoTarea.IDUsuario = IDUsuario
        ConjuntoTarea.Agrega()
        If Not ConjuntoTarea.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
#End Region

#Region "Revisa Inventario Ajuste"
#Region "InventarioBodega"
#Region "Datos InventarioBodega"

    ''' <summary>
    ''' Fills the inventory key from the set but swaps in generic values per the picking criteria:
    ''' container type -1 unless AplicaTipoContenedor is "SI", lot "GENERICO" unless lots apply with
    ''' type "LoteInterno", and box counts -1 unless AplicaArmado is "SI". _DatosCriterioSurtido
    ''' must run first; with an empty _CriterioSurtido every part is generic. Then loads the
    ''' matching row.
    ''' </summary>
    Private Sub _DatosInventarioBodega(ByRef InventarioBodega As InventarioBodega_Class)
        If _ConConexion Then
            InventarioBodega.Conexion = ConexionDB
        End If
        InventarioBodega.IDBodega = _Conjunto.IDBodega
        InventarioBodega.IDCompania = _Conjunto.IDCompania
        InventarioBodega.IDProducto = _Conjunto.IDProducto
        If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = _Conjunto.IDTipoContenedor
        Else
            InventarioBodega.IDTipoContenedor = TipoContenedor.Generico
        End If
        InventarioBodega.IDEstadoCalidad = _Conjunto.IDEstadoCalidad
        If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = _Conjunto.LoteInterno
        Else
            InventarioBodega.LoteInterno = "GENERICO"
        End If
        If _CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.CajaXConjunto = _Conjunto.CajaXConjunto
            InventarioBodega.UnidadXCaja = _Conjunto.UnidadXCaja
        Else
            InventarioBodega.CajaXConjunto = Armado.CajaXConjuntoGenerico
            InventarioBodega.UnidadXCaja = Armado.UnidadXCajaGenerico
        End If
        InventarioBodega.SeleccionaProceso()
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Passes when the count, in boxes or units as the caller chose, is at most the capacity.
    ''' Example: capacity 3 allows 3 boxes and rejects 4.
    ''' </summary>
    Private Sub _ValCapUbicacionSurtidoFijo(ByVal iCantidadTotal As Integer, ByVal dCapacidad As Double)
        If iCantidadTotal <= dCapacidad Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = True
            _ErrorStr = "El ajuste no se puede realizar porque la cantidad que se quiere ajustar sobrepasa la permitida por la capacidad de la ubicacion de pasillo de surtido"
        End If
    End Sub

    ''' <summary>
    ''' Boxes are rounded up. With 30 units and 12 per box, 2.5 truncates to 2 and the remainder 6
    ''' adds one box, giving 3. The remainder is rounded up, so 24.4 units with 12 per box leaves
    ''' 0.4, which also adds a box, giving 3.
    ''' </summary>
    Private Function _CuentaCajas(ByVal dCantidad As Double, ByVal dUnidadXCaja As Double) As Integer
        _CuentaCajas = 0
        Try
            Dim nAux As Double
            nAux = dCantidad / dUnidadXCaja
            nAux = Fix(nAux)
            If CInt(Math.Ceiling(dCantidad Mod dUnidadXCaja)) > 0 Then
                nAux = nAux + 1
            End If
            _CuentaCajas = nAux
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString
        End Try
        Return _CuentaCajas
    End Function

    ''' <summary>
    ''' Checks the resulting set quantity dAjuste against the picking location by replenishment
    ''' kind: Conjunto compares with CajaXConjunto * UnidadXCaja, Caja compares the rounded-up box
    ''' count with dCapacidad, Unidad compares units. For Caja and Unidad a passing -1 adjustment
    ''' also frees the location through _ModificaEstadoUbicacion.
    ''' </summary>
    Private Sub _ValidaTipoReposicion(ByVal iIDTipoReposicion As Integer, ByVal dAjuste As Double, ByVal dCapacidad As Double)
        Select Case iIDTipoReposicion
            Case TipoReposicion.Conjunto
                Dim dConjunto As Double
                dConjunto = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
                If dAjuste <= dConjunto Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "El ajuste no se puede realizar porque la cantidad que se quiere ajustar sobrepasa la permitida por el armado"
                End If
            Case TipoReposicion.Caja
                Dim iCaja As Integer
                ' Example: 30 units at 12 per box make 3 boxes; with Minimo 1 and Reordenar 2 the
                ' capacity is 3, so it passes, while 37 units make 4 boxes and fail.
                iCaja = _CuentaCajas(dAjuste, _Conjunto.UnidadXCaja)
                If Not _Err Then
                    Call _ValCapUbicacionSurtidoFijo(iCaja, dCapacidad)
                    If Not Err Then
                        If TipoAjuste = -1 Then
                            Call _ModificaEstadoUbicacion()
                        End If
                    End If
                End If
            Case TipoReposicion.Unidad
                Dim iCantidad As Integer
                ' The implicit Double-to-Integer conversion rounds to the nearest whole number
                ' with halves going to even, so 10.5 becomes 10 and 11.5 becomes 12 before the
                ' comparison.
                iCantidad = dAjuste
                If Not _Err Then
                    Call _ValCapUbicacionSurtidoFijo(iCantidad, dCapacidad)
                    If Not _Err Then
                        If TipoAjuste = -1 Then
                            Call _ModificaEstadoUbicacion()
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Loads the picking-aisle record for the set's warehouse, location, company and product.
    ''' Capacity is Minimo + Reordenar, e.g. 10 + 5 = 15; both outputs stay unchanged when the read
    ''' fails.
    ''' </summary>
    Private Sub _DatosPasilloSurtido(ByRef Capacidad As Double, ByRef iIDTipoReposicion As Integer)
        Dim PasilloSurtido As New PasilloSurtido_Class
        PasilloSurtido.IDBodega = _Conjunto.IDBodega
        PasilloSurtido.IDUbicacion = _Conjunto.IDUbicacion
        PasilloSurtido.IDCompania = _Conjunto.IDCompania
        PasilloSurtido.IDProducto = _Conjunto.IDProducto

        PasilloSurtido.SeleccionaProceso()
        If Not PasilloSurtido.Err Then
            Capacidad = PasilloSurtido.Minimo + PasilloSurtido.Reordenar
            iIDTipoReposicion = PasilloSurtido.IDTipoReposicion
        Else
            _Err = PasilloSurtido.Err
            _ErrorStr = PasilloSurtido.ErrorStr
        End If
        PasilloSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Capacity check for fixed picking locations; the replenishment kind read here decides whether
    ''' boxes, units or the set's build are compared.
    ''' </summary>
    Private Sub _ValidaPasilloSurtido(ByVal dAjuste As Double)
        Dim iIDTipoReposicion As Integer
        Dim dCapacidad As Double
        Call _DatosPasilloSurtido(dCapacidad, iIDTipoReposicion)
        If Not Err Then
            Call _ValidaTipoReposicion(iIDTipoReposicion, dAjuste, dCapacidad)
        End If
    End Sub

    ''' <summary>
    ''' Marks the location Libre only when the set is its own container (IDConjunto equals
    ''' IDContenedor); otherwise nothing is written and _Err is left as it was.
    ''' </summary>
    Private Sub _ModificaEstadoUbicacion()
        Dim Ubicacion As New Ubicacion_Class
        If _Conjunto.IDConjunto = _Conjunto.IDContenedor Then
            Ubicacion.Comando = _Conjunto.Comando
            Ubicacion.IDBodega = _Conjunto.IDBodega
            Ubicacion.IDUbicacion = _Conjunto.IDUbicacion
            Ubicacion.IDEstadoUbicacion = EstadoUbicacion.Libre
            Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)
            If Not Ubicacion.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = Ubicacion.Err
                _ErrorStr = Ubicacion.ErrorStr
            End If
        End If
        Ubicacion = Nothing
    End Sub

    ''' <summary>
    ''' Sends the signed change as Inventario with the Inventario modification kind, e.g. -40 when a
    ''' set of 40 is emptied.
    ''' </summary>
    Private Sub _ModificaInventarioBodegaInventario(ByVal InventarioBodega As InventarioBodega_Class, ByVal dAjuste As Double)
        InventarioBodega.Inventario = dAjuste
        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Records the movement from the set as it is before _ModificaConjunto or _BajaConjunto changes
    ''' it. The amount is the whole set quantity for a zero adjustment, otherwise the unsigned
    ''' Cantidad. Outgoing-document ids are copied only for AjusteCero with a document id present;
    ''' otherwise they are cleared to Nothing and 0.
    ''' </summary>
    Private Sub _AgregaTransConjunto()
        Dim TransConjunto As New TransConjunto_Class
        Dim dAjuste As Double
        If TipoAjuste = 0 Then
            dAjuste = _Conjunto.Cantidad
        Else
            dAjuste = Cantidad
        End If
        TransConjunto.Comando = _Conjunto.Comando
        TransConjunto.CopiaConjunto(_Conjunto)
        TransConjunto.FechaHora = Date.Now
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.IDTipoTransaccion = IDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
        If IDDocumentoSalida <> Nothing And IDTipoTransaccion = TipoTransaccion.AjusteCero Then
            TransConjunto.IDDocumentoSalida = IDDocumentoSalida
            TransConjunto.IDDetalleSalida = IDDetalleSalida
            TransConjunto.IDSubdetalleSalida = IDSubDetalleSalida
        Else
            TransConjunto.IDDocumentoSalida = Nothing
            TransConjunto.IDDetalleSalida = 0
            TransConjunto.IDSubdetalleSalida = 0
        End If
        TransConjunto.IDRol = IDRol
        TransConjunto.IDEquipo = 0
        TransConjunto.Cantidad = dAjuste
        TransConjunto.Observacion = Observacion
        TransConjunto.Agrega()
        If Not TransConjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If
        TransConjunto = Nothing
    End Sub

    ''' <summary>
    ''' Creates the internal movement document only when none is set: takes the next number of the
    ''' movement sequence for the set's warehouse and company, saves the document and keeps its id
    ''' in _IDDocumentoMovimientoInterno for the transaction record and _ExcepcionesAjuste. With a
    ''' document already set nothing is done and _Err is untouched.
    ''' </summary>
    Private Sub _AgregaDocumentoMovimientoInterno()
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaMovimientoInterno)
        Dim DocumentoMovimientoInterno As New DocumentoMovimientoInterno_Class
        If IDDocumentoMovimientoInterno = Nothing Then
            Secuencia.IDBodega = _Conjunto.IDBodega
            Secuencia.IDCompania = _Conjunto.IDCompania
            DocumentoMovimientoInterno.IDDocumentoMovimientoInterno = Secuencia.GeneraSecuencia
            If Not Secuencia.Err Then
                DocumentoMovimientoInterno.Comando = _Conjunto.Comando
                DocumentoMovimientoInterno.IDBodega = _Conjunto.IDBodega
                DocumentoMovimientoInterno.IDCompania = _Conjunto.IDCompania
                DocumentoMovimientoInterno.IDMotivoAjuste = IDMotivoAjuste
                DocumentoMovimientoInterno.IDClaseMotivoAjuste = IDClaseMotivoAjuste

#Region "Preparado para Multifilial"
                DocumentoMovimientoInterno.IDCentroCosto = IDCentroCosto
                DocumentoMovimientoInterno.IDFilial = IDFilial
#End Region
                DocumentoMovimientoInterno.IDMotivoControlCalidad = 0
                DocumentoMovimientoInterno.DocumentoReferencia = IDDocumentoSalida
                DocumentoMovimientoInterno.FechaDocumento = Date.Now
                ' An empty observation is replaced in Observacion itself, so the same text also
                ' reaches the transaction record and the set modification that run later.
                If Observacion = Nothing Then
                    Observacion = "Ajuste del pallet: " & _Conjunto.IDConjunto
                End If
                DocumentoMovimientoInterno.Observacion = Observacion
                DocumentoMovimientoInterno.Nota1 = Nothing
                DocumentoMovimientoInterno.Nota2 = Nothing
                DocumentoMovimientoInterno.Agrega()
                If Not DocumentoMovimientoInterno.Err Then
                    _IDDocumentoMovimientoInterno = DocumentoMovimientoInterno.IDDocumentoMovimientoInterno
                Else
                    _Err = DocumentoMovimientoInterno.Err
                    _ErrorStr = DocumentoMovimientoInterno.ErrorStr
                End If
            Else
                _Err = Secuencia.Err
                _ErrorStr = Secuencia.ErrorStr
            End If
        End If
        Secuencia = Nothing
        DocumentoMovimientoInterno = Nothing
    End Sub

    ''' <summary>
    ''' Value copy of the picking criteria the inventory key depends on; its flags are compared with
    ''' the literal "SI".
    ''' </summary>
    Private Structure CriterioSurtido
        Public AplicaTipoContenedor As String
        Public AplicaLote As String
        Public IDTipoLote As String
        Public AplicaArmado As String
        Public Sub Reinicia()
            AplicaTipoContenedor = Nothing
            AplicaLote = Nothing
            IDTipoLote = Nothing
            AplicaArmado = Nothing
        End Sub
        Public Sub AsignaCriterioSurtido(ByVal CriterioSurtido As CriterioSurtido_Class)
            AplicaTipoContenedor = CriterioSurtido.AplicaTipoContenedor
            AplicaLote = CriterioSurtido.AplicaLote
            IDTipoLote = CriterioSurtido.IDTipoLote
            AplicaArmado = CriterioSurtido.AplicaArmado
        End Sub
    End Structure

    ''' <summary>
    ''' Reads the product's picking criteria, through ConexionDB when one was given, and replaces
    ''' _CriterioSurtido only on success; on failure the previous values remain.
    ''' </summary>
    Private Sub _DatosCriterioSurtido()
        Dim CriterioSurtido As New CriterioSurtido_Class
        If _ConConexion Then
            CriterioSurtido.Conexion = ConexionDB
        End If
        CriterioSurtido.IDCompania = _Conjunto.IDCompania
        CriterioSurtido.IDProducto = _Conjunto.IDProducto
        CriterioSurtido.SeleccionaProceso()
        If Not CriterioSurtido.Err Then
            _CriterioSurtido.Reinicia()
            _CriterioSurtido.AsignaCriterioSurtido(CriterioSurtido)
        Else
            _Err = CriterioSurtido.Err
            _ErrorStr = CriterioSurtido.ErrorStr
        End If
        CriterioSurtido = Nothing
    End Sub
    ''' <summary>
    ''' Loads the picking criteria, then the matching warehouse inventory row, then applies the
    ''' signed change dAjuste to its Inventario.
    ''' </summary>
    Private Sub _AjustaInventarioBodegaInventario(ByVal dAjuste As Double)
        Dim InventarioBodega As New InventarioBodega_Class
        Call _DatosCriterioSurtido()
        If Not _Err Then
            InventarioBodega.Comando = _Conjunto.Comando
            Call _DatosInventarioBodega(InventarioBodega)
            If Not Err Then
                Call _ModificaInventarioBodegaInventario(InventarioBodega, dAjuste)
            End If
        End If
        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Write sequence once validation passed: movement document, transaction record, inventory
    ''' change, then set change. The inventory change is -1 * set quantity for a zero adjustment,
    ''' e.g. -40, otherwise TipoAjuste * Cantidad, e.g. +10. A zero adjustment frees the location
    ''' and retires the set; the others modify the set and drop its task, ending the reservation.
    ''' </summary>
    Private Sub _Ajuste()
        Call _AgregaDocumentoMovimientoInterno()
        If Not Err Then
            Call _AgregaTransConjunto()
            If Not Err Then
                Dim dCantidad As Double
                If TipoAjuste = 0 Then
                    dCantidad = -1 * _Conjunto.Cantidad
                Else
                    dCantidad = TipoAjuste * Cantidad
                End If
                Call _AjustaInventarioBodegaInventario(dCantidad)
                If Not Err Then
                    If TipoAjuste = 0 Then
                        Call _ModificaEstadoUbicacion()
                        If Not Err Then
                            Call _BajaConjunto()
                        End If
                    Else
                        Call _ModificaConjunto()
                        If Not Err Then
                            Call _EliminaConjuntoTarea()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#Region "Valida que la cantidad a ajustar no provoque una sobrecapacidad de la ubicacion"
    ''' <summary>
    ''' Holds the location's use and capacity read by _DatosUbicacion; as a field it is updated in
    ''' place.
    ''' </summary>
    Private Structure Ubicacion
        Public IDUsoUbicacion As Integer
        Public Capacidad As Integer
        Public Sub Reinicia()
            IDUsoUbicacion = 0
            Capacidad = 0
        End Sub
        Public Sub Asigna(ByVal Ubicacion As Ubicacion_Class)
            IDUsoUbicacion = Ubicacion.IDUsoUbicacion
            Capacidad = Ubicacion.Capacidad
        End Sub
    End Structure
    Private _Ubicacion As Ubicacion
    Private Sub _DatosUbicacion()
        Dim Ubicacion As New Ubicacion_Class
        Ubicacion.Comando = _Conjunto.Comando
        Ubicacion.IDBodega = _Conjunto.IDBodega
        Ubicacion.IDUbicacion = _Conjunto.IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            _Ubicacion.Reinicia()
            _Ubicacion.Asigna(Ubicacion)
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' dAjuste is the set quantity after the adjustment. On a fixed picking location only raises
    ''' are checked against the aisle capacity. Elsewhere the result may not exceed CajaXConjunto *
    ''' UnidadXCaja: 4 boxes of 12 allow up to 48, so 50 fails.
    ''' </summary>
    Private Sub _ValidaUsoUbicacion(ByVal dAjuste As Double)
        Call _DatosUbicacion()
        If Not Err Then
            If _Ubicacion.IDUsoUbicacion = UsoUbicacion.SurtidoFijo Then
                If TipoAjuste = 1 Then
                    Call _ValidaPasilloSurtido(dAjuste)
                End If
            Else
                Dim dConjunto As Double
                dConjunto = _Conjunto.CajaXConjunto * _Conjunto.UnidadXCaja
                If dAjuste <= dConjunto Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "El ajuste no se puede realizar porque la cantidad que se quiere ajustar sobrepasa la permitida por el armado"
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Covers a shortfall of free stock by lowering the reservation. Example: Inventario 100 and
    ''' Asignado 90 leave 10 free; removing 25 gives a difference of 15, so Asignado is sent as -15
    ''' with the Asignado modification kind.
    ''' </summary>
    Private Sub _ModificaInventarioBodegaAsignado(ByVal InventarioBodega As InventarioBodega_Class, ByVal dAjuste As Double)
        Dim dDisponible As Double
        Dim dDiferencia As Double

        dDisponible = InventarioBodega.Inventario - InventarioBodega.Asignado
        dDiferencia = dAjuste - dDisponible
        InventarioBodega.Asignado = -1 * dDiferencia
        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Asignado)
        If Not InventarioBodega.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Loads the inventory row for the set's key and touches the reservation only when the quantity
    ''' to remove exceeds the free stock Inventario - Asignado; removing 8 of 10 free changes
    ''' nothing.
    ''' </summary>
    Private Sub _AjustaInventarioBodegaAsignado(ByVal dAjuste As Double)
        Dim InventarioBodega As New InventarioBodega_Class
        Call _DatosCriterioSurtido()
        If Not _Err Then
            InventarioBodega.Comando = _Conjunto.Comando
            Call _DatosInventarioBodega(InventarioBodega)
            If Not Err Then
                Dim dDisponible As Double
                dDisponible = InventarioBodega.Inventario - InventarioBodega.Asignado
                If dAjuste <= dDisponible Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    Call _ModificaInventarioBodegaAsignado(InventarioBodega, dAjuste)
                End If
            End If
        End If
        InventarioBodega = Nothing
    End Sub

    ''' <summary>
    ''' Only removals (0 or -1) can eat into reserved stock: a zero adjustment removes the whole set
    ''' quantity, -1 the requested Cantidad. Raises pass without a check.
    ''' </summary>
    Private Sub _RevisaInventario()
        Dim dAjuste As Double
        If TipoAjuste = 0 Then
            dAjuste = _Conjunto.Cantidad
        Else
            dAjuste = Cantidad
        End If
        If TipoAjuste = 0 Or TipoAjuste = -1 Then
            Call _AjustaInventarioBodegaAsignado(dAjuste)
        Else
            _Err = False
            _ErrorStr = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Validates amounts before anything is written. A -1 equal to the full set quantity becomes a
    ''' zero adjustment, e.g. removing 40 from a set of 40. For -1 and 1 the resulting quantity must
    ''' be positive: 40 minus 50 gives -10 and fails. IDTipoTransaccion was fixed from the original
    ''' TipoAjuste earlier and is not revised here.
    ''' </summary>
    Private Sub _ControlaAjuste()
        Dim dCantidad As Double
        If TipoAjuste = -1 Then
            If _Conjunto.Cantidad = Cantidad Then
                TipoAjuste = 0
                Cantidad = 0
            End If
        End If
        Call _RevisaInventario()
        If Not Err Then
            If TipoAjuste = 0 Then
                dCantidad = 0
            Else
                ' Example: a set of 40 raised by 10 gives 50, which _ValidaUsoUbicacion then
                ' checks against the location.
                dCantidad = _Conjunto.Cantidad + (TipoAjuste * Cantidad)
            End If
            If TipoAjuste = -1 Or TipoAjuste = 1 Then
                If dCantidad > 0 Then
                    Call _ValidaUsoUbicacion(dCantidad)
                Else
                    _Err = True
                    _ErrorStr = "La cantidad que desea ajustar es inválida"
                End If
            Else
                _Err = False
                _ErrorStr = Nothing
            End If
        End If
    End Sub

#Region "Aparta Conjunto"

#Region "Aparta Conjunto Tarea"
    ''' <summary>
    ''' Reserves the set for this user: with no task one is created; a task reserved for picking is
    ''' taken over as Ajuste in process by this user; an Ajuste task already in process by the same
    ''' user is accepted again; any other owner, state or task type is refused with a message.
    ''' </summary>
    Private Sub _ApartaDatosConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim nCuenta As Integer
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        nCuenta = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
        If Not ConjuntoTarea.Err Then
            If nCuenta = 0 Then
                Call _AgregaConjuntoTarea()
            Else
                ConjuntoTarea.SeleccionaProceso()
                If Not ConjuntoTarea.Err Then
                    If ConjuntoTarea.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                        Call _ModificaConjuntoTarea(ConjuntoTarea, EstadoTarea.EnProcesoUsuario, IDUsuario)
                    ElseIf ConjuntoTarea.IDTipoTarea = TipoTarea.Ajuste Then
                        If ConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                            If ConjuntoTarea.IDUsuario = IDUsuario Then
                                _Err = False
                                _ErrorStr = Nothing
                            Else
                                _Err = True
                                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                            End If
                        Else
                            _Err = True
                            _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.EnProcesoUsuario.ToString
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "No hay ajuste porque el pallet " & _Conjunto.IDConjunto & " no se encuentra en conjunto tarea con valor " & TipoTarea.Ajuste.ToString
                    End If
                Else
                    _Err = ConjuntoTarea.Err
                    _ErrorStr = ConjuntoTarea.ErrorStr
                End If
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Loads the set by key on the transaction command before checking its task.
    ''' </summary>
    Private Sub _ApartaDatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            Call _ApartaDatosConjuntoTarea()
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Opens its own transaction when InicioTransaccion is "SI" and always ends with _Procesa, so
    ''' the task change is committed on success and rolled back on any error.
    ''' </summary>
    Private Sub _ApartaConjunto()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        Call _ApartaDatosConjunto()
        Call _Procesa()
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Returns True when removing Cantidad would leave inventory below the reserved amount:
    ''' Inventario 100, Asignado 80 and Cantidad 30 give 70, below 80, so True; Cantidad 20 gives 80
    ''' and False. A failed read also returns False, so callers must check Err.
    ''' </summary>
    Private Function _RevisaInventarioBodegaAsignado() As Boolean
        _RevisaInventarioBodegaAsignado = False
        Dim InventarioBodega As New InventarioBodega_Class
        Call _DatosCriterioSurtido()
        If Not _Err Then
            Call _DatosInventarioBodega(InventarioBodega)
            If Not Err Then
                If InventarioBodega.Inventario - Cantidad < InventarioBodega.Asignado Then
                    _RevisaInventarioBodegaAsignado = True
                Else
                    _RevisaInventarioBodegaAsignado = False
                End If
            End If
        End If
        InventarioBodega = Nothing
    End Function

    ''' <summary>
    ''' Loads and checks the set, then tests reserved stock; the working set is released afterward.
    ''' </summary>
    Private Function _RevisaAjusteConjunto() As Boolean
        _RevisaAjusteConjunto = False
        Call _DatosConjunto()
        If Not _Err Then
            _RevisaAjusteConjunto = _RevisaInventarioBodegaAsignado()
        End If
        _Conjunto = Nothing
    End Function

#Region "Valida Ubicacion de Pasillo de Surtido"
    ''' <summary>
    ''' Takes the next number of the alternative movement sequence and keeps it from character 10
    ''' onward; Mid is 1-based, so the first 9 characters are dropped, e.g. a 15-character value
    ''' keeps its last 6.
    ''' </summary>
    Private Sub _SecuenciaMovimientoInternoAlternativo(ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByRef _DocumentoAlternativo As String)
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaMovtoIntAlternativo)
        Secuencia.IDBodega = _IDBodega
        Secuencia.IDCompania = _IDCompania
        _DocumentoAlternativo = Secuencia.GeneraSecuencia
        If Not Secuencia.Err Then
            _Err = False
            _ErrorStr = Nothing
            _DocumentoAlternativo = Mid(_DocumentoAlternativo, 10)
        Else
            _Err = Secuencia.Err
            _ErrorStr = Secuencia.ErrorStr
        End If
        Secuencia = Nothing
    End Sub
    ''' <summary>
    ''' Project-specific step chosen by the first strProyecto value in the app settings. One listed
    ''' value does nothing; for the other, a movement document with no DocumentoReferencia gets an
    ''' alternative sequence number as its reference. Unlisted values do nothing. Runs on the
    ''' transaction command after _Ajuste.
    ''' </summary>
    Private Sub _ExcepcionesAjuste(ByVal _IDBodega As Long, ByVal _IDCompania As Long)
        Dim sProyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim DocumentoMovimientoInterno As New DocumentoMovimientoInterno_Class
        Select Case sProyecto
            Case "VELLERA"

            Case "LANLATIX"
                Dim _DocumentoAlternativo As String

                DocumentoMovimientoInterno.Comando = TransaccionDB.cmd
                DocumentoMovimientoInterno.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
                DocumentoMovimientoInterno.SeleccionaProceso()
                If Not DocumentoMovimientoInterno.Err Then
                    If DocumentoMovimientoInterno.DocumentoReferencia = Nothing Then
                        Call _SecuenciaMovimientoInternoAlternativo(_IDBodega, _IDCompania, _DocumentoAlternativo)
                        If Not _Err Then
                            DocumentoMovimientoInterno.IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
                            DocumentoMovimientoInterno.DocumentoReferencia = _DocumentoAlternativo
                            DocumentoMovimientoInterno.Modifica(DocumentoMovimientoInterno_Class.TipoModificacion.DocumentoReferencia)
                            If DocumentoMovimientoInterno.Err Then
                                _Err = DocumentoMovimientoInterno.Err
                                _ErrorStr = DocumentoMovimientoInterno.ErrorStr
                            End If
                        End If
                    End If
                Else
                    _Err = DocumentoMovimientoInterno.Err
                    _ErrorStr = DocumentoMovimientoInterno.ErrorStr
                End If

        End Select
        DocumentoMovimientoInterno = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Allows the adjustment only when the location is unblocked or blocked by inventory
    ''' (SinBloqueo 1, PorInventario 3); every other block state is refused. This overload sets no
    ''' Comando on the location object.
    ''' </summary>
    Private Sub _ValidaUbicacion()
        Dim Ubicacion As New Ubicacion_Class
        Ubicacion.IDBodega = _Conjunto.IDBodega
        Ubicacion.IDUbicacion = _Conjunto.IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            If Ubicacion.IDBloqueo = Bloqueo.SinBloqueo Or Ubicacion.IDBloqueo = Bloqueo.PorInventario Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "No se puede realizar el ajuste porque la ubicacion se encuentra bloqueada"
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Same check as the parameterless overload but read through TransaccionDB.cmd; the Boolean
    ''' only selects this overload and its value is not read.
    ''' </summary>
    Private Sub _ValidaUbicacion(ByVal bTransaccional As Boolean)
        Dim Ubicacion As New Ubicacion_Class
        Ubicacion.Comando = TransaccionDB.cmd
        Ubicacion.IDBodega = _Conjunto.IDBodega
        Ubicacion.IDUbicacion = _Conjunto.IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            If Ubicacion.IDBloqueo = Bloqueo.SinBloqueo Or Ubicacion.IDBloqueo = Bloqueo.PorInventario Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "No se puede realizar el ajuste porque la ubicacion se encuentra bloqueada"
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub
    ''' <summary>
    ''' Checks that no other work holds the set. No task, or a task reserved for picking, passes; a
    ''' task in process passes only for the same user; anything else means the pallet is moving and
    ''' is refused. The state is tested regardless of task type, so a reservation from
    ''' ApartaConjuntoParaAjuste lets its own user adjust.
    ''' </summary>
    Private Sub _DatosConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim iCuenta As Integer
        If _ConConexion Then
            ConjuntoTarea.Conexion = ConexionDB
        End If
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        iCuenta = ConjuntoTarea.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave)
        If Not ConjuntoTarea.Err Then
            If iCuenta = 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                ConjuntoTarea.SeleccionaProceso()
                If Not ConjuntoTarea.Err Then
                    If ConjuntoTarea.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                        _Err = False
                        _ErrorStr = Nothing
                    ElseIf ConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                        If ConjuntoTarea.IDUsuario = IDUsuario Then
                            _Err = False
                            _ErrorStr = Nothing
                        Else
                            _Err = True
                            _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "No hay ajuste porque el pallet " & _Conjunto.IDConjunto & " esta en movimiento en conjunto tarea"
                    End If
                Else
                    _Err = ConjuntoTarea.Err
                    _ErrorStr = ConjuntoTarea.ErrorStr
                End If
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Loads the set, checks its task, and for raises also requires the product to be active ("SI")
    ''' before stock is added; then checks the location block.
    ''' </summary>
    Private Sub _DatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            Call _DatosConjuntoTarea()
            If Not _Err Then
                If IDTipoTransaccion = TipoTransaccion.AjusteMas Then
                    Dim Producto As New Producto_Class
                    Producto.IDCompania = _Conjunto.IDCompania
                    Producto.IDProducto = _Conjunto.IDProducto
                    Producto.SeleccionaProceso()
                    If Not Producto.Err Then
                        If Producto.ProductoActivo = "SI" Then
                            Call _ValidaUbicacion()
                        Else
                            _Err = True
                            _ErrorStr = "El producto se encuentra inactivo, no se puede dar ingreso."
                        End If
                    Else
                        _Err = Producto.Err
                        _ErrorStr = Producto.ErrorStr
                    End If
                    Producto = Nothing
                Else
                    _ValidaUbicacion()
                End If
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Variant for caller-owned transactions: reads the set through ConexionDB when given, skips
    ''' the active-product check, and checks the location on the transaction command.
    ''' </summary>
    Private Sub _DatosConjunto(ByVal bTransaccional As Boolean)
        _Conjunto.IDConjunto = IDConjunto
        If _ConConexion Then
            _Conjunto.Conexion = ConexionDB
        End If
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _DatosConjuntoTarea()
            If Not _Err Then
                _ValidaUbicacion(bTransaccional)
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Self-contained adjustment: maps TipoAjuste to the transaction kind, opens a transaction when
    ''' InicioTransaccion is "SI", runs load, control, write and project steps in that order while
    ''' no error occurs, then always commits or rolls back through _Procesa. The Boolean only
    ''' selects this overload.
    ''' </summary>
    Private Sub _AjusteConjunto(ByVal bUnConjunto As Boolean)
        Select Case TipoAjuste
            Case 0
                IDTipoTransaccion = TipoTransaccion.AjusteCero
            Case 1
                IDTipoTransaccion = TipoTransaccion.AjusteMas
            Case -1
                IDTipoTransaccion = TipoTransaccion.AjusteMenos
        End Select
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        Call _DatosConjunto()
        If Not _Err Then
            Call _ControlaAjuste()
            If Not _Err Then
                Call _Ajuste()
                If Not _Err Then
                    Call _ExcepcionesAjuste(_Conjunto.IDBodega, _Conjunto.IDCompania)
                End If
            End If
        End If
        Call _Procesa()
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Adjustment inside a transaction the caller may share. The work runs only when FinTransaccion
    ''' is "NO"; with "SI" this call skips it and only commits or rolls back through _Procesa. With
    ''' "NO" an error rolls back, while success leaves the transaction open for the caller.
    ''' </summary>
    Private Sub _AjusteConjunto()
        Select Case TipoAjuste
            Case 0
                IDTipoTransaccion = TipoTransaccion.AjusteCero
            Case 1
                IDTipoTransaccion = TipoTransaccion.AjusteMas
            Case -1
                IDTipoTransaccion = TipoTransaccion.AjusteMenos
        End Select
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        If FinTransaccion = "NO" Then
            _Conjunto.Comando = TransaccionDB.cmd
            Call _DatosConjunto(True)
            If Not _Err Then
                Call _ControlaAjuste()
                If Not _Err Then
                    Call _Ajuste()
                    If Not _Err Then
                        Call _ExcepcionesAjuste(_Conjunto.IDBodega, _Conjunto.IDCompania)
                    End If
                End If
            End If
        End If
        If FinTransaccion = "SI" Then
            Call _Procesa()
        Else
            If _Err Then
                Call _Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the checks and writes on the caller's TransaccionDB with no commit, rollback or project
    ''' step; the caller ends the transaction according to Err.
    ''' </summary>
    Private Sub _AjusteConjuntoInventario()
        Select Case TipoAjuste
            Case 0
                IDTipoTransaccion = TipoTransaccion.AjusteCero
            Case 1
                IDTipoTransaccion = TipoTransaccion.AjusteMas
            Case -1
                IDTipoTransaccion = TipoTransaccion.AjusteMenos
        End Select
        _Conjunto.Comando = TransaccionDB.cmd
        Call _DatosConjunto(True)
        If Not _Err Then
            Call _ControlaAjuste()
            If Not _Err Then
                Call _Ajuste()
            End If
        End If
    End Sub

#Region "Rechaza Conjunto"

#Region "Rechaza Datos Conjunto Tarea Ajuste"
    ''' <summary>
    ''' Rejects a reservation only for the user who made it: the task must be of type Ajuste and in
    ''' process by IDUsuario, and only then is it deleted.
    ''' </summary>
    Private Sub _RechazaDatosConjuntoTarea()
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        ConjuntoTarea.Comando = _Conjunto.Comando
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        ConjuntoTarea.SeleccionaProceso()
        If Not ConjuntoTarea.Err Then
            If ConjuntoTarea.IDTipoTarea = TipoTarea.Ajuste Then
                If ConjuntoTarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                    If ConjuntoTarea.IDUsuario = IDUsuario Then
                        Call _EliminaConjuntoTarea(ConjuntoTarea)
                    Else
                        _Err = True
                        _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " lo esta procesando el usuario " & ConjuntoTarea.IDUsuario
                    End If
                Else
                    _Err = True
                    _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.EnProcesoUsuario.ToString
                End If
            Else
                _Err = True
                _ErrorStr = "El conjunto " & _Conjunto.IDConjunto & " no se encuentra en un tipo de tarea " & TipoTarea.Ajuste.ToString
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub
#End Region

#Region "Rechaza Datos Conjunto"
    ''' <summary>
    ''' Loads the set by key before checking its task.
    ''' </summary>
    Private Sub _RechazaDatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            Call _RechazaDatosConjuntoTarea()
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Opens the transaction when asked, runs the rejection and commits or rolls back through
    ''' _Procesa; _Conjunto is released afterward.
    ''' </summary>
    Private Sub _RechazaConjunto()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        Call _RechazaDatosConjunto()
        Call _Procesa()
        _Conjunto = Nothing
    End Sub

#End Region


#End Region
#End Region

#Region "Metodos Publicos"

#Region "Apartar Conjunto"
    ''' <summary>
    ''' Crea el conjunto con status 10 en conjunto tarea y apartado por el usuario para poder hacer el proceso de ajuste. 
    ''' Se usa cuando solo se va a colocar una marca en el conjunto Ajuste para que se omita de las demas tareas que se asignan automatica o manualmente.
    ''' </summary>
    ''' <param name="sIDConjunto">Identificador del conjunto</param>
    ''' <param name="sIDUsuario">Identificador del Usuario, se guarda en Conjuntotarea para saber porque usuario esta en el proceso</param>
    ''' <remarks>
    ''' _Err = True; _ErrorStr = "Falta el IDConjunto", si el identificador del conjunto es nulo
    ''' _Err = True; _ErrorStr = "Falta el IDUsuario", si el identificador del usuario es nulo
    ''' 
    ''' Ejemplo:
    ''' 
    '''     Dim sIDConjunto As String
    '''     Dim sIDUsuario As String
    '''     
    '''     Dim Ajuste As New Ajuste_Class
    '''     Ajuste.ApartaConjuntoParaAjuste(sIDConjunto, sIDUsuario)
    '''     If Not Ajuste.Err Then
    '''         MsgBox("El conjunto ha sido apartado para ajuste")
    '''     Else
    '''         MsgBox(Ajuste.ErrorStr)
    '''     Ajuste = Nothing
    ''' 
    ''' </remarks>
    Public Sub ApartaConjuntoParaAjuste(ByVal sIDConjunto As String, ByVal sIDUsuario As String)
        _Err = False
        _ErrorStr = Nothing
        ' Checks do not return early, so with both ids missing ErrorStr holds the last message,
        ' "Falta el IDUsuario".
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            ' Always a self-contained transaction: opened in _ApartaConjunto and closed by
            ' _Procesa.
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Call _ApartaConjunto()
            _Conjunto = Nothing
        End If
    End Sub

#End Region

#Region "Revisa Ajuste de Conjunto"
    ''' <summary>
    ''' Revisa si al restar la cantidad al inventario de la bodega este queda por debajo de lo asignado del artículo en la bodega
    ''' </summary>
    ''' <param name="sIDConjunto">Identificador del conjunto</param>
    ''' <param name="dCantidad">Cantidad a revisar en el inventario bodega</param>
    ''' <returns>
    ''' La función devuelve un valor Booleano:
    ''' True: No hay suficiente inventario en bodega
    ''' False: Hay suficiente inventario en bodega
    ''' </returns>
    ''' <remarks>
    ''' _Err = True; _ErrorStr = "Falta el IDConjunto", si el identificador del conjunto es nulo
    ''' 
    ''' Ejemplo:
    ''' 
    '''     Dim sIDConjunto As String
    '''     Dim dCantidad As Double
    '''     Dim lInsuficiente as boolean
    '''     
    '''     Dim Ajuste As New Ajuste_Class
    '''     lInsuficiente = Ajuste.RevisaAjusteConjunto(sIDConjunto, dCantidad)
    '''     
    '''     If lInsuficiente Then
    '''         MsgBox("No hay suficiente inventario en bodega")
	'''     Else
    '''         MsgBox("Hay suficiente inventario en bodega")
    '''     End If
    '''     
    '''     If Not Ajuste.Err Then
    '''         Ajuste = Nothing 
    ''' 
    ''' </remarks>
    Public Function RevisaAjusteConjunto(ByVal sIDConjunto As String, ByVal dCantidad As Double) As Boolean
        RevisaAjusteConjunto = False
        _Err = False
        _ErrorStr = Nothing
		If sIDConjunto = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDConjunto"
		End If
        If dCantidad = 0 And dCantidad <> 0 Then
            _Err = True
			_ErrorStr = "Falta la Cantidad"
		End If
		If Not _Err Then
			Me.IDConjunto = sIDConjunto
			Me.Cantidad = dCantidad
			' The result stays False on a validation or read error, so Err must be checked before
			' trusting False.
			RevisaAjusteConjunto = _RevisaAjusteConjunto()
			_Conjunto = Nothing
		End If
    End Function

#End Region

#Region "Ajuste de Conjunto"
    ''' <summary>
    ''' Hace el ajuste del conjunto, ajustando el inventario a la cantidad correspondiente, puede ser cantidades positivas o negativas
    ''' </summary>
    ''' <param name="sIDConjunto">Identificador del conjunto</param>
    ''' <param name="sIDUsuario">Identificador del usuario</param>
    ''' <param name="iIDMotivoAjuste">Identificador del motivo del ajuste, 0 es ajuste por inventario físico</param>
    ''' <param name="iIDClaseMotivoAjuste">Identificador de la clase de motivo de ajuste</param>
    ''' <param name="iTipoAjuste">Identificador del tipo de ajuste: 0 = AjusteACero, 1 = AjusteAMas, -1 = AjusteAMenos</param>
    ''' <param name="dCantidad">Cantidad a ajustar</param>
    ''' <param name="iIDRol">Identificador del Rol</param>
    ''' <param name="sObservacion">Observaciones opcionales</param>
    ''' <remarks>
    ''' _Err = True; _ErrorStr = "Falta el IDConjunto", si el identificador del conjunto es nulo
    ''' _Err = True; _ErrorStr = "Falta el IDUsuario", si el identificador del usuario es nulo
    ''' _Err = True; _ErrorStr = "Falta el Rol"; si la variable del rol es 0
    ''' 
    '''     Dim sIDConjunto As String
    '''     Dim sIDUsuario As String
    '''     Dim iIDMotivoAjuste as Integer = 1
    '''     Dim iIDClaseMotivoAjuste as Integer = 1
    '''     Dim iTipoAjuste as Ajuste_Class.TipoDeAjuste.AjusteACero
    '''     Dim dCantidad as double
    '''     dim iIDRol as Integer
    '''     Dim sObservacion as string
    '''     
    '''     
    '''     Dim Ajuste As New Ajuste_Class
    '''     Ajuste.AjustaConjunto(sIDConjunto, sIDUsuario, iIDMotivoAjuste, iIDClaseMotivoAjuste, iTipoAjuste, iCantidad, iIDRol, sObservacion)
    '''     
    '''     If Not Ajuste.Err Then
    '''         MsgBox("El ajuste ha sido realizado.")
	'''     Else
    '''         MsgBox("No ha sido realizado.")
    '''     End If
    '''     
    '''     Ajuste = Nothing 
    ''' 
    ''' </remarks>
    Public Sub AjustaConjunto(ByVal sIDConjunto As String, _
                              ByVal sIDUsuario As String, _
                              ByVal iIDMotivoAjuste As Integer, _
                              ByVal iIDClaseMotivoAjuste As Integer, _
                              ByVal iTipoAjuste As TipoDeAjuste, _
                              ByVal dCantidad As Double, _
                              ByVal iIDRol As Integer, _
                              ByVal sObservacion As String, _
                              Optional ByVal sIDCentroCosto As String = Nothing, _
                              Optional ByVal sIDFilial As String = Nothing)

        _Err = False
        _ErrorStr = Nothing

		If sIDConjunto = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDConjunto"
		End If
		If sIDUsuario = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDUsuario"
		End If
        If iIDMotivoAjuste = 0 And iIDMotivoAjuste <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoAjuste"
        End If
        If iIDClaseMotivoAjuste = 0 And iIDClaseMotivoAjuste <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoAjuste"
        End If
        If iTipoAjuste = TipoDeAjuste.AjusteACero And iTipoAjuste <> TipoDeAjuste.AjusteACero Then
            _Err = True
            _ErrorStr = "Falta el TipoAjuste"
        End If
        If dCantidad = 0 And dCantidad <> 0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        ' Rol 0 is refused; as with the other checks, the last failing one sets ErrorStr.
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDMotivoAjuste = iIDMotivoAjuste
            Me.IDClaseMotivoAjuste = iIDClaseMotivoAjuste
            Me.TipoAjuste = iTipoAjuste
            ' Only the unsigned amount is kept and the direction comes from iTipoAjuste, so -5 and
            ' 5 with AjusteAMenos both remove 5.
            Me.Cantidad = Math.Abs(dCantidad)
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.IDCentroCosto = sIDCentroCosto
            Me.IDFilial = sIDFilial
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            ' Owns the transaction: opens it and always commits or rolls back before returning.
            Call _AjusteConjunto(True)
            _Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Hace el ajuste del conjunto dentro de una transaccion que el llamador puede iniciar o finalizar
    ''' </summary>
    ''' <param name="sIDConjunto">Identificador del conjunto</param>
    ''' <param name="sIDUsuario">Identificador del usuario</param>
    ''' <param name="iIDMotivoAjuste">Identificador del motivo del ajuste, 0 es ajuste por inventario físico</param>
    ''' <param name="iIDClaseMotivoAjuste">Identificador de la clase de motivo de ajuste</param>
    ''' <param name="iTipoAjuste">Identificador del tipo de ajuste: 0 = AjusteACero, 1 = AjusteAMas, -1 = AjusteAMenos</param>
    ''' <param name="dCantidad">Cantidad a ajustar</param>
    ''' <param name="iIDRol">Identificador del Rol</param>
    ''' <param name="sObservacion">Observaciones opcionales</param>
    ''' <param name="sInicioTransaccion">Inica la transaccion: SI o NO</param>
    ''' <param name="sFinTransaccion">Finaliza la transaccion: SI o NO</param>
    ''' <param name="oTransaccionDB">El objeto TransaccionDB</param>
    ''' <param name="sIDCentroCosto">Identificador del centro de costo, opcional y puede ser nulo</param>
    ''' <param name="sIDFilial">Identificador de la clase de filial, opcional y puede ser nulo</param>
    ''' <remarks>
    ''' _Err = True; _ErrorStr = "Falta el IDConjunto", si el identificador del conjunto es nulo
    ''' _Err = True; _ErrorStr = "Falta el IDUsuario", si el identificador del usuario es nulo
    ''' _Err = True; _ErrorStr = "Falta el Rol"; si la variable del rol es 0
    ''' _Err = True; _ErrorStr = "Falta el valor de TransaccionDB";
    ''' _Err = True; _ErrorStr = "Falta el valor de InicioTransaccion" si el valor de InicioTransaccion es nulo";
    ''' _Err = True; _ErrorStr = "Falta el valor de FinTransaccion" si el valor de FinTransaccion es nulo";
    ''' 
    '''     Dim sIDConjunto As String
    '''     Dim sIDUsuario As String
    '''     Dim iIDMotivoAjuste as Integer = 1
    '''     Dim iIDClaseMotivoAjuste as Integer = 1
    '''     Dim iTipoAjuste as Ajuste_Class.TipoDeAjuste.AjusteACero
    '''     Dim dCantidad as double
    '''     dim iIDRol as Integer
    '''     Dim sObservacion as string
    '''     Dim sInicioTransaccion as String = "SI" o "NO"
    '''     Dim sFinTransaccion as String = "SI" o "NO"
    '''     Dim oTransaccionDB as new TransaccionDB
    '''     Dim sIDCentroCosto as string = nothing
    '''     Dim sIDFilial as string = nothing
    '''         
    '''     Dim Ajuste As New Ajuste_Class
    '''     Ajuste.AjustaConjunto(sIDConjunto, sIDUsuario, iIDMotivoAjuste, iIDClaseMotivoAjuste, iTipoAjuste, iCantidad, iIDRol, sObservacion, sInicioTransaccion, sFinTransaccion, oTransaccionDB, sIDCentroCosto, sIDFilial)
    '''         
    '''     If Not Ajuste.Err Then
    '''         MsgBox("El ajuste ha sido realizado.")
	'''     Else
    '''         MsgBox("No ha sido realizado.")
    '''     End If
    '''         
    '''     Ajuste = Nothing 
    ''' 
    ''' </remarks>
    Public Sub AjustaConjunto(ByVal sIDConjunto As String, _
                              ByVal sIDUsuario As String, _
                              ByVal iIDMotivoAjuste As Integer, _
                              ByVal iIDClaseMotivoAjuste As Integer, _
                              ByVal iTipoAjuste As TipoDeAjuste, _
                              ByVal dCantidad As Double, _
                              ByVal iIDRol As Integer, _
                              ByVal sObservacion As String, _
                              ByVal sInicioTransaccion As String, _
                              ByVal sFinTransaccion As String, _
                              ByRef oTransaccionDB As Object, _
                              Optional ByVal sIDCentroCosto As String = Nothing, _
                              Optional ByVal sIDFilial As String = Nothing)
        _Err = False
        _ErrorStr = Nothing

		If sIDConjunto = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDConjunto"
		End If
		If sIDUsuario = Nothing Then
			_Err = True
			_ErrorStr = "Falta el IDUsuario"
		End If
        If iIDMotivoAjuste = 0 And iIDMotivoAjuste <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoAjuste"
        End If
        If iIDClaseMotivoAjuste = 0 And iIDClaseMotivoAjuste <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoAjuste"
        End If
        If iTipoAjuste = TipoDeAjuste.AjusteACero And iTipoAjuste <> TipoDeAjuste.AjusteACero Then
            _Err = True
            _ErrorStr = "Falta el TipoAjuste"
        End If
        If dCantidad = 0 And dCantidad <> 0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' A caller that does not let the class open the transaction must pass one; AndAlso skips
        ' the Is Nothing test otherwise.
        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDMotivoAjuste = iIDMotivoAjuste
            Me.IDClaseMotivoAjuste = iIDClaseMotivoAjuste
            Me.TipoAjuste = iTipoAjuste
            ' Stored as passed, without Math.Abs, so the change applied is TipoAjuste times this
            ' value.
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.IDCentroCosto = sIDCentroCosto
            Me.IDFilial = sIDFilial
            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            ' The work runs only when FinTransaccion is "NO"; with "SI" this call just commits or
            ' rolls back.
            Call _AjusteConjunto()
            ' Hands back the transaction, including one opened here when InicioTransaccion was
            ' "SI", so the caller can continue or end it.
            oTransaccionDB = Me.TransaccionDB
            _Conjunto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Overload for a caller that owns the transaction end to end: both flags are forced to "NO",
    ''' cost centre and branch are cleared, and _AjusteConjuntoInventario neither commits nor rolls
    ''' back.
    ''' </summary>
    Public Sub AjustaConjunto(ByVal sIDConjunto As String, _
                              ByVal sIDUsuario As String, _
                              ByVal iIDMotivoAjuste As Integer, _
                              ByVal iIDClaseMotivoAjuste As Integer, _
                              ByVal iTipoAjuste As TipoDeAjuste, _
                              ByVal dCantidad As Double, _
                              ByVal iIDRol As Integer, _
                              ByVal sObservacion As String, _
                              ByRef oTransaccionDB As Object)
        _Err = False
        _ErrorStr = Nothing

        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDMotivoAjuste = 0 And iIDMotivoAjuste <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoAjuste"
        End If
        If iIDClaseMotivoAjuste = 0 And iIDClaseMotivoAjuste <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoAjuste"
        End If
        If iTipoAjuste = TipoDeAjuste.AjusteACero And iTipoAjuste <> TipoDeAjuste.AjusteACero Then
            _Err = True
            _ErrorStr = "Falta el TipoAjuste"
        End If
        If dCantidad = 0 And dCantidad <> 0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If

        ' Set before the TransaccionDB check so that check always applies in this overload.
        Me.InicioTransaccion = "NO"
        Me.FinTransaccion = "NO"

        If InicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDMotivoAjuste = iIDMotivoAjuste
            Me.IDClaseMotivoAjuste = iIDClaseMotivoAjuste
            Me.TipoAjuste = iTipoAjuste
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.IDCentroCosto = Nothing
            Me.IDFilial = Nothing
            Me.TransaccionDB = oTransaccionDB
            Call _AjusteConjuntoInventario()
            oTransaccionDB = Me.TransaccionDB
            _Conjunto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Like the caller-owned overload, plus an outgoing document reference and a connection. The
    ''' reference reaches the transaction record only for AjusteCero and a new movement document as
    ''' DocumentoReferencia.
    ''' </summary>
    Public Sub AjustaConjuntoRemision(ByVal sIDConjunto As String, _
                                      ByVal sIDUsuario As String, _
                                      ByVal iIDMotivoAjuste As Integer, _
                                      ByVal iIDClaseMotivoAjuste As Integer, _
                                      ByVal iTipoAjuste As TipoDeAjuste, _
                                      ByVal dCantidad As Double, _
                                      ByVal iIDRol As Integer, _
                                      ByVal sObservacion As String, _
                                      ByRef oTransaccionDB As Object, _
                                      ByRef oConexionDB As Object, _
                                      Optional ByVal sIDDocumentoSalida As String = Nothing, _
                                      Optional ByVal lIDDetalleSalida As Long = 0, _
                                      Optional ByVal lIDSubDetalleSalida As Long = 0)
        _Err = False
        _ErrorStr = Nothing

        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDMotivoAjuste = 0 And iIDMotivoAjuste <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoAjuste"
        End If
        If iIDClaseMotivoAjuste = 0 And iIDClaseMotivoAjuste <> 0 Then
            _Err = True
            _ErrorStr = "Falta el IDMotivoAjuste"
        End If
        If iTipoAjuste = TipoDeAjuste.AjusteACero And iTipoAjuste <> TipoDeAjuste.AjusteACero Then
            _Err = True
            _ErrorStr = "Falta el TipoAjuste"
        End If
        If dCantidad = 0 And dCantidad <> 0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If

        Me.InicioTransaccion = "NO"
        Me.FinTransaccion = "NO"

        If InicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If Not _Err Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDMotivoAjuste = iIDMotivoAjuste
            Me.IDClaseMotivoAjuste = iIDClaseMotivoAjuste
            Me.TipoAjuste = iTipoAjuste
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.IDCentroCosto = Nothing
            Me.IDFilial = Nothing

            Me.IDDocumentoSalida = sIDDocumentoSalida
            Me.IDDetalleSalida = lIDDetalleSalida
            Me.IDSubDetalleSalida = lIDSubDetalleSalida


            Me.TransaccionDB = oTransaccionDB
            ' Setting the connection turns on _ConConexion, so the set, task, picking criteria and
            ' inventory reads go through oConexionDB.
            Me.ConexionDB = oConexionDB
            Call _AjusteConjuntoInventario()
            oTransaccionDB = Me.TransaccionDB
            _Conjunto = Nothing
        End If
    End Sub

#End Region

#Region "Rechazo de conjunto para ajuste"
    ''' <summary>
    ''' Rechaza el conjunto que ha sido apartado para hacer el ajuste
    ''' </summary>
    ''' <param name="sIDConjunto">Identificador del conjunto</param>
    ''' <param name="sIDUsuario">Identificador del usuario</param>
    ''' <remarks>
    ''' _Err = True; _ErrorStr = "Falta el IDConjunto", si el identificador del conjunto es nulo
    ''' _Err = True; _ErrorStr = "Falta el IDUsuario", si el identificador del usuario es nulo
    ''' 
    '''     Dim sIDConjunto As String
    '''     Dim sIDUsuario As String
    '''     
    '''     Dim Ajuste As New Ajuste_Class
    '''     Ajuste.RechazaConjuntoParaAjuste(sIDConjunto, sIDUsuario)
    '''         
    '''     If Not Ajuste.Err Then
    '''         MsgBox("El conjunto ha sido rechazado para ajuste.")
    ''' 
    ''' </remarks>
    Public Sub RechazaConjuntoParaAjuste(ByVal sIDConjunto As String, ByVal sIDUsuario As String)
        _Err = False
        _ErrorStr = Nothing
        ' Same validation pattern as ApartaConjuntoParaAjuste; the last failing check sets
        ' ErrorStr.
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            ' Self-contained transaction: the task deletion is committed only when all checks
            ' pass.
            Call _RechazaConjunto()
            _Conjunto = Nothing
        End If
    End Sub
#End Region
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Enumerados"
    ''' <summary>
    ''' -1 marks the generic boxes per set and units per box put into the inventory key when builds
    ''' do not apply; both members share the value.
    ''' </summary>
    Private Enum Armado
        UnidadXCajaGenerico = -1
        CajaXConjuntoGenerico = -1
    End Enum
    ''' <summary>
    ''' Only these two block states permit an adjustment in _ValidaUbicacion.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
        PorInventario = 3
    End Enum
    Private Enum EstadoTarea
        EnProcesoUsuario = 5
    End Enum
    Private Enum EstadoUbicacion
        Libre = 1
    End Enum
    ''' <summary>
    ''' Public so callers can pass the direction; its values act directly as the sign multiplier,
    ''' e.g. AjusteAMenos * 5 = -5.
    ''' </summary>
    Public Enum TipoDeAjuste
        AjusteAMenos = -1
        AjusteACero = 0
        AjusteAMas = 1
    End Enum
    Private Enum TipoContenedor
        Generico = -1
    End Enum
    ''' <summary>
    ''' Stored in the transaction record; AjusteCero also allows outgoing-document ids to be copied
    ''' there.
    ''' </summary>
    Private Enum TipoTransaccion
        AjusteCero = 8
        AjusteMas = 9
        AjusteMenos = 10
    End Enum
    Private Enum UsoUbicacion
        SurtidoFijo = 2
    End Enum
    ''' <summary>
    ''' Ajuste marks a set reserved for adjustment; a set reserved for picking can be taken over by
    ''' ApartaConjuntoParaAjuste.
    ''' </summary>
    Private Enum TipoTarea
        Surtido_ApartadoXSurtido = 5
        Ajuste = 10
    End Enum
    ''' <summary>
    ''' Selects how _ValidaTipoReposicion measures capacity: by set build, by rounded-up boxes or by
    ''' units.
    ''' </summary>
    Private Enum TipoReposicion
        Conjunto = 1
        Caja = 2
        Unidad = 3
    End Enum
#End Region

End Class
