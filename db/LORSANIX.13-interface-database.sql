-- Interface database (HOSTS.md H2, reached through appSettings strConnInterfaz): where the host
-- system and the WMS exchange data. Its own table is the GALVAREL sorter's Embarque (H14): one row a
-- shipment and product barcode, fed at picking release and read back by the sorter monitor. The
-- exchange tables it shares with the main database (the stand-in's --share-tables).

CREATE DATABASE LORSANIXInterfaz
GO
CREATE TABLE LORSANIXInterfaz.dbo.Embarque (
    FechaHora datetime,
    IDEmbarque varchar(50) NOT NULL,
    PrioridadEmbarque numeric(4,0),
    IDAnden int,
    CodigoDeBarras varchar(100) NOT NULL,
    CantidadRequerida float,
    CantidadSurtida float,
    CantidadSorter float,
    CantidadConfirmada float,
    IDEstadoInterfaz int,
    CONSTRAINT PK_Embarque PRIMARY KEY (IDEmbarque, CodigoDeBarras)
)
GO
