<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexVisualizacion" %>
<html>
<head><title>men_IndexVisualizacion</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoAnden.aspx">Dock monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoUbicacion.aspx">Location monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoInventarioProducto.aspx">Stock-by-product monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoProducto.aspx">Product monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoProductoSinPicking.aspx">Products without a picking location.</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoConjunto.aspx">Pallet monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoContenedor.aspx">Container monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoConjuntoTarea.aspx">Pallets with pending tasks and their transactions.</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoDocEntEnProcesoDocEnt.aspx">Inbound documents in process</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx">Outbound documents in process</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoEmbarque.aspx">Shipment monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareas.aspx">Task monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoCargaEtiquetaMaestra.aspx">Truck-loading monitor by master label</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoCitaTransporte.aspx">Transport appointment monitor</a></li>
        <li><a href="/LORSANIX/Monitoreo/mon_MonitoreoRastreoDocEnt.aspx">Inbound document tracking</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx">Productividad de usuario consolidada</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx">Productividad de usuario en recibo</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductividadUsuarioMovtoInterno.aspx">Productividad de usuario en movimientos internos</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductividadUsuarioSalida.aspx">Productividad de usuario en salida</a></li>
        <li><a href="/LORSANIX/Reportes/prod_ConsumoProducto.aspx">Consumo de producto</a></li>
        <li><a href="/LORSANIX/Productividad/prod_CompraProducto.aspx">Purchase suggestion</a></li>
        <li><a href="/LORSANIX/Productividad/prod_ProductoSinMovimiento.aspx">Products without movement.</a></li>
        <li><a href="/LORSANIX/Productividad/prod_MovimientoProducto.aspx">Stock movements of a product</a></li>
        <li><a href="/LORSANIX/Productividad/prod_Conjunto.aspx">Pallets per product inquiry.</a></li>
        <li><a href="/LORSANIX/Productividad/prod_CantidadConjuntoAgrupado.aspx">Pallet quantities grouped by document, line, origin or destination.</a></li>
    </ul>
</form>
</body>
</html>
