-- LORSANIX database schema, part 03-inbound.
-- Tables the code reads and writes, with the columns its classes and SQL name.
-- Plain T-SQL for SQL Server (loaded through the SQL Server stand-in); batches end with GO.

CREATE TABLE dbo.Armado (
    IDArmado int NOT NULL,
    IDCompania bigint,
    IDProducto varchar(50),
    IDUnidadTiempo int,
    CajaXConjunto int,
    UnidadXCaja float,
    CamaConjunto int,
    PesoContenedor float,
    LargoContenedor float,
    AnchoContenedor float,
    AltoContenedor float,
    VolumenContenedor float,
    TiempoCarga float,
    TiempoDescarga float,
    DUN14 varchar(100),
    IDOrigen varchar(50),
    controlcalidadporcentaje int,
    CONSTRAINT PK_Armado PRIMARY KEY (IDArmado)
)
GO
CREATE TABLE dbo.ArmadoOrigen (
    IDArmado int NOT NULL,
    IDOrigen varchar(50) NOT NULL,
    CONSTRAINT PK_ArmadoOrigen PRIMARY KEY (IDArmado, IDOrigen)
)
GO
CREATE TABLE dbo.CambiosCalidad (
    IDEstadoCalidadOrigen varchar(50) NOT NULL,
    IDEstadoCalidadDestino varchar(50) NOT NULL,
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    TipoMovimiento varchar(100),
    CONSTRAINT PK_CambiosCalidad PRIMARY KEY (IDEstadoCalidadOrigen, IDEstadoCalidadDestino, IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.CitaDoctoIngreso (
    IDCitaTransporte varchar(50) NOT NULL,
    IDDocumentoIngreso varchar(50) NOT NULL,
    CONSTRAINT PK_CitaDoctoIngreso PRIMARY KEY (IDCitaTransporte, IDDocumentoIngreso)
)
GO
CREATE TABLE dbo.CitaTransporte (
    IDCitaTransporte varchar(50) NOT NULL,
    IDTipoTransporte int,
    IDBodega bigint,
    IDEstadoCita varchar(50),
    IDCompania bigint,
    IDAnden int,
    FechaHoraInicio datetime,
    IDTipoRecepcion int,
    IDPeriodoCita int,
    IDOrigen varchar(50),
    IDUnidadTransporte int,
    IDDestino varchar(50),
    PlacaTractor varchar(100),
    PlacaRemolque1 varchar(100),
    PlacaRemolque2 varchar(100),
    FechaHoraEntrada datetime,
    NoEcoTractor varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    FechaHoraFin datetime,
    NombreOperador varchar(150),
    NoEcoRemolque1 varchar(100),
    NoEcoRemolque2 varchar(100),
    CONSTRAINT PK_CitaTransporte PRIMARY KEY (IDCitaTransporte)
)
GO
CREATE TABLE dbo.CitaTransportePeriodoCita (
    IDCitaTransporte varchar(50) NOT NULL,
    IDPeriodoCita int NOT NULL,
    CONSTRAINT PK_CitaTransportePeriodoCita PRIMARY KEY (IDCitaTransporte, IDPeriodoCita)
)
GO
CREATE TABLE dbo.ClasePeriodoSecuencia (
    IDClasePeriodoSecuencia int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_ClasePeriodoSecuencia PRIMARY KEY (IDClasePeriodoSecuencia)
)
GO
CREATE TABLE dbo.CondicionIngreso (
    IDCondicionIngreso int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_CondicionIngreso PRIMARY KEY (IDCondicionIngreso)
)
GO
CREATE TABLE dbo.ConfiguracionCita (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoRecepcion int NOT NULL,
    IDUnidadTiempo int,
    TiempoTolerancia int,
    TiempoCancelacion int,
    AsignaAnden varchar(100),
    AsociaDoctoIngreso varchar(100),
    AsociaDoctoSalida varchar(100),
    AsociaEmbarque varchar(100),
    IngresoIncumplida varchar(100),
    ModificaIncumplida varchar(100),
    EliminaIncumplida varchar(100),
    CitasSimultaneas int,
    CONSTRAINT PK_ConfiguracionCita PRIMARY KEY (IDBodega, IDCompania, IDTipoRecepcion)
)
GO
CREATE TABLE dbo.ConfiguracionDocumentoCita (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoRecepcion int NOT NULL,
    Entidad varchar(100) NOT NULL,
    Campo varchar(100) NOT NULL,
    Visible varchar(100),
    Editable varchar(100),
    Modificable varchar(100),
    ValorDefault varchar(100),
    Obligatorio varchar(100),
    CONSTRAINT PK_ConfiguracionDocumentoCita PRIMARY KEY (IDBodega, IDCompania, IDTipoRecepcion, Entidad, Campo)
)
GO
CREATE TABLE dbo.ConfiguracionDocumentoIngreso (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoIngreso int NOT NULL,
    Entidad varchar(100) NOT NULL,
    Campo varchar(100) NOT NULL,
    Visible varchar(100),
    Modificable varchar(100),
    Editable varchar(100),
    ValorDefault varchar(100),
    Obligatorio varchar(100),
    CONSTRAINT PK_ConfiguracionDocumentoIngreso PRIMARY KEY (IDBodega, IDCompania, IDTipoIngreso, Entidad, Campo)
)
GO
CREATE TABLE dbo.ConfiguracionIngreso (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoIngreso int NOT NULL,
    IDEstadoCalidad varchar(50),
    IDTipoContenedor int,
    IDNivelImpresion int,
    IDCondicionIngreso int,
    IDEtiqueta int,
    AplicaModuloCitas varchar(100),
    AplicaModuloPatios varchar(100),
    CapturaDoctoEnLinea varchar(100),
    TomarIDDoctoOriginal varchar(100),
    PorcentajeReciboAdicional int,
    GeneraConjuntoEnAduana varchar(100),
    SolicitaEstadoCalidad varchar(100),
    SolicitaTipoContenedor varchar(100),
    SolicitaArmado varchar(100),
    SolicitaLoteFabricante varchar(100),
    SolicitaLoteProveedor varchar(100),
    SolicitaFacturaOriginal varchar(100),
    SolicitaFechaFactura varchar(100),
    SolicitaFechaCaducidad varchar(100),
    SolicitaObservacion varchar(100),
    MostrarDatosVerificacion varchar(100),
    VerificacionAutomatica varchar(100),
    VerificaEstadoCalidad varchar(100),
    VerificaLoteFabricante varchar(100),
    VerificaLoteProveedor varchar(100),
    VerificaLoteInterno varchar(100),
    VerificaArmado varchar(100),
    VerificaProducto varchar(100),
    VerificaFechaCaducidad varchar(100),
    UbicacionAutomatica varchar(100),
    ConfirmacionAutomatica varchar(100),
    PesarProducto varchar(100),
    DistribucionIngreso varchar(100),
    NuevoLoteArmadoCompleto varchar(100),
    NuevoLoteArmadoIncompleto varchar(100),
    AplicaPreVerificacion varchar(100),
    DiasCaducidad int,
    IngresoConPesos varchar(100),
    VerificacionConCajas varchar(100),
    LoteDeterminaConjunto varchar(50),
    TipoLoteDeterminaConjunto varchar(100),
    VerificaFechaFabricacion varchar(100),
    AplicaMotivoAjuste varchar(100),
    VerificaCantidad varchar(100),
    AplicaControlCalidad varchar(100),
    ControlCalidadPorcentaje int,
    ControlCalidadIDEstadoCalidad varchar(100),
    EnviarAlerta varchar(100),
    FactorCaducidad int,
    AplicaFactorCaducidad varchar(100),
    PreIngreso varchar(100),
    DesgloseFactura varchar(100),
    SolicitaLoteProveedorDetalle varchar(100),
    SolicitaLoteFabricanteDetalle varchar(100),
    SolicitaFechaCaducidadDetalle varchar(100),
    SolicitaEstadoCalidadDetalle varchar(100),
    SolicitaCantidadDetalle varchar(100),
    CantidadMaximaRecepcion float,
    SolicitaPeso varchar(100),
    VerificaPeso varchar(100),
    ValidaFacturaHist varchar(100),
    SolicitaPedimento varchar(100),
    SolicitaFechaPedimento varchar(100),
    ValidaMes varchar(100),
    SolicitaManiobra varchar(100),
    RecepcionUnitaria varchar(100),
    VerificaCantidadAux varchar(100),
    SolicitaCantidadAux varchar(100),
    IDTipoIngresoImportacion int,
    IDTipoIngresoExportacion int,
    ReciboCompleto varchar(100),
    MuestraProductoRecepcionXPallet varchar(100),
    ValidaLoteRecepcion varchar(100),
    IDUbicacionDefault int,
    VerificaReciboPC varchar(100),
    FactorIngreso float,
    AplicaFactorIngreso varchar(100),
    CONSTRAINT PK_ConfiguracionIngreso PRIMARY KEY (IDBodega, IDCompania, IDTipoIngreso)
)
GO
CREATE TABLE dbo.ConfiguracionProductoIngreso (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    IDEstadoCalidad varchar(50),
    IDTipoContenedor int,
    IDNivelImpresion int,
    IDCondicionIngreso int,
    IDEtiqueta int,
    AplicaModuloCitas varchar(100),
    AplicaModuloPatios varchar(100),
    CapturaDoctoEnLinea varchar(100),
    TomarIDDoctoOriginal varchar(100),
    PorcentajeReciboAdicional int,
    GeneraConjuntoEnAduana varchar(100),
    SolicitaEstadoCalidad varchar(100),
    SolicitaTipoContenedor varchar(100),
    SolicitaArmado varchar(100),
    SolicitaLoteFabricante varchar(100),
    SolicitaLoteProveedor varchar(100),
    SolicitaFacturaOriginal varchar(100),
    SolicitaFechaFactura varchar(100),
    SolicitaFechaCaducidad varchar(100),
    SolicitaObservacion varchar(100),
    MostrarDatosVerificacion varchar(100),
    VerificacionAutomatica varchar(100),
    VerificaEstadoCalidad varchar(100),
    VerificaLoteFabricante varchar(100),
    VerificaLoteProveedor varchar(100),
    VerificaLoteInterno varchar(100),
    VerificaArmado varchar(100),
    VerificaProducto varchar(100),
    VerificaFechaCaducidad varchar(100),
    UbicacionAutomatica varchar(100),
    ConfirmacionAutomatica varchar(100),
    PesarProducto varchar(100),
    DistribucionIngreso varchar(100),
    NuevoLoteArmadoCompleto varchar(100),
    NuevoLoteArmadoIncompleto varchar(100),
    AplicaPreVerificacion varchar(100),
    DiasCaducidad int,
    IngresoConPesos varchar(100),
    VerificacionConCajas varchar(100),
    CONSTRAINT PK_ConfiguracionProductoIngreso PRIMARY KEY (IDBodega, IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.ConfiguracionRecepcion (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoRecepcion int NOT NULL,
    Entidad varchar(100) NOT NULL,
    Campo varchar(100) NOT NULL,
    Visible varchar(100),
    Editable varchar(100),
    Modificable varchar(100),
    ValorDefault varchar(100),
    Obligatorio varchar(100),
    CONSTRAINT PK_ConfiguracionRecepcion PRIMARY KEY (IDBodega, IDCompania, IDTipoRecepcion, Entidad, Campo)
)
GO
CREATE TABLE dbo.Conjunto (
    IDConjunto varchar(50) NOT NULL,
    Contador int,
    Peso float,
    IDCompania bigint,
    IDProducto varchar(50),
    IDBodega bigint,
    IDUbicacion bigint,
    IDEstadoCalidad varchar(50),
    IDContenedor varchar(50),
    Cantidad int,
    IDTipoContenedor int,
    IDDestino varchar(50),
    UnidadXCaja float,
    IDDocumentoIngreso varchar(50),
    CajaXConjunto int,
    IDDetalleIngreso int,
    FechaCaducidad datetime,
    LoteInterno varchar(50),
    LoteProveedor varchar(50),
    IDUnidadMedida varchar(50),
    LoteFabricante varchar(50),
    Posicion int,
    ConjuntoOrigen varchar(50),
    Observacion varchar(500),
    Nota2 varchar(500),
    EtiquetaMaestra varchar(50),
    FechaReanalisis datetime,
    Nota1 varchar(500),
    FacturaOriginal varchar(100),
    IDRecepcionTransporte varchar(50),
    FechaFabricacion datetime,
    IDArmadoOrigen int,
    Precio float,
    idetiquetamaestra int,
    numeroconteo int,
    CONSTRAINT PK_Conjunto PRIMARY KEY (IDConjunto)
)
GO
CREATE TABLE dbo.ConjuntoAduana (
    IDConjunto varchar(50) NOT NULL,
    IDEstadoCalidad varchar(50),
    LoteInterno varchar(50),
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    CajaXConjunto int,
    UnidadXCaja float,
    FechaCaducidad datetime,
    Cantidad float,
    CONSTRAINT PK_ConjuntoAduana PRIMARY KEY (IDConjunto)
)
GO
CREATE TABLE dbo.ConjuntoInventario (
    IDConjunto varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDEstadoInventario int,
    IDUsuario1 varchar(50),
    IDUsuario2 varchar(50),
    IDUsuario3 varchar(50),
    IDUsuario4 varchar(50),
    CONSTRAINT PK_ConjuntoInventario PRIMARY KEY (IDConjunto)
)
GO
CREATE TABLE dbo.ControlCalidad (
    ID int IDENTITY(1,1) NOT NULL,
    CantidadRecibida bigint,
    Inspeccion float,
    IDCompania bigint,
    IDBodega bigint,
    IDProducto varchar(50),
    IDOrigen varchar(50),
    AnoMes int,
    Porcentaje bigint,
    CONSTRAINT PK_ControlCalidad PRIMARY KEY (ID)
)
GO
CREATE TABLE dbo.CreaKardexIngreso (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoIngreso int NOT NULL,
    IDTipoTransaccion int NOT NULL,
    Tipo varchar(100),
    CONSTRAINT PK_CreaKardexIngreso PRIMARY KEY (IDBodega, IDCompania, IDTipoIngreso, IDTipoTransaccion)
)
GO
CREATE TABLE dbo.DesgloseIngresoFactura (
    IDRecepciontransporte varchar(50),
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    IDCompania bigint,
    FacturaOriginal varchar(100),
    CantidadAduana float,
    CantidadRecibida float,
    Fecha varchar(100),
    IDUsuario varchar(50),
    Importe float,
    IVA float,
    IEPS float,
    Nota1 varchar(500),
    DocumentoAlternativo varchar(100),
    QR varchar(100)
)
GO
CREATE TABLE dbo.DetalleIngreso (
    IDDocumentoIngreso varchar(50) NOT NULL,
    IDDetalleIngreso int NOT NULL,
    FechaFabricacion datetime,
    IDProducto varchar(50),
    IDCompania bigint,
    CantidadRecibida int,
    CantidadAduana float,
    CantidadPedida int,
    IDEstadoIngreso int,
    CantidadImportada float,
    Nota2 varchar(500),
    FacturaOriginal varchar(100),
    LoteProveedor varchar(50),
    LoteFabricante varchar(50),
    NumeroPartidaOriginal bigint,
    Observacion varchar(500),
    FechaCaducidad datetime,
    FechaFactura datetime,
    Nota1 varchar(500),
    CajaXConjunto bigint,
    UnidadXCaja float,
    Costo float,
    Precio float,
    IDEstadoCalidad varchar(50),
    Importe float,
    DocumentoAlternativo varchar(100),
    IVA float,
    IEPS float,
    CantidadAux float,
    CONSTRAINT PK_DetalleIngreso PRIMARY KEY (IDDocumentoIngreso, IDDetalleIngreso)
)
GO
CREATE TABLE dbo.DetalleIngresoRecibido (
    IDDocumentoIngreso varchar(50) NOT NULL,
    IDDetalleIngreso int NOT NULL,
    IDBodega bigint NOT NULL,
    IDEstadoCalidad varchar(50) NOT NULL,
    CantidadRecibida float,
    CantidadAduana float,
    CONSTRAINT PK_DetalleIngresoRecibido PRIMARY KEY (IDDocumentoIngreso, IDDetalleIngreso, IDBodega, IDEstadoCalidad)
)
GO
CREATE TABLE dbo.DistribucionIngreso (
    IDDocumentoIngreso varchar(50) NOT NULL,
    IDDetalleIngreso int NOT NULL,
    IDDestino varchar(50) NOT NULL,
    IDBodega bigint NOT NULL,
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    CantidadPedida float,
    CantidadRecibida float,
    CantidadAduana float,
    CONSTRAINT PK_DistribucionIngreso PRIMARY KEY (IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega)
)
GO
CREATE TABLE dbo.DocumentoIngreso (
    IDDocumentoIngreso varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDTipoIngreso int,
    IDEstadoIngreso int,
    IDProcedencia int,
    IDOrigen varchar(50),
    IDCondicionIngreso int,
    IDDestino varchar(50),
    DocumentoReferencia varchar(100),
    DocumentoAlternativo varchar(100),
    FechaDocumento datetime,
    FechaInicio datetime,
    FechaFin datetime,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDClaseMotivoAjuste int,
    IDMotivoAjuste int,
    CONSTRAINT PK_DocumentoIngreso PRIMARY KEY (IDDocumentoIngreso)
)
GO
CREATE TABLE dbo.EstadoArmado (
    IDEstadoArmado int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoArmado PRIMARY KEY (IDEstadoArmado)
)
GO
CREATE TABLE dbo.EstadoCalidad (
    IDEstadoCalidad varchar(50) NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoCalidad PRIMARY KEY (IDEstadoCalidad)
)
GO
CREATE TABLE dbo.EstadoCita (
    IDEstadoCita varchar(50) NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoCita PRIMARY KEY (IDEstadoCita)
)
GO
CREATE TABLE dbo.EstadoIngreso (
    IDEstadoIngreso int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoIngreso PRIMARY KEY (IDEstadoIngreso)
)
GO
CREATE TABLE dbo.EstadoRecepcion (
    IDEstadoRecepcion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoRecepcion PRIMARY KEY (IDEstadoRecepcion)
)
GO
CREATE TABLE dbo.HistDesgloseIngresoFactura (
    IDRecepciontransporte varchar(50),
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    IDCompania bigint,
    FacturaOriginal varchar(100),
    CantidadAduana varchar(100),
    CantidadRecibida float,
    Fecha varchar(100),
    IDUsuario varchar(50),
    Importe float,
    IVA float,
    IEPS float,
    Nota1 varchar(500),
    DocumentoAlternativo varchar(100),
    QR varchar(100)
)
GO
CREATE TABLE dbo.HistRecepcionDetIngreso (
    IDRecepcionTransporte varchar(50),
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    CantidadPedida float,
    CantidadRecibida float,
    CantidadAduana float
)
GO
CREATE TABLE dbo.HistRecepcionDoctoIngreso (
    IDRecepcionTransporte varchar(50),
    IDDocumentoIngreso varchar(50),
    IDBodega bigint,
    IDAnden int
)
GO
CREATE TABLE dbo.HistTransCitaTransporte (
    FechaHora datetime,
    IDUsuario varchar(50),
    IDTipoTransaccion int,
    IDCitaTransporte varchar(50),
    IDBodega bigint,
    IDCompania bigint,
    IDEstadoCita varchar(50),
    IDTipoRecepcion int,
    IDAnden int,
    IDOrigen varchar(50),
    IDTipoTransporte int,
    IDUnidadTransporte int,
    IDDestino varchar(50),
    IDPeriodoCita int,
    PlacaTractor varchar(100),
    FechaHoraInicio datetime,
    FechaHoraFin datetime,
    FechaHoraEntrada datetime,
    NombreOperador varchar(150),
    PlacaRemolque1 varchar(100),
    PlacaRemolque2 varchar(100),
    NoEcoTractor varchar(100),
    NoEcoRemolque1 varchar(100),
    NoEcoRemolque2 varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500)
)
GO
CREATE TABLE dbo.HistTransConjunto (
    FechaHora datetime,
    IDUsuario varchar(50),
    IDTipoTransaccion int,
    IDConjunto varchar(50),
    IDDocumentoSalida varchar(50),
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    IDRol int,
    IDEquipo int,
    Peso float,
    IDCompania bigint,
    IDProducto varchar(50),
    IDBodega bigint,
    Cantidad float,
    IDDocumentoIngreso varchar(50),
    IDDestino varchar(50),
    IDContenedor varchar(50),
    IDUbicacion bigint,
    IDDetalleIngreso int,
    IDEstadoCalidad varchar(50),
    IDUnidadMedida varchar(50),
    IDDocumentoMovimientoInterno varchar(50),
    CajaXConjunto bigint,
    UnidadXCaja float,
    LoteProveedor varchar(50),
    IDTipoContenedor int,
    Observacion varchar(500),
    Posicion int,
    LoteInterno varchar(50),
    LoteFabricante varchar(50),
    EtiquetaMaestra varchar(50),
    ConjuntoOrigen varchar(50),
    FechaReanalisis datetime,
    FechaCaducidad datetime,
    Nota1 varchar(500),
    Nota2 varchar(500),
    Precio float,
    FacturaOriginal varchar(100),
    FechaFabricacion datetime,
    Pedimento varchar(100),
    FechaPedimento datetime,
    IDEstadoInterfaz int,
    IDEstadoInterfaz2 int,
    IDEstadoInterfaz3 int,
    IDEstadoInterfaz4 int,
    IDEstadoInterfaz5 int,
    IDEstadoInterfaz6 int,
    IDEstadoInterfaz7 int,
    IDEstadoInterfaz8 int,
    IDEstadoInterfaz9 int,
    IDEstadoInterfaz10 int,
    IDEstadoInterfaz11 int,
    IDRecepcionTransporte varchar(50),
    idUnidadMedidaAux int,
    CantidadAux float
)
GO
CREATE TABLE dbo.HistTransDetalleIngreso (
    IDProducto varchar(50),
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    FechaHora datetime,
    IDUsuario varchar(50),
    IDTipoTransaccion int,
    IDCompania bigint,
    IDEstadoIngreso int,
    DocumentoAlternativo varchar(100),
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    FacturaOriginal varchar(100),
    NumeroPartidaOriginal bigint,
    FechaFactura datetime,
    FechaCaducidad datetime,
    CantidadImportada float,
    CantidadPedida float,
    CantidadRecibida float,
    CantidadAduana float,
    Costo float,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500)
)
GO
CREATE TABLE dbo.HistTransRecepcionTransporte (
    FechaHora datetime,
    IDUsuario varchar(50),
    IDTipoTransaccion int,
    IDRecepcionTransporte varchar(50),
    IDBodega bigint,
    IDTipoRecepcion int,
    IDCompania bigint,
    IDAreaCajon int,
    Nota1 varchar(500),
    Observacion varchar(500),
    IDSubtipoRecepcion int,
    IDEstadoRecepcion int,
    IDEstadoOperacion int,
    IDTipoTransporte int,
    IDUnidadTransporte int,
    IDAnden int,
    IDPasilloCajon varchar(50),
    Nota2 varchar(500),
    IDCitaTransporte varchar(50),
    NombreOperador varchar(150),
    PlacaTractor varchar(100),
    NoEcoTractor varchar(100),
    IDLadoCajon int,
    IDCajon int,
    Peso float,
    PlacaRemolque1 varchar(100),
    PlacaRemolque2 varchar(100),
    NoEcoRemolque1 varchar(100),
    NoEcoRemolque2 varchar(100),
    TemperaturaIngreso varchar(100)
)
GO
CREATE TABLE dbo.IngresoTransaccion (
    IDTipoIngreso int NOT NULL,
    IDTipoTransaccion int NOT NULL,
    CONSTRAINT PK_IngresoTransaccion PRIMARY KEY (IDTipoIngreso, IDTipoTransaccion)
)
GO
CREATE TABLE dbo.KardexIngreso (
    IDBodega bigint,
    IDCompania bigint,
    FechaInicial datetime,
    FechaFinal datetime,
    IDProducto varchar(50),
    IDTipoIngreso int,
    IDTipoTransaccion int,
    Cantidad float
)
GO
CREATE TABLE dbo.MotivoControlCalidad (
    IDMotivoControlCalidad int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_MotivoControlCalidad PRIMARY KEY (IDMotivoControlCalidad)
)
GO
CREATE TABLE dbo.PeriodoCita (
    IDPeriodoCita int NOT NULL,
    Nombre varchar(150),
    Dia varchar(100),
    Hora varchar(100),
    CONSTRAINT PK_PeriodoCita PRIMARY KEY (IDPeriodoCita)
)
GO
CREATE TABLE dbo.PeriodoSecuencia (
    IDPeriodoSecuencia int NOT NULL,
    IDClasePeriodoSecuencia int,
    Nombre varchar(150),
    DiasPeriodo bigint,
    CONSTRAINT PK_PeriodoSecuencia PRIMARY KEY (IDPeriodoSecuencia)
)
GO
CREATE TABLE dbo.Preingreso (
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    IDCompania bigint,
    Folio bigint
)
GO
CREATE TABLE dbo.RecepcionDetIngreso (
    IDRecepcionTransporte varchar(50) NOT NULL,
    IDDocumentoIngreso varchar(50) NOT NULL,
    IDDetalleIngreso int NOT NULL,
    CantidadPedida float,
    CantidadRecibida float,
    CantidadAduana float,
    CONSTRAINT PK_RecepcionDetIngreso PRIMARY KEY (IDRecepcionTransporte, IDDocumentoIngreso, IDDetalleIngreso)
)
GO
CREATE TABLE dbo.RecepcionDoctoIngreso (
    IDRecepcionTransporte varchar(50) NOT NULL,
    IDDocumentoIngreso varchar(50) NOT NULL,
    CONSTRAINT PK_RecepcionDoctoIngreso PRIMARY KEY (IDRecepcionTransporte, IDDocumentoIngreso)
)
GO
CREATE TABLE dbo.RecepcionTransporte (
    IDRecepcionTransporte varchar(50) NOT NULL,
    IDBodega bigint,
    IDTipoRecepcion int,
    IDAreaCajon int,
    IDAnden int,
    IDEstadoRecepcion int,
    IDCompania bigint,
    IDEstadoOperacion int,
    IDTipoTransporte int,
    IDUnidadTransporte int,
    IDPasilloCajon varchar(50),
    IDSubtipoRecepcion int,
    IDCitaTransporte varchar(50),
    IDCajon int,
    IDLadoCajon int,
    PlacaTractor varchar(100),
    PlacaRemolque1 varchar(100),
    PlacaRemolque2 varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    NoEcoTractor varchar(100),
    NombreOperador varchar(150),
    Peso float,
    NoEcoRemolque1 varchar(100),
    NoEcoRemolque2 varchar(100),
    TemperaturaIngreso varchar(100),
    TemperaturaSalida varchar(100),
    CONSTRAINT PK_RecepcionTransporte PRIMARY KEY (IDRecepcionTransporte)
)
GO
CREATE TABLE dbo.SubtipoRecepcion (
    IDTipoRecepcion int NOT NULL,
    IDSubtipoRecepcion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_SubtipoRecepcion PRIMARY KEY (IDTipoRecepcion, IDSubtipoRecepcion)
)
GO
CREATE TABLE dbo.TipoIngreso (
    IDTipoIngreso int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoIngreso PRIMARY KEY (IDTipoIngreso)
)
GO
CREATE TABLE dbo.TipoRecepcion (
    IDTipoRecepcion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoRecepcion PRIMARY KEY (IDTipoRecepcion)
)
GO
CREATE TABLE dbo.TransCitaTransporte (
    FechaHora datetime,
    IDUsuario varchar(50),
    IDTipoTransaccion int,
    IDCitaTransporte varchar(50),
    PlacaTractor varchar(100),
    IDBodega bigint,
    IDCompania bigint,
    IDTipoRecepcion int,
    IDEstadoCita varchar(50),
    IDTipoTransporte int,
    IDUnidadTransporte int,
    IDAnden int,
    IDOrigen varchar(50),
    IDPeriodoCita int,
    FechaHoraInicio datetime,
    FechaHoraFin datetime,
    FechaHoraEntrada datetime,
    NombreOperador varchar(150),
    PlacaRemolque1 varchar(100),
    PlacaRemolque2 varchar(100),
    NoEcoTractor varchar(100),
    NoEcoRemolque1 varchar(100),
    NoEcoRemolque2 varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDDestino varchar(50),
    IDestino int
)
GO
CREATE TABLE dbo.TransConjunto (
    IDConjunto varchar(50),
    FechaHora datetime,
    IDUsuario varchar(50),
    IDTipoTransaccion int,
    IDDocumentoSalida varchar(50),
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    IDRol int,
    IDEquipo int,
    IDCompania bigint,
    IDProducto varchar(50),
    IDBodega bigint,
    Cantidad float,
    IDUbicacion bigint,
    IDDocumentoMovimientoInterno varchar(50),
    IDContenedor varchar(50),
    IDDocumentoIngreso varchar(50),
    IDEstadoCalidad varchar(50),
    IDDestino varchar(50),
    IDUnidadMedida varchar(50),
    IDDetalleIngreso int,
    CajaXConjunto bigint,
    UnidadXCaja float,
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    FechaCaducidad datetime,
    IDTipoContenedor int,
    Observacion varchar(500),
    Nota2 varchar(500),
    EtiquetaMaestra varchar(50),
    LoteInterno varchar(50),
    ConjuntoOrigen varchar(50),
    Posicion int,
    FechaReanalisis datetime,
    Nota1 varchar(500),
    IDRecepcionTransporte varchar(50),
    Precio float,
    FacturaOriginal varchar(100),
    idUnidadMedidaAux int,
    CantidadAux float,
    Peso float,
    FechaFabricacion datetime,
    Pedimento varchar(100),
    FechaPedimento datetime,
    IDEstadoInterfaz int,
    IDEstadoInterfaz2 int,
    IDEstadoInterfaz3 int,
    IDEstadoInterfaz4 int,
    IDEstadoInterfaz5 int,
    IDEstadoInterfaz6 int,
    IDEstadoInterfaz7 int,
    IDEstadoInterfaz8 int,
    IDEstadoInterfaz9 int,
    IDEstadoInterfaz10 int,
    IDEstadoInterfaz11 int
)
GO
CREATE TABLE dbo.TransDetalleIngreso (
    FechaHora datetime,
    IDUsuario varchar(50),
    IDTipoTransaccion int,
    IDDetalleIngreso int,
    IDDocumentoIngreso varchar(50),
    IDProducto varchar(50),
    IDCompania bigint,
    CantidadAduana float,
    IDEstadoIngreso int,
    CantidadImportada float,
    CantidadPedida float,
    CantidadRecibida float,
    DocumentoAlternativo varchar(100),
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    FacturaOriginal varchar(100),
    NumeroPartidaOriginal bigint,
    FechaFactura datetime,
    FechaCaducidad datetime,
    Precio float,
    Costo float,
    Importe float,
    IVA float,
    IEPS float,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500)
)
GO
CREATE TABLE dbo.TransRecepcionTransporte (
    FechaHora datetime,
    IDUsuario varchar(50),
    IDTipoTransaccion int,
    IDRecepcionTransporte varchar(50),
    IDBodega bigint,
    IDCompania bigint,
    IDTipoRecepcion int,
    IDAreaCajon int,
    IDSubtipoRecepcion int,
    IDEstadoRecepcion int,
    IDEstadoOperacion int,
    IDTipoTransporte int,
    IDUnidadTransporte int,
    IDAnden int,
    IDPasilloCajon varchar(50),
    IDCitaTransporte varchar(50),
    IDLadoCajon int,
    IDCajon int,
    NombreOperador varchar(150),
    Peso float,
    PlacaTractor varchar(100),
    PlacaRemolque1 varchar(100),
    PlacaRemolque2 varchar(100),
    NoEcoTractor varchar(100),
    NoEcoRemolque1 varchar(100),
    NoEcoRemolque2 varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500)
)
GO
CREATE TABLE dbo.UbicacionConjuntoInventario (
    IDConjunto varchar(50),
    IDProducto varchar(50)
)
GO
CREATE TABLE dbo.SecuenciaCitaTransporte (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaCitaTransporte PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaConjunto (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaConjunto PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaDocumentoIngreso (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaDocumentoIngreso PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaRecepcionTransporte (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaRecepcionTransporte PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecDoctoIngresoAlternativo (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecDoctoIngresoAlternativo PRIMARY KEY (IDBodega, IDCompania)
)
GO
