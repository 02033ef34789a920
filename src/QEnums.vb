' Values doc_SalidaDet compares with the host system's procedures (HOSTS.md: t_reparto_valida_comprador
' and the like) and with the document's IDTipoSalida.

' Return value of the host procedure when the check passed.
Public Enum QWarning_Stauts
    SG_NoError = 0
End Enum

' IDTipoSalida values that need the host system's check before a line is added.
Public Enum QInterfaz
    AsignaClientes = 1
    Costeo = 2
End Enum

' Same numbering as System.Data.ParameterDirection.
Public Enum QParameterDirection
    Output = 2
End Enum
