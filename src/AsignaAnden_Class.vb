''' <summary>
''' Validates warehouse, company, transport type and transaction inputs, stores them in inherited
''' properties, and runs the inherited unloading (Descarga) or loading (Carga) routine. It then
''' returns the resulting IDAnden and the transaction object through ByRef parameters. Both methods
''' share the same checks and differ only in the routine they call.
''' </summary>
Public Class AsignaAnden_Class
    Inherits AsignaAndenComun_Class

    Public Sub AsignacionAndenDescarga(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoTransporte As Integer, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef iIDAnden As Integer, ByRef oTransaccionDB As Object, Optional ByVal iIDTipoAnden As Integer = 0)

        ' Status is reset first, so a failure left on this instance by an earlier call does not
        ' block this one.
        _Err = False
        _ErrorStr = Nothing

        ' Numbers compared with Nothing test for 0, and strings for Nothing or empty, so zero and
        ' empty count as missing; every check runs and the last failure sets the message.
        If (lIDBodega = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If (lIDCompania = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If (iIDTipoTransporte = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDTipoTransporte"
        End If

        If (sInicioTransaccion = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If (sFinTransaccion = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        ' With InicioTransaccion "NO" the caller must supply an existing transaction object; one
        ' whose ToString is empty is rejected too.
        If (sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing)) Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If (_Err = False) Then

            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDTipoTransporte = iIDTipoTransporte
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            ' IDTipoAnden is optional and not validated; 0 passes through unchanged.
            IDTipoAnden = iIDTipoAnden
            _AsignacionAndenDescarga()

            iIDAnden = IDAnden
            ' The transaction object is written back so the caller can pass it to the next step of
            ' the same transaction.
            oTransaccionDB = TransaccionDB

        End If

    End Sub

    Public Sub AsignacionAndenCarga(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoTransporte As Integer, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef iIDAnden As Integer, ByRef oTransaccionDB As Object, Optional ByVal iIDTipoAnden As Integer = 0)

        ' Same checks and hand-off as AsignacionAndenDescarga; only the routine called differs.
        _Err = False
        _ErrorStr = Nothing

        If (lIDBodega = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If

        If (lIDCompania = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDCompania"
        End If

        If (iIDTipoTransporte = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDTipoTransporte"
        End If

        If (sInicioTransaccion = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If (sFinTransaccion = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        If (sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing)) Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If (_Err = False) Then

            IDBodega = lIDBodega
            IDCompania = lIDCompania
            IDTipoTransporte = iIDTipoTransporte
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            IDTipoAnden = iIDTipoAnden
            _AsignacionAndenCarga()

            iIDAnden = IDAnden
            oTransaccionDB = TransaccionDB

        End If

    End Sub

End Class
