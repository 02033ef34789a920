' Holds the public entry points for creating outbound documents, their detail lines, stock
' assignment and shipments, plus the private shipment-closing sequence. Each public method follows
' the same pattern. It clears _Err and _ErrorStr, validates its arguments, and copies them into
' the shared DocumentoSalida, DetalleSalida or Embarque objects. It then sets InicioTransaccion,
' FinTransaccion and TransaccionDB and calls the matching underscore worker. Overloads without
' transaction parameters run as "SI"/"SI", while the others let the caller open, join or end one
' transaction across calls by passing the flags and the TransaccionDB, which is handed back ByRef.
' Validation failures leave _Err True and a message in _ErrorStr instead of throwing.
Partial Public Class Salida_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Closes a shipment as a fixed chain: _ValidaCierreEmbarque, _DatosDetalleEmbarqueCE, _Cierre,
    ''' AndenCE, then UnidadTransporteCE. Each later step runs only while Err is still False, so the
    ''' first failing step stops the rest of the chain.
    ''' </summary>
    Private Sub _CierraEmbarque()
        ' When this call opens the transaction, TransaccionDB is obtained from TipoTransaccionDB
        ' with the "strConnSQL" key. Otherwise the TransaccionDB already held by the instance is
        ' used, so it must be assigned before calling with InicioTransaccion other than "SI".
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")

        _ValidaCierreEmbarque()
        If Err = False Then
            _DatosDetalleEmbarqueCE()
            If Err = False Then
                _Cierre()
                If Err = False Then
                    AndenCE()
                    If Err = False Then
                        UnidadTransporteCE()
                    End If
                End If
            End If
        End If

        ' Only a call that ends the transaction runs _Procesa. With FinTransaccion not "SI", a
        ' successful run leaves its work pending in TransaccionDB for a later call, and only a
        ' failed run is rolled back here.
        If FinTransaccion = "SI" Then
            _Procesa()
            ' _Err is read after _Procesa has run. When it is True, Interfaz is called and the
            ' method returns at once.
            If _Err = True Then
                Call Interfaz()
                Exit Sub
            End If
        Else
            ' Intermediate call that failed: the shared transaction is rolled back here so later
            ' calls in the chain do not build on partial closing work.
            If _Err = True Then
                _Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' In this variant the closing steps run only when FinTransaccion is exactly "NO". A call with
    ''' "SI" skips them and just runs _Procesa, so the steps are expected in an intermediate call
    ''' and the end in a separate "SI" call. Any other value, such as Nothing, runs neither the
    ''' steps nor _Procesa, only the rollback check.
    ''' </summary>
    Private Sub _CierraEmbarque(ByVal bTransaccionIntermedia As Boolean)
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")

        If FinTransaccion = "NO" Then
            _ValidaCierreEmbarque()
            If Err = False Then
                _DatosDetalleEmbarqueCE()
                If Err = False Then
                    _Cierre()
                    If Err = False Then
                        AndenCE()
                        If Err = False Then
                            UnidadTransporteCE()
                        End If
                    End If
                End If
            End If
        End If

        ' Unlike the parameterless version, no Interfaz call follows a failed _Procesa here.
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err = True Then
                _Rollback()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Self-contained overload: validates the header fields, fills DocumentoSalida, and creates the
    ''' document in its own transaction. Dates arrive as strings and are converted with
    ''' ConvierteFecha only when supplied.
    ''' </summary>
    Sub CreaDocumentoSalida(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoSalida As Integer, _
                            ByVal sIDDestino As String, ByVal iIDTipoBackOrder As Integer, _
                            ByRef sIDDocumentoSalida As String, Optional ByVal sFechaDocumento As String = Nothing, _
                            Optional ByVal sFechaInicio As String = Nothing, Optional ByVal sFechaFin As String = Nothing)

        ' dateNull is never assigned, so it holds the default Date value (Date.MinValue). Omitted
        ' dates are stored as that value and are never passed to ConvierteFecha.
        Dim dateNull As Date
        ' The shared error state is reset first so that a failure left by an earlier call on this
        ' instance is not reported for this one.
        _Err = False
        _ErrorStr = Nothing

        ' Every check runs even after one fails, and each overwrites _ErrorStr, so only the last
        ' failing check's message remains. For example, with lIDBodega = 0 and iIDTipoBackOrder =
        ' 0, _ErrorStr ends as "Falta la IDTipoBackOrder". Only zero is rejected; negative values
        ' pass.
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If iIDTipoSalida = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoSalida"
        End If

        ' For a String, VB's = Nothing comparison is also True for a zero-length string, so an
        ' empty destination is rejected just like Nothing.
        If sIDDestino = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDestino"
        End If

        If iIDTipoBackOrder = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoBackOrder"
        End If

        If _Err = False Then
            DocumentoSalida.IDBodega = lIDBodega
            DocumentoSalida.IDCompania = lIDCompania
            DocumentoSalida.IDTipoSalida = iIDTipoSalida
            DocumentoSalida.IDDestino = sIDDestino
            DocumentoSalida.IDTipoBackOrder = iIDTipoBackOrder
            ' sIDDocumentoSalida is ByRef: the caller's value goes in here, and after the worker
            ' runs, the ID the document then holds is written back to the caller.
            DocumentoSalida.IDDocumentoSalida = sIDDocumentoSalida
            If sFechaDocumento = Nothing Then DocumentoSalida.FechaDocumento = dateNull Else DocumentoSalida.FechaDocumento = ConvierteFecha(sFechaDocumento)
            If sFechaInicio = Nothing Then DocumentoSalida.FechaInicio = dateNull Else DocumentoSalida.FechaInicio = ConvierteFecha(sFechaInicio)
            If sFechaFin = Nothing Then DocumentoSalida.FechaFin = dateNull Else DocumentoSalida.FechaFin = ConvierteFecha(sFechaFin)
            ' "SI"/"SI" makes the worker open and finish its own transaction within this single
            ' call.
            InicioTransaccion = "SI" : FinTransaccion = "SI"
            _CreaDocumentoSalida()
            sIDDocumentoSalida = DocumentoSalida.IDDocumentoSalida
            ' The shared document is cleared after each call, once the ID has been copied out.
            DocumentoSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Overload for use inside a larger transaction. sInicioTransaccion and sFinTransaccion decide
    ''' whether this call opens and/or ends it, and oTransaccionDB is the transaction to join. It
    ''' also stores IDClienteDestino and calls the _CreaDocumentoSalida(True) form of the worker.
    ''' </summary>
    Sub CreaDocumentoSalida(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoSalida As Integer, _
                            ByVal sIDDestino As String, ByVal iIDTipoBackOrder As Integer, _
                            ByRef sIDDocumentoSalida As String, ByVal sInicioTransaccion As String, _
                            ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, Optional ByVal sFechaDocumento As String = Nothing, _
                            Optional ByVal sFechaInicio As String = Nothing, Optional ByVal sFechaFin As String = Nothing, _
                            Optional ByVal sIDClienteDestino As String = Nothing)

        Dim dateNull As Date
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If iIDTipoSalida = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoSalida"
        End If

        If sIDDestino = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDestino"
        End If

        If iIDTipoBackOrder = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoBackOrder"
        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        ' Joining an existing transaction (start flag "NO") requires the transaction object. With
        ' "SI", a Nothing oTransaccionDB is accepted because the worker is expected to open one.
        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then
            DocumentoSalida.IDBodega = lIDBodega
            DocumentoSalida.IDCompania = lIDCompania
            DocumentoSalida.IDTipoSalida = iIDTipoSalida
            DocumentoSalida.IDDestino = sIDDestino
            DocumentoSalida.IDTipoBackOrder = iIDTipoBackOrder
            DocumentoSalida.IDDocumentoSalida = sIDDocumentoSalida
            DocumentoSalida.IDClienteDestino = sIDClienteDestino
            If sFechaDocumento = Nothing Then DocumentoSalida.FechaDocumento = dateNull Else DocumentoSalida.FechaDocumento = ConvierteFecha(sFechaDocumento)
            If sFechaInicio = Nothing Then DocumentoSalida.FechaInicio = dateNull Else DocumentoSalida.FechaInicio = ConvierteFecha(sFechaInicio)
            If sFechaFin = Nothing Then DocumentoSalida.FechaFin = dateNull Else DocumentoSalida.FechaFin = ConvierteFecha(sFechaFin)
            InicioTransaccion = sInicioTransaccion : FinTransaccion = sFinTransaccion
            ' The caller's object is handed in before the worker runs and read back afterwards, so
            ' a transaction opened or replaced inside the worker reaches the caller.
            TransaccionDB = oTransaccionDB
            _CreaDocumentoSalida(True)
            sIDDocumentoSalida = DocumentoSalida.IDDocumentoSalida
            ' After this write-back the caller can pass the same object to the next call with a
            ' start flag of "NO" to keep working in one transaction.
            oTransaccionDB = TransaccionDB

            DocumentoSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the transactional CreaDocumentoSalida, but it also stores _Nota2 on the document.
    ''' _Nota2 is not validated, so Nothing or an empty value is passed through as given.
    ''' </summary>
    Sub CreaDocumentoSalidas(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoSalida As Integer, _
                            ByVal sIDDestino As String, ByVal iIDTipoBackOrder As Integer, _
                            ByRef sIDDocumentoSalida As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, _
                            ByRef oTransaccionDB As Object, ByVal _Nota2 As String, _
                            Optional ByVal sFechaDocumento As String = Nothing, _
                            Optional ByVal sFechaInicio As String = Nothing, Optional ByVal sFechaFin As String = Nothing, _
                            Optional ByVal sIDClienteDestino As String = Nothing)

        Dim dateNull As Date
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If iIDTipoSalida = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoSalida"
        End If

        If sIDDestino = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDestino"
        End If

        If iIDTipoBackOrder = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoBackOrder"
        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then
            DocumentoSalida.IDBodega = lIDBodega
            DocumentoSalida.IDCompania = lIDCompania
            DocumentoSalida.IDTipoSalida = iIDTipoSalida
            DocumentoSalida.IDDestino = sIDDestino
            DocumentoSalida.IDTipoBackOrder = iIDTipoBackOrder
            DocumentoSalida.IDDocumentoSalida = sIDDocumentoSalida
            DocumentoSalida.IDClienteDestino = sIDClienteDestino
            DocumentoSalida.Nota2 = _Nota2
            ' Omitted dates are stored as the default Date, as in the other overloads.
            If sFechaDocumento = Nothing Then DocumentoSalida.FechaDocumento = dateNull Else DocumentoSalida.FechaDocumento = ConvierteFecha(sFechaDocumento)
            If sFechaInicio = Nothing Then DocumentoSalida.FechaInicio = dateNull Else DocumentoSalida.FechaInicio = ConvierteFecha(sFechaInicio)
            If sFechaFin = Nothing Then DocumentoSalida.FechaFin = dateNull Else DocumentoSalida.FechaFin = ConvierteFecha(sFechaFin)
            InicioTransaccion = sInicioTransaccion : FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _CreaDocumentoSalida(True)
            sIDDocumentoSalida = DocumentoSalida.IDDocumentoSalida
            oTransaccionDB = TransaccionDB

            DocumentoSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Adds one line to an outbound document in its own "SI"/"SI" transaction. The ID, type,
    ''' company, product, quality state and quantity arguments are required. The remaining optional
    ''' arguments are copied unchanged, as Nothing or 0 when omitted.
    ''' </summary>
    Sub CreaDetalleSalida(ByVal sIDDocumentoSalida As String, ByVal iIDTipoSalida As Integer, _
                          ByVal lIDDetalleSalida As Long, ByVal lIDCompania As Long, _
                          ByVal sIDProducto As String, ByVal sIDEstadoCalidad As String, ByVal dCantidadRequerida As Double, _
                          Optional ByVal sLote As String = Nothing, Optional ByVal sIDTipoLote As String = Nothing, _
                          Optional ByVal lSecuenciaCarga As Long = 0, Optional ByVal dUnidadXCaja As Double = 0, _
                          Optional ByVal iCajaXConjunto As Integer = 0, Optional ByVal iIDTipoContenedor As Integer = 0)

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoSalida = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoSalida"
        End If

        ' iIDTipoSalida is an Integer, so comparing it with Nothing is the same as comparing it
        ' with 0.
        If iIDTipoSalida = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDTipoSalida"
        End If

        If lIDDetalleSalida = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleSalida"
        End If

        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If

        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If

        ' Only exactly 0 is rejected; negative or fractional quantities pass this check.
        If dCantidadRequerida = 0 Then
            _Err = True
            _ErrorStr = "Falta la CantidadRequerida"
        End If

        If _Err = False Then
            DetalleSalida.IDDocumentoSalida = sIDDocumentoSalida
            ' The type is stored on the shared DocumentoSalida, while every other value goes on
            ' DetalleSalida. That is why both objects are cleared at the end of the method.
            DocumentoSalida.IDTipoSalida = iIDTipoSalida
            DetalleSalida.IDDetalleSalida = lIDDetalleSalida
            DetalleSalida.IDCompania = lIDCompania
            DetalleSalida.IDProducto = sIDProducto
            DetalleSalida.IDEstadoCalidad = sIDEstadoCalidad
            DetalleSalida.CantidadRequerida = dCantidadRequerida
            DetalleSalida.Lote = sLote
            DetalleSalida.IDTipoLote = sIDTipoLote
            DetalleSalida.SecuenciaCarga = lSecuenciaCarga
            DetalleSalida.UnidadXCaja = dUnidadXCaja
            DetalleSalida.CajaXConjunto = iCajaXConjunto
            DetalleSalida.IDTipoContenedor = iIDTipoContenedor
            InicioTransaccion = "SI" : FinTransaccion = "SI"
            _CreaDetalleSalida()
            DocumentoSalida = Nothing : DetalleSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Transactional form of CreaDetalleSalida. It adds the start/end flag checks and the
    ''' TransaccionDB check, plus an optional sEtiquetaMaestra stored on the detail. Feeding the
    ''' returned oTransaccionDB into the next call lets several lines share one transaction.
    ''' </summary>
    Sub CreaDetalleSalida(ByVal sIDDocumentoSalida As String, ByVal iIDTipoSalida As Integer, _
                          ByVal lIDDetalleSalida As Long, ByVal lIDCompania As Long, ByVal sIDProducto As String, _
                          ByVal sIDEstadoCalidad As String, ByVal dCantidadRequerida As Double, _
                          ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, _
                          ByRef oTransaccionDB As Object, Optional ByVal sLote As String = Nothing, _
                          Optional ByVal sIDTipoLote As String = Nothing, Optional ByVal lSecuenciaCarga As Long = 0, _
                          Optional ByVal dUnidadXCaja As Double = 0, Optional ByVal iCajaXConjunto As Integer = 0, _
                          Optional ByVal iIDTipoContenedor As Integer = 0, Optional ByVal sEtiquetaMaestra As String = Nothing)

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoSalida = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoSalida"
        End If

        If iIDTipoSalida = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDTipoSalida"
        End If

        If lIDDetalleSalida = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleSalida"
        End If

        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If

        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If

        If dCantidadRequerida = 0 Then
            _Err = True
            _ErrorStr = "Falta la CantidadRequerida"
        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        ' A "NO" start flag means this line joins a transaction opened earlier, so the object must
        ' be supplied.
        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then
            DetalleSalida.IDDocumentoSalida = sIDDocumentoSalida
            DocumentoSalida.IDTipoSalida = iIDTipoSalida
            DetalleSalida.IDDetalleSalida = lIDDetalleSalida
            DetalleSalida.IDCompania = lIDCompania
            DetalleSalida.IDProducto = sIDProducto
            DetalleSalida.IDEstadoCalidad = sIDEstadoCalidad
            DetalleSalida.CantidadRequerida = dCantidadRequerida
            DetalleSalida.Lote = sLote
            DetalleSalida.IDTipoLote = sIDTipoLote
            DetalleSalida.SecuenciaCarga = lSecuenciaCarga
            DetalleSalida.UnidadXCaja = dUnidadXCaja
            DetalleSalida.CajaXConjunto = iCajaXConjunto
            DetalleSalida.IDTipoContenedor = iIDTipoContenedor
            DetalleSalida.EtiquetaMaestra = sEtiquetaMaestra
            InicioTransaccion = sInicioTransaccion : FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _CreaDetalleSalida(True)
            ' The transaction is returned even when the worker was told to end it, so the caller
            ' always holds the final object.
            oTransaccionDB = TransaccionDB

            DocumentoSalida = Nothing : DetalleSalida = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs stock assignment for one document. Only the ID is checked and set. InicioTransaccion,
    ''' FinTransaccion and TransaccionDB are not assigned here, so _AsignaExistenciasDocumentoSalida
    ''' sees whatever values a previous call on this instance left in them. DocumentoSalida is not
    ''' cleared afterwards.
    ''' </summary>
    Sub AsignaExistenciasDocumentoSalida(ByVal sIDDocumentoSalida As String)

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoSalida = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoSalida"
        End If

        If _Err = False Then
            DocumentoSalida.IDDocumentoSalida = sIDDocumentoSalida
            _AsignaExistenciasDocumentoSalida()
        End If

    End Sub

    ''' <summary>
    ''' Transactional counterpart that calls _AsignaExistenciasDocumentoSalidaCompleto. The caller
    ''' supplies the start/end flags and the transaction object and gets the transaction back. As in
    ''' AsignaExistenciasDocumentoSalida, DocumentoSalida still holds the ID after the call.
    ''' </summary>
    Sub AsignaExistenciasDocumentoCompleto(ByVal sIDDocumentoSalida As String, ByVal sInicioTransaccion As String, _
                                            ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)

        _Err = False
        _ErrorStr = Nothing

        If sIDDocumentoSalida = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoSalida"
        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        ' The same rule as in the creation methods: joining requires an existing transaction
        ' object.
        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then
            DocumentoSalida.IDDocumentoSalida = sIDDocumentoSalida
            InicioTransaccion = sInicioTransaccion : FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _AsignaExistenciasDocumentoSalidaCompleto()
            oTransaccionDB = TransaccionDB
        End If

    End Sub

    ''' <summary>
    ''' Creates a shipment header in its own "SI"/"SI" transaction. sIDEmbarque is output only: its
    ''' incoming value is never read, and the ID the worker leaves on Embarque is written back.
    ''' Observacion, Nota1 and Nota2 are optional and copied without checks.
    ''' </summary>
    Sub CreaEmbarque(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoEmbarque As Integer, _
                     ByRef sIDEmbarque As String, Optional ByVal sFechaSurtido As String = Nothing, _
                     Optional ByVal sFechaEntrega As String = Nothing, Optional ByVal sObservacion As String = Nothing, _
                     Optional ByVal sNota1 As String = Nothing, Optional ByVal sNota2 As String = Nothing)

        Dim dateNull As Date
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If iIDTipoEmbarque = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoEmbarque"
        End If

        If _Err = False Then
            Embarque.IDBodega = lIDBodega
            Embarque.IDCompania = lIDCompania
            Embarque.IDTipoEmbarque = iIDTipoEmbarque
            ' Dates follow the document convention: omitted ones become the default Date, and
            ' supplied ones go through ConvierteFecha.
            If sFechaSurtido = Nothing Then Embarque.FechaSurtido = dateNull Else Embarque.FechaSurtido = ConvierteFecha(sFechaSurtido)
            If sFechaEntrega = Nothing Then Embarque.FechaEntrega = dateNull Else Embarque.FechaEntrega = ConvierteFecha(sFechaEntrega)
            Embarque.Observacion = sObservacion
            Embarque.Nota1 = sNota1
            Embarque.Nota2 = sNota2
            InicioTransaccion = "SI" : FinTransaccion = "SI"
            _CreaEmbarque()
            sIDEmbarque = Embarque.IDEmbarque
            ' Embarque is cleared only on the success path; after a validation failure nothing was
            ' written to it.
            Embarque = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Transactional form of CreaEmbarque. It adds the flag and TransaccionDB checks and calls
    ''' _CreaEmbarque(True). Note the argument order: the transaction parameters come before the
    ''' ByRef sIDEmbarque.
    ''' </summary>
    Sub CreaEmbarque(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoEmbarque As Integer, _
                     ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, _
                     ByRef sIDEmbarque As String, Optional ByVal sFechaSurtido As String = Nothing, _
                     Optional ByVal sFechaEntrega As String = Nothing, Optional ByVal sObservacion As String = Nothing, _
                     Optional ByVal sNota1 As String = Nothing, Optional ByVal sNota2 As String = Nothing)

        Dim dateNull As Date
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If iIDTipoEmbarque = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoEmbarque"
        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then
            Embarque.IDBodega = lIDBodega
            Embarque.IDCompania = lIDCompania
            Embarque.IDTipoEmbarque = iIDTipoEmbarque
            If sFechaSurtido = Nothing Then Embarque.FechaSurtido = dateNull Else Embarque.FechaSurtido = ConvierteFecha(sFechaSurtido)
            If sFechaEntrega = Nothing Then Embarque.FechaEntrega = dateNull Else Embarque.FechaEntrega = ConvierteFecha(sFechaEntrega)
            Embarque.Observacion = sObservacion
            Embarque.Nota1 = sNota1
            Embarque.Nota2 = sNota2
            InicioTransaccion = sInicioTransaccion : FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _CreaEmbarque(True)
            sIDEmbarque = Embarque.IDEmbarque
            ' The write-back lets a transaction opened here be reused by later calls, such as
            ' document or detail creation, with a start flag of "NO".
            oTransaccionDB = TransaccionDB

            Embarque = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same as the previous overload, but it also assigns oConexion to the Conexion field before
    ''' the worker runs. oConexion is ByRef yet is not written back, so only TransaccionDB and
    ''' sIDEmbarque return to the caller.
    ''' </summary>
    Sub CreaEmbarque(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoEmbarque As Integer, _
                     ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, _
                     ByRef sIDEmbarque As String, ByRef oConexion As Object, Optional ByVal sFechaSurtido As String = Nothing, _
                     Optional ByVal sFechaEntrega As String = Nothing, Optional ByVal sObservacion As String = Nothing, _
                     Optional ByVal sNota1 As String = Nothing, Optional ByVal sNota2 As String = Nothing)

        Dim dateNull As Date
        _Err = False
        _ErrorStr = Nothing

        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If iIDTipoEmbarque = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoEmbarque"
        End If

        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        If sInicioTransaccion = "NO" AndAlso oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If _Err = False Then
            Embarque.IDBodega = lIDBodega
            Embarque.IDCompania = lIDCompania
            Embarque.IDTipoEmbarque = iIDTipoEmbarque
            If sFechaSurtido = Nothing Then Embarque.FechaSurtido = dateNull Else Embarque.FechaSurtido = ConvierteFecha(sFechaSurtido)
            If sFechaEntrega = Nothing Then Embarque.FechaEntrega = dateNull Else Embarque.FechaEntrega = ConvierteFecha(sFechaEntrega)
            Embarque.Observacion = sObservacion
            Embarque.Nota1 = sNota1
            Embarque.Nota2 = sNota2
            InicioTransaccion = sInicioTransaccion : FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            ' Conexion is set together with TransaccionDB, before _CreaEmbarque(True) is called,
            ' so the worker has both available when it runs.
            Conexion = oConexion
            _CreaEmbarque(True)
            sIDEmbarque = Embarque.IDEmbarque
            oTransaccionDB = TransaccionDB

            Embarque = Nothing
        End If

    End Sub

End Class
