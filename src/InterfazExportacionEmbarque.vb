' IDOpcionExportacion of the outbound export rows (DocumentoSalidaExportacion, DetalleSalidaExportacion,
' DetalleSurtidoExportacion): the shipment export by outbound document is option 2, the value the other
' callers of InterfazPredeterminada(TipoIntercambio.DocumentoSalidaExportacion, ...) set by number.
Public Enum InterfazExportacionEmbarque
    InterfazExportacionEmbarqueDocumentoSalida = 2
End Enum
