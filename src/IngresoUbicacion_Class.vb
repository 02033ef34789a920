''' <summary>
''' Records goods received into one warehouse location. It validates the location, optionally
''' creates a receipt document and line, and works out how many pallets the quantity needs. It then
''' creates one lot and that many pallets, and updates inventory, the receipt line, the document
''' status and the location state. Each public IngresoProductoUbicacion overload checks its
''' arguments, copies them into private fields and hands control to a matching private
''' _IngresoProductoUbicacion, which runs the steps in a fixed order and stops at the first step
''' that leaves the inherited _Err set. Most writes go through the command of TransaccionDB, which
''' each run opens first and _Procesa commits or rolls back once at the end; the location check may
''' commit a separate TransaccionUbicacionDB earlier, and labels are generated only after a
''' successful commit.
''' </summary>
Public Class IngresoUbicacion_Class
    Inherits ErrorGenerica_Class

#Region "Declaración de variables"

    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDUsuario As String
    Private _IDRol As Integer
    ''' <summary>
    ''' Receipt document the run works on: assigned by _AgregaDocumentoIngreso only after its insert
    ''' succeeds, or copied from the caller by the overloads that take an existing document, and
    ''' read back through the IDDocumentoIngreso property.
    ''' </summary>
    Private _IDDocumentoIngreso As String
    ''' <summary>
    ''' Line number inside that document; the parameterless run always uses 1, while the other runs
    ''' take it from the caller.
    ''' </summary>
    Private _IDDetalleIngreso As Integer
    Private _IDTipoTransaccion As Integer
    Private _IDTipoIngreso As Integer
    Private _IDOrigen As String
    Private _IDUbicacion As Long
    Private _IDProducto As String
    Private _IDTipoContenedor As Integer
    Private _IDEstadoCalidad As String
    ''' <summary>
    ''' Packing chosen by the caller; _DatosProducto loads it directly when it is positive and
    ''' otherwise keeps or searches for box and unit counts.
    ''' </summary>
    Private _IDArmado As Integer
    Private _LoteFabricante As String
    Private _LoteProveedor As String
    Private _FacturaOriginal As String
    Private _NumeroPartidaOriginal As Integer
    Private _FechaFactura As Date
    Private _FechaCaducidad As Date
    Private _FechaReanalisis As Date
    ''' <summary>
    ''' Quantity being received; _CalculaConjuntos splits it into pallets, and the pallets and
    ''' warehouse inventory get per-pallet shares, while the receipt line, received-detail row and
    ''' line history use the full amount.
    ''' </summary>
    Private _Cantidad As Double
    Private _Observacion As String
    Private _IDNivelImpresionEtiqueta As Integer

    ''' <summary>
    ''' Unit-of-measure ID resolved from the product's intake unit by _DatosUnidadProducto and
    ''' stamped on every pallet that _AgregaConjunto creates.
    ''' </summary>
    Private _IDUnidadMedida As String

    ''' <summary>
    ''' Pallet packing, boxes per pallet with units per box below it; their product is one full
    ''' pallet, e.g. 5 boxes of 10 units give 50. Callers may supply them, and _DatosProducto
    ''' replaces them from Armado data when IDArmado is positive or when either value is 0.
    ''' </summary>
    Private _CajaXConjunto As Long
    Private _UnidadXCaja As Double

    ''' <summary>
    ''' Adjustment reason class and reason copied onto the receipt document; the reason ID is also
    ''' written to the line's Nota1.
    ''' </summary>
    Private _IDClaseMotivoAjuste As Integer
    Private _IDMotivoAjuste As Integer
    Private _IDContenedor As String
    Private _IDDestino As String

    ''' <summary>
    ''' Main transaction, used late-bound: the code relies on it exposing cmd, commit, rollback, Err
    ''' and ErrorStr. Each private run opens it first, and only _Procesa ends it.
    ''' </summary>
    Private _TransaccionDB As Object
    ''' <summary>
    ''' Second late-bound transaction opened in _ValidaAlmacenGeneral just to read and possibly mark
    ''' the location; _ProcesaUbicacion commits or rolls it back there, independently of
    ''' TransaccionDB.
    ''' </summary>
    Private _TransaccionUbicacionDB As Object

    ''' <summary>
    ''' Picking criteria for the current product, reloaded for each pallet by _DatosCriterioSurtido
    ''' and read by _DatosInventarioBodega to decide which fields form the inventory key.
    ''' </summary>
    Private _CriterioSurtido As CriterioSurtido

#End Region

