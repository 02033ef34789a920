-- LORSANIX database schema, part 05-inventory-config.
-- Tables the code reads and writes, with the columns its classes and SQL name.
-- Plain T-SQL for SQL Server (loaded through the SQL Server stand-in); batches end with GO.

CREATE TABLE dbo.AutoKardex (
    IDCompania bigint,
    IDBodega bigint,
    FechaInicial datetime,
    FechaFinal datetime,
    IDProducto varchar(50),
    InventarioInicial float,
    EntradaNac float,
    EntradaImp float,
    EntradaFV float,
    EntradaOProd float,
    EntradaDevRest float,
    EntradaInv float,
    EntradaUniPins float,
    EntradaTraspRetail float,
    EntradaEntLav float,
    EntradaTrapCiasa float,
    EntradaVarios float,
    InvInicial float,
    InvCiclico float,
    EntradaLoc float,
    SaleCuarentena float,
    SalidasGral float,
    SalidasVL float,
    SalidaFV float,
    SalidasExtras float,
    SalidasMezclas float,
    SalidasFrescos float,
    SalidasTIF float,
    SalidasVtaEmp float,
    SalidasRef float,
    SalidasPendientes float,
    SalidaTraspCIASA float,
    SalidasTraspEntreInv float,
    SalidasVarios float,
    EntraCuarentena float,
    AjusteCeroMerma float,
    AjusteCeroPerdida float,
    AjusteCeroCocina float,
    AjusteCeroConsumoInt float,
    AjusteCeroAMas float,
    AjusteCeroPorInv float,
    AjusteCeroVarios float,
    AjusteMasMerma float,
    AjusteMasPerdida float,
    AjusteMasCocina float,
    AjusteMasConsumoInt float,
    AjusteMasAMas float,
    AjusteMasPorInv float,
    AjusteMasVarios float,
    AjusteMenosMerma float,
    AjusteMenosPerdida float,
    AjusteMenosCocina float,
    AjusteMenosConsumoInt float,
    AjusteMenosAMas float,
    AjusteMenosPorInv float,
    AjusteMenosVarios float,
    AjusteDifCarga float,
    InventarioFinal float,
    InventarioAsignado float,
    InventarioDisponible float,
    Entrada float,
    Salidas float
)
GO
CREATE TABLE dbo.Caducidad (
    IDCaducidad int NOT NULL,
    DiasReanalisis int,
    DiasCaducidad int,
    CONSTRAINT PK_Caducidad PRIMARY KEY (IDCaducidad)
)
GO
CREATE TABLE dbo.CalendarioCompra (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDDivisionProducto int NOT NULL,
    Dia varchar(100) NOT NULL,
    DiasCalculo int,
    FechaInicio datetime,
    FechaFin datetime,
    TipoPromedio varchar(100),
    TipoCalculo varchar(100),
    CONSTRAINT PK_CalendarioCompra PRIMARY KEY (IDBodega, IDCompania, IDDivisionProducto, Dia)
)
GO
CREATE TABLE dbo.CamposEtiqueta (
    campo varchar(100),
    idtipoetiqueta int
)
GO
CREATE TABLE dbo.ClaseMotivoAjuste (
    IDClaseMotivoAjuste int NOT NULL,
    Nombre varchar(150),
    IDTipoAjuste int,
    CONSTRAINT PK_ClaseMotivoAjuste PRIMARY KEY (IDClaseMotivoAjuste)
)
GO
CREATE TABLE dbo.ConfiguracionAndenPatio (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoRecepcion int NOT NULL,
    AsignaAndenEnIngreso varchar(100),
    AsignaCajonEnIngreso varchar(100),
    AsignaAndenEnPatio varchar(100),
    AsignaCajonEnPatio varchar(100),
    AsociaDoctoIngresoEnIngreso varchar(100),
    AsociaDoctoSalidaEnIngreso varchar(100),
    AsociaEmbarqueEnIngreso varchar(100),
    AsociaDoctoIngresoEnPatio varchar(100),
    AsociaDoctoSalidaEnPatio varchar(100),
    AsociaEmbarqueEnPatio varchar(100),
    CONSTRAINT PK_ConfiguracionAndenPatio PRIMARY KEY (IDBodega, IDCompania, IDTipoRecepcion)
)
GO
CREATE TABLE dbo.ConfiguracionBodega (
    IDBodega bigint NOT NULL,
    IDEtiquetaCargaCamion int,
    IDPrioridadReabasto int,
    IDPrioridadSurtidoEmbarque int,
    IDPrioridadSurtidoConsolidado int,
    SurtirPorEstacion varchar(100),
    ProcesadorEnArrastre varchar(100),
    ProcesadorAsignaUbicacion varchar(100),
    ReabastecerPorEstacion varchar(100),
    UtilizarContenedorReabasto varchar(100),
    ModoUbicarReabasto varchar(100),
    SurtidoConsConEtiqMtra varchar(100),
    ValidaVolumenEnEtiqMtra varchar(100),
    ValidaPesoEnEtiqMtra varchar(100),
    ConfirmaEnAndenConUbicacion varchar(100),
    CONSTRAINT PK_ConfiguracionBodega PRIMARY KEY (IDBodega)
)
GO
CREATE TABLE dbo.ConfiguracionBodegaCompania (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDSurtidoSeleccion int,
    IDEtiquetaEmpaque int,
    ProductoConversionTipoIngreso int,
    IDEtiquetaEmpaqueReimpresion int,
    InventarioInicialAUnConteo varchar(100),
    CancelarDoctoEnCierreEmbarque varchar(100),
    GeneraDoctoAlternativoSal varchar(100),
    DiasVigenciaDocumento int,
    AplicaModuloCitas varchar(100),
    AplicaModuloPatios varchar(100),
    SurteCjPzaDeAlmacenGral varchar(100),
    CancelaDocumentosVencidos varchar(100),
    Empaque varchar(100),
    CambiaUbicacionTarea varchar(100),
    CambiaUbicacionTareaProducto varchar(100),
    LoteAsignaExistencia varchar(50),
    EstadoCalidadAsignaExistencia varchar(100),
    DevolucionMultipleDestino varchar(100),
    CapacidadUbicacion varchar(100),
    SolicitaPesoVolumen varchar(100),
    PickingDinamico varchar(100),
    CargaParcial varchar(100),
    RelacionDetalleConjunto varchar(100),
    UbicacionVirtual varchar(100),
    CapturaDocumentoIngreso varchar(100),
    IDTipoImpresion varchar(50),
    ReabastoAutomatico1a1 varchar(100),
    PickingDinamicoSector int,
    CapacidadPorPiezaUbicacion varchar(100),
    CONSTRAINT PK_ConfiguracionBodegaCompania PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.ConfiguracionCompania (
    IDCompania bigint NOT NULL,
    IDTipoCubicacionEmbarque int,
    IDTipoCubicacionEmpaque int,
    AsignaExistencias varchar(100),
    AsignaSustitutos varchar(100),
    EmpacaConjunto varchar(100),
    EmpacaCaja varchar(100),
    EmpacaPieza varchar(100),
    ValidaArmado varchar(100),
    ValidaCapacidadUbicacion varchar(100),
    ConsolidadoSurtido varchar(100),
    IDEtiquetaProducto int,
    MultipleEmpaque varchar(100),
    EmpacaFraccion varchar(100),
    EdicionTraspaso varchar(100),
    VinculadoTMS varchar(100),
    TipoRotacion varchar(100),
    EmpaqueMultipleDoctoSalida varchar(100),
    SolicitaEstacionOrigen varchar(100),
    SolicitaTipoEmpaque varchar(100),
    RellenaPS varchar(100),
    ActualizaCamposProductoInterfaz varchar(100),
    longitudconjunto varchar(100),
    vistavisible varchar(100),
    IDSubProyecto varchar(100),
    CONSTRAINT PK_ConfiguracionCompania PRIMARY KEY (IDCompania)
)
GO
CREATE TABLE dbo.ConfiguracionContenedor (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoContenedor int NOT NULL,
    IDEtiqueta int,
    MezclarOrigen varchar(100),
    MezclarDestino varchar(100),
    MezclarEstadoCalidad varchar(100),
    AsociaArmadoCompleto varchar(100),
    CONSTRAINT PK_ConfiguracionContenedor PRIMARY KEY (IDBodega, IDCompania, IDTipoContenedor)
)
GO
CREATE TABLE dbo.ConfiguracionContenedorUbica (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoContenedor int NOT NULL,
    IDUsoUbicacion int NOT NULL,
    Prioridad int,
    CONSTRAINT PK_ConfiguracionContenedorUbica PRIMARY KEY (IDBodega, IDCompania, IDTipoContenedor, IDUsoUbicacion)
)
GO
CREATE TABLE dbo.ConfiguracionDiasCaducidadDestino (
    IDTipoSalida int NOT NULL,
    IDDestino varchar(50) NOT NULL,
    DiasCaducidad int,
    CONSTRAINT PK_ConfiguracionDiasCaducidadDestino PRIMARY KEY (IDTipoSalida, IDDestino)
)
GO
CREATE TABLE dbo.ConfiguracionEquipo (
    IDConfiguracionEquipo int NOT NULL,
    IDEquipo int NOT NULL,
    IDLineaVenta int,
    IDTipoTarea int,
    IDTipoMovimiento int,
    CONSTRAINT PK_ConfiguracionEquipo PRIMARY KEY (IDConfiguracionEquipo, IDEquipo)
)
GO
CREATE TABLE dbo.ConfiguracionEstacion (
    IDBodega bigint NOT NULL,
    IDEstacion int NOT NULL,
    IDPrioridadSurtidoEmbarque int,
    IDPrioridadSurtidoConsolidado int,
    SurtidoConsConEtiqMtra varchar(100),
    CONSTRAINT PK_ConfiguracionEstacion PRIMARY KEY (IDBodega, IDEstacion)
)
GO
CREATE TABLE dbo.ConfiguracionInventario (
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    IDTipoInventario int NOT NULL,
    SolicitaEstadoCalidad varchar(100),
    IDEstadoCalidad varchar(50),
    SolicitaTipoContenedor varchar(100),
    IDTipoContenedor int,
    SolicitaLoteFabricante varchar(100),
    LoteFabricante varchar(50),
    SolicitaLoteProveedor varchar(100),
    LoteProveedor varchar(50),
    SolicitaArmado varchar(100),
    UnidadXCaja float,
    CajaXConjunto bigint,
    SolicitaFechaCaducidad varchar(100),
    IDCriterioFechaCaducidad int,
    FechaCaducidad datetime,
    SolicitaFechaReanalisis varchar(100),
    IDCriterioFechaReanalisis int,
    FechaReanalisis datetime,
    InventarioPorPieza varchar(100),
    SegundoConteo varchar(100),
    CONSTRAINT PK_ConfiguracionInventario PRIMARY KEY (IDCompania, IDProducto, IDTipoInventario)
)
GO
CREATE TABLE dbo.ConfiguracionInventarioEtiq (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoInventario int NOT NULL,
    IDEtiqueta int,
    CONSTRAINT PK_ConfiguracionInventarioEtiq PRIMARY KEY (IDBodega, IDCompania, IDTipoInventario)
)
GO
CREATE TABLE dbo.ConfiguracionProducto (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    IDEtiqueta int,
    IDOrigen varchar(50),
    DiasInventarioSeguro int,
    DiasEntregaProveedor int,
    CONSTRAINT PK_ConfiguracionProducto PRIMARY KEY (IDBodega, IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.ConfiguracionSecuencia (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoSecuencia int NOT NULL,
    Anio varchar(100),
    Mes varchar(100),
    Dia varchar(100),
    NmonicoBodega varchar(100),
    NmonicoCompania varchar(100),
    CONSTRAINT PK_ConfiguracionSecuencia PRIMARY KEY (IDBodega, IDCompania, IDTipoSecuencia)
)
GO
CREATE TABLE dbo.ConfiguracionSecuenciaB (
    IDBodega bigint NOT NULL,
    IDTipoSecuenciaB int NOT NULL,
    Anio varchar(100),
    Mes varchar(100),
    Dia varchar(100),
    NmonicoBodega varchar(100),
    CONSTRAINT PK_ConfiguracionSecuenciaB PRIMARY KEY (IDBodega, IDTipoSecuenciaB)
)
GO
CREATE TABLE dbo.ConfiguracionSistema (
    IDSistema int NOT NULL,
    DiasVigenciaPassword int,
    AnioInicioCalendario int,
    MaxAnioCalendario int,
    PaginacionMinima1 int,
    PaginacionMinima2 int,
    PaginacionMaxima int,
    NumeroDecimales int,
    MenuAyuda varchar(100),
    TiempoProcesadorAutomatico float,
    TiempoDepuradorResurtido float,
    SemaforoProcesadorAutomatico int,
    TiempoTareasSurtidoAutomatico float,
    DepuraResurtidoConSurtido varchar(100),
    HoraCancelacionVencidos datetime,
    RutaEtiqueta varchar(100),
    RutaTipoTransporte varchar(100),
    ArchivoTipoTransporte varchar(100),
    RutaInterfazConfig varchar(100),
    Proyecto varchar(100),
    ServidorSMTP varchar(100),
    PuertoSMTP varchar(100),
    UsuarioSMTP varchar(100),
    PasswordSMTP varchar(100),
    CorreoElectronico varchar(150),
    Multicuenta varchar(100),
    conexionlicencias varchar(max),
    CONSTRAINT PK_ConfiguracionSistema PRIMARY KEY (IDSistema)
)
GO
CREATE TABLE dbo.ConfiguracionUbicacion (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoIngreso int NOT NULL,
    IDTipoContenedor int NOT NULL,
    IDEstadoArmado int NOT NULL,
    IDEstadoCalidad varchar(50) NOT NULL,
    IDUsoUbicacion int NOT NULL,
    IDTipoRangoUbicacion int NOT NULL,
    Prioridad int,
    CONSTRAINT PK_ConfiguracionUbicacion PRIMARY KEY (IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion)
)
GO
CREATE TABLE dbo.ConfiguracionUbicacionEtiq (
    IDBodega bigint NOT NULL,
    IDUsoUbicacion int NOT NULL,
    IDTipoUbicacion int NOT NULL,
    IDEtiqueta int,
    CONSTRAINT PK_ConfiguracionUbicacionEtiq PRIMARY KEY (IDBodega, IDUsoUbicacion, IDTipoUbicacion)
)
GO
CREATE TABLE dbo.CreaKardexAjuste (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoTransaccion int NOT NULL,
    Tipo varchar(100),
    CONSTRAINT PK_CreaKardexAjuste PRIMARY KEY (IDBodega, IDCompania, IDTipoTransaccion)
)
GO
CREATE TABLE dbo.CriterioAlmacenaje (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDUsoUbicacion int NOT NULL,
    IDTipoUbicacion int NOT NULL,
    IDProducto varchar(50) NOT NULL,
    MezclarProducto varchar(100),
    MezclarLote varchar(100),
    MezclarArmado varchar(100),
    MezclarCaducidad varchar(100),
    MezclarEstadoCalidad varchar(100),
    MezclarTipoContenedor varchar(100),
    CONSTRAINT PK_CriterioAlmacenaje PRIMARY KEY (IDBodega, IDCompania, IDUsoUbicacion, IDTipoUbicacion, IDProducto)
)
GO
CREATE TABLE dbo.CriterioAlmacenajeAux (
    IDCompania bigint,
    IDBodega bigint,
    IDUsoUbicacion int,
    IDTipoUbicacion int,
    MezclarProducto varchar(100),
    MezclarLote varchar(100),
    MezclarArmado varchar(100),
    MezclarCaducidad varchar(100),
    MezclarEstadoCalidad varchar(100),
    MezclarTipoContenedor varchar(100)
)
GO
CREATE TABLE dbo.CriterioFechaInventario (
    IDCriterioFechaInventario int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_CriterioFechaInventario PRIMARY KEY (IDCriterioFechaInventario)
)
GO
CREATE TABLE dbo.CuentaInventario (
    IDConjunto varchar(50) NOT NULL,
    NumeroConteo int NOT NULL,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    IDContenedor varchar(50),
    IDEstadoCalidad varchar(50),
    IDBodega bigint,
    IDUbicacion bigint,
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    CajaXConjunto int,
    UnidadXCaja float,
    Cantidad float,
    FechaReanalisis datetime,
    FechaCaducidad datetime,
    FechaFabricacion datetime,
    InventarioInicial float,
    CONSTRAINT PK_CuentaInventario PRIMARY KEY (IDConjunto, NumeroConteo)
)
GO
CREATE TABLE dbo.DetalleEtiqueta (
    IDEtiqueta int NOT NULL,
    IDDetalleEtiqueta int NOT NULL,
    Campo varchar(100),
    SaltoLinea varchar(100),
    Valor varchar(100),
    Detalle varchar(100),
    DetalleNum int,
    CONSTRAINT PK_DetalleEtiqueta PRIMARY KEY (IDEtiqueta, IDDetalleEtiqueta)
)
GO
CREATE TABLE dbo.DetallePDF (
    IDPDF int NOT NULL,
    IDDetallePDF int NOT NULL,
    Campo varchar(100),
    Objeto varchar(100),
    Fuente varchar(100),
    Xi int,
    Xf int,
    Yi int,
    Yf int,
    Valor varchar(100),
    IDTipoCodigo varchar(50),
    DetalleNum int,
    IDBodega bigint,
    IDCompania bigint,
    Salto varchar(100),
    Tamaño varchar(100),
    CONSTRAINT PK_DetallePDF PRIMARY KEY (IDPDF, IDDetallePDF)
)
GO
CREATE TABLE dbo.DocumentoMovimientoInterno (
    IDDocumentoMovimientoInterno varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDMotivoAjuste int,
    IDClaseMotivoAjuste int,
    IDCentroCosto varchar(50),
    IDFilial varchar(50),
    IDMotivoControlCalidad int,
    DocumentoReferencia varchar(100),
    FechaDocumento datetime,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    CONSTRAINT PK_DocumentoMovimientoInterno PRIMARY KEY (IDDocumentoMovimientoInterno)
)
GO
CREATE TABLE dbo.EstadoInventario (
    IDEstadoInventario int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoInventario PRIMARY KEY (IDEstadoInventario)
)
GO
CREATE TABLE dbo.Etiqueta (
    IDEtiqueta int NOT NULL,
    Nombre varchar(150),
    IDTipoEtiqueta int,
    Extension varchar(100),
    LineasDetalle int,
    IDServidor float,
    IDDirectorioArchivo float,
    CONSTRAINT PK_Etiqueta PRIMARY KEY (IDEtiqueta)
)
GO
CREATE TABLE dbo.EtiquetaMaestra (
    EtiquetaMaestra varchar(50) NOT NULL,
    IDTipoEtiquetaMaestra int,
    IDBodega bigint,
    CONSTRAINT PK_EtiquetaMaestra PRIMARY KEY (EtiquetaMaestra)
)
GO
CREATE TABLE dbo.FechaKardex (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    FechaInicial datetime NOT NULL,
    FechaFinal datetime NOT NULL,
    CONSTRAINT PK_FechaKardex PRIMARY KEY (IDBodega, IDCompania, FechaInicial, FechaFinal)
)
GO
CREATE TABLE dbo.HistInventarioBodega (
    IDBodega bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    IDEstadoCalidad varchar(50),
    LoteInterno varchar(50),
    CajaXConjunto int,
    UnidadXCaja float,
    Asignado float,
    Inventario float,
    FechaHora datetime
)
GO
CREATE TABLE dbo.ImpresionEtiquetas (
    Valor varchar(100),
    IDTipoEtiqueta int,
    Impresora varchar(100),
    Fecha datetime,
    IDEstadoImpresion int,
    IDUsuario varchar(50),
    Referencia varchar(100),
    IDDetalleIngreso int,
    IDBodega bigint,
    IDCompania bigint,
    IDTipoIngreso int,
    IDTipoTransaccion int,
    IDNivelImpresionEtiqueta int,
    Cantidad int
)
GO
CREATE TABLE dbo.InventarioBodega (
    IDBodega bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    IDEstadoCalidad varchar(50),
    LoteInterno varchar(50),
    CajaXConjunto int,
    UnidadXCaja float,
    Asignado float,
    Inventario float
)
GO
CREATE TABLE dbo.InventarioInicial (
    IDConjunto varchar(50) NOT NULL,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    IDContenedor varchar(50),
    IDEstadoCalidad varchar(50),
    IDBodega bigint,
    IDUbicacion bigint,
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    CajaXConjunto int,
    UnidadXCaja float,
    Cantidad float,
    FechaReanalisis datetime,
    FechaCaducidad datetime,
    FechaFabricacion datetime,
    CONSTRAINT PK_InventarioInicial PRIMARY KEY (IDConjunto)
)
GO
CREATE TABLE dbo.InventarioKardex (
    IDCompania bigint,
    idproducto varchar(50)
)
GO
CREATE TABLE dbo.Kardex (
    IDBodega bigint,
    IDCompania bigint,
    FechaInicial datetime,
    FechaFinal datetime,
    IDProducto varchar(50),
    InventarioInicial float,
    InventarioFinal float,
    InventarioAsignado float,
    InventarioDisponible float,
    InventarioPendienteAsignar float
)
GO
CREATE TABLE dbo.KardexAjuste (
    IDBodega bigint,
    IDCompania bigint,
    FechaInicial datetime,
    FechaFinal datetime,
    IDProducto varchar(50),
    IDTipoTransaccion int,
    Cantidad float
)
GO
CREATE TABLE dbo.MotivoAjuste (
    IDMotivoAjuste int NOT NULL,
    IDClaseMotivoAjuste int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_MotivoAjuste PRIMARY KEY (IDMotivoAjuste, IDClaseMotivoAjuste)
)
GO
CREATE TABLE dbo.NivelImpresionEtiqueta (
    Nombre varchar(150),
    IDNivelImpresion int
)
GO
CREATE TABLE dbo.PDF (
    IDPDF int NOT NULL,
    IDTipoPDF int,
    IDBodega bigint,
    IDCompania bigint,
    Nombre varchar(150),
    Campos varchar(100),
    CopiasCartaX int,
    CopiasCartaY int,
    LineasDetalle int,
    Consulta varchar(max),
    CONSTRAINT PK_PDF PRIMARY KEY (IDPDF)
)
GO
CREATE TABLE dbo.RotacionABC (
    IDRotacionABC int NOT NULL,
    Nombre varchar(150),
    ConteoXCiclo int,
    Dispersion int,
    Trabajo float,
    Nmonico varchar(100),
    CONSTRAINT PK_RotacionABC PRIMARY KEY (IDRotacionABC)
)
GO
CREATE TABLE dbo.RotacionSector (
    IDRotacionABC int,
    IDBodega bigint,
    IDNave int,
    IDArea int,
    IDSector int,
    Capacidad varchar(100),
    Prioridad varchar(100)
)
GO
CREATE TABLE dbo.TipoEtiqueta (
    IDTipoEtiqueta int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoEtiqueta PRIMARY KEY (IDTipoEtiqueta)
)
GO
CREATE TABLE dbo.TipoEtiquetaMaestra (
    IDTipoEtiquetaMaestra int NOT NULL,
    Nombre varchar(150),
    Tolerancia float,
    Peso float,
    Largo float,
    Ancho float,
    Alto float,
    Volumen float,
    CONSTRAINT PK_TipoEtiquetaMaestra PRIMARY KEY (IDTipoEtiquetaMaestra)
)
GO
CREATE TABLE dbo.TipoImpresion (
    IDTipoImpresion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoImpresion PRIMARY KEY (IDTipoImpresion)
)
GO
CREATE TABLE dbo.TipoInventario (
    IDTipoInventario int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoInventario PRIMARY KEY (IDTipoInventario)
)
GO
CREATE TABLE dbo.TipoMovimiento (
    IDTipoMovimiento int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoMovimiento PRIMARY KEY (IDTipoMovimiento)
)
GO
CREATE TABLE dbo.TipoPDF (
    IDTipoPDF int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoPDF PRIMARY KEY (IDTipoPDF)
)
GO
CREATE TABLE dbo.TipoSecuencia (
    IDTipoSecuencia int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoSecuencia PRIMARY KEY (IDTipoSecuencia)
)
GO
CREATE TABLE dbo.TipoSecuenciaB (
    IDTipoSecuenciaB int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoSecuenciaB PRIMARY KEY (IDTipoSecuenciaB)
)
GO
CREATE TABLE dbo.UbicacionInventario (
    IDBodega bigint NOT NULL,
    IDUbicacion bigint NOT NULL,
    IDEstadoInventario int,
    IDUsuario1 varchar(50),
    IDUsuario2 varchar(50),
    IDUsuario3 varchar(50),
    IDUsuario4 varchar(50),
    CONSTRAINT PK_UbicacionInventario PRIMARY KEY (IDBodega, IDUbicacion)
)
GO
CREATE TABLE dbo.UbicacionProductoInventario (
    IDBodega bigint,
    IDUbicacion bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    FechaCaducidad datetime,
    LoteProveedor varchar(50),
    LoteFabricante varchar(50),
    IDEstadoInventario int,
    Cantidad float,
    CajaXConjunto varchar(100),
    UnidadXCaja varchar(100)
)
GO
CREATE TABLE dbo.UbicacionProductoInventarioSis (
    IDBodega bigint NOT NULL,
    IDUbicacion bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    IDEstadoInventario int,
    Cantidad float,
    LoteProveedor varchar(50),
    LoteFabricante varchar(50),
    FechaCaducidad datetime,
    CajaXConjunto bigint,
    UnidadXCaja float,
    CONSTRAINT PK_UbicacionProductoInventarioSis PRIMARY KEY (IDBodega, IDUbicacion, IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.SecuenciaContenedor (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaContenedor PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaLote (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaLote PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaMovimientoInterno (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaMovimientoInterno PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaMovtoIntAlternativo (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaMovtoIntAlternativo PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.SecuenciaEtiquetaMaestra (
    IDBodega bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaEtiquetaMaestra PRIMARY KEY (IDBodega)
)
GO
CREATE TABLE dbo.SecuenciaBitacora (
    IDBodega bigint NOT NULL,
    IDPeriodoSecuencia int,
    Secuencia bigint,
    FechaInicioSecuencia datetime,
    Prefijo varchar(20),
    ValorInicial bigint,
    CONSTRAINT PK_SecuenciaBitacora PRIMARY KEY (IDBodega)
)
GO
