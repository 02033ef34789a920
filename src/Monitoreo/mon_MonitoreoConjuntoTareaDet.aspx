<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoConjuntoTareaDet" %>
<html>
<head><title>Transacciones del pallet con tarea pendiente</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Transacciones del pallet con tarea pendiente</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDDivisionProducto" runat="server" style="display:none" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:TextBox id="txtIDConju" runat="server" style="display:none" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
