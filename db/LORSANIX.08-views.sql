-- LORSANIX database, views: defined from the columns the code reads from them and the filters it passes.
-- Each f* function takes the date range (and, for the movement functions, a base date) that the code passes
-- as FormateaFecha/FormateaFechaHora values; its result has the columns of its v* twin.

CREATE VIEW dbo.vInventarioDisponibleTotal AS
SELECT C.IDBodega, C.IDCompania, C.IDProducto, SUM(ISNULL(C.Cantidad, 0)) AS Inventario,
  ISNULL((SELECT SUM(ISNULL(DS.CantidadAsignada, 0) - ISNULL(DS.CantidadSurtida, 0)) FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
          WHERE DocS.IDBodega = C.IDBodega AND DS.IDCompania = C.IDCompania AND DS.IDProducto = C.IDProducto AND DS.IDMotivoCancelacion IS NULL), 0) AS Asignado,
  SUM(ISNULL(C.Cantidad, 0)) - ISNULL((SELECT SUM(ISNULL(DS.CantidadAsignada, 0) - ISNULL(DS.CantidadSurtida, 0)) FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
          WHERE DocS.IDBodega = C.IDBodega AND DS.IDCompania = C.IDCompania AND DS.IDProducto = C.IDProducto AND DS.IDMotivoCancelacion IS NULL), 0) AS Disponible
FROM Conjunto AS C
WHERE 1 = 1
GROUP BY C.IDBodega, C.IDCompania, C.IDProducto
GO
CREATE VIEW dbo.vInventarioDisponibleEnUbicacion AS
SELECT C.IDBodega, C.IDCompania, C.IDProducto, SUM(ISNULL(C.Cantidad, 0)) AS Inventario,
  ISNULL((SELECT SUM(ISNULL(DS.CantidadAsignada, 0) - ISNULL(DS.CantidadSurtida, 0)) FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
          WHERE DocS.IDBodega = C.IDBodega AND DS.IDCompania = C.IDCompania AND DS.IDProducto = C.IDProducto AND DS.IDMotivoCancelacion IS NULL), 0) AS Asignado,
  SUM(ISNULL(C.Cantidad, 0)) - ISNULL((SELECT SUM(ISNULL(DS.CantidadAsignada, 0) - ISNULL(DS.CantidadSurtida, 0)) FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
          WHERE DocS.IDBodega = C.IDBodega AND DS.IDCompania = C.IDCompania AND DS.IDProducto = C.IDProducto AND DS.IDMotivoCancelacion IS NULL), 0) AS Disponible
FROM Conjunto AS C
WHERE ISNULL(C.IDUbicacion, 0) <> 0
GROUP BY C.IDBodega, C.IDCompania, C.IDProducto
GO
CREATE VIEW dbo.vInventarioDisponibleSinUbicacion AS
SELECT C.IDBodega, C.IDCompania, C.IDProducto, SUM(ISNULL(C.Cantidad, 0)) AS Inventario,
  ISNULL((SELECT SUM(ISNULL(DS.CantidadAsignada, 0) - ISNULL(DS.CantidadSurtida, 0)) FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
          WHERE DocS.IDBodega = C.IDBodega AND DS.IDCompania = C.IDCompania AND DS.IDProducto = C.IDProducto AND DS.IDMotivoCancelacion IS NULL), 0) AS Asignado,
  SUM(ISNULL(C.Cantidad, 0)) - ISNULL((SELECT SUM(ISNULL(DS.CantidadAsignada, 0) - ISNULL(DS.CantidadSurtida, 0)) FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
          WHERE DocS.IDBodega = C.IDBodega AND DS.IDCompania = C.IDCompania AND DS.IDProducto = C.IDProducto AND DS.IDMotivoCancelacion IS NULL), 0) AS Disponible
FROM Conjunto AS C
WHERE ISNULL(C.IDUbicacion, 0) = 0
GROUP BY C.IDBodega, C.IDCompania, C.IDProducto
GO
CREATE VIEW dbo.vInventarioBodegaCSUbicacion AS
SELECT C.IDBodega, C.IDProducto, C.IDCompania, C.IDEstadoCalidad, P.Nombre AS NombreP, EC.Nombre AS NombreEC,
  SUM(CASE WHEN ISNULL(C.IDUbicacion, 0) <> 0 THEN ISNULL(C.Cantidad, 0) ELSE 0 END) AS InventarioConUbicacion,
  SUM(CASE WHEN ISNULL(C.IDUbicacion, 0) = 0 THEN ISNULL(C.Cantidad, 0) ELSE 0 END) AS InventarioSinUbicacion,
  SUM(CASE WHEN ISNULL(C.IDUbicacion, 0) <> 0 AND CT.IDConjunto IS NOT NULL THEN ISNULL(C.Cantidad, 0) ELSE 0 END) AS AsignadoConUbicacion,
  SUM(CASE WHEN ISNULL(C.IDUbicacion, 0) = 0 AND CT.IDConjunto IS NOT NULL THEN ISNULL(C.Cantidad, 0) ELSE 0 END) AS AsignadoSinUbicacion,
  SUM(CASE WHEN ISNULL(C.IDUbicacion, 0) <> 0 AND CT.IDConjunto IS NULL THEN ISNULL(C.Cantidad, 0) ELSE 0 END) AS DisponibleConUbicacion,
  SUM(CASE WHEN ISNULL(C.IDUbicacion, 0) = 0 AND CT.IDConjunto IS NULL THEN ISNULL(C.Cantidad, 0) ELSE 0 END) AS DisponibleSinUbicacion
