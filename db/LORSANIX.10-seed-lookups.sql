-- LORSANIX seed, lookup rows: the ids that the code's enums and SQL constants name.

INSERT INTO dbo.Bloqueo (IDBloqueo, Nombre) VALUES (1, 'Sin Bloqueo');
INSERT INTO dbo.Bloqueo (IDBloqueo, Nombre) VALUES (2, 'Bloqueo Por Proceso');
INSERT INTO dbo.Bloqueo (IDBloqueo, Nombre) VALUES (3, 'Por Inventario');
GO
INSERT INTO dbo.ClaseDefinicionAlmacenaje (IDClaseDefinicionAlmacenaje, Nombre) VALUES (2, 'Clase Definicion Almacenaje 2');
GO
-- IDTipoAjuste as the RF adjustment screens read it: 1 to zero, 2 add, 3 remove.
INSERT INTO dbo.ClaseMotivoAjuste (IDClaseMotivoAjuste, Nombre, IDTipoAjuste) VALUES (1, 'Ajuste', 2);
INSERT INTO dbo.ClaseMotivoAjuste (IDClaseMotivoAjuste, Nombre, IDTipoAjuste) VALUES (2, 'Consumo Interno', 3);
GO
INSERT INTO dbo.ClaseTipoAnden (IDClaseTipoAnden, Nombre) VALUES (2, 'Clase Tipo Anden 2');
GO
INSERT INTO dbo.ClaseTipoProducto (IDClaseTipoProducto, Nombre) VALUES (1, 'Secos');
GO
INSERT INTO dbo.ClaseTipoTransaccion (IDClaseTipoTransaccion, Nombre) VALUES (2, 'Clase Tipo Transaccion 2');
GO
INSERT INTO dbo.ClaseTipoTransporte (IDClaseTipoTransporte, Nombre) VALUES (1, 'Clase Tipo Transporte 1');
GO
INSERT INTO dbo.ClaseUnidadTransporte (IDClaseUnidadTransporte, Nombre) VALUES (8, 'Clase Unidad Transporte 8');
GO
INSERT INTO dbo.CondicionIngreso (IDCondicionIngreso, Nombre) VALUES (1, 'Ingreso Total');
INSERT INTO dbo.CondicionIngreso (IDCondicionIngreso, Nombre) VALUES (2, 'Ingreso Parcial Unico');
INSERT INTO dbo.CondicionIngreso (IDCondicionIngreso, Nombre) VALUES (3, 'Ingreso Parcial Multiple');
GO
INSERT INTO dbo.EstadoAnden (IDEstadoAnden, Nombre) VALUES (1, 'Libre');
INSERT INTO dbo.EstadoAnden (IDEstadoAnden, Nombre) VALUES (2, 'Ocupado');
INSERT INTO dbo.EstadoAnden (IDEstadoAnden, Nombre) VALUES (3, 'Bloqueado');
INSERT INTO dbo.EstadoAnden (IDEstadoAnden, Nombre) VALUES (4, 'Reservado');
INSERT INTO dbo.EstadoAnden (IDEstadoAnden, Nombre) VALUES (6, 'Estado Anden 6');
GO
INSERT INTO dbo.EstadoArmado (IDEstadoArmado, Nombre) VALUES (1, 'Completo');
INSERT INTO dbo.EstadoArmado (IDEstadoArmado, Nombre) VALUES (2, 'Incompleto');
GO
INSERT INTO dbo.EstadoAsignacion (IDEstadoAsignacion, Nombre) VALUES (1, 'Por Asignar');
INSERT INTO dbo.EstadoAsignacion (IDEstadoAsignacion, Nombre) VALUES (2, 'Asignado');
INSERT INTO dbo.EstadoAsignacion (IDEstadoAsignacion, Nombre) VALUES (3, 'Asignado Parcial');
INSERT INTO dbo.EstadoAsignacion (IDEstadoAsignacion, Nombre) VALUES (4, 'En Proceso');
INSERT INTO dbo.EstadoAsignacion (IDEstadoAsignacion, Nombre) VALUES (12, 'Estado Asignacion 12');
GO
INSERT INTO dbo.EstadoCajon (IDEstadoCajon, Nombre) VALUES (1, 'Libre');
INSERT INTO dbo.EstadoCajon (IDEstadoCajon, Nombre) VALUES (2, 'Ocupado');
INSERT INTO dbo.EstadoCajon (IDEstadoCajon, Nombre) VALUES (3, 'Bloqueado');
GO
INSERT INTO dbo.EstadoCarga (IDEstadoCarga, Nombre) VALUES (1, 'Por Cargar');
INSERT INTO dbo.EstadoCarga (IDEstadoCarga, Nombre) VALUES (2, 'En Proceso');
INSERT INTO dbo.EstadoCarga (IDEstadoCarga, Nombre) VALUES (3, 'Cargado');
INSERT INTO dbo.EstadoCarga (IDEstadoCarga, Nombre) VALUES (15, 'Estado Carga 15');
GO
INSERT INTO dbo.EstadoCita (IDEstadoCita, Nombre) VALUES (1, 'Programada');
INSERT INTO dbo.EstadoCita (IDEstadoCita, Nombre) VALUES (2, 'Cumplida ATiempo');
INSERT INTO dbo.EstadoCita (IDEstadoCita, Nombre) VALUES (3, 'Cumplida Tarde');
INSERT INTO dbo.EstadoCita (IDEstadoCita, Nombre) VALUES (4, 'Incumplida');
INSERT INTO dbo.EstadoCita (IDEstadoCita, Nombre) VALUES (5, 'Cancelada');
GO
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (1, 'Creado');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (2, 'Programado');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (3, 'Liberado');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (4, 'Surtiendo');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (5, 'Empacando');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (6, 'Surtido Cargando Listo Cierre');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (7, 'Cerrado');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (8, 'En Transito');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (9, 'Entrega Confirmada');
INSERT INTO dbo.EstadoEmbarque (IDEstadoEmbarque, Nombre) VALUES (10, 'Cancelado Por Devolucion');
GO
INSERT INTO dbo.EstadoEmpaque (IDEstadoEmpaque, Nombre) VALUES (1, 'Sin Empacar');
INSERT INTO dbo.EstadoEmpaque (IDEstadoEmpaque, Nombre) VALUES (2, 'En Proceso');
INSERT INTO dbo.EstadoEmpaque (IDEstadoEmpaque, Nombre) VALUES (3, 'Empacado');
INSERT INTO dbo.EstadoEmpaque (IDEstadoEmpaque, Nombre) VALUES (14, 'Estado Empaque 14');
GO
INSERT INTO dbo.EstadoEquipo (IDEstadoEquipo, Nombre) VALUES (1, 'Estado Equipo 1');
INSERT INTO dbo.EstadoEquipo (IDEstadoEquipo, Nombre) VALUES (2, 'Estado Equipo 2');
GO
INSERT INTO dbo.EstadoIngreso (IDEstadoIngreso, Nombre) VALUES (1, 'Por Recibir');
INSERT INTO dbo.EstadoIngreso (IDEstadoIngreso, Nombre) VALUES (2, 'Recibido Parcial');
INSERT INTO dbo.EstadoIngreso (IDEstadoIngreso, Nombre) VALUES (3, 'Recibido');
INSERT INTO dbo.EstadoIngreso (IDEstadoIngreso, Nombre) VALUES (4, 'Recibido Parcial Recibido');
GO
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (1, 'Primer Conteo');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (2, 'Segundo Conteo');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (3, 'Tercer Conteo');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (4, 'Cuarto Conteo');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (5, 'Primer Conteo En Proceso');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (6, 'Segundo Conteo En Proceso');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (7, 'Tercer Conteo En Proceso');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (8, 'Cuarto Conteo En Proceso');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (9, 'Conteo Realizado');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (10, 'Inventariada Lista Para Ajuste');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (11, 'En Proceso Ajuste');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (12, 'Ajuste Inventario Terminado');
INSERT INTO dbo.EstadoInventario (IDEstadoInventario, Nombre) VALUES (13, 'Conteo Sin Aplicar');
GO
INSERT INTO dbo.EstadoOperacion (IDEstadoOperacion, Nombre) VALUES (1, 'Cargado');
INSERT INTO dbo.EstadoOperacion (IDEstadoOperacion, Nombre) VALUES (2, 'Descargado');
GO
INSERT INTO dbo.EstadoPresurtido (IDEstadoPresurtido, nombre) VALUES (1, 'Por Presurtir');
GO
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (1, 'Asignacion Anden');
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (2, 'Confirmacion Anden');
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (3, 'Comienza Descarga');
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (4, 'Comienza Carga');
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (5, 'Pendiente Por Liberar');
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (6, 'Espera Anden Cajon');
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (7, 'Asignacion Cajon');
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (8, 'Confirmacion Cajon');
INSERT INTO dbo.EstadoRecepcion (IDEstadoRecepcion, Nombre) VALUES (9, 'Registra Entrada');
GO
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (1, 'Estado Registro Surtido 1');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (2, 'Estado Registro Surtido 2');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (3, 'Estado Registro Surtido 3');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (4, 'Estado Registro Surtido 4');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (5, 'Estado Registro Surtido 5');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (6, 'Estado Registro Surtido 6');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (7, 'Estado Registro Surtido 7');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (8, 'Estado Registro Surtido 8');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (9, 'Estado Registro Surtido 9');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (10, 'Estado Registro Surtido 10');
INSERT INTO dbo.EstadoRegistroSurtido (IDEstadoRegistroSurtido, Nombre) VALUES (13, 'Estado Registro Surtido 13');
GO
INSERT INTO dbo.EstadoSurtido (IDEstadoSurtido, Nombre) VALUES (1, 'Por Surtir');
INSERT INTO dbo.EstadoSurtido (IDEstadoSurtido, Nombre) VALUES (2, 'Surtido Parcial');
INSERT INTO dbo.EstadoSurtido (IDEstadoSurtido, Nombre) VALUES (3, 'Surtido Completo');
INSERT INTO dbo.EstadoSurtido (IDEstadoSurtido, Nombre) VALUES (4, 'Surtido Incompleto');
INSERT INTO dbo.EstadoSurtido (IDEstadoSurtido, Nombre) VALUES (5, 'Surtiendo');
INSERT INTO dbo.EstadoSurtido (IDEstadoSurtido, Nombre) VALUES (6, 'Surtido');
INSERT INTO dbo.EstadoSurtido (IDEstadoSurtido, Nombre) VALUES (13, 'Estado Surtido 13');
GO
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (1, 'Por Procesar Por Cola De Peticiones');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (2, 'Proceso Cola De Peticiones');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (3, 'Espera Cola De Peticiones');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (4, 'Por Ejecutar Por Usuario');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (5, 'En Proceso Usuario');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (6, 'En Espera Usuario');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (7, 'Estado Tarea 7');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (8, 'Estado Tarea 8');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (9, 'Estado Tarea 9');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (10, 'Estado Tarea 10');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (11, 'Estado Tarea 11');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (12, 'Proceso Manual');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (13, 'Estado Tarea 13');
INSERT INTO dbo.EstadoTarea (IDEstadoTarea, Nombre) VALUES (14, 'Estado Tarea 14');
GO
INSERT INTO dbo.EstadoUbicacion (IDEstadoUbicacion, Nombre) VALUES (1, 'Libre');
INSERT INTO dbo.EstadoUbicacion (IDEstadoUbicacion, Nombre) VALUES (2, 'Ocupado');
INSERT INTO dbo.EstadoUbicacion (IDEstadoUbicacion, Nombre) VALUES (3, 'Estado Ubicacion 3');
GO
INSERT INTO dbo.EstadoUnidadTransporte (IDEstadoUnidadTransporte, Nombre) VALUES (1, 'Sin Asignar');
INSERT INTO dbo.EstadoUnidadTransporte (IDEstadoUnidadTransporte, Nombre) VALUES (2, 'Asignado');
INSERT INTO dbo.EstadoUnidadTransporte (IDEstadoUnidadTransporte, Nombre) VALUES (4, 'Estado Unidad Transporte 4');
GO
INSERT INTO dbo.MotivoCancelacion (IDMotivoCancelacion, Nombre) VALUES (1, 'Por Asignacion De Sustitutos');
INSERT INTO dbo.MotivoCancelacion (IDMotivoCancelacion, Nombre) VALUES (2, 'Por Interfaz');
INSERT INTO dbo.MotivoCancelacion (IDMotivoCancelacion, Nombre) VALUES (3, 'Por Generacion De Back Order');
INSERT INTO dbo.MotivoCancelacion (IDMotivoCancelacion, Nombre) VALUES (4, 'Motivo Cancelacion 4');
INSERT INTO dbo.MotivoCancelacion (IDMotivoCancelacion, Nombre) VALUES (5, 'Por Tipo Backorder');
INSERT INTO dbo.MotivoCancelacion (IDMotivoCancelacion, Nombre) VALUES (6, 'Por Cantidades Pequeñas');
INSERT INTO dbo.MotivoCancelacion (IDMotivoCancelacion, Nombre) VALUES (10, 'Motivo Cancelacion 10');
GO
INSERT INTO dbo.NivelImpresionEtiqueta (IDNivelImpresion, Nombre) VALUES (1, 'Ninguna');
INSERT INTO dbo.NivelImpresionEtiqueta (IDNivelImpresion, Nombre) VALUES (2, 'Conjunto');
INSERT INTO dbo.NivelImpresionEtiqueta (IDNivelImpresion, Nombre) VALUES (3, 'Cajas');
INSERT INTO dbo.NivelImpresionEtiqueta (IDNivelImpresion, Nombre) VALUES (4, 'Piezas');
INSERT INTO dbo.NivelImpresionEtiqueta (IDNivelImpresion, Nombre) VALUES (5, 'Conjunto Cajas');
INSERT INTO dbo.NivelImpresionEtiqueta (IDNivelImpresion, Nombre) VALUES (6, 'Conjunto Piezas');
INSERT INTO dbo.NivelImpresionEtiqueta (IDNivelImpresion, Nombre) VALUES (7, 'Conjunto Cajas Piezas');
GO
INSERT INTO dbo.Prioridad (IDPrioridad, Nombre) VALUES (1, 'Muy Baja');
INSERT INTO dbo.Prioridad (IDPrioridad, Nombre) VALUES (2, 'Baja');
INSERT INTO dbo.Prioridad (IDPrioridad, Nombre) VALUES (3, 'Regular');
INSERT INTO dbo.Prioridad (IDPrioridad, Nombre) VALUES (4, 'Alta');
INSERT INTO dbo.Prioridad (IDPrioridad, Nombre) VALUES (5, 'Muy Alta');
GO
INSERT INTO dbo.Procedencia (IDProcedencia, Nombre) VALUES (1, 'Importado');
INSERT INTO dbo.Procedencia (IDProcedencia, Nombre) VALUES (2, 'Capturado Por El Usuario');
INSERT INTO dbo.Procedencia (IDProcedencia, Nombre) VALUES (3, 'Generacion En Backorder');
INSERT INTO dbo.Procedencia (IDProcedencia, Nombre) VALUES (4, 'Generada En Division De Partidas');
INSERT INTO dbo.Procedencia (IDProcedencia, Nombre) VALUES (5, 'Generada Por Asignación De Sustitutos');
INSERT INTO dbo.Procedencia (IDProcedencia, Nombre) VALUES (16, 'Procedencia 16');
GO
INSERT INTO dbo.SubtipoRecepcion (IDTipoRecepcion, IDSubtipoRecepcion, Nombre) VALUES (1, -1, 'Generica');
INSERT INTO dbo.SubtipoRecepcion (IDTipoRecepcion, IDSubtipoRecepcion, Nombre) VALUES (2, -1, 'Generica');
INSERT INTO dbo.SubtipoRecepcion (IDTipoRecepcion, IDSubtipoRecepcion, Nombre) VALUES (3, -1, 'Generica');
GO
INSERT INTO dbo.TipoAgrupacion (IDTipoAgrupacion, Nombre) VALUES (1, 'Consolidado');
INSERT INTO dbo.TipoAgrupacion (IDTipoAgrupacion, Nombre) VALUES (2, 'Secuencia');
GO
INSERT INTO dbo.TipoAnden (IDTipoAnden, Nombre) VALUES (4, 'Tipo Anden 4');
GO
INSERT INTO dbo.TipoBackOrder (IDTipoBackOrder, Nombre) VALUES (1, 'Pedidos Completos');
INSERT INTO dbo.TipoBackOrder (IDTipoBackOrder, Nombre) VALUES (2, 'Pedidos Abiertos Sin Backorder');
INSERT INTO dbo.TipoBackOrder (IDTipoBackOrder, Nombre) VALUES (3, 'Pedidos Abiertos Con Backorder');
INSERT INTO dbo.TipoBackOrder (IDTipoBackOrder, Nombre) VALUES (4, 'Partidas Completas Backorder');
GO
-- ra_ExtraccionProduccionAMP's first form lists the container types and fails on none.
INSERT INTO dbo.TipoContenedor (IDTipoContenedor, Nombre) VALUES (1, 'Tarima');
-- Stock rows (InventarioBodega) of products without container criteria use the generic type -1 (Ajuste_Class TipoContenedor.Generico).
INSERT INTO dbo.TipoContenedor (IDTipoContenedor, Nombre) VALUES (-1, 'Generico');
GO
INSERT INTO dbo.TipoCubicacion (IDTipoCubicacion, Nombre) VALUES (1, 'Peso');
INSERT INTO dbo.TipoCubicacion (IDTipoCubicacion, Nombre) VALUES (2, 'Volumen');
INSERT INTO dbo.TipoCubicacion (IDTipoCubicacion, Nombre) VALUES (3, 'Peso Volumen');
GO
INSERT INTO dbo.TipoDestino (IDTipoDestino, Nombre) VALUES (1, 'Proveedor');
INSERT INTO dbo.TipoDestino (IDTipoDestino, Nombre) VALUES (2, 'Produccion');
INSERT INTO dbo.TipoDestino (IDTipoDestino, Nombre) VALUES (3, 'Bodega');
INSERT INTO dbo.TipoDestino (IDTipoDestino, Nombre) VALUES (4, 'Cliente');
INSERT INTO dbo.TipoDestino (IDTipoDestino, Nombre) VALUES (5, 'Almacen');
GO
INSERT INTO dbo.TipoEmbarque (IDTipoEmbarque, Nombre) VALUES (1, 'Con Unidad');
INSERT INTO dbo.TipoEmbarque (IDTipoEmbarque, Nombre) VALUES (2, 'Sin Unidad');
INSERT INTO dbo.TipoEmbarque (IDTipoEmbarque, Nombre) VALUES (3, 'Tipo Embarque 3');
GO
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (1, 'Inventario');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (2, 'Ingreso');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (3, 'Empaque');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (4, 'Carga Camion');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (5, 'Ubicacion');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (6, 'Producto');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (7, 'Contenedor');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (8, 'Conjunto');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (9, 'Salida');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (12, 'Empaque Detalle');
INSERT INTO dbo.TipoEtiqueta (IDTipoEtiqueta, Nombre) VALUES (13, 'Surtido Detalle');
GO
INSERT INTO dbo.TipoIngreso (IDTipoIngreso, Nombre) VALUES (1, 'Tipo Ingreso 1');
INSERT INTO dbo.TipoIngreso (IDTipoIngreso, Nombre) VALUES (2, 'Tipo Ingreso 2');
INSERT INTO dbo.TipoIngreso (IDTipoIngreso, Nombre) VALUES (5, 'Tipo Ingreso 5');
GO
INSERT INTO dbo.TipoImpresion (IDTipoImpresion, Nombre) VALUES (1, 'Tipo Impresion 1');
GO
INSERT INTO dbo.TipoInventario (IDTipoInventario, Nombre) VALUES (1, 'Inicial');
INSERT INTO dbo.TipoInventario (IDTipoInventario, Nombre) VALUES (2, 'Ciclico');
GO
INSERT INTO dbo.TipoMovimiento (IDTipoMovimiento, Nombre) VALUES (1, 'Surtir En Unidades');
INSERT INTO dbo.TipoMovimiento (IDTipoMovimiento, Nombre) VALUES (2, 'Ingreso Almacen');
INSERT INTO dbo.TipoMovimiento (IDTipoMovimiento, Nombre) VALUES (3, 'Pieza');
GO
INSERT INTO dbo.TipoOrigen (IDTipoOrigen, Nombre) VALUES (1, 'Proveedor');
INSERT INTO dbo.TipoOrigen (IDTipoOrigen, Nombre) VALUES (2, 'Produccion');
INSERT INTO dbo.TipoOrigen (IDTipoOrigen, Nombre) VALUES (3, 'Bodega');
INSERT INTO dbo.TipoOrigen (IDTipoOrigen, Nombre) VALUES (4, 'Cliente');
GO
INSERT INTO dbo.TipoPDF (IDTipoPDF, Nombre) VALUES (2, 'Tipo PDF 2');
GO
INSERT INTO dbo.TipoProcesoBitacora (IDTipoProcesoBitacora, Nombre) VALUES (3, 'Tipo Proceso Bitacora 3');
GO
INSERT INTO dbo.TipoRangoUbicacion (IDTipoRangoUbicacion, Nombre) VALUES (1, 'Criterio Almacenaje');
INSERT INTO dbo.TipoRangoUbicacion (IDTipoRangoUbicacion, Nombre) VALUES (2, 'Destino');
INSERT INTO dbo.TipoRangoUbicacion (IDTipoRangoUbicacion, Nombre) VALUES (3, 'Origen');
GO
INSERT INTO dbo.TipoRecepcion (IDTipoRecepcion, Nombre) VALUES (1, 'Descarga');
INSERT INTO dbo.TipoRecepcion (IDTipoRecepcion, Nombre) VALUES (2, 'Carga');
INSERT INTO dbo.TipoRecepcion (IDTipoRecepcion, Nombre) VALUES (3, 'Descarga Carga');
GO
INSERT INTO dbo.TipoReposicion (IDTipoReposicion, Nombre) VALUES (1, 'Conjunto');
INSERT INTO dbo.TipoReposicion (IDTipoReposicion, Nombre) VALUES (2, 'Caja');
INSERT INTO dbo.TipoReposicion (IDTipoReposicion, Nombre) VALUES (3, 'Pieza');
GO
INSERT INTO dbo.TipoSalida (IDTipoSalida, Nombre) VALUES (1, 'General');
INSERT INTO dbo.TipoSalida (IDTipoSalida, Nombre) VALUES (2, 'Vinos Licores');
INSERT INTO dbo.TipoSalida (IDTipoSalida, Nombre) VALUES (3, 'Tipo Salida 3');
INSERT INTO dbo.TipoSalida (IDTipoSalida, Nombre) VALUES (4, 'Tipo Salida 4');
INSERT INTO dbo.TipoSalida (IDTipoSalida, Nombre) VALUES (10, 'Pendientes');
INSERT INTO dbo.TipoSalida (IDTipoSalida, Nombre) VALUES (11, 'Tipo Salida 11');
GO
INSERT INTO dbo.TipoSecuenciaCarga (IDTipoSecuenciaCarga, Nombre) VALUES (1, 'Documento');
INSERT INTO dbo.TipoSecuenciaCarga (IDTipoSecuenciaCarga, Nombre) VALUES (2, 'Partida');
INSERT INTO dbo.TipoSecuenciaCarga (IDTipoSecuenciaCarga, Nombre) VALUES (3, 'Por Partida');
GO
INSERT INTO dbo.TipoSurtido (IDTipoSurtido, Nombre) VALUES (2, 'Tipo Surtido 2');
GO
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (1, 'Por Verificar Conjunto');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (2, 'Por Asignar Ubicacion');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (3, 'Por Confirmar Ubicacion');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (4, 'Por Subir Ubicacion');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (5, 'Surtido Apartado XSurtido');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (6, 'Traspaso');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (7, 'Tipo Tarea 7');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (8, 'Tipo Tarea 8');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (9, 'Tipo Tarea 9');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (10, 'Ajuste');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (11, 'Control Calidad');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (12, 'Division Conjunto');
INSERT INTO dbo.TipoTarea (IDTipoTarea, Nombre) VALUES (13, 'Por Preverificar Conjunto');
GO
-- Each transaction type in the seeded class 2: the program reads a type's name joined to its class.
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (1, 2, 'Crea Conjunto');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (2, 2, 'Verifica Conjunto');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (3, 2, 'Asigna Ubicacion');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (4, 2, 'Confirma Ubicacion');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (5, 2, 'Surtido');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (6, 2, 'Verifica Carga');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (7, 2, 'Salida');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (8, 2, 'Ajuste Cero');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (9, 2, 'Ajuste Mas');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (10, 2, 'Ajuste Menos');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (11, 2, 'Traspaso Interno');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (12, 2, 'Traspaso Interno Piezas');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (13, 2, 'Ajuste Diferencia Carga Camión');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (14, 2, 'Entra Calidad');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (15, 2, 'Sale Calidad');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (16, 2, 'Crea Conjunto Inventario Inicial');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (17, 2, 'Crea Conjunto Inventario Ciclico');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (18, 2, 'Asociar AContenedor');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (19, 2, 'Desasociar AContenedor');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (20, 2, 'Resurtido Pasillo Surtido');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (21, 2, 'Crea Conjunto Por Ingreso De Producto AUna Ubicacion');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (22, 2, 'Cancelacion Documento Ingreso');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (24, 2, 'Asignacion Anden');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (25, 2, 'Desasignacion Anden');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (26, 2, 'Confirmacion Anden');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (27, 2, 'Desconfirmacion Anden');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (28, 2, 'Liberacion Anden');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (29, 2, 'Asignacion Cajon');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (30, 2, 'Desasignacion Cajon');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (31, 2, 'Confirmacion Cajon');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (32, 2, 'Desconfirmacion Cajon');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (33, 2, 'Liberacion Cajon');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (34, 2, 'Comienza Descarga');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (35, 2, 'Comienza Carga');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (36, 2, 'Termina Descarga Espera Carga');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (37, 2, 'Registro Entrada');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (38, 2, 'Pendiente Por Liberar');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (39, 2, 'Espera Anden Cajon');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (40, 2, 'Registra Salida');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (41, 2, 'Por Subir');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (42, 2, 'Tipo Transaccion 42');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (43, 2, 'Tipo Transaccion 43');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (44, 2, 'Programada');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (45, 2, 'Cumplida ATiempo');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (46, 2, 'Cumplida Tarde');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (47, 2, 'Incumplida');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (48, 2, 'Modificada');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (49, 2, 'Cancelada');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (50, 2, 'Eliminada');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (51, 2, 'Crea Conjunto Por Estado Calidad');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (52, 2, 'Verifica Conjunto ACero');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (53, 2, 'Division De Conjunto');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (54, 2, 'Crea Conjunto Por Division Conjunto');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (56, 2, 'Seleccion Conjunto Para Surtido');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (57, 2, 'Ubicacion Por Reabasto APasillode Surtido');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (59, 2, 'Preverificacion Conjunto');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (65, 2, 'Tipo Transaccion 65');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (66, 2, 'Tipo Transaccion 66');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (69, 2, 'Tipo Transaccion 69');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (70, 2, 'Tipo Transaccion 70');
INSERT INTO dbo.TipoTransaccion (IDTipoTransaccion, IDClaseTipoTransaccion, Nombre) VALUES (76, 2, 'Tipo Transaccion 76');
GO
INSERT INTO dbo.TipoUbicacion (IDTipoUbicacion, Nombre) VALUES (1, 'Simple');
INSERT INTO dbo.TipoUbicacion (IDTipoUbicacion, Nombre) VALUES (2, 'Multiple');
INSERT INTO dbo.TipoUbicacion (IDTipoUbicacion, Nombre) VALUES (3, 'Fila');
INSERT INTO dbo.TipoUbicacion (IDTipoUbicacion, Nombre) VALUES (4, 'Fondo');
INSERT INTO dbo.TipoUbicacion (IDTipoUbicacion, Nombre) VALUES (5, 'Tunel');
GO
INSERT INTO dbo.UnidadCubicacion (IDUnidadCubicacion, Nombre) VALUES (1, 'Caja');
INSERT INTO dbo.UnidadCubicacion (IDUnidadCubicacion, Nombre) VALUES (2, 'Pieza');
GO
INSERT INTO dbo.UnidadTiempo (IDUnidadTiempo, Nombre) VALUES (1, 'Minuto');
INSERT INTO dbo.UnidadTiempo (IDUnidadTiempo, Nombre) VALUES (2, 'Hora');
INSERT INTO dbo.UnidadTiempo (IDUnidadTiempo, Nombre) VALUES (3, 'Dia');
GO
INSERT INTO dbo.UsoAnden (IDUsoAnden, Nombre) VALUES (1, 'Entrada');
INSERT INTO dbo.UsoAnden (IDUsoAnden, Nombre) VALUES (2, 'Salida');
INSERT INTO dbo.UsoAnden (IDUsoAnden, Nombre) VALUES (3, 'Entrada Salida');
INSERT INTO dbo.UsoAnden (IDUsoAnden, Nombre) VALUES (4, 'Salida Virtual Proceso Automatico');
INSERT INTO dbo.UsoAnden (IDUsoAnden, Nombre) VALUES (8, 'Uso Anden 8');
GO
INSERT INTO dbo.UsoUbicacion (IDUsoUbicacion, Nombre) VALUES (1, 'Almacen General');
INSERT INTO dbo.UsoUbicacion (IDUsoUbicacion, Nombre) VALUES (2, 'Surtido Fijo');
INSERT INTO dbo.UsoUbicacion (IDUsoUbicacion, Nombre) VALUES (3, 'Anden');
INSERT INTO dbo.UsoUbicacion (IDUsoUbicacion, Nombre) VALUES (4, 'Presurtido');
INSERT INTO dbo.UsoUbicacion (IDUsoUbicacion, Nombre) VALUES (5, 'Almacen Patio');
INSERT INTO dbo.UsoUbicacion (IDUsoUbicacion, Nombre) VALUES (6, 'Staging');
INSERT INTO dbo.UsoUbicacion (IDUsoUbicacion, Nombre) VALUES (7, 'Foranea');
GO
INSERT INTO dbo.EstadoCalidad (IDEstadoCalidad, Nombre) VALUES ('A', 'Aprobado');
INSERT INTO dbo.EstadoCalidad (IDEstadoCalidad, Nombre) VALUES ('Q', 'Cuarentena');
INSERT INTO dbo.EstadoCalidad (IDEstadoCalidad, Nombre) VALUES ('S', 'Suspendido');
INSERT INTO dbo.EstadoCalidad (IDEstadoCalidad, Nombre) VALUES ('ME', 'Merma');
GO
