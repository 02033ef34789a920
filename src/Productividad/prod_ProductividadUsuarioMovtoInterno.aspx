<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioMovtoInterno" %>
<html>
<head><title>Productividad de usuario en movimientos internos</title></head>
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
        <tr><th>Tipo de transacción</th><th>Bodega</th><th>Usuarios</th><th>Porcentaje</th></tr>
        <tr><td><input type="button" value="General" id="cmdGeneral" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=0&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtGeneral" runat="server" /></td><td><asp:TextBox id="txtGeneralU" runat="server" /></td><td><asp:TextBox id="txtGeneralP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Ingreso de producto a una ubicación" id="cmdIngresoProductoUbicacion" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=21&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtIngresoProductoUbicacion" runat="server" /></td><td><asp:TextBox id="txtIngresoProductoUbicacionU" runat="server" /></td><td><asp:TextBox id="txtIngresoProductoUbicacionP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Traspaso interno" id="cmdTraspasoInterno" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=11&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtTraspasoInterno" runat="server" /></td><td><asp:TextBox id="txtTraspasoInternoU" runat="server" /></td><td><asp:TextBox id="txtTraspasoInternoP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Traspaso interno piezas" id="cmdTraspasoInternoPiezas" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=12&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtTraspasoInternoPiezas" runat="server" /></td><td><asp:TextBox id="txtTraspasoInternoPiezasU" runat="server" /></td><td><asp:TextBox id="txtTraspasoInternoPiezasP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Resurtido pasillo surtido" id="cmdResurtidoPasilloSurtido" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=20&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtResurtidoPasilloSurtido" runat="server" /></td><td><asp:TextBox id="txtResurtidoPasilloSurtidoU" runat="server" /></td><td><asp:TextBox id="txtResurtidoPasilloSurtidoP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Ajuste cero" id="cmdAjusteCero" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=8&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtAjusteCero" runat="server" /></td><td><asp:TextBox id="txtAjusteCeroU" runat="server" /></td><td><asp:TextBox id="txtAjusteCeroP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Ajuste más" id="cmdAjusteMas" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=9&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtAjusteMas" runat="server" /></td><td><asp:TextBox id="txtAjusteMasU" runat="server" /></td><td><asp:TextBox id="txtAjusteMasP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Ajuste menos" id="cmdAjusteMenos" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=10&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtAjusteMenos" runat="server" /></td><td><asp:TextBox id="txtAjusteMenosU" runat="server" /></td><td><asp:TextBox id="txtAjusteMenosP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Ajuste diferencia carga camión" id="cmdAjusteDiferenciaCargaCamion" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=13&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtAjusteDiferenciaCargaCamion" runat="server" /></td><td><asp:TextBox id="txtAjusteDiferenciaCargaCamionU" runat="server" /></td><td><asp:TextBox id="txtAjusteDiferenciaCargaCamionP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Entra calidad" id="cmdEntraCalidad" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=14&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtEntraCalidad" runat="server" /></td><td><asp:TextBox id="txtEntraCalidadU" runat="server" /></td><td><asp:TextBox id="txtEntraCalidadP" runat="server" /></td></tr>
        <tr><td><input type="button" value="Sale calidad" id="cmdSaleCalidad" runat="server" onclick="location.href='prod_ProductividadUsuarioMovtoInternoDet.aspx?IDTipoTransaccion=15&Total=' + document.Form1.txtGeneral.value" /></td>
            <td><asp:TextBox id="txtSaleCalidad" runat="server" /></td><td><asp:TextBox id="txtSaleCalidadU" runat="server" /></td><td><asp:TextBox id="txtSaleCalidadP" runat="server" /></td></tr>
    </table>
    <asp:TextBox id="Textbox1" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
