' Declares three enumerations inside Salida_Class, and two are private, so only code of this class
' can use them.
Partial Public Class Salida_Class
    Inherits LORSANIX.ErrorGenerica_Class


#Region " Enumeradores "


    Public Enum TipoConstructor
        DocumentoSalida = 0
        DetalleSalida = 1
        AsignaExistencias = 2
        Embarque = 3
        DetalleEmbarque = 4
        ''' <summary>
        ''' Members without explicit values continue counting from 4, so AsignaEmbarque is 5 and
        ''' CierraEmbarque is 9.
        ''' </summary>
        AsignaEmbarque
        LiberaEmbarque
        ProcesadorAutomatico
        SurtidoTareas
        CierraEmbarque
    End Enum

    Private Enum TipoMovimiento
        ''' <summary>
        ''' No member is zero, so an unassigned variable of this type matches no member.
        ''' </summary>
        TarimaCompleta = 1
    End Enum

    Private Enum TipoSecuenciaCarga
        PorDestino = 1
        PorDocumento = 2
        PorPartida = 3
    End Enum

#End Region

End Class
