-- LORSANIX database, table-valued functions: defined from the columns the code reads from them and the filters it passes.
-- Each f* function takes the date range (and, for the movement functions, a base date) that the code passes
-- as FormateaFecha/FormateaFechaHora values; its result has the columns of its v* twin.

CREATE FUNCTION dbo.fHistUbicacionProductoInventario(@FechaInicial datetime, @FechaFinal datetime)
RETURNS TABLE AS RETURN (
SELECT V.* FROM vHistUbicacionProductoInventario AS V
WHERE V.FechaHora >= @FechaInicial AND V.FechaHora < DATEADD(DAY, 1, @FechaFinal)
)
GO
CREATE FUNCTION dbo.fTransDetalleIngresoAgrupadoDetalle(@FechaInicial datetime, @FechaFinal datetime)
RETURNS TABLE AS RETURN (
SELECT T.IDDocumentoIngreso, T.IDDetalleIngreso, T.IDTipoTransaccion, DocI.IDDestino, MIN(T.FechaHora) AS FechaHoraMin, MAX(T.FechaHora) AS FechaHoraMax
FROM TransDetalleIngreso AS T INNER JOIN DocumentoIngreso AS DocI ON T.IDDocumentoIngreso = DocI.IDDocumentoIngreso
WHERE T.FechaHora >= @FechaInicial AND T.FechaHora < DATEADD(DAY, 1, @FechaFinal)
 GROUP BY T.IDDocumentoIngreso, T.IDDetalleIngreso, T.IDTipoTransaccion, DocI.IDDestino
)
GO
CREATE FUNCTION dbo.fTransDetalleIngresoAgrupadoDetalleDI(@FechaInicial datetime, @FechaFinal datetime)
RETURNS TABLE AS RETURN (
SELECT T.IDDocumentoIngreso, T.IDDetalleIngreso, T.IDTipoTransaccion, DI.IDDestino, MIN(T.FechaHora) AS FechaHoraMin, MAX(T.FechaHora) AS FechaHoraMax
FROM TransDetalleIngreso AS T INNER JOIN DistribucionIngreso AS DI ON T.IDDocumentoIngreso = DI.IDDocumentoIngreso AND T.IDDetalleIngreso = DI.IDDetalleIngreso
WHERE T.FechaHora >= @FechaInicial AND T.FechaHora < DATEADD(DAY, 1, @FechaFinal)
 GROUP BY T.IDDocumentoIngreso, T.IDDetalleIngreso, T.IDTipoTransaccion, DI.IDDestino
)
GO
CREATE FUNCTION dbo.fTransDetalleIngresoAgrupadoDocto(@FechaInicial datetime, @FechaFinal datetime)
RETURNS TABLE AS RETURN (
SELECT T.IDDocumentoIngreso, MIN(T.FechaHora) AS FechaHoraMin, MAX(T.FechaHora) AS FechaHoraMax
FROM TransDetalleIngreso AS T
WHERE T.FechaHora >= @FechaInicial AND T.FechaHora < DATEADD(DAY, 1, @FechaFinal)
GROUP BY T.IDDocumentoIngreso
)
GO
CREATE FUNCTION dbo.fDoctoMovtoInternoAgrupadoDocto(@FechaInicial datetime, @FechaFinal datetime)
RETURNS TABLE AS RETURN (
SELECT DMI.IDDocumentoMovimientoInterno, DMI.FechaDocumento, DMI.IDBodega, DMI.IDCompania, DMI.IDMotivoAjuste, DMI.IDMotivoControlCalidad,
  DMI.DocumentoReferencia, HTC.IDProducto, HTC.IDUsuario, HTC.IDTipoTransaccion, P.Nombre AS NombreProducto, P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta,
  SUM(ISNULL(HTC.Cantidad, 0)) AS Cantidad, MIN(HTC.FechaHora) AS FechaHora
FROM DocumentoMovimientoInterno AS DMI INNER JOIN HistTransConjunto AS HTC ON DMI.IDDocumentoMovimientoInterno = HTC.IDDocumentoMovimientoInterno
INNER JOIN Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto
WHERE DMI.FechaDocumento >= @FechaInicial AND DMI.FechaDocumento < DATEADD(DAY, 1, @FechaFinal)
GROUP BY DMI.IDDocumentoMovimientoInterno, DMI.FechaDocumento, DMI.IDBodega, DMI.IDCompania, DMI.IDMotivoAjuste, DMI.IDMotivoControlCalidad,
  DMI.DocumentoReferencia, HTC.IDProducto, HTC.IDUsuario, HTC.IDTipoTransaccion, P.Nombre, P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta
)
GO
CREATE FUNCTION dbo.fRequerido(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT DocS.IDBodega, DS.IDCompania, DS.IDProducto, DocS.FechaDocumento AS FechaHora, B.Nombre AS NombreBodega, P.Nombre AS NombreProducto,
  DS.CantidadRequerida AS Cantidad, ISNULL((SELECT SUM(ISNULL(DetI.CantidadPedida, 0) - ISNULL(DetI.CantidadRecibida, 0)) FROM DetalleIngreso AS DetI INNER JOIN DocumentoIngreso AS DocI ON DetI.IDDocumentoIngreso = DocI.IDDocumentoIngreso
   WHERE DocI.IDBodega = DocS.IDBodega AND DetI.IDCompania = DS.IDCompania AND DetI.IDProducto = DS.IDProducto AND ISNULL(DetI.CantidadPedida, 0) > ISNULL(DetI.CantidadRecibida, 0)), 0) AS CantidadPorRecibir,
  P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta, DocS.IDOrigen, DocS.IDDestino
FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
INNER JOIN Bodega AS B ON DocS.IDBodega = B.IDBodega
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE ISNULL(DS.CantidadRequerida, 0) <> 0 AND DocS.FechaDocumento >= @FechaInicial AND DocS.FechaDocumento <= @FechaFinal
)
GO
CREATE FUNCTION dbo.fSurtido(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT DocS.IDBodega, DS.IDCompania, DS.IDProducto, DocS.FechaDocumento AS FechaHora, B.Nombre AS NombreBodega, P.Nombre AS NombreProducto,
  DS.CantidadSurtida AS Cantidad, ISNULL((SELECT SUM(ISNULL(DetI.CantidadPedida, 0) - ISNULL(DetI.CantidadRecibida, 0)) FROM DetalleIngreso AS DetI INNER JOIN DocumentoIngreso AS DocI ON DetI.IDDocumentoIngreso = DocI.IDDocumentoIngreso
   WHERE DocI.IDBodega = DocS.IDBodega AND DetI.IDCompania = DS.IDCompania AND DetI.IDProducto = DS.IDProducto AND ISNULL(DetI.CantidadPedida, 0) > ISNULL(DetI.CantidadRecibida, 0)), 0) AS CantidadPorRecibir,
  P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta, DocS.IDOrigen, DocS.IDDestino
FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
INNER JOIN Bodega AS B ON DocS.IDBodega = B.IDBodega
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE ISNULL(DS.CantidadSurtida, 0) <> 0 AND DocS.FechaDocumento >= @FechaInicial AND DocS.FechaDocumento <= @FechaFinal
)
GO
CREATE FUNCTION dbo.fConsumo(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT DocS.IDBodega, DS.IDCompania, DS.IDProducto, DocS.FechaDocumento AS FechaHora, B.Nombre AS NombreBodega, P.Nombre AS NombreProducto,
  DS.CantidadCargada AS Cantidad, ISNULL((SELECT SUM(ISNULL(DetI.CantidadPedida, 0) - ISNULL(DetI.CantidadRecibida, 0)) FROM DetalleIngreso AS DetI INNER JOIN DocumentoIngreso AS DocI ON DetI.IDDocumentoIngreso = DocI.IDDocumentoIngreso
   WHERE DocI.IDBodega = DocS.IDBodega AND DetI.IDCompania = DS.IDCompania AND DetI.IDProducto = DS.IDProducto AND ISNULL(DetI.CantidadPedida, 0) > ISNULL(DetI.CantidadRecibida, 0)), 0) AS CantidadPorRecibir,
  P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta, DocS.IDOrigen, DocS.IDDestino
FROM DetalleSalida AS DS INNER JOIN DocumentoSalida AS DocS ON DS.IDDocumentoSalida = DocS.IDDocumentoSalida
INNER JOIN Bodega AS B ON DocS.IDBodega = B.IDBodega
INNER JOIN Producto AS P ON DS.IDCompania = P.IDCompania AND DS.IDProducto = P.IDProducto
WHERE ISNULL(DS.CantidadCargada, 0) <> 0 AND DocS.FechaDocumento >= @FechaInicial AND DocS.FechaDocumento <= @FechaFinal
)
GO
CREATE FUNCTION dbo.fAjuste(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT HTC.IDBodega, HTC.IDCompania, HTC.IDProducto, HTC.FechaHora, B.Nombre AS NombreBodega, P.Nombre AS NombreProducto,
  HTC.Cantidad, ISNULL((SELECT SUM(ISNULL(DetI.CantidadPedida, 0) - ISNULL(DetI.CantidadRecibida, 0)) FROM DetalleIngreso AS DetI INNER JOIN DocumentoIngreso AS DocI ON DetI.IDDocumentoIngreso = DocI.IDDocumentoIngreso
   WHERE DocI.IDBodega = HTC.IDBodega AND DetI.IDCompania = HTC.IDCompania AND DetI.IDProducto = HTC.IDProducto AND ISNULL(DetI.CantidadPedida, 0) > ISNULL(DetI.CantidadRecibida, 0)), 0) AS CantidadPorRecibir,
  P.IDTipoProducto, P.IDDivisionProducto, P.IDGrupoProducto, P.IDFamiliaProducto, P.IDLineaVenta, DocI.IDOrigen, HTC.IDDestino
FROM HistTransConjunto AS HTC INNER JOIN Bodega AS B ON HTC.IDBodega = B.IDBodega
INNER JOIN Producto AS P ON HTC.IDCompania = P.IDCompania AND HTC.IDProducto = P.IDProducto
LEFT OUTER JOIN DocumentoIngreso AS DocI ON HTC.IDDocumentoIngreso = DocI.IDDocumentoIngreso
WHERE HTC.IDTipoTransaccion IN (8, 9, 10) AND HTC.FechaHora >= @FechaInicial AND HTC.FechaHora <= @FechaFinal
)
GO
CREATE FUNCTION dbo.fProductoMasRequeridoInventarioTotal(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fRequerido(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleTotal AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasRequeridoInventarioSinUbicacion(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fRequerido(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleSinUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasRequeridoInventarioEnUbicacion(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fRequerido(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleEnUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasSurtidoInventarioTotal(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fSurtido(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleTotal AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasSurtidoInventarioSinUbicacion(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fSurtido(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleSinUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasSurtidoInventarioEnUbicacion(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fSurtido(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleEnUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasConsumoInventarioTotal(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fConsumo(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleTotal AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasConsumoInventarioSinUbicacion(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fConsumo(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleSinUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasConsumoInventarioEnUbicacion(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fConsumo(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleEnUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasAjusteInventarioTotal(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fAjuste(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleTotal AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasAjusteInventarioSinUbicacion(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fAjuste(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleSinUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
CREATE FUNCTION dbo.fProductoMasAjusteInventarioEnUbicacion(@FechaInicial datetime, @FechaFinal datetime, @Fecha datetime)
RETURNS TABLE AS RETURN (
SELECT M.IDBodega, M.IDCompania, M.IDProducto, MAX(M.FechaHora) AS FechaHora, M.NombreBodega, M.NombreProducto,
  ISNULL(I.Inventario, 0) AS Inventario, ISNULL(I.Disponible, 0) AS Disponible, SUM(ISNULL(M.Cantidad, 0)) AS Unidades, MAX(M.CantidadPorRecibir) AS CantidadPorRecibir,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
FROM fAjuste(@FechaInicial, @FechaFinal, @Fecha) AS M LEFT OUTER JOIN vInventarioDisponibleEnUbicacion AS I ON M.IDBodega = I.IDBodega AND M.IDCompania = I.IDCompania AND M.IDProducto = I.IDProducto
GROUP BY M.IDBodega, M.IDCompania, M.IDProducto, M.NombreBodega, M.NombreProducto, I.Inventario, I.Disponible,
  M.IDTipoProducto, M.IDDivisionProducto, M.IDGrupoProducto, M.IDFamiliaProducto, M.IDLineaVenta, M.IDOrigen, M.IDDestino
)
GO
