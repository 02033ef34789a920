-- LORSANIX database schema, part 04-outbound.
-- Tables the code reads and writes, with the columns its classes and SQL name.
-- Plain T-SQL for SQL Server (loaded through the SQL Server stand-in); batches end with GO.

CREATE TABLE dbo.AndenDoctoSalida (
    IDDocumentoSalida varchar(50) NOT NULL,
    IDBodega bigint NOT NULL,
    IDAnden int,
    CargaCamion varchar(100),
    CONSTRAINT PK_AndenDoctoSalida PRIMARY KEY (IDDocumentoSalida, IDBodega)
)
GO
CREATE TABLE dbo.CargaEmbarque (
    EtiquetaMaestra varchar(50),
    IDEstadoCarga int,
    FechaHora datetime,
    IDBodega bigint,
    IDDestino varchar(50),
    IDUbicacion bigint,
    Prioridad int,
    IDUsuario varchar(50),
    IDEmbarque varchar(50)
)
GO
CREATE TABLE dbo.ConfiguracionDocumentoEmbarque (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoEmbarque int NOT NULL,
    Entidad varchar(100) NOT NULL,
    Campo varchar(100) NOT NULL,
    Visible varchar(100),
    Editable varchar(100),
    Modificable varchar(100),
    ValorDefault varchar(100),
    Obligatorio varchar(100),
    CONSTRAINT PK_ConfiguracionDocumentoEmbarque PRIMARY KEY (IDBodega, IDCompania, IDTipoEmbarque, Entidad, Campo)
)
GO
CREATE TABLE dbo.ConfiguracionDocumentoSalida (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoSalida int NOT NULL,
    Entidad varchar(100) NOT NULL,
    Campo varchar(100) NOT NULL,
    Visible varchar(100),
    Editable varchar(100),
    Modificable varchar(100),
    ValorDefault varchar(100),
    Obligatorio varchar(100),
    CONSTRAINT PK_ConfiguracionDocumentoSalida PRIMARY KEY (IDBodega, IDCompania, IDTipoSalida, Entidad, Campo)
)
GO
CREATE TABLE dbo.ConfiguracionReabasto (
    IDBodega bigint NOT NULL,
    IDEstacion int NOT NULL,
    IDTipoReabasto varchar(50) NOT NULL,
    IDPrioridadReabasto int,
    UtilizarContenedor varchar(100),
    CONSTRAINT PK_ConfiguracionReabasto PRIMARY KEY (IDBodega, IDEstacion, IDTipoReabasto)
)
GO
CREATE TABLE dbo.ConfiguracionSurtido (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoSalida int NOT NULL,
    Empaque1a1 varchar(100),
    IDEstadoCalidad varchar(50),
    IDTipoSurtido int,
    IDEtiqueta int,
    IDTipoEmbarque int,
    AplicaModuloCitas varchar(100),
    AplicaModuloPatios varchar(100),
    CreaDocumentoAutomatico varchar(100),
    AsignaExistencias varchar(100),
    ArmadoEmbarque varchar(100),
    LiberacionEmbarque varchar(100),
    SurtidoInterno varchar(100),
    SurtidoEmbarque varchar(100),
    VerificacionUbicacion varchar(100),
    VerificacionSurtido varchar(100),
    SeleccionaPrioridad varchar(100),
    CancelaSurtido varchar(100),
    CierreEmbarque varchar(100),
    AsignaExistenciaAutomatico varchar(100),
    ArmaEmbarqueAutomatico varchar(100),
    LiberaEmbarqueAutomatico varchar(100),
    SurteEmbarqueAutomatico varchar(100),
    CierraEmbarqueAutomatico varchar(100),
    DistribucionSalida varchar(100),
    ForzarReabastoEnSurtido varchar(100),
    Empaque varchar(100),
    VerificaEquipo varchar(100),
    EmpaqueMultipleEtiqueta varchar(100),
    EnviarAlerta varchar(100),
    AgrupaEmpaque int,
    AplicaDiasCaducidadDestino varchar(100),
    CapturaSeriesCarga varchar(100),
    SolicitaObservacion varchar(100),
    AplicaCaducidad varchar(100),
    CargaCaptura varchar(100),
    PesarProducto varchar(100),
    Transformacionproducto varchar(100),
    ConfirmaProductoEmpaque varchar(100),
    ConfirmaUbicacion varchar(100),
    CancelaDoctoAsignacion varchar(100),
    ImprimeListaSurtido varchar(100),
    UbicaEmpaque varchar(100),
    CapturaPedimento varchar(100),
    IDEstadoCalidadCapturaPedimento varchar(50),
    IDTipoSalidaImportacion int,
    IDTipoSalidaExportacion int,
    SolicitarPeso varchar(100),
    CapturaCajas varchar(100),
    SolicitaDatosTransporteEmb varchar(100),
    EmpaqueMultiple varchar(100),
    SaltarTarea varchar(100),
    ImprimirListaSurtido varchar(100),
    CONSTRAINT PK_ConfiguracionSurtido PRIMARY KEY (IDBodega, IDCompania, IDTipoSalida)
)
GO
CREATE TABLE dbo.ConfiguracionSurtidoPC (
    IDProducto varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    CONSTRAINT PK_ConfiguracionSurtidoPC PRIMARY KEY (IDProducto)
)
GO
CREATE TABLE dbo.ConjuntoTarea (
    IDConjunto varchar(50) NOT NULL,
    IDTipoTarea int,
    IDBodega bigint,
    IDUbicacionActual bigint,
    IDUbicacionFinal int,
    IDEquipo int,
    IDEstadoTarea int,
    CantidadTransito float,
    IDUsuario varchar(50),
    IDTarea varchar(50),
    CONSTRAINT PK_ConjuntoTarea PRIMARY KEY (IDConjunto)
)
GO
CREATE TABLE dbo.CostoRuta (
    IDCostoRuta int NOT NULL,
    IDRuta int,
    Costo float,
    Peso float,
    Volumen float,
    PesoInicial float,
    PesoFinal float,
    VolumenInicial float,
    VolumenFinal float,
    CONSTRAINT PK_CostoRuta PRIMARY KEY (IDCostoRuta)
)
GO
CREATE TABLE dbo.CreaKardexSalida (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoSalida int NOT NULL,
    IDTipoTransaccion int NOT NULL,
    Tipo varchar(100),
    CONSTRAINT PK_CreaKardexSalida PRIMARY KEY (IDBodega, IDCompania, IDTipoSalida, IDTipoTransaccion)
)
GO
CREATE TABLE dbo.CriterioEmpaque (
    IDTipoEmpaque int NOT NULL,
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    IDTipoUbicacion int,
    MezclarProducto varchar(100),
    MezclarLote varchar(100),
    MezclarEstadoCalidad varchar(100),
    CONSTRAINT PK_CriterioEmpaque PRIMARY KEY (IDTipoEmpaque, IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.CriterioSurtido (
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    AplicaTipoContenedor varchar(100),
    TipoContenedorObligatorio varchar(100),
    AplicaEstadoCalidad varchar(100),
    EstadoCalidadObligatorio varchar(100),
    AplicaLote varchar(100),
    LoteObligatorio varchar(50),
    IDTipoLote varchar(50),
    AplicaArmado varchar(100),
    ArmadoObligatorio varchar(100),
    AplicaCaducidad varchar(100),
    CaducidadObligatoria varchar(100),
    DiasCaducidad int,
    GeneraMovPiezas varchar(100),
    VerificaProductoSurtido varchar(100),
    VerificaProductoCarga varchar(100),
    Pesar varchar(100),
    PorcentajeCancelacion float,
    PorcentajeSurtidoAdicional float,
    SurtidoConCajas varchar(100),
    SeparaLoteSurtido varchar(100),
    SolicitaLoteSurtido varchar(100),
    SeparaDoctoSurtido varchar(100),
    SolicitaLoteEmpaque varchar(100),
    NumeroSerieEmpaque varchar(100),
    CapturaSeriesCarga varchar(100),
    CONSTRAINT PK_CriterioSurtido PRIMARY KEY (IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.CriterioSurtidoAux (
    idproducto varchar(50),
    IDCompania bigint,
    AplicaTipoContenedor varchar(100),
    TipoContenedorObligatorio varchar(100),
    AplicaEstadoCalidad varchar(100),
    EstadoCalidadObligatorio varchar(100),
    AplicaLote varchar(100),
    LoteObligatorio varchar(50),
    IDTipoLote varchar(50),
    AplicaArmado varchar(100),
    ArmadoObligatorio varchar(100),
    AplicaCaducidad varchar(100),
    CaducidadObligatoria varchar(100),
    DiasCaducidad int,
    GeneraMovPiezas varchar(100),
    VerificaProductoSurtido varchar(100),
    VerificaProductoCarga varchar(100),
    Pesar varchar(100),
    PorcentajeCancelacion float,
    PorcentajeSurtidoAdicional float,
    SurtidoConCajas varchar(100),
    SeparaLoteSurtido varchar(100)
)
GO
CREATE TABLE dbo.DesgloseDetalleTareaSurtido (
    IDTarea varchar(50) NOT NULL,
    IDDocumentoSalida varchar(50) NOT NULL,
    IDDetalleSalida bigint NOT NULL,
    IDSubDetalleSalida bigint NOT NULL,
    CantidadRequerida float,
    CantidadSurtida float,
    IDBodega bigint,
    IDCompania bigint,
    CONSTRAINT PK_DesgloseDetalleTareaSurtido PRIMARY KEY (IDTarea, IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida)
)
GO
CREATE TABLE dbo.DestinatarioEmpaque (
    CalleNumero varchar(150),
    ColoniaPoblacion varchar(100),
    DelegacionMunicipio varchar(100),
    EstadoFederativo varchar(100),
    Pais varchar(100),
    CodigoPostal varchar(100),
    lada varchar(100),
    telefono1 varchar(100),
    fax varchar(100),
    nombre varchar(150),
    IDDocumentoSalida varchar(50),
    idcompania bigint
)
GO
CREATE TABLE dbo.DetalleAsignacionSustituto (
    IDDocumentoSalidaOriginal varchar(50) NOT NULL,
    IDDetalleSalidaOriginal bigint NOT NULL,
    IDSubDetalleSalidaOriginal bigint NOT NULL,
    IDDocumentoSalidaSustituto varchar(50) NOT NULL,
    IDDetalleSalidaSustituto bigint NOT NULL,
    IDSubDetalleSalidaSustituto bigint NOT NULL,
    FactorSustitucionA int,
    FactorSustitucionB int,
    CONSTRAINT PK_DetalleAsignacionSustituto PRIMARY KEY (IDDocumentoSalidaOriginal, IDDetalleSalidaOriginal, IDSubDetalleSalidaOriginal, IDDocumentoSalidaSustituto, IDDetalleSalidaSustituto, IDSubDetalleSalidaSustituto)
)
GO
CREATE TABLE dbo.DetalleAsignaExistencia (
    IDDocumentoSalida varchar(50) NOT NULL,
    IDDetalleSalida bigint NOT NULL,
    IDSubDetalleSalida bigint NOT NULL,
    IDDetalleAsignaExistencia int NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    IDEstadoCalidad varchar(50),
    IDTipoLote varchar(50),
    Lote varchar(50),
    UnidadXCaja float,
    CajaXConjunto bigint,
    CantidadAsignada float,
    CONSTRAINT PK_DetalleAsignaExistencia PRIMARY KEY (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDDetalleAsignaExistencia)
)
GO
CREATE TABLE dbo.DetalleConjuntoTraspaso (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDConjunto varchar(50) NOT NULL,
    IDProducto varchar(50),
    IDUbicacion bigint,
    IDEstadoCalidad varchar(50),
    Cantidad float,
    IDDocumentoSalida varchar(50),
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    IDUsuario varchar(50),
    IDEquipo int,
    IDEstadoTarea int,
    FechaHoraTraspaso datetime,
    CONSTRAINT PK_DetalleConjuntoTraspaso PRIMARY KEY (IDBodega, IDCompania, IDConjunto)
)
GO
CREATE TABLE dbo.DetalleEmbarque (
    IDEmbarque varchar(50) NOT NULL,
    IDDetalleEmbarque int NOT NULL,
    IDEstadoEmbarque int,
    IDTipoAgrupacion int,
    IDTipoTransporte int,
    IDUnidadTransporte int,
    IDRecepcionTransporte varchar(50),
    IDBodega bigint,
    IDAnden int,
    IDTipoSecuenciaCarga int,
    IDUbicacion bigint,
    IDEstadoSurtido int,
    IDEstadoCarga int,
    IDEstadoPresurtido int,
    IDEstadoEmpaque int,
    IDTipoCargaCamion int,
    Placas varchar(100),
    NumeroEconomico varchar(100),
    Peso float,
    Volumen float,
    CargaPiso varchar(100),
    CargaCamion varchar(100),
    AplicaSurtidoConsolidado varchar(100),
    CierraEmbarqueAutomatico varchar(100),
    FactorPeso float,
    FactorVolumen float,
    MultipleAnden varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    LiberaTareasSecuencias varchar(100),
    CONSTRAINT PK_DetalleEmbarque PRIMARY KEY (IDEmbarque, IDDetalleEmbarque)
)
GO
CREATE TABLE dbo.DetalleOrdenPresurtido (
    idproducto varchar(50)
)
GO
CREATE TABLE dbo.DetalleSalida (
    IDDocumentoSalida varchar(50) NOT NULL,
    IDDetalleSalida bigint NOT NULL,
    IDSubDetalleSalida bigint NOT NULL,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    Lote varchar(50),
    IDTipoLote varchar(50),
    UnidadXCaja float,
    CajaXConjunto bigint,
    IDMotivoCancelacion int,
    IDEstadoCalidad varchar(50),
    IDEstadoAsignacion int,
    IDEstadoSurtido int,
    IDEstadoEmpaque int,
    IDEstadoCarga int,
    IDProcedencia int,
    IDEmbarque varchar(50),
    IDDetalleEmbarque int,
    DocumentoAlternativo varchar(100),
    SecuenciaCarga bigint,
    CantidadImportada float,
    CantidadRequerida float,
    CantidadAsignada float,
    CantidadXPresurtir float,
    CantidadPresurtida float,
    CantidadSurtida float,
    CantidadEmpacada float,
    CantidadCargada float,
    EtiquetaMaestra varchar(50),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    FacturaCliente varchar(100),
    Mensaje varchar(max),
    CONSTRAINT PK_DetalleSalida PRIMARY KEY (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida)
)
GO
CREATE TABLE dbo.DetalleTareaEmpaque (
    IDTarea varchar(50) NOT NULL,
    IDEmpaque varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDEmbarque varchar(50),
    IDDetalleEmbarque int,
    IDUsuario varchar(50),
    CantidadXEmpacar float,
    CONSTRAINT PK_DetalleTareaEmpaque PRIMARY KEY (IDTarea, IDEmpaque)
)
GO
CREATE TABLE dbo.DetalleTareaIngreso (
    IDTarea varchar(50),
    IDBodega bigint,
    IDCompania bigint,
    IDTipoIngreso int,
    IDEstadoTarea int,
    IDUsuario varchar(50),
    IDEquipo int,
    IDConjunto varchar(50),
    IDUbicacionOrigen bigint,
    IDUbicacionDestino bigint,
    IDAnden int
)
GO
CREATE TABLE dbo.DetalleTareaResurtido (
    IDTarea varchar(50),
    IDCompania bigint,
    IDProducto varchar(50),
    IDBodega bigint,
    IDUbicacionDestino bigint,
    IDTipoReposicion int,
    FechaHoraSolicitud datetime,
    IDEstadoCalidad varchar(50),
    IDTipoContenedor int,
    IDTipoLote varchar(50),
    Lote varchar(50),
    CajaXConjunto bigint,
    UnidadXCaja float,
    FechaCaducidad datetime,
    IDUbicacionOrigen bigint,
    IDConjunto varchar(50),
    Cantidad float,
    IDUsuario varchar(50),
    IDEquipo int,
    IDEstadoTarea int,
    FechaHoraTraspaso datetime
)
GO
CREATE TABLE dbo.DetalleTareaSurtido (
    IDTarea varchar(50),
    IDBodega bigint,
    IDCompania bigint,
    IDTipoMovimiento int,
    IDEstadoTarea int,
    IDProducto varchar(50),
    IDEstadoCalidad varchar(50),
    IDTipoContenedor int,
    Lote varchar(50),
    IDTipoLote varchar(50),
    UnidadXCaja float,
    CajaXConjunto bigint,
    CantidadRequerida float,
    CantidadPresurtida float,
    CantidadSurtida float,
    IDUsuario varchar(50),
    IDEquipo int,
    IDDocumentoSalida varchar(50),
    IDEmbarque varchar(50),
    IDDetalleEmbarque int,
    IDOrdenPresurtido varchar(50),
    SecuenciaCarga bigint,
    IDConjunto varchar(50),
    PrioridadPasilloSurtido bigint,
    NumeroPaquete bigint,
    NumeroSubpaquete bigint,
    Peso float,
    Volumen float,
    IDUbicacionOrigen bigint,
    IDUbicacionDestino bigint,
    IDAnden int,
    TiempoSurtido float,
    AsignaExistencias varchar(100),
    SurtidoInterno varchar(100),
    Fase smallint,
    AplicaSurtidoConsolidado varchar(100),
    EtiquetaMaestra varchar(50)
)
GO
CREATE TABLE dbo.DocumentoSalida (
    IDDocumentoSalida varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDTipoSalida int,
    IDDestino varchar(50),
    IDOrigen varchar(50),
    IDProducto varchar(50),
    IDPrioridad int,
    IDTipoBackOrder int,
    DocumentoReferencia varchar(100),
    DocumentoAlternativo varchar(100),
    FechaDocumento datetime,
    FechaInicio datetime,
    FechaFin datetime,
    Cantidad float,
    FechaCaducidad datetime,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDClienteDestino varchar(50),
    IDEstadoExportacion int,
    IDRuta int,
    Nota3 varchar(100),
    CONSTRAINT PK_DocumentoSalida PRIMARY KEY (IDDocumentoSalida)
)
GO
CREATE TABLE dbo.Embarque (
    IDEmbarque varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDTipoEmbarque int,
    FechaSurtido datetime,
    FechaEntrega datetime,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDEstadoInterfaz int,
    CantidadSurtida int,
    CodigoDeBarras varchar(100),
    CantidadRequerida float,
    CantidadSorter int,
    CantidadConfirmada int,
    FechaHora datetime,
    PrioridadEmbarque varchar(100),
    IDAnden int,
    prioridad int,
    CONSTRAINT PK_Embarque PRIMARY KEY (IDEmbarque)
)
GO
CREATE TABLE dbo.Empaque (
    IDEmpaque varchar(50) NOT NULL,
    IDTipoEmpaque int,
    IDEstadoEmpaque int,
    Nombre varchar(150),
    Peso float,
    Volumen float,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    TipoEmpaque varchar(100),
    EstadoEmpaque varchar(100),
    CONSTRAINT PK_Empaque PRIMARY KEY (IDEmpaque)
)
GO
CREATE TABLE dbo.EquipoDoctoSalida (
    IDEquipo int NOT NULL,
    IDDocumentoSalida varchar(50) NOT NULL,
    CONSTRAINT PK_EquipoDoctoSalida PRIMARY KEY (IDEquipo, IDDocumentoSalida)
)
GO
CREATE TABLE dbo.EstacionPasilloSurtido (
    IDBodega bigint NOT NULL,
    IDEstacion int NOT NULL,
    IDUbicacion bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    CONSTRAINT PK_EstacionPasilloSurtido PRIMARY KEY (IDBodega, IDEstacion, IDUbicacion, IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.EstadoAsignacion (
    IDEstadoAsignacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoAsignacion PRIMARY KEY (IDEstadoAsignacion)
)
GO
CREATE TABLE dbo.EstadoCarga (
    IDEstadoCarga int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoCarga PRIMARY KEY (IDEstadoCarga)
)
GO
CREATE TABLE dbo.EstadoEmbarque (
    IDEstadoEmbarque int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoEmbarque PRIMARY KEY (IDEstadoEmbarque)
)
GO
CREATE TABLE dbo.EstadoEmpaque (
    IDEstadoEmpaque int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoEmpaque PRIMARY KEY (IDEstadoEmpaque)
)
GO
CREATE TABLE dbo.EstadoPresurtido (
    IDEstadoPresurtido int NOT NULL,
    nombre varchar(150),
    CONSTRAINT PK_EstadoPresurtido PRIMARY KEY (IDEstadoPresurtido)
)
GO
CREATE TABLE dbo.EstadoRegistroSurtido (
    IDEstadoRegistroSurtido int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoRegistroSurtido PRIMARY KEY (IDEstadoRegistroSurtido)
)
GO
CREATE TABLE dbo.EstadoSurtido (
    IDEstadoSurtido int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoSurtido PRIMARY KEY (IDEstadoSurtido)
)
GO
CREATE TABLE dbo.EstadoTarea (
    IDEstadoTarea int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoTarea PRIMARY KEY (IDEstadoTarea)
)
GO
CREATE TABLE dbo.EtiquetaEmpaque (
    EtiquetaEmpaque varchar(100),
    IDBodega bigint,
    IDEmbarque varchar(50),
    Peso float,
    IDBascula int,
    CantidadEmpaque float,
    IDTipoEmpaque int,
    Volumen float
)
GO
CREATE TABLE dbo.HistEtiquetaEmpaque (
    IDEmbarque varchar(50),
    FechaHora datetime,
    IDUsuario varchar(50),
    EtiquetaEmpaque varchar(100),
    caja varchar(100),
    IDTipoSalida int,
    IDTipoContenedor int,
    TipoAgrupacion varchar(100),
    TipoRegistro varchar(100)
)
GO
CREATE TABLE dbo.HistRegistroSurtido (
    IDEmbarque varchar(50),
    EtiquetaMaestra varchar(50),
    IDBodega bigint,
    CantidadSurtida float,
    IDProducto varchar(50),
    IDDocumentoSalida varchar(50),
    CantidadCargada float,
    CantidadFaltante float,
    IDEstadoRegistroSurtido int,
    IDDetalleEmbarque int,
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    Peso float,
    FechaHoraSurtido datetime,
    IDCompania bigint,
    IDUsuario varchar(50),
    IDEquipo int,
    IDUbicacionActual bigint,
    EtiquetaEmpaque varchar(100),
    Volumen float,
    IDEstadoCalidad varchar(50),
    IDTipoContenedor int,
    IDTipoLote varchar(50),
    Lote varchar(50),
    UnidadXCaja float,
    CajaXConjunto bigint,
    AsignaExistencias varchar(100),
    SurtidoInterno varchar(100),
    IDUbicacionDestino bigint,
    IDAnden int,
    IDConjunto varchar(50),
    NumeroPaquete bigint,
    NumeroSubPaquete bigint
)
GO
CREATE TABLE dbo.HistTransDetalleSalida (
    idproducto varchar(50)
)
GO
CREATE TABLE dbo.HistTransDocumentoSalida (
    idproducto varchar(50)
)
GO
CREATE TABLE dbo.KardexSalida (
    IDBodega bigint,
    IDCompania bigint,
    FechaInicial datetime,
    FechaFinal datetime,
    IDProducto varchar(50),
    IDTipoSalida int,
    IDTipoTransaccion int,
    Cantidad float
)
GO
CREATE TABLE dbo.PasilloSurtido (
    IDBodega bigint NOT NULL,
    IDUbicacion bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    IDTipoReposicion int,
    Minimo float,
    Reordenar float,
    Prioridad int,
    DisponibleSurtido varchar(100),
    CONSTRAINT PK_PasilloSurtido PRIMARY KEY (IDBodega, IDUbicacion, IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.Prioridad (
    IDPrioridad int NOT NULL,
    Nombre varchar(150),
    Porcentaje decimal(18,6),
    CONSTRAINT PK_Prioridad PRIMARY KEY (IDPrioridad)
)
GO
CREATE TABLE dbo.PrioridadReabasto (
    IDPrioridadReabasto int NOT NULL,
    Nombre varchar(150),
    CadenaPrioridad varchar(100),
    CONSTRAINT PK_PrioridadReabasto PRIMARY KEY (IDPrioridadReabasto)
)
GO
CREATE TABLE dbo.PrioridadSurtido (
    IDPrioridadSurtido int NOT NULL,
    Nombre varchar(150),
    TipoBaseDatos varchar(100),
    CadenaPrioridad varchar(100),
    CONSTRAINT PK_PrioridadSurtido PRIMARY KEY (IDPrioridadSurtido)
)
GO
CREATE TABLE dbo.ProductoSustituto (
    IDDestino varchar(50) NOT NULL,
    IDCompania bigint NOT NULL,
    IDProductoBase varchar(50) NOT NULL,
    IDProductoSustituto varchar(50) NOT NULL,
    Prioridad int,
    FactorSustitucionA int,
    FactorSustitucionB int,
    FechaInicio datetime,
    FechaFin datetime,
    CONSTRAINT PK_ProductoSustituto PRIMARY KEY (IDDestino, IDCompania, IDProductoBase, IDProductoSustituto)
)
GO
CREATE TABLE dbo.ProductoTarea (
    IDBodega bigint,
    IDProducto varchar(50),
    IDUbicacionActual bigint,
    IDEstadoTarea int,
    IDConjunto varchar(50),
    IDUbicacionFinal int,
    CantidadTransito float,
    Lote varchar(50)
)
GO
CREATE TABLE dbo.RegistroSurtido (
    IDDocumentoSalida varchar(50),
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    FechaHoraSurtido datetime,
    IDCompania bigint,
    IDProducto varchar(50),
    IDUsuario varchar(50),
    IDEquipo int,
    IDEmbarque varchar(50),
    IDDetalleEmbarque int,
    IDBodega bigint,
    IDUbicacionActual bigint,
    CantidadSurtida float,
    IDEstadoRegistroSurtido int,
    EtiquetaMaestra varchar(50),
    EtiquetaEmpaque varchar(100),
    Peso float,
    Volumen float,
    IDEstadoCalidad varchar(50),
    IDTipoContenedor int,
    IDTipoLote varchar(50),
    Lote varchar(50),
    UnidadXCaja float,
    CajaXConjunto bigint,
    AsignaExistencias varchar(100),
    SurtidoInterno varchar(100),
    IDUbicacionDestino bigint,
    IDAnden int,
    CantidadCargada float,
    CantidadFaltante float,
    IDConjunto varchar(50),
    NumeroPaquete bigint,
    NumeroSubpaquete bigint
)
GO
CREATE TABLE dbo.Ruta (
    IDRuta int NOT NULL,
    IDTipoRuta int,
    Nombre varchar(150),
    CONSTRAINT PK_Ruta PRIMARY KEY (IDRuta)
)
GO
CREATE TABLE dbo.RutaDestino (
    IDRuta int NOT NULL,
    IDDestino varchar(50) NOT NULL,
    Secuencia int,
    Kilometros float,
    ValorComparativo float,
    CONSTRAINT PK_RutaDestino PRIMARY KEY (IDRuta, IDDestino)
)
GO
CREATE TABLE dbo.SalidaTransaccion (
    IDTipoSalida int NOT NULL,
    IDTipoTransaccion int NOT NULL,
    CONSTRAINT PK_SalidaTransaccion PRIMARY KEY (IDTipoSalida, IDTipoTransaccion)
)
GO
CREATE TABLE dbo.SecuenciaDocumentoSalida (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(100),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaDocumentoSalida PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.Tarea (
    IDTarea varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDTipoTarea int,
    IDEstadoArmado int,
    IDEquipo int,
    FechaHora datetime,
    Prioridad int,
    IDEstadoTarea int,
    IDUsuario varchar(50),
    Mensaje varchar(max),
    CONSTRAINT PK_Tarea PRIMARY KEY (IDTarea)
)
GO
CREATE TABLE dbo.TipoBackOrder (
    IDTipoBackOrder int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoBackOrder PRIMARY KEY (IDTipoBackOrder)
)
GO
CREATE TABLE dbo.TipoCargaCamion (
    IDTipoCargaCamion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoCargaCamion PRIMARY KEY (IDTipoCargaCamion)
)
GO
CREATE TABLE dbo.TipoEmbarque (
    IDTipoEmbarque int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoEmbarque PRIMARY KEY (IDTipoEmbarque)
)
GO
CREATE TABLE dbo.TipoEmpaque (
    IDTipoEmpaque int NOT NULL,
    Nombre varchar(150),
    Tolerancia float,
    Peso float,
    Largo float,
    Ancho float,
    Alto float,
    Volumen float,
    CONSTRAINT PK_TipoEmpaque PRIMARY KEY (IDTipoEmpaque)
)
GO
CREATE TABLE dbo.TipoRuta (
    IDTipoRuta int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoRuta PRIMARY KEY (IDTipoRuta)
)
GO
CREATE TABLE dbo.TipoSalida (
    IDTipoSalida int NOT NULL,
    Nombre varchar(150),
    Fraccionar varchar(100),
    CONSTRAINT PK_TipoSalida PRIMARY KEY (IDTipoSalida)
)
GO
CREATE TABLE dbo.TipoSecuenciaCarga (
    IDTipoSecuenciaCarga int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoSecuenciaCarga PRIMARY KEY (IDTipoSecuenciaCarga)
)
GO
CREATE TABLE dbo.TipoSurtido (
    IDTipoSurtido int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoSurtido PRIMARY KEY (IDTipoSurtido)
)
GO
CREATE TABLE dbo.TipoTarea (
    IDTipoTarea int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoTarea PRIMARY KEY (IDTipoTarea)
)
GO
CREATE TABLE dbo.TransDetalleSalida (
    idproducto varchar(50)
)
GO
CREATE TABLE dbo.TransDocumentoSalida (
    idproducto varchar(50)
)
GO
CREATE TABLE dbo.SecuenciaEmbarque (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaEmbarque PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaPresurtido (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaPresurtido PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaTarea (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaTarea PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecDoctoSalidaAlternativo (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecDoctoSalidaAlternativo PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaEmpaque (
    IDBodega bigint,
    IDCompania bigint,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint
)
GO
