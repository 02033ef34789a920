<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoInventarioProductoDetConjuntoDet" %>
<html>
<head><title>Transacciones del pallet</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Transacciones del pallet</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Uso de ubicación <asp:TextBox id="txtIDUsoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreUsoUbicacion" runat="server" ReadOnly="True" />
    Tipo de ubicación <asp:TextBox id="txtIDTipoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreTipoUbicacion" runat="server" ReadOnly="True" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:TextBox id="txtTipo" runat="server" style="display:none" />
    <asp:TextBox id="txtIDProd" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEdoCalidad" runat="server" style="display:none" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