#Region "Enum"

    Private Enum Armado
        UnidadXCajaGenerico = -1
        CajaXConjuntoGenerico = -1
    End Enum


    ''' <summary>
    ''' Only IngresoTotal is used, as the condition of each document created by
    ''' _AgregaDocumentoIngreso.
    ''' </summary>
    Private Enum CondicionIngreso
        IngresoTotal = 1
    End Enum

    ''' <summary>
    ''' Receipt states written to documents and lines; _ModificaDetalleIngreso writes the literals 3
    ''' and 2, which match Recibido and RecibidoParcial.
    ''' </summary>
    Private Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum

    ''' <summary>
    ''' Location states that _DatosUbicacion and _ValidaAlmacenGeneral switch between by comparing
    ''' the pallet count with capacity.
    ''' </summary>
    Private Enum EstadoUbicacion
        Libre = 1
        Ocupado = 2
    End Enum


    ''' <summary>
    ''' Ninguna suppresses label generation after the commit; any other level passed by the caller
    ''' triggers _EtiquetaDetalle.
    ''' </summary>
    Protected Enum NivelImpresionEtiqueta
        Ninguna = 1
    End Enum

    Private Enum Procedencia
        CapturadoPorUsuario = 2
    End Enum

    Private Enum TipoContenedor
        Generico = -1
    End Enum

    Private Enum TipoInventario
        Inicial = 1
        Ciclico = 2
    End Enum

    ''' <summary>
    ''' The value 21 is stored as IDTipoTransaccion on the pallet and line history records and
    ''' passed to the label generator.
    ''' </summary>
    Private Enum TipoTransaccion
        CreaConjunto = 1
        CreaConjuntoPorIngresoDeProductoAUnaUbicacion = 21
    End Enum

    Private Enum TipoUbicacion
        Simple = 1
        Múltiple = 2
        Fila = 3
        Fondo = 4
        Tunel = 5
    End Enum

    ''' <summary>
    ''' _ValidaAlmacenGeneral checks capacity for both AlmacenGeneral and AlmacenPatio, while the
    ''' pallet-count check in _ValidaUbicacion(Double) and the state update in _DatosUbicacion act
    ''' only on AlmacenGeneral; Anden and Presurtido are refused.
    ''' </summary>
    Private Enum UsoUbicacion
        AlmacenGeneral = 1
        SurtidoFijo = 2
        Anden = 3
        Presurtido = 4
        AlmacenPatio = 5
    End Enum

#End Region

#Region "Declaración de propiedades"

    Private Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Private Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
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

    Private Property IDRol() As Integer
        Get
            Return _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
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

    Private Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property

    Private Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property

    Private Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Private Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Private Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property

    Private Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    Private Property IDArmado() As Integer
        Get
            Return _IDArmado
        End Get
        Set(ByVal Value As Integer)
            _IDArmado = Value
        End Set
    End Property

    Private Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property

    Private Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    Private Property FacturaOriginal() As String
        Get
            Return _FacturaOriginal
        End Get
        Set(ByVal Value As String)
            _FacturaOriginal = Value
        End Set
    End Property

    Private Property NumeroPartidaOriginal() As Integer
        Get
            Return _NumeroPartidaOriginal
        End Get
        Set(ByVal Value As Integer)
            _NumeroPartidaOriginal = Value
        End Set
    End Property

    Private Property FechaFactura() As Date
        Get
            Return _FechaFactura
        End Get
        Set(ByVal Value As Date)
            _FechaFactura = Value
        End Set
    End Property

    Private Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property

    Private Property Cantidad() As Double
        Get
            Return _Cantidad
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Value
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

    Private Property IDNivelImpresionEtiqueta() As Integer
        Get
            Return _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresionEtiqueta = Value
        End Set
    End Property

    Private Property IDContenedor() As String
        Get
            Return _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property

    Private Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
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

    Private Property TransaccionUbicacionDB() As Object
        Get
            Return _TransaccionUbicacionDB
        End Get
        Set(ByVal Value As Object)
            _TransaccionUbicacionDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Lets a caller find the receipt used by the last run; it is not updated when
    ''' _AgregaDocumentoIngreso fails.
    ''' </summary>
    Public ReadOnly Property IDDocumentoIngreso() As String
        Get
            Return _IDDocumentoIngreso
        End Get
    End Property

#End Region

#Region "Inserta de la información"

    ''' <summary>
    ''' Ends TransaccionUbicacionDB according to _Err at call time: with no error it commits, and a
    ''' failed commit copies the commit error into _Err and _ErrorStr before rolling back; with an
    ''' earlier error it rolls back. A failing rollback replaces the message with its own, so only
    ''' the rollback's text is then reported.
    ''' </summary>
    Private Sub _ProcesaUbicacion()

        If _Err = False Then
            _TransaccionUbicacionDB.commit()

            If _TransaccionUbicacionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = _TransaccionUbicacionDB.Err
                _ErrorStr = _TransaccionUbicacionDB.ErrorStr
                _TransaccionUbicacionDB.rollback()

                If _TransaccionUbicacionDB.Err = True Then
                    _Err = _TransaccionUbicacionDB.Err
                    _ErrorStr = _TransaccionUbicacionDB.ErrorStr
                End If

            End If
        Else
            ' The existing error message is kept unless the rollback itself reports one.
            _TransaccionUbicacionDB.rollback()

            If _TransaccionUbicacionDB.Err = True Then
                _Err = _TransaccionUbicacionDB.Err
                _ErrorStr = _TransaccionUbicacionDB.ErrorStr
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same commit-or-rollback logic as _ProcesaUbicacion, applied to TransaccionDB. Each private
    ''' run calls it once at the end, after the whole chain of steps, so the inserts and updates
    ''' made through TransaccionDB.cmd are kept or discarded together.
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
                ' Rollback after a failed commit; its own error, if any, overrides the commit
                ' error recorded just above.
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
    ''' Asks GeneraEtiqueta_Class for labels of the received line, passing transaction type 21 and
    ''' the chosen level. It runs after _Procesa has committed, so a failure here sets _Err for the
    ''' caller while the received stock stays recorded.
    ''' </summary>
    Private Sub _EtiquetaDetalle()

        Dim EtiquetaGenera As New GeneraEtiqueta_Class

        EtiquetaGenera.DetalleIngreso(IDBodega, IDCompania, IDTipoIngreso, _IDDocumentoIngreso, _IDDetalleIngreso, IDUsuario, TipoTransaccion.CreaConjuntoPorIngresoDeProductoAUnaUbicacion, IDNivelImpresionEtiqueta, Nothing)

        If EtiquetaGenera.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = EtiquetaGenera.Err
            _ErrorStr = EtiquetaGenera.ErrorStr
        End If

        EtiquetaGenera = Nothing

    End Sub

#End Region

#Region "Funciones comunes"

    ''' <summary>
    ''' Writes only the state field of an already loaded location; the Ubicacion object must carry
    ''' the Comando of the transaction the change belongs to, which is TransaccionUbicacionDB in
    ''' _ValidaAlmacenGeneral and TransaccionDB in _DatosUbicacion.
    ''' </summary>
    Private Sub _ModificaEstadoUbicacion(ByVal Ubicacion As Ubicacion_Class, ByVal iEstadoUbicacion As Integer)

        Ubicacion.IDEstadoUbicacion = iEstadoUbicacion
        Ubicacion.Modifica(Ubicacion_Class.TipoModificacion.EstadoUbicacion)

        If Ubicacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Counts the pallets in IDUbicacion of IDBodega through TransaccionDB.cmd, the command shared
    ''' with this run's inserts, so TransaccionDB must already be open, which each run does first.
    ''' The count is compared with capacity before pallets are made, in _ValidaAlmacenGeneral and
    ''' _ValidaUbicacion(Double), and after, in _DatosUbicacion; callers test _Err afterwards.
    ''' </summary>
    Private Function _Conjuntos() As Long

        Dim ConjuntoBusca As New Conjunto_Class

        ConjuntoBusca.Comando = TransaccionDB.cmd
        ConjuntoBusca.IDBodega = IDBodega
        ConjuntoBusca.IDUbicacion = IDUbicacion
        _Conjuntos = ConjuntoBusca.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacion, Conjunto_Class.TipoCuenta.CuentaPallet)

        If ConjuntoBusca.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = ConjuntoBusca.Err
            _ErrorStr = ConjuntoBusca.ErrorStr
        End If

        ConjuntoBusca = Nothing

    End Function

    ''' <summary>
    ''' Final step of a run: re-reads the location and, for AlmacenGeneral only, sets it Ocupado
    ''' when the pallet count now reaches capacity and Libre otherwise. Example: capacity 4 with 3
    ''' pallets before and 1 added gives 4, so the location becomes Ocupado. Locations with other
    ''' uses are left as they are.
    ''' </summary>
    Private Sub _DatosUbicacion()

            Dim Ubicacion As New Ubicacion_Class

            Ubicacion.Comando = TransaccionDB.cmd
            Ubicacion.IDBodega = IDBodega
            Ubicacion.IDUbicacion = IDUbicacion
            Ubicacion.SeleccionaProceso()

            If Ubicacion.Err = False Then
                Select Case Ubicacion.IDUsoUbicacion
                    Case UsoUbicacion.AlmacenGeneral
                        If _Conjuntos() >= Ubicacion.Capacidad Then
                            _ModificaEstadoUbicacion(Ubicacion, EstadoUbicacion.Ocupado)
                        Else
                            _ModificaEstadoUbicacion(Ubicacion, EstadoUbicacion.Libre)
                        End If
                End Select
            Else
                _Err = Ubicacion.Err
                _ErrorStr = Ubicacion.ErrorStr
            End If

            Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' Changes only the status of the run's receipt document, through the shared command so the
    ''' change commits or rolls back with the rest.
    ''' </summary>
    Private Sub _ModificaEstadoDocumentoIngreso(ByVal iEstadoIngreso As Integer)

        Dim DocumentoIngreso As New DocumentoIngreso_Class

        DocumentoIngreso.Comando = TransaccionDB.cmd
        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DocumentoIngreso.IDEstadoIngreso = iEstadoIngreso
        DocumentoIngreso.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)

        If DocumentoIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
        End If

        DocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Derives the document status from its lines. It counts all lines of _IDDocumentoIngreso,
    ''' then, on the same object, counts those in state Recibido; equal counts mark the document
    ''' Recibido, and fewer, including none, mark it RecibidoParcial. Example: 3 lines with 2
    ''' received gives RecibidoParcial.
    ''' </summary>
    Private Sub _RevisaDetalleIngreso()

        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim iCantidad As Integer

        DetalleIngreso.Comando = TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        iCantidad = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)

        If DetalleIngreso.Err = False Then
            If iCantidad > 0 Then
                ' The state filter for the following CuentaPorDocumentoEstado count is set on the
                ' same object that already holds the document ID.
                DetalleIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
                Dim iCantidadRecibida As Integer
                iCantidadRecibida = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumentoEstado)
                If DetalleIngreso.Err = False Then
                    If iCantidadRecibida > 0 Then

                        If iCantidad = iCantidadRecibida Then
                            _ModificaEstadoDocumentoIngreso(EstadoIngreso.Recibido)
                        Else
                            _ModificaEstadoDocumentoIngreso(EstadoIngreso.RecibidoParcial)
                        End If
                    Else
                        _ModificaEstadoDocumentoIngreso(EstadoIngreso.RecibidoParcial)
                    End If

                Else
                    _Err = DetalleIngreso.Err
                    _ErrorStr = DetalleIngreso.ErrorStr
                End If
            Else
                ' A document with no lines at all is reported as an error rather than given a
                ' status.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngreso.IDDocumentoIngreso
            End If
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If

    End Sub

#End Region

