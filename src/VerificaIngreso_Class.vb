''' <summary>
''' Verifies received goods (conjuntos) for a warehouse receipt: one conjunto at a time, for a whole
''' receipt document, or for a single detail line, optionally followed by location assignment and
''' confirmation. Each public entry point clears the error state, validates its arguments, copies
''' them into inherited properties and transaction flags, then calls a base routine or
''' _VerificaIngresoAutomatico. That routine opens or reuses TransaccionDB, loads the document, and
''' walks the matching conjunto rows in _Conjuntos, calling the inherited _Verificacion for each. It
''' then processes and prints labels, rolls back, or leaves the transaction open for a chained
''' Ubica_Class or ConfirmaUbica_Class step. Errors travel through _Err and _ErrorStr, shared with
''' the base class, and every step checks them before the next one runs.
''' </summary>
Public Class VerificaIngreso_Class
    Inherits VerificaIngresoComun_Class

    ''' <summary>
    ''' Optional conjunto list used only by _EtiquetaDetalle. Every detail-level entry point
    ''' overwrites it, with Nothing when the argument is omitted. Document-level entry points leave
    ''' it untouched.
    ''' </summary>
    Private _lstConjuntos As String
    Private Property lstConjuntos() As String
        Get
            Return _lstConjuntos
        End Get
        Set(ByVal Value As String)
            _lstConjuntos = Value
        End Set
    End Property

    ''' <summary>
    ''' Generates labels for the whole receipt document from the inherited IDs. It is called only
    ''' from _VerificaIngresoAutomatico, after _Procesa succeeds. The label generator's error status
    ''' replaces this object's, so a success here clears any earlier message.
    ''' </summary>
    Private Sub _EtiquetaDocto()
        Dim oEtiquetaClass As New GeneraEtiqueta_Class
        With oEtiquetaClass
            ' IDNivelImpresionEtiqueta is passed on unchanged. The caller has already excluded
            ' level 1, so this call never runs with that level.
            .DocumentoIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDUsuario, 2, IDNivelImpresionEtiqueta)
            If Not .Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        ' The generator is created per call and released here, so no label state carries over
        ' between runs.
        oEtiquetaClass = Nothing
    End Sub

    ''' <summary>
    ''' Detail-level counterpart of _EtiquetaDocto. It also passes IDDetalleIngreso and hands the
    ''' generator the stored lstConjuntos before generating. Error handling is the same: the
    ''' generator's status overwrites _Err and _ErrorStr.
    ''' </summary>
    Private Sub _EtiquetaDetalle()
        Dim oEtiquetaClass As New GeneraEtiqueta_Class
        With oEtiquetaClass
            .lstConjuntos = lstConjuntos
            .DetalleIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDDetalleIngreso, IDUsuario, 2, IDNivelImpresionEtiqueta, Nothing)
            If Not .Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With
        oEtiquetaClass = Nothing
    End Sub

    ''' <summary>
    ''' Loads the conjunto rows for the current document or detail line and verifies them one by
    ''' one, stopping at the first failure. sDocumento "Documento" selects the document-level query;
    ''' any other value selects the detail-level query. Callers must already have set
    ''' _Conjunto.IDDocumentoIngreso, and for detail runs _Conjunto.IDDetalleIngreso. Each row is
    ''' copied into _Conjunto, checked for a positive quantity, and then run through
    ''' _DatosConfiguracionIngreso and _Verificacion.
    ''' </summary>
    Private Sub _Conjuntos(ByVal sDocumento As String)

        Dim dtsConjunto As DataSet
        Dim dtbConjunto As DataTable
        Dim FilaConjunto As DataRow
        Dim iRowCounter As Integer = 0

        ' The bodega and task type 1 are set as query filters, alongside the document and detail
        ' IDs set by the public caller.
        _Conjunto.IDBodega = IDBodega
        _Conjunto.IDTipoTarea = 1

        If sDocumento = "Documento" Then
            dtsConjunto = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDoctoIngreso)
        Else
            dtsConjunto = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaDetIngreso)
        End If
        ' If the query fails, its error is copied up and no rows are processed.
        If Not _Conjunto.Err Then
            dtbConjunto = dtsConjunto.Tables(0)
            ' An empty result counts as an error, not as "nothing to verify", so a receipt without
            ' conjuntos for task type 1 cannot be verified automatically.
            If dtbConjunto.Rows.Count > 0 Then
                'obtenemos los datos de los totales ingresados en la tabla Conjunto
                For Each FilaConjunto In dtbConjunto.Rows
                    ' To get here _Err must already be False, so this mainly clears _ErrorStr at
                    ' the start of each row.
                    _Err = False
                    _ErrorStr = Nothing

                    ' Rows are read by iRowCounter rather than through FilaConjunto. The counter
                    ' is incremented at the bottom of each pass, so both point at the same row,
                    ' and an Exit For leaves the counter on the failing row.
                    _Conjunto.IDConjunto = dtbConjunto.Rows(iRowCounter)("IDConjunto")
                    _Conjunto.IDBodega = dtbConjunto.Rows(iRowCounter)("IDBodega")
                    _Conjunto.IDCompania = dtbConjunto.Rows(iRowCounter)("IDCompania")
                    _Conjunto.IDTipoContenedor = dtbConjunto.Rows(iRowCounter)("IDTipoContenedor")
                    _Conjunto.IDContenedor = dtbConjunto.Rows(iRowCounter)("IDContenedor")
                    _Conjunto.IDDocumentoIngreso = dtbConjunto.Rows(iRowCounter)("IDDocumentoIngreso")
                    _Conjunto.IDDetalleIngreso = dtbConjunto.Rows(iRowCounter)("IDDetalleIngreso")
                    _Conjunto.IDEstadoCalidad = dtbConjunto.Rows(iRowCounter)("IDEstadoCalidad")
                    _Conjunto.IDProducto = dtbConjunto.Rows(iRowCounter)("IDProducto")
                    ' Nullable columns go through IIf so that DBNull becomes Nothing. The columns
                    ' read directly, such as IDConjunto, Posicion, LoteInterno, Cantidad and
                    ' FechaCaducidad, are expected to hold values.
                    _Conjunto.IDUnidadMedida = IIf(dtbConjunto.Rows(iRowCounter).IsNull("IDUnidadMedida"), Nothing, dtbConjunto.Rows(iRowCounter)("IDUnidadMedida"))
                    _Conjunto.IDUbicacion = IIf(dtbConjunto.Rows(iRowCounter).IsNull("IDUbicacion"), Nothing, dtbConjunto.Rows(iRowCounter)("IDUbicacion"))
                    _Conjunto.IDDestino = IIf(dtbConjunto.Rows(iRowCounter).IsNull("IDDestino"), Nothing, dtbConjunto.Rows(iRowCounter)("IDDestino"))
                    _Conjunto.ConjuntoOrigen = IIf(dtbConjunto.Rows(iRowCounter).IsNull("ConjuntoOrigen"), Nothing, dtbConjunto.Rows(iRowCounter)("ConjuntoOrigen"))
                    _Conjunto.EtiquetaMaestra = IIf(dtbConjunto.Rows(iRowCounter).IsNull("EtiquetaMaestra"), Nothing, dtbConjunto.Rows(iRowCounter)("EtiquetaMaestra"))
                    _Conjunto.Posicion = dtbConjunto.Rows(iRowCounter)("Posicion")
                    _Conjunto.LoteInterno = dtbConjunto.Rows(iRowCounter)("LoteInterno")
                    _Conjunto.LoteFabricante = IIf(dtbConjunto.Rows(iRowCounter).IsNull("LoteFabricante"), Nothing, dtbConjunto.Rows(iRowCounter)("LoteFabricante"))
                    _Conjunto.LoteProveedor = IIf(dtbConjunto.Rows(iRowCounter).IsNull("LoteProveedor"), Nothing, dtbConjunto.Rows(iRowCounter)("LoteProveedor"))
                    _Conjunto.CajaXConjunto = dtbConjunto.Rows(iRowCounter)("CajaXConjunto")
                    _Conjunto.UnidadXCaja = dtbConjunto.Rows(iRowCounter)("UnidadXCaja")
                    _Conjunto.Cantidad = dtbConjunto.Rows(iRowCounter)("Cantidad")
                    _Conjunto.FechaReanalisis = IIf(dtbConjunto.Rows(iRowCounter).IsNull("FechaReanalisis"), Nothing, dtbConjunto.Rows(iRowCounter)("FechaReanalisis"))
                    _Conjunto.FechaCaducidad = dtbConjunto.Rows(iRowCounter)("FechaCaducidad")
                    _Conjunto.Observacion = IIf(dtbConjunto.Rows(iRowCounter).IsNull("Observacion"), Nothing, dtbConjunto.Rows(iRowCounter)("Observacion"))
                    _Conjunto.Nota1 = IIf(dtbConjunto.Rows(iRowCounter).IsNull("Nota1"), Nothing, dtbConjunto.Rows(iRowCounter)("Nota1"))
                    _Conjunto.Nota2 = IIf(dtbConjunto.Rows(iRowCounter).IsNull("Nota2"), Nothing, dtbConjunto.Rows(iRowCounter)("Nota2"))
                    _Conjunto.Pesar = IIf(dtbConjunto.Rows(iRowCounter).IsNull("Pesar"), Nothing, dtbConjunto.Rows(iRowCounter)("Pesar"))
                    _Conjunto.FechaFabricacion = IIf(dtbConjunto.Rows(iRowCounter).IsNull("FechaFabricacion"), Nothing, dtbConjunto.Rows(iRowCounter)("FechaFabricacion"))

                    ' Quantity must be strictly positive. Example: a row with Cantidad 0 sets
                    ' _Err, builds a message naming that IDConjunto and detail, and leaves all
                    ' later rows unverified.
                    If _Conjunto.Cantidad > 0 Then
                        ' Runs with _Conjunto already filled for this row, so the configuration it
                        ' loads matches the row's product and location data. Its error aborts the
                        ' loop before verification.
                        _DatosConfiguracionIngreso()
                        If _Err Then Exit For
                        ' These inherited properties are overwritten on every row. After the loop
                        ' they hold the last verified row's values, not an aggregate.
                        Cantidad = _Conjunto.Cantidad

                        'Guardamos en el objeto estos datos para que posteriormente sean verificados.
                        IDEstadoCalidad = _Conjunto.IDEstadoCalidad
                        LoteFabricante = _Conjunto.LoteFabricante
                        LoteProveedor = _Conjunto.LoteProveedor
                        LoteInterno = _Conjunto.LoteInterno
                        CajaXConjunto = _Conjunto.CajaXConjunto
                        UnidadXCaja = _Conjunto.UnidadXCaja
                        FechaCaducidad = _Conjunto.FechaCaducidad
                        IDProducto = _Conjunto.IDProducto

                        ' _Verificacion checks the values just stored. The first failing row ends
                        ' the loop, and _VerificaIngresoAutomatico then rolls back or hands the
                        ' error to _Procesa.
                        _Verificacion()
                        If _Err Then
                            Exit For
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "La cantidad no es válida en la entidad Conjunto para el IDConjunto " & _
                                     _Conjunto.IDConjunto & " IDDocumentoIngreso " & IDDocumentoIngreso & " IDDetalleIngreso " & _
                                     _Conjunto.IDDetalleIngreso.ToString
                        Exit For
                    End If
                    iRowCounter = iRowCounter + 1
                Next
            Else
                _Err = True
                ' The message cites task type 1 because that is the filter set above.
                _ErrorStr = "Falta información en la entidad Conjunto para el IDConjunto " & _Conjunto.IDConjunto & " IDDocumentoIngreso " & IDDocumentoIngreso & " IDDetalleIngreso " & IDDetalleIngreso.ToString & " o no se encuentra el conjunto en un tipo de tarea " & CStr(1)
            End If
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If

        ' Cleanup runs on both success and error paths. dtbConjunto is only assigned when the
        ' query succeeded, hence the separate Nothing check.
        If Not dtsConjunto Is Nothing Then
            dtsConjunto.Dispose()
            dtsConjunto = Nothing
        End If

        If Not dtbConjunto Is Nothing Then
            dtbConjunto.Dispose()
            dtbConjunto = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shared driver for the automatic verification entry points. It expects the inherited IDs,
    ''' IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion and, when not starting a
    ''' transaction, TransaccionDB to be set already. With FinTransaccion "SI" it calls _Procesa and
    ''' may print labels. With anything else it only rolls back on error, leaving a successful
    ''' transaction open for the caller's next step.
    ''' </summary>
    Private Sub _VerificaIngresoAutomatico(ByVal sDocumento As String)
        IDTipoTransaccion = 2 'Ingreso
        ' Only "SI" opens a new transaction from the "strConnSQL" connection. Otherwise the
        ' TransaccionDB stored by the caller is reused.
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        ' Giving _Conjunto the transaction's command makes its queries run inside the same
        ' transaction as the rest of the verification.
        _Conjunto.Comando = TransaccionDB.cmd
        ' Document data must load before the conjuntos are walked, and _Conjuntos is skipped if
        ' loading fails.
        _DatosDocumentoIngreso(1)
        If Not _Err Then _Conjuntos(sDocumento)
        If FinTransaccion = "SI" Then
            ' _Procesa is called whatever _Err holds at this point. Labels are produced only when
            ' it leaves no error, the print level is not 1, and the loaded configuration says
            ' DistribucionIngreso "NO".
            _Procesa()
            If Not _Err Then
                If IDNivelImpresionEtiqueta <> 1 Then
                    If _ConfiguracionIngreso.DistribucionIngreso = "NO" Then
                        If sDocumento = "Documento" Then
                            _EtiquetaDocto()
                        Else
                            _EtiquetaDetalle()
                        End If
                    End If
                End If
            End If
        Else
            ' With FinTransaccion "NO", nothing is committed here. A failure is rolled back
            ' immediately, and a success leaves TransaccionDB open for the chained Ubica_Class
            ' call.
            If _Err Then
                _Rollback()
            End If
        End If
        ' A fresh Conjunto_Class keeps the filters, row values and command of this run from
        ' leaking into the next call on the same instance.
        _Conjunto = New Conjunto_Class
    End Sub


    ''' <summary>
    ''' Reserves a single conjunto for verification in its own transaction, since both flags are
    ''' forced to "SI". Each failed check overwrites _ErrorStr, so only the last one is reported.
    ''' Example: sIDConjunto "" and sIDUsuario Nothing both fail, and the message is "Falta el
    ''' IDUsuario". A String compared with Nothing in Visual Basic matches both Nothing and "".
    ''' </summary>
    Public Sub ApartaConjuntoParaVerifica(ByVal sIDConjunto As String, _
                                            ByVal sIDUsuario As String, _
                                            ByVal sPreverificacionConjunto As String)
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

        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            PreverificacionConjunto = sPreverificacionConjunto
            InicioTransaccion = "SI"
            FinTransaccion = "SI"

            ' Inherited routine; it works from the properties just assigned.
            _ApartaConjunto()
        End If

    End Sub

    ''' <summary>
    ''' Verifies a single conjunto manually, in its own transaction. The caller supplies the counted
    ''' quantity and, optionally, the expected product, quality state, lots, expiry date and pack
    ''' sizes, which are stored for the inherited _VerificaIngreso to compare. Omitted optional
    ''' values are stored as Nothing or 0.
    ''' </summary>
    Public Sub VerificaIngreso(ByVal sIDConjunto As String, _
                                ByVal sIDUsuario As String, _
                                ByVal dCantidad As Double, _
                                ByVal iIDRol As Integer, _
                                ByVal sPreverificacionConjunto As String, _
                                Optional ByVal sIDProducto As String = Nothing, _
                                Optional ByVal sIDEstadoCalidad As String = Nothing, _
                                Optional ByVal sLoteFabricante As String = Nothing, _
                                Optional ByVal sLoteProveedor As String = Nothing, _
                                Optional ByVal sLoteInterno As String = Nothing, _
                                Optional ByVal sFechaCaducidad As String = Nothing, _
                                Optional ByVal iCajaXConjunto As Integer = 0, _
                                Optional ByVal dUnidadXCaja As Double = 0)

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
        If dCantidad = Nothing And dCantidad <> 0.0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        ' An Integer compared with Nothing is compared with 0, so rol 0 is rejected as missing.
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            Cantidad = dCantidad
            IDRol = iIDRol
            PreverificacionConjunto = sPreverificacionConjunto
            IDProducto = sIDProducto
            IDEstadoCalidad = sIDEstadoCalidad
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            LoteInterno = sLoteInterno
            ' A missing or empty date string leaves FechaCaducidad as Nothing. Any other string
            ' goes through ConvierteFecha.
            If sFechaCaducidad = Nothing Then
                FechaCaducidad = Nothing
            Else
                FechaCaducidad = ConvierteFecha(sFechaCaducidad)
            End If
            CajaXConjunto = iCajaXConjunto
            UnidadXCaja = dUnidadXCaja
            InicioTransaccion = "SI"
            FinTransaccion = "SI"

            _VerificaIngreso()
        End If


    End Sub

    ''' <summary>
    ''' Rejects a conjunto for verification, with the same validation and self-contained transaction
    ''' as ApartaConjuntoParaVerifica, then calls the inherited _RechazaConjunto.
    ''' </summary>
    Public Sub RechazaConjuntoParaVerifica(ByVal sIDConjunto As String, _
                                        ByVal sIDUsuario As String, _
                                        ByVal sPreverificacionConjunto As String)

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
        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            PreverificacionConjunto = sPreverificacionConjunto
            InicioTransaccion = "SI"
            FinTransaccion = "SI"

            _RechazaConjunto()
        End If
    End Sub

    ''' <summary>
    ''' Automatic verification of one detail line, with the transaction controlled by the caller.
    ''' With sInicioTransaccion "SI" a new transaction is opened. Otherwise oTransaccionDB must be
    ''' an open transaction to join. With sFinTransaccion "SI" the work is processed and labels may
    ''' print; otherwise it is left open.
    ''' </summary>
    Public Sub VerificaDetalleIngreso(ByVal sIDDocumentoIngreso As String, _
                                        ByVal iIDDetalleIngreso As Integer, _
                                        ByVal lIDBodega As Long, _
                                        ByVal sIDUsuario As String, _
                                        ByVal iIDRol As Integer, _
                                        ByVal iIDNivelImpresionEtiqueta As Integer, _
                                        ByVal sInicioTransaccion As String, _
                                        ByVal sFinTransaccion As String, _
                                        ByRef oTransaccionDB As Object, _
                                        Optional ByVal slstConjuntos As String = Nothing)
        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If Not IsNumeric(iIDDetalleIngreso) Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        ' Long and Integer parameters compared with Nothing are compared with 0, so bodega 0 and
        ' print level 0 count as missing.
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' Example: sInicioTransaccion "NO" with oTransaccionDB Nothing is an error. With "SI" the
        ' object may be Nothing, because _VerificaIngresoAutomatico creates the transaction
        ' itself.
        If sInicioTransaccion <> "SI" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If Not _Err Then
            lstConjuntos = slstConjuntos
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            ' The transaction is kept in TransaccionDB. The ByRef parameter is never written back,
            ' so a transaction opened here is not returned to the caller through it.
            TransaccionDB = oTransaccionDB
            ' These two IDs are the filters the detail query in _Conjuntos relies on.
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
            _Conjunto.IDDetalleIngreso = IDDetalleIngreso
            _VerificaIngresoAutomatico("Detalle")
        End If

    End Sub

    ''' <summary>
    ''' Document-level counterpart of VerificaDetalleIngreso, with the same validation and
    ''' caller-controlled transaction. It does not touch lstConjuntos or IDDetalleIngreso, and it
    ''' runs _Conjuntos with the document query.
    ''' </summary>
    Public Sub VerificaDocumentoIngreso(ByVal sIDDocumentoIngreso As String, _
                                        ByVal lIDBodega As Long, _
                                        ByVal sIDUsuario As String, _
                                        ByVal iIDRol As Integer, _
                                        ByVal iIDNivelImpresionEtiqueta As Integer, _
                                        ByVal sInicioTransaccion As String, _
                                        ByVal sFinTransaccion As String, _
                                        ByRef oTransaccionDB As Object)

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If

        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        If sInicioTransaccion <> "SI" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If Not _Err Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            ' Only the document ID is set on _Conjunto, so the document query covers every detail
            ' line of the receipt.
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
            _VerificaIngresoAutomatico("Documento")
        End If

    End Sub

    ''' <summary>
    ''' Verifies one detail line and then assigns its locations, both inside one transaction.
    ''' Verification runs with "SI"/"NO", so a transaction is opened but not processed, and no
    ''' labels are printed in that step. Ubica_Class then receives the same TransaccionDB with
    ''' "NO"/"SI". A verification error is rolled back inside _VerificaIngresoAutomatico and the
    ''' location step is skipped.
    ''' </summary>
    Public Sub VerificaDetalleIngresoConUbica(ByVal sIDDocumentoIngreso As String, _
                                    ByVal iIDDetalleIngreso As Integer, _
                                    ByVal lIDBodega As Long, _
                                    ByVal sIDUsuario As String, _
                                    ByVal iIDRol As Integer, _
                                    ByVal iIDNivelImpresionEtiqueta As Integer, _
                                    Optional ByVal slstConjuntos As String = Nothing)

        Dim oUbicar As Ubica_Class

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If Not IsNumeric(iIDDetalleIngreso) Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If Not _Err Then
            lstConjuntos = slstConjuntos
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = "SI"
            FinTransaccion = "NO"
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
            _Conjunto.IDDetalleIngreso = IDDetalleIngreso
            _VerificaIngresoAutomatico("Detalle")
            If Not _Err Then
                oUbicar = New Ubica_Class
                With oUbicar
                    ' Inside the With block, unqualified names still refer to this object's
                    ' inherited properties, not to oUbicar. The flags are updated here and then
                    ' passed as arguments.
                    InicioTransaccion = "NO"
                    FinTransaccion = "SI"
                    ' The location routine takes the detail ID as a string, hence the CStr.
                    .AsignaUbicacionDetalleIngreso(IDDocumentoIngreso, CStr(IDDetalleIngreso), IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                    If Not .Err Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        ' The location step's status becomes this method's result, replacing the
                        ' cleared state left by a successful verification.
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End With
                oUbicar = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Document-level counterpart of VerificaDetalleIngresoConUbica. It verifies every detail line
    ''' of the receipt with the transaction left open, then assigns locations for the whole document
    ''' on that same TransaccionDB.
    ''' </summary>
    Public Sub VerificaDocumentoIngresoConUbica(ByVal sIDDocumentoIngreso As String, _
                                        ByVal lIDBodega As Long, _
                                        ByVal sIDUsuario As String, _
                                        ByVal iIDRol As Integer, _
                                        ByVal iIDNivelImpresionEtiqueta As Integer)

        Dim oUbicar As Ubica_Class

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If Not _Err Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = "SI"
            FinTransaccion = "NO"
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
            _VerificaIngresoAutomatico("Documento")

            If Not _Err Then
                oUbicar = New Ubica_Class
                With oUbicar
                    InicioTransaccion = "NO"
                    FinTransaccion = "SI"
                    ' This step is reached only when verification succeeded, so the transaction it
                    ' joins holds the uncommitted verification work.
                    .AsignaUbicacionDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                    If Not .Err Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End With
                oUbicar = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Verifies one detail line, assigns its locations and confirms them, all chained on one
    ''' TransaccionDB. Verification runs with "SI"/"NO", and the location step with "NO"/"NO", so
    ''' neither ends the transaction. The confirmation step runs last, and only if both earlier
    ''' steps succeed.
    ''' </summary>
    Public Sub VerificaDetalleIngresoConUbicaConfirma(ByVal sIDDocumentoIngreso As String, _
                                    ByVal iIDDetalleIngreso As Integer, _
                                    ByVal lIDBodega As Long, _
                                    ByVal sIDUsuario As String, _
                                    ByVal iIDRol As Integer, _
                                    ByVal iIDNivelImpresionEtiqueta As Integer, _
                                    Optional ByVal slstConjuntos As String = Nothing)

        Dim oUbicar As Ubica_Class

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If Not IsNumeric(iIDDetalleIngreso) Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If Not _Err Then
            lstConjuntos = slstConjuntos
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = "SI"
            FinTransaccion = "NO"
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
            _Conjunto.IDDetalleIngreso = IDDetalleIngreso
            _VerificaIngresoAutomatico("Detalle")
            If Not _Err Then
                oUbicar = New Ubica_Class
                With oUbicar
                    InicioTransaccion = "NO"
                    ' FinTransaccion stays "NO" so the location step does not end the transaction
                    ' before confirmation runs.
                    FinTransaccion = "NO"
                    .AsignaUbicacionDetalleIngreso(IDDocumentoIngreso, CStr(IDDetalleIngreso), IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                    If Not .Err Then
                        Dim oConfirmaUbica As New ConfirmaUbica_Class
                        With oConfirmaUbica
                            InicioTransaccion = "NO"
                            FinTransaccion = "SI"
                            ' The confirmation receives InicioTransaccion "NO" and the shared
                            ' TransaccionDB, so it joins the transaction opened by the
                            ' verification step.
                            .ConfirmaUbicacionDetalleIngreso(IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, TransaccionDB, 0, Nothing)
                            If Not .Err Then
                                _Err = False
                                _ErrorStr = Nothing
                            Else
                                _Err = .Err
                                _ErrorStr = .ErrorStr
                            End If
                        End With
                        oConfirmaUbica = Nothing
                    Else
                        ' A location failure skips confirmation and reports the location error.
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End With
                oUbicar = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Document-level counterpart of VerificaDetalleIngresoConUbicaConfirma. It runs verification,
    ''' location assignment and confirmation for every detail line of the receipt, in that order, on
    ''' one TransaccionDB. Each step runs only if the one before it succeeded.
    ''' </summary>
    Public Sub VerificaDocumentoIngresoConUbicaConfirma(ByVal sIDDocumentoIngreso As String, _
                                        ByVal lIDBodega As Long, _
                                        ByVal sIDUsuario As String, _
                                        ByVal iIDRol As Integer, _
                                        ByVal iIDNivelImpresionEtiqueta As Integer)

        Dim oUbicar As Ubica_Class

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDRol = Nothing Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If

        If Not _Err Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            InicioTransaccion = "SI"
            FinTransaccion = "NO"
            _Conjunto.IDDocumentoIngreso = IDDocumentoIngreso
            _VerificaIngresoAutomatico("Documento")

            If Not _Err Then
                oUbicar = New Ubica_Class
                With oUbicar
                    InicioTransaccion = "NO"
                    FinTransaccion = "NO"
                    .AsignaUbicacionDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                    If Not .Err Then
                        Dim oConfirmaUbica As New ConfirmaUbica_Class
                        With oConfirmaUbica
                            InicioTransaccion = "NO"
                            FinTransaccion = "SI"
                            ' Only the document-level confirmation is called, so every detail line
                            ' of the receipt is confirmed in this one call.
                            .ConfirmaUbicacionDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, TransaccionDB, 0)
                            If Not .Err Then
                                _Err = False
                                _ErrorStr = Nothing
                            Else
                                _Err = .Err
                                _ErrorStr = .ErrorStr
                            End If
                        End With
                        oConfirmaUbica = Nothing
                    Else
                        _Err = .Err
                        _ErrorStr = .ErrorStr
                    End If
                End With
                oUbicar = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' _Conjunto must exist before any entry point sets its filter IDs. _VerificaIngresoAutomatico
    ''' replaces it after each run, so it is never left as Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _Conjunto = New Conjunto_Class
    End Sub

End Class
