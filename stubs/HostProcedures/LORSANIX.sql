-- Stand-in for the host ERP's stored procedures (HOSTS.md H3): the seven procedures the program runs
-- as <BDHost>.dbo.<name> through DBSql_Class.EjecutaSP on the strConnSQL connection. BDHost (file
-- InterfazConfig) is LORSANIX on this install, so they live in the LORSANIX database, beside the
-- host tables they read and write (t_...), which start empty.
-- MariaDB SQL, loaded by stubs/SqlServer/start.sh after db/. Convention of the SQL Server stand-in:
-- parameters are matched by name without @, the OUT parameter RETURN_VALUE is the return status.

CREATE TABLE IF NOT EXISTS t_articulo (
    articulo int NOT NULL PRIMARY KEY,
    descripcion varchar(100),
    comprador int
);
CREATE TABLE IF NOT EXISTS t_sucursal (
    sucursal smallint NOT NULL PRIMARY KEY,
    nombre varchar(100)
);
CREATE TABLE IF NOT EXISTS t_articulo_proveedor (
    articulo int NOT NULL,
    proveedor int NOT NULL,
    existencia float,
    PRIMARY KEY (articulo, proveedor)
);
-- Documents of the interface the host has taken in (entries, outputs, internal movements).
CREATE TABLE IF NOT EXISTS t_interfaz_4u_documento (
    proceso varchar(20) NOT NULL,
    documento varchar(50) NOT NULL,
    renglones int,
    fechahora datetime
);
-- Truck remissions closed in the host.
CREATE TABLE IF NOT EXISTS t_remision_camion (
    idembarque varchar(15) NOT NULL PRIMARY KEY,
    fechatermino datetime
);

DELIMITER //

-- Takes in the receipt the WMS exported for the document (DocumentoIngresoExportacion): 1 = done.
CREATE OR REPLACE PROCEDURE t_interfaz_4u_Entradas(IN strOrdenCompra varchar(20), OUT RETURN_VALUE int)
BEGIN
    DECLARE n int;
    SELECT COUNT(*) INTO n FROM DocumentoIngresoExportacion WHERE IDDocumentoIngreso = strOrdenCompra;
    IF n > 0 THEN
        INSERT INTO t_interfaz_4u_documento VALUES ('Entradas', strOrdenCompra, n, NOW());
        SET RETURN_VALUE = 1;
    ELSE
        SET RETURN_VALUE = 0;
    END IF;
END //

-- Takes in the output documents exported with this alternative document number: 0 = done.
CREATE OR REPLACE PROCEDURE t_interfaz_4u_Salidas(IN Documento int, OUT RETURN_VALUE int)
BEGIN
    DECLARE n int;
    SELECT COUNT(*) INTO n FROM DocumentoSalidaExportacion WHERE DocumentoAlternativo = Documento;
    IF n > 0 THEN
        INSERT INTO t_interfaz_4u_documento VALUES ('Salidas', Documento, n, NOW());
        SET RETURN_VALUE = 0;
    ELSE
        SET RETURN_VALUE = 1;
    END IF;
END //

-- Takes in the internal movements exported with this reference document: 1 = done.
CREATE OR REPLACE PROCEDURE t_Interfaz_4U_MovimientosInternos(IN DocumentoReferencia int, OUT RETURN_VALUE int)
BEGIN
    DECLARE n int;
    SELECT COUNT(*) INTO n FROM DoctoMovtoInternoExportacion D WHERE D.DocumentoReferencia = DocumentoReferencia;
    IF n > 0 THEN
        INSERT INTO t_interfaz_4u_documento VALUES ('MovimientosInternos', DocumentoReferencia, n, NOW());
        SET RETURN_VALUE = 1;
    ELSE
        SET RETURN_VALUE = 0;
    END IF;
END //

-- Closes the shipment's truck remission in the host: 1 = closed now, 0 = it was closed already.
CREATE OR REPLACE PROCEDURE t_4U_Termina_Remision_Camion(IN IDEmbarque varchar(15), OUT RETURN_VALUE int)
BEGIN
    IF EXISTS (SELECT 1 FROM t_remision_camion R WHERE R.idembarque = IDEmbarque) THEN
        SET RETURN_VALUE = 0;
    ELSE
        INSERT INTO t_remision_camion VALUES (IDEmbarque, NOW());
        SET RETURN_VALUE = 1;
    END IF;
END //

-- The article must be the buyer's: 0 = no error, else 1 and the reason in Mensaje.
CREATE OR REPLACE PROCEDURE t_reparto_valida_comprador(IN Articulo int, IN Comprador int, OUT Mensaje varchar(100), OUT RETURN_VALUE int)
BEGIN
    DECLARE c int DEFAULT NULL;
    DECLARE n int;
    SELECT COUNT(*), MAX(A.comprador) INTO n, c FROM t_articulo A WHERE A.articulo = Articulo;
    IF n = 0 THEN
        SET Mensaje = CONCAT('El articulo ', IFNULL(Articulo, ''), ' no existe'), RETURN_VALUE = 1;
    ELSEIF IFNULL(c, -1) <> IFNULL(Comprador, -2) THEN
        SET Mensaje = CONCAT('El articulo ', Articulo, ' no pertenece al comprador ', IFNULL(Comprador, '')), RETURN_VALUE = 1;
    ELSE
        SET Mensaje = '', RETURN_VALUE = 0;
    END IF;
END //

-- Article and branch must exist: 0 = no error, else 1 and the reason in Mensaje.
CREATE OR REPLACE PROCEDURE t_reparto_valida_sucursal(IN Articulo int, IN Sucursal smallint, OUT Mensaje varchar(100), OUT RETURN_VALUE int)
BEGIN
    IF NOT EXISTS (SELECT 1 FROM t_articulo A WHERE A.articulo = Articulo) THEN
        SET Mensaje = CONCAT('El articulo ', IFNULL(Articulo, ''), ' no existe'), RETURN_VALUE = 1;
    ELSEIF NOT EXISTS (SELECT 1 FROM t_sucursal S WHERE S.sucursal = Sucursal) THEN
        SET Mensaje = CONCAT('La sucursal ', IFNULL(Sucursal, ''), ' no existe'), RETURN_VALUE = 1;
    ELSE
        SET Mensaje = '', RETURN_VALUE = 0;
    END IF;
END //

-- The supplier must have the article with at least the quantity to return: 0 = no error, else 1.
CREATE OR REPLACE PROCEDURE t_Costeo_Valida_DP_Articulo(IN Articulo int, IN Proveedor int, IN Cantidad float, OUT Mensaje varchar(100), OUT RETURN_VALUE int)
BEGIN
    DECLARE e float DEFAULT NULL;
    DECLARE n int;
    SELECT COUNT(*), MAX(P.existencia) INTO n, e FROM t_articulo_proveedor P WHERE P.articulo = Articulo AND P.proveedor = Proveedor;
    IF n = 0 THEN
        SET Mensaje = CONCAT('El articulo ', IFNULL(Articulo, ''), ' no es del proveedor ', IFNULL(Proveedor, '')), RETURN_VALUE = 1;
    ELSEIF IFNULL(Cantidad, 0) > IFNULL(e, 0) THEN
        SET Mensaje = CONCAT('Cantidad mayor a la existencia del proveedor (', IFNULL(e, 0), ')'), RETURN_VALUE = 1;
    ELSE
        SET Mensaje = '', RETURN_VALUE = 0;
    END IF;
END //

DELIMITER ;