#Region "Inserta Detalle Ingreso"

    ''' <summary>
    ''' Appends a history record for a receipt line. It copies the loaded line, stamps the current
    ''' time, user and transaction type, and records this run's Cantidad as both received and
    ''' customs quantity, replacing the line's accumulated totals in the copy.
    ''' </summary>
    Private Sub _AgregaTransDetalleIngreso(ByVal DetalleIngreso As DetalleIngreso_Class)

        Dim TransDetalleIngreso As New TransDetalleIngreso_Class

        TransDetalleIngreso.Comando = TransaccionDB.cmd
        TransDetalleIngreso.CopiaDetalle(DetalleIngreso)
        TransDetalleIngreso.FechaHora = Date.Now
        TransDetalleIngreso.IDUsuario = IDUsuario
        TransDetalleIngreso.IDTipoTransaccion = IDTipoTransaccion
        TransDetalleIngreso.CantidadRecibida = Cantidad
        TransDetalleIngreso.CantidadAduana = Cantidad
        TransDetalleIngreso.Agrega()

        If TransDetalleIngreso.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransDetalleIngreso.Err
            _ErrorStr = TransDetalleIngreso.ErrorStr
        End If

        TransDetalleIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Reloads the line through the shared command after _ModificaDetalleIngreso has updated it,
    ''' and passes it to _AgregaTransDetalleIngreso, so the copy is taken after this run's update.
    ''' </summary>
    Private Sub _DatosDetalleIngreso()

        Dim DetalleIngreso As New DetalleIngreso_Class

        DetalleIngreso.Comando = TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso
        DetalleIngreso.SeleccionaProceso()

        If DetalleIngreso.Err = False Then
            _AgregaTransDetalleIngreso(DetalleIngreso)
        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If

        DetalleIngreso = Nothing

    End Sub

#End Region

#Region "Inserta Detalle Ingreso Recibido"

    ''' <summary>
    ''' Updates an existing received-detail row in two separate Modifica calls, first the received
    ''' quantity and then the customs quantity, both set to this run's Cantidad; the second call
    ''' runs only when the first succeeds.
    ''' </summary>
    Protected Sub _ModificaDetalleIngresoRecibido(ByVal DetalleIngresoRecibido As DetalleIngresoRecibido_Class)

        DetalleIngresoRecibido.CantidadRecibida = Cantidad
        DetalleIngresoRecibido.Modifica(DetalleIngresoRecibido_Class.TipoModificacion.Recibida)

        If DetalleIngresoRecibido.Err = False Then
            DetalleIngresoRecibido.CantidadAduana = Cantidad
            DetalleIngresoRecibido.Modifica(DetalleIngresoRecibido_Class.TipoModificacion.Aduana)
            If DetalleIngresoRecibido.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DetalleIngresoRecibido.Err
                _ErrorStr = DetalleIngresoRecibido.ErrorStr
            End If
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If

        DetalleIngresoRecibido = Nothing

    End Sub

    ''' <summary>
    ''' Inserts a new received-detail row with the key already set by _DatosDetalleIngresoRecibido
    ''' and both quantities equal to Cantidad.
    ''' </summary>
    Private Sub _AgregaDetalleIngresoRecibido(ByVal DetalleIngresoRecibido As DetalleIngresoRecibido_Class)

        DetalleIngresoRecibido.CantidadRecibida = Cantidad
        DetalleIngresoRecibido.CantidadAduana = Cantidad
        DetalleIngresoRecibido.Agrega()

        If DetalleIngresoRecibido.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Inserts or updates the received-detail row keyed by document, line, quality state and
    ''' warehouse. A match count above 0 loads and updates the row; a count of 0 inserts a new one.
    ''' The key fields are set before counting, and the same object is reused for the select, the
    ''' update or the insert.
    ''' </summary>
    Protected Sub _DatosDetalleIngresoRecibido()

        Dim DetalleIngresoRecibido As New DetalleIngresoRecibido_Class
        Dim dCantidad As Double

        DetalleIngresoRecibido.Comando = TransaccionDB.cmd
        DetalleIngresoRecibido.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoRecibido.IDDetalleIngreso = _IDDetalleIngreso
        DetalleIngresoRecibido.IDEstadoCalidad = IDEstadoCalidad
        DetalleIngresoRecibido.IDBodega = IDBodega
        dCantidad = DetalleIngresoRecibido.CuentaPorCondicion(DetalleIngresoRecibido_Class.OpcionCuenta.CuentaPorLlave)

        If DetalleIngresoRecibido.Err = False Then

            If dCantidad > 0 Then
                DetalleIngresoRecibido.SeleccionaProceso()

                If DetalleIngresoRecibido.Err = False Then
                    _ModificaDetalleIngresoRecibido(DetalleIngresoRecibido)
                Else
                    _Err = DetalleIngresoRecibido.Err
                    _ErrorStr = DetalleIngresoRecibido.ErrorStr
                End If
            Else
                _AgregaDetalleIngresoRecibido(DetalleIngresoRecibido)
            End If
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If

        DetalleIngresoRecibido = Nothing

    End Sub

#End Region

#Region "Inserta Inventario Bodega"

    ''' <summary>
    ''' Adds this run's Cantidad to the line's received and customs totals and sets its state: 3
    ''' when received reaches the ordered quantity, otherwise 2. Example: ordered 100, already
    ''' received 60, receiving 40 gives 100 &gt;= 100, so state 3; receiving 30 gives 90, so state
    ''' 2. In the runs that create the line, ordered equals Cantidad and received starts at 0, so
    ''' the line reaches state 3.
    ''' </summary>
    Private Sub _ModificaDetalleIngreso()

        Dim DetalleIngreso As New DetalleIngreso_Class

        DetalleIngreso.Comando = TransaccionDB.cmd
        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso

        DetalleIngreso.SeleccionaProceso()


        If DetalleIngreso.Err = False Then
            DetalleIngreso.CantidadRecibida += Cantidad
            DetalleIngreso.CantidadAduana += Cantidad

            If IIf(DetalleIngreso.CantidadRecibida = 0, 0, DetalleIngreso.CantidadRecibida) >= DetalleIngreso.CantidadPedida Then
                DetalleIngreso.IDEstadoIngreso = 3
            Else : DetalleIngreso.IDEstadoIngreso = 2
            End If

            DetalleIngreso.Modifica()

            If DetalleIngreso.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DetalleIngreso.Err
                _ErrorStr = DetalleIngreso.ErrorStr
            End If

        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If

        DetalleIngreso = Nothing

    End Sub

#End Region

#Region "Inserta Inventario Bodega"

    ''' <summary>
    ''' Inserts a new inventory row for the key built by _DatosInventarioBodega, with nothing
    ''' assigned and dCantidad as stock.
    ''' </summary>
    Private Sub _AgregaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class, ByVal dCantidad As Double)

        InventarioBodega.Asignado = 0
        InventarioBodega.Inventario = dCantidad

        InventarioBodega.Agrega()

        If InventarioBodega.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Passes dCantidad, the current pallet's share, as Inventario to an update limited to that
    ''' field of the row just loaded.
    ''' </summary>
    Private Sub _ModificaInventarioBodega(ByVal InventarioBodega As InventarioBodega_Class, ByVal dCantidad As Double)

        InventarioBodega.Inventario = dCantidad

        InventarioBodega.Modifica(InventarioBodega_Class.TipoModificacion.Inventario)
        If InventarioBodega.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Finds or creates the warehouse inventory row for one pallet. The key always holds warehouse,
    ''' company, product and quality state; container type, internal lot and packing are included
    ''' only when the product's picking criteria say SI. Otherwise they take the generic values -1,
    ''' GENERICO and -1, so receipts that differ only in those fields share the same key values.
    ''' Called once per pallet with identical key values each time.
    ''' </summary>
    Private Sub _DatosInventarioBodega(ByVal sIDLote As String, ByVal dCantidad As Double)

        Dim InventarioBodega As New InventarioBodega_Class
        Dim dCuenta As Double

        InventarioBodega.Comando = TransaccionDB.cmd
        InventarioBodega.IDBodega = IDBodega
        InventarioBodega.IDCompania = IDCompania
        InventarioBodega.IDProducto = IDProducto

        If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = IDTipoContenedor
        Else
            InventarioBodega.IDTipoContenedor = -1
        End If

        InventarioBodega.IDEstadoCalidad = IDEstadoCalidad

        ' Lot becomes part of the key only when lots apply and the lot type is LoteInterno; VB's
        ' And evaluates both comparisons, and a Nothing string compares equal to an empty string,
        ' so unset criteria fail the test.
        If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = sIDLote
        Else
            InventarioBodega.LoteInterno = "GENERICO"
        End If


        ' Packing is part of the key only when the product's criteria say SI; -1 stands in for
        ' both counts otherwise.
        If _CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.CajaXConjunto = _CajaXConjunto
            InventarioBodega.UnidadXCaja = _UnidadXCaja

        Else
            InventarioBodega.CajaXConjunto = -1
            InventarioBodega.UnidadXCaja = -1
        End If


        dCuenta = InventarioBodega.CuentaPorCondicion(InventarioBodega_Class.OpcionCuenta.CuentaPorLlave)

        If InventarioBodega.Err = False Then
            If dCuenta > 0 Then
                InventarioBodega.SeleccionaProceso()

                If InventarioBodega.Err = False Then
                    _ModificaInventarioBodega(InventarioBodega, dCantidad)
                Else
                    _Err = InventarioBodega.Err
                    _ErrorStr = InventarioBodega.ErrorStr
                End If
            Else
                _AgregaInventarioBodega(InventarioBodega, dCantidad)
            End If
        Else
            _Err = InventarioBodega.Err
            _ErrorStr = InventarioBodega.ErrorStr
        End If

        InventarioBodega = Nothing

    End Sub

#End Region

