<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoConjuntoDet" %>
<html>
<head><title>Transacciones del pallet</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Transacciones del pallet</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <asp:TextBox id="txtIDDivisionProducto" runat="server" style="display:none" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <asp:TextBox id="txtTipo" runat="server" style="display:none" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
</form>
</body>
</html>
