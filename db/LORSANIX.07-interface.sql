-- LORSANIX database schema, part 07-interface.
-- Tables the code reads and writes, with the columns its classes and SQL name.
-- Plain T-SQL for SQL Server (loaded through the SQL Server stand-in); batches end with GO.

CREATE TABLE dbo.BitacoraInterfaz (
    IDTipoInterfaz int,
    Mensaje varchar(max),
    Fecha datetime
)
GO
CREATE TABLE dbo.BitacoraWebService (
    IDTipoInterfaz int,
    FechaHora datetime,
    Mensaje varchar(max)
)
GO
CREATE TABLE dbo.CambioClaves (
    Producto varchar(100) NOT NULL,
    Estado int,
    Nuevo varchar(100),
    CONSTRAINT PK_CambioClaves PRIMARY KEY (Producto)
)
GO
CREATE TABLE dbo.CamposImportacionXML (
    abretag varchar(100),
    base varchar(100),
    campollave varchar(100),
    cierratag varchar(100),
    condicion varchar(100),
    idcamposimportacionxmltabla int,
    iddetalleimportacionxml int,
    tabla varchar(100)
)
GO
CREATE TABLE dbo.ConfiguracionImportacionXML (
    IDConfiguracionImportacionXML int NOT NULL,
    Nombre varchar(150),
    QueryListado varchar(max),
    campofiltro1 varchar(100),
    campofiltro2 varchar(100),
    campofiltro3 varchar(100),
    campollave varchar(100),
    condicion varchar(100),
    footertext varchar(100),
    headertext varchar(100),
    tabla varchar(100),
    CONSTRAINT PK_ConfiguracionImportacionXML PRIMARY KEY (IDConfiguracionImportacionXML)
)
GO
CREATE TABLE dbo.ConfiguracionInterfazXML (
    Posicion int,
    IDBodega bigint,
    IDCompania bigint,
    Entidad varchar(100),
    Nodo varchar(100),
    Valor varchar(100),
    Tabla varchar(100),
    IDInterfaz int,
    subnodo varchar(100)
)
GO
CREATE TABLE dbo.DesgloseIngresoFacturaExportacion (
    IDCompania bigint,
    IDRecepcionTransporte varchar(50),
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    FacturaOriginal varchar(100),
    CantidadAduana float,
    CantidadRecibida float,
    DocumentoAlternativo varchar(100),
    Importe float,
    IVA float,
    IEPS float,
    Nota1 varchar(500),
    Fecha varchar(100),
    IDUsuario varchar(50),
    QR varchar(100),
    IDEstadoInterfaz int
)
GO
CREATE TABLE dbo.DestinoImportacion (
    IDDestino varchar(50),
    IDTipoDestino int,
    IDPrioridad int,
    IDZona bigint,
    IDTipoAfectacion varchar(50),
    IDEstadoInterfaz int,
    CorreoElectronico varchar(150),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    Contacto varchar(100),
    callenumero varchar(150),
    codigopostal varchar(100),
    coloniapoblacion varchar(100),
    delegacionmunicipio varchar(100),
    estadofederativo varchar(100),
    fax varchar(100),
    lada varchar(100),
    nombre varchar(150),
    pais varchar(100),
    razonsocial varchar(150),
    rfc varchar(100),
    telefono1 varchar(100),
    telefono2 varchar(100)
)
GO
CREATE TABLE dbo.DetalleBackOrderInterfaz (
    IDDocumentoSalida varchar(50),
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    CantidadImportada float,
    CantidadRequerida float,
    CantidadAsignada float,
    CantidadSurtida float,
    CantidadCargada float,
    IDMotivoCancelacion int,
    Paso int
)
GO
CREATE TABLE dbo.DetalleCamposImportacionXML (
    abretag varchar(100),
    campo varchar(100),
    cierratag varchar(100),
    idcampoimportacionxml int,
    orden varchar(100)
)
GO
CREATE TABLE dbo.DetalleCargaExportacion (
    IDCarga varchar(50),
    EtiquetaMaestra varchar(50),
    IDEstadoInterfaz int,
    DateTime datetime
)
GO
CREATE TABLE dbo.DetalleImportacionXML (
    idconfiguracionimportacionxml int,
    iddetalleimportacionxml int,
    orden varchar(100),
    tagabre varchar(100),
    tagcierra varchar(100)
)
GO
CREATE TABLE dbo.DetalleIngresoExportacion (
    IDEstadoInterfaz int,
    IDDocumentoIngreso varchar(50),
    IDBodega bigint,
    IDEstadoCalidad varchar(50),
    IDRecepcionTransporte varchar(50),
    DocumentoReferencia varchar(100),
    CantidadPedidaOri float,
    CantidadRecibidaOri float,
    IDDetalleIngreso int,
    IDCompania bigint,
    IDProducto varchar(50),
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    NumeroPartidaOriginal bigint,
    FechaFactura datetime,
    FechaCaducidad datetime,
    CantidadImportada float,
    CantidadPedida float,
    CantidadRecibida float,
    CantidadAduana float,
    Observacion varchar(500),
    Nota1 varchar(500),
    FacturaOriginal varchar(100),
    Precio float,
    Costo float,
    Importe float,
    Nota2 varchar(500),
    IDEstadoIngreso int,
    IVA float,
    IEPS float,
    DocumentoAlternativo varchar(100)
)
GO
CREATE TABLE dbo.DetalleIngresoImportacion (
    DocumentoReferencia varchar(100),
    IDEstadoInterfaz int,
    FechaFabricacion datetime,
    CantidadAux float,
    IDBodega bigint,
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    CantidadImportada float,
    IDEstadoIngreso int,
    CantidadPedida float,
    NumeroPartidaOriginal bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    FacturaOriginal varchar(100),
    FechaFactura datetime,
    FechaCaducidad datetime,
    CantidadRecibida float,
    CantidadAduana float,
    Precio float,
    Costo float,
    Importe float,
    IVA float,
    IEPS float,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDEstadoCalidad varchar(50),
    DocumentoAlternativo varchar(100),
    cajaxconjunto bigint,
    unidadxcaja float,
    DateTime datetime
)
GO
CREATE TABLE dbo.DetallePresentaciones (
    IDDocumentoSalida varchar(50),
    IDDetalleSalida bigint,
    IDProducto varchar(50),
    CajaXConjunto bigint,
    UnidadXCaja float,
    Cantidad float,
    IDEstadoInterfaz int,
    FechaHora datetime,
    Mensaje varchar(max),
    IDUnidadProducto varchar(50),
    IDEmbarque varchar(50),
    Pallet varchar(100)
)
GO
CREATE TABLE dbo.DetalleSalidaExportacion (
    IDDocumentoSalida varchar(50),
    IDEmbarque varchar(50),
    IDOpcionExportacion int,
    IDEstadoInterfaz int,
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    Lote varchar(50),
    IDTipoLote varchar(50),
    UnidadXCaja float,
    CajaXConjunto bigint,
    IDMotivoCancelacion int,
    IDEstadoCalidad varchar(50),
    IDProcedencia int,
    IDDetalleEmbarque int,
    DocumentoAlternativo varchar(100),
    CantidadImportada float,
    CantidadRequerida float,
    CantidadAsignada float,
    CantidadCargada float,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    DateTime datetime
)
GO
CREATE TABLE dbo.DetalleSalidaExportacionHist (
    IDDocumentoSalida varchar(50),
    IDEstadoInterfaz int,
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    Lote varchar(50),
    IDTipoLote varchar(50),
    UnidadXCaja float,
    CajaXConjunto bigint,
    IDMotivoCancelacion int,
    IDEstadoCalidad varchar(50),
    IDProcedencia int,
    IDEmbarque varchar(50),
    IDDetalleEmbarque int,
    DocumentoAlternativo varchar(100),
    CantidadImportada float,
    CantidadRequerida float,
    CantidadAsignada float,
    CantidadCargada float,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDOpcionExportacion int,
    DateTime datetime
)
GO
CREATE TABLE dbo.DetalleSalidaImportacion (
    IDDocumentoSalida varchar(50),
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoContenedor int,
    Lote varchar(50),
    IDTipoLote varchar(50),
    UnidadXCaja float,
    CajaXConjunto bigint,
    IDMotivoCancelacion int,
    IDEstadoCalidad varchar(50),
    IDProcedencia int,
    IDEmbarque varchar(50),
    IDDetalleEmbarque int,
    CantidadImportada float,
    CantidadRequerida float,
    CantidadAsignada float,
    CantidadCargada float,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    FacturaCliente varchar(100),
    IDEstadoInterfaz int,
    IDEstadoIngreso int,
    DateTime datetime,
    IDBodega bigint
)
GO
CREATE TABLE dbo.DetalleSurtidoExportacion (
    IDEmbarque varchar(50),
    IDDocumentoSalida varchar(50),
    IDOpcionExportacion int,
    IDEstadoInterfaz int,
    IDBodega bigint,
    IDCompania bigint,
    IDDetalleEmbarque int,
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    IDDetalleSalida bigint,
    IDSubDetalleSalida bigint,
    IDEstadoCalidad varchar(50),
    IDProducto varchar(50),
    LoteInterno varchar(50),
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    FechaDocumento datetime,
    FechaInicio datetime,
    FechaFin datetime,
    Cantidad float,
    EtiquetaMaestra varchar(50),
    Observacion varchar(500),
    IDConjunto varchar(50),
    FechaCaducidad datetime,
    IDTipoContenedor int,
    Precio float,
    Nota1 varchar(500),
    Nota2 varchar(500),
    DateTime datetime
)
GO
CREATE TABLE dbo.DistribucionIngresoExportacion (
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    IDDestino varchar(50),
    IDBodega bigint,
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    CantidadRecibida float,
    CantidadPedida float,
    CantidadAduana float,
    IDEstadoInterfaz int
)
GO
CREATE TABLE dbo.DistribucionIngresoImportacion (
    IDDocumentoIngreso varchar(50),
    IDDetalleIngreso int,
    IDDestino varchar(50),
    IDBodega bigint,
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    CantidadRecibida float,
    CantidadPedida float,
    CantidadAduana float,
    IDEstadoInterfaz int
)
GO
CREATE TABLE dbo.DoctoMovtoInternoExportacion (
    IDDocumentoMovimientoInterno varchar(50),
    IDBodega bigint,
    IDCompania bigint,
    DocumentoReferencia varchar(100),
    FechaDocumento datetime,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDEstadoInterfaz int,
    [DateTime] datetime
)
GO
CREATE TABLE dbo.DocumentoIngresoExportacion (
    IDDocumentoIngreso varchar(50),
    IDEstadoInterfaz int,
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
    IDMotivoAjuste int
)
GO
CREATE TABLE dbo.DocumentoIngresoImportacion (
    IDDocumentoIngreso varchar(50),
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
    IDEstadoInterfaz int,
    DateTime datetime
)
GO
CREATE TABLE dbo.DocumentoSalidaExportacion (
    IDDocumentoSalida varchar(50),
    IDOpcionExportacion int,
    IDEstadoInterfaz int,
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
    IDEstatusPedido int,
    IDRuta int,
    IDTipoIngreso int,
    DateTime datetime
)
GO
CREATE TABLE dbo.DocumentoSalidaExportacionHist (
    IDDocumentoSalida varchar(50),
    IDEstadoInterfaz int,
    Cantidad float,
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
    FechaCaducidad datetime,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDOpcionExportacion int,
    IDEstatusPedido int,
    DateTime datetime
)
GO
CREATE TABLE dbo.DocumentoSalidaImportacion (
    IDDocumentoSalida varchar(50),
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
    IDEstadoInterfaz int,
    IDRuta int,
    IDEstadoIngreso int,
    IDProcedencia int,
    DateTime datetime
)
GO
CREATE TABLE dbo.DocumentoSalidaRemisionExportacion (
    IDDocumentoSalida varchar(50),
    IDBodega bigint,
    IDCompania bigint,
    IDEstadoInterfaz int,
    IDEmbarque varchar(50),
    DateTime datetime
)
GO
CREATE TABLE dbo.InventarioBodegaExportacion (
    IDBodega bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    IDEstadoInterfaz int,
    Disponible float,
    Asignado float
)
GO
CREATE TABLE dbo.InventarioCiclicoImportacion (
    IDBodega bigint,
    IDUbicacion bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    Cantidad float,
    IDEstadoInterfaz int
)
GO
CREATE TABLE dbo.logServicios (
    id int,
    descripcionfin varchar(max),
    fechafin datetime,
    descripcioninicio varchar(max),
    fechainicio datetime
)
GO
CREATE TABLE dbo.MovimientoInternoExportacion (
    IDDocumentoMovimientoInterno varchar(50),
    IDEstadoInterfaz int,
    IDDetalleMovimientoInterno int,
    IDBodega bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    IDMotivoAjuste int,
    IDClaseMotivoAjuste int,
    IDCentroCosto varchar(50),
    IDFilial varchar(50),
    IDMotivoControlCalidad int,
    IDEstadoCalidad varchar(50),
    IDTipoTransaccion int,
    Cantidad float,
    FechaHora datetime,
    [DateTime] datetime,
    LoteProveedor varchar(50),
    LoteFabricante varchar(50),
    FechaCaducidad datetime,
    iddocumentosalida varchar(50),
    idestadocalidadentra int,
    idestadocalidadsale int
)
GO
CREATE TABLE dbo.OrigenImportacion (
    IDOrigen varchar(50),
    IDTipoOrigen int,
    IDPrioridad int,
    IDZona bigint,
    IDTipoAfectacion varchar(50),
    IDEstadoInterfaz int,
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    Contacto varchar(100),
    callenumero varchar(150),
    codigopostal varchar(100),
    coloniapoblacion varchar(100),
    correoelectronico varchar(150),
    delegacionmunicipio varchar(100),
    estadofederativo varchar(100),
    fax varchar(100),
    lada varchar(100),
    nombre varchar(150),
    pais varchar(100),
    razonsocial varchar(150),
    rfc varchar(100),
    telefono1 varchar(100),
    telefono2 varchar(100)
)
GO
CREATE TABLE dbo.PasilloSurtidoImportacion (
    IDBodega bigint,
    IDUbicacion bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    Cantidad float,
    IDEstadoInterfaz int
)
GO
CREATE TABLE dbo.ProductoEAN13Importacion (
    IDEstadoInterfaz int,
    IDCompania bigint,
    IDProducto varchar(50)
)
GO
CREATE TABLE dbo.ProductoImportacion (
    IDCompania bigint,
    IDProducto varchar(50),
    IDTipoProducto int,
    IDDivisionProducto int,
    IDGrupoProducto int,
    IDFamiliaProducto int,
    IDLineaVenta int,
    IDUnidadProducto varchar(50),
    IDDefinicionAlmacenaje int,
    IDCaducidad int,
    IDRotacionABC int,
    IDUnidadCubicacion int,
    Nombre varchar(150),
    Peso float,
    Largo float,
    Ancho float,
    Alto float,
    Volumen float,
    CostoUnitario float,
    CostoAlmacen float,
    PesoPieza float,
    LargoPieza float,
    AnchoPieza float,
    AltoPieza float,
    VolumenPieza float,
    EAN13 varchar(100),
    UPC128 varchar(100),
    DUN14 varchar(100),
    SeEmpaca varchar(100),
    Etiqueta varchar(100),
    Leyenda varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    IDTipoAfectacion varchar(50),
    IDEstadoInterfaz int,
    ProductoActivo varchar(100)
)
GO
CREATE TABLE dbo.TipoInterfaz (
    IDTipoInterfaz int,
    nombre varchar(150)
)
GO
CREATE TABLE dbo.VALORREFERENCIA (
    VALORINTERFAZ varchar(100),
    VALORWMS varchar(100),
    IDCompania bigint,
    CAMPO varchar(100)
)
GO
CREATE TABLE dbo.TipoProductoImportacion (
    IDTipoProducto int NOT NULL,
    IDTipoProductoLORSANIX int,
    Nombre varchar(150),
    IDClaseTipoProducto int,
    CONSTRAINT PK_TipoProductoImportacion PRIMARY KEY (IDTipoProducto)
)
GO
CREATE TABLE dbo.DivisionProductoImportacion (
    IDDivisionProducto int NOT NULL,
    IDDivisionProductoLORSANIX int,
    Nombre varchar(150),
    CONSTRAINT PK_DivisionProductoImportacion PRIMARY KEY (IDDivisionProducto)
)
GO
CREATE TABLE dbo.FamiliaProductoImportacion (
    IDFamiliaProducto int NOT NULL,
    IDFamiliaProductoLORSANIX int,
    Nombre varchar(150),
    CONSTRAINT PK_FamiliaProductoImportacion PRIMARY KEY (IDFamiliaProducto)
)
GO
CREATE TABLE dbo.GrupoProductoImportacion (
    IDGrupoProducto int NOT NULL,
    IDGrupoProductoLORSANIX int,
    Nombre varchar(150),
    CONSTRAINT PK_GrupoProductoImportacion PRIMARY KEY (IDGrupoProducto)
)
GO
CREATE TABLE dbo.LineaVentaImportacion (
    IDLineaVenta int NOT NULL,
    IDLineaVentaLORSANIX int,
    Nombre varchar(150),
    CONSTRAINT PK_LineaVentaImportacion PRIMARY KEY (IDLineaVenta)
)
GO
