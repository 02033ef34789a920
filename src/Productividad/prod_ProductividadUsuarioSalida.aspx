<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioSalida" %>
<html>
<head><title>Productividad de usuario en salida</title></head>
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
        <tr><th>Documentos</th><th>Bodega</th></tr>
        <tr><td><input type="button" value="Total" id="cmdTotal" runat="server" /></td>
            <td><asp:TextBox id="txtTotal" runat="server" /></td></tr>
        <tr><td><input type="button" value="Asignados" id="cmdAsignados" runat="server" /></td>
            <td><asp:TextBox id="txtAsignados" runat="server" /></td></tr>
        <tr><td><input type="button" value="Faltante de asignar" id="cmdFaltanteAsignados" runat="server" /></td>
            <td><asp:TextBox id="txtFaltanteAsignados" runat="server" /></td></tr>
        <tr><td><input type="button" value="En proceso sin embarque" id="cmdProcesoNoEmbarque" runat="server" /></td>
            <td><asp:TextBox id="txtProcesoNoEmbarque" runat="server" /></td></tr>
        <tr><td><input type="button" value="En proceso de embarque" id="cmdProcesoEmbarque" runat="server" /></td>
            <td><asp:TextBox id="txtProcesoEmbarque" runat="server" /></td></tr>
        <tr><td><input type="button" value="Facturados" id="cmdFacturados" runat="server" /></td>
            <td><asp:TextBox id="txtFacturados" runat="server" /></td></tr>
    </table>
    <table>
        <tr><th>Tipo de transacción</th><th>Bodega</th><th>Usuarios</th><th>Porcentaje</th></tr>
        <tr><td><input type="button" value="General" id="cmdGeneral" runat="server" onclick="location.href='prod_ProductividadUsuarioSalidaDet.aspx?IDTipoTransaccion=0&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtGeneral" runat="server" /></td><td><asp:TextBox id="txtGeneralU" runat="server" /></td><td><asp:TextBox id="txtGeneralP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Surtido" id="cmdSurtido" runat="server" onclick="location.href='prod_ProductividadUsuarioSalidaDet.aspx?IDTipoTransaccion=5&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtSurtido" runat="server" /></td><td><asp:TextBox id="txtSurtidoU" runat="server" /></td><td><asp:TextBox id="txtSurtidoP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Verifica carga" id="cmdVerificaCarga" runat="server" onclick="location.href='prod_ProductividadUsuarioSalidaDet.aspx?IDTipoTransaccion=6&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtVerificaCarga" runat="server" /></td><td><asp:TextBox id="txtVerificaCargaU" runat="server" /></td><td><asp:TextBox id="txtVerificaCargaP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Salida" id="cmdSalida" runat="server" onclick="location.href='prod_ProductividadUsuarioSalidaDet.aspx?IDTipoTransaccion=7&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtSalida" runat="server" /></td><td><asp:TextBox id="txtSalidaU" runat="server" /></td><td><asp:TextBox id="txtSalidaP" runat="server" /></td></tr>
    </table>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