FROM Conjunto AS C INNER JOIN Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto
LEFT OUTER JOIN EstadoCalidad AS EC ON C.IDEstadoCalidad = EC.IDEstadoCalidad
LEFT OUTER JOIN ConjuntoTarea AS CT ON C.IDConjunto = CT.IDConjunto
GROUP BY C.IDBodega, C.IDProducto, C.IDCompania, C.IDEstadoCalidad, P.Nombre, EC.Nombre
GO
CREATE VIEW dbo.vDiferenciaAsignado AS
SELECT IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad, P.Nombre AS NombreProducto, EC.Nombre AS NombreEstadoCalidad,
  SUM(ISNULL(IB.Asignado, 0)) AS CantidadAsignado,
  ISNULL((SELECT SUM(ISNULL(DS.CantidadAsignada, 0) - ISNULL(DS.CantidadSurtida, 0)) FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
          WHERE DocS.IDBodega = IB.IDBodega AND DS.IDCompania = IB.IDCompania AND DS.IDProducto = IB.IDProducto AND DS.IDEstadoCalidad = IB.IDEstadoCalidad AND DS.IDMotivoCancelacion IS NULL), 0) AS CantidadDetalleSalida
FROM InventarioBodega AS IB INNER JOIN Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto
LEFT OUTER JOIN EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad
GROUP BY IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad, P.Nombre, EC.Nombre
HAVING SUM(ISNULL(IB.Asignado, 0)) <> ISNULL((SELECT SUM(ISNULL(DS.CantidadAsignada, 0) - ISNULL(DS.CantidadSurtida, 0)) FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
          WHERE DocS.IDBodega = IB.IDBodega AND DS.IDCompania = IB.IDCompania AND DS.IDProducto = IB.IDProducto AND DS.IDEstadoCalidad = IB.IDEstadoCalidad AND DS.IDMotivoCancelacion IS NULL), 0)
GO
CREATE VIEW dbo.vDiferenciaInventario AS
SELECT IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad, IB.IDTipoContenedor, P.Nombre AS NombreProducto, EC.Nombre AS NombreEstadoCalidad,
  SUM(ISNULL(IB.Inventario, 0)) AS CantidadInventario,
  ISNULL((SELECT SUM(ISNULL(C.Cantidad, 0)) FROM Conjunto AS C WHERE C.IDBodega = IB.IDBodega AND C.IDCompania = IB.IDCompania AND C.IDProducto = IB.IDProducto
          AND C.IDEstadoCalidad = IB.IDEstadoCalidad AND C.IDTipoContenedor = IB.IDTipoContenedor), 0) AS CantidadConjunto
FROM InventarioBodega AS IB INNER JOIN Producto AS P ON IB.IDCompania = P.IDCompania AND IB.IDProducto = P.IDProducto
LEFT OUTER JOIN EstadoCalidad AS EC ON IB.IDEstadoCalidad = EC.IDEstadoCalidad
GROUP BY IB.IDBodega, IB.IDCompania, IB.IDProducto, IB.IDEstadoCalidad, IB.IDTipoContenedor, P.Nombre, EC.Nombre
HAVING SUM(ISNULL(IB.Inventario, 0)) <> ISNULL((SELECT SUM(ISNULL(C.Cantidad, 0)) FROM Conjunto AS C WHERE C.IDBodega = IB.IDBodega AND C.IDCompania = IB.IDCompania AND C.IDProducto = IB.IDProducto
          AND C.IDEstadoCalidad = IB.IDEstadoCalidad AND C.IDTipoContenedor = IB.IDTipoContenedor), 0)
GO
CREATE VIEW dbo.vDiferenciaCierreEmbarque AS
SELECT DocS.IDBodega, DS.IDCompania, DS.IDProducto, DS.IDEstadoCalidad, P.Nombre AS NombreProducto, EC.Nombre AS NombreEstadoCalidad,
  SUM(ISNULL(DS.CantidadCargada, 0)) AS CantidadACerrar, SUM(ISNULL(DS.CantidadSurtida, 0) - ISNULL(DS.CantidadCargada, 0)) AS CantidadAEliminar
FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
LEFT OUTER JOIN EstadoCalidad AS EC ON DS.IDEstadoCalidad = EC.IDEstadoCalidad
WHERE ISNULL(DS.CantidadSurtida, 0) <> ISNULL(DS.CantidadCargada, 0)
GROUP BY DocS.IDBodega, DS.IDCompania, DS.IDProducto, DS.IDEstadoCalidad, P.Nombre, EC.Nombre
GO
CREATE VIEW dbo.vUbicacionProductoInventario AS
SELECT UPI.IDBodega, UPI.IDUbicacion, UPI.IDCompania, UPI.IDProducto, UPI.IDEstadoInventario, B.Nombre AS NombreBodega, Cia.Nombre AS NombreCompania,
  P.Nombre AS NombreProducto, EI.Nombre AS NombreEstadoInventario, UPI.LoteProveedor, UPI.LoteFabricante, UPI.FechaCaducidad,
  UPI.Cantidad AS CantidadCC, ISNULL(UPIS.Cantidad, 0) AS CantidadSis, UPI.FechaCaducidad AS FechaCaducidadCC, UPIS.FechaCaducidad AS FechaCaducidadSis
FROM UbicacionProductoInventario AS UPI INNER JOIN Bodega AS B ON UPI.IDBodega = B.IDBodega
INNER JOIN Compania AS Cia ON UPI.IDCompania = Cia.IDCompania
INNER JOIN Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto
LEFT OUTER JOIN EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario
LEFT OUTER JOIN UbicacionProductoInventarioSis AS UPIS ON UPI.IDBodega = UPIS.IDBodega AND UPI.IDUbicacion = UPIS.IDUbicacion AND UPI.IDCompania = UPIS.IDCompania AND UPI.IDProducto = UPIS.IDProducto
GO
CREATE VIEW dbo.vDiferenciaUbicacionProductoInventario AS
SELECT UPI.IDBodega, UPI.IDUbicacion, UPI.IDCompania, UPI.IDProducto, UPI.IDEstadoInventario, B.Nombre AS NombreBodega, Cia.Nombre AS NombreCompania,
  P.Nombre AS NombreProducto, EI.Nombre AS NombreEstadoInventario, UPI.LoteProveedor, UPI.LoteFabricante, UPI.FechaCaducidad,
  UPI.Cantidad AS CantidadCC, ISNULL(UPIS.Cantidad, 0) AS CantidadSis, ISNULL(UPIS.Cantidad, 0) AS CantidadInventario, ISNULL(UPI.Cantidad, 0) AS CantidadConjunto, UPI.FechaCaducidad AS FechaCaducidadCC, UPIS.FechaCaducidad AS FechaCaducidadSis
