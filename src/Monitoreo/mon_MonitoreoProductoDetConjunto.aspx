<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoProductoDetConjunto" %>
<html>
<head><title>Transacciones del pallet del producto</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Transacciones del pallet del producto</h3>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Tipo de producto <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipoProducto" runat="server" ReadOnly="True" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" ReadOnly="True" />
    Definición de almacenaje <asp:TextBox id="txtIDDefinicionAlmacenaje" runat="server" />
    <asp:TextBox id="txtNombreDefinicionAlmacenaje" runat="server" ReadOnly="True" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:TextBox id="txtIDGrupoProducto" runat="server" style="display:none" />
    <asp:TextBox id="txtIDProd" runat="server" style="display:none" />
    <asp:TextBox id="txtIDTipoProd" runat="server" style="display:none" />
    <asp:TextBox id="txtIDLinVenta" runat="server" style="display:none" />
    <asp:TextBox id="txtIDDivisionProducto" runat="server" style="display:none" />
    <asp:TextBox id="txtIDFamiliaProducto" runat="server" style="display:none" />
    <asp:TextBox id="txtTipo" runat="server" style="display:none" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
