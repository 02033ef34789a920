<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Producto" %>
<html>
<head><title>Productos</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=0&IDProducto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDProducto" SortExpression="IDProducto">
                <ItemTemplate><asp:HyperLink id="lnkIDProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoProducto" HeaderText="IDTipoProducto" SortExpression="IDTipoProducto" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" />
            <asp:BoundColumn DataField="IDUnidadProducto" HeaderText="IDUnidadProducto" SortExpression="IDUnidadProducto" />
            <asp:BoundColumn DataField="IDDefinicionAlmacenaje" HeaderText="IDDefinicionAlmacenaje" SortExpression="IDDefinicionAlmacenaje" />
            <asp:BoundColumn DataField="NombreDefinicionAlmacenaje" HeaderText="NombreDefinicionAlmacenaje" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text='<%# "Detalle" %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Producto_ABC.aspx?IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") + "&Detalle=SI" %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