FROM UbicacionProductoInventario AS UPI INNER JOIN Bodega AS B ON UPI.IDBodega = B.IDBodega
INNER JOIN Compania AS Cia ON UPI.IDCompania = Cia.IDCompania
INNER JOIN Producto AS P ON UPI.IDCompania = P.IDCompania AND UPI.IDProducto = P.IDProducto
LEFT OUTER JOIN EstadoInventario AS EI ON UPI.IDEstadoInventario = EI.IDEstadoInventario
LEFT OUTER JOIN UbicacionProductoInventarioSis AS UPIS ON UPI.IDBodega = UPIS.IDBodega AND UPI.IDUbicacion = UPIS.IDUbicacion AND UPI.IDCompania = UPIS.IDCompania AND UPI.IDProducto = UPIS.IDProducto
WHERE ISNULL(UPI.Cantidad, 0) <> ISNULL(UPIS.Cantidad, 0)
GO
CREATE VIEW dbo.vHistUbicacionProductoInventario AS
SELECT H.IDBodega, B.Nombre AS NombreBodega, H.IDUbicacion, H.IDCompania, Cia.Nombre AS NombreCompania, H.IDProducto, P.Nombre AS NombreProducto,
  H.FechaHora, H.IDEstadoInventario, H.CantidadSis, H.CantidadCC, H.FechaCaducidadSis, H.FechaCaducidadCC
FROM (SELECT IDBodega, IDUbicacion, IDCompania, IDProducto, FechaHora, IDEstadoInventario, Cantidad AS CantidadSis, 0 AS CantidadCC,
  FechaCaducidad AS FechaCaducidadSis, NULL AS FechaCaducidadCC FROM HistUbicacionProductoInvSis
 UNION ALL
 SELECT IDBodega, IDUbicacion, IDCompania, IDProducto, FechaHora, IDEstadoInventario, 0, Cantidad, NULL, FechaCaducidad FROM HistUbicacionProductoInv) AS H
INNER JOIN Bodega AS B ON H.IDBodega = B.IDBodega
INNER JOIN Compania AS Cia ON H.IDCompania = Cia.IDCompania
INNER JOIN Producto AS P ON H.IDCompania = P.IDCompania AND H.IDProducto = P.IDProducto
GO
CREATE VIEW dbo.vTransDetalleIngresoAgrupadoDetalle AS
SELECT T.IDDocumentoIngreso, T.IDDetalleIngreso, T.IDTipoTransaccion, DocI.IDDestino, MIN(T.FechaHora) AS FechaHoraMin, MAX(T.FechaHora) AS FechaHoraMax
FROM TransDetalleIngreso AS T INNER JOIN DocumentoIngreso AS DocI ON T.IDDocumentoIngreso = DocI.IDDocumentoIngreso
 GROUP BY T.IDDocumentoIngreso, T.IDDetalleIngreso, T.IDTipoTransaccion, DocI.IDDestino
GO
CREATE VIEW dbo.vTransDetalleIngresoAgrupadoDetalleDI AS
SELECT T.IDDocumentoIngreso, T.IDDetalleIngreso, T.IDTipoTransaccion, DI.IDDestino, MIN(T.FechaHora) AS FechaHoraMin, MAX(T.FechaHora) AS FechaHoraMax
FROM TransDetalleIngreso AS T INNER JOIN DistribucionIngreso AS DI ON T.IDDocumentoIngreso = DI.IDDocumentoIngreso AND T.IDDetalleIngreso = DI.IDDetalleIngreso
 GROUP BY T.IDDocumentoIngreso, T.IDDetalleIngreso, T.IDTipoTransaccion, DI.IDDestino
GO
CREATE VIEW dbo.vDoctoIngresoAgrupadoDocto AS
SELECT DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre AS NombreOrigen, DocI.IDDestino AS IDDestino, D.Nombre AS NombreDestino,
  COUNT(*) AS Partidas, SUM(ISNULL(DetI.CantidadPedida, 0)) AS CantidadPedida, SUM(ISNULL(DetI.CantidadRecibida, 0)) AS CantidadRecibida,
  1 AS TotalDocumentos, CASE WHEN DocI.IDEstadoIngreso = 1 THEN 1 ELSE 0 END AS PorRecibir, CASE WHEN DocI.IDEstadoIngreso = 2 THEN 1 ELSE 0 END AS RecibidoParcial,
  CASE WHEN DocI.IDEstadoIngreso IN (3, 4) THEN 1 ELSE 0 END AS Recibido
FROM DocumentoIngreso AS DocI INNER JOIN DetalleIngreso AS DetI ON DocI.IDDocumentoIngreso = DetI.IDDocumentoIngreso
LEFT OUTER JOIN Origen AS O ON DocI.IDOrigen = O.IDOrigen
LEFT OUTER JOIN Destino AS D ON DocI.IDDestino = D.IDDestino
GROUP BY DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre, DocI.IDDestino, D.Nombre
GO
CREATE VIEW dbo.vDoctoIngresoAgrupadoOrigen AS
SELECT DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre AS NombreOrigen, DocI.IDDestino AS IDDestino, D.Nombre AS NombreDestino,
  COUNT(*) AS Partidas, SUM(ISNULL(DetI.CantidadPedida, 0)) AS CantidadPedida, SUM(ISNULL(DetI.CantidadRecibida, 0)) AS CantidadRecibida,
  1 AS TotalDocumentos, CASE WHEN DocI.IDEstadoIngreso = 1 THEN 1 ELSE 0 END AS PorRecibir, CASE WHEN DocI.IDEstadoIngreso = 2 THEN 1 ELSE 0 END AS RecibidoParcial,
  CASE WHEN DocI.IDEstadoIngreso IN (3, 4) THEN 1 ELSE 0 END AS Recibido
