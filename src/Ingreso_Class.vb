''' <summary>
''' Creates warehouse receiving (ingreso) records: it checks the arguments, copies them onto
''' properties inherited from IngresoComun_Class, and calls the inherited create steps
''' (_CreaIngresoDetalle, _CreaIngresoDocumento, _CreaDocumentoIngreso, _CreaDetalleIngreso). Each
''' Crea method first resets _Err and _ErrorStr and does nothing more when any check fails, so
''' callers read the error state afterwards instead of catching exceptions. The Con variants chain
''' VerificaIngreso_Class, then Ubica_Class, then ConfirmaUbica_Class after the create step. They
''' pass one transaction along through the InicioTransaccion and FinTransaccion flags and the shared
''' TransaccionDB, and they stop at the first helper whose Err is True, copying its message. The
''' constructor creates the _DocumentoIngreso and _DetalleIngreso objects that CreaDocumentoIngreso
''' and CreaDetalleIngreso fill. Most methods set both objects to Nothing once past validation, so
''' those two fill methods need a fresh instance for each call.
''' </summary>
Public Class Ingreso_Class
    Inherits IngresoComun_Class

    ''' <summary>
    ''' Creates one receiving line in a transaction of its own, which it both starts and ends.
    ''' Unlike the document-level methods, it requires IDArmado and Cantidad and passes through the
    ''' lot, invoice, date, note, packing and printer values. Several checks can fail in one call.
    ''' Each failing check overwrites _ErrorStr, so only the last failure's message survives: with
    ''' lIDBodega = 0 and iIDRol = 0, _ErrorStr ends as "Falta el Rol".
    ''' </summary>
    Public Sub CreaIngresoDetalle(ByVal sIDDocumentoIngreso As String, ByVal iIDDetalleIngreso As Integer, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDArmado As Integer, ByVal iIDUbicacion As Long, ByVal sLoteFabricante As String, ByVal sLoteProveedor As String, ByVal sFacturaOriginal As String, ByVal lNumeroPartidaOriginal As Long, ByVal dFechaFactura As Date, ByVal dFechaCaducidad As Date, ByVal sObservacion As String, ByVal sNota1 As String, ByVal sNota2 As String, ByVal dCantidad As Double, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing, Optional ByVal iCajaXConjunto As Integer = 0, Optional ByVal dUnidadXCaja As Double = 0, Optional ByVal iIDImpresora As String = Nothing)
        ' Left unassigned here and handed to _CreaIngresoDetalle, whose result this method does
        ' not read afterwards.
        Dim sReturnValue As String
        ' Clears any error left by an earlier call on this instance, so _Err and _ErrorStr
        ' describe only this call.
        _Err = False
        _ErrorStr = Nothing
        ' VB's = operator treats a Nothing string as equal to an empty string, so an empty ID
        ' fails this check just as Nothing does.
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If IsNumeric(iIDDetalleIngreso) = False Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDArmado = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDArmado"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        ' Only an exact zero is rejected. Any other value, negative or fractional, passes to the
        ' create step unchanged.
        If dCantidad = 0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        ' Nothing is assigned and no database step runs unless every check above passed. On
        ' failure, _DocumentoIngreso and _DetalleIngreso are left as they were.
        If _Err = False Then
            ' The inherited properties are the only input _CreaIngresoDetalle receives, so every
            ' value it needs must be set before the call.
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = iIDArmado
            IDUbicacion = iIDUbicacion
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            FacturaOriginal = sFacturaOriginal
            NumeroPartidaOriginal = lNumeroPartidaOriginal
            FechaFactura = dFechaFactura
            FechaCaducidad = dFechaCaducidad
            Observacion = sObservacion
            Nota1 = sNota1
            Nota2 = sNota2
            Cantidad = dCantidad
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            ' Omitted optional arguments arrive as Nothing or 0 and are assigned as-is. None of
            ' them is checked.
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            CajaXConjunto = iCajaXConjunto
            UnidadXCaja = dUnidadXCaja
            IDImpresora = iIDImpresora
            ' "SI" for both flags makes this single step begin and finish its own transaction.
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            ' The outcome is reported through the inherited _Err and _ErrorStr, which the caller
            ' reads after this method returns.
            _CreaIngresoDetalle(sReturnValue)
            ' Both objects are released even if _CreaIngresoDetalle set _Err. After this,
            ' CreaDocumentoIngreso and CreaDetalleIngreso cannot fill them on this instance.
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates the receiving document header in its own transaction. It needs no detail ID, armado
    ''' or quantity, because it supplies fixed values for those itself.
    ''' </summary>
    Public Sub CreaIngreso(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDUbicacion As Long, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing)
        _Err = False
        _ErrorStr = Nothing
        ' The checks match those of CreaIngresoDetalle minus the detail ID, IDArmado and Cantidad.
        ' The last failing check again decides _ErrorStr.
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            ' Document-level calls always pass IDArmado -1 and Cantidad 0, and clear the lot,
            ' invoice, partida, date and observation fields. The header step therefore never sees
            ' values left from an earlier detail call on this instance.
            IDArmado = -1
            IDUbicacion = iIDUbicacion
            LoteFabricante = Nothing
            LoteProveedor = Nothing
            FacturaOriginal = Nothing
            NumeroPartidaOriginal = 0
            ' Assigning Nothing to a Date stores the default Date value, not a null.
            FechaFactura = Nothing
            FechaCaducidad = Nothing
            Observacion = Nothing
            Cantidad = 0
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            ' Nota1, Nota2, CajaXConjunto, UnidadXCaja and IDImpresora are not assigned here,
            ' unlike in the detail methods.
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            ' Both flags are "SI", so the header step owns its whole transaction.
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _CreaIngresoDocumento()
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the overload above, but the document step joins the caller's TransaccionDB and
    ''' leaves it open for the caller to end.
    ''' </summary>
    Public Sub CreaIngreso(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDUbicacion As Long, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, ByRef oTransaccionDB As Object, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing)
        ' Apart from the extra TransaccionDB check, validation is identical to the overload that
        ' runs its own transaction.
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        ' A missing oTransaccionDB is reported as an error.
        If oTransaccionDB Is Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = -1
            IDUbicacion = iIDUbicacion
            LoteFabricante = Nothing
            LoteProveedor = Nothing
            FacturaOriginal = Nothing
            NumeroPartidaOriginal = 0
            FechaFactura = Nothing
            FechaCaducidad = Nothing
            Observacion = Nothing
            Cantidad = 0
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            ' The step joins the caller's transaction and does not end it.
            InicioTransaccion = "NO"
            FinTransaccion = "NO"
            ' The caller's transaction is installed before the step runs. oTransaccionDB is ByRef,
            ' but this method does not write TransaccionDB back into it.
            TransaccionDB = oTransaccionDB
            ' The True argument is passed only by the overloads that accept a caller's
            ' transaction. The overloads that run their own transaction call these steps with no
            ' argument.
            _CreaIngresoDocumento(True)
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates one line, then verifies it, all inside one transaction. The create step starts it
    ''' and VerificaDetalleIngreso finishes it. Validation matches CreaIngresoDetalle, but there is
    ''' no printer argument, so IDImpresora is left unassigned.
    ''' </summary>
    Public Sub CreaIngresoDetalleConVerifica(ByVal sIDDocumentoIngreso As String, ByVal iIDDetalleIngreso As Integer, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDArmado As Integer, ByVal iIDUbicacion As Long, ByVal sLoteFabricante As String, ByVal sLoteProveedor As String, ByVal sFacturaOriginal As String, ByVal lNumeroPartidaOriginal As Long, ByVal dFechaFactura As Date, ByVal dFechaCaducidad As Date, ByVal sObservacion As String, ByVal sNota1 As String, ByVal sNota2 As String, ByVal dCantidad As Double, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing, Optional ByVal iCajaXConjunto As Integer = 0, Optional ByVal dUnidadXCaja As Double = 0)
        Dim sReturnValue As String
        Dim oVerificaIngreso_Class As VerificaIngreso_Class
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If IsNumeric(iIDDetalleIngreso) = False Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDArmado = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDArmado"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If dCantidad = 0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = iIDArmado
            IDUbicacion = iIDUbicacion
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            FacturaOriginal = sFacturaOriginal
            NumeroPartidaOriginal = lNumeroPartidaOriginal
            FechaFactura = dFechaFactura
            FechaCaducidad = dFechaCaducidad
            Observacion = sObservacion
            Nota1 = sNota1
            Nota2 = sNota2
            Cantidad = dCantidad
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            CajaXConjunto = iCajaXConjunto
            UnidadXCaja = dUnidadXCaja
            ' Starts the transaction but leaves it open, so the verification below can run inside
            ' it and close it.
            InicioTransaccion = "SI"
            FinTransaccion = "NO"
            ' Verification is attempted only if this create step left _Err False.
            _CreaIngresoDetalle(sReturnValue)
            If _Err = False Then
                oVerificaIngreso_Class = New VerificaIngreso_Class
                ' The flags are switched before the helper call: the helper joins the open
                ' transaction and is the step that ends it.
                InicioTransaccion = "NO"
                FinTransaccion = "SI"
                ' Arguments come from the properties just assigned, not from the parameters.
                ' TransaccionDB carries the transaction opened by the create step, and
                ' sReturnValue is handed on from that step.
                oVerificaIngreso_Class.VerificaDetalleIngreso(IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB, sReturnValue)
                ' The helper's own Err and ErrorStr become this class's result, so a verification
                ' failure reaches the caller as if it were this method's.
                If oVerificaIngreso_Class.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = oVerificaIngreso_Class.Err
                    _ErrorStr = oVerificaIngreso_Class.ErrorStr
                End If
                ' If the create step failed, this branch is skipped and its own _Err and _ErrorStr
                ' are the result.
                oVerificaIngreso_Class = Nothing
            End If
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates the receiving document header and verifies it in one transaction, following the same
    ''' pattern as CreaIngresoDetalleConVerifica but at document level.
    ''' </summary>
    Public Sub CreaIngresoConVerifica(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDUbicacion As Long, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing)
        Dim oVerificaIngreso_Class As VerificaIngreso_Class
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            ' The document-level defaults are the same as in CreaIngreso: IDArmado -1, Cantidad 0
            ' and cleared lot and date fields.
            IDArmado = -1
            IDUbicacion = iIDUbicacion
            LoteFabricante = Nothing
            LoteProveedor = Nothing
            FacturaOriginal = Nothing
            NumeroPartidaOriginal = 0
            FechaFactura = Nothing
            FechaCaducidad = Nothing
            Observacion = Nothing
            Cantidad = 0
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            ' The header step opens the transaction and leaves it open for the verification step.
            InicioTransaccion = "SI"
            FinTransaccion = "NO"
            _CreaIngresoDocumento()
            If _Err = False Then
                oVerificaIngreso_Class = New VerificaIngreso_Class
                InicioTransaccion = "NO"
                FinTransaccion = "SI"
                ' Document verification takes no sReturnValue. It works from the document ID, the
                ' warehouse, the user and the role values.
                oVerificaIngreso_Class.VerificaDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                If oVerificaIngreso_Class.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = oVerificaIngreso_Class.Err
                    _ErrorStr = oVerificaIngreso_Class.ErrorStr
                End If
            End If
            ' Runs on both paths. When the create step fails the variable is already Nothing, so
            ' this assignment has no effect.
            oVerificaIngreso_Class = Nothing
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Three-step line flow in one transaction: create the line, verify it, then assign it a
    ''' location. Only the final step, AsignaUbicacionDetalleIngreso, gets FinTransaccion "SI". A
    ''' failure at any step skips the steps after it.
    ''' </summary>
    Public Sub CreaIngresoDetalleConVerificaUbica(ByVal sIDDocumentoIngreso As String, ByVal iIDDetalleIngreso As Integer, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDArmado As Integer, ByVal iIDUbicacion As Long, ByVal sLoteFabricante As String, ByVal sLoteProveedor As String, ByVal sFacturaOriginal As String, ByVal lNumeroPartidaOriginal As Long, ByVal dFechaFactura As Date, ByVal dFechaCaducidad As Date, ByVal sObservacion As String, ByVal sNota1 As String, ByVal sNota2 As String, ByVal dCantidad As Double, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing, Optional ByVal iCajaXConjunto As Integer = 0, Optional ByVal dUnidadXCaja As Double = 0)
        Dim sReturnValue As String
        Dim oVerificaIngreso_Class As VerificaIngreso_Class
        Dim oUbica_Class As Ubica_Class
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If IsNumeric(iIDDetalleIngreso) = False Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDArmado = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDArmado"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If dCantidad = 0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = iIDArmado
            IDUbicacion = iIDUbicacion
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            FacturaOriginal = sFacturaOriginal
            NumeroPartidaOriginal = lNumeroPartidaOriginal
            FechaFactura = dFechaFactura
            FechaCaducidad = dFechaCaducidad
            Observacion = sObservacion
            Nota1 = sNota1
            Nota2 = sNota2
            Cantidad = dCantidad
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            CajaXConjunto = iCajaXConjunto
            UnidadXCaja = dUnidadXCaja
            InicioTransaccion = "SI"
            ' The create step opens the transaction and leaves it open for the two steps after it.
            FinTransaccion = "NO"
            _CreaIngresoDetalle(sReturnValue)
            If _Err = False Then
                oVerificaIngreso_Class = New VerificaIngreso_Class
                ' The middle step neither starts nor ends the transaction, so it works inside the
                ' one the create step opened.
                InicioTransaccion = "NO"
                FinTransaccion = "NO"
                oVerificaIngreso_Class.VerificaDetalleIngreso(IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB, sReturnValue)
                If oVerificaIngreso_Class.Err = False Then
                    ' Location assignment runs only when verification reported no error.
                    oUbica_Class = New Ubica_Class
                    InicioTransaccion = "NO"
                    ' The location step is last in this chain, so it receives FinTransaccion "SI"
                    ' and ends the transaction.
                    FinTransaccion = "SI"
                    oUbica_Class.AsignaUbicacionDetalleIngreso(IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                    If oUbica_Class.Err = False Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        ' A location failure replaces the result with Ubica_Class's Err and
                        ' ErrorStr.
                        _Err = oUbica_Class.Err
                        _ErrorStr = oUbica_Class.ErrorStr
                    End If
                    oUbica_Class = Nothing
                Else
                    _Err = oVerificaIngreso_Class.Err
                    _ErrorStr = oVerificaIngreso_Class.ErrorStr
                End If
                oVerificaIngreso_Class = Nothing
            End If
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Document-level counterpart of CreaIngresoDetalleConVerificaUbica. It creates the header,
    ''' verifies it and assigns locations for the document in one transaction, and stops at the
    ''' first step that sets Err.
    ''' </summary>
    Public Sub CreaIngresoConVerificaUbica(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDUbicacion As Long, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing)
        Dim oVerificaIngreso_Class As VerificaIngreso_Class
        Dim oUbica_Class As Ubica_Class
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = -1
            IDUbicacion = iIDUbicacion
            LoteFabricante = Nothing
            LoteProveedor = Nothing
            FacturaOriginal = Nothing
            NumeroPartidaOriginal = 0
            FechaFactura = Nothing
            FechaCaducidad = Nothing
            Observacion = Nothing
            Cantidad = 0
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            InicioTransaccion = "SI"
            ' The transaction opened here stays open through verification and is ended by
            ' AsignaUbicacionDocumentoIngreso.
            FinTransaccion = "NO"
            _CreaIngresoDocumento()
            If _Err = False Then
                oVerificaIngreso_Class = New VerificaIngreso_Class
                InicioTransaccion = "NO"
                FinTransaccion = "NO"
                ' The helper receives "NO"/"NO", so the transaction stays open for the location
                ' step.
                oVerificaIngreso_Class.VerificaDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                If oVerificaIngreso_Class.Err = False Then
                    oUbica_Class = New Ubica_Class
                    InicioTransaccion = "NO"
                    FinTransaccion = "SI"
                    ' Assigns locations at document level: the call takes the document ID but no
                    ' detail ID.
                    oUbica_Class.AsignaUbicacionDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                    If oUbica_Class.Err = False Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = oUbica_Class.Err
                        _ErrorStr = oUbica_Class.ErrorStr
                    End If
                    oUbica_Class = Nothing
                Else
                    _Err = oVerificaIngreso_Class.Err
                    _ErrorStr = oVerificaIngreso_Class.ErrorStr
                End If
                oVerificaIngreso_Class = Nothing
            End If
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Full line flow in one transaction: create, verify, assign a location, then confirm that
    ''' location. The confirmation step is the one given FinTransaccion "SI". This variant alone
    ''' among the line methods also takes and stores a printer ID. After the chain,
    ''' _DocumentoIngreso and _DetalleIngreso are not set to Nothing.
    ''' </summary>
    Public Sub CreaIngresoDetalleConVerificaUbicaConfirma(ByVal sIDDocumentoIngreso As String, ByVal iIDDetalleIngreso As Integer, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDArmado As Integer, ByVal iIDUbicacion As Long, ByVal sLoteFabricante As String, ByVal sLoteProveedor As String, ByVal sFacturaOriginal As String, ByVal lNumeroPartidaOriginal As Long, ByVal dFechaFactura As Date, ByVal dFechaCaducidad As Date, ByVal sObservacion As String, ByVal sNota1 As String, ByVal sNota2 As String, ByVal dCantidad As Double, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing, Optional ByVal iCajaXConjunto As Integer = 0, Optional ByVal dUnidadXCaja As Double = 0, Optional ByVal iIDImpresora As String = Nothing)
        Dim sReturnValue As String
        Dim oVerificaIngreso_Class As VerificaIngreso_Class
        Dim oUbica_Class As Ubica_Class
        Dim oConfirmaUbica_Class As ConfirmaUbica_Class
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If IsNumeric(iIDDetalleIngreso) = False Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDArmado = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDArmado"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If dCantidad = 0 Then
            _Err = True
            _ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDDetalleIngreso = iIDDetalleIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = iIDArmado
            IDUbicacion = iIDUbicacion
            LoteFabricante = sLoteFabricante
            LoteProveedor = sLoteProveedor
            FacturaOriginal = sFacturaOriginal
            NumeroPartidaOriginal = lNumeroPartidaOriginal
            FechaFactura = dFechaFactura
            FechaCaducidad = dFechaCaducidad
            Observacion = sObservacion
            Nota1 = sNota1
            Nota2 = sNota2
            Cantidad = dCantidad
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            CajaXConjunto = iCajaXConjunto
            UnidadXCaja = dUnidadXCaja
            ' Stored so it can be passed to the confirmation step below.
            IDImpresora = iIDImpresora
            InicioTransaccion = "SI"
            ' The first of four steps. Only the confirmation step at the end of the chain sets
            ' FinTransaccion to "SI".
            FinTransaccion = "NO"
            _CreaIngresoDetalle(sReturnValue)
            If _Err = False Then
                oVerificaIngreso_Class = New VerificaIngreso_Class
                InicioTransaccion = "NO"
                FinTransaccion = "NO"
                oVerificaIngreso_Class.VerificaDetalleIngreso(IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB, sReturnValue)
                If oVerificaIngreso_Class.Err = False Then
                    oUbica_Class = New Ubica_Class
                    InicioTransaccion = "NO"
                    ' Location assignment is now a middle step, so it neither starts nor ends the
                    ' transaction.
                    FinTransaccion = "NO"
                    oUbica_Class.AsignaUbicacionDetalleIngreso(IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                    If oUbica_Class.Err = False Then
                        oConfirmaUbica_Class = New ConfirmaUbica_Class
                        ' FinTransaccion is set to "SI" here, but the confirmation call's argument
                        ' list includes InicioTransaccion and TransaccionDB and not
                        ' FinTransaccion.
                        InicioTransaccion = "NO"
                        FinTransaccion = "SI"
                        ' Confirmation receives the stored IDImpresora, together with the literal
                        ' 0 passed before it.
                        oConfirmaUbica_Class.ConfirmaUbicacionDetalleIngreso(IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, TransaccionDB, 0, IDImpresora)
                        If oConfirmaUbica_Class.Err = False Then
                            _Err = False
                            _ErrorStr = Nothing
                        Else
                            ' The first failing step in the chain decides _Err and _ErrorStr.
                            ' Later steps are not attempted.
                            _Err = oConfirmaUbica_Class.Err
                            _ErrorStr = oConfirmaUbica_Class.ErrorStr
                        End If
                        oConfirmaUbica_Class = Nothing
                    Else
                        _Err = oUbica_Class.Err
                        _ErrorStr = oUbica_Class.ErrorStr
                    End If
                    oUbica_Class = Nothing
                Else
                    _Err = oVerificaIngreso_Class.Err
                    _ErrorStr = oVerificaIngreso_Class.ErrorStr
                End If
                oVerificaIngreso_Class = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Document-level create, verify, assign and confirm chain in one transaction. Its validation
    ''' and header defaults match CreaIngreso, and it uses the document-level methods of each helper
    ''' class.
    ''' </summary>
    Public Sub CreaIngresoConVerificaUbicaConfirma(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDTipoContenedor As Integer, ByVal sIDEstadoCalidad As String, ByVal iIDUbicacion As Long, ByVal iIDRol As Integer, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal sIDContenedor As String = Nothing, Optional ByVal sIDDestino As String = Nothing)
        Dim oVerificaIngreso_Class As VerificaIngreso_Class
        Dim oUbica_Class As Ubica_Class
        Dim oConfirmaUbica_Class As ConfirmaUbica_Class
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDTipoContenedor = 0 Then
            _Err = True
            _ErrorStr = "Falta la IDTipoContenedor"
        End If
        If sIDEstadoCalidad = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDEstadoCalidad"
        End If
        If iIDUbicacion = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDUbicacion"
        End If
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDTipoContenedor = iIDTipoContenedor
            IDEstadoCalidad = sIDEstadoCalidad
            IDArmado = -1
            IDUbicacion = iIDUbicacion
            LoteFabricante = Nothing
            LoteProveedor = Nothing
            FacturaOriginal = Nothing
            NumeroPartidaOriginal = 0
            FechaFactura = Nothing
            FechaCaducidad = Nothing
            Observacion = Nothing
            Cantidad = 0
            IDRol = iIDRol
            IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            IDContenedor = sIDContenedor
            IDDestino = sIDDestino
            InicioTransaccion = "SI"
            ' Opens the transaction. Verification and location assignment run with "NO"/"NO", so
            ' it stays open until the confirmation step.
            FinTransaccion = "NO"
            _CreaIngresoDocumento()
            If _Err = False Then
                oVerificaIngreso_Class = New VerificaIngreso_Class
                InicioTransaccion = "NO"
                FinTransaccion = "NO"
                oVerificaIngreso_Class.VerificaDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                If oVerificaIngreso_Class.Err = False Then
                    oUbica_Class = New Ubica_Class
                    InicioTransaccion = "NO"
                    FinTransaccion = "NO"
                    oUbica_Class.AsignaUbicacionDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, FinTransaccion, TransaccionDB)
                    If oUbica_Class.Err = False Then
                        oConfirmaUbica_Class = New ConfirmaUbica_Class
                        InicioTransaccion = "NO"
                        FinTransaccion = "SI"
                        ' Unlike the line variant, document confirmation takes no printer ID. Only
                        ' the literal 0 follows TransaccionDB.
                        oConfirmaUbica_Class.ConfirmaUbicacionDocumentoIngreso(IDDocumentoIngreso, IDBodega, IDUsuario, IDRol, IDNivelImpresionEtiqueta, InicioTransaccion, TransaccionDB, 0)
                        If oConfirmaUbica_Class.Err = False Then
                            _Err = False
                            _ErrorStr = Nothing
                        Else
                            _Err = oConfirmaUbica_Class.Err
                            _ErrorStr = oConfirmaUbica_Class.ErrorStr
                        End If
                        oConfirmaUbica_Class = Nothing
                    Else
                        _Err = oUbica_Class.Err
                        _ErrorStr = oUbica_Class.ErrorStr
                    End If
                    oUbica_Class = Nothing
                Else
                    _Err = oVerificaIngreso_Class.Err
                    _ErrorStr = oVerificaIngreso_Class.ErrorStr
                End If
                oVerificaIngreso_Class = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a receiving document from header data in its own transaction and returns its ID
    ''' through sIDDocumentoIngreso. It fills the _DocumentoIngreso object made by the constructor,
    ''' so it cannot run on an instance where an earlier call already set that object to Nothing.
    ''' </summary>
    Public Sub CreaDocumentoIngreso(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoIngreso As Integer, ByVal sIDOrigen As String, ByVal iIDCondicionIngreso As Integer, ByRef sIDDocumentoIngreso As String, Optional ByVal sFechaDocumento As String = Nothing, Optional ByVal sFechaInicio As String = Nothing, Optional ByVal sFechaFin As String = Nothing, Optional ByVal sObservacion As String = Nothing, Optional ByVal sNota1 As String = Nothing, Optional ByVal sNota2 As String = Nothing)
        ' Never assigned, so it holds the default Date value. Omitted date strings give that
        ' default date.
        Dim dFecha As Date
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
        If iIDTipoIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If
        If sIDOrigen = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDOrigen"
        End If
        If iIDCondicionIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCondicionIngreso"
        End If
        If _Err = False Then
            _DocumentoIngreso.IDBodega = lIDBodega
            _DocumentoIngreso.IDCompania = lIDCompania
            _DocumentoIngreso.IDTipoIngreso = iIDTipoIngreso
            _DocumentoIngreso.IDOrigen = sIDOrigen
            _DocumentoIngreso.IDCondicionIngreso = iIDCondicionIngreso
            ' The ID is copied in before the step and read back after it, so the caller receives
            ' whatever ID the document object holds once _CreaDocumentoIngreso returns.
            _DocumentoIngreso.IDDocumentoIngreso = sIDDocumentoIngreso
            ' A missing or empty date string keeps the default date. Any other string is parsed by
            ' ConvierteFecha, so its accepted format is whatever that method accepts.
            If sFechaDocumento = Nothing Then
                _DocumentoIngreso.FechaDocumento = dFecha
            Else
                _DocumentoIngreso.FechaDocumento = ConvierteFecha(sFechaDocumento)
            End If
            If sFechaInicio = Nothing Then
                _DocumentoIngreso.FechaInicio = dFecha
            Else
                _DocumentoIngreso.FechaInicio = ConvierteFecha(sFechaInicio)
            End If
            If sFechaFin = Nothing Then
                _DocumentoIngreso.FechaFin = dFecha
            Else
                _DocumentoIngreso.FechaFin = ConvierteFecha(sFechaFin)
            End If
            _DocumentoIngreso.Observacion = sObservacion
            _DocumentoIngreso.Nota1 = sNota1
            _DocumentoIngreso.Nota2 = sNota2
            ' This overload always runs its own transaction. The overload below lets the caller
            ' choose the flags.
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _CreaDocumentoIngreso()
            ' Read back before the object is released, since the next line sets _DocumentoIngreso
            ' to Nothing.
            sIDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the overload above, but the caller supplies the transaction flags and object and
    ''' gets the transaction object back through oTransaccionDB. For example, passing "SI", "NO" and
    ''' Nothing opens a transaction, leaves it open, and returns it in oTransaccionDB. The caller
    ''' can then hand it to CreaDetalleIngreso with "NO" and "SI" on a fresh instance.
    ''' </summary>
    Public Sub CreaDocumentoIngreso(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoIngreso As Integer, ByVal sIDOrigen As String, ByVal iIDCondicionIngreso As Integer, ByRef sIDDocumentoIngreso As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, Optional ByVal sFechaDocumento As String = Nothing, Optional ByVal sFechaInicio As String = Nothing, Optional ByVal sFechaFin As String = Nothing, Optional ByVal sObservacion As String = Nothing, Optional ByVal sNota1 As String = Nothing, Optional ByVal sNota2 As String = Nothing)
        Dim dFecha As Date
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
        If iIDTipoIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If
        If sIDOrigen = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDOrigen"
        End If
        If iIDCondicionIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCondicionIngreso"
        End If
        ' Both flags must be supplied. They are copied into InicioTransaccion and FinTransaccion
        ' without checking that they are "SI" or "NO".
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' A transaction object is required only when the caller says the step must not begin one.
        ' With "SI", oTransaccionDB may be Nothing.
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If
        If _Err = False Then
            _DocumentoIngreso.IDBodega = lIDBodega
            _DocumentoIngreso.IDCompania = lIDCompania
            _DocumentoIngreso.IDTipoIngreso = iIDTipoIngreso
            _DocumentoIngreso.IDOrigen = sIDOrigen
            _DocumentoIngreso.IDCondicionIngreso = iIDCondicionIngreso
            _DocumentoIngreso.IDDocumentoIngreso = sIDDocumentoIngreso
            If sFechaDocumento = Nothing Then
                _DocumentoIngreso.FechaDocumento = dFecha
            Else
                _DocumentoIngreso.FechaDocumento = ConvierteFecha(sFechaDocumento)
            End If
            If sFechaInicio = Nothing Then
                _DocumentoIngreso.FechaInicio = dFecha
            Else
                _DocumentoIngreso.FechaInicio = ConvierteFecha(sFechaInicio)
            End If
            If sFechaFin = Nothing Then
                _DocumentoIngreso.FechaFin = dFecha
            Else
                _DocumentoIngreso.FechaFin = ConvierteFecha(sFechaFin)
            End If
            _DocumentoIngreso.Observacion = sObservacion
            _DocumentoIngreso.Nota1 = sNota1
            _DocumentoIngreso.Nota2 = sNota2
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            ' The caller's object, possibly Nothing when sInicioTransaccion is "SI", is installed
            ' before the step so the step can use it.
            TransaccionDB = oTransaccionDB
            ' Passes True, as the other caller-transaction overloads do.
            _CreaDocumentoIngreso(True)
            sIDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
            ' Writing TransaccionDB back through the ByRef parameter hands the caller the
            ' transaction object as it stands after the step, so later calls can join it.
            oTransaccionDB = TransaccionDB
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates one ordered-product line on an existing document in its own transaction. It fills
    ''' the _DetalleIngreso object made by the constructor, and also _DocumentoIngreso, so both must
    ''' still exist on this instance.
    ''' </summary>
    Public Sub CreaDetalleIngreso(ByVal sIDDocumentoIngreso As String, ByVal iIDTipoIngreso As Integer, ByVal lIDDetalleIngreso As Long, ByVal lIDCompania As Long, ByVal sIDProducto As String, ByVal dCantidadPedida As Double, Optional ByVal sLoteFabricante As String = Nothing, Optional ByVal sLoteProveedor As String = Nothing, Optional ByVal sFacturaOriginal As String = Nothing, Optional ByVal lNumeroPartidaOriginal As Long = 0, Optional ByVal sFechaFactura As String = Nothing, Optional ByVal sFechaCaducidad As String = Nothing)
        Dim dFecha As Date
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If iIDTipoIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If
        ' Here a zero line ID is rejected, and the ID is taken as Long rather than Integer.
        If lIDDetalleIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If
        ' Only exactly zero is rejected. A negative ordered quantity passes.
        If dCantidadPedida = 0 Then
            _Err = True
            _ErrorStr = "Falta la CantidadPedida"
        End If
        If _Err = False Then
            _DetalleIngreso.IDDocumentoIngreso = sIDDocumentoIngreso
            ' The receiving type is written to the document object, not to the line object. This
            ' is why this method needs _DocumentoIngreso as well as _DetalleIngreso.
            _DocumentoIngreso.IDTipoIngreso = iIDTipoIngreso
            _DetalleIngreso.IDDetalleIngreso = lIDDetalleIngreso
            _DetalleIngreso.IDCompania = lIDCompania
            _DetalleIngreso.IDProducto = sIDProducto
            _DetalleIngreso.CantidadPedida = dCantidadPedida
            _DetalleIngreso.LoteFabricante = sLoteFabricante
            _DetalleIngreso.LoteProveedor = sLoteProveedor
            _DetalleIngreso.FacturaOriginal = sFacturaOriginal
            _DetalleIngreso.NumeroPartidaOriginal = lNumeroPartidaOriginal
            ' Same date rule as CreaDocumentoIngreso: an omitted string keeps the default Date
            ' value, and any other string goes through ConvierteFecha.
            If sFechaFactura = Nothing Then
                _DetalleIngreso.FechaFactura = dFecha
            Else
                _DetalleIngreso.FechaFactura = ConvierteFecha(sFechaFactura)
            End If
            If sFechaCaducidad = Nothing Then
                _DetalleIngreso.FechaCaducidad = dFecha
            Else
                _DetalleIngreso.FechaCaducidad = ConvierteFecha(sFechaCaducidad)
            End If

            ' This overload starts and ends its own transaction.
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _CreaDetalleIngreso()
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Caller-controlled transaction version of CreaDetalleIngreso. It lets several lines, or a
    ''' document and its lines, be created in one transaction by passing the object returned through
    ''' oTransaccionDB from one call into the next.
    ''' </summary>
    Public Sub CreaDetalleIngreso(ByVal sIDDocumentoIngreso As String, ByVal iIDTipoIngreso As Integer, ByVal lIDDetalleIngreso As Long, ByVal lIDCompania As Long, ByVal sIDProducto As String, ByVal dCantidadPedida As Double, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, Optional ByVal sLoteFabricante As String = Nothing, Optional ByVal sLoteProveedor As String = Nothing, Optional ByVal sFacturaOriginal As String = Nothing, Optional ByVal lNumeroPartidaOriginal As Long = 0, Optional ByVal sFechaFactura As String = Nothing, Optional ByVal sFechaCaducidad As String = Nothing)
        Dim dFecha As Date
        _Err = False
        _ErrorStr = Nothing
        If sIDDocumentoIngreso = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If iIDTipoIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDTipoIngreso"
        End If
        If lIDDetalleIngreso = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDDetalleIngreso"
        End If
        If lIDCompania = 0 Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If
        If sIDProducto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDProducto"
        End If
        If dCantidadPedida = 0 Then
            _Err = True
            _ErrorStr = "Falta la CantidadPedida"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' As in the document overload, an existing transaction object is required only when
        ' sInicioTransaccion is "NO".
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If
        If _Err = False Then
            _DetalleIngreso.IDDocumentoIngreso = sIDDocumentoIngreso
            _DocumentoIngreso.IDTipoIngreso = iIDTipoIngreso
            _DetalleIngreso.IDDetalleIngreso = lIDDetalleIngreso
            _DetalleIngreso.IDCompania = lIDCompania
            _DetalleIngreso.IDProducto = sIDProducto
            _DetalleIngreso.CantidadPedida = dCantidadPedida
            _DetalleIngreso.LoteFabricante = sLoteFabricante
            _DetalleIngreso.LoteProveedor = sLoteProveedor
            _DetalleIngreso.FacturaOriginal = sFacturaOriginal
            _DetalleIngreso.NumeroPartidaOriginal = lNumeroPartidaOriginal
            If sFechaFactura = Nothing Then
                _DetalleIngreso.FechaFactura = dFecha
            Else
                _DetalleIngreso.FechaFactura = ConvierteFecha(sFechaFactura)
            End If
            If sFechaCaducidad = Nothing Then
                _DetalleIngreso.FechaCaducidad = dFecha
            Else
                _DetalleIngreso.FechaCaducidad = ConvierteFecha(sFechaCaducidad)
            End If

            ' The caller's flags decide whether this step opens the transaction, ends it, or both,
            ' and they are used as given.
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _CreaDetalleIngreso(True)
            ' Returns the transaction object so the caller can pass it into the next call, or use
            ' it after a step that did not end it.
            oTransaccionDB = TransaccionDB
            _DocumentoIngreso = Nothing
            _DetalleIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates the two objects that CreaDocumentoIngreso and CreaDetalleIngreso fill. The other
    ''' Crea methods set them to Nothing, so each instance supports one such fill call.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _DocumentoIngreso = New DocumentoIngreso_Class
        _DetalleIngreso = New DetalleIngreso_Class
    End Sub
End Class
