-- LORSANIX database schema, part 02-products.
-- Tables the code reads and writes, with the columns its classes and SQL name.
-- Plain T-SQL for SQL Server (loaded through the SQL Server stand-in); batches end with GO.

CREATE TABLE dbo.CadenaDireccionFiscal (
    IDDestino varchar(50) NOT NULL,
    IDCadena varchar(50),
    IDDireccionFiscal varchar(50),
    CONSTRAINT PK_CadenaDireccionFiscal PRIMARY KEY (IDDestino)
)
GO
CREATE TABLE dbo.CentroCosto (
    IDCentroCosto varchar(50) NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_CentroCosto PRIMARY KEY (IDCentroCosto)
)
GO
CREATE TABLE dbo.ClaseDefinicionAlmacenaje (
    IDClaseDefinicionAlmacenaje int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_ClaseDefinicionAlmacenaje PRIMARY KEY (IDClaseDefinicionAlmacenaje)
)
GO
CREATE TABLE dbo.ClaseTipoProducto (
    IDClaseTipoProducto int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_ClaseTipoProducto PRIMARY KEY (IDClaseTipoProducto)
)
GO
CREATE TABLE dbo.ClaseTipoTransaccion (
    IDClaseTipoTransaccion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_ClaseTipoTransaccion PRIMARY KEY (IDClaseTipoTransaccion)
)
GO
CREATE TABLE dbo.ClaseTipoTransporte (
    IDClaseTipoTransporte int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_ClaseTipoTransporte PRIMARY KEY (IDClaseTipoTransporte)
)
GO
CREATE TABLE dbo.ClaseUnidadTransporte (
    IDClaseUnidadTransporte int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_ClaseUnidadTransporte PRIMARY KEY (IDClaseUnidadTransporte)
)
GO
CREATE TABLE dbo.ClienteDestino (
    IDClienteDestino varchar(50) NOT NULL,
    IDCompania bigint,
    IDTipoDestino int,
    IDPrioridad int,
    IDZona bigint,
    Nombre varchar(150),
    RazonSocial varchar(150),
    RFC varchar(100),
    CalleNumero varchar(150),
    ColoniaPoblacion varchar(100),
    DelegacionMunicipio varchar(100),
    EstadoFederativo varchar(100),
    Pais varchar(100),
    CodigoPostal varchar(100),
    Lada varchar(100),
    Telefono1 varchar(100),
    Telefono2 varchar(100),
    Fax varchar(100),
    CorreoElectronico varchar(150),
    Contacto varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    CONSTRAINT PK_ClienteDestino PRIMARY KEY (IDClienteDestino)
)
GO
CREATE TABLE dbo.Compania (
    IDCompania bigint NOT NULL,
    NMonico varchar(100),
    Nombre varchar(150),
    RazonSocial varchar(150),
    CalleNumero varchar(150),
    CodigoPostal varchar(100),
    Telefono1 varchar(100),
    Fax varchar(100),
    Pais varchar(100),
    ColoniaPoblacion varchar(100),
    DelegacionMunicipio varchar(100),
    EstadoFederativo varchar(100),
    Lada varchar(100),
    Nota1 varchar(500),
    Nota2 varchar(500),
    CorreoElectronico varchar(150),
    Observacion varchar(500),
    RFC varchar(100),
    Telefono2 varchar(100),
    Contacto varchar(100),
    DestinatarioWMS varchar(100),
    DestinatarioInterfaz varchar(100),
    LogoCia varchar(100),
    CONSTRAINT PK_Compania PRIMARY KEY (IDCompania)
)
GO
CREATE TABLE dbo.Contenedor (
    IDContenedor varchar(50) NOT NULL,
    IDBodega bigint,
    IDCompania bigint,
    IDTipoContenedor int,
    Nombre varchar(150),
    Tolerancia float,
    Peso float,
    Largo float,
    Ancho float,
    Alto float,
    Volumen float,
    CONSTRAINT PK_Contenedor PRIMARY KEY (IDContenedor)
)
GO
CREATE TABLE dbo.ConversionProducto (
    IDConversionProducto varchar(50) NOT NULL,
    IDCompania bigint NOT NULL,
    IDProducto varchar(50),
    Marca varchar(100),
    CONSTRAINT PK_ConversionProducto PRIMARY KEY (IDConversionProducto, IDCompania)
)
GO
CREATE TABLE dbo.DefinicionAlmacenaje (
    IDDefinicionAlmacenaje int NOT NULL,
    IDClaseDefinicionAlmacenaje int,
    Nombre varchar(150),
    CONSTRAINT PK_DefinicionAlmacenaje PRIMARY KEY (IDDefinicionAlmacenaje)
)
GO
CREATE TABLE dbo.DefinicionAlmacenajeTipoContenedor (
    IDDefinicionAlmacenaje int NOT NULL,
    IDTipoContenedor int NOT NULL,
    CONSTRAINT PK_DefinicionAlmacenajeTipoContenedor PRIMARY KEY (IDDefinicionAlmacenaje, IDTipoContenedor)
)
GO
CREATE TABLE dbo.Destino (
    IDDestino varchar(50) NOT NULL,
    IDCLienteDestino varchar(50),
    IDTipoDestino int,
    IDPrioridad int,
    IDZona bigint,
    DiasCaducidad int,
    IDCompania bigint,
    Nombre varchar(150),
    CalleNumero varchar(150),
    ColoniaPoblacion varchar(100),
    DelegacionMunicipio varchar(100),
    RazonSocial varchar(150),
    EstadoFederativo varchar(100),
    CodigoPostal varchar(100),
    Telefono1 varchar(100),
    RFC varchar(100),
    Pais varchar(100),
    Lada varchar(100),
    Fax varchar(100),
    Telefono2 varchar(100),
    CorreoElectronico varchar(150),
    Contacto varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    CONSTRAINT PK_Destino PRIMARY KEY (IDDestino)
)
GO
CREATE TABLE dbo.DestinoTipoContenedor (
    IDDestino varchar(50) NOT NULL,
    IDTipoContenedor int NOT NULL,
    CONSTRAINT PK_DestinoTipoContenedor PRIMARY KEY (IDDestino, IDTipoContenedor)
)
GO
CREATE TABLE dbo.DirectorioArchivo (
    IDDirectorioArchivo int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_DirectorioArchivo PRIMARY KEY (IDDirectorioArchivo)
)
GO
CREATE TABLE dbo.DivisionProducto (
    IDDivisionProducto int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_DivisionProducto PRIMARY KEY (IDDivisionProducto)
)
GO
CREATE TABLE dbo.EstadoOperacion (
    IDEstadoOperacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoOperacion PRIMARY KEY (IDEstadoOperacion)
)
GO
CREATE TABLE dbo.EstadoUnidadTransporte (
    IDEstadoUnidadTransporte int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoUnidadTransporte PRIMARY KEY (IDEstadoUnidadTransporte)
)
GO
CREATE TABLE dbo.FamiliaProducto (
    IDFamiliaProducto int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_FamiliaProducto PRIMARY KEY (IDFamiliaProducto)
)
GO
CREATE TABLE dbo.FechaNoLaborable (
    IDFechaNoLaborable int NOT NULL,
    FechaNoLaborable datetime,
    CONSTRAINT PK_FechaNoLaborable PRIMARY KEY (IDFechaNoLaborable)
)
GO
CREATE TABLE dbo.Fila (
    IDBodega bigint NOT NULL,
    IDUbicacion bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    CONSTRAINT PK_Fila PRIMARY KEY (IDBodega, IDUbicacion, IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.Filial (
    IDFilial varchar(50) NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Filial PRIMARY KEY (IDFilial)
)
GO
CREATE TABLE dbo.InvTotalLormetix (
    Cantidad float,
    IDBodega bigint,
    IDEstadoCalidad varchar(50),
    IDProducto varchar(50)
)
GO
CREATE TABLE dbo.LineaTransporte (
    IDLineaTransporte int NOT NULL,
    Nombre varchar(150),
    RazonSocial varchar(150),
    RFC varchar(100),
    CorreoElectronico varchar(150),
    CalleNumero varchar(150),
    ColoniaPoblacion varchar(100),
    DelegacionMunicipio varchar(100),
    EstadoFederativo varchar(100),
    Pais varchar(100),
    CodigoPostal varchar(100),
    Lada varchar(100),
    Telefono1 varchar(100),
    Telefono2 varchar(100),
    Fax varchar(100),
    Contacto varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    CONSTRAINT PK_LineaTransporte PRIMARY KEY (IDLineaTransporte)
)
GO
CREATE TABLE dbo.LineaVenta (
    IDLineaVenta int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_LineaVenta PRIMARY KEY (IDLineaVenta)
)
GO
CREATE TABLE dbo.LogTiempos (
    IDConjunto varchar(50),
    FechaHoraFin datetime,
    FechaHoraInicio datetime
)
GO
CREATE TABLE dbo.Lote (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDLote varchar(50) NOT NULL,
    IDProducto varchar(50),
    LoteFabricante varchar(50),
    LoteProveedor varchar(50),
    FechaReanalisis datetime,
    FechaCaducidad datetime,
    FechaIngreso datetime,
    CONSTRAINT PK_Lote PRIMARY KEY (IDBodega, IDCompania, IDLote)
)
GO
CREATE TABLE dbo.MotivoCancelacion (
    IDMotivoCancelacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_MotivoCancelacion PRIMARY KEY (IDMotivoCancelacion)
)
GO
CREATE TABLE dbo.Origen (
    IDOrigen varchar(50) NOT NULL,
    IDTipoOrigen int,
    IDPrioridad int,
    IDZona bigint,
    IDCompania bigint,
    Nombre varchar(150),
    RazonSocial varchar(150),
    CalleNumero varchar(150),
    DelegacionMunicipio varchar(100),
    CorreoElectronico varchar(150),
    RFC varchar(100),
    ColoniaPoblacion varchar(100),
    EstadoFederativo varchar(100),
    Pais varchar(100),
    CodigoPostal varchar(100),
    Lada varchar(100),
    Telefono1 varchar(100),
    Telefono2 varchar(100),
    Fax varchar(100),
    Contacto varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    CONSTRAINT PK_Origen PRIMARY KEY (IDOrigen)
)
GO
CREATE TABLE dbo.OrigenTipoContenedor (
    IDOrigen varchar(50) NOT NULL,
    IDTipoContenedor int NOT NULL,
    CONSTRAINT PK_OrigenTipoContenedor PRIMARY KEY (IDOrigen, IDTipoContenedor)
)
GO
CREATE TABLE dbo.Procedencia (
    IDProcedencia int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Procedencia PRIMARY KEY (IDProcedencia)
)
GO
CREATE TABLE dbo.Producto (
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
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
    UPC128 varchar(100),
    EAN13 varchar(100),
    DUN14 varchar(100),
    SeEmpaca varchar(100),
    Etiqueta varchar(100),
    Leyenda varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    Especie varchar(100),
    Variedad varchar(100),
    Calibre varchar(100),
    Categoria varchar(100),
    Origen varchar(100),
    ProductoActivo varchar(100),
    CONSTRAINT PK_Producto PRIMARY KEY (IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.ProductoConversion (
    IDCompania bigint NOT NULL,
    IDBodega bigint NOT NULL,
    IDProductoOrigen varchar(50) NOT NULL,
    IDProductoDestino varchar(50) NOT NULL,
    FactorConversion varchar(100),
    Cantidad decimal(18,6),
    Prioridad int,
    FechaInicio datetime,
    FechaFin datetime,
    CONSTRAINT PK_ProductoConversion PRIMARY KEY (IDCompania, IDBodega, IDProductoOrigen, IDProductoDestino)
)
GO
CREATE TABLE dbo.RangoDefinicionAlmacenaje (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDDefinicionAlmacenaje int NOT NULL,
    IDEstadoCalidad varchar(50) NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    IDSector int NOT NULL,
    IDPasillo varchar(50) NOT NULL,
    IDLado int NOT NULL,
    PosXI int NOT NULL,
    PosXF int NOT NULL,
    PosYI int NOT NULL,
    PosYF int NOT NULL,
    Prioridad int,
    CONSTRAINT PK_RangoDefinicionAlmacenaje PRIMARY KEY (IDBodega, IDCompania, IDDefinicionAlmacenaje, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF)
)
GO
CREATE TABLE dbo.RangoDestino (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDDestino varchar(50) NOT NULL,
    IDEstadoCalidad varchar(50) NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    IDSector int NOT NULL,
    IDPasillo varchar(50) NOT NULL,
    IDLado int NOT NULL,
    PosXI int NOT NULL,
    PosXF int NOT NULL,
    PosYI int NOT NULL,
    PosYF int NOT NULL,
    Prioridad int,
    CONSTRAINT PK_RangoDestino PRIMARY KEY (IDBodega, IDCompania, IDDestino, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF)
)
GO
CREATE TABLE dbo.RangoOrigen (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDOrigen varchar(50) NOT NULL,
    IDEstadoCalidad varchar(50) NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    IDSector int NOT NULL,
    IDPasillo varchar(50) NOT NULL,
    IDLado int NOT NULL,
    PosXI int NOT NULL,
    PosXF int NOT NULL,
    PosYI int NOT NULL,
    PosYF int NOT NULL,
    Prioridad int,
    CONSTRAINT PK_RangoOrigen PRIMARY KEY (IDBodega, IDCompania, IDOrigen, IDEstadoCalidad, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF)
)
GO
CREATE TABLE dbo.RangoTipoContenedor (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDTipoContenedor int NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    IDSector int NOT NULL,
    IDPasillo varchar(50) NOT NULL,
    IDLado int NOT NULL,
    PosXI int NOT NULL,
    PosXF int NOT NULL,
    PosYI int NOT NULL,
    PosYF int NOT NULL,
    Prioridad int,
    CONSTRAINT PK_RangoTipoContenedor PRIMARY KEY (IDBodega, IDCompania, IDTipoContenedor, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF)
)
GO
CREATE TABLE dbo.Reporte (
    IDReporte varchar(50),
    IDBodega bigint,
    IDCompania bigint,
    IDTipoReporte int,
    Nombre varchar(150),
    Descripcion varchar(500),
    [Sql] varchar(max)
)
GO
CREATE TABLE dbo.RequerimientoProducto (
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    CantidadPromedio float,
    CantidadInventarioMinimo float,
    CantidadMinima float,
    CantidadMaxima float,
    CantidadDisponible float,
    CantidadPorRecibir float,
    CantidadPorOrdenar float,
    EsProductoSustituto varchar(100),
    IDProductoBase varchar(50),
    CONSTRAINT PK_RequerimientoProducto PRIMARY KEY (IDCompania, IDProducto)
)
GO
CREATE TABLE dbo.Servidor (
    IDServidor int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Servidor PRIMARY KEY (IDServidor)
)
GO
CREATE TABLE dbo.TipoAgrupacion (
    IDTipoAgrupacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoAgrupacion PRIMARY KEY (IDTipoAgrupacion)
)
GO
CREATE TABLE dbo.TipoContenedor (
    IDTipoContenedor int NOT NULL,
    Nombre varchar(150),
    UnidadPorCaja float,
    CajaXContenedor float,
    IDUbicacionInicial int,
    IDUbicacionFinal int,
    IDMotivoAjuste int,
    IDClaseMotivoAjuste int,
    IDTipoIngreso int,
    IDOrigen varchar(50),
    IDProducto varchar(50),
    IDEstadoCalidad varchar(50),
    CONSTRAINT PK_TipoContenedor PRIMARY KEY (IDTipoContenedor)
)
GO
CREATE TABLE dbo.TipoDestino (
    IDTipoDestino int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoDestino PRIMARY KEY (IDTipoDestino)
)
GO
CREATE TABLE dbo.TipoOrigen (
    IDTipoOrigen int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoOrigen PRIMARY KEY (IDTipoOrigen)
)
GO
CREATE TABLE dbo.TipoProducto (
    IDTipoProducto int NOT NULL,
    IDClaseTipoProducto int,
    Nombre varchar(150),
    CONSTRAINT PK_TipoProducto PRIMARY KEY (IDTipoProducto)
)
GO
CREATE TABLE dbo.TipoReposicion (
    IDTipoReposicion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoReposicion PRIMARY KEY (IDTipoReposicion)
)
GO
CREATE TABLE dbo.TipoTransaccion (
    IDTipoTransaccion int NOT NULL,
    IDClaseTipoTransaccion int,
    Nombre varchar(150),
    CONSTRAINT PK_TipoTransaccion PRIMARY KEY (IDTipoTransaccion)
)
GO
CREATE TABLE dbo.TipoTransporte (
    IDTipoTransporte int NOT NULL,
    IDClaseTipoTransporte int,
    Nombre varchar(150),
    Peso float,
    Largo float,
    Ancho float,
    Alto float,
    Volumen float,
    CostoMaximoCarga float,
    CONSTRAINT PK_TipoTransporte PRIMARY KEY (IDTipoTransporte)
)
GO
CREATE TABLE dbo.UnidadMedida (
    IDUnidadMedida varchar(50) NOT NULL,
    Nombre varchar(150),
    Unidad varchar(100),
    CONSTRAINT PK_UnidadMedida PRIMARY KEY (IDUnidadMedida)
)
GO
CREATE TABLE dbo.UnidadProducto (
    IDUnidadProducto varchar(50) NOT NULL,
    IDUnidadMedidaIngreso varchar(50),
    IDUnidadMedidaSalida varchar(50),
    FactorIngresoAlmacen float,
    FactorSalidaAlmacen float,
    CONSTRAINT PK_UnidadProducto PRIMARY KEY (IDUnidadProducto)
)
GO
CREATE TABLE dbo.UnidadTiempo (
    IDUnidadTiempo int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_UnidadTiempo PRIMARY KEY (IDUnidadTiempo)
)
GO
CREATE TABLE dbo.UnidadTransporte (
    IDUnidadTransporte int NOT NULL,
    IDTipoTransporte int,
    IDEstadoUnidadTransporte int,
    IDLineaTransporte int,
    IDClaseUnidadTransporte int,
    Nombre varchar(150),
    Placas varchar(100),
    NumeroEconomico varchar(100),
    Propietario varchar(100),
    Refrigerador varchar(100),
    CONSTRAINT PK_UnidadTransporte PRIMARY KEY (IDUnidadTransporte)
)
GO
CREATE TABLE dbo.Zona (
    IDZona bigint NOT NULL,
    Nombre varchar(150),
    Nmonico varchar(100),
    NombreEstado varchar(150),
    CodigoArea varchar(100),
    CONSTRAINT PK_Zona PRIMARY KEY (IDZona)
)
GO
CREATE TABLE dbo.TipoReporte (
    IDTipoReporte int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoReporte PRIMARY KEY (IDTipoReporte)
)
GO
