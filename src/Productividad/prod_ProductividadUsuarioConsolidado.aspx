<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioConsolidado" %>
<html>
<head><title>Productividad de usuario consolidada</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="Fecha inicial" id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="Fecha final" id="cmdFechaFin" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <table>
        <tr><th>Clase de transacción</th><th>Bodega</th><th>Usuario</th><th>Porcentaje</th></tr>
        <tr><td><input type="button" value="General" id="cmdGeneral" runat="server" onclick="location.href='prod_ProductividadUsuarioConsolidadoDet.aspx?ClaseTransaccion=0'" /></td>
            <td><asp:TextBox id="txtGeneral" runat="server" /></td><td><asp:TextBox id="txtGeneralU" runat="server" /></td><td><asp:TextBox id="txtGeneralP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Recibo" id="cmdRecibo" runat="server" onclick="location.href='prod_ProductividadUsuarioConsolidadoDet.aspx?ClaseTransaccion=1'" /></td>
            <td><asp:TextBox id="txtRecibo" runat="server" /></td><td><asp:TextBox id="txtReciboU" runat="server" /></td><td><asp:TextBox id="txtReciboP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Movimiento interno" id="cmdMovtoInterno" runat="server" onclick="location.href='prod_ProductividadUsuarioConsolidadoDet.aspx?ClaseTransaccion=2'" /></td>
            <td><asp:TextBox id="txtMovtoInterno" runat="server" /></td><td><asp:TextBox id="txtMovtoInternoU" runat="server" /></td><td><asp:TextBox id="txtMovtoInternoP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Salida" id="cmdSalida" runat="server" onclick="location.href='prod_ProductividadUsuarioConsolidadoDet.aspx?ClaseTransaccion=3'" /></td>
            <td><asp:TextBox id="txtSalida" runat="server" /></td><td><asp:TextBox id="txtSalidaU" runat="server" /></td><td><asp:TextBox id="txtSalidaP" runat="server" /></td></tr>
    </table>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
