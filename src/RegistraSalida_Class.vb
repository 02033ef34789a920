''' <summary>
''' Validates a reception id, a user and the transaction flags, then runs the inherited
''' _RegistroSalida. It hands the transaction object back through oTransaccionDB, using the same
''' InicioTransaccion and FinTransaccion convention as the assignment classes.
''' </summary>
Public Class RegistraSalida_Class
    Inherits RegistraSalidaComun_Class

    Public Sub RegistroSalida(ByVal sIDRecepcionTransporte As String, ByVal sIDUsuario As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)

        _Err = False
        _ErrorStr = Nothing

        ' Empty or Nothing strings count as missing; every check runs and the last failure's
        ' message is kept.
        If (sIDRecepcionTransporte = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If

        If (sIDUsuario = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If (sInicioTransaccion = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If

        If (sFinTransaccion = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If

        ' With InicioTransaccion "NO" an existing transaction object must be supplied, and one
        ' whose ToString is empty is rejected.
        If (sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing)) Then
            _Err = True
            _ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If (_Err = False) Then

            IDRecepcionTransporte = sIDRecepcionTransporte
            IDUsuario = sIDUsuario
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _RegistroSalida()

            oTransaccionDB = TransaccionDB

            ' The helper created in New is released once the exit has been registered.
            _RecepcionTransporte = Nothing

        End If

    End Sub

    Public Sub New()

        MyBase.New()

        _RecepcionTransporte = New RecepcionTransporte_Class

    End Sub

End Class
