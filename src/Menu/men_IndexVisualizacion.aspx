<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexVisualizacion" %>
<html>
<head><title>Visualización</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoAnden.aspx">Monitoreo de andenes</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoUbicacion.aspx">Monitoreo de ubicaciones</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoInventarioProducto.aspx">Monitoreo de inventario por producto</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoProducto.aspx">Monitoreo de productos</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoProductoSinPicking.aspx">Productos sin ubicación de surtido</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoConjunto.aspx">Monitoreo de pallets</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoContenedor.aspx">Monitoreo de contenedores</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoConjuntoTarea.aspx">Pallets con tareas pendientes</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoDocEntEnProcesoDocEnt.aspx?IDEstadoIngreso=0&amp;UrlOrigen=/LORSANIX/Menu/men_IndexVisualizacion.aspx&amp;NombreForma=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx">Documentos de entrada en proceso</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx">Documentos de salida en proceso</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoEmbarque.aspx">Monitoreo de embarques</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareas.aspx">Monitoreo de tareas</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoTareas.aspx">Lista de tareas</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoEmbarque.aspx">Monitoreo de carga por etiqueta maestra</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoCitaTransporte.aspx">Monitoreo de citas de transporte</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoRastreoDocEnt.aspx">Rastreo de documentos de entrada</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx">Productividad de usuario consolidada</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx">Productividad de usuario en recibo</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx">Productividad de usuario en movimientos internos</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx">Productividad de usuario en salida</a></li>
        <li><a href="/LORSANIX/Reportes/prod_ConsumoProducto.aspx">Consumo de producto</a></li>
        <li><a href="/LORSANIX/Productividad/prod_CompraProducto.aspx">Sugerencia de compra</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductoSinMovimiento.aspx">Productos sin movimiento</a></li>
        <li><a href="/LORSANIX/Productividad/prod_MovimientoProducto.aspx">Movimientos de producto</a></li>
        <li><a href="/LORSANIX/Productividad/prod_Conjunto.aspx">Conjuntos por producto</a></li>
        <li><a href="/LORSANIX/Productividad/prod_CantidadConjuntoAgrupado.aspx">Cantidad de conjuntos agrupada</a></li>
    </ul>
</form>
</body>
</html>