#Region "Verifica criterios especiales de surtido de un producto"

    ''' <summary>
    ''' Holds text flags copied from CriterioSurtido_Class and compared against SI; because it is a
    ''' structure held in the _CriterioSurtido field, Reinicia and AsignaCriterioSurtido called on
    ''' that field change it in place.
    ''' </summary>
    Private Structure CriterioSurtido
        Dim AplicaTipoContenedor As String
        Dim AplicaLote As String
        Dim IDTipoLote As String
        Dim AplicaArmado As String

        ''' <summary>
        ''' Clears every flag to Nothing so values from a previous product cannot survive into the
        ''' next assignment.
        ''' </summary>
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
    ''' Loads the picking criteria for the company and product and copies them into
    ''' _CriterioSurtido; it runs once per pallet inside _ControlaCreaConjunto, each time for the
    ''' same product. No Comando is assigned here, unlike the writes that use TransaccionDB.cmd. On
    ''' failure the structure keeps its previous contents and _Err is set.
    ''' </summary>
    Private Sub _DatosCriterioSurtido()

            Dim CriterioSurtido As New CriterioSurtido_Class

            CriterioSurtido.IDCompania = IDCompania
            CriterioSurtido.IDProducto = IDProducto
            CriterioSurtido.SeleccionaProceso()

            If CriterioSurtido.Err = False Then
                _CriterioSurtido.Reinicia()
                _CriterioSurtido.AsignaCriterioSurtido(CriterioSurtido)
            Else
                _Err = CriterioSurtido.Err
                _ErrorStr = CriterioSurtido.ErrorStr
            End If

            CriterioSurtido = Nothing

    End Sub

#End Region

#Region "Inserta Transaccion Conjunto"

    ''' <summary>
    ''' Records a pallet history entry from the pallet just inserted: copies it, stamps time, user,
    ''' role and transaction type, and sets the movement and shipment references to Nothing and the
    ''' shipment line numbers and equipment to 0.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal Conjunto As Conjunto_Class)

        Dim TransConjunto As New TransConjunto_Class

        TransConjunto.Comando = TransaccionDB.cmd
        TransConjunto.CopiaConjunto(Conjunto)
        TransConjunto.FechaHora = Date.Now
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.IDTipoTransaccion = IDTipoTransaccion

        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = 0
        TransConjunto.IDSubdetalleSalida = 0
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

#End Region

#Region "Inserta Conjunto"

    ''' <summary>
    ''' Creates one pallet: takes a new ID from the pallet sequence for the warehouse and company,
    ''' inserts the pallet at IDUbicacion with this run's product, quality, unit, lot, dates and
    ''' packing and the given share dCantidad, then records its history. The sequence object has no
    ''' Comando assigned, unlike the pallet insert.
    ''' </summary>
    Private Sub _AgregaConjunto(ByVal sIDLote As String, ByVal dCantidad As Double)

        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        Dim Conjunto As New Conjunto_Class

        Secuencia.IDBodega = IDBodega
        Secuencia.IDCompania = IDCompania
        Conjunto.IDConjunto = Secuencia.GeneraSecuencia()

        If Secuencia.Err = False Then

            Conjunto.Comando = TransaccionDB.cmd
            Conjunto.IDBodega = IDBodega
            Conjunto.IDCompania = IDCompania
            Conjunto.IDTipoContenedor = IDTipoContenedor
            ' A Nothing or empty container ID, which VB treats as equal, falls back to the new
            ' pallet ID, so every pallet gets a container.
            If IDContenedor <> Nothing Then
                Conjunto.IDContenedor = IDContenedor
            Else
                Conjunto.IDContenedor = Conjunto.IDConjunto
            End If
            Conjunto.IDDocumentoIngreso = _IDDocumentoIngreso
            Conjunto.IDDetalleIngreso = _IDDetalleIngreso
            Conjunto.IDEstadoCalidad = IDEstadoCalidad
            Conjunto.IDProducto = IDProducto
            Conjunto.IDUnidadMedida = _IDUnidadMedida
            Conjunto.IDUbicacion = IDUbicacion
            Conjunto.IDDestino = IDDestino
            Conjunto.ConjuntoOrigen = Nothing
            Conjunto.EtiquetaMaestra = Nothing
            Conjunto.Posicion = Nothing
            Conjunto.LoteInterno = sIDLote
            Conjunto.LoteFabricante = LoteFabricante
            Conjunto.LoteProveedor = LoteProveedor
            Conjunto.CajaXConjunto = _CajaXConjunto
            Conjunto.UnidadXCaja = _UnidadXCaja
            Conjunto.Cantidad = dCantidad
            Conjunto.FechaReanalisis = _FechaReanalisis
            Conjunto.FechaCaducidad = _FechaCaducidad
            Conjunto.Observacion = Observacion
            Conjunto.Nota1 = Nothing
            Conjunto.Nota2 = Nothing
            Conjunto.Agrega()

            If Conjunto.Err = False Then
                If _Err = False Then
                    _AgregaTransConjunto(Conjunto)
                End If
            Else
                _Err = Conjunto.Err
                _ErrorStr = Conjunto.ErrorStr
            End If
        Else
            _Err = Secuencia.Err
            _ErrorStr = Secuencia.ErrorStr
        End If

        Secuencia = Nothing
        Conjunto = Nothing

    End Sub

#End Region

    ''' <summary>
    ''' Creates the single lot shared by every pallet of this run, with a sequence ID, the supplier
    ''' and manufacturer lot texts, the expiry and re-analysis dates and today's intake date, and
    ''' returns its ID. When the sequence or the insert fails, _Err is set and the function returns
    ''' Nothing, the default for String.
    ''' </summary>
    Private Function _AgregaLote() As String
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaLote)
        Dim Lote As New Lote_Class


        Secuencia.IDBodega = IDBodega
        Secuencia.IDCompania = IDCompania
        Lote.IDLote = Secuencia.GeneraSecuencia()

        If Secuencia.Err = False Then
            Lote.Comando = TransaccionDB.cmd
            Lote.IDBodega = IDBodega
            Lote.IDCompania = IDCompania
            Lote.IDProducto = IDProducto
            Lote.LoteFabricante = LoteFabricante
            Lote.LoteProveedor = LoteProveedor
            Lote.FechaReanalisis = _FechaReanalisis
            Lote.FechaCaducidad = _FechaCaducidad
            Lote.FechaIngreso = Date.Today
            Lote.Agrega()

            If Lote.Err = False Then
                _AgregaLote = Lote.IDLote
            Else
                _Err = Lote.Err
                _ErrorStr = Lote.ErrorStr
            End If
        Else
            _Err = Secuencia.Err
            _ErrorStr = Secuencia.ErrorStr
        End If

        Secuencia = Nothing
        Lote = Nothing
    End Function

