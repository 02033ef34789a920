''' <summary>
''' Registers an entry for a user and document by running the inherited _RegistroIngreso inside its
''' own transaction. It returns the IDRecepcionTransporte, IDAnden and IDCajon it produced.
''' </summary>
Public Class RegistraIngreso_Class
    Inherits RegistraIngresoComun_Class

    Public Sub RegistroIngreso(ByVal sIDUsuario As String, ByVal iTipoDocumento As Integer, ByVal sIDDocumento As String, ByRef sIDRecepcionTransporte As String, ByRef iIDAnden As Integer, ByRef iIDCajon As Integer)

        _Err = False
        _ErrorStr = Nothing

        If (sIDUsuario = Nothing) Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If

        If (_Err = False) Then

            IDUsuario = sIDUsuario
            TipoDocumento = iTipoDocumento
            ListaDocumentos = sIDDocumento
            ' Both flags are fixed to "SI", so this call starts and ends its own transaction and
            ' takes no outside transaction object.
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _RegistroIngreso()

            sIDRecepcionTransporte = IDRecepcionTransporte
            iIDAnden = IDAnden
            iIDCajon = IDCajon

            ' The RecepcionTransporte helper created in New is released once the outputs have been
            ' copied.
            _RecepcionTransporte = Nothing

        End If

    End Sub

    Public Sub New()

        MyBase.New()

        _RecepcionTransporte = New RecepcionTransporte_Class

    End Sub

End Class
