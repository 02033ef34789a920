<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioIngreso" %>
<html>
<head><title>Productividad de usuario en recibo</title></head>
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
        <tr><th>Documentos</th><th>Bodega</th><th>Porcentaje</th></tr>
        <tr><td><input type="button" value="Total" id="cmdTotal" runat="server" /></td>
            <td><asp:TextBox id="txtTotal" runat="server" /></td><td><asp:TextBox id="txtTotalP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Por recibir" id="cmdPorRecibir" runat="server" /></td>
            <td><asp:TextBox id="txtPorRecibir" runat="server" /></td><td><asp:TextBox id="txtPorRecibirP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Recibidos parcial" id="cmdRecibidosParcial" runat="server" /></td>
            <td><asp:TextBox id="txtRecibidosParcial" runat="server" /></td><td><asp:TextBox id="txtRecibidosParcialP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Recibidos" id="cmdRecibidos" runat="server" /></td>
            <td><asp:TextBox id="txtRecibidos" runat="server" /></td><td><asp:TextBox id="txtRecibidosP" runat="server" /></td></tr>
    </table>
    <table>
        <tr><th>Tipo de transacción</th><th>Bodega</th><th>Usuarios</th><th>Porcentaje</th></tr>
        <tr><td><input type="button" value="General" id="cmdGeneral" runat="server" onclick="location.href='prod_ProductividadUsuarioIngresoDet.aspx?IDTipoTransaccion=0&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtGeneral" runat="server" /></td><td><asp:TextBox id="txtGeneralU" runat="server" /></td><td><asp:TextBox id="txtGeneralP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Recibidas" id="cmdRecibidas" runat="server" onclick="location.href='prod_ProductividadUsuarioIngresoDet.aspx?IDTipoTransaccion=1&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtRecibida" runat="server" /></td><td><asp:TextBox id="txtRecibidaU" runat="server" /></td><td><asp:TextBox id="txtRecibidaP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Aduanadas" id="cmdAduanadas" runat="server" onclick="location.href='prod_ProductividadUsuarioIngresoDet.aspx?IDTipoTransaccion=2&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtAduanada" runat="server" /></td><td><asp:TextBox id="txtAduanadaU" runat="server" /></td><td><asp:TextBox id="txtAduanadaP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Por confirmar" id="cmdPorConfirmar" runat="server" onclick="location.href='prod_ProductividadUsuarioIngresoDet.aspx?IDTipoTransaccion=3&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtPorConfirmar" runat="server" /></td><td><asp:TextBox id="txtPorConfirmarU" runat="server" /></td><td><asp:TextBox id="txtPorConfirmarP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Por subir" id="cmdPorSubir" runat="server" onclick="location.href='prod_ProductividadUsuarioIngresoDet.aspx?IDTipoTransaccion=41&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtPorSubir" runat="server" /></td><td><asp:TextBox id="txtPorSubirU" runat="server" /></td><td><asp:TextBox id="txtPorSubirP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Ubicadas" id="cmdUbicadas" runat="server" onclick="location.href='prod_ProductividadUsuarioIngresoDet.aspx?IDTipoTransaccion=4&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtUbicada" runat="server" /></td><td><asp:TextBox id="txtUbicadaU" runat="server" /></td><td><asp:TextBox id="txtUbicadaP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Ingreso de producto a una ubicación" id="cmdIngresoProductoUbicacion" runat="server" onclick="location.href='prod_ProductividadUsuarioIngresoDet.aspx?IDTipoTransaccion=21&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtIngresoProductoUbicacion" runat="server" /></td><td><asp:TextBox id="txtIngresoProductoUbicacionU" runat="server" /></td><td><asp:TextBox id="txtIngresoProductoUbicacionP" runat="server" /></td></tr>
    </table>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
