''' <summary>
''' Reserves warehouse stock for outbound document lines and undoes those reservations.
''' AsignaDocumento loads the document and picks a line loop by its back-order type. For each line,
''' _AsignaDetalle loads picking criteria, _AfectaInvBod reserves stock row by row and writes one
''' assignment record per row, and _AsignaSustitutos may cover the shortfall with substitute
''' products. The quantity fields and _CriterioSurtido carry state between these steps, so the steps
''' must run in that order. Deassignment walks the assignment records back, releasing stock and
''' updating lines and shipments, while lot splitting and merging run as single server-side scripts.
''' </summary>
Public Class AsignaExistencia_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' Created by the constructor and reloaded by _AsignaDocumento or by the transaction overload
    ''' of _AsignaDocumentoCompleto. Its warehouse, company and destination are read later by
    ''' _GeneraCondicionAsignacion, _AfectaDetAsigExis and _AsignaSustitutos, so it must be loaded
    ''' before any line is assigned.
    ''' </summary>
    Private _DocumentoSalida As DocumentoSalida_Class
    ''' <summary>
    ''' Replaced with a new object each time _AsignaDetalle or _AsignaDetalleSustituto runs, so it
    ''' always describes the product currently being assigned. Its "SI" flags decide which inventory
    ''' attributes narrow the stock search and which attributes are copied into assignment records.
    ''' The document loops set it to Nothing when they finish.
    ''' </summary>
    Private _CriterioSurtido As CriterioSurtido_Class

    ''' <summary>
    ''' For single-document work this holds one document ID. AsignaLote and DesAsignaLote instead
    ''' read it as a comma-separated list that _ListaDocumentosSalidaSql parses. Both
    ''' _DesAsignaDocumento overloads overwrite it row by row, so after they run it holds the keys
    ''' of the last line processed.
    ''' </summary>
    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Long
    Private _IDSubdetalleSalida As Long
    Private _IDUsuario As String
    ''' <summary>
    ''' Quantity still to reserve in the current pass. _AsignaDetalle sets it to required minus
    ''' assigned, and _AsignaDetalleDetalladoSustituto sets it to the substitute's requirement.
    ''' _AfectaInvBod lowers it row by row and stops walking rows once it reaches zero.
    ''' </summary>
    Private _CantidadPorAsignar As Double
    ''' <summary>
    ''' Quantity reserved in the current pass only. It is zeroed at the start of each detailed
    ''' assignment, increased by _AfectaInvBod, and then added to the line's stored assigned
    ''' quantity by _AfectaDetalleSalida.
    ''' </summary>
    Private _CantidadAsignada As Double
    ''' <summary>
    ''' Running total for one line, used only by the full-document loops to decide whether the line
    ''' is covered. It starts from the line's earlier assignment, and _AfectaInvBod adds to it in
    ''' the units of whichever product was assigned. _AsignaSustitutos then swaps substitute units
    ''' for original units.
    ''' </summary>
    Private _CantidadAsignadaTotal As Double
    ''' <summary>
    ''' Required quantity of the current line, captured before any substitute reduces it. It is
    ''' compared with _CantidadAsignadaTotal to count fully covered lines.
    ''' </summary>
    Private _CantidadRequeridaTotal As Double
    Private _IDCompania As Long
    Private _IDBodega As Long

    ''' <summary>
    ''' IDBodega and IDCompania are read only by _AsignaLote, to load the warehouse settings and to
    ''' filter the script. Document assignment takes warehouse and company from the loaded document
    ''' instead.
    ''' </summary>
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property

    ''' <summary>
    ''' Holds one document ID for the document and line methods, or a list such as 'A1', 'B2', 15
    ''' for the lot methods.
    ''' </summary>
    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal value As String)
            _IDDocumentoSalida = value
        End Set
    End Property

    Public Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal value As Long)
            _IDDetalleSalida = value
        End Set
    End Property

    ''' <summary>
    ''' Together with IDDocumentoSalida and IDDetalleSalida, this key selects the single line that
    ''' DesAsignaDetalleSalida releases.
    ''' </summary>
    Public Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubdetalleSalida
        End Get
        Set(ByVal value As Long)
            _IDSubdetalleSalida = value
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    ''' <summary>
    ''' Derives the line's assignment state from its stored quantities and saves it. Nothing
    ''' assigned gives 4, part of the requirement gives 3, and exactly the requirement gives 2. For
    ''' example, required 10 with 6 assigned gives 3. If the assigned quantity exceeds the
    ''' requirement, no branch matches, so the earlier state is kept but the line is still saved.
    ''' </summary>
    Private Sub _ActualizaEstadoAsignacion(ByRef DetalleSalida As LORSANIX.DetalleSalida_Class)
        If DetalleSalida.CantidadAsignada = 0 Then
            DetalleSalida.IDEstadoAsignacion = 4
        ElseIf DetalleSalida.CantidadRequerida > DetalleSalida.CantidadAsignada Then
            DetalleSalida.IDEstadoAsignacion = 3
        ElseIf DetalleSalida.CantidadRequerida = DetalleSalida.CantidadAsignada Then
            DetalleSalida.IDEstadoAsignacion = 2
        End If

        ' The save runs in every case, so quantity changes made earlier on this object are
        ' persisted here too. A failed save copies its error into this class.
        DetalleSalida.Modifica()
        If DetalleSalida.Err Then
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Used on a substitute line after assignment: the requirement is cut to what was actually
    ''' reserved, and the line is marked with state 2. For example, a substitute line created for 36
    ''' units that received 30 ends up with required 30 and assigned 30.
    ''' </summary>
    Private Sub _ActualizaDetalleSalida(ByRef DetalleSalidaNvo As LORSANIX.DetalleSalida_Class)

        DetalleSalidaNvo.CantidadRequerida = DetalleSalidaNvo.CantidadAsignada
        DetalleSalidaNvo.IDEstadoAsignacion = 2

        DetalleSalidaNvo.Modifica()
        If DetalleSalidaNvo.Err Then
            _Err = DetalleSalidaNvo.Err
            _ErrorStr = DetalleSalidaNvo.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Removes a substitute line that received no stock, so no empty subdetail remains under the
    ''' original line.
    ''' </summary>
    Private Sub _EliminaDetalleSalida(ByRef DetalleSalidaNvo As LORSANIX.DetalleSalida_Class)
        DetalleSalidaNvo.Elimina()
        If DetalleSalidaNvo.Err Then
            _Err = DetalleSalidaNvo.Err
            _ErrorStr = DetalleSalidaNvo.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Builds a substitute subdetail under the same document and line number as the original.
    ''' CantidadRequerida is already in substitute units, and quality state is copied from the
    ''' original. The new subdetail number is one above the current highest, so subdetails 1 and 2
    ''' lead to a new subdetail 3.
    ''' </summary>
    Private Sub _CreaDetalleSalida(ByRef DetalleSalidaNvo As LORSANIX.DetalleSalida_Class, ByVal DetalleSalida As LORSANIX.DetalleSalida_Class, ByVal CantidadRequerida As Double, ByVal IDCompania As Long, ByVal IDProducto As String)
        Dim SubDetalleMax As Long

        DetalleSalidaNvo.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida
        DetalleSalidaNvo.IDDetalleSalida = DetalleSalida.IDDetalleSalida
        ' The document and line keys are set on this same object just before maxSubDetalle is
        ' read. If that read fails, nothing is inserted and its error is copied.
        SubDetalleMax = DetalleSalidaNvo.maxSubDetalle
        If Not DetalleSalidaNvo.Err Then
            DetalleSalidaNvo.IDSubDetalleSalida = SubDetalleMax + 1
            DetalleSalidaNvo.IDCompania = IDCompania
            DetalleSalidaNvo.IDProducto = IDProducto
            DetalleSalidaNvo.IDEstadoCalidad = DetalleSalida.IDEstadoCalidad
            ' Every substitute line gets origin 5, unlike the lines it derives from.
            DetalleSalidaNvo.IDProcedencia = 5
            DetalleSalidaNvo.CantidadRequerida = CantidadRequerida

            DetalleSalidaNvo.Agrega()
            If DetalleSalidaNvo.Err Then
                _Err = DetalleSalidaNvo.Err
                _ErrorStr = DetalleSalidaNvo.ErrorStr
                Exit Sub
            End If
        Else
            _Err = DetalleSalidaNvo.Err
            _ErrorStr = DetalleSalidaNvo.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' CantidadSustituida is in original units. When it covers the whole requirement, the line
    ''' keeps its quantity and gets cancellation reason 1. When it covers part, the requirement
    ''' drops by that amount: required 10 with 6 substituted leaves 4. A larger value changes
    ''' nothing except that the line is saved again.
    ''' </summary>
    Private Sub _AjustaDetalleOriginal(ByRef DetalleSalida As LORSANIX.DetalleSalida_Class, ByVal CantidadSustituida As Double)

        If CantidadSustituida = DetalleSalida.CantidadRequerida Then
            DetalleSalida.IDMotivoCancelacion = 1
        ElseIf CantidadSustituida < DetalleSalida.CantidadRequerida Then
            DetalleSalida.CantidadRequerida = DetalleSalida.CantidadRequerida - CantidadSustituida
        End If

        DetalleSalida.Modifica()
        If DetalleSalida.Err Then
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Writes the link between an original subdetail and its substitute, together with both
    ''' conversion factors, so an assignment in substitute units can be traced back to the line it
    ''' serves. The insert runs on the caller's transaction command.
    ''' </summary>
    Private Sub _RegistraDetalleAsignacion(ByVal _DetalleSalidaOriginal As LORSANIX.DetalleSalida_Class, ByVal _DetalleSalidaSustituto As LORSANIX.DetalleSalida_Class, ByVal _FactorSustitucionA As Integer, ByVal _FactorSustitucionB As Integer, _
                                           ByVal _TransaccionDB As Object)
        Dim _DetalleAsignacionSustituto As New LORSANIX.DetalleAsignacionSustituto_Class

        _DetalleAsignacionSustituto.IDDocumentoSalidaOriginal = _DetalleSalidaOriginal.IDDocumentoSalida
        _DetalleAsignacionSustituto.IDDetalleSalidaOriginal = _DetalleSalidaOriginal.IDDetalleSalida
        _DetalleAsignacionSustituto.IDSubDetalleSalidaOriginal = _DetalleSalidaOriginal.IDSubDetalleSalida

        _DetalleAsignacionSustituto.IDDocumentoSalidaSustituto = _DetalleSalidaSustituto.IDDocumentoSalida
        _DetalleAsignacionSustituto.IDDetalleSalidaSustituto = _DetalleSalidaSustituto.IDDetalleSalida
        _DetalleAsignacionSustituto.IDSubDetalleSalidaSustituto = _DetalleSalidaSustituto.IDSubDetalleSalida

        _DetalleAsignacionSustituto.FactorSustitucionA = _FactorSustitucionA
        _DetalleAsignacionSustituto.FactorSustitucionB = _FactorSustitucionB

        ' Binding to the transaction's command makes the link commit or roll back with the
        ' substitute line it describes.
        _DetalleAsignacionSustituto.Comando = _TransaccionDB.Cmd

        _DetalleAsignacionSustituto.Agrega()
        If _DetalleAsignacionSustituto.Err Then
            _Err = _DetalleAsignacionSustituto.Err
            _ErrorStr = _DetalleAsignacionSustituto.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Adds this pass's reserved quantity to the line's stored assigned quantity and saves it. With
    ''' _CantidadAsignada at zero, the line is saved unchanged. The class error state is taken from
    ''' this save whether the save failed or not.
    ''' </summary>
    Private Sub _AfectaDetalleSalida(ByRef DetalleSalida As LORSANIX.DetalleSalida_Class, ByRef TransaccionDB As Object)
        DetalleSalida.CantidadAsignada = DetalleSalida.CantidadAsignada + _CantidadAsignada
        DetalleSalida.Modifica()

        _Err = DetalleSalida.Err
        _ErrorStr = DetalleSalida.ErrorStr
    End Sub

    ''' <summary>
    ''' Writes one assignment record for each inventory row that _AfectaInvBod reserved from. The
    ''' record keeps the location and attributes needed to give the stock back in
    ''' _DesAsignaInventario. Its sequence number continues from the highest existing record of the
    ''' same subdetail: records 1, 2 and 3 lead to 4, and no records lead to 1.
    ''' </summary>
    Private Sub _AfectaDetAsigExis(ByVal InventarioBodega As InventarioBodega_Class, ByVal CantidadAsignada As Double, ByRef DetalleSalida As DetalleSalida_Class, ByRef TransaccionDB As Object)
        'Registra la asignación del producto al detalle requerido
        Dim dsDetalleAsignaExistencia As DataSet
        Dim dtDetalleAsignaExistencia As DataTable
        Dim DetalleAsignaExistencia As New DetalleAsignaExistencia_Class

        ' The lookup and the insert both run on the transaction, so numbering sees records added
        ' earlier in the same transaction.
        DetalleAsignaExistencia.Comando = TransaccionDB.cmd
        DetalleAsignaExistencia.IDDocumentoSalida = _DocumentoSalida.IDDocumentoSalida
        DetalleAsignaExistencia.IDDetalleSalida = DetalleSalida.IDDetalleSalida
        DetalleAsignaExistencia.IDSubDetalleSalida = DetalleSalida.IDSubDetalleSalida
        ' Sorting by the sequence column in descending order puts the highest existing number in
        ' row 0.
        DetalleAsignaExistencia.CampoOrdena = "IDDetalleAsignaExistencia"
        DetalleAsignaExistencia.TipoOrdena = "DESC"
        dsDetalleAsignaExistencia = DetalleAsignaExistencia.SeleccionaBuscaGeneral
        If Not DetalleAsignaExistencia.Err Then
            dtDetalleAsignaExistencia = dsDetalleAsignaExistencia.Tables(0)

            If dtDetalleAsignaExistencia.Rows.Count > 0 Then
                DetalleAsignaExistencia.IDDetalleAsignaExistencia = CType(dtDetalleAsignaExistencia.Rows(0)("IDDetalleAsignaExistencia"), Long)
                DetalleAsignaExistencia.IDDetalleAsignaExistencia += 1
            Else
                DetalleAsignaExistencia.IDDetalleAsignaExistencia = 1
            End If
            DetalleAsignaExistencia.IDBodega = InventarioBodega.IDBodega
            DetalleAsignaExistencia.IDCompania = InventarioBodega.IDCompania
            DetalleAsignaExistencia.IDProducto = InventarioBodega.IDProducto
            DetalleAsignaExistencia.IDEstadoCalidad = InventarioBodega.IDEstadoCalidad
            ' Container type, lot and packing attributes are stored only where the product's
            ' criteria use them, matching the filters _GeneraCondicionAsignacion applied to the
            ' search.
            If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
                DetalleAsignaExistencia.IDTipoContenedor = InventarioBodega.IDTipoContenedor
            End If
            ' The lot comes from the inventory row only when criteria use lots of type
            ' LoteInterno. Otherwise the line's own lot and lot type are copied as they are.
            If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
                DetalleAsignaExistencia.Lote = InventarioBodega.LoteInterno
                DetalleAsignaExistencia.IDTipoLote = _CriterioSurtido.IDTipoLote
            Else
                DetalleAsignaExistencia.Lote = DetalleSalida.Lote
                DetalleAsignaExistencia.IDTipoLote = DetalleSalida.IDTipoLote
            End If
            If _CriterioSurtido.AplicaArmado = "SI" Then
                DetalleAsignaExistencia.UnidadXCaja = InventarioBodega.UnidadXCaja
                DetalleAsignaExistencia.CajaXConjunto = InventarioBodega.CajaXConjunto
            End If
            ' CantidadAsignada here is the slice taken from this one inventory row, not the line
            ' total.
            DetalleAsignaExistencia.CantidadAsignada = CantidadAsignada
            DetalleAsignaExistencia.Agrega()
            ' The insert's outcome becomes the error state, which _AfectaInvBod checks before it
            ' updates its counters.
            _Err = DetalleAsignaExistencia.Err
            _ErrorStr = DetalleAsignaExistencia.ErrorStr

        Else
            ' A failed lookup reports the document, line and subdetail keys, so the failing record
            ' can be found.
            _Err = True
            _ErrorStr = "Ocurrio un error al afectar el DetalleAsignaExistencia para el documento, detallesalida, subdetallesalida"
            _ErrorStr &= DetalleSalida.IDDocumentoSalida & "," & DetalleSalida.IDDetalleSalida.ToString
            _ErrorStr &= "," & DetalleSalida.IDSubDetalleSalida.ToString
        End If
        DetalleAsignaExistencia = Nothing
        If Not dsDetalleAsignaExistencia Is Nothing Then
            dsDetalleAsignaExistencia.Dispose()
            dsDetalleAsignaExistencia = Nothing
        End If

        If Not dtDetalleAsignaExistencia Is Nothing Then
            dtDetalleAsignaExistencia.Dispose()
            dtDetalleAsignaExistencia = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Walks the stock rows that match the conditions already set on InventarioBodega and reserves
    ''' from each in the order returned. Each row gives the smaller of its free quantity and what is
    ''' left. For example, 10 outstanding against rows with 4 and 8 free takes 4, then 6, and then
    ''' stops. The loop ends when rows run out, nothing is outstanding, or an error is recorded.
    ''' </summary>
    Private Sub _AfectaInvBod(ByRef InventarioBodega As LORSANIX.InventarioBodega_Class, ByRef DetalleSalida As LORSANIX.DetalleSalida_Class, ByRef TransaccionDB As Object)
        'Asigna la existencia del producto requerido en el producto
        Dim dsInventarioBodega As DataSet
        Dim dtInventarioBodega As DataTable
        Dim rwInventarioBodega As DataRow
        Dim ContadorTabla As Integer
        Dim cuenta As Integer
        Dim DisponibleLote As Double
        Dim CantidadAsignada As Double
        Dim InvBod As New LORSANIX.InventarioBodega_Class

        ' DetalleDisponibleGeneral works from the filters set by _GeneraCondicionAsignacion, so
        ' that call must come first.
        dsInventarioBodega = InventarioBodega.DetalleDisponibleGeneral
        If Not InventarioBodega.Err Then
            dtInventarioBodega = dsInventarioBodega.Tables(0)
            cuenta = dtInventarioBodega.Rows.Count
            If cuenta > 0 Then
                ContadorTabla = 0
                ' One InventarioBodega object is reused for every row. Each field it needs is
                ' reassigned from the row before saving.
                InvBod.Comando = TransaccionDB.Cmd
                Do While ContadorTabla < cuenta And _CantidadPorAsignar > 0 And Not Err
                    rwInventarioBodega = dtInventarioBodega.Rows(ContadorTabla)
                    ' Free quantity is stock on hand minus stock already reserved. Rows with
                    ' nothing free are skipped, but the counter still advances.
                    DisponibleLote = CType(rwInventarioBodega("Inventario") - rwInventarioBodega("Asignado"), Double)
                    If DisponibleLote > 0 Then
                        If DisponibleLote > _CantidadPorAsignar Then
                            CantidadAsignada = _CantidadPorAsignar
                        Else
                            CantidadAsignada = DisponibleLote
                        End If

                        InvBod.IDBodega = CType(rwInventarioBodega("IDBodega"), Integer)
                        InvBod.IDCompania = CType(rwInventarioBodega("IDCompania"), Integer)
                        InvBod.IDProducto = CType(rwInventarioBodega("IDProducto"), String)
                        InvBod.IDTipoContenedor = CType(rwInventarioBodega("IDTipoContenedor"), Integer)
                        InvBod.IDEstadoCalidad = CType(rwInventarioBodega("IDEstadoCalidad"), String)
                        InvBod.LoteInterno = CType(rwInventarioBodega("LoteInterno"), String)
                        InvBod.UnidadXCaja = CType(rwInventarioBodega("UnidadXCaja"), Double)
                        InvBod.CajaXConjunto = CType(rwInventarioBodega("CajaXConjunto"), Integer)
                        InvBod.Inventario = CType(rwInventarioBodega("Inventario"), Double)
                        ' Asignado carries only this row's slice. _DesAsignaInventario passes a
                        ' negated slice to the same kind of save when stock is released.
                        InvBod.Asignado = CantidadAsignada

                        InvBod.Modifica(InventarioBodega_Class.TipoModificacion.Asignado)
                        If InvBod.Err Then
                            _Err = InvBod.Err
                            _ErrorStr = InvBod.ErrorStr
                        Else
                            ' The assignment record is written only after the inventory save
                            ' succeeds.
                            _AfectaDetAsigExis(InvBod, CantidadAsignada, DetalleSalida, TransaccionDB)
                            If Not Err Then
                                ' The three counters move only when both writes succeed, so a
                                ' failed row leaves the outstanding amount as it was.
                                ' _CantidadAsignada feeds _AfectaDetalleSalida, and
                                ' _CantidadAsignadaTotal feeds the full-line check.
                                _CantidadPorAsignar -= CantidadAsignada
                                'Aumenta la cantidad asignada para la requerida general del producto
                                _CantidadAsignada += CantidadAsignada
                                _CantidadAsignadaTotal += CantidadAsignada
                            End If
                        End If

                    End If
                    ContadorTabla += 1
                Loop
            Else
                ' An empty result and a failed query produce the same message.
                _Err = True
                _ErrorStr = " No existen detalles de salida por asignar"
            End If
        Else
            _Err = True
            _ErrorStr = " No existen detalles de salida por asignar"
        End If
        InvBod = Nothing
        If Not dsInventarioBodega Is Nothing Then
            dsInventarioBodega.Dispose()
            dsInventarioBodega = Nothing
        End If
        If Not dtInventarioBodega Is Nothing Then
            dtInventarioBodega.Dispose()
            dtInventarioBodega = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns a line into inventory search filters. Warehouse and company come from the loaded
    ''' document, and product and quality state come from the line. Container type, lot and packing
    ''' are added only when the criteria say "SI", and lot filtering also requires lot type
    ''' LoteInterno. Filters not set here stay at whatever the new InventarioBodega object holds.
    ''' </summary>
    Private Sub _GeneraCondicionAsignacion(ByRef InventarioBodega As LORSANIX.InventarioBodega_Class, ByRef DetalleSalida As LORSANIX.DetalleSalida_Class, ByRef TransaccionDB As Object)
        'Asigna las condiciones de inventario
        InventarioBodega.IDBodega = _DocumentoSalida.IDBodega
        InventarioBodega.IDCompania = _DocumentoSalida.IDCompania
        InventarioBodega.IDProducto = DetalleSalida.IDProducto
        InventarioBodega.IDEstadoCalidad = DetalleSalida.IDEstadoCalidad

        'Si la cadena requiere cubicación por tipo contenedor lo aplica
        If _CriterioSurtido.AplicaTipoContenedor = "SI" Then
            InventarioBodega.IDTipoContenedor = DetalleSalida.IDTipoContenedor
        End If

        'Si la cadena requiere cubicación por lote lo aplica
        If _CriterioSurtido.AplicaLote = "SI" And _CriterioSurtido.IDTipoLote = "LoteInterno" Then
            InventarioBodega.LoteInterno = DetalleSalida.Lote
        End If

        'Si la cadena requiere cubicación para armado de espacios lo aplica
        If _CriterioSurtido.AplicaArmado = "SI" Then
            InventarioBodega.UnidadXCaja = DetalleSalida.UnidadXCaja
            InventarioBodega.CajaXConjunto = DetalleSalida.CajaXConjunto
        End If
    End Sub

    ''' <summary>
    ''' Assigns stock to a substitute subdetail and cuts its required quantity to what can be taken
    ''' before assigning. When neither the full requirement nor a 1:1 factor applies and A is 1, the
    ''' available quantity is rounded down to a whole multiple of B.
    ''' </summary>
    Private Sub _AsignaDetalleDetalladoSustituto(ByRef DetalleSalida As LORSANIX.DetalleSalida_Class, ByVal FactorConversionA As Integer, ByVal FactorConversionB As Integer, ByRef TransaccionDB As Object)
        'Asigna la existencia del producto requerido en el detalle de inventario recolectado
        Dim InvBod As New InventarioBodega_Class
        Dim CantidadDisponible As Double
        Dim CantidadSustituto As Double
        Dim CantidadFactor As Double

        ' Reset for each substitute pass, so _AfectaDetalleSalida adds only what this substitute
        ' received.
        _CantidadAsignada = 0

        InvBod.Comando = TransaccionDB.cmd
        _GeneraCondicionAsignacion(InvBod, DetalleSalida, TransaccionDB)
        ' DisponibleGeneral reads total free stock under the filters just set. Zero or less skips
        ' the substitute entirely, so its line keeps nothing assigned and _AsignaSustitutos
        ' removes it.
        CantidadDisponible = InvBod.DisponibleGeneral
        If CantidadDisponible > 0 Then
            ' When free stock exceeds the requirement, the full requirement is taken whatever the
            ' factors are.
            If CantidadDisponible > DetalleSalida.CantidadRequerida Then
                CantidadSustituto = DetalleSalida.CantidadRequerida
            ElseIf FactorConversionA = 1 And FactorConversionB = 1 Then
                CantidadSustituto = CantidadDisponible
            Else
                ' Example: with B = 6 and 20 available, Fix(20 / 6) = 3 gives 18, which keeps
                ' assigned / B a whole number of original units. With A other than 1, each
                ' substitute unit is already whole, so all that is available is used. With B, less
                ' than one multiple available gives 0, and nothing is assigned.
                If FactorConversionA = 1 Then
                    CantidadFactor = Fix(CantidadDisponible / FactorConversionB)
                    CantidadSustituto = FactorConversionB * CantidadFactor
                Else
                    CantidadSustituto = CantidadDisponible
                End If
            End If

            ' The requirement is cut to the amount that can be taken and saved before reserving,
            ' so the stored line and the reservation target agree. For example, 60 required with
            ' 40 free and B = 6 becomes 36.
            If CantidadSustituto > 0 AndAlso CantidadSustituto <> DetalleSalida.CantidadRequerida Then
                DetalleSalida.CantidadRequerida = CantidadSustituto
                DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.CantidadRequerida)
                If DetalleSalida.Err Then
                    _Err = DetalleSalida.Err
                    _ErrorStr = DetalleSalida.ErrorStr
                End If
            End If


            ' Only an amount above zero reaches inventory. A result of zero leaves the line
            ' unassigned.
            If CantidadSustituto > 0 And Not Err Then
                ' The target is set here rather than in _AsignaDetalleSustituto, because the
                ' requirement may have just been reduced.
                _CantidadPorAsignar = DetalleSalida.CantidadRequerida
                _AfectaInvBod(InvBod, DetalleSalida, TransaccionDB)
                If Not _Err Then
                    _AfectaDetalleSalida(DetalleSalida, TransaccionDB)
                End If
            End If

        End If

        InvBod = Nothing
    End Sub

    ''' <summary>
    ''' Loads picking criteria for the substitute product, replacing those of the original, and then
    ''' runs the detailed substitute assignment. Missing criteria stop this substitute with an error
    ''' naming the product.
    ''' </summary>
    Private Sub _AsignaDetalleSustituto(ByRef DetalleSalida As DetalleSalida_Class, ByVal FactorConversionA As Integer, ByVal FactorConversionB As Integer, ByRef TransaccionDB As Object)
        _CriterioSurtido = New CriterioSurtido_Class()

        ' Binding the line to the transaction makes the requirement change and the assignment save
        ' join the same transaction as the rest of the line.
        DetalleSalida.Comando = TransaccionDB.cmd

        _CriterioSurtido.IDCompania = _DocumentoSalida.IDCompania
        _CriterioSurtido.IDProducto = DetalleSalida.IDProducto
        _CriterioSurtido.SeleccionaProceso()
        If Not _CriterioSurtido.Err Then
            _AsignaDetalleDetalladoSustituto(DetalleSalida, FactorConversionA, FactorConversionB, TransaccionDB)
        Else
            _Err = True
            _ErrorStr = "No existen criterios de surtido para el producto " & DetalleSalida.IDProducto
        End If
    End Sub

    ''' <summary>
    ''' Fallback lookup used when no substitutes are defined for the document's own destination. The
    ''' destination is resolved to its chain, and substitutes are searched first by the chain ID and
    ''' then by the fiscal address ID. IDDestino on the passed object is overwritten along the way.
    ''' If the chain lookup fails, Nothing is returned and no error is set.
    ''' </summary>
    Private Function _SustitutosCadenaDestino(ByRef ProductoSustituto As LORSANIX.ProductoSustituto_Class) As DataTable
        Dim CadenaDireccionFiscal As New CadenaDireccionFiscal_Class
        Dim dsSustitutos As DataSet
        Dim dtSustitutos As DataTable

        CadenaDireccionFiscal.IDDestino = ProductoSustituto.IDDestino
        CadenaDireccionFiscal.SeleccionaProceso()
        If Not CadenaDireccionFiscal.Err Then
            ' Reusing IDDestino as the search key lets the same query run against the chain
            ' instead of the destination.
            ProductoSustituto.IDDestino = CadenaDireccionFiscal.IDCadena
            dsSustitutos = ProductoSustituto.Selecciona(ProductoSustituto_Class.TipoConsulta.AsignaExistencias)
            If Not ProductoSustituto.Err Then
                dtSustitutos = dsSustitutos.Tables(0)
                ' The fiscal address is tried only when the chain itself has no substitutes.
                If dtSustitutos.Rows.Count <= 0 Then
                    ProductoSustituto.IDDestino = CadenaDireccionFiscal.IDDireccionFiscal
                    dsSustitutos = ProductoSustituto.Selecciona(ProductoSustituto_Class.TipoConsulta.AsignaExistencias)
                    If Not ProductoSustituto.Err Then
                        dtSustitutos = dsSustitutos.Tables(0)
                    Else
                        _Err = ProductoSustituto.Err
                        _ErrorStr = ProductoSustituto.ErrorStr
                    End If
                End If
            Else
                _Err = ProductoSustituto.Err
                _ErrorStr = ProductoSustituto.ErrorStr
            End If
        End If


        If Not dsSustitutos Is Nothing Then
            dsSustitutos.Dispose()
            dsSustitutos = Nothing
        End If

        CadenaDireccionFiscal = Nothing

        ' Callers check for Nothing before reading rows, because this path can return without a
        ' table.
        Return dtSustitutos
    End Function

    ''' <summary>
    ''' Fills the outstanding part of an original line with substitute products, in the order the
    ''' rows are returned. For each row it converts the pending quantity into substitute units,
    ''' creates a subdetail, assigns stock, reloads the subdetail, and then deletes it or finalises
    ''' it and records the link. The assigned amount is converted back to original units to reduce
    ''' the pending amount. Afterwards the original line's requirement is reduced, or the line is
    ''' cancelled, for the total covered.
    ''' </summary>
    Private Sub _AsignaSustitutos(ByRef DetalleSalida As LORSANIX.DetalleSalida_Class, ByRef TransaccionDB As Object)

        Dim DetalleSalidaNvo As New DetalleSalida_Class
        Dim CantidadAsignadaTotal As Double
        Dim CantidadPendiente As Double
        Dim CantidadAsignadaDetallada As Double
        Dim CantidadRequerimiento As Double
        Dim ProductoSustituto As New LORSANIX.ProductoSustituto_Class
        Dim dsSustitutos As DataSet
        Dim dtSustitutos As DataTable
        Dim rwSustitutos As DataRow
        Dim TotalSustitutos As Integer
        Dim ContadorSustitutos As Integer

        CantidadAsignadaTotal = 0

        ' The first search uses the document's destination. An empty result falls back to
        ' _SustitutosCadenaDestino.
        ProductoSustituto.IDDestino = _DocumentoSalida.IDDestino
        ProductoSustituto.IDCompania = DetalleSalida.IDCompania
        ProductoSustituto.IDProductoBase = DetalleSalida.IDProducto

        dsSustitutos = ProductoSustituto.Selecciona(ProductoSustituto_Class.TipoConsulta.AsignaExistencias)
        If Not ProductoSustituto.Err Then
            dtSustitutos = dsSustitutos.Tables(0)
            If dtSustitutos.Rows.Count <= 0 Then
                dtSustitutos = _SustitutosCadenaDestino(ProductoSustituto)
            End If
            ' A failed fallback lookup has set the error, so no substitute is attempted.
            If Not _Err Then
                If Not dtSustitutos Is Nothing Then
                    If dtSustitutos.Rows.Count > 0 Then
                        ' Pending is measured in original units. For example, required 10 with 4
                        ' already assigned gives 6.
                        CantidadPendiente = DetalleSalida.CantidadRequerida - DetalleSalida.CantidadAsignada

                        TotalSustitutos = dtSustitutos.Rows.Count
                        ContadorSustitutos = 0
                        DetalleSalidaNvo.Comando = TransaccionDB.cmd

                        Do While ContadorSustitutos < TotalSustitutos And CantidadPendiente > 0 And Not Err
                            rwSustitutos = dtSustitutos.Rows(ContadorSustitutos)

                            CantidadAsignadaDetallada = 0
                            CantidadRequerimiento = 0

                            ' Pending is converted into substitute units. A 1:1 pair keeps it.
                            ' When A is 1, it is multiplied by B: pending 10 with B = 6 needs 60.
                            ' Otherwise it is divided by A and truncated, and B is not used:
                            ' pending 10 with A = 3 needs 3.
                            If rwSustitutos("FactorSustitucionA") = 1 And rwSustitutos("FactorSustitucionB") = 1 Then
                                CantidadRequerimiento = CantidadPendiente
                            ElseIf rwSustitutos("FactorSustitucionA") = 1 Then
                                CantidadRequerimiento = Fix(CantidadPendiente * rwSustitutos("FactorSustitucionB"))
                            Else
                                CantidadRequerimiento = Fix(CantidadPendiente / rwSustitutos("FactorSustitucionA"))
                            End If

                            ' A conversion that truncates to zero skips the row. For example,
                            ' pending 2 with A = 3 gives Fix(0.67) = 0.
                            If CantidadRequerimiento > 0 Then
                                ' A new object is created per row, so nothing from the previous
                                ' substitute line carries over.
                                DetalleSalidaNvo = New DetalleSalida_Class
                                DetalleSalidaNvo.Comando = TransaccionDB.cmd
                                ' IDCompania and the product come from the substitute row. The
                                ' keys and quality state come from the original line.
                                _CreaDetalleSalida(DetalleSalidaNvo, DetalleSalida, CantidadRequerimiento, rwSustitutos("IDCompania"), rwSustitutos("IDProductoSustituto"))
                                If Not Err Then
                                    ' DetalleSalidaNvo is a new object for every substitute.
                                    ' _CreaDetalleSalida sets its keys and a fresh subdetail
                                    ' number each time.
                                    _AsignaDetalleSustituto(DetalleSalidaNvo, rwSustitutos("FactorSustitucionA"), rwSustitutos("FactorSustitucionB"), TransaccionDB)

                                    If Not Err Then
                                        'Actualiza la cantidad asignada y requerida del detalle original
                                        DetalleSalidaNvo.SeleccionaProceso()

                                        ' The reload reads the assigned quantity as
                                        ' _AfectaDetalleSalida saved it, rather than relying on
                                        ' in-memory counters.
                                        If Not DetalleSalidaNvo.Err Then
                                            CantidadAsignadaDetallada = DetalleSalidaNvo.CantidadAsignada
                                            ' A substitute that received nothing is deleted, so
                                            ' its zero leaves the pending amount as it was.
                                            If CantidadAsignadaDetallada = 0 Then
                                                _EliminaDetalleSalida(DetalleSalidaNvo)
                                            ElseIf DetalleSalidaNvo.CantidadAsignada <= DetalleSalidaNvo.CantidadRequerida Then
                                                _ActualizaDetalleSalida(DetalleSalidaNvo)
                                                If Not Err Then
                                                    _RegistraDetalleAsignacion(DetalleSalida, DetalleSalidaNvo, rwSustitutos("FactorSustitucionA"), rwSustitutos("FactorSustitucionB"), TransaccionDB)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            'Actualiza la cantidad de piezas asignadas para la cantidadRequerida original
                            'Actualiza la cantidad que se les asigno producto a todos los sustitutos
                            _CantidadAsignadaTotal -= CantidadAsignadaDetallada
                            ' _AfectaInvBod added the substitute units to _CantidadAsignadaTotal,
                            ' so those are subtracted and the original-unit value is added. With B
                            ' = 6 and 36 assigned, the total falls by 36 and rises by 6, and
                            ' pending drops by 6. When nothing was assigned, these updates change
                            ' nothing.
                            If rwSustitutos("FactorSustitucionA") = 1 Then
                                CantidadAsignadaTotal += CantidadAsignadaDetallada / rwSustitutos("FactorSustitucionB")
                                CantidadPendiente -= CantidadAsignadaDetallada / rwSustitutos("FactorSustitucionB")
                                _CantidadAsignadaTotal += CantidadAsignadaDetallada / rwSustitutos("FactorSustitucionB")
                            Else
                                ' When A is not 1, each substitute unit counts as A original
                                ' units. For example, 3 units with A = 3 cover 9.
                                CantidadAsignadaTotal += CantidadAsignadaDetallada * rwSustitutos("FactorSustitucionA")
                                CantidadPendiente -= CantidadAsignadaDetallada * rwSustitutos("FactorSustitucionA")
                                _CantidadAsignadaTotal += CantidadAsignadaDetallada * rwSustitutos("FactorSustitucionA")
                            End If

                            ContadorSustitutos += 1
                        Loop

                        ' The original line changes only when substitutes covered something, and
                        ' it receives the sum over all substitutes in original units.
                        If CantidadAsignadaTotal > 0 Then
                            _AjustaDetalleOriginal(DetalleSalida, CantidadAsignadaTotal)
                        End If
                    End If
                End If
            End If
        Else
            _Err = ProductoSustituto.Err
            _ErrorStr = ProductoSustituto.ErrorStr
        End If
        DetalleSalidaNvo = Nothing
        ProductoSustituto = Nothing
        If Not dsSustitutos Is Nothing Then
            dsSustitutos.Dispose()
            dsSustitutos = Nothing
        End If
        If Not dtSustitutos Is Nothing Then
            dtSustitutos.Dispose()
            dtSustitutos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reserves stock for an original line. Free stock above zero runs the row walk and then adds
    ''' the result to the line. With no free stock, the line is still saved through
    ''' _AfectaDetalleSalida with nothing added, which also sets the error state from that save.
    ''' </summary>
    Private Sub _AsignaDetalleDetallado(ByRef DetalleSalida As LORSANIX.DetalleSalida_Class, ByRef TransaccionDB As Object)
        'Asigna la existencia del producto requerido en el detalle de inventario recolectado
        Dim InvBod As New InventarioBodega_Class
        Dim CantidadDisponible As Double

        ' Zeroed so that the addition to the line reflects only this call.
        _CantidadAsignada = 0

        InvBod.Comando = TransaccionDB.cmd

        ' The search filters must be set before DisponibleGeneral or DetalleDisponibleGeneral is
        ' read.
        _GeneraCondicionAsignacion(InvBod, DetalleSalida, TransaccionDB)

        CantidadDisponible = InvBod.DisponibleGeneral
        If CantidadDisponible > 0 Then
            'Inicia asignación de inventario realizando las afectaciones necesarias
            _AfectaInvBod(InvBod, DetalleSalida, TransaccionDB)
            If Not _Err Then
                'Asigna la cantidad asignada a la existencia general en la recepción
                _AfectaDetalleSalida(DetalleSalida, TransaccionDB)
            End If
        Else
            _AfectaDetalleSalida(DetalleSalida, TransaccionDB)
        End If

        InvBod = Nothing
    End Sub

    ''' <summary>
    ''' Entry for one original line. It sets the outstanding target, loads the product's picking
    ''' criteria for the document's company, and runs the detailed assignment. For example, required
    ''' 10 with 4 already assigned sets the target to 6. Missing criteria record an error naming the
    ''' product, and nothing is reserved.
    ''' </summary>
    Private Sub _AsignaDetalle(ByRef DetalleSalida As LORSANIX.DetalleSalida_Class, ByRef TransaccionDB As Object)

        _CriterioSurtido = New CriterioSurtido_Class()
        ' The line's saves run on the caller's transaction from here on.
        DetalleSalida.Comando = TransaccionDB.cmd
        _CantidadPorAsignar = DetalleSalida.CantidadRequerida - DetalleSalida.CantidadAsignada
        _CriterioSurtido.IDCompania = _DocumentoSalida.IDCompania
        _CriterioSurtido.IDProducto = DetalleSalida.IDProducto
        _CriterioSurtido.SeleccionaProceso()
        If Not _CriterioSurtido.Err Then
            _AsignaDetalleDetallado(DetalleSalida, TransaccionDB)
        Else
            _Err = True
            _ErrorStr = "No existen criterios de surtido para el producto " & DetalleSalida.IDProducto
        End If
    End Sub

    ''' <summary>
    ''' Reads the setting that decides whether an unfilled assignment cancels lines or documents.
    ''' The setting is found through the document's company, warehouse and exit type. Only the exact
    ''' value "SI" returns True, and no row or any other value returns False. Single quotes in the
    ''' ID are doubled before the ID is placed in the query.
    ''' </summary>
    Private Function _CancelaDoctoAsignacion(ByVal _IDDocumentoSalida As String) As Boolean
        Dim _Valor As Boolean = False
        ' The query runs through its own DBNew_Class rather than the assignment transaction.
        Dim DBNew As New DBNew_Class
        Dim strSql As String = Nothing
        strSql = "select cs.CancelaDoctoAsignacion from configuracionsurtido cs"
        strSql &= " inner join DocumentoSalida ds"
        strSql &= " on cs.idcompania = ds.idcompania and cs.idbodega = ds.idbodega and cs.idtiposalida = ds.idtiposalida"
        strSql &= " where ds.IDDocumentoSalida = '" & Replace(_IDDocumentoSalida, "'", "''") & "'"

        Select Case DBNew.ObtienePrimerDato(strSql)
            Case Is = "SI"
                _Valor = True
            Case Else
                _Valor = False
        End Select
        Return _Valor
    End Function

    ''' <summary>
    ''' Used for back-order type 4. Each active line runs in its own transaction, which is kept only
    ''' when the line is fully assigned or was cancelled with reason 1 after substitutes covered it.
    ''' Any other outcome is rolled back. When the configuration allows, the line is then marked
    ''' with cancellation reason 5. Lines whose product is "DESCONTINUADO" are skipped.
    ''' </summary>
    Private Sub _AsignaDocumentoPorDetalleCompleto()
        Dim dsDetalleSalida As DataSet
        Dim dtDetalleSalida As DataTable
        Dim rwDetalleSalida As DataRow
        Dim TransaccionDB As Object
        Dim DetalleSalida As New DetalleSalida_Class
        Dim CompaniaConfig As New ConfiguracionCompania_Class

        CompaniaConfig.IDCompania = _DocumentoSalida.IDCompania
        CompaniaConfig.SeleccionaProceso()
        ' Company settings are loaded once, because AsignaSustitutos is read for every line.
        If CompaniaConfig.Err = False Then
            DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
            ' The same DetalleSalida object supplies the line list and is then reused to load each
            ' line by key.
            dsDetalleSalida = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.AsignaExistencia)
            If Not DetalleSalida.Err Then
                dtDetalleSalida = dsDetalleSalida.Tables(0)
                If dtDetalleSalida.Rows.Count > 0 Then
                    For Each rwDetalleSalida In dtDetalleSalida.Rows
                        If rwDetalleSalida("ProductoActivo") <> "DESCONTINUADO" Then
                            DetalleSalida.IDDocumentoSalida = CType(rwDetalleSalida("IDDocumentoSalida"), String)
                            DetalleSalida.IDDetalleSalida = CType(rwDetalleSalida("IDDetalleSalida"), Long)
                            DetalleSalida.IDSubDetalleSalida = CType(rwDetalleSalida("IDSubDetalleSalida"), Long)
                            ' The full line is loaded before assignment, because _AsignaDetalle
                            ' reads its quantities, product and quality state.
                            DetalleSalida.SeleccionaProceso()
                            If Not DetalleSalida.Err Then
                                ' A new transaction per line means each line's outcome is decided
                                ' on its own.
                                TransaccionDB = TipoTransaccionDB("strConnSQL")
                                _AsignaDetalle(DetalleSalida, TransaccionDB)
                                If Not Err Then
                                    ' The line is reloaded after stock is reserved, so the
                                    ' outstanding check below sees the quantity just saved.
                                    DetalleSalida.SeleccionaProceso()
                                    If Not DetalleSalida.Err Then
                                        ' Substitutes are tried only when the company setting is
                                        ' "SI" and some requirement is still open.
                                        If CompaniaConfig.AsignaSustitutos = "SI" And DetalleSalida.CantidadRequerida - DetalleSalida.CantidadAsignada > 0 Then
                                            _AsignaSustitutos(DetalleSalida, TransaccionDB)
                                        End If
                                    End If

                                    If Not _Err Then
                                        _ActualizaEstadoAsignacion(DetalleSalida)
                                    End If
                                End If

                                If Not Err Then
                                    ' Reason 1 is set by _AjustaDetalleOriginal when substitutes
                                    ' covered the whole remaining requirement.
                                    If DetalleSalida.IDMotivoCancelacion = 1 Then
                                        TransaccionDB.Commit()
                                    Else
                                        If DetalleSalida.CantidadRequerida = DetalleSalida.CantidadAsignada Then
                                            TransaccionDB.Commit()
                                        Else
                                            ' The rollback comes before the cancellation mark, so
                                            ' the reserved stock is released while the line is
                                            ' still marked.
                                            TransaccionDB.Rollback()
                                            If _CancelaDoctoAsignacion(rwDetalleSalida("IDDocumentoSalida")) = True Then
                                                DetalleSalida.IDMotivoCancelacion = 5
                                                DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.MotivoCancelacion)
                                            End If
                                        End If
                                    End If
                                Else
                                    TransaccionDB.Rollback()
                                End If
                                ' Clearing the command keeps the finished transaction from
                                ' carrying over to the next line's load.
                                DetalleSalida.Comando = Nothing

                            Else
                                _Err = DetalleSalida.Err
                                _ErrorStr = DetalleSalida.ErrorStr
                            End If
                        End If
                    Next rwDetalleSalida

                Else
                    _Err = True
                    _ErrorStr = " No existen detalles de salida por asignar"
                End If
            Else
                _Err = True
                _ErrorStr = " No existen detalles de salida por asignar"
            End If
        Else
            _Err = CompaniaConfig.Err
            _ErrorStr = CompaniaConfig.ErrorStr
        End If
        DetalleSalida = Nothing
        CompaniaConfig = Nothing
        _CriterioSurtido = Nothing
        If Not dsDetalleSalida Is Nothing Then
            dsDetalleSalida.Dispose()
            dsDetalleSalida = Nothing
        End If
        If Not dtDetalleSalida Is Nothing Then
            dtDetalleSalida.Dispose()
            dtDetalleSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Used for back-order types 2 and 3. Each active line runs in its own transaction, and
    ''' whatever was reserved is committed, even if only part of the line is covered. A failing line
    ''' is rolled back, and its error is cleared so the following lines still run. Lines whose
    ''' product is "DESCONTINUADO" are skipped.
    ''' </summary>
    Private Sub _AsignaDocumentoPorDetalle()
        Dim dsDetalleSalida As DataSet
        Dim dtDetalleSalida As DataTable
        Dim rwDetalleSalida As DataRow
        Dim TransaccionDB As Object
        Dim DetalleSalida As New DetalleSalida_Class
        Dim CompaniaConfig As New ConfiguracionCompania_Class

        CompaniaConfig.IDCompania = _DocumentoSalida.IDCompania
        CompaniaConfig.SeleccionaProceso()
        If CompaniaConfig.Err = False Then
            DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
            dsDetalleSalida = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.AsignaExistencia)
            If Not DetalleSalida.Err Then
                dtDetalleSalida = dsDetalleSalida.Tables(0)
                If dtDetalleSalida.Rows.Count > 0 Then
                    For Each rwDetalleSalida In dtDetalleSalida.Rows
                        If rwDetalleSalida("ProductoActivo") <> "DESCONTINUADO" Then
                            DetalleSalida.IDDocumentoSalida = CType(rwDetalleSalida("IDDocumentoSalida"), String)
                            DetalleSalida.IDDetalleSalida = CType(rwDetalleSalida("IDDetalleSalida"), Long)
                            DetalleSalida.IDSubDetalleSalida = CType(rwDetalleSalida("IDSubDetalleSalida"), Long)
                            DetalleSalida.SeleccionaProceso()
                            If Not DetalleSalida.Err Then
                                TransaccionDB = TipoTransaccionDB("strConnSQL")
                                _AsignaDetalle(DetalleSalida, TransaccionDB)
                                If Not Err Then
                                    DetalleSalida.SeleccionaProceso()
                                    If Not DetalleSalida.Err Then
                                        If CompaniaConfig.AsignaSustitutos = "SI" And DetalleSalida.CantidadRequerida - DetalleSalida.CantidadAsignada > 0 Then
                                            _AsignaSustitutos(DetalleSalida, TransaccionDB)
                                        End If
                                    End If

                                    If Not _Err Then
                                        _ActualizaEstadoAsignacion(DetalleSalida)
                                    End If
                                End If

                                If Not Err Then
                                    ' No completeness test here, so a partly assigned line is
                                    ' committed as it stands.
                                    TransaccionDB.Commit()
                                Else
                                    TransaccionDB.Rollback()

                                    ' Clearing the error lets the next line run, but also means
                                    ' the caller does not see this line's failure.
                                    _Err = False
                                    _ErrorStr = Nothing
                                End If
                                DetalleSalida.Comando = Nothing

                            Else
                                _Err = DetalleSalida.Err
                                _ErrorStr = DetalleSalida.ErrorStr
                            End If
                        End If
                    Next rwDetalleSalida

                Else
                    _Err = True
                    _ErrorStr = " No existen detalles de salida por asignar"
                End If
            Else
                _Err = True
                _ErrorStr = " No existen detalles de salida por asignar"
            End If
        Else
            _Err = CompaniaConfig.Err
            _ErrorStr = CompaniaConfig.ErrorStr
        End If
        DetalleSalida = Nothing
        CompaniaConfig = Nothing
        _CriterioSurtido = Nothing
        If Not dsDetalleSalida Is Nothing Then
            dsDetalleSalida.Dispose()
            dsDetalleSalida = Nothing
        End If
        If Not dtDetalleSalida Is Nothing Then
            dtDetalleSalida.Dispose()
            dtDetalleSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Used for back-order type 1. All lines share one transaction, which is committed only if
    ''' every row returned was counted as fully covered. The row count includes "DESCONTINUADO"
    ''' rows, which are skipped and so never counted. One such row therefore forces a rollback,
    ''' marks the document with cancellation reason 4 when configured, and reports an error.
    ''' </summary>
    Private Sub _AsignaDocumentoCompleto()
        Dim dsDetalleSalida As DataSet
        Dim dtDetalleSalida As DataTable
        Dim rwDetalleSalida As DataRow
        Dim cntTot As Integer
        Dim CntReg As Integer
        Dim TransaccionDB As Object
        Dim DetalleSalida As New DetalleSalida_Class
        Dim CompaniaConfig As New ConfiguracionCompania_Class
        Dim cntTotFullReg As Integer

        CompaniaConfig.IDCompania = _DocumentoSalida.IDCompania
        CompaniaConfig.SeleccionaProceso()
        If CompaniaConfig.Err = False Then
            DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
            dsDetalleSalida = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.AsignaExistencia)
            If Not DetalleSalida.Err Then
                dtDetalleSalida = dsDetalleSalida.Tables(0)
                If dtDetalleSalida.Rows.Count > 0 Then
                    cntTot = dtDetalleSalida.Rows.Count
                    CntReg = 0
                    ' One transaction for the whole document means a single uncovered line undoes
                    ' the reservations of every other line.
                    TransaccionDB = TipoTransaccionDB("strConnSQL")
                    DetalleSalida.Comando = TransaccionDB.cmd
                    ' The loop stops at the first recorded error, and the rollback after the loop
                    ' undoes the lines already processed.
                    Do While CntReg < cntTot And Not Err
                        rwDetalleSalida = dtDetalleSalida.Rows(CntReg)
                        If rwDetalleSalida("ProductoActivo") <> "DESCONTINUADO" Then
                            DetalleSalida.IDDocumentoSalida = CType(rwDetalleSalida("IDDocumentoSalida"), String)
                            DetalleSalida.IDDetalleSalida = CType(rwDetalleSalida("IDDetalleSalida"), Long)
                            DetalleSalida.IDSubDetalleSalida = CType(rwDetalleSalida("IDSubDetalleSalida"), Long)
                            DetalleSalida.SeleccionaProceso()
                            If Not DetalleSalida.Err Then
                                ' Starts from what the line already had, so stock assigned in an
                                ' earlier run counts toward the full check. _AsignaSustitutos
                                ' converts substitute assignments in this total to original
                                ' units.
                                _CantidadAsignadaTotal = IIf(DetalleSalida.CantidadAsignada = 0, 0, DetalleSalida.CantidadAsignada)
                                ' This is captured before substitutes can lower the stored
                                ' requirement, so the comparison uses the full original figure.
                                _CantidadRequeridaTotal = DetalleSalida.CantidadRequerida
                                _AsignaDetalle(DetalleSalida, TransaccionDB)
                                If Not Err Then
                                    DetalleSalida.SeleccionaProceso()
                                    If Not DetalleSalida.Err Then
                                        If CompaniaConfig.AsignaSustitutos = "SI" And DetalleSalida.CantidadRequerida - DetalleSalida.CantidadAsignada > 0 Then
                                            _AsignaSustitutos(DetalleSalida, TransaccionDB)
                                        End If

                                        If Not _Err Then
                                            _ActualizaEstadoAsignacion(DetalleSalida)
                                        End If
                                    End If
                                End If

                                ' A line counts when both totals are nonzero and equal. For
                                ' example, required 10 with 4 assigned earlier and 6 now gives 10
                                ' = 10. With a substitute at B = 6 covering those 6 instead, the
                                ' total becomes 4 + 36 − 36 + 6 = 10, which also counts.
                                If _CantidadRequeridaTotal <> 0 And _CantidadAsignadaTotal <> 0 Then
                                    If _CantidadRequeridaTotal = _CantidadAsignadaTotal Then
                                        cntTotFullReg += 1
                                    End If
                                End If

                            Else
                                _Err = DetalleSalida.Err
                                _ErrorStr = DetalleSalida.ErrorStr
                            End If
                        End If
                        CntReg += 1
                    Loop
                    If Not Err Then
                        If cntTot = cntTotFullReg Then
                            ' Commit happens only when every row, including skipped ones, was
                            ' counted as covered.
                            TransaccionDB.commit()
                        Else
                            TransaccionDB.rollback()
                            ' The cancellation update sets only the document key and runs outside
                            ' the rolled-back transaction.
                            Dim _DSalida As New DetalleSalida_Class
                            If _CancelaDoctoAsignacion(_IDDocumentoSalida) = True Then
                                _DSalida.IDDocumentoSalida = _IDDocumentoSalida
                                _DSalida.IDMotivoCancelacion = 4
                                _DSalida.Modifica(DetalleSalida_Class.TipoModificacion.MotivoCancelacion)
                            End If
                            _DSalida = Nothing

                            _Err = True
                            _ErrorStr = " El numero de registros asignados no es igual al numero de detalles de salida por asignar. Es posible que alguno de los productos este descontinuado."

                        End If
                    Else
                        TransaccionDB.rollback()
                    End If

                Else
                    _Err = True
                    _ErrorStr = " No existen detalles de salida por asignar"
                End If
            Else
                _Err = True
                _ErrorStr = " No existen detalles de salida por asignar"
            End If
        Else
            _Err = CompaniaConfig.Err
            _ErrorStr = CompaniaConfig.ErrorStr
        End If
        DetalleSalida = Nothing
        CompaniaConfig = Nothing
        _CriterioSurtido = Nothing
        If Not dsDetalleSalida Is Nothing Then
            dsDetalleSalida.Dispose()
            dsDetalleSalida = Nothing
        End If
        If Not dtDetalleSalida Is Nothing Then
            dtDetalleSalida.Dispose()
            dtDetalleSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same full-document check, but the caller owns the transaction, so nothing is committed or
    ''' rolled back here. The document is loaded through the transaction, and no row is skipped for
    ''' being discontinued. When not every row is fully covered, the error "El documento no se
    ''' asigno completo" is set, and the caller decides what to do.
    ''' </summary>
    Private Sub _AsignaDocumentoCompleto(ByVal TransaccionDB As Object)
        Dim dsDetalleSalida As DataSet
        Dim dtDetalleSalida As DataTable
        Dim rwDetalleSalida As DataRow
        Dim cntTot As Integer
        Dim CntReg As Integer
        Dim DetalleSalida As New DetalleSalida_Class
        Dim CompaniaConfig As New ConfiguracionCompania_Class
        Dim cntTotFullReg As Integer

        ' The public overload bypasses _AsignaDocumento, so the document is loaded here to supply
        ' company, warehouse and destination.
        _DocumentoSalida.Comando = TransaccionDB.cmd
        _DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        _DocumentoSalida.SeleccionaProceso()
        If Not _DocumentoSalida.Err Then
            CompaniaConfig.IDCompania = _DocumentoSalida.IDCompania
            CompaniaConfig.SeleccionaProceso()
            If CompaniaConfig.Err = False Then
                DetalleSalida.Comando = TransaccionDB.cmd
                DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
                dsDetalleSalida = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.AsignaExistencia)
                If Not DetalleSalida.Err Then
                    dtDetalleSalida = dsDetalleSalida.Tables(0)
                    If dtDetalleSalida.Rows.Count > 0 Then
                        cntTot = dtDetalleSalida.Rows.Count
                        For CntReg = 0 To cntTot - 1 Step 1
                            ' The For loop still runs to the end, but once an error is recorded
                            ' the remaining rows are not touched.
                            If Not Err Then
                                rwDetalleSalida = dtDetalleSalida.Rows(CntReg)
                                DetalleSalida.IDDocumentoSalida = CType(rwDetalleSalida("IDDocumentoSalida"), String)
                                DetalleSalida.IDDetalleSalida = CType(rwDetalleSalida("IDDetalleSalida"), Long)
                                DetalleSalida.IDSubDetalleSalida = CType(rwDetalleSalida("IDSubDetalleSalida"), Long)
                                DetalleSalida.SeleccionaProceso()
                                If Not DetalleSalida.Err Then
                                    _CantidadAsignadaTotal = IIf(DetalleSalida.CantidadAsignada = 0, 0, DetalleSalida.CantidadAsignada)
                                    _CantidadRequeridaTotal = DetalleSalida.CantidadRequerida
                                    _AsignaDetalle(DetalleSalida, TransaccionDB)
                                    If Not Err Then
                                        DetalleSalida.SeleccionaProceso()
                                        If Not DetalleSalida.Err Then
                                            If CompaniaConfig.AsignaSustitutos = "SI" And DetalleSalida.CantidadRequerida - DetalleSalida.CantidadAsignada > 0 Then
                                                _AsignaSustitutos(DetalleSalida, TransaccionDB)
                                            End If

                                            If Not _Err Then
                                                _ActualizaEstadoAsignacion(DetalleSalida)
                                            End If
                                        End If
                                    End If

                                    If _CantidadRequeridaTotal <> 0 And _CantidadAsignadaTotal <> 0 Then
                                        If _CantidadRequeridaTotal = _CantidadAsignadaTotal Then
                                            cntTotFullReg += 1
                                        End If
                                    End If
                                Else
                                    _Err = DetalleSalida.Err
                                    _ErrorStr = DetalleSalida.ErrorStr
                                End If
                            End If

                        Next CntReg
                        If Not Err Then
                            ' Success leaves the error state as it is. Only a shortfall sets an
                            ' error.
                            If cntTot = cntTotFullReg Then
                            Else
                                _Err = True
                                _ErrorStr = "El documento no se asigno completo"
                            End If
                        End If
                    Else
                        _Err = True
                        _ErrorStr = " No existen detalles de salida por asignar"
                    End If
                Else
                    _Err = True
                    _ErrorStr = " No existen detalles de salida por asignar"
                End If
            Else
                _Err = CompaniaConfig.Err
                _ErrorStr = CompaniaConfig.ErrorStr
            End If
        Else
            _Err = True
            _ErrorStr = _DocumentoSalida.ErrorStr
        End If

        DetalleSalida = Nothing
        CompaniaConfig = Nothing
        _CriterioSurtido = Nothing
        If Not dsDetalleSalida Is Nothing Then
            dsDetalleSalida.Dispose()
            dsDetalleSalida = Nothing
        End If
        If Not dtDetalleSalida Is Nothing Then
            dtDetalleSalida.Dispose()
            dtDetalleSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Dispatches by the document's back-order type: 1 runs the all-or-nothing loop, 2 and 3 run
    ''' the per-line partial loop, and 4 runs the per-line loop that needs full lines. Any other
    ''' value assigns nothing and raises no error.
    ''' </summary>
    Private Sub _AsignaDocumento()
        'Realiza el proceso de asignación del documento de salida
        'Realiza la asignación Total, Por detalle o por pieza
        _DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        _DocumentoSalida.SeleccionaProceso()
        If Not _DocumentoSalida.Err Then
            If _DocumentoSalida.IDTipoBackOrder = 1 Then
                _AsignaDocumentoCompleto()
            ElseIf _DocumentoSalida.IDTipoBackOrder = 2 Or _DocumentoSalida.IDTipoBackOrder = 3 Then
                _AsignaDocumentoPorDetalle()

            ElseIf _DocumentoSalida.IDTipoBackOrder = 4 Then
                _AsignaDocumentoPorDetalleCompleto()

            End If
        Else
            _Err = True
            _ErrorStr = _DocumentoSalida.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Parses a comma-separated list of document IDs into a form ready for a SQL IN clause. Items
    ''' are either single-quoted strings, where '' stands for one quote, or runs of the digits 0 to
    ''' 9, with whitespace allowed around items. For example, " 'A''B' , 42" becomes "'A''B',42".
    ''' Null or blank input returns String.Empty. An unclosed quote, an empty item, any other
    ''' character, or a trailing comma returns Nothing.
    ''' </summary>
    Private Function _ListaDocumentosSalidaSql(ByVal Lista As String) As String
        Dim Texto As String = If(Lista, String.Empty)
        Dim Elementos As New System.Collections.Generic.List(Of String)
        Dim i As Integer = 0

        If Texto.Trim().Length = 0 Then
            Return String.Empty
        End If

        Do
            Do While i < Texto.Length AndAlso Char.IsWhiteSpace(Texto(i))
                i += 1
            Loop
            ' This is reached after a comma followed only by whitespace, so "1," is rejected.
            If i >= Texto.Length Then
                Return Nothing
            End If

            If Texto(i) = "'"c Then
                Dim Valor As New System.Text.StringBuilder
                Dim Cerrado As Boolean = False
                i += 1
                Do While i < Texto.Length
                    If Texto(i) = "'"c Then
                        ' A doubled quote inside a quoted item is a literal quote, not the end of
                        ' the item.
                        If i + 1 < Texto.Length AndAlso Texto(i + 1) = "'"c Then
                            Valor.Append("'"c)
                            i += 2
                        Else
                            i += 1
                            Cerrado = True
                            Exit Do
                        End If
                    Else
                        Valor.Append(Texto(i))
                        i += 1
                    End If
                Loop
                ' Input ends inside a quoted item, as in "'ABC", so the list is rejected.
                If Not Cerrado Then
                    Return Nothing
                End If
                ' Quotes are doubled again on output, so a parsed quote stays a literal inside the
                ' SQL string.
                Elementos.Add("'" & Valor.ToString().Replace("'", "''") & "'")
            Else
                Dim Inicio As Integer = i
                ' Unquoted items may hold only digits. Signs, decimal points or letters leave
                ' nothing consumed, or leave a character that is not a comma, and either case
                ' returns Nothing.
                Do While i < Texto.Length AndAlso Texto(i) >= "0"c AndAlso Texto(i) <= "9"c
                    i += 1
                Loop
                If i = Inicio Then
                    Return Nothing
                End If
                Elementos.Add(Texto.Substring(Inicio, i - Inicio))
            End If

            Do While i < Texto.Length AndAlso Char.IsWhiteSpace(Texto(i))
                i += 1
            Loop
            If i >= Texto.Length Then
                Exit Do
            End If
            ' After an item, only a comma or the end of the input is accepted.
            If Texto(i) <> ","c Then
                Return Nothing
            End If
            i += 1
        Loop

        Return String.Join(",", Elementos.ToArray())
    End Function

    ''' <summary>
    ''' Splits lot stock across the first subdetails of the listed documents in one server-side
    ''' transaction. The list is checked first, and then warehouse settings supply the lot column
    ''' and quality state that the script embeds. The script returns 'Exito' when it commits, or the
    ''' server's error message after a rollback, and any result other than 'Exito' becomes this
    ''' class's error.
    ''' </summary>
    Private Sub _AsignaLote()
        Dim _Cmd As String
        Dim DB As New DBNew_Class
        Dim Resultado As String
        Dim ConfigBodegaCompania As New ConfiguracionBodegaCompania_Class
        ' The list is parsed before any database call, so a malformed list stops the method with
        ' no side effects.
        Dim ListaDocumentos As String = _ListaDocumentosSalidaSql(Me.IDDocumentoSalida)

        If ListaDocumentos Is Nothing Then
            _Err = True
            _ErrorStr = "La lista de documentos de salida no es valida"
            Exit Sub
        End If

        ConfigBodegaCompania.IDBodega = Me.IDBodega
        ConfigBodegaCompania.IDCompania = Me.IDCompania
        ConfigBodegaCompania.SeleccionaProceso()

        If Not ConfigBodegaCompania.Err Then
            ' The whole script sits inside TRY and one transaction, so any failure undoes every
            ' insert and update it made.
            _Cmd = " " & " BEGIN TRY" & vbNewLine
            _Cmd &= " " & "BEGIN TRAN" & vbNewLine
            _Cmd &= " " & "	" & vbNewLine
            _Cmd &= " " & "	Declare @IDDocumentoSalida as VarChar(20)" & vbNewLine
            _Cmd &= " " & "	Declare @IDCompania as Int" & vbNewLine
            _Cmd &= " " & "	Set @IDCompania = " & Me.IDCompania.ToString & vbNewLine
            _Cmd &= " " & "	Declare @Pedido as VarChar(30)" & vbNewLine
            _Cmd &= " " & "	Declare @IDProducto as VarChar(30)" & vbNewLine
            _Cmd &= " " & "	Declare @IDDetalleSalida as Int" & vbNewLine
            _Cmd &= " " & "	Declare @IDSubDetalleSalida as Int" & vbNewLine
            _Cmd &= " " & "	Declare @IDSubDetalleSalidaAux as Int" & vbNewLine
            _Cmd &= " " & "	Declare @CantidadRequerida as Decimal(10,2)" & vbNewLine
            _Cmd &= " " & "	Declare @Cantidad as Decimal(10,2)" & vbNewLine
            _Cmd &= " " & "	Declare @Lote as  varchar(30)" & vbNewLine
            _Cmd &= " " & "	Declare @FechaFabricacion as datetime" & vbNewLine
            _Cmd &= " " & "	declare @Disponible as decimal(10,2)" & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            ' #TMP holds only subdetail 1 of lines not yet on a shipment with a positive
            ' requirement. These are the lines the script splits.
            _Cmd &= " " & "	Select IDCompania, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDProducto, CantidadRequerida" & vbNewLine
            _Cmd &= " " & "		Into #TMP " & vbNewLine
            _Cmd &= " " & "	From DetalleSalida(NOLOCK)" & vbNewLine
            _Cmd &= " " & "	Where IDDocumentoSalida IN (" & ListaDocumentos & ") and IDCompania = @IDCompania and IDEmbarque Is Null and IDSubDetalleSalida=1 and CantidadRequerida>0" & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            ' #tmp2 totals, per product and lot, the quantity still unpicked on shipments whose
            ' detail state is below 7. That amount is subtracted from lot stock below.
            _Cmd &= "    SELECT DS.IDProducto,DS.Lote,IsNull(SUM(IsNull(DS.CantidadRequerida,0)-IsNull(CantidadSurtida,0)),0)Cantidad" & vbNewLine
            _Cmd &= "        INTO #tmp2" & vbNewLine
            _Cmd &= "    FROM DetalleSalida DS(NOLOCK)" & vbNewLine
            _Cmd &= "    WHERE DS.IDCompania=@IDCompania and DS.IDProducto IN (Select idproducto from #tmp) " & vbNewLine
            _Cmd &= "        and DS.IDEmbarque In(select IDEmbarque from DetalleEmbarque DE(NOLOCK)Where DS.IDEmbarque=DE.IDEmbarque and DS.IDDetalleEmbarque=DE.IDDetalleEmbarque and DE.IDEstadoEmbarque<7)" & vbNewLine
            _Cmd &= "    GROUP BY DS.IDProducto,DS.Lote" & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            ' The cursor lists lots of each product with stock left after those shipment
            ' commitments, oldest manufacture date first within each product. The lot column name
            ' comes from the warehouse settings.
            _Cmd &= " " & "	DECLARE Conjunto CURSOR FOR " & vbNewLine
            _Cmd &= " " & "		select C.IDProducto, C." & ConfigBodegaCompania.LoteAsignaExistencia & ", SUM(C.Cantidad)-ISNULL(tmp.Cantidad,0) Cantidad" & vbNewLine
            _Cmd &= " " & "		From Conjunto C(NOLOCK)" & vbNewLine
            _Cmd &= " " & "			Left Join #tmp2 tmp(NOLOCK)ON tmp.IDProducto=C.IDProducto AND tmp.Lote=C." & ConfigBodegaCompania.LoteAsignaExistencia & vbNewLine
            _Cmd &= " " & "		Where C.IDCompania=@IDCompania and C.IDProducto IN (Select idproducto from #tmp)" & vbNewLine
            _Cmd &= "          and C.IDEstadoCalidad = '" & ConfigBodegaCompania.EstadoCalidadAsignaExistencia & "'" & vbNewLine
            _Cmd &= "          and C." & ConfigBodegaCompania.LoteAsignaExistencia & " Is Not Null" & vbNewLine
            ' Sets that have a task of any type other than 5 are left out of the available stock.
            _Cmd &= " " & "		  and C.IDConjunto Not In (Select idconjunto From ConjuntoTarea(nolock)Where IDTipoTarea<>5)"
            _Cmd &= " " & "		Group by C.IDProducto, C." & ConfigBodegaCompania.LoteAsignaExistencia & ", ISNULL(tmp.Cantidad,0)" & vbNewLine
            _Cmd &= " " & "		Having SUM(C.Cantidad)-ISNULL(tmp.Cantidad,0)>0" & vbNewLine
            _Cmd &= " " & "		Order by C.IDProducto, MIN(C.FechaFabricacion)" & vbNewLine
            _Cmd &= " " & "	OPEN Conjunto " & vbNewLine
            _Cmd &= " " & "	FETCH NEXT FROM Conjunto " & vbNewLine
            _Cmd &= " " & "	INTO @IDProducto, @Lote, @Disponible" & vbNewLine
            _Cmd &= " " & "	WHILE @@FETCH_STATUS = 0 " & vbNewLine
            _Cmd &= " " & "	BEGIN" & vbNewLine
            _Cmd &= " " & "	------------------------------------------------------------------------------------------------------------------------------" & vbNewLine
            _Cmd &= " " & "			DECLARE DetalleSalida CURSOR FOR " & vbNewLine
            _Cmd &= " " & "				Select DS.IDDocumentoSalida, DS.IDDetalleSalida, DS.IDProducto, DS.CantidadRequerida " & vbNewLine
            _Cmd &= " " & "				From DetalleSalida DS(NOLOCK)" & vbNewLine
            _Cmd &= " " & "					Inner Join #tmp tmp On tmp.IDDocumentoSalida=DS.IDDocumentoSalida and tmp.IDDetalleSalida=DS.IDDetalleSalida " & vbNewLine
            _Cmd &= " " & "										and tmp.IDSubDetalleSalida=DS.IDSubDetalleSalida" & vbNewLine
            _Cmd &= " " & "				Where DS.CantidadRequerida > 0 and DS.IDProducto=@IDProducto" & vbNewLine
            _Cmd &= " " & "					" & vbNewLine
            _Cmd &= " " & "			OPEN DetalleSalida " & vbNewLine
            _Cmd &= " " & "			FETCH NEXT FROM DetalleSalida " & vbNewLine
            _Cmd &= " " & "			INTO @Pedido, @IDDetalleSalida, @IDProducto, @CantidadRequerida" & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            _Cmd &= " " & "			WHILE @@FETCH_STATUS = 0 " & vbNewLine
            _Cmd &= " " & "			BEGIN" & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            ' Each split gets the next subdetail number after the current highest for that line.
            _Cmd &= " " & "					Select @IDSubDetalleSalidaAux = MAX(IDSubDetalleSalida)+1 From DetalleSalida(NOLOCK)Where IDCompania=@IDCompania and IDDocumentoSalida=@Pedido and IDDetalleSalida=@IDDetalleSalida" & vbNewLine
            ' Each line takes the smaller of the lot's remainder and its requirement. With 50
            ' available, a line needing 30 takes 30 and leaves 20, and the next line needing 40
            ' takes 20. After that nothing is left, so further lines are skipped.
            _Cmd &= " " & "					if @Disponible > @CantidadRequerida" & vbNewLine
            _Cmd &= " " & "						set @Cantidad = @CantidadRequerida" & vbNewLine
            _Cmd &= " " & "					else" & vbNewLine
            _Cmd &= " " & "						set @Cantidad = @Disponible" & vbNewLine
            _Cmd &= " " & "							" & vbNewLine
            _Cmd &= " " & "					IF @Cantidad <= @Disponible and @Disponible > 0 Begin" & vbNewLine
            ' The new subdetail copies subdetail 1's columns but replaces the subdetail number,
            ' lot, lot type, quality state and requirement, and leaves the imported quantity null.
            _Cmd &= " " & "						Insert Into DetalleSalida (IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,IDCompania,IDProducto,IDTipoContenedor,Lote," & vbNewLine
            _Cmd &= " " & "							IDTipoLote,UnidadXCaja,CajaXConjunto,IDMotivoCancelacion,IDEstadoCalidad,IDEstadoAsignacion,IDEstadoSurtido,IDEstadoEmpaque," & vbNewLine
            _Cmd &= " " & "							IDEstadoCarga,IDProcedencia,IDEmbarque,IDDetalleEmbarque,SecuenciaCarga,CantidadImportada,CantidadRequerida,CantidadAsignada," & vbNewLine
            _Cmd &= " " & "							CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada,Observacion,Nota1,Nota2," & vbNewLine
            _Cmd &= " " & "							DocumentoAlternativo,EtiquetaMaestra)" & vbNewLine
            _Cmd &= " " & "						Select IDDocumentoSalida,IDDetalleSalida,@IDSubDetalleSalidaAux,IDCompania,IDProducto,IDTipoContenedor,@Lote," & vbNewLine
            _Cmd &= " " & "							'" & ConfigBodegaCompania.LoteAsignaExistencia & "',UnidadXCaja,CajaXConjunto,IDMotivoCancelacion,'" & ConfigBodegaCompania.EstadoCalidadAsignaExistencia & "',IDEstadoAsignacion,IDEstadoSurtido,IDEstadoEmpaque," & vbNewLine
            _Cmd &= " " & "							IDEstadoCarga,IDProcedencia,IDEmbarque,IDDetalleEmbarque,SecuenciaCarga,Null CantidadImportada,@Cantidad,CantidadAsignada," & vbNewLine
            _Cmd &= " " & "							CantidadXPresurtir,CantidadPresurtida,CantidadSurtida,CantidadEmpacada,CantidadCargada,Observacion,Nota1,Nota2," & vbNewLine
            _Cmd &= " " & "							DocumentoAlternativo,EtiquetaMaestra" & vbNewLine
            _Cmd &= " " & "						From DetalleSalida(NOLOCK)" & vbNewLine
            _Cmd &= " " & "						Where IDCompania=@IDCompania and IDDocumentoSalida=@Pedido and IDDetalleSalida=@IDDetalleSalida and IDSubDetalleSalida=1" & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            ' Subdetail 1 keeps what remains, so the line's total requirement across its
            ' subdetails does not change.
            _Cmd &= "                        Update DetalleSalida Set CantidadRequerida = CantidadRequerida - @Cantidad" & vbNewLine
            _Cmd &= "                        Where IDCompania=@IDCompania and IDDocumentoSalida=@Pedido and IDDetalleSalida=@IDDetalleSalida and IDSubDetalleSalida=1" & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            _Cmd &= " " & "					    set @Disponible = @Disponible - @Cantidad" & vbNewLine
            _Cmd &= " " & "					End" & vbNewLine
            _Cmd &= " " & "			FETCH NEXT FROM DetalleSalida" & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            _Cmd &= " " & "			INTO @Pedido, @IDDetalleSalida, @IDProducto, @CantidadRequerida" & vbNewLine
            _Cmd &= " " & "			END " & vbNewLine
            _Cmd &= " " & "			CLOSE DetalleSalida " & vbNewLine
            _Cmd &= " " & "			DEALLOCATE DetalleSalida " & vbNewLine
            _Cmd &= " " & "	------------------------------------------------------------------------------------------------------------------------------" & vbNewLine
            _Cmd &= " " & "	FETCH NEXT FROM Conjunto" & vbNewLine
            _Cmd &= " " & "	INTO @IDProducto, @Lote, @Disponible" & vbNewLine
            _Cmd &= " " & "	END " & vbNewLine
            _Cmd &= " " & "	CLOSE Conjunto " & vbNewLine
            _Cmd &= " " & "	DEALLOCATE Conjunto " & vbNewLine
            _Cmd &= " " & "" & vbNewLine
            _Cmd &= "    DROP TABLE #tmp" & vbNewLine
            _Cmd &= " " & "	COMMIT" & vbNewLine
            _Cmd &= " " & "	SELECT 'Exito' Mensaje" & vbNewLine
            _Cmd &= " " & " END TRY" & vbNewLine
            _Cmd &= " " & " BEGIN CATCH" & vbNewLine
            _Cmd &= " " & "	ROLLBACK TRAN" & vbNewLine
            _Cmd &= "    SELECT error_message()Mensaje" & vbNewLine
            _Cmd &= " " & " END CATCH" & vbNewLine

            ' Only the first value returned is read, which is 'Exito' or the error message.
            Resultado = DB.ObtienePrimerDato(_Cmd)
            If Resultado <> "Exito" Then
                _Err = True
                _ErrorStr = Resultado
            End If
        Else
            _Err = ConfigBodegaCompania.Err
            _ErrorStr = ConfigBodegaCompania.ErrorStr
        End If
        ConfigBodegaCompania = Nothing

        DB = Nothing
    End Sub

    ''' <summary>
    ''' Reverses the lot split for the listed documents in one server-side transaction. For each
    ''' line not picked and not on a shipment, the requirement is summed across its subdetails,
    ''' subdetails above 1 are deleted, and the sum is written back. For example, subdetails of 10,
    ''' 20 and 15 leave subdetail 1 with 45.
    ''' </summary>
    Private Sub _DesAsignaLote()
        Dim DB As New DBNew_Class
        Dim Resultado As String
        Dim ListaDocumentos As String = _ListaDocumentosSalidaSql(Me.IDDocumentoSalida)

        If ListaDocumentos Is Nothing Then
            _Err = True
            _ErrorStr = "La lista de documentos de salida no es valida"
            Exit Sub
        End If

        Dim _Cmd As String = "  BEGIN TRY" & vbNewLine
        _Cmd &= " " & "BEGIN TRAN" & vbNewLine
        _Cmd &= " " & "	" & vbNewLine
        ' The sum is taken before the delete, so the quantities of the removed subdetails are not
        ' lost.
        _Cmd &= "    select idcompania,iddocumentosalida,iddetallesalida,sum(cantidadrequerida)Cantidad " & vbNewLine
        _Cmd &= "    into #tmp " & vbNewLine
        _Cmd &= "    from DetalleSalida " & vbNewLine
        _Cmd &= "    where iddocumentosalida in (" & ListaDocumentos & ") and cantidadsurtida is null and idembarque is null" & vbNewLine
        _Cmd &= "    group by idcompania,iddocumentosalida,iddetallesalida" & vbNewLine
        _Cmd &= " " & "" & vbNewLine
        ' Subdetail 1 is never deleted, so each line keeps a row to receive the total.
        _Cmd &= "    delete from DetalleSalida where iddocumentosalida in (" & ListaDocumentos & ") and idsubdetallesalida>1 and cantidadsurtida is null and idembarque is null" & vbNewLine
        _Cmd &= " " & "" & vbNewLine
        ' The join is by line, not by subdetail, so every row of the line left after the delete
        ' that is not picked and not on a shipment receives the summed quantity.
        _Cmd &= "    update detallesalida set cantidadrequerida=tmp.cantidad" & vbNewLine
        _Cmd &= "    from DetalleSalida ds" & vbNewLine
        _Cmd &= " " & "	    inner join #tmp tmp on ds.idcompania=tmp.idcompania and ds.iddocumentosalida=tmp.iddocumentosalida and ds.iddetallesalida=tmp.iddetallesalida" & vbNewLine
        _Cmd &= "    where ds.cantidadsurtida is null and ds.idembarque is null" & vbNewLine
        _Cmd &= " " & "" & vbNewLine
        _Cmd &= "    DROP TABLE #tmp" & vbNewLine
        _Cmd &= " " & "	COMMIT" & vbNewLine
        _Cmd &= " " & "	SELECT 'Exito' Mensaje" & vbNewLine
        _Cmd &= " " & " END TRY" & vbNewLine
        _Cmd &= " " & " BEGIN CATCH" & vbNewLine
        _Cmd &= " " & "	ROLLBACK TRAN" & vbNewLine
        _Cmd &= "    SELECT error_message()Mensaje" & vbNewLine
        _Cmd &= " " & " END CATCH" & vbNewLine

        ' Same protocol as _AsignaLote: 'Exito' means committed, and anything else is the server's
        ' error text.
        Resultado = DB.ObtienePrimerDato(_Cmd)
        If Resultado <> "Exito" Then
            _Err = True
            _ErrorStr = Resultado
        End If
    End Sub

    ''' <summary>
    ''' Chooses a transport type for the shipment's new load according to the company's cubication
    ''' type: 1 uses weight, 2 uses volume, and 3 uses both. A zero or negative measure for the
    ''' chosen mode returns 0. Otherwise the type is looked up by cubicage, falling back to the
    ''' maximum-unit query. The result stays −1 if the settings fail to load or both queries return
    ''' no rows.
    ''' </summary>
    Private Function _ObtieneTipoTransporte(ByVal _IDCompania As Long, ByVal _PesoEmbarque As Double, ByVal _VolumenEmbarque As Double) As Integer
        Dim ConfiguracionCompania As New ConfiguracionCompania_Class
        Dim TipoTransporte As New TipoTransporte_Class
        Dim dsTipoTransporte As DataSet
        Dim dtTipoTransporte As DataTable
        Dim _IDTipoTransporte As Integer = -1

        ConfiguracionCompania.IDCompania = _IDCompania
        ConfiguracionCompania.SeleccionaProceso()
        If Not ConfiguracionCompania.Err Then
            If ConfiguracionCompania.IDTipoCubicacionEmbarque = 1 Then
                If _PesoEmbarque <= 0 Then
                    _IDTipoTransporte = 0
                Else
                    TipoTransporte.Peso = _PesoEmbarque
                    TipoTransporte.Volumen = 0
                End If
            ElseIf ConfiguracionCompania.IDTipoCubicacionEmbarque = 2 Then
                If _VolumenEmbarque <= 0 Then
                    _IDTipoTransporte = 0
                Else
                    TipoTransporte.Peso = 0
                    TipoTransporte.Volumen = _VolumenEmbarque
                End If
            ElseIf ConfiguracionCompania.IDTipoCubicacionEmbarque = 3 Then
                ' With mode 3, 0 is returned only when both weight and volume are zero or less.
                ' For example, weight 0 and volume 5 still runs the lookup.
                If _PesoEmbarque <= 0 And _VolumenEmbarque <= 0 Then
                    _IDTipoTransporte = 0
                Else
                    TipoTransporte.Peso = _PesoEmbarque
                    TipoTransporte.Volumen = _VolumenEmbarque
                End If
            End If
            If _IDTipoTransporte <> 0 Then
                dsTipoTransporte = TipoTransporte.Selecciona(TipoTransporte_Class.TipoConsulta.TipoUnidadCubicaje)
                If Not TipoTransporte.Err Then
                    dtTipoTransporte = dsTipoTransporte.Tables(0)
                    If dtTipoTransporte.Rows.Count > 0 Then
                        _IDTipoTransporte = CType(dtTipoTransporte.Rows(0)("IDTipoTransporte"), Integer)
                    Else
                        ' If no transport type matches the load, the maximum-unit query gives a
                        ' fallback.
                        dsTipoTransporte = TipoTransporte.Selecciona(TipoTransporte_Class.TipoConsulta.TipoUnidadMaxima)
                        If Not TipoTransporte.Err Then
                            dtTipoTransporte = dsTipoTransporte.Tables(0)
                            If dtTipoTransporte.Rows.Count > 0 Then
                                _IDTipoTransporte = CType(dtTipoTransporte.Rows(0)("IDTipoTransporte"), Integer)
                            End If
                        Else
                            _Err = TipoTransporte.Err
                            _ErrorStr = TipoTransporte.ErrorStr
                        End If
                    End If
                Else
                    _Err = TipoTransporte.Err
                    _ErrorStr = TipoTransporte.ErrorStr
                End If
            End If
        Else
            _Err = ConfiguracionCompania.Err
            _ErrorStr = ConfiguracionCompania.ErrorStr
        End If
        ConfiguracionCompania = Nothing
        TipoTransporte = Nothing
        If Not dsTipoTransporte Is Nothing Then
            dsTipoTransporte.Dispose()
            dsTipoTransporte = Nothing
        End If
        If Not dtTipoTransporte Is Nothing Then
            dtTipoTransporte.Dispose()
            dtTipoTransporte = Nothing
        End If

        Return _IDTipoTransporte
    End Function

    ''' <summary>
    ''' Takes the released quantity off a shipment detail. The product's unit type picks either case
    ''' or piece measures: for example, 5 released at 2.0 per unit removes 10 of weight. For
    ''' shipment type 1, a new transport type is computed, and an assigned unit of another type is
    ''' detached and set to state 1. Other shipment types reset their totals to zero. The detail is
    ''' then saved with states 2 and 0, and its programming is deleted.
    ''' </summary>
    Private Sub _AfectaDesAsignaEmbarque(ByVal _DetalleSalida As DetalleSalida_Class, ByVal _CantidadDesasignada As Double, ByVal _TransaccionDB As Object)
        Dim DetalleEmbarque As New DetalleEmbarque_Class
        Dim Producto As New Producto_Class
        Dim Embarque As New Embarque_Class
        Dim PesoDesAsigna As Double
        Dim VolumenDesAsigna As Double
        Dim PesoEmbarque As Double
        Dim VolumenEmbarque As Double
        Dim _IDTipoTransporte As Integer
        Dim LiberacionProg As New LiberacionEmbarque_Class
        Dim UnidadTransporte As New UnidadTransporte_Class

        Producto.IDCompania = _DetalleSalida.IDCompania
        Producto.IDProducto = _DetalleSalida.IDProducto
        Producto.SeleccionaProceso()
        If Not Producto.Err Then
            If Producto.IDUnidadCubicacion = 1 Then
                PesoDesAsigna = Producto.Peso * _CantidadDesasignada
                VolumenDesAsigna = Producto.Volumen * _CantidadDesasignada
            Else
                PesoDesAsigna = Producto.PesoPieza * _CantidadDesasignada
                VolumenDesAsigna = Producto.VolumenPieza * _CantidadDesasignada
            End If

            Embarque.IDEmbarque = _DetalleSalida.IDEmbarque
            Embarque.SeleccionaProceso()
            If Not Embarque.Err Then
                DetalleEmbarque.Comando = _TransaccionDB.Cmd
                DetalleEmbarque.IDEmbarque = _DetalleSalida.IDEmbarque
                DetalleEmbarque.IDDetalleEmbarque = _DetalleSalida.IDDetalleEmbarque
                DetalleEmbarque.SeleccionaProceso()
                If Not DetalleEmbarque.Err Then
                    If Embarque.IDTipoEmbarque = 1 Then
                        PesoEmbarque = DetalleEmbarque.Peso - PesoDesAsigna
                        VolumenEmbarque = DetalleEmbarque.Volumen - VolumenDesAsigna
                        ' The transport type is recomputed from the reduced load, because a
                        ' lighter load may call for another type.
                        _IDTipoTransporte = _ObtieneTipoTransporte(_DetalleSalida.IDCompania, PesoEmbarque, VolumenEmbarque)
                        If Not _Err Then
                            If DetalleEmbarque.IDUnidadTransporte <> 0 Then
                                UnidadTransporte.IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte
                                UnidadTransporte.SeleccionaProceso()
                                If Not UnidadTransporte.Err Then
                                    ' The unit is released only when its type no longer matches
                                    ' the new load. A matching unit stays attached.
                                    If UnidadTransporte.IDTipoTransporte <> _IDTipoTransporte Then
                                        DetalleEmbarque.IDUnidadTransporte = 0
                                        'Libera la unidad de transporte en la BD
                                        UnidadTransporte.IDEstadoUnidadTransporte = 1
                                        UnidadTransporte.Comando = _TransaccionDB.Cmd
                                        UnidadTransporte.Modifica()
                                        If UnidadTransporte.Err Then
                                            _Err = UnidadTransporte.Err
                                            _ErrorStr = UnidadTransporte.ErrorStr
                                        End If
                                    End If
                                Else
                                    _Err = UnidadTransporte.Err
                                    _ErrorStr = UnidadTransporte.ErrorStr
                                End If
                            End If
                        End If
                    Else
                        PesoEmbarque = 0
                        VolumenEmbarque = 0
                        _IDTipoTransporte = 0
                    End If
                    If Not _Err Then
                        DetalleEmbarque.Peso = PesoEmbarque
                        DetalleEmbarque.Volumen = VolumenEmbarque
                        DetalleEmbarque.IDTipoTransporte = _IDTipoTransporte
                        DetalleEmbarque.IDEstadoEmbarque = 2 'Estado registrado
                        DetalleEmbarque.IDEstadoSurtido = 0 'No Surtido
                        DetalleEmbarque.Modifica()
                        If Not DetalleEmbarque.Err Then
                            ' Programming is deleted only after the detail save succeeds, on the
                            ' same transaction.
                            LiberacionProg.EliminaProgramacion(DetalleEmbarque, _TransaccionDB)
                            If LiberacionProg.Err Then
                                _Err = LiberacionProg.Err
                                _ErrorStr = LiberacionProg.ErrorStr
                            End If
                        Else
                            _Err = DetalleEmbarque.Err
                            _ErrorStr = DetalleEmbarque.ErrorStr
                        End If
                    End If
                Else
                    _Err = DetalleEmbarque.Err
                    _ErrorStr = DetalleEmbarque.ErrorStr
                End If
            Else
                _Err = Embarque.Err
                _ErrorStr = Embarque.ErrorStr
            End If
        Else
            _Err = Producto.Err
            _ErrorStr = Producto.ErrorStr
        End If
        DetalleEmbarque = Nothing
        Producto = Nothing
        Embarque = Nothing
        LiberacionProg = Nothing
        UnidadTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Sets the line state from what remains assigned after the release: nothing left gives 1,
    ''' something left gives 3, and a negative result keeps the earlier state. For example, 10
    ''' assigned with 4 released gives state 3. The state is computed before CantidadAsignada is
    ''' overwritten, because that field is then set to the negated release for the
    ''' DesAsignaExistencia save.
    ''' </summary>
    Private Sub _AfectaDesAsignaDetalleSalida(ByVal _DetalleSalida As DetalleSalida_Class, ByVal _CantidadDesasignada As Double, ByVal _TransaccionDB As Object)
        If _DetalleSalida.CantidadAsignada - _CantidadDesasignada = 0 Then
            _DetalleSalida.IDEstadoAsignacion = 1
        ElseIf _DetalleSalida.CantidadAsignada - _CantidadDesasignada > 0 Then
            _DetalleSalida.IDEstadoAsignacion = 3
        End If
        _DetalleSalida.Comando = _TransaccionDB.Cmd
        ' The field now carries −4 in the example, a change for the save to apply rather than a
        ' new total.
        _DetalleSalida.CantidadAsignada = (-1 * _CantidadDesasignada)
        _DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.DesAsignaExistencia)
        If _DetalleSalida.Err Then
            _Err = _DetalleSalida.Err
            _ErrorStr = _DetalleSalida.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Turns an assignment record into filters for the assigned-stock search. Null container type,
    ''' units per case or cases per set become −1. The lot is used only when the record's lot type
    ''' is LoteInterno and a lot is present, and otherwise "GENERICO" is used.
    ''' </summary>
    Private Sub _IniciaCondicionesDesasignacion(ByRef _InventarioBodega As LORSANIX.InventarioBodega_Class, ByVal _dtRegistroDEA As DataRow)
        _InventarioBodega.IDBodega = CType(_dtRegistroDEA("IDBodega"), Integer)
        _InventarioBodega.IDCompania = CType(_dtRegistroDEA("IDCompania"), Integer)
        _InventarioBodega.IDProducto = CType(_dtRegistroDEA("IDProducto"), String)
        _InventarioBodega.IDEstadoCalidad = CType(_dtRegistroDEA("IDEstadoCalidad"), String)
        If _dtRegistroDEA.IsNull("IDTipoContenedor") Then
            _InventarioBodega.IDTipoContenedor = -1
        Else
            _InventarioBodega.IDTipoContenedor = CType(_dtRegistroDEA("IDTipoContenedor"), Integer)
        End If
        If _dtRegistroDEA.IsNull("IDTipoLote") Then
            _InventarioBodega.LoteInterno = "GENERICO"
        Else
            If _dtRegistroDEA.IsNull("Lote") Then
                _InventarioBodega.LoteInterno = "GENERICO"
            Else
                If _dtRegistroDEA("IDTipoLote") = "LoteInterno" Then
                    _InventarioBodega.LoteInterno = CType(_dtRegistroDEA("Lote"), String)
                Else
                    _InventarioBodega.LoteInterno = "GENERICO"
                End If
            End If
        End If

        If _dtRegistroDEA.IsNull("UnidadXCaja") Then
            _InventarioBodega.UnidadXCaja = -1
        Else
            _InventarioBodega.UnidadXCaja = CType(_dtRegistroDEA("UnidadXCaja"), Double)
        End If
        If _dtRegistroDEA.IsNull("CajaXConjunto") Then
            _InventarioBodega.CajaXConjunto = -1
        Else
            _InventarioBodega.CajaXConjunto = CType(_dtRegistroDEA("CajaXConjunto"), Integer)
        End If
    End Sub

    ''' <summary>
    ''' Releases the stock reserved by one assignment record. The amount is capped at total reserved
    ''' stock for the product and quality state minus stock already picked. For example, a record of
    ''' 10, 15 reserved and 8 picked releases 7. If reserved stock does not exceed picked stock,
    ''' nothing is released. Otherwise reserved rows matching the record are walked, and each gives
    ''' back the smaller of its reserved stock and what remains.
    ''' </summary>
    Private Sub _DesAsignaInventario(ByVal _dtRegistroDEA As DataRow, ByVal _TransaccionDB As Object)
        Dim dsInv As DataSet
        Dim dtInv As DataTable
        Dim Cuenta As Integer
        Dim i As Integer
        Dim rwInv As DataRow
        Dim AsigDisponibleGral As Double
        Dim AsigDisponibleLote As Double
        Dim CantidadAsignada As Double
        Dim InvBod As New InventarioBodega_Class
        Dim Condicion As New Conjunto_Class
        Dim CantidadParaDesasignar As Double

        CantidadParaDesasignar = _dtRegistroDEA("CantidadAsignada")


        Condicion.Comando = _TransaccionDB.Cmd

        Condicion.IDBodega = _dtRegistroDEA("IDBodega")
        Condicion.IDCompania = _dtRegistroDEA("IDCompania")
        Condicion.IDProducto = _dtRegistroDEA("IDProducto")
        Condicion.IDEstadoCalidad = _dtRegistroDEA("IDEstadoCalidad")

        ' TotalSurtidoProducto gives the picked quantity that cannot be released.
        Dim AsigOcupada As Double = Condicion.TotalSurtidoProducto

        InvBod.Comando = _TransaccionDB.Cmd

        InvBod.IDBodega = _dtRegistroDEA("IDBodega")
        InvBod.IDCompania = _dtRegistroDEA("IDCompania")
        InvBod.IDProducto = _dtRegistroDEA("IDProducto")
        InvBod.IDEstadoCalidad = _dtRegistroDEA("IDEstadoCalidad")

        AsigDisponibleGral = InvBod.AsignadoGeneral
        If AsigDisponibleGral > AsigOcupada Then
            If AsigDisponibleGral - AsigOcupada <= CantidadParaDesasignar Then
                CantidadParaDesasignar = AsigDisponibleGral - AsigOcupada
            End If

            ' Filters are narrowed to the record's container, lot and packing only after the
            ' general total has been read.
            _IniciaCondicionesDesasignacion(InvBod, _dtRegistroDEA)
            InvBod.Comando = _TransaccionDB.Cmd
            dsInv = InvBod.DetalleAsignadoGeneral
            If Not InvBod.Err Then
                dtInv = dsInv.Tables(0)
                Cuenta = dtInv.Rows.Count
                If Cuenta > 0 Then
                    i = 0
                    InvBod.Comando = _TransaccionDB.cmd
                    Do While i < Cuenta And CantidadParaDesasignar > 0 And Not Err
                        rwInv = dtInv.Rows(i)
                        AsigDisponibleLote = CType(rwInv("Asignado"), Double)
                        If AsigDisponibleLote > CantidadParaDesasignar Then
                            CantidadAsignada = CantidadParaDesasignar
                        Else
                            CantidadAsignada = AsigDisponibleLote
                        End If

                        InvBod.IDBodega = CType(rwInv("IDBodega"), Integer)
                        InvBod.IDCompania = CType(rwInv("IDCompania"), Integer)
                        InvBod.IDProducto = CType(rwInv("IDProducto"), String)
                        InvBod.IDTipoContenedor = CType(rwInv("IDTipoContenedor"), Integer)
                        InvBod.IDEstadoCalidad = CType(rwInv("IDEstadoCalidad"), String)
                        InvBod.LoteInterno = CType(rwInv("LoteInterno"), String)
                        InvBod.UnidadXCaja = CType(rwInv("UnidadXCaja"), Double)
                        InvBod.CajaXConjunto = CType(rwInv("CajaXConjunto"), Integer)
                        InvBod.Inventario = CType(rwInv("Inventario"), Double)
                        ' A negated amount through the same Asignado save that _AfectaInvBod uses
                        ' with a positive one.
                        InvBod.Asignado = (-1 * CantidadAsignada)

                        InvBod.Modifica(InventarioBodega_Class.TipoModificacion.Asignado)
                        If InvBod.Err Then
                            _Err = InvBod.Err
                            _ErrorStr = InvBod.ErrorStr
                        End If
                        ' The remainder drops even when the save failed, and the loop condition
                        ' then ends the walk on the error.
                        CantidadParaDesasignar -= CantidadAsignada

                        i += 1
                    Loop
                End If
            Else
                _Err = True
                _ErrorStr = InvBod.ErrorStr
            End If

        End If

        InvBod = Nothing
        If Not dsInv Is Nothing Then
            dsInv.Dispose()
            dsInv = Nothing
        End If
        If Not dtInv Is Nothing Then
            dtInv.Dispose()
            dtInv = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Releases one line, chosen by the key properties, in its own transaction. For each assignment
    ''' record, stock is released and the record is deleted. The sum of the record quantities then
    ''' reduces the line, and the shipment detail too when the line is on a shipment. For example,
    ''' records of 4 and 6 reduce the line by 10. Everything commits only if no step failed.
    ''' </summary>
    Private Sub _DesAsignaDetalleSalida()
        Dim DetalleSalida As New DetalleSalida_Class
        Dim DetalleAsignaExistencia As New DetalleAsignaExistencia_Class
        Dim dsDetAsig As DataSet
        Dim dtDetAsig As DataTable

        DetalleSalida.IDDocumentoSalida = IDDocumentoSalida
        DetalleSalida.IDDetalleSalida = IDDetalleSalida
        DetalleSalida.IDSubDetalleSalida = IDSubDetalleSalida
        DetalleSalida.SeleccionaProceso()
        If Not DetalleSalida.Err Then
            DetalleAsignaExistencia.IDDocumentoSalida = IDDocumentoSalida
            DetalleAsignaExistencia.IDDetalleSalida = IDDetalleSalida
            DetalleAsignaExistencia.IDSubDetalleSalida = IDSubDetalleSalida
            dsDetAsig = DetalleAsignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.ParaUnDetalleSalida)
            If Not DetalleAsignaExistencia.Err Then
                dtDetAsig = dsDetAsig.Tables(0)
                If dtDetAsig.Rows.Count > 0 Then
                    Dim Cuenta As Integer
                    Dim i As Integer
                    Dim rwDetAsig As DataRow
                    Dim CantidadDesasignada As Double
                    Dim TransaccionDB As Object

                    Cuenta = dtDetAsig.Rows.Count
                    i = 0
                    CantidadDesasignada = 0
                    ' The transaction opens only after the records are found, so a line with no
                    ' records starts no transaction and reports an error.
                    TransaccionDB = TipoTransaccionDB("strConnSQL")
                    DetalleAsignaExistencia.Comando = TransaccionDB.Cmd
                    Do While i < Cuenta And Not _Err
                        rwDetAsig = dtDetAsig.Rows(i)
                        'Des Asigna el inventario fisico
                        _DesAsignaInventario(rwDetAsig, TransaccionDB)
                        If Not _Err Then
                            'Elimina el registro de la asignación individual
                            DetalleAsignaExistencia.IDDocumentoSalida = CType(rwDetAsig("IDDocumentoSalida"), String)
                            DetalleAsignaExistencia.IDDetalleSalida = CType(rwDetAsig("IDDetalleSalida"), Long)
                            DetalleAsignaExistencia.IDSubDetalleSalida = CType(rwDetAsig("IDSubDetalleSalida"), Long)
                            DetalleAsignaExistencia.IDDetalleAsignaExistencia = CType(rwDetAsig("IDDetalleAsignaExistencia"), Long)

                            DetalleAsignaExistencia.Elimina()
                            If DetalleAsignaExistencia.Err Then
                                _Err = DetalleAsignaExistencia.Err
                                _ErrorStr = DetalleAsignaExistencia.ErrorStr
                            End If
                        End If
                        ' The record's full quantity is added even when _DesAsignaInventario
                        ' released less because of the picked-stock cap.
                        CantidadDesasignada += rwDetAsig("CantidadAsignada")
                        i += 1
                    Loop

                    If Not Err Then
                        'Des Afecta el detalle de salida
                        _AfectaDesAsignaDetalleSalida(DetalleSalida, CantidadDesasignada, TransaccionDB)
                    End If

                    'Des Asigna el detalle del embarque cuando asi lo requiera
                    If Not Err Then
                        ' The shipment is adjusted only when both the shipment and shipment-detail
                        ' keys are set on the line.
                        If DetalleSalida.IDEmbarque <> Nothing And DetalleSalida.IDDetalleEmbarque <> Nothing Then
                            _AfectaDesAsignaEmbarque(DetalleSalida, CantidadDesasignada, TransaccionDB)
                        End If
                    End If
                    If Not Err Then
                        TransaccionDB.Commit()
                    Else
                        TransaccionDB.RollBack()
                    End If
                Else
                    _Err = True
                    _ErrorStr = "No se encontraron los registros de la asignación para el " & " IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida "
                    _ErrorStr &= IDDocumentoSalida & ", " & IDDetalleSalida.ToString & ", " & IDSubDetalleSalida.ToString
                End If
            Else
                _Err = DetalleAsignaExistencia.Err
                _ErrorStr = DetalleAsignaExistencia.ErrorStr
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
        End If
        DetalleSalida = Nothing
        DetalleAsignaExistencia = Nothing
        If Not dsDetAsig Is Nothing Then
            dsDetAsig.Dispose()
            dsDetAsig = Nothing
        End If
        If Not dtDetAsig Is Nothing Then
            dtDetAsig.Dispose()
            dtDetAsig = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the parameterless version, but every read and write uses the caller's
    ''' transaction, and nothing is committed or rolled back here.
    ''' </summary>
    Private Sub _DesAsignaDetalleSalida(ByRef _TransaccionDB As Object)
        Dim DetalleSalida As New DetalleSalida_Class
        Dim DetalleAsignaExistencia As New DetalleAsignaExistencia_Class
        Dim dsDetAsig As DataSet
        Dim dtDetAsig As DataTable
        Dim Cuenta As Integer
        Dim i As Integer
        Dim rwDetAsig As DataRow
        Dim CantidadDesasignada As Double


        DetalleSalida.Comando = _TransaccionDB.Cmd
        DetalleSalida.IDDocumentoSalida = IDDocumentoSalida
        DetalleSalida.IDDetalleSalida = IDDetalleSalida
        DetalleSalida.IDSubDetalleSalida = IDSubDetalleSalida
        DetalleSalida.SeleccionaProceso()
        If Not DetalleSalida.Err Then
            DetalleAsignaExistencia.Comando = _TransaccionDB.Cmd
            DetalleAsignaExistencia.IDDocumentoSalida = IDDocumentoSalida
            DetalleAsignaExistencia.IDDetalleSalida = IDDetalleSalida
            DetalleAsignaExistencia.IDSubDetalleSalida = IDSubDetalleSalida
            dsDetAsig = DetalleAsignaExistencia.Selecciona(DetalleAsignaExistencia_Class.TipoConsulta.ParaUnDetalleSalida)
            If Not DetalleAsignaExistencia.Err Then
                dtDetAsig = dsDetAsig.Tables(0)
                If dtDetAsig.Rows.Count > 0 Then
                    Cuenta = dtDetAsig.Rows.Count
                    i = 0
                    CantidadDesasignada = 0
                    Do While i < Cuenta And Not _Err
                        rwDetAsig = dtDetAsig.Rows(i)
                        'Des Asigna el inventario fisico
                        _DesAsignaInventario(rwDetAsig, _TransaccionDB)
                        If Not _Err Then
                            'Elimina el registro de la asignación individual
                            DetalleAsignaExistencia.IDDocumentoSalida = CType(rwDetAsig("IDDocumentoSalida"), String)
                            DetalleAsignaExistencia.IDDetalleSalida = CType(rwDetAsig("IDDetalleSalida"), Long)
                            DetalleAsignaExistencia.IDSubDetalleSalida = CType(rwDetAsig("IDSubDetalleSalida"), Long)
                            DetalleAsignaExistencia.IDDetalleAsignaExistencia = CType(rwDetAsig("IDDetalleAsignaExistencia"), Long)

                            DetalleAsignaExistencia.Elimina()
                            If DetalleAsignaExistencia.Err Then
                                _Err = DetalleAsignaExistencia.Err
                                _ErrorStr = DetalleAsignaExistencia.ErrorStr
                            End If
                        End If
                        CantidadDesasignada += rwDetAsig("CantidadAsignada")
                        i += 1
                    Loop

                    If Not Err Then
                        'Des Afecta el detalle de salida
                        _AfectaDesAsignaDetalleSalida(DetalleSalida, CantidadDesasignada, _TransaccionDB)
                    End If

                    'Des Asigna el detalle del embarque cuando asi lo requiera
                    If Not Err Then
                        If DetalleSalida.IDEmbarque <> Nothing And DetalleSalida.IDDetalleEmbarque <> Nothing Then
                            _AfectaDesAsignaEmbarque(DetalleSalida, CantidadDesasignada, _TransaccionDB)
                        End If
                    End If

                Else
                    _Err = True
                    _ErrorStr = "No se encontraron los registros de la asignación para el " & " IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida "
                    _ErrorStr &= IDDocumentoSalida & ", " & IDDetalleSalida.ToString & ", " & IDSubDetalleSalida.ToString
                End If
            Else
                _Err = DetalleAsignaExistencia.Err
                _ErrorStr = DetalleAsignaExistencia.ErrorStr
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
        End If
        DetalleSalida = Nothing
        DetalleAsignaExistencia = Nothing
        If Not dsDetAsig Is Nothing Then
            dsDetAsig.Dispose()
            dsDetAsig = Nothing
        End If
        If Not dtDetAsig Is Nothing Then
            dtDetAsig.Dispose()
            dtDetAsig = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Releases every line returned by the DesAsignaExistencia query for the document in one
    ''' transaction. Each row's keys are written to the key properties before the transaction
    ''' overload of _DesAsignaDetalleSalida runs, so those properties end up holding the last line's
    ''' keys. The loop stops at the first error, and everything is then rolled back. An empty result
    ''' does nothing and sets no error.
    ''' </summary>
    Private Sub _DesAsignaDocumento()
        Dim DetalleSalida As New DetalleSalida_Class
        Dim dsDetSal As DataSet
        Dim dtDetSal As DataTable

        DetalleSalida.IDDocumentoSalida = IDDocumentoSalida
        dsDetSal = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DesAsignaExistencia)
        If Not DetalleSalida.Err Then
            dtDetSal = dsDetSal.Tables(0)
            If dtDetSal.Rows.Count > 0 Then
                Dim Cuenta As Integer
                Dim i As Integer
                Dim rwDetSal As DataRow
                Dim TransaccionDB As Object

                Cuenta = dtDetSal.Rows.Count
                i = 0
                TransaccionDB = TipoTransaccionDB("strConnSQL")
                Do While i < Cuenta And Not _Err
                    rwDetSal = dtDetSal.Rows(i)
                    IDDocumentoSalida = CType(rwDetSal("IDDocumentoSalida"), String)
                    IDDetalleSalida = CType(rwDetSal("IDDetalleSalida"), Long)
                    IDSubDetalleSalida = CType(rwDetSal("IDSubDetalleSalida"), Long)
                    _DesAsignaDetalleSalida(TransaccionDB)
                    i += 1
                Loop
                If Not _Err Then
                    TransaccionDB.Commit()
                Else
                    TransaccionDB.Rollback()
                End If

            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
        End If
        DetalleSalida = Nothing
        If Not dsDetSal Is Nothing Then
            dsDetSal.Dispose()
            dsDetSal = Nothing
        End If
        If Not dtDetSal Is Nothing Then
            dtDetSal.Dispose()
            dtDetSal = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same loop on the caller's transaction. The caller commits or rolls back according to the
    ''' error state.
    ''' </summary>
    Private Sub _DesAsignaDocumento(ByVal _TransaccionDB As Object)
        Dim DetalleSalida As New DetalleSalida_Class
        Dim dsDetSal As DataSet
        Dim dtDetSal As DataTable


        DetalleSalida.Comando = _TransaccionDB.Cmd
        DetalleSalida.IDDocumentoSalida = IDDocumentoSalida
        dsDetSal = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DesAsignaExistencia)
        If Not DetalleSalida.Err Then
            dtDetSal = dsDetSal.Tables(0)
            If dtDetSal.Rows.Count > 0 Then
                Dim Cuenta As Integer
                Dim i As Integer
                Dim rwDetSal As DataRow

                Cuenta = dtDetSal.Rows.Count
                i = 0
                Do While i < Cuenta And Not _Err
                    rwDetSal = dtDetSal.Rows(i)
                    IDDocumentoSalida = CType(rwDetSal("IDDocumentoSalida"), String)
                    IDDetalleSalida = CType(rwDetSal("IDDetalleSalida"), Long)
                    IDSubDetalleSalida = CType(rwDetSal("IDSubDetalleSalida"), Long)
                    _DesAsignaDetalleSalida(_TransaccionDB)
                    i += 1
                Loop
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
        End If
        DetalleSalida = Nothing
        If Not dsDetSal Is Nothing Then
            dsDetSal.Dispose()
            dsDetSal = Nothing
        End If
        If Not dtDetSal Is Nothing Then
            dtDetSal.Dispose()
            dtDetSal = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Needs IDDocumentoSalida set to a list, plus IDCompania and IDBodega.
    ''' </summary>
    Public Sub AsignaLote()
        _AsignaLote()
    End Sub
    Public Sub DesAsignaLote()
        _DesAsignaLote()
    End Sub
    ''' <summary>
    ''' Needs IDDocumentoSalida. Transactions are opened and closed inside, following the document's
    ''' back-order type.
    ''' </summary>
    Public Sub AsignaDocumento()
        _AsignaDocumento()
    End Sub

    ''' <summary>
    ''' The caller supplies the transaction and must commit or roll back after checking the error
    ''' state.
    ''' </summary>
    Public Sub AsignaDocumentoCompleto(ByVal _TransaccionDB As Object)
        _AsignaDocumentoCompleto(_TransaccionDB)
    End Sub

    ''' <summary>
    ''' Opens and closes its own transaction for the whole document.
    ''' </summary>
    Public Sub DesAsignaDocumento()
        _DesAsignaDocumento()
    End Sub

    Public Sub DesAsignaDocumento(ByVal _TransaccionDB As Object)
        _DesAsignaDocumento(_TransaccionDB)
    End Sub

    ''' <summary>
    ''' Needs the three key properties set to one line.
    ''' </summary>
    Public Sub DesAsignaDetalleSalida()
        _DesAsignaDetalleSalida()
    End Sub

    ''' <summary>
    ''' The caller supplies the transaction and decides whether to commit.
    ''' </summary>
    Public Sub DesAsignaDetalleSalida(ByVal _TransaccionDB As Object)
        _DesAsignaDetalleSalida(_TransaccionDB)
    End Sub

    ''' <summary>
    ''' The document object made here is reused by every call on this instance, so each assignment
    ''' reloads it by ID first.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Me._DocumentoSalida = New DocumentoSalida_Class
    End Sub

End Class
