<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Rep_InventarioMecalux" %>
<html>
<head><title>Rep_InventarioMecalux</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Button id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="idproducto" SortExpression="idproducto" />
            <asp:BoundColumn DataField="idubicacion" SortExpression="idubicacion" />
            <asp:BoundColumn DataField="Cantidad" SortExpression="Cantidad" />
            <asp:BoundColumn DataField="idestadocalidad" SortExpression="idestadocalidad" />
            <asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Button id="btnAceptar" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
