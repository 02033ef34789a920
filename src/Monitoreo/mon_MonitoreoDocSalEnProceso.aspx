<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoDocSalEnProceso" %>
<html>
<head><title>Documentos de salida en proceso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <input type="button" value="..." id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Origen', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="..." id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Destino', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    Total de documentos <asp:TextBox id="txtTotal" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdTotal" runat="server" onclick="location.href='/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProcesoDocSal.aspx?Tipo=0&amp;UrlOrigen=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx&amp;NombreForma=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx'" />
    Asignados <asp:TextBox id="txtAsignados" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAsignados" runat="server" onclick="location.href='/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProcesoDocSal.aspx?Tipo=1&amp;UrlOrigen=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx&amp;NombreForma=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx'" />
    Faltantes de asignación <asp:TextBox id="txtFaltanteAsignados" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdFaltanteAsignados" runat="server" onclick="location.href='/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProcesoDocSal.aspx?Tipo=2&amp;UrlOrigen=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx&amp;NombreForma=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx'" />
    En proceso sin embarque <asp:TextBox id="txtProcesoNoEmbarque" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdProcesoNoEmbarque" runat="server" onclick="location.href='/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProcesoDocSal.aspx?Tipo=3&amp;UrlOrigen=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx&amp;NombreForma=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx'" />
    En proceso de embarque <asp:TextBox id="txtProcesoEmbarque" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdProcesoEmbarque" runat="server" onclick="location.href='/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProcesoDocSal.aspx?Tipo=4&amp;UrlOrigen=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx&amp;NombreForma=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx'" />
    Facturados <asp:TextBox id="txtFacturados" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdFacturados" runat="server" onclick="location.href='/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProcesoDocSal.aspx?Tipo=5&amp;UrlOrigen=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx&amp;NombreForma=/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProceso.aspx'" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