FROM DocumentoIngreso AS DocI INNER JOIN DetalleIngreso AS DetI ON DocI.IDDocumentoIngreso = DetI.IDDocumentoIngreso
LEFT OUTER JOIN Origen AS O ON DocI.IDOrigen = O.IDOrigen
LEFT OUTER JOIN Destino AS D ON DocI.IDDestino = D.IDDestino
GROUP BY DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre, DocI.IDDestino, D.Nombre
GO
CREATE VIEW dbo.vDoctoIngresoAgrupadoDestino AS
SELECT DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre AS NombreOrigen, DocI.IDDestino AS IDDestino, D.Nombre AS NombreDestino,
  COUNT(*) AS Partidas, SUM(ISNULL(DetI.CantidadPedida, 0)) AS CantidadPedida, SUM(ISNULL(DetI.CantidadRecibida, 0)) AS CantidadRecibida,
  1 AS TotalDocumentos, CASE WHEN DocI.IDEstadoIngreso = 1 THEN 1 ELSE 0 END AS PorRecibir, CASE WHEN DocI.IDEstadoIngreso = 2 THEN 1 ELSE 0 END AS RecibidoParcial,
  CASE WHEN DocI.IDEstadoIngreso IN (3, 4) THEN 1 ELSE 0 END AS Recibido
FROM DocumentoIngreso AS DocI INNER JOIN DetalleIngreso AS DetI ON DocI.IDDocumentoIngreso = DetI.IDDocumentoIngreso
LEFT OUTER JOIN Origen AS O ON DocI.IDOrigen = O.IDOrigen
LEFT OUTER JOIN Destino AS D ON DocI.IDDestino = D.IDDestino
GROUP BY DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre, DocI.IDDestino, D.Nombre
GO
CREATE VIEW dbo.vDoctoIngresoAgrupadoDoctoDI AS
SELECT DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDDestino AS IDDestino, D.Nombre AS NombreDestino,
  COUNT(*) AS Partidas, SUM(ISNULL(DI.CantidadPedida, 0)) AS CantidadPedida, SUM(ISNULL(DI.CantidadRecibida, 0)) AS CantidadRecibida,
  1 AS TotalDocumentos, CASE WHEN DocI.IDEstadoIngreso = 1 THEN 1 ELSE 0 END AS PorRecibir, CASE WHEN DocI.IDEstadoIngreso = 2 THEN 1 ELSE 0 END AS RecibidoParcial,
  CASE WHEN DocI.IDEstadoIngreso IN (3, 4) THEN 1 ELSE 0 END AS Recibido
FROM DocumentoIngreso AS DocI INNER JOIN DistribucionIngreso AS DI ON DocI.IDDocumentoIngreso = DI.IDDocumentoIngreso
LEFT OUTER JOIN Origen AS O ON DocI.IDOrigen = O.IDOrigen
LEFT OUTER JOIN Destino AS D ON DI.IDDestino = D.IDDestino
GROUP BY DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre
GO
CREATE VIEW dbo.vDoctoIngresoAgrupadoDestinoDI AS
SELECT DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre AS NombreOrigen, DI.IDDestino AS IDDestino, D.Nombre AS NombreDestino,
  COUNT(*) AS Partidas, SUM(ISNULL(DI.CantidadPedida, 0)) AS CantidadPedida, SUM(ISNULL(DI.CantidadRecibida, 0)) AS CantidadRecibida,
  1 AS TotalDocumentos, CASE WHEN DocI.IDEstadoIngreso = 1 THEN 1 ELSE 0 END AS PorRecibir, CASE WHEN DocI.IDEstadoIngreso = 2 THEN 1 ELSE 0 END AS RecibidoParcial,
  CASE WHEN DocI.IDEstadoIngreso IN (3, 4) THEN 1 ELSE 0 END AS Recibido
FROM DocumentoIngreso AS DocI INNER JOIN DistribucionIngreso AS DI ON DocI.IDDocumentoIngreso = DI.IDDocumentoIngreso
LEFT OUTER JOIN Origen AS O ON DocI.IDOrigen = O.IDOrigen
LEFT OUTER JOIN Destino AS D ON DI.IDDestino = D.IDDestino
GROUP BY DocI.IDBodega, DocI.IDCompania, DocI.IDDocumentoIngreso, DocI.DocumentoReferencia, DocI.DocumentoAlternativo, DocI.FechaDocumento,
  DocI.IDTipoIngreso, DocI.IDEstadoIngreso, DocI.IDOrigen, O.Nombre, DI.IDDestino, D.Nombre
GO
CREATE VIEW dbo.vDoctoMovtoInternoAgrupadoDocto AS
SELECT DMI.IDDocumentoMovimientoInterno, DMI.FechaDocumento, DMI.IDBodega, DMI.IDCompania, DMI.IDMotivoAjuste, DMI.IDMotivoControlCalidad,
  DMI.DocumentoReferencia, HTC.IDProducto, HTC.IDUsuario, HTC.IDTipoTransaccion, P.Nombre AS NombreProducto, P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta,
  SUM(ISNULL(HTC.Cantidad, 0)) AS Cantidad, MIN(HTC.FechaHora) AS FechaHora
FROM DocumentoMovimientoInterno AS DMI INNER JOIN HistTransConjunto AS HTC ON DMI.IDDocumentoMovimientoInterno = HTC.IDDocumentoMovimientoInterno
INNER JOIN Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto
GROUP BY DMI.IDDocumentoMovimientoInterno, DMI.FechaDocumento, DMI.IDBodega, DMI.IDCompania, DMI.IDMotivoAjuste, DMI.IDMotivoControlCalidad,
  DMI.DocumentoReferencia, HTC.IDProducto, HTC.IDUsuario, HTC.IDTipoTransaccion, P.Nombre, P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta
GO
CREATE VIEW dbo.vHistTransConjuntoAgrupadoDetalle AS
SELECT HTC.IDDocumentoSalida, HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDTipoTransaccion,
  SUM(ISNULL(HTC.Cantidad, 0)) AS Cantidad, MIN(HTC.FechaHora) AS FechaHoraMin, MAX(HTC.FechaHora) AS FechaHoraMax
