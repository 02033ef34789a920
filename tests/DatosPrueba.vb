' Rows the receiving tests share (their own ids), in the form the program reads them.
Friend Module DatosPrueba

    ' The receipt configuration of warehouse 1 and company 1 for a receipt type: every option off but
    ' asking the supplier's lot (unless told), approved quality, the given container type, print level and label.
    Public Function ConfiguracionIngreso(ByVal IDTipoIngreso As Integer, ByVal IDTipoContenedor As Integer, ByVal IDNivelImpresion As Integer,
                                         ByVal IDEtiqueta As Integer, Optional ByVal SolicitaLoteProveedor As String = "SI") As String
        Return "Insert Into ConfiguracionIngreso (IDBodega, IDCompania, IDTipoIngreso, IDEstadoCalidad, IDTipoContenedor, IDNivelImpresion, " &
            "IDCondicionIngreso, IDEtiqueta, AplicaModuloCitas, AplicaModuloPatios, CapturaDoctoEnLinea, " &
            "TomarIDDoctoOriginal, PorcentajeReciboAdicional, GeneraConjuntoEnAduana, SolicitaEstadoCalidad, " &
            "SolicitaTipoContenedor, SolicitaArmado, SolicitaLoteFabricante, SolicitaLoteProveedor, " &
            "SolicitaFacturaOriginal, SolicitaFechaFactura, SolicitaFechaCaducidad, SolicitaObservacion, " &
            "MostrarDatosVerificacion, VerificacionAutomatica, VerificaEstadoCalidad, VerificaLoteFabricante, " &
            "VerificaLoteProveedor, VerificaLoteInterno, VerificaArmado, VerificaProducto, VerificaFechaCaducidad, " &
            "UbicacionAutomatica, ConfirmacionAutomatica, PesarProducto, DistribucionIngreso, " &
            "NuevoLoteArmadoCompleto, NuevoLoteArmadoIncompleto, AplicaPreVerificacion, DiasCaducidad, " &
            "IngresoConPesos, VerificacionConCajas, LoteDeterminaConjunto, TipoLoteDeterminaConjunto, " &
            "VerificaFechaFabricacion, AplicaMotivoAjuste, VerificaCantidad, AplicaControlCalidad, " &
            "ControlCalidadPorcentaje, ControlCalidadIDEstadoCalidad, EnviarAlerta, FactorCaducidad, " &
            "AplicaFactorCaducidad, PreIngreso, DesgloseFactura, SolicitaLoteProveedorDetalle, " &
            "SolicitaLoteFabricanteDetalle, SolicitaFechaCaducidadDetalle, SolicitaEstadoCalidadDetalle, " &
            "SolicitaCantidadDetalle, CantidadMaximaRecepcion, SolicitaPeso, VerificaPeso, ValidaFacturaHist, " &
            "SolicitaPedimento, SolicitaFechaPedimento, ValidaMes, SolicitaManiobra, RecepcionUnitaria, " &
            "VerificaCantidadAux, SolicitaCantidadAux, IDTipoIngresoImportacion, IDTipoIngresoExportacion, " &
            "ReciboCompleto, MuestraProductoRecepcionXPallet, ValidaLoteRecepcion, IDUbicacionDefault, " &
            "VerificaReciboPC, FactorIngreso, AplicaFactorIngreso)" &
            " Values (1, 1, " & IDTipoIngreso & ", 'A', " & IDTipoContenedor & ", " & IDNivelImpresion & ", 3, " & IDEtiqueta & ", " &
            "'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', '" & SolicitaLoteProveedor & "', 'NO', " &
            "'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', " &
            "'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 'A', 'NO', 0, 'NO', 'NO', 'NO', " &
            "'NO', 'NO', 'NO', 'NO', 'NO', 0, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 0, 0, " &
            "'NO', 'NO', 'NO', 0, 'NO', 0, 'NO')"
    End Function
End Module
