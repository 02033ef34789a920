-- LORSANIX database schema, part 06-security-menus.
-- Tables the code reads and writes, with the columns its classes and SQL name.
-- Plain T-SQL for SQL Server (loaded through the SQL Server stand-in); batches end with GO.

CREATE TABLE dbo.Bitacora (
    IDBitacora varchar(50),
    IDBodega bigint,
    IDTipoProcesoBitacora int,
    IDUsuario varchar(50),
    IDEquipo int,
    FechaHora datetime,
    SentenciaSQL varchar(max),
    FormaClase varchar(100),
    Mensaje varchar(max),
    MensajeError varchar(max)
)
GO
CREATE TABLE dbo.EstadoSeguridad (
    IDEstadoSeguridad int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoSeguridad PRIMARY KEY (IDEstadoSeguridad)
)
GO
CREATE TABLE dbo.EstadoUsuario (
    IDEstadoUsuario int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_EstadoUsuario PRIMARY KEY (IDEstadoUsuario)
)
GO
CREATE TABLE dbo.ImagenEmbarque (
    IDEmbarque varchar(50) NOT NULL,
    IDImagen varchar(50) NOT NULL,
    IDDetalleEmbarque int NOT NULL,
    IDServidor int,
    IDDirectorioArchivo int,
    FechaHora datetime,
    Observacion varchar(500),
    CONSTRAINT PK_ImagenEmbarque PRIMARY KEY (IDEmbarque, IDImagen, IDDetalleEmbarque)
)
GO
CREATE TABLE dbo.ImagenProducto (
    IDCompania bigint NOT NULL,
    IDProducto varchar(50) NOT NULL,
    IDImagen varchar(50) NOT NULL,
    IDServidor int,
    IDDirectorioArchivo int,
    FechaHora datetime,
    Observacion varchar(500),
    CONSTRAINT PK_ImagenProducto PRIMARY KEY (IDCompania, IDProducto, IDImagen)
)
GO
CREATE TABLE dbo.ImagenRecepcionTransporte (
    IDRecepcionTransporte varchar(50) NOT NULL,
    IDImagen varchar(50) NOT NULL,
    IDServidor int,
    IDDirectorioArchivo int,
    FechaHora datetime,
    Observacion varchar(500),
    CONSTRAINT PK_ImagenRecepcionTransporte PRIMARY KEY (IDRecepcionTransporte, IDImagen)
)
GO
CREATE TABLE dbo.ImagenUsuario (
    IDUsuario varchar(50) NOT NULL,
    IDImagen varchar(50) NOT NULL,
    IDServidor int,
    IDDirectorioArchivo int,
    FechaHora datetime,
    Observacion varchar(500),
    CONSTRAINT PK_ImagenUsuario PRIMARY KEY (IDUsuario, IDImagen)
)
GO
CREATE TABLE dbo.licencias (
    Licencia varchar(max)
)
GO
CREATE TABLE dbo.Modulo (
    IDSistema int NOT NULL,
    IDModulo int NOT NULL,
    Nombre varchar(150),
    Descripcion varchar(500),
    CONSTRAINT PK_Modulo PRIMARY KEY (IDSistema, IDModulo)
)
GO
CREATE TABLE dbo.Permiso (
    IDProceso int NOT NULL,
    IDSistema int NOT NULL,
    IDModulo int NOT NULL,
    IDSubModulo int NOT NULL,
    IDRol int NOT NULL,
    CONSTRAINT PK_Permiso PRIMARY KEY (IDProceso, IDSistema, IDModulo, IDSubModulo, IDRol)
)
GO
CREATE TABLE dbo.PermisoBodega (
    IDUsuario varchar(50) NOT NULL,
    IDBodega bigint NOT NULL,
    CONSTRAINT PK_PermisoBodega PRIMARY KEY (IDUsuario, IDBodega)
)
GO
CREATE TABLE dbo.PermisoNave (
    IDUsuario varchar(50) NOT NULL,
    IDBodega bigint NOT NULL,
    IDNave int NOT NULL,
    CONSTRAINT PK_PermisoNave PRIMARY KEY (IDUsuario, IDBodega, IDNave)
)
GO
CREATE TABLE dbo.Proceso (
    IDProceso int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Proceso PRIMARY KEY (IDProceso)
)
GO
CREATE TABLE dbo.ProcesoSubModulo (
    IDProceso int NOT NULL,
    IDSistema int NOT NULL,
    IDModulo int NOT NULL,
    IDSubModulo int NOT NULL,
    IDEstadoSeguridad int,
    CONSTRAINT PK_ProcesoSubModulo PRIMARY KEY (IDProceso, IDSistema, IDModulo, IDSubModulo)
)
GO
CREATE TABLE dbo.Proyecto (
    idproyecto int
)
GO
CREATE TABLE dbo.Rol (
    IDRol int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Rol PRIMARY KEY (IDRol)
)
GO
CREATE TABLE dbo.Sesion (
    IDSesion int IDENTITY(1,1) NOT NULL,
    IDUsuario varchar(50),
    FechaHoraFin datetime,
    FechahoraInicio datetime,
    DireccionIP varchar(100),
    TipoSesion int,
    CONSTRAINT PK_Sesion PRIMARY KEY (IDSesion)
)
GO
CREATE TABLE dbo.Sistema (
    IDSistema int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_Sistema PRIMARY KEY (IDSistema)
)
GO
CREATE TABLE dbo.SubModulo (
    IDSistema int NOT NULL,
    IDModulo int NOT NULL,
    IDSubModulo int NOT NULL,
    Nombre varchar(150),
    IDSistemaPadre int,
    IDModuloPadre int,
    IDSubModuloPadre int,
    IDEstadoSeguridad int,
    Descripcion varchar(500),
    IDProceso int,
    CONSTRAINT PK_SubModulo PRIMARY KEY (IDSistema, IDModulo, IDSubModulo)
)
GO
CREATE TABLE dbo.TipoProcesoBitacora (
    IDTipoProcesoBitacora int NOT NULL,
    Nombre varchar(150),
    Activo varchar(100),
    CONSTRAINT PK_TipoProcesoBitacora PRIMARY KEY (IDTipoProcesoBitacora)
)
GO
CREATE TABLE dbo.TipoUsuario (
    IDTipoUsuario int NOT NULL,
    Nombre varchar(150),
    CONSTRAINT PK_TipoUsuario PRIMARY KEY (IDTipoUsuario)
)
GO
CREATE TABLE dbo.Usuario (
    IDUsuario varchar(50) NOT NULL,
    IDEstadoUsuario int,
    IDTipoUsuario int,
    Password varchar(100),
    FechaCaducidad datetime,
    Nombre varchar(150),
    ApellidoPaterno varchar(100),
    ApellidoMaterno varchar(100),
    Sexo varchar(100),
    FechaNacimiento datetime,
    RFC varchar(100),
    CURP varchar(100),
    CorreoElectronico varchar(150),
    Observacion varchar(500),
    CONSTRAINT PK_Usuario PRIMARY KEY (IDUsuario)
)
GO
CREATE TABLE dbo.usuariobodegabascula (
    idbascula int,
    IDUsuario varchar(50)
)
GO
CREATE TABLE dbo.UsuarioBodegaCompania (
    IDUsuario varchar(50) NOT NULL,
    IDBodega bigint NOT NULL,
    IDCompania bigint NOT NULL,
    EsSupervisor varchar(100),
    CONSTRAINT PK_UsuarioBodegaCompania PRIMARY KEY (IDUsuario, IDBodega, IDCompania)
)
GO
CREATE TABLE dbo.UsuarioImpresora (
    IDBodega bigint NOT NULL,
    IDUsuario varchar(50) NOT NULL,
    IDImpresora int NOT NULL,
    CONSTRAINT PK_UsuarioImpresora PRIMARY KEY (IDBodega, IDUsuario, IDImpresora)
)
GO
CREATE TABLE dbo.UsuarioInventario (
    IDBodega bigint NOT NULL,
    IDUbicacion bigint NOT NULL,
    IDUsuario varchar(50) NOT NULL,
    CONSTRAINT PK_UsuarioInventario PRIMARY KEY (IDBodega, IDUbicacion, IDUsuario)
)
GO
CREATE TABLE dbo.UsuarioRol (
    IDUsuario varchar(50) NOT NULL,
    IDRol int NOT NULL,
    CONSTRAINT PK_UsuarioRol PRIMARY KEY (IDUsuario, IDRol)
)
GO
CREATE TABLE dbo.VariablesPC (
    IDUsuario varchar(50) NOT NULL,
    NombreVariable varchar(150) NOT NULL,
    Valor varchar(100),
    CONSTRAINT PK_VariablesPC PRIMARY KEY (IDUsuario, NombreVariable)
)
GO
CREATE TABLE dbo.VariablesRF (
    IDUsuario varchar(50) NOT NULL,
    NombreVariable varchar(150) NOT NULL,
    Valor varchar(100),
    CONSTRAINT PK_VariablesRF PRIMARY KEY (IDUsuario, NombreVariable)
)
GO
CREATE TABLE dbo.VistaReporte (
    IDUsuario varchar(50) NOT NULL,
    NombreReporte varchar(150) NOT NULL,
    Posicion int NOT NULL,
    NombreColumna varchar(150),
    Visible varchar(100),
    CONSTRAINT PK_VistaReporte PRIMARY KEY (IDUsuario, NombreReporte, Posicion)
)
GO
