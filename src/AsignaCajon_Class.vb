''' <summary>
''' Validates the same warehouse, company, transport type and transaction inputs as the dock
''' assignment, then runs the inherited _AsignacionCajon. It returns IDAreaCajon, IDPasilloCajon,
''' IDLadoCajon, IDCajon and the transaction object through ByRef parameters.
''' </summary>
Public Class AsignaCajon_Class
    Inherits AsignaCajonComun_Class

    Public Sub AsignacionCajon(ByVal lIDBodega As Long, ByVal lIDCompania As Long, ByVal iIDTipoTransporte As Integer, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef iIDAreaCajon As Integer, ByRef sIDPasilloCajon As String, ByRef iIDLadoCajon As Integer, ByRef lIDCajon As Long, ByRef oTransaccionDB As Object)

        ' Zero, empty and Nothing inputs count as missing; every check runs and the last failure
        ' supplies ErrorStr.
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
            _AsignacionCajon()

            ' Outputs are written only when validation passes, so on failure the ByRef arguments
            ' keep the caller's values.
            iIDAreaCajon = IDAreaCajon
            sIDPasilloCajon = IDPasilloCajon
            iIDLadoCajon = IDLadoCajon
            lIDCajon = IDCajon

            oTransaccionDB = TransaccionDB

        End If

    End Sub

End Class
