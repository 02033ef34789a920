<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.kar_Kardex" %>
<html>
<head><title>Kardex</title></head>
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
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Ingreso" id="cmdIngreso" runat="server" onclick="location.href='/LORSANIX/Kardex/kar_KardexIngreso.aspx' + location.search + ''" />
    <input type="button" value="Ajuste" id="cmdAjuste" runat="server" onclick="location.href='/LORSANIX/Kardex/kar_KardexAjuste.aspx' + location.search + ''" />
    <input type="button" value="Salida" id="cmdSalida" runat="server" onclick="location.href='/LORSANIX/Kardex/kar_KardexSalida.aspx' + location.search + ''" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Kardex/kar_FechaKardex.aspx' + location.search + ''" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="InventarioInicial" HeaderText="InventarioInicial" SortExpression="InventarioInicial" />
            <asp:BoundColumn DataField="InventarioFinal" HeaderText="InventarioFinal" SortExpression="InventarioFinal" />
            <asp:BoundColumn DataField="InventarioAsignado" HeaderText="InventarioAsignado" SortExpression="InventarioAsignado" />
            <asp:BoundColumn DataField="InventarioDisponible" HeaderText="InventarioDisponible" SortExpression="InventarioDisponible" />
            <asp:BoundColumn DataField="InventarioPendienteAsignar" HeaderText="InventarioPendienteAsignar" SortExpression="InventarioPendienteAsignar" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Kardex/kar_FechaKardex.aspx' + location.search + ''" />
</form>
</body>
</html>
