<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.kar_AutoKardex" %>
<html>
<head><title>Kardex automático</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Fecha kardex <asp:TextBox id="txtFechaKardex" runat="server" ReadOnly="True" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" ReadOnly="True" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" disabled="disabled" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Kardex/kar_FechaAutoKardex.aspx' + location.search + ''" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="InventarioInicial" HeaderText="InventarioInicial" />
            <asp:BoundColumn DataField="EntradaNac" HeaderText="EntradaNac" />
            <asp:BoundColumn DataField="EntradaImp" HeaderText="EntradaImp" />
            <asp:BoundColumn DataField="EntradaFV" HeaderText="EntradaFV" />
            <asp:BoundColumn DataField="EntradaOProd" HeaderText="EntradaOProd" />
            <asp:BoundColumn DataField="EntradaDevRest" HeaderText="EntradaDevRest" />
            <asp:BoundColumn DataField="EntradaInv" HeaderText="EntradaInv" />
            <asp:BoundColumn DataField="EntradaUniPins" HeaderText="EntradaUniPins" />
            <asp:BoundColumn DataField="EntradaTraspRetail" HeaderText="EntradaTraspRetail" />
            <asp:BoundColumn DataField="EntradaEntLav" HeaderText="EntradaEntLav" />
            <asp:BoundColumn DataField="EntradaTrapCiasa" HeaderText="EntradaTrapCiasa" />
            <asp:BoundColumn DataField="EntradaVarios" HeaderText="EntradaVarios" />
            <asp:BoundColumn DataField="InvInicial" HeaderText="InvInicial" />
            <asp:BoundColumn DataField="InvCiclico" HeaderText="InvCiclico" />
            <asp:BoundColumn DataField="EntradaLoc" HeaderText="EntradaLoc" />
            <asp:BoundColumn DataField="SaleCuarentena" HeaderText="SaleCuarentena" />
            <asp:BoundColumn DataField="SalidasGral" HeaderText="SalidasGral" />
            <asp:BoundColumn DataField="SalidasVL" HeaderText="SalidasVL" />
            <asp:BoundColumn DataField="SalidaFV" HeaderText="SalidaFV" />
            <asp:BoundColumn DataField="SalidasExtras" HeaderText="SalidasExtras" />
            <asp:BoundColumn DataField="SalidasMezclas" HeaderText="SalidasMezclas" />
            <asp:BoundColumn DataField="SalidasFrescos" HeaderText="SalidasFrescos" />
            <asp:BoundColumn DataField="SalidasTIF" HeaderText="SalidasTIF" />
            <asp:BoundColumn DataField="SalidasVtaEmp" HeaderText="SalidasVtaEmp" />
            <asp:BoundColumn DataField="SalidasRef" HeaderText="SalidasRef" />
            <asp:BoundColumn DataField="SalidasPendientes" HeaderText="SalidasPendientes" />
            <asp:BoundColumn DataField="SalidaTraspCIASA" HeaderText="SalidaTraspCIASA" />
            <asp:BoundColumn DataField="SalidasTraspEntreInv" HeaderText="SalidasTraspEntreInv" />
            <asp:BoundColumn DataField="SalidasVarios" HeaderText="SalidasVarios" />
            <asp:BoundColumn DataField="EntraCuarentena" HeaderText="EntraCuarentena" />
            <asp:BoundColumn DataField="AjusteCeroMerma" HeaderText="AjusteCeroMerma" />
            <asp:BoundColumn DataField="AjusteCeroPerdida" HeaderText="AjusteCeroPerdida" />
            <asp:BoundColumn DataField="AjusteCeroCocina" HeaderText="AjusteCeroCocina" />
            <asp:BoundColumn DataField="AjusteCeroConsumoInt" HeaderText="AjusteCeroConsumoInt" />
            <asp:BoundColumn DataField="AjusteCeroAMas" HeaderText="AjusteCeroAMas" />
            <asp:BoundColumn DataField="AjusteCeroPorInv" HeaderText="AjusteCeroPorInv" />
            <asp:BoundColumn DataField="AjusteCeroVarios" HeaderText="AjusteCeroVarios" />
            <asp:BoundColumn DataField="AjusteMasMerma" HeaderText="AjusteMasMerma" />
            <asp:BoundColumn DataField="AjusteMasPerdida" HeaderText="AjusteMasPerdida" />
            <asp:BoundColumn DataField="AjusteMasCocina" HeaderText="AjusteMasCocina" />
            <asp:BoundColumn DataField="AjusteMasConsumoInt" HeaderText="AjusteMasConsumoInt" />
            <asp:BoundColumn DataField="AjusteMasAMas" HeaderText="AjusteMasAMas" />
            <asp:BoundColumn DataField="AjusteMasPorInv" HeaderText="AjusteMasPorInv" />
            <asp:BoundColumn DataField="AjusteMasVarios" HeaderText="AjusteMasVarios" />
            <asp:BoundColumn DataField="AjusteMenosMerma" HeaderText="AjusteMenosMerma" />
            <asp:BoundColumn DataField="AjusteMenosPerdida" HeaderText="AjusteMenosPerdida" />
            <asp:BoundColumn DataField="AjusteMenosCocina" HeaderText="AjusteMenosCocina" />
            <asp:BoundColumn DataField="AjusteMenosConsumoInt" HeaderText="AjusteMenosConsumoInt" />
            <asp:BoundColumn DataField="AjusteMenosAMas" HeaderText="AjusteMenosAMas" />
            <asp:BoundColumn DataField="AjusteMenosPorInv" HeaderText="AjusteMenosPorInv" />
            <asp:BoundColumn DataField="AjusteMenosVarios" HeaderText="AjusteMenosVarios" />
            <asp:BoundColumn DataField="AjusteDifCarga" HeaderText="AjusteDifCarga" />
            <asp:BoundColumn DataField="InventarioFinal" HeaderText="InventarioFinal" />
            <asp:BoundColumn DataField="InventarioAsignado" HeaderText="InventarioAsignado" />
            <asp:BoundColumn DataField="InventarioDisponible" HeaderText="InventarioDisponible" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Kardex/kar_FechaAutoKardex.aspx' + location.search + ''" />
</form>
</body>
</html>