FROM HistTransConjunto AS HTC
GROUP BY HTC.IDDocumentoSalida, HTC.IDDetalleSalida, HTC.IDSubDetalleSalida, HTC.IDDocumentoIngreso, HTC.IDDetalleIngreso, HTC.IDTipoTransaccion
GO
CREATE VIEW dbo.vRequerido AS
SELECT DocS.IDBodega, DS.IDCompania, DS.IDProducto, DocS.FechaDocumento AS FechaHora, B.Nombre AS NombreBodega, P.Nombre AS NombreProducto,
  DS.CantidadRequerida AS Cantidad, ISNULL((SELECT SUM(ISNULL(DetI.CantidadPedida, 0) - ISNULL(DetI.CantidadRecibida, 0)) FROM DetalleIngreso AS DetI INNER JOIN DocumentoIngreso AS DocI ON DetI.IDDocumentoIngreso = DocI.IDDocumentoIngreso
   WHERE DocI.IDBodega = DocS.IDBodega AND DetI.IDCompania = DS.IDCompania AND DetI.IDProducto = DS.IDProducto AND ISNULL(DetI.CantidadPedida, 0) > ISNULL(DetI.CantidadRecibida, 0)), 0) AS CantidadPorRecibir,
  P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta, DocS.IDOrigen, DocS.IDDestino
FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
INNER JOIN Bodega AS B ON DocS.IDBodega = B.IDBodega
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE ISNULL(DS.CantidadRequerida, 0) <> 0
GO
CREATE VIEW dbo.vSurtido AS
SELECT DocS.IDBodega, DS.IDCompania, DS.IDProducto, DocS.FechaDocumento AS FechaHora, B.Nombre AS NombreBodega, P.Nombre AS NombreProducto,
  DS.CantidadSurtida AS Cantidad, ISNULL((SELECT SUM(ISNULL(DetI.CantidadPedida, 0) - ISNULL(DetI.CantidadRecibida, 0)) FROM DetalleIngreso AS DetI INNER JOIN DocumentoIngreso AS DocI ON DetI.IDDocumentoIngreso = DocI.IDDocumentoIngreso
   WHERE DocI.IDBodega = DocS.IDBodega AND DetI.IDCompania = DS.IDCompania AND DetI.IDProducto = DS.IDProducto AND ISNULL(DetI.CantidadPedida, 0) > ISNULL(DetI.CantidadRecibida, 0)), 0) AS CantidadPorRecibir,
  P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta, DocS.IDOrigen, DocS.IDDestino
FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
INNER JOIN Bodega AS B ON DocS.IDBodega = B.IDBodega
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE ISNULL(DS.CantidadSurtida, 0) <> 0
GO
CREATE VIEW dbo.vConsumo AS
SELECT DocS.IDBodega, DS.IDCompania, DS.IDProducto, DocS.FechaDocumento AS FechaHora, B.Nombre AS NombreBodega, P.Nombre AS NombreProducto,
  DS.CantidadCargada AS Cantidad, ISNULL((SELECT SUM(ISNULL(DetI.CantidadPedida, 0) - ISNULL(DetI.CantidadRecibida, 0)) FROM DetalleIngreso AS DetI INNER JOIN DocumentoIngreso AS DocI ON DetI.IDDocumentoIngreso = DocI.IDDocumentoIngreso
   WHERE DocI.IDBodega = DocS.IDBodega AND DetI.IDCompania = DS.IDCompania AND DetI.IDProducto = DS.IDProducto AND ISNULL(DetI.CantidadPedida, 0) > ISNULL(DetI.CantidadRecibida, 0)), 0) AS CantidadPorRecibir,
  P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta, DocS.IDOrigen, DocS.IDDestino
FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
INNER JOIN Bodega AS B ON DocS.IDBodega = B.IDBodega
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE ISNULL(DS.CantidadCargada, 0) <> 0
GO
CREATE VIEW dbo.vAjuste AS
SELECT HTC.IDBodega, HTC.IDCompania, HTC.IDProducto, HTC.FechaHora, B.Nombre AS NombreBodega, P.Nombre AS NombreProducto,
  HTC.Cantidad, ISNULL((SELECT SUM(ISNULL(DetI.CantidadPedida, 0) - ISNULL(DetI.CantidadRecibida, 0)) FROM DetalleIngreso AS DetI INNER JOIN DocumentoIngreso AS DocI ON DetI.IDDocumentoIngreso = DocI.IDDocumentoIngreso
   WHERE DocI.IDBodega = HTC.IDBodega AND DetI.IDCompania = HTC.IDCompania AND DetI.IDProducto = HTC.IDProducto AND ISNULL(DetI.CantidadPedida, 0) > ISNULL(DetI.CantidadRecibida, 0)), 0) AS CantidadPorRecibir,
  P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta, DocI.IDOrigen, HTC.IDDestino