#Region "Crea Conjuntos"

    ''' <summary>
    ''' Drives the writes of a run in order: one lot; then for each pallet, from the last array
    ''' element down to the first, the pallet, the picking criteria and the inventory row; then the
    ''' line totals, the received-detail row, the line history and the document status. The loop
    ''' stops at the first error and the later steps are skipped. Example: shares {20, 50, 50}
    ''' create pallets of 50, 50 and 20 in that order.
    ''' </summary>
    Private Sub _ControlaCreaConjunto(ByVal ArregloCantidadConjunto() As Double)

        Dim Elemento As Integer
        Dim dCantidad As Double
        Dim sIDLote As String


        ' _ArmaConjuntos always leaves at least one element, so the starting index is 0 or more.
        Elemento = ArregloCantidadConjunto.GetUpperBound(0)

        ' The lot is made before any pallet because each pallet stores its ID.
        sIDLote = _AgregaLote()
        If _Err = False Then
            Do While Elemento >= 0 And _Err = False
                dCantidad = ArregloCantidadConjunto(Elemento)
                _AgregaConjunto(sIDLote, dCantidad)

                If _Err = False Then
                    _DatosCriterioSurtido()

                    If Err = False Then
                        _DatosInventarioBodega(sIDLote, dCantidad)
                    End If
                End If

                Elemento -= 1
            Loop

            If Err = False Then
                ' Line totals are updated once with the whole Cantidad, after all pallets exist,
                ' not once per pallet.
                _ModificaDetalleIngreso()

                If _Err = False Then
                    _DatosDetalleIngresoRecibido()
                    If _Err = False Then
                        _DatosDetalleIngreso()

                        If _Err = False Then
                            _RevisaDetalleIngreso()
                        End If

                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns the count and remainder from _CalculaConjuntos into per-pallet quantities: the first
    ''' element takes the remainder, if there is one, and every other element a full pallet of
    ''' UnidadXCaja times CajaXConjunto. Example: count 3, remainder 20, pallet size 50 gives {20,
    ''' 50, 50}; count 1, remainder 0 gives {50}. With a count of 0 the loop never runs and the
    ''' array stays at one element of 0.
    ''' </summary>
    Private Sub _ArmaConjuntos(ByVal dNumeroConjunto As Double, ByVal dRestoConjunto As Double, _
                               ByRef ArregloCantidadConjunto() As Double)

        Dim dConjuntoUnidad As Double
        Dim dCantidad As Double
        Dim Elemento As Integer

        Try

            ' Starts with one slot so the first pass can write index 0 without growing the array.
            ReDim ArregloCantidadConjunto(0)
            dConjuntoUnidad = _UnidadXCaja * _CajaXConjunto

            Do While (dNumeroConjunto > 0)
                ' Grows the array by one slot for each further pallet, keeping the values already
                ' written.
                If Elemento > 0 Then ReDim Preserve ArregloCantidadConjunto(Elemento)

                If dRestoConjunto > 0 Then
                    dCantidad = dRestoConjunto
                    dRestoConjunto = 0
                Else
                    ' A full pallet's quantity is the whole pallet size, including any fraction.
                    dCantidad = dConjuntoUnidad
                End If

                ArregloCantidadConjunto(Elemento) = dCantidad
                dNumeroConjunto -= 1
                Elemento += 1
            Loop

        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Second capacity check, made once the pallet count is known: for an AlmacenGeneral location,
    ''' existing pallets plus dNumeroConjunto must not exceed capacity. Example: capacity 4 with 2
    ''' pallets allows 2 new ones, while 3 fails. For other uses _Err is left untouched.
    ''' </summary>
    Private Sub _ValidaUbicacion(ByVal dNumeroConjunto As Double)

        Dim Ubicacion As New Ubicacion_Class

        Ubicacion.Comando = TransaccionDB.cmd
        Ubicacion.IDBodega = IDBodega
        Ubicacion.IDUbicacion = IDUbicacion
        Ubicacion.SeleccionaProceso()

        If Ubicacion.Err = False Then
            If Ubicacion.IDUsoUbicacion = UsoUbicacion.AlmacenGeneral Then
                ' The count from _CalculaConjuntos is already whole, so CLng only converts the
                ' Double sum for the comparison.
                If CLng(_Conjuntos() + dNumeroConjunto) <= Ubicacion.Capacidad Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "No existe capacidad en la ubicacion para la cantidad total del producto que se quiere ingresar"
                End If
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If

        Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' Derives how many pallets Cantidad needs from the pallet size UnidadXCaja times
    ''' CajaXConjunto, counting a partial pallet as one more. Example: size 50 and Cantidad 120 give
    ''' 120/50 = 2.4, Fix gives 2, remainder 120 - 100 = 20, so 3 pallets with remainder 20.
    ''' Cantidad 50 gives 1 pallet with remainder 0; Cantidad 30 gives 1 pallet with remainder 30.
    ''' When Cantidad exceeds a size of 0 or less, both results are 0.
    ''' </summary>
    Private Sub _CalculaConjuntos(ByRef dNumeroConjunto As Double, ByRef dRestoConjunto As Double)

        Dim dConjuntoUnidad As Double
        Try
            dConjuntoUnidad = _UnidadXCaja * _CajaXConjunto

            If Cantidad > dConjuntoUnidad Then
                If dConjuntoUnidad > 0 Then
                    dNumeroConjunto = Cantidad / dConjuntoUnidad
                    ' Fix drops the fraction toward zero, leaving only whole pallets before the
                    ' remainder is computed.
                    dNumeroConjunto = Fix(dNumeroConjunto)
                    dRestoConjunto = dNumeroConjunto * dConjuntoUnidad
                    dRestoConjunto = Cantidad - dRestoConjunto

                    If dRestoConjunto > 0 Then
                        dNumeroConjunto += 1
                    End If
                Else
                    dNumeroConjunto = 0
                    dRestoConjunto = 0
                End If
            Else
                ' A quantity of at most one pallet always makes one pallet; the remainder is 0
                ' only on an exact match, so _ArmaConjuntos then uses the full size.
                If Cantidad = dConjuntoUnidad Then
                    dRestoConjunto = 0
                Else
                    dRestoConjunto = Cantidad
                End If

                dNumeroConjunto = 1
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString()
        End Try


    End Sub

    ''' <summary>
    ''' Loads the packing named by IDArmado and replaces _CajaXConjunto and _UnidadXCaja with its
    ''' values, overriding any that the caller supplied.
    ''' </summary>
    Private Sub _DatosArmado()

        Dim Armado As New Armado_Class

        Armado.IDArmado = IDArmado

        Armado.SeleccionaProceso(Armado_Class.TipoConsulta.PorLlave)

        If Armado.Err = False Then
            _CajaXConjunto = Armado.CajaXConjunto
            _UnidadXCaja = Armado.UnidadXCaja
        Else
            _Err = Armado.Err
            _ErrorStr = Armado.ErrorStr
        End If

        Armado = Nothing

    End Sub

    ''' <summary>
    ''' Returns True when at least one ArmadoOrigen row exists for the given packing ID. On a failed
    ''' count it sets _Err and returns False, the Boolean default, so callers must test _Err, as
    ''' _BuscaArmado does.
    ''' </summary>
    Private Function _BuscaArmadoOrigen(ByVal lIDArmado As Long) As Boolean

        Dim ArmadoOrigen As New ArmadoOrigen_Class
        Dim lCantidad As Long

        ArmadoOrigen.IDArmado = lIDArmado

        lCantidad = ArmadoOrigen.CuentaPorCondicion(ArmadoOrigen_Class.OpcionCuenta.CuentaPorArmado)

        If ArmadoOrigen.Err = False Then

            If lCantidad > 0 Then
                _BuscaArmadoOrigen = True
            Else
                _BuscaArmadoOrigen = False
            End If

        Else
            _Err = ArmadoOrigen.Err
            _ErrorStr = ArmadoOrigen.ErrorStr
        End If

        ArmadoOrigen = Nothing

    End Function

    ''' <summary>
    ''' Picks a packing for the product when none was given: it reads the candidates from the
    ''' MaxPresentacion query and takes the first row, in query order, that has an ArmadoOrigen
    ''' entry, copying its box and unit counts into the fields. When IDArmado is -2 the first row is
    ''' taken without that check. No rows, or no row with an origin, is an error naming the last
    ''' packing tried.
    ''' </summary>
    Private Sub _BuscaArmado()

        Dim Armado As New Armado_Class
        Dim Data As DataSet
        Dim Row As DataRow
        Dim Tabla As DataTable
        Dim iContador As Integer = 0
        Dim bArmadoOrigen As Boolean

        Armado.IDCompania = IDCompania
        Armado.IDProducto = IDProducto


        Data = Armado.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)

        If Armado.Err = False Then
            Tabla = Data.Tables(0)

            If Tabla.Rows.Count > 0 Then

                For Each Row In Tabla.Rows

                    ' Rows are read by the running index iContador, which moves in step with the
                    ' For Each.
                    Armado.IDArmado = Tabla.Rows(iContador).Item("IDArmado")
                    Armado.CajaXConjunto = Tabla.Rows(iContador).Item("CajaXConjunto")
                    Armado.UnidadXCaja = Tabla.Rows(iContador).Item("UnidadXCaja")

                    If IDArmado = -2 Then
                        bArmadoOrigen = True
                    Else
                        bArmadoOrigen = _BuscaArmadoOrigen(Armado.IDArmado)
                    End If

                    ' A failed origin lookup ends the search at once; bArmadoOrigen is then False,
                    ' so the missing-origin message below replaces the lookup's own message.
                    If _Err = True Then Exit For

                    If bArmadoOrigen = True Then
                        _CajaXConjunto = Armado.CajaXConjunto
                        _UnidadXCaja = Armado.UnidadXCaja
                        Exit For
                    End If

                    iContador += 1

                Next

                If bArmadoOrigen = False Then
                    _Err = True
                    _ErrorStr = "Falta información en la entidad ArmadoOrigen para el IDArmado " & Armado.IDArmado & " IDOrigen " & IDOrigen
                End If

            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Armado para el IDCompania" & Armado.IDCompania & " IDProducto " & Armado.IDProducto
            End If
        Else
            _Err = Armado.Err
            _ErrorStr = Armado.ErrorStr
        End If

        Armado = Nothing


        If Not Data Is Nothing Then
            Data.Dispose()
            Data = Nothing
        End If

        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills dates from the product's expiry rule: the expiry date only when the caller passed
    ''' none, meaning a Date equal to Nothing, its default value, and the re-analysis date always,
    ''' since no public overload takes one.
    ''' </summary>
    Private Sub _DatosCaducidad(ByVal iIDCaducidad As Integer)

        Dim Caducidad As New Caducidad_Class
        Caducidad.IDCaducidad = iIDCaducidad
        Caducidad.FechasCaducidad()
        If Caducidad.Err = False Then

            If FechaCaducidad = Nothing Then
                FechaCaducidad = Caducidad.FechaCaducidad
            End If

            _FechaReanalisis = Caducidad.FechaReanalisis

        Else
            _Err = Caducidad.Err
            _ErrorStr = Caducidad.ErrorStr
        End If

        Caducidad = Nothing

    End Sub

    ''' <summary>
    ''' Selects the unit and keeps the ID it returns in _IDUnidadMedida for the pallets.
    ''' </summary>
    Private Sub _DatosUnidadMedida(ByVal sIDUnidadMedida As String)

        Dim UnidadMedida As New UnidadMedida_Class

        UnidadMedida.IDUnidadMedida = sIDUnidadMedida
        UnidadMedida.SeleccionaProceso()

        If UnidadMedida.Err = False Then
            _IDUnidadMedida = UnidadMedida.IDUnidadMedida
        Else
            _Err = UnidadMedida.Err
            _ErrorStr = UnidadMedida.ErrorStr
        End If

        UnidadMedida = Nothing

    End Sub

    ''' <summary>
    ''' Resolves the product unit record to its intake unit of measure and hands that to
    ''' _DatosUnidadMedida.
    ''' </summary>
    Private Sub _DatosUnidadProducto(ByVal iIDUnidadProducto As Integer)

        Dim UnidadProducto As New UnidadProducto_Class

        UnidadProducto.IDUnidadProducto = iIDUnidadProducto
        UnidadProducto.SeleccionaProceso()

        If UnidadProducto.Err = False Then
            _DatosUnidadMedida(UnidadProducto.IDUnidadMedidaIngreso)
        Else
            _Err = UnidadProducto.Err
            _ErrorStr = UnidadProducto.ErrorStr
        End If

        UnidadProducto = Nothing

    End Sub

    ''' <summary>
    ''' Gathers product data in order: intake unit, expiry dates, then packing. Packing comes from
    ''' Armado data when IDArmado is positive; otherwise the values already in the fields are kept
    ''' unless one of them is 0, in which case _BuscaArmado chooses one. This must run before
    ''' _CalculaConjuntos, which needs the packing.
    ''' </summary>
    Private Sub _DatosProducto()

        Dim Producto As New Producto_Class

        Producto.IDCompania = IDCompania
        Producto.IDProducto = IDProducto
        Producto.SeleccionaProceso()

        If Producto.Err = False Then
            _DatosUnidadProducto(Producto.IDUnidadProducto)

            If Err = False Then
                _DatosCaducidad(Producto.IDCaducidad)

                If _Err = False Then
                    If IDArmado > 0 Then
                        _DatosArmado()
                    Else
                        ' The overload taking a document and line sets these two fields to 0,
                        ' so a search is always made there.
                        If _UnidadXCaja = 0 Or _CajaXConjunto = 0 Then
                            _BuscaArmado()
                        End If
                    End If
                End If
            End If
        Else
            _Err = Producto.Err
            _ErrorStr = Producto.ErrorStr
        End If

        Producto = Nothing

    End Sub

