<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConversionProducto" %>
<html>
<head><title>Conversión de productos</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConversionProducto_ABC.aspx?IDCompania=0&IDConversionProducto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" SortExpression="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDConversionProducto" SortExpression="IDConversionProducto">
                <ItemTemplate><asp:HyperLink id="lnkConversionProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDConversionProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConversionProducto_ABC.aspx?IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDConversionProducto=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDConversionProducto").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="Marca" HeaderText="Marca" SortExpression="Marca" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