FROM HistTransConjunto AS HTC INNER JOIN Bodega AS B ON HTC.IDBodega = B.IDBodega
INNER JOIN Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto
LEFT OUTER JOIN DocumentoIngreso AS DocI ON HTC.IDDocumentoIngreso = DocI.IDDocumentoIngreso
WHERE HTC.IDTipoTransaccion IN (8, 9, 10)
GO
CREATE VIEW dbo.vProductoMasRequeridoInventarioTotal AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vRequerido AS M LEFT OUTER JOIN vInventarioDisponibleTotal AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasRequeridoInventarioSinUbicacion AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vRequerido AS M LEFT OUTER JOIN vInventarioDisponibleSinUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasRequeridoInventarioEnUbicacion AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vRequerido AS M LEFT OUTER JOIN vInventarioDisponibleEnUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasSurtidoInventarioTotal AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vSurtido AS M LEFT OUTER JOIN vInventarioDisponibleTotal AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasSurtidoInventarioSinUbicacion AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vSurtido AS M LEFT OUTER JOIN vInventarioDisponibleSinUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasSurtidoInventarioEnUbicacion AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vSurtido AS M LEFT OUTER JOIN vInventarioDisponibleEnUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasConsumoInventarioTotal AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vConsumo AS M LEFT OUTER JOIN vInventarioDisponibleTotal AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasConsumoInventarioSinUbicacion AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vConsumo AS M LEFT OUTER JOIN vInventarioDisponibleSinUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasConsumoInventarioEnUbicacion AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vConsumo AS M LEFT OUTER JOIN vInventarioDisponibleEnUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasAjusteInventarioTotal AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vAjuste AS M LEFT OUTER JOIN vInventarioDisponibleTotal AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasAjusteInventarioSinUbicacion AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vAjuste AS M LEFT OUTER JOIN vInventarioDisponibleSinUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vProductoMasAjusteInventarioEnUbicacion AS
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM vAjuste AS M LEFT OUTER JOIN vInventarioDisponibleEnUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
GO
CREATE VIEW dbo.vDoctosXEmbarcarConAsignacion AS
SELECT DocS.IDDocumentoSalida, DocS.IDDestino, DocS.IDBodega, DocS.IDCompania, DocS.IDTipoSalida, DocS.DocumentoReferencia, DocS.DocumentoAlternativo,
  DocS.FechaDocumento, DocS.FechaInicio, DocS.FechaFin, DocS.FechaCaducidad, DocS.IDOrigen, DocS.IDProducto, DocS.IDTipoBackOrder, DocS.IDPrioridad,
  D.IDPrioridad AS IDPrioridadDestino, ISNULL(DocS.IDPrioridad, 0) + ISNULL(D.IDPrioridad, 0) AS PrioridadTotal, D.IDZona, Z.Nombre AS NombreZona,
  TS.Nombre AS NombreTipoSalida, D.Nombre AS NombreDestino, DocS.Observacion, DocS.Nota1, DocS.Nota2, CS.ArmaEmbarqueAutomatico,
  
  SUM(ISNULL(DS.CantidadRequerida, 0)) AS Cantidad, SUM(ISNULL(DS.CantidadAsignada, 0)) AS Asignado,
  SUM(ISNULL(DS.CantidadAsignada, 0) * ISNULL(P.Peso, 0)) AS Peso, SUM(ISNULL(DS.CantidadAsignada, 0) * ISNULL(P.Volumen, 0)) AS Volumen
FROM DocumentoSalida AS DocS INNER JOIN DetalleSalida AS DS ON DocS.IDDocumentoSalida = DS.IDDocumentoSalida
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
LEFT OUTER JOIN Destino AS D ON DocS.IDDestino = D.IDDestino
LEFT OUTER JOIN Zona AS Z ON D.IDZona = Z.IDZona
LEFT OUTER JOIN TipoSalida AS TS ON DocS.IDTipoSalida = TS.IDTipoSalida
LEFT OUTER JOIN ConfiguracionSurtido AS CS ON DocS.IDBodega = CS.IDBodega AND DocS.IDCompania = CS.IDCompania AND DocS.IDTipoSalida = CS.IDTipoSalida
WHERE DS.IDMotivoCancelacion IS NULL AND ISNULL(DS.IDEmbarque, '') = '' AND ISNULL(DS.CantidadAsignada, 0) > 0
GROUP BY DocS.IDDocumentoSalida, DocS.IDDestino, DocS.IDBodega, DocS.IDCompania, DocS.IDTipoSalida, DocS.DocumentoReferencia, DocS.DocumentoAlternativo,
  DocS.FechaDocumento, DocS.FechaInicio, DocS.FechaFin, DocS.FechaCaducidad, DocS.IDOrigen, DocS.IDProducto, DocS.IDTipoBackOrder, DocS.IDPrioridad,
  D.IDPrioridad, D.IDZona, Z.Nombre, TS.Nombre, D.Nombre, DocS.Observacion, DocS.Nota1, DocS.Nota2, CS.ArmaEmbarqueAutomatico
GO
CREATE VIEW dbo.vDetallesXEmbarcarConAsignacion AS
SELECT DS.IDDocumentoSalida, DS.IDDetalleSalida, DS.IDSubDetalleSalida, DS.IDCompania, DS.IDProducto, P.Nombre AS NombreProducto, DS.IDTipoContenedor,
  DS.Lote, DS.IDTipoLote, DS.UnidadXCaja, DS.CajaXConjunto, DS.IDMotivoCancelacion, DS.IDEstadoCalidad, DS.IDEstadoAsignacion, DS.IDEstadoSurtido,
  DS.IDEstadoEmpaque, DS.IDEstadoCarga, DS.IDProcedencia, DS.IDEmbarque, DS.IDDetalleEmbarque, DS.SecuenciaCarga, ISNULL(DS.CantidadAsignada, 0) AS Cantidad, DS.CantidadXPresurtir,
  ISNULL(DS.CantidadAsignada, 0) * ISNULL(P.Peso, 0) AS Peso, ISNULL(DS.CantidadAsignada, 0) * ISNULL(P.Volumen, 0) AS Volumen
FROM DetalleSalida AS DS INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE DS.IDMotivoCancelacion IS NULL AND ISNULL(DS.IDEmbarque, '') = '' AND ISNULL(DS.CantidadAsignada, 0) > 0
GO
CREATE VIEW dbo.vDoctosEnEmbarqueConAsignacion AS
SELECT DocS.IDDocumentoSalida, DocS.IDDestino, DocS.IDBodega, DocS.IDCompania, DocS.IDTipoSalida, DocS.DocumentoReferencia, DocS.DocumentoAlternativo,
  DocS.FechaDocumento, DocS.FechaInicio, DocS.FechaFin, DocS.FechaCaducidad, DocS.IDOrigen, DocS.IDProducto, DocS.IDTipoBackOrder, DocS.IDPrioridad,
  D.IDPrioridad AS IDPrioridadDestino, ISNULL(DocS.IDPrioridad, 0) + ISNULL(D.IDPrioridad, 0) AS PrioridadTotal, D.IDZona, Z.Nombre AS NombreZona,
  TS.Nombre AS NombreTipoSalida, D.Nombre AS NombreDestino, DocS.Observacion, DocS.Nota1, DocS.Nota2, CS.ArmaEmbarqueAutomatico,
  DS.IDEmbarque, DS.IDDetalleEmbarque,
  SUM(ISNULL(DS.CantidadRequerida, 0)) AS Cantidad, SUM(ISNULL(DS.CantidadAsignada, 0)) AS Asignado,
  SUM(ISNULL(DS.CantidadAsignada, 0) * ISNULL(P.Peso, 0)) AS Peso, SUM(ISNULL(DS.CantidadAsignada, 0) * ISNULL(P.Volumen, 0)) AS Volumen
