<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexSistema" %>
<html>
<head><title>men_IndexSistema</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <asp:ImageButton id="ImgCambiarUsuario" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSistema.aspx">System settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionBodega.aspx">Warehouse settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionBodegaCompania.aspx">Warehouse-company settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionCompania.aspx">Company settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionEstacion.aspx">Station settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionEquipo_ABC.aspx">Equipment settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionInventario.aspx">Inventory settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionInventarioEtiq.aspx">Label used per warehouse, company and inventory type</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionProductoIngreso.aspx">Product receiving settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionReabasto.aspx">Replenishment settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSurtidoPC.aspx">Restocking settings per warehouse, company and product</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSurtido.aspx">Picking settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionAndenPatio.aspx">Dock and yard settings per warehouse, company and reception type</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionCita.aspx">Appointment settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionUbicacion.aspx">Put-away location rules</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq.aspx">Location label settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionContenedor_ABC.aspx">Container settings per warehouse, company and container type</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionContenedorUbica.aspx">Container type to location use rules</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionDoctoIngreso_ABC.aspx">Inbound document field settings per warehouse, company, receipt type</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionDoctoSalida.aspx">Outbound document field settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionDoctoEmbarque.aspx">Shipment document field settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionDoctoCita.aspx">Appointment document field settings</a></li>
        <li><a href="/LORSANIX/Catalogos/Secuencia.aspx">Document number sequences</a></li>
        <li><a href="/LORSANIX/Catalogos/SecuenciaB.aspx">Secondary sequences</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSecuencia.aspx">Sequence settings</a></li>
        <li><a href="/LORSANIX/Catalogos/ConfiguracionSecuenciaB.aspx">Secondary sequence settings per warehouse</a></li>
        <li><a href="/LORSANIX/Catalogos/PeriodoSecuencia.aspx">Sequence periods</a></li>
        <li><a href="/LORSANIX/Catalogos/RangoDefinicionAlmacenaje.aspx">Storage-definition location ranges</a></li>
        <li><a href="/LORSANIX/Catalogos/RangoDestino.aspx">Location ranges per destination</a></li>
        <li><a href="/LORSANIX/Catalogos/RangoOrigen.aspx">Rangos de ubicación por origen</a></li>
        <li><a href="/LORSANIX/Catalogos/RangoTipoContenedor.aspx">Rangos de ubicación por tipo de contenedor</a></li>
        <li><a href="/LORSANIX/Catalogos/CambioCalidad.aspx">Cambios de estado de calidad</a></li>
        <li><a href="/LORSANIX/Catalogos/MotivoAjuste.aspx">Motivos de ajuste</a></li>
        <li><a href="/LORSANIX/Catalogos/Etiqueta.aspx">Etiquetas</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoEtiquetaMaestra.aspx">Tipos de etiqueta maestra</a></li>
        <li><a href="/LORSANIX/Catalogos/PDFCab.aspx">Plantillas PDF</a></li>
        <li><a href="/LORSANIX/Catalogos/IngresoTransaccion.aspx">Transacciones de ingreso</a></li>
        <li><a href="/LORSANIX/Catalogos/SalidaTransaccion.aspx">Transacciones de salida</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoTransaccion.aspx">Transaction types</a></li>
        <li><a href="/LORSANIX/Catalogos/CreaKardexAjuste.aspx">Stock-ledger mapping for adjustments</a></li>
        <li><a href="/LORSANIX/Catalogos/CreaKardexIngreso.aspx">Stock-ledger mapping for receipts</a></li>
        <li><a href="/LORSANIX/Catalogos/CreaKardexSalida.aspx">Stock-ledger mapping for issues</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoSalida.aspx">Exit types</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoProcesoBitacora.aspx">Activity-log process types</a></li>
        <li><a href="/LORSANIX/Catalogos/Prioridad.aspx">Priorities</a></li>
        <li><a href="/LORSANIX/Catalogos/PrioridadReabasto.aspx">Replenishment priorities</a></li>
        <li><a href="/LORSANIX/Catalogos/PrioridadSurtido.aspx">Picking priorities</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_AnalizadorConsultasGenPass.aspx">SQL query analyser behind a generated password</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_VariablesRF.aspx">RF session variables per user</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_DiferenciasInventario.aspx">Stock consistency checks</a></li>
        <li><a href="/LORSANIX/Diagnostico/diag_ProdSinCriterioSurtido.aspx">Products without picking criteria</a></li>
        <li><a href="/LORSANIX/Diagnostico/bit_Bitacora.aspx">Activity log search</a></li>
        <li><a href="/LORSANIX/Diagnostico/bit_BitacoraWebService.aspx">Web-service call log search.</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_BitacoraInterfazDocto.aspx">Re-run the host-interface export of one document</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_ExportacionArchivoXML.aspx">Export documents to XML files and upload them by FTP.</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_InterfazArchivoXML.aspx">Import outbound documents from an XML file.</a></li>
        <li><a href="/LORSANIX/WebServices/ifz_ProcesadorManual.aspx">Manual interface processor</a></li>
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
