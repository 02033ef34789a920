<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoProducto" %>
<html>
<head><title>Tipos de producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoProducto_ABC.aspx?IDTipoProducto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoProducto" SortExpression="IDTipoProducto">
                <ItemTemplate><asp:HyperLink id="lnkTipoProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/TipoProducto_ABC.aspx?IDTipoProducto=" + DataBinder.Eval(Container.DataItem, "IDTipoProducto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDClaseTipoProducto" HeaderText="IDClaseTipoProducto" SortExpression="IDClaseTipoProducto" />
            <asp:BoundColumn DataField="NombreClase" HeaderText="NombreClase" SortExpression="NombreClase" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
