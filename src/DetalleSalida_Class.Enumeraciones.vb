' Declares the option enumerations nested in the partial DetalleSalida_Class, which inherits
' EntidadGenerica_Class. TipoConsulta names query variants, TipoModificacion names update variants
' and TipoEliminacion names delete variants. TipoMotivoCancelacion holds a cancellation-reason
' code. Because they are nested, callers write them qualified, as
' DetalleSalida_Class.TipoConsulta.PorEmbarcar.
Imports System.Data.SqlClient

Partial Public Class DetalleSalida_Class
    Inherits EntidadGenerica_Class

#Region "Enumeraciones"
    ''' <summary>
    ''' Members have no explicit values, so they number from 0 in declaration order:
    ''' AsignaExistencia is 0, PorEmbarcar is 4 and ObtineDocumentoEmbarqueOriginal is 72. Inserting
    ''' or reordering members shifts every later value, which breaks any stored or compared numbers,
    ''' so add new members at the end.
    ''' </summary>
    Public Enum TipoConsulta
        AsignaExistencia
        DetallesConAsignaciondeExistencias
        DetallesSinAsignaciondeExistencias
        DetallesConSinAsignaciondeExistencias
        PorEmbarcar
        DetallesDoctoEmbarque
        AsignaSecuenciaDestino
        AsignaSecuenciaDocumento
        AsignaSecuenciaPartida
        PreparaSurtido_DALTETRO
        PreparaSurtidoDetalles_DALTETRO
        ArmadoEmbarque
        NoCriterioSurtido
        SecuenciasDeCargaEmbarque
        PreparaSurtido
        PreparaSurtidoDetalles
        DesAsignaExistencia
        PreparaSurtidoConPeso
        PreparaSurtidoDetallesConPeso
        DetallesDeDetalleEmbarque
        DetallesDeDetalleEmbarqueGeneral
        DetallesDeDocumentoEmbarque
        DetallesPorSurtir
        SecuenciasPorSurtirDestino
        SecuenciasPorSurtirDestinoVista
        SecuenciasPorSurtirDocumento
        SecuenciasPorSurtirPartida
        DetallesDeUnDocumento
        DoctosAsignados
        DoctosFalAsignacion
        DoctosProcesoNoEmb
        DoctosProcesoEmb
        DoctosFacturados
        DiferenciaCierreEmbarque
        ProductoPorSurtirEmbarque
        ProductosPorSurtirPCEmbarque
        DetallesDeUnDocumentoConEmbarque
        DetallesDeUnDocumentoSinEmbarqueParaCancelar
        DetallesDeUnDocumentoPorProductoRequeridoConAnden
        DetallesDeUnDocumentoPorProductoRequeridoSinAnden
        DetallesDeUnDocumentoPorProductoRequeridoEnAnden
        DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoConAnden
        DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoSinAnden
        DetallesDeUnDocumentoPorProductoRequeridoPorPeriodoEnAnden
        DetallesDeUnDocumentoPorProductoSurtidoConAnden
        DetallesDeUnDocumentoPorProductoSurtidoSinAnden
        DetallesDeUnDocumentoPorProductoSurtidoEnAnden
        DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoConAnden
        DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoSinAnden
        DetallesDeUnDocumentoPorProductoSurtidoPorPeriodoEnAnden
        DetallesDeUnDocumentoPorProductoConsumoConAnden
        DetallesDeUnDocumentoPorProductoConsumoSinAnden
        DetallesDeUnDocumentoPorProductoConsumoEnAnden
        DetallesDeUnDocumentoPorProductoConsumoPorPeriodoConAnden
        DetallesDeUnDocumentoPorProductoConsumoPorPeriodoSinAnden
        DetallesDeUnDocumentoPorProductoConsumoPorPeriodoEnAnden
        DetallesDeUnDocumentoPorProductoAjusteConAnden
        DetallesDeUnDocumentoPorProductoAjusteSinAnden
        DetallesDeUnDocumentoPorProductoAjusteEnAnden
        DetallesDeUnDocumentoPorProductoAjustePorPeriodoConAnden
        DetallesDeUnDocumentoPorProductoAjustePorPeriodoSinAnden
        DetallesDeUnDocumentoPorProductoAjustePorPeriodoEnAnden
        DetallesDeUnDocumentoCancelados
        EmbarquesPorSurtirse
        DocumentosVencidos
        GuiaDetalleEmbarque
        LibSurtidoConsolidado
        EmbarquesDocumento
        DetalleSurtido
        EtiquetaMaestra
        MaximoDetalle
        DetallesSurtidoPorTraspaso
        ObtineDocumentoEmbarqueOriginal
    End Enum

    ''' <summary>
    ''' Several names repeat TipoConsulta members but carry different numbers. For example,
    ''' DesAsignaExistencia is 13 here but 16 in TipoConsulta. Compare values only within their own
    ''' enum, and append new members at the end for the same renumbering reason.
    ''' </summary>
    Public Enum TipoModificacion
        AsignaExistencia
        CantidadRequerida
        CantidadAsignada
        CantidadXPresurtir
        AsignaEmbarque
        DesAsignaEmbarqueDocto
        DesAsignaEmbarqueDetalle
        SecuenciaCargaDocumento
        SecuenciaCargaDestino
        SecuenciaCargaPartida
        SecuenciaCargaConsolidado
        EstadoSurtido
        PorSurtido
        DesAsignaExistencia
        PorCargaCamion
        AgregaAsignada
        AgregaRequerida
        MotivoCancelacion
        DocumentoAlternativo
        InventarioActual
        CargaRemisionCamion
        AsignaEmbarqueTodoElDocumento
    End Enum

    ''' <summary>
    ''' The only member, PorDocumentoSalida, is 0. That is also the value of any unassigned variable
    ''' of this type, so an unset choice cannot be told apart from this one.
    ''' </summary>
    Public Enum TipoEliminacion
        PorDocumentoSalida
    End Enum

    ''' <summary>
    ''' IDMotivoCancelacion of lines cancelled because their document expired unshipped; the
    ''' history view of unshipped lines reads them under this value.
    ''' </summary>
    Public Enum TipoMotivoCancelacion
        ''' <summary>
        ''' The value is fixed explicitly, so it does not depend on member order. With a single
        ''' member, the type's default value 0 matches no named member, so check for 4 directly
        ''' rather than relying on a default.
        ''' </summary>
        NoAutorizado = 4
    End Enum

#End Region

End Class