FROM DocumentoSalida AS DocS INNER JOIN DetalleSalida AS DS ON DocS.IDDocumentoSalida = DS.IDDocumentoSalida
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
LEFT OUTER JOIN Destino AS D ON DocS.IDDestino = D.IDDestino
LEFT OUTER JOIN Zona AS Z ON D.IDZona = Z.IDZona
LEFT OUTER JOIN TipoSalida AS TS ON DocS.IDTipoSalida = TS.IDTipoSalida
LEFT OUTER JOIN ConfiguracionSurtido AS CS ON DocS.IDBodega = CS.IDBodega AND DocS.IDCompania = CS.IDCompania AND DocS.IDTipoSalida = CS.IDTipoSalida
WHERE DS.IDMotivoCancelacion IS NULL AND ISNULL(DS.IDEmbarque, '') <> '' AND ISNULL(DS.CantidadAsignada, 0) > 0
GROUP BY DocS.IDDocumentoSalida, DocS.IDDestino, DocS.IDBodega, DocS.IDCompania, DocS.IDTipoSalida, DocS.DocumentoReferencia, DocS.DocumentoAlternativo,
  DocS.FechaDocumento, DocS.FechaInicio, DocS.FechaFin, DocS.FechaCaducidad, DocS.IDOrigen, DocS.IDProducto, DocS.IDTipoBackOrder, DocS.IDPrioridad,
  D.IDPrioridad, D.IDZona, Z.Nombre, TS.Nombre, D.Nombre, DocS.Observacion, DocS.Nota1, DocS.Nota2, CS.ArmaEmbarqueAutomatico, DS.IDEmbarque, DS.IDDetalleEmbarque
GO
CREATE VIEW dbo.vDetallesEnEmbarqueConAsignacion AS
SELECT DS.IDDocumentoSalida, DS.IDDetalleSalida, DS.IDSubDetalleSalida, DS.IDCompania, DS.IDProducto, P.Nombre AS NombreProducto, DS.IDTipoContenedor,
  DS.Lote, DS.IDTipoLote, DS.UnidadXCaja, DS.CajaXConjunto, DS.IDMotivoCancelacion, DS.IDEstadoCalidad, DS.IDEstadoAsignacion, DS.IDEstadoSurtido,
  DS.IDEstadoEmpaque, DS.IDEstadoCarga, DS.IDProcedencia, DS.IDEmbarque, DS.IDDetalleEmbarque, DS.SecuenciaCarga, ISNULL(DS.CantidadAsignada, 0) AS Cantidad, DS.CantidadXPresurtir,
  ISNULL(DS.CantidadAsignada, 0) * ISNULL(P.Peso, 0) AS Peso, ISNULL(DS.CantidadAsignada, 0) * ISNULL(P.Volumen, 0) AS Volumen
FROM DetalleSalida AS DS INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE DS.IDMotivoCancelacion IS NULL AND ISNULL(DS.IDEmbarque, '') <> '' AND ISNULL(DS.CantidadAsignada, 0) > 0
GO
CREATE VIEW dbo.vDoctosXEmbarcarSinAsignacion AS
SELECT DocS.IDDocumentoSalida, DocS.IDDestino, DocS.IDBodega, DocS.IDCompania, DocS.IDTipoSalida, DocS.DocumentoReferencia, DocS.DocumentoAlternativo,
  DocS.FechaDocumento, DocS.FechaInicio, DocS.FechaFin, DocS.FechaCaducidad, DocS.IDOrigen, DocS.IDProducto, DocS.IDTipoBackOrder, DocS.IDPrioridad,
  D.IDPrioridad AS IDPrioridadDestino, ISNULL(DocS.IDPrioridad, 0) + ISNULL(D.IDPrioridad, 0) AS PrioridadTotal, D.IDZona, Z.Nombre AS NombreZona,
  TS.Nombre AS NombreTipoSalida, D.Nombre AS NombreDestino, DocS.Observacion, DocS.Nota1, DocS.Nota2, CS.ArmaEmbarqueAutomatico,
  
  SUM(ISNULL(DS.CantidadRequerida, 0)) AS Cantidad, SUM(ISNULL(DS.CantidadAsignada, 0)) AS Asignado,
  SUM(ISNULL(DS.CantidadRequerida, 0) * ISNULL(P.Peso, 0)) AS Peso, SUM(ISNULL(DS.CantidadRequerida, 0) * ISNULL(P.Volumen, 0)) AS Volumen
FROM DocumentoSalida AS DocS INNER JOIN DetalleSalida AS DS ON DocS.IDDocumentoSalida = DS.IDDocumentoSalida
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
LEFT OUTER JOIN Destino AS D ON DocS.IDDestino = D.IDDestino
LEFT OUTER JOIN Zona AS Z ON D.IDZona = Z.IDZona
LEFT OUTER JOIN TipoSalida AS TS ON DocS.IDTipoSalida = TS.IDTipoSalida
LEFT OUTER JOIN ConfiguracionSurtido AS CS ON DocS.IDBodega = CS.IDBodega AND DocS.IDCompania = CS.IDCompania AND DocS.IDTipoSalida = CS.IDTipoSalida
WHERE DS.IDMotivoCancelacion IS NULL AND ISNULL(DS.IDEmbarque, '') = ''
GROUP BY DocS.IDDocumentoSalida, DocS.IDDestino, DocS.IDBodega, DocS.IDCompania, DocS.IDTipoSalida, DocS.DocumentoReferencia, DocS.DocumentoAlternativo,
  DocS.FechaDocumento, DocS.FechaInicio, DocS.FechaFin, DocS.FechaCaducidad, DocS.IDOrigen, DocS.IDProducto, DocS.IDTipoBackOrder, DocS.IDPrioridad,
  D.IDPrioridad, D.IDZona, Z.Nombre, TS.Nombre, D.Nombre, DocS.Observacion, DocS.Nota1, DocS.Nota2, CS.ArmaEmbarqueAutomatico