#End Region

#Region "Inserta Detalle de Ingreso"

    ''' <summary>
    ''' Adds the run's receipt line after checking that the product is active, with ProductoActivo
    ''' equal to SI; an inactive product stops the run. The line starts PorRecibir, with ordered
    ''' equal to Cantidad and received and customs at 0, and _ModificaDetalleIngreso later adds the
    ''' received amount. It runs before _DatosProducto, so the packing stored is the caller's,
    ''' possibly 0.
    ''' </summary>
    Private Sub _AgregaDetalleIngreso()

        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim Producto As New Producto_Class

        Producto.IDCompania = IDCompania
        Producto.IDProducto = IDProducto
        Producto.SeleccionaProceso()

        If Producto.Err = False Then
            If Producto.ProductoActivo = "SI" Then

                DetalleIngreso.Comando = TransaccionDB.cmd
                DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
                DetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso
                DetalleIngreso.IDCompania = IDCompania
                DetalleIngreso.IDProducto = IDProducto
                DetalleIngreso.IDEstadoCalidad = IDEstadoCalidad
                DetalleIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir
                DetalleIngreso.LoteFabricante = LoteFabricante
                DetalleIngreso.LoteProveedor = LoteProveedor
                DetalleIngreso.FacturaOriginal = FacturaOriginal
                DetalleIngreso.NumeroPartidaOriginal = NumeroPartidaOriginal
                DetalleIngreso.FechaFactura = FechaFactura
                DetalleIngreso.FechaCaducidad = FechaCaducidad
                DetalleIngreso.CantidadPedida = Cantidad
                DetalleIngreso.CantidadRecibida = 0
                DetalleIngreso.CantidadAduana = 0
                DetalleIngreso.Costo = 0
                DetalleIngreso.Observacion = Observacion
                DetalleIngreso.Nota1 = _IDMotivoAjuste
                DetalleIngreso.Nota2 = Nothing
                DetalleIngreso.UnidadXCaja = _UnidadXCaja
                DetalleIngreso.CajaXConjunto = _CajaXConjunto
                DetalleIngreso.Agrega()

                If DetalleIngreso.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = DetalleIngreso.Err
                    _ErrorStr = DetalleIngreso.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "El producto se encuentra inactivo, no se puede dar ingreso."
            End If
        Else
            _Err = Producto.Err
            _ErrorStr = Producto.ErrorStr
        End If

        DetalleIngreso = Nothing

    End Sub

#End Region

#Region "Inserta Documento de Ingreso"

    ''' <summary>
    ''' Creates the receipt document: a new ID from the document sequence, state PorRecibir,
    ''' user-captured origin, total intake condition, the ID itself as its reference and the current
    ''' time as document, start and end date. _IDDocumentoIngreso is set only after the insert
    ''' succeeds, and the later steps and the IDDocumentoIngreso property read it from there.
    ''' </summary>
    Private Sub _AgregaDocumentoIngreso()

        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)

        Secuencia.IDBodega = IDBodega
        Secuencia.IDCompania = IDCompania
        DocumentoIngreso.IDDocumentoIngreso = Secuencia.GeneraSecuencia()

        If Secuencia.Err = False Then

            DocumentoIngreso.Comando = TransaccionDB.cmd
            DocumentoIngreso.IDBodega = IDBodega
            DocumentoIngreso.IDCompania = IDCompania
            DocumentoIngreso.IDTipoIngreso = IDTipoIngreso
            DocumentoIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir
            DocumentoIngreso.IDProcedencia = Procedencia.CapturadoPorUsuario
            DocumentoIngreso.IDOrigen = IDOrigen
            DocumentoIngreso.IDCondicionIngreso = CondicionIngreso.IngresoTotal
            If IDDestino = Nothing Then
                DocumentoIngreso.IDDestino = Nothing
            Else
                DocumentoIngreso.IDDestino = IDDestino
            End If

            DocumentoIngreso.DocumentoReferencia = DocumentoIngreso.IDDocumentoIngreso
            DocumentoIngreso.FechaDocumento = Date.Now
            DocumentoIngreso.FechaInicio = Date.Now
            DocumentoIngreso.FechaFin = Date.Now
            DocumentoIngreso.Observacion = Observacion
            DocumentoIngreso.Nota1 = Nothing
            DocumentoIngreso.Nota2 = Nothing
            DocumentoIngreso.IDClaseMotivoAjuste = _IDClaseMotivoAjuste
            DocumentoIngreso.IDMotivoAjuste = _IDMotivoAjuste
            DocumentoIngreso.Agrega()

            If DocumentoIngreso.Err = False Then
                _Err = False
                _ErrorStr = Nothing
                _IDDocumentoIngreso = DocumentoIngreso.IDDocumentoIngreso
            Else
                _Err = DocumentoIngreso.Err
                _ErrorStr = DocumentoIngreso.ErrorStr
            End If
        Else
            _Err = Secuencia.Err
            _ErrorStr = Secuencia.ErrorStr
        End If

        Secuencia = Nothing
        DocumentoIngreso = Nothing
    End Sub

#End Region

#Region "Captura de Ingresos"

    ''' <summary>
    ''' For a fixed-picking location the check passes only when the selection for this warehouse,
    ''' location, company and product reports no error; that error text otherwise becomes the run's
    ''' message.
    ''' </summary>
    Private Sub _ValidaPasilloSurtido()

        Dim PasilloSurtido As New PasilloSurtido_Class

        PasilloSurtido.IDBodega = IDBodega
        PasilloSurtido.IDUbicacion = IDUbicacion
        PasilloSurtido.IDCompania = IDCompania
        PasilloSurtido.IDProducto = IDProducto
        PasilloSurtido.SeleccionaProceso()

        If PasilloSurtido.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = PasilloSurtido.Err
            _ErrorStr = PasilloSurtido.ErrorStr
        End If

        PasilloSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Capacity gate for storage and yard locations before anything is written. It opens
    ''' TransaccionUbicacionDB and, for a Libre location, compares capacity with the current pallet
    ''' count: room left commits and passes, while a full location is marked Ocupado, that change
    ''' committed, and the run failed. A location not in state Libre passes unless the commit fails.
    ''' Every branch ends the location transaction through _ProcesaUbicacion.
    ''' </summary>
    Private Sub _ValidaAlmacenGeneral()

        Dim Ubicacion As New Ubicacion_Class
        Dim iCapacidad As Long = 0

        TransaccionUbicacionDB = TipoTransaccionDB("strConnSQL")

        Ubicacion.Comando = TransaccionUbicacionDB.cmd
        Ubicacion.IDBodega = IDBodega
        Ubicacion.IDUbicacion = IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Ubicacion.Err = False Then
            If Ubicacion.IDEstadoUbicacion = EstadoUbicacion.Libre Then
                ' The count goes through TransaccionDB.cmd, not the location transaction, so
                ' TransaccionDB must already be open.
                iCapacidad = _Conjuntos()
                ' Capacity must exceed the count strictly: capacity 4 with 4 pallets is full,
                ' while 3 leaves room.
                If Ubicacion.Capacidad > iCapacidad Then
                    _Err = False
                    _ErrorStr = Nothing
                    _ProcesaUbicacion()
                Else
                    _ModificaEstadoUbicacion(Ubicacion, EstadoUbicacion.Ocupado)
                    ' Committing on its own transaction keeps the Ocupado mark even though
                    ' _Procesa will later roll back TransaccionDB for this failed run.
                    _ProcesaUbicacion()
                    If _Err = False Then
                        ' Set only after the commit succeeded, so a commit error is reported
                        ' instead of the capacity message.
                        _Err = True
                        _ErrorStr = "No existe capacidad en la ubicacion para la cantidad total del producto que se quiere ingresar"
                    End If
                End If
            Else
                _ProcesaUbicacion()
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
            _ProcesaUbicacion()
        End If

        Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' First check of every run: loads the location and routes by its use, sending storage and yard
    ''' locations to _ValidaAlmacenGeneral and fixed picking to _ValidaPasilloSurtido; any other use
    ''' is refused, with the use's name in the message.
    ''' </summary>
    Private Sub _ValidaUbicacion()

        Dim Ubicacion As New Ubicacion_Class

        Ubicacion.IDBodega = IDBodega
        Ubicacion.IDUbicacion = IDUbicacion
        Ubicacion.SeleccionaProceso()

        If Ubicacion.Err = False Then
            Select Case Ubicacion.IDUsoUbicacion
                Case UsoUbicacion.AlmacenGeneral
                    _ValidaAlmacenGeneral()
                Case UsoUbicacion.SurtidoFijo
                    _ValidaPasilloSurtido()
                Case UsoUbicacion.AlmacenPatio
                    _ValidaAlmacenGeneral()
                Case Else
                    _Err = True
                    _ErrorStr = "No se puede ingresar producto a un uso ubicacion de " & Ubicacion.NombreUso
            End Select
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If

        Ubicacion = Nothing

    End Sub

    ''' <summary>
    ''' Run for a brand-new receipt: after the location check it creates the document and line,
    ''' loads product data, sizes and re-checks the pallets, creates them and updates the location,
    ''' then commits or rolls back everything at once. On success it also replaces the user's saved
    ''' Documento value with the new document ID and, unless the level is Ninguna, generates labels.
    ''' </summary>
    Private Sub _IngresoProductoUbicacion()
        Dim dNumeroConjunto As Double
        Dim dRestoConjunto As Double
        Dim ArregloCantidadConjunto() As Double

        Dim VariablesPC As New VariablesPC_Class

        ' Opened before validation because _Conjuntos, used by the location checks, reads through
        ' its command.
        TransaccionDB = TipoTransaccionDB("strConnSQL")

        _ValidaUbicacion()

        If _Err = False Then
            IDTipoTransaccion = TipoTransaccion.CreaConjuntoPorIngresoDeProductoAUnaUbicacion
            _AgregaDocumentoIngreso()

            If _Err = False Then
                ' A new document always gets a single line numbered 1.
                _IDDetalleIngreso = 1
                _AgregaDetalleIngreso()

                If _Err = False Then
                    _DatosProducto()

                    If _Err = False Then
                        _CalculaConjuntos(dNumeroConjunto, dRestoConjunto)

                        If _Err = False Then
                            _ValidaUbicacion(dNumeroConjunto)

                            If _Err = False Then
                                _ArmaConjuntos(dNumeroConjunto, dRestoConjunto, ArregloCantidadConjunto)

                                If _Err = False Then
                                    _ControlaCreaConjunto(ArregloCantidadConjunto)

                                    If _Err = False Then
                                        _DatosUbicacion()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End If

        ' Runs whether or not a step failed, so the transaction is always ended.
        _Procesa()

        If _Err = False Then
            ' Done only after a successful commit, so the saved value names a committed document.
            VariablesPC.Elimina(IDUsuario, "Documento")
            VariablesPC.Agrega(IDUsuario, "Documento", IDDocumentoIngreso)
        End If

        If (_Err = False) AndAlso (IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna) Then
            _EtiquetaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' Run that adds a new line to an existing document: the same sequence as the parameterless run
    ''' minus the document insert, with the line number taken from the argument. Public overload two
    ''' reaches this overload because its Integer argument widens to Object, while converting it to
    ''' Boolean would be narrowing. Intake type and origin come from the caller, not from the
    ''' document.
    ''' </summary>
    Private Sub _IngresoProductoUbicacion(ByVal IDDetalleingreso As Object)
        TransaccionDB = TipoTransaccionDB("strConnSQL")

        _ValidaUbicacion()
        If _Err = False Then
            IDTipoTransaccion = TipoTransaccion.CreaConjuntoPorIngresoDeProductoAUnaUbicacion
            If _Err = False Then
                Dim dNumeroConjunto As Double
                Dim dRestoConjunto As Double
                Dim ArregloCantidadConjunto() As Double
                _IDDetalleIngreso = CInt(IDDetalleingreso)

                _AgregaDetalleIngreso()
                If _Err = False Then
                    _DatosProducto()
                    If _Err = False Then
                        _CalculaConjuntos(dNumeroConjunto, dRestoConjunto)
                        If _Err = False Then
                            _ValidaUbicacion(dNumeroConjunto)
                            If _Err = False Then
                                _ArmaConjuntos(dNumeroConjunto, dRestoConjunto, ArregloCantidadConjunto)
                                If _Err = False Then
                                    _ControlaCreaConjunto(ArregloCantidadConjunto)
                                    If _Err = False Then
                                        _DatosUbicacion()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        _Procesa()

        ' Unlike the new-document run, this run leaves the user's saved Documento value unchanged.
        If (_Err = False) AndAlso (IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna) Then
            _EtiquetaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Reads the existing line and takes its product ID into IDProducto, since the overload for
    ''' existing lines receives no product. The Boolean argument distinguishes it from the
    ''' parameterless _DatosDetalleIngreso, which writes line history.
    ''' </summary>
    Protected Sub _DatosDetalleIngreso(ByVal bConDocumento As Boolean)

        Dim DetalleIngreso As New DetalleIngreso_Class

        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso
        DetalleIngreso.SeleccionaProceso()

        If DetalleIngreso.Err = False Then
            IDProducto = DetalleIngreso.IDProducto


        Else
            _Err = DetalleIngreso.Err
            _ErrorStr = DetalleIngreso.ErrorStr
        End If

        DetalleIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Loads intake type and origin from the existing document into the run, and its destination
    ''' only when the caller gave none.
    ''' </summary>
    Protected Sub _DatosDocumentoIngreso()

        Dim DocumentoIngreso As New DocumentoIngreso_Class

        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If DocumentoIngreso.Err = False Then
            IDTipoIngreso = DocumentoIngreso.IDTipoIngreso
            IDOrigen = DocumentoIngreso.IDOrigen
            If IDDestino = Nothing Then
                IDDestino = IIf(DocumentoIngreso.IDDestino = Nothing, Nothing, DocumentoIngreso.IDDestino)
            End If
        Else
            _Err = DocumentoIngreso.Err
            _ErrorStr = DocumentoIngreso.ErrorStr
        End If

        DocumentoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Run that receives stock against an existing line: it reads the document and line first, so
    ''' that IDTipoIngreso, IDOrigen and IDProducto are known, then validates the location and
    ''' continues as the other runs do, without inserting a document or a line.
    ''' _ModificaDetalleIngreso adds the received quantity to the line's existing totals.
    ''' </summary>
    Private Sub _IngresoProductoUbicacion(ByVal bConDocumento As Boolean)

        TransaccionDB = TipoTransaccionDB("strConnSQL")
        _DatosDocumentoIngreso()
        If _Err = False Then
            _DatosDetalleIngreso(True)
            If _Err = False Then
                _ValidaUbicacion()
                If _Err = False Then

                    Dim dNumeroConjunto As Double
                    Dim dRestoConjunto As Double
                    Dim ArregloCantidadConjunto() As Double

                    IDTipoTransaccion = TipoTransaccion.CreaConjuntoPorIngresoDeProductoAUnaUbicacion
                    _DatosProducto()

                    If _Err = False Then
                        _CalculaConjuntos(dNumeroConjunto, dRestoConjunto)

                        If _Err = False Then
                            _ValidaUbicacion(dNumeroConjunto)

                            If _Err = False Then
                                _ArmaConjuntos(dNumeroConjunto, dRestoConjunto, ArregloCantidadConjunto)

                                If _Err = False Then
                                    _ControlaCreaConjunto(ArregloCantidadConjunto)

                                    If _Err = False Then
                                        _DatosUbicacion()
                                    End If
                                End If
                            End If
                        End If

                    End If

                End If
            End If
        End If

        _Procesa()

        If (_Err = False) AndAlso (IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna) Then
            _EtiquetaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' Entry point for a new receipt document. Each required argument is compared with Nothing, so
    ''' 0 for numbers and a null or empty string count as missing; every failed check overwrites
    ''' _ErrorStr, so only the last failure's message is reported. Example: a missing IDBodega and
    ''' IDProducto together report Falta el IDProducto. A blank observation gets a default text, and
    ''' on success the arguments go into the fields and the parameterless run executes.
    ''' </summary>
    Public Sub IngresoProductoUbicacion(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, _
                                        ByVal iIDRol As Integer, ByVal iIDTipoIngreso As Integer, ByVal sIDOrigen As String, _
                                        ByVal lIDUbicacion As Long, ByVal sIDProducto As String, ByVal iIDTipoContenedor As Integer, _
                                        ByVal sIDEstadoCalidad As String, ByVal iIDArmado As Integer, ByVal sLoteFabricante As String, _
                                        ByVal sLoteProveedor As String, ByVal sFacturaOriginal As String, ByVal iNumeroPartidaOriginal As Integer, _
                                        ByVal dFechaFactura As Date, ByVal dFechaCaducidad As Date, ByVal dCantidad As Double, _
                                        ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, _
                                        Optional ByVal sIDDestino As String = Nothing, Optional ByVal sUnidadXCaja As Double = Nothing, _
                                        Optional ByVal sCajaXConjunto As Integer = Nothing, Optional ByVal sIDClaseMotivoAjuste As Integer = Nothing, _
                                        Optional ByVal sIDMotivoAjuste As Integer = Nothing)

        ' Clears the previous call's error first, since every later step tests _Err.
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDRol"
        End If

        If iIDTipoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If

        If sIDOrigen = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDOrigen"
        End If

        If lIDUbicacion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If

        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If

        ' Only 0 is refused here; the generic container type -1 passes.
        If iIDTipoContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If

        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If

        If iIDArmado = Nothing And Not iIDArmado = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDArmado"
        End If

        If dCantidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If

        If sObservacion = Nothing Then
            sObservacion = "Creacion de conjunto por ingreso de producto a una ubicacion"
        End If

        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If _Err = False Then

            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDTipoIngreso = iIDTipoIngreso
            IDOrigen = sIDOrigen
            IDUbicacion = lIDUbicacion
            IDProducto = sIDProducto
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = iIDArmado
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            FacturaOriginal = sFacturaOriginal
            NumeroPartidaOriginal = iNumeroPartidaOriginal
            FechaFactura = dFechaFactura
            FechaCaducidad = dFechaCaducidad
            Cantidad = dCantidad
            Observacion = sObservacion
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            ' A 0, the Nothing default, in either packing value makes _DatosProducto look the
            ' packing up unless IDArmado is positive.
            _UnidadXCaja = sUnidadXCaja
            _CajaXConjunto = sCajaXConjunto
            _IDClaseMotivoAjuste = sIDClaseMotivoAjuste
            _IDMotivoAjuste = sIDMotivoAjuste
            _IngresoProductoUbicacion()

        End If

    End Sub

    ''' <summary>
    ''' Entry point for adding a line to an existing document: the same checks as the first
    ''' overload, with the document and line IDs stored as given. It then runs the Object overload,
    ''' which inserts the line but not the document.
    ''' </summary>
    Public Sub IngresoProductoUbicacion(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal sIDUsuario As String, _
                                        ByVal iIDRol As Integer, ByVal iIDTipoIngreso As Integer, ByVal sIDOrigen As String, _
                                        ByVal lIDUbicacion As Long, ByVal sIDProducto As String, ByVal iIDTipoContenedor As Integer, _
                                        ByVal sIDEstadoCalidad As String, ByVal iIDArmado As Integer, ByVal sLoteFabricante As String, _
                                        ByVal sLoteProveedor As String, ByVal sFacturaOriginal As String, ByVal iNumeroPartidaOriginal As Integer, _
                                        ByVal dFechaFactura As Date, ByVal dFechaCaducidad As Date, ByVal dCantidad As Double, _
                                        ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer, _
                                        ByVal IDDocumentoIngreso As String, ByVal IDDetalleIngreso As Integer, _
                                        Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing, _
                                        Optional ByVal sUnidadXCaja As Double = Nothing, Optional ByVal sCajaXConjunto As Integer = Nothing, _
                                        Optional ByVal sIDClaseMotivoAjuste As Integer = Nothing, Optional ByVal sIDMotivoAjuste As Integer = Nothing)
        _Err = False
        _ErrorStr = Nothing
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDRol"
        End If
        If iIDTipoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If
        If sIDOrigen = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDOrigen"
        End If
        If lIDUbicacion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If

        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If

        If iIDTipoContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If

        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If

        If iIDArmado = Nothing And Not iIDArmado = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDArmado"
        End If
        If dCantidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If sObservacion = Nothing Then
            sObservacion = "Creacion de conjunto por ingreso de producto a una ubicacion"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDTipoIngreso = iIDTipoIngreso
            IDOrigen = sIDOrigen
            IDUbicacion = lIDUbicacion
            IDProducto = sIDProducto
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = iIDArmado
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            FacturaOriginal = sFacturaOriginal
            NumeroPartidaOriginal = iNumeroPartidaOriginal
            FechaFactura = dFechaFactura
            FechaCaducidad = dFechaCaducidad
            Cantidad = dCantidad
            Observacion = sObservacion
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            _UnidadXCaja = sUnidadXCaja
            _CajaXConjunto = sCajaXConjunto
            _IDClaseMotivoAjuste = sIDClaseMotivoAjuste
            _IDMotivoAjuste = sIDMotivoAjuste
            _IDDetalleIngreso = IDDetalleIngreso
            _IDDocumentoIngreso = IDDocumentoIngreso
            _IngresoProductoUbicacion(IDDetalleIngreso)
        End If
    End Sub

    ''' <summary>
    ''' Entry point for receiving against an existing line. Product, intake type and origin are not
    ''' parameters; the run reads them from the document and line. The same Nothing-based checks and
    ''' the rule that the last failure's message is reported apply.
    ''' </summary>
    Public Sub IngresoProductoUbicacion(ByVal lIDBodega As Long, ByVal lIDCompania As Long, _
                                        ByVal sIDUsuario As String, ByVal iIDRol As Integer, _
                                        ByVal sIDDocumentoIngreso As String, ByVal iIDDetalleIngreso As Integer, _
                                        ByVal lIDUbicacion As Long, ByVal iIDTipoContenedor As Integer, _
                                        ByVal sIDEstadoCalidad As String, ByVal iIDArmado As Integer, _
                                        ByVal sLoteFabricante As String, ByVal sLoteProveedor As String, _
                                        ByVal dFechaCaducidad As Date, ByVal dCantidad As Double, _
                                        ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer, _
                                        Optional ByVal sIDContenedor As String = Nothing, _
                                        Optional ByVal sIDDestino As String = Nothing)

        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDRol"
        End If

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If

        If Not IsNumeric(iIDDetalleIngreso) Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If

        If lIDUbicacion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If

        If iIDTipoContenedor = Nothing Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If

        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If

        If iIDArmado = Nothing And Not iIDArmado = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDArmado"
        End If

        If dCantidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If

        If sObservacion = Nothing Then
            sObservacion = "Creacion de conjunto por ingreso de producto a una ubicacion"
        End If

        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If _Err = False Then
            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            _IDDocumentoIngreso = sIDDocumentoIngreso
            _IDDetalleIngreso = iIDDetalleIngreso
            IDUbicacion = lIDUbicacion
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = iIDArmado
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            _UnidadXCaja = 0
            _CajaXConjunto = 0
            FechaCaducidad = dFechaCaducidad
            Cantidad = dCantidad
            Observacion = sObservacion
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            ' The True argument selects the existing-line run.
            _IngresoProductoUbicacion(True)

        End If
    End Sub

#End Region

End Class
