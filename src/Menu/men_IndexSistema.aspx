<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexSistema" %>
<html>
<head><title>Sistema</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <asp:ImageButton id="ImgCambiarUsuario" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSistema.aspx">Configuración del sistema</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionBodega.aspx">Configuración de bodega</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionBodegaCompania.aspx">Configuración de bodega compañía</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionCompania.aspx">Configuración de compañía</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionEstacion.aspx">Configuración de estación</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionEquipo.aspx">Configuración de equipo</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionInventario.aspx">Configuración de inventario</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionInventarioEtiq.aspx">Configuración de etiqueta de inventario</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionProductoIngreso.aspx">Configuración de ingreso de producto</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionReabasto.aspx">Configuración de reabasto</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSurtidoPC.aspx">Configuración de surtido por producto</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSurtido.aspx">Configuración de surtido</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionAndenPatio.aspx">Configuración de andenes y patios</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionCita.aspx">Configuración de citas</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionUbicacion.aspx">Configuración de ubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq.aspx">Configuración de etiquetas de ubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionContenedor.aspx">Configuración de contenedores</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionContenedorUbica.aspx">Configuración de contenedor por uso de ubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionDoctoIngreso.aspx">Configuración de documento de ingreso</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionDoctoSalida.aspx">Configuración de documento de salida</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionDoctoEmbarque.aspx">Configuración de documentos de embarque</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionDoctoCita.aspx">Configuración de documentos de citas</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaCitaTransporte">Secuencias de cita de transporte</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaConjunto">Secuencias de conjunto</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaContenedor">Secuencias de contenedor</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaDocumentoIngreso">Secuencias de documentos de ingreso</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaDocumentoSalida">Secuencias de documentos de salida</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaEmbarque">Secuencias de embarque</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaEmpaque">Secuencias de empaque</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaLote">Secuencias de lote</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaPresurtido">Secuencias de presurtido</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaRecepcionTransporte">Secuencias de recepción de transporte</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaTarea">Secuencias de tarea</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaMovimientoInterno">Secuencias de movimiento interno</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecDoctoIngresoAlternativo">Secuencias de documentos de ingreso alternativo</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecDoctoSalidaAlternativo">Secuencias de documentos de salida alternativo</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx?Entidad=SecuenciaMovtoIntAlternativo">Secuencias de documentos de movimientos internos alternativo</a></li>
        <li><a href="/LORSANIX/Catalogos/SecuenciaB.aspx?Entidad=SecuenciaEtiquetaMaestra">Secuencias de etiqueta maestra</a></li>
        <li><a href="/LORSANIX/Catalogos/SecuenciaB.aspx?Entidad=SecuenciaBitacora">Secuencias de bitácoras</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSecuencia.aspx">Configuración de secuencias</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSecuenciaB.aspx">Configuración de secuencias por bodega</a></li>
        <li><a href="/LORSANIX/Catalogos/PeriodoSecuencia.aspx">Periodos de secuencia</a></li>
        <li><a href="/LORSANIX/Catalogos/RangoDefinicionAlmacenaje.aspx">Rangos de definición de almacenaje</a></li>
        <li><a href="/LORSANIX/Catalogos/RangoDestino.aspx">Rangos por destino</a></li>
        <li><a href="/LORSANIX/Catalogos/RangoOrigen.aspx">Rangos de ubicación por origen</a></li>
        <li><a href="/LORSANIX/Catalogos/RangoTipoContenedor.aspx">Rangos de ubicación por tipo de contenedor</a></li>
        <li><a href="/LORSANIX/Catalogos/CambioCalidad.aspx">Cambios de estado de calidad</a></li>
        <li><a href="/LORSANIX/Catalogos/MotivoAjuste.aspx">Motivos de ajuste</a></li>
        <li><a href="/LORSANIX/Catalogos/Etiqueta.aspx">Etiquetas</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoEtiquetaMaestra.aspx">Tipos de etiqueta maestra</a></li>
        <li><a href="/LORSANIX/Catalogos/PDFCab.aspx">Plantillas PDF</a></li>
        <li><a href="/LORSANIX/Catalogos/IngresoTransaccion.aspx">Transacciones de ingreso</a></li>
        <li><a href="/LORSANIX/Catalogos/SalidaTransaccion.aspx">Transacciones de salida</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoTransaccion.aspx">Tipos de transacción</a></li>
        <li><a href="/LORSANIX/Catalogos/CreaKardexAjuste.aspx">Kardex por ajuste</a></li>
        <li><a href="/LORSANIX/Catalogos/CreaKardexIngreso.aspx">Kardex por ingreso</a></li>
        <li><a href="/LORSANIX/Catalogos/CreaKardexSalida.aspx">Kardex por salida</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoSalida.aspx">Tipos de salida</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoProcesoBitacora.aspx">Tipos de proceso de bitácora</a></li>
        <li><a href="/LORSANIX/Catalogos/Prioridad.aspx">Prioridades</a></li>
        <li><a href="/LORSANIX/Catalogos/PrioridadReabasto.aspx">Prioridades de reabasto</a></li>
        <li><a href="/LORSANIX/Catalogos/PrioridadSurtido.aspx">Prioridades de surtido</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_AnalizadorConsultasGenPass.aspx">Generar password del analizador de consultas</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_AnalizadorConsultas.aspx">Analizador de consultas</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_VariablesRF.aspx">Variables de RF por usuario</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_DiferenciasInventario.aspx">Diferencias de inventario</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_DiferenciasAsignado.aspx">Diferencias de asignado</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_DiferenciaCierreConteoCiclico.aspx">Diferencias de cierre de conteo cíclico</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_ConjSurtidosEnAlmacen.aspx">Conjuntos surtidos en almacén</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_ProdSinCriterioSurtido.aspx">Productos sin criterio de surtido</a></li>
        <li><a href="/LORSANIX/Diagnostico/bit_Bitacora.aspx">Bitácora</a></li>
        <li><a href="/LORSANIX/Diagnostico/bit_BitacoraWebService.aspx">Bitácora de web service</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_BitacoraInterfazDocto.aspx?IDTipoInterfaz=0">Interfaz de documento de ingreso</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_BitacoraInterfazDocto.aspx?IDTipoInterfaz=2">Interfaz de embarque</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_BitacoraInterfazDocto.aspx?IDTipoInterfaz=4">Interfaz de movimiento interno</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_ExportacionArchivoXML.aspx">Exportación de archivos XML</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_InterfazArchivoXML.aspx">Interfaz por archivo XML</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_ProcesadorManual.aspx">Procesador manual de interfaz</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=DirectorioArchivo">Directorios de archivo</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=Proceso">Procesos</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=Servidor">Servidores</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=Sistema">Sistemas</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=TipoReporte">Tipos de reporte</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=ClaseMotivoAjuste">Clases de motivos de ajustes</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=ClasePeriodoSecuencia">Clases de periodos de secuencia</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=ClaseTipoAnden">Clase de tipos de anden</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=ClaseTipoProducto">Clase de tipos de productos</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=ClaseTipoTransaccion">Clase de tipos de transacción</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=ClaseTipoTransporte">Clase de tipos de transporte</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=ClaseUnidadTransporte">Clases de unidades de transporte</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=CondicionIngreso">Condiciones de ingreso</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=CriterioFechaInventario">Criterio de fecha para inventario</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoAnden">Estados de anden</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoArmado">Estados de armado</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoAsignacion">Estados de asignación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoCajon">Estados de cajones</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoCarga">Estados de carga</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoCita">Estados de citas</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoEmbarque">Estados de embarque</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoEmpaque">Estados de empaque</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoEquipo">Estados de equipos</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoIngreso">Estados de ingresos</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoInventario">Estados de inventario</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoOperacion">Estados de operación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoPresurtido">Estados de presurtido</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoRegistroSurtido">Estados de registro de surtido</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoRecepcion">Estados de recepción</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoSeguridad">Estados de seguridad</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoSurtido">Estados de surtido</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoTarea">Estados de tarea</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoUbicacion">Estados de ubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoUnidadTransporte">Estados de unidad  de transporte</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=EstadoUsuario">Estados de usuario</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=NivelImpresionEtiqueta">Nivel de impresión de etiqueta</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=Procedencia">Procedencia</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoAgrupacion">Tipos de agrupación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoCargaCamion">Tipos de Carga de Camión</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoEmbarque">Tipos de embarque</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoCubicacion">Tipos de cubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoBackOrder">Tipos de backorder</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoInventario">Tipos de inventario</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoMovimiento">Tipos de movimiento</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoUbicacion">Tipos de ubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoSurtido">Tipos de surtido</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoCapacidadEquipo">Tipos de capacidad de equipo</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoTarea">Tipos de tarea</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoSecuenciaCarga">Tipos de secuencia de carga</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoRecepcion">Tipos de recepción</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoReposicion">Tipos de reposición</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoRangoUbicacion">Tipos de rango de ubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoUsuario">Tipos de usuarios</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoEtiqueta">Tipos de etiquetas</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoSecuencia">Tipos de secuencias</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=TipoSecuenciaB">Tipos de secuenciasb</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=UnidadCubicacion">Unidades de cubicación</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=UnidadTiempo">Unidades de tiempo</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=UsoAnden">Uso de anden</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadC.aspx?Entidad=UsoUbicacion">Uso de ubicación</a></li>
    </ul>
</form>
</body>
</html>