GO
CREATE VIEW dbo.vDetallesXEmbarcarSinAsignacion AS
SELECT DS.IDDocumentoSalida, DS.IDDetalleSalida, DS.IDSubDetalleSalida, DS.IDCompania, DS.IDProducto, P.Nombre AS NombreProducto, DS.IDTipoContenedor,
  DS.Lote, DS.IDTipoLote, DS.UnidadXCaja, DS.CajaXConjunto, DS.IDMotivoCancelacion, DS.IDEstadoCalidad, DS.IDEstadoAsignacion, DS.IDEstadoSurtido,
  DS.IDEstadoEmpaque, DS.IDEstadoCarga, DS.IDProcedencia, DS.IDEmbarque, DS.IDDetalleEmbarque, DS.SecuenciaCarga, ISNULL(DS.CantidadRequerida, 0) AS Cantidad, DS.CantidadXPresurtir,
  ISNULL(DS.CantidadRequerida, 0) * ISNULL(P.Peso, 0) AS Peso, ISNULL(DS.CantidadRequerida, 0) * ISNULL(P.Volumen, 0) AS Volumen
FROM DetalleSalida AS DS INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE DS.IDMotivoCancelacion IS NULL AND ISNULL(DS.IDEmbarque, '') = ''
GO
CREATE VIEW dbo.vDoctosEnEmbarqueSinAsignacion AS
SELECT DocS.IDDocumentoSalida, DocS.IDDestino, DocS.IDBodega, DocS.IDCompania, DocS.IDTipoSalida, DocS.DocumentoReferencia, DocS.DocumentoAlternativo,
  DocS.FechaDocumento, DocS.FechaInicio, DocS.FechaFin, DocS.FechaCaducidad, DocS.IDOrigen, DocS.IDProducto, DocS.IDTipoBackOrder, DocS.IDPrioridad,
  D.IDPrioridad AS IDPrioridadDestino, ISNULL(DocS.IDPrioridad, 0) + ISNULL(D.IDPrioridad, 0) AS PrioridadTotal, D.IDZona, Z.Nombre AS NombreZona,
  TS.Nombre AS NombreTipoSalida, D.Nombre AS NombreDestino, DocS.Observacion, DocS.Nota1, DocS.Nota2, CS.ArmaEmbarqueAutomatico,
  DS.IDEmbarque, DS.IDDetalleEmbarque,
  SUM(ISNULL(DS.CantidadRequerida, 0)) AS Cantidad, SUM(ISNULL(DS.CantidadAsignada, 0)) AS Asignado,
  SUM(ISNULL(DS.CantidadRequerida, 0) * ISNULL(P.Peso, 0)) AS Peso, SUM(ISNULL(DS.CantidadRequerida, 0) * ISNULL(P.Volumen, 0)) AS Volumen
FROM DocumentoSalida AS DocS INNER JOIN DetalleSalida AS DS ON DocS.IDDocumentoSalida = DS.IDDocumentoSalida
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
LEFT OUTER JOIN Destino AS D ON DocS.IDDestino = D.IDDestino
LEFT OUTER JOIN Zona AS Z ON D.IDZona = Z.IDZona
LEFT OUTER JOIN TipoSalida AS TS ON DocS.IDTipoSalida = TS.IDTipoSalida
LEFT OUTER JOIN ConfiguracionSurtido AS CS ON DocS.IDBodega = CS.IDBodega AND DocS.IDCompania = CS.IDCompania AND DocS.IDTipoSalida = CS.IDTipoSalida
WHERE DS.IDMotivoCancelacion IS NULL AND ISNULL(DS.IDEmbarque, '') <> ''
GROUP BY DocS.IDDocumentoSalida, DocS.IDDestino, DocS.IDBodega, DocS.IDCompania, DocS.IDTipoSalida, DocS.DocumentoReferencia, DocS.DocumentoAlternativo,
  DocS.FechaDocumento, DocS.FechaInicio, DocS.FechaFin, DocS.FechaCaducidad, DocS.IDOrigen, DocS.IDProducto, DocS.IDTipoBackOrder, DocS.IDPrioridad,
  D.IDPrioridad, D.IDZona, Z.Nombre, TS.Nombre, D.Nombre, DocS.Observacion, DocS.Nota1, DocS.Nota2, CS.ArmaEmbarqueAutomatico, DS.IDEmbarque, DS.IDDetalleEmbarque
GO
CREATE VIEW dbo.vDetallesEnEmbarqueSinAsignacion AS
SELECT DS.IDDocumentoSalida, DS.IDDetalleSalida, DS.IDSubDetalleSalida, DS.IDCompania, DS.IDProducto, P.Nombre AS NombreProducto, DS.IDTipoContenedor,
  DS.Lote, DS.IDTipoLote, DS.UnidadXCaja, DS.CajaXConjunto, DS.IDMotivoCancelacion, DS.IDEstadoCalidad, DS.IDEstadoAsignacion, DS.IDEstadoSurtido,
  DS.IDEstadoEmpaque, DS.IDEstadoCarga, DS.IDProcedencia, DS.IDEmbarque, DS.IDDetalleEmbarque, DS.SecuenciaCarga, ISNULL(DS.CantidadRequerida, 0) AS Cantidad, DS.CantidadXPresurtir,
  ISNULL(DS.CantidadRequerida, 0) * ISNULL(P.Peso, 0) AS Peso, ISNULL(DS.CantidadRequerida, 0) * ISNULL(P.Volumen, 0) AS Volumen
FROM DetalleSalida AS DS INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE DS.IDMotivoCancelacion IS NULL AND ISNULL(DS.IDEmbarque, '') <> ''
GO
