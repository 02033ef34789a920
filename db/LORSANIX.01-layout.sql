-- LORSANIX database schema, part 01-layout.
-- Tables the code reads and writes, with the columns its classes and SQL name.
-- Plain T-SQL for SQL Server (loaded through the SQL Server stand-in); batches end with GO.

CREATE TABLE dbo.Anden (
    IDBodega bigint NOT NULL,
    IDAnden int NOT NULL,
    IDTipoAnden int,
    IDEstadoAnden int,
    IDUsoAnden int,
    IDBloqueo int,
    Nombre varchar(150),
    PesoMaximo float,
    VolumenMaximo float,
    CargaPiso varchar(100),
    CONSTRAINT PK_Anden PRIMARY KEY (IDBodega, IDAnden)
)
GO
CREATE TABLE dbo.Area (
    IDBodega bigint NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Area PRIMARY KEY (IDBodega, IDNave, IDArea)
)
GO
CREATE TABLE dbo.AreaCajon (
    IDBodega bigint NOT NULL,
    IDAreaCajon int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_AreaCajon PRIMARY KEY (IDBodega, IDAreaCajon)
)
GO
CREATE TABLE dbo.Bascula (
    IDBodega bigint NOT NULL,
    IDBascula int NOT NULL,
    Nombre varchar(150),
    Peso float,
    registrapesocero varchar(100),
    CONSTRAINT PK_Bascula PRIMARY KEY (IDBodega, IDBascula)
)
GO
CREATE TABLE dbo.Bloqueo (
    IDBloqueo int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Bloqueo PRIMARY KEY (IDBloqueo)
)
GO
CREATE TABLE dbo.Bodega (
    IDBodega bigint NOT NULL,
    NMonico varchar(100),
    Nombre varchar(150),
    RazonSocial varchar(150),
    CalleNumero varchar(150),
    DelegacionMunicipio varchar(100),
    CodigoPostal varchar(100),
    Telefono1 varchar(100),
    Fax varchar(100),
    ColoniaPoblacion varchar(100),
    EstadoFederativo varchar(100),
    Pais varchar(100),
    Lada varchar(100),
    Contacto varchar(100),
    CorreoElectronico varchar(150),
    RFC varchar(100),
    Telefono2 varchar(100),
    Observacion varchar(500),
    Nota1 varchar(500),
    Nota2 varchar(500),
    CONSTRAINT PK_Bodega PRIMARY KEY (IDBodega)
)
GO
CREATE TABLE dbo.BodegaCompania (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    CONSTRAINT PK_BodegaCompania PRIMARY KEY (IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.BodegaCompaniaAnden (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDAnden int NOT NULL,
    Prioridad int,
    CONSTRAINT PK_BodegaCompaniaAnden PRIMARY KEY (IDBodega, IDCompania, IDAnden)
)
GO
CREATE TABLE dbo.BodegaCompaniaCajon (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDAreaCajon int NOT NULL,
    IDPasilloCajon varchar(50) NOT NULL,
    IDLadoCajon int NOT NULL,
    IDCajon int NOT NULL,
    Prioridad int,
    CONSTRAINT PK_BodegaCompaniaCajon PRIMARY KEY (IDBodega, IDCompania, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon)
)
GO
CREATE TABLE dbo.BodegaCompaniaEquipo (
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    IDEquipo int NOT NULL,
    CONSTRAINT PK_BodegaCompaniaEquipo PRIMARY KEY (IDBodega, IDCompania, IDEquipo)
)
GO
CREATE TABLE dbo.Cajon (
    IDBodega bigint NOT NULL,
    IDAreaCajon int NOT NULL,
    IDPasilloCajon varchar(50) NOT NULL,
    IDLadoCajon int NOT NULL,
    IDCajon int NOT NULL,
    IDEstadoCajon int,
    IDBloqueo int,
    CONSTRAINT PK_Cajon PRIMARY KEY (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon)
)
GO
CREATE TABLE dbo.ClaseTipoAnden (
    IDClaseTipoAnden int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_ClaseTipoAnden PRIMARY KEY (IDClaseTipoAnden)
)
GO
CREATE TABLE dbo.Equipo (
    IDEquipo int NOT NULL,
    IDTipoEquipo int,
    IDEstadoEquipo int,
    IDUsuario varchar(50),
    Nombre varchar(150),
    Garantia varchar(100),
    FechaVenceGarantia datetime,
    FechaServicioAnterior datetime,
    FechaServicioSiguiente datetime,
    NumeroSerie varchar(100),
    NumeroEconomico varchar(100),
    NumeroContenedores int,
    CONSTRAINT PK_Equipo PRIMARY KEY (IDEquipo)
)
GO
CREATE TABLE dbo.EquipoUbicacion (
    IDBodega bigint NOT NULL,
    IDEquipo int NOT NULL,
    IDUbicacion bigint NOT NULL,
    CONSTRAINT PK_EquipoUbicacion PRIMARY KEY (IDBodega, IDEquipo, IDUbicacion)
)
GO
CREATE TABLE dbo.Estacion (
    IDBodega bigint NOT NULL,
    IDEstacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Estacion PRIMARY KEY (IDBodega, IDEstacion)
)
GO
CREATE TABLE dbo.EstacionImpresora (
    IDBodega bigint NOT NULL,
    IDEstacion int NOT NULL,
    IDImpresora int NOT NULL,
    CONSTRAINT PK_EstacionImpresora PRIMARY KEY (IDBodega, IDEstacion, IDImpresora)
)
GO
CREATE TABLE dbo.EstacionUbicacion (
    IDBodega bigint NOT NULL,
    IDEstacion int NOT NULL,
    IDUbicacion bigint NOT NULL,
    CONSTRAINT PK_EstacionUbicacion PRIMARY KEY (IDBodega, IDEstacion, IDUbicacion)
)
GO
CREATE TABLE dbo.EstadoAnden (
    IDEstadoAnden int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoAnden PRIMARY KEY (IDEstadoAnden)
)
GO
CREATE TABLE dbo.EstadoCajon (
    IDEstadoCajon int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoCajon PRIMARY KEY (IDEstadoCajon)
)
GO
CREATE TABLE dbo.EstadoEquipo (
    IDEstadoEquipo int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoEquipo PRIMARY KEY (IDEstadoEquipo)
)
GO
CREATE TABLE dbo.EstadoUbicacion (
    IDEstadoUbicacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoUbicacion PRIMARY KEY (IDEstadoUbicacion)
)
GO
CREATE TABLE dbo.GrupoDistancia (
    IDGrupoUbicacionO int NOT NULL,
    IDGrupoUbicacionD int NOT NULL,
    Distancia decimal(18,6),
    CONSTRAINT PK_GrupoDistancia PRIMARY KEY (IDGrupoUbicacionO, IDGrupoUbicacionD)
)
GO
CREATE TABLE dbo.GrupoProducto (
    IDGrupoProducto int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_GrupoProducto PRIMARY KEY (IDGrupoProducto)
)
GO
CREATE TABLE dbo.GrupoUbicacion (
    IDGrupoUbicacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_GrupoUbicacion PRIMARY KEY (IDGrupoUbicacion)
)
GO
CREATE TABLE dbo.HistUbicacionProductoInv (
    IDBodega bigint,
    IDUbicacion bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    FechaHora datetime,
    IDEstadoInventario int,
    Cantidad float,
    FechaCaducidad datetime,
    LoteProveedor varchar(50),
    LoteFabricante varchar(50),
    IDUsuario varchar(50),
    CajaXConjunto bigint,
    UnidadXCaja float
)
GO
CREATE TABLE dbo.HistUbicacionProductoInvSis (
    IDBodega bigint,
    IDUbicacion bigint,
    IDCompania bigint,
    IDProducto varchar(50),
    FechaHora datetime,
    IDEstadoInventario int,
    Cantidad float,
    FechaCaducidad datetime,
    LoteProveedor varchar(50),
    LoteFabricante varchar(50),
    CajaXConjunto bigint,
    UnidadXCaja float
)
GO
CREATE TABLE dbo.Impresora (
    IDBodega bigint NOT NULL,
    IDImpresora int NOT NULL,
    Nombre varchar(150),
    Puerto varchar(100),
    DireccionIP varchar(100),
    CONSTRAINT PK_Impresora PRIMARY KEY (IDBodega, IDImpresora)
)
GO
CREATE TABLE dbo.Lado (
    IDBodega bigint NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    IDSector int NOT NULL,
    IDPasillo varchar(50) NOT NULL,
    IDLado int NOT NULL,
    CONSTRAINT PK_Lado PRIMARY KEY (IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado)
)
GO
CREATE TABLE dbo.LadoCajon (
    IDBodega bigint NOT NULL,
    IDAreaCajon int NOT NULL,
    IDPasilloCajon varchar(50) NOT NULL,
    IDLadoCajon int NOT NULL,
    IDCajon int,
    idbloqueo int,
    idestadocajon int,
    CONSTRAINT PK_LadoCajon PRIMARY KEY (IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon)
)
GO
CREATE TABLE dbo.Nave (
    IDBodega bigint NOT NULL,
    IDNave int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Nave PRIMARY KEY (IDBodega, IDNave)
)
GO
CREATE TABLE dbo.NoAccesoTipoEquipo (
    IDTipoEquipo int NOT NULL,
    IDBodega bigint NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    IDSector int NOT NULL,
    IDPasillo varchar(50) NOT NULL,
    IDLado int NOT NULL,
    PosXI int NOT NULL,
    PosXF int NOT NULL,
    PosYI int NOT NULL,
    PosYF int NOT NULL,
    idestadocalidad varchar(50),
    CONSTRAINT PK_NoAccesoTipoEquipo PRIMARY KEY (IDTipoEquipo, IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF)
)
GO
CREATE TABLE dbo.Pasillo (
    IDBodega bigint NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    IDSector int NOT NULL,
    IDPasillo varchar(50) NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Pasillo PRIMARY KEY (IDBodega, IDNave, IDArea, IDSector, IDPasillo)
)
GO
CREATE TABLE dbo.PasilloCajon (
    IDBodega bigint NOT NULL,
    IDAreaCajon int NOT NULL,
    IDPasilloCajon varchar(50) NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_PasilloCajon PRIMARY KEY (IDBodega, IDAreaCajon, IDPasilloCajon)
)
GO
CREATE TABLE dbo.Sector (
    IDBodega bigint NOT NULL,
    IDNave int NOT NULL,
    IDArea int NOT NULL,
    IDSector int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Sector PRIMARY KEY (IDBodega, IDNave, IDArea, IDSector)
)
GO
CREATE TABLE dbo.TipoAnden (
    IDTipoAnden int NOT NULL,
    IDClaseTipoAnden int,
    Nombre varchar(150),
    CONSTRAINT PK_TipoAnden PRIMARY KEY (IDTipoAnden)
)
GO
CREATE TABLE dbo.TipoCapacidadEquipo (
    IDTipoCapacidadEquipo int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoCapacidadEquipo PRIMARY KEY (IDTipoCapacidadEquipo)
)
GO
CREATE TABLE dbo.TipoCubicacion (
    IDTipoCubicacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoCubicacion PRIMARY KEY (IDTipoCubicacion)
)
GO
CREATE TABLE dbo.TipoEquipo (
    IDTipoEquipo int NOT NULL,
    IDTipoCapacidadEquipo int,
    Nombre varchar(150),
    MaximoTarimas int,
    MaximoPeso float,
    MaximoVolumen float,
    SurtePaquetes varchar(100),
    PaquetesPorViaje int,
    CONSTRAINT PK_TipoEquipo PRIMARY KEY (IDTipoEquipo)
)
GO
CREATE TABLE dbo.TipoRangoUbicacion (
    IDTipoRangoUbicacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoRangoUbicacion PRIMARY KEY (IDTipoRangoUbicacion)
)
GO
CREATE TABLE dbo.TipoTransporteAnden (
    IDTipoTransporte int NOT NULL,
    IDBodega bigint NOT NULL,
    IDAnden int NOT NULL,
    CONSTRAINT PK_TipoTransporteAnden PRIMARY KEY (IDTipoTransporte, IDBodega, IDAnden)
)
GO
CREATE TABLE dbo.TipoTransporteCajon (
    IDTipoTransporte int NOT NULL,
    IDBodega bigint NOT NULL,
    IDAreaCajon int NOT NULL,
    IDPasilloCajon varchar(50) NOT NULL,
    IDLadoCajon int NOT NULL,
    IDCajon int NOT NULL,
    CONSTRAINT PK_TipoTransporteCajon PRIMARY KEY (IDTipoTransporte, IDBodega, IDAreaCajon, IDPasilloCajon, IDLadoCajon, IDCajon)
)
GO
CREATE TABLE dbo.TipoUbicacion (
    IDTipoUbicacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoUbicacion PRIMARY KEY (IDTipoUbicacion)
)
GO
CREATE TABLE dbo.Ubicacion (
    IDBodega bigint NOT NULL,
    IDUbicacion bigint NOT NULL,
    IDNave int,
    IDArea int,
    IDSector int,
    IDPasillo varchar(50),
    IDLado int,
    IDBloqueo int,
    IDVolumen int,
    IDGrupoUbicacion int,
    IDUsoUbicacion int,
    IDTipoUbicacion int,
    IDEstadoUbicacion int,
    PosX int,
    PosY int,
    Capacidad int,
    PrioridadPS int,
    NombreUbicacion varchar(150),
    CONSTRAINT PK_Ubicacion PRIMARY KEY (IDBodega, IDUbicacion)
)
GO
CREATE TABLE dbo.UbicacionAnden (
    IDBodega bigint NOT NULL,
    IDUbicacion bigint NOT NULL,
    IDAnden int NOT NULL,
    CONSTRAINT PK_UbicacionAnden PRIMARY KEY (IDBodega, IDUbicacion, IDAnden)
)
GO
CREATE TABLE dbo.UnidadCubicacion (
    IDUnidadCubicacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_UnidadCubicacion PRIMARY KEY (IDUnidadCubicacion)
)
GO
CREATE TABLE dbo.UsoAnden (
    IDUsoAnden int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_UsoAnden PRIMARY KEY (IDUsoAnden)
)
GO
CREATE TABLE dbo.UsoUbicacion (
    IDUsoUbicacion int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_UsoUbicacion PRIMARY KEY (IDUsoUbicacion)
)
GO
CREATE TABLE dbo.Volumen (
    IDVolumen int NOT NULL,
    LadoFrontal float,
    Altura float,
    Profundidad float,
    Volumen float,
    CONSTRAINT PK_Volumen PRIMARY KEY (IDVolumen)
)
GO
