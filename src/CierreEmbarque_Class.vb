''' <summary>
''' Closes one shipment detail inside a transaction supplied by the caller, then settles the
''' outbound document lines that were left unfinished. Cierre validates its arguments and stores
''' them in private properties that every later step reads. _Cierre then closes the shipment, loads
''' the truck-loading flag and the warehouse/company flags, runs the backorder review and the
''' strProyecto-specific step, and assigns alternative document numbers when configured. In the
''' backorder review, each partly supplied line is either cancelled as a small quantity or split
''' into a new unassigned line for the remainder; alternatively, whole documents have their pending
''' lines de-assigned and cancelled. Errors travel through the inherited _Err and _ErrorStr fields:
''' each helper copies a failing entity's Err and ErrorStr, and callers test Err before the next
''' step, so the first failure stops the chain.
''' </summary>
Public Class CierreEmbarque_Class
    Inherits EntidadGenerica_Class

    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDUsuario As String
    Private _IDRol As Integer
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Long
    ''' <summary>
    ''' Late-bound transaction holder. Its cmd member becomes the Comando of the document and detail
    ''' entities, and the object itself is passed to the shipment closing and to de-assignment.
    ''' </summary>
    Private _TransaccionDB As Object
    ''' <summary>
    ''' Loaded from the shipment detail; exactly "NO" sends remainders through NoCargaCamion, and
    ''' any other value, including Nothing, goes through SiCargaCamion.
    ''' </summary>
    Private _CargaCamion As String
    ''' <summary>
    ''' Loaded from the warehouse/company configuration; exactly "NO" keeps the per-backorder-type
    ''' handling, and any other value cancels each document's pending lines through
    ''' _RevisaCancelarDocto.
    ''' </summary>
    Private _CancelarDoctoEnCierreEmbarque As String
    ''' <summary>
    ''' Loaded from the warehouse/company configuration; only the exact text "SI" enables the
    ''' alternative numbering step at the end of _Cierre.
    ''' </summary>
    Private _GeneraDoctoAlternativoSal As String

    ''' <summary>
    ''' IDTipoSalida values; _ModificaDocumentoSalida moves General and VinosLicores documents to
    ''' Pendientes.
    ''' </summary>
    Private Enum TipoSalida
        General = 1
        VinosLicores = 2
        Pendientes = 10
    End Enum

    ''' <summary>
    ''' Compared against each row's IDTipoBackOrder column in _RevisaBackOrder; only
    ''' PedidosAbiertosConBackorder changes any data there.
    ''' </summary>
    Private Enum TipoBackOrder
        PedidosCompletos = 1
        PedidosAbiertosSinBackorder = 2
        PedidosAbiertosConBackorder = 3
        PartidasCompletasBackorder = 4
    End Enum

    ''' <summary>
    ''' IDEstadoSurtido values; PorSurtir, SurtidoParcial and SurtidoIncompleto mark a line whose
    ''' shortfall still has to be settled.
    ''' </summary>
    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial = 2
        SurtidoCompleto = 3
        SurtidoIncompleto = 4
        Surtiendo = 5
        Surtido = 6
    End Enum

    ''' <summary>
    ''' Values written to IDMotivoCancelacion: 3 when a remainder becomes a new line, 5 when a whole
    ''' document is cancelled, 6 when the remainder is small enough to drop.
    ''' </summary>
    Private Enum MotivoCancelacion
        PorAsignacionDeSustitutos = 1
        PorInterfaz = 2
        PorGeneracionDeBackOrder = 3
        PorTipoBackorder = 5
        PorCantidadesPequeñas = 6
    End Enum

    ''' <summary>
    ''' A line counts as holding stock when its state is above PorAsignar, i.e. 2, 3 or 4.
    ''' </summary>
    Private Enum EstadoAsignacion
        PorAsignar = 1
        Asignado = 2
        AsignadoParcial = 3
        EnProceso = 4
    End Enum

    ''' <summary>
    ''' Backorder lines created by _IngresaDetalleSalida are stamped GeneracionEnBackorder.
    ''' </summary>
    Private Enum Procedencia
        Importado = 1
        CapturadoPorElUsuario = 2
        GeneracionEnBackorder = 3
        GeneradaEnDivisionDePartidas = 4
        GeneradaPorAsignaciónDeSustitutos = 5
    End Enum

    Private Enum EstadoCarga
        PorCargar = 1
        EnProceso = 2
        Cargado = 3
    End Enum

    Private Enum EstadoEmpaque
        SinEmpacar = 1
        EnProceso = 2
        Empacado = 3
    End Enum

    Private Property IDBodega() As Long
        Get
            Return Me._IDBodega
        End Get
        Set(ByVal Value As Long)
            Me._IDBodega = Value
        End Set
    End Property

    Private Property IDCompania() As Long
        Get
            Return Me._IDCompania
        End Get
        Set(ByVal Value As Long)
            Me._IDCompania = Value
        End Set
    End Property

    Private Property IDUsuario() As String
        Get
            Return Me._IDUsuario
        End Get
        Set(ByVal Value As String)
            Me._IDUsuario = Value
        End Set
    End Property

    Private Property IDRol() As Integer
        Get
            Return Me._IDRol
        End Get
        Set(ByVal Value As Integer)
            Me._IDRol = Value
        End Set
    End Property

    Private Property IDEmbarque() As String
        Get
            Return Me._IDEmbarque
        End Get
        Set(ByVal Value As String)
            Me._IDEmbarque = Value
        End Set
    End Property

    Private Property IDDetalleEmbarque() As Long
        Get
            Return Me._IDDetalleEmbarque
        End Get
        Set(ByVal Value As Long)
            Me._IDDetalleEmbarque = Value
        End Set
    End Property

    Private Property TransaccionDB() As Object
        Get
            Return Me._TransaccionDB
        End Get
        Set(ByVal Value As Object)
            Me._TransaccionDB = Value
        End Set
    End Property

    Private Property CargaCamion() As String
        Get
            Return Me._CargaCamion
        End Get
        Set(ByVal Value As String)
            Me._CargaCamion = Value
        End Set
    End Property

    Private Property CancelarDoctoEnCierreEmbarque() As String
        Get
            Return Me._CancelarDoctoEnCierreEmbarque
        End Get
        Set(ByVal Value As String)
            Me._CancelarDoctoEnCierreEmbarque = Value
        End Set
    End Property

    Private Property GeneraDoctoAlternativoSal() As String
        Get
            Return Me._GeneraDoctoAlternativoSal
        End Get
        Set(ByVal Value As String)
            Me._GeneraDoctoAlternativoSal = Value
        End Set
    End Property

    ''' <summary>
    ''' Draws the next alternative outbound-document number for the given warehouse and company and
    ''' returns it through the ByRef argument. On failure the argument holds whatever
    ''' GeneraSecuencia returned, and Err carries the sequence error.
    ''' </summary>
    Private Sub _SecuenciaDocumentoAlternativo(ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByRef _DocumentoAlternativo As String)

        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecDoctoSalidaAlternativo)

        oSecuencia.IDBodega = _IDBodega
        oSecuencia.IDCompania = _IDCompania
        _DocumentoAlternativo = oSecuencia.GeneraSecuencia

        ' Err is written on both outcomes, so after this call it reflects only the sequence
        ' request and no earlier state.
        If oSecuencia.Err = False Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = oSecuencia.Err
            Me._ErrorStr = oSecuencia.ErrorStr
        End If

        oSecuencia = Nothing
    End Sub

    ''' <summary>
    ''' Gives one outbound document a fresh alternative number, then writes that same number to the
    ''' document and to its detail lines for this shipment detail. The document header is written
    ''' first; if that fails, the detail lines are not touched. If the sequence fails, nothing is
    ''' written.
    ''' </summary>
    Private Sub _ModificaDocumentoAlternativo(ByVal _IDEmbarque As String, _
                                              ByVal _IDDetalleEmbarque As Integer, _
                                              ByVal _IDDocumentoSalida As String, _
                                              ByVal _IDBodega As Long, _
                                              ByVal _IDCompania As Long)

        Dim oDocumentoSalida As New DocumentoSalida_Class
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim _DocumentoAlternativo As String

        _SecuenciaDocumentoAlternativo(_IDBodega, _IDCompania, _DocumentoAlternativo)

        ' The sequence routine has just set Err, so this test reflects the number draw alone.
        If Me._Err = False Then

            oDocumentoSalida.Comando = Me.TransaccionDB.cmd
            oDocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
            oDocumentoSalida.DocumentoAlternativo = _DocumentoAlternativo
            oDocumentoSalida.Modifica(DocumentoSalida_Class.TipoModificacion.DocumentoAlternativo)

            If oDocumentoSalida.Err = False Then

                ' The detail update is keyed by shipment, shipment detail and document, so only
                ' this document's lines in this shipment detail get the number.
                oDetalleSalida.Comando = Me.TransaccionDB.cmd
                oDetalleSalida.IDEmbarque = _IDEmbarque
                oDetalleSalida.IDDetalleEmbarque = _IDDetalleEmbarque
                oDetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
                oDetalleSalida.DocumentoAlternativo = _DocumentoAlternativo
                oDetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.DocumentoAlternativo)

                If oDetalleSalida.Err = False Then
                    Me._Err = False
                    Me._ErrorStr = Nothing
                Else
                    Me._Err = oDetalleSalida.Err
                    Me._ErrorStr = oDetalleSalida.ErrorStr
                End If

            Else
                Me._Err = oDocumentoSalida.Err
                Me._ErrorStr = oDocumentoSalida.ErrorStr
            End If

        End If

        oDetalleSalida = Nothing
        oDocumentoSalida = Nothing

    End Sub

    ''' <summary>
    ''' Assigns alternative numbers to the shipment detail's documents that have supplied-and-loaded
    ''' quantity. A document is skipped when that count is zero or when its exit type appears in the
    ''' ListaDoctosNoCarga setting. If the query returns no documents, Err is set, so closing fails
    ''' for a shipment detail with nothing qualifying.
    ''' </summary>
    Private Sub _DocumentoSalidaEnEmbarque()

        Dim oDocumentoSalida As New DocumentoSalida_Class
        Dim oDetalleSalida As New DetalleSalida_Class
        Dim Cantidad As Double, oDatos As DataSet, tbDatos As DataTable, i As Integer = 0
        Dim IDDocumentoSalida As String, IDBodega As Long, IDCompania As Long, IDTipoSalida As String
        ' Requires the ListaDoctosNoCarga key in AppSettings; GetValues returns Nothing for a
        ' missing key, and GetValue(0) then throws instead of setting Err.
        Dim Doctos2MovMenosCargados As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("ListaDoctosNoCarga").GetValue(0)

        oDocumentoSalida.Comando = Me.TransaccionDB.cmd
        oDocumentoSalida.IDEmbarque = Me.IDEmbarque
        oDocumentoSalida.IDDetalleEmbarque = Me.IDDetalleEmbarque
        oDatos = oDocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosAlMenosCerrado)

        If oDocumentoSalida.Err = False Then

            tbDatos = oDatos.Tables(0)

            If tbDatos.Rows.Count > 0 Then

                ' K is not read; rows are addressed through i, which starts at 0 and goes up by
                ' one per row, so both walk the table in the same order.
                For Each K As DataRow In tbDatos.Rows

                    IDDocumentoSalida = CStr(tbDatos.Rows(i).Item("IDDocumentoSalida"))
                    IDBodega = CLng(tbDatos.Rows(i).Item("IDBodega"))
                    IDCompania = CLng(tbDatos.Rows(i).Item("IDCompania"))
                    IDTipoSalida = CStr(tbDatos.Rows(i).Item("IDTipoSalida"))

                    oDetalleSalida.Comando = Me.TransaccionDB.cmd
                    oDetalleSalida.IDDocumentoSalida = IDDocumentoSalida
                    ' One DetalleSalida object is reused for every document; only
                    ' IDDocumentoSalida changes before each count.
                    Cantidad = oDetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorCantidadSurtidaCargada)

                    If oDetalleSalida.Err = False Then

                        If Cantidad > 0.0 Then

                            ' InStr matches the type text anywhere in the list string. With a list
                            ' of "2,4", type "4" gives 3 and is skipped, while type "3" gives 0
                            ' and is numbered.
                            If InStr(Doctos2MovMenosCargados, IDTipoSalida) = 0 Then
                                Call _ModificaDocumentoAlternativo(Me.IDEmbarque, Me.IDDetalleEmbarque, IDDocumentoSalida, IDBodega, IDCompania)
                            End If

                            ' Err is set only by _ModificaDocumentoAlternativo inside this loop,
                            ' so a numbering failure stops the walk and leaves later documents
                            ' unnumbered.
                            If Me._Err Then
                                Exit For
                            End If

                        End If

                        i = i + 1

                    Else
                        Me._Err = oDetalleSalida.Err
                        Me._ErrorStr = oDetalleSalida.ErrorStr
                        Exit For
                    End If

                Next

            Else
                ' An empty result is reported as an error, not as nothing to do.
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad DocumentoSalida para el IDEmbarque " & Me.IDEmbarque & " DetalleEmbarque " & Me.IDDetalleEmbarque
            End If

        Else
            Me._Err = oDocumentoSalida.Err
            Me._ErrorStr = oDocumentoSalida.ErrorStr
        End If

        oDocumentoSalida = Nothing
        If Not oDatos Is Nothing Then
            oDatos.Dispose()
            oDatos = Nothing
        End If

        If Not tbDatos Is Nothing Then
            tbDatos.Dispose()
            tbDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Moves a General (1) or VinosLicores (2) document to Pendientes (10) and saves only the exit
    ''' type. Any other type is left as is, and Err is cleared.
    ''' </summary>
    Private Sub _ModificaDocumentoSalida(ByVal _DocumentoSalida As LORSANIX.DocumentoSalida_Class)

        If _DocumentoSalida.IDTipoSalida = CInt(TipoSalida.General) Or _
           _DocumentoSalida.IDTipoSalida = CInt(TipoSalida.VinosLicores) Then

            _DocumentoSalida.IDTipoSalida = CInt(TipoSalida.Pendientes)
            _DocumentoSalida.Modifica(DocumentoSalida_Class.TipoModificacion.TipoSalida)

            If Not _DocumentoSalida.Err Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = _DocumentoSalida.Err
                Me._ErrorStr = _DocumentoSalida.ErrorStr
            End If

        Else
            Me._Err = False
            Me._ErrorStr = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Runs two counts over the same document's lines: lines with no cancellation motive and lines
    ''' supplied in full. A failure in either count is copied to Err, and the second count runs only
    ''' if the first succeeded.
    ''' </summary>
    Private Sub _RevisaDetalleSalida(ByVal _DocumentoSalida As LORSANIX.DocumentoSalida_Class)

        Dim oDetalleSalida As New DetalleSalida_Class
        Dim DetallesDoctoSalida, DetallesSurtidoCom As Long

        oDetalleSalida.Comando = Me.TransaccionDB.cmd
        oDetalleSalida.IDDocumentoSalida = _DocumentoSalida.IDDocumentoSalida
        DetallesDoctoSalida = CLng(oDetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorDocumentoSinMotivoCancelacion))

        If oDetalleSalida.Err = False Then

            DetallesSurtidoCom = CLng(oDetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaSurtidoCompleto))

            If oDetalleSalida.Err = False Then

                If DetallesDoctoSalida = DetallesSurtidoCom Then
                    Me._Err = False
                    Me._ErrorStr = Nothing
                Else
                    Me._Err = False
                    Me._ErrorStr = Nothing
                End If

            Else
                Me._Err = oDetalleSalida.Err
                Me._ErrorStr = oDetalleSalida.ErrorStr
            End If

        Else
            Me._Err = oDetalleSalida.Err
            Me._ErrorStr = oDetalleSalida.ErrorStr
        End If

        oDetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Walks the documents found in this warehouse, company and shipment detail and checks each
    ''' one's lines through _RevisaDetalleSalida. It stops at the first error. An empty result sets
    ''' Err.
    ''' </summary>
    Private Sub _RevisaDocumentoSalida()

        Dim oDocumentoSalida As New DocumentoSalida_Class, oDatos As DataSet, tbDatos As DataTable
        Dim i As Integer = 0

        oDocumentoSalida.Comando = Me.TransaccionDB.cmd
        oDocumentoSalida.IDBodega = Me.IDBodega
        oDocumentoSalida.IDCompania = Me.IDCompania
        oDocumentoSalida.IDEmbarque = Me.IDEmbarque
        oDocumentoSalida.IDDetalleEmbarque = Me.IDDetalleEmbarque
        oDatos = oDocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.EnEmbarque)

        If oDocumentoSalida.Err = False Then

            tbDatos = oDatos.Tables(0)

            If tbDatos.Rows.Count > 0 Then

                For Each K As DataRow In tbDatos.Rows

                    ' Err is cleared at the start of each row so that the test after the call sees
                    ' only this document's outcome.
                    Me._Err = False
                    Me._ErrorStr = Nothing

                    ' The same DocumentoSalida object, with its Comando and filter keys, is
                    ' reused; only the document id and exit type change per row.
                    oDocumentoSalida.IDDocumentoSalida = CStr(tbDatos.Rows(i).Item("IDDocumentoSalida"))
                    oDocumentoSalida.IDTipoSalida = CInt(tbDatos.Rows(i).Item("IDTipoSalida"))
                    Call Me._RevisaDetalleSalida(oDocumentoSalida)

                    'Si falla alguna llamada tronamos el ciclo de una vez
                    If Me.Err = True Then
                        Exit For
                    Else
                        i = i + 1
                    End If

                Next

            Else
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad DocumentoSalida para el IDEmbarque " & Me.IDEmbarque & " IDDetalleEmbarque " & Me.IDDetalleEmbarque.ToString
            End If

        Else
            Me._Err = oDocumentoSalida.Err
            Me._ErrorStr = oDocumentoSalida.ErrorStr
        End If

        oDocumentoSalida = Nothing
        If Not oDatos Is Nothing Then
            oDatos.Dispose()
            oDatos = Nothing
        End If

        If Not tbDatos Is Nothing Then
            tbDatos.Dispose()
            tbDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The strProyecto setting picks the extra closing step. VELLERA and any unlisted value add
    ''' none.
    ''' </summary>
    Private Sub _CierrePorProyecto()

        ' Requires the strProyecto key in AppSettings; a missing key makes GetValues return
        ' Nothing and the GetValue(0) call throw.
        Dim Proyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        Select Case Proyecto

            Case "VELLERA"

            Case "SERVICIAL"
                ' SERVICIAL re-reads the shipment's documents and counts their lines; no data is
                ' changed in that step.
                Call _RevisaDocumentoSalida()

            Case "LANLATIX"
                ' LANLATIX numbers documents here without consulting GeneraDoctoAlternativoSal,
                ' and _Cierre skips its own numbering step for this project.
                Call _DocumentoSalidaEnEmbarque()

        End Select

    End Sub

    ''' <summary>
    ''' Stamps a cancellation motive on a detail line and saves only that field. The object must
    ''' already carry its keys and Comando, which every caller in this class sets. Err is
    ''' overwritten with the result of the update.
    ''' </summary>
    Private Sub _ModificaDetalleSalida(ByVal _DetalleSalida As LORSANIX.DetalleSalida_Class, _
                                       ByVal iIDMotivoCancelacion As Integer)

        _DetalleSalida.IDMotivoCancelacion = iIDMotivoCancelacion
        _DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.MotivoCancelacion)

        If Not _DetalleSalida.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = _DetalleSalida.Err
            Me._ErrorStr = _DetalleSalida.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Cancels, with motive PorTipoBackorder, every line of the document that the
    ''' DetallesDeUnDocumentoSinEmbarqueParaCancelar query returns. Stock assigned to a line is
    ''' released first. A zero count is success with no change; the walk stops at the first failing
    ''' line.
    ''' </summary>
    Private Sub _RevisaCancelarDocto(ByVal sIDDocumentoSalida As String)

        Dim oDetalleSalida As New DetalleSalida_Class
        Dim oAsignaExistencia As New AsignaExistencia_Class
        Dim oDatos As DataSet, tbDatos As DataTable
        Dim i As Integer, iCuenta As Long

        oDetalleSalida.Comando = Me.TransaccionDB.cmd
        oDetalleSalida.IDDocumentoSalida = sIDDocumentoSalida
        ' The count runs before the row query so that a document with nothing to cancel ends here
        ' with Err False.
        iCuenta = CLng(oDetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaDetallesDeUnDocumentoSinEmbarqueParaCancelar))

        If oDetalleSalida.Err = False Then

            If iCuenta > 0 Then

                oDatos = oDetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoSinEmbarqueParaCancelar)

                If Not oDetalleSalida.Err Then

                    tbDatos = oDatos.Tables(0)

                    If tbDatos.Rows.Count > 0 Then

                        For Each K As DataRow In tbDatos.Rows

                            Me._Err = False
                            Me._ErrorStr = Nothing

                            oDetalleSalida.IDDocumentoSalida = CStr(tbDatos.Rows(i).Item("IDDocumentoSalida"))
                            oDetalleSalida.IDDetalleSalida = CLng(tbDatos.Rows(i).Item("IDDetalleSalida"))
                            oDetalleSalida.IDSubDetalleSalida = CLng(tbDatos.Rows(i).Item("IDSubDetalleSalida"))
                            ' IIf maps a null column to Nothing, and CDbl and CInt turn Nothing
                            ' into 0; a null quantity or state is therefore treated as unassigned.
                            oDetalleSalida.CantidadAsignada = CDbl(IIf(tbDatos.Rows(i).IsNull("CantidadAsignada"), Nothing, tbDatos.Rows(i).Item("CantidadAsignada")))
                            oDetalleSalida.IDEstadoAsignacion = CInt(IIf(tbDatos.Rows(i).IsNull("IDEstadoAsignacion"), Nothing, tbDatos.Rows(i).Item("IDEstadoAsignacion")))

                            'Si tiene cantidad asignada se hace la desasignación antes de modificar el detalle de salida
                            If oDetalleSalida.CantidadAsignada <> 0.0 And _
                               oDetalleSalida.CantidadAsignada > 0.0 And _
                               oDetalleSalida.IDEstadoAsignacion <> 0 And _
                               oDetalleSalida.IDEstadoAsignacion > CInt(EstadoAsignacion.PorAsignar) Then

                                ' De-assignment runs before the motive is written and uses the
                                ' same transaction. If it fails, the line keeps its motive, and
                                ' Err stops the loop.
                                oAsignaExistencia.IDDocumentoSalida = oDetalleSalida.IDDocumentoSalida
                                oAsignaExistencia.IDDetalleSalida = oDetalleSalida.IDDetalleSalida
                                oAsignaExistencia.IDSubDetalleSalida = oDetalleSalida.IDSubDetalleSalida
                                oAsignaExistencia.DesAsignaDetalleSalida(Me.TransaccionDB)

                                If Not oAsignaExistencia.Err Then

                                    Call _ModificaDetalleSalida(oDetalleSalida, CInt(MotivoCancelacion.PorTipoBackorder))

                                Else
                                    Me._Err = oAsignaExistencia.Err
                                    Me._ErrorStr = oAsignaExistencia.ErrorStr
                                End If

                            Else
                                ' A line with no positive assignment, or still PorAsignar, is
                                ' cancelled directly.
                                Call _ModificaDetalleSalida(oDetalleSalida, CInt(MotivoCancelacion.PorTipoBackorder))
                            End If

                            If Me.Err = True Then
                                Exit For
                            Else
                                i = i + 1
                            End If

                        Next

                    Else
                        ' Reached when the count was positive but the row query came back empty;
                        ' this is reported as missing data.
                        Me._Err = True
                        Me._ErrorStr = "Falta información en la entidad DetalleSalida para el IDDocumentoSalida " & sIDDocumentoSalida
                    End If

                Else
                    Me._Err = oDetalleSalida.Err
                    Me._ErrorStr = oDetalleSalida.ErrorStr
                End If

            Else
                ' Nothing to cancel for this document is treated as success.
                Me._Err = False
                Me._ErrorStr = Nothing
            End If

        Else
            Me._Err = oDetalleSalida.Err
            Me._ErrorStr = oDetalleSalida.ErrorStr
        End If

        oDetalleSalida = Nothing
        oAsignaExistencia = Nothing
        If Not oDatos Is Nothing Then
            oDatos.Dispose()
            oDatos = Nothing
        End If

        If Not tbDatos Is Nothing Then
            tbDatos.Dispose()
            tbDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Inserts a copy of an existing line as a fresh backorder line for _Cantidad units. It takes
    ''' the next sub-detail number, resets every workflow state to its first value, detaches the
    ''' line from any shipment and zeroes all progress quantities. If the sub-detail lookup fails,
    ''' nothing is inserted.
    ''' </summary>
    Private Sub _IngresaDetalleSalida(ByVal _DetalleSalidaNuevo As LORSANIX.DetalleSalida_Class, _
                                      ByVal _Cantidad As Double)

        ' The new line keeps the source's document and detail ids; its sub-detail is one above
        ' maxSubDetalle, so it does not overwrite the line it was copied from.
        _DetalleSalidaNuevo.IDSubDetalleSalida = _DetalleSalidaNuevo.maxSubDetalle() + 1L

        If Not _DetalleSalidaNuevo.Err Then

            _DetalleSalidaNuevo.IDEstadoAsignacion = CInt(EstadoAsignacion.PorAsignar)
            _DetalleSalidaNuevo.IDEstadoSurtido = CInt(EstadoSurtido.PorSurtir)
            _DetalleSalidaNuevo.IDEstadoEmpaque = CInt(EstadoEmpaque.SinEmpacar)
            _DetalleSalidaNuevo.IDEstadoCarga = CInt(EstadoCarga.PorCargar)
            _DetalleSalidaNuevo.IDProcedencia = CInt(Procedencia.GeneracionEnBackorder)
            ' Clearing the shipment keys leaves the remainder free to go on a later shipment
            ' instead of the one being closed.
            _DetalleSalidaNuevo.IDEmbarque = Nothing
            _DetalleSalidaNuevo.IDDetalleEmbarque = Nothing
            _DetalleSalidaNuevo.SecuenciaCarga = Nothing

            ' Only the required quantity carries over; assigned, pre-supplied, supplied, packed
            ' and loaded all restart at zero.
            _DetalleSalidaNuevo.CantidadRequerida = _Cantidad
            _DetalleSalidaNuevo.CantidadAsignada = 0.0
            _DetalleSalidaNuevo.CantidadXPresurtir = 0.0
            _DetalleSalidaNuevo.CantidadPresurtida = 0.0
            _DetalleSalidaNuevo.CantidadSurtida = 0.0
            _DetalleSalidaNuevo.CantidadEmpacada = 0.0
            _DetalleSalidaNuevo.CantidadCargada = 0.0

            _DetalleSalidaNuevo.Agrega()

            If Not _DetalleSalidaNuevo.Err Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = _DetalleSalidaNuevo.Err
                Me._ErrorStr = _DetalleSalidaNuevo.ErrorStr
            End If

        Else
            Me._Err = _DetalleSalidaNuevo.Err
            Me._ErrorStr = _DetalleSalidaNuevo.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Reloads the full record of the line being backordered into a new object with the
    ''' transaction's command, then inserts the copy. The quantity passed is the caller's
    ''' already-reduced CantidadRequerida, so the new line holds only the remainder.
    ''' </summary>
    Private Sub _DatosDetalleSalidaNuevo(ByVal _DetalleSalida As LORSANIX.DetalleSalida_Class)

        Dim oDetalleSalida As New DetalleSalida_Class
        oDetalleSalida.Comando = Me.TransaccionDB.cmd
        oDetalleSalida.IDDocumentoSalida = _DetalleSalida.IDDocumentoSalida
        oDetalleSalida.IDDetalleSalida = _DetalleSalida.IDDetalleSalida
        oDetalleSalida.IDSubDetalleSalida = _DetalleSalida.IDSubDetalleSalida
        ' Only the three keys are set before SeleccionaProceso; every other field of the copy
        ' comes from the stored record.
        oDetalleSalida.SeleccionaProceso()
        If oDetalleSalida.Err = False Then

            _IngresaDetalleSalida(oDetalleSalida, _DetalleSalida.CantidadRequerida)

        Else
            Me._Err = oDetalleSalida.Err
            Me._ErrorStr = oDetalleSalida.ErrorStr
        End If
        oDetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Looks up the product's largest presentation for the line's company and returns CajaXConjunto
    ''' and UnidadXCaja through ByRef arguments. Only the first row is used. An empty result sets
    ''' Err with a missing-data message, and the outputs keep their incoming values.
    ''' </summary>
    Private Sub _BuscaArmado(ByVal _DetalleSalida As DetalleSalida_Class, _
                             ByRef _CajaXConjunto As Integer, _
                             ByRef _UnidadXCaja As Double)

        Dim oArmado As New Armado_Class, oDatos As DataSet, tbDatos As DataTable
        Dim i As Integer = 0

        oArmado.IDCompania = CInt(_DetalleSalida.IDCompania)
        oArmado.IDProducto = _DetalleSalida.IDProducto
        oDatos = oArmado.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)

        If oArmado.Err = False Then

            tbDatos = oDatos.Tables(0)

            If tbDatos.Rows.Count > 0 Then

                oArmado.CajaXConjunto = CInt(tbDatos.Rows(i).Item("CajaXConjunto"))
                oArmado.UnidadXCaja = CDbl(tbDatos.Rows(i).Item("UnidadXCaja"))
                _CajaXConjunto = oArmado.CajaXConjunto
                _UnidadXCaja = oArmado.UnidadXCaja

            Else
                ' RevisaPorcentajeCancelacion clears this error and treats a missing presentation
                ' as no automatic cancellation.
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad Armado para el IDCompania" & oArmado.IDCompania.ToString & " IDProducto " & oArmado.IDProducto
            End If

        Else
            Me._Err = oArmado.Err
            Me._ErrorStr = oArmado.ErrorStr
        End If

        If Not oDatos Is Nothing Then
            oDatos.Dispose()
            oDatos = Nothing
        End If

        If Not tbDatos Is Nothing Then
            tbDatos.Dispose()
            tbDatos = Nothing
        End If

        oArmado = Nothing
    End Sub

    ''' <summary>
    ''' Reads the product's cancellation percentage for the line's company and returns it through
    ''' the ByRef argument. On error the argument is left untouched and Err is set.
    ''' </summary>
    Private Sub _DatosCriterioSurtido(ByVal _DetalleSalida As LORSANIX.DetalleSalida_Class, _
                                      ByRef _PorcentajeCancelacion As Double)

        Dim oCriterioSurtido As New CriterioSurtido_Class
        oCriterioSurtido.IDCompania = _DetalleSalida.IDCompania
        oCriterioSurtido.IDProducto = _DetalleSalida.IDProducto
        oCriterioSurtido.SeleccionaProceso()

        If Not oCriterioSurtido.Err Then
            ' The IIf returns PorcentajeCancelacion in both branches, so a stored 0 stays 0 and
            ' gives a zero threshold.
            _PorcentajeCancelacion = CDbl(IIf(oCriterioSurtido.PorcentajeCancelacion = 0, 0, oCriterioSurtido.PorcentajeCancelacion))
        Else
            Me._Err = oCriterioSurtido.Err
            Me._ErrorStr = oCriterioSurtido.ErrorStr
        End If

        oCriterioSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Decides whether a remainder is small enough to drop. The threshold is UnidadXCaja ×
    ''' percentage / 100, and the answer is True when the remainder is at most that. If the
    ''' criterion lookup fails, it returns False with Err set. If the presentation lookup fails, it
    ''' returns False with Err cleared, so the caller creates a backorder line instead.
    ''' </summary>
    Private Function RevisaPorcentajeCancelacion(ByVal _DetalleSalida As LORSANIX.DetalleSalida_Class, _
                                                 ByVal _CantidadRequerida As Double) As Boolean

        Dim _Cancela As Double, _Conjunto As Double, _PorcentajeCancelacion As Double
        Dim _CajaXConjunto As Integer, _UnidadXCaja As Double, Cancelar As Boolean

        Call _DatosCriterioSurtido(_DetalleSalida, _PorcentajeCancelacion)

        If Not Me._Err Then

            ' Runs only after the percentage was read without error; its failure is handled
            ' differently from a criterion failure.
            Call _BuscaArmado(_DetalleSalida, _CajaXConjunto, _UnidadXCaja)

            If Not Me._Err Then

                'Se calcula el conjunto
                _Conjunto = _UnidadXCaja
                'Se calcula el % para la cancelación automática
                _Cancela = _Conjunto * (_PorcentajeCancelacion / 100)

                ' Example: UnidadXCaja 12 and 25 % give a threshold of 3. A remainder of 3 is
                ' cancelled, and a remainder of 4 becomes a new line.
                If _CantidadRequerida <= _Cancela Then
                    Cancelar = True
                Else
                    Cancelar = False
                End If

            Else
                ' A missing presentation is not fatal: the error is discarded and the line is
                ' backordered.
                Me._Err = False
                Me._ErrorStr = Nothing
                Cancelar = False
            End If

        End If

        Return Cancelar

    End Function

    ''' <summary>
    ''' Handles a short line on a shipment that loads trucks. The shortfall test uses supplied
    ''' quantity, but the remainder subtracts loaded quantity. Example: required 10, supplied 8,
    ''' loaded 5 → 10 &gt; 8 passes and the remainder is 5. The remainder is then dropped with
    ''' motive 6 or split off with motive 3.
    ''' </summary>
    Private Sub SiCargaCamion(ByVal _DetalleSalida As LORSANIX.DetalleSalida_Class)

        If _DetalleSalida.CantidadRequerida > IIf(_DetalleSalida.CantidadSurtida = 0.0, 0, _DetalleSalida.CantidadSurtida) Then

            ' This mutates the caller's object; _DatosDetalleSalidaNuevo later reads the reduced
            ' CantidadRequerida as the new line's quantity.
            _DetalleSalida.CantidadRequerida -= IIf(_DetalleSalida.CantidadCargada = 0.0, 0, _DetalleSalida.CantidadCargada)

            ' True is only returned with Err False, so the cancel branch needs no separate error
            ' test; a criterion failure returns False and is caught by the ElseIf.
            If RevisaPorcentajeCancelacion(_DetalleSalida, _DetalleSalida.CantidadRequerida) Then
                Call _ModificaDetalleSalida(_DetalleSalida, CInt(MotivoCancelacion.PorCantidadesPequeñas))
            ElseIf Not Me.Err Then
                Call _DatosDetalleSalidaNuevo(_DetalleSalida)

                If Not Me.Err Then
                    Call _ModificaDetalleSalida(_DetalleSalida, CInt(MotivoCancelacion.PorGeneracionDeBackOrder))
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles a short line on a shipment that does not load trucks. The remainder is required
    ''' minus supplied. Example: required 10, supplied 4 → 6 remaining; with a threshold of 5, the 6
    ''' units become a new line and the original is marked motive 3. With a threshold of 6 or more,
    ''' the original is cancelled with motive 6.
    ''' </summary>
    Private Sub NoCargaCamion(ByVal _DetalleSalida As LORSANIX.DetalleSalida_Class)

        Dim Cancelar As Boolean

        If _DetalleSalida.CantidadRequerida > IIf(_DetalleSalida.CantidadSurtida = 0.0, 0, _DetalleSalida.CantidadSurtida) Then

            ' The reduced value stays on the object so that the new line is created for the
            ' remainder only.
            _DetalleSalida.CantidadRequerida -= IIf(_DetalleSalida.CantidadSurtida = 0.0, 0, _DetalleSalida.CantidadSurtida)
            Cancelar = RevisaPorcentajeCancelacion(_DetalleSalida, _DetalleSalida.CantidadRequerida)

            If Not Me.Err Then
                If Cancelar Then
                    Call _ModificaDetalleSalida(_DetalleSalida, CInt(MotivoCancelacion.PorCantidadesPequeñas))
                Else

                    ' The original line is marked as backordered only after its replacement row
                    ' was inserted without error.
                    Call _DatosDetalleSalidaNuevo(_DetalleSalida)

                    If Not Me.Err Then
                        Call _ModificaDetalleSalida(_DetalleSalida, CInt(MotivoCancelacion.PorGeneracionDeBackOrder))
                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Acts only on lines with no cancellation motive yet (null reads as 0) whose supply state is
    ''' PorSurtir, SurtidoParcial or SurtidoIncompleto. The CargaCamion flag chooses how the
    ''' remainder is measured. Any other line is left alone, with Err cleared.
    ''' </summary>
    Private Sub _PedidosAbiertosConBackorder(ByVal _DetalleSalida As LORSANIX.DetalleSalida_Class)

        If _DetalleSalida.IDMotivoCancelacion = 0 Then

            If _DetalleSalida.IDEstadoSurtido = CInt(EstadoSurtido.PorSurtir) Or
               _DetalleSalida.IDEstadoSurtido = CInt(EstadoSurtido.SurtidoParcial) Or
               _DetalleSalida.IDEstadoSurtido = CInt(EstadoSurtido.SurtidoIncompleto) Then

                'Para los productos que no se han surtido completos se cancela el faltante y se genera un detalle de salida.

                If CargaCamion = "NO" Then
                    Call NoCargaCamion(_DetalleSalida)
                Else
                    Call SiCargaCamion(_DetalleSalida)
                End If

            Else
                Me._Err = False
                Me._ErrorStr = Nothing
            End If

        Else
            Me._Err = False
            Me._ErrorStr = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Loads every detail line of this shipment detail and settles it according to
    ''' CancelarDoctoEnCierreEmbarque. With "NO", only open-with-backorder lines are processed, one
    ''' at a time. Otherwise, each document met is cancelled once through _RevisaCancelarDocto. The
    ''' walk stops at the first error, and an empty result sets Err.
    ''' </summary>
    Private Sub _RevisaBackOrder()

        Dim oDetalleSalida As New DetalleSalida_Class, oDatos As DataSet, tbDatos As DataTable
        Dim i As Integer = 0, iTipoBack As Integer, UltimoDocto As String = Nothing

        oDetalleSalida.Comando = Me.TransaccionDB.cmd
        oDetalleSalida.IDEmbarque = Me.IDEmbarque
        ' CInt throws OverflowException for a shipment detail id outside the Integer range.
        oDetalleSalida.IDDetalleEmbarque = CInt(Me.IDDetalleEmbarque)
        oDatos = oDetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeDetalleEmbarque)

        If oDetalleSalida.Err = False Then

            tbDatos = oDatos.Tables(0)

            If tbDatos.Rows.Count > 0 Then

                ' Rows are addressed through i, which each branch below advances by exactly one
                ' unless the loop exits, keeping it aligned with K.
                For Each K As DataRow In tbDatos.Rows

                    Me._Err = False
                    Me._ErrorStr = Nothing

                    oDetalleSalida.IDDocumentoSalida = CStr(tbDatos.Rows(i).Item("IDDocumentoSalida"))
                    oDetalleSalida.IDDetalleSalida = CLng(tbDatos.Rows(i).Item("IDDetalleSalida"))
                    oDetalleSalida.IDSubDetalleSalida = CLng(tbDatos.Rows(i).Item("IDSubDetalleSalida"))
                    oDetalleSalida.IDCompania = CLng(tbDatos.Rows(i).Item("IDCompania"))
                    oDetalleSalida.IDProducto = CStr(tbDatos.Rows(i).Item("IDProducto"))
                    ' Null motive, state, supplied or loaded columns become 0 through IIf
                    ' returning Nothing. A line with no motive therefore passes the
                    ' IDMotivoCancelacion = 0 test downstream.
                    oDetalleSalida.IDMotivoCancelacion = CInt(IIf(tbDatos.Rows(i).IsNull("IDMotivoCancelacion"), Nothing, tbDatos.Rows(i).Item("IDMotivoCancelacion")))
                    oDetalleSalida.IDEstadoSurtido = CInt(IIf(tbDatos.Rows(i).IsNull("IDEstadoSurtido"), Nothing, tbDatos.Rows(i).Item("IDEstadoSurtido")))
                    oDetalleSalida.CantidadRequerida = CDbl(tbDatos.Rows(i).Item("CantidadRequerida"))
                    oDetalleSalida.CantidadSurtida = CDbl(IIf(tbDatos.Rows(i).IsNull("CantidadSurtida"), Nothing, tbDatos.Rows(i).Item("CantidadSurtida")))
                    oDetalleSalida.CantidadCargada = CDbl(IIf(tbDatos.Rows(i).IsNull("CantidadCargada"), Nothing, tbDatos.Rows(i).Item("CantidadCargada")))
                    ' IDTipoBackOrder and CantidadRequerida are converted without a null check, so
                    ' a null in either throws instead of setting Err.
                    iTipoBack = CInt(tbDatos.Rows(i).Item("IDTipoBackOrder"))

                    'Cuando se pide que no se cancele el docto el proceso tiene que ser el viejo y no se requiere validar los motivos porque por ley no se cancelan documentos
                    If CancelarDoctoEnCierreEmbarque = "NO" Then

                        Select Case iTipoBack

                            Case CInt(TipoBackOrder.PedidosCompletos)
                                'Se dejan como estan
                                i = i + 1

                            Case CInt(TipoBackOrder.PedidosAbiertosSinBackorder)
                                'Se dejan como están
                                i = i + 1

                            ' The reused oDetalleSalida is changed by the backorder handlers; the
                            ' next row reassigns every field read here before it is used again.
                            Case CInt(TipoBackOrder.PedidosAbiertosConBackorder)

                                'Se van a cancelar los sobrantes del o los productos y se van a generar detalles de salida para el sobrante
                                Call _PedidosAbiertosConBackorder(oDetalleSalida)

                                If Me.Err = True Then
                                    Exit For
                                Else
                                    i = i + 1
                                End If

                            Case CInt(TipoBackOrder.PartidasCompletasBackorder)
                                'Se dejan como están a reserva de que se asigne lo que falte
                                i = i + 1

                            Case Else
                                i = i + 1

                        End Select

                    Else
                        'Pide que todos los documentos se cancelen y se trasladen al siguiente turno

                        'Se revisa si el documento es diferente al anterior por eso se compara ultimodocto contra el documento de salida actual
                        If UltimoDocto <> oDetalleSalida.IDDocumentoSalida Then

                            ' Only a document equal to the previous row's is skipped, so each run
                            ' of consecutive rows for one document triggers a single cancellation
                            ' pass. UltimoDocto starts as Nothing, which compares as an empty
                            ' string.
                            UltimoDocto = oDetalleSalida.IDDocumentoSalida

                            Call _RevisaCancelarDocto(UltimoDocto)

                            If Me.Err = True Then
                                Exit For
                            Else
                                i = i + 1
                            End If

                        Else
                            'Ya se comprobó el documento en turno, si los dos documentos son iguales no se hace nada más y se salta al siguiente registro
                            i = i + 1
                        End If

                    End If

                Next

            Else
                ' An empty detail set is reported as missing data, which also stops the rest of
                ' _Cierre.
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad DetalleSalida para el IDEmbarque " & Me.IDEmbarque & " IDDetalleEmbarque " & Me.IDDetalleEmbarque.ToString
            End If

        Else
            Me._Err = oDetalleSalida.Err
            Me._ErrorStr = oDetalleSalida.ErrorStr
        End If

        If Not oDatos Is Nothing Then
            oDatos.Dispose()
            oDatos = Nothing
        End If

        If Not tbDatos Is Nothing Then
            tbDatos.Dispose()
            tbDatos = Nothing
        End If

        oDetalleSalida = Nothing
    End Sub

    ''' <summary>
    ''' Reads the warehouse/company configuration and keeps its two closing flags on this object for
    ''' _RevisaBackOrder and _Cierre. On error, the flags keep their previous values.
    ''' </summary>
    Private Sub _DatosConfiguracionBodegaCompania()

        Dim oDatos As New ConfiguracionBodegaCompania_Class
        oDatos.Comando = Me.TransaccionDB.cmd
        oDatos.IDBodega = Me.IDBodega
        oDatos.IDCompania = Me.IDCompania
        oDatos.SeleccionaProceso()

        If Not oDatos.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
            Me.CancelarDoctoEnCierreEmbarque = oDatos.CancelarDoctoEnCierreEmbarque
            Me.GeneraDoctoAlternativoSal = oDatos.GeneraDoctoAlternativoSal
        Else
            Me._Err = oDatos.Err
            Me._ErrorStr = oDatos.ErrorStr
        End If

        oDatos = Nothing

    End Sub

    ''' <summary>
    ''' Reads the shipment detail and keeps its CargaCamion flag for the backorder handlers. On
    ''' error, the flag is not changed.
    ''' </summary>
    Private Sub _DatosDetalleEmbarque()

        Dim oDatos As New DetalleEmbarque_Class
        oDatos.Comando = Me.TransaccionDB.cmd
        oDatos.IDEmbarque = Me.IDEmbarque
        oDatos.IDDetalleEmbarque = Me.IDDetalleEmbarque
        oDatos.SeleccionaProceso()

        If Not oDatos.Err Then
            Me._Err = False
            Me._ErrorStr = Nothing
            Me.CargaCamion = oDatos.CargaCamion
        Else
            Me._Err = oDatos.Err
            Me._ErrorStr = oDatos.ErrorStr
        End If

        oDatos = Nothing

    End Sub

    ''' <summary>
    ''' The shipment is closed first. Then come the loading flag, the warehouse flags, the backorder
    ''' review and the project step. Alternative numbers follow only when GeneraDoctoAlternativoSal
    ''' is exactly SI and the project step (LANLATIX) has not already given them. Each step runs only
    ''' if the one before it left Err False.
    ''' </summary>
    Private Sub _Cierre()

        ' Declared As Object, so every member below is resolved at run time; a misspelt member
        ' fails only when this line runs.
        Dim oCierreEmbarque As Object = New SurteTarea_Class

        oCierreEmbarque.IDEmbarque = Me.IDEmbarque
        oCierreEmbarque.IDDetalleEmbarque = Me.IDDetalleEmbarque
        oCierreEmbarque.IDUsuario = Me.IDUsuario
        oCierreEmbarque.IDRol = Me.IDRol
        ' The closing receives the whole transaction object rather than its cmd; everything after
        ' it runs only if it reports no error.
        oCierreEmbarque.CierraEmbarque(Me.TransaccionDB)

        'Si se cierra bien va el backorder
        If oCierreEmbarque.Err = False Then

            'Permiso para cargar un camión
            Call _DatosDetalleEmbarque()

            'Si se obtuvieron los datos bien se sigue revisando los datos de backorder
            If Not Me.Err Then

                'Datos del configuración bodega y compañia
                Call _DatosConfiguracionBodegaCompania()

                'Si se obtuvieron los datos bien se sigue revisando los datos de backorder
                If Not Me.Err Then

                    'Revisión de backorder
                    Call _RevisaBackOrder()

                    If Not Me.Err Then
                        'Modificaciones por proyecto
                        Call _CierrePorProyecto()

                        ' strProyecto is read again here; LANLATIX already numbered documents
                        ' inside _CierrePorProyecto and is excluded so that they are not
                        ' renumbered.
                        If Not Me.Err AndAlso Me.GeneraDoctoAlternativoSal = "SI" AndAlso _
                           CStr(System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)) <> "LANLATIX" Then
                            Call _DocumentoSalidaEnEmbarque()
                        End If

                    End If

                End If

            End If

        Else
            'Si no se cierra bien regresamos un error
            Me._Err = oCierreEmbarque.Err
            Me._ErrorStr = oCierreEmbarque.ErrorStr
        End If

    End Sub

    ''' <summary>
    ''' Public entry point. Every argument is checked; a zero id, a Nothing or empty string, or a
    ''' missing transaction sets Err. Each failing check overwrites ErrorStr, so when several fail,
    ''' the message names the last one checked. Nothing is stored and no database work starts unless
    ''' all checks pass.
    ''' </summary>
    Public Sub Cierre(ByVal _IDBodega As Long, _
                      ByVal _IDCompania As Long, _
                      ByVal _IDEmbarque As String, _
                      ByVal _IDDetalleEmbarque As Long, _
                      ByVal _IDUsuario As String, _
                      ByVal _IDRol As Integer, _
                      ByVal _TransaccionDB As Object)

        Me._Err = False
        Me._ErrorStr = Nothing

        If _IDBodega = 0 Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDBodega"
        End If

        If _IDCompania = 0 Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDCompania"
        End If

        ' With a String operand, = Nothing compares against the empty string, so "" is rejected as
        ' well.
        If _IDEmbarque = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDEmbarque"
        End If

        If _IDDetalleEmbarque = 0 Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDDetalleEmbarque"
        End If

        If _IDUsuario = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDUsuario"
        End If

        If _IDRol = 0 Then
            Me._Err = True
            Me._ErrorStr = "Falta el Rol"
        End If

        If _TransaccionDB Is Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el valor de TransaccionDB"
        End If

        ' The properties are assigned only after validation; _Cierre and every helper read them
        ' instead of the arguments.
        If Not Me._Err Then

            Me.IDBodega = _IDBodega
            Me.IDCompania = _IDCompania
            Me.IDEmbarque = _IDEmbarque
            Me.IDDetalleEmbarque = _IDDetalleEmbarque
            Me.IDUsuario = _IDUsuario
            Me.IDRol = _IDRol
            Me.TransaccionDB = _TransaccionDB

            Call _Cierre()

        End If

    End Sub

End Class
