-- LORSANIX seed: one company, one warehouse, an office user and an RF user in the Administrador role,
-- sequences for them.
-- The user's password is stored as Usuario_Class stores it: FormsAuthentication.HashPasswordForStoringInConfigFile(password, "MD5").

INSERT INTO dbo.Compania (IDCompania, NMonico, Nombre, RazonSocial, Pais) VALUES (1, 'CIA1', 'Compania 1', 'Compania 1', 'Mexico');
INSERT INTO dbo.Bodega (IDBodega, NMonico, Nombre, RazonSocial, Pais) VALUES (1, 'BOD1', 'Bodega 1', 'Bodega 1', 'Mexico');
INSERT INTO dbo.BodegaCompania (IDBodega, IDCompania) VALUES (1, 1);
INSERT INTO dbo.Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno) VALUES ('ADMIN', 1, 1, '20991231', '0B1E70FD850E54B20F79877B2361F7BF', 'Administrador', 'LORSANIX');
INSERT INTO dbo.UsuarioRol (IDUsuario, IDRol) VALUES ('ADMIN', 1);
INSERT INTO dbo.UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) VALUES ('ADMIN', 1, 1, 'SI');
INSERT INTO dbo.PermisoBodega (IDUsuario, IDBodega) VALUES ('ADMIN', 1);
-- An operational (RF hand-held) user: IDTipoUsuario 2 is what the RF sign-in accepts.
INSERT INTO dbo.Usuario (IDUsuario, IDEstadoUsuario, IDTipoUsuario, FechaCaducidad, Password, Nombre, ApellidoPaterno) VALUES ('OPERADOR', 1, 2, '20991231', '0B1E70FD850E54B20F79877B2361F7BF', 'Operador', 'LORSANIX');
INSERT INTO dbo.UsuarioRol (IDUsuario, IDRol) VALUES ('OPERADOR', 1);
INSERT INTO dbo.UsuarioBodegaCompania (IDUsuario, IDBodega, IDCompania, EsSupervisor) VALUES ('OPERADOR', 1, 1, 'NO');
INSERT INTO dbo.PermisoBodega (IDUsuario, IDBodega) VALUES ('OPERADOR', 1);
INSERT INTO dbo.UnidadMedida (IDUnidadMedida, Nombre, Unidad) VALUES ('PZA', 'Pieza', 'PZA');
GO
INSERT INTO dbo.SecuenciaCitaTransporte (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'T', 0);
INSERT INTO dbo.SecuenciaConjunto (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'C', 0);
INSERT INTO dbo.SecuenciaContenedor (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'K', 0);
INSERT INTO dbo.SecuenciaDocumentoIngreso (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'I', 0);
INSERT INTO dbo.SecuenciaDocumentoSalida (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'S', 0);
INSERT INTO dbo.SecuenciaEmbarque (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'E', 0);
INSERT INTO dbo.SecuenciaEmpaque (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'P', 0);
INSERT INTO dbo.SecuenciaLote (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'L', 0);
INSERT INTO dbo.SecuenciaPresurtido (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'R', 0);
INSERT INTO dbo.SecuenciaRecepcionTransporte (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'V', 0);
INSERT INTO dbo.SecuenciaTarea (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'A', 0);
INSERT INTO dbo.SecuenciaMovimientoInterno (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'M', 0);
INSERT INTO dbo.SecDoctoIngresoAlternativo (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'N', 0);
INSERT INTO dbo.SecDoctoSalidaAlternativo (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'O', 0);
INSERT INTO dbo.SecuenciaMovtoIntAlternativo (IDBodega, IDCompania, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 1, 0, '20261214', 'Q', 0);
INSERT INTO dbo.SecuenciaEtiquetaMaestra (IDBodega, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 0, '20261214', 'G', 0);
INSERT INTO dbo.SecuenciaBitacora (IDBodega, IDPeriodoSecuencia, Secuencia, FechaInicioSecuencia, Prefijo, ValorInicial) VALUES (1, 1, 0, '20261214', 'B', 0);
GO
-- Operating configuration of the company, the warehouse and the pair: every option off ('NO'),
-- first label/priority/cubing ids, PEPS rotation, no sub-project.
INSERT INTO dbo.ConfiguracionCompania (IDCompania, IDTipoCubicacionEmbarque, IDTipoCubicacionEmpaque, AsignaExistencias, AsignaSustitutos, EmpacaConjunto, EmpacaCaja, EmpacaPieza, ValidaArmado, ValidaCapacidadUbicacion, ConsolidadoSurtido, IDEtiquetaProducto, MultipleEmpaque, EmpacaFraccion, EdicionTraspaso, VinculadoTMS, TipoRotacion, EmpaqueMultipleDoctoSalida, SolicitaEstacionOrigen, SolicitaTipoEmpaque, RellenaPS, ActualizaCamposProductoInterfaz, longitudconjunto, vistavisible, IDSubProyecto)
VALUES (1, 1, 1, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 1, 'NO', 'NO', 'NO', 'NO', 'PEPS', 'NO', 'NO', 'NO', 'NO', 'NO', '15', 'NO', '');
-- The label, replenishment and picking priorities the warehouse configuration names (its look-up joins
-- them; the RF picking reads its picking priority).
INSERT INTO dbo.Etiqueta (IDEtiqueta, Nombre, IDTipoEtiqueta, Extension) VALUES (1, 'Etiqueta 1', 1, '.txt');
INSERT INTO dbo.PrioridadReabasto (IDPrioridadReabasto, Nombre) VALUES (1, 'Prioridad 1');
INSERT INTO dbo.PrioridadSurtido (IDPrioridadSurtido, Nombre, TipoBaseDatos, CadenaPrioridad) VALUES (1, 'Prioridad 1', 'SQL', '');
INSERT INTO dbo.ConfiguracionBodega (IDBodega, IDEtiquetaCargaCamion, IDPrioridadReabasto, IDPrioridadSurtidoEmbarque, IDPrioridadSurtidoConsolidado, SurtirPorEstacion, ProcesadorEnArrastre, ProcesadorAsignaUbicacion, ReabastecerPorEstacion, UtilizarContenedorReabasto, ModoUbicarReabasto, SurtidoConsConEtiqMtra, ValidaVolumenEnEtiqMtra, ValidaPesoEnEtiqMtra, ConfirmaEnAndenConUbicacion)
VALUES (1, 1, 1, 1, 1, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO');
INSERT INTO dbo.ConfiguracionBodegaCompania (IDBodega, IDCompania, IDSurtidoSeleccion, IDEtiquetaEmpaque, ProductoConversionTipoIngreso, IDEtiquetaEmpaqueReimpresion, InventarioInicialAUnConteo, CancelarDoctoEnCierreEmbarque, GeneraDoctoAlternativoSal, DiasVigenciaDocumento, AplicaModuloCitas, AplicaModuloPatios, SurteCjPzaDeAlmacenGral, CancelaDocumentosVencidos, Empaque, CambiaUbicacionTarea, CambiaUbicacionTareaProducto, LoteAsignaExistencia, EstadoCalidadAsignaExistencia, DevolucionMultipleDestino, CapacidadUbicacion, SolicitaPesoVolumen, PickingDinamico, CargaParcial, RelacionDetalleConjunto, UbicacionVirtual, CapturaDocumentoIngreso, IDTipoImpresion, ReabastoAutomatico1a1, PickingDinamicoSector, CapacidadPorPiezaUbicacion)
VALUES (1, 1, 1, 1, 1, 1, 'NO', 'NO', 'NO', 30, 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', 'NO', '1', 'NO', 0, 'NO');
GO
